' Runs the input form for a "registrador" and keeps the shared oRegistrador object informed of
' user edits. Toolbar buttons, tool strip menu items and context-menu items all route to the same
' few procedures for new, save, cancel and delete, so each action behaves the same whichever
' control starts it. Every input's change event sets oRegistrador.Cambio, and the key box also
' sets CambioClave. The communication-type combo decides which connection fields are editable:
' serial port and speed for "Serie", IP and TCP port for "Ethernet".
Imports System.Data.SqlClient
Namespace AlteVel
Partial Public Class frmRegistradores
    Inherits System.Windows.Forms.Form

#Region "Metodos"
    '==========================================
    ' Procedimiento o Función:  pLimpiarControles
    '==========================================
    Private Sub pLimpiarControles()
        ' Text boxes are emptied and most combos get the placeholder "Elija", but cbVelocidad is
        ' emptied instead; because these assignments raise the TextChanged handlers below whenever
        ' a value actually changes, clearing the form can itself set oRegistrador.Cambio.
        txtID.Text = ""
        txtDescripcion.Text = ""
        txtNumero.Text = ""
        cbModelo.Text = "Elija"
        cbTipoComunicacion.Text = "Elija"
        txtIP.Text = ""
        txtTCP.Text = ""
        cbSerie.Text = "Elija"
        cbVelocidad.Text = ""
        txtClave.Text = ""
    End Sub

#End Region
#Region "Eventos"
    Private Sub btnSalir_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub btnNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNuevo.Click
        pNuevoRegistrador()
    End Sub
    Private Sub btnGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGrabar.Click

        ' Disabling the panel keeps its controls from being edited or clicked again while the save
        ' runs; it is turned back on only once pGrabarRegistrador returns normally.
        Panel1.Enabled = False
        pGrabarRegistrador()
        Panel1.Enabled = True

    End Sub
    Private Sub btnCancelar_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        pCancelarRegistradores()

    End Sub
    Private Sub btnSalir_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub
    Private Sub tsmBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmBorrar.Click
        pBorrarRegistrador()
    End Sub

    Private Sub tsmGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmGrabar.Click
        ' Unlike the save button, the tool strip and context-menu save paths call
        ' pGrabarRegistrador directly without disabling Panel1.
        pGrabarRegistrador()
    End Sub

    Private Sub tsmCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCancelar.Click
        pCancelarRegistradores()
    End Sub

    Private Sub SalirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem.Click
        Me.Close()
    End Sub
    Private Sub ToolStrip3_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip3.ItemClicked

    End Sub
    Private Sub cmBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmBorrar.Click
        pBorrarRegistrador()
    End Sub

    Private Sub cmGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmGrabar.Click
        pGrabarRegistrador()
    End Sub
    Private Sub cmCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCancelar.Click
        pCancelarRegistradores()
    End Sub

    Private Sub SalirToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem1.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Resets the controls' enabled state through the two helpers in this order, then records
    ''' Cancelar as the current operation on oRegistrador.
    ''' </summary>
    Private Sub pCancelarRegistradores()
        pInhabilitarControles()
        pHabilitarControles()
        oRegistrador.Operacion = Operacion.Cancelar
    End Sub


    Private Sub cbTipoComunicacion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipoComunicacion.SelectedIndexChanged
        ' Any selection change counts as an edit, even one that leaves the field enable states
        ' alone.
        oRegistrador.Cambio = True

        ' Matching is on the exact displayed text; any other value, such as the placeholder
        ' "Elija", leaves every connection field as it was.
        If cbTipoComunicacion.Text = "Serie" Then
            txtIP.Enabled = False
            txtTCP.Enabled = False
            cbSerie.Enabled = True
            cbVelocidad.Enabled = True
        ElseIf cbTipoComunicacion.Text = "Ethernet" Then
            cbSerie.Enabled = False
            cbVelocidad.Enabled = False
            txtIP.Enabled = True
            txtTCP.Enabled = True
        End If
    End Sub

    Private Sub txtDescripcion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescripcion.TextChanged
        oRegistrador.Cambio = True
    End Sub

    Private Sub txtNumero_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumero.TextChanged
        oRegistrador.Cambio = True
    End Sub

    Private Sub cbModelo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbModelo.SelectedIndexChanged
        oRegistrador.Cambio = True
    End Sub

    Private Sub txtTCP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTCP.TextChanged
        oRegistrador.Cambio = True
    End Sub

    Private Sub cbSerie_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSerie.SelectedIndexChanged
        oRegistrador.Cambio = True
    End Sub

    Private Sub cbVelocidad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVelocidad.SelectedIndexChanged
        oRegistrador.Cambio = True
    End Sub

    Private Sub txtClave_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClave.TextChanged
        oRegistrador.Cambio = True
        ' Only the key field sets CambioClave as well, so a changed key can be told apart from
        ' other edits.
        oRegistrador.CambioClave = True

    End Sub

    Private Sub txtArchivo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArchivo.TextChanged
        oRegistrador.Cambio = True
    End Sub
    Private Sub chkActivo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkActivo.CheckedChanged
        oRegistrador.Cambio = True
    End Sub

    Private Sub btnConexion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConexion.Click
        ' Lets the user test the connection with the values currently entered, without saving them
        ' first.
        pProbarConexion()
    End Sub

#End Region
End Class
End Namespace
