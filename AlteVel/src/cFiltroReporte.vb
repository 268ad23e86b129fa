Namespace AlteVel
''' <summary>
''' Report filter. An id field set to -1 means no id is chosen.
''' </summary>
Public Class cFiltroReporte

    ''' <summary>
    ''' A new filter holds Nothing, 0 and False in every field until Inicializar runs, so the
    ''' defaults below apply only after that call.
    ''' </summary>
    Public TipoReporte As String
    ''' <summary>
    ''' Desde and Hasta hold dates as yyyyMMdd text, and Inicializar sets both to the current date,
    ''' which gives a one-day range.
    ''' </summary>
    Public Desde As String
    Public Hasta As String
    Public Agrupacion1 As Long
    Public Agrupacion2 As Long
    Public Agrupacion3 As Long
    Public Persona As Long
    Public Categoria As Long
    Public AgrupadoPor As String
    Public Orden As String
    Public TotalParcial As Boolean
    Public FaltaJustificar As String
    Public ExpoArchivo As Boolean
    Public ExpoPantalla As Boolean
    ''' <summary>
    ''' ArchivoExpo is the one field that Inicializar does not set, so it stays Nothing unless a
    ''' caller assigns it.
    ''' </summary>
    Public ArchivoExpo As String
    Public FormatoExpo As String
    Public TipoExpo As String
    Public SaltoPagina As Boolean
    Public HojaLetter As Boolean
    Public FormatoSimple As Boolean
    Public FormatoAsisPro As Boolean
    Public TipoPersona As String
    Public TipoEvento As String
    ''' <summary>
    ''' Visitado and Registrador use the same -1 "no id chosen" value as the other id fields.
    ''' </summary>
    Public Visitado As Long
    Public EmpresaVisita As String
    Public Registrador As Long
    Public FormatoHoras As String

    Public FichaInfNoc As Boolean
    Public ResHoInfReducido As Boolean

    ''' <summary>
    ''' Resets the fields in place, so calling it again on a filter that is already in use discards
    ''' earlier choices except ArchivoExpo.
    ''' </summary>
    Public Sub Inicializar()
        TipoReporte = "Entradas y Salidas"
        ' Today's date as yyyyMMdd, whatever the regional date format.
        Desde = DateAndTime.Now.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
        Hasta = DateAndTime.Now.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
        Agrupacion1 = -1
        Agrupacion2 = -1
        Agrupacion3 = -1
        Persona = -1
        Categoria = -1
        Orden = "Apellido, nombre"
        AgrupadoPor = "Fecha"
        TotalParcial = False
        FaltaJustificar = "T"
        ExpoArchivo = True
        ExpoPantalla = True
        FormatoExpo = "AsisXXI"
        TipoExpo = "Periodo"
        SaltoPagina = False
        HojaLetter = False
        FormatoSimple = False
        FormatoAsisPro = False
        ' TipoPersona is a String, so this stores the text "0".
        TipoPersona = 0
        TipoEvento = "100"
        Visitado = -1
        EmpresaVisita = ""
        Registrador = -1
        FormatoHoras = "HH:mm"

        FichaInfNoc = False
        ResHoInfReducido = False

    End Sub

End Class
End Namespace
