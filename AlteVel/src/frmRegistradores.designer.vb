Namespace AlteVel
Partial Class frmRegistradores
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegistradores))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.abmSBXPC = New AxSBXPCLib.AxSBXPC()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.btnReiniciar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnFechaHora = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAdministradores = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnConexion = New System.Windows.Forms.ToolStripButton()
        Me.btnNuevo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGrabar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCancelar = New System.Windows.Forms.ToolStripButton()
        Me.btnBorrar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.panelLimpiarDatos = New System.Windows.Forms.Panel()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.chkFichadas = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkHuellas = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUserInfo = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.lvRegistradores = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NuevoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditarToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BorrarToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmNuevo = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmBorrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmEditar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmGrabar = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmCancelar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmFechaHora = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmAdministradores = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmProbarConexion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cbBuscarPor = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txtDato = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBuscar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tscbModelos = New System.Windows.Forms.ToolStripComboBox()
        Me.panelDatos = New System.Windows.Forms.Panel()
        Me.chkEsEnrolador = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkEsLector = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkActualizarFechaHora = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cbEstado = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbEstacion = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkActivo = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel()
        Me.lblArchivo = New System.Windows.Forms.Label()
        Me.txtArchivo = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.cbTipoComunicacion = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.cbModelo = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.txtClave = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtTCP = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtIP = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtNumero = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtDescripcion = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtID = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbSerie = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.cbVelocidad = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AccionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNuevo = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmEditar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmBorrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmGrabar = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCancelar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmFechaHora = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmAdministradores = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmConexion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        CType(Me.abmSBXPC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.panelLimpiarDatos.SuspendLayout()
        Me.ToolStrip4.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.panelDatos.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.abmSBXPC)
        Me.Panel1.Controls.Add(Me.ToolStrip2)
        Me.Panel1.Location = New System.Drawing.Point(16, 542)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1333, 82)
        Me.Panel1.TabIndex = 0
        '
        'abmSBXPC
        '
        Me.abmSBXPC.Enabled = True
        Me.abmSBXPC.Location = New System.Drawing.Point(77, 20)
        Me.abmSBXPC.Name = "abmSBXPC"
        Me.abmSBXPC.OcxState = CType(resources.GetObject("abmSBXPC.OcxState"), System.Windows.Forms.AxHost.State)
        Me.abmSBXPC.Size = New System.Drawing.Size(100, 50)
        Me.abmSBXPC.TabIndex = 1
        Me.abmSBXPC.Visible = False
        '
        'ToolStrip2
        '
        Me.ToolStrip2.AutoSize = False
        Me.ToolStrip2.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnReiniciar, Me.ToolStripSeparator6, Me.btnFechaHora, Me.ToolStripSeparator7, Me.btnAdministradores, Me.ToolStripSeparator9, Me.btnConexion, Me.btnNuevo, Me.ToolStripSeparator1, Me.btnGrabar, Me.ToolStripSeparator5, Me.btnCancelar, Me.btnBorrar, Me.ToolStripSeparator10, Me.btnSalir})
        Me.ToolStrip2.Location = New System.Drawing.Point(242, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(1331, 82)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'btnReiniciar
        '
        Me.btnReiniciar.Image = My.Resources.Resources.reproceso1
        Me.btnReiniciar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnReiniciar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReiniciar.Name = "btnReiniciar"
        Me.btnReiniciar.Size = New System.Drawing.Size(102, 79)
        Me.btnReiniciar.Text = "    Reiniciar    "
        Me.btnReiniciar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 82)
        Me.ToolStripSeparator6.Visible = False
        '
        'btnFechaHora
        '
        Me.btnFechaHora.Image = My.Resources.Resources.horario21
        Me.btnFechaHora.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnFechaHora.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFechaHora.Name = "btnFechaHora"
        Me.btnFechaHora.Size = New System.Drawing.Size(153, 79)
        Me.btnFechaHora.Text = "Actualizar fecha hora"
        Me.btnFechaHora.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 82)
        '
        'btnAdministradores
        '
        Me.btnAdministradores.Image = My.Resources.Resources.candado2
        Me.btnAdministradores.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnAdministradores.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAdministradores.Name = "btnAdministradores"
        Me.btnAdministradores.Size = New System.Drawing.Size(167, 79)
        Me.btnAdministradores.Text = "Borrar Administradores"
        Me.btnAdministradores.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 82)
        '
        'btnConexion
        '
        Me.btnConexion.Image = My.Resources.Resources.conexionP
        Me.btnConexion.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnConexion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnConexion.Name = "btnConexion"
        Me.btnConexion.Size = New System.Drawing.Size(121, 79)
        Me.btnConexion.Text = "Probar conexion"
        Me.btnConexion.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'btnNuevo
        '
        Me.btnNuevo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnNuevo.Image = My.Resources.Resources.nuevo1
        Me.btnNuevo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnNuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNuevo.Name = "btnNuevo"
        Me.btnNuevo.Size = New System.Drawing.Size(56, 79)
        Me.btnNuevo.Text = "Nuevo"
        Me.btnNuevo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnNuevo.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 82)
        '
        'btnGrabar
        '
        Me.btnGrabar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnGrabar.Image = My.Resources.Resources.grabar41
        Me.btnGrabar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnGrabar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGrabar.Name = "btnGrabar"
        Me.btnGrabar.Size = New System.Drawing.Size(61, 79)
        Me.btnGrabar.Text = "Grabar"
        Me.btnGrabar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnGrabar.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 82)
        Me.ToolStripSeparator5.Visible = False
        '
        'btnCancelar
        '
        Me.btnCancelar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnCancelar.Image = My.Resources.Resources.cancelar2
        Me.btnCancelar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnCancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(70, 79)
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancelar.Visible = False
        '
        'btnBorrar
        '
        Me.btnBorrar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBorrar.Image = My.Resources.Resources.borrar3
        Me.btnBorrar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnBorrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBorrar.Name = "btnBorrar"
        Me.btnBorrar.Size = New System.Drawing.Size(95, 79)
        Me.btnBorrar.Text = "Borrar datos"
        Me.btnBorrar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 82)
        '
        'btnSalir
        '
        Me.btnSalir.Image = My.Resources.Resources.salir11
        Me.btnSalir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(88, 79)
        Me.btnSalir.Text = "Salir"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.panelLimpiarDatos)
        Me.Panel2.Controls.Add(Me.lvRegistradores)
        Me.Panel2.Controls.Add(Me.ToolStrip1)
        Me.Panel2.Location = New System.Drawing.Point(16, 33)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(812, 502)
        Me.Panel2.TabIndex = 1
        '
        'panelLimpiarDatos
        '
        Me.panelLimpiarDatos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelLimpiarDatos.Controls.Add(Me.ToolStrip4)
        Me.panelLimpiarDatos.Controls.Add(Me.btnAceptar)
        Me.panelLimpiarDatos.Controls.Add(Me.chkFichadas)
        Me.panelLimpiarDatos.Controls.Add(Me.chkHuellas)
        Me.panelLimpiarDatos.Controls.Add(Me.chkUserInfo)
        Me.panelLimpiarDatos.Location = New System.Drawing.Point(260, 202)
        Me.panelLimpiarDatos.Margin = New System.Windows.Forms.Padding(4)
        Me.panelLimpiarDatos.Name = "panelLimpiarDatos"
        Me.panelLimpiarDatos.Size = New System.Drawing.Size(212, 221)
        Me.panelLimpiarDatos.TabIndex = 2
        Me.panelLimpiarDatos.Visible = False
        '
        'ToolStrip4
        '
        Me.ToolStrip4.AutoSize = False
        Me.ToolStrip4.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.ToolStrip4.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel3, Me.ToolStripButton2})
        Me.ToolStrip4.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.Size = New System.Drawing.Size(210, 32)
        Me.ToolStrip4.TabIndex = 35
        Me.ToolStrip4.Text = "ToolStrip4"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(156, 29)
        Me.ToolStripLabel3.Text = "Elija la tarea a realizar"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.cancelar
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(24, 29)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        '
        'btnAceptar
        '
        Me.btnAceptar.Image = My.Resources.Resources.borrar3
        Me.btnAceptar.Location = New System.Drawing.Point(36, 133)
        Me.btnAceptar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(137, 70)
        Me.btnAceptar.TabIndex = 34
        Me.btnAceptar.Text = "Borrar"
        Me.btnAceptar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAceptar.UseVisualStyleBackColor = True
        '
        'chkFichadas
        '
        Me.chkFichadas.AutoSize = True
        Me.chkFichadas.Location = New System.Drawing.Point(36, 99)
        Me.chkFichadas.Margin = New System.Windows.Forms.Padding(4)
        Me.chkFichadas.Name = "chkFichadas"
        Me.chkFichadas.Size = New System.Drawing.Size(75, 17)
        Me.chkFichadas.TabIndex = 33
        Me.chkFichadas.Text = "Fichadas"
        '
        'chkHuellas
        '
        Me.chkHuellas.AutoSize = True
        Me.chkHuellas.Location = New System.Drawing.Point(36, 74)
        Me.chkHuellas.Margin = New System.Windows.Forms.Padding(4)
        Me.chkHuellas.Name = "chkHuellas"
        Me.chkHuellas.Size = New System.Drawing.Size(66, 17)
        Me.chkHuellas.TabIndex = 32
        Me.chkHuellas.Text = "Huellas"
        '
        'chkUserInfo
        '
        Me.chkUserInfo.AutoSize = True
        Me.chkUserInfo.Location = New System.Drawing.Point(36, 49)
        Me.chkUserInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.chkUserInfo.Name = "chkUserInfo"
        Me.chkUserInfo.Size = New System.Drawing.Size(115, 17)
        Me.chkUserInfo.TabIndex = 31
        Me.chkUserInfo.Text = "Info de usuarios"
        '
        'lvRegistradores
        '
        Me.lvRegistradores.Border.Class = "ListViewBorder"
        Me.lvRegistradores.CheckBoxes = True
        Me.lvRegistradores.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lvRegistradores.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lvRegistradores.FullRowSelect = True
        Me.lvRegistradores.Location = New System.Drawing.Point(0, 34)
        Me.lvRegistradores.Margin = New System.Windows.Forms.Padding(4)
        Me.lvRegistradores.Name = "lvRegistradores"
        Me.lvRegistradores.Size = New System.Drawing.Size(809, 468)
        Me.lvRegistradores.TabIndex = 1
        Me.lvRegistradores.UseCompatibleStateImageBehavior = False
        Me.lvRegistradores.View = System.Windows.Forms.View.Details
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoToolStripMenuItem, Me.EditarToolStripMenuItem1, Me.BorrarToolStripMenuItem1, Me.cmNuevo, Me.cmBorrar, Me.cmEditar, Me.ToolStripMenuItem3, Me.cmGrabar, Me.cmCancelar, Me.ToolStripMenuItem4, Me.cmFechaHora, Me.cmAdministradores, Me.cmProbarConexion, Me.ToolStripSeparator8, Me.SalirToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(235, 314)
        '
        'NuevoToolStripMenuItem
        '
        Me.NuevoToolStripMenuItem.Image = My.Resources.Resources.sekeccionar_todos
        Me.NuevoToolStripMenuItem.Name = "NuevoToolStripMenuItem"
        Me.NuevoToolStripMenuItem.Size = New System.Drawing.Size(234, 26)
        Me.NuevoToolStripMenuItem.Text = "Todos"
        '
        'EditarToolStripMenuItem1
        '
        Me.EditarToolStripMenuItem1.Image = My.Resources.Resources.seleccionar_ninguno
        Me.EditarToolStripMenuItem1.Name = "EditarToolStripMenuItem1"
        Me.EditarToolStripMenuItem1.Size = New System.Drawing.Size(234, 26)
        Me.EditarToolStripMenuItem1.Text = "Ninguno"
        '
        'BorrarToolStripMenuItem1
        '
        Me.BorrarToolStripMenuItem1.Name = "BorrarToolStripMenuItem1"
        Me.BorrarToolStripMenuItem1.Size = New System.Drawing.Size(231, 6)
        '
        'cmNuevo
        '
        Me.cmNuevo.Name = "cmNuevo"
        Me.cmNuevo.Size = New System.Drawing.Size(234, 26)
        Me.cmNuevo.Text = "Nuevo"
        '
        'cmBorrar
        '
        Me.cmBorrar.Name = "cmBorrar"
        Me.cmBorrar.Size = New System.Drawing.Size(234, 26)
        Me.cmBorrar.Text = "Borrar"
        '
        'cmEditar
        '
        Me.cmEditar.Name = "cmEditar"
        Me.cmEditar.Size = New System.Drawing.Size(234, 26)
        Me.cmEditar.Text = "Editar"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(231, 6)
        '
        'cmGrabar
        '
        Me.cmGrabar.Name = "cmGrabar"
        Me.cmGrabar.Size = New System.Drawing.Size(234, 26)
        Me.cmGrabar.Text = "Grabar"
        '
        'cmCancelar
        '
        Me.cmCancelar.Name = "cmCancelar"
        Me.cmCancelar.Size = New System.Drawing.Size(234, 26)
        Me.cmCancelar.Text = "Cancelar"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(231, 6)
        '
        'cmFechaHora
        '
        Me.cmFechaHora.Name = "cmFechaHora"
        Me.cmFechaHora.Size = New System.Drawing.Size(234, 26)
        Me.cmFechaHora.Text = "Actualizar fecha hora"
        '
        'cmAdministradores
        '
        Me.cmAdministradores.Name = "cmAdministradores"
        Me.cmAdministradores.Size = New System.Drawing.Size(234, 26)
        Me.cmAdministradores.Text = "Borrar administradores"
        '
        'cmProbarConexion
        '
        Me.cmProbarConexion.Name = "cmProbarConexion"
        Me.cmProbarConexion.Size = New System.Drawing.Size(234, 26)
        Me.cmProbarConexion.Text = "Probar Conexion"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(231, 6)
        '
        'SalirToolStripMenuItem1
        '
        Me.SalirToolStripMenuItem1.Name = "SalirToolStripMenuItem1"
        Me.SalirToolStripMenuItem1.Size = New System.Drawing.Size(234, 26)
        Me.SalirToolStripMenuItem1.Text = "Salir"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cbBuscarPor, Me.ToolStripLabel2, Me.txtDato, Me.ToolStripSeparator4, Me.btnBuscar, Me.ToolStripSeparator2, Me.ToolStripLabel4, Me.ToolStripLabel5, Me.ToolStripSeparator3, Me.tscbModelos})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(812, 28)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(52, 25)
        Me.ToolStripLabel1.Text = "Buscar"
        '
        'cbBuscarPor
        '
        Me.cbBuscarPor.Name = "cbBuscarPor"
        Me.cbBuscarPor.Size = New System.Drawing.Size(160, 28)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(19, 25)
        Me.ToolStripLabel2.Text = "="
        '
        'txtDato
        '
        Me.txtDato.Name = "txtDato"
        Me.txtDato.Size = New System.Drawing.Size(132, 28)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 28)
        '
        'btnBuscar
        '
        Me.btnBuscar.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.btnBuscar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnBuscar.Image = My.Resources.Resources.buscar3
        Me.btnBuscar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(76, 25)
        Me.btnBuscar.Text = "Buscar"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 28)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripLabel4.Image = My.Resources.Resources.sekeccionar_todos
        Me.ToolStripLabel4.IsLink = True
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(49, 25)
        Me.ToolStripLabel4.Text = "Todos"
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripLabel5.Image = My.Resources.Resources.seleccionar_ninguno
        Me.ToolStripLabel5.IsLink = True
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(66, 25)
        Me.ToolStripLabel5.Text = "Ninguno"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 28)
        '
        'tscbModelos
        '
        Me.tscbModelos.Name = "tscbModelos"
        Me.tscbModelos.Size = New System.Drawing.Size(121, 28)
        '
        'panelDatos
        '
        Me.panelDatos.BackColor = System.Drawing.SystemColors.Control
        Me.panelDatos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelDatos.Controls.Add(Me.chkEsEnrolador)
        Me.panelDatos.Controls.Add(Me.chkEsLector)
        Me.panelDatos.Controls.Add(Me.chkActualizarFechaHora)
        Me.panelDatos.Controls.Add(Me.cbEstado)
        Me.panelDatos.Controls.Add(Me.Label11)
        Me.panelDatos.Controls.Add(Me.cbEstacion)
        Me.panelDatos.Controls.Add(Me.Label12)
        Me.panelDatos.Controls.Add(Me.chkActivo)
        Me.panelDatos.Controls.Add(Me.ToolStrip3)
        Me.panelDatos.Controls.Add(Me.lblArchivo)
        Me.panelDatos.Controls.Add(Me.txtArchivo)
        Me.panelDatos.Controls.Add(Me.cbTipoComunicacion)
        Me.panelDatos.Controls.Add(Me.cbModelo)
        Me.panelDatos.Controls.Add(Me.txtClave)
        Me.panelDatos.Controls.Add(Me.txtTCP)
        Me.panelDatos.Controls.Add(Me.txtIP)
        Me.panelDatos.Controls.Add(Me.txtNumero)
        Me.panelDatos.Controls.Add(Me.txtDescripcion)
        Me.panelDatos.Controls.Add(Me.txtID)
        Me.panelDatos.Controls.Add(Me.Label10)
        Me.panelDatos.Controls.Add(Me.Label9)
        Me.panelDatos.Controls.Add(Me.Label8)
        Me.panelDatos.Controls.Add(Me.Label7)
        Me.panelDatos.Controls.Add(Me.Label6)
        Me.panelDatos.Controls.Add(Me.Label5)
        Me.panelDatos.Controls.Add(Me.Label4)
        Me.panelDatos.Controls.Add(Me.Label3)
        Me.panelDatos.Controls.Add(Me.Label2)
        Me.panelDatos.Controls.Add(Me.Label1)
        Me.panelDatos.Controls.Add(Me.cbSerie)
        Me.panelDatos.Controls.Add(Me.cbVelocidad)
        Me.panelDatos.Location = New System.Drawing.Point(836, 33)
        Me.panelDatos.Margin = New System.Windows.Forms.Padding(4)
        Me.panelDatos.Name = "panelDatos"
        Me.panelDatos.Size = New System.Drawing.Size(513, 502)
        Me.panelDatos.TabIndex = 2
        '
        'chkEsEnrolador
        '
        Me.chkEsEnrolador.AutoSize = True
        Me.chkEsEnrolador.Location = New System.Drawing.Point(388, 148)
        Me.chkEsEnrolador.Margin = New System.Windows.Forms.Padding(4)
        Me.chkEsEnrolador.Name = "chkEsEnrolador"
        Me.chkEsEnrolador.Size = New System.Drawing.Size(96, 17)
        Me.chkEsEnrolador.TabIndex = 32
        Me.chkEsEnrolador.Text = "Es enrolador"
        '
        'chkEsLector
        '
        Me.chkEsLector.AutoSize = True
        Me.chkEsLector.Location = New System.Drawing.Point(388, 118)
        Me.chkEsLector.Margin = New System.Windows.Forms.Padding(4)
        Me.chkEsLector.Name = "chkEsLector"
        Me.chkEsLector.Size = New System.Drawing.Size(73, 17)
        Me.chkEsLector.TabIndex = 31
        Me.chkEsLector.Text = "Es lector"
        '
        'chkActualizarFechaHora
        '
        Me.chkActualizarFechaHora.AutoSize = True
        Me.chkActualizarFechaHora.CheckBoxPosition = DevComponents.DotNetBar.eCheckBoxPosition.Right
        Me.chkActualizarFechaHora.Location = New System.Drawing.Point(17, 466)
        Me.chkActualizarFechaHora.Margin = New System.Windows.Forms.Padding(4)
        Me.chkActualizarFechaHora.Name = "chkActualizarFechaHora"
        Me.chkActualizarFechaHora.Size = New System.Drawing.Size(175, 17)
        Me.chkActualizarFechaHora.TabIndex = 30
        Me.chkActualizarFechaHora.Text = "Actualizar Fecha Hora      .    "
        '
        'cbEstado
        '
        Me.cbEstado.DisplayMember = "Text"
        Me.cbEstado.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbEstado.FormattingEnabled = True
        Me.cbEstado.ItemHeight = 14
        Me.cbEstado.Location = New System.Drawing.Point(197, 434)
        Me.cbEstado.Margin = New System.Windows.Forms.Padding(4)
        Me.cbEstado.Name = "cbEstado"
        Me.cbEstado.Size = New System.Drawing.Size(151, 20)
        Me.cbEstado.TabIndex = 28
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label11.Location = New System.Drawing.Point(123, 443)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(52, 17)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Estado"
        '
        'cbEstacion
        '
        Me.cbEstacion.DisplayMember = "Text"
        Me.cbEstacion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbEstacion.FormattingEnabled = True
        Me.cbEstacion.ItemHeight = 14
        Me.cbEstacion.Location = New System.Drawing.Point(197, 402)
        Me.cbEstacion.Margin = New System.Windows.Forms.Padding(4)
        Me.cbEstacion.Name = "cbEstacion"
        Me.cbEstacion.Size = New System.Drawing.Size(151, 20)
        Me.cbEstacion.TabIndex = 12
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label12.Location = New System.Drawing.Point(112, 411)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(62, 17)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "Estación"
        '
        'chkActivo
        '
        Me.chkActivo.AutoSize = True
        Me.chkActivo.Location = New System.Drawing.Point(388, 52)
        Me.chkActivo.Margin = New System.Windows.Forms.Padding(4)
        Me.chkActivo.Name = "chkActivo"
        Me.chkActivo.Size = New System.Drawing.Size(58, 17)
        Me.chkActivo.TabIndex = 1
        Me.chkActivo.Text = "Activo"
        '
        'ToolStrip3
        '
        Me.ToolStrip3.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ToolStrip3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel6})
        Me.ToolStrip3.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.Size = New System.Drawing.Size(511, 25)
        Me.ToolStrip3.TabIndex = 24
        Me.ToolStrip3.Text = "ToolStrip3"
        '
        'ToolStripLabel6
        '
        Me.ToolStripLabel6.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        Me.ToolStripLabel6.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripLabel6.Text = "Datos del registrdor"
        '
        'lblArchivo
        '
        Me.lblArchivo.AutoSize = True
        Me.lblArchivo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblArchivo.Location = New System.Drawing.Point(127, 378)
        Me.lblArchivo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblArchivo.Name = "lblArchivo"
        Me.lblArchivo.Size = New System.Drawing.Size(55, 17)
        Me.lblArchivo.TabIndex = 23
        Me.lblArchivo.Text = "Archivo"
        '
        'txtArchivo
        '
        Me.txtArchivo.Border.Class = "TextBoxBorder"
        Me.txtArchivo.Location = New System.Drawing.Point(197, 369)
        Me.txtArchivo.Margin = New System.Windows.Forms.Padding(4)
        Me.txtArchivo.Name = "txtArchivo"
        Me.txtArchivo.Size = New System.Drawing.Size(277, 22)
        Me.txtArchivo.TabIndex = 11
        '
        'cbTipoComunicacion
        '
        Me.cbTipoComunicacion.DisplayMember = "Text"
        Me.cbTipoComunicacion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbTipoComunicacion.FormattingEnabled = True
        Me.cbTipoComunicacion.ItemHeight = 14
        Me.cbTipoComunicacion.Location = New System.Drawing.Point(197, 177)
        Me.cbTipoComunicacion.Margin = New System.Windows.Forms.Padding(4)
        Me.cbTipoComunicacion.Name = "cbTipoComunicacion"
        Me.cbTipoComunicacion.Size = New System.Drawing.Size(151, 20)
        Me.cbTipoComunicacion.TabIndex = 5
        '
        'cbModelo
        '
        Me.cbModelo.DisplayMember = "Text"
        Me.cbModelo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbModelo.FormattingEnabled = True
        Me.cbModelo.ItemHeight = 14
        Me.cbModelo.Location = New System.Drawing.Point(197, 145)
        Me.cbModelo.Margin = New System.Windows.Forms.Padding(4)
        Me.cbModelo.Name = "cbModelo"
        Me.cbModelo.Size = New System.Drawing.Size(151, 20)
        Me.cbModelo.TabIndex = 4
        '
        'txtClave
        '
        Me.txtClave.Border.Class = "TextBoxBorder"
        Me.txtClave.Location = New System.Drawing.Point(197, 337)
        Me.txtClave.Margin = New System.Windows.Forms.Padding(4)
        Me.txtClave.Name = "txtClave"
        Me.txtClave.PasswordChar = Global.Microsoft.VisualBasic.ChrW(35)
        Me.txtClave.Size = New System.Drawing.Size(155, 22)
        Me.txtClave.TabIndex = 10
        '
        'txtTCP
        '
        Me.txtTCP.Border.Class = "TextBoxBorder"
        Me.txtTCP.Location = New System.Drawing.Point(197, 241)
        Me.txtTCP.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTCP.Name = "txtTCP"
        Me.txtTCP.Size = New System.Drawing.Size(155, 22)
        Me.txtTCP.TabIndex = 7
        '
        'txtIP
        '
        Me.txtIP.Border.Class = "TextBoxBorder"
        Me.txtIP.Location = New System.Drawing.Point(197, 209)
        Me.txtIP.Margin = New System.Windows.Forms.Padding(4)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(155, 22)
        Me.txtIP.TabIndex = 6
        '
        'txtNumero
        '
        Me.txtNumero.Border.Class = "TextBoxBorder"
        Me.txtNumero.Location = New System.Drawing.Point(197, 112)
        Me.txtNumero.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNumero.Name = "txtNumero"
        Me.txtNumero.Size = New System.Drawing.Size(155, 22)
        Me.txtNumero.TabIndex = 3
        '
        'txtDescripcion
        '
        Me.txtDescripcion.Border.Class = "TextBoxBorder"
        Me.txtDescripcion.Location = New System.Drawing.Point(197, 78)
        Me.txtDescripcion.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDescripcion.Name = "txtDescripcion"
        Me.txtDescripcion.Size = New System.Drawing.Size(277, 22)
        Me.txtDescripcion.TabIndex = 2
        '
        'txtID
        '
        Me.txtID.Border.Class = "TextBoxBorder"
        Me.txtID.Enabled = False
        Me.txtID.Location = New System.Drawing.Point(197, 46)
        Me.txtID.Margin = New System.Windows.Forms.Padding(4)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(155, 22)
        Me.txtID.TabIndex = 11
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label10.Location = New System.Drawing.Point(139, 346)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 17)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Clave"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Location = New System.Drawing.Point(35, 186)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(146, 17)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Tipo de comunicacion"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label8.Location = New System.Drawing.Point(128, 154)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 17)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Modelo"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label7.Location = New System.Drawing.Point(79, 314)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 17)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Velocidad serie"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label6.Location = New System.Drawing.Point(97, 282)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 17)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Puerto Serie"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label5.Location = New System.Drawing.Point(101, 250)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 17)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Puerto TCP"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label4.Location = New System.Drawing.Point(97, 218)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 17)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Direccion IP"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(125, 121)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 17)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Numero"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(108, 86)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Desripcion"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label1.Location = New System.Drawing.Point(160, 54)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ID"
        '
        'cbSerie
        '
        Me.cbSerie.DisplayMember = "Text"
        Me.cbSerie.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbSerie.FormattingEnabled = True
        Me.cbSerie.ItemHeight = 14
        Me.cbSerie.Location = New System.Drawing.Point(197, 273)
        Me.cbSerie.Margin = New System.Windows.Forms.Padding(4)
        Me.cbSerie.Name = "cbSerie"
        Me.cbSerie.Size = New System.Drawing.Size(153, 20)
        Me.cbSerie.TabIndex = 8
        '
        'cbVelocidad
        '
        Me.cbVelocidad.DisplayMember = "Text"
        Me.cbVelocidad.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbVelocidad.FormattingEnabled = True
        Me.cbVelocidad.ItemHeight = 14
        Me.cbVelocidad.Location = New System.Drawing.Point(197, 305)
        Me.cbVelocidad.Margin = New System.Windows.Forms.Padding(4)
        Me.cbVelocidad.Name = "cbVelocidad"
        Me.cbVelocidad.Size = New System.Drawing.Size(153, 20)
        Me.cbVelocidad.TabIndex = 9
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AccionesToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1359, 28)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AccionesToolStripMenuItem
        '
        Me.AccionesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNuevo, Me.tsmEditar, Me.tsmBorrar, Me.ToolStripMenuItem1, Me.tsmGrabar, Me.tsmCancelar, Me.ToolStripMenuItem2, Me.tsmFechaHora, Me.tsmAdministradores, Me.tsmConexion, Me.ToolStripMenuItem9, Me.SalirToolStripMenuItem})
        Me.AccionesToolStripMenuItem.ForeColor = System.Drawing.Color.MidnightBlue
        Me.AccionesToolStripMenuItem.Name = "AccionesToolStripMenuItem"
        Me.AccionesToolStripMenuItem.Size = New System.Drawing.Size(58, 24)
        Me.AccionesToolStripMenuItem.Text = "Menu"
        '
        'tsmNuevo
        '
        Me.tsmNuevo.Image = My.Resources.Resources.registrador
        Me.tsmNuevo.Name = "tsmNuevo"
        Me.tsmNuevo.Size = New System.Drawing.Size(238, 26)
        Me.tsmNuevo.Text = "&Nuevo"
        Me.tsmNuevo.Visible = False
        '
        'tsmEditar
        '
        Me.tsmEditar.Name = "tsmEditar"
        Me.tsmEditar.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.tsmEditar.Size = New System.Drawing.Size(238, 26)
        Me.tsmEditar.Text = "&Editar"
        Me.tsmEditar.Visible = False
        '
        'tsmBorrar
        '
        Me.tsmBorrar.Image = My.Resources.Resources.registradores_borrar
        Me.tsmBorrar.Name = "tsmBorrar"
        Me.tsmBorrar.Size = New System.Drawing.Size(238, 26)
        Me.tsmBorrar.Text = "&Borrar"
        Me.tsmBorrar.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(235, 6)
        Me.ToolStripMenuItem1.Visible = False
        '
        'tsmGrabar
        '
        Me.tsmGrabar.Name = "tsmGrabar"
        Me.tsmGrabar.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.tsmGrabar.Size = New System.Drawing.Size(238, 26)
        Me.tsmGrabar.Text = "Grabar"
        Me.tsmGrabar.Visible = False
        '
        'tsmCancelar
        '
        Me.tsmCancelar.Name = "tsmCancelar"
        Me.tsmCancelar.Size = New System.Drawing.Size(238, 26)
        Me.tsmCancelar.Text = "Cancelar"
        Me.tsmCancelar.Visible = False
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(235, 6)
        Me.ToolStripMenuItem2.Visible = False
        '
        'tsmFechaHora
        '
        Me.tsmFechaHora.Name = "tsmFechaHora"
        Me.tsmFechaHora.Size = New System.Drawing.Size(238, 26)
        Me.tsmFechaHora.Text = "Actualizar Fecha yHora"
        '
        'tsmAdministradores
        '
        Me.tsmAdministradores.Name = "tsmAdministradores"
        Me.tsmAdministradores.Size = New System.Drawing.Size(238, 26)
        Me.tsmAdministradores.Text = "Borrar Administradores"
        '
        'tsmConexion
        '
        Me.tsmConexion.Name = "tsmConexion"
        Me.tsmConexion.Size = New System.Drawing.Size(238, 26)
        Me.tsmConexion.Text = "Probar Conexion"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(235, 6)
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        Me.SalirToolStripMenuItem.Size = New System.Drawing.Size(238, 26)
        Me.SalirToolStripMenuItem.Text = "Salir"
        '
        'frmRegistradores
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(1359, 630)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panelDatos)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmRegistradores"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Gestion de registradores"
        Me.Panel1.ResumeLayout(False)
        CType(Me.abmSBXPC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.panelLimpiarDatos.ResumeLayout(False)
        Me.panelLimpiarDatos.PerformLayout()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.panelDatos.ResumeLayout(False)
        Me.panelDatos.PerformLayout()
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
