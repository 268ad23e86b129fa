Imports System.IO
Imports System.Reflection
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: the program started as its own start does it (info.cfg beside App.exe, the
''' database at 127.0.0.1), the default instance of the main form, SQL on the test database and
''' the answer to the message boxes the program shows.
''' </summary>
Module Programa
    ''' <summary>The test database: ALTEVEL_BD, or altevel.</summary>
    Public ReadOnly BaseDatos As String = If(Environment.GetEnvironmentVariable("ALTEVEL_BD"), "altevel")
    Public ReadOnly CadenaBD As String = "Host=127.0.0.1;Username=postgres;Password=postgres;Database=" & BaseDatos

    Public ReadOnly Property Carpeta As String
        Get
            Return Path.GetDirectoryName(GetType(General).Assembly.Location)
        End Get
    End Property

    Public Sub EscribirInfoCfg(Optional estacion As String = "PC1")
        File.WriteAllLines(Path.Combine(Carpeta, "info.cfg"), {"Estacion=" & estacion, "serverCC=127.0.0.1", "motorCC=PostgreSQL",
            "passCC=postgres", "userCC=postgres", "bdCC=" & BaseDatos, "Cerrar=N", "LogTimerComunicacion=S", "FormatoSalida=C",
            "SoloHuellas=N", "SoloAsistencia=N", "SoloAccesos=N", "PuertoCC=5432"})
    End Sub

    ''' <summary>Empties the tables the tests write and inserts the company, agent and user.</summary>
    Public Sub BaseLimpia()
        Ejecutar("TRUNCATE empresa, agente, usuario, persona, huella_persona, reloj, lote_agente, log_agente, fichadas, " &
                 "rel_grupo_persona, rel_grupo_usuario, rel_reloj_usuario, grupo, parametro_general, auditoria")
        Ejecutar("ALTER SEQUENCE seq_persona RESTART")
        Ejecutar("INSERT INTO empresa (id_empresa, razon_social, cuit) VALUES (1, 'Empresa de prueba', '30-00000000-0')")
        Ejecutar("INSERT INTO agente (id_agente, id_empresa, estacion, id_tipo_agente, directorio_log, max_comandos_reloj, frecuencia_prog, " &
                 "tipo_frecuencia_prog, hora_inicio, hora_fin, mail_remitente) VALUES (1, 1, 'PC1', 1, 'DIRLOGS', 100, 10, 'M', '00:00:00', '23:59:59', '')")
        Ejecutar("INSERT INTO usuario (id_usuario, id_empresa, nombre, apellido, login, clave) VALUES (1, 1, 'Admin', 'Admin', 'admin', 'clave1')")
    End Sub

    ''' <summary>The program's own start, in this process, with a new main form; returns it.</summary>
    Public Function Iniciar() As frmPrincipal
        Principal().Dispose()
        BaseLimpia()
        EscribirInfoCfg()
        General.pInicializarAplicacion()
        Assert.True(General.fConectarBaseDatos(True))
        Dim f = Principal()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Logs in as the test user through the login panel.</summary>
    Public Sub Ingresar(f As frmPrincipal)
        f.txtUsuario.Text = "admin"
        f.txtClave.Text = "clave1"
        f.btnLogin.PerformClick()
    End Sub

    ''' <summary>Clicks the main menu entry with that text, as the user does.</summary>
    Public Sub Menu(f As frmPrincipal, texto As String)
        f.explorerBar1.Controls.OfType(Of Button).Single(Function(b) b.Text = texto).PerformClick()
    End Sub

    ''' <summary>Lets the form's timers and events run until condicion holds or segundos pass.</summary>
    Public Function Esperar(condicion As Func(Of Boolean), Optional segundos As Integer = 10) As Boolean
        Dim limite = Now.AddSeconds(segundos)
        Do Until condicion() OrElse Now > limite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condicion()
    End Function

    ''' <summary>The main form's default instance, the one the modules reach as frmPrincipal.</summary>
    Public Function Principal() As frmPrincipal
        Return Instancia("frmPrincipal")
    End Function

    ''' <summary>The default instance of a form, as the program's own code reaches it.</summary>
    Public Function Instancia(nombre As String) As Object
        Dim proyecto = GetType(General).Assembly.GetType("My.MyProject")
        Dim formularios = proyecto.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return formularios.GetType().GetProperty(nombre).GetValue(formularios)
    End Function

    Public Sub Ejecutar(sql As String, ParamArray valores() As Object)
        Using cnx As New NpgsqlConnection(CadenaBD)
            cnx.Open()
            Using cmd As New NpgsqlCommand(sql, cnx)
                For i = 0 To valores.Length - 1
                    cmd.Parameters.AddWithValue("p" & (i + 1), valores(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Valor(sql As String, ParamArray valores() As Object) As Object
        Using cnx As New NpgsqlConnection(CadenaBD)
            cnx.Open()
            Using cmd As New NpgsqlCommand(sql, cnx)
                For i = 0 To valores.Length - 1
                    cmd.Parameters.AddWithValue("p" & (i + 1), valores(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs accion while every message box or dialog that it opens is answered with OK (or the
    ''' given button), and a file dialog (Mono's: a form with a file name box) opens archivo;
    ''' returns the texts the boxes showed.
    ''' </summary>
    Public Function ConDialogos(accion As Action, Optional respuesta As DialogResult = DialogResult.OK, Optional archivo As String = Nothing) As List(Of String)
        Dim textos As New List(Of String)
        Dim abiertas As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim reloj As New Timer With {.Interval = 200}
        AddHandler reloj.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If abiertas.Contains(f) OrElse Not f.Modal Then Continue For
                                       Dim nombre = If(archivo Is Nothing, Nothing, ControlesDe(f).OfType(Of ComboBox).FirstOrDefault(
                                           Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown))
                                       If nombre IsNot Nothing Then
                                           nombre.Text = archivo
                                           CType(f.AcceptButton, Button).PerformClick()
                                       Else
                                           textos.Add(f.Text & ": " & String.Join(" ", TextosDe(f)))
                                           f.DialogResult = respuesta
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
        Finally
            reloj.Stop()
        End Try
        Return textos
    End Function

    Private Function TextosDe(c As Control) As IEnumerable(Of String)
        Return ControlesDe(c).Where(Function(h) h.Text <> "").Select(Function(h) h.Text)
    End Function

    Private Function ControlesDe(c As Control) As List(Of Control)
        Dim l As New List(Of Control)
        For Each h As Control In c.Controls
            l.Add(h)
            l.AddRange(ControlesDe(h))
        Next
        Return l
    End Function
End Module
