' Lets the user close this result window from its toolbar button.
Namespace AlteVel
Public Class formResultado

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Me.Close()
    End Sub

End Class
End Namespace
