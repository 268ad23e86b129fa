' Declares the control fields and disposal logic of the frmRegistradores form, which holds
' toolstrip buttons, menu items, DotNetBar check boxes and combo boxes, a panel with check boxes
' and a button, and an AxSBXPC ActiveX control. The constructor calls InitializeComponent, so the
' control fields stay Nothing until that call assigns them. abmFPClock is the exception, because
' its own field initializer creates it.
Namespace AlteVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRegistradores
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers such as abmFPClock's run before this body, so the FP_CLOCK object already
    ''' exists when InitializeComponent runs. Any code that touches the WithEvents controls must
    ''' come after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if releasing the
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, so the managed container
            ' is left alone. A container that is Nothing is also skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets the partial class attach handlers with Handles clauses.
    ''' Assigning a new instance to one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblArchivo As System.Windows.Forms.Label
    Friend WithEvents txtArchivo As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmGrabar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCancelar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The cm-prefixed items use the same action names as the tsm-prefixed items (Grabar, Cancelar,
    ''' FechaHora, Administradores), so a change to one action's wiring may be needed in both sets.
    ''' </summary>
    Friend WithEvents cmGrabar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCancelar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkActivo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cbEstacion As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnConexion As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAdministradores As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFechaHora As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmFechaHora As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmAdministradores As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmFechaHora As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAdministradores As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmConexion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmProbarConexion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbEstado As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tscbModelos As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents chkActualizarFechaHora As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkEsLector As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents btnReiniciar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents panelLimpiarDatos As System.Windows.Forms.Panel
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents chkFichadas As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkHuellas As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkUserInfo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents ToolStrip4 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkEsEnrolador As DevComponents.DotNetBar.Controls.CheckBoxX
    ''' <summary>
    ''' The Ax prefix marks a Windows Forms wrapper around an ActiveX control, so it is placed and
    ''' handled on the form like an ordinary control.
    ''' </summary>
    Friend WithEvents abmSBXPC As AxSBXPCLib.AxSBXPC

    ''' <summary>
    ''' Unlike the other fields, this one is Public and not WithEvents, and its own New initializer
    ''' creates it. Its events therefore cannot be bound with Handles, and one FP_CLOCK instance
    ''' exists for each form instance.
    ''' </summary>
    Public abmFPClock As New FP_CLOCKLib.FP_CLOCK

End Class
End Namespace
