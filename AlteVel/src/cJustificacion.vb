' Holds a justification's code, export and pay flags, and its premium. Inicializar sets the id to
' -1 and blanks the text fields, but it does not reset Cambio.
Namespace AlteVel
Public Class cJustificacion
    Public IDJustificacion As Long
    Public Codigo As String
    Public Descripcion As String
    Public ExpoHoras As String
    Public ExpoVeces As String
    Public PagaHoras As String
    Public Premio As Integer
    Public Operacion As Integer
    Public Cambio As Boolean

    Public Sub Inicializar()
        IDJustificacion = -1
        Codigo = ""
        Descripcion = ""
        ExpoHoras = ""
        ExpoVeces = ""
        PagaHoras = ""
        Operacion = 0
        Premio = 0
    End Sub
End Class
End Namespace
