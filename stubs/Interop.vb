' Stand-in for the namespace Interop that modProsesamiento.9.vb imports (a COM interop
' assembly's namespace); nothing from it is used, so it only has to exist.
Namespace Global.Interop
    Public Class Marcador
    End Class
End Namespace
