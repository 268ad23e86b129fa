Namespace AlteVel
''' <summary>
''' Access profile: a list of clocks, each with up to two schedule ids. An id of -1 means none is
''' chosen.
''' </summary>
Public Class cPerfilAcceso
    ' Objeto que define los atributos de un perfil de acceso
    Public idPerfil As Long
    Public Descripcion As String
    'detalle de lso relojes del perfil
    Public ListaDetalle As List(Of cPerfilAccesoDetalle)

    Public Cambio As Boolean
    Public Operacion As String

    Public Sub Inicializar()
        idPerfil = -1
        Descripcion = ""
        ListaDetalle = New List(Of cPerfilAccesoDetalle)
        Cambio = False
        ' Operacion is a String, so this stores the text "0".
        Operacion = 0
    End Sub
End Class

''' <summary>
''' One clock within an access profile. Inicializar sets all three ids to -1, meaning none is
''' chosen.
''' </summary>
Public Class cPerfilAccesoDetalle
    ' Objeto que define los datos del detalle de un perfil de accseso
    Public IdReloj As Long
    Public IdHorario1 As Long
    Public Idhorario2 As Long


    Public Sub Inicializar()
        IdReloj = -1
        IdHorario1 = -1
        Idhorario2 = -1
    End Sub


End Class
End Namespace
