' Holds one holiday: its date in two text forms, a description, pay and day-crossing flags, and
' four hour values. Inicializar dates a new holiday today.
Namespace AlteVel
Public Class cFeriado
    Public IDFeriado As Long
    Public Fecha As String
    Public FechaStr As String
    Public Descripcion As String
    Public PagaHsNormales As String
    Public PagaHsFeriado As String
    Public Operacion As Integer
    Public Cambio As Boolean
    Public CruzaDia As String
    Public hFeriado As Integer
    Public hFeriadoNocturnas As Integer
    Public hComienzo As Integer
    Public hFin As Integer

    Public Sub Inicializar()

        IDFeriado = -1
        ' Both date fields come from the current time. FechaStr uses yyyyMMdd, a fixed-width form
        ' that sorts and compares correctly as text.
        Fecha = Format(DateAndTime.Now, "dd/MM/yyyy")
        FechaStr = Format(DateAndTime.Now, "yyyyMMdd")
        Descripcion = ""
        ' A new holiday starts as not paying normal hours, paying holiday hours and crossing the
        ' day, with each flag held as "S" or "N" text.
        PagaHsNormales = "N"
        PagaHsFeriado = "S"
        Operacion = 0
        Cambio = False
        CruzaDia = "S"
        hFeriado = 0
        hFeriadoNocturnas = 0
        hComienzo = 0
        hFin = 0


    End Sub

End Class
End Namespace
