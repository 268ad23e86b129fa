' Holds the communication settings: the automatic run window and frequency, reading options,
' duplicate minutes, station, FTP upload, output format, log cleanup schedule, module
' restrictions, SMTP alerts, error counters and fingerprint synchronization between recorders.
' There is no initializer, so every field starts at its type default until a caller fills it.
Namespace AlteVel
Public Class comunicacionCFG
    Public Inicio As String
    Public Fin As String
    Public FrecuenciaTipo As Integer
    Public FrecuenciaCantidad As Integer
    Public Automatico As Boolean

    Public Borrar As Boolean
    Public ActualizarFechaHora As Boolean
    Public CerrarAutomatico As Boolean
    Public ArchivoLectura As String
    Public FormatoArchivoLectura As String
    Public MinutosDuplicado As Integer
    Public Estacion As Long

    Public HoraEjecucion As String
    Public ComunicacionEnEjecucion As Boolean

    Public Cambio As Boolean

    ''' <summary>
    ''' Several yes/no options here are Strings, including EnvioFTP, the depurar and Solo fields,
    ''' enviaMail, smtp_SSL and the sincronizar fields, while others are Boolean. Check each field's
    ''' type before comparing it.
    ''' </summary>
    Public EnvioFTP As String
    Public ServerFTP As String
    Public PuertoFTP As Integer
    Public UsuarioFTP As String
    Public ClaveFTP As String

    Public FormatoSalida As String
    Public DigitosTarjeta As Integer
    Public DiferenciaMinutosRelojPC As Integer

    Public depurarLogErroneas As String
    Public depurarLogTareas As String
    Public depurarLogRegistrador As String
    Public depurarLogGeneral As String
    Public depurarCantidadDias As Integer
    Public depurarHora As Integer
    Public depurarLog As String

    Public SoloHuellas As String
    Public SoloAsistencia As String
    Public SoloAccesos As String

    Public smtpServer As String
    Public smtpPuerto As String
    Public smtpUsuario As String
    Public smtpClave As String
    Public smtp_destinatario As String
    Public smtp_remitente As String
    Public smtp_SSL As String

    Public enviaMail As String
    Public cantidadErroresComunicacion As Integer
    Public contadorErroresComunicacion As Integer

    Public CantidadComandos As Integer
    Public registradoresActivos As Boolean


    'sincronizar registradores FC-Asistencia con Accesos
    Public sincronizarHuellasAccesos As String
    Public sincronizarHuellasAsistencia As String
End Class
End Namespace
