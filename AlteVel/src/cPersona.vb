' Holds a person's attendance and access data, a small enrolled-person summary and a fingerprint
' record. persona carries identity, groupings, schedule, category, dates, clock privileges, three
' fingerprint lists, three face template pairs and visitor fields. Inicializar sets references to
' -1 and text flags to "N". CargarListaPersonas relies on these defaults for any column that comes
' back NULL.
Namespace AlteVel
Public Class persona
    Public IDPersona As Long
    Public Legajo As String
    Public Apellido As String
    Public Nombre As String
    Public NombreCorto As String
    Public IDEnroll As Integer
    Public Tarjeta As Long

    Public Agrupacion1 As Long
    Public Agrupacion2 As Long
    Public Agrupacion3 As Long


    Public Horario As Long
    Public Categoria As Long
    Public FechaAlta As String
    Public FechaBaja As String

    Public Extras As String
    Public PrimeraUltima As String

    Public InicioRotacion As String

    Public SabadoIngles As String

    Public Operacion As Integer
    Public PrivilegioReloj As Integer

    Public ClaveReloj As String

    ''' <summary>
    ''' Inicializar does not create the three fingerprint lists, so they stay Nothing until a caller
    ''' assigns them.
    ''' </summary>
    Public Huellas As List(Of cHuella)
    Public HuellasFC As List(Of cHuella)
    Public HuellasFPVL As List(Of cHuella)
    Public idPerfil As Long
    Public TipoPersona As Integer
    Public Destino As Long
    Public EmpresaVisita As String

    Public Cambio As Boolean
    Public CambioFoto As Boolean

    Public VencimientoTarjeta As String
    Public VencimientoVarios As String

    Public iFacelen As Integer
    Public sFaceTmp As String
    Public iFacelenFC As Integer
    Public sFaceTmpFC As String
    Public iFacelenVL As Integer
    Public sFaceTmpVL As String

    Public documento As String


    Public Sub Inicializar()
        IDPersona = -1
        Legajo = ""
        Apellido = ""
        Nombre = ""
        NombreCorto = ""
        IDEnroll = -1
        Tarjeta = 0
        Agrupacion1 = -1
        Agrupacion2 = -1
        Agrupacion3 = -1
        Horario = -1
        ' Categoria defaults to 1, not -1 like the other references, so a new person starts with a
        ' category.
        Categoria = 1
        FechaAlta = ""
        FechaBaja = ""
        Extras = "N"
        PrimeraUltima = "N"
        SabadoIngles = "N"
        idPerfil = -1
        Operacion = 0
        Cambio = False
        CambioFoto = False
        Destino = -1
        EmpresaVisita = ""

        TipoPersona = 0
        PrivilegioReloj = 0
        VencimientoTarjeta = ""
        VencimientoVarios = ""
        iFacelen = -1
        sFaceTmp = ""
        iFacelenFC = -1
        sFaceTmpFC = ""

        iFacelenVL = -1
        sFaceTmpVL = ""

        documento = ""

        sFaceTmp = ""
        ' iFacelen ends at 0 because this later assignment replaces the -1 set above. iFacelenFC
        ' and iFacelenVL stay at -1.
        iFacelen = 0

    End Sub

End Class
Public Class cPersonaEnrolada
    Public idEnrol As Long
    Public nombre As String
    Public tarjeta As Integer
    Public clave As String
    Public cantHuellas As Integer
End Class

''' <summary>
''' One fingerprint: the finger number and its template as text.
''' </summary>
Public Class cHuella
    ' huella 
    Public Dedo As Integer
    Public Tmp As String
End Class
End Namespace
