' Holds one record keyed by idPersona and Fecha: flags saying which areas changed, schedule and
' tolerance settings, readings such as E1 and S1, concept and justification ids, and a long set of
' hour, day and value counters. Inicializar returns every field to a known empty state so one
' instance can be reused. It clears lConceptosExpo's values in place, so that list must already be
' assigned before the call.
Namespace AlteVel
Public Class cResultado

    ''' <summary>
    ''' Change flags start False on Inicializar; Cambio sits beside the per-area flags
    ''' CambioFichadas, CambioHorario, CambioJustificaciones and CambioOtros.
    ''' </summary>
    Public Cambio As Boolean
    Public CambioFichadas As Boolean
    Public CambioHorario As Boolean
    Public CambioJustificaciones As Boolean
    Public CambioOtros As Boolean

    Public ID As Long
    Public Fecha As String
    Public idPersona As Long
    Public AutorizacionExtras As String
    Public idHorario As Long
    Public TipoHorario As String
    Public Calculo As String
    Public tolE1 As Integer
    Public tolS1 As Integer
    Public tolE2 As Integer
    Public tolS2 As Integer
    Public PausaPagaExtras As String
    Public PausaDescontar As String
    Public CambioDia As Integer
    Public E1 As Integer
    Public E2 As Integer
    Public S1 As Integer
    Public S2 As Integer
    Public ExE As Integer
    Public ExS As Integer
    Public PauE As Integer
    Public PauS As Integer
    Public PauT As Integer
    Public Ext1 As Long
    Public Ext2 As Long
    Public Ext3 As Long
    Public Cantidad1 As Integer
    Public Cantidad2 As Integer
    Public Cantidad3 As Integer
    Public Concepto1 As Long
    Public Concepto2 As Long
    Public Concepto3 As Long
    Public EntradaTope As Integer
    Public idFeriado As Long
    Public FeriadoExtras As String
    Public FeriadoNormales As String
    Public AnorE1 As String
    Public AnorE2 As String
    Public AnorS1 As String
    Public AnorS2 As String
    Public justificacion1 As Long
    Public justificacion2 As Long
    Public justificacion3 As Long
    Public justificacion4 As Long
    ''' <summary>
    ''' Inicializar replaces Fichadas with a fresh empty list rather than clearing it, so any other
    ''' reference to the previous list keeps its entries.
    ''' </summary>
    Public Fichadas As List(Of cFichada)

    Public Entrada1 As Integer
    Public Salida1 As Integer
    Public Entrada2 As Integer
    Public Salida2 As Integer
    Public Observacion As String
    Public PrimeraUltima As String
    Public SabadoIngles As String
    Public AuditoriaAntes As String
    Public AuditoriaDespues As String

    Public hPausa As Integer

    Public hPausaSabadoIngles As Integer
    Public hPausaExceso As Integer
    Public vPausaExceso As Integer
    Public vPausaFueraHora As Integer
    Public hAnormalidad1 As Integer
    Public hAnormalidad2 As Integer
    Public hAnormalidad3 As Integer
    Public hAnormalidad4 As Integer

    Public hTarde As Integer
    Public vTarde As Integer

    Public hAnticipado As Integer
    Public vAnticipado As Integer
    Public hAusente As Integer
    Public dAusente As Integer

    Public hNormales As Integer
    Public dTrabajados As Integer
    Public hExtrasAntes As Integer
    Public hExtrasIntermedias As Integer
    Public hExtrasPosteriores As Integer
    Public hPosibles As Integer
    Public hReales As Integer
    Public hConcepto1 As Integer
    Public hConcepto2 As Integer
    Public hConcepto3 As Integer
    Public hExtrasId3 As Integer
    Public hExtrasId4 As Integer
    Public hExtrasId5 As Integer
    Public hFeriado As Integer
    Public hFeriadoNocturnas As Integer
    Public hNocturnas As Integer
    Public hNocturnasNormales As Integer
    Public hNocturnasExtrasAntes As Integer
    Public hNocturnasExtrasIntermedias As Integer
    Public hNocturnasExtrasPosteriores As Integer
    Public hNocturnasExtrasId3 As Integer
    Public hNocturnasExtrasId4 As Integer
    Public hNocturnasExtrasId5 As Integer
    Public hNocturnasCpto1 As Integer 'Horas nocturnas autorizadas para el concepto 1
    Public hNocturnasCpto2 As Integer 'Horas nocturnas autorizadas para el concepto 2
    Public hNocturnasCpto3 As Integer 'Horas nocturnas autorizadas para el concepto 3
    Public hSabadoIngles As Integer
    Public hSabadoInglesNocturnas As Integer

    Public hDescuento As Integer
    Public cPremio As Integer

    ''' <summary>
    ''' lConceptosExpo is never created here; Inicializar only zeroes the valor of each existing
    ''' item, so the list and its entries survive a reset.
    ''' </summary>
    Public lConceptosExpo As List(Of cConceptoExpo)

    Public FeriadoCruzaDia As String
    Public FeriadoManana As String

    ''' <summary>
    ''' Resets the record to defaults: ids and concept references to -1, string flags to "N", text
    ''' to empty, integer readings to -9999 and counters to 0. Calling it while lConceptosExpo is
    ''' Nothing throws a NullReferenceException at the loop.
    ''' </summary>
    Public Sub Inicializar()
        ID = -1
        Fecha = ""
        idPersona = -1
        AutorizacionExtras = "N"
        idHorario = -1
        TipoHorario = ""
        Calculo = ""
        tolE1 = 0
        tolS1 = 0
        tolE2 = 0
        tolS2 = 0
        PausaPagaExtras = "N"
        PausaDescontar = "N"

        ' -9999 marks an integer reading as unset, which keeps it apart from a genuine 0;
        ' Cantidad1 to Cantidad3 and EntradaTope use the same marker.
        CambioDia = -9999
        E1 = -9999
        E2 = -9999
        S1 = -9999
        S2 = -9999
        ExE = -9999
        ExS = -9999
        PauE = -9999
        PauS = -9999
        PauT = -9999
        ' Ext, Concepto, idFeriado and justificacion ids use -1 as their empty value, matching ID,
        ' idPersona and idHorario above.
        Ext1 = -1
        Ext2 = -1
        Ext3 = -1
        Cantidad1 = -9999
        Cantidad2 = -9999
        Cantidad3 = -9999
        Concepto1 = -1
        Concepto2 = -1
        Concepto3 = -1
        EntradaTope = -9999
        idFeriado = -1
        FeriadoExtras = "N"
        FeriadoNormales = "N"

        AnorE1 = ""
        AnorE2 = ""
        AnorS1 = ""
        AnorS2 = ""

        justificacion1 = -1
        justificacion2 = -1
        justificacion3 = -1
        justificacion4 = -1

        Entrada1 = -9999
        Salida1 = -9999
        Entrada2 = -9999
        Salida2 = -9999

        SabadoIngles = "N"
        PrimeraUltima = "N"

        ' Accumulators restart at 0, unlike the -9999 readings above, so a reused record does not
        ' carry totals from its previous date.
        hPausa = 0
        hPausaSabadoIngles = 0
        hPausaExceso = 0
        vPausaExceso = 0
        vPausaFueraHora = 0
        hNormales = 0
        dTrabajados = 0
        hExtrasAntes = 0
        hExtrasIntermedias = 0
        hExtrasPosteriores = 0
        hPosibles = 0
        hReales = 0
        hConcepto1 = 0
        hConcepto2 = 0
        hConcepto3 = 0
        hExtrasId3 = 0
        hExtrasId4 = 0
        hExtrasId5 = 0
        hFeriado = 0
        hFeriadoNocturnas = 0
        hNocturnas = 0
        hNocturnasNormales = 0
        hNocturnasExtrasAntes = 0
        hNocturnasExtrasIntermedias = 0
        hNocturnasExtrasPosteriores = 0
        hNocturnasExtrasId3 = 0
        hNocturnasExtrasId4 = 0
        hNocturnasExtrasId5 = 0
        hNocturnasCpto1 = 0
        hNocturnasCpto2 = 0
        hNocturnasCpto3 = 0
        hSabadoIngles = 0
        hSabadoInglesNocturnas = 0
        hDescuento = 0

        hTarde = 0
        hAnticipado = 0
        hAusente = 0
        dAusente = 0
        vTarde = 0
        vAnticipado = 0
        hAnormalidad1 = 0
        hAnormalidad2 = 0
        hAnormalidad3 = 0
        hAnormalidad4 = 0

        cPremio = 0

        Observacion = ""

        Cambio = False
        CambioFichadas = False
        CambioJustificaciones = False
        CambioHorario = False
        CambioOtros = False


        ' Zeroes each concept's valor while keeping the items themselves; with an empty list Count
        ' - 1 is -1, so the loop body never runs.
        For i1 = 0 To Me.lConceptosExpo.Count - 1
            Me.lConceptosExpo.Item(i1).valor = 0
        Next

        Fichadas = New List(Of cFichada)

        ' FeriadoCruzaDia and FeriadoManana return to "N", the same off value used for
        ' FeriadoExtras, FeriadoNormales, SabadoIngles and PrimeraUltima.
        Me.FeriadoCruzaDia = "N"
        Me.FeriadoManana = "N"

        Me.AuditoriaAntes = ""
        Me.AuditoriaDespues = ""
    End Sub

End Class

End Namespace
