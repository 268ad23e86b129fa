' Routes clicks from the form's buttons, toolbar menu items and context menu items to shared
' routines, passing the lvRegistradores list view so each routine works on that list. Several
' entry points reach the same routine: pBorrarAdministradores, pActualizarFechaHora and
' pProbarConexion each have a toolbar menu handler and a context-menu handler. The
' panelLimpiarDatos panel collects three checkbox choices before fBorrarDatosReloj runs.
Imports FP_CLOCKLib
Imports DevComponents.DotNetBar

Namespace AlteVel
Partial Public Class frmRegistradores
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Panel1 is disabled for the duration of the call so its controls cannot start another
    ''' operation before this one returns; the other two buttons use the same pattern.
    ''' </summary>
    Private Sub btnAdministradores_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdministradores.Click
        Panel1.Enabled = False
        pBorrarAdministradores(lvRegistradores)
        Panel1.Enabled = True
    End Sub

    Private Sub btnFechaHora_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFechaHora.Click
        Panel1.Enabled = False
        pActualizarFechaHora(lvRegistradores)
        Panel1.Enabled = True
    End Sub

    ''' <summary>
    ''' The menu handlers call the same routines without disabling Panel1.
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmFechaHora.Click

        pActualizarFechaHora(lvRegistradores)
    End Sub

    Private Sub tsmConexion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmConexion.Click
        pProbarConexion()
    End Sub

    Private Sub tsmAdministradores_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmAdministradores.Click
        pBorrarAdministradores(lvRegistradores)
    End Sub

    Private Sub tsmFechaHora_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmFechaHora.Click
        pActualizarFechaHora(lvRegistradores)
    End Sub

    Private Sub cmAdministradores_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmAdministradores.Click
        pBorrarAdministradores(lvRegistradores)
    End Sub

    Private Sub cmProbarConexion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmProbarConexion.Click
        pProbarConexion()
    End Sub

    Private Sub Label11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkEsLector_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEsLector.CheckedChanged
        ' Any change to the checkbox, whether by the user or by code, marks oRegistrador as
        ' changed; nothing here clears the flag.
        oRegistrador.Cambio = True
    End Sub

    Private Sub btnReiniciar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReiniciar.Click
        Panel1.Enabled = False
        pReiniciarRelojes(lvRegistradores)
        Panel1.Enabled = True
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        ' The three checkbox states are passed in this order, and the panel is hidden only after
        ' the call returns.
        fBorrarDatosReloj(chkUserInfo.Checked, chkHuellas.Checked, chkFichadas.Checked, lvRegistradores)
        panelLimpiarDatos.Visible = False
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Hides the panel without clearing anything.
        panelLimpiarDatos.Visible = False
    End Sub

End Class
End Namespace
