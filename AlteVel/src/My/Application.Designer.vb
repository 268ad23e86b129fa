Namespace My
    ''' <summary>
    ''' The start: frmPrincipal is the main form, and the application's shared state is set up
    ''' (pInicializarAplicacion reads info.cfg beside the exe) and the database is opened before
    ''' the form is shown.
    ''' </summary>
    Partial Friend Class MyApplication
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Global.AlteVel.General.pInicializarAplicacion()
            Global.AlteVel.General.fConectarBaseDatos(True)
            Me.MainForm = Global.AlteVel.frmPrincipal
        End Sub
    End Class
End Namespace
