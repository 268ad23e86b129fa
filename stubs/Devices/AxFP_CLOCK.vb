' Stands in for AxFP_CLOCKLib.AxFP_CLOCK, the ActiveX control of the FP clocks that Form1's
' designer places on the form. Nothing calls it: a plain Control that holds its OcxState.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AxFP_CLOCKLib

    Public Class AxFP_CLOCK
        Inherits Control
        Implements ISupportInitialize

        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
