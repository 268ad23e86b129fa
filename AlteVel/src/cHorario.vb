' Describes a schedule and its per-day jornadas, which hold the time fields E1, E2, S1 and S2,
' extra windows, up to three concept and quantity pairs, and a pause. Time fields use -9999 as the
' unset marker, and Ext and Concepto references use -1. Inicializar prepares a brand-new jornada,
' while LimpiarValores blanks the day's values but keeps its identity.
Namespace AlteVel
Public Class cHorario
    Public idHorario As Long
    Public Codigo As String
    Public Descripcion As String
    Public Calculo As String
    Public Tipo As String
    Public TolE1 As Integer
    Public TolE2 As Integer
    Public TolS1 As Integer
    Public TolS2 As Integer
    Public PausaDdescontar As String
    Public PausaPagaExtras As String

    ''' <summary>
    ''' Jornadas is not created here, so whoever builds a cHorario must assign the list before
    ''' adding to it.
    ''' </summary>
    Public Jornadas As List(Of cJornada)

    Public Operacion As Integer
    Public Cambio As Boolean
End Class
Public Class cJornada
    Public ID As Integer
    Public IDHorario As Integer
    Public DiasStr As String
    Public DiaNum As Integer
    Public E1 As Integer
    Public E2 As Integer
    Public S1 As Integer
    Public S2 As Integer
    Public ExE As Integer
    Public ExS As Integer
    Public Ext1 As Integer
    Public Ext2 As Integer
    Public Ext3 As Integer
    Public Concepto1 As Integer
    Public Concepto2 As Integer
    Public Concepto3 As Integer
    Public Cantidad1 As Integer
    Public Cantidad2 As Integer
    Public Cantidad3 As Integer
    Public EntradaTope As String
    Public PausaE As Integer
    Public PausaS As Integer
    Public PausaTiempo As Integer

    ' Nocturnas.
    Public CambioDia As Integer

    Public Operacion As Integer

    Public Cambio As Boolean

    ''' <summary>
    ''' Code that reads a jornada must test for -9999 and -1 rather than 0 to detect unset values.
    ''' Cambio and CambioDia are left untouched.
    ''' </summary>
    Public Sub Inicializar()
        ID = -1
        IDHorario = -1
        DiasStr = ""
        DiaNum = 0
        E1 = -9999
        E2 = -9999
        S1 = -9999
        S2 = -9999
        ExE = -9999
        ExS = -9999
        Ext1 = -1
        Ext2 = -1
        Ext3 = -1
        Concepto1 = -1
        Concepto2 = -1
        Concepto3 = -1
        Cantidad1 = 0
        Cantidad2 = 0
        Cantidad3 = 0
        ' EntradaTope is a String, so the implicit conversion stores the text "-9999", not a
        ' number.
        EntradaTope = -9999
        PausaE = -9999
        PausaS = -9999
        PausaTiempo = 0
        Operacion = 0
    End Sub

    ''' <summary>
    ''' Resets every value field to the same markers as Inicializar but keeps ID, IDHorario and
    ''' Operacion. The jornada therefore stays linked to its schedule and keeps its pending
    ''' operation while its contents are cleared.
    ''' </summary>
    Public Sub LimpiarValores()
        DiasStr = ""
        DiaNum = 0
        E1 = -9999
        E2 = -9999
        S1 = -9999
        S2 = -9999
        ExE = -9999
        ExS = -9999
        Ext1 = -1
        Ext2 = -1
        Ext3 = -1
        Concepto1 = -1
        Concepto2 = -1
        Concepto3 = -1
        Cantidad1 = 0
        Cantidad2 = 0
        Cantidad3 = 0
        EntradaTope = -9999
        PausaE = -9999
        PausaS = -9999
        PausaTiempo = 0
    End Sub
End Class
End Namespace
