Imports System.IO
Imports System.Reflection

''' <summary>
''' formPersonas (people, upload to clocks) and FormURU (enrolment), opened as the program opens
''' them: the default instances, after the login, on people of the logged user's group.
''' </summary>
Public Class PersonasTests

    Private Function Abrir() As formPersonas
        ' A form left open by a failed test is closed, so that each test loads its own.
        For Each abierta In Application.OpenForms.OfType(Of formPersonas).ToList()
            abierta.Close()
        Next
        Dim f = Iniciar()
        Ejecutar("INSERT INTO grupo (id_grupo, descripcion) VALUES (1, 'G1')")
        Ejecutar("INSERT INTO rel_grupo_usuario VALUES (1, 1)")
        Ingresar(f)
        Return Instancia("formPersonas")
    End Function


    Private Sub Persona(id As Integer, apellido As String, nombre As String, idEnroll As String)
        Ejecutar("INSERT INTO persona (id_persona, id_empresa, apellido, nombre, nombre_corto, legajo, tarjeta, tarjeta_zk) VALUES (@p1, 1, @p2, @p3, @p3, @p4, @p4, '0')", id, apellido, nombre, idEnroll)
        Ejecutar("INSERT INTO rel_grupo_persona VALUES (1, @p1)", id)
    End Sub

    Private Function Apellidos(p As formPersonas) As List(Of String)
        Return p.lvPersonas.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text & " " & i.SubItems(3).Text).ToList()
    End Function

    Private Sub Elegir(p As formPersonas, fila As Integer)
        p.lvPersonas.Items(fila).Focused = True
        p.lvPersonas.Items(fila).Selected = True
    End Sub

    Private Sub Cargar(p As formPersonas, apellido As String, nombre As String, legajo As String)
        p.txtApellido.Text = apellido
        p.txtNombre.Text = nombre
        p.txtLegajo.Text = legajo
    End Sub

    <Fact>
    Public Sub AltaEdicionYBajaDeUnaPersonaSeVenEnLaLista()
        Dim p = Abrir()
        ' A person of no group of the user, with an id above the one the new person gets.
        Ejecutar("INSERT INTO persona (id_persona, id_empresa, apellido, nombre) VALUES (9, 1, 'Ruiz', 'Luis')")
        p.Show()
        p.btnNuevo.PerformClick()
        Cargar(p, "Gomez", "Ana", "010")
        p.btnGrabar.PerformClick()
        Assert.Equal({"Gomez Ana"}, Apellidos(p))
        Assert.Equal("Gomez", p.txtApellido.Text)

        Elegir(p, 0)
        p.cmEditar.PerformClick()
        p.txtNombre.Text = "Ana Maria"
        p.cmGrabar.PerformClick()
        Assert.Equal({"Gomez Ana Maria"}, Apellidos(p))
        Assert.Equal("010", Valor("SELECT legajo FROM persona WHERE nombre = 'Ana Maria' AND fecha_baja IS NULL"))

        Elegir(p, 0)
        Dim avisos = ConDialogos(Sub() p.btnBorrar.PerformClick())
        Assert.Equal(2, avisos.Count)
        Assert.Empty(Apellidos(p))
        Assert.Equal("Ruiz", Valor("SELECT string_agg(apellido, ' ') FROM persona"))
        p.Close()
    End Sub

    ''' <summary>Importar TXT makes each line of the file a person of the user's groups, seen in the list.</summary>
    <Fact>
    Public Sub ImportarUnArchivoDeTextoAgregaLasPersonasALaLista()
        Dim archivo = Path.Combine(Path.GetTempPath(), "importar-" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(archivo, {"030;30;Diaz;CAT;A1;N;H1;Rosa;False;01/03/2024;N;123", "031;31;Vega Luis;CAT;A1;N;H1;;True;02/03/2024;N;0"})
        Dim p = Abrir()
        p.Show()
        Dim avisos = ConDialogos(Sub() p.btnImportar.PerformClick(), archivo:=archivo)
        Assert.Equal("Fin de la importacion: OK", Assert.Single(avisos))
        Assert.Equal({"Diaz Rosa", "Vega Luis"}, Apellidos(p))
        Assert.Equal("30:123 31:0", Valor("SELECT string_agg(tarjeta || ':' || tarjeta_zk, ' ' ORDER BY legajo) FROM persona"))
        p.Close()
    End Sub

    ''' <summary>A new person with the name or the enroll id of another is refused.</summary>
    <Fact>
    Public Sub OtraPersonaConElMismoApellidoYNombreOIdEnrollNoSeGraba()
        Dim p = Abrir()
        Persona(1, "Perez", "Juan", "5")
        p.Show()
        p.btnNuevo.PerformClick()
        Cargar(p, "Perez", "Juan", "020")
        Dim avisos = ConDialogos(Sub() p.btnGrabar.PerformClick())
        Assert.Equal("Apellido y nombre duplicados: OK", Assert.Single(avisos))
        p.txtNombre.Text = "Jose"
        p.txtIDEnroll.Text = "5"
        Assert.Equal("ID enroll duplicado: OK", Assert.Single(ConDialogos(Sub() p.btnGrabar.PerformClick())))
        Assert.Equal(1L, Valor("SELECT count(*) FROM persona"))
        Assert.True(p.panelEdicion.Enabled)
        p.Close()
    End Sub

    ''' <summary>A photo picked after Nuevo is the new person's once saved; the person shown before keeps theirs.</summary>
    <Fact>
    Public Sub LaFotoElegidaTrasNuevoEsDeLaPersonaNueva()
        Dim fotos = Directory.CreateDirectory(Path.Combine(Carpeta, "FOTOS")).FullName
        Dim imagen = Path.Combine(Path.GetTempPath(), "foto-" & Guid.NewGuid().ToString("N") & ".png")
        Using b As New Bitmap(8, 8)
            b.Save(imagen, Imaging.ImageFormat.Png)
        End Using
        Dim p = Abrir()
        Dim id = CInt(Valor("SELECT nextval('seq_persona')"))
        Persona(id, "Perez", "Juan", "5")
        Dim anterior = Path.Combine(fotos, id & ".jpg")
        File.Copy(imagen, anterior, True)
        Dim antes = File.ReadAllBytes(anterior)
        ' Each step waits for the photo box's load to end, as a user does.
        Dim cargas = 0
        AddHandler p.pbCamara.LoadCompleted, Sub() cargas += 1
        p.Show()
        Esperar(Function() cargas = 1)
        p.btnNuevo.PerformClick()
        Assert.EndsWith("silueta.gif", p.pbCamara.ImageLocation)
        Esperar(Function() cargas = 2)
        Cargar(p, "Lopez", "Eva", "002")
        ConDialogos(Sub() Clic(p.pbCamara), archivo:=imagen)
        Esperar(Function() cargas = 3)
        p.btnGrabar.PerformClick()
        Dim nueva = Path.Combine(fotos, Valor("SELECT id_persona FROM persona WHERE apellido = 'Lopez'") & ".jpg")
        Assert.True(File.Exists(nueva))
        Assert.Equal(antes, File.ReadAllBytes(anterior))
        p.Close()
        File.Delete(nueva)
        File.Delete(anterior)
    End Sub

    ''' <summary>
    ''' Two people made on the screen (no clock password) go to a ZK, an SBXPC and an FP_CLOCK
    ''' clock with blank password and speed, each with the fingerprints of its model, and an absent
    ''' clock is logged with none; with Huellas unticked, only the users go, to each of the three
    ''' clocks to its log's end. With no upload.log to write, the upload stops with a message.
    ''' </summary>
    <Fact>
    Public Sub SubirDosPersonasConSusHuellasATresModelosDeReloj()
        Dim relojes = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "relojes-personas-" & Guid.NewGuid().ToString("N"))).FullName
        Environment.SetEnvironmentVariable("ALTEVEL_RELOJES", relojes)
        Dim archivos = {"127.0.0.1_4370.txt", "127.0.0.2_5005.txt", "127.0.0.3_5005.txt"}.Select(Function(a) Path.Combine(relojes, a)).ToArray()
        Dim p = Abrir()
        Ejecutar("INSERT INTO reloj (id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, descripcion, ip_tcp, puerto_tcp, velocidad, clave_comunicacion, es_lector) " &
                 "VALUES (1, 1, 1, '1', 8, '2', 'Entrada', '127.0.0.1', 4370, '', '', 'N'), (2, 1, 1, '1', 11, '2', 'Fc', '127.0.0.2', 5005, '', '', 'N'), " &
                 "(3, 1, 1, '1', 12, '2', 'Fp', '127.0.0.3', 5005, '', '', 'N'), (4, 1, 1, '1', 8, '2', 'Salida', '127.0.0.4', 4370, '', '', 'N')")
        Ejecutar("INSERT INTO rel_reloj_usuario VALUES (1, 1), (2, 1), (3, 1), (4, 1)")
        p.Show()
        For Each dato In {New String() {"Perez", "Juan", "001", "5"}, New String() {"Lopez", "Eva", "002", "6"}}
            p.btnNuevo.PerformClick()
            Cargar(p, dato(0), dato(1), dato(2))
            p.txtIDEnroll.Text = dato(3)
            p.btnGrabar.PerformClick()
        Next
        Ejecutar("INSERT INTO huella_persona VALUES (1, 3, 'HUELLA-JUAN'), (2, 6, 'HUELLA-EVA')")
        Ejecutar("INSERT INTO huella_persona_fc VALUES (1, 3, @p1)", String.Join("+", Enumerable.Repeat("7", 354)))
        Ejecutar("INSERT INTO huella_persona_fpvl VALUES (2, 6, @p1)", String.Join("+", Enumerable.Repeat("9", 355)))
        For Each archivo In archivos
            File.WriteAllText(archivo, "")
        Next
        p.btnHuellas.PerformClick()
        p.lblTodas.PerformClick()
        Clic(p.lblTodos)
        p.btnSubirHuellas.PerformClick()

        Dim reloj = File.ReadAllLines(archivos(0))
        Assert.Contains("FP|5|3|1|HUELLA-JUAN", reloj)
        Assert.Contains("FP|6|6|1|HUELLA-EVA", reloj)
        Assert.Contains(File.ReadAllLines(archivos(1)), Function(l) l.StartsWith("FP|5|3|") And l.Contains("7+7+7"))
        Assert.Contains(File.ReadAllLines(archivos(2)), Function(l) l.StartsWith("FP|6|6|") And l.Contains("9+9+9"))
        For Each archivo In archivos
            Assert.Equal(2, File.ReadAllLines(archivo).Count(Function(l) l.StartsWith("USER|")))
        Next
        Assert.True(p.lblLog.Visible)
        Dim registro = Path.Combine(Carpeta, "DIRLOGS", "upload.log")
        Dim log = File.ReadAllText(registro)
        Assert.Contains("Lopez Eva", log)
        Assert.Contains("FIN registrador: Salida. Huellas subidas correctamente = 0. Huellas NO subidas = 0. Rostros subidos: 0", log)
        Assert.Equal("upload.log: OK", Assert.Single(ConDialogos(Sub() Clic(p.lblLog))))

        For Each archivo In archivos
            File.WriteAllText(archivo, "")
        Next
        p.chkHuella.Checked = False
        p.lvRegistradores.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text = "Salida").Checked = False
        p.btnSubirHuellas.PerformClick()
        For Each archivo In archivos
            Dim lineas = File.ReadAllLines(archivo)
            Assert.DoesNotContain(lineas, Function(l) l.StartsWith("FP|"))
            Assert.Equal(2, lineas.Count(Function(l) l.StartsWith("USER|")))
        Next
        Assert.Contains("FIN registrador: Fp.", File.ReadAllText(registro))

        ' With no upload.log to write, the upload stops with its message.
        File.Delete(registro)
        Directory.CreateDirectory(registro)
        Try
            Assert.Single(ConDialogos(Sub() p.btnSubirHuellas.PerformClick()))
        Finally
            Directory.Delete(registro)
        End Try

        p.ToolStripButton2.PerformClick()
        Assert.False(p.panelRelojes.Visible)
        Assert.True(p.lvPersonas.Enabled)
        p.Close()
    End Sub

    <Fact>
    Public Sub ElEnrolamientoSeGuardaEnHuellaPersona()
        Dim relojes = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "relojes-personas-" & Guid.NewGuid().ToString("N"))).FullName
        Environment.SetEnvironmentVariable("ALTEVEL_RELOJES", relojes)
        File.WriteAllText(Path.Combine(relojes, "lector.txt"), "PLANTILLA-URU")
        Dim p = Abrir()
        Persona(1, "Perez", "Juan", "5")
        p.Show()
        Elegir(p, 0)
        p.tsmEditar.PerformClick()

        ' The reader's form is modal: pick a finger and enrol once it shows, answer the boxes and
        ' close it once the template is stored.
        Dim intentos = 0
        Dim reloj As New Timer With {.Interval = 200}
        AddHandler reloj.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       Dim uru = TryCast(f, FormURU)
                                       If uru IsNot Nothing AndAlso Not uru.bEnrolando AndAlso uru.cbDedosDisponibles.Text = "" Then
                                           If CLng(Valor("SELECT count(*) FROM huella_persona")) > 0 OrElse intentos = 3 Then
                                               uru.btnSalir.PerformClick()
                                           Else
                                               intentos += 1
                                               uru.cbDedosDisponibles.Text = "Indice derecho"
                                               uru.btnEnrolar.PerformClick()
                                           End If
                                       ElseIf uru Is Nothing AndAlso f.Modal Then
                                           f.DialogResult = DialogResult.OK
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Clic(p.lblEnrolar)
        reloj.Stop()

        Assert.Equal("PLANTILLA-URU", Valor("SELECT huella FROM huella_persona WHERE id_persona = 1 AND dedo = 6"))
        Assert.Contains("ZK: 1", p.lblHuellas.Text)
        p.Close()
    End Sub

    ''' <summary>A click on a label, as the user gives it.</summary>
    Private Sub Clic(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

End Class
