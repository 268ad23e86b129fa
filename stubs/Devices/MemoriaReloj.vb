' Stands in for the memory of an attendance clock, shared by the clock stand-ins
' (zkemkeeper.CZKEM, AxSBXPCLib.AxSBXPC, FP_CLOCKLib.FP_CLOCK). No socket or serial port is
' opened: each clock is one plain text file, and a clock is present when its file exists.
'
' Folder: the environment variable ALTEVEL_RELOJES, or else the folder "relojes" beside the exe
' (My.Application.Info.DirectoryPath).
' File name, from the address the program connects to:
'   network (Connect_Net, ConnectTcpip, SetIPAddress + OpenCommPort)  <ip>_<port>.txt   e.g. 192.168.1.201_4370.txt
'   serial  (Connect_Com, ConnectSerial: the COM port number;
'            OpenCommPort with no SetIPAddress before: the machine number)  COM<n>.txt   e.g. COM1.txt
'   USB     (Connect_USB: the machine number)                             USB<n>.txt    e.g. USB1.txt
'
' Content: one record a line, fields separated by "|". Blank lines and unknown kinds are ignored.
'   USER|id|name|password|privilege|card|enabled
'        id is the enroll number (numeric, or a string on TFT clocks); card is the card number
'        as an unsigned decimal, "" or 0 for none; password "" for none; enabled 1 or 0.
'   FP|id|finger|flag|template
'        finger 0-9. Template as text: the string the ZK calls send, or for SBXPC and FP_CLOCK
'        the template's numbers joined by "+" (a trailing "+" is allowed).
'   FACE|id|index|length|template
'        ZK: index 50, the face string and its length. SBXPC: index 17, numbers joined by "+".
'        FP_CLOCK: index 0, the photo's bytes joined by "+".
'   LOG|id|verify|inout|yyyy-MM-dd HH:mm:ss|workcode
'        one attendance record; workcode is also the event of FP_CLOCK.
'   TIME|yyyy-MM-dd HH:mm:ss
'        the clock's time, written by SetDeviceTime from the PC's clock.
'   DATO|key|value
'        what the clock reports about itself: SerialNumber, ProductCode, FirmwareVersion,
'        DeviceMAC, SDKVersion, TFT (1 = a TFT clock), SysOption:<option>, DeviceInfo:<n>,
'        DeviceStatus:<n>. A key not in the file answers "" or 0.
' The file is read when the program connects, and every change is written back to it at once,
' in the order DATO, TIME, USER, FP, FACE, LOG. Downloads walk the records in file order from
' the first, only after a Read... call (ReadAllUserID, ReadAllGLogData...): before it the Get...
' call answers False; at the end it answers False and the next one starts over. Reading an empty
' list, or a user or template that is not there, answers False with error 0; any call while not
' connected, or connecting to an absent clock, answers False with error -1.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Dispositivos

    Public Class MemoriaReloj

        Public Class Usuario
            Public Id As String
            Public Nombre As String = ""
            Public Clave As String = ""
            Public Privilegio As Integer
            Public Tarjeta As String = ""
            Public Habilitado As Boolean = True
        End Class

        Public Class Plantilla
            Public Id As String
            Public Indice As Integer
            ' FP: the flag; FACE: the length.
            Public Valor As Integer
            Public Datos As String = ""
        End Class

        Public Class Fichada
            Public Id As String
            Public Verificacion As Integer
            Public Modo As Integer
            Public Fecha As Date
            Public CodigoTrabajo As Integer
        End Class

        ' Error codes as the program's fDescripcionErrorCode reads them.
        Public Const cERROR_SIN_CONEXION As Integer = -1
        Public Const cERROR_SIN_DATO As Integer = 0

        Private Const cFORMATO_FECHA As String = "yyyy-MM-dd HH:mm:ss"

        Public UltimoError As Integer
        Public Usuarios As New List(Of Usuario)
        Public Huellas As New List(Of Plantilla)
        Public Rostros As New List(Of Plantilla)
        Public Fichadas As New List(Of Fichada)

        Private sArchivo As String
        Private sHora As String = ""
        Private dDatos As New Dictionary(Of String, String)
        Private iProximaFichada As Integer
        Private iProximoUsuario As Integer

        Public Shared Function Carpeta() As String
            Dim s As String = Environment.GetEnvironmentVariable("ALTEVEL_RELOJES")
            If String.IsNullOrEmpty(s) Then
                s = Path.Combine(My.Application.Info.DirectoryPath, "relojes")
            End If
            Return s
        End Function

        Public Shared Function NombreRed(ByVal ip As String, ByVal puerto As Integer) As String
            Return Trim(ip) & "_" & puerto
        End Function

        ''' <summary>Opens the clock named so; False (error -1) when its file is not there.</summary>
        Public Function Conectar(ByVal nombre As String) As Boolean
            Dim s As String = Path.Combine(Carpeta(), nombre & ".txt")
            sArchivo = Nothing
            If Not File.Exists(s) Then
                UltimoError = cERROR_SIN_CONEXION
                Return False
            End If
            Usuarios.Clear()
            Huellas.Clear()
            Rostros.Clear()
            Fichadas.Clear()
            dDatos.Clear()
            sHora = ""
            For Each sLinea As String In File.ReadAllLines(s)
                Dim c() As String = (sLinea & "||||||").Split("|"c)
                Select Case c(0).Trim
                    Case "USER"
                        Usuarios.Add(New Usuario With {.Id = c(1), .Nombre = c(2), .Clave = c(3), .Privilegio = Val(c(4)), .Tarjeta = c(5), .Habilitado = (c(6).Trim <> "0")})
                    Case "FP"
                        Huellas.Add(New Plantilla With {.Id = c(1), .Indice = Val(c(2)), .Valor = Val(c(3)), .Datos = c(4)})
                    Case "FACE"
                        Rostros.Add(New Plantilla With {.Id = c(1), .Indice = Val(c(2)), .Valor = Val(c(3)), .Datos = c(4)})
                    Case "LOG"
                        Fichadas.Add(New Fichada With {.Id = c(1), .Verificacion = Val(c(2)), .Modo = Val(c(3)),
                                     .Fecha = Date.ParseExact(c(4).Trim, cFORMATO_FECHA, CultureInfo.InvariantCulture), .CodigoTrabajo = Val(c(5))})
                    Case "TIME"
                        sHora = c(1)
                    Case "DATO"
                        dDatos(c(1)) = c(2)
                End Select
            Next
            sArchivo = s
            iProximaFichada = -1
            iProximoUsuario = -1
            Return True
        End Function

        Public Sub Desconectar()
            sArchivo = Nothing
        End Sub

        ''' <summary>True when connected; otherwise sets error -1, as a call to an unreachable clock.</summary>
        Public Function Conectado() As Boolean
            If sArchivo Is Nothing Then
                UltimoError = cERROR_SIN_CONEXION
                Return False
            End If
            Return True
        End Function

        Public Sub Guardar()
            Dim l As New List(Of String)
            For Each k As KeyValuePair(Of String, String) In dDatos
                l.Add("DATO|" & k.Key & "|" & k.Value)
            Next
            If sHora <> "" Then l.Add("TIME|" & sHora)
            For Each u As Usuario In Usuarios
                l.Add("USER|" & u.Id & "|" & u.Nombre & "|" & u.Clave & "|" & u.Privilegio & "|" & u.Tarjeta & "|" & If(u.Habilitado, "1", "0"))
            Next
            For Each p As Plantilla In Huellas
                l.Add("FP|" & p.Id & "|" & p.Indice & "|" & p.Valor & "|" & p.Datos)
            Next
            For Each p As Plantilla In Rostros
                l.Add("FACE|" & p.Id & "|" & p.Indice & "|" & p.Valor & "|" & p.Datos)
            Next
            For Each f As Fichada In Fichadas
                l.Add("LOG|" & f.Id & "|" & f.Verificacion & "|" & f.Modo & "|" & f.Fecha.ToString(cFORMATO_FECHA, CultureInfo.InvariantCulture) & "|" & f.CodigoTrabajo)
            Next
            File.WriteAllLines(sArchivo, l)
        End Sub

        ''' <summary>The user with that enroll number, or Nothing (error 0).</summary>
        Public Function BuscarUsuario(ByVal id As String) As Usuario
            If Not Conectado() Then Return Nothing
            Dim u As Usuario = Usuarios.Find(Function(x) x.Id = CStr(id))
            If u Is Nothing Then UltimoError = cERROR_SIN_DATO
            Return u
        End Function

        ''' <summary>The user to write to: the one with that enroll number, or a new one.</summary>
        Public Function UsuarioParaGrabar(ByVal id As String) As Usuario
            Dim u As Usuario = Usuarios.Find(Function(x) x.Id = CStr(id))
            If u Is Nothing Then
                u = New Usuario With {.Id = CStr(id)}
                Usuarios.Add(u)
            End If
            Return u
        End Function

        Public Shared Function BuscarPlantilla(ByVal lista As List(Of Plantilla), ByVal id As String, ByVal indice As Integer) As Plantilla
            Return lista.Find(Function(p) p.Id = CStr(id) And p.Indice = indice)
        End Function

        ''' <summary>The template at that index of a user, or Nothing (error 0).</summary>
        Public Function LeerPlantilla(ByVal lista As List(Of Plantilla), ByVal id As String, ByVal indice As Integer) As Plantilla
            If Not Conectado() Then Return Nothing
            Dim p As Plantilla = BuscarPlantilla(lista, id, indice)
            If p Is Nothing Then UltimoError = cERROR_SIN_DATO
            Return p
        End Function

        ''' <summary>Stores a fingerprint or face template of a user (created when absent), replacing the one at that index.</summary>
        Public Function GrabarPlantilla(ByVal lista As List(Of Plantilla), ByVal id As String, ByVal indice As Integer, ByVal valor As Integer, ByVal datos As String) As Boolean
            If Not Conectado() Then Return False
            UsuarioParaGrabar(id)
            Dim p As Plantilla = BuscarPlantilla(lista, id, indice)
            If p Is Nothing Then
                p = New Plantilla With {.Id = CStr(id), .Indice = indice}
                lista.Add(p)
            End If
            p.Valor = valor
            p.Datos = If(datos, "")
            Guardar()
            Return True
        End Function

        ''' <summary>Backup number 12 removes the user with all its templates; 0 to 9 removes that finger.</summary>
        Public Function Borrar(ByVal id As String, ByVal respaldo As Integer) As Boolean
            If BuscarUsuario(id) Is Nothing Then Return False
            If respaldo = 12 Then
                Usuarios.RemoveAll(Function(u) u.Id = CStr(id))
                Rostros.RemoveAll(Function(p) p.Id = CStr(id))
                Huellas.RemoveAll(Function(p) p.Id = CStr(id))
            Else
                If Huellas.RemoveAll(Function(p) p.Id = CStr(id) And p.Indice = respaldo) = 0 Then
                    UltimoError = cERROR_SIN_DATO
                    Return False
                End If
            End If
            Guardar()
            Return True
        End Function

        ''' <summary>Starts reading the records from the first; False (error 0) when there are none.</summary>
        Public Function LeerFichadas() As Boolean
            Return Empezar(Fichadas, iProximaFichada)
        End Function

        ''' <summary>The next record, or Nothing at the end (and the next read starts again).</summary>
        Public Function SiguienteFichada() As Fichada
            Return Siguiente(Fichadas, iProximaFichada)
        End Function

        Public Function LeerUsuarios() As Boolean
            Return Empezar(Usuarios, iProximoUsuario)
        End Function

        Public Function SiguienteUsuario() As Usuario
            Return Siguiente(Usuarios, iProximoUsuario)
        End Function

        ''' <summary>Starts a walk of lista from the first; False (error 0) when it is empty.</summary>
        Private Function Empezar(Of T)(ByVal lista As List(Of T), ByRef proximo As Integer) As Boolean
            If Not Conectado() Then Return False
            proximo = 0
            If lista.Count = 0 Then
                UltimoError = cERROR_SIN_DATO
                Return False
            End If
            Return True
        End Function

        ''' <summary>The next item of a walk of lista, or Nothing (error 0) before a walk starts and at the end, where it starts over.</summary>
        Public Function Siguiente(Of T As Class)(ByVal lista As List(Of T), ByRef proximo As Integer) As T
            If Not Conectado() Then Return Nothing
            If proximo < 0 OrElse proximo >= lista.Count Then
                If proximo >= 0 Then proximo = 0
                UltimoError = cERROR_SIN_DATO
                Return Nothing
            End If
            proximo += 1
            Return lista(proximo - 1)
        End Function

        Public Function VaciarFichadas() As Boolean
            If Not Conectado() Then Return False
            Fichadas.Clear()
            Guardar()
            Return True
        End Function

        Public Function VaciarHuellas() As Boolean
            If Not Conectado() Then Return False
            Huellas.Clear()
            Guardar()
            Return True
        End Function

        ''' <summary>Removes every user with its templates.</summary>
        Public Function VaciarUsuarios() As Boolean
            If Not Conectado() Then Return False
            Usuarios.Clear()
            Huellas.Clear()
            Rostros.Clear()
            Guardar()
            Return True
        End Function

        Public Function QuitarAdministradores() As Boolean
            If Not Conectado() Then Return False
            For Each u As Usuario In Usuarios
                u.Privilegio = 0
            Next
            Guardar()
            Return True
        End Function

        ''' <summary>Sets the clock's time from the PC's clock.</summary>
        Public Function PonerHora() As Boolean
            If Not Conectado() Then Return False
            sHora = Now.ToString(cFORMATO_FECHA, CultureInfo.InvariantCulture)
            Guardar()
            Return True
        End Function

        ''' <summary>Splits a record's time into the parts the SDK calls give.</summary>
        Public Shared Sub PartirFecha(ByVal d As Date, ByRef anio As Integer, ByRef mes As Integer, ByRef dia As Integer,
                                      ByRef hora As Integer, ByRef minuto As Integer, ByRef segundo As Integer)
            anio = d.Year
            mes = d.Month
            dia = d.Day
            hora = d.Hour
            minuto = d.Minute
            segundo = d.Second
        End Sub

        ''' <summary>A value the clock reports about itself (DATO line), "" when absent.</summary>
        Public Function Dato(ByVal clave As String) As String
            If dDatos.ContainsKey(clave) Then Return dDatos(clave)
            Return ""
        End Function

        Public Function LeerDato(ByVal clave As String, ByRef valor As String) As Boolean
            If Not Conectado() Then Return False
            valor = Dato(clave)
            Return True
        End Function

        Public Function LeerInfo(ByVal n As Integer, ByRef valor As Integer) As Boolean
            If Not Conectado() Then Return False
            valor = Val(Dato("DeviceInfo:" & n))
            Return True
        End Function

        ''' <summary>
        ''' Status n as the SDKs number it: 1 administrators, 2 users, 3 fingerprints, 4 passwords,
        ''' 6 records, the number of cards at indiceTarjetas and of faces at indiceRostros (0 for
        ''' none); any other from a DATO DeviceStatus:n line.
        ''' </summary>
        Public Function LeerEstado(ByVal n As Integer, ByRef valor As Integer, ByVal indiceTarjetas As Integer, ByVal indiceRostros As Integer) As Boolean
            If Not Conectado() Then Return False
            Dim i As Integer
            If n = 1 Then
                For Each u As Usuario In Usuarios
                    If u.Privilegio > 0 Then i += 1
                Next
            ElseIf n = 2 Then
                i = Usuarios.Count
            ElseIf n = 3 Then
                i = Huellas.Count
            ElseIf n = 4 Then
                For Each u As Usuario In Usuarios
                    If u.Clave <> "" Then i += 1
                Next
            ElseIf n = 6 Then
                i = Fichadas.Count
            ElseIf n = indiceTarjetas Then
                For Each u As Usuario In Usuarios
                    If TieneTarjeta(u) Then i += 1
                Next
            ElseIf n = indiceRostros Then
                i = Rostros.Count
            Else
                i = Val(Dato("DeviceStatus:" & n))
            End If
            valor = i
            Return True
        End Function

        ''' <summary>
        ''' SBXPC and FP_CLOCK number what a user holds by backup number: 0 to 9 the fingers, 10
        ''' the password and 11 the card (both carried in the password argument), 17 the face.
        ''' Gives the user's privilege, and the password or card in clave, or the template in
        ''' datos; False (error 0) when the user does not hold it.
        ''' </summary>
        Public Function LeerRespaldo(ByVal id As String, ByVal respaldo As Integer, ByRef privilegio As Integer, ByRef clave As Integer, ByRef datos As String) As Boolean
            Dim u As Usuario = BuscarUsuario(id)
            If u Is Nothing Then Return False
            Dim bHay As Boolean
            Dim p As Plantilla = Nothing
            Select Case respaldo
                Case 10
                    bHay = (u.Clave <> "")
                    If bHay Then clave = CInt(u.Clave)
                Case 11
                    bHay = TieneTarjeta(u)
                    If bHay Then clave = TarjetaConSigno(u)
                Case 17
                    p = BuscarPlantilla(Rostros, id, respaldo)
                Case Else
                    p = BuscarPlantilla(Huellas, id, respaldo)
            End Select
            If p IsNot Nothing Then
                datos = p.Datos
                bHay = True
            End If
            If Not bHay Then
                UltimoError = cERROR_SIN_DATO
                Return False
            End If
            privilegio = u.Privilegio
            Return True
        End Function

        ''' <summary>Writes a backup number as LeerRespaldo reads it, with the user's privilege; a face keeps its length.</summary>
        Public Function GrabarRespaldo(ByVal id As String, ByVal respaldo As Integer, ByVal privilegio As Integer, ByVal clave As Integer, ByVal datos As String, ByVal largo As Integer) As Boolean
            If Not Conectado() Then Return False
            Dim u As Usuario = UsuarioParaGrabar(id)
            u.Privilegio = privilegio
            Select Case respaldo
                Case 10
                    u.Clave = CStr(clave)
                Case 11
                    u.Tarjeta = TarjetaSinSigno(clave)
                Case 17
                    GrabarPlantilla(Rostros, id, respaldo, largo, datos)
                Case Else
                    GrabarPlantilla(Huellas, id, respaldo, 1, datos)
            End Select
            Guardar()
            Return True
        End Function

        Public Function GrabarNombre(ByVal id As String, ByVal nombre As String) As Boolean
            If Not Conectado() Then Return False
            UsuarioParaGrabar(id).Nombre = If(nombre, "")
            Guardar()
            Return True
        End Function

        Public Shared Function TieneTarjeta(ByVal u As Usuario) As Boolean
            Return Val(u.Tarjeta) <> 0
        End Function

        ''' <summary>A card as the 32-bit devices carry it: above 2147483647 it comes out negative.</summary>
        Public Shared Function TarjetaConSigno(ByVal u As Usuario) As Integer
            Dim l As Long = Val(u.Tarjeta)
            If l > Integer.MaxValue Then l -= 4294967296L
            Return CInt(l)
        End Function

        ''' <summary>The card number of a 32-bit value, negative ones read as unsigned.</summary>
        Public Shared Function TarjetaSinSigno(ByVal i As Integer) As String
            Dim l As Long = i
            If l < 0 Then l += 4294967296L
            Return l.ToString
        End Function

        ''' <summary>What a COM call would receive: the value inside a VariantWrapper, or the value itself.</summary>
        Public Shared Function Desenvolver(ByVal o As Object) As Object
            If TypeOf o Is VariantWrapper Then Return CType(o, VariantWrapper).WrappedObject
            Return o
        End Function

        Public Shared Function TextoDe(ByVal o As Object) As String
            o = Desenvolver(o)
            If o Is Nothing Then Return ""
            Return CStr(o)
        End Function

        ''' <summary>Numbers joined by "+", the way the program itself keeps these templates.</summary>
        Public Shared Function NumerosATexto(ByVal a As IEnumerable(Of Integer)) As String
            Return String.Join("+", a)
        End Function

        Public Shared Function TextoANumeros(ByVal s As String) As Integer()
            Dim l As New List(Of Integer)
            For Each p As String In s.Split("+"c)
                If p.Trim <> "" Then l.Add(CInt(p))
            Next
            Return l.ToArray
        End Function

    End Class

End Namespace
