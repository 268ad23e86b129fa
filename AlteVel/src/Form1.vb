Namespace AlteVel
Public Class Form1

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

        Dim u32MachineNumber As Integer
        Dim i_errcod As Integer
        Dim bOk As Boolean = False

        u32MachineNumber = 1 'just for example, the default is 1
        'You can change the default number machine on the device
        'using the commfigur utility and the machine number should
        'must be same for connecting
        oSBXPC.DotNET()

        ' bOk decides whether the user read and Disconnect run at all.
        bOk = False ' To know is there any error

        'set the device ip address below before use Ethernet to communicate with device
        If oSBXPC.ConnectTcpip(u32MachineNumber, "192.168.0.70", "5005", 11) Then
            MessageBox.Show("conectado ")
            bOk = True
        Else
            ' Read the error code right after the failed connect, so it reports that failure.
            oSBXPC.GetLastError(i_errcod)
            MessageBox.Show("No se conecto. Codigo de erorr: " & i_errcod)
        End If

        ' Disconnect is called only after a successful connect, and it runs whether or not the
        ' user read worked.
        If bOk Then


            If (oSBXPC.ReadAllUserID(u32MachineNumber)) Then
                MessageBox.Show("OK Get All User ID")
            Else
                MessageBox.Show("ERROR Get All User ID")
            End If

            oSBXPC.Disconnect()
        End If


    End Sub

End Class
End Namespace
