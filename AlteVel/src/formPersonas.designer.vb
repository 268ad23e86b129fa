Namespace AlteVel
Partial Class formPersonas
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formPersonas))
        Me.panelBusquedaPesona = New System.Windows.Forms.Panel()
        Me.upSBXPC = New AxSBXPCLib.AxSBXPC()
        Me.lblPersonas = New DevComponents.DotNetBar.LabelX()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnActualizarVencimientos = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnHuellas = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnImportar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnNuevo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGrabar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCancelar = New System.Windows.Forms.ToolStripButton()
        Me.btnBorrar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.panelListaPersonas = New System.Windows.Forms.Panel()
        Me.panelRelojes = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkBWviejos = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkRostro = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnBorrarHuellas = New DevComponents.DotNetBar.ButtonX()
        Me.lblNinguno = New DevComponents.DotNetBar.LabelX()
        Me.lblTodos = New DevComponents.DotNetBar.LabelX()
        Me.lblLog = New DevComponents.DotNetBar.LabelX()
        Me.pgProgreso = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.lblInfo = New DevComponents.DotNetBar.LabelX()
        Me.chkTarjetas = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkInfoUsuario = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkHuella = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.lvRegistradores = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.clmID = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clmDES = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MenuSeleccionar = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MarcarTodasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarcarNingunaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuevaPersonaToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmNueva = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmEditar = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmBorrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmGrabar = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmCancelar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSubirHuellas = New DevComponents.DotNetBar.ButtonX()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.cbAgrupacion = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.cbGrupo = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel7 = New System.Windows.Forms.ToolStripLabel()
        Me.txtBuscarApellido = New System.Windows.Forms.ToolStripTextBox()
        Me.btnBuscar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblTodas = New System.Windows.Forms.ToolStripLabel()
        Me.lblNinguna = New System.Windows.Forms.ToolStripLabel()
        Me.lvPersonas = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.panelEdicion = New System.Windows.Forms.Panel()
        Me.lblRostro = New System.Windows.Forms.Label()
        Me.pbCamara = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblEnrolar = New DevComponents.DotNetBar.LabelX()
        Me.lblLimpiarHuellas = New DevComponents.DotNetBar.LabelX()
        Me.cbTipoEnroll = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.dtiFechaBaja = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dtiFechaAlta = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.txtFechaAlta = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtTarjeta = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtIDEnroll = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtNombreCorto = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtNombre = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblHuellas = New DevComponents.DotNetBar.LabelX()
        Me.txtApellido = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel()
        Me.txtLegajo = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtIDPersona = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.MenuAcciones = New System.Windows.Forms.MenuStrip()
        Me.AccionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNueva = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmEditar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmBorrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmGrabar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCancelar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panelBusquedaPesona.SuspendLayout()
        CType(Me.upSBXPC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.panelListaPersonas.SuspendLayout()
        Me.panelRelojes.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip4.SuspendLayout()
        Me.MenuSeleccionar.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.panelEdicion.SuspendLayout()
        CType(Me.pbCamara, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtiFechaBaja, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtiFechaAlta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip3.SuspendLayout()
        Me.MenuAcciones.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelBusquedaPesona
        '
        Me.panelBusquedaPesona.BackColor = System.Drawing.SystemColors.ControlLight
        Me.panelBusquedaPesona.Controls.Add(Me.upSBXPC)
        Me.panelBusquedaPesona.Controls.Add(Me.lblPersonas)
        Me.panelBusquedaPesona.Controls.Add(Me.ToolStrip1)
        resources.ApplyResources(Me.panelBusquedaPesona, "panelBusquedaPesona")
        Me.panelBusquedaPesona.Name = "panelBusquedaPesona"
        '
        'upSBXPC
        '
        resources.ApplyResources(Me.upSBXPC, "upSBXPC")
        Me.upSBXPC.Name = "upSBXPC"
        Me.upSBXPC.OcxState = CType(resources.GetObject("upSBXPC.OcxState"), System.Windows.Forms.AxHost.State)
        '
        'lblPersonas
        '
        resources.ApplyResources(Me.lblPersonas, "lblPersonas")
        Me.lblPersonas.ForeColor = System.Drawing.Color.DarkRed
        Me.lblPersonas.Name = "lblPersonas"
        Me.lblPersonas.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.lblPersonas.WordWrap = True
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnActualizarVencimientos, Me.ToolStripSeparator11, Me.btnHuellas, Me.ToolStripSeparator12, Me.btnImportar, Me.ToolStripSeparator10, Me.ToolStripSeparator1, Me.btnNuevo, Me.ToolStripSeparator2, Me.btnGrabar, Me.ToolStripSeparator3, Me.btnCancelar, Me.btnBorrar, Me.ToolStripSeparator9, Me.ToolStripSeparator4, Me.ToolStripButton1})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'btnActualizarVencimientos
        '
        Me.btnActualizarVencimientos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnActualizarVencimientos.Image = My.Resources.Resources.reporte3
        resources.ApplyResources(Me.btnActualizarVencimientos, "btnActualizarVencimientos")
        Me.btnActualizarVencimientos.Name = "btnActualizarVencimientos"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
        '
        'btnHuellas
        '
        Me.btnHuellas.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnHuellas.Image = My.Resources.Resources.huella1
        resources.ApplyResources(Me.btnHuellas, "btnHuellas")
        Me.btnHuellas.Name = "btnHuellas"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
        '
        'btnImportar
        '
        Me.btnImportar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnImportar.ForeColor = System.Drawing.Color.Navy
        Me.btnImportar.Image = My.Resources.Resources.importar1
        resources.ApplyResources(Me.btnImportar, "btnImportar")
        Me.btnImportar.Name = "btnImportar"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'btnNuevo
        '
        Me.btnNuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNuevo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnNuevo.Image = My.Resources.Resources.nuevo1
        resources.ApplyResources(Me.btnNuevo, "btnNuevo")
        Me.btnNuevo.Name = "btnNuevo"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'btnGrabar
        '
        Me.btnGrabar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGrabar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnGrabar.Image = My.Resources.Resources.grabar41
        resources.ApplyResources(Me.btnGrabar, "btnGrabar")
        Me.btnGrabar.Name = "btnGrabar"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'btnCancelar
        '
        Me.btnCancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCancelar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCancelar.Image = My.Resources.Resources.cancelar2
        resources.ApplyResources(Me.btnCancelar, "btnCancelar")
        Me.btnCancelar.Name = "btnCancelar"
        '
        'btnBorrar
        '
        Me.btnBorrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBorrar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBorrar.Image = My.Resources.Resources.borrar3
        resources.ApplyResources(Me.btnBorrar, "btnBorrar")
        Me.btnBorrar.Name = "btnBorrar"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = My.Resources.Resources.salir11
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'panelListaPersonas
        '
        Me.panelListaPersonas.BackColor = System.Drawing.Color.LightSteelBlue
        Me.panelListaPersonas.Controls.Add(Me.panelRelojes)
        Me.panelListaPersonas.Controls.Add(Me.ToolStrip2)
        Me.panelListaPersonas.Controls.Add(Me.lvPersonas)
        resources.ApplyResources(Me.panelListaPersonas, "panelListaPersonas")
        Me.panelListaPersonas.Name = "panelListaPersonas"
        '
        'panelRelojes
        '
        Me.panelRelojes.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.panelRelojes.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.panelRelojes, "panelRelojes")
        Me.panelRelojes.Name = "panelRelojes"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.chkBWviejos)
        Me.Panel1.Controls.Add(Me.chkRostro)
        Me.Panel1.Controls.Add(Me.btnBorrarHuellas)
        Me.Panel1.Controls.Add(Me.lblNinguno)
        Me.Panel1.Controls.Add(Me.lblTodos)
        Me.Panel1.Controls.Add(Me.lblLog)
        Me.Panel1.Controls.Add(Me.pgProgreso)
        Me.Panel1.Controls.Add(Me.lblInfo)
        Me.Panel1.Controls.Add(Me.chkTarjetas)
        Me.Panel1.Controls.Add(Me.chkInfoUsuario)
        Me.Panel1.Controls.Add(Me.chkHuella)
        Me.Panel1.Controls.Add(Me.ToolStrip4)
        Me.Panel1.Controls.Add(Me.lvRegistradores)
        Me.Panel1.Controls.Add(Me.btnSubirHuellas)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'chkBWviejos
        '
        resources.ApplyResources(Me.chkBWviejos, "chkBWviejos")
        Me.chkBWviejos.Name = "chkBWviejos"
        Me.chkBWviejos.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'chkRostro
        '
        resources.ApplyResources(Me.chkRostro, "chkRostro")
        Me.chkRostro.Checked = True
        Me.chkRostro.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRostro.CheckValue = "Y"
        Me.chkRostro.Name = "chkRostro"
        Me.chkRostro.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'btnBorrarHuellas
        '
        Me.btnBorrarHuellas.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBorrarHuellas.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        resources.ApplyResources(Me.btnBorrarHuellas, "btnBorrarHuellas")
        Me.btnBorrarHuellas.Name = "btnBorrarHuellas"
        '
        'lblNinguno
        '
        resources.ApplyResources(Me.lblNinguno, "lblNinguno")
        Me.lblNinguno.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNinguno.ForeColor = System.Drawing.Color.Blue
        Me.lblNinguno.Name = "lblNinguno"
        '
        'lblTodos
        '
        resources.ApplyResources(Me.lblTodos, "lblTodos")
        Me.lblTodos.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTodos.ForeColor = System.Drawing.Color.Blue
        Me.lblTodos.Name = "lblTodos"
        '
        'lblLog
        '
        resources.ApplyResources(Me.lblLog, "lblLog")
        Me.lblLog.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblLog.ForeColor = System.Drawing.Color.Blue
        Me.lblLog.Name = "lblLog"
        '
        'pgProgreso
        '
        resources.ApplyResources(Me.pgProgreso, "pgProgreso")
        Me.pgProgreso.Name = "pgProgreso"
        '
        'lblInfo
        '
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.Name = "lblInfo"
        '
        'chkTarjetas
        '
        resources.ApplyResources(Me.chkTarjetas, "chkTarjetas")
        Me.chkTarjetas.Checked = True
        Me.chkTarjetas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTarjetas.CheckValue = "Y"
        Me.chkTarjetas.Name = "chkTarjetas"
        Me.chkTarjetas.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'chkInfoUsuario
        '
        resources.ApplyResources(Me.chkInfoUsuario, "chkInfoUsuario")
        Me.chkInfoUsuario.Checked = True
        Me.chkInfoUsuario.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInfoUsuario.CheckValue = "Y"
        Me.chkInfoUsuario.Name = "chkInfoUsuario"
        Me.chkInfoUsuario.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'chkHuella
        '
        resources.ApplyResources(Me.chkHuella, "chkHuella")
        Me.chkHuella.Checked = True
        Me.chkHuella.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHuella.CheckValue = "Y"
        Me.chkHuella.Name = "chkHuella"
        Me.chkHuella.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'ToolStrip4
        '
        resources.ApplyResources(Me.ToolStrip4, "ToolStrip4")
        Me.ToolStrip4.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.ToolStrip4.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripButton2})
        Me.ToolStrip4.Name = "ToolStrip4"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.cancelar
        resources.ApplyResources(Me.ToolStripButton2, "ToolStripButton2")
        Me.ToolStripButton2.Name = "ToolStripButton2"
        '
        'lvRegistradores
        '
        Me.lvRegistradores.AllowColumnReorder = True
        Me.lvRegistradores.Border.Class = "ListViewBorder"
        Me.lvRegistradores.CheckBoxes = True
        Me.lvRegistradores.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmID, Me.clmDES})
        Me.lvRegistradores.ContextMenuStrip = Me.MenuSeleccionar
        Me.lvRegistradores.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lvRegistradores.FullRowSelect = True
        resources.ApplyResources(Me.lvRegistradores, "lvRegistradores")
        Me.lvRegistradores.Name = "lvRegistradores"
        Me.lvRegistradores.UseCompatibleStateImageBehavior = False
        Me.lvRegistradores.View = System.Windows.Forms.View.Details
        '
        'clmID
        '
        resources.ApplyResources(Me.clmID, "clmID")
        '
        'clmDES
        '
        resources.ApplyResources(Me.clmDES, "clmDES")
        '
        'MenuSeleccionar
        '
        Me.MenuSeleccionar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuSeleccionar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MarcarTodasToolStripMenuItem, Me.MarcarNingunaToolStripMenuItem, Me.NuevaPersonaToolStripMenuItem1, Me.cmNueva, Me.cmEditar, Me.cmBorrar, Me.ToolStripMenuItem2, Me.cmGrabar, Me.cmCancelar, Me.ToolStripMenuItem4, Me.SalirToolStripMenuItem1})
        Me.MenuSeleccionar.Name = "MenuSeleccionar"
        resources.ApplyResources(Me.MenuSeleccionar, "MenuSeleccionar")
        '
        'MarcarTodasToolStripMenuItem
        '
        Me.MarcarTodasToolStripMenuItem.Name = "MarcarTodasToolStripMenuItem"
        resources.ApplyResources(Me.MarcarTodasToolStripMenuItem, "MarcarTodasToolStripMenuItem")
        '
        'MarcarNingunaToolStripMenuItem
        '
        Me.MarcarNingunaToolStripMenuItem.Name = "MarcarNingunaToolStripMenuItem"
        resources.ApplyResources(Me.MarcarNingunaToolStripMenuItem, "MarcarNingunaToolStripMenuItem")
        '
        'NuevaPersonaToolStripMenuItem1
        '
        Me.NuevaPersonaToolStripMenuItem1.Name = "NuevaPersonaToolStripMenuItem1"
        resources.ApplyResources(Me.NuevaPersonaToolStripMenuItem1, "NuevaPersonaToolStripMenuItem1")
        '
        'cmNueva
        '
        Me.cmNueva.Name = "cmNueva"
        resources.ApplyResources(Me.cmNueva, "cmNueva")
        '
        'cmEditar
        '
        Me.cmEditar.Name = "cmEditar"
        resources.ApplyResources(Me.cmEditar, "cmEditar")
        '
        'cmBorrar
        '
        Me.cmBorrar.Name = "cmBorrar"
        resources.ApplyResources(Me.cmBorrar, "cmBorrar")
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        '
        'cmGrabar
        '
        Me.cmGrabar.Name = "cmGrabar"
        resources.ApplyResources(Me.cmGrabar, "cmGrabar")
        '
        'cmCancelar
        '
        Me.cmCancelar.Name = "cmCancelar"
        resources.ApplyResources(Me.cmCancelar, "cmCancelar")
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        resources.ApplyResources(Me.ToolStripMenuItem4, "ToolStripMenuItem4")
        '
        'SalirToolStripMenuItem1
        '
        Me.SalirToolStripMenuItem1.Name = "SalirToolStripMenuItem1"
        resources.ApplyResources(Me.SalirToolStripMenuItem1, "SalirToolStripMenuItem1")
        '
        'btnSubirHuellas
        '
        Me.btnSubirHuellas.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSubirHuellas.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        resources.ApplyResources(Me.btnSubirHuellas, "btnSubirHuellas")
        Me.btnSubirHuellas.Name = "btnSubirHuellas"
        '
        'ToolStrip2
        '
        resources.ApplyResources(Me.ToolStrip2, "ToolStrip2")
        Me.ToolStrip2.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.cbAgrupacion, Me.ToolStripSeparator7, Me.ToolStripLabel3, Me.cbGrupo, Me.ToolStripSeparator13, Me.ToolStripLabel7, Me.txtBuscarApellido, Me.btnBuscar, Me.ToolStripSeparator19, Me.lblTodas, Me.lblNinguna})
        Me.ToolStrip2.Name = "ToolStrip2"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        '
        'cbAgrupacion
        '
        resources.ApplyResources(Me.cbAgrupacion, "cbAgrupacion")
        Me.cbAgrupacion.DropDownWidth = 400
        Me.cbAgrupacion.Name = "cbAgrupacion"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        '
        'cbGrupo
        '
        resources.ApplyResources(Me.cbGrupo, "cbGrupo")
        Me.cbGrupo.DropDownWidth = 400
        Me.cbGrupo.Name = "cbGrupo"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        resources.ApplyResources(Me.ToolStripSeparator13, "ToolStripSeparator13")
        '
        'ToolStripLabel7
        '
        Me.ToolStripLabel7.Name = "ToolStripLabel7"
        resources.ApplyResources(Me.ToolStripLabel7, "ToolStripLabel7")
        '
        'txtBuscarApellido
        '
        resources.ApplyResources(Me.txtBuscarApellido, "txtBuscarApellido")
        Me.txtBuscarApellido.Name = "txtBuscarApellido"
        '
        'btnBuscar
        '
        resources.ApplyResources(Me.btnBuscar, "btnBuscar")
        Me.btnBuscar.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.btnBuscar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBuscar.Name = "btnBuscar"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        resources.ApplyResources(Me.ToolStripSeparator19, "ToolStripSeparator19")
        '
        'lblTodas
        '
        resources.ApplyResources(Me.lblTodas, "lblTodas")
        Me.lblTodas.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblTodas.IsLink = True
        Me.lblTodas.Name = "lblTodas"
        '
        'lblNinguna
        '
        resources.ApplyResources(Me.lblNinguna, "lblNinguna")
        Me.lblNinguna.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblNinguna.IsLink = True
        Me.lblNinguna.Name = "lblNinguna"
        '
        'lvPersonas
        '
        Me.lvPersonas.Border.Class = "ListViewBorder"
        Me.lvPersonas.CheckBoxes = True
        Me.lvPersonas.ContextMenuStrip = Me.MenuSeleccionar
        Me.lvPersonas.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lvPersonas.FullRowSelect = True
        resources.ApplyResources(Me.lvPersonas, "lvPersonas")
        Me.lvPersonas.Name = "lvPersonas"
        Me.lvPersonas.UseCompatibleStateImageBehavior = False
        Me.lvPersonas.View = System.Windows.Forms.View.Details
        '
        'panelEdicion
        '
        Me.panelEdicion.BackColor = System.Drawing.SystemColors.ControlLight
        Me.panelEdicion.Controls.Add(Me.lblRostro)
        Me.panelEdicion.Controls.Add(Me.pbCamara)
        Me.panelEdicion.Controls.Add(Me.Label10)
        Me.panelEdicion.Controls.Add(Me.Label8)
        Me.panelEdicion.Controls.Add(Me.lblEnrolar)
        Me.panelEdicion.Controls.Add(Me.lblLimpiarHuellas)
        Me.panelEdicion.Controls.Add(Me.cbTipoEnroll)
        Me.panelEdicion.Controls.Add(Me.dtiFechaBaja)
        Me.panelEdicion.Controls.Add(Me.Label12)
        Me.panelEdicion.Controls.Add(Me.dtiFechaAlta)
        Me.panelEdicion.Controls.Add(Me.txtFechaAlta)
        Me.panelEdicion.Controls.Add(Me.Label9)
        Me.panelEdicion.Controls.Add(Me.txtTarjeta)
        Me.panelEdicion.Controls.Add(Me.txtIDEnroll)
        Me.panelEdicion.Controls.Add(Me.txtNombreCorto)
        Me.panelEdicion.Controls.Add(Me.txtNombre)
        Me.panelEdicion.Controls.Add(Me.lblHuellas)
        Me.panelEdicion.Controls.Add(Me.txtApellido)
        Me.panelEdicion.Controls.Add(Me.ToolStrip3)
        Me.panelEdicion.Controls.Add(Me.txtLegajo)
        Me.panelEdicion.Controls.Add(Me.Label1)
        Me.panelEdicion.Controls.Add(Me.txtIDPersona)
        Me.panelEdicion.Controls.Add(Me.Label2)
        Me.panelEdicion.Controls.Add(Me.Label7)
        Me.panelEdicion.Controls.Add(Me.Label3)
        Me.panelEdicion.Controls.Add(Me.Label6)
        Me.panelEdicion.Controls.Add(Me.Label4)
        Me.panelEdicion.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.panelEdicion, "panelEdicion")
        Me.panelEdicion.Name = "panelEdicion"
        '
        'lblRostro
        '
        resources.ApplyResources(Me.lblRostro, "lblRostro")
        Me.lblRostro.Name = "lblRostro"
        '
        'pbCamara
        '
        Me.pbCamara.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.pbCamara, "pbCamara")
        Me.pbCamara.Name = "pbCamara"
        Me.pbCamara.TabStop = False
        Me.pbCamara.Tag = "Haga clic para buscar una foto"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'lblEnrolar
        '
        resources.ApplyResources(Me.lblEnrolar, "lblEnrolar")
        Me.lblEnrolar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEnrolar.ForeColor = System.Drawing.Color.Blue
        Me.lblEnrolar.Name = "lblEnrolar"
        '
        'lblLimpiarHuellas
        '
        resources.ApplyResources(Me.lblLimpiarHuellas, "lblLimpiarHuellas")
        Me.lblLimpiarHuellas.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblLimpiarHuellas.ForeColor = System.Drawing.Color.Blue
        Me.lblLimpiarHuellas.Name = "lblLimpiarHuellas"
        '
        'cbTipoEnroll
        '
        Me.cbTipoEnroll.DisplayMember = "Text"
        Me.cbTipoEnroll.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        resources.ApplyResources(Me.cbTipoEnroll, "cbTipoEnroll")
        Me.cbTipoEnroll.FormattingEnabled = True
        Me.cbTipoEnroll.Name = "cbTipoEnroll"
        '
        'dtiFechaBaja
        '
        '
        '
        '
        Me.dtiFechaBaja.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtiFechaBaja.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.dtiFechaBaja.ButtonDropDown.Visible = True
        resources.ApplyResources(Me.dtiFechaBaja, "dtiFechaBaja")
        '
        '
        '
        Me.dtiFechaBaja.MonthCalendar.AnnuallyMarkedDates = CType(resources.GetObject("dtiFechaBaja.MonthCalendar.AnnuallyMarkedDates"), Date())
        '
        '
        '
        Me.dtiFechaBaja.MonthCalendar.BackgroundStyle.BackColor = System.Drawing.SystemColors.Window
        Me.dtiFechaBaja.MonthCalendar.ClearButtonVisible = True
        '
        '
        '
        Me.dtiFechaBaja.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.dtiFechaBaja.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.dtiFechaBaja.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.dtiFechaBaja.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.dtiFechaBaja.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.dtiFechaBaja.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.dtiFechaBaja.MonthCalendar.DisplayMonth = New Date(2011, 4, 1, 0, 0, 0, 0)
        Me.dtiFechaBaja.MonthCalendar.FirstDayOfWeek = System.DayOfWeek.Monday
        Me.dtiFechaBaja.MonthCalendar.MarkedDates = CType(resources.GetObject("dtiFechaBaja.MonthCalendar.MarkedDates"), Date())
        Me.dtiFechaBaja.MonthCalendar.MonthlyMarkedDates = CType(resources.GetObject("dtiFechaBaja.MonthCalendar.MonthlyMarkedDates"), Date())
        '
        '
        '
        Me.dtiFechaBaja.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.dtiFechaBaja.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.dtiFechaBaja.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.dtiFechaBaja.MonthCalendar.TodayButtonVisible = True
        Me.dtiFechaBaja.MonthCalendar.WeeklyMarkedDays = CType(resources.GetObject("dtiFechaBaja.MonthCalendar.WeeklyMarkedDays"), System.DayOfWeek())
        Me.dtiFechaBaja.Name = "dtiFechaBaja"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'dtiFechaAlta
        '
        '
        '
        '
        Me.dtiFechaAlta.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtiFechaAlta.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.dtiFechaAlta.ButtonDropDown.Visible = True
        resources.ApplyResources(Me.dtiFechaAlta, "dtiFechaAlta")
        '
        '
        '
        Me.dtiFechaAlta.MonthCalendar.AnnuallyMarkedDates = CType(resources.GetObject("dtiFechaAlta.MonthCalendar.AnnuallyMarkedDates"), Date())
        '
        '
        '
        Me.dtiFechaAlta.MonthCalendar.BackgroundStyle.BackColor = System.Drawing.SystemColors.Window
        Me.dtiFechaAlta.MonthCalendar.ClearButtonVisible = True
        '
        '
        '
        Me.dtiFechaAlta.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.dtiFechaAlta.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.dtiFechaAlta.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.dtiFechaAlta.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.dtiFechaAlta.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.dtiFechaAlta.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.dtiFechaAlta.MonthCalendar.DisplayMonth = New Date(2011, 4, 1, 0, 0, 0, 0)
        Me.dtiFechaAlta.MonthCalendar.FirstDayOfWeek = System.DayOfWeek.Monday
        Me.dtiFechaAlta.MonthCalendar.MarkedDates = CType(resources.GetObject("dtiFechaAlta.MonthCalendar.MarkedDates"), Date())
        Me.dtiFechaAlta.MonthCalendar.MonthlyMarkedDates = CType(resources.GetObject("dtiFechaAlta.MonthCalendar.MonthlyMarkedDates"), Date())
        '
        '
        '
        Me.dtiFechaAlta.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.dtiFechaAlta.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.dtiFechaAlta.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.dtiFechaAlta.MonthCalendar.TodayButtonVisible = True
        Me.dtiFechaAlta.MonthCalendar.WeeklyMarkedDays = CType(resources.GetObject("dtiFechaAlta.MonthCalendar.WeeklyMarkedDays"), System.DayOfWeek())
        Me.dtiFechaAlta.Name = "dtiFechaAlta"
        '
        'txtFechaAlta
        '
        Me.txtFechaAlta.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtFechaAlta, "txtFechaAlta")
        Me.txtFechaAlta.Name = "txtFechaAlta"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'txtTarjeta
        '
        Me.txtTarjeta.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtTarjeta, "txtTarjeta")
        Me.txtTarjeta.Name = "txtTarjeta"
        '
        'txtIDEnroll
        '
        Me.txtIDEnroll.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtIDEnroll, "txtIDEnroll")
        Me.txtIDEnroll.Name = "txtIDEnroll"
        '
        'txtNombreCorto
        '
        Me.txtNombreCorto.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtNombreCorto, "txtNombreCorto")
        Me.txtNombreCorto.Name = "txtNombreCorto"
        '
        'txtNombre
        '
        Me.txtNombre.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtNombre, "txtNombre")
        Me.txtNombre.Name = "txtNombre"
        '
        'lblHuellas
        '
        resources.ApplyResources(Me.lblHuellas, "lblHuellas")
        Me.lblHuellas.Name = "lblHuellas"
        '
        'txtApellido
        '
        Me.txtApellido.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtApellido, "txtApellido")
        Me.txtApellido.Name = "txtApellido"
        '
        'ToolStrip3
        '
        Me.ToolStrip3.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ToolStrip3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel6})
        resources.ApplyResources(Me.ToolStrip3, "ToolStrip3")
        Me.ToolStrip3.Name = "ToolStrip3"
        '
        'ToolStripLabel6
        '
        Me.ToolStripLabel6.ForeColor = System.Drawing.Color.Navy
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        resources.ApplyResources(Me.ToolStripLabel6, "ToolStripLabel6")
        '
        'txtLegajo
        '
        Me.txtLegajo.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtLegajo, "txtLegajo")
        Me.txtLegajo.Name = "txtLegajo"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtIDPersona
        '
        Me.txtIDPersona.Border.Class = "TextBoxBorder"
        resources.ApplyResources(Me.txtIDPersona, "txtIDPersona")
        Me.txtIDPersona.Name = "txtIDPersona"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'MenuAcciones
        '
        Me.MenuAcciones.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuAcciones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AccionesToolStripMenuItem})
        resources.ApplyResources(Me.MenuAcciones, "MenuAcciones")
        Me.MenuAcciones.Name = "MenuAcciones"
        '
        'AccionesToolStripMenuItem
        '
        Me.AccionesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNueva, Me.tsmEditar, Me.tsmBorrar, Me.ToolStripMenuItem1, Me.tsmGrabar, Me.tsmCancelar, Me.ToolStripMenuItem3, Me.SalirToolStripMenuItem})
        Me.AccionesToolStripMenuItem.Name = "AccionesToolStripMenuItem"
        resources.ApplyResources(Me.AccionesToolStripMenuItem, "AccionesToolStripMenuItem")
        '
        'tsmNueva
        '
        Me.tsmNueva.Name = "tsmNueva"
        resources.ApplyResources(Me.tsmNueva, "tsmNueva")
        '
        'tsmEditar
        '
        Me.tsmEditar.Name = "tsmEditar"
        resources.ApplyResources(Me.tsmEditar, "tsmEditar")
        '
        'tsmBorrar
        '
        Me.tsmBorrar.Name = "tsmBorrar"
        resources.ApplyResources(Me.tsmBorrar, "tsmBorrar")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'tsmGrabar
        '
        Me.tsmGrabar.Name = "tsmGrabar"
        resources.ApplyResources(Me.tsmGrabar, "tsmGrabar")
        '
        'tsmCancelar
        '
        Me.tsmCancelar.Name = "tsmCancelar"
        resources.ApplyResources(Me.tsmCancelar, "tsmCancelar")
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        resources.ApplyResources(Me.SalirToolStripMenuItem, "SalirToolStripMenuItem")
        '
        'formPersonas
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Controls.Add(Me.MenuAcciones)
        Me.Controls.Add(Me.panelListaPersonas)
        Me.Controls.Add(Me.panelEdicion)
        Me.Controls.Add(Me.panelBusquedaPesona)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuAcciones
        Me.MaximizeBox = False
        Me.Name = "formPersonas"
        Me.panelBusquedaPesona.ResumeLayout(False)
        CType(Me.upSBXPC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.panelListaPersonas.ResumeLayout(False)
        Me.panelRelojes.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.MenuSeleccionar.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.panelEdicion.ResumeLayout(False)
        Me.panelEdicion.PerformLayout()
        CType(Me.pbCamara, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtiFechaBaja, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtiFechaAlta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.MenuAcciones.ResumeLayout(False)
        Me.MenuAcciones.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
