' Holds the settings for access-control communication: timeout and retries, duplicate handling,
' clock time sync with an allowed minute difference, batch size, and mail alerts with per-type
' counts and SMTP credentials. Inicializar fills in the defaults, and Cambio starts False on a
' fresh object.
Namespace AlteVel
Public Class cAccesosCFG
    Public TimeOut As Integer
    Public Reintentos As Integer
    Public Duplicadas As Boolean
    Public ActualizarFechaHora As Boolean

    Public DiferenciaMinutos As Integer
    Public ComandosLote As Long

    Public EnvioMail As Boolean
    Public EnvioATSC As Boolean
    Public EnvioATFH As Boolean
    Public EnvioATRE As Boolean

    Public CantidadETSC As Integer
    Public CantidadETFH As Integer
    Public CantidadETRE As Integer

    Public SMTPServer As String
    Public SMTPPuerto As String
    Public SMTPUsuario As String
    Public SMTPClave As String

    Public Remitente As String
    Public Destinatario As String

    Public Cambio As Boolean

    ''' <summary>
    ''' Defaults are a timeout of 1, three retries, a 2-minute difference and 30 commands per batch.
    ''' All alerts start off, with counts of 10, 60 and 10.
    ''' </summary>
    Public Sub Inicializar()
        TimeOut = 1
        Reintentos = 3
        Duplicadas = False
        ActualizarFechaHora = False
        DiferenciaMinutos = 2
        ComandosLote = 30

        EnvioMail = False
        EnvioATSC = False
        EnvioATFH = False
        EnvioATRE = False

        CantidadETSC = 10
        CantidadETFH = 60
        CantidadETRE = 10

        SMTPServer = ""
        ' The port is kept as text, so its default is the string "0" rather than a number.
        SMTPPuerto = "0"
        SMTPUsuario = ""
        SMTPClave = ""
        Remitente = ""
        Destinatario = ""

        Cambio = False
    End Sub
End Class
End Namespace
