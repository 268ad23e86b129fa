' Describes one clock or recorder: model, serial, speed, IP and TCP port, communication type,
' password, and flags for deleting records and for date and time. Estacion holds the id of the
' cAcceso it belongs to. EsLector and esEnrolador are text flags.
Namespace AlteVel
Public Class cRegistrador
    Public IDRegistrador As Long
    Public Modelo As String
    Public Descripcion As String
    Public serie As String
    Public Velocidad As String
    Public IP As String
    Public TCP As Integer
    Public TipoComunicacion As Integer
    Public Activo As Boolean
    Public Numero As String
    Public Clave As String
    Public Borrar As Boolean
    Public Fecha As Boolean
    Public Operacion As Integer
    Public Archivo As String
    Public Cambio As Boolean
    Public CambioClave As Boolean
    Public Estacion As Long ' idAcceso
    Public Estado As String
    Public ActualizarFechaHora As Boolean

    Public EsLector As String
    Public esEnrolador As String


End Class
End Namespace
