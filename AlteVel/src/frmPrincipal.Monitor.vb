Namespace AlteVel
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one line to the communication monitor (lvComunicacion: fecha, reloj, operacion,
    ''' detalle). tipo is an alert level: altOK (0) keeps the list colour, altERR (1) shows the
    ''' line in red and altADV (2) in dark orange. The newest line is kept in view.
    ''' </summary>
    Public Sub pAgregarItmMonitoreo(ByVal fecha As Date, ByVal reloj As String, ByVal operacion As String, ByVal detalle As String, Optional ByVal tipo As Integer = altOK)
        Dim lvi As New ListViewItem

        lvi.Text = Format(fecha, "dd/MM/yyyy HH:mm:ss")
        lvi.SubItems.Add(If(reloj, ""))
        lvi.SubItems.Add(If(operacion, ""))
        lvi.SubItems.Add(If(detalle, ""))
        If tipo = altERR Then
            lvi.ForeColor = Color.Red
        ElseIf tipo = altADV Then
            lvi.ForeColor = Color.DarkOrange
        End If

        lvComunicacion.Items.Add(lvi)
        lvi.EnsureVisible()
        lvComunicacion.Refresh()
    End Sub

    ''' <summary>
    ''' Enables the menu items of a logged-in user: communication parameters, clocks, download,
    ''' upload, monitor and logout. The system configuration and exit items are handled by the
    ''' callers, and they stay available without a login.
    ''' </summary>
    Public Sub pHabilitarMenuPrincipal()
        pMenuPrincipal(True)
    End Sub

    ''' <summary>
    ''' Disables the items pHabilitarMenuPrincipal enables.
    ''' </summary>
    Public Sub pInHabilitarMenuPrincipal()
        pMenuPrincipal(False)
    End Sub

    Private Sub pMenuPrincipal(ByVal bHabilitado As Boolean)
        btnComunicacionCfg.Enabled = bHabilitado
        btnComunicacionRelojes.Enabled = bHabilitado
        btnDownload.Enabled = bHabilitado
        btnUpload.Enabled = bHabilitado
        btnMonitor.Enabled = bHabilitado
        btnLogout.Enabled = bHabilitado
    End Sub

End Class
End Namespace
