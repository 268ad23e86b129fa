' Loads an agent's runtime settings from an OLE DB database into the shared oSistemaCFG and
' oComunicacionCFG objects, optionally copies them onto the main form's controls, and handles the
' form's navigation buttons. pLeerCFG first turns the station name into an agent id, then reads
' that agent's row, and only then reads the company's general parameters using the EmpresaID the
' first query set. The second query therefore depends on the first. The click handlers switch
' which of the four panels is visible or open other forms modally. The communication panel is
' refused when SoloHuellas is not "N" and disabled for users whose PermisoComunicacionCfg is 1.
Imports System.IO
Imports System.Data.OleDb
Imports DevComponents.DotNetBar

Namespace AlteVel
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

#Region "Leer Configuraciones"
    ''' <summary>
    ''' Loads the agent row, then the company's general parameters, then applies fixed defaults, and
    ''' fills the screen only when ActualizarPantalla is True. Each query sits in its own Try whose
    ''' Catch shows the error to the user when the screen is filled, and a failing query leaves
    ''' whatever values were set up to that point.
    ''' </summary>
    Public Sub pLeerCFG(ByVal oCNX As OleDbConnection, ByVal ActualizarPantalla As Boolean)

        Dim oComD As New OleDbCommand
        ' Starts as Nothing so each Catch can tell whether a reader was ever opened before trying
        ' to close it.
        Dim oReader As OleDbDataReader = Nothing

        With oComD
            .Connection = oCNX
            ' State 0 is ConnectionState.Closed, so an already open connection is reused; the
            ' method never closes it, leaving that to the caller.
            If oCNX.State = 0 Then oCNX.Open()
        End With
        Try
            ' Company fields are reset first, so a missing agent row leaves EmpresaID at -1 and
            ' the parametro_general query then filters on -1.
            oSistemaCFG.EmpresaID = -1
            oSistemaCFG.Empresa = ""
            oSistemaCFG.CUIT = ""
            ' Doubling single quotes keeps a quote inside the station name within the SQL literal;
            ' the -1 test below shows fBuscarID returns -1 when no agent matches.
            oComunicacionCFG.Estacion = fBuscarID("Select id_agente as id FROM agente where estacion = '" & Replace(oSistemaCFG.Estacion, "'", "''") & "'", oCNX)
            If oComunicacionCFG.Estacion = -1 Then
                lblMonitorComunicacion.Text = "Ag. NO EXISTE """ & oSistemaCFG.Estacion & """"
                ' Leaving here skips the parameter query, the fixed defaults at the end and the
                ' whole screen update, not just this block.
                Exit Sub
            End If
            oComD.CommandText = "select id_empresa, frecuencia_prog, tipo_frecuencia_prog, id_agente, hora_inicio, hora_fin, " &
            " id_tipo_ejecucion_agente, envia_reg_ftp, envia_tareas_ftp, envia_reg_mail, envia_tareas_mail, " &
            " mail_destino_tareas, mail_remitente, depurar, depurar_log_reg_erroneas, depurar_log_tareas, " &
            " depurar_log_registrador, depurar_log_general, cantidad_dias_depuracion, hora_depuracion, " &
            " directorio_log, id_tipo_agente, max_comandos_reloj " &
            " from agente where id_agente  = " & oComunicacionCFG.Estacion.ToString
            oReader = oComD.ExecuteReader
            ' Each matching row overwrites the previous values, so the last row wins; with no row,
            ' the reset values and earlier settings remain.
            While oReader.Read
                oSistemaCFG.EmpresaID = oReader("id_empresa")
                ' These lookups run on the same connection while oReader is still open on it.
                oSistemaCFG.Empresa = fBuscarDescripcion("select razon_social as descripcion from empresa where id_empresa = " & oReader("id_empresa"), oCNX)
                oSistemaCFG.CUIT = fBuscarDescripcion("select cuit as descripcion from empresa where id_empresa = " & oReader("id_empresa"), oCNX)
                oSistemaCFG.tipoAgente = oReader.Item("id_tipo_agente")
                oSistemaCFG.dirLog = oReader.Item("directorio_log")
                ' An empty directory name falls back to DIRLOGS, which is created under the
                ' application's own folder if missing.
                If oSistemaCFG.dirLog = "" Then oSistemaCFG.dirLog = "DIRLOGS"
                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog) Then
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog)
                End If
                oComunicacionCFG.CantidadComandos = oReader("max_comandos_reloj")
                ''frecuencia_prog, tipo_frecuencia_prog,
                If Not IsDBNull(oReader("frecuencia_prog")) Then
                    oComunicacionCFG.FrecuenciaCantidad = CInt(oReader("frecuencia_prog"))
                Else
                    ' A null frequency defaults to 10 units.
                    oComunicacionCFG.FrecuenciaCantidad = 10
                End If
                If Not IsDBNull(oReader("tipo_frecuencia_prog")) Then
                    ' M, H and S map to "1", "0" and "2", matching the Minutos, Horas and Segundos
                    ' texts used for the combo below; any other non-null code leaves
                    ' FrecuenciaTipo as it was.
                    If oReader("tipo_frecuencia_prog") = "M" Then
                        oComunicacionCFG.FrecuenciaTipo = "1"
                    End If
                    If oReader("tipo_frecuencia_prog") = "H" Then
                        oComunicacionCFG.FrecuenciaTipo = "0"
                    End If
                    If oReader("tipo_frecuencia_prog") = "S" Then
                        oComunicacionCFG.FrecuenciaTipo = "2"
                    End If
                Else
                    ' A null frequency type becomes "3", which has no combo text, so the frequency
                    ' combo keeps its current text.
                    oComunicacionCFG.FrecuenciaTipo = "3"
                End If

                If Not IsDBNull(oReader("id_tipo_ejecucion_agente")) Then
                    ' Execution type 1 forces "3" whatever frequency type the row holds, so this
                    ' check must stay after the frequency mapping.
                    If oReader("id_tipo_ejecucion_agente") = 1 Then
                        oComunicacionCFG.FrecuenciaTipo = "3"
                    End If
                End If

                ''hora_inicio, hora_fin,
                If Not IsDBNull(oReader("hora_inicio")) Then
                    oComunicacionCFG.Inicio = oReader("hora_inicio").ToString
                Else
                    oComunicacionCFG.Inicio = "01:00:00"
                End If
                ' A plain time such as "08:15:00" has 8 characters and is kept; a longer date-time
                ' string, e.g. 19 characters made of a 10-character date, a space and the time,
                ' keeps characters 12 to 19, which is the time part.
                If oComunicacionCFG.Inicio.ToString.Length > 9 Then
                    oComunicacionCFG.Inicio = Mid(oComunicacionCFG.Inicio.ToString, 12, 8)
                End If
                If Not IsDBNull(oReader("hora_fin")) Then
                    oComunicacionCFG.Fin = oReader("hora_fin").ToString
                Else
                    oComunicacionCFG.Fin = "23:00:00"
                End If
                If oComunicacionCFG.Fin.ToString.Length > 9 Then
                    oComunicacionCFG.Fin = Mid(oComunicacionCFG.Fin.ToString, 12, 8)
                End If
                ' Flags read as strings default to "N" when null; the later screen code treats
                ' only "S" as enabled for FTP.
                If Not IsDBNull(oReader("envia_reg_ftp")) Then
                    oComunicacionCFG.EnvioFTP = CStr(oReader("envia_reg_ftp"))
                Else
                    oComunicacionCFG.EnvioFTP = "N"
                End If
                If Not IsDBNull(oReader("envia_tareas_mail")) Then
                    oComunicacionCFG.enviaMail = CStr(oReader("envia_tareas_mail"))
                Else
                    oComunicacionCFG.enviaMail = "N"
                End If
                ''mail_destino_tareas, mail_remitente,
                If Not IsDBNull(oReader("mail_destino_tareas")) Then
                    oComunicacionCFG.smtp_destinatario = CStr(oReader("mail_destino_tareas"))
                End If
                If Not IsDBNull(oReader("mail_remitente")) Then
                    oComunicacionCFG.smtp_remitente = CStr(oReader("mail_remitente"))
                End If
                If Not IsDBNull(oReader("depurar")) Then
                    oComunicacionCFG.depurarLog = CStr(oReader("depurar"))
                End If
                If Not IsDBNull(oReader("depurar_log_reg_erroneas")) Then
                    oComunicacionCFG.depurarLogErroneas = CStr(oReader("depurar_log_reg_erroneas"))
                End If
                If Not IsDBNull(oReader("depurar_log_registrador")) Then
                    oComunicacionCFG.depurarLogRegistrador = CStr(oReader("depurar_log_registrador"))
                End If
                If Not IsDBNull(oReader("depurar_log_tareas")) Then
                    oComunicacionCFG.depurarLogTareas = CStr(oReader("depurar_log_tareas"))
                End If
                If Not IsDBNull(oReader("depurar_log_general")) Then
                    oComunicacionCFG.depurarLogGeneral = CStr(oReader("depurar_log_general"))
                End If
                If Not IsDBNull(oReader("cantidad_dias_depuracion")) Then
                    oComunicacionCFG.depurarCantidadDias = oReader("cantidad_dias_depuracion")
                End If
            End While
            ' Closing the reader is required before the next ExecuteReader on the same command and
            ' connection.
            oReader.Close()
            ' These three controls are written whatever ActualizarPantalla is, unlike the rest of
            ' the screen update at the end.
            txtEmpresa.Text = oSistemaCFG.Empresa
            txtCUIT.Text = oSistemaCFG.CUIT
            lblMonitorComunicacion.Text = "Monitoreando " & oSistemaCFG.Estacion

        Catch ex As Exception
            ' Closes a reader left open by a failure mid-loop so the parameter query below can
            ' still run.
            If oReader IsNot Nothing AndAlso Not oReader.IsClosed Then oReader.Close()
            ' When ActualizarPantalla is False the error is swallowed silently and loading goes on
            ' with the values set so far.
            If ActualizarPantalla Then MessageBox.Show("Error al leer la configuracion del agente: " & ex.Message, "Atencion", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

        Try
            ' "fecha_baja is null" limits the result to the company's active parameter rows.
            oComD.CommandText = "SELECT id_parametro_general, id_empresa, timeout_lectura, timeout_serie," & _
                                "timeout_tcp, timeout_modem, reintentos, diff_hora_pc_reloj," & _
                                "error_tecnico_comunicacion, error_tecnico_registros, error_fuera_hora," & _
                                "elimina_horarios_duplicadas, elimina_accesos_duplicadas," & _
                                "elimina_genericos_duplicadas, elimina_comedor_duplicadas," & _
                                "diff_duplicada_horarios, diff_duplicada_accesos, diff_duplicada_comedor," & _
                                "diff_duplicada_generico, smtp_host, smtp_puerto, ftp_host, ftp_puerto," & _
                                "ftp_login, ftp_clave, smtp_ssl_tls, timeout_session, paginacion, " & _
                                " usuario_autenticacion, clave_autenticacion, ocultar_foto, digitos_tarjeta, " & _
                                " remitente, sincro_huellas_bio_acc, sincro_huellas_bio_hor " & _
                                " FROM parametro_general " & _
                                " WHERE id_empresa = " & oSistemaCFG.EmpresaID & " and fecha_baja is null "
            oReader = oComD.ExecuteReader
            While oReader.Read
                ''############ OBTENER MINUTOS DUPLICADAS EN FUNCION TIPO AGENTE #############
                Select Case oSistemaCFG.tipoAgente
                    Case EnuTipoAgente.Generico
                        If Not IsDBNull(oReader.Item("diff_duplicada_generico")) Then
                            oComunicacionCFG.MinutosDuplicado = oReader.Item("diff_duplicada_generico")
                        End If
                    Case EnuTipoAgente.Accesos
                        If Not IsDBNull(oReader.Item("diff_duplicada_accesos")) Then
                            oComunicacionCFG.MinutosDuplicado = oReader.Item("diff_duplicada_accesos")
                        End If
                    Case EnuTipoAgente.Horarios
                        If Not IsDBNull(oReader.Item("diff_duplicada_horarios")) Then
                            oComunicacionCFG.MinutosDuplicado = oReader.Item("diff_duplicada_horarios")
                        End If
                    Case EnuTipoAgente.Comedor
                        If Not IsDBNull(oReader.Item("diff_duplicada_comedor")) Then
                            oComunicacionCFG.MinutosDuplicado = oReader.Item("diff_duplicada_comedor")
                        End If
                    Case Else
                        If Not IsDBNull(oReader.Item("diff_duplicada_horarios")) Then
                            oComunicacionCFG.MinutosDuplicado = oReader.Item("diff_duplicada_horarios")
                        End If
                End Select
                If Not IsDBNull(oReader("ftp_host")) Then
                    oComunicacionCFG.ServerFTP = CStr(oReader("ftp_host"))
                End If
                If Not IsDBNull(oReader("ftp_puerto")) Then
                    oComunicacionCFG.PuertoFTP = oReader("ftp_puerto")
                Else
                    ' Defaults when null: FTP port 21, five card digits and one minute of allowed
                    ' PC-to-clock difference.
                    oComunicacionCFG.PuertoFTP = 21
                End If
                If Not IsDBNull(oReader("ftp_login")) Then
                    oComunicacionCFG.UsuarioFTP = CStr(oReader("ftp_login"))
                End If
                If Not IsDBNull(oReader("ftp_clave")) Then
                    oComunicacionCFG.ClaveFTP = CStr(oReader("ftp_clave"))
                End If
                If Not IsDBNull(oReader("digitos_tarjeta")) Then
                    oComunicacionCFG.DigitosTarjeta = CInt(oReader("digitos_tarjeta"))
                Else
                    oComunicacionCFG.DigitosTarjeta = 5
                End If
                If Not IsDBNull(oReader("diff_hora_pc_reloj")) Then
                    oComunicacionCFG.DiferenciaMinutosRelojPC = CInt(oReader("diff_hora_pc_reloj"))
                Else
                    oComunicacionCFG.DiferenciaMinutosRelojPC = 1
                End If
                If Not IsDBNull(oReader("smtp_host")) Then
                    oComunicacionCFG.smtpServer = CStr(oReader("smtp_host"))
                Else
                    oComunicacionCFG.smtpServer = ""
                End If
                If Not IsDBNull(oReader("smtp_puerto")) Then
                    oComunicacionCFG.smtpPuerto = CStr(oReader("smtp_puerto"))
                Else
                    oComunicacionCFG.smtpPuerto = ""
                End If
                If Not IsDBNull(oReader("smtp_ssl_tls")) Then
                    oComunicacionCFG.smtp_SSL = CStr(oReader("smtp_ssl_tls"))
                Else
                    oComunicacionCFG.smtp_SSL = "N"
                End If
                If Not IsDBNull(oReader("usuario_autenticacion")) Then
                    oComunicacionCFG.smtpUsuario = CStr(oReader("usuario_autenticacion"))
                Else
                    oComunicacionCFG.smtpUsuario = ""
                End If
                If Not IsDBNull(oReader("clave_autenticacion")) Then
                    oComunicacionCFG.smtpClave = CStr(oReader("clave_autenticacion"))
                Else
                    oComunicacionCFG.smtpClave = ""
                End If
                ' A sender set on the agent row takes precedence; the company-wide remitente is
                ' used only when none was read before.
                If oComunicacionCFG.smtp_remitente.Length = 0 Then
                    If Not IsDBNull(oReader("remitente")) Then
                        oComunicacionCFG.smtp_remitente = CStr(oReader("remitente"))
                    End If
                End If

                ' A null error count leaves cantidadErroresComunicacion as it was.
                If Not IsDBNull(oReader("error_tecnico_comunicacion")) Then
                    oComunicacionCFG.cantidadErroresComunicacion = CInt(oReader("error_tecnico_comunicacion"))
                End If
                If Not IsDBNull(oReader("sincro_huellas_bio_acc")) Then
                    oComunicacionCFG.sincronizarHuellasAccesos = CStr(oReader("sincro_huellas_bio_acc"))
                Else
                    oComunicacionCFG.sincronizarHuellasAccesos = "N"
                End If
                If Not IsDBNull(oReader("sincro_huellas_bio_hor")) Then
                    oComunicacionCFG.sincronizarHuellasAsistencia = CStr(oReader("sincro_huellas_bio_hor"))
                Else
                    oComunicacionCFG.sincronizarHuellasAsistencia = "N"
                End If
            End While
            oReader.Close()
        Catch ex As Exception
            ' Same cleanup as the first Catch, so a reader never stays open after the method
            ' returns.
            If oReader IsNot Nothing AndAlso Not oReader.IsClosed Then oReader.Close()
            If ActualizarPantalla Then MessageBox.Show("Error al leer los parametros generales: " & ex.Message, "Atencion", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try
        ' These fixed values are applied after both queries even if either failed, and they
        ' replace anything set before this call.
        oComunicacionCFG.ActualizarFechaHora = True
        oComunicacionCFG.Automatico = True
        oComunicacionCFG.Borrar = True
        oComunicacionCFG.CerrarAutomatico = False
        oComunicacionCFG.ArchivoLectura = My.Application.Info.DirectoryPath & "\fichadas.cro"
        oComunicacionCFG.FormatoArchivoLectura = "C"

        ' The screen is filled from the configuration objects rather than from the readers, so it
        ' also shows values left from earlier calls when a query failed.
        If ActualizarPantalla Then
            txtInicio.Text = oComunicacionCFG.Inicio
            txtFin.Text = oComunicacionCFG.Fin
            ' Only "1", "0" and "2" have combo texts; "3" leaves cbFrecuenciaTipo unchanged.
            If oComunicacionCFG.FrecuenciaTipo = "1" Then cbFrecuenciaTipo.Text = "Minutos"
            If oComunicacionCFG.FrecuenciaTipo = "0" Then cbFrecuenciaTipo.Text = "Horas"
            If oComunicacionCFG.FrecuenciaTipo = "2" Then cbFrecuenciaTipo.Text = "Segundos"
            txtDigitosTarjeta.Text = oComunicacionCFG.DigitosTarjeta.ToString
            txtFrecuenciaCantidad.Text = oComunicacionCFG.FrecuenciaCantidad
            optIniciarAutomatico.Checked = oComunicacionCFG.Automatico
            optBorrarRegistracionees.Checked = oComunicacionCFG.Borrar
            optActualizarFechaHora.Checked = oComunicacionCFG.ActualizarFechaHora
            ' The format list is cleared before being refilled so repeated calls do not duplicate
            ' entries.
            cbFormato.Items.Clear()
            cbFormato.Items.Add("CRONOS")
            cbFormato.Items.Add("PEN-ZK")
            cbFormato.Items.Add("CRONOS 8")
            cbFormato.Items.Add("CRONOS 10")
            cbFormato.Items.Add("REIWIN")
            ' FormatoArchivoLectura was just fixed to "C", so CRONOS is the entry selected here.
            If oComunicacionCFG.FormatoArchivoLectura = "C" Then cbFormato.Text = "CRONOS"
            If oComunicacionCFG.FormatoArchivoLectura = "P" Then cbFormato.Text = "PEN-ZK"
            If oComunicacionCFG.FormatoArchivoLectura = "8" Then cbFormato.Text = "CRONOS 8"
            If oComunicacionCFG.FormatoArchivoLectura = "0" Then cbFormato.Text = "CRONOS 10"
            If oComunicacionCFG.FormatoArchivoLectura = "N" Then cbFormato.Text = "REIWIN"
            txtArchivo.Text = oComunicacionCFG.ArchivoLectura
            iiMinutosDuplicado.Value = oComunicacionCFG.MinutosDuplicado
            iiDifRelojPC.Value = oComunicacionCFG.DiferenciaMinutosRelojPC
            ' Any value other than "S", including the "N" default, leaves the FTP box unchecked.
            If oComunicacionCFG.EnvioFTP = "S" Then chkFTP.Checked = True Else chkFTP.Checked = False
            txtServerFTP.Text = oComunicacionCFG.ServerFTP
            txtPuertoFTP.Text = oComunicacionCFG.PuertoFTP
            txtUsuarioFTP.Text = oComunicacionCFG.UsuarioFTP
            txtClaveFTP.Text = oComunicacionCFG.ClaveFTP
            ' FormatoSalida is not assigned in this method, so the combo shows whatever value the
            ' object already holds.
            cbFormatoSalida.Text = fTipoMsgFormato(oComunicacionCFG.FormatoSalida)
            lblTipoAgente.Text = "Tipo de agente: " & fTipoAgenteIntStr(oSistemaCFG.tipoAgente)
            txtMaxComandos.Text = oComunicacionCFG.CantidadComandos
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Both the button and the label close the form.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles btnSalir.Click, lblSalir.Click
        Me.Close()
    End Sub

    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSistemaCfg.Click
        ' The panel's contents are refreshed before it is shown, and the other three panels are
        ' hidden so only one is visible.
        pMostrarSistemaCFG()
        panelSistemaCFG.Visible = True
        panelComunicacionCFG.Visible = False
        panelLogin.Visible = False
        panelMonitoreo.Visible = False
    End Sub

    Private Sub btnABMPersonas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComunicacionRelojes.Click
        ' Opens the clock communication form modally; this form waits until it is closed.
        frmRegistradores.ShowDialog()
    End Sub

    Private Sub btnComunicacionCfg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComunicacionCfg.Click
        ' Only "N" allows the communication settings; any other value shows the fingerprint-only
        ' message and leaves the panels as they are.
        If oComunicacionCFG.SoloHuellas = "N" Then
            panelSistemaCFG.Visible = False
            panelComunicacionCFG.Visible = True
            panelLogin.Visible = False
            panelMonitoreo.Visible = False
            ' With permission value 1 the panel is still shown, but its controls are disabled so
            ' the settings can be viewed and not edited.
            If oUsuarioLogueado.PermisoComunicacionCfg = 1 Then
                panelComunicacionCFG.Enabled = False
            End If
        Else
            MessageBox.Show("Esta aplicacion no ejectua comunicacion, solo puede administrar huellas.", "Atencion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached with AddHandler or called directly; it
    ''' shows formPersonas modally with this form as owner.
    ''' </summary>
    Private Sub btnPersonasAbm_Click(sender As Object, e As EventArgs)
        formPersonas.ShowDialog(Me)
    End Sub

End Class
End Namespace
