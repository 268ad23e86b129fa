Namespace AlteVel
Partial Class formPersonas
    Inherits System.Windows.Forms.Form

    Friend WithEvents panelBusquedaPesona As System.Windows.Forms.Panel
    Friend WithEvents panelListaPersonas As System.Windows.Forms.Panel
    Friend WithEvents panelEdicion As System.Windows.Forms.Panel
    Friend WithEvents lvPersonas As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents MenuSeleccionar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MarcarTodasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarcarNingunaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAcciones As System.Windows.Forms.MenuStrip
    Friend WithEvents AccionesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmNueva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmBorrar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmEditar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents cbAgrupacion As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtIDEnroll As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtNombreCorto As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtNombre As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtApellido As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtLegajo As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtIDPersona As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents txtTarjeta As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents NuevaPersonaToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmNueva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmBorrar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmEditar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFechaAlta As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmCancelar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnNuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGrabar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBorrar As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmGrabar As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
