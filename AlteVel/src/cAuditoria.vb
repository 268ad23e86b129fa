' Plain record of one audit entry: user, time, function, the before and after text, and the
' operation.
Namespace AlteVel
Public Class cAuditoria
    Public Usuario As Long
    Public Fecha As DateTime
    Public Funcion As String
    Public Antes As String
    Public Despues As String
    Public Operacion As String

End Class
End Namespace
