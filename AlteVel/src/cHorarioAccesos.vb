' Access time window: a code and description, an hour range stored as Long, and one flag per
' weekday.
Namespace AlteVel
Public Class cHorarioAccesos
    ' Clase que define a un horario
    Public idHorario As Long
    Public Codigo As String
    Public Descripcion As String
    Public HoraDesde As Long
    Public HoraHasta As Long
    Public Lunes As Boolean
    Public Martes As Boolean
    Public Miercoles As Boolean
    Public Jueves As Boolean
    Public Viernes As Boolean
    Public Sabado As Boolean
    Public Domingo As Boolean

    Public Operacion As String
    Public Cambio As Boolean

End Class
End Namespace
