Imports System.Data.OleDb

Namespace AlteVel
Partial Public Class frmPrincipal

#Region "Sistema"
    ''' <summary>
    ''' Fills the system panel with the settings read from info.cfg; the engine list holds the
    ''' engines fCadenaConexion knows.
    ''' </summary>
    Private Sub pMostrarSistemaCFG()
        cbMotorBD.Items.Clear()
        cbMotorBD.Items.AddRange(New Object() {"SQL-Server", "PostgreSQL", "Oracle", "Firebird"})
        cbMotorBD.Text = oSistemaCFG.motorCC
        txtServerCC.Text = oSistemaCFG.serverCC
        txtPuertoCC.Text = oSistemaCFG.puertoCC
        txtBDCC.Text = oSistemaCFG.bdCC
        txtUserCC.Text = oSistemaCFG.userCC
        txtClaveCC.Text = oSistemaCFG.passCC
        cbEstaciones.Text = oSistemaCFG.Estacion
        chkCerrar.Checked = oSistemaCFG.CerrarAlterminar
        chkLogTimerComunicacion.Checked = oSistemaCFG.LogTimerComunicacion
    End Sub

    ''' <summary>The database settings as typed on the system panel.</summary>
    Private Sub pTomarSistemaCFG()
        oSistemaCFG.motorCC = cbMotorBD.Text
        oSistemaCFG.serverCC = txtServerCC.Text
        oSistemaCFG.puertoCC = txtPuertoCC.Text
        oSistemaCFG.bdCC = txtBDCC.Text
        oSistemaCFG.userCC = txtUserCC.Text
        oSistemaCFG.passCC = txtClaveCC.Text
    End Sub

    ''' <summary>Connects with the typed settings and lists the stations of the agents.</summary>
    Private Sub btnConectarBD_Click(sender As Object, e As EventArgs) Handles btnConectarBD.Click
        Dim oReader As OleDbDataReader
        pTomarSistemaCFG()
        If Not fConectarBaseDatos(False) Then Exit Sub
        oReader = New OleDbCommand("select estacion from agente order by estacion", oCNX).ExecuteReader
        cbEstaciones.Items.Clear()
        While oReader.Read
            cbEstaciones.Items.Add(oReader("estacion"))
        End While
        oReader.Close()
    End Sub

    ''' <summary>Writes info.cfg from the panel, then reconnects and reloads the configuration.</summary>
    Private Sub btnGrabarBD_Click(sender As Object, e As EventArgs) Handles btnGrabarBD.Click
        pTomarSistemaCFG()
        oSistemaCFG.Estacion = cbEstaciones.Text
        oSistemaCFG.CerrarAlterminar = chkCerrar.Checked
        oSistemaCFG.LogTimerComunicacion = chkLogTimerComunicacion.Checked
        pGrabarInfoBasicaAplicacion()
        fConectarBaseDatos(True)
    End Sub

    ''' <summary>Picks the folder of a file database into txtDirBaseDatos.</summary>
    Private Sub btnBuscarBD_Click(sender As Object, e As EventArgs) Handles btnBuscarBD.Click
        Dim dlg As New FolderBrowserDialog
        If dlg.ShowDialog = DialogResult.OK Then txtDirBaseDatos.Text = dlg.SelectedPath
    End Sub
#End Region

#Region "Ingreso"
    ''' <summary>
    ''' Checks the user and password against usuario; on success shows the user and opens the main
    ''' menu. fBuscarDatosUsuario gives id -2 for an unknown login and -3 when the company has no
    ''' active user.
    ''' </summary>
    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Dim oUsuarioIngreso As cUsuario = fBuscarDatosUsuario(oCNX, 0, txtUsuario.Text)
        If oUsuarioIngreso.id = -3 Then
            MessageBox.Show("La empresa no tiene usuarios activos.", "Ingreso al sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf oUsuarioIngreso.id < 0 Then
            MessageBox.Show("El usuario no existe.", "Ingreso al sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf oUsuarioIngreso.Clave <> txtClave.Text Then
            MessageBox.Show("La clave es incorrecta.", "Ingreso al sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            oUsuarioLogueado = oUsuarioIngreso
            lblUsuario.Text = "Usuario: " & oUsuarioLogueado.Apellido & ", " & oUsuarioLogueado.Nombre
            txtClave.Text = ""
            panelLogin.Visible = False
            pHabilitarMenuPrincipal()
        End If
    End Sub

    Private Sub btnLogout_Click(sender As Object, e As EventArgs) Handles btnLogout.Click
        oUsuarioLogueado = New cUsuario
        lblUsuario.Text = "Usuario"
        pInHabilitarMenuPrincipal()
        pInhabilitarPaneles()
        panelLogin.Visible = True
    End Sub
#End Region

    ''' <summary>Without the protection key the program shows its trial mark.</summary>
    Private Sub timerProteccion_Tick(sender As Object, e As EventArgs) Handles timerProteccion.Tick
        lbldemo.Visible = Not LlaveProteccion.fLeerLlave(oRockey)
    End Sub

End Class
End Namespace
