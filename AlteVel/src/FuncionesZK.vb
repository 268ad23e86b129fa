' Runs maintenance commands on the time clocks whose rows are checked in a ListView: clearing
' administrators, setting the clock's date and time, restarting, and erasing people, fingerprint
' or punch data. Also maps numeric error codes to Spanish messages. Each routine loops over the
' checked rows and reads the clock's record into the shared oRegistrador through
' fBuscarRegistrador and oCNX. It then picks a driver by Modelo: a zkemkeeper.CZKEM object for
' mBW/mTFT, or the abmSBXPC and abmFPClock objects on frmRegistradores for the other families.
' Each clock goes through connect, command and disconnect in turn, and results are reported only
' through message boxes.
Imports System.Windows.Forms

Namespace AlteVel
Module FuncionesZK

    ''' <summary>
    ''' Clears the administrator list on each checked clock. Only the mBW/mTFT family is handled;
    ''' any other model ends the whole routine at that row.
    ''' </summary>
    Public Sub pBorrarAdministradores(ByVal lvRegistradores As ListView)

        Dim a As Integer

        Dim iPuerto, i, iVelocidad, iTCP As Integer


        ' One SDK object serves every checked row in turn. Each row connects it, issues the
        ' command and disconnects it before the next row reuses it.
        Dim axCZKEM1 As New zkemkeeper.CZKEM

        Dim bConectado As Boolean
        Dim iPassword As Integer
        Dim bSinSeleccion As Boolean
        bSinSeleccion = True

        For a = 0 To lvRegistradores.Items.Count - 1

            If lvRegistradores.Items(a).Checked Then

                ' bSinSeleccion stays True only while no row is checked; it drives the warning after
                ' the loop.
                bSinSeleccion = False

                ' The row's Text must be numeric, because CLng on non-numeric text throws and ends
                ' the loop. The record found replaces whatever oRegistrador held before.
                oRegistrador = fBuscarRegistrador(CLng(lvRegistradores.Items(a).Text), oCNX)


                If (oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT) Then


                    ' Val reads only the leading numeric part of Clave, so "1234" gives 1234,
                    ' "12ab" gives 12 and text with no leading digits gives 0.
                    iPassword = Val(oRegistrador.Clave)
                    ' A failure here only produces a warning. The connection attempt below still
                    ' runs.
                    If Not axCZKEM1.SetCommPassword(iPassword) Then

                        MsgBox("Error al establecer la clave de comunicacion al registrador " & oRegistrador.Descripcion)

                    End If

                    ' Numero is passed as the device number to every SDK call. The value from
                    ' fNumeroPuerto(serie) is used only as the first Connect_Com argument.
                    iPuerto = oRegistrador.Numero
                    iVelocidad = oRegistrador.Velocidad
                    iTCP = oRegistrador.TCP

                    i = fNumeroPuerto(oRegistrador.serie)

                    ' TipoComunicacion 1 selects Connect_Com and 2 selects Connect_Net. Any other
                    ' value, including 0, falls to Connect_USB.
                    If oRegistrador.TipoComunicacion = 1 Then
                        bConectado = axCZKEM1.Connect_Com(i, iPuerto, iVelocidad)
                    ElseIf oRegistrador.TipoComunicacion = 2 Then
                        bConectado = axCZKEM1.Connect_Net(oRegistrador.IP, iTCP)
                    Else
                        bConectado = axCZKEM1.Connect_USB(iPuerto)

                    End If

                    If bConectado Then

                        If axCZKEM1.ClearAdministrators(iPuerto) Then
                            MsgBox("Administradores borrados con exito del registrador " & oRegistrador.Descripcion)
                        Else
                            MsgBox("No se pudieron borrar los administradores del registrador " & oRegistrador.Descripcion)
                        End If

                    Else

                        MsgBox("No se puedo establecer la conexion con el registrador " & oRegistrador.Descripcion)

                    End If
                    ' Disconnect is called whether or not the connection succeeded.
                    axCZKEM1.Disconnect()

                Else

                    ' Exit Sub leaves the loop immediately. Clocks checked above this row have
                    ' already been processed, while clocks checked below it are skipped, even
                    ' supported ones.
                    MessageBox.Show("El modelo de reloj no adminte borrado de administradores. Cambie el privilegio de la/s persona/s administradora/s y subala al reloj.", "Borrado de administradores", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End If
            End If
        Next

        ' Reached only when the loop finished without finding any checked row.
        If bSinSeleccion Then
            MsgBox("No selecciono ningun reloj para operar", MsgBoxStyle.Exclamation, "Borrado de administradores")
        End If

    End Sub

    ''' <summary>
    ''' Sets the date and time on every checked clock, using the driver matching its model. Each
    ''' clock gets a success, failure or connection-error message of its own, and processing
    ''' continues to the next row in every case.
    ''' </summary>
    Public Sub pActualizarFechaHora(ByVal lvRegistradores As ListView)

        Dim iPuerto, i, iVelocidad, iTCP As Integer

        Dim axCZKEM1 As New zkemkeeper.CZKEM
        Dim bSinSeleccion As Boolean
        Dim bConectado As Boolean

        bSinSeleccion = True  '  habilitar operacion

        Dim iPassword As Integer

        Dim j As Integer


        For j = 0 To lvRegistradores.Items.Count - 1

            If lvRegistradores.Items(j).Checked Then

                bSinSeleccion = False
                ' Reset for each row, so a connection that succeeded for the previous clock cannot
                ' make this clock look connected.
                bConectado = False

                oRegistrador = fBuscarRegistrador(CLng(lvRegistradores.Items(j).Text), oCNX)

                iPuerto = oRegistrador.Numero
                iVelocidad = oRegistrador.Velocidad
                iTCP = oRegistrador.TCP

                i = fNumeroPuerto(oRegistrador.serie)


                ' This runs on axCZKEM1 for every checked clock, including models 11, 12 and 13
                ' that never use that object.
                iPassword = Val(oRegistrador.Clave)
                If Not axCZKEM1.SetCommPassword(iPassword) Then

                    MsgBox("Error al establecer la clave de comunicacion al registrador " & oRegistrador.Descripcion)


                End If

                ' The connection is chosen by model family. Models outside the three branches
                ' leave bConectado False and end in the connection-error message.
                If (oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT) Then

                    If oRegistrador.TipoComunicacion = 1 Then
                        bConectado = axCZKEM1.Connect_Com(i, iPuerto, iVelocidad)
                    ElseIf oRegistrador.TipoComunicacion = 2 Then
                        bConectado = axCZKEM1.Connect_Net(oRegistrador.IP, iTCP)
                    Else
                        bConectado = axCZKEM1.Connect_USB(iPuerto)
                    End If

                ElseIf oRegistrador.Modelo = mSBXPC Then

                    ' The SBXPC family always connects over TCP/IP here, whatever TipoComunicacion
                    ' holds, unlike fBorrarDatosReloj, which also offers a serial path.
                    bConectado = frmRegistradores.abmSBXPC.ConnectTcpip(iPuerto, oRegistrador.IP, iTCP, oRegistrador.Clave)

                ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then

                    ' OpenCommPort is attempted only after SetIPAddress returns True. If
                    ' SetIPAddress fails, bConectado stays False and the user sees the connection
                    ' error.
                    If (frmRegistradores.abmFPClock.SetIPAddress(oRegistrador.IP, iTCP, oRegistrador.Clave)) Then
                        bConectado = frmRegistradores.abmFPClock.OpenCommPort(iPuerto)
                    End If

                End If


                If bConectado Then

                    ' The model checks repeat those used for connecting, so each family runs its
                    ' own SetDeviceTime with the device number and then its own close call. That
                    ' close happens only on this connected path.
                    If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then

                        If axCZKEM1.SetDeviceTime(iPuerto) Then
                            MsgBox("Fecha y hora actualizada correctamente en el regsitrador " & oRegistrador.Descripcion, MsgBoxStyle.Information, "Operacion exitosa")
                        Else
                            MsgBox("No se pudo actualizar fecha y hora en el regsitrador " & oRegistrador.Descripcion, MsgBoxStyle.Exclamation, "Error en la operacion")
                        End If

                        axCZKEM1.Disconnect()

                    ElseIf oRegistrador.Modelo = mSBXPC Then

                        If frmRegistradores.abmSBXPC.SetDeviceTime(iPuerto) Then
                            MsgBox("Fecha y hora actualizada correctamente en el regsitrador " & oRegistrador.Descripcion, MsgBoxStyle.Information, "Operacion exitosa")
                        Else
                            MsgBox("No se pudo actualizar fecha y hora en el regsitrador " & oRegistrador.Descripcion, MsgBoxStyle.Exclamation, "Error en la operacion")
                        End If

                        frmRegistradores.abmSBXPC.Disconnect()

                    ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then

                        If frmRegistradores.abmFPClock.SetDeviceTime(iPuerto) Then
                            MsgBox("Fecha y hora actualizada correctamente en el regsitrador " & oRegistrador.Descripcion, MsgBoxStyle.Information, "Operacion exitosa")
                        Else
                            MsgBox("No se pudo actualizar fecha y hora en el regsitrador " & oRegistrador.Descripcion, MsgBoxStyle.Exclamation, "Error en la operacion")
                        End If

                        frmRegistradores.abmFPClock.CloseCommPort()

                    End If

                Else

                    MsgBox("No se pudo estableceer la conexion con el registrador " & oRegistrador.Descripcion, MsgBoxStyle.Exclamation, "Error de conexion")

                End If

            End If

        Next
        If bSinSeleccion Then

            MsgBox("No selecciono ningun reloj para operar", MsgBoxStyle.Exclamation, "Actualizacion Fecha y hora")
        End If


    End Sub

    ''' <summary>
    ''' Restarts every checked mBW/mTFT clock through the SDK. A checked SBXPC or FPCLOCK clock
    ''' stops the routine with a notice, and other models are reported as connection failures.
    ''' </summary>
    Public Sub pReiniciarRelojes(ByVal lvRegistradores As ListView)

        Dim iPuerto, i, iVelocidad, iTCP As Integer

        Dim axCZKEM1 As New zkemkeeper.CZKEM
        Dim bSinSeleccion As Boolean
        Dim bConectado As Boolean

        bSinSeleccion = True  '  habilitar operacion

        Dim iPassword As Integer

        Dim j As Integer


        For j = 0 To lvRegistradores.Items.Count - 1

            If lvRegistradores.Items(j).Checked Then

                bSinSeleccion = False

                oRegistrador = fBuscarRegistrador(CLng(lvRegistradores.Items(j).Text), oCNX)

                iPuerto = oRegistrador.Numero
                iVelocidad = oRegistrador.Velocidad
                iTCP = oRegistrador.TCP

                i = fNumeroPuerto(oRegistrador.serie)


                iPassword = Val(oRegistrador.Clave)
                If Not axCZKEM1.SetCommPassword(iPassword) Then

                    MsgBox("Error al establecer la clave de comunicacion al registrador " & oRegistrador.Descripcion)


                End If

                ' Cleared for each row, because a model that matches neither branch must not
                ' inherit the previous clock's connection state.
                bConectado = False
                If (oRegistrador.Modelo = mTFT Or oRegistrador.Modelo = mBW) Then

                    If oRegistrador.TipoComunicacion = 1 Then
                        bConectado = axCZKEM1.Connect_Com(i, iPuerto, iVelocidad)
                    ElseIf oRegistrador.TipoComunicacion = 2 Then
                        bConectado = axCZKEM1.Connect_Net(oRegistrador.IP, iTCP)
                    Else
                        bConectado = axCZKEM1.Connect_USB(iPuerto)
                    End If

                ElseIf (oRegistrador.Modelo = mSBXPC Or oRegistrador.Modelo = mFPCLOCK) Then

                    MessageBox.Show("LOs equipos TIMMY Facial y FP no soportan este comando. PAra reiniciarlo debe hacerlo desde el equipo.", "Atencion!!!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Exits the whole routine, so checked clocks listed after this one are not
                    ' restarted.
                    Exit Sub
                End If


                ' An mFPVL clock, or any model outside both branches, reaches here with bConectado
                ' False and gets the connection-error message.
                If bConectado Then

                    If axCZKEM1.RestartDevice(iPuerto) Then
                        MsgBox("Regsitrador reiniciardo  con exito " & oRegistrador.Descripcion, MsgBoxStyle.Information, "Operacion exitosa")
                    Else
                        MsgBox("No se pudo reiniciar  el regsitrador " & oRegistrador.Descripcion, MsgBoxStyle.Exclamation, "Error en la operacion")
                    End If

                Else

                    MsgBox("No se pudo estableceer la conexion con el registrador " & oRegistrador.Descripcion, MsgBoxStyle.Exclamation, "Error de conexion")

                End If
                ' Disconnect runs on the SDK object for every row that gets this far, connected or
                ' not.
                axCZKEM1.Disconnect()

            End If

        Next
        If bSinSeleccion Then

            MsgBox("No selecciono ningun reloj para operar", MsgBoxStyle.Exclamation, "Actualizacion Fecha y hora")
        End If


    End Sub


    ''' <summary>
    ''' Erases the selected kinds of data from every checked clock and returns True when no
    ''' requested erase reported failure. The three flags choose people info, fingerprints and
    ''' punches independently, and each chosen task is run and reported on its own for each
    ''' connected clock.
    ''' </summary>
    Public Function fBorrarDatosReloj(ByVal borrarInfo As Boolean, ByVal borrarHuellas As Boolean, ByVal borrarFichadas As Boolean, ByVal lvRegistradores As ListView) As Boolean

        Dim bRetorno As Boolean
        Dim axCZKEM1 As New zkemkeeper.CZKEM
        Dim bError, bSinSeleccion As Boolean
        Dim bConectado As Boolean = False

        Dim j As Integer
        Dim RetCode, iPassword, iVelocidad, iTCP As Integer

        Dim iPuerto As Integer
        Dim mensaje As String = ""

        ' With all three flags False, nothing runs and bRetorno keeps its default value, False.
        If (borrarFichadas = False And borrarHuellas = False And borrarInfo = False) Then

            MessageBox.Show("no selecciono ninguna tarea")

        Else

            ' bError starts True and is set False by any failed erase, so it carries the success
            ' result. A clock that cannot be connected never changes it, so with one checked clock
            ' that is unreachable the function still returns True. The same holds when no row is
            ' checked.
            bError = True
            bSinSeleccion = True  '  habilitar operacion

            For j = 0 To lvRegistradores.Items.Count - 1

                If lvRegistradores.Items(j).Checked Then
                    bSinSeleccion = False

                    oRegistrador = fBuscarRegistrador(CLng(lvRegistradores.Items(j).Text), oCNX)


                    iPuerto = oRegistrador.Numero
                    ' Clave is assigned directly here, while the other routines pass it through
                    ' Val first.
                    iPassword = oRegistrador.Clave
                    iVelocidad = oRegistrador.Velocidad
                    iTCP = oRegistrador.TCP

                    ' RetCode holds the port value from fNumeroPuerto, used as the port argument
                    ' of Connect_Com and ConnectSerial, not a result code.
                    RetCode = fNumeroPuerto(oRegistrador.serie)
                    bConectado = False

                    ' In this routine, the communication password is set only for this family,
                    ' right before connecting.
                    If (oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT) Then

                        If Not axCZKEM1.SetCommPassword(iPassword) Then

                            MsgBox("Error al establecer la clave de comunicacion al registrador " & oRegistrador.Descripcion)

                        End If

                        If oRegistrador.TipoComunicacion = 1 Then
                            bConectado = axCZKEM1.Connect_Com(RetCode, iPuerto, iVelocidad)
                        ElseIf oRegistrador.TipoComunicacion = 2 Then
                            bConectado = axCZKEM1.Connect_Net(oRegistrador.IP, iTCP)
                        Else
                            bConectado = axCZKEM1.Connect_USB(iPuerto)
                        End If

                    ElseIf oRegistrador.Modelo = mSBXPC Then 'MB20

                        ' The SBXPC family can use serial or TCP/IP. Any other TipoComunicacion
                        ' leaves bConectado False.
                        If oRegistrador.TipoComunicacion = 1 Then
                            bConectado = frmRegistradores.abmSBXPC.ConnectSerial(iPuerto, RetCode, iVelocidad)
                        ElseIf oRegistrador.TipoComunicacion = 2 Then

                            bConectado = frmRegistradores.abmSBXPC.ConnectTcpip(iPuerto, oRegistrador.IP, iTCP, oRegistrador.Clave)

                        End If

                    ElseIf (oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL) Then

                        If (frmRegistradores.abmFPClock.SetIPAddress(Trim(oRegistrador.IP), iTCP, oRegistrador.Clave)) Then
                            bConectado = frmRegistradores.abmFPClock.OpenCommPort(iPuerto)
                        End If

                    End If

                    ' Each requested task rebuilds mensaje from scratch and shows it once. A
                    ' failed erase shows the prefix without " OK.", which is how the user tells
                    ' failure from success.
                    If bConectado Then

                        If borrarInfo Then
                            ' For example, a clock described as "Entrada" whose erase succeeds
                            ' shows " Borrando Info de Personas del reloj Entrada:  OK."
                            mensaje = " Borrando Info de Personas del reloj " & oRegistrador.Descripcion & ": "
                            If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then

                                ' ClearData's second argument picks the data set. Each value here
                                ' is the one paired with the message built just above it.
                                If axCZKEM1.ClearData(oRegistrador.Numero, 5) Then
                                    mensaje += " OK."
                                Else
                                    bError = False
                                End If

                            ElseIf oRegistrador.Modelo = mSBXPC Then '  MB20

                                If frmRegistradores.abmSBXPC.EmptyEnrollData(iPuerto) Then
                                    mensaje += " OK."
                                Else
                                    bError = False
                                End If

                            ElseIf (oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL) Then

                                If frmRegistradores.abmFPClock.EmptyEnrollData(iPuerto) Then
                                    mensaje += " OK."
                                Else
                                    bError = False
                                End If
                            End If
                            MessageBox.Show(mensaje)
                        End If

                        ' Only mBW/mTFT can erase fingerprints separately. For every other family
                        ' the notice is appended and the call counts as a failure in the returned
                        ' result.
                        If borrarHuellas Then
                            mensaje = " Borrando huellas del reloj " & oRegistrador.Descripcion & ": "
                            If (oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT) Then

                                If axCZKEM1.ClearData(oRegistrador.Numero, 2) Then
                                    mensaje += " OK."
                                Else
                                    bError = False
                                End If
                            Else
                                mensaje = mensaje & "Los equipos Timmy FACIAL, FP y VL no soportan este comando.  Para borrar huellas, borre info usuarios."
                                bError = False
                            End If
                            MessageBox.Show(mensaje)
                        End If

                        ' The mBW/mTFT family also clears the operation log after the punches. A
                        ' failure there only leaves ", Reg de operaciones OK." off the message and
                        ' does not change the result.
                        If borrarFichadas Then
                            mensaje = " Borrando fichadas del reloj " & oRegistrador.Descripcion & ": "
                            If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then

                                If axCZKEM1.ClearData(oRegistrador.Numero, 1) Then
                                    mensaje += " Fichadas OK."
                                Else
                                    bError = False
                                End If
                                If axCZKEM1.ClearData(oRegistrador.Numero, 4) Then
                                    mensaje += ", Reg de operaciones OK."
                                End If

                            ElseIf oRegistrador.Modelo = mSBXPC Then

                                If frmRegistradores.abmSBXPC.EmptyGeneralLogData(iPuerto) Then
                                    mensaje += " OK."
                                Else
                                    bError = False
                                End If

                            ElseIf (oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL) Then

                                If frmRegistradores.abmFPClock.EmptyGeneralLogData(iPuerto) Then
                                    mensaje += " OK."
                                Else
                                    bError = False
                                End If
                            End If
                            MessageBox.Show(mensaje)
                        End If


                    Else
                        MsgBox("No se pudo estableceer la conexion con el registrador " & oRegistrador.Descripcion, MsgBoxStyle.Exclamation, "Error de conexion")
                    End If

                    ' The close call is chosen by model and runs whether the connection succeeded
                    ' or not. Models outside these families get no close call.
                    If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then
                        axCZKEM1.Disconnect()
                    ElseIf oRegistrador.Modelo = mSBXPC Then
                        frmRegistradores.abmSBXPC.Disconnect()
                    ElseIf (oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL) Then
                        frmRegistradores.abmFPClock.CloseCommPort()
                    End If

                End If

            Next

            If bSinSeleccion Then

                MsgBox("No selecciono ningun reloj para operar", MsgBoxStyle.Exclamation, "Actualizacion Fecha y hora")
            End If

            ' Return the accumulated flag: True unless some requested erase failed on a connected
            ' clock.
            bRetorno = bError

        End If
        Return bRetorno

    End Function

    ''' <summary>
    ''' Converts an error code reported by a device call into a Spanish message for the user. Only
    ''' the listed codes have specific text.
    ''' </summary>
    Public Function fDescripcionErrorCode(ByVal iErrorCode As Long) As String

        Dim sRetorno As String
        sRetorno = ""

        Select Case iErrorCode

            Case -100
                sRetorno = "El dato no es valido. OBS: Si esta subiendo huellas, puede ser una incompatibilidad entre algoritmos 9 y 10"

            Case -10

                sRetorno = "La longitud del dato no es valida."

            Case -5
                sRetorno = "El dato ya existe. OBS: Si esta subiendo huellas, posiblemente la huella ya se encuentre registrada."

            Case -4
                sRetorno = "Espacio insuficiente"

            Case -3
                sRetorno = "Error size."

            Case -2
                sRetorno = "Error de lectura/escritura de archivo"

            Case -1
                sRetorno = "El SDK no esta inicializado y debe ser reconectado"

            ' Zero has its own message, which warns that during fingerprint uploads it can mean a
            ' missing enroll id or a fingerprint that already exists.
            Case 0
                sRetorno = "El dato no existe  o esta repetido. OBS: Si esta subiendo huellas, puede ser que no se encuentre el idEnroll o que la huella ya este registrada"
            Case 1
                sRetorno = "Operacion incorrecta"

            Case 4
                sRetorno = "Error de buffer"

            ' Every other value, such as 2 or -6, becomes "Error desconocido".
            Case Else
                sRetorno = "Error desconocido"

        End Select

        Return sRetorno

    End Function

End Module
End Namespace
