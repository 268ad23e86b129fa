Namespace AlteVel
Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Opcion1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Opcion2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panelComunicacionCFG = New System.Windows.Forms.Panel()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtDigitosTarjeta = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.cbFormatoSalida = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.LabelX37 = New DevComponents.DotNetBar.LabelX()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtUsuarioFTP = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtServerFTP = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtClaveFTP = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblClaveFTP = New DevComponents.DotNetBar.LabelX()
        Me.LabelX30 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX31 = New DevComponents.DotNetBar.LabelX()
        Me.lblPuertoFTP = New DevComponents.DotNetBar.LabelX()
        Me.txtPuertoFTP = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkFTP = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.grpOtrasOopciones = New System.Windows.Forms.GroupBox()
        Me.ButtonX1 = New DevComponents.DotNetBar.ButtonX()
        Me.txtArchivo = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX17 = New DevComponents.DotNetBar.LabelX()
        Me.cbFormato = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.LabelX18 = New DevComponents.DotNetBar.LabelX()
        Me.bntComunicacionGrabar = New DevComponents.DotNetBar.ButtonX()
        Me.ReflectionImage3 = New DevComponents.DotNetBar.Controls.ReflectionImage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.grpCfgComunicacion = New System.Windows.Forms.GroupBox()
        Me.txtMaxComandos = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX11 = New DevComponents.DotNetBar.LabelX()
        Me.lblTipoAgente = New DevComponents.DotNetBar.LabelX()
        Me.iiDifRelojPC = New DevComponents.Editors.IntegerInput()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.txtFrecuenciaCantidad = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.cbFrecuenciaTipo = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.iiMinutosDuplicado = New DevComponents.Editors.IntegerInput()
        Me.txtInicio = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX19 = New DevComponents.DotNetBar.LabelX()
        Me.optActualizarFechaHora = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optBorrarRegistracionees = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.txtFin = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.optIniciarAutomatico = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LabelX29 = New DevComponents.DotNetBar.LabelX()
        Me.cbEstaciones = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.panelSistemaCFG = New System.Windows.Forms.Panel()
        Me.chkLogTimerComunicacion = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCerrar = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.ReflectionImage1 = New DevComponents.DotNetBar.Controls.ReflectionImage()
        Me.grupoEmpresa = New System.Windows.Forms.GroupBox()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.txtCUIT = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.txtEmpresa = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.grupoBDCronosXXI = New System.Windows.Forms.GroupBox()
        Me.LabelX12 = New DevComponents.DotNetBar.LabelX()
        Me.txtPuertoCC = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbMotorBD = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.lblMotorBD = New DevComponents.DotNetBar.LabelX()
        Me.lblClaveCC = New DevComponents.DotNetBar.LabelX()
        Me.txtClaveCC = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblUserCC = New DevComponents.DotNetBar.LabelX()
        Me.txtUserCC = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblBDCC = New DevComponents.DotNetBar.LabelX()
        Me.txtBDCC = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblServerCC = New DevComponents.DotNetBar.LabelX()
        Me.txtServerCC = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblDirBaseDatos = New DevComponents.DotNetBar.LabelX()
        Me.txtDirBaseDatos = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.btnGrabarBD = New DevComponents.DotNetBar.ButtonX()
        Me.btnConectarBD = New DevComponents.DotNetBar.ButtonX()
        Me.btnBuscarBD = New DevComponents.DotNetBar.ButtonX()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.regSBXPC = New AxSBXPCLib.AxSBXPC()
        Me.lblComFin = New DevComponents.DotNetBar.LabelX()
        Me.lblComComienzo = New DevComponents.DotNetBar.LabelX()
        Me.lblComInfo = New DevComponents.DotNetBar.LabelX()
        Me.lblComEstado = New DevComponents.DotNetBar.LabelX()
        Me.lblInfo = New DevComponents.DotNetBar.LabelX()
        Me.lblIncrozk = New DevComponents.DotNetBar.LabelX()
        Me.lblStart = New DevComponents.DotNetBar.LabelX()
        Me.lblEnd = New DevComponents.DotNetBar.LabelX()
        Me.lblProcesando = New DevComponents.DotNetBar.LabelX()
        Me.pbProcesando = New System.Windows.Forms.PictureBox()
        Me.lblUsuario = New DevComponents.DotNetBar.LabelX()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblTituloEstadoProceso = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.lblSalir = New System.Windows.Forms.ToolStripLabel()
        Me.explorerBar1 = New DevComponents.DotNetBar.ExplorerBar()
        Me.ebgSIS = New DevComponents.DotNetBar.ExplorerBarGroupItem()
        Me.btnSistemaCfg = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSistemaUsuarios = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAuditoria = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMantenimiento = New DevComponents.DotNetBar.ButtonItem()
        Me.btnLogout = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSalir = New DevComponents.DotNetBar.ButtonItem()
        Me.ebgCOM = New DevComponents.DotNetBar.ExplorerBarGroupItem()
        Me.btnComunicacionCfg = New DevComponents.DotNetBar.ButtonItem()
        Me.btnComunicacionRelojes = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRegistros = New DevComponents.DotNetBar.ButtonItem()
        Me.btnDownload = New DevComponents.DotNetBar.ButtonItem()
        Me.btnUpload = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMonitor = New DevComponents.DotNetBar.ButtonItem()
        Me.panelLogin = New System.Windows.Forms.Panel()
        Me.ReflectionImage2 = New DevComponents.DotNetBar.Controls.ReflectionImage()
        Me.btnLogin = New DevComponents.DotNetBar.ButtonX()
        Me.txtClave = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtUsuario = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX10 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX9 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TimerComunicacion = New System.Windows.Forms.Timer(Me.components)
        Me.panelMonitoreo = New System.Windows.Forms.Panel()
        Me.lblComProximaEjecucion = New DevComponents.DotNetBar.LabelX()
        Me.lblFrecuencia = New DevComponents.DotNetBar.LabelX()
        Me.lblFin = New DevComponents.DotNetBar.LabelX()
        Me.lblInicio = New DevComponents.DotNetBar.LabelX()
        Me.lblMonitorComunicacion = New DevComponents.DotNetBar.Controls.ReflectionLabel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.btnIniciar = New System.Windows.Forms.ToolStripButton()
        Me.btnDetener = New System.Windows.Forms.ToolStripButton()
        Me.btnCerrar = New System.Windows.Forms.ToolStripButton()
        Me.lvComunicacion = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.cFecha = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cReloj = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cOperacion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cDetalle = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventLog1 = New System.Diagnostics.EventLog()
        Me.timerProteccion = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lbldemo = New DevComponents.DotNetBar.LabelX()
        Me.lblVersion = New DevComponents.DotNetBar.LabelX()
        Me.TimerComandos = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.panelComunicacionCFG.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpOtrasOopciones.SuspendLayout()
        Me.grpCfgComunicacion.SuspendLayout()
        CType(Me.iiDifRelojPC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.iiMinutosDuplicado, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelSistemaCFG.SuspendLayout()
        Me.grupoEmpresa.SuspendLayout()
        Me.grupoBDCronosXXI.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.regSBXPC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbProcesando, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.explorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelLogin.SuspendLayout()
        Me.panelMonitoreo.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'ContextMenuStrip1
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Opcion1ToolStripMenuItem, Me.ToolStripMenuItem1, Me.Opcion2ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(139, 58)
        'Opcion1ToolStripMenuItem
        Me.Opcion1ToolStripMenuItem.Name = "Opcion1ToolStripMenuItem"
        Me.Opcion1ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.Opcion1ToolStripMenuItem.Text = "Opcion 1"
        'ToolStripMenuItem1
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(135, 6)
        'Opcion2ToolStripMenuItem
        Me.Opcion2ToolStripMenuItem.Name = "Opcion2ToolStripMenuItem"
        Me.Opcion2ToolStripMenuItem.Size = New System.Drawing.Size(138, 24)
        Me.Opcion2ToolStripMenuItem.Text = "Opcion 2"
        'panelComunicacionCFG
        Me.panelComunicacionCFG.BackColor = System.Drawing.SystemColors.Control
        Me.panelComunicacionCFG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelComunicacionCFG.Controls.Add(Me.GroupBox8)
        Me.panelComunicacionCFG.Controls.Add(Me.GroupBox1)
        Me.panelComunicacionCFG.Controls.Add(Me.grpOtrasOopciones)
        Me.panelComunicacionCFG.Controls.Add(Me.bntComunicacionGrabar)
        Me.panelComunicacionCFG.Controls.Add(Me.ReflectionImage3)
        Me.panelComunicacionCFG.Controls.Add(Me.Label5)
        Me.panelComunicacionCFG.Controls.Add(Me.grpCfgComunicacion)
        Me.panelComunicacionCFG.Location = New System.Drawing.Point(287, 111)
        Me.panelComunicacionCFG.Margin = New System.Windows.Forms.Padding(4)
        Me.panelComunicacionCFG.Name = "panelComunicacionCFG"
        Me.panelComunicacionCFG.Size = New System.Drawing.Size(1054, 484)
        Me.panelComunicacionCFG.TabIndex = 4
        Me.panelComunicacionCFG.Visible = False
        'GroupBox8
        Me.GroupBox8.Controls.Add(Me.txtDigitosTarjeta)
        Me.GroupBox8.Controls.Add(Me.LabelX4)
        Me.GroupBox8.Controls.Add(Me.cbFormatoSalida)
        Me.GroupBox8.Controls.Add(Me.LabelX37)
        Me.GroupBox8.Location = New System.Drawing.Point(619, 263)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox8.Size = New System.Drawing.Size(399, 87)
        Me.GroupBox8.TabIndex = 16
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Otros parametros"
        'txtDigitosTarjeta
        Me.txtDigitosTarjeta.Border.Class = "TextBoxBorder"
        Me.txtDigitosTarjeta.Enabled = False
        Me.txtDigitosTarjeta.Location = New System.Drawing.Point(183, 49)
        Me.txtDigitosTarjeta.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDigitosTarjeta.Name = "txtDigitosTarjeta"
        Me.txtDigitosTarjeta.Size = New System.Drawing.Size(41, 22)
        Me.txtDigitosTarjeta.TabIndex = 19
        'LabelX4
        Me.LabelX4.AutoSize = True
        Me.LabelX4.Location = New System.Drawing.Point(67, 55)
        Me.LabelX4.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(82, 17)
        Me.LabelX4.TabIndex = 18
        Me.LabelX4.Text = "Dìgitos tarjeta"
        'cbFormatoSalida
        Me.cbFormatoSalida.DisplayMember = "Text"
        Me.cbFormatoSalida.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbFormatoSalida.FormattingEnabled = True
        Me.cbFormatoSalida.Items.AddRange(New Object() {"CRONOS", "PEN-ZK", "CRONOS 8", "CRONOS 10", "SAP Dalsalor", "SAP JalviRo", "SAP JalviRo 2", "REIWIN", "SOFTLAND", "WELROVO"})
        Me.cbFormatoSalida.ItemHeight = 14
        Me.cbFormatoSalida.Location = New System.Drawing.Point(183, 23)
        Me.cbFormatoSalida.Margin = New System.Windows.Forms.Padding(4)
        Me.cbFormatoSalida.Name = "cbFormatoSalida"
        Me.cbFormatoSalida.Size = New System.Drawing.Size(201, 20)
        Me.cbFormatoSalida.TabIndex = 17
        'LabelX37
        Me.LabelX37.AutoSize = True
        Me.LabelX37.Location = New System.Drawing.Point(8, 30)
        Me.LabelX37.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX37.Name = "LabelX37"
        Me.LabelX37.Size = New System.Drawing.Size(134, 17)
        Me.LabelX37.TabIndex = 16
        Me.LabelX37.Text = "Formato archivo salida"
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.txtUsuarioFTP)
        Me.GroupBox1.Controls.Add(Me.txtServerFTP)
        Me.GroupBox1.Controls.Add(Me.txtClaveFTP)
        Me.GroupBox1.Controls.Add(Me.lblClaveFTP)
        Me.GroupBox1.Controls.Add(Me.LabelX30)
        Me.GroupBox1.Controls.Add(Me.LabelX31)
        Me.GroupBox1.Controls.Add(Me.lblPuertoFTP)
        Me.GroupBox1.Controls.Add(Me.txtPuertoFTP)
        Me.GroupBox1.Controls.Add(Me.chkFTP)
        Me.GroupBox1.Location = New System.Drawing.Point(619, 74)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(399, 177)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Envio de fichadas via FTP"
        'txtUsuarioFTP
        Me.txtUsuarioFTP.Border.Class = "TextBoxBorder"
        Me.txtUsuarioFTP.Location = New System.Drawing.Point(119, 106)
        Me.txtUsuarioFTP.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUsuarioFTP.Name = "txtUsuarioFTP"
        Me.txtUsuarioFTP.Size = New System.Drawing.Size(267, 22)
        Me.txtUsuarioFTP.TabIndex = 12
        'txtServerFTP
        Me.txtServerFTP.Border.Class = "TextBoxBorder"
        Me.txtServerFTP.Location = New System.Drawing.Point(117, 50)
        Me.txtServerFTP.Margin = New System.Windows.Forms.Padding(4)
        Me.txtServerFTP.Name = "txtServerFTP"
        Me.txtServerFTP.Size = New System.Drawing.Size(268, 22)
        Me.txtServerFTP.TabIndex = 10
        'txtClaveFTP
        Me.txtClaveFTP.Border.Class = "TextBoxBorder"
        Me.txtClaveFTP.Location = New System.Drawing.Point(119, 133)
        Me.txtClaveFTP.Margin = New System.Windows.Forms.Padding(4)
        Me.txtClaveFTP.Name = "txtClaveFTP"
        Me.txtClaveFTP.Size = New System.Drawing.Size(267, 22)
        Me.txtClaveFTP.TabIndex = 13
        Me.txtClaveFTP.UseSystemPasswordChar = True
        'lblClaveFTP
        Me.lblClaveFTP.AutoSize = True
        Me.lblClaveFTP.Location = New System.Drawing.Point(16, 137)
        Me.lblClaveFTP.Margin = New System.Windows.Forms.Padding(4)
        Me.lblClaveFTP.Name = "lblClaveFTP"
        Me.lblClaveFTP.Size = New System.Drawing.Size(64, 17)
        Me.lblClaveFTP.TabIndex = 2
        Me.lblClaveFTP.Text = "Clave FTP"
        'LabelX30
        Me.LabelX30.AutoSize = True
        Me.LabelX30.Location = New System.Drawing.Point(17, 113)
        Me.LabelX30.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX30.Name = "LabelX30"
        Me.LabelX30.Size = New System.Drawing.Size(75, 17)
        Me.LabelX30.TabIndex = 0
        Me.LabelX30.Text = "Usuario FTP"
        'LabelX31
        Me.LabelX31.AutoSize = True
        Me.LabelX31.Location = New System.Drawing.Point(16, 58)
        Me.LabelX31.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX31.Name = "LabelX31"
        Me.LabelX31.Size = New System.Drawing.Size(79, 17)
        Me.LabelX31.TabIndex = 7
        Me.LabelX31.Text = "Servidor FTP"
        'lblPuertoFTP
        Me.lblPuertoFTP.Location = New System.Drawing.Point(17, 86)
        Me.lblPuertoFTP.Margin = New System.Windows.Forms.Padding(4)
        Me.lblPuertoFTP.Name = "lblPuertoFTP"
        Me.lblPuertoFTP.Size = New System.Drawing.Size(76, 18)
        Me.lblPuertoFTP.TabIndex = 6
        Me.lblPuertoFTP.Text = "Puerto FTP"
        'txtPuertoFTP
        Me.txtPuertoFTP.Border.Class = "TextBoxBorder"
        Me.txtPuertoFTP.Location = New System.Drawing.Point(117, 79)
        Me.txtPuertoFTP.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPuertoFTP.Name = "txtPuertoFTP"
        Me.txtPuertoFTP.Size = New System.Drawing.Size(268, 22)
        Me.txtPuertoFTP.TabIndex = 11
        'chkFTP
        Me.chkFTP.Location = New System.Drawing.Point(16, 18)
        Me.chkFTP.Margin = New System.Windows.Forms.Padding(4)
        Me.chkFTP.Name = "chkFTP"
        Me.chkFTP.Size = New System.Drawing.Size(189, 28)
        Me.chkFTP.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkFTP.TabIndex = 9
        Me.chkFTP.Text = "Activar envio FTP"
        'grpOtrasOopciones
        Me.grpOtrasOopciones.Controls.Add(Me.ButtonX1)
        Me.grpOtrasOopciones.Controls.Add(Me.txtArchivo)
        Me.grpOtrasOopciones.Controls.Add(Me.LabelX17)
        Me.grpOtrasOopciones.Controls.Add(Me.cbFormato)
        Me.grpOtrasOopciones.Controls.Add(Me.LabelX18)
        Me.grpOtrasOopciones.Location = New System.Drawing.Point(204, 366)
        Me.grpOtrasOopciones.Margin = New System.Windows.Forms.Padding(4)
        Me.grpOtrasOopciones.Name = "grpOtrasOopciones"
        Me.grpOtrasOopciones.Padding = New System.Windows.Forms.Padding(4)
        Me.grpOtrasOopciones.Size = New System.Drawing.Size(664, 105)
        Me.grpOtrasOopciones.TabIndex = 12
        Me.grpOtrasOopciones.TabStop = False
        Me.grpOtrasOopciones.Text = "Lectura de fichadas desde archivos ASCII"
        'ButtonX1
        Me.ButtonX1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonX1.Location = New System.Drawing.Point(620, 28)
        Me.ButtonX1.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonX1.Name = "ButtonX1"
        Me.ButtonX1.Size = New System.Drawing.Size(29, 22)
        Me.ButtonX1.TabIndex = 17
        Me.ButtonX1.Text = ". . ."
        'txtArchivo
        Me.txtArchivo.Border.Class = "TextBoxBorder"
        Me.txtArchivo.Location = New System.Drawing.Point(160, 28)
        Me.txtArchivo.Margin = New System.Windows.Forms.Padding(4)
        Me.txtArchivo.Name = "txtArchivo"
        Me.txtArchivo.Size = New System.Drawing.Size(452, 22)
        Me.txtArchivo.TabIndex = 16
        'LabelX17
        Me.LabelX17.AutoSize = True
        Me.LabelX17.Location = New System.Drawing.Point(21, 65)
        Me.LabelX17.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX17.Name = "LabelX17"
        Me.LabelX17.Size = New System.Drawing.Size(93, 17)
        Me.LabelX17.TabIndex = 8
        Me.LabelX17.Text = "Formato lectura"
        'cbFormato
        Me.cbFormato.DisplayMember = "Text"
        Me.cbFormato.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbFormato.FormattingEnabled = True
        Me.cbFormato.ItemHeight = 14
        Me.cbFormato.Location = New System.Drawing.Point(159, 59)
        Me.cbFormato.Margin = New System.Windows.Forms.Padding(4)
        Me.cbFormato.Name = "cbFormato"
        Me.cbFormato.Size = New System.Drawing.Size(160, 20)
        Me.cbFormato.TabIndex = 18
        'LabelX18
        Me.LabelX18.AutoSize = True
        Me.LabelX18.Location = New System.Drawing.Point(19, 34)
        Me.LabelX18.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX18.Name = "LabelX18"
        Me.LabelX18.Size = New System.Drawing.Size(119, 17)
        Me.LabelX18.TabIndex = 6
        Me.LabelX18.Text = "Leer fichadas desde"
        'bntComunicacionGrabar
        Me.bntComunicacionGrabar.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.bntComunicacionGrabar.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.bntComunicacionGrabar.Image = Global.My.Resources.Resources.grabar4
        Me.bntComunicacionGrabar.ImageFixedSize = New System.Drawing.Size(30, 30)
        Me.bntComunicacionGrabar.Location = New System.Drawing.Point(896, 407)
        Me.bntComunicacionGrabar.Margin = New System.Windows.Forms.Padding(4)
        Me.bntComunicacionGrabar.Name = "bntComunicacionGrabar"
        Me.bntComunicacionGrabar.Size = New System.Drawing.Size(108, 47)
        Me.bntComunicacionGrabar.TabIndex = 11
        Me.bntComunicacionGrabar.Text = "Grabar"
        'ReflectionImage3
        Me.ReflectionImage3.BackColor = System.Drawing.SystemColors.Control
        Me.ReflectionImage3.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ReflectionImage3.Image = Global.My.Resources.Resources.comunicacion3
        Me.ReflectionImage3.Location = New System.Drawing.Point(51, 78)
        Me.ReflectionImage3.Margin = New System.Windows.Forms.Padding(4)
        Me.ReflectionImage3.Name = "ReflectionImage3"
        Me.ReflectionImage3.Size = New System.Drawing.Size(127, 192)
        Me.ReflectionImage3.TabIndex = 3
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label5.Location = New System.Drawing.Point(45, 33)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(280, 20)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "COMUNICACION DEL SISTEMA"
        'grpCfgComunicacion
        Me.grpCfgComunicacion.Controls.Add(Me.txtMaxComandos)
        Me.grpCfgComunicacion.Controls.Add(Me.LabelX11)
        Me.grpCfgComunicacion.Controls.Add(Me.lblTipoAgente)
        Me.grpCfgComunicacion.Controls.Add(Me.iiDifRelojPC)
        Me.grpCfgComunicacion.Controls.Add(Me.LabelX7)
        Me.grpCfgComunicacion.Controls.Add(Me.txtFrecuenciaCantidad)
        Me.grpCfgComunicacion.Controls.Add(Me.cbFrecuenciaTipo)
        Me.grpCfgComunicacion.Controls.Add(Me.iiMinutosDuplicado)
        Me.grpCfgComunicacion.Controls.Add(Me.txtInicio)
        Me.grpCfgComunicacion.Controls.Add(Me.LabelX19)
        Me.grpCfgComunicacion.Controls.Add(Me.optActualizarFechaHora)
        Me.grpCfgComunicacion.Controls.Add(Me.optBorrarRegistracionees)
        Me.grpCfgComunicacion.Controls.Add(Me.LabelX3)
        Me.grpCfgComunicacion.Controls.Add(Me.LabelX2)
        Me.grpCfgComunicacion.Controls.Add(Me.LabelX1)
        Me.grpCfgComunicacion.Controls.Add(Me.txtFin)
        Me.grpCfgComunicacion.Controls.Add(Me.optIniciarAutomatico)
        Me.grpCfgComunicacion.Location = New System.Drawing.Point(204, 74)
        Me.grpCfgComunicacion.Margin = New System.Windows.Forms.Padding(4)
        Me.grpCfgComunicacion.Name = "grpCfgComunicacion"
        Me.grpCfgComunicacion.Padding = New System.Windows.Forms.Padding(4)
        Me.grpCfgComunicacion.Size = New System.Drawing.Size(383, 277)
        Me.grpCfgComunicacion.TabIndex = 0
        Me.grpCfgComunicacion.TabStop = False
        Me.grpCfgComunicacion.Text = "Parametros de comunicacion"
        'txtMaxComandos
        Me.txtMaxComandos.Border.Class = "TextBoxBorder"
        Me.txtMaxComandos.Location = New System.Drawing.Point(128, 201)
        Me.txtMaxComandos.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMaxComandos.Name = "txtMaxComandos"
        Me.txtMaxComandos.Size = New System.Drawing.Size(72, 22)
        Me.txtMaxComandos.TabIndex = 19
        'LabelX11
        Me.LabelX11.AutoSize = True
        Me.LabelX11.Location = New System.Drawing.Point(28, 207)
        Me.LabelX11.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX11.Name = "LabelX11"
        Me.LabelX11.Size = New System.Drawing.Size(97, 17)
        Me.LabelX11.TabIndex = 20
        Me.LabelX11.Text = "Max. Comandos"
        'lblTipoAgente
        Me.lblTipoAgente.AutoSize = True
        Me.lblTipoAgente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTipoAgente.Location = New System.Drawing.Point(28, 248)
        Me.lblTipoAgente.Margin = New System.Windows.Forms.Padding(4)
        Me.lblTipoAgente.Name = "lblTipoAgente"
        Me.lblTipoAgente.Size = New System.Drawing.Size(101, 18)
        Me.lblTipoAgente.TabIndex = 18
        Me.lblTipoAgente.Text = "Tipo de agente:"
        'iiDifRelojPC
        Me.iiDifRelojPC.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.iiDifRelojPC.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.iiDifRelojPC.Location = New System.Drawing.Point(227, 147)
        Me.iiDifRelojPC.Margin = New System.Windows.Forms.Padding(4)
        Me.iiDifRelojPC.Name = "iiDifRelojPC"
        Me.iiDifRelojPC.ShowUpDown = True
        Me.iiDifRelojPC.Size = New System.Drawing.Size(93, 22)
        Me.iiDifRelojPC.TabIndex = 17
        'LabelX7
        Me.LabelX7.AutoSize = True
        Me.LabelX7.Location = New System.Drawing.Point(29, 153)
        Me.LabelX7.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX7.Name = "LabelX7"
        Me.LabelX7.Size = New System.Drawing.Size(157, 17)
        Me.LabelX7.TabIndex = 16
        Me.LabelX7.Text = "Diferencia PC - Reloj (min)"
        'txtFrecuenciaCantidad
        Me.txtFrecuenciaCantidad.Border.Class = "TextBoxBorder"
        Me.txtFrecuenciaCantidad.Location = New System.Drawing.Point(127, 102)
        Me.txtFrecuenciaCantidad.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFrecuenciaCantidad.Name = "txtFrecuenciaCantidad"
        Me.txtFrecuenciaCantidad.Size = New System.Drawing.Size(41, 22)
        Me.txtFrecuenciaCantidad.TabIndex = 5
        'cbFrecuenciaTipo
        Me.cbFrecuenciaTipo.DisplayMember = "Text"
        Me.cbFrecuenciaTipo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbFrecuenciaTipo.FormattingEnabled = True
        Me.cbFrecuenciaTipo.Items.AddRange(New Object() {"Minutos", "Horas", "Segundos"})
        Me.cbFrecuenciaTipo.ItemHeight = 14
        Me.cbFrecuenciaTipo.Location = New System.Drawing.Point(176, 102)
        Me.cbFrecuenciaTipo.Margin = New System.Windows.Forms.Padding(4)
        Me.cbFrecuenciaTipo.Name = "cbFrecuenciaTipo"
        Me.cbFrecuenciaTipo.Size = New System.Drawing.Size(96, 20)
        Me.cbFrecuenciaTipo.TabIndex = 6
        'iiMinutosDuplicado
        Me.iiMinutosDuplicado.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.iiMinutosDuplicado.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.iiMinutosDuplicado.Location = New System.Drawing.Point(227, 173)
        Me.iiMinutosDuplicado.Margin = New System.Windows.Forms.Padding(4)
        Me.iiMinutosDuplicado.Name = "iiMinutosDuplicado"
        Me.iiMinutosDuplicado.ShowUpDown = True
        Me.iiMinutosDuplicado.Size = New System.Drawing.Size(93, 22)
        Me.iiMinutosDuplicado.TabIndex = 15
        'txtInicio
        Me.txtInicio.Border.Class = "TextBoxBorder"
        Me.txtInicio.Location = New System.Drawing.Point(128, 52)
        Me.txtInicio.Margin = New System.Windows.Forms.Padding(4)
        Me.txtInicio.Name = "txtInicio"
        Me.txtInicio.Size = New System.Drawing.Size(72, 22)
        Me.txtInicio.TabIndex = 3
        'LabelX19
        Me.LabelX19.AutoSize = True
        Me.LabelX19.Location = New System.Drawing.Point(29, 179)
        Me.LabelX19.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX19.Name = "LabelX19"
        Me.LabelX19.Size = New System.Drawing.Size(166, 17)
        Me.LabelX19.TabIndex = 11
        Me.LabelX19.Text = "Minutos fichadas duplicadas"
        'optActualizarFechaHora
        Me.optActualizarFechaHora.Location = New System.Drawing.Point(29, 200)
        Me.optActualizarFechaHora.Margin = New System.Windows.Forms.Padding(4)
        Me.optActualizarFechaHora.Name = "optActualizarFechaHora"
        Me.optActualizarFechaHora.Size = New System.Drawing.Size(188, 27)
        Me.optActualizarFechaHora.TabIndex = 8
        Me.optActualizarFechaHora.Text = "Actualizar fecha y hora"
        Me.optActualizarFechaHora.Visible = False
        'optBorrarRegistracionees
        Me.optBorrarRegistracionees.Location = New System.Drawing.Point(28, 128)
        Me.optBorrarRegistracionees.Margin = New System.Windows.Forms.Padding(4)
        Me.optBorrarRegistracionees.Name = "optBorrarRegistracionees"
        Me.optBorrarRegistracionees.Size = New System.Drawing.Size(187, 22)
        Me.optBorrarRegistracionees.TabIndex = 7
        Me.optBorrarRegistracionees.Text = "Borrar registraciones"
        'LabelX3
        Me.LabelX3.AutoSize = True
        Me.LabelX3.Location = New System.Drawing.Point(28, 108)
        Me.LabelX3.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(67, 17)
        Me.LabelX3.TabIndex = 0
        Me.LabelX3.Text = "Frecuencia"
        'LabelX2
        Me.LabelX2.AutoSize = True
        Me.LabelX2.Location = New System.Drawing.Point(28, 58)
        Me.LabelX2.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(82, 17)
        Me.LabelX2.TabIndex = 7
        Me.LabelX2.Text = "Hora de inicio"
        'LabelX1
        Me.LabelX1.Location = New System.Drawing.Point(28, 81)
        Me.LabelX1.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(76, 18)
        Me.LabelX1.TabIndex = 6
        Me.LabelX1.Text = "Hora de fin"
        'txtFin
        Me.txtFin.Border.Class = "TextBoxBorder"
        Me.txtFin.Location = New System.Drawing.Point(128, 77)
        Me.txtFin.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFin.Name = "txtFin"
        Me.txtFin.Size = New System.Drawing.Size(72, 22)
        Me.txtFin.TabIndex = 4
        'optIniciarAutomatico
        Me.optIniciarAutomatico.Location = New System.Drawing.Point(28, 18)
        Me.optIniciarAutomatico.Margin = New System.Windows.Forms.Padding(4)
        Me.optIniciarAutomatico.Name = "optIniciarAutomatico"
        Me.optIniciarAutomatico.Size = New System.Drawing.Size(305, 28)
        Me.optIniciarAutomatico.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optIniciarAutomatico.TabIndex = 2
        Me.optIniciarAutomatico.Text = "Iniciar comunicacion automaticamente"
        'LabelX29
        Me.LabelX29.AutoSize = True
        Me.LabelX29.Location = New System.Drawing.Point(20, 199)
        Me.LabelX29.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX29.Name = "LabelX29"
        Me.LabelX29.Size = New System.Drawing.Size(96, 17)
        Me.LabelX29.TabIndex = 14
        Me.LabelX29.Text = "Agente estacion"
        'cbEstaciones
        Me.cbEstaciones.DisplayMember = "Text"
        Me.cbEstaciones.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbEstaciones.FormattingEnabled = True
        Me.cbEstaciones.ItemHeight = 14
        Me.cbEstaciones.Location = New System.Drawing.Point(231, 193)
        Me.cbEstaciones.Margin = New System.Windows.Forms.Padding(4)
        Me.cbEstaciones.Name = "cbEstaciones"
        Me.cbEstaciones.Size = New System.Drawing.Size(160, 20)
        Me.cbEstaciones.TabIndex = 1
        'panelSistemaCFG
        Me.panelSistemaCFG.BackColor = System.Drawing.SystemColors.Control
        Me.panelSistemaCFG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelSistemaCFG.Controls.Add(Me.chkLogTimerComunicacion)
        Me.panelSistemaCFG.Controls.Add(Me.chkCerrar)
        Me.panelSistemaCFG.Controls.Add(Me.ReflectionImage1)
        Me.panelSistemaCFG.Controls.Add(Me.grupoEmpresa)
        Me.panelSistemaCFG.Controls.Add(Me.grupoBDCronosXXI)
        Me.panelSistemaCFG.Controls.Add(Me.Label4)
        Me.panelSistemaCFG.Location = New System.Drawing.Point(287, 111)
        Me.panelSistemaCFG.Margin = New System.Windows.Forms.Padding(4)
        Me.panelSistemaCFG.Name = "panelSistemaCFG"
        Me.panelSistemaCFG.Size = New System.Drawing.Size(1018, 484)
        Me.panelSistemaCFG.TabIndex = 9
        Me.panelSistemaCFG.Visible = False
        'chkLogTimerComunicacion
        Me.chkLogTimerComunicacion.Location = New System.Drawing.Point(648, 357)
        Me.chkLogTimerComunicacion.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLogTimerComunicacion.Name = "chkLogTimerComunicacion"
        Me.chkLogTimerComunicacion.Size = New System.Drawing.Size(216, 22)
        Me.chkLogTimerComunicacion.TabIndex = 21
        Me.chkLogTimerComunicacion.Text = "Activar log tiimer comunicacion"
        'chkCerrar
        Me.chkCerrar.Location = New System.Drawing.Point(423, 359)
        Me.chkCerrar.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCerrar.Name = "chkCerrar"
        Me.chkCerrar.Size = New System.Drawing.Size(159, 20)
        Me.chkCerrar.TabIndex = 20
        Me.chkCerrar.Text = "Cerrar al terminar"
        'ReflectionImage1
        Me.ReflectionImage1.BackColor = System.Drawing.Color.Transparent
        Me.ReflectionImage1.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ReflectionImage1.Image = Global.My.Resources.Resources.configuracion1
        Me.ReflectionImage1.Location = New System.Drawing.Point(37, 71)
        Me.ReflectionImage1.Margin = New System.Windows.Forms.Padding(4)
        Me.ReflectionImage1.Name = "ReflectionImage1"
        Me.ReflectionImage1.Size = New System.Drawing.Size(116, 117)
        Me.ReflectionImage1.TabIndex = 13
        'grupoEmpresa
        Me.grupoEmpresa.Controls.Add(Me.LabelX6)
        Me.grupoEmpresa.Controls.Add(Me.txtCUIT)
        Me.grupoEmpresa.Controls.Add(Me.LabelX5)
        Me.grupoEmpresa.Controls.Add(Me.txtEmpresa)
        Me.grupoEmpresa.Location = New System.Drawing.Point(195, 381)
        Me.grupoEmpresa.Margin = New System.Windows.Forms.Padding(4)
        Me.grupoEmpresa.Name = "grupoEmpresa"
        Me.grupoEmpresa.Padding = New System.Windows.Forms.Padding(4)
        Me.grupoEmpresa.Size = New System.Drawing.Size(733, 83)
        Me.grupoEmpresa.TabIndex = 11
        Me.grupoEmpresa.TabStop = False
        Me.grupoEmpresa.Text = "Datos de la Empresa"
        'LabelX6
        Me.LabelX6.AutoSize = True
        Me.LabelX6.Location = New System.Drawing.Point(13, 54)
        Me.LabelX6.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(175, 17)
        Me.LabelX6.TabIndex = 4
        Me.LabelX6.Text = "CUIT (identificacion tributaria)"
        'txtCUIT
        Me.txtCUIT.Border.Class = "TextBoxBorder"
        Me.txtCUIT.Location = New System.Drawing.Point(228, 48)
        Me.txtCUIT.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCUIT.Name = "txtCUIT"
        Me.txtCUIT.Size = New System.Drawing.Size(441, 22)
        Me.txtCUIT.TabIndex = 5
        'LabelX5
        Me.LabelX5.AutoSize = True
        Me.LabelX5.Location = New System.Drawing.Point(9, 28)
        Me.LabelX5.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(86, 17)
        Me.LabelX5.TabIndex = 2
        Me.LabelX5.Text = "Denominacion"
        'txtEmpresa
        Me.txtEmpresa.Border.Class = "TextBoxBorder"
        Me.txtEmpresa.Location = New System.Drawing.Point(228, 21)
        Me.txtEmpresa.Margin = New System.Windows.Forms.Padding(4)
        Me.txtEmpresa.Name = "txtEmpresa"
        Me.txtEmpresa.Size = New System.Drawing.Size(441, 22)
        Me.txtEmpresa.TabIndex = 3
        'grupoBDCronosXXI
        Me.grupoBDCronosXXI.Controls.Add(Me.LabelX12)
        Me.grupoBDCronosXXI.Controls.Add(Me.txtPuertoCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.Label1)
        Me.grupoBDCronosXXI.Controls.Add(Me.cbMotorBD)
        Me.grupoBDCronosXXI.Controls.Add(Me.lblMotorBD)
        Me.grupoBDCronosXXI.Controls.Add(Me.LabelX29)
        Me.grupoBDCronosXXI.Controls.Add(Me.lblClaveCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.cbEstaciones)
        Me.grupoBDCronosXXI.Controls.Add(Me.txtClaveCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.lblUserCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.txtUserCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.lblBDCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.txtBDCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.lblServerCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.txtServerCC)
        Me.grupoBDCronosXXI.Controls.Add(Me.lblDirBaseDatos)
        Me.grupoBDCronosXXI.Controls.Add(Me.txtDirBaseDatos)
        Me.grupoBDCronosXXI.Controls.Add(Me.btnGrabarBD)
        Me.grupoBDCronosXXI.Controls.Add(Me.btnConectarBD)
        Me.grupoBDCronosXXI.Controls.Add(Me.btnBuscarBD)
        Me.grupoBDCronosXXI.Location = New System.Drawing.Point(195, 68)
        Me.grupoBDCronosXXI.Margin = New System.Windows.Forms.Padding(4)
        Me.grupoBDCronosXXI.Name = "grupoBDCronosXXI"
        Me.grupoBDCronosXXI.Padding = New System.Windows.Forms.Padding(4)
        Me.grupoBDCronosXXI.Size = New System.Drawing.Size(733, 279)
        Me.grupoBDCronosXXI.TabIndex = 10
        Me.grupoBDCronosXXI.TabStop = False
        Me.grupoBDCronosXXI.Text = "Conexion con la base de datos"
        'LabelX12
        Me.LabelX12.AutoSize = True
        Me.LabelX12.Location = New System.Drawing.Point(551, 29)
        Me.LabelX12.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX12.Name = "LabelX12"
        Me.LabelX12.Size = New System.Drawing.Size(41, 17)
        Me.LabelX12.TabIndex = 20
        Me.LabelX12.Text = "Puerto"
        'txtPuertoCC
        Me.txtPuertoCC.Border.Class = "TextBoxBorder"
        Me.txtPuertoCC.Location = New System.Drawing.Point(603, 28)
        Me.txtPuertoCC.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPuertoCC.Name = "txtPuertoCC"
        Me.txtPuertoCC.Size = New System.Drawing.Size(71, 22)
        Me.txtPuertoCC.TabIndex = 21
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DarkRed
        Me.Label1.Location = New System.Drawing.Point(17, 169)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(667, 17)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Atencion !!! debe conectar a la base de datos para poder elegir el agnete de comu" & _
    "nicacion"
        'cbMotorBD
        Me.cbMotorBD.DisplayMember = "Text"
        Me.cbMotorBD.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbMotorBD.FormattingEnabled = True
        Me.cbMotorBD.ItemHeight = 14
        Me.cbMotorBD.Location = New System.Drawing.Point(228, 135)
        Me.cbMotorBD.Margin = New System.Windows.Forms.Padding(4)
        Me.cbMotorBD.Name = "cbMotorBD"
        Me.cbMotorBD.Size = New System.Drawing.Size(276, 20)
        Me.cbMotorBD.TabIndex = 18
        'lblMotorBD
        Me.lblMotorBD.AutoSize = True
        Me.lblMotorBD.Location = New System.Drawing.Point(13, 140)
        Me.lblMotorBD.Margin = New System.Windows.Forms.Padding(4)
        Me.lblMotorBD.Name = "lblMotorBD"
        Me.lblMotorBD.Size = New System.Drawing.Size(168, 17)
        Me.lblMotorBD.TabIndex = 17
        Me.lblMotorBD.Text = "Tipo Servidor Base de Datos"
        'lblClaveCC
        Me.lblClaveCC.AutoSize = True
        Me.lblClaveCC.Location = New System.Drawing.Point(15, 113)
        Me.lblClaveCC.Margin = New System.Windows.Forms.Padding(4)
        Me.lblClaveCC.Name = "lblClaveCC"
        Me.lblClaveCC.Size = New System.Drawing.Size(108, 17)
        Me.lblClaveCC.TabIndex = 15
        Me.lblClaveCC.Text = "Clave servidor CC"
        'txtClaveCC
        Me.txtClaveCC.Border.Class = "TextBoxBorder"
        Me.txtClaveCC.Location = New System.Drawing.Point(228, 106)
        Me.txtClaveCC.Margin = New System.Windows.Forms.Padding(4)
        Me.txtClaveCC.Name = "txtClaveCC"
        Me.txtClaveCC.PasswordChar = Global.Microsoft.VisualBasic.ChrW(35)
        Me.txtClaveCC.Size = New System.Drawing.Size(277, 22)
        Me.txtClaveCC.TabIndex = 16
        'lblUserCC
        Me.lblUserCC.AutoSize = True
        Me.lblUserCC.Location = New System.Drawing.Point(15, 82)
        Me.lblUserCC.Margin = New System.Windows.Forms.Padding(4)
        Me.lblUserCC.Name = "lblUserCC"
        Me.lblUserCC.Size = New System.Drawing.Size(122, 17)
        Me.lblUserCC.TabIndex = 13
        Me.lblUserCC.Text = "Usuario Servidor CC"
        'txtUserCC
        Me.txtUserCC.Border.Class = "TextBoxBorder"
        Me.txtUserCC.Location = New System.Drawing.Point(228, 78)
        Me.txtUserCC.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUserCC.Name = "txtUserCC"
        Me.txtUserCC.Size = New System.Drawing.Size(277, 22)
        Me.txtUserCC.TabIndex = 14
        'lblBDCC
        Me.lblBDCC.AutoSize = True
        Me.lblBDCC.Location = New System.Drawing.Point(12, 53)
        Me.lblBDCC.Margin = New System.Windows.Forms.Padding(4)
        Me.lblBDCC.Name = "lblBDCC"
        Me.lblBDCC.Size = New System.Drawing.Size(176, 17)
        Me.lblBDCC.TabIndex = 11
        Me.lblBDCC.Text = "Base de datos Cronos Control"
        'txtBDCC
        Me.txtBDCC.Border.Class = "TextBoxBorder"
        Me.txtBDCC.Location = New System.Drawing.Point(228, 50)
        Me.txtBDCC.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBDCC.Name = "txtBDCC"
        Me.txtBDCC.Size = New System.Drawing.Size(277, 22)
        Me.txtBDCC.TabIndex = 12
        'lblServerCC
        Me.lblServerCC.AutoSize = True
        Me.lblServerCC.Location = New System.Drawing.Point(12, 28)
        Me.lblServerCC.Margin = New System.Windows.Forms.Padding(4)
        Me.lblServerCC.Name = "lblServerCC"
        Me.lblServerCC.Size = New System.Drawing.Size(142, 17)
        Me.lblServerCC.TabIndex = 9
        Me.lblServerCC.Text = "Servidor Cronos Control"
        'txtServerCC
        Me.txtServerCC.Border.Class = "TextBoxBorder"
        Me.txtServerCC.Location = New System.Drawing.Point(228, 23)
        Me.txtServerCC.Margin = New System.Windows.Forms.Padding(4)
        Me.txtServerCC.Name = "txtServerCC"
        Me.txtServerCC.Size = New System.Drawing.Size(277, 22)
        Me.txtServerCC.TabIndex = 10
        'lblDirBaseDatos
        Me.lblDirBaseDatos.AutoSize = True
        Me.lblDirBaseDatos.Location = New System.Drawing.Point(13, 28)
        Me.lblDirBaseDatos.Margin = New System.Windows.Forms.Padding(4)
        Me.lblDirBaseDatos.Name = "lblDirBaseDatos"
        Me.lblDirBaseDatos.Size = New System.Drawing.Size(175, 17)
        Me.lblDirBaseDatos.TabIndex = 0
        Me.lblDirBaseDatos.Text = "Directorio de la base de datos"
        'txtDirBaseDatos
        Me.txtDirBaseDatos.Border.Class = "TextBoxBorder"
        Me.txtDirBaseDatos.Location = New System.Drawing.Point(12, 49)
        Me.txtDirBaseDatos.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDirBaseDatos.Name = "txtDirBaseDatos"
        Me.txtDirBaseDatos.Size = New System.Drawing.Size(604, 22)
        Me.txtDirBaseDatos.TabIndex = 1
        Me.txtDirBaseDatos.Visible = False
        'btnGrabarBD
        Me.btnGrabarBD.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnGrabarBD.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnGrabarBD.Image = Global.My.Resources.Resources.grabar4
        Me.btnGrabarBD.ImageFixedSize = New System.Drawing.Size(30, 30)
        Me.btnGrabarBD.Location = New System.Drawing.Point(381, 223)
        Me.btnGrabarBD.Margin = New System.Windows.Forms.Padding(4)
        Me.btnGrabarBD.Name = "btnGrabarBD"
        Me.btnGrabarBD.Size = New System.Drawing.Size(123, 43)
        Me.btnGrabarBD.TabIndex = 8
        Me.btnGrabarBD.Text = "&Grabar"
        'btnConectarBD
        Me.btnConectarBD.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnConectarBD.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnConectarBD.Image = Global.My.Resources.Resources.DBconnection
        Me.btnConectarBD.ImageFixedSize = New System.Drawing.Size(30, 30)
        Me.btnConectarBD.Location = New System.Drawing.Point(228, 223)
        Me.btnConectarBD.Margin = New System.Windows.Forms.Padding(4)
        Me.btnConectarBD.Name = "btnConectarBD"
        Me.btnConectarBD.Size = New System.Drawing.Size(121, 43)
        Me.btnConectarBD.TabIndex = 2
        Me.btnConectarBD.Text = "&Conectar"
        'btnBuscarBD
        Me.btnBuscarBD.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnBuscarBD.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnBuscarBD.Image = Global.My.Resources.Resources.buscar3
        Me.btnBuscarBD.ImageFixedSize = New System.Drawing.Size(20, 20)
        Me.btnBuscarBD.Location = New System.Drawing.Point(624, 52)
        Me.btnBuscarBD.Margin = New System.Windows.Forms.Padding(4)
        Me.btnBuscarBD.Name = "btnBuscarBD"
        Me.btnBuscarBD.Size = New System.Drawing.Size(35, 23)
        Me.btnBuscarBD.TabIndex = 3
        Me.btnBuscarBD.Visible = False
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label4.Location = New System.Drawing.Point(47, 33)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(383, 20)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "CONFIGURACION GENERAL DEL SISTEMA"
        'Panel5
        Me.Panel5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel5.Controls.Add(Me.regSBXPC)
        Me.Panel5.Controls.Add(Me.lblComFin)
        Me.Panel5.Controls.Add(Me.lblComComienzo)
        Me.Panel5.Controls.Add(Me.lblComInfo)
        Me.Panel5.Controls.Add(Me.lblComEstado)
        Me.Panel5.Controls.Add(Me.lblInfo)
        Me.Panel5.Controls.Add(Me.lblIncrozk)
        Me.Panel5.Controls.Add(Me.lblStart)
        Me.Panel5.Controls.Add(Me.lblEnd)
        Me.Panel5.Controls.Add(Me.lblProcesando)
        Me.Panel5.Controls.Add(Me.pbProcesando)
        Me.Panel5.Controls.Add(Me.lblUsuario)
        Me.Panel5.Controls.Add(Me.ToolStrip1)
        Me.Panel5.Location = New System.Drawing.Point(287, 603)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1096, 142)
        Me.Panel5.TabIndex = 5
        'regSBXPC
        Me.regSBXPC.Enabled = True
        Me.regSBXPC.Location = New System.Drawing.Point(72, 74)
        Me.regSBXPC.Name = "regSBXPC"
        Me.regSBXPC.OcxState = CType(resources.GetObject("regSBXPC.OcxState"), System.Windows.Forms.AxHost.State)
        Me.regSBXPC.Size = New System.Drawing.Size(100, 50)
        Me.regSBXPC.TabIndex = 17
        Me.regSBXPC.Visible = False
        'lblComFin
        Me.lblComFin.AutoSize = True
        Me.lblComFin.Location = New System.Drawing.Point(235, 98)
        Me.lblComFin.Margin = New System.Windows.Forms.Padding(4)
        Me.lblComFin.Name = "lblComFin"
        Me.lblComFin.Size = New System.Drawing.Size(0, 0)
        Me.lblComFin.TabIndex = 16
        Me.lblComFin.Visible = False
        'lblComComienzo
        Me.lblComComienzo.AutoSize = True
        Me.lblComComienzo.Location = New System.Drawing.Point(233, 80)
        Me.lblComComienzo.Margin = New System.Windows.Forms.Padding(4)
        Me.lblComComienzo.Name = "lblComComienzo"
        Me.lblComComienzo.Size = New System.Drawing.Size(0, 0)
        Me.lblComComienzo.TabIndex = 15
        Me.lblComComienzo.Visible = False
        'lblComInfo
        Me.lblComInfo.AutoSize = True
        Me.lblComInfo.Location = New System.Drawing.Point(235, 62)
        Me.lblComInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.lblComInfo.Name = "lblComInfo"
        Me.lblComInfo.Size = New System.Drawing.Size(0, 0)
        Me.lblComInfo.TabIndex = 14
        Me.lblComInfo.Visible = False
        'lblComEstado
        Me.lblComEstado.AutoSize = True
        Me.lblComEstado.Location = New System.Drawing.Point(233, 41)
        Me.lblComEstado.Margin = New System.Windows.Forms.Padding(4)
        Me.lblComEstado.Name = "lblComEstado"
        Me.lblComEstado.Size = New System.Drawing.Size(0, 0)
        Me.lblComEstado.TabIndex = 13
        Me.lblComEstado.Visible = False
        'lblInfo
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(535, 62)
        Me.lblInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(0, 0)
        Me.lblInfo.TabIndex = 12
        'lblIncrozk
        Me.lblIncrozk.AutoSize = True
        Me.lblIncrozk.Location = New System.Drawing.Point(16, 92)
        Me.lblIncrozk.Margin = New System.Windows.Forms.Padding(4)
        Me.lblIncrozk.Name = "lblIncrozk"
        Me.lblIncrozk.Size = New System.Drawing.Size(0, 0)
        Me.lblIncrozk.TabIndex = 11
        'lblStart
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(533, 85)
        Me.lblStart.Margin = New System.Windows.Forms.Padding(4)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(0, 0)
        Me.lblStart.TabIndex = 10
        Me.lblStart.Visible = False
        'lblEnd
        Me.lblEnd.AutoSize = True
        Me.lblEnd.Location = New System.Drawing.Point(535, 108)
        Me.lblEnd.Margin = New System.Windows.Forms.Padding(4)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(0, 0)
        Me.lblEnd.TabIndex = 9
        Me.lblEnd.Visible = False
        'lblProcesando
        Me.lblProcesando.AutoSize = True
        Me.lblProcesando.Location = New System.Drawing.Point(535, 39)
        Me.lblProcesando.Margin = New System.Windows.Forms.Padding(4)
        Me.lblProcesando.Name = "lblProcesando"
        Me.lblProcesando.Size = New System.Drawing.Size(0, 0)
        Me.lblProcesando.TabIndex = 7
        'pbProcesando
        Me.pbProcesando.Image = Global.My.Resources.Resources.engranajes
        Me.pbProcesando.Location = New System.Drawing.Point(921, 62)
        Me.pbProcesando.Margin = New System.Windows.Forms.Padding(4)
        Me.pbProcesando.Name = "pbProcesando"
        Me.pbProcesando.Size = New System.Drawing.Size(84, 66)
        Me.pbProcesando.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbProcesando.TabIndex = 6
        Me.pbProcesando.TabStop = False
        Me.pbProcesando.Visible = False
        'lblUsuario
        Me.lblUsuario.AutoSize = True
        Me.lblUsuario.Location = New System.Drawing.Point(16, 39)
        Me.lblUsuario.Margin = New System.Windows.Forms.Padding(4)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(47, 17)
        Me.lblUsuario.TabIndex = 4
        Me.lblUsuario.Text = "Usuario"
        'ToolStrip1
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripLabel2, Me.ToolStripSeparator3, Me.ToolStripLabel4, Me.ToolStripSeparator1, Me.lblTituloEstadoProceso, Me.ToolStripSeparator2, Me.ToolStripLabel5, Me.lblSalir})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1096, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        'ToolStripLabel1
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(130, 22)
        Me.ToolStripLabel1.Text = "Usuario Logueado"
        'ToolStripLabel2
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(69, 22)
        Me.ToolStripLabel2.Text = "               "
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        'ToolStripLabel4
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(283, 22)
        Me.ToolStripLabel4.Text = "Estado de la comunicacion                        "
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        'lblTituloEstadoProceso
        Me.lblTituloEstadoProceso.Name = "lblTituloEstadoProceso"
        Me.lblTituloEstadoProceso.Size = New System.Drawing.Size(169, 22)
        Me.lblTituloEstadoProceso.Text = "Estado procesos             "
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        'ToolStripLabel5
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New System.Drawing.Size(293, 22)
        Me.ToolStripLabel5.Text = "                                                                       "
        'lblSalir
        Me.lblSalir.IsLink = True
        Me.lblSalir.Name = "lblSalir"
        Me.lblSalir.Size = New System.Drawing.Size(38, 22)
        Me.lblSalir.Text = "Salir"
        'explorerBar1
        Me.explorerBar1.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.explorerBar1.BackColor = System.Drawing.SystemColors.Control
        Me.explorerBar1.BackStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ExplorerBarBackground2
        Me.explorerBar1.BackStyle.BackColorGradientAngle = 90
        Me.explorerBar1.BackStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ExplorerBarBackground
        Me.explorerBar1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.explorerBar1.GroupImages = Nothing
        Me.explorerBar1.Groups.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ebgSIS, Me.ebgCOM})
        Me.explorerBar1.Images = Nothing
        Me.explorerBar1.Location = New System.Drawing.Point(1, 111)
        Me.explorerBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.explorerBar1.Name = "explorerBar1"
        Me.explorerBar1.Size = New System.Drawing.Size(277, 634)
        Me.explorerBar1.StockStyle = DevComponents.DotNetBar.eExplorerBarStockStyle.BlueSpecial
        Me.explorerBar1.TabIndex = 6
        Me.explorerBar1.Text = "ExplorerBar1"
        'ebgSIS
        Me.ebgSIS.BackStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.ebgSIS.BackStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ebgSIS.BackStyle.BorderBottomWidth = 1
        Me.ebgSIS.BackStyle.BorderColor = System.Drawing.Color.White
        Me.ebgSIS.BackStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ebgSIS.BackStyle.BorderLeftWidth = 1
        Me.ebgSIS.BackStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ebgSIS.BackStyle.BorderRightWidth = 1
        Me.ebgSIS.Cursor = System.Windows.Forms.Cursors.Default
        Me.ebgSIS.ExpandBackColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.ebgSIS.ExpandBorderColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ebgSIS.Expanded = True
        Me.ebgSIS.ExpandForeColor = System.Drawing.Color.White
        Me.ebgSIS.ExpandHotBackColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.ebgSIS.ExpandHotBorderColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ebgSIS.ExpandHotForeColor = System.Drawing.Color.White
        Me.ebgSIS.Name = "ebgSIS"
        Me.ebgSIS.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnSistemaCfg, Me.btnSistemaUsuarios, Me.btnAuditoria, Me.btnMantenimiento, Me.btnLogout, Me.btnSalir})
        Me.ebgSIS.Text = "Sistema"
        Me.ebgSIS.TitleHotStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ebgSIS.TitleHotStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(182, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.ebgSIS.TitleHotStyle.CornerDiameter = 3
        Me.ebgSIS.TitleHotStyle.CornerTypeTopLeft = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgSIS.TitleHotStyle.CornerTypeTopRight = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgSIS.TitleHotStyle.TextColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.ebgSIS.TitleStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ebgSIS.TitleStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(182, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.ebgSIS.TitleStyle.CornerDiameter = 3
        Me.ebgSIS.TitleStyle.CornerTypeTopLeft = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgSIS.TitleStyle.CornerTypeTopRight = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgSIS.TitleStyle.TextColor = System.Drawing.Color.White
        Me.ebgSIS.XPSpecialGroup = True
        'btnSistemaCfg
        Me.btnSistemaCfg.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSistemaCfg.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSistemaCfg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.btnSistemaCfg.HotFontUnderline = True
        Me.btnSistemaCfg.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(126, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.btnSistemaCfg.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnSistemaCfg.ImageSmall = Global.My.Resources.Resources.configuracion1
        Me.btnSistemaCfg.Name = "btnSistemaCfg"
        Me.btnSistemaCfg.Text = "Configuracion general"
        'btnSistemaUsuarios
        Me.btnSistemaUsuarios.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSistemaUsuarios.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSistemaUsuarios.Enabled = False
        Me.btnSistemaUsuarios.ForeColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.btnSistemaUsuarios.HotFontUnderline = True
        Me.btnSistemaUsuarios.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(126, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.btnSistemaUsuarios.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnSistemaUsuarios.Name = "btnSistemaUsuarios"
        Me.btnSistemaUsuarios.Text = "Administrar usuarios"
        Me.btnSistemaUsuarios.Visible = False
        'btnAuditoria
        Me.btnAuditoria.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnAuditoria.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAuditoria.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAuditoria.HotFontUnderline = True
        Me.btnAuditoria.HotForeColor = System.Drawing.SystemColors.ControlDark
        Me.btnAuditoria.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnAuditoria.Name = "btnAuditoria"
        Me.btnAuditoria.Text = "Auditoria"
        Me.btnAuditoria.Visible = False
        'btnMantenimiento
        Me.btnMantenimiento.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMantenimiento.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMantenimiento.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMantenimiento.HotFontUnderline = True
        Me.btnMantenimiento.HotForeColor = System.Drawing.SystemColors.ControlDark
        Me.btnMantenimiento.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnMantenimiento.Name = "btnMantenimiento"
        Me.btnMantenimiento.Text = "Mantenimiento"
        Me.btnMantenimiento.Visible = False
        'btnLogout
        Me.btnLogout.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnLogout.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLogout.ForeColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.btnLogout.HotFontUnderline = True
        Me.btnLogout.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(126, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.btnLogout.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Text = "Cerrar sesion (logout)"
        'btnSalir
        Me.btnSalir.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSalir.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSalir.ForeColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.btnSalir.HotFontUnderline = True
        Me.btnSalir.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(126, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.btnSalir.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Text = "Salir de la aplicacion"
        'ebgCOM
        Me.ebgCOM.BackStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.ebgCOM.BackStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ebgCOM.BackStyle.BorderBottomWidth = 1
        Me.ebgCOM.BackStyle.BorderColor = System.Drawing.Color.White
        Me.ebgCOM.BackStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ebgCOM.BackStyle.BorderLeftWidth = 1
        Me.ebgCOM.BackStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ebgCOM.BackStyle.BorderRightWidth = 1
        Me.ebgCOM.Cursor = System.Windows.Forms.Cursors.Default
        Me.ebgCOM.ExpandBackColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.ebgCOM.ExpandBorderColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ebgCOM.Expanded = True
        Me.ebgCOM.ExpandForeColor = System.Drawing.Color.White
        Me.ebgCOM.ExpandHotBackColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(151, Byte), Integer))
        Me.ebgCOM.ExpandHotBorderColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ebgCOM.ExpandHotForeColor = System.Drawing.Color.White
        Me.ebgCOM.Name = "ebgCOM"
        Me.ebgCOM.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnComunicacionCfg, Me.btnComunicacionRelojes, Me.btnRegistros, Me.btnDownload, Me.btnUpload, Me.btnMonitor})
        Me.ebgCOM.Text = "Comunicacion"
        Me.ebgCOM.TitleHotStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ebgCOM.TitleHotStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(182, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.ebgCOM.TitleHotStyle.CornerDiameter = 3
        Me.ebgCOM.TitleHotStyle.CornerTypeTopLeft = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgCOM.TitleHotStyle.CornerTypeTopRight = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgCOM.TitleHotStyle.TextColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.ebgCOM.TitleStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.ebgCOM.TitleStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(182, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.ebgCOM.TitleStyle.CornerDiameter = 3
        Me.ebgCOM.TitleStyle.CornerTypeTopLeft = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgCOM.TitleStyle.CornerTypeTopRight = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ebgCOM.TitleStyle.TextColor = System.Drawing.Color.White
        Me.ebgCOM.XPSpecialGroup = True
        'btnComunicacionCfg
        Me.btnComunicacionCfg.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnComunicacionCfg.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnComunicacionCfg.Enabled = False
        Me.btnComunicacionCfg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.btnComunicacionCfg.HotFontUnderline = True
        Me.btnComunicacionCfg.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(126, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.btnComunicacionCfg.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnComunicacionCfg.Name = "btnComunicacionCfg"
        Me.btnComunicacionCfg.Text = "Parametros"
        'btnComunicacionRelojes
        Me.btnComunicacionRelojes.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnComunicacionRelojes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnComunicacionRelojes.Enabled = False
        Me.btnComunicacionRelojes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.btnComunicacionRelojes.HotFontUnderline = True
        Me.btnComunicacionRelojes.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(126, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.btnComunicacionRelojes.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnComunicacionRelojes.Name = "btnComunicacionRelojes"
        Me.btnComunicacionRelojes.Text = "Administrar registradores"
        'btnRegistros
        Me.btnRegistros.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRegistros.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRegistros.Enabled = False
        Me.btnRegistros.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRegistros.HotFontUnderline = True
        Me.btnRegistros.HotForeColor = System.Drawing.SystemColors.ControlDark
        Me.btnRegistros.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnRegistros.Name = "btnRegistros"
        Me.btnRegistros.Text = "Registraciones"
        Me.btnRegistros.Visible = False
        'btnDownload
        Me.btnDownload.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnDownload.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDownload.Enabled = False
        Me.btnDownload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDownload.HotFontUnderline = True
        Me.btnDownload.HotForeColor = System.Drawing.SystemColors.ControlDark
        Me.btnDownload.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.PersonalizedMenus = DevComponents.DotNetBar.ePersonalizedMenus.DisplayOnClick
        Me.btnDownload.Text = "Descargar huellas e info de usuarios desde los registradores"
        'btnUpload
        Me.btnUpload.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnUpload.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUpload.Enabled = False
        Me.btnUpload.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnUpload.HotFontUnderline = True
        Me.btnUpload.HotForeColor = System.Drawing.SystemColors.ControlDark
        Me.btnUpload.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnUpload.Name = "btnUpload"
        Me.btnUpload.Text = "Subir huellas e info de personas a los registradores"
        'btnMonitor
        Me.btnMonitor.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnMonitor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMonitor.Enabled = False
        Me.btnMonitor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMonitor.HotFontUnderline = True
        Me.btnMonitor.HotForeColor = System.Drawing.SystemColors.ControlDark
        Me.btnMonitor.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Color
        Me.btnMonitor.Name = "btnMonitor"
        Me.btnMonitor.Text = "Ver la actividad de la comunicacion"
        'panelLogin
        Me.panelLogin.BackColor = System.Drawing.SystemColors.Control
        Me.panelLogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelLogin.Controls.Add(Me.ReflectionImage2)
        Me.panelLogin.Controls.Add(Me.btnLogin)
        Me.panelLogin.Controls.Add(Me.txtClave)
        Me.panelLogin.Controls.Add(Me.txtUsuario)
        Me.panelLogin.Controls.Add(Me.LabelX10)
        Me.panelLogin.Controls.Add(Me.LabelX9)
        Me.panelLogin.Controls.Add(Me.LabelX8)
        Me.panelLogin.Location = New System.Drawing.Point(287, 110)
        Me.panelLogin.Margin = New System.Windows.Forms.Padding(4)
        Me.panelLogin.Name = "panelLogin"
        Me.panelLogin.Size = New System.Drawing.Size(405, 484)
        Me.panelLogin.TabIndex = 11
        'ReflectionImage2
        Me.ReflectionImage2.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ReflectionImage2.Image = Global.My.Resources.Resources.seguridad1
        Me.ReflectionImage2.Location = New System.Drawing.Point(161, 68)
        Me.ReflectionImage2.Margin = New System.Windows.Forms.Padding(4)
        Me.ReflectionImage2.Name = "ReflectionImage2"
        Me.ReflectionImage2.Size = New System.Drawing.Size(92, 148)
        Me.ReflectionImage2.TabIndex = 7
        'btnLogin
        Me.btnLogin.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnLogin.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnLogin.Image = Global.My.Resources.Resources.user11
        Me.btnLogin.ImageFixedSize = New System.Drawing.Size(30, 30)
        Me.btnLogin.Location = New System.Drawing.Point(163, 306)
        Me.btnLogin.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(128, 49)
        Me.btnLogin.TabIndex = 5
        Me.btnLogin.Text = "&Ingresar"
        'txtClave
        Me.txtClave.Border.Class = "TextBoxBorder"
        Me.txtClave.Location = New System.Drawing.Point(163, 258)
        Me.txtClave.Margin = New System.Windows.Forms.Padding(4)
        Me.txtClave.Name = "txtClave"
        Me.txtClave.PasswordChar = Global.Microsoft.VisualBasic.ChrW(63)
        Me.txtClave.Size = New System.Drawing.Size(139, 22)
        Me.txtClave.TabIndex = 4
        'txtUsuario
        Me.txtUsuario.Location = New System.Drawing.Point(161, 223)
        Me.txtUsuario.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUsuario.Name = "txtUsuario"
        Me.txtUsuario.Size = New System.Drawing.Size(140, 15)
        Me.txtUsuario.TabIndex = 3
        'LabelX10
        Me.LabelX10.AutoSize = True
        Me.LabelX10.Location = New System.Drawing.Point(112, 266)
        Me.LabelX10.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX10.Name = "LabelX10"
        Me.LabelX10.Size = New System.Drawing.Size(36, 17)
        Me.LabelX10.TabIndex = 2
        Me.LabelX10.Text = "Clave"
        'LabelX9
        Me.LabelX9.AutoSize = True
        Me.LabelX9.Location = New System.Drawing.Point(100, 229)
        Me.LabelX9.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX9.Name = "LabelX9"
        Me.LabelX9.Size = New System.Drawing.Size(47, 17)
        Me.LabelX9.TabIndex = 1
        Me.LabelX9.Text = "Usuario"
        'LabelX8
        Me.LabelX8.AutoSize = True
        Me.LabelX8.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX8.ForeColor = System.Drawing.Color.MidnightBlue
        Me.LabelX8.Location = New System.Drawing.Point(69, 33)
        Me.LabelX8.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(187, 21)
        Me.LabelX8.TabIndex = 0
        Me.LabelX8.Text = "INGRESO AL SISTEMA"
        'OpenFileDialog1
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        'TimerComunicacion
        Me.TimerComunicacion.Interval = 10000
        'panelMonitoreo
        Me.panelMonitoreo.Controls.Add(Me.lblComProximaEjecucion)
        Me.panelMonitoreo.Controls.Add(Me.lblFrecuencia)
        Me.panelMonitoreo.Controls.Add(Me.lblFin)
        Me.panelMonitoreo.Controls.Add(Me.lblInicio)
        Me.panelMonitoreo.Controls.Add(Me.lblMonitorComunicacion)
        Me.panelMonitoreo.Controls.Add(Me.ToolStrip2)
        Me.panelMonitoreo.Controls.Add(Me.lvComunicacion)
        Me.panelMonitoreo.Location = New System.Drawing.Point(287, 108)
        Me.panelMonitoreo.Margin = New System.Windows.Forms.Padding(4)
        Me.panelMonitoreo.Name = "panelMonitoreo"
        Me.panelMonitoreo.Size = New System.Drawing.Size(1088, 486)
        Me.panelMonitoreo.TabIndex = 17
        Me.panelMonitoreo.Visible = False
        'lblComProximaEjecucion
        Me.lblComProximaEjecucion.AutoSize = True
        Me.lblComProximaEjecucion.Location = New System.Drawing.Point(781, 55)
        Me.lblComProximaEjecucion.Margin = New System.Windows.Forms.Padding(4)
        Me.lblComProximaEjecucion.Name = "lblComProximaEjecucion"
        Me.lblComProximaEjecucion.Size = New System.Drawing.Size(114, 17)
        Me.lblComProximaEjecucion.TabIndex = 16
        Me.lblComProximaEjecucion.Text = "Proxima Ejecucion:"
        'lblFrecuencia
        Me.lblFrecuencia.AutoSize = True
        Me.lblFrecuencia.Location = New System.Drawing.Point(781, 39)
        Me.lblFrecuencia.Margin = New System.Windows.Forms.Padding(4)
        Me.lblFrecuencia.Name = "lblFrecuencia"
        Me.lblFrecuencia.Size = New System.Drawing.Size(78, 17)
        Me.lblFrecuencia.TabIndex = 15
        Me.lblFrecuencia.Text = "Frecuencia: "
        'lblFin
        Me.lblFin.AutoSize = True
        Me.lblFin.Location = New System.Drawing.Point(781, 22)
        Me.lblFin.Margin = New System.Windows.Forms.Padding(4)
        Me.lblFin.Name = "lblFin"
        Me.lblFin.Size = New System.Drawing.Size(24, 17)
        Me.lblFin.TabIndex = 14
        Me.lblFin.Text = "Fin:"
        'lblInicio
        Me.lblInicio.AutoSize = True
        Me.lblInicio.Location = New System.Drawing.Point(781, 5)
        Me.lblInicio.Margin = New System.Windows.Forms.Padding(4)
        Me.lblInicio.Name = "lblInicio"
        Me.lblInicio.Size = New System.Drawing.Size(37, 17)
        Me.lblInicio.TabIndex = 13
        Me.lblInicio.Text = "Inicio:"
        'lblMonitorComunicacion
        Me.lblMonitorComunicacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonitorComunicacion.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblMonitorComunicacion.Location = New System.Drawing.Point(16, 11)
        Me.lblMonitorComunicacion.Margin = New System.Windows.Forms.Padding(4)
        Me.lblMonitorComunicacion.Name = "lblMonitorComunicacion"
        Me.lblMonitorComunicacion.Size = New System.Drawing.Size(339, 44)
        Me.lblMonitorComunicacion.TabIndex = 2
        Me.lblMonitorComunicacion.Text = "Monitor de comunicacion"
        'ToolStrip2
        Me.ToolStrip2.AutoSize = False
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnIniciar, Me.btnDetener, Me.btnCerrar})
        Me.ToolStrip2.Location = New System.Drawing.Point(359, 4)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(404, 63)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
        'btnIniciar
        Me.btnIniciar.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnIniciar.Image = Global.My.Resources.Resources.iniciar1
        Me.btnIniciar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnIniciar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnIniciar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnIniciar.Name = "btnIniciar"
        Me.btnIniciar.Size = New System.Drawing.Size(97, 60)
        Me.btnIniciar.Text = "Iniciar"
        'btnDetener
        Me.btnDetener.Image = Global.My.Resources.Resources.Detener
        Me.btnDetener.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnDetener.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDetener.Name = "btnDetener"
        Me.btnDetener.Size = New System.Drawing.Size(110, 60)
        Me.btnDetener.Text = "Detener"
        'btnCerrar
        Me.btnCerrar.Image = Global.My.Resources.Resources.Salis4
        Me.btnCerrar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnCerrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCerrar.Name = "btnCerrar"
        Me.btnCerrar.Size = New System.Drawing.Size(95, 60)
        Me.btnCerrar.Text = "Cerrar"
        'lvComunicacion
        Me.lvComunicacion.Border.Class = "ListViewBorder"
        Me.lvComunicacion.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cFecha, Me.cReloj, Me.cOperacion, Me.cDetalle})
        Me.lvComunicacion.ForeColor = System.Drawing.Color.MediumBlue
        Me.lvComunicacion.FullRowSelect = True
        Me.lvComunicacion.Location = New System.Drawing.Point(16, 74)
        Me.lvComunicacion.Margin = New System.Windows.Forms.Padding(4)
        Me.lvComunicacion.Name = "lvComunicacion"
        Me.lvComunicacion.Size = New System.Drawing.Size(1047, 402)
        Me.lvComunicacion.TabIndex = 0
        Me.lvComunicacion.UseCompatibleStateImageBehavior = False
        Me.lvComunicacion.View = System.Windows.Forms.View.Details
        'cFecha
        Me.cFecha.Text = "Fecha"
        Me.cFecha.Width = 136
        'cReloj
        Me.cReloj.Text = "Equipo"
        Me.cReloj.Width = 144
        'cOperacion
        Me.cOperacion.Text = "Operacion"
        Me.cOperacion.Width = 133
        'cDetalle
        Me.cDetalle.Text = "Detalle"
        Me.cDetalle.Width = 351
        'EventLog1
        Me.EventLog1.SynchronizingObject = Me
        'timerProteccion
        Me.timerProteccion.Enabled = True
        Me.timerProteccion.Interval = 2000
        'Panel1
        Me.Panel1.BackgroundImage = Global.My.Resources.Resources.j0426626_6
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Controls.Add(Me.lbldemo)
        Me.Panel1.Controls.Add(Me.lblVersion)
        Me.Panel1.Location = New System.Drawing.Point(1, 2)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1381, 101)
        Me.Panel1.TabIndex = 0
        'PictureBox1
        Me.PictureBox1.Image = Global.My.Resources.Resources.alteVel_orig1
        Me.PictureBox1.Location = New System.Drawing.Point(576, 47)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(249, 31)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        'lbldemo
        Me.lbldemo.AutoSize = True
        Me.lbldemo.BackColor = System.Drawing.Color.Transparent
        Me.lbldemo.Font = New System.Drawing.Font("Book Antiqua", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldemo.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lbldemo.Location = New System.Drawing.Point(32, 12)
        Me.lbldemo.Margin = New System.Windows.Forms.Padding(4)
        Me.lbldemo.Name = "lbldemo"
        Me.lbldemo.Size = New System.Drawing.Size(252, 74)
        Me.lbldemo.TabIndex = 7
        Me.lbldemo.Text = "PRUEBA"
        Me.lbldemo.Visible = False
        'lblVersion
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblVersion.Location = New System.Drawing.Point(599, 53)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(4)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(0, 0)
        Me.lblVersion.TabIndex = 2
        'TimerComandos
        Me.TimerComandos.Interval = 1000
        'frmPrincipal
        Me.AcceptButton = Me.btnLogin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1391, 751)
        Me.Controls.Add(Me.explorerBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.panelComunicacionCFG)
        Me.Controls.Add(Me.panelLogin)
        Me.Controls.Add(Me.panelSistemaCFG)
        Me.Controls.Add(Me.panelMonitoreo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "frmPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ASIS XXI - Sistema de Tiempo y Asistencia  ( CRONOS SAIC ) "
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.panelComunicacionCFG.ResumeLayout(False)
        Me.panelComunicacionCFG.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpOtrasOopciones.ResumeLayout(False)
        Me.grpOtrasOopciones.PerformLayout()
        Me.grpCfgComunicacion.ResumeLayout(False)
        Me.grpCfgComunicacion.PerformLayout()
        CType(Me.iiDifRelojPC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.iiMinutosDuplicado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelSistemaCFG.ResumeLayout(False)
        Me.panelSistemaCFG.PerformLayout()
        Me.grupoEmpresa.ResumeLayout(False)
        Me.grupoEmpresa.PerformLayout()
        Me.grupoBDCronosXXI.ResumeLayout(False)
        Me.grupoBDCronosXXI.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.regSBXPC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbProcesando, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.explorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelLogin.ResumeLayout(False)
        Me.panelLogin.PerformLayout()
        Me.panelMonitoreo.ResumeLayout(False)
        Me.panelMonitoreo.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
