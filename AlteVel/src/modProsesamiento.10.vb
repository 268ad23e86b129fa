' Polls each active clock of type 12 or 13 assigned to this station, downloads its attendance
' records into a text file and an external database, and optionally clears the clock's log. It
' also syncs the clock's time, pulls user data, fingerprints and face images from enroller clocks,
' and replays queued commands that push or remove users on the clock. Everything runs in one long
' procedure driven by one reader over the reloj table. The shared oCNX connection, the UI labels
' on frmPrincipal and the regFPClock device object are used by every step. Connection failures
' also raise an hourly technical alert and, past a threshold, an email.
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices

Namespace AlteVel
Partial Module modProsesamiento
    ''' <summary>
    ''' Handles every matching clock in one call and returns nothing; results go to log files, the
    ''' output file, both databases and the monitoring list. The idEstacion argument is not read;
    ''' the station filter comes from oComunicacionCFG.Estacion. Any exception ends the whole run,
    ''' including clocks not yet visited.
    ''' </summary>
    Public Sub pLeerRelojesFP_CLOCK(ByVal idEstacion As Long)
        Dim regFPClock As Boolean
        Dim iAllLogData As Integer
        ' Hourly run log, opened in append mode so several runs within the same hour share one
        ' file; closed either at the end or inside the Catch block.
        Dim swLog As StreamWriter
        Dim iHuellasOK As Integer
        Dim iHuellasError As Integer
        Dim iTMaquina As Integer
        Dim iIDEnroll As Integer
        Dim iBackup As Integer
        Dim iHabilitado As Integer
        Dim iEMaquina As Integer
        Dim iVerificacion As Integer
        Dim iModoEntrada As Integer
        Dim iEvento As Integer
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim iDay As Integer
        Dim iHour As Integer
        Dim iMinute As Integer
        Dim iSecond As Integer
        Dim iError As Integer
        Dim lTarjeta As Long
        Dim iPrivilegio As Integer
        Dim iErrorCmd As Integer
        Dim iTarjetaReloj As Integer
        Dim iTamañoImagen As Integer
        Dim vDedo As VariantType()
        Dim iFormato As Integer
        ' Three commands: oCmdRelojes lists the clocks, oCmdComandos reads pending commands from
        ' the external database, and oCmdFichadas is reused for every write to the main database
        ' (persona updates, fingerprint inserts, command deletes).
        Dim oCmdRelojes As New OleDbCommand
        Dim oCmdComandos As New OleDbCommand
        Dim oCmdFichadas As New OleDbCommand
        Dim oRdrFichadas As OleDbDataReader
        Dim oRdrComandos As OleDbDataReader
        Dim bDescargaOK As Boolean
        Dim iEntrada As Integer
        Dim iSalida As Integer
        Dim iGrabados As Integer
        ' One record object reused for every downloaded log entry; each field is overwritten on
        ' every pass of the download loop.
        Dim oFichada As New cFichada
        Dim swSalida As StreamWriter
        Dim swAlertaTecnico As StreamWriter
        Dim sRetorno As String
        Dim sArchivoSalida As String
        Dim iNumeroMaquina As Integer
        Dim iPuertoTCP As Integer
        Dim iClave As Integer
        Dim iPuerto As Integer
        Dim iVelocidad As Integer
        ' Connection to the external database; opened for the download, closed, then reopened when
        ' pending commands are read.
        Dim oCNXCC As New OleDbConnection
        Dim iDuplicadoCC As Integer
        Dim iHuella As Integer
        Dim sProceso As String = "Comienzo"
        Dim sMotivoFalla As String = ""
        ' Holds the settings of the clock currently being processed; every field is reassigned at
        ' the top of the clock loop.
        Dim oRegistrador As New cRegistrador
        Dim iContadorComandos As Integer
        Dim iPos As Integer
        Dim lIdEnroll As Long
        Dim sFechaFichada As String
        Dim bSensorHuella As Boolean
        Dim sNombre As String
        ' Buffer of 356 integers passed to the device as a fingerprint template; only indexes 0 to
        ' 354 are filled or read, both when downloading and when uploading.
        Dim iDedos(355) As Integer
        Dim pmsg As Object
        Dim asTmp() As String
        Dim sNombreFoto As String
        Dim sTmp As String
        Dim lIdLote As Long
        Dim bGrabarArchivo As Boolean
        ' Unmanaged buffer for face images. It is freed and reset to IntPtr.Zero after each use,
        ' so the Catch block can tell whether a buffer is still allocated.
        Dim pstFoto As IntPtr

        sFechaFichada = ""
        bSensorHuella = False
        sNombre = ""

        ' The log name ends in the date and hour, for example lectura-<yyyyMMdd>-<HH>.log inside
        ' oSistemaCFG.dirLog under the application folder.
        swLog = New StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\lectura-" & Format(Now, "yyyyMMdd-HH") & ".log", True)
        Try
            'Traigo los relojes de la DB
            oCmdFichadas.Connection = oCNX
            ' Both commands share the main connection oCNX, which may already be open from an
            ' earlier call; it is opened only if closed.
            oCmdRelojes.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            ' Sorting es_enrolador descending puts 'S' rows before 'N' rows. In one run, the
            ' fingerprints and faces pulled from enroller clocks are therefore saved before later
            ' clocks replay their upload commands.
            oCmdRelojes.CommandText = "select id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, " & vbCrLf & _
                              "                                  descripcion, velocidad, touch, activo, filtro, puerto_serie, " & vbCrLf & _
                              "                                  ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, " & vbCrLf & _
                              "                                  archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, " & vbCrLf & _
                              "                                  mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, " & vbCrLf & _
                              "                                  estado_default, clave_comunicacion, id_tipo_acceso_reloj, borrar_al_descargar," & vbCrLf & _
                              "                                  tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia, es_enrolador" & vbCrLf & _
                              "                                FROM reloj " & vbCrLf & _
                              "                                WHERE id_tipo_reloj in (12,13) and fecha_baja is null and activo = 'S' and id_agente = " & oComunicacionCFG.Estacion & " ORDER BY es_enrolador desc, id_reloj asc"
            ' This reader drives the outer loop. It stays open across all the inner work on oCNX,
            ' and closes only after the last clock.
            oRdrFichadas = oCmdRelojes.ExecuteReader

            While oRdrFichadas.Read
                'Busco todas las fichadas y las grabo
                sProceso = "Ciclo de relojes"
                ' Lets the form repaint between clocks, because this whole procedure runs on the
                ' UI thread.
                My.Application.DoEvents()
                ' Marks that at least one clock row was returned; it stays False only when the
                ' query is empty, which triggers the no-active-clocks message after the loop.
                bSensorHuella = True
                oRegistrador.Archivo = oRdrFichadas("archivo_reg")
                ' borrar_al_descargar is compared to "S"; any other value, including a missing
                ' one, turns deletion off for this clock.
                If oRdrFichadas("borrar_al_descargar") = "S" Then
                    oRegistrador.Borrar = True
                Else
                    oRegistrador.Borrar = False
                End If

                oRegistrador.Descripcion = oRdrFichadas("descripcion")
                If IsDBNull(oRdrFichadas("clave_comunicacion")) = False Then
                    oRegistrador.Clave = oRdrFichadas("clave_comunicacion")
                Else
                    ' With no stored key the device password defaults to "0", which Val later
                    ' turns into 0.
                    oRegistrador.Clave = "0"
                End If
                oRegistrador.IDRegistrador = oRdrFichadas("id_reloj")
                oRegistrador.IP = Trim(oRdrFichadas("ip_tcp"))
                oRegistrador.Modelo = oRdrFichadas("id_tipo_reloj")
                oRegistrador.Numero = oRdrFichadas("id_fabrica")
                If IsDBNull(oRdrFichadas("puerto_serie")) = False Then
                    oRegistrador.serie = oRdrFichadas("puerto_serie")
                Else
                    ' Missing serial port falls back to COM1; only fNumeroPuerto reads it, and the
                    ' TCP path below ignores the result.
                    oRegistrador.serie = "COM1"
                End If
                oRegistrador.TCP = oRdrFichadas("puerto_tcp")
                oRegistrador.TipoComunicacion = oRdrFichadas("id_tipo_comunicacion")
                If IsDBNull(oRdrFichadas("velocidad")) = False Then
                    oRegistrador.Velocidad = oRdrFichadas("velocidad")
                End If
                If IsDBNull(oRdrFichadas("actualizar_hora")) = False Then
                    ' Only an explicit "S" enables the time sync done after downloading and
                    ' deleting.
                    If oRdrFichadas("actualizar_hora") = "S" Then
                        oRegistrador.ActualizarFechaHora = True
                    Else
                        oRegistrador.ActualizarFechaHora = False
                    End If
                Else
                    oRegistrador.ActualizarFechaHora = False
                End If
                If IsDBNull(oRdrFichadas("es_lector")) = False Then
                    ' EsLector and esEnrolador keep the raw "S"/"N" text, defaulting to "N"; later
                    ' tests compare against those exact strings.
                    oRegistrador.EsLector = oRdrFichadas("es_lector")
                Else
                    oRegistrador.EsLector = "N"
                End If
                If IsDBNull(oRdrFichadas("es_enrolador")) = False Then
                    oRegistrador.esEnrolador = oRdrFichadas("es_enrolador")
                Else
                    oRegistrador.esEnrolador = "N"
                End If

                swLog.WriteLine(Now() & " > Registrador: " & oRegistrador.Descripcion & ". Es lector: " & oRegistrador.EsLector)

                'Comienzo el proceso de conexión y descarga
                frmPrincipal.lblComEstado.Text = "Conectando con: " & oRegistrador.Descripcion
                frmPrincipal.lblComInfo.Text = ""
                frmPrincipal.lblComEstado.Refresh()
                frmPrincipal.lblComInfo.Refresh()
                ' Each milestone is reported three ways: the run log file, the on-screen
                ' monitoring list via pAgregarItmMonitoreo, and the agent log table via
                ' fGrabarLogAgente. The last argument of pAgregarItmMonitoreo is 0 for normal
                ' steps, 1 for errors and 2 for warnings.
                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Conectando", "IP: " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, 0)
                fGrabarLogAgente(oCNX, "Conectando ... IP " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)


                'Defino el nombre del archivo en el que voy a grabar la salida
                If oComunicacionCFG.FormatoSalida = "S" Then
                    ' Formats "S" and "F" get a new timestamped file per clock and run. Any other
                    ' format appends to the clock's own archivo_reg file.
                    sArchivoSalida = My.Application.Info.DirectoryPath & "\AR_2011_" & Format(Now, "yyyyMMdd") & "_" & Format(Now, "HHmmss") & ".txt"
                ElseIf oComunicacionCFG.FormatoSalida = "F" Then
                    sArchivoSalida = My.Application.Info.DirectoryPath & "\CRONOS_OUT_" & Format(Now, "yyyyMMdd") & Format(Now, "HHmmss") & ".txt"
                Else
                    sArchivoSalida = oRegistrador.Archivo
                End If
                'Hay que dividir el archivo de salida por el largo
                Try
                    ' A bare file name (no directory part) is placed under the application folder.
                    ' If dirLog is set, it goes inside that folder, so "fichadas.txt" with dirLog
                    ' "log" becomes <app>\log\fichadas.txt. Names that already carry a directory
                    ' are left alone.
                    If Path.GetDirectoryName(sArchivoSalida) = "" Then
                        If Path.GetDirectoryName(oSistemaCFG.dirLog) = "" Then
                            If oSistemaCFG.dirLog.Length > 0 Then
                                sArchivoSalida = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & sArchivoSalida
                            Else
                                ' Only an empty dirLog reaches this branch, so the file goes
                                ' straight into the application folder.
                                sArchivoSalida = My.Application.Info.DirectoryPath & "\" & sArchivoSalida
                            End If
                        Else
                            sArchivoSalida = My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & sArchivoSalida
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    If My.Computer.FileSystem.FileExists(sArchivoSalida) = True Then
                        ' Rotation at 512000 bytes: the full file is copied to a name with a
                        ' -yyyyMMdd-HHmm suffix and then deleted, so the append writer below
                        ' starts a fresh file. Two rotations of the same file in the same minute
                        ' would collide on the copy name; the empty Catch swallows that.
                        If My.Computer.FileSystem.GetFileInfo(sArchivoSalida).Length > 512000 Then
                            My.Computer.FileSystem.CopyFile(sArchivoSalida, sArchivoSalida & "-" & Format(Now, "yyyyMMdd-HHmm"))
                            My.Computer.FileSystem.DeleteFile(sArchivoSalida)
                            swLog.WriteLine(Now() & " >> Renombrando archivo por control de tamaño a " & sArchivoSalida & "-" & Format(Now, "yyyyMMdd-HHmm"))
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' The output file is opened before connecting. Both the success branch and the
                ' connection-failure branch close it.
                swSalida = New StreamWriter(sArchivoSalida, True)
                swLog.WriteLine(" >>> Archivo: " & sArchivoSalida)
                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Archivo", sArchivoSalida, 0)
                fGrabarLogAgente(oCNX, "Archivo: " & sArchivoSalida, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                'Conecto al reloj
                iPuerto = Funciones.fNumeroPuerto(oRegistrador.serie)
                ' CInt throws if id_fabrica or velocidad is not numeric; the outer Catch then ends
                ' the run for all remaining clocks.
                iNumeroMaquina = CInt(oRegistrador.Numero)
                iVelocidad = CInt(oRegistrador.Velocidad)
                iPuertoTCP = oRegistrador.TCP
                ' Val turns a non-numeric key into 0 instead of failing.
                iClave = Val(oRegistrador.Clave)
                sProceso = "Conexion con registrador"
                regFPClock = False
                ' Only communication type 2 (TCP/IP) connects. Type 1 and any other value leave
                ' regFPClock False, so those clocks fall into the connection-error branch and
                ' count toward the alert threshold.
                Select Case oRegistrador.TipoComunicacion
                    Case 1
                    Case 2
                        If frmPrincipal.regFPClock.SetIPAddress(oRegistrador.IP, iPuertoTCP, iClave) = True Then
                            ' OpenCommPort is attempted only after SetIPAddress accepts the
                            ' address, port and key.
                            regFPClock = frmPrincipal.regFPClock.OpenCommPort(iNumeroMaquina)
                        Else
                            regFPClock = False
                        End If
                    Case Else
                End Select
                If regFPClock = True Then
                    ' bDescargaOK starts True and is cleared by any failed step (database write,
                    ' FTP, count mismatch, disabled deletion). Whatever is left decides whether
                    ' the clock's log is emptied.
                    bDescargaOK = True
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Conectando", "Conectado con exito !!", 0)
                    fGrabarLogAgente(oCNX, "Conectado con exito !!", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    'Obtengo la cantidad de fichadas
                    frmPrincipal.regFPClock.GetDeviceStatus(iNumeroMaquina, 6, iAllLogData)
                    frmPrincipal.lblComEstado.Text = "Leyendo datos de: " & oRegistrador.Descripcion
                    frmPrincipal.lblComEstado.Refresh()
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Inicialzando", "Cantidad de fichadas: " & iAllLogData, 0)
                    fGrabarLogAgente(oCNX, "Inicialzando ... Cantidad de fichadas: " & iAllLogData, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    swLog.WriteLine(" >>> Cantidad de fichadas: " & iAllLogData)
                    iEntrada = 0
                    iSalida = 0
                    iGrabados = 0
                    iDuplicadoCC = 0
                    'Recorre el reloj
                    sProceso = "Conexion base de datos"
                    ' The connection string is built from motorCC. A value other than the three
                    ' listed leaves it empty, so Open throws and the outer Catch stops the run.
                    Select Case oSistemaCFG.motorCC
                        Case "SQL-Server"
                            oCNXCC.ConnectionString = "Provider=SQLOLEDB;Server=" & oSistemaCFG.serverCC & ";Database=" & oSistemaCFG.bdCC & ";Uid=" & oSistemaCFG.userCC & ";Pwd=" & oSistemaCFG.passCC & ";"
                        Case "PostgreSQL"
                            oCNXCC.ConnectionString = "Provider=PostgreSQL OLE DB Provider;Data Source=" & oSistemaCFG.serverCC & ";location=" & oSistemaCFG.bdCC & ";User ID=" & oSistemaCFG.userCC & ";password=" & oSistemaCFG.passCC & ";"
                        Case "Oracle"
                            oCNXCC.ConnectionString = "Provider=msdaora;Data Source=" & oSistemaCFG.bdCC & ";User Id=" & oSistemaCFG.userCC & ";Password=" & oSistemaCFG.passCC & ";"
                    End Select
                    oCNXCC.Open()

                    ' ReadAllGLogData loads the log on the device side. The
                    ' GetGeneralLogDataWithSecond loop then pulls it one record at a time through
                    ' ByRef arguments until it returns False.
                    If frmPrincipal.regFPClock.ReadAllGLogData(iNumeroMaquina) Then
                        sProceso = "lectura reloj FP_Clock"
                        swLog.WriteLine(" >>> Descargando fichadas ...")
                        frmPrincipal.lblComEstado.Text = "Descargando de: " & oRegistrador.Descripcion
                        frmPrincipal.lblComEstado.Refresh()
                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Descargando", "Modelo " & fTextoModelo(oRegistrador.Modelo), 0)
                        fGrabarLogAgente(oCNX, "Descargando ... Modelo " & fTextoModelo(oRegistrador.Modelo), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        While frmPrincipal.regFPClock.GetGeneralLogDataWithSecond(iNumeroMaquina, iTMaquina, iIDEnroll, iEMaquina, iVerificacion, iModoEntrada, iEvento, iYear, iMonth, iDay, iHour, iMinute, iSecond)
                            My.Application.DoEvents()
                            'Grabo la fichada en la base de datos
                            iEntrada = iEntrada + 1
                            ' Fecha is an 8-character yyyyMMdd string built from zero-padded
                            ' parts, for example month 3 and day 7 become "03" and "07".
                            oFichada.Fecha = Format(iYear, "0000") & Format(iMonth, "00") & Format(iDay, "00")

                            ' Hora is minutes since midnight: 14:35 gives 14*60+35 = 875. Seconds
                            ' are read but dropped.
                            oFichada.Hora = iHour * 60 + iMinute

                            oFichada.Numero = iIDEnroll.ToString
                            oFichada.Registrador = oRegistrador.Numero
                            oFichada.idReloj = oRegistrador.IDRegistrador
                            oFichada.Evento = iEvento
                            oFichada.idReloj = oRegistrador.IDRegistrador
                            ' The dd/MM/yyyy form is only used in the run log line below.
                            sFechaFichada = Format(iDay, "00") & "/" & Format(iMonth, "00") & "/" & Format(iYear, "0000")
                            ' The output line layout depends on FormatoSalida and is decided by
                            ' fFormatearFichadaSalida. Every record reaches this file, including
                            ' records from reader clocks that are not sent to the database.
                            swSalida.WriteLine(fFormatearFichadaSalida(oFichada, oComunicacionCFG.FormatoSalida))
                            swLog.WriteLine(" >>> " & Format(CInt(oFichada.Numero), "00000") & " " & sFechaFichada & " " & fHoraIntStr(oFichada.Hora) & " " & Format(CInt(oFichada.Registrador), "00") & " " & oFichada.Evento)
                            frmPrincipal.lblComInfo.Text = oFichada.Numero & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora)
                            frmPrincipal.lblComInfo.Refresh()
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Descargando", "Reg: " & Format(iEntrada, "000") & " - " & Format(CInt(oFichada.Numero), "00000") & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora) & " " & oFichada.Registrador & " " & oFichada.Evento, 0)
                            fGrabarLogAgente(oCNX, " >> Reg: " & Format(iEntrada, "000") & " - " & Format(CInt(oFichada.Numero), "00000") & " " & oFichada.Fecha & " " & fHoraIntStr(oFichada.Hora) & " " & oFichada.Registrador & " " & oFichada.Evento, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            oFichada.id = 0
                            If oFichada.id < 0 Then
                                'Hubo un error al momento de grabar la fichada en la base de datos
                                swSalida.WriteLine(oFichada.Fecha & " " & oFichada.Hora & " " & oFichada.Numero & " " & oFichada.Registrador & " " & oFichada.Evento & " > error= " & oFichada.Fecha)
                                iSalida = iSalida + 1
                            Else
                                ' Reader clocks ("S") only write the output file. Their records
                                ' are never written to the external database, so iGrabados stays 0
                                ' for them.
                                If oRegistrador.EsLector = "N" Then
                                    ' A True result counts as saved in iGrabados. On False,
                                    ' oFichada.Fecha is read as the reason: "Duplicado" only
                                    ' counts as a duplicate, anything else sets bDescargaOK to
                                    ' False so the clock log is kept.
                                    If fGrabarCC(oFichada, oCNXCC) Then
                                        iGrabados = iGrabados + 1
                                    Else
                                        If oFichada.Fecha = "Duplicado" Then
                                            swLog.WriteLine(" >>> No se graba el registro en Cronos Control. Registro " & oFichada.Fecha)
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "No grabo el registro", oFichada.Fecha, 2)
                                            fGrabarLogAgente(oCNX, "No grabo el registro por " & oFichada.Fecha, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                            iDuplicadoCC = iDuplicadoCC + 1
                                        Else
                                            swLog.WriteLine(" >>> Error al grabar registro en Cronos Control. Error " & oFichada.Fecha)
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "No grabo el registro", oFichada.Fecha, 1)
                                            fGrabarLogAgente(oCNX, "No grabo el registro por " & oFichada.Fecha, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                            bDescargaOK = False
                                            sMotivoFalla = "no se pudo grabar en cronos control"
                                            iSalida = iSalida + 1
                                        End If
                                    End If

                                End If

                            End If
                        End While
                        ' iGrabados is logged here; iDuplicadoCC and iSalida are only reported
                        ' through sMotivoFalla when the count check fails.
                        swLog.WriteLine(" >>> Registros grabados: " & iGrabados)

                    Else
                        ' When ReadAllGLogData fails, deletion is always refused for non-reader
                        ' clocks. A reader clock is let through later only if iAllLogData is 0.
                        bDescargaOK = False
                        If iAllLogData = 0 Then
                            frmPrincipal.lblComInfo.Text = "Equipo " & oRegistrador.Descripcion & " sin registraciones"
                            frmPrincipal.lblComInfo.Refresh()
                            swLog.WriteLine(" >>> Equipo sin registraciones")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Inicializando", "Equipo sin registraciones", 2)
                            fGrabarLogAgente(oCNX, "Inicializando ... Equipo sin registraciones", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            sMotivoFalla = "equipo sin registraciones"
                        Else
                            ' GetLastError reads the device's last error code; a zero code logs
                            ' nothing and leaves sMotivoFalla unchanged.
                            frmPrincipal.regFPClock.GetLastError(iError)
                            If iError <> 0 Then
                                swLog.WriteLine("Error leyendo registrador. Error: " & iError)
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Inicializando", "Error: " & iError, 1)
                                fGrabarLogAgente(oCNX, "Inicializando ... Error: " & iError, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                sMotivoFalla = "Error: " & iError
                            End If
                        End If
                    End If
                    ' Closing the writer flushes all buffered lines, so the file sent by FTP below
                    ' is complete. The external connection is closed here and reopened for the
                    ' command queue.
                    swSalida.Close()
                    oCNXCC.Close()
                    'Envio por FTP
                    sProceso = "envio archivo FTP"
                    ' The upload runs only when enabled, for non-reader clocks, and when at least
                    ' one record was read. A failed upload keeps the clock's log by clearing
                    ' bDescargaOK.
                    If oComunicacionCFG.EnvioFTP = "S" And oRegistrador.EsLector = "N" And iEntrada > 0 Then
                        sRetorno = Funciones.EnviarArchivoFTP(sArchivoSalida, oComunicacionCFG)
                        If sRetorno = "OK" Then
                            swLog.WriteLine(" >>> Envio del archivo " & sArchivoSalida & " por FTP con exito")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Envio FTP", "Se envio el archivo " & sArchivoSalida & " con exito", 0)
                            fGrabarLogAgente(oCNX, "Envio FTP: Se envio el archivo " & sArchivoSalida & " con exito", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        Else
                            bDescargaOK = False
                            swLog.WriteLine(" >>> Error en el envio FTP. Detalle: " & sRetorno)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Envio FTP", "Error de envio, archivo: " & oRegistrador.Archivo & ". Error: " & sRetorno, 1)
                            fGrabarLogAgente(oCNX, "Envio FTP: Error de envio, archivo: " & oRegistrador.Archivo & ". Error: " & sRetorno, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            sMotivoFalla = "No se pudo subir al FTP"
                        End If
                    End If
                    'Borrado de las fichadas
                    sProceso = "Borrado de fichadas"
                    ' Reader clocks get their log cleared whatever the system and clock Borrar
                    ' flags say, unless the log could not be read.
                    If oRegistrador.EsLector = "S" Then
                        ' Example: a reader clock whose download failed but whose status reported
                        ' 0 records still gets EmptyGeneralLogData called.
                        bDescargaOK = bDescargaOK Or iAllLogData = 0
                    Else
                        ' Deletion needs both the system-wide flag and this clock's flag. With
                        ' either off, the log is kept and the reason is recorded.
                        If oComunicacionCFG.Borrar And oRegistrador.Borrar Then
                            If bDescargaOK = True And iEntrada > 0 Then
                                'iEntrada tiene la cantidad de datos que se descargaron de los equipos
                                'iAllLogData tiene la cantidad registrada al inicializar el FP_CLOCK
                                'Significa que la suma de iGrabados + duplicadoCC debe ser = a la inicializacion
                                If iAllLogData <> iEntrada Then
                                    ' A mismatch against the initial count is tolerated if every
                                    ' read record is explained. Example: iAllLogData 10, iEntrada
                                    ' 8, iGrabados 5, iDuplicadoCC 3 gives 8 = 5 + 3, so deletion
                                    ' proceeds. With iGrabados 4 and iDuplicadoCC 3, no condition
                                    ' holds and the log is kept.
                                    If Not ((iEntrada = iGrabados And iEntrada > 0 Or iEntrada = iDuplicadoCC Or iEntrada = iGrabados + iDuplicadoCC)) Then
                                        bDescargaOK = False
                                        sMotivoFalla = "No coincide la inicializacion con la cantidad de fichadas leidas, ni las leidas con las grabadas. iCantFichadas: " & iAllLogData & ", iLeidos: " & iEntrada & ", iGrabados: " & iGrabados & ", iDuplicados: " & iDuplicadoCC
                                    End If
                                End If
                            Else
                                bDescargaOK = False
                                If iAllLogData = 0 Then
                                    sMotivoFalla = "Reloj sin registraciones"
                                End If
                            End If
                        Else
                            bDescargaOK = False
                            ' If both flags are off, the clock-level message overwrites the
                            ' system-level one.
                            If oComunicacionCFG.Borrar = False Then
                                sMotivoFalla = "La funcion de borrar del sistema esta desactivada."
                            End If
                            If oRegistrador.Borrar = False Then
                                sMotivoFalla = "La funcion de borrar del registrador esta desactivada."
                            End If
                        End If
                    End If
                    If bDescargaOK = True Then
                        frmPrincipal.lblComEstado.Text = "Borrando fichadas leidas ..."
                        frmPrincipal.lblComInfo.Text = "Reloj " & oRegistrador.Descripcion
                        frmPrincipal.lblComEstado.Refresh()
                        frmPrincipal.lblComInfo.Refresh()
                        ' The device is disabled (0) while its log is emptied and re-enabled (-1)
                        ' right after, whether or not emptying succeeded.
                        frmPrincipal.regFPClock.EnableDevice(iNumeroMaquina, 0)
                        bDescargaOK = frmPrincipal.regFPClock.EmptyGeneralLogData(iNumeroMaquina)
                        frmPrincipal.regFPClock.EnableDevice(iNumeroMaquina, -1)
                        If bDescargaOK Then
                            ' Resetting iAllLogData marks the log as cleared; it is not read again
                            ' for this clock.
                            iAllLogData = 0
                            swLog.WriteLine(" >>> Borrado de registraciones OK")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Borrando", "Registraciones borradas con exito", 0)
                            fGrabarLogAgente(oCNX, "Borrando ... Registraciones borradas con exito", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        Else
                            frmPrincipal.regFPClock.GetLastError(iError)
                            swLog.WriteLine(" >>> Error borrando registraciones. Error: " & iError)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Borrando", "No se pudieron borrar las registraciones. Error: " & iError, 1)
                        End If
                    Else
                        swLog.WriteLine(" >>> No se borran las registraciones. " & sMotivoFalla)
                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Borrando", "No se borran las registraciones. " & sMotivoFalla, 2)
                        fGrabarLogAgente(oCNX, "Borrando: No se borran las registraciones: " & sMotivoFalla, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    End If
                    'Actualizo la fecha y hora del reloj
                    sProceso = "Actualizacion fecha y hroa"
                    ' The time sync runs after the download and deletion, so it never changes
                    ' records already read.
                    If oRegistrador.ActualizarFechaHora Then
                        If frmPrincipal.regFPClock.SetDeviceTime(iNumeroMaquina) = True Then
                            swLog.WriteLine(" >>> Fecha y hora actualizada: " & Now())
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Actualizando FechaHora", "Se actualizo fecha y hora: " & Now(), 0)
                            fGrabarLogAgente(oCNX, "Actualizando FechaHora: Se actualizo fecha y hora: " & Now(), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        Else
                            frmPrincipal.regFPClock.GetLastError(iError)
                            swLog.WriteLine(" >>> Error actualizando fecha y hora")
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Actualizando FechaHora", "No se pudo actualizar fecha y hora. Error:" & iError, 1)
                            fGrabarLogAgente(oCNX, "Actualizando FechaHora: No se pudo actualizar fecha y hora. Error:" & iError, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        End If
                    End If

                    'Obtengo todos los usuarios nuevos del agente
                    If oComunicacionCFG.sincronizarHuellasAsistencia = "S" And oRegistrador.esEnrolador = "S" Then
                        sProceso = "descargar huellas de enroladores"
                        swLog.WriteLine(" >>> Es enrolador. Buscando personas nuevas")
                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Es enrolador", "Buscando y descarcando huellas nuevas", 0)
                        If frmPrincipal.regFPClock.ReadAllUserID(iNumeroMaquina) Then
                            ' GetAllUserID can return the same enroll id on consecutive rows.
                            ' Remembering the last id avoids looking up and downloading the same
                            ' person twice in a row.
                            Dim iIdEnrollAnt As Integer = -1
                            While frmPrincipal.regFPClock.GetAllUserID(iNumeroMaquina, iIDEnroll, iEMaquina, iBackup, iPrivilegio, iHabilitado)
                                If iIdEnrollAnt <> iIDEnroll Then
                                    iIdEnrollAnt = iIDEnroll
                                    oPersona = fBuscarPersonaIdEnroll(iIDEnroll, oCNX, oSistemaCFG)
                                    ' Ids not found in the database (IDPersona of 0 or less) are
                                    ' skipped, so enroller clocks never create people.
                                    If oPersona.IDPersona > 0 Then
                                        oPersona.HuellasFPVL = fBuscarHuellasFPVL(oPersona.IDPersona, oCNX)
                                        ' User info (card, password, display name, privilege) is
                                        ' copied only when the person has neither fingerprints nor
                                        ' a stored face (length 0 or 1).
                                        If (oPersona.HuellasFPVL.Count <= 0 And oPersona.iFacelenVL <= 1) Then
                                            swLog.WriteLine(" >>> id persona: " & oPersona.IDPersona & " Nombre: " & oPersona.Nombre & oPersona.Apellido)
                                            ' The value read with backup 11 is treated as the card
                                            ' number, and the value read with backup 10 as the
                                            ' password. A failed read leaves 0 in each.
                                            If Not frmPrincipal.regFPClock.GetEnrollData(iNumeroMaquina, iIDEnroll, iNumeroMaquina, 11, iPrivilegio, vDedo, iTarjetaReloj) Then iTarjetaReloj = 0
                                            If iTarjetaReloj < 0 Then
                                                ' The device returns the card as a signed 32-bit
                                                ' value; adding 2^32 reads it as unsigned. Example:
                                                ' -1 becomes 4294967295 and -1294967296 becomes
                                                ' 3000000000. The upload path reverses this.
                                                lTarjeta = iTarjetaReloj + &H100000000
                                            Else
                                                lTarjeta = iTarjetaReloj
                                            End If
                                            If Not frmPrincipal.regFPClock.GetEnrollData(iNumeroMaquina, iIDEnroll, iNumeroMaquina, 10, iPrivilegio, vDedo, iClave) Then iClave = 0
                                            sNombre = ""
                                            ' The name is passed as a VariantWrapper so the COM
                                            ' call can fill it by reference; ToString reads back
                                            ' the returned text.
                                            pmsg = New VariantWrapper(sNombre)
                                            frmPrincipal.regFPClock.GetUserName(0, iNumeroMaquina, iIDEnroll, iNumeroMaquina, pmsg)
                                            sNombre = pmsg.ToString
                                            oPersona.PrivilegioReloj = 0
                                            ' Device privilege is stored as: 0 to 0, 1 to 3, 2 to
                                            ' 1, anything else to 0. The upload mapping sends 3
                                            ' back as 1 and 1 back as 2, so a round trip keeps the
                                            ' device value.
                                            If iPrivilegio = 0 Then oPersona.PrivilegioReloj = 0
                                            If iPrivilegio = 1 Then oPersona.PrivilegioReloj = 3
                                            If iPrivilegio = 2 Then oPersona.PrivilegioReloj = 1
                                            ' Only the display name goes through a parameter. The
                                            ' password, privilege, card and id are numeric values
                                            ' built into the SQL text.
                                            oCmdFichadas.CommandText = "UPDATE persona SET nombre_corto = ?, clave_reloj = '" & iClave & "', tipo_privilegio_reloj = " & oPersona.PrivilegioReloj & ", tarjeta_zk = '" & lTarjeta & "' where id_persona = " & oPersona.IDPersona
                                            oCmdFichadas.Parameters.Clear()
                                            oCmdFichadas.Parameters.AddWithValue("nombre_corto", sNombre)
                                            oCmdFichadas.ExecuteNonQuery()
                                            oCmdFichadas.Parameters.Clear()
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Descarga info usuario", "IdEnrrol: " & iIDEnroll & " " & oPersona.Nombre & " " & oPersona.Apellido & ", Displau: " & sNombre & " Tarjeta: " & lTarjeta, 0)
                                            swLog.WriteLine(" >>>>> Descarga  info usuario OK: id Enrrol: " & iIDEnroll & " Nombre display: " & sNombre & " Tarjeta: " & lTarjeta)
                                        End If
                                        If oPersona.HuellasFPVL.Count <= 0 Then
                                            swLog.WriteLine(" >>>>> Bajando huellas. Id persona: " & oPersona.IDPersona & " Nombre: " & oPersona.Nombre & " " & oPersona.Apellido & ". huellas fpvl: " & oPersona.HuellasFPVL.Count)
                                            ' Fingers 0 to 9 are read in order. On the first
                                            ' failure, i is set to 9 so the loop ends after this
                                            ' pass, and any later fingers are not tried.
                                            For i As Integer = 0 To 9
                                                pmsg = New VariantWrapper(iDedos)
                                                If frmPrincipal.regFPClock.GetEnrollData(iNumeroMaquina, iIDEnroll, iNumeroMaquina, i, iPrivilegio, pmsg, iFormato) Then
                                                    sTmp = ""
                                                    For j As Integer = 0 To 354
                                                        My.Application.DoEvents()
                                                        ' Each template is stored as its 355 values in
                                                        ' decimal, each followed by "+", for example
                                                        ' "12+0+255+...+". The alta command splits it back
                                                        ' on "+" into the same 355 slots.
                                                        sTmp = sTmp & CStr(pmsg(j)) & "+"
                                                    Next
                                                    oCmdFichadas.CommandText = "INSERT INTO huella_persona_fpvl (id_persona, dedo, huella) values (" & oPersona.IDPersona & ", " & i & ", '" & sTmp & "')"
                                                    oCmdFichadas.ExecuteNonQuery()
                                                    swLog.WriteLine(" >>>>> Descargando huella " & i & ": OK")
                                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Descarga huella", "IdEnrrol: " & iIDEnroll & " " & oPersona.Nombre & " " & oPersona.Apellido & " Huella: " & i & " OK", 0)
                                                Else
                                                    frmPrincipal.regFPClock.GetLastError(iError)
                                                    swLog.WriteLine(" >>>>> Descargando huella " & i & ". Error: " & iError)
                                                    i = 9
                                                End If
                                            Next
                                        End If
                                        'La descarga de la imagen se hace solo si no hay datos de la imagen
                                        If oPersona.iFacelenVL <= 1 Then
                                            swLog.WriteLine(" >>>>> Bajando rosto. Id persona: " & oPersona.IDPersona & " Nombre: " & oPersona.Nombre & oPersona.Apellido & " long face vl: " & oPersona.iFacelenVL)
                                            ' The device writes the photo into this 400800-byte
                                            ' unmanaged buffer and reports the real size in
                                            ' iTamañoImagen; only that many bytes are copied out.
                                            pstFoto = Marshal.AllocHGlobal(400800)
                                            If frmPrincipal.regFPClock.GetEnrollPhotoCS(iNumeroMaquina, iIDEnroll, iTamañoImagen, pstFoto) Then
                                                Dim data(iTamañoImagen - 1) As Byte
                                                Marshal.Copy(pstFoto, data, 0, iTamañoImagen)
                                                IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\FOTOS")
                                                ' The image is saved as FOTOS\<IDPersona>.jpg; the
                                                ' alta command later looks for this exact path and
                                                ' prefers it over the stored template.
                                                IO.File.WriteAllBytes(My.Application.Info.DirectoryPath & "\FOTOS\" & oPersona.IDPersona & ".jpg", data)
                                                oPersona.iFacelenVL = iTamañoImagen
                                                oPersona.sFaceTmpVL = ""
                                                swLog.WriteLine(" >>>>> Descargando rostro imagen OK")
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Descarga rostro", "idEnroll: " & iIDEnroll & " " & oPersona.Nombre & " " & oPersona.Apellido & " imagen: OK", 0)
                                                'bajo a mano el rostro template
                                                If iTamañoImagen < 90162 Then
                                                    ' The capacity of six characters per byte covers up
                                                    ' to three digits plus the separator with some
                                                    ' margin.
                                                    Dim sb As New System.Text.StringBuilder(iTamañoImagen * 6)
                                                    For i As Integer = 0 To iTamañoImagen - 1
                                                        sb.Append(data(i).ToString)
                                                        sb.Append("+")
                                                    Next
                                                    oPersona.sFaceTmpVL = sb.ToString
                                                    oCmdFichadas.CommandText = "UPDATE persona SET rostro_template_fpvl = '" & oPersona.sFaceTmpVL & "', rostro_longitud_fpvl = " & oPersona.iFacelenVL & " where id_persona = " & oPersona.IDPersona
                                                    oCmdFichadas.ExecuteNonQuery()
                                                    swLog.WriteLine(" >>>>> Descargando rostro templaste OK")
                                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Descarga rostro", "idEnroll: " & iIDEnroll & " " & oPersona.Nombre & " " & oPersona.Apellido & " template: OK", 0)
                                                Else
                                                    swLog.WriteLine(" >>>>> No se graba el rostro template por que la imagen es muy grande. Tamaño maximo permitido 90 kb.")
                                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Descarga rostro", "idEnroll: " & iIDEnroll & " " & oPersona.Nombre & " " & oPersona.Apellido & " Template: Error: imagen muy grande", 2)
                                                End If
                                            Else
                                                frmPrincipal.regFPClock.GetLastError(iError)
                                                swLog.WriteLine(" >>>>> Descarga de rostro: Error: " & iError)
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Descarga rostro", "idEnroll: " & iIDEnroll & " " & oPersona.Nombre & " " & oPersona.Apellido & " Error: " & iError, 0)
                                            End If
                                            ' The buffer is freed on both the success and failure
                                            ' paths of the photo read, so each person gets a new
                                            ' allocation.
                                            If pstFoto <> IntPtr.Zero Then
                                                Marshal.FreeHGlobal(pstFoto)
                                                pstFoto = IntPtr.Zero
                                            End If
                                        End If
                                    End If
                                End If
                            End While
                        End If
                    End If
                    'Proceso los comandos
                    lIdLote = 0
                    ' The counter starts at 1 and is checked after each command, so at most
                    ' CantidadComandos commands are handled per clock. A limit of 0 or less still
                    ' lets one command through.
                    iContadorComandos = 1
                    sProceso = "procesar comandos reloj"
                    ' Commands for this clock are read from the external database in batch
                    ' (id_lote) and then orden order. People and fingerprints are looked up on the
                    ' main connection oCNX.
                    oCmdComandos.CommandText = "SELECT * FROM lote_agente WHERE id_reloj = " & oRegistrador.IDRegistrador & " ORDER BY id_lote, orden"
                    oCmdComandos.Connection = oCNXCC
                    If oCNXCC.State = ConnectionState.Closed Then
                        oCNXCC.Open()
                    End If
                    oRdrComandos = oCmdComandos.ExecuteReader
                    swLog.WriteLine(" >>> Procesando CMDS del registrador")
                    While oRdrComandos.Read
                        lIdLote = oRdrComandos("id_lote")
                        bGrabarArchivo = True
                        If IsDBNull(oRdrComandos("params")) = False Then
                            ' The first ";"-separated field of params is the enroll id, converted
                            ' to Long before the range check so values beyond the Integer range
                            ' can be caught instead of overflowing.
                            lIdEnroll = Split(oRdrComandos("params"), ";")(0)
                            If lIdEnroll < 2147483647 Then
                                iIDEnroll = lIdEnroll
                            Else
                                iIDEnroll = -1
                                swLog.WriteLine(" >>>> Comando invalido: " & oRdrComandos("cmd") & ": " & oRdrComandos("params") & " = Error: Id Enroll supera valores posibles. Id Enroll: " & lIdEnroll)
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & oRdrComandos("cmd"), "Error: Id Enroll supera valores posibles. Id Enroll: " & lIdEnroll, 2)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & oRdrComandos("cmd") & ". Error: Id Enroll supera valores posibles. Id Enroll: " & lIdEnroll, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                ' Invalid commands jump past all device work with bGrabarArchivo
                                ' still True, so they are deleted from the queue and not retried.
                                GoTo dFinComandos
                            End If
                        Else
                            iIDEnroll = -1
                            swLog.WriteLine(" >>>> Comando invalido: " & oRdrComandos("cmd") & ": " & oRdrComandos("params") & " = Error: sin parametros. Id_lote: " & lIdLote)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & oRdrComandos("cmd"), "Error sin parametro.", 2)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & oRdrComandos("cmd") & ". Error sin parametro.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            GoTo dFinComandos
                        End If
                        'Busco las huellas a enviar o borrar
                        sProceso = "procesar comandos: buscando persona y biometria"
                        ' An id with no matching person still goes on; the command then works with
                        ' whatever data fBuscarPersonaIdEnroll returns.
                        oPersona = fBuscarPersonaIdEnroll(iIDEnroll, oCNX, oSistemaCFG)
                        oPersona.HuellasFPVL = fBuscarHuellasFPVL(oPersona.IDPersona, oCNX)
                        swLog.WriteLine(" >>>> CMD: " & oRdrComandos("cmd") & ": " & oRdrComandos("params") & ", Persona: " & oPersona.Nombre & " " & oPersona.Apellido & ", idfichada: " & oPersona.IDEnroll & ". Tarjeta_zk: " & oPersona.Tarjeta)
                        'bajaHuella,altaHuella,bajaTarjeta,altaTarjeta,altaTarjeta,bajaTarjeta
                        sProceso = "procesar comandos: baja tarjeta"
                        If oRdrComandos("cmd") = "bajaTarjeta" Then
                            sProceso = "baja tarjeta FP_CLOCK"
                            Dim bTieneHuella As Boolean = False
                            ' Backups 0 to 11 are probed only to learn whether the user exists on
                            ' the device. A single hit is enough, and the delete then uses backup
                            ' 12 to remove the user's whole entry.
                            For i As Integer = 0 To 11
                                pmsg = New VariantWrapper(iDedos)
                                If frmPrincipal.regFPClock.GetEnrollData(iNumeroMaquina, iIDEnroll, iNumeroMaquina, i, iPrivilegio, pmsg, iFormato) = True Then
                                    bTieneHuella = True
                                End If
                            Next
                            If bTieneHuella Then
                                If frmPrincipal.regFPClock.DeleteEnrollData(iNumeroMaquina, iIDEnroll, iNumeroMaquina, 12) = True Then
                                    swLog.WriteLine(" >>>> Procesando comando: " & oRdrComandos("cmd") & ": " & iIDEnroll & ". OK")
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & oRdrComandos("cmd"), "Baja de persona. idEnroll: " & iIDEnroll & " OK", 0)
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & oRdrComandos("cmd") & ". Baja de persona. idEnroll: " & iIDEnroll & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    frmPrincipal.regFPClock.GetLastError(iErrorCmd)
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & oRdrComandos("cmd"), "idEnroll: " & iIDEnroll & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iErrorCmd), 1)
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & oRdrComandos("cmd") & ". idEnroll: " & iIDEnroll & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iErrorCmd), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    swLog.WriteLine(" >>>> Procesando comando: " & oRdrComandos("cmd") & ": " & iIDEnroll & " No se puedo borrar la huella. Error: " & iErrorCmd & ", " & fDescripcionErrorCode(iErrorCmd))
                                    ' Only a failed delete keeps the command for a retry. A user
                                    ' not found on the clock counts as done, and the command is
                                    ' deleted.
                                    bGrabarArchivo = False
                                End If
                            Else
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & oRdrComandos("cmd"), "idEnroll: " & iIDEnroll & ". No se puedo borrar la persona. Error: no existe en el reloj.", 1)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & oRdrComandos("cmd") & ". idEnroll: " & iIDEnroll & ". No se puedo borrar la persona. Error: no existe en el reloj.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                swLog.WriteLine(" >>>> Procesando comando: " & oRdrComandos("cmd") & ": " & iIDEnroll & " No se puedo borrar la persona. Error: no existe en el reloj ")
                            End If
                        ElseIf oRdrComandos("cmd") = "altaTarjetaPerfil" Or oRdrComandos("cmd") = "altaTarjeta" Then
                            'Proceso alta de tarjeta
                            sProceso = "procesar comando: alta tarjeta"
                            swLog.WriteLine(" >>>> Procesando comando: " & oRdrComandos("cmd") & " Parametros: " & oRdrComandos("params") & "- Persona: idEnroll: " & oPersona.IDEnroll & " -id: " & oPersona.IDPersona & ", " & oPersona.Apellido & " " & oPersona.Nombre & ". Display: " & oPersona.NombreCorto & ". Cant. de huellas: " & oPersona.HuellasFPVL.Count)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & oRdrComandos("cmd"), ". Parametros: " & oRdrComandos("params") & " idEnrol: " & oPersona.IDEnroll, 0)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & oRdrComandos("cmd") & ". Parametros: " & oRdrComandos("params") & " idEnrol: " & oPersona.IDEnroll, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            '2) Alta de los datos de usuario normales: clave y privilegio
                            sProceso = "alta tarjeta:  claveReloj, privilegioReeloj"
                            ' Database privilege to device privilege: 0 to 0, 1 to 2, 2 or 3 to 1.
                            ' Other values leave iPrivilegio with whatever the previous command or
                            ' download left in it.
                            If oPersona.PrivilegioReloj = 0 Then
                                iPrivilegio = 0
                            End If
                            If oPersona.PrivilegioReloj = 1 Then
                                iPrivilegio = 2
                            End If
                            If oPersona.PrivilegioReloj = 2 Or oPersona.PrivilegioReloj = 3 Then
                                iPrivilegio = 1
                            End If
                            ' The password travels in the same ByRef slot the download used for
                            ' backup 10; the fingerprint buffer is passed but not used as the
                            ' payload.
                            iFormato = oPersona.ClaveReloj
                            pmsg = New VariantWrapper(iDedos)
                            If frmPrincipal.regFPClock.SetEnrollData(iNumeroMaquina, oPersona.IDEnroll, iNumeroMaquina, 10, iPrivilegio, pmsg, iFormato) = True Then
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Info Usuario", "clave y privilegio OK", 0)
                                fGrabarLogAgente(oCNX, ">> Info Usuario: clave y privilegio OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                swLog.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) OK")
                                sNombre = oPersona.NombreCorto
                                pmsg = New VariantWrapper(sNombre)
                                ' The display name is sent only if the password and privilege
                                ' write succeeded. Neither failure stops the command or keeps it
                                ' in the queue.
                                If frmPrincipal.regFPClock.SetUserName(0, iNumeroMaquina, oPersona.IDEnroll, iNumeroMaquina, pmsg) = True Then
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Info Usuario", "Nombre display OK", 0)
                                    fGrabarLogAgente(oCNX, ">> Info Usuario: Nombre display OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    swLog.WriteLine(" >>>>>> Subiendo info usuario (nombre display) OK")
                                Else
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Info Usuario", "Nombre display ERROR", 2)
                                    fGrabarLogAgente(oCNX, ">> Info Usuario: Nombre display ERROR", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    swLog.WriteLine(" >>>>>> Subiendo info usuario (nombre display) ERROR")
                                End If
                            Else
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Info Usuario", "clave y privilegio: ERROR", 2)
                                fGrabarLogAgente(oCNX, ">> Info Usuario: clave y privilegio: ERROR", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                swLog.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) ERROR")
                            End If

                            'Subo el rostro
                            sProceso = "procesar cmd alta rostro FP_CLOCK"
                            ' Faces are uploaded only to clocks whose model equals mFPVL. A jpg
                            ' under FOTOS has priority; the stored text template is used only when
                            ' no such file exists.
                            If oRegistrador.Modelo = mFPVL Then
                                pstFoto = Marshal.AllocHGlobal(400800)
                                sNombreFoto = My.Application.Info.DirectoryPath & "\FOTOS\" & oPersona.IDPersona & ".jpg"
                                If IO.File.Exists(sNombreFoto) Then
                                    ' Files over 92160 bytes are rejected before copying, which
                                    ' keeps them well inside the 400800-byte buffer.
                                    If My.Computer.FileSystem.GetFileInfo(sNombreFoto).Length <= 92160 Then
                                        Dim data() As Byte = IO.File.ReadAllBytes(sNombreFoto)
                                        Marshal.Copy(data, 0, pstFoto, data.Length)
                                        If frmPrincipal.regFPClock.SetEnrollPhotoCS(iNumeroMaquina, oPersona.IDEnroll, data.Length, pstFoto) Then
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo rostro", "Imagen OK", 0)
                                            swLog.WriteLine(" >>> Subiendo ROSTRO VL por imagen OK")
                                        Else
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo rostro", "Imagen ERROR", 1)
                                            frmPrincipal.regFPClock.GetLastError(iErrorCmd)
                                            swLog.WriteLine(" >>> Subiendo ROSTRO VL por imagen ERROR. Posiblemente el reloj no admita esta funcionalidad")
                                        End If
                                    Else
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo rostro", "Imagen ERROR de tamaño", 1)
                                        swLog.WriteLine(" >>> Subiendo ROSTRO VL por imagen ERROR de tamaña. Imagen permitida hasta 390 kb.")
                                    End If
                                ElseIf oPersona.iFacelenVL > 0 Then
                                    ' The template text is split on "+" and the first iFacelenVL
                                    ' values are parsed back into bytes; empty pieces stay 0.
                                    ' Example: "255+216+" with length 2 gives bytes 255 and 216.
                                    Dim aDatos(oPersona.iFacelenVL - 1) As Byte
                                    asTmp = Split(oPersona.sFaceTmpVL, "+")
                                    For iPos = 0 To oPersona.iFacelenVL - 1
                                        If asTmp(iPos).Length > 0 Then
                                            aDatos(iPos) = asTmp(iPos)
                                        End If
                                    Next
                                    Marshal.Copy(aDatos, 0, pstFoto, aDatos.Length)
                                    If frmPrincipal.regFPClock.SetEnrollPhotoCS(iNumeroMaquina, oPersona.IDEnroll, aDatos.Length, pstFoto) Then
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo rostro", "Template OK", 0)
                                        swLog.WriteLine(" >>> Subiendo ROSTRO VL template OK")
                                    Else
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo rostro", "Template ERROR", 1)
                                        frmPrincipal.regFPClock.GetLastError(iErrorCmd)
                                        swLog.WriteLine(" >>> Subiendo ROSTRO VL template ERROR. Posiblemente el reloj no admita esta funcionalidad")
                                    End If
                                Else
                                    swLog.WriteLine(" >>> Subiendo ROSTRO VL: No hay rostro vl para subir")
                                End If
                                If pstFoto <> IntPtr.Zero Then
                                    Marshal.FreeHGlobal(pstFoto)
                                    pstFoto = IntPtr.Zero
                                End If
                            End If

                            'Alta de la huella digital
                            '---------------------------
                            '1) Ubico los dedos y seteo la calidad con el valor sDatos(1)
                            sProceso = "procesar cmd alta huellas FP_CLOCK"
                            iHuellasOK = 0
                            ' Each stored template is rebuilt into the 355-slot buffer and written
                            ' to the finger number saved with it (Dedo). An empty piece between
                            ' separators becomes 0.
                            For iHuella = 0 To oPersona.HuellasFPVL.Count - 1
                                Application.DoEvents()
                                asTmp = Split(oPersona.HuellasFPVL.Item(iHuella).Tmp, "+")
                                For iPos = 0 To 354
                                    If asTmp(iPos).Length > 0 Then
                                        iDedos(iPos) = asTmp(iPos)
                                    Else
                                        iDedos(iPos) = 0
                                    End If
                                Next
                                pmsg = New VariantWrapper(iDedos)
                                If frmPrincipal.regFPClock.SetEnrollData(iNumeroMaquina, oPersona.IDEnroll, iNumeroMaquina, oPersona.HuellasFPVL.Item(iHuella).Dedo, iPrivilegio, pmsg, iFormato) Then
                                    iHuellasOK = iHuellasOK + 1
                                    swLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFPVL.Item(iHuella).Dedo & " OK.")
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFPVL.Item(iHuella).Dedo & " OK", 0)
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: " & " >> Dedo: " & oPersona.HuellasFPVL.Item(iHuella).Dedo & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    frmPrincipal.regFPClock.GetLastError(iErrorCmd)
                                    swLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFPVL.Item(iHuella).Dedo & " ERROR: " & iErrorCmd & " " & fDescripcionErrorCode(iErrorCmd))
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFPVL.Item(iHuella).Dedo & " Error: " & fDescripcionErrorCode(iErrorCmd), 1)
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: >> Dedo: " & oPersona.HuellasFPVL.Item(iHuella).Dedo & " Error: " & fDescripcionErrorCode(iErrorCmd), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    iHuellasError = iHuellasError + 1
                                End If
                            Next
                            ' The command is kept for a retry only when the person has
                            ' fingerprints and none of them uploaded. Partial success still lets
                            ' it be deleted.
                            If oPersona.HuellasFPVL.Count > 0 And iHuellasOK = 0 Then
                                bGrabarArchivo = False
                            End If

                            'Grabo la tarjeta
                            sProceso = "alta tarjeta FP_CLOCK tarjeta"
                            Try
                                ' A card of 0 or less is skipped and does not block deleting the
                                ' command.
                                If oPersona.Tarjeta > 0 Then
                                    sProceso = "tarjeta > 0"
                                    'Transformo el string de lcard que es de 10 caracteres en un long que es de 8 bytes
                                    lTarjeta = oPersona.Tarjeta
                                    ' Cards must fit in 32 unsigned bits. Values above 2147483647
                                    ' are shifted down by 2^32 to fit the signed Integer slot:
                                    ' 3000000000 becomes -1294967296, the reverse of the download
                                    ' conversion.
                                    If lTarjeta < 4294967296 Then
                                        sProceso = "lcard <  4294967296"
                                        If lTarjeta > 2147483647 Then
                                            lTarjeta = lTarjeta - 4294967296
                                        End If
                                        sProceso = " 2147483647 < lcard <  4294967296"
                                        pmsg = New VariantWrapper(iDedos)
                                        sProceso = "glngEnrollPData = lCard"
                                        iFormato = lTarjeta
                                        If frmPrincipal.regFPClock.SetEnrollData(iNumeroMaquina, oPersona.IDEnroll, iNumeroMaquina, 11, iPrivilegio, pmsg, iFormato) Then
                                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo tarjeta", "Tarjeta: " & oPersona.Tarjeta & " OK", 0)
                                            fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: Tarjeta: " & oPersona.Tarjeta & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                            swLog.WriteLine(" >>>>>> Subiendo tarjeta " & oPersona.Tarjeta & "  OK")
                                        Else
                                            swLog.WriteLine(" >>>>>> Subiendo tarjeta " & oPersona.Tarjeta & "  ERROR")
                                            bGrabarArchivo = False
                                        End If
                                    Else
                                        frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Subiendo tarjeta", "ERROR: Tarjeta: " & oPersona.Tarjeta & " invalida", 0)
                                        fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: ERROR Tarjeta: " & oPersona.Tarjeta & " invalida", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                        swLog.WriteLine(" >>>>>> Subiendo tarjeta ERROR" & oPersona.Tarjeta & " invalida")
                                        bGrabarArchivo = False
                                    End If
                                End If
                            Catch ex As Exception
                                ' A card failure raised as an exception is logged here but does
                                ' not clear bGrabarArchivo, so the command is still deleted.
                                Funciones.fEscribirExcepcion(ex.Message, "Alta tarjeta FPClock: Alta tarjeta (" & lTarjeta & ")", sProceso)
                            End Try

                        End If
' Reached after every command, both normally and via GoTo for invalid parameters; it decides from
' bGrabarArchivo whether the queue row is removed.
dFinComandos:
                        sProceso = "borrado de comando procesado"
                        'Borro el comando
                        If bGrabarArchivo = True Then
                            ' Deleting by id_lote, id_reloj and orden removes only the row just
                            ' processed.
                            oCmdFichadas.CommandText = "delete from lote_agente where id_lote = " & lIdLote & " and id_reloj = ? and orden = ?"
                            oCmdFichadas.Parameters.Clear()
                            oCmdFichadas.Parameters.AddWithValue("@idReloj", oRegistrador.IDRegistrador)
                            ' The orden value comes from the row still open in oRdrComandos; the
                            ' delete runs on the main connection while that reader stays open on
                            ' the external one.
                            oCmdFichadas.Parameters.AddWithValue("@orden", oRdrComandos("orden"))
                            oCmdFichadas.ExecuteNonQuery()
                            swLog.WriteLine(" >>>>>> Comando borrado id_lote = " & lIdLote)
                        Else
                            swLog.WriteLine(" >>>>>> No se borra el comando.")
                        End If

                        iContadorComandos = iContadorComandos + 1
                        If iContadorComandos > oComunicacionCFG.CantidadComandos Then
                            ' Leaving early keeps the remaining queued commands for the next run.
                            Exit While
                        End If
                    End While
                    ' Closing the reader before the connection ends this clock's use of the
                    ' external database; the next clock opens it again for its download.
                    oRdrComandos.Close()
                    oCNXCC.Close()
                Else
                    ' Connection-failure path: none of the download, delete, sync or command steps
                    ' run for this clock.
                    frmPrincipal.regFPClock.GetLastError(iError)
                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Conectando", "Error en la conexion. Error: " & iError, 1)
                    fGrabarLogAgente(oCNX, "Conectando: Error en la conexion. Error: " & iError, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    swLog.WriteLine(" >>> Error en la conexion. Error: " & iError)
                    ' The failure counter lives on the shared configuration object, so it
                    ' accumulates across clocks and across calls until an alert email resets it.
                    oComunicacionCFG.contadorErroresComunicacion += 1

                    ' One alert file per hour, appended to, with one line per failed connection
                    ' and any email outcome.
                    swAlertaTecnico = New StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\AlertaTecnico-" & Format(Now, "yyyyMMdd-HH") & ".log", True)
                    swAlertaTecnico.WriteLine(Now() & " - Reg: " & oRegistrador.Descripcion & ", IP: " & oRegistrador.IP & ", puerto: " & oRegistrador.TCP & ", modelo: " & fTextoModelo(oRegistrador.Modelo) & ", Contador fallas: " & oComunicacionCFG.contadorErroresComunicacion)
                    ' The email is sent only once the counter passes cantidadErroresComunicacion
                    ' and mail is enabled. Example: with a limit of 3, the fourth failure triggers
                    ' it.
                    If oComunicacionCFG.contadorErroresComunicacion > oComunicacionCFG.cantidadErroresComunicacion And oComunicacionCFG.enviaMail = "S" Then
                        Try
                            Dim mensaje As New System.Net.Mail.MailMessage
                            mensaje.From = New System.Net.Mail.MailAddress(oComunicacionCFG.smtp_remitente)
                            mensaje.To.Add(oComunicacionCFG.smtp_destinatario)
                            mensaje.Subject = "AlteVel: Alerta Tecnico de Comunicacion con registrador " & oRegistrador.Descripcion
                            mensaje.Body = "Agente = " & oSistemaCFG.Estacion & vbCrLf & "Fecha y hora = " & Now & vbCrLf & _
                                "Registrador = " & oRegistrador.Descripcion & vbCrLf & "IP = " & oRegistrador.IP & _
                                vbCrLf & "Puerto = " & oRegistrador.TCP & vbCrLf & "Modelo = " & fTextoModelo(oRegistrador.Modelo) & vbCrLf & vbCrLf & _
                                "Ha fallado " & oComunicacionCFG.contadorErroresComunicacion & " veces la comunicacion con este reloj." & vbCrLf & _
                                "Revise los daots del reloj, revise la red, problemas fisicos y/o programas filtros." & vbCrLf & _
                                "(cables, hubs, switchs, firewall, antivirus, apertura y derivacion de puertos, etc.)"

                            Dim mClient As New System.Net.Mail.SmtpClient
                            mClient.Host = oComunicacionCFG.smtpServer
                            mClient.Port = oComunicacionCFG.smtpPuerto
                            If oComunicacionCFG.smtp_SSL = "S" Then
                                mClient.EnableSsl = True
                            Else
                                mClient.EnableSsl = False
                            End If
                            mClient.Credentials = New System.Net.NetworkCredential(oComunicacionCFG.smtpUsuario, oComunicacionCFG.smtpClave)
                            ' The counter is reset before Send, so a failed send also starts a new
                            ' count; the Catch below only logs the error.
                            oComunicacionCFG.contadorErroresComunicacion = 0
                            mClient.Send(mensaje)
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "AT comunicacion", "Se ha enviado alerta tecnico de comunicacion via mail a " & oComunicacionCFG.smtp_destinatario, 2)
                            fGrabarLogAgente(oCNX, "AT comunicacion: Se ha enviado alerta tecnico de comunicacion via mail a " & oComunicacionCFG.smtp_destinatario, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            swLog.WriteLine(" >>> Se ha generado un Alerta Tecnico de comunicacion y fue enviado  por email a:" & oComunicacionCFG.smtp_destinatario)
                            swAlertaTecnico.WriteLine(Now() & " -  >>> Se envio aviso por mail a: " & oComunicacionCFG.smtp_destinatario)
                        Catch exEnvio As Exception
                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "AT comunicacion", "Se genero alerta de comunicacion pero no se puedo enviar por email. Error envio: " & exEnvio.Message, 2)
                            fGrabarLogAgente(oCNX, "AT comunicacion: Se genero alerta de comunicacion pero no se puedo enviar por email. Error envio: " & exEnvio.Message, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            swLog.WriteLine(" >>> Se ha generado un Alerta Tecnico de comunicacion pero NO fue enviado  por email. Error de envio: " & exEnvio.Message)
                            swAlertaTecnico.WriteLine(Now() & " - >>> Intento de envio de mail fallido. Error: " & exEnvio.Message)
                            ' On a send failure the server, port, account, SSL flag and recipient
                            ' are written to the alert file, but the password is not.
                            swAlertaTecnico.WriteLine(Now() & " - >>> Datos de correo:  Srv: " & oComunicacionCFG.smtpServer & ", puerto: " & oComunicacionCFG.smtpPuerto & ", cuenta: " & oComunicacionCFG.smtpUsuario & ", seg SSL: :" & oComunicacionCFG.smtp_SSL & ", destino: " & oComunicacionCFG.smtp_destinatario)
                        End Try
                    End If
                    swSalida.Close()
                    swAlertaTecnico.Close()
                End If
                ' The port is closed after every clock, connected or not, so the next clock starts
                ' from a clean device session.
                frmPrincipal.regFPClock.CloseCommPort()
            End While
            If bSensorHuella = False Then
                ' The "no active clocks" message goes to the screen and the agent log only when
                ' registradoresActivos is False; the run log always gets its line.
                If oComunicacionCFG.registradoresActivos = False Then
                    frmPrincipal.pAgregarItmMonitoreo(Now, " - --", " - --", "No hay registradores activos", 2)
                    fGrabarLogAgente(oCNX, "No hay registradores activos", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                End If
                swLog.WriteLine(" >>> No hay registradores Cronos FP activos")
            End If
            oRdrFichadas.Close()
        Catch ex As Exception
            ' sProceso names the last step reached and iErrorCmd holds the last device error read
            ' by a command, which narrows down where the failure happened.
            swLog.WriteLine(" Excepcion en rutina pLeerReloj FP_CLOCK. Detalle:  " & ex.Message & ". Estado de la rutina: " & sProceso & ", posible codigo error del reloj: " & iErrorCmd)
            swLog.Close()
            Funciones.fEscribirExcepcion(ex.Message, "pLeerRelojesFPClock", sProceso)
            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "error", ex.Message, 1)
            fGrabarLogAgente(oCNX, "error: " & ex.Message, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
            ' Resources are released in the Catch because the exception can come from almost any
            ' step: the clock reader, both connections, the photo buffer and the output file.
            oCmdRelojes.Cancel()
            oCNX.Close()
            oCNX.ResetState()
            oCNXCC.Close()
            If pstFoto <> IntPtr.Zero Then
                Marshal.FreeHGlobal(pstFoto)
                pstFoto = IntPtr.Zero
            End If
            ' swSalida may be unassigned or already closed at this point, so its Close is wrapped
            ' and errors are ignored.
            Try
                swSalida.Close()
            Catch exe As Exception
            End Try
            ' Returning here skips the closing log lines, since swLog was already closed above.
            Exit Sub
        End Try
        ' Reached only when every clock was handled without an exception.
        swLog.WriteLine(Now() & " - Fin proceso de lectura")
        swLog.Close()
    End Sub


End Module
End Namespace
