' Imports punch records from a text file into the fichadas table, runs the automatic download
' cycle and log purge on a timer, and handles several configuration, menu and panel events of the
' main form. pLeerArchivo reads each line, parses it with fFormatearFichada, skips it if a
' matching punch already exists within the configured duplicate window, and otherwise inserts it.
' TimerComunicacion_Tick gates automatic runs on the ComunicacionEnEjecucion flag and the
' scheduled time string, then reads the clocks. After that it computes the next run time and
' deletes old log files. Download, upload and monitor actions depend on whether the agent is
' running, which btnIniciar.Enabled and TimerComandos.Enabled reflect.
Imports System.IO
Imports System.Data.OleDb
Imports System.Collections.ObjectModel
Imports System.Threading

Namespace AlteVel
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Imports the file at oComunicacionCFG.ArchivoLectura. Every input line is appended to a
    ''' backup file, and the input file is deleted afterwards. If the file is missing, the user may
    ''' pick another one and the whole routine restarts at reintentar. A failed insert shows two
    ''' dialogs and processing moves on to the next line.
    ''' </summary>
    Public Sub pLeerArchivo()
        Dim fs As StreamWriter
        Dim fe As StreamReader
        Dim regEntrada As String
        ' This instance is replaced by the result of fFormatearFichada for every line.
        Dim regFichada As New cFichada
        Dim oCmd As New OleDbCommand
        Dim dr As OleDbDataReader

        Dim i As Long
        Dim idReloj As Long
        Dim leidos As Integer
        Dim grabados As Integer
        Dim duplicados As Integer
        Dim minutosDuplicado As Integer
        Dim grabadosErroneos As Integer
        Dim archivoLog As String
        Dim dlg As New OpenFileDialog
        ' The backup name is "bk" followed by yyyyMMddHHmm and ".txt".
        archivoLog = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\bk" & Format(Now, "yyyyMMddHHmm") & ".txt"


        lblComEstado.Visible = True
        lblComInfo.Visible = True
        lblComComienzo.Visible = True
        lblComFin.Visible = True

