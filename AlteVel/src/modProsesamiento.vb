' Generates per-person, per-day rows in the resultados table from schedules and from rows of the
' fichadas table. pProcesar picks a start day from the newest stored result or, failing that, the
' oldest pending row of fichadas. It then walks day by day up to today, calling pGenerarResultados
' for each day. pGenerarResultados picks a schedule for each active person, builds a result
' through a fixed chain of helpers and stores it with pGrabarResultado. The lookup functions
' return date text as yyyyMMdd or a sentinel word, and the date arithmetic here assumes the
' current culture writes dates as dd/MM/yyyy. The shown helpers open the shared oCNX connection
' when they find it closed and never close it.
Imports System.Data.OleDb
Imports System.Windows.Forms

Namespace AlteVel
Partial Module modProsesamiento
    Public Sub pProcesar()
        Dim oProcesamiento As New cProcesamiento
        Dim cmdAux As New OleDbCommand

        ' The flag is set below and cleared after the Try, so a second call returns at once
        ' instead of running a nested pass, for example one reached through the
        ' Application.DoEvents calls in the helpers. Because the Catch takes any Exception, the
        ' reset at the end is reached on failure too.
        If oAsistenciaCFG.ProcesoEnEjecucion Then
            frmPrincipal.lblInfo.Text = "Hay un proceso en ejecucion"
            Exit Sub
        End If
        oAsistenciaCFG.ProcesoEnEjecucion = True

        Try
            frmPrincipal.lblInfo.Text = "Buscando fecha ultimo proceso"
            frmPrincipal.lblInfo.Refresh()

            ' res_fecha is read back as yyyyMMdd text, or as "sinProceso" when there is none. The
            ' Mid calls below depend on that eight-character layout.
            oProcesamiento.sFechaUltimoProceso = fBuscarFechaUltimoProceso()  ' se utiliza para mostrar en la label y para comparar con la primer fichada

            frmPrincipal.lblInfo.Text = "Buscando fecha primer fichada"
            frmPrincipal.lblInfo.Refresh()


            ' Only fichadas rows with fichada_estado 'N' count, and the result is "sinFichadas"
            ' when none are pending.
            oProcesamiento.sFechaPrimerFichada = fBuscarFechaPrimerFichada() ' se usa para mostrar 

            ' This default start takes the first ten characters of Now as text and reads them back
            ' as a Date, dropping the time when the culture writes dates as dd/MM/yyyy. It
            ' survives only when there is neither a stored result nor a pending row, so then only
            ' today is processed.
            oProcesamiento.dFechaProcesamiento = Mid(Now, 1, 10)
            Dim flagRecalcular As Boolean = False

            ' With no stored results, the oldest pending row sets the start day. Otherwise
            ' processing resumes the day after the newest result, and that last day is
            ' recalculated first.
            If oProcesamiento.sFechaUltimoProceso = "sinProceso" Then
                If oProcesamiento.sFechaPrimerFichada <> "sinFichadas" Then
                    ' Rebuilds yyyyMMdd as dd/MM/yyyy text for CDate: characters 7-8 give the day,
                    ' 5-6 the month and 1-4 the year.
                    oProcesamiento.dFechaProcesamiento = CDate(Mid(oProcesamiento.sFechaPrimerFichada, 7, 2) + "/" + Mid(oProcesamiento.sFechaPrimerFichada, 5, 2) + "/" + Mid(oProcesamiento.sFechaPrimerFichada, 1, 4))
                End If
            Else
                ' AddDays(1) keeps the loop below from generating the already-stored day again.
                ' That day only goes through pRecalcularAnormalidadesUltimoProceso.
                oProcesamiento.dFechaProcesamiento = CDate(Mid(oProcesamiento.sFechaUltimoProceso, 7, 2) + "/" + Mid(oProcesamiento.sFechaUltimoProceso, 5, 2) + "/" + Mid(oProcesamiento.sFechaUltimoProceso, 1, 4)).AddDays(1)
                flagRecalcular = True
            End If

            If flagRecalcular Then
                pRecalcularAnormalidadesUltimoProceso(oProcesamiento.sFechaUltimoProceso, oCNX)
            End If

            ' dFechaProcesamiento carries no time part, so today still passes the test against
            ' Now. When the newest result is already today, the start is tomorrow and no day is
            ' generated, but pending rows are still handled after MBR.
            If oProcesamiento.dFechaProcesamiento <= Now Then

                oProcesamiento.CargarListaPersonas(oCNX)

                ' With no people, the jump to MBR skips the day loop while still reaching the
                ' pending-row handling.
                If oProcesamiento.ListaPersonas.Count = 0 Then
                    MessageBox.Show("No hay personas ni registraciones para procesar.", "Verifique", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    GoTo MBR
                End If


                ' Each pass generates one calendar day for everyone in ListaPersonas and then
                ' advances a day, so a gap since the last run is filled day by day up to and
                ' including today.
                While oProcesamiento.dFechaProcesamiento <= Now
                    frmPrincipal.lblProcesando.Text = "Generando resultados fecha " & oProcesamiento.dFechaProcesamiento.ToString
                    frmPrincipal.lblInfo.Refresh()
                    pGenerarResultados(oProcesamiento, oCNX)



                    ' sumarle un dia a la fecha
                    oProcesamiento.dFechaProcesamiento = oProcesamiento.dFechaProcesamiento.AddDays(1)
                End While
            End If
' Reached both after the day loop and from the empty-list jump. The pending date is read again
' here, and pending rows are loaded and passed to pProcesarFichadas only when at least one
' remains.
MBR:
            ' se vuelve a buscar la primer fichada
            oProcesamiento.sFechaPrimerFichada = fBuscarFechaPrimerFichada()

            ' se vuelven a procesar las fichadas pendientes
            If oProcesamiento.sFechaPrimerFichada <> "sinFichadas" Then
                oProcesamiento.CargarListaFichadas(oCNX)
                pProcesarFichadas(oProcesamiento, oCNX)
            End If

        Catch ex As Exception
            ' Any failure ends the whole run with this message. Days finished before it keep their
            ' rows, since pGrabarResultado writes each row as soon as it is built.
            MessageBox.Show("Error: " + ex.Message, "Rutina pProcesar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End Try

        oAsistenciaCFG.ProcesoEnEjecucion = False

        ' Prefixes whatever status the last step left in the label, so the user sees the final
        ' message of the run.
        frmPrincipal.lblInfo.Text = "Ultima ope: " & frmPrincipal.lblInfo.Text
    End Sub

    ''' <summary>
    ''' MAX works as "newest" because pGrabarResultado stores res_fecha as yyyyMMdd text, whose sort
    ''' order matches calendar order.
    ''' </summary>
    Public Function fBuscarFechaUltimoProceso() As String
        Dim cmdLocal As New OleDbCommand
        Dim rsLocal As OleDbDataReader
        Dim sRetorno As String = "sinProceso"

        cmdLocal.CommandText = "select max(res_fecha) as maxFecha from resultados"
        cmdLocal.Connection = oCNX

        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            rsLocal = cmdLocal.ExecuteReader
            While rsLocal.Read
                ' The query always returns one row. On an empty table the value is NULL, nothing
                ' is assigned, and "sinProceso" is kept. Any
                ' other error also returns the sentinel.
                If IsDBNull(rsLocal("maxfecha")) = False Then : sRetorno = rsLocal("maxfecha") : End If
            End While
            ' Closing the reader frees the shared connection for the next command issued on oCNX.
            rsLocal.Close()

        Catch ex As Exception

        End Try

        Return sRetorno
    End Function

    ''' <summary>
    ''' Same pattern as fBuscarFechaUltimoProceso, but over pending fichadas rows. An error is
    ''' swallowed and reported as "sinFichadas", which pProcesar treats as nothing pending.
    ''' </summary>
    Public Function fBuscarFechaPrimerFichada() As String

        Dim cmdLocal As New OleDbCommand
        Dim rsLocal As OleDbDataReader
        Dim sRetorno As String = "sinFichadas"

        cmdLocal.CommandText = "select min(fichada_fecha) as minFecha from fichadas where fichada_estado = 'N'"
        cmdLocal.Connection = oCNX

        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If


            rsLocal = cmdLocal.ExecuteReader
            While rsLocal.Read
                ' Lets the form repaint and handle input while the reader is open.
                Application.DoEvents()
                If IsDBNull(rsLocal("minfecha")) = False Then : sRetorno = rsLocal("minfecha") : End If
            End While

            rsLocal.Close()

        Catch ex As Exception

        End Try

        Return sRetorno

    End Function

    ''' <summary>
    ''' Handles the single day held in oProcesamiento.dFechaProcesamiento and writes at most one
    ''' result per person. People outside their FechaAlta..FechaBaja span or without any schedule
    ''' get no row.
    ''' </summary>
    Public Sub pGenerarResultados(ByRef oProcesamiento As cProcesamiento, ByVal cnx As OleDbConnection)
        Dim cmdAux As New OleDbCommand
        Dim oHorario As New cHorario
        Dim i As Long
        Dim idHorario As Long
        Dim fechaStr As String
        Dim oNovedad As New cNovedad
        Dim oResultado As New cResultado

        oResultado.lConceptosExpo = New List(Of cConceptoExpo)
        oHorario.Jornadas = New List(Of cJornada)

        ' Builds the day as yyyyMMdd from its dd/MM/yyyy text (characters 7-10 year, 4-5 month,
        ' 1-2 day) so it can be compared with the person's FechaAlta and FechaBaja strings.
        fechaStr = Mid(oProcesamiento.dFechaProcesamiento, 7, 4) + Mid(oProcesamiento.dFechaProcesamiento, 4, 2) + Mid(oProcesamiento.dFechaProcesamiento, 1, 2)

        For i = 0 To oProcesamiento.ListaPersonas.Count - 1
            Application.DoEvents()

            frmPrincipal.lblInfo.Text = "Generando resultados: " & oProcesamiento.dFechaProcesamiento & " " & oProcesamiento.ListaPersonas(i).Apellido & ", " & oProcesamiento.ListaPersonas(i).Nombre
            frmPrincipal.lblInfo.Refresh()

            ' Plain string comparisons work because yyyyMMdd text orders like the dates. An empty
            ' FechaBaja means no end date, so the person stays active.
            If oProcesamiento.ListaPersonas(i).FechaAlta <= fechaStr And (oProcesamiento.ListaPersonas(i).FechaBaja = "" Or oProcesamiento.ListaPersonas(i).FechaBaja >= fechaStr) Then

                ' Buscar las novedades vigentes
                oNovedad = fBuscarNovedadVigente(oProcesamiento.ListaPersonas(i).IDPersona, "H", oProcesamiento.dFechaProcesamiento, cnx)

                'BUSCA EL HORARIO DE LA PERSONA PASADO POR PARAMETRO DESDE LA LISTA DE PERSONAS
                'y Busca los datos del horario buscarDatosHorario

                If oNovedad.IDNovedad > 0 Then
                    ' A current novedad of tipo "H" replaces the person's own schedule for this
                    ' day. fBuscarNovedadVigente marks "none found" with IDNovedad -1.
                    idHorario = oNovedad.Horario
                Else
                    idHorario = oProcesamiento.ListaPersonas(i).Horario
                End If

                ' Zero or a negative id means no schedule, so nothing is built or stored for this
                ' person.
                If idHorario > 0 Then

                    ' Cargar el horario del dia de la persona en el objeto resultado
                    oResultado.Inicializar()
                    ' oResultado is one object reused for every person, with Inicializar run
                    ' before each fill. From fAsignarHorarioLaboral through
                    ' fAplicarNovedadesJustificacion the same result is passed along in a fixed
                    ' order, each helper receiving what the earlier ones filled in.
                    oResultado = fAsignarHorarioLaboral(fBuscarDatosHorario(idHorario, cnx), oProcesamiento.dFechaProcesamiento, oProcesamiento.ListaPersonas(i), oResultado)

                    oResultado.Fichadas = New List(Of cFichada)
                    oResultado.Fichadas = fAsignarFichadas(oResultado, False, cnx)

                    ' Ordernar las fichadas
                    oResultado.Fichadas = fOrdenarFichadas(oResultado.Fichadas)

                    ' Asignar las entradas y salidas
                    oResultado = fAsignarEntradasSalidas(oResultado, oProcesamiento.ListaPersonas(i))

                    ' verificar si hay un feriado el dia a procesar  
                    oResultado = fBuscarFeriado(oResultado, oProcesamiento.ListaPersonas(i).IDPersona, cnx)
                    ' _______________________________________________________________________________________
                    ' Calcular las anormalidades
                    oResultado = fCalcularAnormalidades(oResultado, oProcesamiento.ListaPersonas(i), cnx)
                    ' _______________________________________________________________________________________

                    ' Asignar novedades
                    oResultado = fAplicarNovedadesJustificacion(oResultado, cnx)

                    ' Stored only after the whole chain has run, so the row reflects every step
                    ' above.
                    pGrabarResultado(oResultado, cnx)

                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Returns the novedad of the given tipo whose nov_desdestr..nov_hastastr range contains the
    ''' day, either linked to the person through rel_novedad_persona or marked nov_afecta = 'E'.
    ''' fecha is expected as dd/MM/yyyy text, so a Date argument is converted using the current
    ''' culture.
    ''' </summary>
    Public Function fBuscarNovedadVigente(idPersona As Long, tipo As String, fecha As String, ByVal cnx As OleDbConnection) As cNovedad
        Dim oNovedad As New cNovedad
        Dim rsLocal As OleDbDataReader
        Dim cmdLocal As New OleDbCommand
        Dim desdeStr As String

        desdeStr = Mid(fecha, 7, 4) + Mid(fecha, 4, 2) + Mid(fecha, 1, 2)
        ' -1 is the not-found marker that pGenerarResultados tests with IDNovedad > 0.
        oNovedad.IDNovedad = -1

        cmdLocal.CommandText = "select * from novedades where nov_desdestr <= ? and nov_hastastr >= ? and (idnovedad in (select idnovedad from rel_novedad_persona where idpersona = " + CStr(idPersona) + ") or  nov_afecta = 'E') and  nov_tipo = ? order by idnovedad asc"
        ' OleDb binds ? marks by position, not by name, so these three must stay in this order.
        ' The same yyyyMMdd value feeds both range bounds because the range has to include that
        ' single day.
        cmdLocal.Parameters.AddWithValue("@desde", If(desdeStr, ""))
        cmdLocal.Parameters.AddWithValue("@hasta", If(desdeStr, ""))
        cmdLocal.Parameters.AddWithValue("@tipo", If(tipo, ""))
        cmdLocal.Connection = cnx
        Try
            If cnx.State = ConnectionState.Closed Then
                cnx.Open()
            End If


            rsLocal = cmdLocal.ExecuteReader

            ' Rows arrive in ascending idnovedad, and each row overwrites only the fields it has
            ' non-null. With several matches the highest idnovedad wins, while a null column keeps
            ' the value from an earlier row.
            While rsLocal.Read
                Application.DoEvents()
                If IsDBNull(rsLocal("nov_afecta")) = False Then : oNovedad.Afecta = rsLocal("nov_afecta") : End If
                If IsDBNull(rsLocal("nov_anormalidad")) = False Then : oNovedad.Anormalidad = rsLocal("nov_anormalidad") : End If
                If IsDBNull(rsLocal("nov_descripcion")) = False Then : oNovedad.Descripcion = rsLocal("nov_descripcion") : End If
                If IsDBNull(rsLocal("nov_desde")) = False Then : oNovedad.Desde = rsLocal("nov_desde") : End If
                If IsDBNull(rsLocal("nov_desdestr")) = False Then : oNovedad.DesdeStr = rsLocal("nov_desdestr") : End If
                If IsDBNull(rsLocal("nov_hasta")) = False Then : oNovedad.Hasta = rsLocal("nov_hasta") : End If
                If IsDBNull(rsLocal("nov_hastastr")) = False Then : oNovedad.HastaStr = rsLocal("nov_hastastr") : End If
                If IsDBNull(rsLocal("nov_horario")) = False Then : oNovedad.Horario = rsLocal("nov_horario") : End If
                If IsDBNull(rsLocal("idnovedad")) = False Then : oNovedad.IDNovedad = rsLocal("idnovedad") : End If
                If IsDBNull(rsLocal("nov_justificacion")) = False Then : oNovedad.Justificacion = rsLocal("nov_justificacion") : End If
                If IsDBNull(rsLocal("nov_tipo")) = False Then : oNovedad.Tipo = rsLocal("nov_tipo") : End If
                If IsDBNull(rsLocal("nov_fer_cruce_dia")) = False Then : oNovedad.FeraidoCruzaDia = rsLocal("nov_fer_cruce_dia") : End If
                If IsDBNull(rsLocal("nov_fer_paga_normales")) = False Then : oNovedad.FeriadoPagaNormales = rsLocal("nov_fer_paga_normales") : End If
                If IsDBNull(rsLocal("nov_fer_paga_extras")) = False Then : oNovedad.FeriadoPagaExtras = rsLocal("nov_fer_paga_extras") : End If
            End While

            rsLocal.Close()

        Catch ex As Exception
            ' After an error the caller still gets the object, which holds -1 unless a row was
            ' read before the failure.
            MessageBox.Show(ex.Message, "fBuscarNovedadVigente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return oNovedad
    End Function

    ''' <summary>
    ''' Returns the index in horario.Jornadas of the jornada that applies on dFecha, or -1. Types
    ''' "1" to "3" pick by weekday; any other type treats the jornadas as a repeating rotation
    ''' starting on sInicio, given as yyyyMMdd.
    ''' </summary>
    Public Function fBuscarIndiceJornadaDia(horario As cHorario, dFecha As Date, sInicio As String) As Integer
        Dim i, retorno, dif, tDias, nDias, nDia As Integer
        Dim fInicio As Date
        Dim flagBusco As Boolean


        retorno = -1
        Try
            ' A Jornadas list that is Nothing throws here and is caught, so both a missing and an
            ' empty list return -1.
            If horario.Jornadas.Count < 1 Then
                GoTo cError
            End If
        Catch ex As Exception
            GoTo cError
        End Try

        If horario.Tipo = "1" Or horario.Tipo = "2" Or horario.Tipo = "3" Then
            ' Monday maps to 1 and Sunday to 7, which is the character position for that weekday
            ' in DiasStr.
            Select Case dFecha.DayOfWeek

                Case System.DayOfWeek.Monday
                    nDia = 1
                Case System.DayOfWeek.Tuesday
                    nDia = 2
                Case System.DayOfWeek.Wednesday
                    nDia = 3
                Case System.DayOfWeek.Thursday
                    nDia = 4
                Case System.DayOfWeek.Friday
                    nDia = 5
                Case System.DayOfWeek.Saturday
                    nDia = 6
                Case System.DayOfWeek.Sunday
                    nDia = 7
                Case Else
                    nDia = 0
            End Select
            If nDia <> 0 Then

                ' The loop does not stop at the first match, so when several jornadas cover the
                ' same weekday the last one wins. Example: DiasStr "1111100" matches Friday
                ' (position 5) but not Saturday (position 6).
                For i = 0 To horario.Jornadas.Count - 1
                    If Mid(horario.Jornadas(i).DiasStr, nDia, 1) = "1" Then
                        retorno = i
                    End If
                Next
            End If
        Else
            ' The rotation start must be non-empty and numeric, otherwise -1 is returned.
            If sInicio = "" Or IsNumeric(sInicio) = False Then
                GoTo cError
            End If

            fInicio = CDate(Mid(sInicio, 7, 2) + "/" + Mid(sInicio, 5, 2) + "/" + Mid(sInicio, 1, 4))

            ' Days before the rotation start get -1.
            If fInicio <= dFecha Then

                ' cuenta la cantidad de dias desde el inicio a la fecha_a_emitir
                dif = DateDiff(DateInterval.Day, fInicio, dFecha, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1)

                ' calcula la cantidad de dias del ciclo
                tDias = 0
                ' Each DiaNum is how many consecutive days that jornada lasts, and the sum is the
                ' cycle length. A sum of zero makes the Mod below throw DivideByZeroException,
                ' which this function does not catch.
                For i = 0 To horario.Jornadas.Count - 1
                    tDias = tDias + horario.Jornadas(i).DiaNum
                Next

                ' calcula el dia del ciclo a procesar
                nDias = dif Mod tDias

                ' Walks the running day totals until one exceeds the position in the cycle.
                ' Example: DiaNum 2, 2, 3 give a 7-day cycle; 10 days after the start, 10 Mod 7 =
                ' 3; totals run 2 then 4, and 4 > 3 selects index 1.
                tDias = 0 : i = 0 : flagBusco = False

                While flagBusco = False
                    tDias = tDias + horario.Jornadas(i).DiaNum
                    If tDias > nDias Then
                        retorno = i
                        flagBusco = True
                    End If
                    i = i + 1
                    If i > horario.Jornadas.Count - 1 Then
                        flagBusco = True
                    End If
                End While
            End If
        End If
cError:
        Return retorno
    End Function

    ''' <summary>
    ''' Copies schedule-wide settings from fHorario and per-person flags from fPersona, then the
    ''' times of the jornada for dFecha. Format with "yyyyMMdd" yields the same digits whatever the
    ''' culture's date order.
    ''' </summary>
    Public Function fAsignarHorarioLaboral(ByVal fHorario As cHorario, dFecha As Date, ByVal fPersona As persona, ByVal auxResultado As cResultado) As cResultado
        Dim i As Integer

        auxResultado.idHorario = fHorario.idHorario
        auxResultado.Calculo = fHorario.Calculo
        auxResultado.Fecha = Format(dFecha, "yyyyMMdd")
        auxResultado.idPersona = fPersona.IDPersona
        auxResultado.PausaDescontar = fHorario.PausaDdescontar
        auxResultado.PausaPagaExtras = fHorario.PausaPagaExtras
        auxResultado.TipoHorario = fHorario.Tipo
        auxResultado.tolE1 = fHorario.TolE1
        auxResultado.tolE2 = fHorario.TolE2
        auxResultado.tolS1 = fHorario.TolS1
        auxResultado.tolS2 = fHorario.TolS2
        auxResultado.AutorizacionExtras = fPersona.Extras
        auxResultado.SabadoIngles = fPersona.SabadoIngles
        auxResultado.PrimeraUltima = fPersona.PrimeraUltima

        ' corresponde el indice de la jornada en que se encuentra

        i = fBuscarIndiceJornadaDia(fHorario, dFecha, fPersona.InicioRotacion)
        ' i is -1 when no jornada applies, such as a weekday unmarked in every DiasStr or a day
        ' before the rotation start.
        If i >= 0 Then
            auxResultado.E1 = fHorario.Jornadas(i).E1
            auxResultado.E2 = fHorario.Jornadas(i).E2
            auxResultado.S1 = fHorario.Jornadas(i).S1
            auxResultado.S2 = fHorario.Jornadas(i).S2
            auxResultado.ExE = fHorario.Jornadas(i).ExE
            auxResultado.ExS = fHorario.Jornadas(i).ExS
            auxResultado.Ext1 = fHorario.Jornadas(i).Ext1
            auxResultado.Ext2 = fHorario.Jornadas(i).Ext2
            auxResultado.Ext3 = fHorario.Jornadas(i).Ext3
            auxResultado.PauE = fHorario.Jornadas(i).PausaE
            auxResultado.PauS = fHorario.Jornadas(i).PausaS
            auxResultado.PauT = fHorario.Jornadas(i).PausaTiempo
            auxResultado.Cantidad1 = fHorario.Jornadas(i).Cantidad1
            auxResultado.Cantidad2 = fHorario.Jornadas(i).Cantidad2
            auxResultado.Cantidad3 = fHorario.Jornadas(i).Cantidad3
            auxResultado.EntradaTope = fHorario.Jornadas(i).EntradaTope
            auxResultado.Concepto1 = fHorario.Jornadas(i).Concepto1
            auxResultado.Concepto2 = fHorario.Jornadas(i).Concepto2
            auxResultado.Concepto3 = fHorario.Jornadas(i).Concepto3
            auxResultado.CambioDia = fHorario.Jornadas(i).CambioDia
        Else
            ' With no jornada, times get -9999, the Ext and Concepto fields -1, and quantities and
            ' pause time 0. pGrabarResultado stores these values as they are.
            auxResultado.E1 = -9999
            auxResultado.E2 = -9999
            auxResultado.S1 = -9999
            auxResultado.S2 = -9999
            auxResultado.ExE = -9999
            auxResultado.ExS = -9999
            auxResultado.Ext1 = -1
            auxResultado.Ext2 = -1
            auxResultado.Ext3 = -1
            auxResultado.PauE = -9999
            auxResultado.PauS = -9999
            auxResultado.PauT = 0
            auxResultado.Cantidad1 = 0
            auxResultado.Cantidad2 = 0
            auxResultado.Cantidad3 = 0
            auxResultado.EntradaTope = -9999
            auxResultado.Concepto1 = -1
            auxResultado.Concepto2 = -1
            auxResultado.Concepto3 = -1
            auxResultado.CambioDia = 0
        End If


        Return auxResultado
    End Function

    ''' <summary>
    ''' Inserts one resultados row, reads back its idresultado and stores the result's Fichadas in
    ''' fichadasresultado under that id. Numeric fields are written into the SQL text directly,
    ''' while text fields go through parameters.
    ''' </summary>
    Public Sub pGrabarResultado(ByVal resultado As cResultado, ByVal cnx As OleDbConnection)
        Dim cmd As New OleDbCommand
        Dim rs As OleDbDataReader
        Dim i As Integer

        cmd.Connection = cnx
        cmd.CommandText = "insert into resultados (res_fecha, res_idpersona, res_tipo_horario, res_calculo, res_tole1, res_tole2, res_tols1, res_tols2, res_pausa_descontar, res_pausa_paga_extras, res_e1, res_e2, res_s1, res_s2, res_exe, res_exs, res_paue, res_paus, res_paut, res_ext1, res_ext2, res_ext3, res_anore1, res_anore2, res_anors1, res_anors2, res_cantidad1, res_cantidad2, res_cantidad3, res_concepto1, res_concepto2, res_concepto3, res_entrada_tope, res_feriadoextras,  res_feriadonormales, res_autorizacion_extras, res_idferiado, res_justificacion1, res_justificacion2, res_justificacion3, res_justificacion4, res_cambio_dia,  res_idhorario, res_sabado_ingles, res_primera_ultima, res_feriado_cruce_dia, res_feriado_manana) values (?, " & resultado.idPersona & ", ?, ?, " & resultado.tolE1 & ", " & resultado.tolE2 & ", " & resultado.tolS1 & ", " & resultado.tolS2 & ", ?, ?, " & resultado.E1 & ", " & resultado.E2 & ", " & resultado.S1 & ", " & resultado.S2 & ", " & resultado.ExE & ", " & resultado.ExS & ", " & resultado.PauE & ", " & resultado.PauS & ", " & resultado.PauT & ", " & resultado.Ext1 & ", " & resultado.Ext2 & ", " & resultado.Ext3 & ", ?, ?, ?, ?," & resultado.Cantidad1 & "," & resultado.Cantidad2 & "," & resultado.Cantidad3 & "," & resultado.Concepto1 & "," & resultado.Concepto2 & "," & resultado.Concepto3 & "," & resultado.EntradaTope & ",?,?,?," & resultado.idFeriado & ", " & resultado.justificacion1 & ", " & resultado.justificacion2 & ", " & resultado.justificacion3 & ", " & resultado.justificacion4 & ", " & resultado.CambioDia & ", " & resultado.idHorario & ",?,?,?,?)"
        ' OleDb matches these sixteen parameters to the ? marks by position, so they must follow
        ' the ? order in the column list. That means fecha, tipo and calculo first, the four
        ' anomaly codes after res_ext3, and the last four at the end.
        cmd.Parameters.AddWithValue("@fecha", If(resultado.Fecha, ""))
        cmd.Parameters.AddWithValue("@tipohorario", If(resultado.TipoHorario, ""))
        cmd.Parameters.AddWithValue("@calculo", If(resultado.Calculo, ""))
        cmd.Parameters.AddWithValue("@pausadescontar", If(resultado.PausaDescontar, ""))
        cmd.Parameters.AddWithValue("@pausapagaextras", If(resultado.PausaPagaExtras, ""))
        cmd.Parameters.AddWithValue("@anore1", If(resultado.AnorE1, ""))
        cmd.Parameters.AddWithValue("@anore2", If(resultado.AnorE2, ""))
        cmd.Parameters.AddWithValue("@anors1", If(resultado.AnorS1, ""))
        cmd.Parameters.AddWithValue("@anors2", If(resultado.AnorS2, ""))
        cmd.Parameters.AddWithValue("@feriadoextras", If(resultado.FeriadoExtras, ""))
        cmd.Parameters.AddWithValue("@feriadonormales", If(resultado.FeriadoNormales, ""))
        cmd.Parameters.AddWithValue("@autorizacionextras", If(resultado.AutorizacionExtras, ""))
        cmd.Parameters.AddWithValue("@sabadoingles", If(resultado.SabadoIngles, ""))
        cmd.Parameters.AddWithValue("@primeraultima", If(resultado.PrimeraUltima, ""))
        cmd.Parameters.AddWithValue("@feriadocruzadia", If(resultado.FeriadoCruzaDia, ""))
        cmd.Parameters.AddWithValue("@feriadomanana", If(resultado.FeriadoManana, ""))

        Try
            If cnx.State = ConnectionState.Closed Then
                cnx.Open()
            End If

            ' When no row is affected, the id lookup and the Fichadas inserts are skipped and only
            ' a warning is shown.
            If cmd.ExecuteNonQuery > 0 Then
                ' Buscar el id para las fichadas vinculadas
                cmd.CommandText = "select idresultado from resultados where res_fecha = ? and res_idpersona = " & resultado.idPersona
                ' The command is reused, so the old parameters must be cleared, otherwise they
                ' would bind to the new ? marks by position.
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@fecha", If(resultado.Fecha, ""))
                rs = cmd.ExecuteReader()

                While rs.Read
                    resultado.ID = rs("idresultado")
                End While

                rs.Close()

                ' Grabar las fichadas vinculadas
                For i = 0 To resultado.Fichadas.Count - 1
                    ' One insert per entry in resultado.Fichadas, keyed by the id read above; an
                    ' empty list writes no rows.
                    cmd.CommandText = "insert into fichadasresultado (idresultado, fichada_res_fecha, fichada_res_hora) values (" + CStr(resultado.ID) + ",?,?)"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@fecha", If(resultado.Fichadas(i).Fecha, ""))
                    cmd.Parameters.AddWithValue("@hora", CStr(resultado.Fichadas(i).Hora))
                    cmd.ExecuteNonQuery()
                Next
            Else
                MessageBox.Show("No se puedo generar el resutlado", "Procedimiento Grabar Resultado", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If


        Catch ex As Exception
            ' Errors are shown together with the failing SQL and not rethrown, so
            ' pGenerarResultados goes on with the next person.
            MessageBox.Show("error en pgrabarresultado = " + ex.Message)
            MessageBox.Show(cmd.CommandText)
        End Try

    End Sub


End Module
End Namespace
