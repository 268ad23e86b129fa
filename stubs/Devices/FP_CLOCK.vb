' Stands in for FP_CLOCKLib.FP_CLOCK, the SDK object of the FP and VL clocks, with the
' signatures of FP_CLOCKLib (_DFP_CLOCK) for the methods the program calls. It is a class
' here, declared in source so that it is used instead of the interop's COM class, which Mono
' cannot create. It opens no socket and no port: the clock is the text file that
' Dispositivos.MemoriaReloj describes, <ip>_<port>.txt after SetIPAddress, or COM<n>.txt (n the
' machine number) when OpenCommPort comes with no address set. All calls answer False, with
' error -1, while the port is not open.
' Backup numbers: 0 to 9 fingers (the template's numbers, as the int array the program wraps in
' a VariantWrapper), 10 password and 11 card (in the password argument). The photo is kept as
' face index 0, its bytes joined by "+".
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Dispositivos

Namespace FP_CLOCKLib

    Public Class FP_CLOCK

        Private Const cINDICE_FOTO As Integer = 0

        Private oReloj As New MemoriaReloj
        Private sIP As String
        Private iPuerto As Integer
        ' What ReadAllUserID found, one row for each user and backup number, and the next row.
        Private lRegistros As New List(Of Tuple(Of MemoriaReloj.Usuario, Integer))
        Private iRegistro As Integer

        '---------------- connection and device control

        Public Function SetIPAddress(ByRef lpszIPAddress As String, ByVal dwPortNumber As Integer, ByVal dwPassWord As Integer) As Boolean
            ' Password is stored nowhere and never checked; the address and port are only kept for
            ' OpenCommPort, so this call answers True even when no clock file exists, whereas the
            ' SDK sends the password to the clock when connecting.
            sIP = lpszIPAddress
            iPuerto = dwPortNumber
            Return True
        End Function

        Public Function OpenCommPort(ByVal dwMachineNumber As Integer) As Boolean
            If sIP Is Nothing Then Return oReloj.Conectar("COM" & dwMachineNumber)
            Return oReloj.Conectar(MemoriaReloj.NombreRed(sIP, iPuerto))
        End Function

        Public Sub CloseCommPort()
            oReloj.Desconectar()
        End Sub

        ''' <summary>
        ''' bFlag is ignored: this stub only reports whether the clock file is open and never locks
        ''' or unlocks anything, while the SDK call uses the flag to disable or enable the clock's
        ''' own keypad and sensor during a transfer.
        ''' </summary>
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

        Public Function GetGeneralLogDataWithSecond(ByVal dwMachineNumber As Integer, ByRef dwTMachineNumber As Integer, ByRef dwEnrollNumber As Integer,
                                                    ByRef dwEMachineNumber As Integer, ByRef dwVerifyMode As Integer, ByRef dwInout As Integer,
                                                    ByRef dwEvent As Integer, ByRef dwYear As Integer, ByRef dwMonth As Integer,
                                                    ByRef dwDay As Integer, ByRef dwHour As Integer, ByRef dwMinute As Integer,
                                                    ByRef dwSecond As Integer) As Boolean
            Dim f As MemoriaReloj.Fichada = oReloj.SiguienteFichada()
            If f Is Nothing Then Return False
            dwTMachineNumber = dwMachineNumber
            dwEnrollNumber = CInt(f.Id)
            dwEMachineNumber = dwMachineNumber
            dwVerifyMode = f.Verificacion
            dwInout = f.Modo
            dwEvent = f.CodigoTrabajo
            MemoriaReloj.PartirFecha(f.Fecha, dwYear, dwMonth, dwDay, dwHour, dwMinute, dwSecond)
            Return True
        End Function

        Public Function EmptyGeneralLogData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.VaciarFichadas()
        End Function

        '---------------- users and templates

        ''' <summary>Lists, user by user, the fingers held, then 10 for a password and 11 for a card.</summary>
        Public Function ReadAllUserID(ByVal dwMachineNumber As Integer) As Boolean
            If Not oReloj.LeerUsuarios() Then Return False
            lRegistros.Clear()
            iRegistro = 0
            For Each u As MemoriaReloj.Usuario In oReloj.Usuarios
                For Each p As MemoriaReloj.Plantilla In oReloj.Huellas
                    If p.Id = u.Id Then lRegistros.Add(Tuple.Create(u, p.Indice))
                Next
                If u.Clave <> "" Then lRegistros.Add(Tuple.Create(u, 10))
                If MemoriaReloj.TieneTarjeta(u) Then lRegistros.Add(Tuple.Create(u, 11))
            Next
            Return True
        End Function

        Public Function GetAllUserID(ByVal dwMachineNumber As Integer, ByRef dwEnrollNumber As Integer, ByRef dwEMachineNumber As Integer,
                                     ByRef dwBackupNumber As Integer, ByRef dwMachinePrivilege As Integer, ByRef dwEnable As Integer) As Boolean
            Dim r As Tuple(Of MemoriaReloj.Usuario, Integer) = oReloj.Siguiente(lRegistros, iRegistro)
            If r Is Nothing Then Return False
            dwEnrollNumber = CInt(r.Item1.Id)
            dwEMachineNumber = dwMachineNumber
            dwBackupNumber = r.Item2
            dwMachinePrivilege = r.Item1.Privilegio
            dwEnable = If(r.Item1.Habilitado, 1, 0)
            Return True
        End Function

        Public Function GetEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwEMachineNumber As Integer,
                                      ByVal dwBackupNumber As Integer, ByRef dwMachinePrivilege As Integer,
                                      ByRef dwEnrollData As Object, ByRef dwPassWord As Integer) As Boolean
            Dim sDatos As String = Nothing
            If Not oReloj.LeerRespaldo(CStr(dwEnrollNumber), dwBackupNumber, dwMachinePrivilege, dwPassWord, sDatos) Then Return False
            If sDatos IsNot Nothing Then dwEnrollData = MemoriaReloj.TextoANumeros(sDatos)
            Return True
        End Function

        Public Function SetEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwEMachineNumber As Integer,
                                      ByVal dwBackupNumber As Integer, ByVal dwMachinePrivilege As Integer,
                                      ByRef dwEnrollData As Object, ByVal dwPassWord As Integer) As Boolean
            Dim l As New List(Of Integer)
            If dwBackupNumber < 10 Then
                For Each o As Object In CType(MemoriaReloj.Desenvolver(dwEnrollData), IEnumerable)
                    l.Add(CInt(o))
                Next
            End If
            Return oReloj.GrabarRespaldo(CStr(dwEnrollNumber), dwBackupNumber, dwMachinePrivilege, dwPassWord, MemoriaReloj.NumerosATexto(l), l.Count)
        End Function

        Public Function DeleteEnrollData(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwEMachineNumber As Integer, ByVal dwBackupNumber As Integer) As Boolean
            Return oReloj.Borrar(CStr(dwEnrollNumber), dwBackupNumber)
        End Function

        Public Function EmptyEnrollData(ByVal dwMachineNumber As Integer) As Boolean
            Return oReloj.VaciarUsuarios()
        End Function

        Public Function GetUserName(ByVal DeviceKind As Integer, ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer,
                                    ByVal dwEMachineNumber As Integer, ByRef lpszUserName As Object) As Boolean
            Dim u As MemoriaReloj.Usuario = oReloj.BuscarUsuario(CStr(dwEnrollNumber))
            If u Is Nothing Then Return False
            lpszUserName = u.Nombre
            Return True
        End Function

        Public Function SetUserName(ByVal DeviceKind As Integer, ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer,
                                    ByVal dwEMachineNumber As Integer, ByRef lpszUserName As Object) As Boolean
            Return oReloj.GrabarNombre(CStr(dwEnrollNumber), MemoriaReloj.TextoDe(lpszUserName))
        End Function

        ''' <summary>Copies the photo's bytes to the program's buffer and gives their number.</summary>
        Public Function GetEnrollPhotoCS(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByRef dwPhotoSize As Integer, ByVal dwEnrollPhoto As IntPtr) As Boolean
            If oReloj.BuscarUsuario(CStr(dwEnrollNumber)) Is Nothing Then Return False
            Dim p As MemoriaReloj.Plantilla = oReloj.LeerPlantilla(oReloj.Rostros, CStr(dwEnrollNumber), cINDICE_FOTO)
            If p Is Nothing Then Return False
            Dim b() As Byte = Array.ConvertAll(MemoriaReloj.TextoANumeros(p.Datos), Function(i) CByte(i))
            Marshal.Copy(b, 0, dwEnrollPhoto, b.Length)
            dwPhotoSize = b.Length
            Return True
        End Function

        Public Function SetEnrollPhotoCS(ByVal dwMachineNumber As Integer, ByVal dwEnrollNumber As Integer, ByVal dwPhotoSize As Integer, ByVal dwEnrollPhoto As IntPtr) As Boolean
            If Not oReloj.Conectado() Then Return False
            Dim b(dwPhotoSize - 1) As Byte
            Marshal.Copy(dwEnrollPhoto, b, 0, dwPhotoSize)
            Return oReloj.GrabarPlantilla(oReloj.Rostros, CStr(dwEnrollNumber), cINDICE_FOTO, dwPhotoSize, MemoriaReloj.NumerosATexto(Array.ConvertAll(b, Function(x) CInt(x))))
        End Function

    End Class

End Namespace
