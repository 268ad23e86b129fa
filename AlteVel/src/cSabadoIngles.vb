' Pair of integer totals for sábado inglés, overall and nocturnal.
Namespace AlteVel
Public Class cSabadoIngles
    Public iTotal As Integer
    Public iTotalNocturno As Integer
End Class
End Namespace
