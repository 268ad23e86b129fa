' Event handlers for the form: one calls pInhabilitarControles and then closes the form, and
' another passes the tsmNuevo menu click to pNuevoRegistrador.
Namespace AlteVel
Partial Public Class frmRegistradores
    Inherits System.Windows.Forms.Form

    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Called before Close, so it runs while the form is still open.
        pInhabilitarControles()
        Me.Close()
    End Sub

    Private Sub NuevoRegistradorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmNuevo.Click
        pNuevoRegistrador()
    End Sub
End Class
End Namespace
