Imports System.Data.OleDb

Namespace AlteVel
Partial Public Class frmPrincipal

#Region "Parametros de comunicacion"
    ''' <summary>
    ''' Saves the communication panel where pLeerCFG reads it: the schedule, frequency, FTP switch
    ''' and command limit to agente; the duplicate window of the agent's type, the clock-PC
    ''' difference, card digits and FTP server to parametro_general; the export format to info.cfg.
    ''' Frequency texts map back to the letters pLeerCFG reads (Minutos M, Horas H, Segundos S);
    ''' any other text is stored as null, which pLeerCFG reads as "3".
    ''' </summary>
    Private Sub bntComunicacionGrabar_Click(sender As Object, e As EventArgs) Handles bntComunicacionGrabar.Click
        Dim cmd As New OleDbCommand
        Dim sTipo As Object = DBNull.Value
        Dim sColumna As String

        oComunicacionCFG.FrecuenciaCantidad = Val(txtFrecuenciaCantidad.Text)
        If cbFrecuenciaTipo.Text = "Minutos" Then
            oComunicacionCFG.FrecuenciaTipo = tMIN
            sTipo = "M"
        ElseIf cbFrecuenciaTipo.Text = "Horas" Then
            oComunicacionCFG.FrecuenciaTipo = tHORA
            sTipo = "H"
        ElseIf cbFrecuenciaTipo.Text = "Segundos" Then
            oComunicacionCFG.FrecuenciaTipo = tSEG
            sTipo = "S"
        End If
        oComunicacionCFG.CantidadComandos = Val(txtMaxComandos.Text)
        oComunicacionCFG.MinutosDuplicado = iiMinutosDuplicado.Value
        oComunicacionCFG.DiferenciaMinutosRelojPC = iiDifRelojPC.Value
        oComunicacionCFG.DigitosTarjeta = Val(txtDigitosTarjeta.Text)
        oComunicacionCFG.ServerFTP = txtServerFTP.Text
        oComunicacionCFG.PuertoFTP = Val(txtPuertoFTP.Text)
        oComunicacionCFG.UsuarioFTP = txtUsuarioFTP.Text
        oComunicacionCFG.ClaveFTP = txtClaveFTP.Text
        For Each sFormato As String In {frmCRONOS, frmPEN, frmCRONOS8, frmCRONOS10, frmSAP, frmSAP1, frmSAP2, frmNN, frmSOFTLAND, frmWELROVO}
            If fTipoMsgFormato(sFormato) = cbFormatoSalida.Text Then oComunicacionCFG.FormatoSalida = sFormato
        Next

        ' The same column pLeerCFG takes the duplicate window from for this agent type.
        Select Case oSistemaCFG.tipoAgente
            Case EnuTipoAgente.Generico
                sColumna = "diff_duplicada_generico"
            Case EnuTipoAgente.Accesos
                sColumna = "diff_duplicada_accesos"
            Case EnuTipoAgente.Comedor
                sColumna = "diff_duplicada_comedor"
            Case Else
                sColumna = "diff_duplicada_horarios"
        End Select

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.Connection = oCNX
            cmd.CommandText = "update agente set hora_inicio = ?, hora_fin = ?, frecuencia_prog = ?, tipo_frecuencia_prog = ?, envia_reg_ftp = ?, max_comandos_reloj = ? where id_agente = ?"
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.Inicio)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.Fin)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.FrecuenciaCantidad)
            cmd.Parameters.AddWithValue("?", sTipo)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.EnvioFTP)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.CantidadComandos)
            cmd.Parameters.AddWithValue("?", CInt(oComunicacionCFG.Estacion))
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()
            cmd.CommandText = "update parametro_general set " & sColumna & " = ?, diff_hora_pc_reloj = ?, digitos_tarjeta = ?, ftp_host = ?, ftp_puerto = ?, ftp_login = ?, ftp_clave = ? where id_empresa = ? and fecha_baja is null"
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.MinutosDuplicado)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.DiferenciaMinutosRelojPC)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.DigitosTarjeta)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.ServerFTP)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.PuertoFTP)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.UsuarioFTP)
            cmd.Parameters.AddWithValue("?", oComunicacionCFG.ClaveFTP)
            cmd.Parameters.AddWithValue("?", CInt(oSistemaCFG.EmpresaID))
            cmd.ExecuteNonQuery()

            pGrabarInfoBasicaAplicacion()
            MessageBox.Show("Los parametros de comunicacion se grabaron con exito.", "Parametros de comunicacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("Error al grabar los parametros de comunicacion. Error: " & ex.Message, "Parametros de comunicacion", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>Turns FTP sending on ("S") or off ("N"), and the FTP fields with it.</summary>
    Private Sub chkFTP_CheckedChanged(sender As Object, e As EventArgs) Handles chkFTP.CheckedChanged
        If chkFTP.Checked Then oComunicacionCFG.EnvioFTP = "S" Else oComunicacionCFG.EnvioFTP = "N"
        txtServerFTP.Enabled = chkFTP.Checked
        txtPuertoFTP.Enabled = chkFTP.Checked
        txtUsuarioFTP.Enabled = chkFTP.Checked
        txtClaveFTP.Enabled = chkFTP.Checked
    End Sub

    ''' <summary>
    ''' The start of the schedule, HH:mm:ss, taken only once fHoraStrInt reads it as a time, the
    ''' way the timer reads it, so text typed halfway keeps the last valid start.
    ''' </summary>
    Private Sub txtInicio_TextChanged(sender As Object, e As EventArgs) Handles txtInicio.TextChanged
        If fHoraStrInt(txtInicio.Text) > -9999 Then oComunicacionCFG.Inicio = txtInicio.Text
    End Sub

    ''' <summary>The end of the schedule, HH:mm:ss; a text that is no time is told and undone.</summary>
    Private Sub txtFin_LostFocus(sender As Object, e As EventArgs) Handles txtFin.LostFocus
        If fHoraStrInt(txtFin.Text) > -9999 Then
            oComunicacionCFG.Fin = txtFin.Text
        Else
            MessageBox.Show("La hora de fin debe tener la forma HH:mm:ss.", "Parametros de comunicacion", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtFin.Text = oComunicacionCFG.Fin
        End If
    End Sub
#End Region

#Region "Monitor"
    ''' <summary>
    ''' Starts the agent: the next run time, TimerComandos (which TimerComunicacion_Tick checks)
    ''' and TimerComunicacion on, and only Detener left to press.
    ''' </summary>
    Private Sub btnIniciar_Click(sender As Object, e As EventArgs) Handles btnIniciar.Click
        oComunicacionCFG.HoraEjecucion = fCalcularProximaEjecucion(oAsistenciaCFG, oComunicacionCFG, "C")
        lblComEstado.Text = "Comunicacion automatica activa"
        lblComProximaEjecucion.Text = "Proxima Ejecucion: " & oComunicacionCFG.HoraEjecucion
        TimerComandos.Enabled = True
        TimerComunicacion.Enabled = True
        btnIniciar.Enabled = False
        btnDetener.Enabled = True
    End Sub

    ''' <summary>Stops the agent: both timers off, and only Iniciar left to press.</summary>
    Private Sub btnDetener_Click(sender As Object, e As EventArgs) Handles btnDetener.Click
        TimerComandos.Enabled = False
        TimerComunicacion.Enabled = False
        lblComEstado.Text = "Comunicacion automatica no activada"
        lblComProximaEjecucion.Text = "Proxima Ejecucion:"
        btnIniciar.Enabled = True
        btnDetener.Enabled = False
    End Sub

    Private Sub btnCerrar_Click(sender As Object, e As EventArgs) Handles btnCerrar.Click
        panelMonitoreo.Visible = False
    End Sub
#End Region

End Class
End Namespace
