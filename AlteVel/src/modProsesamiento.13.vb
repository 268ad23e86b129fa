' Sends pending enrollment commands from the lote_agente table to the active fingerprint and face
' terminals of types 12 and 13 that belong to this station, one terminal at a time. For each
' terminal it copies the settings into oRegistrador, loads that terminal's queued rows, and
' connects through frmPrincipal.regFPClock only when rows exist. Each row either removes a user
' from the terminal or uploads password, privilege, display name, face, fingerprints and card for
' the person found by the enroll id in params. A row is deleted once handled, or kept for a later
' run when an upload step sets baccesoComando to False. Progress goes to an hourly log file, the
' monitor grid and fGrabarLogAgente.
Namespace AlteVel
Partial Module modProsesamiento

    Public Sub pProcesarComandosFP_clock(ByVal idEstacion As Long)

        Dim miCmd As New OleDb.OleDbCommand, miCmd2 As New OleDb.OleDbCommand, miCmd3 As New OleDb.OleDbCommand
        Dim miRegistroFichada As New cFichada, miCNX As New OleDb.OleDbConnection, rs, rs2 As OleDb.OleDbDataReader
        Dim streamResultadoGris As System.IO.StreamWriter
        Dim iMaquina, iPuerto, iClave, iEnrr_no, iEnrr_no2, i As Integer
        Dim bResultado As Boolean
        Dim strEstado As String
        Dim oRegistrador As New cRegistrador
        Dim iRegistro As Integer, iPos As Integer
        Dim bAcceso As Boolean = False
        Dim sArchivo2 As String
        Dim iPosComando As Integer, iResult As Integer
        Dim iPin As Integer
        Dim iPrivilegio As Integer

        ' Shared 356-slot Integer buffer for template data, reused for every fingerprint, person
        ' and terminal; it is also handed to the slot 10 and slot 11 SetEnrollData calls, which
        ' the log messages describe as the password/privilege and card uploads.
        Dim glngEnrollPData2(0 To 355) As Integer
        Dim abVerifyData As Object
        Dim sExceptionms As String

        Dim lCard As Long
        Dim idRegistrador As Long

        strEstado = "Comienzo"
        ' Opened in append mode with a name built from the current date and hour, so every run
        ' within the same hour writes to the same comandos file; the Finally block closes it on
        ' every path.
        streamResultadoGris = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\comandos-" & Format(Now, "yyyyMMdd-HH") & ".log", True)

        Try

            ' The terminal query and the delete both run on the module connection oCNX; it is
            ' opened here only if closed and is closed again in Finally, so each call reopens it.
            miCmd3.Connection = oCNX
            miCmd.Connection = oCNX

            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            ' Selects only terminals that are not retired, are active, and belong to this station.
            ' es_enrolador desc puts enrolling terminals first, and id_reloj then gives a stable
            ' order.
            miCmd.CommandText = "select id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, 
                                  descripcion, velocidad, touch, activo, filtro, puerto_serie, 
                                  ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, 
                                  archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, 
                                  mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, 
                                  estado_default, clave_comunicacion, id_tipo_acceso_reloj, borrar_al_descargar,
                                  tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia
                                FROM reloj 
                                WHERE id_tipo_reloj in (12,13) and fecha_baja is null and activo = 'S' and id_agente = " & oComunicacionCFG.Estacion & " ORDER BY es_enrolador desc, id_reloj asc"

            rs = miCmd.ExecuteReader()

            While rs.Read()

                strEstado = "Ciclo de relojes"

                ' Pumps pending window messages so the monitor labels and grid keep updating
                ' during the long loop.
                My.Application.DoEvents()

                ' Copies the terminal row into oRegistrador; a null puerto_serie falls back to
                ' COM1 and a null or non-"S" actualizar_hora gives False, while the other columns
                ' are read without null checks.
                oRegistrador.Archivo = rs.Item("archivo_reg")
                If rs.Item("borrar_al_descargar") = "S" Then
                    oRegistrador.Borrar = True
                Else
                    oRegistrador.Borrar = False
                End If
                oRegistrador.Descripcion = rs("descripcion")
                oRegistrador.Clave = rs("clave_comunicacion")
                oRegistrador.IDRegistrador = rs("id_reloj")
                oRegistrador.IP = Trim(rs("ip_tcp"))
                oRegistrador.Modelo = rs("id_tipo_reloj")
                oRegistrador.Numero = rs("id_fabrica")
                If Not IsDBNull(rs.Item("puerto_serie")) Then
                    oRegistrador.serie = rs("puerto_serie")
                Else
                    oRegistrador.serie = "COM1"
                End If
                oRegistrador.TCP = rs("puerto_tcp")
                oRegistrador.TipoComunicacion = rs("id_tipo_comunicacion")
                oRegistrador.Velocidad = rs("velocidad")
                If Not IsDBNull(rs("actualizar_hora")) Then
                    If rs("actualizar_hora") = "S" Then
                        oRegistrador.ActualizarFechaHora = True
                    Else
                        oRegistrador.ActualizarFechaHora = False
                    End If
                Else
                    oRegistrador.ActualizarFechaHora = False
                End If

                oRegistrador.EsLector = rs("es_lector")

                Dim iTipoReloj As Integer
                Dim iCantidadHuellas As Integer

                ' Per-terminal locals; iRegistro restarts at 1 for each terminal, so the
                ' CantidadComandos limit applies to each terminal separately.
                Dim idLote As Long = 0
                Dim strDatosTmp() As String
                iRegistro = 1
                Dim strAccion As String
                Dim strInfoPersona As String
                Dim strInfoUsuario As String

                Dim abFacelenVL As Object, i3 As Integer

                Dim iCont As Integer

                Dim iClaveReloj As Integer


                strEstado = "procesar comandos reloj"
                ' Loads this terminal's queued commands in batch order, id_lote then orden, so the
                ' commands of one batch reach the device in the order they were queued.
                miCmd2.CommandText = "SELECT * FROM lote_agente WHERE id_reloj = " & oRegistrador.IDRegistrador & " ORDER BY id_lote, orden"
                miCmd2.Connection = oCNX
                rs2 = miCmd2.ExecuteReader()

                ' No logging and no connection attempt happen for a terminal with no queued rows;
                ' bAcceso records that at least one terminal had work, which later decides whether
                ' the end time and closing log lines are written.
                If rs2.HasRows Then
                    streamResultadoGris.WriteLine()
                    streamResultadoGris.WriteLine(Now() & " - Cmienza proceso de comandos FP_Clock. Version agente: " & My.Application.Info.Version.ToString())

                    frmPrincipal.pAgregarItmMonitoreo(Now(), "--", "--", "Comienza proceso de comandos FPVL")

                    fGrabarLogAgente(oCNX, "Conectando: IP " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)  'glog20 mostrar ip de la placa reloj

                    frmPrincipal.lblComEstado.Text = "Procesando comandos ..."
                    frmPrincipal.lblComInfo.Text = "Conectando con: " & oRegistrador.Descripcion
                    frmPrincipal.lblComComienzo.Text = "Comienzo: " & Now()
                    frmPrincipal.lblComComienzo.Visible = True

                    frmPrincipal.lblComComienzo.Refresh()
                    frmPrincipal.lblComEstado.Refresh()
                    frmPrincipal.lblComInfo.Refresh()

                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "IP: " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector)

                    fGrabarLogAgente(oCNX, "Conectando: IP " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)  'glog20 mostrar ip de la placa reloj

                    streamResultadoGris.WriteLine(" >>>> Registrador: " & oRegistrador.Descripcion & ". Es lector: " & oRegistrador.EsLector)

                    bAcceso = True

                    strEstado = "Conexion con registrador"
                    ' iMaquina comes from id_fabrica and is passed both as the machine number and
                    ' as the enroll-machine argument of the regFPClock calls below.
                    iMaquina = oRegistrador.Numero
                    iPuerto = oRegistrador.TCP
                    iClave = oRegistrador.Clave

                    streamResultadoGris.WriteLine(" >>>> ip: " & oRegistrador.IP & ", tcp: " & iPuerto & ", num: " & iMaquina & ", clave: ***")

                    ' OpenCommPort is only tried when SetIPAddress accepts the address, port and
                    ' password; either failure leaves bResultado False and leads to the
                    ' connection-error branch below.
                    If frmPrincipal.regFPClock.SetIPAddress(oRegistrador.IP, iPuerto, iClave) Then
                        bResultado = frmPrincipal.regFPClock.OpenCommPort(iMaquina)
                    Else
                        bResultado = False
                    End If
                End If

                ' bResultado is assigned only inside the HasRows block, and both branches here
                ' also test HasRows, so a terminal without rows enters neither.
                If (rs2.HasRows And bResultado) Then

                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "Conectado con exito !!")
                    fGrabarLogAgente(oCNX, "Conectando: Conectado con exito !!", oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    streamResultadoGris.WriteLine(" >>>> Conectado con exito.")

                    While rs2.Read()

                        ' baccesoComando starts True for each row; only failure paths in the
                        ' upload steps turn it False, and it alone decides whether the row is
                        ' deleted at finComando.
                        idLote = rs2.Item("id_lote")
                        Dim baccesoComando As Boolean = True
                        strEstado = "leyendo parametro"

                        ' The enroll id is the first ;-separated field of params; for example
                        ' "1234;x" gives lCarga 1234 and iPin 1234. Values of Integer.MaxValue or
                        ' above, and null params, are logged and jump to finComando, where
                        ' baccesoComando is still True, so such rows are deleted rather than
                        ' retried. A non-numeric first field makes CLng throw, ending the routine
                        ' through the outer Catch.
                        If Not IsDBNull(rs2.Item("params")) Then
                            Dim lCarga As Long
                            lCarga = CLng(Split(rs2.Item("params"), ";")(0))
                            If lCarga < Integer.MaxValue Then
                                iPin = lCarga
                            Else
                                iPin = -1
                                streamResultadoGris.WriteLine(" >>>> Comando invalido: " & rs2.Item("cmd") & ": " & rs2.Item("params") & " = Error: Id Enroll supera valores posibles. Id Enroll: " & lCarga)
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & rs2.Item("cmd"), "Error: Id Enroll supera valores posibles. Id Enroll: " & lCarga, 2)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & rs2.Item("cmd") & ". Error: Id Enroll supera valores posibles. Id Enroll: " & lCarga, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                GoTo finComando
                            End If
                        Else
                            iPin = -1
                            streamResultadoGris.WriteLine(" >>>> Comando invalido: " & rs2.Item("cmd") & ": " & rs2.Item("params") & " = Error: sin parametros. Id_lote: " & idLote)
                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & rs2.Item("cmd"), "Error sin parametro.", 2)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & rs2.Item("cmd") & ". Error sin parametro.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                            GoTo finComando
                        End If

                        strEstado = "buscando persona"

                        ' Sets the module-level oPersona and attaches its fingerprint templates by
                        ' IDPersona; iPrivilegio starts from the stored PrivilegioReloj and is
                        ' only remapped for alta commands.
                        oPersona = fBuscarPersonaIdEnroll(iPin, oCNX, oSistemaCFG)
                        oPersona.HuellasFPVL = fBuscarHuellasFPVL(oPersona.IDPersona, oCNX)
                        iPrivilegio = oPersona.PrivilegioReloj

                        ' The device stays disabled while a command runs and is re-enabled after
                        ' the command branches; the parameter-error jumps skip both calls, so they
                        ' never leave the device disabled.
                        frmPrincipal.regFPClock.EnableDevice(iMaquina, 0)

                        strEstado = "procesar comandos: baja tarjeta"
                        If rs2.Item("cmd") = "bajaTarjeta" Then

                            strEstado = "baja tarjeta FP_CLOCK"
                            Dim bExiste As Boolean = False

                            ' Probes positions 0 through 11 for this enroll id; one successful
                            ' read is enough to mark the user as present, and only then is the
                            ' delete sent.
                            For iPos = 0 To 11
                                abVerifyData = New Runtime.InteropServices.VariantWrapper(glngEnrollPData2) 'preparo la variable de info de huella
                                If frmPrincipal.regFPClock.GetEnrollData(iMaquina, iPin, iMaquina, iPos, iPrivilegio, abVerifyData, iClaveReloj) Then 'pregunto si existe el registro
                                    bExiste = True
                                End If
                            Next iPos
                            ' A user missing from the terminal is logged as an error but
                            ' baccesoComando stays True, so the row is removed; a failed delete
                            ' keeps the row for another run.
                            If bExiste Then
                                'borrar la huella 12 que elimana todos menos el rostro en caso de que el reloj lo soporte
                                If frmPrincipal.regFPClock.DeleteEnrollData(iMaquina, iPin, iMaquina, 12) Then
                                    streamResultadoGris.WriteLine(" >>>> Procesando comando: " & rs2.Item("cmd") & ": " & iPin & ". OK")

                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & rs2.Item("cmd"), "Baja de persona. idEnroll: " & iPin & " OK")
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & rs2.Item("cmd") & ". Baja de persona. idEnroll: " & iPin & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    frmPrincipal.regFPClock.GetLastError(iResult)
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & rs2.Item("cmd"), "idEnroll: " & iPin & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iResult), 1)
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & rs2.Item("cmd") & ". idEnroll: " & iPin & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iResult), oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                                    streamResultadoGris.WriteLine(" >>>> Procesando comando: " & rs2.Item("cmd") & ": " & iPin & " No se puedo borrar la huella. Error: " & iResult & ", " & fDescripcionErrorCode(iResult))
                                    baccesoComando = False
                                End If
                            Else
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & rs2.Item("cmd"), "idEnroll: " & iPin & ". No se puedo borrar la persona. Error: no existe en el reloj.", 2)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & rs2.Item("cmd") & ". idEnroll: " & iPin & ". No se puedo borrar la persona. Error: no existe en el reloj.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                streamResultadoGris.WriteLine(" >>>> Procesando comando: " & rs2.Item("cmd") & ": " & iPin & " No se puedo borrar la persona. Error: no existe en el reloj ")
                            End If

                        ElseIf rs2.Item("cmd") = "altaTarjetaPerfil" Or rs2.Item("cmd") = "altaTarjeta" Then

                            strEstado = "procesar comando: alta tarjeta"
                            streamResultadoGris.WriteLine(" >>>> Procesando comando: " & rs2.Item("cmd") & " Parametros: " & rs2.Item("params") & "- idEnroll: " & oPersona.IDEnroll & "- Persona (id, nombre): " & oPersona.IDPersona & ", " & oPersona.Apellido & " " & oPersona.Nombre & "- Tarjeta " & oPersona.Tarjeta & ". Display: " & oPersona.NombreCorto & ". Cant. de huellas: " & oPersona.HuellasFPVL.Count)
                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & rs2.Item("cmd"), ". Parametros: " & rs2.Item("params") & " idEnrol: " & oPersona.IDEnroll)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & rs2.Item("cmd") & ". Parametros: " & rs2.Item("params") & " idEnrol: " & oPersona.IDEnroll, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                            'clave y privilegio reeloj
                            strEstado = "alta tarjeta:  claveReloj, privilegioReeloj"
                            ' Maps the stored privilege to the device value: 0 stays 0, 1 becomes
                            ' 2, and 2 or 3 become 1; any other value keeps iPrivilegio as copied
                            ' from PrivilegioReloj. For example PrivilegioReloj 1 is sent as 2.
                            If oPersona.PrivilegioReloj = 0 Then
                                iPrivilegio = 0  'ADMINISTRADOR
                            End If
                            If oPersona.PrivilegioReloj = 1 Then
                                iPrivilegio = 2
                            End If
                            If oPersona.PrivilegioReloj = 3 Or oPersona.PrivilegioReloj = 2 Then
                                iPrivilegio = 1
                            End If
                            iClaveReloj = oPersona.ClaveReloj

                            abVerifyData = New Runtime.InteropServices.VariantWrapper(glngEnrollPData2) 'preparo la variable de info de huella
                            ' Slot 10 call carrying iPrivilegio and the person's ClaveReloj; the
                            ' display name is sent only if it succeeds. Neither failure changes
                            ' baccesoComando, so the row can still be deleted.
                            If frmPrincipal.regFPClock.SetEnrollData(iMaquina, oPersona.IDEnroll, iMaquina, 10, iPrivilegio, abVerifyData, iClaveReloj) Then
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Info Usuario", "clave y privilegio OK")
                                fGrabarLogAgente(oCNX, ">> Info Usuario: clave y privilegio OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                streamResultadoGris.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) OK")

                                'set nombre display
                                abVerifyData = New Runtime.InteropServices.VariantWrapper(oPersona.NombreCorto)
                                If frmPrincipal.regFPClock.SetUserName(0, iMaquina, oPersona.IDEnroll, iMaquina, abVerifyData) Then
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Info Usuario", "Nombre display OK")
                                    fGrabarLogAgente(oCNX, ">> Info Usuario: Nombre display OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    streamResultadoGris.WriteLine(" >>>>>> Subiendo info usuario (nombre display) OK")
                                Else
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Info Usuario", "Nombre display ERROR", 2)
                                    fGrabarLogAgente(oCNX, ">> Info Usuario: Nombre display ERROR", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    streamResultadoGris.WriteLine(" >>>>>> Subiendo info usuario (nombre display) ERROR")
                                End If
                            Else
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Info Usuario", "clave y privilegio: ERROR", 2)
                                fGrabarLogAgente(oCNX, ">> Info Usuario: clave y privilegio: ERROR", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                streamResultadoGris.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) ERROR")
                            End If

                            strEstado = "procesar cmd alta rostro FP_CLOCK"

                            ' Only terminals of type 13 get the face step; type 12 goes straight
                            ' to the fingerprints.
                            If CDbl(oRegistrador.Modelo) = 13 Then 'si es reloj rostro

                                ' One unmanaged buffer of fixed size holds whichever face data is
                                ' sent; the Finally below frees it on every path, including
                                ' exceptions from the copy or the device call.
                                Dim ptrImageData As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(400800)
                                Try

                                sArchivo2 = My.Application.Info.DirectoryPath & "\FOTOS\" & oPersona.IDPersona & ".jpg"

                                ' A photo file named after IDPersona in the FOTOS folder takes
                                ' priority over the stored face template; files over 92160 bytes
                                ' are refused, and in that case the template is not tried either.
                                If System.IO.File.Exists(sArchivo2) Then

                                    If My.Computer.FileSystem.GetFileInfo(sArchivo2).Length <= 92160 Then

                                        Dim bytes() As Byte = IO.File.ReadAllBytes(sArchivo2)

                                        ' The length passed to SetEnrollPhotoCS is the real file
                                        ' length, not the buffer size. Face upload failures are
                                        ' only logged and do not keep the row.
                                        Runtime.InteropServices.Marshal.Copy(bytes, 0, ptrImageData, bytes.Length)
                                        If frmPrincipal.regFPClock.SetEnrollPhotoCS(iMaquina, oPersona.IDEnroll, bytes.Length, ptrImageData) Then
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo rostro", "Imagen OK")
                                            streamResultadoGris.WriteLine(" >>>>>> Subiendo ROSTRO VL por imagen OK")
                                        Else
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo rostro", "magen ERROR", 1)
                                            frmPrincipal.regFPClock.GetLastError(iResult)
                                            streamResultadoGris.WriteLine(" >>>>>> Subiendo ROSTRO VL por imagen ERROR. Posiblemente el reloj no admita esta funcionalidad")
                                        End If
                                    Else
                                        streamResultadoGris.WriteLine(" >>>>>> Subiendo ROSTRO VL por imagen ERROR de tamaña. Imagen permitida hasta 390 kb.")
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo rostro", "Imagen ERROR de tamaño", 1)

                                    End If
                                Else

                                    ' Falls back to the stored template: sFaceTmpVL holds
                                    ' +-separated byte values, iFacelenVL of them are converted
                                    ' with CByte, and empty fields stay 0. A field above 255, or
                                    ' fewer fields than iFacelenVL, throws and ends the routine in
                                    ' the outer Catch.
                                    If oPersona.iFacelenVL > 0 Then 'FPVL
                                        Dim btemFACE2(0 To oPersona.iFacelenVL - 1) As Byte
                                        Dim strDatosTmpIMG() As String = Split(oPersona.sFaceTmpVL, "+")
                                        For i3 = 0 To oPersona.iFacelenVL - 1
                                            If strDatosTmpIMG(i3).Length > 0 Then
                                                btemFACE2(i3) = CByte(strDatosTmpIMG(i3))
                                            End If
                                        Next i3

                                        Runtime.InteropServices.Marshal.Copy(btemFACE2, 0, ptrImageData, btemFACE2.Length)
                                        If frmPrincipal.regFPClock.SetEnrollPhotoCS(iMaquina, oPersona.IDEnroll, btemFACE2.Length, ptrImageData) Then
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo rostro", "Template OK")
                                            streamResultadoGris.WriteLine(" >>>>>> Subiendo ROSTRO VL template OK")
                                        Else
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo rostro", "Template ERROR", 1)
                                            frmPrincipal.regFPClock.GetLastError(iResult)
                                            streamResultadoGris.WriteLine(" >>>>>> Subiendo ROSTRO VL template ERROR. Posiblemente el reloj no admita esta funcionalidad")
                                        End If
                                    Else
                                        ' With no photo file and iFacelenVL 0, the face step only
                                        ' writes this log line.
                                        streamResultadoGris.WriteLine(" >>>>>> Subiendo ROSTRO VL: No hay rostro vl para subir")
                                    End If
                                End If

                                Finally
                                If ptrImageData <> IntPtr.Zero Then
                                    Runtime.InteropServices.Marshal.FreeHGlobal(ptrImageData)
                                    ptrImageData = IntPtr.Zero
                                End If
                                End Try

                            End If

                            strEstado = "procesar cmd alta huellas FP_CLOCK"
                            ' Uploads each stored fingerprint into the slot given by its Dedo,
                            ' counting successes in iCantidadHuellas.
                            iCantidadHuellas = 0
                            For i = 0 To oPersona.HuellasFPVL.Count - 1

                                System.Windows.Forms.Application.DoEvents()

                                ' The template is a +-separated list of integers; each pass
                                ' rewrites all 355 filled fields of the shared buffer, so no data
                                ' from the previous finger carries over.
                                strDatosTmp = Split(oPersona.HuellasFPVL.Item(i).Tmp, "+")
                                ' Only indexes 0 to 354 are filled, and index 355 of the 356-slot
                                ' buffer stays 0. An empty field is written as 0. A template with
                                ' fewer than 355 fields throws.
                                For i3 = 0 To 354
                                    If strDatosTmp(i3).Length > 0 Then
                                        glngEnrollPData2(i3) = CInt(strDatosTmp(i3))
                                    Else
                                        glngEnrollPData2(i3) = 0
                                    End If
                                Next i3

                                abVerifyData = New Runtime.InteropServices.VariantWrapper(glngEnrollPData2) 'preparo la variable de info de huella
                                ' iClaveReloj still holds the person's password here; the card
                                ' step below overwrites it, which is why the card has to be sent
                                ' after the fingerprints.
                                If frmPrincipal.regFPClock.SetEnrollData(iMaquina, oPersona.IDEnroll, iMaquina, oPersona.HuellasFPVL.Item(i).Dedo, iPrivilegio, abVerifyData, iClaveReloj) Then
                                    iCantidadHuellas = iCantidadHuellas + 1
                                    streamResultadoGris.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFPVL.Item(i).Dedo & " OK.")
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFPVL.Item(i).Dedo & " OK")
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: " & " >> Dedo: " & oPersona.HuellasFPVL.Item(i).Dedo & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    frmPrincipal.regFPClock.GetLastError(iResult)
                                    streamResultadoGris.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFPVL.Item(i).Dedo & " ERROR: " & iResult & " " & fDescripcionErrorCode(iResult))
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFPVL.Item(i).Dedo & " Error: " & fDescripcionErrorCode(iResult), 1)
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: >> Dedo: " & oPersona.HuellasFPVL.Item(i).Dedo & " Error: " & fDescripcionErrorCode(iResult), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    iCont = iCont + 1
                                End If
                            Next i

                            ' The row is kept only when the person has fingerprints and none
                            ' reached the device; a person with no stored fingerprints, or with at
                            ' least one accepted, does not block deletion. For example 3
                            ' fingerprints with 1 accepted still lets the row go.
                            If ((oPersona.HuellasFPVL.Count > 0) And (iCantidadHuellas = 0)) Then
                                baccesoComando = False
                            End If

                            strEstado = "alta tarjeta FP_CLOCK tarjeta"
                            Try
                                ' A card number of 0 or less skips the card upload without marking
                                ' failure.
                                If oPersona.Tarjeta > 0 Then
                                    strEstado = "tarjeta > 0"

                                    lCard = oPersona.Tarjeta
                                    ' Card numbers must fit in 32 unsigned bits; values above
                                    ' Integer.MaxValue are moved into the negative Integer range
                                    ' with the same bit pattern. For example 3000000000 becomes
                                    ' 3000000000 - 4294967296 = -1294967296, while 4294967296 or
                                    ' more is rejected and keeps the row.
                                    If lCard < 4294967296 Then
                                        strEstado = "lcard <  4294967296"
                                        If lCard > Integer.MaxValue Then
                                            lCard = lCard - 4294967296
                                        End If

                                        strEstado = " 2147483647 < lcard <  4294967296"
                                        abVerifyData = New Runtime.InteropServices.VariantWrapper(glngEnrollPData2)
                                        strEstado = "glngEnrollPData = lCard"

                                        iClaveReloj = CInt(lCard)

                                        ' Slot 11 call with the card number carried in the
                                        ' password argument.
                                        If frmPrincipal.regFPClock.SetEnrollData(iMaquina, oPersona.IDEnroll, iMaquina, 11, iPrivilegio, abVerifyData, iClaveReloj) Then
                                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo tarjeta", "Tarjeta: " & oPersona.Tarjeta & " OK")
                                            fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: " & "Tarjeta: " & oPersona.Tarjeta & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                            streamResultadoGris.WriteLine(" >>>>>> Subiendo tarjeta " & oPersona.Tarjeta & "  OK")
                                        Else
                                            streamResultadoGris.WriteLine(" >>>>>> Subiendo tarjeta " & oPersona.Tarjeta & "  ERROR")
                                            baccesoComando = False
                                        End If
                                    Else
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo tarjeta", "ERROR: Tarjeta: " & oPersona.Tarjeta & " invalida")
                                        fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: ERROR Tarjeta: " & oPersona.Tarjeta & " invalida", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                        streamResultadoGris.WriteLine(" >>>>>> Subiendo tarjeta ERROR" & oPersona.Tarjeta & " invalida")
                                        baccesoComando = False
                                    End If
                                End If
                            Catch ex As Exception
                                ' An exception in the card step is written with the card number
                                ' and strEstado, and does not change baccesoComando.
                                fEscribirExcepcion(ex.Message, "Alta tarjeta FPClock: Alta tarjeta (" + lCard.ToString() + ")", strEstado)
                            End Try

                        End If

                        ' Re-enables the device after either command branch; an unknown cmd value
                        ' passes straight through to here and, with baccesoComando still True, its
                        ' row is deleted.
                        frmPrincipal.regFPClock.EnableDevice(iMaquina, -1)

