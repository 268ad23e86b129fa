Namespace AlteVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formNovedadPersonas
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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.lblTodas = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblNinguna = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.lvSeleccionPersonas = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ExpandablePanel1 = New DevComponents.DotNetBar.ExpandablePanel()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.txtNombre = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.txtApellido = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.cbAgrupacion3 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.cbAgrupacion2 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.lblAgrupacion3 = New DevComponents.DotNetBar.LabelX()
        Me.lblAgrupacion2 = New DevComponents.DotNetBar.LabelX()
        Me.lblAgrupacion1 = New DevComponents.DotNetBar.LabelX()
        Me.cbAgrupacion1 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ExpandablePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ToolStrip1)
        Me.Panel2.Controls.Add(Me.lvSeleccionPersonas)
        Me.Panel2.Location = New System.Drawing.Point(206, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(248, 351)
        Me.Panel2.TabIndex = 1
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblTodas, Me.ToolStripSeparator1, Me.lblNinguna, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.ToolStripButton2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(248, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'lblTodas
        '
        Me.lblTodas.IsLink = True
        Me.lblTodas.Name = "lblTodas"
        Me.lblTodas.Size = New System.Drawing.Size(39, 22)
        Me.lblTodas.Text = "Todas"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'lblNinguna
        '
        Me.lblNinguna.IsLink = True
        Me.lblNinguna.Name = "lblNinguna"
        Me.lblNinguna.Size = New System.Drawing.Size(53, 22)
        Me.lblNinguna.Text = "Ninguna"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'lvSeleccionPersonas
        '
        Me.lvSeleccionPersonas.Border.Class = "ListViewBorder"
        Me.lvSeleccionPersonas.CheckBoxes = True
        Me.lvSeleccionPersonas.FullRowSelect = True
        Me.lvSeleccionPersonas.Location = New System.Drawing.Point(0, 28)
        Me.lvSeleccionPersonas.Name = "lvSeleccionPersonas"
        Me.lvSeleccionPersonas.Size = New System.Drawing.Size(248, 323)
        Me.lvSeleccionPersonas.TabIndex = 0
        Me.lvSeleccionPersonas.UseCompatibleStateImageBehavior = False
        Me.lvSeleccionPersonas.View = System.Windows.Forms.View.Details
        '
        'ExpandablePanel1
        '
        Me.ExpandablePanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandablePanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ExpandablePanel1.Controls.Add(Me.LabelX3)
        Me.ExpandablePanel1.Controls.Add(Me.txtNombre)
        Me.ExpandablePanel1.Controls.Add(Me.LabelX2)
        Me.ExpandablePanel1.Controls.Add(Me.txtApellido)
        Me.ExpandablePanel1.Controls.Add(Me.LabelX1)
        Me.ExpandablePanel1.Controls.Add(Me.cbAgrupacion3)
        Me.ExpandablePanel1.Controls.Add(Me.cbAgrupacion2)
        Me.ExpandablePanel1.Controls.Add(Me.lblAgrupacion3)
        Me.ExpandablePanel1.Controls.Add(Me.lblAgrupacion2)
        Me.ExpandablePanel1.Controls.Add(Me.lblAgrupacion1)
        Me.ExpandablePanel1.Controls.Add(Me.cbAgrupacion1)
        Me.ExpandablePanel1.Location = New System.Drawing.Point(8, 3)
        Me.ExpandablePanel1.Name = "ExpandablePanel1"
        Me.ExpandablePanel1.Size = New System.Drawing.Size(186, 351)
        Me.ExpandablePanel1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandablePanel1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandablePanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ExpandablePanel1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandablePanel1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandablePanel1.Style.GradientAngle = 90
        Me.ExpandablePanel1.TabIndex = 2
        Me.ExpandablePanel1.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandablePanel1.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandablePanel1.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandablePanel1.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandablePanel1.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ExpandablePanel1.TitleStyle.GradientAngle = 90
        Me.ExpandablePanel1.TitleText = "Selecciones los filtros"
        '
        'LabelX3
        '
        Me.LabelX3.AutoSize = True
        Me.LabelX3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LabelX3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX3.ForeColor = System.Drawing.Color.Blue
        Me.LabelX3.Location = New System.Drawing.Point(67, 258)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(33, 16)
        Me.LabelX3.TabIndex = 11
        Me.LabelX3.Text = "Filtrar"
        '
        'txtNombre
        '
        Me.txtNombre.Border.Class = "TextBoxBorder"
        Me.txtNombre.Location = New System.Drawing.Point(12, 232)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(150, 20)
        Me.txtNombre.TabIndex = 10
        '
        'LabelX2
        '
        Me.LabelX2.AutoSize = True
        Me.LabelX2.Location = New System.Drawing.Point(12, 215)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(42, 15)
        Me.LabelX2.TabIndex = 9
        Me.LabelX2.Text = "Nombre"
        '
        'txtApellido
        '
        Me.txtApellido.Border.Class = "TextBoxBorder"
        Me.txtApellido.Location = New System.Drawing.Point(12, 188)
        Me.txtApellido.Name = "txtApellido"
        Me.txtApellido.Size = New System.Drawing.Size(150, 20)
        Me.txtApellido.TabIndex = 8
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        Me.LabelX1.Location = New System.Drawing.Point(12, 170)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(42, 15)
        Me.LabelX1.TabIndex = 7
        Me.LabelX1.Text = "Apellido"
        '
        'cbAgrupacion3
        '
        Me.cbAgrupacion3.DisplayMember = "Text"
        Me.cbAgrupacion3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbAgrupacion3.FormattingEnabled = True
        Me.cbAgrupacion3.ItemHeight = 14
        Me.cbAgrupacion3.Location = New System.Drawing.Point(12, 142)
        Me.cbAgrupacion3.Name = "cbAgrupacion3"
        Me.cbAgrupacion3.Size = New System.Drawing.Size(150, 20)
        Me.cbAgrupacion3.TabIndex = 6
        '
        'cbAgrupacion2
        '
        Me.cbAgrupacion2.DisplayMember = "Text"
        Me.cbAgrupacion2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbAgrupacion2.FormattingEnabled = True
        Me.cbAgrupacion2.ItemHeight = 14
        Me.cbAgrupacion2.Location = New System.Drawing.Point(12, 97)
        Me.cbAgrupacion2.Name = "cbAgrupacion2"
        Me.cbAgrupacion2.Size = New System.Drawing.Size(150, 20)
        Me.cbAgrupacion2.TabIndex = 5
        '
        'lblAgrupacion3
        '
        Me.lblAgrupacion3.AutoSize = True
        Me.lblAgrupacion3.Location = New System.Drawing.Point(12, 125)
        Me.lblAgrupacion3.Name = "lblAgrupacion3"
        Me.lblAgrupacion3.Size = New System.Drawing.Size(43, 15)
        Me.lblAgrupacion3.TabIndex = 4
        Me.lblAgrupacion3.Text = "LabelX1"
        '
        'lblAgrupacion2
        '
        Me.lblAgrupacion2.AutoSize = True
        Me.lblAgrupacion2.Location = New System.Drawing.Point(12, 80)
        Me.lblAgrupacion2.Name = "lblAgrupacion2"
        Me.lblAgrupacion2.Size = New System.Drawing.Size(43, 15)
        Me.lblAgrupacion2.TabIndex = 3
        Me.lblAgrupacion2.Text = "LabelX1"
        '
        'lblAgrupacion1
        '
        Me.lblAgrupacion1.AutoSize = True
        Me.lblAgrupacion1.Location = New System.Drawing.Point(12, 37)
        Me.lblAgrupacion1.Name = "lblAgrupacion1"
        Me.lblAgrupacion1.Size = New System.Drawing.Size(43, 15)
        Me.lblAgrupacion1.TabIndex = 2
        Me.lblAgrupacion1.Text = "LabelX1"
        '
        'cbAgrupacion1
        '
        Me.cbAgrupacion1.DisplayMember = "Text"
        Me.cbAgrupacion1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cbAgrupacion1.FormattingEnabled = True
        Me.cbAgrupacion1.ItemHeight = 14
        Me.cbAgrupacion1.Location = New System.Drawing.Point(12, 54)
        Me.cbAgrupacion1.Name = "cbAgrupacion1"
        Me.cbAgrupacion1.Size = New System.Drawing.Size(150, 20)
        Me.cbAgrupacion1.TabIndex = 1
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripButton1.Image = My.Resources.Resources.nuevo2
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(69, 22)
        Me.ToolStripButton1.Text = "Agregar"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.ToolStripButton2.Image = My.Resources.Resources.salir11
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripButton2.Text = "Salir"
        '
        'formNovedadPersonas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 361)
        Me.Controls.Add(Me.ExpandablePanel1)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "formNovedadPersonas"
        Me.Text = "Seleccione las peronas de la novedad"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ExpandablePanel1.ResumeLayout(False)
        Me.ExpandablePanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lvSeleccionPersonas As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ExpandablePanel1 As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cbAgrupacion3 As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents cbAgrupacion2 As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents lblAgrupacion3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblAgrupacion2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblAgrupacion1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cbAgrupacion1 As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtNombre As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtApellido As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblTodas As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblNinguna As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
End Class
End Namespace
