' Polls every active clock of type 11 assigned to this station through the regSBXPC control on
' frmPrincipal, one clock for each pass of the outer reader loop. For each clock it connects by
' serial or TCP and downloads the punch log into an output file. For non-reader clocks it also
' saves the punches to the Cronos database. It then may upload the file by FTP, clear the clock,
' set its time and replay enrolment commands queued in lote_agente. Progress goes to an hourly log
' file, the monitoring list on frmPrincipal and fGrabarLogAgente, and sEvento names the current
' stage for the exception handler. One pinned integer buffer is shared by every template upload
' and is freed on both exit paths.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports Interop
Namespace AlteVel
Partial Module modProsesamiento

    ''' <summary>
    ''' Relies on shared state: oSistemaCFG and oComunicacionCFG for settings, and oCNX for the
    ''' clock list, agent logging and queue deletes. The station used in the clock query and in
    ''' every log call comes from oComunicacionCFG.Estacion.
    ''' </summary>
    Public Sub pLeerRelojesSBXPC(ByVal idEstacion As Long)

        Dim cmdReloj As New OleDbCommand()
        Dim cmdCronos As New OleDbCommand()
        Dim cmd As New OleDbCommand()
        Dim dr As OleDbDataReader
        Dim drCronos As OleDbDataReader
        Dim bRet As Boolean
        Dim idxReloj As Integer
        Dim sArchLog As String
        Dim swLog As StreamWriter
        Dim y As Integer = 0
        Dim cReg As New cFichada
        Dim sw As StreamWriter
        Dim swALOut As StreamWriter
        Dim sArchivoSalida As String
        Dim sArchivoBackup As String
        Dim respFTP As String
        Dim iCantFichadas As Integer
        Dim iLeidos As Integer
        Dim iGrabados As Integer
        Dim oCnxCronos As New OleDbConnection
        Dim iPuerto As Integer
        Dim i As Integer
        Dim iNumero As Integer
        Dim iBaud As Integer
        Dim iTCP As Integer
        Dim iPassword As Integer
        Dim sConexion As String
        Dim sEvento As String
        Dim oRegistrador As New cRegistrador
        Dim iDuplicados As Integer
        Dim paramId As Integer
        Dim idEnroll As Long
        Dim sLinea As String
        Dim grabarRegistro As Boolean
        Dim sMensaje As String
        Dim idLote As Long = 0
        Dim iprivReloj As Integer
        Dim sClaveReloj As String
        Dim swALer As StreamWriter
        Dim sFechaImp As String
        Dim bRelojesActivos As Boolean
        Dim booelmina As Boolean
        Dim iEd As Integer

        Dim sKeyCode As String
        Dim Success As Boolean
        Dim m_strKeyCode As String
        Dim p As Integer
        Dim iLenreg As Integer
        Dim iLenHuella As Integer
        Dim iresult As Int32
        Dim ix As Int32
        Dim pos As Int32
        Dim _tmp1 As Integer
        Dim iEstado As Integer
        Dim j As Integer
        Dim sllave As String

        Dim iContEnroll As Integer
        Dim iContHuellas As Integer
        Dim iContEnrollError As Integer
        Dim iContTarjeta As Integer
        Dim driCmd As OleDbDataReader
        Dim tarjeta As Long
        Dim bOkRegistro As Boolean
        Dim sArchivoOutEsp As String
        Dim fec As String
        Dim swSinNombre As StreamWriter

        Dim iErrorCode As Integer
        Dim password As Integer

        Dim iParamId As Integer
        Dim terminar As Integer


        Dim MachinePrivilege As Integer
        Dim MachineEnrollType As Integer

        Dim i_ As Integer
        Dim j_ As Integer
        Dim MchineTimeDWORD As UInt32
        Dim MachineCardNumber As Integer
        Dim MachinePrivilege_ As Integer
        Dim MachinePassword As Integer
        Dim MachineEnrollDataFlag As Integer
        Dim MachineEnrollNumber As Integer
        Dim MachineBackupNumber As Integer
        Dim MachineTMachineNumber As Integer
        Dim MachineEMachineNumber As Integer
        Dim MachineVerifyMode As Integer
        Dim MachineYear As Integer
        Dim MachineMonth As Integer
        Dim MachineDay As Integer
        Dim MachineHour As Integer
        Dim MachineMinute As Integer
        Dim MachineSecond As Integer

        Dim value As Integer()

        ' The array has 6918 elements (indexes 0 through 6917), enough for the 6917-field face
        ' template. Fingerprint uploads reuse its first 354 entries.
        value = New Integer(6917) {}

        ' Pinning keeps the array at a fixed address, so pVar stays valid while the garbage
        ' collector runs. pVar is what SetEnrollData1 receives for every template upload.
        Dim gch As GCHandle = GCHandle.Alloc(value, GCHandleType.Pinned)
        Dim pVar As IntPtr = gch.AddrOfPinnedObject()

        sFechaImp = ""
        bRelojesActivos = False
        sClaveReloj = ""


        sEvento = "Comienzo"
        sMensaje = ""
        Success = False


        '-----------------------------------------
        sArchLog = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & "lectura-" & Format(Now, "yyyyMMdd-HH") & ".log"
        swLog = New StreamWriter(sArchLog, append:=True)

        Try


            cmd.Connection = oCNX
            cmdReloj.Connection = oCNX

            ' The clock list, agent logging and the later deletes from lote_agente all go through
            ' oCNX. It is opened here if an earlier run or the exception handler left it closed.
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            ' Selects active, non-retired clocks of type 11 for this station. Rows come ordered by
            ' es_enrolador descending and then by id_reloj, and that order decides which clock is
            ' polled first.
            cmdReloj.CommandText = "select id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, 
                                  descripcion, velocidad, touch, activo, filtro, puerto_serie, 
                                  ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, 
                                  archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, 
                                  mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, 
                                  estado_default, clave_comunicacion, id_tipo_acceso_reloj, borrar_al_descargar,
                                  tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia
                                FROM reloj 
                                WHERE id_tipo_reloj = 11 and fecha_baja is null and activo = 'S' and id_agente = " & oComunicacionCFG.Estacion & " ORDER BY es_enrolador desc, id_reloj asc"

            dr = cmdReloj.ExecuteReader()

            While dr.Read

                sEvento = "Ciclo de relojes"

                ' The whole poll runs on the calling thread. DoEvents here and inside the download
                ' loops lets frmPrincipal repaint and handle input between steps.
                My.Application.DoEvents()

                bRelojesActivos = True

                ' oRegistrador is one object reused for every clock. Each field used later is
                ' reassigned from the current row, so values from the previous clock do not carry
                ' over.
                oRegistrador.Archivo = dr("archivo_reg")
                If dr("borrar_al_descargar") = "S" Then
                    oRegistrador.Borrar = True
                Else
                    oRegistrador.Borrar = False
                End If
                oRegistrador.Descripcion = dr("descripcion")
                oRegistrador.Clave = dr("clave_comunicacion")
                oRegistrador.IDRegistrador = dr("id_reloj")
                oRegistrador.IP = Trim(dr("ip_tcp"))
                oRegistrador.Modelo = dr("id_tipo_reloj")
                oRegistrador.Numero = dr("id_fabrica")
                ' A null serial port falls back to COM1, which fNumeroPuerto later turns into the
                ' port number passed to ConnectSerial.
                If Not IsDBNull(dr("puerto_serie")) Then
                    oRegistrador.serie = dr("puerto_serie")
                Else
                    oRegistrador.serie = "COM1"
                End If
                oRegistrador.TCP = dr("puerto_tcp")
                oRegistrador.TipoComunicacion = dr("id_tipo_comunicacion")
                oRegistrador.Velocidad = dr("velocidad")
                ' A null actualizar_hora, or any value other than "S", means the clock's time is
                ' not set after the download.
                If Not IsDBNull(dr("actualizar_hora")) Then
                    If dr("actualizar_hora") = "S" Then
                        oRegistrador.ActualizarFechaHora = True
                    Else
                        oRegistrador.ActualizarFechaHora = False
                    End If
                Else
                    oRegistrador.ActualizarFechaHora = False
                End If


                oRegistrador.EsLector = dr("es_lector")


                swLog.WriteLine(Now & " > " & "Registrador: " & oRegistrador.Descripcion & ". Es lector: " & oRegistrador.EsLector)

                With frmPrincipal

                    .lblComEstado.Text = "Conectando con: " & oRegistrador.Descripcion
                    .lblComInfo.Text = ""
                    .lblComEstado.Refresh()
                    .lblComInfo.Refresh()

                    ' Each step is reported to the monitoring list on frmPrincipal and through
                    ' fGrabarLogAgente on oCNX, and usually to swLog as well.
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Conectando", "IP: " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, 0)
                    fGrabarLogAgente(oCNX, "Conectando: " & "IP " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                End With

                ' Formats S and F get a fresh timestamped file in the application folder for every
                ' clock on every run. Any other format appends to the clock's own archivo_reg
                ' file.
                If oComunicacionCFG.FormatoSalida = "S" Then
                    sArchivoSalida = My.Application.Info.DirectoryPath & "\AR_2011_" & Format(Now(), "yyyyMMdd") & "_" & Format(Now(), "HHmmss") & ".txt"
                ElseIf oComunicacionCFG.FormatoSalida = "F" Then
                    sArchivoSalida = My.Application.Info.DirectoryPath & "\CRONOS_OUT_" & Format(Now(), "yyyyMMdd") & Format(Now(), "HHmmss") & ".txt"
                Else
                    sArchivoSalida = oRegistrador.Archivo
                End If

                Try
                    ' Bare file names are placed under the application folder. With dirLog "logs"
                    ' and archivo_reg "reloj1.txt", the result is logs\reloj1.txt inside the
                    ' application folder; with an empty dirLog the file sits directly in the
                    ' application folder. Names that already carry a folder, including the S and F
                    ' names, are kept. Any exception leaves sArchivoSalida unchanged.
                    If Path.GetDirectoryName(sArchivoSalida) = "" Then
                        If Path.GetDirectoryName(oSistemaCFG.dirLog) = "" Then
                            'el nombre del archivo no tiene directorio, le agrego el MyPath
                            If oSistemaCFG.dirLog.Length > 0 Then
                                'agente de Relojes:
                                sArchivoSalida = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & sArchivoSalida
                            Else
                                'Web Service -> a IIS
                                sArchivoSalida = My.Application.Info.DirectoryPath & "\" & sArchivoSalida
                            End If
                        Else
                            'le agrego el directorio de los log y el nombre del archivo
                            sArchivoSalida = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & sArchivoSalida
                        End If
                    Else
                        'el nombre del archivo tiene directorio, dejo el parametro tal cual
                    End If
                Catch ex As Exception
                    'continuo normalmente
                End Try

                Try
                    If My.Computer.FileSystem.FileExists(sArchivoSalida) Then
                        ' Size cap of 512000 bytes. A larger file is copied to the same name plus
                        ' "-yyyyMMdd-HHmm" and then deleted, so the writer below starts a new,
                        ' empty file. If this step fails, appending continues on the old file.
                        If My.Computer.FileSystem.GetFileInfo(sArchivoSalida).Length > 512000 Then
                            My.Computer.FileSystem.CopyFile(sArchivoSalida, sArchivoSalida & "-" & Format(Now(), "yyyyMMdd-HHmm"))
                            My.Computer.FileSystem.DeleteFile(sArchivoSalida)
                            swLog.WriteLine(Now & " >> Renombrando archivo por control de tamaño a " & sArchivoSalida & "-" & Format(Now(), "yyyyMMdd-HHmm"))
                        End If
                    End If
                Catch ex As Exception
                    'continuo normalmente
                End Try


                ' Opened in append mode once per clock. It is closed after the download when the
                ' connection works, in the connection-failure branch when it does not, and by the
                ' exception handler otherwise.
                sw = New StreamWriter(sArchivoSalida, append:=True)
                swLog.WriteLine(" >>> Archivo: " & sArchivoSalida)
                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Archivo", sArchivoSalida, 0)
                fGrabarLogAgente(oCNX, "Archivo: " & sArchivoSalida, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                iPuerto = fNumeroPuerto(oRegistrador.serie)
                iNumero = oRegistrador.Numero
                iBaud = oRegistrador.Velocidad
                iTCP = oRegistrador.TCP
                ' Val takes only the leading number of the stored password, so "1234abc" gives
                ' 1234 and a value with no leading digits gives 0.
                iPassword = Val(oRegistrador.Clave)

                sEvento = "Conexion con registrador"
                frmPrincipal.regSBXPC.DotNET()

                bRet = False
                ' Communication type 1 uses the serial port and speed; type 2 uses the IP, TCP
                ' port and password. Any other type leaves bRet False, so the clock is handled as
                ' a connection failure.
                If oRegistrador.TipoComunicacion = 1 Then
                    bRet = frmPrincipal.regSBXPC.ConnectSerial(iNumero, iPuerto, iBaud)
                ElseIf oRegistrador.TipoComunicacion = 2 Then
                    bRet = frmPrincipal.regSBXPC.ConnectTcpip(iNumero, Trim(oRegistrador.IP), oRegistrador.TCP, iPassword)
                End If

                If bRet Then
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Conectando", "Conectado con exito !!", 0)
                    fGrabarLogAgente(oCNX, "Conectando: " & "Conectado con exito !!", oComunicacionCFG.Estacion, oRegistrador.Descripcion)


                    ' Success starts True once connected, and any failure below clears it. Its
                    ' value at the clearing step decides whether the clock's log is erased.
                    Success = True

                    ' The value returned in iCantFichadas is what the code logs as the number of
                    ' punches on the clock. Before clearing, it is compared with the number of
                    ' punches actually read.
                    frmPrincipal.regSBXPC.GetDeviceStatus(iNumero, 6, iCantFichadas)

                    frmPrincipal.lblComEstado.Text = "Leyendo datos de: " & oRegistrador.Descripcion
                    frmPrincipal.lblComEstado.Refresh()

                    fGrabarLogAgente(oCNX, "Inicialzando: " & "Cantidad de fichadas: " & iCantFichadas, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Inicialzando", "Cantidad de fichadas: " & iCantFichadas, 0)

                    swLog.WriteLine(" >>> Cantidad de fichadas: " & iCantFichadas)

                    ' i only counts save errors in this method. iLeidos, iGrabados and iDuplicados
                    ' are the counters that drive the clearing decision further down.
                    i = 0
                    iLeidos = 0
                    iGrabados = 0
                    iDuplicados = 0

                    sEvento = "Conexion base de datos"
                    'Conexion con MotorCC:
                    Select Case oSistemaCFG.motorCC
                        ' Builds an OLE DB connection string for the configured database engine.
                        ' Only these three engine names are handled.
                        Case "SQL-Server"
                            oCnxCronos.ConnectionString = "Provider=SQLOLEDB;Server=" & oSistemaCFG.serverCC _
                            & ";Database=" & oSistemaCFG.bdCC & ";Uid=" & oSistemaCFG.userCC & ";Pwd=" & oSistemaCFG.passCC & ";"
                        Case "PostgreSQL"
                            oCnxCronos.ConnectionString = "Provider=PostgreSQL OLE DB Provider;" _
                            & "Data Source=" & oSistemaCFG.serverCC & ";" & "location=" & oSistemaCFG.bdCC _
                            & ";User ID=" & oSistemaCFG.userCC & ";" & "password=" & oSistemaCFG.passCC & ";"
                        Case "Oracle"
                            oCnxCronos.ConnectionString = "Provider=msdaora;Data Source=" & oSistemaCFG.bdCC & _
                            ";User Id=" & oSistemaCFG.userCC & ";Password=" & oSistemaCFG.passCC & ";"
                    End Select

                    ' The Cronos connection is opened for every connected clock, even a reader
                    ' clock whose punches are not saved. After the download it is closed and then
                    ' opened again for the command queue.
                    oCnxCronos.Open()
                    'paso 1: leer las fichadas del reloj
                    'Tratamiento de fichadas

                    ' ------------------------------------------------------------------------------------------
                    ' implementacion API nueva SBXPC
                    ' ------------------------------------------------------------------------------------------
                    If (frmPrincipal.regSBXPC.ReadAllGLogData(iNumero)) = True Then

                        sEvento = "lectura reloj SBXPC"

                        swLog.WriteLine(" >>> Descargando fichadas ...")

                        frmPrincipal.lblComEstado.Text = "Descargando de: " & oRegistrador.Descripcion
                        frmPrincipal.lblComEstado.Refresh()


                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Descargando", "Modelo Timmy Facial", 0)
                        fGrabarLogAgente(oCNX, "Descargando: " & "Modelo Timmy Facial", oComunicacionCFG.Estacion, oRegistrador.Descripcion)


                        ' Loops until GetGeneralLogData returns False. Each True return fills the
                        ' Machine* variables with one punch.
                        While ((frmPrincipal.regSBXPC.GetGeneralLogData(iNumero, MachineTMachineNumber, MachineEnrollNumber, MachineEMachineNumber, MachineVerifyMode, MachineYear, MachineMonth, MachineDay, MachineHour, MachineMinute, MachineSecond))) = True

                            ' ----------------------------------------

                            My.Application.DoEvents()

                            iLeidos = iLeidos + 1

                            ' Fecha is the date as yyyyMMdd text built from the clock's year,
                            ' month and day fields.
                            cReg.Fecha = Format(MachineYear, "0000") & Format(MachineMonth, "00") & Format(MachineDay, "00")

                            ' Hora is minutes since midnight, and seconds are dropped: 14:35 gives
                            ' 14 * 60 + 35 = 875.
                            cReg.Hora = MachineHour * 60 + MachineMinute
                            cReg.Numero = MachineEnrollNumber.ToString
                            cReg.Registrador = oRegistrador.Numero
                            cReg.idReloj = oRegistrador.IDRegistrador
                            ' The clock's verify mode is stored as the punch's event code.
                            cReg.Evento = MachineVerifyMode
                            cReg.idReloj = oRegistrador.IDRegistrador

                            sFechaImp = Format(MachineDay, "00") & "/" & Format(MachineMonth, "00") & "/" & Format(MachineYear, "0000")

                            ' Every punch is written to the output file before any database save.
                            ' The file therefore holds all punches read, including ones that later
                            ' fail to save.
                            sw.WriteLine(fFormatearFichadaSalida(cReg, oComunicacionCFG.FormatoSalida))
                            ' Log line fields: the enroll number padded to five digits (42 becomes
                            ' 00042), the date as dd/MM/yyyy, the time from fHoraIntStr, the clock
                            ' number padded to two digits, and the event code.
                            swLog.WriteLine(" >>> " & _
                                            Format(CInt(cReg.Numero), "00000") & " " & _
                                            sFechaImp & " " & _
                                            fHoraIntStr(cReg.Hora) & " " & _
                                            Format(CInt(cReg.Registrador), "00") & " " & _
                                            cReg.Evento _
                                            )


                            frmPrincipal.lblComInfo.Text = cReg.Numero & " " & cReg.Fecha & " " & fHoraIntStr(cReg.Hora)
                            frmPrincipal.lblComInfo.Refresh()
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Descargando", "Reg: " & Format(iLeidos, "000") & " - " & Format(CInt(cReg.Numero), "00000") & " " & cReg.Fecha & " " & fHoraIntStr(cReg.Hora) & " " & cReg.Registrador & " " & cReg.Evento, 0)
                            fGrabarLogAgente(oCNX, "Descargando: " & "Reg: " & Format(iLeidos, "000") & " - " & Format(CInt(cReg.Numero), "00000") & " " & cReg.Fecha & " " & fHoraIntStr(cReg.Hora) & " " & cReg.Registrador & " " & cReg.Evento, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                            ' cReg is a single instance reused for every punch, so each field is
                            ' overwritten before it is written or saved.
                            cReg.id = 0

                            If (cReg.id < 0) Then
                                sw.WriteLine(cReg.Fecha & " " & CStr(cReg.Hora) & " " & cReg.Numero & " " & cReg.Registrador & " " & cReg.Evento & " > error= " & cReg.Fecha)
                                i = i + 1
                            Else
                                ' Only clocks with es_lector "N" save punches to Cronos. Reader
                                ' clocks and any other value only write the output file.
                                If oRegistrador.EsLector = "N" Then
                                    If (fGrabarCC(cReg, oCnxCronos) = True) Then
                                        iGrabados = iGrabados + 1
                                    Else
                                        ' On a failed save, the reason comes back in cReg.Fecha.
                                        ' "Duplicado" counts as a duplicate and leaves Success as
                                        ' it was. Any other text clears Success, which keeps the
                                        ' clock from being erased.
                                        If cReg.Fecha = "Duplicado" Then
                                            swLog.WriteLine(" >>> No se graba el registro en Cronos Control. Registro " & cReg.Fecha)
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "No grabo el registro", cReg.Fecha, 2)
                                            fGrabarLogAgente(oCNX, "No grabo el registro por DUPLICAOD", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                            iDuplicados = iDuplicados + 1
                                        Else
                                            swLog.WriteLine(" >>> Error al grabar registro en Cronos Control. Error " & cReg.Fecha)
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "No grabo el registro", cReg.Fecha, 1)
                                            fGrabarLogAgente(oCNX, "No grabo el registro por " & cReg.Fecha, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                            Success = False
                                            i = i + 1
                                            sMensaje = "no se pudo grabar en cronos control"
                                        End If
                                    End If
                                End If
                            End If
                        End While
                        swLog.WriteLine(" >>> Registros grabados: " & iGrabados)

                    Else

                        ' For non-reader clocks this blocks clearing. A reader clock that reports
                        ' zero punches is still cleared by the rule further down.
                        Success = False

                        ' With zero reported punches, the failed read just means an empty clock.
                        ' Otherwise the device error code from GetLastError is logged when it is
                        ' not 0.
                        If (iCantFichadas = 0) Then
                            frmPrincipal.lblComInfo.Text = "Equipo " & oRegistrador.Descripcion & " sin registraciones"
                            frmPrincipal.lblComInfo.Refresh()
                            swLog.WriteLine(" >>> Equipo sin registraciones")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Inicializando", "Equipo sin registraciones", 2)
                            fGrabarLogAgente(oCNX, "Inicializando: " & "Equipo sin registraciones", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            sMensaje = "equipo sin registraciones"
                        Else
                            frmPrincipal.regSBXPC.GetLastError(iErrorCode)
                            If (iErrorCode <> 0) Then
                                swLog.WriteLine("Error leyendo registrador. Error: " & iErrorCode)
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Inicializando", "Error: " & iErrorCode, 1)
                                fGrabarLogAgente(oCNX, "Inicializando: " & "Error: " & iErrorCode, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                sMensaje = "Error: " & iErrorCode
                            End If
                        End If
                    End If

                    ' The output file is closed before the FTP step, so the upload sees every
                    ' written line. The Cronos connection is closed here and reopened for the
                    ' command queue below.
                    sw.Close()
                    oCnxCronos.Close()

                    sEvento = "envio archivo FTP"
                    'envio mediante FTP
                    If oComunicacionCFG.EnvioFTP = "S" And oRegistrador.EsLector = "N" And iLeidos > 0 Then
                        respFTP = EnviarArchivoFTP(sArchivoSalida, oComunicacionCFG)
                        If (respFTP = "OK") Then
                            'envio correcto
                            swLog.WriteLine(" >>> Envio del archivo " & sArchivoSalida & " por FTP con exito")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Envio FTP", "Se envio el archivo " & sArchivoSalida & " con exito", 0)
                            fGrabarLogAgente(oCNX, "Envio FTP: " & "Se envio el archivo " & sArchivoSalida & " con exito", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        Else
                            'error
                            Success = False
                            swLog.WriteLine(" >>> Error en el envio FTP. Detalle: " & respFTP)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Envio FTP", "Error de envio, archivo: " & oRegistrador.Archivo & ". Error: " & respFTP, 1)
                            fGrabarLogAgente(oCNX, "Envio FTP: " & "Error de envio, archivo: " & oRegistrador.Archivo & ". Error: " & respFTP, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            sMensaje = "No se pudo subir al FTP"
                        End If
                    End If

                    sEvento = "Borrado de fichadas"
                    ' A reader clock is cleared when its log was read or it reported no punches,
                    ' whatever else happened, because its punches never go to the database or FTP.
                    If oRegistrador.EsLector = "S" Then
                        ' VB evaluates the comparison before Or, so this reads as Success Or
                        ' (iCantFichadas = 0).
                        Success = Success Or iCantFichadas = 0
                    Else
                        ' Clearing a non-reader clock needs the global Borrar flag, the clock's
                        ' own flag, a run that kept Success, and at least one punch read.
                        If oComunicacionCFG.Borrar = True And oRegistrador.Borrar = True Then
                            If Success = True And iLeidos > 0 Then
                                If (Not iCantFichadas = iLeidos) Then
                                    ' A count mismatch is tolerated when the punches read are all
                                    ' accounted for. Example: 10 reported, 8 read, 5 saved and 3
                                    ' duplicates gives 8 = 5 + 3, so clearing proceeds. With 5
                                    ' saved and 2 duplicates, none of the three equalities holds,
                                    ' and Success is cleared.
                                    If (iLeidos <> iGrabados And iLeidos <> iDuplicados And iLeidos <> (iGrabados + iDuplicados)) Then
                                        'No borro el registrador, hubo comunicaciones problemas
                                        Success = False
                                        sMensaje = "No coincide la inicializacion con la cantidad de fichadas leidas, ni las leidas con las grabadas." & _
                                            " iCantFichadas: " & iCantFichadas & ", iLeidos: " & iLeidos & ", iGrabados: " & iGrabados & ", iDuplicados: " & iDuplicados
                                    End If
                                End If
                            Else
                                ' Nothing was read, so the clock is not cleared. When it reports
                                ' 0 punches there is nothing to clear.
                                Success = False
                                If iCantFichadas = 0 Then
                                    sMensaje = "Reloj sin registraciones"
                                End If
                            End If
                        Else
                            Success = False
                            ' When both flags are off, the clock's message replaces the system
                            ' one, because it is assigned second.
                            If oComunicacionCFG.Borrar = False Then
                                sMensaje = "La funcion de borrar del sistema esta desactivada."
                            End If
                            If oRegistrador.Borrar = False Then
                                sMensaje = "La funcion de borrar del registrador esta desactivada."
                            End If
                        End If
                    End If

                    ' At this point Success already combines the connection, read, save, FTP and
                    ' count checks for this clock.
                    If Success = True Then
                        'solo borro si todo OK durante la conexion y leido
                        frmPrincipal.lblComEstado.Text = "Borrando fichadas leidas ..."
                        frmPrincipal.lblComInfo.Text = "Reloj " & oRegistrador.Descripcion
                        frmPrincipal.lblComEstado.Refresh()
                        frmPrincipal.lblComInfo.Refresh()

                        ' The clear is bracketed by EnableDevice calls: 0 before and -1 after. The
                        ' -1 call is sent even when EmptyGeneralLogData fails.
                        frmPrincipal.regSBXPC.EnableDevice(iNumero, 0)
                        ' From here on Success holds only the result of the clear itself, and the
                        ' messages below report that result.
                        Success = frmPrincipal.regSBXPC.EmptyGeneralLogData(iNumero)
                        frmPrincipal.regSBXPC.EnableDevice(iNumero, -1)

                        If Success = True Then
                            iCantFichadas = 0
                            swLog.WriteLine(" >>> Borrado de registraciones OK")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Borrando", "Registraciones borradas con exito", 0)
                            fGrabarLogAgente(oCNX, "Borrando: " & "Registraciones borradas con exito", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        Else
                            frmPrincipal.regSBXPC.GetLastError(iErrorCode)
                            swLog.WriteLine(" >>> Error borrando registraciones. Error: " & iErrorCode)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Borrando", "No se pudieron borrar las registraciones. Error: " & iErrorCode, 1)
                            fGrabarLogAgente(oCNX, "Borrando: " & "No se pudieron borrar las registraciones. Error: " & iErrorCode, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        End If
                    Else
                        swLog.WriteLine(" >>> No se borran las registraciones. " & sMensaje)
                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Borrando", "No se borran las registraciones. " & sMensaje, 2)
                        fGrabarLogAgente(oCNX, "Borrando: " & "No se borran las registraciones. " & sMensaje, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    End If

                    sEvento = "Actualizacion fecha y hroa"
                    ' Actualización de fecha y hora del reloj
                    If oRegistrador.ActualizarFechaHora = True Then
                        ' A failure here is logged with the device error code. It does not change
                        ' Success and does not stop the command queue.
                        If (frmPrincipal.regSBXPC.SetDeviceTime(iNumero) = True) Then
                            swLog.WriteLine(" >>> Fecha y hora actualizada: " & Now)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Actualizando FechaHora", "Se actualizo fecha y hora: " & Now, 0)
                            fGrabarLogAgente(oCNX, "Actualizando FechaHora: " & "Se actualizo fecha y hora: " & Now, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        Else
                            frmPrincipal.regSBXPC.GetLastError(iErrorCode)
                            swLog.WriteLine(" >>> Error actualizando fecha y hora")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Actualizando FechaHora", "No se pudo actualizar fecha y hora. Error:" & iErrorCode, 1)
                            fGrabarLogAgente(oCNX, "Actualizando FechaHora: " & "No se pudo actualizar fecha y hora. Error:" & iErrorCode, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        End If
                    End If

                    ' iContEnroll counts processed commands starting at 1. The cap check after
                    ' each command therefore stops the loop once CantidadComandos commands have
                    ' been handled.
                    iContEnroll = 1

                    'busco los comandos para el reloj =oRegistrador.IDRegistrador
                    sEvento = "procesar comandos reloj"
                    ' Commands are replayed in id_lote and then orden order. Each row is deleted
                    ' only when bOkRegistro stays True, so a failed command stays queued and is
                    ' tried again on the next run.
                    cmdCronos.CommandText = "SELECT * FROM lote_agente WHERE id_reloj = " & oRegistrador.IDRegistrador & " ORDER BY id_lote, orden"
                    cmdCronos.Connection = oCnxCronos

                    'si la conexion a la base esta cerrada, la abro
                    If oCnxCronos.State = ConnectionState.Closed Then
                        oCnxCronos.Open()
                    End If

                    driCmd = cmdCronos.ExecuteReader

                    While driCmd.Read
                        sEvento = "procesando 1 comando"
                        idLote = driCmd("id_lote")
                        ' bOkRegistro starts True, and only the removal and enrolment branches
                        ' clear it. Rows skipped for bad parameters reach the delete with it still
                        ' True, so they are removed from the queue.
                        bOkRegistro = True

                        If Not IsDBNull(driCmd("params")) Then
                            ' The enroll id is the first ';'-separated field of params: "1234;x"
                            ' gives 1234. A first field that is not numeric makes CLng throw,
                            ' which ends the whole run through the outer handler.
                            idEnroll = CLng(Split(driCmd("params"), ";")(0))

                            ' paramId is an Integer, so the id must be below Int32.MaxValue.
                            ' Larger ids are logged and skipped.
                            If idEnroll < Int32.MaxValue Then
                                paramId = idEnroll
                            Else
                                paramId = -1
                                swLog.WriteLine(" >>>> Comando invalido: " & driCmd("cmd") & ": " & driCmd("params") & " = Error: Id Enroll supera valores posibles. Id Enroll: " & idEnroll)
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & driCmd("cmd"), "Error: Id Enroll supera valores posibles. Id Enroll: " & idEnroll, 2)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & driCmd("cmd") & ". Error: Id Enroll supera valores posibles. Id Enroll: " & idEnroll, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                                GoTo proximo_comando
                            End If
                        Else
                            paramId = -1
                            swLog.WriteLine(" >>>> Comando invalido: " & driCmd("cmd") & ": " & driCmd("params") & " = Error: sin parametros. Id_lote: " & idLote)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & driCmd("cmd"), "Error sin parametro.", 2)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & driCmd("cmd") & ". Error sin parametro.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                            GoTo proximo_comando
                        End If

                        sEvento = "buscando persona"
                        ' oPersona is a shared variable, assigned for every valid command, even
                        ' one whose cmd matches no branch below. Its fingerprint list is loaded
                        ' through oCNX using the person's id.
                        oPersona = fBuscarPersonaIdEnroll(paramId, oCNX, oSistemaCFG)
                        oPersona.HuellasFC = fBuscarHuellasFC(oPersona.IDPersona, oCNX)


                        ' iprivReloj and sClaveReloj are used only by GetEnrollData1 in the
                        ' removal branch. sClaveReloj holds the numeric value of the stored
                        ' password as text.
                        iprivReloj = oPersona.PrivilegioReloj ' 0 ges.comun; > 0 gestor 
                        sClaveReloj = Val(oPersona.ClaveReloj)

                        ' Command names are matched exactly. An unknown name does nothing on the
                        ' clock, but its row is still deleted because bOkRegistro stays True.
                        If driCmd("cmd") = "bajaTarjeta" Then
                            sEvento = "baja tarjeta SBXPC"

                            booelmina = False

                            ' Probes slots 0 through 17 with GetEnrollData1. A hit in any slot
                            ' marks the person as present on the clock, and only then is
                            ' DeleteEnrollData called.
                            For iEd = 0 To 17
                                If frmPrincipal.regSBXPC.GetEnrollData1(iNumero, paramId, iEd, iprivReloj, MachinePassword, sClaveReloj) Then
                                    booelmina = True
                                End If
                            Next

                            If (booelmina = True) Then
                                If frmPrincipal.regSBXPC.DeleteEnrollData(iNumero, paramId, iNumero, 12) Then
                                    swLog.WriteLine(" >>>> Procesando comando: " & driCmd("cmd") & ": " & paramId & ". OK")
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & driCmd("cmd"), "Baja de persona. idEnroll: " & paramId & " OK", 0)
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & driCmd("cmd") & ". Baja de persona. idEnroll: " & paramId & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    ' The error code goes into iparamId, which the outer exception
                                    ' handler also logs as the last clock error.
                                    frmPrincipal.regSBXPC.GetLastError(iparamId)
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & driCmd("cmd"), "idEnroll: " & paramId & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iparamId), 1)
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & driCmd("cmd") & ". idEnroll: " & paramId & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iparamId), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    swLog.WriteLine(" >>>> Procesando comando: " & driCmd("cmd") & ": " & paramId & " No se puedo borrar la huella. Error: " & iparamId & ", " & fDescripcionErrorCode(iparamId))
                                    bOkRegistro = False
                                End If
                            Else
                                ' A person not found on the clock is logged as an error, but
                                ' bOkRegistro stays True, so the removal command is deleted from
                                ' the queue.
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & driCmd("cmd"), "idEnroll: " & paramId & ". No se puedo borrar la persona. Error: no existe en el reloj.", 1)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & driCmd("cmd") & ". idEnroll: " & paramId & ". No se puedo borrar la persona. Error: no existe en el reloj.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                swLog.WriteLine(" >>>> Procesando comando: " & driCmd("cmd") & ": " & paramId & " No se puedo borrar la persona. Error: no existe en el reloj ")
                            End If

                        ElseIf driCmd("cmd") = "altaTarjetaPerfil" Or driCmd("cmd") = "altaTarjeta" Then
                            sEvento = "alta tarjeta claveReloj, privilegioReeloj"
                            swLog.WriteLine(" >>>> Procesando comando: " & driCmd("cmd") & " Parametros: " _
                                            & driCmd("params") _
                                            & "- Persona: idEnroll: " & oPersona.IDEnroll _
                                            & " -id: " & oPersona.IDPersona _
                                            & ", " & oPersona.Apellido & " " & oPersona.Nombre & ". Display: " & oPersona.NombreCorto _
                                            & ". Cant. de huellas: " & oPersona.HuellasFC.Count _
                                            )
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & driCmd("cmd"), ". Parametros: " _
                                            & driCmd("params") & " idEnrol: " & oPersona.IDEnroll, 0)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & driCmd("cmd") & ". Parametros: " _
                             & driCmd("params") & " idEnrol: " & oPersona.IDEnroll, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                            '--------------- Vinculos con tarjetas y huellas digitales ---------------

                            If oPersona.PrivilegioReloj = 0 Then
                                ' Maps the stored privilege to the clock's value: 0 gives 0, 1
                                ' gives 2, and 2 or 3 give 1.
                                MachinePrivilege = 0
                            End If

                            If oPersona.PrivilegioReloj = 1 Then
                                MachinePrivilege = 2
                            End If

                            If oPersona.PrivilegioReloj = 2 Or oPersona.PrivilegioReloj = 3 Then
                                MachinePrivilege = 1
                            End If


                            ' Val keeps only the leading number of the stored password, so a value
                            ' with no leading digits sends 0.
                            MachinePassword = Val(oPersona.ClaveReloj)

                            'una alta con upload de info de usuario (privilegio y clave)
                            If (frmPrincipal.regSBXPC.SetEnrollData1(iNumero, oPersona.IDEnroll, 10, MachinePrivilege, pVar, MachinePassword)) Then
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Info Usuario", "idEnroll: " & oPersona.IDEnroll & " OK", 0)
                                fGrabarLogAgente(oCNX, ">> Info Usuario: " & "idEnroll: " & oPersona.IDEnroll & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                swLog.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) OK")
                            Else
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Info Usuario", "idEnroll: " & oPersona.IDEnroll & " ERROR", 2)
                                fGrabarLogAgente(oCNX, ">> Info Usuario: " & "idEnroll: " & oPersona.IDEnroll & " ERROR", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                swLog.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) ERROR")
                            End If

                            'Upload de foto:

                            sEvento = "alta tarjeta caras"
                            ' Only a face template whose stored length is exactly 6917 is
                            ' uploaded. Any other length skips the face step.
                            If oPersona.iFacelenFC = 6917 Then

                                Dim tmpx = Split(oPersona.sFaceTmpFC, "+")

                                ' The face template is '+'-separated and needs at least 6917
                                ' fields, or the index fails and the outer handler ends the run.
                                ' An empty field writes 0.
                                For i_ = 0 To 6916
                                    ' A non-empty field that is not an integer makes CInt throw,
                                    ' which ends the run through the outer handler.
                                    If (tmpx(i_).Length > 0) Then
                                        value(i_) = CInt(tmpx(i_))
                                    Else
                                        value(i_) = 0
                                    End If
                                Next


                                swLog.WriteLine("inum " & iNumero & ", idEnr " & oPersona.IDEnroll & ", priv " & oPersona.PrivilegioReloj & ", iLen " & oPersona.iFacelenFC)

                                ' A failed face upload is logged, but it does not clear
                                ' bOkRegistro.
                                If (frmPrincipal.regSBXPC.SetEnrollData1(iNumero, oPersona.IDEnroll, 17, MachinePrivilege, pVar, MachinePassword)) Then
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Rostro", "idEnroll: " & oPersona.IDEnroll & " OK", 0)
                                    fGrabarLogAgente(oCNX, ">> Rostro: " & "idEnroll: " & oPersona.IDEnroll & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    swLog.WriteLine(" >>>>>> Subiendo ROSTRO OK")
                                Else
                                    swLog.WriteLine(" >>> Subiendo ROSTRO: No tiene rostro o el reloj no admita esta funcionalidad")
                                End If


                            End If

                            ' --------- vinculo de tarjeta con HUELLAS DIGITALES

                            sEvento = "alta tarjeta huellas"
                            iContHuellas = 0
                            ' Each fingerprint is sent to the slot given by its Dedo value. An
                            ' empty list skips the loop and leaves bOkRegistro unchanged.
                            For j_ = 0 To oPersona.HuellasFC.Count - 1

                                System.Windows.Forms.Application.DoEvents()

                                ' A template with fewer than 354 fields makes tmpx(i_) fail with
                                ' an index error, which also ends the run through the outer
                                ' handler.
                                Dim tmpx = Split(oPersona.HuellasFC.Item(j_).Tmp, "+")

                                ' Only the first 354 fields of each fingerprint template are
                                ' copied. Entries beyond 353 keep data from any face uploaded
                                ' before, and empty fields write 0.
                                For i_ = 0 To 353
                                    If (tmpx(i_).Length > 0) Then
                                        value(i_) = CInt(tmpx(i_))
                                    Else
                                        value(i_) = 0
                                    End If
                                Next

                                If (frmPrincipal.regSBXPC.SetEnrollData1(iNumero, oPersona.IDEnroll, oPersona.HuellasFC.Item(j_).Dedo, MachinePrivilege, pVar, MachinePassword)) Then
                                    iContHuellas = iContHuellas + 1
                                    swLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFC.Item(j_).Dedo & " OK.")
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFC.Item(j_).Dedo & " OK", 0)
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: Dedo: " & oPersona.HuellasFC.Item(j_).Dedo & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    frmPrincipal.regSBXPC.GetLastError(iparamId)
                                    swLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFC.Item(j_).Dedo & " ERROR: " & iparamId & " " & fDescripcionErrorCode(iparamId))
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFC.Item(j_).Dedo & " Error: " & fDescripcionErrorCode(iparamId), 1)
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: Dedo: " & oPersona.HuellasFC.Item(j_).Dedo & " Error: " & fDescripcionErrorCode(iparamId), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    iContEnrollError = iContEnrollError + 1
                                End If
                            Next

                            ' The command stays queued only when the person has fingerprints and
                            ' none of them uploaded. One success among several is enough for the
                            ' row to be deleted.
                            If oPersona.HuellasFC.Count > 0 And iContHuellas = 0 Then
                                bOkRegistro = False
                            End If


                            ' The card number goes in the last argument of SetEnrollData1, the
                            ' position the other uploads fill with the password. A failed card
                            ' upload keeps the command queued.
                            If oPersona.Tarjeta > 0 Then
                                sEvento = "alta tarjeta SBXPC tarjeta"
                                MachineCardNumber = oPersona.Tarjeta
                                tarjeta = MachineCardNumber

                                If (True = frmPrincipal.regSBXPC.SetEnrollData1(iNumero, oPersona.IDEnroll, 11, MachinePrivilege, pVar, MachineCardNumber)) Then
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo tarjeta", "Tarjeta: " & tarjeta & " OK", 0)
                                    fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: " & tarjeta & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    swLog.WriteLine(" >>>>>> Subiendo tarjeta " & tarjeta & "  OK")

                                Else
                                    swLog.WriteLine(" >>>>>> Subiendo tarjeta " & tarjeta & "  ERROR set userinfo")
                                    bOkRegistro = False
                                End If
                            End If
                        End If

proximo_comando:
                        ' The delete filters by id_lote, id_reloj and orden, so one successful
                        ' command removes only its own row from lote_agente.
                        If bOkRegistro Then
                            ' id_lote is concatenated into the SQL, while id_reloj and orden go in
                            ' as positional ? parameters. OLE DB binds these by the order they are
                            ' added, not by the names given. The delete runs through cmd on oCNX,
                            ' not on oCnxCronos, which the open reader holds.
                            cmd.CommandText = "delete from lote_agente where id_lote = " & idLote & " and id_reloj = ? and orden = ?"
                            cmd.Parameters.AddWithValue("@idReloj", oRegistrador.IDRegistrador)
                            cmd.Parameters.AddWithValue("@orden", driCmd("orden"))
                            cmd.ExecuteNonQuery()
                            ' Clearing the parameters keeps the next command's AddWithValue calls
                            ' from adding to this command's list.
                            cmd.Parameters.Clear()
                            swLog.WriteLine(" >>>>>> Comando borrado id_lote = " & idLote)
                        Else
                            swLog.WriteLine(" >>>>>> No se borra el comando.")
                        End If

                        iContEnroll = iContEnroll + 1

                        ' Example: with CantidadComandos 5, the fifth processed command raises
                        ' iContEnroll to 6 and the loop stops. The remaining rows wait for the
                        ' next run.
                        If (iContEnroll > oComunicacionCFG.CantidadComandos) Then
                            Exit While
                        End If
                    End While

                    ' The reader and the Cronos connection are closed before the clock is
                    ' disconnected below.
                    driCmd.Close()
                    oCnxCronos.Close()
                Else
                    'Error de conexion
                    frmPrincipal.regSBXPC.GetLastError(iErrorCode)
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Conectando", "Error en la conexion. Error: " & iErrorCode, 1)
                    fGrabarLogAgente(oCNX, "Conectando: " & "Error en la conexion. Error: " & iErrorCode, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    swLog.WriteLine(" >>> Error en la conexion. Error: " & iErrorCode)

                    ' The failure counter lives on oComunicacionCFG, so it builds up across clocks
                    ' and across runs until a mail is sent.
                    oComunicacionCFG.contadorErroresComunicacion += 1
                    ' One alert file per hour in the log folder, opened in append mode and closed
                    ' at the end of this branch.
                    swALOut = New StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & "AlertaTecnico-" & Format(Now, "yyyyMMdd-HH") & ".log", append:=True)
                    swALOut.WriteLine(Now & " - Reg: " & oRegistrador.Descripcion & ", IP: " & oRegistrador.IP & ", puerto: " & oRegistrador.TCP & ", modelo: " & fTextoModelo(oRegistrador.Modelo) & ", Contador fallas: " & oComunicacionCFG.contadorErroresComunicacion)

                    ' The mail goes out once the counter exceeds the configured limit: with
                    ' cantidadErroresComunicacion 3, the fourth failure sends it, provided
                    ' enviaMail is "S".
                    If oComunicacionCFG.contadorErroresComunicacion > oComunicacionCFG.cantidadErroresComunicacion And oComunicacionCFG.enviaMail = "S" Then

                        Try
                            Dim cMailMessage As New MailMessage
                            cMailMessage.From = New MailAddress(oComunicacionCFG.smtp_remitente)
                            cMailMessage.To.Add(oComunicacionCFG.smtp_destinatario)
                            cMailMessage.Subject = "AlteVel: Alerta Tecnico de Comunicacion con registrador " & oRegistrador.Descripcion
                            cMailMessage.Body = "Agente = " & oSistemaCFG.Estacion & vbCrLf & "Fecha y hora = " & Now & vbCrLf & _
                                    "Registrador = " & oRegistrador.Descripcion & vbCrLf & _
                                    "IP = " & oRegistrador.IP & vbCrLf & _
                                    "Puerto = " & oRegistrador.TCP & vbCrLf & _
                                    "Modelo = " & fTextoModelo(oRegistrador.Modelo) & vbCrLf & vbCrLf & _
                                    "Ha fallado " & oComunicacionCFG.contadorErroresComunicacion & " veces la comunicacion con este reloj." & vbCrLf & _
                                    "Revise los daots del reloj, revise la red, problemas fisicos y/o programas filtros." & vbCrLf & _
                                    "(cables, hubs, switchs, firewall, antivirus, apertura y derivacion de puertos, etc.)"
                            Dim cSmtpClient As New SmtpClient
                            cSmtpClient.Host = oComunicacionCFG.smtpServer
                            cSmtpClient.Port = oComunicacionCFG.smtpPuerto
                            If (oComunicacionCFG.smtp_SSL = "S") Then
                                cSmtpClient.EnableSsl = True
                            Else
                                cSmtpClient.EnableSsl = False
                            End If
                            cSmtpClient.Credentials = New System.Net.NetworkCredential(oComunicacionCFG.smtpUsuario, oComunicacionCFG.smtpClave)
                            ' The counter is reset before Send, so a failed send still restarts
                            ' the count, and the next mail waits for a new series of failures.
                            oComunicacionCFG.contadorErroresComunicacion = 0
                            cSmtpClient.Send(cMailMessage)

                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "AT comunicacion", "Se ha enviado alerta tecnico de comunicacion via mail a " & oComunicacionCFG.smtp_destinatario, 2)
                            fGrabarLogAgente(oCNX, "AT comunicacion: " & "Se ha enviado alerta tecnico de comunicacion via mail a " & oComunicacionCFG.smtp_destinatario, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            swLog.WriteLine(" >>> Se ha generado un Alerta Tecnico de comunicacion y fue enviado  por email a:" & oComunicacionCFG.smtp_destinatario)
                            swALOut.WriteLine(Now & " -  >>> Se envio aviso por mail a: " & oComunicacionCFG.smtp_destinatario)
                        Catch ex As Exception
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "AT comunicacion", "Se genero alerta de comunicacion pero no se puedo enviar por email. Error envio: " & ex.Message, 2)
                            fGrabarLogAgente(oCNX, "AT comunicacion: " & "Se genero alerta de comunicacion pero no se puedo enviar por email. Error envio: " & ex.Message, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            swLog.WriteLine(" >>> Se ha generado un Alerta Tecnico de comunicacion pero NO fue enviado  por email. Error de envio: " & ex.Message)
                            swALOut.WriteLine(Now & " - >>> Intento de envio de mail fallido. Error: " & ex.Message)
                            swALOut.WriteLine(Now & " - >>> Datos de correo:  Srv: " _
                                            & oComunicacionCFG.smtpServer _
                                            & ", puerto: " & oComunicacionCFG.smtpPuerto _
                                            & ", cuenta: " & oComunicacionCFG.smtpUsuario _
                                            & ", seg SSL: :" & oComunicacionCFG.smtp_SSL _
                                            & ", destino: " & oComunicacionCFG.smtp_destinatario _
                                            )
                        End Try
                    End If

                    ' sw was opened before the connection attempt and nothing was written to it in
                    ' this branch; it is closed here.
                    sw.Close()
                    swALOut.Close()
                End If

                ' Disconnect runs for every clock, connected or not, before the next row is read.
                frmPrincipal.regSBXPC.Disconnect()
            End While

            ' registradoresActivos is only set to True here; this method does not clear it when no
            ' clock is active.
            If bRelojesActivos = False Then
                swLog.WriteLine(" >>> No hay registradores Cronos FCP activos")
            Else
                oComunicacionCFG.registradoresActivos = True
            End If

            dr.Close()
        Catch ex As Exception
            ' sEvento tells at which stage the failure happened, and iparamId holds the last
            ' device error code read, if any. One exception ends the whole run, so the remaining
            ' clocks are skipped.
            swLog.WriteLine(" Excepcion en rutina pLeerReloj SBXPC. Detalle:  " & ex.Message & ". Estado de la rutina: " & sEvento & ", posible codigo error del reloj: " & iparamId)
            swLog.Close()
            fEscribirExcepcion(ex.Message, "pLeerRelojesSBXPC", sEvento)
            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "error", ex.Message, 1)
            fGrabarLogAgente(oCNX, "Error: " & ex.Message, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
            ' oCNX is closed and reset, so the check at the start of the next run reopens it.
            cmdReloj.Cancel()
            oCNX.Close()
            oCNX.ResetState()
            Try
                sw.Close()
            Catch exx As Exception
            End Try
            Try
                If driCmd IsNot Nothing Then driCmd.Close()
                oCnxCronos.Close()
            Catch exx As Exception
            End Try
            ' The buffer is freed here because Exit Sub skips the normal release below.
            gch.Free()
            Exit Sub
        End Try
        ' Normal exit: close the log and unpin the template buffer.
        swLog.Close()
        gch.Free()
    End Sub


End Module
End Namespace
