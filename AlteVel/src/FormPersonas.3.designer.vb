Namespace AlteVel
Partial Class formPersonas
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmGrabar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCancelar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnImportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents dtiFechaAlta As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents dtiFechaBaja As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents panelRelojes As System.Windows.Forms.Panel
    Friend WithEvents lvRegistradores As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents clmID As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmDES As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnHuellas As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSubirHuellas As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkInfoUsuario As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkHuella As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkTarjetas As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents lblInfo As DevComponents.DotNetBar.LabelX
    Friend WithEvents pgProgreso As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents lblLog As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblNinguno As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblTodos As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnBorrarHuellas As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lblHuellas As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblEnrolar As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblLimpiarHuellas As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbTipoEnroll As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnActualizarVencimientos As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbGrupo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel7 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtBuscarApellido As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents btnBuscar As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblTodas As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblNinguna As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkRostro As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents lblPersonas As DevComponents.DotNetBar.LabelX
    Friend WithEvents chkBWviejos As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblRostro As System.Windows.Forms.Label
    Friend WithEvents pbCamara As PictureBox
    Friend WithEvents upSBXPC As AxSBXPCLib.AxSBXPC
End Class
End Namespace
