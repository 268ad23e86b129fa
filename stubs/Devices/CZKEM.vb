' Stands in for zkemkeeper.CZKEM, the SDK object of the ZK clocks (B/W and TFT), with only the
' members the program calls and the argument lists it passes. It opens no socket and no port:
' the clock is the text file that Dispositivos.MemoriaReloj describes (<ip>_<port>.txt,
' COM<n>.txt or USB<n>.txt). All calls answer False, with error -1, while not connected.
' The card number works as the SDK's does: Get(SSR_)UserInfo, GetAllUserInfo and
' SSR_GetAllUserInfo stage the user's card, CardNumber(0) (also the default property and
' Value(0)) and SetStrCardNumber change the staged card, and the next (SSR_)SetUserInfo stores
' it with the user. With nothing staged, (SSR_)SetUserInfo keeps the user's card.
Imports Dispositivos

Namespace zkemkeeper

    Public Class CZKEM

        Private oReloj As New MemoriaReloj
        Private sTarjeta As String

        ' Set to 1 by the program before the string template calls; templates are kept as the
        ' text they are sent in.
        Public Property BASE64 As Integer

        Default Public Property CardNumber(ByVal Index As Integer) As Long
            Get
                Return Val(If(sTarjeta, ""))
            End Get
            Set(ByVal value As Long)
                sTarjeta = value.ToString
            End Set
        End Property

        Public Property Value(ByVal Index As Integer) As Long
            Get
                Return CardNumber(Index)
            End Get
            Set(ByVal valor As Long)
                CardNumber(Index) = valor
            End Set
        End Property

        '---------------- connection and device control

        Public Function SetCommPassword(ByVal CommKey As Integer) As Boolean
            ' CommKey is ignored and True is returned. In the SDK the key is kept and used by the
            ' next Connect call, which fails when it does not match the clock's key.
            Return True
        End Function

        Public Function Connect_Net(ByVal IPAdd As String, ByVal Portl As Integer) As Boolean
            Return oReloj.Conectar(MemoriaReloj.NombreRed(IPAdd, Portl))
        End Function

        Public Function Connect_Com(ByVal ComPort As Integer, ByVal MachineNumber As Integer, ByVal BaudRate As Integer) As Boolean
            Return oReloj.Conectar("COM" & ComPort)
        End Function

        Public Function Connect_USB(ByVal MachineNumber As Integer) As Boolean
            Return oReloj.Conectar("USB" & MachineNumber)
        End Function

        Public Sub Disconnect()
            oReloj.Desconectar()
        End Sub

        ''' <summary>
        ''' bFlag is ignored and only the connection state is returned. In the SDK, False locks the
        ''' clock's keypad and screen, and True unlocks them.
        ''' </summary>
        Public Function EnableDevice(ByVal dwMachineNumber As Integer, ByVal bFlag As Boolean) As Boolean
            Return oReloj.Conectado()
        End Function

        ''' <summary>
        ''' Does nothing beyond reporting the connection state. In the SDK this makes the clock
        ''' reload its changed data.
        ''' </summary>
        Public Function RefreshData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.Conectado()
        End Function

        ''' <summary>
        ''' Does nothing beyond reporting the connection state; the clock file stays connected. In
        ''' the SDK this reboots the clock.
        ''' </summary>
        Public Function RestartDevice(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.Conectado()
        End Function

        Public Function SetDeviceTime(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.PonerHora()
        End Function

        Public Function ClearAdministrators(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.QuitarAdministradores()
        End Function

        ''' <summary>1 records, 2 fingerprint templates, 4 operation records (none are kept), 5 users.</summary>
        Public Function ClearData(ByVal dwMachineNumber As Integer, ByVal DataFlag As Integer) As Boolean
            Select Case DataFlag
                Case 1
                    Return oReloj.VaciarFichadas()
                Case 2
                    Return oReloj.VaciarHuellas()
                Case 5
                    Return oReloj.VaciarUsuarios()
            End Select
            Return oReloj.Conectado()
        End Function

        Public Function ClearGLog(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.VaciarFichadas()
        End Function

        Public Function IsTFTMachine(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.Conectado() AndAlso oReloj.Dato("TFT") = "1"
        End Function

        '---------------- device information

        Public Function GetLastError(ByRef dwErrorCode As Integer) As Boolean
            dwErrorCode = oReloj.UltimoError
            Return True
        End Function

        ''' <summary>Status 21 is the number of faces; the rest as MemoriaReloj.LeerEstado.</summary>
        Public Function GetDeviceStatus(ByVal dwMachineNumber As Integer, ByVal dwStatus As Integer, ByRef dwValue As Integer) As Boolean
            Return oReloj.LeerEstado(dwStatus, dwValue, 0, 21)
        End Function

        Public Function GetDeviceInfo(ByVal dwMachineNumber As Integer, ByVal dwInfo As Integer, ByRef dwValue As Integer) As Boolean
            Return oReloj.LeerInfo(dwInfo, dwValue)
        End Function

        Public Function GetSerialNumber(ByVal dwMachineNumber As Integer, ByRef dwSerialNumber As String) As Boolean
            Return oReloj.LeerDato("SerialNumber", dwSerialNumber)
        End Function

        Public Function GetProductCode(ByVal dwMachineNumber As Integer, ByRef lpszProductCode As String) As Boolean
            Return oReloj.LeerDato("ProductCode", lpszProductCode)
        End Function

        Public Function GetFirmwareVersion(ByVal dwMachineNumber As Integer, ByRef strVersion As String) As Boolean
            Return oReloj.LeerDato("FirmwareVersion", strVersion)
        End Function

        Public Function GetDeviceMAC(ByVal dwMachineNumber As Integer, ByRef sMAC As String) As Boolean
            Return oReloj.LeerDato("DeviceMAC", sMAC)
        End Function

        ''' <summary>
        ''' Here the version is read from the connected clock's file, so it fails while not
        ''' connected. The SDK reports its own version with no clock connected.
        ''' </summary>
        Public Function GetSDKVersion(ByRef strVersion As String) As Boolean
            Return oReloj.LeerDato("SDKVersion", strVersion)
        End Function

        Public Function GetSysOption(ByVal dwMachineNumber As Integer, ByVal [Option] As String, ByRef Value As String) As Boolean
            Return oReloj.LeerDato("SysOption:" & [Option], Value)
        End Function

        '---------------- attendance records

        Public Function ReadAllGLogData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.LeerFichadas()
        End Function

        Public Function ReadGeneralLogData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.LeerFichadas()
        End Function

        Public Function GetGeneralLogData(ByVal dwMachineNumber As Integer, ByRef dwTMachineNumber As Integer, ByRef dwEnrollNumber As Integer,
                                          ByRef dwEMachineNumber As Integer, ByRef dwVerifyMode As Integer, ByRef dwInOutMode As Integer,
                                          ByRef dwYear As Integer, ByRef dwMonth As Integer, ByRef dwDay As Integer,
                                          ByRef dwHour As Integer, ByRef dwMinute As Integer) As Boolean
            Dim sId As String = ""
            Dim iSegundo, iCodigo As Integer
            If Not SSR_GetGeneralLogData(dwMachineNumber, sId, dwVerifyMode, dwInOutMode, dwYear, dwMonth, dwDay, dwHour, dwMinute, iSegundo, iCodigo) Then Return False
            dwTMachineNumber = dwMachineNumber
            dwEnrollNumber = CInt(sId)
            dwEMachineNumber = dwMachineNumber
            Return True
        End Function

        Public Function SSR_GetGeneralLogData(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As String, ByRef dwVerifyMode As Integer,
                                              ByRef dwInOutMode As Integer, ByRef dwYear As Integer, ByRef dwMonth As Integer,
                                              ByRef dwDay As Integer, ByRef dwHour As Integer, ByRef dwMinute As Integer,
                                              ByRef dwSecond As Integer, ByRef dwWorkCode As Integer) As Boolean
            Dim f As MemoriaReloj.Fichada = oReloj.SiguienteFichada()
            If f Is Nothing Then Return False
            dwEnrollNumber = f.Id
            dwVerifyMode = f.Verificacion
            dwInOutMode = f.Modo
            MemoriaReloj.PartirFecha(f.Fecha, dwYear, dwMonth, dwDay, dwHour, dwMinute, dwSecond)
            dwWorkCode = f.CodigoTrabajo
            Return True
        End Function

        '---------------- users

        Public Function ReadAllUserID(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.LeerUsuarios()
        End Function

        Public Function GetAllUserInfo(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As Integer, ByRef Name As String,
                                       ByRef Password As String, ByRef Privilege As Integer, ByRef Enabled As Boolean) As Boolean
            Dim sId As String = ""
            If Not SSR_GetAllUserInfo(dwMachineNumber, sId, Name, Password, Privilege, Enabled) Then Return False
            dwEnrollNumber = CInt(sId)
            Return True
        End Function

        Public Function SSR_GetAllUserInfo(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As String, ByRef Name As String,
                                           ByRef Password As String, ByRef Privilege As Integer, ByRef Enabled As Boolean) As Boolean
            Dim u As MemoriaReloj.Usuario = oReloj.SiguienteUsuario()
            If u Is Nothing Then Return False
            dwEnrollNumber = u.Id
            LeerUsuario(u, Name, Password, Privilege, Enabled)
            Return True
        End Function

        Public Function GetUserInfo(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByRef Name As String,
                                    ByRef Password As String, ByRef Privilege As Integer, ByRef Enabled As Boolean) As Boolean
            Return SSR_GetUserInfo(dwMachineNumber, CStr(dwEnrollNumber), Name, Password, Privilege, Enabled)
        End Function

        Public Function SSR_GetUserInfo(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByRef Name As String,
                                        ByRef Password As String, ByRef Privilege As Integer, ByRef Enabled As Boolean) As Boolean
            Dim u As MemoriaReloj.Usuario = oReloj.BuscarUsuario(dwEnrollNumber)
            If u Is Nothing Then Return False
            LeerUsuario(u, Name, Password, Privilege, Enabled)
            Return True
        End Function

        Private Sub LeerUsuario(ByVal u As MemoriaReloj.Usuario, ByRef Name As String, ByRef Password As String, ByRef Privilege As Integer, ByRef Enabled As Boolean)
            Name = u.Nombre
            Password = u.Clave
            Privilege = u.Privilegio
            Enabled = u.Habilitado
            sTarjeta = u.Tarjeta
        End Sub

        Public Function SetUserInfo(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal Name As String,
                                    ByVal Password As String, ByVal Privilege As Integer, ByVal Enabled As Boolean) As Boolean
            Return SSR_SetUserInfo(dwMachineNumber, CStr(dwEnrollNumber), Name, Password, Privilege, Enabled)
        End Function

        Public Function SSR_SetUserInfo(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal Name As String,
                                        ByVal Password As String, ByVal Privilege As Integer, ByVal Enabled As Boolean) As Boolean
            If Not oReloj.Conectado() Then Return False
            Dim u As MemoriaReloj.Usuario = oReloj.UsuarioParaGrabar(dwEnrollNumber)
            u.Nombre = If(Name, "")
            u.Clave = If(Password, "")
            u.Privilegio = Privilege
            u.Habilitado = Enabled
            If sTarjeta IsNot Nothing Then u.Tarjeta = sTarjeta
            sTarjeta = Nothing
            oReloj.Guardar()
            Return True
        End Function

        Public Function DeleteEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwEMachineNumber As Integer, ByVal dwBackupNumber As Integer) As Boolean
            Return oReloj.Borrar(CStr(dwEnrollNumber), dwBackupNumber)
        End Function

        Public Function SSR_DeleteEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal dwBackupNumber As Integer) As Boolean
            Return oReloj.Borrar(dwEnrollNumber, dwBackupNumber)
        End Function

        Public Function GetStrCardNumber(ByRef ACardNumber As String) As Boolean
            ACardNumber = If(sTarjeta, "")
            Return True
        End Function

        Public Function SetStrCardNumber(ByVal ACardNumber As String) As Boolean
            sTarjeta = ACardNumber
            Return True
        End Function

        '---------------- fingerprint and face templates

        Public Function GetUserTmpExStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal dwFingerIndex As Integer,
                                        ByRef Flag As Integer, ByRef TmpData As String, ByRef TmpLength As Integer) As Boolean
            Dim p As MemoriaReloj.Plantilla = oReloj.LeerPlantilla(oReloj.Huellas, dwEnrollNumber, dwFingerIndex)
            If p Is Nothing Then Return False
            Flag = p.Valor
            TmpData = p.Datos
            TmpLength = p.Datos.Length
            Return True
        End Function

        Public Function SetUserTmpExStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal dwFingerIndex As Integer,
                                        ByVal Flag As Integer, ByVal TmpData As String) As Boolean
            Return oReloj.GrabarPlantilla(oReloj.Huellas, dwEnrollNumber, dwFingerIndex, Flag, TmpData)
        End Function

        ''' <summary>The older call, without a flag: the template is stored as a valid one (flag 1).</summary>
        Public Function SetUserTmpStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwFingerIndex As Integer, ByVal TmpData As String) As Boolean
            Return SetUserTmpExStr(dwMachineNumber, CStr(dwEnrollNumber), dwFingerIndex, 1, TmpData)
        End Function

        Public Function GetUserFaceStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal dwFaceIndex As Integer,
                                       ByRef TmpData As String, ByRef TmpLength As Integer) As Boolean
            Dim p As MemoriaReloj.Plantilla = oReloj.LeerPlantilla(oReloj.Rostros, dwEnrollNumber, dwFaceIndex)
            If p Is Nothing Then Return False
            TmpData = p.Datos
            TmpLength = p.Valor
            Return True
        End Function

        Public Function SetUserFaceStr(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As String, ByVal dwFaceIndex As Integer,
                                       ByVal TmpData As String, ByVal TmpLength As Integer) As Boolean
            Return oReloj.GrabarPlantilla(oReloj.Rostros, dwEnrollNumber, dwFaceIndex, TmpLength, TmpData)
        End Function

    End Class

End Namespace
