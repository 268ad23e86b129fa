' Plain record of a station with its id, description and edit state.
Namespace AlteVel
Public Class cEstacion
    Public IDEstacion As Long
    Public Descripcion As String
    Public Cambio As Boolean
    Public Operacion As Integer
End Class
End Namespace
