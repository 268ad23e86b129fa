' Drains the per-clock command queue in table lote_agente and applies each command to fingerprint
' and face clocks through the zkemkeeper SDK. pProcesarComandos reads the active clocks of types 7
' and 8 for the configured station, loads each one into a cRegistrador, and connects only when
' that clock has queued rows. Each row's first parameter is an enroll id that selects a person;
' bajaTarjeta removes that user from the device, and altaTarjeta or altaTarjetaPerfil uploads user
' data, fingerprint templates, face and card. A handled row is deleted from the queue unless the
' upload marks it to be kept, and at most oComunicacionCFG.CantidadComandos rows are read per
' clock in one run. Progress goes to an hourly log file, the monitoring list on frmPrincipal and
' fGrabarLogAgente, and the shared connection oCNX is closed and reset in Finally.
Imports System.Data.OleDb
Imports zkemkeeper

Namespace AlteVel
Partial Module modProsesamiento

    ''' <summary>
    ''' All work runs inside one Try. An exception that no inner block catches stops processing for
    ''' every clock still unread in this run. Finally then closes oCNX and the log file. The results
    ''' are only side effects: device changes, rows deleted from lote_agente, and log and monitor
    ''' entries.
    ''' </summary>
    Sub pProcesarComandos(ByVal idEstacion As Long)
        Dim oCmd As New OleDbCommand
        Dim oComando As New OleDbCommand
        Dim oConexion As New OleDbCommand
        Dim oFichas As New cFichada
        Dim cnxBase As New OleDbConnection
        Dim oLector As OleDbDataReader
        Dim oLector1 As OleDbDataReader
        Dim txtSql As String
        Dim swLog As System.IO.StreamWriter
        Dim Resultado1 As Boolean
        Dim Resultado As Integer
        Dim Status As Integer
        Dim oRS As Object
        Dim oRSComando As Object
        Dim dataControl As Object
        Dim oRegistrador As New cRegistrador
        Dim lRecord As Integer
        Dim sw As Boolean
        Dim oComand1 As String
        Dim ErrCode As Integer
        Dim oHuellas As New cHuella
        Dim errorConexion As Integer
        Dim CreditCardNumber As Long
        Dim StartTime As Date
        Dim Cantidad As Integer
        ' A single SDK instance is reused for every clock. Each clock is connected on it in turn
        ' and disconnected before the next clock is read.
        Dim zkFingerprint As New zkemkeeper.CZKEM
        Dim Length As Integer
        Dim ValProceso As Boolean
        Dim idEnroll As Integer
        Dim Password As String
        Dim Name As String
        Dim nombrePassword As String
        Dim idLote As Long
        Dim privilege As Integer
        Dim uid As Integer
        Dim idEnrollPassw As Long
        Dim cantidadFacesBW As Integer
        Dim statusOperacion As Boolean
        Dim enabled As Boolean
        Dim pass1, pass2 As String
        Dim cantidadHuellas As Integer
        Dim cantidadOperaciones As Integer
        Dim cantidadBajas As Integer
        ' Becomes True once any clock has queued commands. It gates the "Fin" label and the
        ' closing log and monitor lines, so a run with nothing to do leaves no trace there.
        Dim hayRelojes As Boolean = False
        Dim iRetorno As UInt32
        Dim oNumeroEnrolador As Integer
        Dim sfingerTMP As String

        ' Name and Password are passed to the SDK user-info calls, which fill them. Password is
        ' also reassigned from each person before a command is dispatched.
        Password = ""
        Name = ""

        ' Holds the name of the current stage. The outer Catch writes it to the log and to
        ' fEscribirExcepcion, so a failure can be traced to a step.
        Dim pasoProceso As String = "Comienzo"
        ' The log is opened in append mode and named by date and hour. Every run within the same
        ' clock hour adds to one file, and a run at 14:35 writes to the file ending in "-14.log".
        swLog = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & "comandos-" & Format(Now(), "yyyyMMdd-HH") & ".log", True)

        Try


            ' Both commands share the module-level connection oCNX. It is opened only when closed,
            ' so a connection the caller left open is reused as is.
            oComando.Connection = oCNX
            oCmd.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            ' Selects only active, undeleted clocks of types 7 and 8 that belong to this station.
            ' Enroller clocks (es_enrolador descending) come first, then clocks in id order.
            oCmd.CommandText = "select id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, " & _
                                    "      descripcion, velocidad, touch, activo, filtro, puerto_serie, " & _
                                    "      ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, " & _
                                    "      archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, " & _
                                    "      mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, " & _
                                    "      estado_default, clave_comunicacion, id_tipo_acceso_reloj, borrar_al_descargar," &
                                    "      tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia" & _
                                    "    FROM reloj " & _
                                    "    WHERE id_tipo_reloj in (7,8) and fecha_baja is null and activo = 'S' and id_agente = " & _
                                    oComunicacionCFG.Estacion & " ORDER BY es_enrolador desc, id_reloj asc"

            oLector = oCmd.ExecuteReader

            While oLector.Read
                pasoProceso = "Ciclo de relojes"
                ' Pumps pending window messages so the form stays responsive while each clock is
                ' handled on this thread.
                My.Application.DoEvents()
                oRegistrador.Archivo = oLector.Item("archivo_reg")
                ' Only the exact value "S" turns the flag on. Any other value leaves it False.
                If oLector.Item("borrar_al_descargar") = "S" Then
                    oRegistrador.Borrar = True
                Else
                    oRegistrador.Borrar = False
                End If
                oRegistrador.Descripcion = oLector.Item("descripcion")
                oRegistrador.Clave = oLector.Item("clave_comunicacion")
                oRegistrador.IDRegistrador = oLector.Item("id_reloj")
                oRegistrador.IP = Trim(oLector.Item("ip_tcp"))
                oRegistrador.Modelo = oLector.Item("id_tipo_reloj")
                oRegistrador.Numero = (oLector.Item("id_fabrica")) 'numero para SDK Huella
                ' A clock with no serial port stored falls back to "COM1". That name is later
                ' turned into a port number for serial connections.
                If Not IsDBNull(oLector.Item("puerto_serie")) Then
                    oRegistrador.serie = oLector.Item("puerto_serie")
                Else
                    oRegistrador.serie = "COM1"
                End If

                oRegistrador.TCP = oLector.Item("puerto_tcp")
                oRegistrador.TipoComunicacion = oLector.Item("id_tipo_comunicacion")
                oRegistrador.Velocidad = oLector.Item("velocidad")

                ' A NULL actualizar_hora is treated the same as any value other than "S": the
                ' clock time is not flagged for update.
                If Not IsDBNull(oLector.Item("actualizar_hora")) Then
                    If oLector.Item("actualizar_hora") = "S" Then
                        oRegistrador.ActualizarFechaHora = True
                    Else
                        oRegistrador.ActualizarFechaHora = False
                    End If
                Else
                    oRegistrador.ActualizarFechaHora = False
                End If

                oRegistrador.EsLector = oLector.Item("es_lector")

                ' These locals are declared with initializers inside the loop, so they reset for
                ' each clock. ordenComando counts the rows read, and limiteComandos records
                ' whether the per-run cap stopped the loop.
                Dim idLoteActual As Long = 0
                Dim ordenComando As Integer = 1
                Dim limiteComandos As Boolean = False

                pasoProceso = "procesar comandos reloj"

                ' The clock's queue is read in batch order and then position order, so commands
                ' are applied in the order they were queued. The row's orden value is later used
                ' to delete exactly that row.
                oConexion.CommandText = "SELECT * FROM lote_agente WHERE id_reloj = " & oRegistrador.IDRegistrador & " ORDER BY id_lote, orden"
                oConexion.Connection = oCNX
                oLector1 = oConexion.ExecuteReader

                ' The device is contacted only when there is queued work. Clocks with an empty
                ' queue are skipped without any connection attempt.
                If oLector1.HasRows Then
                    swLog.WriteLine()
                    swLog.WriteLine(Now() & " - Cmienza proceso de comandos ZK. " &
                                    "Version agente: " & My.Application.Info.Version.ToString)
                    frmPrincipal.pAgregarItmMonitoreo(Now(), "--", "--", "Comienza proceso de comandos ZK", 0)

                    fGrabarLogAgente(oCNX, "Conectando: IP " & oRegistrador.IP & ". " &
                                     "EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    frmPrincipal.lblComEstado.Text = "Procesando comandos ..."
                    frmPrincipal.lblComInfo.Text = "Conectando con: " & oRegistrador.Descripcion
                    frmPrincipal.lblComComienzo.Text = "Comienzo: " & Now()
                    frmPrincipal.lblComComienzo.Visible = True
                    frmPrincipal.lblComComienzo.Refresh()
                    frmPrincipal.lblComEstado.Refresh()
                    frmPrincipal.lblComInfo.Refresh()

                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "IP: " & oRegistrador.IP & ". " &
                                                     "EsLector: " & oRegistrador.EsLector, 0)
                    fGrabarLogAgente(oCNX, "Conectando: IP " & oRegistrador.IP & ". " &
                                     "EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    swLog.WriteLine(" >>>> Registrador: " & oRegistrador.Descripcion & ". " &
                                    "Es lector: " & oRegistrador.EsLector)

                    hayRelojes = True

                    'Conexion con el reloj
                    Resultado = fNumeroPuerto(oRegistrador.serie)
                    ' The machine number comes from id_fabrica. It is the device number passed to
                    ' every SDK call for this clock.
                    oNumeroEnrolador = oRegistrador.Numero
                    Status = oRegistrador.Velocidad
                    Dim tcp = oRegistrador.TCP
                    ' CInt on clave_comunicacion throws when the stored key is not numeric. That
                    ' sends control to the outer Catch and ends the run.
                    Dim claveComunicacion As Integer = CInt(oRegistrador.Clave)

                    ' The communication key is masked in the log line, while IP, TCP port and
                    ' machine number are written in clear.
                    swLog.WriteLine(" >>>> ip: " & oRegistrador.IP &
                                    ", tcp: " & oRegistrador.TCP &
                                    ", num: " & oRegistrador.Numero &
                                    ", clave: ****")

                    pasoProceso = "Clave comunicacion"
                    ' The communication password must be set on the SDK before connecting. If that
                    ' fails, the queue reader is closed and Continue While moves to the next
                    ' clock, leaving its rows queued for a later run.
                    If Not zkFingerprint.SetCommPassword(claveComunicacion) Then
                        swLog.WriteLine(" >>> No se pudo varificar  la clave de comunicacion.")
                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Error", " No se pudo verificar la clave de comunicacion", 1)
                        fGrabarLogAgente(oCNX, "No se puedo verificar la clave de comunicacion", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                        oLector1.Close()
                        Continue While

                    Else

                        pasoProceso = "Conexion con registrador"
                        ' TipoComunicacion chooses the transport: 1 is serial, using the port
                        ' number from fNumeroPuerto and the baud rate held in Status; 2 is TCP/IP
                        ' with the stored address and port; any other value is USB.
                        If CInt(oRegistrador.TipoComunicacion) = 1 Then

                            Resultado1 = zkFingerprint.Connect_Com(Resultado, oNumeroEnrolador, Status)

                        ElseIf CInt(oRegistrador.TipoComunicacion) = 2 Then
                            Resultado1 = zkFingerprint.Connect_Net(Trim(oRegistrador.IP), tcp)

                        Else
                            Resultado1 = zkFingerprint.Connect_USB(oNumeroEnrolador)

                        End If
                    End If
                End If

                ' Commands are processed only when the clock had queued rows and the connect call
                ' returned True. Queued rows with a failed connection fall to the ElseIf branch
                ' below.
                If oLector1.HasRows And Resultado1 Then
                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "Conectado con exito !!", 0)
                    fGrabarLogAgente(oCNX, "Conectando: Conectado con exito !!", oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    swLog.WriteLine(" >>>> Conectado con exito.")
                    While oLector1.Read

                        ' Kept outside the row-specific checks because the delete statement below
                        ' needs the batch id even for invalid rows.
                        idLoteActual = oLector1.Item("id_lote")
                        ' Starts as True, so a row is deleted after handling unless some step sets
                        ' it to False. Invalid-parameter rows and bajaTarjeta rows therefore
                        ' always leave the queue.
                        Dim leerComando As Boolean = True
                        Dim idEnrollLong As Long
                        Dim parametroValido As Boolean = True

                        pasoProceso = "leyendo parametro"

                        ' params is split on ";" and only the first field is used. For "1234;x"
                        ' this gives 1234, which is below Integer.MaxValue and becomes idEnroll.
                        ' For "3000000000" the id is rejected with -1. A non-numeric first field
                        ' makes CLng throw, which reaches the outer Catch.
                        If Not IsDBNull(oLector1.Item("params")) Then
                            idEnrollLong = CLng(Split(oLector1.Item("params"), ";")(0))
                            If idEnrollLong < Integer.MaxValue Then
                                idEnroll = CInt(idEnrollLong)
                            Else
                                idEnroll = -1
                                swLog.WriteLine(" >>>> Comando invalido: " & oLector1.Item("cmd") & ": " & oLector1.Item("params") &
                                                " = Error: Id Enroll supera valores posibles. Id Enroll: " & idEnrollLong)
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                  "Cmd: " & oLector1.Item("cmd"),
                                                                  "Error: Id Enroll supera valores posibles. Id Enroll: " & idEnrollLong, 2)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & oLector1.Item("cmd") & ". " & "Error: Id Enroll supera valores posibles. Id Enroll: " & idEnrollLong,
                                                 oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                parametroValido = False
                            End If
                        Else
                            idEnroll = -1
                            swLog.WriteLine(" >>>> Comando invalido: " & oLector1.Item("cmd") & ": " & oLector1.Item("params") & " = Error: sin parametros. " &
                                            "Id_lote: " & idLoteActual)
                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                              "Cmd: " & oLector1.Item("cmd"),
                                                              "Error sin parametro.", 2)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & oLector1.Item("cmd") & ". Error sin parametro.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            parametroValido = False

                        End If

                        ' Rows that failed parsing skip the person lookup and dispatch entirely
                        ' and go straight to the delete decision.
                        If parametroValido Then
                            pasoProceso = "buscando persona"
                            ' Loads the person for this enroll id and then that person's stored
                            ' fingerprint templates. Both the removal and the upload branches read
                            ' from oPersona.
                            oPersona = fBuscarPersonaIdEnroll(idEnroll, oCNX, oSistemaCFG)
                            oPersona.Huellas = fBuscarHuellas(oPersona.IDPersona, oCNX)

                            ' Sets the defaults for the privilege and Password variables. The SDK
                            ' calls that read back user info may overwrite them.
                            privilege = oPersona.PrivilegioReloj
                            Password = oPersona.ClaveReloj

                            If oLector1.Item("cmd") = "bajaTarjeta" Then

                                ' Removal is chosen by the stored clock model: mBW uses the plain
                                ' SDK call, and every other model uses the SSR variant after first
                                ' checking the user exists on the device.
                                If oRegistrador.Modelo = mBW Then
                                    pasoProceso = "baja tarjeta BW"
                                    ' Backup number 12 is passed to both delete calls. RefreshData
                                    ' runs only after a successful delete, so the device reloads
                                    ' its user data just then.
                                    If zkFingerprint.DeleteEnrollData(oNumeroEnrolador, idEnroll, oNumeroEnrolador, 12) Then
                                        zkFingerprint.RefreshData(oNumeroEnrolador)
                                        swLog.WriteLine(" >>>> Procesando comando: " & oLector1.Item("cmd") & ": " & idEnroll & " =  OK")
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                          "Cmd: " & oLector1.Item("cmd"),
                                                                          "Baja persona. idEnroll: " & idEnroll & " OK", 0)
                                        fGrabarLogAgente(oCNX, "Cmd: " & oLector1.Item("cmd") & ", " &
                                                         "Baja persona. idEnroll: " & idEnroll & " OK",
                                                         oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                        leerComando = True

                                    Else
                                        ' GetLastError fills ErrCode, which fDescripcionErrorCode
                                        ' turns into text. ErrCode keeps this value and also
                                        ' appears in the outer Catch message if a later exception
                                        ' occurs.
                                        zkFingerprint.GetLastError(ErrCode)
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                          "Cmd: " & oLector1.Item("cmd"),
                                                                          "idEnroll: " & idEnroll & ". " &
                                                                          "No se puedo borrar a la persona. Error: " & fDescripcionErrorCode(ErrCode), 1)
                                        swLog.WriteLine(" >>>> Procesando comando: " & oLector1.Item("cmd") & ": " & idEnroll &
                                                        " No se puedo borrar a la persona. Error: " & ErrCode & ", " & fDescripcionErrorCode(ErrCode))
                                        fGrabarLogAgente(oCNX, "Cmd: " & oLector1.Item("cmd") & ", idEnroll: " & idEnroll & ". " &
                                                         "No se puedo borrar a la persona. Error: " & fDescripcionErrorCode(ErrCode),
                                                         oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                    End If
                                Else
                                    pasoProceso = "baja tarjeta TFT"
                                    ' The user is looked up by oPersona.IDEnroll before the delete
                                    ' by idEnroll. If the user is absent, the row is still treated
                                    ' as done and deleted from the queue.
                                    If zkFingerprint.SSR_GetUserInfo(oNumeroEnrolador, oPersona.IDEnroll.ToString, Name, Password, privilege, enabled) Then
                                        If zkFingerprint.SSR_DeleteEnrollData(oNumeroEnrolador, idEnroll, 12) Then
                                            zkFingerprint.RefreshData(oNumeroEnrolador)
                                            swLog.WriteLine(" >>>> Procesando comando: " & oLector1.Item("cmd") & ": " & idEnroll & ". OK")
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                              "Cmd: " & oLector1.Item("cmd"),
                                                                              "Baja de persona. idEnroll: " & idEnroll & " OK", 0)
                                            fGrabarLogAgente(oCNX, "Cmd: " & oLector1.Item("cmd") & ", " & "Baja de persona. idEnroll: " & idEnroll & " OK",
                                                             oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                            leerComando = True

                                        Else
                                            zkFingerprint.GetLastError(ErrCode)
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                              "Cmd: " & oLector1.Item("cmd"),
                                                                              "idEnroll: " & idEnroll & ". " &
                                                                              "No se puedo borrar la persona. Error: " & fDescripcionErrorCode(ErrCode), 1)
                                            fGrabarLogAgente(oCNX, "Cmd: " & oLector1.Item("cmd") & ". " &
                                                             "No se puedo borrar la persona. Error: " & fDescripcionErrorCode(ErrCode),
                                                             oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                            swLog.WriteLine(" >>>> Procesando comando: " & oLector1.Item("cmd") & ": " & idEnroll &
                                                            " No se puedo borrar la huella. Error: " & ErrCode & ", " & fDescripcionErrorCode(ErrCode))
                                        End If

                                    Else
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                          "Cmd: " & oLector1.Item("cmd"),
                                                                          "idEnroll: " & idEnroll & ". " &
                                                                          "No se puedo borrar la persona. Error: no existe en el reloj.", 1)
                                        swLog.WriteLine(" >>>> Procesando comando: " & oLector1.Item("cmd") & ": " & idEnroll &
                                                        " No se puedo borrar la persona. Error: no existe en el reloj ")
                                        fGrabarLogAgente(oCNX, "Cmd: " & oLector1.Item("cmd") & ", " &
                                                         "idEnroll: " & idEnroll & ". " &
                                                         "No se puedo borrar la persona. Error: no existe en el reloj.",
                                                         oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                        leerComando = True
                                    End If

                                End If
                            ElseIf oLector1.Item("cmd") = "altaTarjeta" Or oLector1.Item("cmd") = "altaTarjetaPerfil" Then
                                swLog.WriteLine(" >>>> Procesando comando: " & oLector1.Item("cmd") & " Parametros: " & oLector1.Item("params") &
                                                "- Persona: idEnroll: " & oPersona.IDEnroll & " -id: " & oPersona.IDPersona & ", " & oPersona.Apellido & " " & oPersona.Nombre &
                                                ". Display: " & oPersona.NombreCorto & ". Cant. de huellas: " & oPersona.Huellas.Count)

                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                  "Cmd: " & oLector1.Item("cmd"),
                                                                  ". Parametros: " & oLector1.Item("params") & " idEnrol: " & oPersona.IDEnroll, 0)
                                fGrabarLogAgente(oCNX, "Cmd: " & oLector1.Item("cmd") & ". Parametros: " & oLector1.Item("params") & " idEnrol: " & oPersona.IDEnroll,
                                                 oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)

                                If zkFingerprint.IsTFTMachine(oNumeroEnrolador) = False Then

                                    pasoProceso = "alta tarjeta BW"
                                    ' Writes the user record with the person's short name, clock
                                    ' password and privilege, with the user enabled. A failure
                                    ' here is logged, but the fingerprint and card steps still
                                    ' run.
                                    If zkFingerprint.SetUserInfo(oNumeroEnrolador, oPersona.IDEnroll, oPersona.NombreCorto, oPersona.ClaveReloj, oPersona.PrivilegioReloj, True) = True Then
                                        swLog.WriteLine(" >>>>>> Info usuario OK")
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, " >> Datos de Usuario", "OK", 0)
                                        fGrabarLogAgente(oCNX, " >> Datos de Usuario: OK", oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                    Else
                                        zkFingerprint.GetLastError(ErrCode)
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Datos de Usuario", fDescripcionErrorCode(ErrCode), 1)
                                        fGrabarLogAgente(oCNX, " >> Datos de Usuario: ERROR", oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                        swLog.WriteLine(" >>>>>> Info usuario ERROR. " & fDescripcionErrorCode(ErrCode))
                                    End If

                                    ' cantidadFacesBW counts successful template uploads in this
                                    ' branch. The count is reset here and not read afterwards in
                                    ' the non-TFT branch.
                                    cantidadFacesBW = 0

                                    pasoProceso = "huellas  BW"
                                    For huella = 0 To oPersona.Huellas.Count - 1
                                        Application.DoEvents()
                                        sfingerTMP = oPersona.Huellas(huella).Tmp
                                        ' Templates of length 0 or 1 are skipped without an error
                                        ' message. Each remaining template is written to the
                                        ' finger index stored as Dedo, with flag 1.
                                        If sfingerTMP.Length > 1 Then
                                            If zkFingerprint.SetUserTmpExStr(oNumeroEnrolador, oPersona.IDEnroll.ToString, oPersona.Huellas(huella).Dedo, 1, sfingerTMP) = True Then
                                                cantidadFacesBW += 1
                                                swLog.WriteLine(" >>>>>> B&W Subiendo huella: " & oPersona.Huellas(huella).Dedo & " OK.")
                                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                                  ">> Subiendo huella",
                                                                                  "idEnroll: " & oPersona.IDEnroll & ". Dedo: " & oPersona.Huellas(huella).Dedo & " OK", 0)
                                                fGrabarLogAgente(oCNX, ">> Subiendo huella - idEnroll: " & oPersona.IDEnroll & ". " &
                                                                 "Dedo: " & oPersona.Huellas(huella).Dedo & " OK",
                                                                 oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                                leerComando = True


                                            Else
                                                ' cantidadBajas is incremented on each failed
                                                ' upload. In this branch a failure never clears
                                                ' leerComando, so the queue row is still deleted.
                                                cantidadBajas += 1
                                                zkFingerprint.GetLastError(ErrCode)
                                                swLog.WriteLine(" >>>>>> B&W Subiendo huella: " & oPersona.Huellas(huella).Dedo & " ERROR: " & ErrCode & " " & fDescripcionErrorCode(ErrCode))
                                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella",
                                                                                  "idEnroll: " & oPersona.IDEnroll & ". " &
                                                                                  "Dedo: " & oPersona.Huellas(huella).Dedo & " Error: " & fDescripcionErrorCode(ErrCode), 1)
                                                fGrabarLogAgente(oCNX, ">> Subiendo huella - idEnroll: " & oPersona.IDEnroll & ". " &
                                                                 "Dedo: " & oPersona.Huellas(huella).Dedo & ". Error: " & fDescripcionErrorCode(ErrCode),
                                                                  oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)

                                            End If

                                        End If
                                    Next

                                    pasoProceso = "tarjeta  BW"
                                    ' A card is uploaded only when the person has a positive card
                                    ' number. The number is staged in CardNumber(0) whether or not
                                    ' the user lookup succeeds, and the following SetUserInfo call
                                    ' writes it.
                                    If oPersona.Tarjeta > 0 Then
                                        If zkFingerprint.GetUserInfo(oNumeroEnrolador, oPersona.IDEnroll, Name, Password, oPersona.PrivilegioReloj, True) Then
                                            CreditCardNumber = oPersona.Tarjeta
                                            zkFingerprint.CardNumber(0) = CreditCardNumber

                                        Else
                                            swLog.WriteLine(" >>>>>> Subiendo tarjeta ERROR (obteniendo Info usuario)")
                                            CreditCardNumber = oPersona.Tarjeta
                                            zkFingerprint.CardNumber(0) = CreditCardNumber

                                        End If


                                        ' This uses Password, which the GetUserInfo call may have
                                        ' refilled from the device. Otherwise it still holds the
                                        ' person's stored clock password.
                                        If zkFingerprint.SetUserInfo(oNumeroEnrolador, oPersona.IDEnroll, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) = True Then
                                            swLog.WriteLine(" >>>>>> Subiendo tarjeta " & CreditCardNumber & " OK")
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                              ">> Subiendo tarjeta", "idEnroll: " & oPersona.IDEnroll & ". Tarjeta: " & CreditCardNumber & " OK", 0)
                                            fGrabarLogAgente(oCNX, ">> Subiendo tarjeta - idEnroll: " & oPersona.IDEnroll & ". Tarjeta: " & CreditCardNumber & " OK",
                                                             oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)

                                        Else
                                            zkFingerprint.GetLastError(ErrCode)
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                              ">> Subiendo tarjeta ",
                                                                              CreditCardNumber & " ERROR " & fDescripcionErrorCode(ErrCode), 1)
                                            fGrabarLogAgente(oCNX, ">> Subiendo tarjeta " & CreditCardNumber & " ERROR " & fDescripcionErrorCode(ErrCode),
                                                             oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                            swLog.WriteLine(" >>>>>> Subiendo tarjeta. " & CreditCardNumber & " ERROR " & fDescripcionErrorCode(ErrCode))
                                        End If

                                    End If

                                Else
                                    pasoProceso = "alta tarjeta TFT usuario"
                                    ' On TFT devices the user record is written first only when
                                    ' the person has at least one template or a face template. A
                                    ' person with neither gets no user record from this block.
                                    If (oPersona.Huellas.Count > 0 Or oPersona.sFaceTmp.Length > 0) Then

                                        ' Up to two attempts are made. The first success exits the
                                        ' loop. A second failure sets leerComando to False so the
                                        ' row stays queued, unless a later template upload sets it
                                        ' back to True.
                                        For intento As Short = 1 To 2
                                            If zkFingerprint.SSR_SetUserInfo(oNumeroEnrolador, oPersona.IDEnroll.ToString, oPersona.NombreCorto, oPersona.ClaveReloj, _
                                                                             oPersona.PrivilegioReloj, True) Then
                                                swLog.WriteLine(" >>>>>> Info usuario OK")
                                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Datos de Usuario", " OK", 0)
                                                fGrabarLogAgente(oCNX, ">> Datos de Usuario:  OK", oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                                Exit For
                                            Else
                                                If intento = 2 Then
                                                    zkFingerprint.GetLastError(ErrCode)
                                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                                      ">> Datos de Usuario", "Error: " & fDescripcionErrorCode(ErrCode), 1)
                                                    swLog.WriteLine(" >>>>>> Info usuario ERROR. " & fDescripcionErrorCode(ErrCode))
                                                    fGrabarLogAgente(oCNX, ">> Datos de Usuario - Error: " & fDescripcionErrorCode(ErrCode),
                                                                     oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                                    leerComando = False
                                                Else
                                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion,
                                                                                      ">> Datos de Usuario",
                                                                                      "Hubo un error, reintentando ..." & fDescripcionErrorCode(ErrCode), 1)
                                                    swLog.WriteLine(" >>>>>> Info usuario ERROR. Reintentando ... ")

                                                End If
                                            End If
                                        Next

                                    End If

                                    pasoProceso = "alta tarjeta TFT huellas"
                                    ' Here the counter covers both fingerprints and the face
                                    ' upload below. It decides whether the row is kept.
                                    cantidadFacesBW = 0
                                    For huella = 0 To oPersona.Huellas.Count - 1
                                        Application.DoEvents()

                                        If oPersona.Huellas(huella).Tmp.Length > 1 Then
                                            sfingerTMP = oPersona.Huellas(huella).Tmp
                                            ' Before each template the user record is rewritten.
                                            ' If that write fails, the template is not sent and
                                            ' the failure counts like an upload error.
                                            If zkFingerprint.SSR_SetUserInfo(oNumeroEnrolador, oPersona.IDEnroll.ToString, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) Then
                                                If zkFingerprint.SetUserTmpExStr(oNumeroEnrolador, oPersona.IDEnroll.ToString, oPersona.Huellas(huella).Dedo, 1, sfingerTMP) = True Then
                                                    cantidadFacesBW += 1
                                                    swLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.Huellas(huella).Dedo & " OK.")
                                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.Huellas(huella).Dedo & " OK", 0)
                                                    fGrabarLogAgente(oCNX, ">> Subiendo huella - Dedo: " & oPersona.Huellas(huella).Dedo & " OK",
                                                                     oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                                    leerComando = True

                                                Else
                                                    cantidadBajas += 1
                                                    zkFingerprint.GetLastError(ErrCode)
                                                    swLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.Huellas(huella).Dedo & " ERROR: " & ErrCode & " " & fDescripcionErrorCode(ErrCode))
                                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.Huellas(huella).Dedo &
                                                                                      " Error: " & fDescripcionErrorCode(ErrCode), 1)
                                                    fGrabarLogAgente(oCNX, ">> Subiendo huella - Dedo: " & oPersona.Huellas(huella).Dedo & " Error: " & fDescripcionErrorCode(ErrCode),
                                                                     oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)

                                                End If
                                            Else
                                                cantidadBajas += 1
                                                zkFingerprint.GetLastError(ErrCode)
                                                swLog.WriteLine(" >>>>>> Subiendo huella: " & oPersona.Huellas(huella).Dedo & " ERROR: " & ErrCode & " " & fDescripcionErrorCode(ErrCode))
                                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella",
                                                                                  "Dedo: " & oPersona.Huellas(huella).Dedo & " Error: " & fDescripcionErrorCode(ErrCode), 1)
                                                fGrabarLogAgente(oCNX, ">> Subiendo huella - Dedo: " & oPersona.Huellas(huella).Dedo & " Error: " & fDescripcionErrorCode(ErrCode),
                                                                 oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)

                                            End If

                                        End If

                                    Next

                                    pasoProceso = "alta tarjeta TFT caras"
                                    ' Fixed face index passed to SetUserFaceStr together with the
                                    ' person's face template and its length.
                                    Dim fingerId = 50
                                    If zkFingerprint.IsTFTMachine(oNumeroEnrolador) Then
                                        ' Exceptions from the face upload are caught here and only
                                        ' logged. A device without face support does not abort the
                                        ' command, and the card step still runs.
                                        Try
                                            If zkFingerprint.SetUserFaceStr(oNumeroEnrolador, oPersona.IDEnroll.ToString, fingerId, oPersona.sFaceTmp, oPersona.iFacelen) Then
                                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, ">> Rostro", "idEnroll: " & oPersona.IDEnroll & " OK", 0)
                                                fGrabarLogAgente(oCNX, ">> Rostro idEnroll: " & oPersona.IDEnroll & " OK", oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                                swLog.WriteLine(" >>>>>> Subiendo ROSTRO OK")
                                                leerComando = True
                                                cantidadFacesBW += 1
                                            End If
                                        Catch ex As Exception
                                            swLog.WriteLine(" >>> Subiendo ROSTRO ERROR. Posiblemente el reloj no admita esta funcionalidad")
                                        End Try

                                    End If

                                    ' If the person has templates but nothing was stored (no
                                    ' finger and no face), the row is kept for a retry. For
                                    ' example, 2 templates that both fail and no face give 0, so
                                    ' the row is kept; a successful face alone gives 1, so it is
                                    ' deleted.
                                    If oPersona.Huellas.Count > 0 And cantidadFacesBW = 0 Then
                                        leerComando = False
                                    End If

                                    If oPersona.Tarjeta > 0 Then

                                        pasoProceso = "alta tarjeta TFT tarjeta"

                                        ' The user lookup only refreshes Name, Password and
                                        ' privilege and logs the outcome. The card write below
                                        ' proceeds either way.
                                        If zkFingerprint.SSR_GetUserInfo(oNumeroEnrolador, oPersona.IDEnroll.ToString, Name, Password, privilege, enabled) Then
                                            swLog.WriteLine(" >>>>>> Seteando tarjeta - Info usuario OK")
                                        Else
                                            swLog.WriteLine(" >>>>>> Seteando tarjeta - info usuario ERROR")
                                        End If

                                        CreditCardNumber = oPersona.Tarjeta
                                        ' The card number is staged as a string, and the following
                                        ' SSR_SetUserInfo commits it. A failed commit is written
                                        ' only to the log file, not to the monitor or the agent
                                        ' log.
                                        If zkFingerprint.SetStrCardNumber(CStr(CreditCardNumber)) Then
                                            If zkFingerprint.SSR_SetUserInfo(oNumeroEnrolador, oPersona.IDEnroll.ToString, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) Then
                                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo tarjeta", "Tarjeta: " & CreditCardNumber & " OK", 0)
                                                fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: " & CreditCardNumber & " OK", oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                                swLog.WriteLine(" >>>>>> Subiendo tarjeta " & CreditCardNumber & " OK")
                                            Else
                                                swLog.WriteLine(" >>>>>> Subiendo tarjeta " & CreditCardNumber & "  ERROR set userinfo")
                                            End If
                                        Else
                                            zkFingerprint.GetLastError(ErrCode)
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo tarjeta ",
                                                                              CreditCardNumber & " ERROR " & fDescripcionErrorCode(ErrCode), 1)
                                            fGrabarLogAgente(oCNX, ">> Subiendo tarjeta " & CreditCardNumber & " ERROR " & fDescripcionErrorCode(ErrCode),
                                                             oComunicacionCFG.Estacion, oRegistrador.IDRegistrador)
                                            swLog.WriteLine(" >>>>>> Subiendo tarjeta. " & CreditCardNumber & " ERROR " & fDescripcionErrorCode(ErrCode))
                                        End If
                                        ' Runs after any card attempt on TFT devices, so the
                                        ' device reloads user data whether the card write
                                        ' succeeded or not.
                                        zkFingerprint.RefreshData(oNumeroEnrolador)
                                    End If

                                End If

                            End If
                        End If

                        ' Only rows marked as handled are deleted. Rows left with leerComando
                        ' False stay in lote_agente and are read again on the next run.
                        If leerComando Then
                            ' The delete filters on id_lote, id_reloj and orden, so only the row
                            ' just handled is removed.
                            oComando.CommandText = "delete from lote_agente where id_lote = " & idLoteActual & " and id_reloj = ? and orden = ?"
                            ' OleDb binds parameters by position, so the two AddWithValue calls
                            ' must stay in the same order as the "?" markers. Clearing first drops
                            ' the values left from the previous row.
                            oComando.Parameters.Clear()
                            oComando.Parameters.AddWithValue("@idReloj", oRegistrador.IDRegistrador)
                            oComando.Parameters.AddWithValue("@orden", oLector1.Item("orden"))
                            oComando.ExecuteNonQuery()
                            swLog.WriteLine(" >>>>>> Comando borrado id_lote = " & idLoteActual)
                        Else
                            swLog.WriteLine(" >>>>>> No se borra el comando.")
                        End If

                        ' Counts every row read, whether or not it was deleted.
                        ordenComando += 1

                        ' Stops after CantidadComandos rows for this clock. With a cap of 3, the
                        ' third row raises the count to 4, which exceeds 3, so the loop exits and
                        ' the remaining rows wait for the next run.
                        If ordenComando > oComunicacionCFG.CantidadComandos Then
                            limiteComandos = True
                            Exit While
                        End If
                    End While

                    ' The "Fin" label is updated only when this clock's queue was read to its end,
                    ' not when the cap stopped the loop.
                    If hayRelojes And Not limiteComandos Then
                        frmPrincipal.lblFin.Text = "Fin: " & Now()
                        frmPrincipal.lblFin.Visible = True
                        frmPrincipal.lblFin.Refresh()
                    End If

                    zkFingerprint.Disconnect()

                ElseIf oLector1.HasRows Then

                    ' The connect attempt failed while commands were waiting. The SDK error code
                    ' is logged and the station's communication error counter goes up; the rows
                    ' stay queued.
                    zkFingerprint.GetLastError(errorConexion)
                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "Error en la conexion. Error: " & errorConexion, 1)
                    fGrabarLogAgente(oCNX, "Conectando: Error en la conexion. Error: " & errorConexion,
                                     oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    swLog.WriteLine(" >>> Error en la conexion. Error: " & errorConexion)
                    oComunicacionCFG.contadorErroresComunicacion += 1
                End If


                ' Closes the queue reader and disconnects for every clock that reached this point.
                ' Errors are ignored so that a device that is already disconnected does not stop
                ' the loop.
                Try
                    oLector1.Close()
                    zkFingerprint.Disconnect()

                Catch ex As Exception

                End Try

            End While

            ' Reached only when all clocks were handled without an exception escaping. After an
            ' error, the reader is released when Finally closes the connection.
            oLector.Close()

        Catch ex As Exception
            ' Disconnects the device before logging so a failed run does not leave the SDK session
            ' open. Errors from Disconnect are ignored.
            Try
                zkFingerprint.Disconnect()
            Catch exDesc As Exception

            End Try
            ' Logs the exception with the stage name and the last SDK error code fetched, which
            ' may come from an earlier command if no SDK error followed.
            swLog.WriteLine(" Excepcion en rutina pProcesarComandos. Detalle:  " & ex.Message &
                            ". Estado de la rutina: " & pasoProceso & ", posible codigo error del reloj: " & ErrCode)
            fEscribirExcepcion(ex.Message, "pProcesarComandos", pasoProceso)
            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "error", ex.Message, 1)
            fGrabarLogAgente(oCNX, "Error: " & ex.Message, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
        Finally
            ' Cleanup runs on both success and failure: the command is cancelled, and the shared
            ' connection is closed and its state reset for the next caller.
            oCmd.Cancel()
            oCNX.Close()
            oCNX.ResetState()
            ' The closing log and monitor lines are written only when at least one clock had
            ' queued commands. The log file is closed in every case.
            If hayRelojes Then
                swLog.WriteLine(Now() & " - Fin proceso de comandos ZK")
                frmPrincipal.pAgregarItmMonitoreo(Now(), "--", "--", "Fin proceso de comando ZK", 0)
            End If
            swLog.Close()
        End Try

    End Sub


End Module
End Namespace
