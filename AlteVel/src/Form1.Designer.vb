Namespace AlteVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
		Me.oSBXPC = New AxSBXPCLib.AxSBXPC()
		Me.oFPClock = New AxFP_CLOCKLib.AxFP_CLOCK()
		Me.Button1 = New System.Windows.Forms.Button()
		CType(Me.oSBXPC, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.oFPClock, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'oSBXPC
		'
		Me.oSBXPC.Enabled = True
		Me.oSBXPC.Location = New System.Drawing.Point(340, 326)
		Me.oSBXPC.Name = "oSBXPC"
		Me.oSBXPC.OcxState = CType(resources.GetObject("oSBXPC.OcxState"), System.Windows.Forms.AxHost.State)
		Me.oSBXPC.Size = New System.Drawing.Size(100, 50)
		Me.oSBXPC.TabIndex = 0
		'
		'oFPClock
		'
		Me.oFPClock.Enabled = True
		Me.oFPClock.Location = New System.Drawing.Point(340, 260)
		Me.oFPClock.Name = "oFPClock"
		Me.oFPClock.OcxState = CType(resources.GetObject("oFPClock.OcxState"), System.Windows.Forms.AxHost.State)
		Me.oFPClock.Size = New System.Drawing.Size(100, 50)
		Me.oFPClock.TabIndex = 1
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(174, 87)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(214, 41)
		Me.Button1.TabIndex = 2
		Me.Button1.Text = "Button1"
		Me.Button1.UseVisualStyleBackColor = True
		'
		'Form1
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(674, 399)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.oFPClock)
		Me.Controls.Add(Me.oSBXPC)
		Me.Name = "Form1"
		Me.Text = "Form1"
		CType(Me.oSBXPC, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.oFPClock, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents oSBXPC As AxSBXPCLib.AxSBXPC
	Friend WithEvents oFPClock As AxFP_CLOCKLib.AxFP_CLOCK
	Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
End Namespace
