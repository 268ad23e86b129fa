Namespace AlteVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormURU
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormURU))
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.btnEnrolar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSalir = New System.Windows.Forms.ToolStripButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cbDedosDisponibles = New System.Windows.Forms.ComboBox()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.lblDedosEnrolados = New DevComponents.DotNetBar.LabelX()
        Me.rbAlgoritmo10 = New System.Windows.Forms.RadioButton()
        Me.rbAlgoritmo9 = New System.Windows.Forms.RadioButton()
        Me.lblHuellas = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.lblStatus = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblImage = New System.Windows.Forms.Label()
        Me.lblTemplate1 = New DevComponents.DotNetBar.LabelX()
        Me.lblTemplate = New DevComponents.DotNetBar.LabelX()
        Me.lblidFichada = New DevComponents.DotNetBar.LabelX()
        Me.lblPersona = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.uru = New AxZKFPEngXControl.AxZKFPEngX()
        Me.ToolStrip4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.uru, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip4
        '
        Me.ToolStrip4.AutoSize = False
        Me.ToolStrip4.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ToolStrip4.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip4.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnEnrolar, Me.ToolStripSeparator1, Me.ToolStripButton3, Me.ToolStripSeparator2, Me.btnSalir})
        Me.ToolStrip4.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip4.Location = New System.Drawing.Point(428, 33)
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.Size = New System.Drawing.Size(128, 352)
        Me.ToolStrip4.TabIndex = 0
        Me.ToolStrip4.Text = "ToolStrip4"
        '
        'btnEnrolar
        '
        Me.btnEnrolar.Image = My.Resources.Resources.huella1
        Me.btnEnrolar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnEnrolar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEnrolar.Name = "btnEnrolar"
        Me.btnEnrolar.Size = New System.Drawing.Size(126, 77)
        Me.btnEnrolar.Text = "Enrolar"
        Me.btnEnrolar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnEnrolar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(126, 6)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = My.Resources.Resources.candado3
        Me.ToolStripButton3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(126, 80)
        Me.ToolStripButton3.Text = "Licencia"
        Me.ToolStripButton3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButton3.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(126, 6)
        '
        'btnSalir
        '
        Me.btnSalir.Image = My.Resources.Resources.salir11
        Me.btnSalir.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(126, 69)
        Me.btnSalir.Text = "Salir"
        Me.btnSalir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.uru)
        Me.Panel2.Controls.Add(Me.ToolStrip4)
        Me.Panel2.Controls.Add(Me.cbDedosDisponibles)
        Me.Panel2.Controls.Add(Me.LabelX1)
        Me.Panel2.Controls.Add(Me.lblDedosEnrolados)
        Me.Panel2.Controls.Add(Me.rbAlgoritmo10)
        Me.Panel2.Controls.Add(Me.rbAlgoritmo9)
        Me.Panel2.Controls.Add(Me.lblHuellas)
        Me.Panel2.Controls.Add(Me.LabelX4)
        Me.Panel2.Controls.Add(Me.lblStatus)
        Me.Panel2.Controls.Add(Me.lblImage)
        Me.Panel2.Controls.Add(Me.lblTemplate1)
        Me.Panel2.Controls.Add(Me.lblTemplate)
        Me.Panel2.Controls.Add(Me.lblidFichada)
        Me.Panel2.Controls.Add(Me.lblPersona)
        Me.Panel2.Controls.Add(Me.LabelX3)
        Me.Panel2.Controls.Add(Me.LabelX2)
        Me.Panel2.Controls.Add(Me.ToolStrip2)
        Me.Panel2.Location = New System.Drawing.Point(3, 5)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(561, 395)
        Me.Panel2.TabIndex = 6
        '
        'cbDedosDisponibles
        '
        Me.cbDedosDisponibles.FormattingEnabled = True
        Me.cbDedosDisponibles.Location = New System.Drawing.Point(215, 159)
        Me.cbDedosDisponibles.Name = "cbDedosDisponibles"
        Me.cbDedosDisponibles.Size = New System.Drawing.Size(145, 24)
        Me.cbDedosDisponibles.TabIndex = 23
        '
        'LabelX1
        '
        Me.LabelX1.Location = New System.Drawing.Point(105, 159)
        Me.LabelX1.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(89, 25)
        Me.LabelX1.TabIndex = 22
        Me.LabelX1.Text = "Elija un dedo"
        '
        'lblDedosEnrolados
        '
        Me.lblDedosEnrolados.ForeColor = System.Drawing.Color.Maroon
        Me.lblDedosEnrolados.Location = New System.Drawing.Point(36, 112)
        Me.lblDedosEnrolados.Margin = New System.Windows.Forms.Padding(4)
        Me.lblDedosEnrolados.Name = "lblDedosEnrolados"
        Me.lblDedosEnrolados.Size = New System.Drawing.Size(376, 44)
        Me.lblDedosEnrolados.TabIndex = 21
        Me.lblDedosEnrolados.Text = "dedos enrolados"
        Me.lblDedosEnrolados.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.lblDedosEnrolados.WordWrap = True
        '
        'rbAlgoritmo10
        '
        Me.rbAlgoritmo10.AutoSize = True
        Me.rbAlgoritmo10.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbAlgoritmo10.ForeColor = System.Drawing.Color.MidnightBlue
        Me.rbAlgoritmo10.Location = New System.Drawing.Point(260, 90)
        Me.rbAlgoritmo10.Margin = New System.Windows.Forms.Padding(4)
        Me.rbAlgoritmo10.Name = "rbAlgoritmo10"
        Me.rbAlgoritmo10.Size = New System.Drawing.Size(108, 21)
        Me.rbAlgoritmo10.TabIndex = 20
        Me.rbAlgoritmo10.TabStop = True
        Me.rbAlgoritmo10.Text = "Algoritmo 10"
        Me.rbAlgoritmo10.UseVisualStyleBackColor = True
        '
        'rbAlgoritmo9
        '
        Me.rbAlgoritmo9.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbAlgoritmo9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.rbAlgoritmo9.Location = New System.Drawing.Point(260, 60)
        Me.rbAlgoritmo9.Margin = New System.Windows.Forms.Padding(4)
        Me.rbAlgoritmo9.Name = "rbAlgoritmo9"
        Me.rbAlgoritmo9.Size = New System.Drawing.Size(108, 28)
        Me.rbAlgoritmo9.TabIndex = 19
        Me.rbAlgoritmo9.TabStop = True
        Me.rbAlgoritmo9.Text = "Algoritmo 9"
        Me.rbAlgoritmo9.UseVisualStyleBackColor = True
        '
        'lblHuellas
        '
        Me.lblHuellas.AutoSize = True
        Me.lblHuellas.ForeColor = System.Drawing.Color.Maroon
        Me.lblHuellas.Location = New System.Drawing.Point(144, 92)
        Me.lblHuellas.Margin = New System.Windows.Forms.Padding(4)
        Me.lblHuellas.Name = "lblHuellas"
        Me.lblHuellas.Size = New System.Drawing.Size(87, 17)
        Me.lblHuellas.TabIndex = 18
        Me.lblHuellas.Text = "lblCantHuellas"
        '
        'LabelX4
        '
        Me.LabelX4.AutoSize = True
        Me.LabelX4.Location = New System.Drawing.Point(36, 92)
        Me.LabelX4.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(78, 17)
        Me.LabelX4.TabIndex = 17
        Me.LabelX4.Text = "Cant. huellas"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.PaleGoldenrod
        '
        '
        '
        Me.lblStatus.Border.Class = "TextBoxBorder"
        Me.lblStatus.Enabled = False
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(30, 191)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(4)
        Me.lblStatus.Multiline = True
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(164, 191)
        Me.lblStatus.TabIndex = 16
        '
        'lblImage
        '
        Me.lblImage.BackColor = System.Drawing.Color.White
        Me.lblImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImage.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblImage.Location = New System.Drawing.Point(212, 191)
        Me.lblImage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImage.Name = "lblImage"
        Me.lblImage.Size = New System.Drawing.Size(168, 191)
        Me.lblImage.TabIndex = 15
        '
        'lblTemplate1
        '
        Me.lblTemplate1.Location = New System.Drawing.Point(535, 58)
        Me.lblTemplate1.Margin = New System.Windows.Forms.Padding(4)
        Me.lblTemplate1.Name = "lblTemplate1"
        Me.lblTemplate1.Size = New System.Drawing.Size(72, 25)
        Me.lblTemplate1.TabIndex = 14
        Me.lblTemplate1.Text = "LabelX1"
        Me.lblTemplate1.Visible = False
        '
        'lblTemplate
        '
        Me.lblTemplate.Location = New System.Drawing.Point(535, 33)
        Me.lblTemplate.Margin = New System.Windows.Forms.Padding(4)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(72, 25)
        Me.lblTemplate.TabIndex = 13
        Me.lblTemplate.Text = "LabelX1"
        Me.lblTemplate.Visible = False
        '
        'lblidFichada
        '
        Me.lblidFichada.AutoSize = True
        Me.lblidFichada.ForeColor = System.Drawing.Color.Maroon
        Me.lblidFichada.Location = New System.Drawing.Point(144, 66)
        Me.lblidFichada.Margin = New System.Windows.Forms.Padding(4)
        Me.lblidFichada.Name = "lblidFichada"
        Me.lblidFichada.Size = New System.Drawing.Size(64, 17)
        Me.lblidFichada.TabIndex = 10
        Me.lblidFichada.Text = "lblPersona"
        '
        'lblPersona
        '
        Me.lblPersona.AutoSize = True
        Me.lblPersona.ForeColor = System.Drawing.Color.Maroon
        Me.lblPersona.Location = New System.Drawing.Point(144, 38)
        Me.lblPersona.Margin = New System.Windows.Forms.Padding(4)
        Me.lblPersona.Name = "lblPersona"
        Me.lblPersona.Size = New System.Drawing.Size(64, 17)
        Me.lblPersona.TabIndex = 9
        Me.lblPersona.Text = "lblPersona"
        '
        'LabelX3
        '
        Me.LabelX3.AutoSize = True
        Me.LabelX3.Location = New System.Drawing.Point(53, 66)
        Me.LabelX3.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(63, 17)
        Me.LabelX3.TabIndex = 8
        Me.LabelX3.Text = "Id Fichada"
        '
        'LabelX2
        '
        Me.LabelX2.AutoSize = True
        Me.LabelX2.Location = New System.Drawing.Point(68, 41)
        Me.LabelX2.Margin = New System.Windows.Forms.Padding(4)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(51, 17)
        Me.LabelX2.TabIndex = 6
        Me.LabelX2.Text = "Persona"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(561, 25)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(251, 22)
        Me.ToolStripLabel2.Text = "Enrolamiento desde dispositivo URU"
        '
        'uru
        '
        Me.uru.Enabled = True
        Me.uru.Location = New System.Drawing.Point(9, 143)
        Me.uru.Name = "uru"
        Me.uru.OcxState = CType(resources.GetObject("uru.OcxState"), System.Windows.Forms.AxHost.State)
        Me.uru.Size = New System.Drawing.Size(48, 23)
        Me.uru.TabIndex = 24
        '
        'FormURU
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 407)
        Me.Controls.Add(Me.Panel2)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormURU"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        CType(Me.uru, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnEnrolar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblidFichada As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblPersona As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblTemplate1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblTemplate As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblImage As System.Windows.Forms.Label
    Friend WithEvents lblStatus As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents lblHuellas As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents rbAlgoritmo9 As System.Windows.Forms.RadioButton
    Friend WithEvents rbAlgoritmo10 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblDedosEnrolados As DevComponents.DotNetBar.LabelX
    Friend WithEvents cbDedosDisponibles As System.Windows.Forms.ComboBox
    Friend WithEvents uru As AxZKFPEngXControl.AxZKFPEngX
End Class
End Namespace
