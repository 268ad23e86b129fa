' Tests the connection to the attendance recorder selected on this form and reports its state in
' the result dialog. The model stored in General.oRegistrador picks one of three driver paths: the
' CZKEM object for the BW and TFT models, abmSBXPC, or abmFPClock for the FPCLOCK and FPVL models.
' Connection parameters are read from the form's text and combo boxes. After a successful
' connection, device counts, capacities and settings are queried from the same driver and appended
' as text rows to formResultado.lvResultado, and that driver's session is closed before the dialog
' is shown modally. The whole routine runs under an On Error handler that ends at the Salir label,
' where the cursor and Panel1 are restored.
Imports System.Net.NetworkInformation

Namespace AlteVel
Partial Public Class frmRegistradores
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flow: read and convert the connection fields, set the comm password on oEquipo, connect
    ''' through the driver for the current model, then either fill and show the result list or show
    ''' the error code. Panel1 is disabled while this runs and is re-enabled at Salir.
    ''' </summary>
    Sub pProbarConexion()

        ' The CZKEM instance is created on every call. It is the connection for the BW/TFT models,
        ' and its GetLastError supplies the code shown when any connection attempt fails.
        Dim oEquipo As New zkemkeeper.CZKEM
        ' Output value shared by every GetDeviceStatus and GetDeviceInfo call in all three
        ' branches; each call overwrites it through its ByRef parameter.
        Dim iValor As Integer
        Dim bConexion As Boolean
        ' Reused scratch string for the product code, fingerprint algorithm, serial, firmware, SDK
        ' version and MAC in the BW/TFT branch; each query overwrites the previous value.
        Dim sRet As String

        Dim iMachineNumber As Integer
        Dim iCOMPort As Integer
        Dim iBaudRate As Integer
        Dim iTCPPort As Integer
        Dim iNumeroClave As Integer

        ' Receives the SDK error code; in the SBXPC branch it is filled by abmSBXPC.GetLastError.
        Dim iError As Integer

        ' Blocks further input and shows the wait cursor while the device calls block the UI
        ' thread; both are undone at Salir.
        Panel1.Enabled = False
        Cursor.Current = Cursors.WaitCursor

        ' From here on any runtime error jumps to ErrorConexion, and its Resume Next returns to
        ' the statement after the one that failed, so processing goes on rather than stopping.
        On Error GoTo ErrorConexion

        ' A blank or non-numeric device number falls back to 1; for example, text "abc" gives
        ' iMachineNumber = 1, and text "3" gives 3.
        If Not IsNumeric(txtNumero.Text) Then
            iMachineNumber = 1
        Else
            iMachineNumber = txtNumero.Text
        End If
        ' Funciones.fNumeroPuerto turns the serial-port combo text into the numeric port that
        ' Connect_Com expects.
        iCOMPort = Funciones.fNumeroPuerto(cbSerie.Text)
        ' Baud rate, TCP port and key are converted implicitly from text; non-numeric text raises
        ' error 13 (type mismatch), handled at ErrorConexion.
        iBaudRate = cbVelocidad.Text
        iTCPPort = txtTCP.Text
        iNumeroClave = txtClave.Text

        ''estableciendo la password de conexion
        If Not oEquipo.SetCommPassword(iNumeroClave) Then
            ' The password is set on oEquipo before any Connect_* call so the key is in place when
            ' the session opens; if the SDK rejects it, the routine ends here without connecting.
            MsgBox("Error de datos, no se puede establecer la clave de comunicacion")
            Exit Sub
        End If

        ''conectando el registrador
        bConexion = False
        ' Model dispatch: BW and TFT use the CZKEM object; SBXPC and the FPCLOCK/FPVL pair use
        ' their own driver objects with different connect calls.
        If General.oRegistrador.Modelo = mBW Or General.oRegistrador.Modelo = mTFT Then
            'si es modelo de registrador antiguo
            If General.oRegistrador.TipoComunicacion = 1 Then
                ' TipoComunicacion 1 is serial (port, device number, baud rate), 2 is TCP/IP
                ' (trimmed IP and port), and any other value connects over USB using only the
                ' device number.
                bConexion = oEquipo.Connect_Com(iCOMPort, iMachineNumber, iBaudRate)
            ElseIf General.oRegistrador.TipoComunicacion = 2 Then
                bConexion = oEquipo.Connect_Net(Trim(txtIP.Text), iTCPPort)
            Else
                'CONEXION POR USB
                bConexion = oEquipo.Connect_USB(iMachineNumber)
            End If
        ElseIf General.oRegistrador.Modelo = mSBXPC Then
            'si es modelo 628
            ' modelo = 11
            If abmSBXPC.ConnectTcpip(iMachineNumber, Trim(txtIP.Text), txtTCP.Text, txtClave.Text) Then
                ' Success is recorded in bConexion so the common report code below runs for this
                ' model too.
                bConexion = True
            Else
                ' On failure the SBXPC driver's own error code is written to iError.
                abmSBXPC.GetLastError(iError)
            End If
        ElseIf General.oRegistrador.Modelo = mFPCLOCK Or General.oRegistrador.Modelo = mFPVL Then
            'si es modelo CF_01
            'registradores iCLock u U-Clock
            'modelo = 12 0 modelo = 13 
            If abmFPClock.SetIPAddress(Trim(txtIP.Text), txtTCP.Text, txtClave.Text) Then
                ' OpenCommPort's return value becomes the connection result for these two models.
                bConexion = abmFPClock.OpenCommPort(iMachineNumber)
            End If
        End If

        ' Cleared so the BW/TFT queries below start from an empty string.
        sRet = ""
        ' Only a connected device is queried; otherwise the Else branch shows the error code.
        If bConexion Then
            'mensaje de conexcion exitosa.
            formResultado.lvResultado.Items.Clear()
            formResultado.lvResultado.Items.Add("CONEXION EXITOSA")
            formResultado.lvResultado.Items.Add("==================")
            ' The first three rows (indexes 0 to 2) form the header, which the shading loop at the
            ' end skips.
            formResultado.lvResultado.Items.Add("Estado del registrador:")

            ' The report branch repeats the connection dispatch, so it follows the same model
            ' value used to connect.
            If General.oRegistrador.Modelo = mBW Or General.oRegistrador.Modelo = mTFT Then
                ''Si es reloj antiguo
                For i = 1 To 22
                    ' Status indexes 1 to 22 are read in turn, and the Select below writes a
                    ' labelled row only for the indexes it lists.
                    oEquipo.GetDeviceStatus(iMachineNumber, i, iValor)
                    Select Case i
                        Case 1
                            formResultado.lvResultado.Items.Add(" > Cant.Administradores: " & iValor)
                        Case 2
                            formResultado.lvResultado.Items.Add(" > Cantidad de Personas: " & iValor)
                        Case 3
                            formResultado.lvResultado.Items.Add(" > Cantidad de Huellas.: " & iValor)
                        Case 4
                            formResultado.lvResultado.Items.Add(" > Cantidad dePassWord.:" & iValor)
                        Case 5
                        Case 6
                            formResultado.lvResultado.Items.Add(" > Cantidad de registros: " & iValor)
                        Case 7
                            formResultado.lvResultado.Items.Add(" > Capacidad de huellas: " & iValor)
                        Case 8
                            formResultado.lvResultado.Items.Add(" > Capacidad de usuarios: " & iValor)
                        Case 9
                            formResultado.lvResultado.Items.Add(" > Capacidad de registros: " & iValor)
                        Case 10 To 20
                            'no se ;
                        Case 21
                            formResultado.lvResultado.Items.Add(" > Cantidad de Caras: " & iValor)
                        Case 22
                            formResultado.lvResultado.Items.Add(" > Capacidad de Caras: " & iValor)
                    End Select
                Next

                '''GET DEVICE INFO
                If oEquipo.GetProductCode(iMachineNumber, sRet) Then
                    'Si es un reloj TFT
                    If oEquipo.IsTFTMachine(iMachineNumber) Then
                        ' The detected type overwrites both the combo text and
                        ' General.oRegistrador.Modelo, so later operations use the model the
                        ' device reports rather than the one chosen by the user.
                        cbModelo.Text = "ZK - TFT"
                        General.oRegistrador.Modelo = mTFT
                        sRet = sRet + " (TFT)"
                    Else
                        cbModelo.Text = "ZK - BW"
                        General.oRegistrador.Modelo = mBW
                        sRet = sRet + " (B&W)"
                    End If

                    ' For example, a product code "X" on a TFT unit is shown as "Modelo: X (TFT)".
                    formResultado.lvResultado.Items.Add(" > Modelo: " + sRet)
                End If

                ''me devuelve el numero de version del algoritmo de las huellas
                If oEquipo.GetSysOption(iMachineNumber, "~ZKFPVersion", sRet) Then
                    formResultado.lvResultado.Items.Add(" > Algoritmo: " + sRet)
                End If

                ' Info indexes 1 to 35 are read; only a successful call with one of the listed
                ' indexes adds a row.
                For i = 1 To 35
                    If oEquipo.GetDeviceInfo(iMachineNumber, i, iValor) Then
                        Select Case i
                            Case 13
                                ' A flag value of 1 prints "S", and any other value prints "N";
                                ' RS232, RS485 and the 1-1 control flag below follow the same
                                ' rule.
                                If iValor = 1 Then
                                    formResultado.lvResultado.Items.Add(" > Red habilitada: S")
                                Else
                                    formResultado.lvResultado.Items.Add(" > Red habilitada: N")
                                End If
                            Case 14
                                If iValor = 1 Then
                                    formResultado.lvResultado.Items.Add(" > RS232 habilitado: S")
                                Else
                                    formResultado.lvResultado.Items.Add(" > RS232 habilitado: N")
                                End If
                            Case 15
                                If iValor = 1 Then
                                    formResultado.lvResultado.Items.Add(" > RS485 habilitado: S")
                                Else
                                    formResultado.lvResultado.Items.Add(" > RS485 habilitado: N")
                                End If
                            Case 23
                                ' The 1-N and 1-1 sensitivities are printed as the raw numbers the
                                ' device returns.
                                formResultado.lvResultado.Items.Add(" > Sensibilidad 1-N: " & iValor)
                            Case 25
                                formResultado.lvResultado.Items.Add(" > Sensibilidad 1-1: " & iValor)
                            Case 35
                                If iValor = 1 Then
                                    formResultado.lvResultado.Items.Add(" > Contro 1-1 Activo: S")
                                Else
                                    formResultado.lvResultado.Items.Add(" > Contro 1-1 Activo: N")
                                End If
                        End Select
                    End If
                Next

                '''GET SERIAL NUMBER
                If oEquipo.GetSerialNumber(iMachineNumber, sRet) Then
                    formResultado.lvResultado.Items.Add(" > Numero de serie: " + sRet)
                End If

                'OBTIENE LA VERSION DEL FIRMWARE
                If oEquipo.GetFirmwareVersion(iMachineNumber, sRet) Then
                    formResultado.lvResultado.Items.Add(" > Version de firmware: " + sRet)
                End If

                'obteniendo la version del SDK usado por el equipo
                If oEquipo.GetSDKVersion(sRet) Then
                    formResultado.lvResultado.Items.Add(" > Version SDK: " + sRet)
                End If

                ' OBTIENE LA DIRECCION MAC
                If oEquipo.GetDeviceMAC(iMachineNumber, sRet) Then
                    formResultado.lvResultado.Items.Add(" > Numero MAC: " + sRet)
                End If

                ' The CZKEM session is closed before the dialog opens, so the device is not held
                ' while the user reads the results.
                oEquipo.Disconnect()

            ElseIf General.oRegistrador.Modelo = mSBXPC Then
                ' sSerie holds the text for enumerated settings and later the serial number and
                ' product code.
                Dim sSerie As String
                sSerie = ""
                'si es modelo 628, cuarta generación
                For i = 1 To 40
                    ' Info indexes 1 to 40 are read; each listed index converts its code to text
                    ' through the If chains below.
                    If abmSBXPC.GetDeviceInfo(iMachineNumber, i, iValor) Then
                        Select Case i
                            Case 1
                                'Administradores:
                                formResultado.lvResultado.Items.Add(" > Capacidad de administradores: " & iValor)
                            ' For language, sSerie first gets iValor as text, so a code outside 0,
                            ' 1, 2 and 9 is shown as its number; for example 5 shows "Lenguaje:
                            ' 5".
                            Case 3
                                'lenguaje
                                sSerie = iValor
                                If iValor = 0 Then
                                    sSerie = "Ingles"
                                End If
                                If iValor = 1 Then
                                    sSerie = "Chino simplificado"
                                End If
                                If iValor = 2 Then
                                    sSerie = "Chino tradicinal"
                                End If
                                If iValor = 9 Then
                                    sSerie = "Español"
                                End If
                                formResultado.lvResultado.Items.Add(" > Lenguaje: " + sSerie)
                            Case 4
                                'hora de apagado
                                formResultado.lvResultado.Items.Add(" > Hora de apagdo: " + fHoraIntStr(iValor))
                            Case 5
                                'Tiempo de apertura (segundos)
                                formResultado.lvResultado.Items.Add(" > Tiempo de apertura (seg): " & iValor)
                            Case 6
                                'Advertencia espacio de regist.
                                formResultado.lvResultado.Items.Add(" > Advertencia espacio de registraciones : " & iValor)
                            Case 7
                                'Advertencia espa cio de log admin
                                formResultado.lvResultado.Items.Add(" > Advertencia espacion de log admin.: " & iValor)
                            ' Codes 3 to 7 map to the rates 9,600 to 115,200 baud; for example 5
                            ' shows "38.400".
                            Case 9
                                'baudios  recibidos
                                If iValor = 3 Then sSerie = "9.600"
                                If iValor = 4 Then sSerie = "19.200"
                                If iValor = 5 Then sSerie = "38.400"
                                If iValor = 6 Then sSerie = "57.600"
                                If iValor = 7 Then sSerie = "115.200"
                                formResultado.lvResultado.Items.Add(" > Velocidad puerto serie: " + sSerie)
                            ' Parity codes are 0 none, 1 even and 2 odd.
                            Case 10
                                ' paridad recibidos
                                If iValor = 0 Then sSerie = "sin control"
                                If iValor = 1 Then sSerie = "par"
                                If iValor = 2 Then sSerie = "impar"
                                formResultado.lvResultado.Items.Add(" > Control de paridad pueto serie: " + sSerie)
                            Case 11
                                ' bit de parada
                                If iValor = 0 Then sSerie = "1"
                                If iValor = 1 Then sSerie = "2"
                                formResultado.lvResultado.Items.Add(" > Bit de parada: " + sSerie)
                            Case 12
                                ' separador de fecha
                                If iValor = 0 Then sSerie = "/"
                                If iValor = 1 Then sSerie = "-"
                                formResultado.lvResultado.Items.Add(" > Separador de fecha: " + sSerie)
                            ' Identification codes 0 to 4 name the combination of fingerprint,
                            ' card and key that the device requires.
                            Case 13
                                'modo de Identificacion
                                If iValor = 0 Then sSerie = "FP o Tarjeta o Clave"
                                If iValor = 1 Then sSerie = "FP y Tarjeta"
                                If iValor = 2 Then sSerie = "FP y Clave"
                                If iValor = 3 Then sSerie = "Tarjeta y Clave"
                                If iValor = 4 Then sSerie = "FP y Tarjeta y Clave"
                                formResultado.lvResultado.Items.Add(" > Modo de identificacion: " + sSerie)
                            Case 14
                                'Operacion de cerradura
                                If iValor = 0 Then sSerie = "Cerrada"
                                If iValor = 1 Then sSerie = "Abierta"
                                If iValor = 2 Then sSerie = "Automatico"
                                formResultado.lvResultado.Items.Add(" > Operacion de cerradura: " + sSerie)
                            Case 15
                                ' sensor de puerta
                                If iValor = 0 Then sSerie = "Sin sensor"
                                If iValor = 1 Then sSerie = "Siempre abierto"
                                If iValor = 2 Then sSerie = "Siempre carrado"
                                formResultado.lvResultado.Items.Add(" > Tipo de sensor de puerta: " + sSerie)
                            Case 16
                                formResultado.lvResultado.Items.Add(" > Tiempo de apertura de puerta (min): " & iValor)
                            Case 17
                                'anti pass back
                                If iValor = 0 Then sSerie = "Desactivado"
                                If iValor = 1 Then sSerie = "Activo"
                                formResultado.lvResultado.Items.Add(" > Anti-passback: " + sSerie)
                            Case 19
                                'desplazamiento de luz dia.
                                formResultado.lvResultado.Items.Add(" > Desplazamiento de luz de dia: " & iValor)
                            ' Codes 0 to 2 set whether the device shows no photo, the enrolled
                            ' photo or a live photo.
                            Case 23
                                'foto real time
                                If iValor = 0 Then sSerie = "No"
                                If iValor = 1 Then sSerie = "Foto enrolada"
                                If iValor = 2 Then sSerie = "Foto tiempo real  ."
                                formResultado.lvResultado.Items.Add(" > Mostrar carama en tiempo real: " + sSerie)
                        End Select
                    End If
                Next

                'otro
                For i = 1 To 32
                    ' Status indexes 1 to 32 are read, but rows are written only for 1 to 7
                    ' (enrolled and log counts).
                    If abmSBXPC.GetDeviceStatus(iMachineNumber, i, iValor) Then
                        Select Case i
                            Case 1
                                formResultado.lvResultado.Items.Add(" > Administradores enrolados: " & iValor)
                            Case 2
                                formResultado.lvResultado.Items.Add(" > Personas enroladas: " & iValor)
                            Case 3
                                formResultado.lvResultado.Items.Add(" > Huellas enroladas: " & iValor)
                            Case 4
                                formResultado.lvResultado.Items.Add(" > Claves enroladas: " & iValor)
                            Case 5
                                formResultado.lvResultado.Items.Add(" > Cantidad logs administrativos: " & iValor)
                            Case 6
                                formResultado.lvResultado.Items.Add(" > Cantidad de registraciones: " & iValor)
                            Case 7
                                formResultado.lvResultado.Items.Add(" > Cantidad de tarjetas enroladas: " & iValor)
                        End Select
                    End If
                Next

                ' Serial number and product code share sSerie, so each is added to the list right
                ' after it is read, before the next call overwrites it.
                abmSBXPC.GetSerialNumber(iMachineNumber, sSerie)
                formResultado.lvResultado.Items.Add(" > Numero de serie: " + sSerie)
                abmSBXPC.GetProductCode(iMachineNumber, sSerie)
                formResultado.lvResultado.Items.Add(" > Codigo de producto: " + sSerie)
                ' Ends the SBXPC session before the results are shown.
                abmSBXPC.Disconnect()

            ElseIf General.oRegistrador.Modelo = mFPCLOCK Or General.oRegistrador.Modelo = mFPVL Then
                'si es modelo U CLock o Clock
                Dim sSerie As String
                sSerie = ""
                ' The FPCLOCK/FPVL report uses the same index and code mapping as the SBXPC
                ' branch, only through abmFPClock.
                For i = 1 To 40
                    If abmFPClock.GetDeviceInfo(iMachineNumber, i, iValor) Then
                        Select Case i
                            Case 1
                                'Administradores:
                                formResultado.lvResultado.Items.Add(" > Capacidad de administradores: " & iValor)
                            Case 3
                                'lenguaje
                                sSerie = iValor
                                If iValor = 0 Then
                                    sSerie = "Ingles"
                                End If
                                If iValor = 1 Then
                                    sSerie = "Chino simplificado"
                                End If
                                If iValor = 2 Then
                                    sSerie = "Chino tradicinal"
                                End If
                                If iValor = 9 Then
                                    sSerie = "Español"
                                End If
                                formResultado.lvResultado.Items.Add(" > Lenguaje: " + sSerie)
                            Case 4
                                'hora de apagado
                                formResultado.lvResultado.Items.Add(" > Hora de apagdo: " + fHoraIntStr(iValor))
                            Case 5
                                'Tiempo de apertura (segundos)
                                formResultado.lvResultado.Items.Add(" > Tiempo de apertura (seg): " & iValor)
                            Case 6
                                'Advertencia espacio de regist.
                                formResultado.lvResultado.Items.Add(" > Advertencia espacio de registraciones : " & iValor)
                            Case 7
                                'Advertencia espa cio de log admin
                                formResultado.lvResultado.Items.Add(" > Advertencia espacion de log admin.: " & iValor)
                            Case 9
                                'baudios  recibidos
                                If iValor = 3 Then sSerie = "9.600"
                                If iValor = 4 Then sSerie = "19.200"
                                If iValor = 5 Then sSerie = "38.400"
                                If iValor = 6 Then sSerie = "57.600"
                                If iValor = 7 Then sSerie = "115.200"
                                formResultado.lvResultado.Items.Add(" > Velocidad puerto serie: " + sSerie)
                            Case 10
                                ' paridad recibidos
                                If iValor = 0 Then sSerie = "sin control"
                                If iValor = 1 Then sSerie = "par"
                                If iValor = 2 Then sSerie = "impar"
                                formResultado.lvResultado.Items.Add(" > Control de paridad pueto serie: " + sSerie)
                            Case 11
                                ' bit de parada
                                If iValor = 0 Then sSerie = "1"
                                If iValor = 1 Then sSerie = "2"
                                formResultado.lvResultado.Items.Add(" > Bit de parada: " + sSerie)
                            Case 12
                                ' separador de fecha
                                If iValor = 0 Then sSerie = "/"
                                If iValor = 1 Then sSerie = "-"
                                formResultado.lvResultado.Items.Add(" > Separador de fecha: " + sSerie)
                            Case 13
                                'modo de Identificacion
                                If iValor = 0 Then sSerie = "FP o Tarjeta o Clave"
                                If iValor = 1 Then sSerie = "FP y Tarjeta"
                                If iValor = 2 Then sSerie = "FP y Clave"
                                If iValor = 3 Then sSerie = "Tarjeta y Clave"
                                If iValor = 4 Then sSerie = "FP y Tarjeta y Clave"
                                formResultado.lvResultado.Items.Add(" > Modo de identificacion: " + sSerie)
                            Case 14
                                'Operacion de cerradura
                                If iValor = 0 Then sSerie = "Cerrada"
                                If iValor = 1 Then sSerie = "Abierta"
                                If iValor = 2 Then sSerie = "Automatico"
                                formResultado.lvResultado.Items.Add(" > Operacion de cerradura: " + sSerie)
                            Case 15
                                ' sensor de puerta
                                If iValor = 0 Then sSerie = "Sin sensor"
                                If iValor = 1 Then sSerie = "Siempre abierto"
                                If iValor = 2 Then sSerie = "Siempre carrado"
                                formResultado.lvResultado.Items.Add(" > Tipo de sensor de puerta: " + sSerie)
                            Case 16
                                formResultado.lvResultado.Items.Add(" > Tiempo de apertura de puerta (min): " & iValor)
                            Case 17
                                'anti pass back
                                If iValor = 0 Then sSerie = "Desactivado"
                                If iValor = 1 Then sSerie = "Activo"
                                formResultado.lvResultado.Items.Add(" > Anti-passback: " + sSerie)
                            Case 19
                                'desplazamiento de luz dia.
                                formResultado.lvResultado.Items.Add(" > Desplazamiento de luz de dia: " & iValor)
                            Case 23
                                'foto real time
                                If iValor = 0 Then sSerie = "No"
                                If iValor = 1 Then sSerie = "Foto enrolada"
                                If iValor = 2 Then sSerie = "Foto tiempo real  ."
                                formResultado.lvResultado.Items.Add(" > Mostrar carama en tiempo real: " + sSerie)
                        End Select
                    End If
                Next

                'otro
                For i = 1 To 32
                    ' Same status indexes 1 to 7 as the SBXPC branch, read from abmFPClock.
                    If abmFPClock.GetDeviceStatus(iMachineNumber, i, iValor) Then
                        Select Case i
                            Case 1
                                formResultado.lvResultado.Items.Add(" > Administradores enrolados: " & iValor)
                            Case 2
                                formResultado.lvResultado.Items.Add(" > Personas enroladas: " & iValor)
                            Case 3
                                formResultado.lvResultado.Items.Add(" > Huellas enroladas: " & iValor)
                            Case 4
                                formResultado.lvResultado.Items.Add(" > Claves enroladas: " & iValor)
                            Case 5
                                formResultado.lvResultado.Items.Add(" > Cantidad logs administrativos: " & iValor)
                            Case 6
                                formResultado.lvResultado.Items.Add(" > Cantidad de registraciones: " & iValor)
                            Case 7
                                formResultado.lvResultado.Items.Add(" > Cantidad de tarjetas enroladas: " & iValor)
                        End Select
                    End If
                Next

                ' As above, each value is added to the list before sSerie is reused for the next
                ' one.
                abmFPClock.GetSerialNumber(iMachineNumber, sSerie)
                formResultado.lvResultado.Items.Add(" > Numero de serie: " + sSerie)
                abmFPClock.GetProductCode(iMachineNumber, sSerie)
                formResultado.lvResultado.Items.Add(" > Codigo de producto: " + sSerie)
                ' This driver closes its session with CloseCommPort, the counterpart of
                ' OpenCommPort.
                abmFPClock.CloseCommPort()

            End If


            ' Row shading for readability, applied after every row is in the list so the indexes
            ' are final.
            For i = 0 To formResultado.lvResultado.Items.Count - 1
                ' The header rows 0 to 2 are left plain; from index 3 on, rows for which fEsImpar
                ' returns True get a light gray background.
                If fEsImpar(i) And i > 2 Then
                    formResultado.lvResultado.Items(i).BackColor = Color.LightGray
                End If
            Next

            ' Shown modally, so the routine waits here until the user closes the dialog and only
            ' then restores the form at Salir.
            formResultado.ShowDialog()

        Else
            'error de conexion.
            oEquipo.GetLastError(iError)
            ' The code comes from oEquipo.GetLastError and replaces whatever value iError held
            ' before.
            MessageBox.Show("No se pudo establecer la comunicacion. Codigo: " & iError, "Verfique los datos y vuelva a intentar.", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        ' Skips the error handler on the normal path and goes straight to the cleanup.
        GoTo Salir

ErrorConexion:
        ' Error 13 is the type mismatch raised when a text box holds a value that cannot be
        ' converted; the CZKEM session is dropped before the message is shown.
        If Err.Number = 13 Then
            oEquipo.Disconnect()
            MsgBox("hay algun error de configuracion o el registrador no responde. Verifique y vuelvaa intentar.")
        Else
            ' Any other runtime error shows its number and description.
            MsgBox(Err.Number & " " & Err.Description)
        End If
        ' Resume Next continues after the failing statement, so the routine can go on and still
        ' reach the cleanup at Salir.
        Resume Next

Salir:
        ' Cleanup for both paths: restore the cursor, return focus to the recorder list and
        ' re-enable the panel disabled at the start.
        Cursor.Current = Cursors.Default
        Me.lvRegistradores.Select()
        Panel1.Enabled = True
    End Sub

End Class
End Namespace
