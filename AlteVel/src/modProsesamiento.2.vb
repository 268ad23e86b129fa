' Loads a day's attendance result and gathers the clock punches that belong to it, using an OleDb
' connection passed in by the caller. That connection is opened here if it is closed and left open
' afterwards. fBuscarResultado rebuilds a cResultado from one resultados row plus its stored
' punches from fichadasresultado. fAsignarFichadas takes such a result, works out a date and
' minute window around its scheduled times, reads the person's punches inside that window in
' order, and flags each one read as 'S'. Times are minutes of the day (0 to 1439), and -9999 marks
' an unset time.
Imports System.Data.OleDb
Namespace AlteVel
Partial Module modProsesamiento

    ''' <summary>
    ''' Returns the person's punches inside the result's search window. With bReproceso False only
    ''' punches still in state 'N' are read; otherwise all of them are. Every returned punch is set
    ''' to 'S', so later non-reprocess calls skip it.
    ''' </summary>
    Function fAsignarFichadas(ByVal fResultado As cResultado, ByVal bReproceso As Boolean, cnx As OleDbConnection) As List(Of cFichada)
        Dim comando As New OleDbCommand
        Dim lector As OleDbDataReader = Nothing
        Dim lFichadas As New List(Of cFichada)
        Dim fichada As cFichada
        Dim fDesde, fHasta As String
        Dim horaDesde As Integer
        Dim horaHasta As Integer
        Dim sSql As String
        Dim i As Integer
        ' bHacerWhile becomes False only when both ExE and E1 are unset; the query is then skipped
        ' and an empty list is returned.
        Dim bHacerWhile As Boolean = True

        ' SI NO ES REPROCESO BUSCA SOLO LOS SIN PROCESAR
        If Not bReproceso Then
            ' 'N' marks punches not yet assigned; the update at the end of the search switches
            ' them to 'S'.
            sSql = "select * from fichadas where fichada_idpersona = " & fResultado.idPersona _
                  & " and fichada_estado = 'N'"

        Else ' SI ES REPROCESO BUSCA TODAS LAS FICHADAS
            sSql = "select * from fichadas where fichada_idpersona = " & fResultado.idPersona

        End If
        ' Both ends of the window start on the result's own date; the steps below move an end one
        ' day back or forward when its minute bound wraps past midnight.
        fDesde = fResultado.Fecha
        fHasta = fResultado.Fecha
        ' Types 1, 2, 4 and 5 build the window from the scheduled entry and exit times widened by
        ' ExtensionBusqueda on both sides; any other type uses CambioDia as the day boundary
        ' instead.
        If fResultado.TipoHorario = "2" Or fResultado.TipoHorario = "1" Or fResultado.TipoHorario = "5" _
                Or fResultado.TipoHorario = "4" Then
            '+-+- HORARIO DE DESCANSO HORAS TRABAJADAS +-+-+

            '----- BUSQUEDA DESDE ----

            '  Si el horario no es de 4 lectoras , obtengo la menor hora entre el exE si existe y el E1
            '  Si el horario es de 4 lectoras , obtengo la menor hora entre el exE y E1 , la primera que tengo menos
            '  la extension de busqueda
            '--- Por defecto saco la extension de búsqueda ---
            '  Obtengo el menor de los valores de ex1 o e1
            If fResultado.ExE = -9999 And fResultado.E1 = -9999 Then
                ' With no entry time there is nothing to anchor the window, so no search is run
                ' for this result.
                bHacerWhile = False
            ElseIf fResultado.ExE = -9999 And fResultado.E1 <> -9999 _
                    Or fResultado.E1 <= fResultado.ExE And fResultado.E1 > -9999 Then
                ' VB evaluates And before Or, so E1 is chosen when ExE is unset, or when E1 is set
                ' and not later than ExE; a tie goes to E1.
                horaDesde = fResultado.E1
            ElseIf fResultado.ExE <> -9999 And fResultado.E1 = -9999 _
                    Or fResultado.ExE < fResultado.E1 And fResultado.ExE > -9999 Then
                horaDesde = fResultado.ExE
            End If
            ' Example: E1 = 30 with an extension of 60 gives -30, so fDesde moves to the previous
            ' day and horaDesde becomes 1410. A result of exactly 0 stays on the same day.
            horaDesde = horaDesde - oAsistenciaCFG.ExtensionBusqueda
            If horaDesde <= 0 Then
                If horaDesde < 0 Then
                    fDesde = fDescontarDia(fDesde)
                    horaDesde = horaDesde + 1440
                End If
            End If

            '----- BUSQUEDA HASTA ---
            If fResultado.ExS > fResultado.S2 And fResultado.ExS > fResultado.S1 Then
                ' The latest of ExS, S2 and S1 is taken. An unset -9999 loses against any set
                ' time. On a tie the S2 or S1 branch is taken, which yields the same number.
                horaHasta = fResultado.ExS
            ElseIf fResultado.S2 > fResultado.S1 Then
                horaHasta = fResultado.S2
            Else
                horaHasta = fResultado.S1
            End If
            horaHasta = horaHasta + oAsistenciaCFG.ExtensionBusqueda
            ' Example: S2 = 1400 plus an extension of 60 gives 1460, which wraps to minute 20 of
            ' the next day.
            If horaHasta > 1439 Then
                fHasta = fSumarDia(fHasta)
                horaHasta = horaHasta - 1440
            End If
        Else
            ' HORA DESDE
            horaDesde = fResultado.CambioDia

            'HORA HASTA
            horaHasta = fResultado.CambioDia

            'FECHA HASTA
            If fResultado.CambioDia > 0 Then
                ' A positive CambioDia makes the window run from that minute on the result date to
                ' the same minute on the following day.
                fHasta = fSumarDia(fHasta)
            End If
        End If

        '---------------------------- BUSQUEDA --------------------------------------------------------
        If bHacerWhile Then
            ' The four branches cover windows that span the previous, current and next day; the
            ' previous and current day; the current and next day; or the current day only. In the
            ' three-day case the middle day is taken whole.
            If fDesde < (fResultado.Fecha) And (fResultado.Fecha) < fHasta Then
                sSql &= " and ((fichada_fecha = ? and fichada_hora >= " & horaDesde & " and fichada_hora <= 1439) or "
                sSql &= " (fichada_fecha = ? and fichada_hora >= 0 and fichada_hora <= 1439) or "
                sSql &= " (fichada_fecha = ? and fichada_hora >= 0 and fichada_hora <= " & horaHasta & "))"
                ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls
                ' must follow the order of the placeholders in the text. If(x, "") passes an empty
                ' string in place of Nothing.
                comando.Parameters.AddWithValue("@desde", If(fDesde, ""))
                comando.Parameters.AddWithValue("@fecha", If(fResultado.Fecha, ""))
                comando.Parameters.AddWithValue("@hasta", If(fHasta, ""))
            ElseIf fDesde < (fResultado.Fecha) And (fResultado.Fecha) = fHasta Then
                sSql &= " and ((fichada_fecha = ? and fichada_hora >= " & horaDesde & " and fichada_hora <= 1439) or "
                sSql &= " (fichada_fecha = ? and fichada_hora >= 0 and fichada_hora <= " & horaHasta & "))"
                comando.Parameters.AddWithValue("@desde", If(fDesde, ""))
                comando.Parameters.AddWithValue("@fecha", If(fResultado.Fecha, ""))
            ElseIf fDesde = (fResultado.Fecha) And (fResultado.Fecha) < fHasta Then
                sSql &= " and ((fichada_fecha = ? and fichada_hora >= " & horaDesde & " and fichada_hora <= 1439) or "
                sSql &= " (fichada_fecha = ? and fichada_hora >= 0 and fichada_hora <= " & horaHasta & "))"
                comando.Parameters.AddWithValue("@fecha", If(fResultado.Fecha, ""))
                comando.Parameters.AddWithValue("@hasta", If(fHasta, ""))
            Else
                sSql &= " and fichada_fecha = ? and fichada_hora >= " & horaDesde & " and fichada_hora <= " & horaHasta
                comando.Parameters.AddWithValue("@fecha", If(fResultado.Fecha, ""))
            End If
            ' Sorting by date and then by minute returns the punches in chronological order,
            ' including across midnight.
            sSql &= " order by fichada_fecha asc, fichada_hora asc"

            comando.CommandText = sSql
            comando.Connection = cnx

            Try
                If cnx.State = ConnectionState.Closed Then cnx.Open()
                lector = comando.ExecuteReader

                Do While lector.Read
                    ' DoEvents keeps the form responsive while rows are read.
                    Application.DoEvents()
                    fichada = New cFichada
                    fichada.Fecha = lector("fichada_fecha")
                    fichada.Hora = lector("fichada_hora")
                    fichada.id = lector("idfichada")
                    lFichadas.Add(fichada)
                Loop
                ' The reader is closed before the same command and connection are reused for the
                ' updates.
                lector.Close()
                ' Clearing the date parameters keeps them from being sent with the update
                ' statements, which have no placeholders.
                comando.Parameters.Clear()
                ' Each punch is marked with its own statement. If one update fails, the catch
                ' reports it, earlier updates remain, and the full list is still returned.
                For i = 0 To lFichadas.Count - 1
                    comando.CommandText = "update fichadas set fichada_estado = 'S' where idfichada = " & lFichadas(i).id
                    comando.ExecuteNonQuery()
                Next

            Catch ex As Exception


                ' After an error the list is still returned, holding whatever rows were read
                ' before the failure.
                MessageBox.Show(ex.Message & ". Ultimo comando: " & comando.CommandText, "Funcion Asignacion de fichadas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Closes the reader only when an exception left it open.
                If lector IsNot Nothing AndAlso Not lector.IsClosed Then lector.Close()
            End Try
        End If
        Return lFichadas
    End Function


    ''' <summary>
    ''' Rebuilds the result with the given idresultado, together with its stored punches sorted by
    ''' fOrdenarFichadas. On error a message box is shown and the partly filled object is returned.
    ''' </summary>
    Function fBuscarResultado(ByVal ID As Long, cnx As OleDbConnection) As cResultado
        Dim resultado As New cResultado
        Dim comando As New OleDbCommand
        Dim lector As OleDbDataReader = Nothing

        resultado.lConceptosExpo = New List(Of cConceptoExpo)
        ' Fields whose column is NULL keep whatever value they have after Inicializar, except the
        ' newer columns, which get explicit defaults below.
        resultado.Inicializar()

        comando.CommandText = "select * from resultados where idresultado = " & ID
        comando.Connection = cnx
        Try
            If cnx.State = ConnectionState.Closed Then cnx.Open()
            lector = comando.ExecuteReader


            ' Each row read overwrites the fields, so if several rows match, the last one wins. If
            ' no row matches, resultado.ID is never assigned here.
            Do While lector.Read
                resultado.ID = ID
                If Not IsDBNull(lector("res_anore1")) Then resultado.AnorE1 = lector("res_anore1")
                If Not IsDBNull(lector("res_anore2")) Then resultado.AnorE2 = lector("res_anore2")
                If Not IsDBNull(lector("res_anors1")) Then resultado.AnorS1 = lector("res_anors1")
                If Not IsDBNull(lector("res_anors2")) Then resultado.AnorS2 = lector("res_anors2")
                If Not IsDBNull(lector("res_calculo")) Then resultado.Calculo = lector("res_calculo")
                If Not IsDBNull(lector("res_cantidad1")) Then resultado.Cantidad1 = lector("res_cantidad1")
                If Not IsDBNull(lector("res_cantidad2")) Then resultado.Cantidad2 = lector("res_cantidad2")
                If Not IsDBNull(lector("res_cantidad3")) Then resultado.Cantidad3 = lector("res_cantidad3")
                If Not IsDBNull(lector("res_concepto1")) Then resultado.Concepto1 = lector("res_concepto1")
                If Not IsDBNull(lector("res_concepto2")) Then resultado.Concepto2 = lector("res_concepto2")
                If Not IsDBNull(lector("res_concepto3")) Then resultado.Concepto3 = lector("res_concepto3")
                If Not IsDBNull(lector("res_e1")) Then resultado.E1 = lector("res_e1")
                If Not IsDBNull(lector("res_e2")) Then resultado.E2 = lector("res_e2")
                If Not IsDBNull(lector("res_entrada_tope")) Then resultado.EntradaTope = lector("res_entrada_tope")
                If Not IsDBNull(lector("res_cambio_dia")) Then resultado.CambioDia = lector("res_cambio_dia")
                If Not IsDBNull(lector("res_exe")) Then resultado.ExE = lector("res_exe")
                If Not IsDBNull(lector("res_exs")) Then resultado.ExS = lector("res_exs")
                If Not IsDBNull(lector("res_ext1")) Then resultado.Ext1 = lector("res_ext1")
                If Not IsDBNull(lector("res_ext2")) Then resultado.Ext2 = lector("res_ext2")
                If Not IsDBNull(lector("res_ext3")) Then resultado.Ext3 = lector("res_ext3")
                If Not IsDBNull(lector("res_fecha")) Then resultado.Fecha = lector("res_fecha")
                If Not IsDBNull(lector("res_idferiado")) Then resultado.idFeriado = lector("res_idferiado")
                If Not IsDBNull(lector("res_feriadoextras")) Then resultado.FeriadoExtras = lector("res_feriadoextras")
                If Not IsDBNull(lector("res_feriadonormales")) Then resultado.FeriadoNormales = lector("res_feriadonormales")
                If Not IsDBNull(lector("res_idpersona")) Then resultado.idPersona = lector("res_idpersona")
                If Not IsDBNull(lector("res_paue")) Then resultado.PauE = lector("res_paue")
                If Not IsDBNull(lector("res_paus")) Then resultado.PauS = lector("res_paus")
                If Not IsDBNull(lector("res_pausa_descontar")) Then resultado.PausaDescontar = lector("res_pausa_descontar")
                If Not IsDBNull(lector("res_paut")) Then resultado.PauT = lector("res_paut")
                If Not IsDBNull(lector("res_s1")) Then resultado.S1 = lector("res_s1")
                If Not IsDBNull(lector("res_s2")) Then resultado.S2 = lector("res_s2")
                If Not IsDBNull(lector("res_tipo_horario")) Then resultado.TipoHorario = lector("res_tipo_horario")
                If Not IsDBNull(lector("res_tole1")) Then resultado.tolE1 = lector("res_tole1")
                If Not IsDBNull(lector("res_tole2")) Then resultado.tolE2 = lector("res_tole2")
                If Not IsDBNull(lector("res_tols1")) Then resultado.tolS1 = lector("res_tols1")
                If Not IsDBNull(lector("res_tols2")) Then resultado.tolS2 = lector("res_tols2")
                If Not IsDBNull(lector("res_justificacion1")) Then resultado.justificacion1 = lector("res_justificacion1")
                If Not IsDBNull(lector("res_justificacion2")) Then resultado.justificacion2 = lector("res_justificacion2")
                If Not IsDBNull(lector("res_justificacion3")) Then resultado.justificacion3 = lector("res_justificacion3")
                If Not IsDBNull(lector("res_justificacion4")) Then resultado.justificacion4 = lector("res_justificacion4")
                ' NUEVOS CAMPOS
                If Not IsDBNull(lector("res_autorizacion_extras")) Then resultado.AutorizacionExtras = lector("res_autorizacion_extras") Else resultado.AutorizacionExtras = "N"
                ' Flags default to "N" and the observation to an empty string when their columns
                ' are NULL.
                If Not IsDBNull(lector("res_observacion")) Then resultado.Observacion = lector("res_observacion") Else resultado.Observacion = ""
                If Not IsDBNull(lector("res_idhorario")) Then resultado.idHorario = lector("res_idhorario")

                ' NUEVO CAMPO HORARIO_SABADO_INGLES
                If Not IsDBNull(lector("res_sabado_ingles")) Then resultado.SabadoIngles = lector("res_sabado_ingles") Else resultado.SabadoIngles = "N"
                ' NUEVO CAMPO PRIMERA_ULTIMA
                If Not IsDBNull(lector("res_primera_ultima")) Then resultado.PrimeraUltima = lector("res_primera_ultima") Else resultado.PrimeraUltima = "N"
                ' NUEVO CAMPO FERIADO_QUE_CRUZA_DIA
                If Not IsDBNull(lector("res_feriado_cruce_dia")) Then resultado.FeriadoCruzaDia = lector("res_feriado_cruce_dia") Else resultado.FeriadoCruzaDia = "N"
                ' NUEVO CAMPO FERIADO_CUENTA_MANANA
                If Not IsDBNull(lector("res_feriado_manana")) Then resultado.FeriadoManana = lector("res_feriado_manana") Else resultado.FeriadoManana = "N"
                ' NUEVO CAMPO TIPO_HORARIO
                If Not IsDBNull(lector("res_tipo_horario")) Then resultado.TipoHorario = lector("res_tipo_horario") Else resultado.TipoHorario = "3"

            Loop
            ' res_tipo_horario is read twice in the loop. The later read wins and falls back to
            ' "3" when NULL, which sends fAsignarFichadas down its CambioDia window.
            lector.Close()
            ' Verifico si el resultado es de un horario 4 pero sin pausas
            If (resultado.TipoHorario = "1" Or resultado.TipoHorario = "4") And resultado.E2 = -9999 And resultado.S2 = -9999 Then
                ' A type 1 or 4 result with no second entry and exit (E2 and S2 both -9999) is
                ' handled as type 2 from here on.
                resultado.TipoHorario = "2"
            End If

            resultado.Fichadas = New List(Of cFichada)
            ' This query filters on resultado.ID, which holds the requested ID only if the
            ' resultados row was read.
            comando.CommandText = "select * from fichadasresultado where idresultado = " & resultado.ID
            lector = comando.ExecuteReader

            Do While lector.Read
                Dim fich As cFichada
                Application.DoEvents()
                fich = New cFichada
                ' Only date and minute are copied; stored punches get no id here.
                fich.Fecha = lector("fichada_res_fecha")
                fich.Hora = lector("fichada_res_hora")
                resultado.Fichadas.Add(fich)
            Loop
            lector.Close()
            ' The list returned by fOrdenarFichadas replaces the one just loaded.
            resultado.Fichadas = fOrdenarFichadas(resultado.Fichadas)
        Catch ex As Exception

            ' The caller still receives the result object, filled up to the step that failed.
            MessageBox.Show(ex.Message & ". Ultimo comando: " & comando.CommandText, "Error en funcion fBuscarResultados.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If lector IsNot Nothing AndAlso Not lector.IsClosed Then lector.Close()
        End Try

        Return resultado
    End Function

End Module
End Namespace
