' Groups a date range with Boolean switches; Inicializar sets both dates to Now and clears four
' switches, while Feriado keeps its value.
Namespace AlteVel
Public Class cReproceso
    Public Desde As Date
    Public Hasta As Date
    Public Horario As Boolean
    Public Justificaciones As Boolean
    Public Fichadas As Boolean
    Public ProcesoOriginal As Boolean

    Public Feriado As Boolean

    Public Sub Inicializar()
        Desde = Now
        Hasta = Now
        Horario = False
        Justificaciones = False
        Fichadas = False
        ProcesoOriginal = False
    End Sub

End Class
End Namespace
