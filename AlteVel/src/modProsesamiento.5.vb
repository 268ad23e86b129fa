' Links pending clock punches to daily result rows, rounds result minute totals to configured
' units, and folds justified anomalies back into paid hours. pProcesarFichadas looks up each
' punch's person results in a window around the punch date and picks the result whose widened
' shift window holds the punch. It stores the punch with its minute re-based to that result's day,
' marks the punch processed, and recalculates the result through fCalcularAnormalidades,
' fAplicarNovedadesJustificacion and pActualizarResultado. fAplicarTotalUL and fAplicarUlTol use
' pBuscarUL_TOL to get a tolerance and unit per concept. fCalcularConceptosJustificaciones moves
' justified anomaly minutes into normal and night totals and builds export concepts.
Imports System.Data.OleDb
Namespace AlteVel
Partial Module modProsesamiento
    ''' <summary>
    ''' Each punch is handled on its own inside a Try, so a failure shows a message and the loop
    ''' goes on with the next punch. Hours are minutes from midnight, and -9999 in result columns
    ''' marks an empty time.
    ''' </summary>
    Public Sub pProcesarFichadas(ByVal pProcesamiento As cProcesamiento, ByVal CNX As OleDbConnection)
        Dim i As Integer
        Dim cmd As New OleDbCommand
        Dim rs As OleDbDataReader
        Dim res As New cResultado
        Dim ixE1, ixS1 As Integer
        Dim hoRes As Integer
        Dim idResultado As Long
        Dim idResultadoActual As Long
        Dim idResultadoMismoDia As Long
        Dim fechaFichadaRes As String
        For i = 0 To pProcesamiento.ListaFichadas.Count - 1
            Application.DoEvents()
            ' Uses Mid on positions 7, 5 and 1 of Fecha, so the label expects an eight-character
            ' year-month-day string. That format also lets the string comparisons below order
            ' dates.
            frmPrincipal.lblInfo.Text = "Procesando fichadas pendientes: " & Mid(pProcesamiento.ListaFichadas(i).Fecha, 7, 2) & "/" & Mid(pProcesamiento.ListaFichadas(i).Fecha, 5, 2) & "/" & Mid(pProcesamiento.ListaFichadas(i).Fecha, 1, 4) & " " & fHoraIntStr(pProcesamiento.ListaFichadas(i).Hora) & " " & pProcesamiento.ListaFichadas(i).Numero
            frmPrincipal.lblInfo.Refresh()
            ' Rows run from the date given by fDescontarDia to the one given by fSumarDia, in
            ' ascending date order. Because every branch below also needs idResultado < 0, the
            ' earliest matching row wins.
            cmd.CommandText = "select * from resultados where res_fecha >= ? and res_fecha <= ? and res_idpersona = " & pProcesamiento.ListaFichadas(i).idPersona & " order by res_fecha asc"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@fechaDesde", fDescontarDia(pProcesamiento.ListaFichadas(i).Fecha))
            cmd.Parameters.AddWithValue("@fechaHasta", fSumarDia(pProcesamiento.ListaFichadas(i).Fecha))
            cmd.Connection = CNX
            Try
                If CNX.State = ConnectionState.Closed Then
                    CNX.Open()
                End If
                rs = cmd.ExecuteReader()
                ' Reset for every punch. idResultadoActual stays -1 when no row is read, which
                ' turns off the same-day fallback below.
                idResultado = -1
                fechaFichadaRes = ""
                idResultadoActual = -1
                idResultadoMismoDia = -1
                Do While rs.Read()
                    Application.DoEvents()
                    idResultadoActual = rs("res_idpersona")

                    If idResultadoActual = pProcesamiento.ListaFichadas(i).idPersona Then
                        ixE1 = -9999
                        ixS1 = -9999
                        ' This is a result on an earlier day. Its latest exit, widened by the
                        ' search extension, may run past midnight into the punch's day.
                        If rs("res_fecha") < pProcesamiento.ListaFichadas(i).Fecha And idResultado < 0 Then
                            ' Schedule types "3" and "6" take their end from res_cambio_dia plus
                            ' 1439 instead of from the recorded exits.
                            If rs("res_tipo_horario") = "3" Or rs("res_tipo_horario") = "6" Then
                                ixS1 = rs("res_cambio_dia") + 1439
                            Else
                                ' Picks the largest of the three exit columns with strict
                                ' comparisons.
                                If rs("res_exs") > rs("res_s2") And rs("res_exs") > rs("res_s1") Then
                                    ixS1 = rs("res_exs")
                                ElseIf rs("res_s2") > rs("res_exs") And rs("res_s2") > rs("res_s1") Then
                                    ixS1 = rs("res_s2")
                                ElseIf rs("res_s1") > rs("res_exs") And rs("res_s1") > rs("res_s2") Then
                                    ixS1 = rs("res_s1")
                                End If
                            End If
                            ' Example: with s2 = 1380 (23:00) and an extension of 120, ixS1
                            ' becomes 1500. That wraps to 60 (01:00 of the punch's day), so a
                            ' punch at 45 attaches to this earlier result.
                            ixS1 = ixS1 + oAsistenciaCFG.ExtensionBusqueda
                            ' Only a window that crosses midnight can hold this punch. A window
                            ' still at or below 1439, or one left at -9999, never matches.
                            If ixS1 > 1439 Then
                                ixS1 = ixS1 - 1440
                                If ixS1 >= pProcesamiento.ListaFichadas(i).Hora Then
                                    idResultado = rs("idresultado")
                                    fechaFichadaRes = pProcesamiento.ListaFichadas(i).Fecha
                                End If
                            End If
                        ElseIf rs("res_fecha") > pProcesamiento.ListaFichadas(i).Fecha And idResultado < 0 Then
                            If rs("res_tipo_horario") = "3" Or rs("res_tipo_horario") = "6" Then
                                ixE1 = rs("res_cambio_dia")
                            ElseIf rs("res_exe") <> -9999 And rs("res_e1") <> -9999 And rs("res_exe") < rs("res_e1") And rs("res_exe") < 0 Then
                                ixE1 = rs("res_exe")
                            ElseIf rs("res_exe") <> -9999 And rs("res_e1") = -9999 And rs("res_exe") < 0 Then
                                ixE1 = rs("res_exe")
                            ElseIf rs("res_e1") <> -9999 And rs("res_exe") = -9999 And rs("res_e1") < 0 Then
                                ixE1 = rs("res_e1")
                            ElseIf rs("res_e1") <> -9999 And rs("res_exe") <> -9999 And rs("res_e1") <= rs("res_exe") And rs("res_e1") < 0 Then
                                ixE1 = rs("res_e1")
                            End If
                            ' Example: res_e1 = -60 with an extension of 120 gives -180. Adding
                            ' 1440 gives 1260 (21:00) on the punch's day, so a punch at 1300
                            ' attaches.
                            If ixE1 <> -9999 And ixE1 < 0 Then
                                ixE1 = ixE1 - oAsistenciaCFG.ExtensionBusqueda
                                ixE1 = ixE1 + 1440
                                If ixE1 <= pProcesamiento.ListaFichadas(i).Hora Then
                                    idResultado = rs("idresultado")
                                    fechaFichadaRes = rs("res_fecha")
                                End If
                            End If
                        ElseIf rs("res_fecha") = pProcesamiento.ListaFichadas(i).Fecha And idResultado < 0 Then
                            idResultadoMismoDia = rs("idresultado")

                            ' Picks the earliest entry set, preferring the smaller of res_exe and
                            ' res_e1 and skipping -9999. The exit chosen next is the largest of
                            ' the three exit columns.
                            If rs("res_exe") < rs("res_e1") And rs("res_exe") <> -9999 And rs("res_e1") <> -9999 Then
                                ixE1 = rs("res_exe")
                            ElseIf rs("res_e1") < rs("res_exe") And rs("res_exe") <> -9999 And rs("res_e1") <> -9999 Then
                                ixE1 = rs("res_e1")
                            ElseIf rs("res_e1") <> -9999 Then
                                ixE1 = rs("res_e1")
                            ElseIf rs("res_exe") <> -9999 Then
                                ixE1 = rs("res_exe")
                            End If
                            If rs("res_exs") > rs("res_s2") And rs("res_exs") > rs("res_s1") Then
                                ixS1 = rs("res_exs")
                            ElseIf rs("res_s2") > rs("res_s1") And rs("res_s2") > rs("res_exs") Then
                                ixS1 = rs("res_s2")
                            ElseIf rs("res_s1") > rs("res_s2") And rs("res_s1") > rs("res_exs") Then
                                ixS1 = rs("res_s1")
                            End If
                            ' The window is widened by the extension on both sides. Example: entry
                            ' 480 and exit 1020 with an extension of 60 accept punches from 420 to
                            ' 1080.
                            If ixE1 > -9999 And ixS1 > -9999 Then
                                ixE1 = ixE1 - oAsistenciaCFG.ExtensionBusqueda
                                ixS1 = ixS1 + oAsistenciaCFG.ExtensionBusqueda

                                If pProcesamiento.ListaFichadas(i).Hora >= ixE1 And pProcesamiento.ListaFichadas(i).Hora <= ixS1 And ixE1 <> -9999 Then
                                    idResultado = rs("idresultado")
                                    fechaFichadaRes = rs("res_fecha")
                                End If
                            End If
                        End If
                    End If
                Loop
                rs.Close()

                ' When no window matched, the punch still goes to the same-day result if one was
                ' read.
                If idResultado < 0 And idResultadoActual > 0 And idResultadoMismoDia > 0 Then
                    idResultado = idResultadoMismoDia
                    fechaFichadaRes = pProcesamiento.ListaFichadas(i).Fecha
                End If
                ' hoRes expresses the punch minute relative to the chosen result's day. A punch at
                ' 45 on the next day is stored as 1485, and a punch at 1300 on the day before is
                ' stored as -140.
                If idResultado > 0 Then
                    If fechaFichadaRes < pProcesamiento.ListaFichadas(i).Fecha Then
                        hoRes = pProcesamiento.ListaFichadas(i).Hora + 1440
                    ElseIf fechaFichadaRes > pProcesamiento.ListaFichadas(i).Fecha Then
                        hoRes = pProcesamiento.ListaFichadas(i).Hora - 1440
                    Else
                        hoRes = pProcesamiento.ListaFichadas(i).Hora
                    End If
                    If CNX.State = ConnectionState.Closed Then
                        CNX.Open()
                    End If
                    ' The link is inserted and the punch marked 'S' before the result is reloaded
                    ' and recalculated.
                    cmd.CommandText = "insert into fichadasresultado (idresultado, fichada_res_fecha, fichada_res_hora) " & _
                    " values (" & idResultado & ", ?," & hoRes & ")"
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@fecha", fechaFichadaRes)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "update fichadas set fichada_estado = 'S' where idfichada = " & pProcesamiento.ListaFichadas(i).id
                    cmd.Parameters.Clear()
                    cmd.ExecuteNonQuery()

                    res = fBuscarResultado(idResultado, CNX)
                    oPersona = fBuscarPersona(res.idPersona, CNX, oSistemaCFG)
                    ' Anomalies are computed first, then justification novelties are applied, then
                    ' the result is saved with False as the last argument.
                    pActualizarResultado(fAplicarNovedadesJustificacion(fCalcularAnormalidades(res, oPersona, CNX), CNX), CNX, False)
                End If
            Catch ex As Exception
                ' rs may still hold a reader opened by this iteration, so it is closed here before
                ' the message is shown.
                If rs IsNot Nothing AndAlso Not rs.IsClosed Then
                    rs.Close()
                End If
                MessageBox.Show(ex.Message)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Each nonzero minute field is rounded with the tolerance and unit of its own concept id from
    ''' oConceptos. The formula is (value + TOL) \ UL * UL. Example: 47 minutes with TOL 5 and UL 30
    ''' gives 52 \ 30 = 1, so 30. 55 minutes gives 60. Zero fields skip the lookup. Negative fields
    ''' are rounded too, with integer division truncating toward zero.
    ''' </summary>
    Public Function fAplicarTotalUL(fResultado As cResultado) As cResultado
        Dim res As New cResultado
        Dim cmd As New OleDbCommand
        Dim UL, TOL As Integer
        ' res refers to the argument itself, so the rounding is applied to the object that was
        ' passed in.
        res = fResultado

        If res.hExtrasId3 <> 0 Then
            pBuscarUL_TOL(3, oConceptos, TOL, UL)
            res.hExtrasId3 = (res.hExtrasId3 + TOL) \ UL * UL
        End If

        If res.hExtrasId4 <> 0 Then

            pBuscarUL_TOL(4, oConceptos, TOL, UL)
            res.hExtrasId4 = (res.hExtrasId4 + TOL) \ UL * UL
        End If

        If res.hExtrasId5 <> 0 Then

            pBuscarUL_TOL(5, oConceptos, TOL, UL)
            res.hExtrasId5 = (res.hExtrasId5 + TOL) \ UL * UL
        End If

        If res.hNocturnas <> 0 Then
            pBuscarUL_TOL(24, oConceptos, TOL, UL)
            res.hNocturnas = (res.hNocturnas + TOL) \ UL * UL
        End If

        If res.hNocturnasNormales <> 0 Then
            pBuscarUL_TOL(2, oConceptos, TOL, UL)
            res.hNocturnasNormales = (res.hNocturnasNormales + TOL) \ UL * UL
        End If

        If res.hNocturnasExtrasId3 <> 0 Then
            pBuscarUL_TOL(7, oConceptos, TOL, UL)
            res.hNocturnasExtrasId3 = (res.hNocturnasExtrasId3 + TOL) \ UL * UL
        End If

        If res.hNocturnasExtrasId4 <> 0 Then
            pBuscarUL_TOL(8, oConceptos, TOL, UL)
            res.hNocturnasExtrasId4 = (res.hNocturnasExtrasId4 + TOL) \ UL * UL
        End If

        If res.hNocturnasExtrasId5 <> 0 Then

            pBuscarUL_TOL(9, oConceptos, TOL, UL)
            res.hNocturnasExtrasId5 = (res.hNocturnasExtrasId5 + TOL) \ UL * UL
        End If


        If res.hFeriado <> 0 Then

            pBuscarUL_TOL(6, oConceptos, TOL, UL)
            res.hFeriado = (res.hFeriado + TOL) \ UL * UL
        End If

        If res.hFeriadoNocturnas <> 0 Then

            pBuscarUL_TOL(25, oConceptos, TOL, UL)
            res.hFeriadoNocturnas = (res.hFeriadoNocturnas + TOL) \ UL * UL
        End If


        Return res


    End Function

    ''' <summary>
    ''' Same rounding as fAplicarTotalUL, but zero and negative values come back unchanged. Any
    ''' exception, such as division by a UL of zero, makes the function return 0.
    ''' </summary>
    Public Function fAplicarUlTol(iValor As Integer, iTOL As Integer, iUL As Integer) As Integer
        Dim iRetorno As Integer = 0
        Try
            If iValor > 0 Then
                iRetorno = (iValor + iTOL) \ iUL * iUL
            Else
                iRetorno = iValor
            End If

        Catch ex As Exception

        End Try
        Return iRetorno
    End Function
    ''' <summary>
    ''' When no concept matches idCpto, TOL stays 0 and UL stays 1, so the rounding formula returns
    ''' the value unchanged.
    ''' </summary>
    Public Sub pBuscarUL_TOL(idCpto As Long, oLista As List(Of cConcepto), ByRef iTOL As Integer, ByRef iUL As Integer)
        iTOL = 0
        iUL = 1
        For i = 0 To oLista.Count - 1
            If oLista(i).ID = idCpto Then
                iTOL = oLista(i).TOL
                iUL = oLista(i).UL
                ' Setting i past the last index ends the loop at the first match, so the first
                ' concept with that ID is the one used.
                i = oLista.Count
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each of the four anomaly slots is handled only when it has an anomaly code and a
    ''' justification other than -1. If the justification has export codes, minutes ("H") and one
    ''' occurrence ("V") are added to lConceptosExpo. When PagaHoras is "S", the anomaly minutes
    ''' become normal hours and their counters are reduced.
    ''' </summary>
    Public Function fCalcularConceptosJustificaciones(fResultado As cResultado, CNX As OleDbConnection) As cResultado
        Dim oJust As New cJustificacion
        Dim ResNoc As Integer
        ' cPremio is rebuilt from scratch on each call, summing the Premio of every justification
        ' applied below.
        fResultado.cPremio = 0
        If fResultado.AnorE1 <> "" And fResultado.justificacion1 <> -1 Then
            oJust = fBuscarJustificacion(fResultado.justificacion1, "", CNX)

            If oJust.IDJustificacion > 0 Then
                If oJust.ExpoHoras.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "H", False, fResultado.hAnormalidad1)
                End If

                If oJust.ExpoVeces.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "V", False, 1)
                End If
            End If
            ' This check uses the fetched justification even when IDJustificacion is not positive.
            If oJust.PagaHoras = "S" Then
                Select Case fResultado.AnorE1
                    Case "T"
                        ' For a late entry, the late minutes move to normal hours. Their night
                        ' share comes from fCalcularNocturnidad over E1 to Entrada1, and one late
                        ' occurrence is removed.
                        fResultado.hNormales += fResultado.hAnormalidad1
                        ResNoc = fCalcularNocturnidad(fResultado.E1, fResultado.Entrada1, oAsistenciaCFG)
                        fResultado.hNocturnasNormales += ResNoc
                        fResultado.hTarde -= fResultado.hAnormalidad1
                        fResultado.vTarde -= 1
                        fResultado.hAnormalidad1 = 0
                    Case "A"
                        ' For an absence, hAusente moves to normal hours. The night share spans
                        ' both E1 to S1 and E2 to S2, and the absence hours and days are cleared.
                        fResultado.hNormales += fResultado.hAusente
                        ResNoc = fCalcularNocturnidad(fResultado.E1, fResultado.S1, oAsistenciaCFG)
                        ResNoc += fCalcularNocturnidad(fResultado.E2, fResultado.S2, oAsistenciaCFG)

                        fResultado.hNocturnasNormales += ResNoc
                        fResultado.hAusente = 0
                        fResultado.dAusente = 0
                        fResultado.hAnormalidad1 = 0

                End Select
            End If
            fResultado.cPremio += oJust.Premio
        End If
        If fResultado.AnorS1 <> "" And fResultado.justificacion2 <> -1 Then
            oJust = fBuscarJustificacion(fResultado.justificacion2, "", CNX)
            If oJust.IDJustificacion > 0 Then
                If oJust.ExpoHoras.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "H", False, fResultado.hAnormalidad2)
                End If

                If oJust.ExpoVeces.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "V", False, 1)
                End If
            End If
            If oJust.PagaHoras = "S" Then
                Select Case fResultado.AnorS1
                    Case "S"
                        ' For an early exit, the minutes from Salida1 to S1 count as night time
                        ' where they fall in night hours. One early-exit occurrence is removed.
                        fResultado.hNormales += fResultado.hAnormalidad2
                        ResNoc = fCalcularNocturnidad(fResultado.Salida1, fResultado.S1, oAsistenciaCFG)
                        fResultado.hNocturnasNormales += ResNoc
                        fResultado.hAnticipado -= fResultado.hAnormalidad2
                        fResultado.vAnticipado -= 1
                        fResultado.hAnormalidad2 = 0
                End Select
            End If
            fResultado.cPremio += oJust.Premio
        End If


        If fResultado.AnorE2 <> "" And fResultado.justificacion3 <> -1 Then
            oJust = fBuscarJustificacion(fResultado.justificacion3, "", CNX)

            If oJust.IDJustificacion > 0 Then
                If oJust.ExpoHoras.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "H", False, fResultado.hAnormalidad3)
                End If

                If oJust.ExpoVeces.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "V", False, 1)
                End If
            End If
            If oJust.PagaHoras = "S" Then
                Select Case fResultado.AnorE2
                    Case "T"
                        fResultado.hNormales += fResultado.hAnormalidad3
                        ResNoc = fCalcularNocturnidad(fResultado.E2, fResultado.Entrada2, oAsistenciaCFG)
                        fResultado.hNocturnasNormales += ResNoc
                        fResultado.hTarde -= fResultado.hAnormalidad3
                        fResultado.hAnormalidad3 = 0
                        fResultado.vTarde -= 1
                End Select
            End If
            fResultado.cPremio += oJust.Premio
        End If
        If fResultado.AnorS2 <> "" And fResultado.justificacion4 <> -1 Then

            oJust = fBuscarJustificacion(fResultado.justificacion4, "", CNX)

            If oJust.IDJustificacion > 0 Then
                If oJust.ExpoHoras.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "H", False, fResultado.hAnormalidad4)
                End If

                If oJust.ExpoVeces.Length > 0 Then
                    fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "V", False, 1)
                End If
            End If
            If oJust.PagaHoras = "S" Then
                Select Case fResultado.AnorS2
                    Case "S"
                        fResultado.hNormales += fResultado.hAnormalidad4
                        ResNoc = fCalcularNocturnidad(fResultado.Salida2, fResultado.S2, oAsistenciaCFG)
                        fResultado.hNocturnasNormales += ResNoc
                        fResultado.hAnticipado -= fResultado.hAnormalidad4
                        fResultado.vAnticipado -= 1
                        fResultado.hAnormalidad4 = 0
                    Case "E"
                        ' Case "E" moves excess-pause minutes out of both the pause totals and
                        ' into normal hours, and drops one excess-pause occurrence.
                        fResultado.hPausa -= fResultado.hAnormalidad4
                        fResultado.hNormales += fResultado.hAnormalidad4
                        fResultado.hPausaExceso -= fResultado.hAnormalidad4
                        fResultado.vPausaExceso -= 1
                        fResultado.hAnormalidad4 = 0
                End Select
            End If
            fResultado.cPremio += oJust.Premio
        End If
        ' When both second-shift slots carry the same justification, that justification is
        ' processed again. Its exports for hAnormalidad3 are added once more, its Premio is added
        ' again, and for code "R" the whole E2 to S2 span becomes normal and night time.
        If fResultado.AnorE2 <> "" And fResultado.AnorS2 <> "" And fResultado.justificacion3 <> -1 And fResultado.justificacion4 <> -1 Then
            If fResultado.justificacion4 = fResultado.justificacion3 Then
                oJust = fBuscarJustificacion(fResultado.justificacion3, "", CNX)

                If oJust.IDJustificacion > 0 Then
                    If oJust.ExpoHoras.Length > 0 Then
                        fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "H", False, fResultado.hAnormalidad3)
                    End If

                    If oJust.ExpoVeces.Length > 0 Then
                        fResultado.lConceptosExpo = fSumarConceptosExpo(fResultado.lConceptosExpo, oJust.IDJustificacion, True, "V", False, 1)
                    End If
                End If
                If oJust.PagaHoras = "S" Then
                    Select Case fResultado.AnorE2
                        Case "R"
                            fResultado.hNormales += fResultado.hAnormalidad3
                            ResNoc = fCalcularNocturnidad(fResultado.E2, fResultado.S2, oAsistenciaCFG)
                            fResultado.hNocturnasNormales += ResNoc
                            fResultado.hAnormalidad3 = 0
                    End Select
                End If
                fResultado.cPremio += oJust.Premio
            End If

        End If


        Return fResultado
    End Function
End Module
End Namespace
