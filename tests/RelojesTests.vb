Imports System.IO
Imports System.Reflection

''' <summary>
''' The clock administration screen (frmRegistradores) on the clock stand-ins: each clock is a
''' file in a temporary ALTEVEL_RELOJES folder.
''' </summary>
Public Class RelojesTests

    ''' <summary>
    ''' A new GUID per instance gives each test its own clock folder, so the files one test writes
    ''' never reach another test.
    ''' </summary>
    Private ReadOnly sCarpeta As String = Path.Combine(Path.GetTempPath(), "relojes_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(sCarpeta)
        ' The variable is process-wide, so the folder of the test being run is the one the
        ' program's clock code reads.
        Environment.SetEnvironmentVariable("ALTEVEL_RELOJES", sCarpeta)
    End Sub

    ''' <summary>A clock of agent 1 (a ZK TFT on the network unless told), seen by user 1 unless told.</summary>
    Private Sub InsertarReloj(id As Integer, descripcion As String, ip As String, Optional modelo As Integer = 7, Optional comunicacion As String = "2", Optional usuario As Integer = 1)
        ' Ejecutar numbers the values p1 to p5 in argument order, so @p4 is modelo and @p5 is
        ' comunicacion even though they appear in this order in the VALUES list. Port 4370, speed
        ' 115200 and COM1 are fixed for every clock.
        Ejecutar("INSERT INTO reloj (id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, descripcion, velocidad, " &
                 "activo, ip_tcp, puerto_tcp, puerto_serie, clave_comunicacion, es_lector, es_enrolador) " &
                 "VALUES (@p1, 1, 1, '1', @p4, @p5, @p2, '115200', 'S', @p3, 4370, 'COM1', '0', 'N', 'N')", id, descripcion, ip, modelo, comunicacion)
        ' This link makes the clock visible to that user, so a clock inserted with usuario:=2 must
        ' never appear for the logged-in user 1.
        Ejecutar("INSERT INTO rel_reloj_usuario (id_reloj, id_usuario) VALUES (@p1, @p2)", id, usuario)
    End Sub

    ''' <summary>
    ''' Logs the test user in and opens the screen as the main menu does, but modeless, on the
    ''' default instance the modules reach.
    ''' </summary>
    Private Function Abrir() As frmRegistradores
        ' Iniciar must run first: it builds and shows the main form whose login panel is used
        ' here.
        Ingresar(Principal())
        ' The default instance is the same object the program's modules reach, so their calls act
        ' on this window.
        Dim f As frmRegistradores = Instancia("frmRegistradores")
        f.Show()
        ' DoEvents lets Load and the messages it queued run before the list is read.
        Application.DoEvents()
        Return f
    End Function


    Private Function Lista(f As frmRegistradores) As List(Of String)
        ' Column 1 holds the description, returned in the order the list currently shows.
        Return f.lvRegistradores.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList()
    End Function

    Private Sub Marcar(f As frmRegistradores, descripcion As String)
        ' Single fails the test if no row, or more than one row, has that description.
        Dim item = f.lvRegistradores.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text = descripcion)
        item.Checked = True
        ' Clearing and then setting Selected raises the selection change even when the row was
        ' already selected, so the form loads that clock into its fields.
        item.Selected = False
        item.Focused = True
        item.Selected = True
        Application.DoEvents()
    End Sub

    Private Function Archivo(ip As String) As String
        Return Path.Combine(sCarpeta, ip & "_4370.txt")
    End Function

    <Fact>
    Public Sub AltaEdicionYBajaDeUnRelojSeVenEnLaLista()
        Iniciar()
        Dim f = Abrir()
        Try
            f.cmNuevo.PerformClick()
            f.txtDescripcion.Text = "Entrada"
            f.txtNumero.Text = "1"
            f.cbModelo.Text = "ZK - TFT"
            f.txtIP.Text = "127.0.0.5"
            f.cbEstacion.Text = "PC1"
            f.chkActivo.Checked = True
            ' The save shows exactly one box, which ConDialogos answers with OK.
            Assert.Single(ConDialogos(Sub() f.cmGrabar.PerformClick()))
            Assert.Equal({"Entrada"}, Lista(f))
            ' The model "ZK - TFT" is stored as id_tipo_reloj 7, the default of InsertarReloj.
            Assert.Equal("S", Valor("SELECT activo FROM reloj WHERE descripcion = 'Entrada' AND id_empresa = 1 AND id_agente = 1 AND id_tipo_reloj = 7"))
            ' A clock created on the screen is linked to the user who is logged in.
            Assert.Equal(1L, Valor("SELECT count(*) FROM rel_reloj_usuario r JOIN reloj USING (id_reloj) WHERE descripcion = 'Entrada' AND id_usuario = 1"))

            Marcar(f, "Entrada")
            f.cmEditar.PerformClick()
            f.txtDescripcion.Text = "Entrada norte"
            Assert.Single(ConDialogos(Sub() f.cmGrabar.PerformClick()))
            Assert.Equal({"Entrada norte"}, Lista(f))

            ' A second clock with the same description is refused, as the validation says.
            f.cmNuevo.PerformClick()
            f.txtDescripcion.Text = "Entrada norte"
            f.txtNumero.Text = "2"
            f.cbModelo.Text = "ZK - BW"
            ' Only the clock saved first exists afterwards, so the duplicate never reached the
            ' table.
            Assert.Contains(ConDialogos(Sub() f.cmGrabar.PerformClick()), Function(t) t.Contains("Descripcion duplicada"))
            Assert.Equal(1L, Valor("SELECT count(*) FROM reloj"))
            ' Cancelar leaves edit mode, so Marcar and cmBorrar act on the list again.
            f.cmCancelar.PerformClick()

            Marcar(f, "Entrada norte")
            ConDialogos(Sub() f.cmBorrar.PerformClick())
            Assert.Empty(Lista(f))
            Assert.Equal(0L, Valor("SELECT count(*) FROM reloj"))
            ' The operations are aggregated in alphabetical order, so the text does not depend on
            ' the order in which they happened.
            Assert.Equal("Alta Baja Edicion", Valor("SELECT string_agg(aud_operacion, ' ' ORDER BY aud_operacion) FROM auditoria WHERE aud_idusuario = 1 AND aud_funcion = 'Registradores'"))
        Finally
            ' Closing in Finally disposes the default instance, so the next test gets a fresh form
            ' from Instancia.
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The search, and the list after a column sort, a save and a delete, hold the clocks Load
    ''' shows: the user's clocks of every model, an SBXPC among them, and not another user's. The
    ''' actions stay enabled after a delete and after Cancelar from the list's menu. A search by the
    ''' connection type's name lists a clock of any model.
    ''' </summary>
    <Fact>
    Public Sub BuscarOrdenarGrabarYBorrarListanLosRelojesDeLaCarga()
        Iniciar()
        InsertarReloj(1, "Porton", "127.0.0.1")
        InsertarReloj(2, "Acceso", "127.0.0.2")
        InsertarReloj(3, "Sbxpc", "127.0.0.3", modelo:=11)
        InsertarReloj(4, "Ajeno", "127.0.0.4", usuario:=2)
        Dim f = Abrir()
        Try
            ' The clock of user 2 is left out, and the list first comes sorted by description.
            Assert.Equal({"Acceso", "Porton", "Sbxpc"}, Lista(f))
            f.cbBuscarPor.Text = "Descripcion"
            f.txtDato.Text = "Port"
            ' An empty result means the search showed no box; "Port" matches Porton by its start.
            Assert.Empty(ConDialogos(Sub() f.btnBuscar.PerformClick()))
            Assert.Equal({"Porton"}, Lista(f))
            f.txtDato.Text = ""
            ' OnColumnClick is protected, so reflection raises the click the way a header click
            ' would.
            Dim columna = f.lvRegistradores.GetType().GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.Empty(ConDialogos(Sub() columna.Invoke(f.lvRegistradores, {New ColumnClickEventArgs(0)})))
            ' After the sort on column 0 the rows follow ids 1, 2 and 3, not the descriptions.
            Assert.Equal({"Porton", "Acceso", "Sbxpc"}, Lista(f))

            Marcar(f, "Acceso")
            f.cmEditar.PerformClick()
            f.txtDescripcion.Text = "Acceso sur"
            Assert.Single(ConDialogos(Sub() f.cmGrabar.PerformClick()))
            ' After the save the list is reloaded and sorted by description again.
            Assert.Equal({"Acceso sur", "Porton", "Sbxpc"}, Lista(f))

            Marcar(f, "Porton")
            ConDialogos(Sub() f.cmBorrar.PerformClick())
            Assert.Equal({"Acceso sur", "Sbxpc"}, Lista(f))
            Assert.True(f.cmEditar.Enabled)
            f.cmEditar.PerformClick()
            f.cmCancelar.PerformClick()
            ' And evaluates both properties, so the test fails if either action is disabled.
            Assert.True(f.cmEditar.Enabled And f.cmBorrar.Enabled)

            ' A serial clock of a model with no name; the search takes the connection types' names.
            InsertarReloj(5, "Viejo", "", modelo:=6, comunicacion:="1")
            f.tscbModelos.Text = "Todos"
            f.cbBuscarPor.Text = "Tipo comunicacion"
            f.txtDato.Text = "Ethernet"
            Assert.Empty(ConDialogos(Sub() f.btnBuscar.PerformClick()))
            ' Clocks with comunicacion "2" answer to Ethernet, and "1", the serial clock Viejo,
            ' answers only to Serie.
            Assert.Equal({"Acceso sur", "Sbxpc"}, Lista(f))
            f.txtDato.Text = "Serie"
            Assert.Empty(ConDialogos(Sub() f.btnBuscar.PerformClick()))
            Assert.Equal({"Viejo"}, Lista(f))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>A serial clock (no IP) is edited while another serial clock exists.</summary>
    <Fact>
    Public Sub EditarUnRelojSerieJuntoAOtroRelojSerie()
        Iniciar()
        InsertarReloj(1, "Serie uno", "", comunicacion:="1")
        InsertarReloj(2, "Serie dos", "", comunicacion:="1")
        Dim f = Abrir()
        Try
            Marcar(f, "Serie uno")
            f.cmEditar.PerformClick()
            f.txtDescripcion.Text = "Serie norte"
            ' Whatever boxes the save shows are ignored; only the stored description is checked.
            ConDialogos(Sub() f.cmGrabar.PerformClick())
            Assert.Equal("Serie norte", Valor("SELECT descripcion FROM reloj WHERE id_reloj = 1"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProbarConexionMuestraElRelojPresenteYAvisaDelAusente()
        Iniciar()
        InsertarReloj(1, "Presente", "127.0.0.1")
        InsertarReloj(2, "Ausente", "127.0.0.2")
        ' Ana's 14 against Luis's 0 in the same field gives the count of one administrator, and
        ' the two USER lines give two people.
        File.WriteAllLines(Archivo("127.0.0.1"), {"DATO|SerialNumber|SN-77", "USER|1|Ana||14||1", "USER|2|Luis||0||1"})
        Dim f = Abrir()
        Try
            Marcar(f, "Presente")
            ConDialogos(Sub() f.btnConexion.PerformClick())
            ' The results go to the default instance of formResultado, with the success line
            ' first.
            Dim filas = CType(Instancia("formResultado"), formResultado).lvResultado.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()
            Assert.Equal("CONEXION EXITOSA", filas(0))
            Assert.Contains(" > Cant.Administradores: 1", filas)
            Assert.Contains(" > Cantidad de Personas: 2", filas)
            Assert.Contains(" > Numero de serie: SN-77", filas)

            Marcar(f, "Ausente")
            ' "Ausente" has no file, so the connection fails and the only box is the one asking to
            ' check the data.
            Assert.Equal({"Verfique los datos y vuelva a intentar.: OK"}, ConDialogos(Sub() f.cmProbarConexion.PerformClick()))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FechaHoraAdministradoresYBorradoDeDatosQuedanEnElReloj()
        Iniciar()
        InsertarReloj(1, "Planta", "127.0.0.1")
        InsertarReloj(2, "Vl", "127.0.0.2", modelo:=13)
        File.WriteAllLines(Archivo("127.0.0.1"), {"USER|1|Ana||14||1", "FP|1|0|1|ABC", "LOG|1|1|0|2024-03-01 08:00:00|0"})
        ' An empty file lets the second clock answer while holding no data.
        File.WriteAllText(Archivo("127.0.0.2"), "")
        Dim f = Abrir()
        Try
            Marcar(f, "Vl")
            ' Both clocks end up checked, and Planta, marked last, is the selected one.
            Marcar(f, "Planta")
            ConDialogos(Sub() f.btnFechaHora.PerformClick())
            For Each ip In {"127.0.0.1", "127.0.0.2"}
                Assert.Contains("TIME|" & Now.ToString("yyyy-MM-dd"), File.ReadAllText(Archivo(ip)))
            Next
            ' From here on only Planta is checked, so the later actions touch only its file.
            f.lvRegistradores.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(1).Text = "Vl").Checked = False

            ConDialogos(Sub() f.tsmAdministradores.PerformClick())
            ' Removing the administrators turns Ana's 14 into 0 while keeping her user.
            Assert.Contains("USER|1|Ana||0||1", File.ReadAllLines(Archivo("127.0.0.1")))

            Assert.Contains(ConDialogos(Sub() f.btnReiniciar.PerformClick()), Function(t) t.Contains("Operacion exitosa"))

            f.btnBorrar.PerformClick()
            Assert.True(f.panelLimpiarDatos.Visible)
            f.chkFichadas.Checked = True
            f.chkHuellas.Checked = True
            ConDialogos(Sub() f.btnAceptar.PerformClick())
            Dim lineas = File.ReadAllLines(Archivo("127.0.0.1"))
            ' With both boxes ticked, the fichadas (LOG) and fingerprints (FP) are removed, while
            ' the USER line stays.
            Assert.DoesNotContain(lineas, Function(l) l.StartsWith("LOG|") Or l.StartsWith("FP|"))
            Assert.Contains("USER|1|Ana||0||1", lineas)
            Assert.False(f.panelLimpiarDatos.Visible)
        Finally
            f.Close()
        End Try
    End Sub

End Class
