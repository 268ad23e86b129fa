' Holds attendance-processing settings: search extension, legajo digits, the nocturnal window, the
' sábado inglés concept and start, the automatic-process schedule, overtime limits and a file
' path. There is no initializer, so numbers start at 0, flags at False and strings at Nothing
' until a caller fills them.
Namespace AlteVel
Public Class cAsistenciaCFG
    Public ExtensionBusqueda As Integer
    Public DigitosLegajo As Integer
    Public Nocturnas As Boolean
    Public NocturnasDiscriminar As Boolean
    Public NocturnasDesde As Integer
    Public NocturnasHasta As Integer

    Public SabadoInglesConcepto As Long
    Public SabadoInglesInicio As Integer

    Public ProcesoAutomatico As Boolean
    Public ProcesoAutomaticoDesde As Integer
    Public ProcesoAutomaticoHasta As Integer
    Public ProcesoAutomaticoFrecuenciaTipo As String
    Public ProcesoAutomaticoFrecuenciaCantidad As Integer
    Public ProcesoAutomaticoHoraEjecucion As String

    Public ProcesoEnEjecucion As Boolean

    Public ExtrasMaximo As Integer
    Public ExtrasMinimo As Integer

    Public Cambio As Boolean

    Public ArchivoSSJJ As String

    Public LeerRelojAlProcesar As String
End Class
End Namespace
