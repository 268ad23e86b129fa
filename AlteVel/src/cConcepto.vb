' Plain record for a concept with its code, label, the integer settings UL and TOL, and an export
' code.
Namespace AlteVel
Public Class cConcepto
    Public ID As Long
    Public Codigo As String
    Public Etiqueta As String
    Public UL As Integer
    Public TOL As Integer
    Public Expo As String
    Public Cambio As Boolean
End Class
End Namespace
