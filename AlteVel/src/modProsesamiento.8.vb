' Polls, one after another, every active terminal of types 7 and 8 that belongs to this agent
' station, through the zkemkeeper CZKEM object. For each one it downloads the punch log and
' appends each punch to an output file; terminals that are not readers also store each punch
' through fGrabarCC on the cnxCCL connection. For each connected terminal the steps run in a fixed
' order: read, close the file, optional FTP upload, conditional clearing of the device log,
' optional clock sync, download of users and templates from enroller terminals, then replay of the
' user add and remove commands queued in lote_agente. Progress goes to an hourly log file, to the
' monitor list on frmPrincipal and to fGrabarLogAgente on the shared oCNX connection. Settings
' come from the module objects oComunicacionCFG and oSistemaCFG. A failed connection raises a
' shared counter that can trigger an alert mail, and any exception ends the whole pass after
' closing what it can.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.Mail

Namespace AlteVel
    Partial Module modProsesamiento


        ''' <summary>
        ''' Works through the terminals row by row. rDll is the per-terminal flag that decides
        ''' whether the device log may be cleared. paso names the current stage so the outer Catch
        ''' can report where an exception happened. oFichada and oRelog are created once and reused,
        ''' and their fields are reassigned for each record or terminal.
        ''' </summary>
        Public Sub pLeerRelojes(ByVal idEstacion As Long)
            Dim cmdReloj As New OleDbCommand()
            Dim cmdLoteAgente As New OleDbCommand()
            Dim cmdCNX As New OleDbCommand()

            Dim drReloj As OleDbDataReader
            Dim drLoteAgente As OleDbDataReader
            Dim rConnect, rDll As Boolean
            Dim x, jj, kk, rRegCC As Integer

            Dim oFichada As New cFichada
            Dim oLog As StreamWriter
            Dim oFichadaSalida As StreamWriter
            Dim vArchivo As String
            Dim vPort, rMachine, rBaudRate, rIP, rClave As Integer
            Dim cnxCCL As New OleDbConnection
            Dim regDuplicados, ci, cj, ix As Integer
            Dim paso, Motivo_Falla As String

            Dim oRelog As New cRegistrador
            Dim oHuella As New cHuella
            Dim idDedo As Integer
            Dim idEnroll As Long
            Dim vIdenroll As Integer
            Dim rReloj, rEnrollNumber, rRegRelojes, hVerificationType, vDevice_Status As Integer
            Dim vAnio, vMes, vDia, vHora, vMinuto As Integer
            Dim vErrorReloj, x1 As Integer
            Dim rInOutState, rWorkCode As Integer
            Dim ValorCampo As Long
            Dim Uprivilage As Integer
            Dim Uenabled As Boolean
            Dim rRostroLen As Integer
            Dim vUserID As String = ""
            Dim xFecha As String = ""
            Dim registradoresZK As Boolean = False
            Dim UserName As String = ""
            Dim XCardnumber As String = ""
            Dim XCardnumber2 As String = ""
            Dim axCZKEM1 As zkemkeeper.CZKEM

            paso = "Comienzo"
            Motivo_Falla = ""
            Try
                ' The log is opened in append mode with an hour-stamped name, so every run started
                ' within the same clock hour writes into the same file. For example, runs at 09:05
                ' and 09:40 on one day both write to lectura-yyyyMMdd-09.log under dirLog in the
                ' application folder. If this constructor throws, oLog stays Nothing, which the
                ' outer Catch checks before writing.
                oLog = New StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\lectura-" & Format(Now, "yyyyMMdd-HH") & ".log", True)

                oLog.WriteLine()
                oLog.WriteLine("AlteVel version " & My.Application.Info.Version.ToString)
                oLog.WriteLine(Now & " - Comienza proceso de lectura. Version de agente " & My.Application.Info.Version.ToString)
                ' oCNX is the module-wide connection shared with fGrabarLogAgente, the person and
                ' template lookups and cmdCNX. It is opened only when closed, so a connection left
                ' open by an earlier pass is reused.
                cmdCNX.Connection = oCNX
                cmdReloj.Connection = oCNX
                If oCNX.State = ConnectionState.Closed Then
                    oCNX.Open()
                End If
                ' Selects active, not deregistered terminals of types 7 and 8 whose id_agente is
                ' this station. es_enrolador desc puts enroller terminals first, so templates they
                ' store in this pass are already in the database when later terminals' queued add
                ' commands look them up. Ties are broken by id_reloj.
                cmdReloj.CommandText = "select id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, 
                                  descripcion, velocidad, touch, activo, filtro, puerto_serie, 
                                  ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, 
                                  archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, 
                                  mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, 
                                  estado_default, clave_comunicacion, id_tipo_acceso_reloj, borrar_al_descargar, 
                                  tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia, es_enrolador
                                FROM reloj 
                                WHERE id_tipo_reloj in (7,8) and fecha_baja is null and activo = 'S' and id_agente = " & oComunicacionCFG.Estacion & " ORDER BY es_enrolador desc, id_reloj asc"
                drReloj = cmdReloj.ExecuteReader()

                ' One iteration per terminal. Any exception inside leaves the While through the
                ' outer Catch, so terminals later in the result set are not polled in that run.
                While drReloj.Read()
                    paso = "Ciclo de relojes"
                    ' DoEvents lets the form repaint and respond between terminals, because the
                    ' status labels below are updated from this same thread while the device calls
                    ' block.
                    My.Application.DoEvents()
                    ' Set on the first row. It stays False only when the query returns no
                    ' terminal, and after the loop it becomes registradoresActivos.
                    registradoresZK = True
                    oRelog.Archivo = drReloj.Item("archivo_reg")
                    ' Only the exact value "S" enables per-terminal clearing. For non-reader
                    ' terminals this switch is tested together with oComunicacionCFG.Borrar before
                    ' ClearGLog.
                    If (drReloj.Item("borrar_al_descargar") = "S") Then
                        oRelog.Borrar = True
                    Else
                        oRelog.Borrar = False
                    End If
                    oRelog.Descripcion = drReloj.Item("descripcion")
                    oRelog.Clave = drReloj.Item("clave_comunicacion")

                    ' IDRegistrador is the key used in the lote_agente query and delete, and it is
                    ' copied into each punch as idReloj.
                    oRelog.IDRegistrador = CLng(drReloj.Item("id_reloj"))
                    oRelog.IP = Trim(drReloj.Item("ip_tcp"))
                    oRelog.Modelo = drReloj.Item("id_tipo_reloj")
                    ' id_fabrica becomes Numero, which is the machine number rMachine passed to
                    ' every device call and is also written as Registrador on each punch.
                    oRelog.Numero = drReloj.Item("id_fabrica")
                    ' A null serial port falls back to COM1, which is then passed to fNumeroPuerto
                    ' to get the port used by Connect_Com.
                    If Not IsDBNull(drReloj.Item("puerto_serie")) Then
                        oRelog.serie = drReloj.Item("puerto_serie")
                    Else
                        oRelog.serie = "COM1"
                    End If
                    ' puerto_tcp is later copied to rIP and passed as the port argument of
                    ' Connect_Net.
                    oRelog.TCP = drReloj.Item("puerto_tcp")
                    oRelog.TipoComunicacion = drReloj.Item("id_tipo_comunicacion")
                    oRelog.Velocidad = drReloj.Item("velocidad")
                    ' Clock sync is on only for "S"; both null and any other value leave it off.
                    If Not IsDBNull(drReloj.Item("actualizar_hora")) Then
                        If drReloj.Item("actualizar_hora") = "S" Then
                            oRelog.ActualizarFechaHora = True
                        Else
                            oRelog.ActualizarFechaHora = False
                        End If
                    Else
                        oRelog.ActualizarFechaHora = False
                    End If
                    ' EsLector and esEnrolador keep the raw column text. A value other than "N"
                    ' skips storing and FTP, and only "S" gets the reader clearing rule, so a
                    ' value that is neither is treated like a non-reader for clearing but never
                    ' stores.
                    oRelog.EsLector = drReloj.Item("es_lector")
                    oRelog.esEnrolador = drReloj.Item("es_enrolador")


                    oLog.WriteLine(Now & " > Registrador: " & oRelog.Descripcion & ". Es lector: " & oRelog.EsLector & ". Es enrolador: " & oRelog.esEnrolador)

                    ' The labels are refreshed explicitly so the text shows while the blocking
                    ' device calls run. Across pAgregarItmMonitoreo calls, the last argument is 0
                    ' for progress, 1 for failures and 2 for notices such as duplicates or empty
                    ' terminals.
                    frmPrincipal.lblComEstado.Text = "Conectando con: " & oRelog.Descripcion
                    frmPrincipal.lblComInfo.Text = ""
                    frmPrincipal.lblComEstado.Refresh()
                    frmPrincipal.lblComInfo.Refresh()
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Conectando", "IP: " & oRelog.IP & ". EsLector: " & oRelog.EsLector, 0)
                    ' Each notable step is reported three ways: the hour log file, the monitor
                    ' list, and fGrabarLogAgente on oCNX with the station and a terminal label.
                    fGrabarLogAgente(oCNX, "Conectando. IP: " & oRelog.IP & ". EsLector: " & oRelog.EsLector, oComunicacionCFG.Estacion, oRelog.Descripcion)

                    'formato de salida archivos
                    If oComunicacionCFG.FormatoSalida = "S" Then
                        ' FormatoSalida "S" and "F" create a new timestamped file for each
                        ' terminal on each pass, named with the 24-hour HH pattern. Any other
                        ' value appends to the terminal's archivo_reg, so that file, and each
                        ' FTP upload of it, keeps growing
                        ' across passes until the size check below rotates it.
                        vArchivo = My.Application.Info.DirectoryPath & "\AR_2011_" & Format(Now, "yyyyMMdd") & "_" & Format(Now, "HHmmss") & ".txt"
                    ElseIf oComunicacionCFG.FormatoSalida = "F" Then
                        ' The F format joins the date and time digits with no separator between
                        ' them, while the S format above puts an underscore between them.
                        vArchivo = My.Application.Info.DirectoryPath & "\CRONOS_OUT_" & Format(Now, "yyyyMMdd") & Format(Now, "HHmmss") & ".txt"
                    Else
                        ' In the default mode archivo_reg is used as given; if it is a bare file
                        ' name, it is resolved below.
                        vArchivo = oRelog.Archivo
                    End If

                    Dim strTmp As String
                    Dim vFlag, rTmpLength As Integer
                    Dim saux As String

                    Try
                        ' A path with no directory part is placed under the application folder.
                        ' With archivo_reg "reloj1.txt" and dirLog "logs" the result is
                        ' <app>\logs\reloj1.txt; with an empty dirLog it is <app>\reloj1.txt.
                        ' Paths that already contain a directory, including the timestamped S and
                        ' F names, are left untouched. A parsing exception leaves vArchivo
                        ' unchanged.
                        If Path.GetDirectoryName(vArchivo) = "" Then
                            ' Both non-empty dirLog branches build the same path; only an empty
                            ' dirLog drops the subfolder segment.
                            If Path.GetDirectoryName(oSistemaCFG.dirLog) = "" Then
                                If oSistemaCFG.dirLog.Length > 0 Then
                                    vArchivo = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & vArchivo
                                Else
                                    vArchivo = My.Application.Info.DirectoryPath & "\" & vArchivo
                                End If
                            Else
                                vArchivo = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & vArchivo
                            End If
                        End If
                    Catch ex As Exception
                        'nada que hace
                    End Try
                    'control de tamaño de archivo
                    Try
                        ' Rotation keeps the append-mode file from growing without bound. Above
                        ' 512000 bytes the file is copied to a name suffixed with -yyyyMMdd-HHmm
                        ' and then deleted, so the StreamWriter below starts a new file. If the
                        ' copy target already exists, as with two rotations in the same minute,
                        ' CopyFile throws. The empty Catch absorbs it, and the original is kept
                        ' and appended to.
                        If My.Computer.FileSystem.FileExists(vArchivo) Then
                            If My.Computer.FileSystem.GetFileInfo(vArchivo).Length > 512000 Then
                                My.Computer.FileSystem.CopyFile(vArchivo, vArchivo & "-" & Format(Now, "yyyyMMdd-HHmm"))
                                My.Computer.FileSystem.DeleteFile(vArchivo)
                                oLog.WriteLine(Now & " >> Renombrando archivo por control de tamaño a " & vArchivo & "-" & Format(Now, "yyyyMMdd-HHmm"))
                            End If
                        End If
                    Catch ex As Exception
                        'aqui porque no pudo encontrar archivo
                    End Try

                    ' Append mode creates the file when it is absent. This writer is closed on
                    ' each path: after a password failure, after reading, after a failed
                    ' connection, or in the outer Catch.
                    oFichadaSalida = New StreamWriter(vArchivo, True)
                    oLog.WriteLine(" >>> Archivo: " & vArchivo)
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Archivo", vArchivo, 0)
                    fGrabarLogAgente(oCNX, "Archivo " & vArchivo, oComunicacionCFG.Estacion, oRelog.Descripcion)

                    ' A new SDK object is created for each terminal and disconnected at the end of
                    ' that terminal's iteration.
                    axCZKEM1 = New zkemkeeper.CZKEM

                    ' Only the values the chosen transport needs are used: vPort and rBaudRate for
                    ' serial, the IP and rIP as port for network, and rMachine for USB. rMachine
                    ' is also the device number in every later call.
                    vPort = fNumeroPuerto(oRelog.serie)
                    rMachine = oRelog.Numero
                    rBaudRate = oRelog.Velocidad
                    rIP = oRelog.TCP
                    ' Val reads the leading numeric part of the stored password, so "123abc" gives
                    ' 123 and a non-numeric text gives 0. The result is set on the object before
                    ' any Connect_ call.
                    rClave = Val(oRelog.Clave)

                    paso = "Clave comunicacion"
                    ' On a password failure the terminal is skipped entirely. No connection was
                    ' attempted, so neither Disconnect nor the communication error counter below
                    ' is reached.
                    If Not axCZKEM1.SetCommPassword(rClave) Then
                        oLog.WriteLine(" >>> No se pudo varificar  la clave de comunicacion.")
                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Error", " No se pudo verificar la clave de comunicacion", 1)
                        fGrabarLogAgente(oCNX, "No se puedo verificar la clave de comunicacion", oComunicacionCFG.Estacion, oRelog.Descripcion)
                        oFichadaSalida.Close()
                    Else
                        paso = "Conexion con registrador"
                        ' TipoComunicacion 1 is serial and 2 is TCP; every other value, including
                        ' 0, takes the USB call.
                        If oRelog.TipoComunicacion = 1 Then
                            rConnect = axCZKEM1.Connect_Com(vPort, rMachine, rBaudRate)
                        ElseIf oRelog.TipoComunicacion = 2 Then
                            rConnect = axCZKEM1.Connect_Net(Trim(oRelog.IP), rIP)
                        Else
                            rConnect = axCZKEM1.Connect_USB(rMachine)
                        End If

                        ' Reading, clearing, clock sync, enroller download and command replay all
                        ' sit inside this branch. A failed connect goes to the Else branch that
                        ' counts communication errors.
                        If rConnect Then

                            ' rDll starts True for each connected terminal and is set False by any
                            ' read, store or FTP failure. By the clearing step it therefore means
                            ' nothing went wrong for this terminal in this pass.
                            rDll = True
                            ' x receives the count the terminal reports, logged as the number of
                            ' punches. Before clearing it is compared with jj, the number actually
                            ' read, and a zero x marks an empty terminal.
                            axCZKEM1.GetDeviceStatus(rMachine, 6, x)
                            frmPrincipal.lblComEstado.Text = "Leyendo datos de: " & oRelog.Descripcion
                            frmPrincipal.lblComEstado.Refresh()
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Conectando", "Conectado con exito !!", 0)
                            fGrabarLogAgente(oCNX, "Conectado con exito !!", oComunicacionCFG.Estacion, oRelog.Descripcion)

                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Inicialzando", "Cantidad de fichadas: " & x, 0)
                            fGrabarLogAgente(oCNX, "Cantidad de fichadas: " & x, oComunicacionCFG.Estacion, oRelog.Descripcion)
                            oLog.WriteLine(" >>> Cantidad de fichadas: " & x)
                            ' Per-terminal counters: jj counts records read, kk failed records,
                            ' rRegCC records stored and regDuplicados records rejected as
                            ' duplicates. They are reset here because the clearing check compares
                            ' them for this terminal only.
                            jj = 0
                            kk = 0
                            rRegCC = 0
                            regDuplicados = 0

                            'abrir y cerrar conexcion con base de datos de CC Local
                            paso = "Conexion base de datos"
                            ' cnxCCL is one connection object reused for every terminal. Its
                            ' ConnectionString can be assigned here because the previous iteration
                            ' closed the connection. It is closed after reading and reopened for
                            ' the command queue.
                            cnxCCL.ConnectionString = fCadenaConexion()
                            cnxCCL.Open()

                            ' oRelog.Modelo selects the download API: mBW uses numeric enroll
                            ' numbers, and mTFT uses the SSR_ calls with string user ids. Any
                            ' other model reads nothing, which leaves jj at 0.
                            If oRelog.Modelo = mBW Then
                                'reloj blanco y negro B/N
                                If axCZKEM1.ReadAllGLogData(rMachine) Then
                                    paso = "lectura reloj BW"
                                    oLog.WriteLine(" >>> Descargando fichadas ...")
                                    frmPrincipal.lblComEstado.Text = "Descargando de: " & oRelog.Descripcion
                                    frmPrincipal.lblComEstado.Refresh()
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descargando", "Modelo B&W", 0)
                                    fGrabarLogAgente(oCNX, "Modelo B&W", oComunicacionCFG.Estacion, oRelog.Descripcion)

                                    ' Each call returns one record by filling the ByRef variables,
                                    ' and the loop ends at the first False.
                                    Do While (axCZKEM1.GetGeneralLogData(rMachine, rReloj, rEnrollNumber, rRegRelojes, hVerificationType, vDevice_Status, vAnio, vMes, vDia, vHora, vMinuto))

                                        My.Application.DoEvents()
                                        jj = jj + 1
                                        ' Fecha is the date as yyyyMMdd text and Hora is the
                                        ' minutes since midnight. A punch at 14:35 gives Hora = 14
                                        ' * 60 + 35 = 875, which fHoraIntStr formats for the log
                                        ' and monitor lines.
                                        oFichada.Fecha = Format(vAnio, "0000") & Format(vMes, "00") & Format(vDia, "00")
                                        oFichada.Hora = vHora * 60 + vMinuto

                                        oFichada.Numero = rEnrollNumber.ToString
                                        ' Registrador carries the factory number and idReloj the
                                        ' database id; fGrabarCC receives both through oFichada.
                                        oFichada.Registrador = oRelog.Numero
                                        oFichada.idReloj = oRelog.IDRegistrador
                                        oFichada.Evento = CStr(vDevice_Status)
                                        oFichada.idReloj = oRelog.IDRegistrador
                                        xFecha = Format(vDia, "00") & "/" & Format(vMes, "00") & "/" & Format(vAnio, "0000")
                                        ' The output line is written before any database attempt,
                                        ' so the file holds every record read, including those
                                        ' later rejected as duplicates or failed stores.
                                        oFichadaSalida.WriteLine(fFormatearFichadaSalida(oFichada, oComunicacionCFG.FormatoSalida))
                                        oLog.WriteLine(" >>> " & Format(CInt(oFichada.Numero), "00000") & " " & xFecha & " " & fHoraIntStr(oFichada.Hora) & " " & Format(CInt(oFichada.Registrador), "00") & " " & oFichada.Evento)
                                        frmPrincipal.lblComInfo.Text = oFichada.Numero & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora)
                                        frmPrincipal.lblComInfo.Refresh()
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descargando", "Reg: " & Format(jj, "000") & " - " & Format(CInt(oFichada.Numero), "00000") & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora) & " " & oFichada.Registrador & " " & oFichada.Evento, 0)
                                        fGrabarLogAgente(oCNX, "Reg: " & Format(jj, "000") & " - " & Format(CInt(oFichada.Numero), "00000") & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora) & " " & oFichada.Registrador & " " & oFichada.Evento, oComunicacionCFG.Estacion, oRelog.Descripcion)

                                        oFichada.id = 0
                                        If oFichada.id < 0 Then
                                            oFichadaSalida.WriteLine(oFichada.Fecha & " " & oFichada.Hora & " " & oFichada.Numero & " " & oFichada.Registrador & " " & oFichada.Evento & " > error= " & oFichada.Fecha)
                                            kk = kk + 1
                                        Else
                                            ' Only terminals with EsLector "N" store punches;
                                            ' reader terminals produce the file and log lines but
                                            ' nothing in the database.
                                            If oRelog.EsLector = "N" Then
                                                ' fGrabarCC stores through cnxCCL, which was opened
                                                ' above for this terminal.
                                                If fGrabarCC(oFichada, cnxCCL) Then
                                                    rRegCC = rRegCC + 1
                                                Else
                                                    ' After a False from fGrabarCC, oFichada.Fecha is
                                                    ' compared with "Duplicado" and logged as the
                                                    ' reason, so here the record's date field carries
                                                    ' the failure text. A duplicate is counted and
                                                    ' leaves rDll untouched; any other failure sets rDll
                                                    ' False and blocks clearing.
                                                    If oFichada.Fecha = "Duplicado" Then
                                                        oLog.WriteLine(" >>> No se graba el registro en Cronos Control. Registro " & oFichada.Fecha)
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "No grabo el registro", oFichada.Fecha, 2)
                                                        fGrabarLogAgente(oCNX, "No grabo el registro: " & oFichada.Fecha, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                        regDuplicados = regDuplicados + 1
                                                    Else
                                                        oLog.WriteLine(" >>> Error al grabar registro en Cronos Control. Error " & oFichada.Fecha)
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "No grabo el registro", oFichada.Fecha, 1)
                                                        fGrabarLogAgente(oCNX, "No grabo el registro: " & oFichada.Fecha, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                        rDll = False
                                                        Motivo_Falla = "no se pudo grabar en cronos control"

                                                    End If
                                                End If
                                            Else
                                                ' si es lector no debo guardar las registraciones
                                            End If
                                        End If

                                    Loop
                                    ' Only the stored count is logged here; the TFT branch writes
                                    ' a fuller summary.
                                    oLog.WriteLine(" >>> Registros grabados: " & rRegCC)
                                Else
                                    ' ReadAllGLogData returned False. With x = 0 the terminal is
                                    ' reported as empty; otherwise GetLastError supplies a code.
                                    ' rDll is False either way, so a non-reader terminal is not
                                    ' cleared, while a reader with x = 0 still is, by the rule in
                                    ' the clearing step.
                                    rDll = False
                                    If x = 0 Then
                                        frmPrincipal.lblComInfo.Text = "Equipo " & oRelog.Descripcion & " sin registraciones"
                                        frmPrincipal.lblComInfo.Refresh()

                                        oLog.WriteLine(" >>> Equipo sin registraciones")
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Inicializando", "Equipo sin registraciones", 2)
                                        fGrabarLogAgente(oCNX, "Equipo sin registraciones", oComunicacionCFG.Estacion, oRelog.Descripcion)
                                        Motivo_Falla = "equipo sin registraciones"

                                    Else
                                        axCZKEM1.GetLastError(vErrorReloj)
                                        If vErrorReloj <> 0 Then
                                            oLog.WriteLine("Error leyendo registrador. Error: " & vErrorReloj)
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Inicializando", "Error: " & vErrorReloj, 1)
                                            fGrabarLogAgente(oCNX, "Inicializando: error: " & vErrorReloj, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                            Motivo_Falla = "Error: " & vErrorReloj
                                        End If
                                    End If
                                End If

                                'reloj a color TFT
                            ElseIf oRelog.Modelo = mTFT Then
                                paso = "lectura reloj TFT"
                                ' ReadGeneralLogData loads the log that SSR_GetGeneralLogData then
                                ' walks record by record.
                                If axCZKEM1.ReadGeneralLogData(rMachine) Then
                                    oLog.WriteLine(" >>> Descargando fichadas ...")
                                    frmPrincipal.lblComEstado.Text = "Descargando de: " & oRelog.Descripcion
                                    frmPrincipal.lblComEstado.Refresh()
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descargando", "Modelo TFT", 0)
                                    fGrabarLogAgente(oCNX, "Modelo TFT", oComunicacionCFG.Estacion, oRelog.Descripcion)
                                    jj = 0
                                    kk = 0
                                    rRegCC = 0
                                    ' The user id arrives as a string in vUserID, and
                                    ' vDevice_Status supplies Evento as in the B&W loop.
                                    While (axCZKEM1.SSR_GetGeneralLogData(rMachine, vUserID, hVerificationType, vDevice_Status, vAnio, vMes, vDia, vHora, vMinuto, rInOutState, rWorkCode))
                                        My.Application.DoEvents()
                                        jj = jj + 1
                                        oFichada.Fecha = Format(vAnio, "0000") & Format(vMes, "00") & Format(vDia, "00")
                                        oFichada.Hora = vHora * 60 + vMinuto
                                        oFichada.Numero = vUserID
                                        oFichada.Registrador = oRelog.Numero
                                        oFichada.idReloj = oRelog.IDRegistrador
                                        oFichada.Evento = CStr(vDevice_Status)

                                        frmPrincipal.lblComInfo.Text = oFichada.Numero & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora) & " " & oFichada.Registrador & oFichada.Evento
                                        frmPrincipal.lblComInfo.Refresh()
                                        ' The TFT user id is a string and may be non-numeric, so
                                        ' here and in the log line below it is padded to five
                                        ' characters instead of being converted.
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descargando", "Reg: " & Format(jj, "000") & " - " & oFichada.Numero.PadLeft(5, "0"c) & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora) & " " & oFichada.Registrador & " " & oFichada.Evento, 0)
                                        fGrabarLogAgente(oCNX, "Reg: " & Format(jj, "000") & " - " & oFichada.Numero.PadLeft(5, "0"c) & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora) & " " & oFichada.Registrador & " " & oFichada.Evento, oComunicacionCFG.Estacion, oRelog.Descripcion)

                                        xFecha = Format(vDia, "00") & "/" & Format(vMes, "00") & "/" & Format(vAnio, "0000")
                                        ' As in the B&W loop, the file line is written before
                                        ' storing, so the file also keeps the records the store
                                        ' rejects.
                                        oFichadaSalida.WriteLine(fFormatearFichadaSalida(oFichada, oComunicacionCFG.FormatoSalida))
                                        oLog.WriteLine(" >>> " & oFichada.Numero.PadLeft(5, "0"c) & " " & xFecha & " " & fHoraIntStr(oFichada.Hora) & " " & Format(CInt(oFichada.Registrador), "00") & " " & oFichada.Evento)
                                        oFichada.id = 0
                                        If oFichada.id < 0 Then
                                            kk = kk + 1
                                        Else
                                            If oRelog.EsLector = "N" Then
                                                If fGrabarCC(oFichada, cnxCCL) Then
                                                    rRegCC = rRegCC + 1
                                                Else
                                                    ' The same duplicate test as the B&W loop, except
                                                    ' that here a failed store is also counted in kk.
                                                    If oFichada.Fecha = "Duplicado" Then
                                                        oLog.WriteLine(" >>> No graba el registro en Cronos Control. Registro " & oFichada.Fecha)
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "No grabo el registro", oFichada.Fecha, 2)
                                                        fGrabarLogAgente(oCNX, "No grabo el registro: " & oFichada.Fecha, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                        regDuplicados = regDuplicados + 1
                                                    Else
                                                        oLog.WriteLine(" >>> Error al grabar registro en Cronos Control. Error " & oFichada.Fecha)
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "No grabo el registro", oFichada.Fecha, 1)
                                                        fGrabarLogAgente(oCNX, "No grabo el registro: " & oFichada.Fecha, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                        rDll = False
                                                        kk = kk + 1
                                                        Motivo_Falla = "no se pudo grabar en cronos control"
                                                    End If
                                                End If
                                            Else
                                                ' si es lector no debo guardar las registraciones
                                            End If
                                        End If

                                    End While
                                    ' x is the count reported after connecting and jj the records
                                    ' read, so the log shows both alongside the stored and
                                    ' duplicate counts the clearing rule compares.
                                    oLog.WriteLine(" >>> Registros Inicializados: " & x & ". Registros leidos: " & jj & ". Grabados en Cronos control: " & rRegCC & ". Duplicados: " & regDuplicados)
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Informacion", "R.Inicializados: " & x & ". R.Leidos: " & jj & ". Grabados CCl: " & rRegCC & ". Duplicados: " & regDuplicados, 0)
                                    fGrabarLogAgente(oCNX, "R.Inicializados: " & x & ". R.Leidos: " & jj & ". Grabados CCl: " & rRegCC & ". Duplicados: " & regDuplicados, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                Else
                                    rDll = False
                                    If x = 0 Then
                                        frmPrincipal.lblComInfo.Text = "Equipo " & oRelog.Descripcion & " sin registraciones"
                                        frmPrincipal.lblComInfo.Refresh()

                                        oLog.WriteLine(" >>> Equipo sin registraciones")
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Inicializando", "Equipo sin registraciones", 2)
                                        fGrabarLogAgente(oCNX, "Equipo sin registraciones", oComunicacionCFG.Estacion, oRelog.Descripcion)

                                    Else
                                        axCZKEM1.GetLastError(vErrorReloj)
                                        If vErrorReloj <> 0 Then
                                            oLog.WriteLine("Error leyendo registrador. Error: " & vErrorReloj)
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Inicializando", "Error: " & vErrorReloj, 1)
                                            fGrabarLogAgente(oCNX, "Error inicializando: " & vErrorReloj, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                            Motivo_Falla = "Error: " & vErrorReloj
                                        End If
                                    End If
                                End If

                            End If

                            ' The output file is closed here, which flushes it to disk before the
                            ' FTP step uploads it. cnxCCL is closed between reading and the
                            ' command queue.
                            oFichadaSalida.Close()
                            cnxCCL.Close()

                            '****************************************************************************************************************
                            'FUNCIONALIDAD SUBIR REGISTROS AL FTP

                            paso = "envio archivo FTP"
                            ' Upload needs the global EnvioFTP "S", a non-reader terminal and at
                            ' least one record read in this pass. A pass that read nothing
                            ' therefore sends nothing, even if the appended file holds older
                            ' records.
                            If oComunicacionCFG.EnvioFTP = "S" And oRelog.EsLector = "N" And jj > 0 Then
                                Dim rl As String
                                ' EnviarArchivoFTP reports success only by the exact text "OK".
                                ' Any other return is taken as the error detail and sets rDll
                                ' False, so the device log is kept when the upload fails.
                                rl = EnviarArchivoFTP(vArchivo, oComunicacionCFG)
                                If rl = "OK" Then
                                    oLog.WriteLine(" >>> Envio del archivo " & vArchivo & " por FTP con exito")
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Envio FTP", "Se envio el archivo " & vArchivo & " con exito", 0)
                                    fGrabarLogAgente(oCNX, "FTP: Se envio el archivo " & vArchivo & " con exito", oComunicacionCFG.Estacion, oRelog.Descripcion)
                                Else
                                    rDll = False
                                    oLog.WriteLine(" >>> Error en el envio FTP. Detalle: " & rl)
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Envio FTP", "Error de envio, archivo: " & oRelog.Archivo & ". Error: " & rl, 1)
                                    fGrabarLogAgente(oCNX, "FTP: Error de envio, archivo: " & oRelog.Archivo & ". Error: " & rl, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                    Motivo_Falla = "No se pudo subir al FTP"
                                End If
                            End If

                            '****************************************************************************************************************
                            'FUNCIONALIDAD BORRAR FICHADAS

                            paso = "Borrado de fichadas"

                            ' Clearing is decided here. A reader terminal (EsLector "S") is
                            ' cleared whenever its log was read or it reported no records,
                            ' whatever the Borrar settings say, because the read loop never stores
                            ' its punches in the database. Any other terminal needs rDll still
                            ' True, meaning no read, store or FTP failure earlier in this pass.
                            If oRelog.EsLector = "S" Then
                                ' Precedence makes this rDll Or (x = 0). With rDll False and x = 5
                                ' the reader is kept; with x = 0 it is cleared.
                                rDll = rDll Or x = 0
                            ElseIf rDll Then
                                ' Both switches must be on: the global oComunicacionCFG.Borrar and
                                ' the terminal's borrar_al_descargar.
                                If oComunicacionCFG.Borrar And oRelog.Borrar Then
                                    ' rDll is already True to reach this point, so only jj > 0
                                    ' decides this branch.
                                    If rDll And jj > 0 Then
                                        ' When x equals jj, every reported record was read and
                                        ' clearing proceeds. Otherwise jj must match the stored
                                        ' count, the duplicate count or their sum. With x = 10, jj
                                        ' = 9, rRegCC = 7 and regDuplicados = 2, 7 + 2 = 9 and
                                        ' clearing proceeds; with regDuplicados = 1 nothing
                                        ' matches and rDll becomes False.
                                        If (x <> jj) Then
                                            If Not (jj = rRegCC Or jj = regDuplicados Or jj = (rRegCC + regDuplicados)) Then
                                                rDll = False
                                                Motivo_Falla = "No coincide la inicializacion con la cantidad de fichadas leidas, ni las leidas con las grabadas."
                                            End If
                                        End If
                                    Else
                                        ' With nothing read, clearing is refused; a terminal that
                                        ' also reported zero records is logged as empty.
                                        rDll = False
                                        If x = 0 Then
                                            rDll = False
                                            Motivo_Falla = "Reloj sin registraciones"
                                        End If
                                    End If
                                Else
                                    ' Either switch off refuses clearing. When both messages are
                                    ' assigned, the second one is kept.
                                    rDll = False
                                    If oComunicacionCFG.Borrar = False Then
                                        Motivo_Falla = "La funcion de borrar del sistema esta desactivada."
                                    End If
                                    If oRegistrador.Borrar = False Then
                                        Motivo_Falla = "La funcion de borrar del registrador esta desactivada."
                                    End If

                                End If
                            End If

                            ' The terminal is disabled for the duration of ClearGLog and
                            ' re-enabled afterwards, whether or not clearing succeeded.
                            If rDll Then
                                axCZKEM1.EnableDevice(rMachine, False)
                                frmPrincipal.lblComEstado.Text = "Borrando fichadas leidas ..."
                                frmPrincipal.lblComInfo.Text = "Reloj " & oRelog.Descripcion
                                frmPrincipal.lblComEstado.Refresh()
                                frmPrincipal.lblComInfo.Refresh()
                                ' On success x is zeroed to show the log is now empty. On failure
                                ' the code comes from GetLastError, and x keeps the count reported
                                ' at connect time.
                                If axCZKEM1.ClearGLog(rMachine) Then
                                    x = 0
                                    oLog.WriteLine(" >>> Borrado de registraciones OK")
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Borrando", "Registraciones borradas con exito", 0)
                                    fGrabarLogAgente(oCNX, "Registraciones borradas con exito", oComunicacionCFG.Estacion, oRelog.Descripcion)
                                Else
                                    axCZKEM1.GetLastError(vErrorReloj)
                                    oLog.WriteLine(" >>> No se borran las registraciones. Error: " & vErrorReloj)
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Borrando", "No se borran las registraciones. Error: " & vErrorReloj, 1)
                                    fGrabarLogAgente(oCNX, "No se borran las registraciones. Error: " & vErrorReloj, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                End If
                                axCZKEM1.EnableDevice(rMachine, True)

                            Else
                                'actualizar mensaje por falla de borrado
                                oLog.WriteLine(" >>> No se borran las registraciones. " & Motivo_Falla)
                                ' Motivo_Falla is initialised once before the terminal loop and
                                ' only ever overwritten. The text shown is the last reason
                                ' assigned, which may come from the read, store or FTP step or
                                ' from the checks above.
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Borrando", "No se borran las registraciones. " & Motivo_Falla, 2)
                                fGrabarLogAgente(oCNX, "No se borran las registraciones. " & Motivo_Falla, oComunicacionCFG.Estacion, oRelog.Descripcion)
                            End If

                            'implementado 22-06-2011
                            paso = "Actualizacion fecha y hroa"
                            oLog.WriteLine(paso)
                            ' Runs after the clearing step whatever its outcome. SetDeviceTime is
                            ' given only the machine number, and the log records this computer's
                            ' Now alongside it.
                            If oRelog.ActualizarFechaHora = True Then
                                If axCZKEM1.SetDeviceTime(rMachine) Then
                                    oLog.WriteLine(" >>> Fecha y hora actualizada: " & Now())
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Actualizando FechaHora", "Se actualizo fecha y hora: " & Now(), 0)
                                    fGrabarLogAgente(oCNX, "Se actualizo fecha y hora: " & Now(), oComunicacionCFG.Estacion, oRelog.Descripcion)
                                Else
                                    axCZKEM1.GetLastError(vErrorReloj)
                                    oLog.WriteLine(" >>> Error actualizando fecha y hora")
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Actualizando FechaHora", "No se pudo actualizar fecha y hora. Error:" & vErrorReloj, 1)
                                    fGrabarLogAgente(oCNX, "No se pudo actualizar fecha y hora. Error:" & vErrorReloj, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                End If

                            End If
                            '****************************************************************************************************************
                            'FUNCIONALIDAD DE ENROLADORES

                            'descargar huellas de enroladores 
                            paso = "descargar huellas de enroladores"
                            oLog.WriteLine(paso)
                            ' Enrollment download needs the global switch "S" and an enroller
                            ' terminal. It runs before the command queue, so the data it stores is
                            ' visible to the commands queued for this same terminal.
                            If oComunicacionCFG.sincronizarHuellasAsistencia = "S" And oRelog.esEnrolador = "S" Then
                                'para cada template preguntar si la persona existe y si la persona ya tiene huellas
                                'si la persona tiene huellas, no descargarla
                                oLog.WriteLine(" > Funcion ES ENROLADOR activa ")
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Es enrolador", "Buscando y descargando huellas nuevas", 0)
                                fGrabarLogAgente(oCNX, "Es enrolador: Buscando y descargando huellas nuevas", oComunicacionCFG.Estacion, oRelog.Descripcion)
                                If oRelog.Modelo = mBW Then

                                    ' ReadAllUserID loads the user list into the SDK object.
                                    ' GetAllUserInfo then returns one user per call until it
                                    ' returns False.
                                    axCZKEM1.ReadAllUserID(rMachine)
                                    Do While (axCZKEM1.GetAllUserInfo(rMachine, rEnrollNumber, UserName, XCardnumber, Uprivilage, Uenabled))
                                        ' oPersona is a module-level object replaced on each
                                        ' lookup; IDPersona > 0 means the enroll number matched a
                                        ' person.
                                        oPersona = fBuscarPersonaIdEnroll(rEnrollNumber, oCNX, oSistemaCFG)
                                        If oPersona.IDPersona > 0 Then
                                            oPersona.Huellas = fBuscarHuellas(oPersona.IDPersona, oCNX)
                                            If oPersona.Huellas.Count <= 0 Then

                                                axCZKEM1.GetStrCardNumber(XCardnumber2)
                                                ' The UPDATE overwrites nombre_corto, clave_reloj
                                                ' and tipo_privilegio_reloj with the terminal's
                                                ' values. OleDb binds ? placeholders by position, so
                                                ' the AddWithValue calls must stay in placeholder
                                                ' order; the names given play no part in matching.
                                                ' Clearing Parameters after each statement keeps
                                                ' them out of the next use of the shared cmdCNX.
                                                cmdCNX.CommandText = "UPDATE persona SET nombre_corto = ?, clave_reloj = ?, tipo_privilegio_reloj = " & Uprivilage & " WHERE id_persona = " & oPersona.IDPersona
                                                cmdCNX.Parameters.AddWithValue("@nombre_corto", If(UserName, ""))
                                                cmdCNX.Parameters.AddWithValue("@clave_reloj", If(XCardnumber, ""))
                                                cmdCNX.ExecuteNonQuery()
                                                cmdCNX.Parameters.Clear()
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descarga info usuario", "IdEnrrol: " & rEnrollNumber & ", Displau: " & UserName, 0)
                                                fGrabarLogAgente(oCNX, "Descarga info usuario: IdEnrrol: " & rEnrollNumber & ", Displau: " & UserName, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                oLog.WriteLine(" >>> id Enrrol: " & rEnrollNumber & " Nombre display: " & UserName)
                                                oLog.WriteLine(" >>>>> Se descargo  info de usuario del reloj OK")

                                                ' Finger indexes 0 to 9 are tried one by one. Each
                                                ' template the call returns is inserted as a new
                                                ' huella_persona row, with a null template stored as
                                                ' an empty string.
                                                For idDedo = 0 To 9
                                                    If (axCZKEM1.GetUserTmpExStr(rMachine, oPersona.IDEnroll, idDedo, vFlag, strTmp, rTmpLength)) Then
                                                        cmdCNX.CommandText = "INSERT INTO huella_persona (id_persona, dedo, huella) values (" & oPersona.IDPersona & ", " & idDedo & ", ?)"
                                                        cmdCNX.Parameters.AddWithValue("@huella", If(strTmp, ""))
                                                        cmdCNX.ExecuteNonQuery()
                                                        cmdCNX.Parameters.Clear()
                                                        oLog.WriteLine(" >>>>> Se descargo huella " & idDedo & ": OK")
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descarga huella", "IdEnrrol: " & rEnrollNumber & " Huella: " & idDedo, 0)
                                                        fGrabarLogAgente(oCNX, "Descarga huella: IdEnrrol: " & rEnrollNumber & " Huella: " & idDedo, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Loop
                                ElseIf oRelog.Modelo = mTFT Then
                                    axCZKEM1.ReadAllUserID(rMachine)
                                    ' Same flow as the B&W branch through the SSR_ calls, but a
                                    ' person is skipped if either fingerprints or a face template
                                    ' is already stored.
                                    Do While (axCZKEM1.SSR_GetAllUserInfo(rMachine, rEnrollNumber, UserName, XCardnumber, Uprivilage, Uenabled))
                                        oPersona = fBuscarPersonaIdEnroll(rEnrollNumber, oCNX, oSistemaCFG)
                                        If oPersona.IDPersona > 0 Then
                                            oPersona.Huellas = fBuscarHuellas(oPersona.IDPersona, oCNX)
                                            If oPersona.Huellas.Count <= 0 And oPersona.sFaceTmp.Length < 1 Then

                                                axCZKEM1.GetStrCardNumber(XCardnumber2)
                                                cmdCNX.CommandText = "UPDATE persona SET nombre_corto = ?, clave_reloj = ?, tipo_privilegio_reloj = " & Uprivilage & " WHERE id_persona =  " & oPersona.IDPersona
                                                cmdCNX.Parameters.AddWithValue("@nombre_corto", If(UserName, ""))
                                                cmdCNX.Parameters.AddWithValue("@clave_reloj", If(XCardnumber, ""))
                                                cmdCNX.ExecuteNonQuery()
                                                cmdCNX.Parameters.Clear()
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descarga info usuario", "IdEnrrol: " & rEnrollNumber & ", Displau: " & UserName, 0)
                                                fGrabarLogAgente(oCNX, "Descarga info usuario: IdEnrrol: " & rEnrollNumber & ", Displau: " & UserName, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                oLog.WriteLine(" >>> id Enrrol: " & rEnrollNumber & " Nombre display: " & UserName)
                                                oLog.WriteLine(" >>>>> Se descargo  info de usuario del reloj OK")
                                                ' strTmp is cleared before each finger so a call
                                                ' that leaves it untouched cannot re-insert the
                                                ' previous finger's template; only non-empty
                                                ' templates are inserted.
                                                For idDedo = 0 To 9
                                                    strTmp = ""
                                                    If (axCZKEM1.GetUserTmpExStr(rMachine, oPersona.IDEnroll, idDedo, vFlag, strTmp, rTmpLength)) Then
                                                        If strTmp <> "" Then
                                                            cmdCNX.CommandText = "INSERT INTO huella_persona (id_persona, dedo, huella) values (" & oPersona.IDPersona & ", " & idDedo & ", ?)"
                                                            cmdCNX.Parameters.AddWithValue("@huella", strTmp)
                                                            cmdCNX.ExecuteNonQuery()
                                                            cmdCNX.Parameters.Clear()
                                                            oLog.WriteLine(" >>>>> Se descargo huella " & idDedo & ": OK")
                                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descarga huella", "IdEnrrol: " & rEnrollNumber & " Huella: " & idDedo, 0)
                                                            fGrabarLogAgente(oCNX, "Descarga huella: IdEnrrol: " & rEnrollNumber & " Huella: " & idDedo, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                        Else
                                                            oLog.WriteLine(" >>>>> No se descargo huella " & idDedo & ": No existe la huella o hubo un problema en la descarga")
                                                        End If
                                                    Else
                                                        oLog.WriteLine(" >>>>> No se descargo huella " & idDedo & ": No existe la huella o hubo un problema en la descarga")
                                                    End If
                                                Next
                                                ' The face download has its own Try, so a failure
                                                ' there keeps the fingerprints already inserted and
                                                ' moves on to the next user. On success the template
                                                ' and its length are kept on oPersona and written to
                                                ' the person row.
                                                Try
                                                    Dim sRostro As String
                                                    sRostro = ""
                                                    If (axCZKEM1.GetUserFaceStr(rMachine, oPersona.IDEnroll, 50, sRostro, rRostroLen)) Then
                                                        oPersona.sFaceTmp = sRostro
                                                        oPersona.iFacelen = rRostroLen
                                                        cmdCNX.CommandText = "UPDATE persona SET rostro_template = ?, rostro_longitud = " & oPersona.iFacelen & " WHERE id_persona = " & oPersona.IDPersona
                                                        cmdCNX.Parameters.AddWithValue("@rostro_template", If(oPersona.sFaceTmp, ""))
                                                        cmdCNX.ExecuteNonQuery()
                                                        cmdCNX.Parameters.Clear()
                                                        oLog.WriteLine(" >>>>> Se descargo template ROSTRO OK")
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Descarga rostro", "OK", 0)
                                                        fGrabarLogAgente(oCNX, "Descarga rostro: OK", oComunicacionCFG.Estacion, oRelog.Descripcion)
                                                    End If
                                                Catch ex As Exception
                                                    oLog.WriteLine(" >>>>> Template ROSTRO: El usuario no tiene rostro o el modelo de reloj no soporta la funcion. Excep: " & ex.Message)
                                                End Try

                                            End If
                                        End If
                                    Loop
                                End If
                            End If

                            '****************************************************************************************************************
                            'cantidades
                            Dim pident As Long = 0
                            ' Per-terminal command counters: vCantRegistros counts commands seen,
                            ' cf deleted, cg fingerprints uploaded, ch faces uploaded,
                            ' vCantAgregado adds and vCantBajas removals. ce starts at 1 and caps
                            ' the number of commands handled in this pass. Because these Dims have
                            ' initializers inside the loop body, they start over for each
                            ' terminal.
                            Dim loteOk As Boolean
                            Dim vCantRegistros As Integer = 0
                            Dim cf As Integer = 0
                            Dim cg As Integer = 0
                            Dim ch As Integer = 0
                            Dim vCantAgregado As Integer = 0
                            Dim vCantBajas As Integer = 0
                            Dim ce As Integer = 1

                            paso = "procesar comandos reloj"
                            ' Commands are replayed in id_lote then orden order. The reader runs
                            ' on cnxCCL, while the deletes below go through cmdCNX on oCNX, so
                            ' they never share a command object.
                            cmdLoteAgente.CommandText = "SELECT * FROM lote_agente WHERE id_reloj = " & oRelog.IDRegistrador & " ORDER BY id_lote, orden"

                            cmdLoteAgente.Connection = cnxCCL
                            ' cnxCCL was closed after the punch read, so it is normally reopened
                            ' here.
                            If cnxCCL.State = ConnectionState.Closed Then
                                cnxCCL.Open()
                            End If

                            drLoteAgente = cmdLoteAgente.ExecuteReader

                            ' One queued command per row. Each path sets loteOk, which decides at
                            ' the label below whether the row is deleted.
                            Do While drLoteAgente.Read

                                pident = drLoteAgente.Item("id_lote")
                                loteOk = False

                                ' Counts every command looked at, including invalid ones and kinds
                                ' that neither branch handles.
                                vCantRegistros = vCantRegistros + 1
                                paso = "procesar comandos reloj - analizando parametros"

                                'validaciones de lote al procesarlo en el agente relojes

                                If Not IsDBNull(drLoteAgente.Item("params")) Then
                                    oLog.WriteLine(" >>>> " & drLoteAgente.Item("params"))
                                    ' params is split on ";" and its first field is the enroll
                                    ' number, so "1234;x" gives 1234. A first field that CLng
                                    ' cannot convert raises an exception, which ends the whole
                                    ' procedure through the outer Catch.
                                    idEnroll = CLng(Split(drLoteAgente.Item("params"), ";")(0))
                                    ' The test is strictly less than Integer.MaxValue, so
                                    ' 2147483647 itself also takes the rejection branch.
                                    If idEnroll < 2147483647 Then
                                        vIdenroll = CInt(idEnroll)
                                    Else 'ocurre cuando idEnroll tiene un valor que supera a Integer (235635632675376475646351636477846583273)
                                        vIdenroll = -1
                                        oLog.WriteLine(" >>>> Comando invalido: " & drLoteAgente.Item("cmd") & ": " & drLoteAgente.Item("params") & " = Error: Id Enroll supera valores posibles. Id Enroll: " & idEnroll)
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), "Error: Id Enroll supera valores posibles. Id Enroll: " & idEnroll, 2)
                                        fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & " - Error: Id Enroll supera valores posibles. Id Enroll: " & idEnroll, oComunicacionCFG.Estacion, oRelog.Descripcion)
                                        ' Invalid commands are marked done, so the jump deletes
                                        ' them instead of retrying them on every pass.
                                        loteOk = True
                                        GoTo siguienteRegistroLecturaLote
                                    End If
                                Else
                                    ' A null params column gets the same treatment: it is logged,
                                    ' marked done and deleted.
                                    vIdenroll = -1
                                    oLog.WriteLine(" >>>> Comando invalido: " & drLoteAgente.Item("cmd") & ": " & drLoteAgente.Item("params") & " = Error: sin parametros. Id_lote: " & pident)
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), "Error sin parametro.", 2)
                                    fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & " - Error sin parametro.", oComunicacionCFG.Estacion, oRelog.Descripcion)
                                    loteOk = True
                                    GoTo siguienteRegistroLecturaLote
                                End If

                                paso = "procesar comandos reloj - buscando persona"

                                ' The person and its templates are loaded before the command kind
                                ' is checked, so removal commands also run these lookups.
                                oPersona = fBuscarPersonaIdEnroll(vIdenroll, oCNX, oSistemaCFG)

                                paso = "procesar comandos reloj - buscando huellas"
                                oPersona.Huellas = fBuscarHuellas(oPersona.IDPersona, oCNX)

                                ' A bajaTarjeta removes the user from the terminal, followed by
                                ' RefreshData on success. A failed delete leaves loteOk False, so
                                ' the command stays queued and is retried next pass.
                                If drLoteAgente.Item("cmd") = "bajaTarjeta" Then
                                    vCantBajas = vCantBajas + 1

                                    If oRelog.Modelo = mBW Then
                                        paso = "baja tarjeta BW"
                                        If axCZKEM1.DeleteEnrollData(rMachine, vIdenroll, rMachine, 12) Then 'borra todo el usuario
                                            axCZKEM1.RefreshData(rMachine)
                                            oLog.WriteLine(" >>>> Procesando comando: " & drLoteAgente.Item("cmd") & ": " & vIdenroll & " =  OK")
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), "Baja persona. idEnroll: " & vIdenroll & " OK", 0)
                                            fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & ", Baja persona. idEnroll: " & vIdenroll & " OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                            loteOk = True
                                        Else
                                            axCZKEM1.GetLastError(x1)
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), "idEnroll: " & vIdenroll & ". No se puedo borrar a la persona. Error: " & fDescripcionErrorCode(x1), 1)
                                            oLog.WriteLine(" >>>> Procesando comando: " & drLoteAgente.Item("cmd") & ": " & vIdenroll & " No se puedo borrar a la persona. Error: " & x1 & ", " & fDescripcionErrorCode(x1))
                                            fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & ", idEnroll: " & vIdenroll & ". No se puedo borrar a la persona. Error: " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                        End If
                                    Else
                                        paso = "baja tarjeta TFT"
                                        ' On TFT the user is looked up first; a user already
                                        ' absent from the terminal counts as done and the command
                                        ' is deleted.
                                        If axCZKEM1.SSR_GetUserInfo(rMachine, oPersona.IDEnroll.ToString, UserName, XCardnumber, Uprivilage, Uenabled) Then
                                            If axCZKEM1.SSR_DeleteEnrollData(rMachine, vIdenroll, 12) Then
                                                axCZKEM1.RefreshData(rMachine)
                                                oLog.WriteLine(" >>>> Procesando comando: " & drLoteAgente.Item("cmd") & ": " & vIdenroll & ". OK")
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), "Baja de persona. idEnroll: " & vIdenroll & " OK", 0)
                                                fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & ", Baja de persona. idEnroll: " & vIdenroll & " OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                loteOk = True

                                            Else

                                                axCZKEM1.GetLastError(x1)
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), "idEnroll: " & vIdenroll & ". No se puedo borrar la persona. Error: " & fDescripcionErrorCode(x1), 1)
                                                fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & ". No se puedo borrar la persona. Error: " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                oLog.WriteLine(" >>>> Procesando comando: " & drLoteAgente.Item("cmd") & ": " & vIdenroll & " No se puedo borrar la huella. Error: " & x1 & ", " & fDescripcionErrorCode(x1))
                                            End If
                                        Else
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), "idEnroll: " & vIdenroll & ". No se puedo borrar la persona. Error: no existe en el reloj.", 1)
                                            oLog.WriteLine(" >>>> Procesando comando: " & drLoteAgente.Item("cmd") & ": " & vIdenroll & " No se puedo borrar la persona. Error: no existe en el reloj ")
                                            fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & ", idEnroll: " & vIdenroll & ". No se puedo borrar la persona. Error: no existe en el reloj.", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                            loteOk = True
                                        End If

                                    End If

                                Else

                                    ' Add commands. A cmd that is neither an add nor bajaTarjeta
                                    ' leaves loteOk False and stays queued.
                                    If drLoteAgente.Item("cmd") = "altaTarjeta" Or drLoteAgente.Item("cmd") = "altaTarjetaPerfil" Then
                                        oLog.WriteLine(" >>>> Procesando comando: " & drLoteAgente.Item("cmd") & " Parametros: " & drLoteAgente.Item("params") & "- Persona: idEnroll: " & oPersona.IDEnroll & " -id: " & oPersona.IDPersona & ", " & oPersona.Apellido & " " & oPersona.Nombre & ". Display: " & oPersona.NombreCorto & ". Cant. de huellas: " & oPersona.Huellas.Count)
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Cmd: " & drLoteAgente.Item("cmd"), ". Parametros: " & drLoteAgente.Item("params") & " idEnrol: " & oPersona.IDEnroll, 0)
                                        fGrabarLogAgente(oCNX, "Cmd: " & drLoteAgente.Item("cmd") & ". Parametros: " & drLoteAgente.Item("params") & " idEnrol: " & oPersona.IDEnroll, oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                        vCantAgregado = vCantAgregado + 1


                                        'Acciones:
                                        'a) Alta de Tarjeta B/W
                                        'b) Alta de Tarjeta TFT ( NO tiene rostro y NI huellas[perfil basico] ) 
                                        'c) Alta de Tarjeta TFT ( SI tiene rostro y/o Huellas[perfil avanzado] )

                                        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                                        If axCZKEM1.IsTFTMachine(rMachine) = False Then
                                            'B/W

                                            paso = "alta tarjeta BW"
                                            ' Here the device itself decides B&W or TFT through
                                            ' IsTFTMachine, not oRelog.Modelo. On B&W a failed
                                            ' SetUserInfo is only logged, and the fingerprint
                                            ' uploads still run.
                                            If axCZKEM1.SetUserInfo(rMachine, oPersona.IDEnroll, oPersona.NombreCorto, oPersona.ClaveReloj, oPersona.PrivilegioReloj, True) Then
                                                oLog.WriteLine(" >>>>>> Info usuario OK")
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, " >> Datos de Usuario", "OK", 0)
                                                fGrabarLogAgente(oCNX, " >> Datos de Usuario: OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                            Else
                                                axCZKEM1.GetLastError(x1)
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Datos de Usuario", fDescripcionErrorCode(x1), 1)
                                                fGrabarLogAgente(oCNX, " >> Datos de Usuario: ERROR", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                oLog.WriteLine(" >>>>>> Info usuario ERROR. " & fDescripcionErrorCode(x1))
                                            End If

                                            ' On B&W, loteOk becomes True only when at least one
                                            ' fingerprint upload succeeds, so an add for a person
                                            ' without usable templates stays queued.
                                            ci = 0 'contador de huellas para procesar
                                            paso = "huellas  BW"
                                            For ix = 0 To oPersona.Huellas.Count - 1
                                                Application.DoEvents()
                                                strTmp = oPersona.Huellas.Item(ix).Tmp
                                                ' Templates of length 0 or 1 are skipped without
                                                ' being counted as failures.
                                                If strTmp.Length > 1 Then
                                                    If (axCZKEM1.SetUserTmpExStr(rMachine, oPersona.IDEnroll.ToString, oPersona.Huellas.Item(ix).Dedo, 1, strTmp)) Then
                                                        ci = ci + 1
                                                        oLog.WriteLine(" >>>>>> B&W Subiendo huella: " & oPersona.Huellas.Item(ix).Dedo & " OK.")
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo huella", "idEnroll: " & oPersona.IDEnroll & ". Dedo: " & oPersona.Huellas.Item(ix).Dedo & " OK", 0)
                                                        fGrabarLogAgente(oCNX, ">> Subiendo huella - idEnroll: " & oPersona.IDEnroll & ". Dedo: " & oPersona.Huellas.Item(ix).Dedo & " OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                        loteOk = True
                                                    Else
                                                        cj = cj + 1
                                                        axCZKEM1.GetLastError(x1)
                                                        oLog.WriteLine(" >>>>>> B&W Subiendo huella: " & oPersona.Huellas.Item(ix).Dedo & " ERROR: " & x1 & " " & fDescripcionErrorCode(x1))
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo huella", "idEnroll: " & oPersona.IDEnroll & ". Dedo: " & oPersona.Huellas.Item(ix).Dedo & " Error: " & fDescripcionErrorCode(x1), 1)
                                                        fGrabarLogAgente(oCNX, ">> Subiendo huella - idEnroll: " & oPersona.IDEnroll & ". Dedo: " & oPersona.Huellas.Item(ix).Dedo & ". Error: " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                    End If
                                                End If
                                            Next
                                            ' cg totals uploaded fingerprints over all of this
                                            ' terminal's commands for the summary line.
                                            cg = cg + ci 'contador de huellas procesadas

                                            paso = "tarjeta  BW"
                                            ' The card step runs only for a positive Tarjeta, and
                                            ' ValorCampo is the value logged as the uploaded card.
                                            If oPersona.Tarjeta > 0 Then
                                                If axCZKEM1.GetUserInfo(rMachine, oPersona.IDEnroll, UserName, XCardnumber, oPersona.PrivilegioReloj, True) Then
                                                    ValorCampo = oPersona.Tarjeta
                                                    axCZKEM1(0) = ValorCampo
                                                Else
                                                    oLog.WriteLine(" >>>>>> Subiendo tarjeta ERROR (obteniendo Info usuario)")
                                                    ValorCampo = oPersona.Tarjeta
                                                    axCZKEM1(0) = ValorCampo
                                                End If


                                                ' The user record is written again with the name and
                                                ' the XCardnumber text left by GetUserInfo; the
                                                ' outcome is logged with ValorCampo and does not
                                                ' change loteOk.
                                                If axCZKEM1.SetUserInfo(rMachine, oPersona.IDEnroll, oPersona.NombreCorto, XCardnumber, oPersona.PrivilegioReloj, True) Then 'hago update con set user info
                                                    oLog.WriteLine(" >>>>>> Subiendo tarjeta " & ValorCampo & " OK")
                                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo tarjeta", "idEnroll: " & oPersona.IDEnroll & ". Tarjeta: " & ValorCampo & " OK", 0)
                                                    fGrabarLogAgente(oCNX, ">> Subiendo tarjeta - idEnroll: " & oPersona.IDEnroll & ". Tarjeta: " & ValorCampo & " OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                Else
                                                    axCZKEM1.GetLastError(x1)
                                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo tarjeta ", ValorCampo & " ERROR " & fDescripcionErrorCode(x1), 1)
                                                    fGrabarLogAgente(oCNX, ">> Subiendo tarjeta " & ValorCampo & " ERROR " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                    oLog.WriteLine(" >>>>>> Subiendo tarjeta. " & ValorCampo & " ERROR " & fDescripcionErrorCode(x1))
                                                End If
                                            End If

                                        Else
                                            'TFT

                                            paso = "alta tarjeta TFT usuario"

                                            ' The user record is written first only for an
                                            ' advanced profile, one with fingerprints or a face
                                            ' template. The call is tried twice, and a second
                                            ' failure sets loteOk False.
                                            If oPersona.Huellas.Count > 0 Or oPersona.sFaceTmp.Length > 0 Then
                                                For cc As Short = 1 To 2

                                                    If axCZKEM1.SSR_SetUserInfo(rMachine, oPersona.IDEnroll.ToString, oPersona.NombreCorto, oPersona.ClaveReloj, oPersona.PrivilegioReloj, True) Then
                                                        oLog.WriteLine(" >>>>>> Info usuario OK")
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Datos de Usuario", " OK", 0)
                                                        fGrabarLogAgente(oCNX, ">> Datos de Usuario:  OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                        Exit For
                                                    Else
                                                        If cc = 2 Then
                                                            axCZKEM1.GetLastError(x1)
                                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Datos de Usuario", "Error: " & fDescripcionErrorCode(x1), 1)
                                                            oLog.WriteLine(" >>>>>> Info usuario ERROR. " & fDescripcionErrorCode(x1))
                                                            fGrabarLogAgente(oCNX, ">> Datos de Usuario - Error: " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                            loteOk = False
                                                        Else
                                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Datos de Usuario", "Hubo un error, reintentando ..." & fDescripcionErrorCode(x1), 1)
                                                            oLog.WriteLine(" >>>>>> Info usuario ERROR. Reintentando ... ")
                                                        End If

                                                    End If
                                                Next
                                            End If
                                            paso = "alta tarjeta TFT huellas"
                                            ci = 0 'contador de huellas para procesar
                                            ' For each usable template the user record is
                                            ' rewritten and then the template uploaded. A failure
                                            ' of either step counts in cj, and that template is
                                            ' skipped.
                                            For ix = 0 To oPersona.Huellas.Count - 1
                                                Application.DoEvents()
                                                If oPersona.Huellas.Item(ix).Tmp.Length > 1 Then
                                                    strTmp = oPersona.Huellas.Item(ix).Tmp
                                                    If (axCZKEM1.SSR_SetUserInfo(rMachine, oPersona.IDEnroll.ToString, oPersona.NombreCorto, oPersona.ClaveReloj, oPersona.PrivilegioReloj, True)) Then
                                                        If (axCZKEM1.SetUserTmpExStr(rMachine, oPersona.IDEnroll.ToString, oPersona.Huellas.Item(ix).Dedo, 1, strTmp)) Then
                                                            ci = ci + 1
                                                            oLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.Huellas.Item(ix).Dedo & " OK.")
                                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.Huellas.Item(ix).Dedo & " OK", 0)
                                                            fGrabarLogAgente(oCNX, ">> Subiendo huella - Dedo: " & oPersona.Huellas.Item(ix).Dedo & " OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                            loteOk = True
                                                        Else
                                                            cj = cj + 1
                                                            axCZKEM1.GetLastError(x1)
                                                            oLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.Huellas.Item(ix).Dedo & " ERROR: " & x1 & " " & fDescripcionErrorCode(x1))
                                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.Huellas.Item(ix).Dedo & " Error: " & fDescripcionErrorCode(x1), 1)
                                                            fGrabarLogAgente(oCNX, ">> Subiendo huella - Dedo: " & oPersona.Huellas.Item(ix).Dedo & " Error: " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                        End If
                                                    Else
                                                        'tengo errror de set user info
                                                        cj = cj + 1
                                                        axCZKEM1.GetLastError(x1)
                                                        oLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.Huellas.Item(ix).Dedo & " ERROR: " & x1 & " " & fDescripcionErrorCode(x1))
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo huella", "Dedo: " & oPersona.Huellas.Item(ix).Dedo & " Error: " & fDescripcionErrorCode(x1), 1)
                                                        fGrabarLogAgente(oCNX, ">> Subiendo huella - Dedo: " & oPersona.Huellas.Item(ix).Dedo & " Error: " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                    End If
                                                End If
                                            Next
                                            ' cg is updated before the face step, so the ci used
                                            ' below may also count a face.
                                            cg = cg + ci

                                            paso = "alta tarjeta TFT caras"
                                            ' 50 is the same value the enroller download passes to
                                            ' GetUserFaceStr.
                                            Dim nFaceFID As Integer = 50
                                            If axCZKEM1.IsTFTMachine(rMachine) Then
                                                Try
                                                    ' The face upload is attempted for every TFT add,
                                                    ' even when sFaceTmp is empty. Exceptions are caught
                                                    ' and logged so the card step still runs.
                                                    If axCZKEM1.SetUserFaceStr(rMachine, oPersona.IDEnroll.ToString, nFaceFID, oPersona.sFaceTmp, oPersona.iFacelen) Then
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Rostro", "idEnroll: " & oPersona.IDEnroll & " OK", 0)
                                                        fGrabarLogAgente(oCNX, ">> Rostro idEnroll: " & oPersona.IDEnroll & " OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                        oLog.WriteLine(" >>>>>> Subiendo ROSTRO OK")
                                                        loteOk = True
                                                        ci = ci + 1
                                                        ch = ch + 1
                                                    End If
                                                Catch ex As Exception
                                                    oLog.WriteLine(" >>> Subiendo ROSTRO ERROR. Posiblemente el reloj no admita esta funcionalidad")
                                                End Try

                                            End If

                                            ' ci counts fingerprints plus a successful face. A
                                            ' person with templates whose fingerprints all failed
                                            ' therefore keeps loteOk True if the face was
                                            ' uploaded. With no fingerprint and no face uploaded,
                                            ' loteOk becomes False and the command stays queued.
                                            If oPersona.Huellas.Count > 0 And ci = 0 Then
                                                loteOk = False
                                            End If

                                            'Tarjetas
                                            If oPersona.Tarjeta > 0 Then
                                                paso = "alta tarjeta TFT tarjeta"
                                                ' The current user info is read into XCardnumber and
                                                ' the privilege variables before writing; a failure
                                                ' here is only logged.
                                                If axCZKEM1.SSR_GetUserInfo(rMachine, oPersona.IDEnroll.ToString, UserName, XCardnumber, Uprivilage, Uenabled) Then
                                                    oLog.WriteLine(" >>>>>> Seteando tarjeta - Info usuario OK")
                                                Else
                                                    oLog.WriteLine(" >>>>>> Seteando tarjeta - info usuario ERROR")
                                                End If
                                                ValorCampo = oPersona.Tarjeta
                                                ' SetStrCardNumber stages the card number, then
                                                ' SSR_SetUserInfo writes the user record; the write
                                                ' is tried only when staging succeeded. The card
                                                ' outcome does not change loteOk.
                                                If axCZKEM1.SetStrCardNumber(ValorCampo) Then
                                                    If axCZKEM1.SSR_SetUserInfo(rMachine, oPersona.IDEnroll.ToString, oPersona.NombreCorto, XCardnumber, oPersona.PrivilegioReloj, True) Then
                                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo tarjeta", "Tarjeta: " & ValorCampo & " OK", 0)
                                                        fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: " & ValorCampo & " OK", oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                        oLog.WriteLine(" >>>>>> Subiendo tarjeta " & ValorCampo & " OK")
                                                    Else
                                                        oLog.WriteLine(" >>>>>> Subiendo tarjeta " & ValorCampo & "  ERROR set userinfo")
                                                    End If
                                                Else
                                                    axCZKEM1.GetLastError(x1)
                                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, ">> Subiendo tarjeta ", ValorCampo & " ERROR " & fDescripcionErrorCode(x1), 1)
                                                    fGrabarLogAgente(oCNX, ">> Subiendo tarjeta " & ValorCampo & " ERROR " & fDescripcionErrorCode(x1), oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                                    oLog.WriteLine(" >>>>>> Subiendo tarjeta. " & ValorCampo & " ERROR " & fDescripcionErrorCode(x1))
                                                End If
                                                ' RefreshData runs after the card step whatever its
                                                ' outcome.
                                                axCZKEM1.RefreshData(rMachine)
                                            End If

                                        End If

                                    End If
                                End If


' Both the normal end of a command and the jumps for invalid params land here, so deletion and the
' per-pass cap apply to every row.
siguienteRegistroLecturaLote:


                                paso = "Procesar comandos - borrando comando procesado"
                                'borra el comando del agente de la base de la estacion de trabajo
                                If loteOk Then
                                    ' The delete matches id_lote, id_reloj and orden, so only this
                                    ' row is removed and other queued rows of the same id_lote remain.
                                    ' Commands left with loteOk False stay queued
                                    ' and are tried again on the next pass.
                                    cmdCNX.CommandText = "delete from lote_agente where id_lote = " & pident & " and id_reloj = ? and orden = ?"
                                    ' Parameters are added in the order of the ? placeholders,
                                    ' idReloj then orden, while pident is concatenated into the
                                    ' text.
                                    cmdCNX.Parameters.AddWithValue("@idReloj", oRelog.IDRegistrador)
                                    cmdCNX.Parameters.AddWithValue("@orden", drLoteAgente.Item("orden"))
                                    cmdCNX.ExecuteNonQuery()
                                    cmdCNX.Parameters.Clear()
                                    oLog.WriteLine(" >>>>>> Comando borrado id_lote = " & pident)
                                    cf = cf + 1
                                Else
                                    oLog.WriteLine(" >>>>>> No se borra el comando.")
                                End If
                                ce = ce + 1
                                ' The cap counts rows handled, whether deleted or not. With
                                ' CantidadComandos = 3, ce goes 2, 3, 4 and the loop exits after
                                ' the third row; with 0 or less it still exits after the first.
                                ' Rows beyond the cap wait for the next pass.
                                If ce > oComunicacionCFG.CantidadComandos Then
                                    'el objetivo es 'no matar" al agente con cantidades de ordenes muy amplia a ejecutar
                                    Exit Do
                                End If

                            Loop

                            oLog.WriteLine(" >>> Cmd procesados: " & vCantRegistros & " cmd borrados: " & cf & " cmd bajas: " & vCantBajas & " cmd altas: " & vCantAgregado & " huellas subidas: " & cg & " rostros subidos: " & ch)
                            oLog.WriteLine()
                            ' The reader is closed before cnxCCL, so the connection is closed and
                            ' ready for the next terminal's ConnectionString assignment.
                            drLoteAgente.Close()
                            cnxCCL.Close()

                        Else
                            ' A failed connect skips reading, clearing, enrollment and commands
                            ' for this terminal. The error counter is a single field of
                            ' oComunicacionCFG shared by all terminals, and this procedure lowers
                            ' it only in the mail step.
                            axCZKEM1.GetLastError(vErrorReloj)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "Conectando", "Error en la conexion. Error: " & vErrorReloj, 1)
                            fGrabarLogAgente(oCNX, "Conectando, Error en la conexion: " & vErrorReloj, oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                            oLog.WriteLine(" >>> Error en la conexion. Error: " & vErrorReloj)

                            'incrementar contador de errores de comunicacion
                            oComunicacionCFG.contadorErroresComunicacion += 1
                            'grabar en log de AT
                            Dim oLogAT As StreamWriter = New StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & "AlertaTecnico-" & Format(Now, "yyyyMMdd-HH") & ".log", True)
                            ' An hour-stamped alert log records each failure with the terminal's
                            ' IP, port, model text and the current counter.
                            oLogAT.WriteLine(Now & " - Reg: " & oRelog.Descripcion & ", IP: " & oRelog.IP & ", puerto: " & oRelog.TCP & ", modelo: " & fTextoModelo(oRelog.Modelo) & ", Contador fallas: " & oComunicacionCFG.contadorErroresComunicacion)
                            ' A mail is sent once the counter exceeds cantidadErroresComunicacion
                            ' and enviaMail is "S". With a threshold of 3, the fourth counted
                            ' failure, from any terminal, sends it.
                            If oComunicacionCFG.contadorErroresComunicacion > oComunicacionCFG.cantidadErroresComunicacion And oComunicacionCFG.enviaMail = "S" Then
                                'enviar mail de Alerta tecnico 
                                Try
                                    Dim msg As New MailMessage
                                    msg.From = New MailAddress(oComunicacionCFG.smtp_remitente)
                                    msg.To.Add(oComunicacionCFG.smtp_destinatario)
                                    msg.Subject = "AlteVel: Alerta Tecnico de Comunicacion con registrador " & oRelog.Descripcion
                                    msg.Body = "Agente = " & oSistemaCFG.Estacion & vbNewLine &
                                                "Fecha y hora = " & Now & vbNewLine &
                                                    "Registrador = " & oRelog.Descripcion & vbNewLine &
                                                    "IP = " & oRelog.IP & vbNewLine &
                                                    "Puerto = " & oRelog.TCP & vbNewLine &
                                                    "Modelo = " & fTextoModelo(oRelog.Modelo) & vbNewLine & vbNewLine &
                                                    "Ha fallado " & oComunicacionCFG.contadorErroresComunicacion & " veces la comunicacion con este reloj." & vbNewLine &
                                                    "Revise los daots del reloj, revise la red, problemas fisicos y/o programas filtros." & vbNewLine &
                                                    "(cables, hubs, switchs, firewall, antivirus, apertura y derivacion de puertos, etc.)"
                                    Dim smtps As New SmtpClient
                                    smtps.Host = oComunicacionCFG.smtpServer
                                    smtps.Port = oComunicacionCFG.smtpPuerto
                                    If oComunicacionCFG.smtp_SSL = "S" Then
                                        smtps.EnableSsl = True
                                    Else
                                        smtps.EnableSsl = False
                                    End If
                                    smtps.Credentials = New System.Net.NetworkCredential(oComunicacionCFG.smtpUsuario, oComunicacionCFG.smtpClave)
                                    ' The counter is reset before Send, so even a failed send
                                    ' restarts the count, and the next alert needs another
                                    ' threshold-plus-one failures.
                                    oComunicacionCFG.contadorErroresComunicacion = 0
                                    smtps.Send(msg)

                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "AT comunicacion", "Se ha enviado alerta tecnico de comunicacion via mail a " & oComunicacionCFG.smtp_destinatario, 2)
                                    fGrabarLogAgente(oCNX, "AT comunicacion - Se ha enviado alerta tecnico de comunicacion via mail a " & oComunicacionCFG.smtp_destinatario, oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                    oLog.WriteLine(" >>> Se ha generado un Alerta Tecnico de comunicacion y fue enviado  por email a:" & oComunicacionCFG.smtp_destinatario)
                                    oLogAT.WriteLine(Now & " -  >>> Se envio aviso por mail a: " & oComunicacionCFG.smtp_destinatario)
                                Catch ex As Exception
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "AT comunicacion", "Se genero alerta de comunicacion pero no se puedo enviar por email. Error envio: " & ex.Message, 2)
                                    fGrabarLogAgente(oCNX, "AT comunicacion - Se genero alerta de comunicacion pero no se puedo enviar por email. Error envio: " & ex.Message, oComunicacionCFG.Estacion, oRelog.IDRegistrador)
                                    oLog.WriteLine(" >>> Se ha generado un Alerta Tecnico de comunicacion pero NO fue enviado  por email. Error de envio: " & ex.Message)
                                    oLogAT.WriteLine(Now & " - >>> Intento de envio de mail fallido. Error: " & ex.Message)
                                    ' On a failed send, the alert log gets the server, port,
                                    ' account, SSL flag and destination used, but not the
                                    ' password.
                                    oLogAT.WriteLine(Now & " - >>> Datos de correo:  Srv: " & oComunicacionCFG.smtpServer & ", puerto: " & oComunicacionCFG.smtpPuerto & ", cuenta: " & oComunicacionCFG.smtpUsuario & ", seg SSL: :" & oComunicacionCFG.smtp_SSL & ", destino: " & oComunicacionCFG.smtp_destinatario)

                                End Try
                            End If
                            ' The output file opened for this terminal is closed here because the
                            ' read step that normally closes it was skipped; the alert log is
                            ' closed after it.
                            oFichadaSalida.Close()
                            oLogAT.Close()
                        End If

                        ' Disconnect runs both for a finished terminal and for a failed connect,
                        ' but not after a password failure, where nothing was connected.
                        axCZKEM1.Disconnect()

                    End If
                End While
                ' registradoresActivos is True when at least one terminal row was returned,
                ' whether or not any connection succeeded.
                If registradoresZK = False Then
                    oComunicacionCFG.registradoresActivos = False
                    oLog.WriteLine(" >>> No hay registradores ZK activos")
                Else
                    oComunicacionCFG.registradoresActivos = True
                End If


                ' The terminal reader is closed only on the normal path; the Catch closes oCNX
                ' instead.
                drReloj.Close()

            Catch ex As Exception
                If oLog IsNot Nothing Then
                    ' oLog is closed here and the Sub exits, so the final Close below runs only
                    ' after a normal finish. x1 is set only by GetLastError calls in the command
                    ' step, so it may be 0 or come from an earlier command.
                    oLog.WriteLine(" Excepcion en rutina pLeerReloj. Detalle:  " & ex.Message & ". Estado de la rutina: " & paso & ", posible codigo error del reloj: " & x1 & ", CMD: " & cmdReloj.CommandText)
                    oLog.Close()
                End If

                'guardar en db_control
                fEscribirExcepcion(ex.Message, "pLeerRelojes", paso)
                ' oRelog still holds the terminal that was in progress when the exception
                ' occurred.
                frmPrincipal.pAgregarItmMonitoreo(Now, oRelog.Descripcion, "error", ex.Message, 1)
                fGrabarLogAgente(oCNX, "Error: " & ex.Message, oComunicacionCFG.Estacion, CStr(oRelog.IDRegistrador))
                ' The shared oCNX is closed and reset, so the Open at the top of the next run
                ' starts from a closed connection.
                cmdReloj.Cancel()
                oCNX.Close()
                oCNX.ResetState()
                ' Each cleanup step has its own empty Catch, so one failure does not stop the
                ' rest; for example, oFichadaSalida may still be Nothing or already closed.
                Try
                    oFichadaSalida.Close()
                Catch ex2 As Exception
                End Try
                Try
                    If drLoteAgente IsNot Nothing Then drLoteAgente.Close()
                    cnxCCL.Close()
                Catch ex3 As Exception
                End Try
                ' The device is disconnected last; axCZKEM1 is Nothing if the failure came before
                ' the first terminal.
                Try
                    If axCZKEM1 IsNot Nothing Then axCZKEM1.Disconnect()
                Catch ex4 As Exception
                End Try
                Exit Sub
            End Try

            ' Normal end: closing oLog flushes and releases the hour file.
            oLog.Close()

        End Sub


    End Module
End Namespace
