' Stand-in for the library of the protection key (a USB device) that frmPrincipal's
' timerProteccion asks. The device can't be had here: the stand-in always answers that no key is
' present and fills nothing in the key record. No key is made, and nothing passes the check.
Namespace Global.AlteVel
    Public Module LlaveProteccion
        Public Function fLeerLlave(ByVal oLlave As cLlaveProteccion) As Boolean
            Return False
        End Function
    End Module
End Namespace
