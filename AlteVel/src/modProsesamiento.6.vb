' Reprocesses stored attendance results for a date range in one of two ways: it either clears
' everything from the start date onward and runs the full process again, or it reloads each stored
' result row and recomputes it in place. In the second way each row passes through a fixed chain:
' person lookup, optional schedule reassignment, punches reassigned or reloaded, entry and exit
' assignment, optional holiday lookup, anomaly calculation, justification novelties, then save. It
' shares the module-level connection oCNX, the current oPersona and oSistemaCFG with the rest of
' the module. Errors are shown in a message box with the command text and are not rethrown.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Namespace AlteVel
Partial Module modProsesamiento

    ''' <summary>
    ''' Each False flag on pReproceso makes that part be recomputed, and each True flag keeps what
    ''' is stored. Fichadas True reloads the saved punches, Horario True keeps the stored schedule,
    ''' Justificaciones True keeps the stored justifications and Feriado True skips the holiday
    ''' lookup. ProcesoOriginal True ignores the other flags and Hasta.
    ''' </summary>
    Public Sub pReprocesar(ByVal pReproceso As cReproceso)
        Dim sDesde, sHasta As String
        Dim cmdWrk As New OleDbCommand
        Dim readerWrk As OleDbDataReader
        ' One object is reused for every row, although the chained functions below may replace it
        ' with the object they return.
        Dim oResultado As New cResultado
        Dim oHorario As New cHorario
        Dim oNovedad As New cNovedad
        Dim dFecha As Date
        Dim lHorario As Long
        Dim oFichada As cFichada
        Dim cmdWrkFichadas As New OleDb.OleDbCommand

        oResultado.lConceptosExpo = New List(Of cConceptoExpo)
        ' Builds zero-padded year, month and day strings, so month 7 and day 9 give "07" and "09".
        ' Because both bounds are in this fixed-width form, a plain string comparison in SQL
        ' orders them the same way as the dates themselves.
        sDesde = Format((pReproceso.Desde.Year), "0000") & Format((pReproceso.Desde.Month), "00") & Format((pReproceso.Desde.Day), "00")
        sHasta = Format((pReproceso.Hasta.Year), "0000") & Format((pReproceso.Hasta.Month), "00") & Format((pReproceso.Hasta.Day), "00")
        Try
            cmdWrk.Connection = oCNX
            ' The connection is opened only when it is closed, and it is left open afterwards for
            ' other callers.
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            ' Full reprocess uses only the lower bound. Punch states are reset to 'N' and both
            ' result tables are cleared for every date from Desde onward before pProcesar is
            ' called.
            If pReproceso.ProcesoOriginal Then
                cmdWrk.CommandText = "update fichadas set fichada_estado = 'N' " & _
                                    "where fichada_fecha >= '" & sDesde & "'"
                cmdWrk.ExecuteNonQuery()

                cmdWrk.CommandText = "delete from fichadasresultado " & _
                                    "where fichada_res_fecha >= '" & sDesde & "'"
                cmdWrk.ExecuteNonQuery()

                cmdWrk.CommandText = "delete from resultados where res_fecha >= '" & sDesde & "'"
                cmdWrk.ExecuteNonQuery()
                Call pProcesar()
            Else
                ' Punch states are reset within the range only when punches are to be reassigned.
                ' When Fichadas is True, the states stay as they were.
                If pReproceso.Fichadas = False Then
                    cmdWrk.CommandText = "update fichadas set fichada_estado = 'N' " & _
                                        "where fichada_fecha >= '" & sDesde & "' and fichada_fecha <= '" & sHasta & "'"
                    cmdWrk.ExecuteNonQuery()
                End If
                ' Rows are read in idresultado order, and each row is saved before the next one is
                ' read.
                cmdWrk.CommandText = "select * from resultados " & _
                                    "where res_fecha >= '" & sDesde & "' and res_fecha <= '" & sHasta & "'" & _
                                        " order by idresultado"
                readerWrk = cmdWrk.ExecuteReader
                Do While readerWrk.Read
                    ' Keeps the window responsive during a long loop.
                    System.Windows.Forms.Application.DoEvents()
                    ' Called before the field copies. Columns that are NULL are skipped, so those
                    ' fields keep whatever value the object holds at this point.
                    Call oResultado.Inicializar()
                    oResultado.ID = readerWrk("idresultado")
                    If Not IsDBNull(readerWrk("res_anore1")) Then oResultado.AnorE1 = readerWrk("res_anore1")
                    If Not IsDBNull(readerWrk("res_anore2")) Then oResultado.AnorE2 = readerWrk("res_anore2")
                    If Not IsDBNull(readerWrk("res_anors1")) Then oResultado.AnorS1 = readerWrk("res_anors1")
                    If Not IsDBNull(readerWrk("res_anors2")) Then oResultado.AnorS2 = readerWrk("res_anors2")
                    If Not IsDBNull(readerWrk("res_calculo")) Then oResultado.Calculo = readerWrk("res_calculo")
                    If Not IsDBNull(readerWrk("res_cantidad1")) Then oResultado.Cantidad1 = readerWrk("res_cantidad1")
                    If Not IsDBNull(readerWrk("res_cantidad2")) Then oResultado.Cantidad2 = readerWrk("res_cantidad2")
                    If Not IsDBNull(readerWrk("res_cantidad3")) Then oResultado.Cantidad3 = readerWrk("res_cantidad3")
                    If Not IsDBNull(readerWrk("res_concepto1")) Then oResultado.Concepto1 = readerWrk("res_concepto1")
                    If Not IsDBNull(readerWrk("res_concepto2")) Then oResultado.Concepto2 = readerWrk("res_concepto2")
                    If Not IsDBNull(readerWrk("res_concepto3")) Then oResultado.Concepto3 = readerWrk("res_concepto3")
                    If Not IsDBNull(readerWrk("res_e1")) Then oResultado.E1 = readerWrk("res_e1")
                    If Not IsDBNull(readerWrk("res_e2")) Then oResultado.E2 = readerWrk("res_e2")
                    If Not IsDBNull(readerWrk("res_entrada_tope")) Then oResultado.EntradaTope = readerWrk("res_entrada_tope")
                    If Not IsDBNull(readerWrk("res_exe")) Then oResultado.ExE = readerWrk("res_exe")
                    If Not IsDBNull(readerWrk("res_exs")) Then oResultado.ExS = readerWrk("res_exs")
                    If Not IsDBNull(readerWrk("res_ext1")) Then oResultado.Ext1 = readerWrk("res_ext1")
                    If Not IsDBNull(readerWrk("res_ext2")) Then oResultado.Ext2 = readerWrk("res_ext2")
                    If Not IsDBNull(readerWrk("res_ext3")) Then oResultado.Ext3 = readerWrk("res_ext3")
                    If Not IsDBNull(readerWrk("res_fecha")) Then oResultado.Fecha = readerWrk("res_fecha")
                    If Not IsDBNull(readerWrk("res_idferiado")) Then oResultado.idFeriado = readerWrk("res_idferiado")
                    If Not IsDBNull(readerWrk("res_feriadoextras")) Then oResultado.FeriadoExtras = readerWrk("res_feriadoextras")
                    If Not IsDBNull(readerWrk("res_feriadonormales")) Then oResultado.FeriadoNormales = readerWrk("res_feriadonormales")
                    If Not IsDBNull(readerWrk("res_idpersona")) Then oResultado.idPersona = readerWrk("res_idpersona")
                    If Not IsDBNull(readerWrk("res_paue")) Then oResultado.PauE = readerWrk("res_paue")
                    If Not IsDBNull(readerWrk("res_paus")) Then oResultado.PauS = readerWrk("res_paus")
                    If Not IsDBNull(readerWrk("res_pausa_descontar")) Then oResultado.PausaDescontar = readerWrk("res_pausa_descontar")
                    If Not IsDBNull(readerWrk("res_paut")) Then oResultado.PauT = readerWrk("res_paut")
                    If Not IsDBNull(readerWrk("res_s1")) Then oResultado.S1 = readerWrk("res_s1")
                    If Not IsDBNull(readerWrk("res_s2")) Then oResultado.S2 = readerWrk("res_s2")
                    If Not IsDBNull(readerWrk("res_tipo_horario")) Then oResultado.TipoHorario = readerWrk("res_tipo_horario")
                    If Not IsDBNull(readerWrk("res_tole1")) Then oResultado.tolE1 = readerWrk("res_tole1")
                    If Not IsDBNull(readerWrk("res_tole2")) Then oResultado.tolE2 = readerWrk("res_tole2")
                    If Not IsDBNull(readerWrk("res_tols1")) Then oResultado.tolS1 = readerWrk("res_tols1")
                    If Not IsDBNull(readerWrk("res_tols2")) Then oResultado.tolS2 = readerWrk("res_tols2")
                    If Not IsDBNull(readerWrk("res_justificacion1")) Then oResultado.justificacion1 = readerWrk("res_justificacion1")
                    If Not IsDBNull(readerWrk("res_justificacion2")) Then oResultado.justificacion2 = readerWrk("res_justificacion2")
                    If Not IsDBNull(readerWrk("res_justificacion3")) Then oResultado.justificacion3 = readerWrk("res_justificacion3")
                    If Not IsDBNull(readerWrk("res_justificacion4")) Then oResultado.justificacion4 = readerWrk("res_justificacion4")
                    ' On NULL, these three flags default to "N" and the observation defaults to an
                    ' empty string. The three flags are then overwritten from the person anyway.
                    If Not IsDBNull(readerWrk("res_autorizacion_extras")) Then
                        oResultado.AutorizacionExtras = readerWrk("res_autorizacion_extras")
                    Else
                        oResultado.AutorizacionExtras = "N"
                    End If
                    If Not IsDBNull(readerWrk("res_observacion")) Then
                        oResultado.Observacion = readerWrk("res_observacion")
                    Else
                        oResultado.Observacion = ""
                    End If
                    If Not IsDBNull(readerWrk("res_idhorario")) Then oResultado.idHorario = readerWrk("res_idhorario")
                    If Not IsDBNull(readerWrk("res_sabado_ingles")) Then
                        oResultado.SabadoIngles = readerWrk("res_sabado_ingles")
                    Else
                        oResultado.SabadoIngles = "N"
                    End If
                    If Not IsDBNull(readerWrk("res_primera_ultima")) Then
                        oResultado.PrimeraUltima = readerWrk("res_primera_ultima")
                    Else
                        oResultado.PrimeraUltima = "N"
                    End If

                    ' res_fecha is a YYYYMMDD string, and it is rebuilt here as DD/MM/YYYY. With
                    ' Option Strict Off, the assignment converts it implicitly to a Date, so the
                    ' result depends on the culture reading day before month.
                    dFecha = Mid(oResultado.Fecha, 7, 2) & "/" & Mid(oResultado.Fecha, 5, 2) & "/" & Mid(oResultado.Fecha, 1, 4)
                    ' The person's current extras authorization, Saturday setting and first/last
                    ' setting replace the values stored in the row.
                    oPersona = fBuscarPersona(oResultado.idPersona, oCNX, oSistemaCFG)
                    oResultado.AutorizacionExtras = oPersona.Extras
                    oResultado.SabadoIngles = oPersona.SabadoIngles
                    oResultado.PrimeraUltima = oPersona.PrimeraUltima
                    ' A current 'H' novelty for this person and date wins over the person's
                    ' default schedule. If neither gives a positive schedule id, the stored
                    ' schedule is left untouched.
                    If pReproceso.Horario = False Then
                        oNovedad = fBuscarNovedadVigente(oResultado.idPersona, "H", dFecha, oCNX)
                        If oNovedad.IDNovedad > 0 Then
                            lHorario = oNovedad.Horario
                        Else
                            lHorario = oPersona.Horario
                        End If
                        If lHorario > 0 Then
                            oResultado = fAsignarHorarioLaboral(fBuscarDatosHorario(lHorario, oCNX), dFecha, oPersona, oResultado)
                        End If
                    End If
                    ' When False, punches are reassigned by fAsignarFichadas. Otherwise the
                    ' punches already linked to this result are reloaded with only their date and
                    ' time.
                    If pReproceso.Fichadas = False Then
                        oResultado.Fichadas = New List(Of cFichada)
                        oResultado.Fichadas = fAsignarFichadas(oResultado, False, oCNX)
                    Else
                        oResultado.Fichadas = New List(Of cFichada)
                        ' The same command is reused for every row, and its reader is closed
                        ' before the next row starts.
                        cmdWrkFichadas.CommandText = "select * from fichadasresultado where idresultado = " & oResultado.ID
                        cmdWrkFichadas.Connection = oCNX
                        Dim readerWrkFichadas As OleDb.OleDbDataReader = cmdWrkFichadas.ExecuteReader
                        Do While readerWrkFichadas.Read
                            oFichada = New cFichada
                            oFichada.Fecha = readerWrkFichadas("fichada_res_fecha")
                            oFichada.Hora = readerWrkFichadas("fichada_res_hora")
                            oResultado.Fichadas.Add(oFichada)
                        Loop
                        readerWrkFichadas.Close()

                    End If
                    ' Entries and exits are always recalculated from the punch list, whatever the
                    ' flags say.
                    oResultado = fAsignarEntradasSalidas(oResultado, oPersona)
                    If pReproceso.Justificaciones = False Then
                        ' -1 is written to all four justification slots when stored justifications
                        ' are not kept.
                        oResultado.justificacion1 = -1
                        oResultado.justificacion2 = -1
                        oResultado.justificacion3 = -1
                        oResultado.justificacion4 = -1
                    End If
                    ' When Feriado is True, the holiday data read from the row is kept.
                    If pReproceso.Feriado = False Then
                        oResultado = fBuscarFeriado(oResultado, oPersona.IDPersona, oCNX)
                    End If
                    ' Anomalies are recomputed every time, and justification novelties are applied
                    ' after them so they act on the fresh values.
                    oResultado = fCalcularAnormalidades(oResultado, oPersona, oCNX)
                    oResultado = fAplicarNovedadesJustificacion(oResultado, oCNX)
                    ' The row is marked as changed before it is written back through
                    ' pActualizarResultado.
                    oResultado.Cambio = True
                    Call pActualizarResultado(oResultado, oCNX, False)
                Loop
                readerWrk.Close()
            End If

        Catch ex As Exception
            ' readerWrk is Nothing if the failure happened before the select ran, so both
            ' conditions are checked before closing it.
            If readerWrk IsNot Nothing AndAlso Not readerWrk.IsClosed Then readerWrk.Close()
            ' The message shows the last text set on cmdWrk. A failure inside a called function
            ' therefore still shows the select on resultados.
            System.Windows.Forms.MessageBox.Show(ex.Message & " " & cmdWrk.CommandText, "Rutina de reprocesamiento")
        End Try
    End Sub
End Module
End Namespace
