Imports System.IO

Public Class SistemaTests

    <Fact>
    Public Sub IngresoConClaveCorrectaAbreElMenuYConClaveIncorrectaNo()
        Dim f = Iniciar()
        f.txtUsuario.Text = "admin"
        f.txtClave.Text = "otra"
        ' With a wrong password, the login click must yield exactly one item from ConDialogos and
        ' leave upload disabled.
        Dim avisos = ConDialogos(Sub() f.btnLogin.PerformClick())
        Assert.Single(avisos)
        Assert.False(f.btnUpload.Enabled)

        ' The password is still wrong, so an unknown user name must also get exactly one item and
        ' no access.
        f.txtUsuario.Text = "nadie"
        Assert.Single(ConDialogos(Sub() f.btnLogin.PerformClick()))
        Assert.False(f.btnUpload.Enabled)

        Ingresar(f)
        Assert.True(f.btnUpload.Enabled)
        ' After Ingresar, the logged-in user must have id 1 and the label must show "Admin".
        Assert.Equal(1, oUsuarioLogueado.id)
        Assert.Contains("Admin", f.lblUsuario.Text)

        ' Logging out must disable upload again and bring back the login panel.
        Menu(f, "Cerrar sesion (logout)")
        Assert.False(f.btnUpload.Enabled)
        Assert.True(f.panelLogin.Visible)
    End Sub

    <Fact>
    Public Sub ElPanelDeSistemaConectaGrabaInfoCfgYElProximoInicioLoLee()
        Dim f = Iniciar()
        Menu(f, "Configuracion general")
        Assert.Equal(BaseDatos, f.txtBDCC.Text)

        f.cbMotorBD.Text = "Oracle"
        ' "Oracle" must give exactly one item from ConDialogos, while "PostgreSQL" connects and
        ' must list station PC1.
        Assert.Single(ConDialogos(Sub() f.btnConectarBD.PerformClick()))
        f.cbMotorBD.Text = "PostgreSQL"
        f.btnConectarBD.PerformClick()
        Assert.Contains("PC1", f.cbEstaciones.Items.Cast(Of Object).Select(Function(o) o.ToString()))

        f.cbEstaciones.Text = "PC1"
        f.chkLogTimerComunicacion.Checked = False
        f.btnGrabarBD.PerformClick()
        ' The saved info.cfg must have 13 lines; index 7, the eighth line, holds N because the box
        ' was unchecked.
        Dim lineas = File.ReadAllLines(Path.Combine(Carpeta, "info.cfg"))
        Assert.Equal(13, lineas.Length)
        Assert.Equal("LogTimerComunicacion=N", lineas(7))
        Assert.Equal("PC1", oSistemaCFG.Estacion)

        ' Running the start-up again reads the file back, so the unchecked flag and BaseDatos must
        ' survive.
        General.pInicializarAplicacion()
        Assert.False(oSistemaCFG.LogTimerComunicacion)
        Assert.Equal(BaseDatos, oSistemaCFG.bdCC)
    End Sub

    <Fact>
    Public Sub SinLlaveDeProteccionSeVeLaMarcaDePrueba()
        Dim f = Iniciar()
        ' Passes only if lbldemo turns visible within what Esperar allows for 5.
        Assert.True(Esperar(Function() f.lbldemo.Visible, 5))
    End Sub

End Class
