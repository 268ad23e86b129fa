Imports System.Diagnostics
Imports System.IO

Public Class InicioTests

    ''' <summary>App.exe started as a user starts it opens the main window, logged out.</summary>
    <Fact>
    Public Sub LaVentanaPrincipalAbreDesdeElInicioDelPrograma()
        BaseLimpia()
        EscribirInfoCfg()
        ' The caption is read from a new instance of the form in this process, so the test
        ' searches for the same title the running program shows.
        Dim titulo = New frmPrincipal().Text.Trim()
        ' MONO_IOMAP=all makes Mono ignore case and separator differences in file paths.
        Dim inicio As New ProcessStartInfo("mono", """" & Path.Combine(Carpeta, "App.exe") & """") With {.UseShellExecute = False}
        inicio.EnvironmentVariables("MONO_IOMAP") = "all"
        Using proceso = Process.Start(inicio)
            Try
                Dim ventanas = ""
                ' The X window tree is polled up to 60 times at 500 ms, about 30 seconds, stopping
                ' once the title appears.
                For i = 1 To 60
                    Threading.Thread.Sleep(500)
                    ventanas = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
                    If ventanas.Contains(titulo) Then Exit For
                Next
                Assert.False(proceso.HasExited)
                Assert.Contains(titulo, ventanas)
            Finally
                ' Kill sits in Finally so the program never outlives the test, even when an
                ' assertion fails.
                proceso.Kill()
            End Try
        End Using
    End Sub

End Class