reintentar:
        If System.IO.File.Exists(oComunicacionCFG.ArchivoLectura) Then
            fe = New StreamReader(oComunicacionCFG.ArchivoLectura)
            fs = New StreamWriter(archivoLog, True)
            ' The counters are reset here, after the label, so a retry through GoTo starts again
            ' from zero.
            leidos = 0
            grabados = 0
            duplicados = 0
            grabadosErroneos = 0
            lblComEstado.Text = "Leyendo esde archivo ... "
            lblComComienzo.Text = "Comienzo: " & Now
            Do Until fe.EndOfStream = True
                ' DoEvents lets the labels repaint and the form respond during long imports.
                My.Application.DoEvents()
                regEntrada = fe.ReadLine()
                leidos = leidos + 1
                regFichada = fFormatearFichada(regEntrada, oComunicacionCFG.FormatoArchivoLectura)
                lblComInfo.Text = "Fichada: " & regFichada.Fecha & " " & regFichada.Hora & " " & regFichada.Numero & " " & regFichada.Registrador & " " & regFichada.Evento
                ' A negative id marks a line that fFormatearFichada could not parse. It goes to
                ' the backup with its Fecha text after "error=" and is never sent to the database.
                If regFichada.id < 0 Then
                    fs.WriteLine(regEntrada & " error= " & regFichada.Fecha)
                    grabadosErroneos += 1
                Else


                    ' Valid lines are copied to the backup before any database work, so they stay
                    ' in it even if the insert fails.
                    fs.WriteLine(regEntrada)
                    ' fNumeroSql puts either a plain integer or NULL into this SQL. Under standard
                    ' SQL comparison, "= NULL" matches no row.
                    i = fBuscarID("select idpersona as id from personas where per_numero = " & fNumeroSql(regFichada.Numero), oCNX)
                    idReloj = fBuscarID("select idreloj as id from registradores where rel_numero = '" & Replace(regFichada.Registrador, "'", "''") & "'", oCNX)

                    Try
                        Dim re_fecha As String
                        Dim re_hora As String
                        Dim re_fechaDesde As String

                        oCmd.Connection = oCNX
                        If oCNX.State = ConnectionState.Closed Then
                            oCNX.Open()
                        End If
                        re_fecha = regFichada.Fecha
                        re_hora = Funciones.fHoraIntStr(regFichada.Hora)
                        ' Fecha is read as yyyyMMdd and rebuilt as "dd/MM/yyyy HH:mm:00", the text
                        ' form passed to fCalcularFechaHoraDesdeStr.
                        re_fechaDesde = Mid(regFichada.Fecha, 7, 2) & "/" & Mid(regFichada.Fecha, 5, 2) & "/" & Mid(regFichada.Fecha, 1, 4) & " " & re_hora & ":00"
                        re_fechaDesde = fCalcularFechaHoraDesdeStr(re_fechaDesde, oComunicacionCFG.MinutosDuplicado)
                        ' The code reads the returned start as dd/MM/yyyy HH:mm. Characters 12 to
                        ' 16 give the HH:mm of the window start, and the next line rebuilds its
                        ' date as yyyyMMdd.
                        minutosDuplicado = fHoraStrInt(Mid(re_fechaDesde, 12, 5))
                        re_fechaDesde = Mid(re_fechaDesde, 7, 4) & Mid(re_fechaDesde, 4, 2) & Mid(re_fechaDesde, 1, 2)
                        oCmd.Parameters.Clear()
                        ' Both values are yyyyMMdd strings, so string order matches date order. An
                        ' earlier start day means the window crosses midnight, so the query covers
                        ' from the start time to the day's end on the start day and from 0 up to
                        ' the punch time on the punch day. For example, a punch just after
                        ' midnight with a window starting the previous evening takes this branch.
                        If re_fechaDesde < re_fecha Then
                            oCmd.CommandText = "select * from fichadas where ((fichada_fecha = ? and fichada_hora >= " & minutosDuplicado & " and " _
                            & " fichada_hora <= 1440 ) or (fichada_fecha = ? and fichada_hora <= " & CLng(regFichada.Hora) & " and " _
                            & " fichada_hora >= 0)) and (fichada_numero = ? or fichada_numero = ?)"
                            ' OleDb binds ? markers by position, so the AddWithValue calls must
                            ' stay in the same order as the markers in CommandText. The names
                            ' given here are not used for binding.
                            oCmd.Parameters.AddWithValue("@fechaDesde", If(re_fechaDesde, ""))
                            oCmd.Parameters.AddWithValue("@fecha", If(re_fecha, ""))
                            oCmd.Parameters.AddWithValue("@numero", If(regFichada.Numero, ""))
                            ' Str of a non-negative number has a leading space, so the second
                            ' number test matches that text form as well as the raw Numero. CInt
                            ' throws on non-numeric text, which sends the record to the Catch.
                            oCmd.Parameters.AddWithValue("@numeroStr", Str(CInt(regFichada.Numero)))
                        Else
                            oCmd.CommandText = "select * from fichadas where fichada_fecha = ? and fichada_hora >= " & minutosDuplicado & " and fichada_hora <= " & CLng(regFichada.Hora) & " and (fichada_numero = ? or fichada_numero = ?)"
                            oCmd.Parameters.AddWithValue("@fecha", If(re_fecha, ""))
                            oCmd.Parameters.AddWithValue("@numero", If(regFichada.Numero, ""))
                            ' In the same-day branch, the alternative number form is zero-padded
                            ' to five digits, for example 42 becomes "00042".
                            oCmd.Parameters.AddWithValue("@numeroFormato", Format(CInt(regFichada.Numero), "00000"))
                        End If

                        ' existe stays True only when the query returns no row, and that is when
                        ' the punch is inserted. Each matching row adds one to duplicados, so a
                        ' line that matches two stored punches counts as 2.
                        Dim existe As Boolean = True
                        dr = oCmd.ExecuteReader()
                        Do While dr.Read()
                            existe = False
                            duplicados = duplicados + 1
                        Loop
                        ' The reader must be closed before the same command and connection run the
                        ' insert.
                        dr.Close()
                        If existe Then
                            ' New punches are stored with fichada_estado 'N' and the person and
                            ' clock ids found earlier. Hora and those ids are concatenated into
                            ' the SQL, and the four ? values follow in column order.
                            oCmd.CommandText = "insert into fichadas (fichada_fecha, fichada_hora, fichada_numero, fichada_registrador, fichada_evento, fichada_estado, fichada_idpersona,fichada_idreloj) values (?," & CLng(regFichada.Hora) & ",?,?,?,'N'," & i & "," & idReloj & ")"
                            oCmd.Parameters.Clear()
                            oCmd.Parameters.AddWithValue("@fecha", If(regFichada.Fecha, ""))
                            oCmd.Parameters.AddWithValue("@numero", If(regFichada.Numero, ""))
                            oCmd.Parameters.AddWithValue("@registrador", If(regFichada.Registrador, ""))
                            oCmd.Parameters.AddWithValue("@evento", If(regFichada.Evento, ""))
                            oCmd.ExecuteNonQuery()
                            grabados = grabados + 1
                        End If
                    Catch ex As Exception
                        ' The modal dialogs stop the import until they are dismissed; then the
                        ' loop continues with the next line.
                        MessageBox.Show("Error al grabar un registro. Error: " & ex.Message, "Rutina Lecutra de registros desde archivo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        MessageBox.Show(oCmd.CommandText)
                    End Try
                End If
            Loop
            ' Both streams are closed before the input file is deleted. The StreamWriter created
            ' the backup file when it opened, so the FileExists check passes once the import
            ' reaches here.
            fs.Close()
            fe.Close()
            If My.Computer.FileSystem.FileExists(archivoLog) Then
                My.Computer.FileSystem.DeleteFile(oComunicacionCFG.ArchivoLectura)
            End If
            lblComFin.Text = "Fin:       " & Now
            ' leidos counts every line, including parse errors. grabados, duplicados and Erroneos
            ' are counted separately, and a line that fails in the Catch is in none of them.
            MessageBox.Show("Registros leidos: " & leidos & ", grabados: " & grabados & ". Duplicados: " & duplicados & ". Erroneos: " & grabadosErroneos, "Fin de lectura.", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If MessageBox.Show("No se encuentra el archivo buscado por defecto. Desea buscarlo ud. mismo? ", "Error al leer archivo", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                dlg.Filter = "Archivos de texto (*.txt)|*.txt| Archivos cronos (*.cro)|*.cro| Archivos DAT (*.dat)|*.dat| Todos los archivos (*.*)|*.*"
                ' FilterIndex is 1-based: 2 selects *.cro for format "C", and 3 selects *.dat for
                ' any other format.
                If oComunicacionCFG.FormatoArchivoLectura = "C" Then
                    dlg.FilterIndex = 2
                Else
                    dlg.FilterIndex = 3
                End If

                If dlg.ShowDialog = DialogResult.OK Then
                    oComunicacionCFG.ArchivoLectura = dlg.FileName
                    ' The chosen path replaces ArchivoLectura in the configuration before the
                    ' retry. If the user cancels, the routine ends with no summary.
                    GoTo reintentar
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Trims the text and returns it as a plain integer, or the literal NULL for SQL. For example,
    ''' " 42 " gives "42" and "A1" gives "NULL".
    ''' </summary>
    Private Function fNumeroSql(ByVal valor As String) As String
        Dim n As Long
        If Long.TryParse(Trim(valor), n) Then
            Return CStr(n)
        End If
        Return "NULL"
    End Function

    Private Sub ToolStrip2_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

    End Sub

    Private Sub IntegerInput1_ValueChanged(sender As Object, e As EventArgs) Handles iiMinutosDuplicado.ValueChanged

    End Sub


    ''' <summary>
    ''' These change handlers only set oAsistenciaCFG.Cambio. They have no Handles clause, so they
    ''' run only if attached elsewhere with AddHandler.
    ''' </summary>
    Private Sub txtAutomaticoDesde_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtAutomaticoHasta_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub cbAutomaticoFrecuenciaTipo_SelectedIndexChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtAutomaticoFrecuenciaCantidad_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtBusqueda_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub cbSabadoInglesConcepto_SelectedIndexChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtNocturnasHasta_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtNocturnasDesde_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtExtrasMaximo_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtExtrasMinimo_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub


    Private Sub txtDigitosLegajo_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    Private Sub txtSabadoInglesInicio_TextChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True
    End Sub

    ''' <summary>
    ''' Stores the chosen file both in txtArchivo and in the communication configuration that
    ''' pLeerArchivo reads. The default filter is *.cro.
    ''' </summary>
    Private Sub ButtonX1_Click_1(sender As Object, e As EventArgs) Handles ButtonX1.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Archivos de texto (*.txt)|*.txt| Archivos cronos (*.cro)|*.cro| Todos los archivos (*.*)|*.*"
        dlg.FilterIndex = 2
        If dlg.ShowDialog = DialogResult.OK Then
            txtArchivo.Text = dlg.FileName
            General.oComunicacionCFG.ArchivoLectura = dlg.FileName
        End If
    End Sub


    ''' <summary>
    ''' Maps the visible format name to the one-character code that fFormatearFichada and
    ''' pLeerArchivo use. Text that matches none of the names leaves the previous code unchanged.
    ''' </summary>
    Private Sub cbFormato_TextChanged(sender As Object, e As EventArgs) Handles cbFormato.TextChanged

        If cbFormato.Text = "CRONOS" Then
            oComunicacionCFG.FormatoArchivoLectura = "C"
        ElseIf cbFormato.Text = "PEN-ZK" Then
            oComunicacionCFG.FormatoArchivoLectura = "P"
        ElseIf cbFormato.Text = "CRONOS 8" Then
            oComunicacionCFG.FormatoArchivoLectura = "8"
        ElseIf cbFormato.Text = "CRONOS 10" Then
            oComunicacionCFG.FormatoArchivoLectura = "0"
        ElseIf cbFormato.Text = "REIWIN" Then
            oComunicacionCFG.FormatoArchivoLectura = "N"
        End If


    End Sub



    Private Sub chkLeerReloj_CheckedChanged(sender As Object, e As EventArgs)
        oAsistenciaCFG.Cambio = True

    End Sub


    ''' <summary>
    ''' Runs only while TimerComandos is enabled. The timer disables itself during the work so that
    ''' no new tick starts a second cycle, and it is turned back on at the end.
    ''' </summary>
    Private Sub TimerComunicacion_Tick(sender As Object, e As EventArgs) Handles TimerComunicacion.Tick
        Dim hora As String
        Dim Cmd As New OleDbCommand
        Dim timerTapado As Boolean
        Dim detalleExcepcion As String = ""

        Dim cantidad As Integer
        Dim carpeta As String
        Dim archivos As ReadOnlyCollection(Of String)

        If TimerComandos.Enabled Then
            TimerComunicacion.Enabled = False

            timerTapado = False
            Try
                ' ComunicacionEnEjecucion stops a new cycle from starting while one is still
                ' marked as running.
                If oComunicacionCFG.Automatico And Not oComunicacionCFG.ComunicacionEnEjecucion Then
                    pLeerCFG(oCNX, False)
                    lblComEstado.Visible = True
                    lblComInfo.Visible = True
                    lblComComienzo.Visible = True
                    lblComFin.Visible = True
                    lblComEstado.Text = "Comunicacion automatica activa"

                    lblComInfo.Text = "Hora proxima ejecucion: " & oComunicacionCFG.HoraEjecucion

                    ' The cycle only proceeds when fHoraStrInt of the configured start is above
                    ' -9999.
                    If fHoraStrInt(oComunicacionCFG.Inicio) > -9999 Then
                        hora = Format(Now, "dd/MM/yyyy HH:mm:ss")
                        ' Characters 12 to 19 of "dd/MM/yyyy HH:mm:ss" give "HH:mm:ss".
                        hora = Mid(hora, 12, 8)

                        ' The times are compared as strings, which works only because they are
                        ' zero-padded, for example "09:05:00" < "10:00:00". The last condition
                        ' allows at most 2 fHoraStrInt units past the scheduled time, so a tick
                        ' that arrives later than that does not start the run.
                        If oComunicacionCFG.HoraEjecucion <= hora And hora <= oComunicacionCFG.Fin And fHoraStrInt(hora) - fHoraStrInt(oComunicacionCFG.HoraEjecucion) <= 2 Then

                            pAgregarItmMonitoreo(Now, " -- ", " -- ", "Comienza proceso de lectura", 0)
                            modProsesamiento.fGrabarLogAgente(oCNX, "Comienza proceso de lectura", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            oComunicacionCFG.ComunicacionEnEjecucion = True
                            ' timerTapado records that this tick set the running flag, so the
                            ' Catch clears the flag only in that case.
                            timerTapado = True

                            Cmd.Connection = oCNX
                            If oCNX.State = ConnectionState.Closed Then
                                oCNX.Open()
                            End If


                            lblComEstado.Text = "Descargando registraciones"
                            lblComInfo.Text = ""
                            lblComComienzo.Text = "Comienzo: " & Now
                            lblComFin.Text = " Fin: "
                            ' Exit, settings and the main menu are disabled while the clocks are
                            ' read, and enabled again after the download.
                            lblSalir.Enabled = False
                            btnSalir.Enabled = False
                            btnSistemaCfg.Enabled = False
                            pInHabilitarMenuPrincipal()
                            lblEnd.Text = ""

                            ' The three clock readers run one after another for this station.
                            pLeerRelojes(oComunicacionCFG.Estacion)
                            pLeerRelojesSBXPC(oComunicacionCFG.Estacion)
                            pLeerRelojesFP_CLOCK(oComunicacionCFG.Estacion)


                            lblComEstado.Text = "Descarga completa"
                            lblComFin.Text = "Fin: " & Now
                            lblSalir.Enabled = True
                            btnSalir.Enabled = True
                            btnSistemaCfg.Enabled = True
                            If oUsuarioLogueado.id > 0 Then
                                pHabilitarMenuPrincipal()
                            Else
                                btnLogout.Enabled = True
                            End If

                            ' The next run time is computed and shown before the running flag is
                            ' cleared, so the next tick compares against the new time.
                            oComunicacionCFG.HoraEjecucion = fCalcularProximaEjecucion(oAsistenciaCFG, oComunicacionCFG, "C")
                            lblComProximaEjecucion.Text = "Proxima Ejecucion: " & oComunicacionCFG.HoraEjecucion
                            oComunicacionCFG.ComunicacionEnEjecucion = False
                            pAgregarItmMonitoreo(Now, "---", "---", "Fin ciclo lectura. Proxima ejecucion: " & oComunicacionCFG.HoraEjecucion, 0)
                            modProsesamiento.fGrabarLogAgente(oCNX, "Fin ciclo de lectura", oComunicacionCFG.Estacion, oRegistrador.Descripcion)


                            ' With CerrarAlterminar set, the form closes after one completed
                            ' cycle.
                            If oSistemaCFG.CerrarAlterminar Then
                                Me.Close()
                            End If
                        End If
                    End If
                ElseIf Not oComunicacionCFG.Automatico Then
                    lblComEstado.Text = "Comunicacion automatica no activada"
                    lblComEstado.Refresh()
                End If
                lblInfo.Refresh()
            Catch ex As Exception
                ' An exception clears the running flag only if this tick set it. Otherwise an
                ' aborted cycle would block every later run.
                If timerTapado Then oComunicacionCFG.ComunicacionEnEjecucion = False
                fEscribirExcepcion(ex.Message, "TimerComunicacion", detalleExcepcion)
                pAgregarItmMonitoreo(Now, "---", "Error", 16, 0)
            End Try
            cantidad = 0
            Try
                carpeta = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog
                archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "timer*.*")
                Dim dias As Integer
                ' dias is negative, so a file is deleted when it was last written at or before now
                ' minus depurarCantidadDias days. With 7 days, a file written eight days ago is
                ' removed.
                dias = -(oComunicacionCFG.depurarCantidadDias)
                ' When depurarLog or depurarLogTareas is "S", the *.log, timer*, lectura*,
                ' AlertaTecnico* and Excepcion* files are purged, each pattern in its own pass
                ' over the top level of the log folder.
                If oComunicacionCFG.depurarLog = "S" Or oComunicacionCFG.depurarLogTareas = "S" Then
                    archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "*.log")

                    For Each archivo In archivos
                        Dim hoy As DateTime = Now

                        If hoy.AddDays(dias) >= File.GetLastWriteTime(archivo) Then

                            File.Delete(archivo)
                            cantidad = cantidad + 1
                        End If
                    Next
                    archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "timer*.*")

                    For Each archivo In archivos
                        Dim hoy As DateTime = Now

                        If hoy.AddDays(dias) >= File.GetLastWriteTime(archivo) Then

                            File.Delete(archivo)
                            cantidad = cantidad + 1
                        End If
                    Next

                    archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "lectura*.*")

                    For Each archivo In archivos
                        Dim hoy As DateTime = Now

                        If hoy.AddDays(dias) >= File.GetLastWriteTime(archivo) Then

                            File.Delete(archivo)
                            cantidad = cantidad + 1
                        End If
                    Next

                    archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "AlertaTecnico*.*")

                    For Each archivo In archivos
                        Dim hoy As DateTime = Now

                        If hoy.AddDays(dias) >= File.GetLastWriteTime(archivo) Then

                            File.Delete(archivo)
                            cantidad = cantidad + 1
                        End If
                    Next
                    archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "Excepcion*.*")

                    For Each archivo In archivos
                        Dim hoy As DateTime = Now

                        If hoy.AddDays(dias) >= File.GetLastWriteTime(archivo) Then

                            File.Delete(archivo)
                            cantidad = cantidad + 1
                        End If
                    Next

                End If
                ' *.cro and *.txt files are purged only when both depurarLog and
                ' depurarLogRegistrador are "S". The bk*.txt import backups match this pattern
                ' too.
                If oComunicacionCFG.depurarLog = "S" And oComunicacionCFG.depurarLogRegistrador = "S" Then
                    archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "*.cro")

                    For Each archivo In archivos
                        Dim hoy As DateTime = Now

                        If hoy.AddDays(dias) >= File.GetLastWriteTime(archivo) Then

                            File.Delete(archivo)
                            cantidad = cantidad + 1
                        End If
                    Next

                    archivos = My.Computer.FileSystem.GetFiles(carpeta, FileIO.SearchOption.SearchTopLevelOnly, "*.txt")

                    For Each archivo In archivos
                        Dim hoy As DateTime = Now

                        If hoy.AddDays(dias) >= File.GetLastWriteTime(archivo) Then

                            File.Delete(archivo)
                            cantidad = cantidad + 1
                        End If
                    Next

                End If

            Catch ex As Exception
            End Try
        End If
        ' The timer is re-enabled even when TimerComandos is off, so ticks keep polling until
        ' commands are enabled. The menu comes back only for a logged-in user.
        TimerComunicacion.Enabled = True
        If oUsuarioLogueado.id > 0 Then pHabilitarMenuPrincipal()

    End Sub

    ''' <summary>
    ''' btnIniciar is enabled only while the agent is stopped, so the download form opens only when
    ''' communication is not active.
    ''' </summary>
    Private Sub ButtonItem1_Click_3(sender As Object, e As EventArgs) Handles btnDownload.Click

        If btnIniciar.Enabled Then

            FormDownload.ShowDialog()

        Else
            MessageBox.Show("No puede usar esta funcion con la comunicacion activa. Detenta la comunicacion e intente nuevamente.", "Control de comunicacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


    End Sub

    ''' <summary>
    ''' Uses the same rule as the download button: the person form opens only while btnIniciar is
    ''' enabled.
    ''' </summary>
    Private Sub btnSubirHuellas_Click(sender As Object, e As EventArgs) Handles btnUpload.Click
        If btnIniciar.Enabled Then
            formPersonas.ShowDialog()

        Else
            MessageBox.Show("No puede usar esta funcion con la comunicacion activa. Detenta la comunicacion e intente nuevamente.", "Control de comunicacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The monitor panel is shown only when SoloHuellas is "N". The frequency unit comes from
    ''' FrecuenciaTipo, and any other code shows the number with no unit.
    ''' </summary>
    Private Sub btnMonitor_Click(sender As Object, e As EventArgs) Handles btnMonitor.Click
        If oComunicacionCFG.SoloHuellas = "N" Then
            pInhabilitarPaneles()

            lblInicio.Text = "Inicio: " & oComunicacionCFG.Inicio
            lblFin.Text = "Fin: " & oComunicacionCFG.Fin
            lblFrecuencia.Text = "Frecuencia: " & oComunicacionCFG.FrecuenciaCantidad
            If oComunicacionCFG.FrecuenciaTipo = "1" Then
                lblFrecuencia.Text &= " minutos"
            ElseIf oComunicacionCFG.FrecuenciaTipo = "0" Then
                lblFrecuencia.Text &= " horas"
            ElseIf oComunicacionCFG.FrecuenciaTipo = "2" Then
                lblFrecuencia.Text &= " segundos"
            End If
            panelMonitoreo.Visible = True

            ' Only one of start and stop is left enabled, matching whether the agent runs:
            ' TimerComandos is what btnIniciar turns on and the tick checks.
            If TimerComandos.Enabled Then
                btnIniciar.Enabled = False
            Else
                btnDetener.Enabled = False
            End If

        Else
            MessageBox.Show("Esta aplicacion no ejecuta comunicacion. Solo puede gestionar huellas.", "Atencion.", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' Hides the configuration, login and monitoring panels so that the caller can show just one of
    ''' them.
    ''' </summary>
    Sub pInhabilitarPaneles()
        panelSistemaCFG.Visible = False
        panelComunicacionCFG.Visible = False
        panelLogin.Visible = False
        panelMonitoreo.Visible = False
        panelLogin.Visible = False

    End Sub


End Class
End Namespace
