' Holds a notification rule: an active flag, mail and screen alerts with sender and recipient, and
' the person, event and recorder it refers to. Inicializar starts each of these references at -1.
Namespace AlteVel
Public Class cNotificacion
    Public idNotificacion As Long
    Public Activa As Boolean
    Public Descripcion As String
    Public Codigo As String
    Public AvisoMail As Boolean
    Public AvisoPantalla As Boolean
    Public Rtte As String
    Public Dtno As String

    Public Persona As Long
    Public Evento As Integer
    Public Registrador As Long

    Public Operacion As String
    Public Cambio As Boolean

    Public Sub Inicializar()
        idNotificacion = -1
        Descripcion = ""
        Codigo = ""
        AvisoMail = False
        AvisoPantalla = False

        Persona = -1
        Evento = -1
        Registrador = -1

        ' Operacion is a String, so assigning 0 stores "0". Activa is not reset here and is False
        ' only on a fresh object.
        Operacion = 0
        Cambio = False

        Rtte = ""
        Dtno = ""
    End Sub
End Class
End Namespace
