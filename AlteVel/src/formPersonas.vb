Option Strict On
Namespace AlteVel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class formPersonas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The WithEvents control fields below have no initializer, so they stay Nothing until
    ''' assigned; this call must come before any code that touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form is always disposed, even if disposing the
        ' components container throws.
        Try
            ' When disposing is False, the call comes from the finalizer, where other managed
            ' objects must not be touched. The container is Nothing when no designer component
            ' needed one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs on both the normal and the finalizer path, so the window handle and the child
            ' controls are released either way.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This field initializer runs when the form is constructed, before the constructor body and so
    ''' before InitializeComponent. The object exists even if designer setup later fails. It is
    ''' declared without WithEvents, so a Handles clause cannot attach to its events; any handler
    ''' would need AddHandler.
    ''' </summary>
    Private upFPClock As New FP_CLOCKLib.FP_CLOCK

    ''' <summary>
    ''' Dim at class level makes this Private to the form. It starts at 0 until code assigns it, so
    ''' a read before the list is filled yields 0, not an error.
    ''' </summary>
    Dim iTotalPersonas As Integer
End Class
End Namespace
