Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' The communication agent: its parameters panel, the monitor that starts and stops it, and the
''' reading passes of TimerComunicacion over the clock stand-ins (files in a temporary
''' ALTEVEL_RELOJES folder). FTP and mail go to Debian's pyftpdlib and Python's smtpd on 127.0.0.1.
''' </summary>
Public Class ComunicacionTests
    Implements IDisposable

    Private ReadOnly sRelojes As String = Path.Combine(Path.GetTempPath(), "relojes_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly sLogs As String = Path.Combine(Carpeta, "DIRLOGS")
    Private ReadOnly lServidores As New List(Of Process)

    ''' <summary>
    ''' The program started and logged in, its agent online (each tick within the schedule reads)
    ''' with FTP and mail on 127.0.0.1 in its settings.
    ''' </summary>
    Private Function Preparar() As frmPrincipal
        Directory.CreateDirectory(sRelojes)
        Environment.SetEnvironmentVariable("ALTEVEL_RELOJES", sRelojes)
        If Directory.Exists(sLogs) Then Directory.Delete(sLogs, True)
        Dim f = Iniciar()
        Ejecutar("UPDATE agente SET id_tipo_ejecucion_agente = 1, envia_reg_ftp = 'S', envia_tareas_mail = 'S', mail_destino_tareas = 'jefe@prueba.com', mail_remitente = 'agente@prueba.com'")
        Ejecutar("INSERT INTO parametro_general (id_parametro_general, id_empresa, ftp_host, ftp_puerto, ftp_login, ftp_clave, smtp_host, smtp_puerto, " &
                 "error_tecnico_comunicacion) VALUES (1, 1, '127.0.0.1', 2121, 'ftp', 'clave', '127.0.0.1', 2525, 0)")
        f.pLeerCFG(oCNX, True)
        Ingresar(f)
        Return f
    End Function

    ''' <summary>An active network clock of agent 1 with no password, and its file when lines are given.</summary>
    Private Sub Reloj(id As Integer, modelo As Integer, descripcion As String, puerto As Integer, ParamArray lineas() As String)
        Ejecutar("INSERT INTO reloj (id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, descripcion, velocidad, activo, " &
                 "ip_tcp, puerto_tcp, archivo_reg, actualizar_hora, clave_comunicacion, borrar_al_descargar, es_lector, es_enrolador) " &
                 "VALUES (@p1, 1, 1, '1', @p2, '2', @p3, '115200', 'S', @p4, @p5, @p6, 'S', '', 'S', 'N', 'N')",
                 id, modelo, descripcion, "127.0.0." & id, puerto, descripcion & ".txt")
        If lineas.Length > 0 Then File.WriteAllLines(Path.Combine(sRelojes, "127.0.0." & id & "_" & puerto & ".txt"), lineas)
    End Sub

    ''' <summary>Starts the agent from the monitor, lets one reading pass run and stops it.</summary>
    Private Sub LeerUnaVez(f As frmPrincipal)
        Menu(f, "Ver la actividad de la comunicacion")
        f.TimerComunicacion.Interval = 200
        f.btnIniciar.PerformClick()
        Assert.True(Esperar(Function() CInt(Valor("SELECT count(*) FROM log_agente WHERE descripcion = 'Fin ciclo de lectura'")) > 0, 60))
        f.btnDetener.PerformClick()
    End Sub

    ''' <summary>A Debian Python server on 127.0.0.1, once its port answers; its output goes to salida.</summary>
    Private Sub Servidor(argumentos As String, puerto As Integer, Optional salida As Text.StringBuilder = Nothing)
        Dim p As New Process With {.StartInfo = New ProcessStartInfo("/usr/bin/python3", "-u " & argumentos) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}}
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             If salida IsNot Nothing Then SyncLock salida : salida.AppendLine(e.Data) : End SyncLock
                                         End Sub
        p.Start()
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        lServidores.Add(p)
        Assert.True(Esperar(Function()
                                Try
                                    Using c As New TcpClient("127.0.0.1", puerto)
                                    End Using
                                    Return True
                                Catch ex As SocketException
                                    Return False
                                End Try
                            End Function))
    End Sub

    ''' <summary>The control loses the focus, as when the user moves on from it.</summary>
    Private Sub Dejar(c As Control)
        GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In lServidores
            p.Kill()
        Next
        Environment.SetEnvironmentVariable("ALTEVEL_RELOJES", Nothing)
        Directory.Delete(sRelojes, True)
    End Sub

    ''' <summary>
    ''' One pass reads a ZK B/W, an SBXPC and an FP_CLOCK clock: every punch reaches fichadas and
    ''' the clock's export file, the file reaches the FTP server, each clock is cleared and its
    ''' time set, and the queued bajaTarjeta of the ZK and of the SBXPC (for a person with no clock
    ''' password) remove the user from the clock and leave the queue, also when one lote holds
    ''' commands for several clocks. A TFT clock's punch with a text user id is read too, and a
    ''' punch just after midnight is no duplicate of one read before it for a later day.
    ''' </summary>
    <Fact>
    Public Sub UnaLecturaGrabaLasFichadasDeLosTresModelosYCorreLosComandos()
        Dim sFTP = Path.Combine(sRelojes, "ftp")
        Directory.CreateDirectory(sFTP)
        Dim f = Preparar()
        Servidor("-m pyftpdlib -i 127.0.0.1 -p 2121 -w -u ftp -P clave -d " & sFTP, 2121)
        Reloj(1, 8, "zk", 4370, "USER|7|Baja||0||1", "LOG|5|1|0|2024-03-01 08:05:00|0", "LOG|6|1|1|2024-03-01 17:30:00|0")
        Reloj(2, 11, "sbxpc", 5005, "USER|4|Baja||0|123|1", "LOG|8|1|0|2024-03-01 08:10:00|0")
        Reloj(3, 12, "fpclock", 5005, "USER|9|Baja||0||1", "FP|9|0|1|1+2+3", "LOG|9|1|0|2024-03-01 08:15:00|3")
        Reloj(4, 7, "tft", 4370, "DATO|TFT|1", "LOG|A12|1|0|2024-03-01 08:20:00|0", "LOG|12|1|0|2024-03-02 23:58:00|0", "LOG|12|1|0|2024-03-01 00:05:00|0")
        Ejecutar("UPDATE parametro_general SET diff_duplicada_generico = 10")
        Ejecutar("INSERT INTO lote_agente (id_lote, id_reloj, orden, cmd, params) VALUES (1, 1, 1, 'bajaTarjeta', '7;'), (2, 2, 1, 'bajaTarjeta', '4;'), (1, 3, 1, 'bajaTarjeta', '9;')")

        LeerUnaVez(f)

        Assert.Equal("4:12:5 1:5:485 1:6:1050 2:8:490 3:9:495 4:A12:500", Valor("SELECT string_agg(fichada_idreloj || ':' || fichada_numero || ':' || fichada_hora, ' ' " &
                                                                "ORDER BY fichada_numero) FROM fichadas WHERE fichada_fecha = '20240301'"))
        Assert.Equal({"00005 01/03/2024 08:05 01 0", "00006 01/03/2024 17:30 01 1"}, File.ReadAllLines(Path.Combine(sLogs, "zk.txt")))
        Assert.Equal({"00009 01/03/2024 08:15 01 3"}, File.ReadAllLines(Path.Combine(sLogs, "fpclock.txt")))
        Assert.Equal({"00008 01/03/2024 08:10 01 1"}, File.ReadAllLines(Path.Combine(sLogs, "sbxpc.txt")))
        For Each sReloj In {"zk", "sbxpc", "fpclock"}
            Assert.True(File.Exists(Path.Combine(sFTP, sReloj & ".txt")), sReloj & " por FTP")
        Next
        For Each sArchivo In Directory.GetFiles(sRelojes, "127.0.0.*")
            Dim sMemoria = File.ReadAllText(sArchivo)
            Assert.DoesNotContain("LOG|", sMemoria)
            Assert.Contains("TIME|", sMemoria)
        Next
        Assert.DoesNotContain("USER|7|", File.ReadAllText(Path.Combine(sRelojes, "127.0.0.1_4370.txt")))
        Assert.DoesNotContain("USER|4|", File.ReadAllText(Path.Combine(sRelojes, "127.0.0.2_5005.txt")))
        Assert.DoesNotContain("USER|9|", File.ReadAllText(Path.Combine(sRelojes, "127.0.0.3_5005.txt")))
        Assert.Equal(0, CInt(Valor("SELECT count(*) FROM lote_agente")))
    End Sub

    ''' <summary>
    ''' Descargar on FormDownload hands the chosen enrolling clocks' fingerprints to huella_persona
    ''' (ZK TFT and B/W) and their users' cards to persona (FP_CLOCK): a user with no card or
    ''' password gets none.
    ''' </summary>
    <Fact>
    Public Sub DescargarLasHuellasDeUnRelojEnrolador()
        Preparar()
        Reloj(5, 7, "enrolador", 4370, "DATO|TFT|1", "USER|200|Gomez Ana||0||1", "FP|200|3|1|PLANTILLA_ANA")
        Reloj(7, 8, "enrolador bn", 4370, "USER|400|Paz||0||1", "FP|400|2|1|PLANTILLA_PAZ")
        Reloj(6, 12, "enrolador fp", 5005, "USER|300|Ruiz|12|0|555|1", "USER|301|Sosa||0||1", "FP|301|1|1|7+8+9")
        Ejecutar("UPDATE reloj SET es_enrolador = 'S'")
        Ejecutar("INSERT INTO persona (id_persona, id_empresa, apellido, nombre, tarjeta) VALUES (2, 1, 'Gomez', 'Ana', '200'), (3, 1, 'Ruiz', 'Ana', '300'), (4, 1, 'Sosa', 'Eva', '301'), (5, 1, 'Paz', 'Eva', '400')")
        Dim d As FormDownload = Instancia("FormDownload")
        d.Show()
        For Each item As ListViewItem In d.lvRegistradores.Items
            item.Checked = True
        Next
        d.btnDescargar.PerformClick()
        d.Close()
        Assert.Equal("2:3:PLANTILLA_ANA 5:2:PLANTILLA_PAZ", Valor("SELECT string_agg(id_persona || ':' || dedo || ':' || huella, ' ' ORDER BY id_persona) FROM huella_persona"))
        Assert.Equal("555:12 0:0", Valor("SELECT string_agg(tarjeta_zk || ':' || clave_reloj, ' ' ORDER BY id_persona) FROM persona WHERE id_persona IN (3, 4)"))
    End Sub

    ''' <summary>A clock with no file writes the technical alert log and mails the alert to the agent's SMTP server.</summary>
    <Fact>
    Public Sub UnRelojQueNoRespondeDaLaAlertaYElCorreo()
        Dim sCorreo As New Text.StringBuilder
        Dim f = Preparar()
        Servidor("-W ignore -m smtpd -n -c DebuggingServer 127.0.0.1:2525", 2525, sCorreo)
        Reloj(4, 8, "apagado", 4370)

        LeerUnaVez(f)

        Assert.Contains("Reg: apagado, IP: 127.0.0.4, puerto: 4370", File.ReadAllText(Directory.GetFiles(sLogs, "AlertaTecnico-*.log").Single()))
        Assert.True(Esperar(Function() sCorreo.ToString.Contains("Registrador = apagado")), sCorreo.ToString)
        Assert.Contains("jefe@prueba.com", sCorreo.ToString)
    End Sub

    ''' <summary>
    ''' Iniciar starts the timers with the next run shown and leaves only Detener; a tick while no
    ''' one is logged in keeps the menu closed; Detener stops it all and leaves only Iniciar.
    ''' </summary>
    <Fact>
    Public Sub IniciarYDetenerElAgente()
        Dim f = Preparar()
        Menu(f, "Ver la actividad de la comunicacion")
        f.TimerComunicacion.Interval = 200
        f.btnIniciar.PerformClick()
        Assert.True(f.TimerComandos.Enabled And f.TimerComunicacion.Enabled And f.btnDetener.Enabled And Not f.btnIniciar.Enabled)
        Assert.Matches("^Proxima Ejecucion: \d\d:\d\d:\d\d$", f.lblComProximaEjecucion.Text)

        Menu(f, "Cerrar sesion (logout)")
        Assert.True(Esperar(Function() CInt(Valor("SELECT count(*) FROM log_agente WHERE descripcion = 'Fin ciclo de lectura'")) > 0, 60))
        Assert.False(f.btnMonitor.Enabled)

        Ingresar(f)
        Menu(f, "Ver la actividad de la comunicacion")
        f.btnDetener.PerformClick()
        Assert.True(Not f.TimerComandos.Enabled And Not f.TimerComunicacion.Enabled And f.btnIniciar.Enabled And Not f.btnDetener.Enabled)
    End Sub

    ''' <summary>
    ''' The parameters panel saved goes where pLeerCFG reads it (agente, parametro_general,
    ''' info.cfg); an end time that is no time is told and undone.
    ''' </summary>
    <Fact>
    Public Sub GrabarLosParametrosLosDejaDondeLosLeeElPrograma()
        Dim f = Preparar()
        Menu(f, "Parametros")
        Assert.True(f.grpCfgComunicacion.Enabled And f.GroupBox1.Enabled)
        f.txtInicio.Text = "06:00:00"
        f.txtFin.Text = "25:61"
        Dim avisos = ConDialogos(Sub() Dejar(f.txtFin))
        Assert.Equal("23:59:59", f.txtFin.Text)
        f.txtFin.Text = "20:30:00"
        Dejar(f.txtFin)
        f.txtFrecuenciaCantidad.Text = "2"
        f.cbFrecuenciaTipo.SelectedItem = "Horas"
        f.chkFTP.Checked = False
        f.txtServerFTP.Text = "ftp.prueba.com"
        f.cbFormatoSalida.SelectedItem = "PEN-ZK"
        ConDialogos(Sub() f.bntComunicacionGrabar.PerformClick())

        Assert.Single(avisos)
        Assert.False(f.txtUsuarioFTP.Enabled)
        Assert.Equal("06:00:00 20:30:00 2 H N", Valor("SELECT concat_ws(' ', hora_inicio, hora_fin, frecuencia_prog, tipo_frecuencia_prog, envia_reg_ftp) FROM agente"))
        Assert.Equal("ftp.prueba.com", Valor("SELECT ftp_host FROM parametro_general"))
        Assert.Contains("FormatoSalida=P", File.ReadAllLines(Path.Combine(Carpeta, "info.cfg")))
    End Sub

End Class
