' Holds a novedad: its type, a date range with paired Str fields, what it affects, a schedule and
' justification id, an anomaly number and holiday pay flags.
Namespace AlteVel
Public Class cNovedad
    Public IDNovedad As Long
    Public Descripcion As String

    Public Tipo As String
    Public Desde As String
    Public DesdeStr As String
    Public Hasta As String
    Public HastaStr As String
    Public Afecta As String
    Public Horario As Long
    Public Justificacion As Long
    Public Anormalidad As Integer

    Public FeriadoPagaNormales As String
    Public FeriadoPagaExtras As String
    Public FeraidoCruzaDia As String

    Public Operacion As Integer
    Public Cambio As Boolean
End Class
End Namespace
