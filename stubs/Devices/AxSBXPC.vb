' Stands in for AxSBXPCLib.AxSBXPC, the ActiveX control of the SBXPC clocks that the designers
' place on forms, with only the members the program calls and the argument lists it passes. A
' plain Control: it opens no socket and no port, the clock is the text file that
' Dispositivos.MemoriaReloj describes (<ip>_<port>.txt or COM<n>.txt). All calls answer False,
' with error -1, while not connected.
' Backup numbers: 0 to 9 fingers, 10 password, 11 card, 17 face. SetEnrollData1 reads the
' template from the buffer the pointer shows: as many numbers as the program fills in it,
' 354 for a finger and 6917 for the face; GetEnrollData1 gives back the first of them.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Dispositivos

Namespace AxSBXPCLib

    Public Class AxSBXPC
        Inherits Control
        Implements ISupportInitialize

        Private Const cLARGO_HUELLA As Integer = 354
        Private Const cLARGO_ROSTRO As Integer = 6917
        Private Const cRESPALDO_ROSTRO As Integer = 17

        Private oReloj As New MemoriaReloj

        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' Puts the real control in .NET mode; nothing to do here.
        Public Sub DotNET()
        End Sub

        '---------------- connection and device control

        Public Function ConnectSerial(ByVal dwMachineNumber As Integer, ByVal dwCommPort As Integer, ByVal dwBaudRate As Integer) As Boolean
            Return oReloj.Conectar("COM" & dwCommPort)
        End Function

        Public Function ConnectTcpip(ByVal dwMachineNumber As Integer, ByVal lpszIPAddress As String, ByVal dwPortNumber As Integer, ByVal dwPassWord As Integer) As Boolean
            Return oReloj.Conectar(MemoriaReloj.NombreRed(lpszIPAddress, dwPortNumber))
        End Function

        Public Sub Disconnect()
            oReloj.Desconectar()
        End Sub

        Public Function EnableDevice(ByVal dwMachineNumber As Integer, ByVal bFlag As Integer) As Boolean
            Return oReloj.Conectado()
        End Function

        Public Function SetDeviceTime(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.PonerHora()
        End Function

        Public Function GetLastError(ByRef dwErrorCode As Integer) As Boolean
            dwErrorCode = oReloj.UltimoError
            Return True
        End Function

        ''' <summary>Status 7 is the number of cards; the rest as MemoriaReloj.LeerEstado.</summary>
        Public Function GetDeviceStatus(ByVal dwMachineNumber As Integer, ByVal dwStatus As Integer, ByRef dwValue As Integer) As Boolean
            Return oReloj.LeerEstado(dwStatus, dwValue, 7, 0)
        End Function

        Public Function GetDeviceInfo(ByVal dwMachineNumber As Integer, ByVal dwInfo As Integer, ByRef dwValue As Integer) As Boolean
            Return oReloj.LeerInfo(dwInfo, dwValue)
        End Function

        Public Function GetSerialNumber(ByVal dwMachineNumber As Integer, ByRef lpszSerialNumber As String) As Boolean
            Return oReloj.LeerDato("SerialNumber", lpszSerialNumber)
        End Function

        Public Function GetProductCode(ByVal dwMachineNumber As Integer, ByRef lpszProductCode As String) As Boolean
            Return oReloj.LeerDato("ProductCode", lpszProductCode)
        End Function

        '---------------- attendance records

        Public Function ReadAllGLogData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.LeerFichadas()
        End Function

        Public Function GetGeneralLogData(ByVal dwMachineNumber As Integer, ByRef dwTMachineNumber As Integer, ByRef dwEnrollNumber As Integer,
                                          ByRef dwEMachineNumber As Integer, ByRef dwVerifyMode As Integer, ByRef dwYear As Integer,
                                          ByRef dwMonth As Integer, ByRef dwDay As Integer, ByRef dwHour As Integer,
                                          ByRef dwMinute As Integer, ByRef dwSecond As Integer) As Boolean
            Dim f As MemoriaReloj.Fichada = oReloj.SiguienteFichada()
            If f Is Nothing Then Return False
            dwTMachineNumber = dwMachineNumber
            dwEnrollNumber = CInt(f.Id)
            dwEMachineNumber = dwMachineNumber
            dwVerifyMode = f.Verificacion
            MemoriaReloj.PartirFecha(f.Fecha, dwYear, dwMonth, dwDay, dwHour, dwMinute, dwSecond)
            Return True
        End Function

        Public Function EmptyGeneralLogData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.VaciarFichadas()
        End Function

        '---------------- users and templates

        Public Function ReadAllUserID(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.LeerUsuarios()
        End Function

        Public Function GetEnrollData1(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwBackupNumber As Integer,
                                       ByRef dwMachinePrivilege As Integer, ByRef dwEnrollData As Integer, ByRef dwPassWord As Integer) As Boolean
            Dim sDatos As String = ""
            If Not oReloj.LeerRespaldo(CStr(dwEnrollNumber), dwBackupNumber, dwMachinePrivilege, dwPassWord, sDatos) Then Return False
            Dim a() As Integer = MemoriaReloj.TextoANumeros(sDatos)
            If a.Length > 0 Then dwEnrollData = a(0)
            Return True
        End Function

        Public Function SetEnrollData1(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwBackupNumber As Integer,
                                       ByVal dwMachinePrivilege As Integer, ByVal dwEnrollData As IntPtr, ByVal dwPassWord As Integer) As Boolean
            Dim a() As Integer = {}
            If dwBackupNumber = cRESPALDO_ROSTRO Then
                ReDim a(cLARGO_ROSTRO - 1)
            ElseIf dwBackupNumber < 10 Then
                ReDim a(cLARGO_HUELLA - 1)
            End If
            If a.Length > 0 Then Marshal.Copy(dwEnrollData, a, 0, a.Length)
            Return oReloj.GrabarRespaldo(CStr(dwEnrollNumber), dwBackupNumber, dwMachinePrivilege, dwPassWord, MemoriaReloj.NumerosATexto(a), a.Length)
        End Function

        Public Function SetUserName(ByVal DeviceKind As Integer, ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer,
                                    ByVal dwEMachineNumber As Integer, ByRef ObjUserName As Object) As Boolean
            Return oReloj.GrabarNombre(CStr(dwEnrollNumber), MemoriaReloj.TextoDe(ObjUserName))
        End Function

        Public Function DeleteEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwEMachineNumber As Integer, ByVal dwBackupNumber As Integer) As Boolean
            Return oReloj.Borrar(CStr(dwEnrollNumber), dwBackupNumber)
        End Function

        Public Function EmptyEnrollData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.VaciarUsuarios()
        End Function

    End Class

End Namespace
