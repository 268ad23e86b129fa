' Holds one clock punch; CargarListaFichadas builds these from the fichadas table without calling
' Inicializar.
Namespace AlteVel
Public Class cFichada
    Public id As Long
    Public Fecha As String
    Public Hora As Integer
    Public Numero As String
    Public Registrador As String
    Public Evento As String
    Public Estado As String
    Public idPersona As Long
    Public idReloj As Long

    Public idVisitado As Long
    Public idResultado As Long

    Public Sub Inicializar()
        id = -1
        Fecha = ""
        ' -9999 marks an unset hour, and Estado starts as "N", the same state CargarListaFichadas
        ' selects on.
        Hora = -9999
        Numero = ""
        Registrador = ""
        Evento = ""
        Estado = "N"
        idPersona = -1
        idReloj = -1

        idVisitado = -1
        idResultado = -1

    End Sub

End Class
End Namespace