finComando:

                        If baccesoComando = True Then
                            ' The delete filters on id_lote, terminal and orden, so only the
                            ' row of the command just processed goes.
                            miCmd3.CommandText = "delete from lote_agente where id_lote = " & idLote & " and id_reloj = ? and orden = ?"
                            ' OleDb binds ? placeholders by position, not by name, so the two
                            ' AddWithValue calls must stay in the same order as id_reloj and orden
                            ' in the text; Clear drops the parameters added for the previous row.
                            miCmd3.Parameters.Clear()
                            miCmd3.Parameters.AddWithValue("@idReloj", oRegistrador.IDRegistrador)
                            miCmd3.Parameters.AddWithValue("@orden", rs2.Item("orden"))
                            miCmd3.ExecuteNonQuery()
                            streamResultadoGris.WriteLine(" >>>>>> Comando borrado id_lote = " & idLote)
                        Else
                            streamResultadoGris.WriteLine(" >>>>>> No se borra el comando.")
                        End If

                        ' Counts every handled row, including invalid and kept ones; with
                        ' CantidadComandos 5, at most five rows are processed per terminal per run
                        ' and the rest wait for the next call.
                        iRegistro = iRegistro + 1
                        If iRegistro > oComunicacionCFG.CantidadComandos Then
                            Exit While
                        End If
                    End While

                    If bAcceso Then
                        frmPrincipal.lblFin.Text = "Fin: " & Now()
                        frmPrincipal.lblFin.Visible = True
                        frmPrincipal.lblFin.Refresh()
                    End If
                    ' Closes the port after the last command; the end-of-terminal block below
                    ' closes it again inside a Try that ignores errors.
                    frmPrincipal.regFPClock.CloseCommPort()

                ElseIf rs2.HasRows Then
                    ' Rows exist but the connection failed: the device's last error code is
                    ' logged, the communication error counter goes up, and all rows stay queued.
                    frmPrincipal.regFPClock.GetLastError(iEnrr_no)
                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "Error en la conexion. Error: " & iEnrr_no, 1)
                    fGrabarLogAgente(oCNX, "Conectando: Error en la conexion. Error: " & iEnrr_no, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                    streamResultadoGris.WriteLine(" >>> Error en la conexion. Error: " & iEnrr_no)
                    oComunicacionCFG.contadorErroresComunicacion += 1
                End If

                ' Closes the command reader before the next terminal's query reuses miCmd2 on the
                ' same connection; errors here are ignored so the terminal loop goes on.
                Try
                    rs2.Close()
                    frmPrincipal.regFPClock.CloseCommPort()
                Catch ex As Exception

                End Try
            End While

            rs.Close()

        Catch ex As Exception
            ' Any exception not caught further in stops processing of all remaining terminals for
            ' this run; the message, strEstado and the last iResult read are logged, and strEstado
            ' shows which step the routine reached.
            streamResultadoGris.WriteLine(" Excepcion en rutina pProcesarComandosFP_Clock. Detalle:  " & ex.Message & ". Estado de la rutina: " & strEstado & ", posible codigo error del reloj: " & iResult)
            fEscribirExcepcion(ex.Message, "pProcesarComandosFP_Clock", strEstado)
            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "error", ex.Message, 1)
            fGrabarLogAgente(oCNX, "Error: " & ex.Message, oComunicacionCFG.Estacion, oRegistrador.Descripcion)
            Try
                ' The device may still be disabled from EnableDevice(iMaquina, 0), so it is
                ' re-enabled and the port closed, ignoring any further error.
                frmPrincipal.regFPClock.EnableDevice(iMaquina, -1)
                frmPrincipal.regFPClock.CloseCommPort()
            Catch
            End Try

        Finally
            ' Runs on success and on failure: closes the shared connection and the log file, and
            ' writes the end line only if some terminal had queued rows.
            miCmd.Cancel()
            oCNX.Close()
            oCNX.ResetState()

            If bAcceso Then
                streamResultadoGris.WriteLine(Now() & " - Fin proceso de comandos FP_Clock")
                frmPrincipal.pAgregarItmMonitoreo(Now(), "--", "--", "Fin proceso de comando FPVL")
            End If
            streamResultadoGris.Close()
        End Try
    End Sub

End Module
End Namespace
