Imports System.IO
Imports System.Net
Imports System.Globalization

Namespace AlteVel
''' <summary>
''' Shared helpers: times as minutes since midnight, yyyyMMdd dates, row shading, serial ports,
''' clock model names, punch ordering, schedule texts, the exception log and the FTP upload.
''' </summary>
Public Module Funciones

    ''' <summary>
    ''' Minutes since midnight to "HH:MM" (825 gives "13:45"). -9999 (no time) gives "". Values
    ''' moved off the day by +-1440 are shown as the clock time they stand for (-120 gives "22:00").
    ''' </summary>
    Public Function fHoraIntStr(ByVal hora As Long) As String
        If hora <= -9999 Then Return ""
        hora = hora Mod 1440
        If hora < 0 Then hora += 1440
        Return Format(hora \ 60, "00") & ":" & Format(hora Mod 60, "00")
    End Function

    ''' <summary>
    ''' "HH:MM" or "HH:MM:SS" to minutes since midnight ("13:45" gives 825; seconds are dropped).
    ''' Text that is no valid time gives -9999.
    ''' </summary>
    Public Function fHoraStrInt(ByVal hora As String) As Integer
        Dim partes() As String
        Dim h, m As Integer

        If hora Is Nothing Then Return -9999
        partes = Split(Trim(hora), ":")
        If partes.Length < 2 Then Return -9999
        If Not Integer.TryParse(partes(0), h) Or Not Integer.TryParse(partes(1), m) Then Return -9999
        If h < 0 Or h > 23 Or m < 0 Or m > 59 Then Return -9999
        Return h * 60 + m
    End Function

    ''' <summary>
    ''' "dd/MM/yyyy HH:mm:ss" moved back by minutos, in the same shape: ("01/03/2024 00:10:00", 15)
    ''' gives "29/02/2024 23:55:00". Characters 12 to 16 of the result are its HH:mm.
    ''' </summary>
    Public Function fCalcularFechaHoraDesdeStr(ByVal fechaHora As String, ByVal minutos As Integer) As String
        Dim dFecha As Date

        dFecha = Date.ParseExact(Mid(fechaHora, 1, 10), "dd/MM/yyyy", CultureInfo.InvariantCulture)
        dFecha = dFecha.AddMinutes(fHoraStrInt(Mid(fechaHora, 12, 5)) - minutos)
        dFecha = dFecha.AddSeconds(Val(Mid(fechaHora, 18, 2)))
        Return dFecha.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' True for an odd number. Lists shade their odd rows with it.
    ''' </summary>
    Public Function fEsImpar(ByVal numero As Long) As Boolean
        Return numero Mod 2 <> 0
    End Function

    ''' <summary>
    ''' Serial port text to its number: "COM3" gives 3. Text without a number (such as "Elija")
    ''' gives 0.
    ''' </summary>
    Public Function fNumeroPuerto(ByVal serie As String) As Integer
        Dim s As String = Trim(serie)
        If UCase(Left(s, 3)) = "COM" Then s = Mid(s, 4)
        Return CInt(Val(s))
    End Function

    ''' <summary>
    ''' Clock model code (id_tipo_reloj) to the model name shown on screen: "8" gives "ZK - BW",
    ''' "11" gives "Cronos FC". Unknown codes give "Otro Modelo".
    ''' </summary>
    Public Function fTextoModelo(ByVal modelo As String) As String
        Select Case Trim(modelo)
            Case CStr(mOPTUM)
                Return msgOPTUM
            Case CStr(mCHK2)
                Return msgCHK2
            Case CStr(mRUGBY)
                Return msgRUGBY
            Case CStr(mTEMPUS)
                Return msgTEMPUS
            Case CStr(mPE)
                Return msgPE
            Case CStr(mTFT)
                Return msgTFT
            Case CStr(mBW)
                Return msgBW
            Case CStr(mCHK3)
                Return msgCHK3
            Case CStr(mCHK34)
                Return msgCHK34
            Case CStr(mSBXPC)
                Return msgSBXPC
            Case CStr(mFPCLOCK)
                Return msgFP_CLOCK
            Case CStr(mFPVL)
                Return msgFP_VL
            Case Else
                Return "Otro Modelo"
        End Select
    End Function

    ''' <summary>
    ''' yyyyMMdd plus one day: "20240228" gives "20240229".
    ''' </summary>
    Public Function fSumarDia(ByVal fecha As String) As String
        Return Date.ParseExact(fecha, "yyyyMMdd", CultureInfo.InvariantCulture).AddDays(1).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' yyyyMMdd minus one day: "20240301" gives "20240229".
    ''' </summary>
    Public Function fDescontarDia(ByVal fecha As String) As String
        Return Date.ParseExact(fecha, "yyyyMMdd", CultureInfo.InvariantCulture).AddDays(-1).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The punches in time order: by Fecha (yyyyMMdd) and, within a day, by Hora. Punches with the
    ''' same date and time keep their order. Entries and exits are then taken by position.
    ''' </summary>
    Public Function fOrdenarFichadas(ByVal fichadas As List(Of cFichada)) As List(Of cFichada)
        Dim lista As New List(Of cFichada)
        Dim i, j As Integer

        For i = 0 To fichadas.Count - 1
            j = lista.Count
            Do While j > 0 AndAlso fCompararFichadas(lista(j - 1), fichadas(i)) > 0
                j -= 1
            Loop
            lista.Insert(j, fichadas(i))
        Next
        Return lista
    End Function

    Private Function fCompararFichadas(ByVal a As cFichada, ByVal b As cFichada) As Integer
        Dim c As Integer = String.CompareOrdinal(a.Fecha, b.Fecha)
        If c <> 0 Then Return c
        Return a.Hora.CompareTo(b.Hora)
    End Function

    ''' <summary>
    ''' Earliest entry of the day: the lowest Hora among the entry punches (positions 0, 2, 4...),
    ''' on the day's minute axis. -9999 when there is none.
    ''' </summary>
    Public Function fMenorEntrada(ByVal resultado As cResultado) As Integer
        Dim menor As Integer = -9999
        For k As Integer = 0 To resultado.Fichadas.Count - 1 Step 2
            If menor = -9999 OrElse resultado.Fichadas(k).Hora < menor Then menor = resultado.Fichadas(k).Hora
        Next
        Return menor
    End Function

    ''' <summary>
    ''' Latest exit of the day: the highest Hora among the exit punches (positions 1, 3, 5...), on
    ''' the day's minute axis. -9999 when there is none.
    ''' </summary>
    Public Function fMayorSalida(ByVal resultado As cResultado) As Integer
        Dim mayor As Integer = -9999
        For k As Integer = 1 To resultado.Fichadas.Count - 1 Step 2
            If resultado.Fichadas(k).Hora > mayor Then mayor = resultado.Fichadas(k).Hora
        Next
        Return mayor
    End Function

    ''' <summary>
    ''' Schedule type code (hor_tipo) to its text: "1" gives "F.Partido" ... "6" gives
    ''' "R.Flexible", "7" gives "Sin horario". Other codes are returned as they are.
    ''' </summary>
    Public Function fMsgTipoHorario(ByVal tipo As String) As String
        Select Case tipo
            Case tFP
                Return msgFP
            Case tFC
                Return msgFC
            Case tFF
                Return msgFF
            Case tRP
                Return msgRP
            Case tRC
                Return msgRC
            Case tRF
                Return msgRF
            Case tSH
                Return msgSH
            Case Else
                Return tipo
        End Select
    End Function

    ''' <summary>
    ''' Calculation code (hor_calculo) to its text: "P" (by pairs) gives "Parcial", "T" (first to
    ''' last punch) gives "Total". Other codes are returned as they are.
    ''' </summary>
    Public Function fMsgTipoCalculo(ByVal calculo As String) As String
        Select Case calculo
            Case tPARCIAL
                Return msgPARCIAL
            Case tTOTAL
                Return msgTOTAL
            Case Else
                Return calculo
        End Select
    End Function

    ''' <summary>
    ''' Appends one line "date time - donde - Paso: paso - msg" to Excepcion-yyyyMMdd.log in the
    ''' log folder (dirLog beside the exe). False when the line could not be written.
    ''' </summary>
    Public Function fEscribirExcepcion(ByVal msg As String, ByVal donde As String, ByVal paso As String) As Boolean
        Try
            Using sw As New StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\Excepcion-" & Format(Now, "yyyyMMdd") & ".log", True)
                sw.WriteLine(Format(Now, "dd/MM/yyyy HH:mm:ss") & " - " & donde & " - Paso: " & paso & " - " & msg)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uploads the file, under its own name, to the FTP server in the settings (ServerFTP, which
    ''' may carry a folder as "host/folder", PuertoFTP, UsuarioFTP, ClaveFTP). Returns "OK" when
    ''' the server accepted it, otherwise the error text.
    ''' </summary>
    Public Function EnviarArchivoFTP(ByVal archivo As String, ByVal cfg As comunicacionCFG) As String
        Dim sServidor As String
        Dim sCarpeta As String = ""
        Dim sUri As String
        Dim i As Integer
        Dim oPedido As FtpWebRequest
        Dim bDatos() As Byte

        Try
            sServidor = Trim(cfg.ServerFTP)
            If LCase(Left(sServidor, 6)) = "ftp://" Then sServidor = Mid(sServidor, 7)
            i = InStr(sServidor, "/")
            If i > 0 Then
                sCarpeta = Mid(sServidor, i + 1).Trim("/"c)
                sServidor = Left(sServidor, i - 1)
            End If
            sUri = "ftp://" & sServidor
            If cfg.PuertoFTP > 0 Then sUri &= ":" & cfg.PuertoFTP
            sUri &= "/"
            If sCarpeta <> "" Then sUri &= sCarpeta & "/"
            sUri &= Path.GetFileName(archivo)

            oPedido = CType(WebRequest.Create(sUri), FtpWebRequest)
            oPedido.Method = WebRequestMethods.Ftp.UploadFile
            oPedido.Credentials = New NetworkCredential(cfg.UsuarioFTP, cfg.ClaveFTP)
            oPedido.UseBinary = True
            oPedido.KeepAlive = False

            bDatos = File.ReadAllBytes(archivo)
            oPedido.ContentLength = bDatos.Length
            Using oFlujo As Stream = oPedido.GetRequestStream()
                oFlujo.Write(bDatos, 0, bDatos.Length)
            End Using
            Using oRespuesta As FtpWebResponse = CType(oPedido.GetResponse(), FtpWebResponse)
            End Using
            Return "OK"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Module
End Namespace
