' Reads the active clocks of type 11 that belong to this agent station. For each clock with rows
' waiting in lote_agente, it connects through the shared regSBXPC component, runs up to
' CantidadComandos commands and deletes each command that finished. Commands either remove an
' enrollment (bajaTarjeta) or push a person's user info, face, fingerprints and card (altaTarjeta,
' altaTarjetaPerfil). The person and templates come from fBuscarPersonaIdEnroll and
' fBuscarHuellasFC. One pinned Integer buffer is shared by every SetEnrollData1 call and is
' overwritten in place before each upload. Progress goes to an hourly text log, the monitor grid
' and fGrabarLogAgente, and estadoComando records the current step so the outer Catch can report
' where a failure happened.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Namespace AlteVel
Partial Module modProsesamiento

    Public Sub pProcesarComandosSBXPC(ByVal idEstacion As Long)
        Dim cmdSBXPC, cmdSBXPC2, cmdLote As New OleDbCommand
        Dim ofichadaC As New cFichada
        Dim cnxFC As New OleDbConnection
        Dim lrdrSBXPC, drdrSBXPC As OleDbDataReader
        Dim LogSBXPC As IO.StreamWriter
        Dim j, k, valor As Integer
        Dim valorParametro As Long
        Dim oRegistrador As New cRegistrador
        Dim lote As Long
        Dim ii As Integer

        Dim conxFC As Boolean
        Dim puedeBorrar As Boolean = True
        Dim existe As Boolean
        Dim arrHuellaDecod() As String

        Dim dedo As Integer
        Dim indiceHuella As Integer
        Dim sTemp As Integer

        Dim idEnroll As Integer
        Dim clavePersona As String = ""
        Dim tarjeta As Long
        Dim iError As Integer
        Dim iErrorConexion As Integer

        Dim arrHuella(6917) As Integer
        ' arrHuella is pinned for the whole routine so pointerHuella stays valid across every
        ' SetEnrollData1 call. The handle is freed both at the normal end and in the Catch before
        ' Exit Sub.
        Dim gcHandleHuella As GCHandle = GCHandle.Alloc(arrHuella, GCHandleType.Pinned)
        Dim pointerHuella As IntPtr = gcHandleHuella.AddrOfPinnedObject()

        Dim posHuella As Integer

        Dim clavePersonaInt As Integer

        Dim numeroReloj As Integer
        Dim privilegioReloj As Integer

        Dim cantidadTemplate2 As Integer
        Dim cantidadRostros2 As Integer

        Dim RegCargarComandos As Boolean = False

        Dim estadoComando As String
        estadoComando = "Comienzo"


        ' The log opens in append mode, and its name is built from the current date and hour, so
        ' all runs within the same hour share one file; for example, every run between 14:00 and
        ' 14:59 writes to a name ending in -14.log.
        LogSBXPC = New IO.StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\" & "comandos-" & Format(Now, "yyyyMMdd-HH") & ".log", True)

        Try
            cmdSBXPC2.Connection = oCNX
            cmdSBXPC.Connection = oCNX

            ' oCNX is shared module state and may already be open from an earlier call, so it is
            ' opened only when closed.
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If
            ' Only active clocks of type 11 with no fecha_baja are selected for this station.
            ' Ordering by es_enrolador descending, then id_reloj, fixes the order in which clocks
            ' are processed.
            cmdSBXPC.CommandText = "select id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, " & _
                                  "descripcion, velocidad, touch, activo, filtro, puerto_serie, " & _
                                  "ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, " & _
                                  "archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, " & _
                                  "mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, " & _
                                  "estado_default, clave_comunicacion, id_tipo_acceso_reloj, borrar_al_descargar," & _
                                  "tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia" & _
                                  " FROM reloj " & _
                                  "WHERE id_tipo_reloj = 11 and fecha_baja is null and activo = 'S' and id_agente = ?" & _
                                  " ORDER BY es_enrolador desc, id_reloj asc"
            ' OleDb placeholders are positional, so the parameter name is ignored and only the
            ' order of AddWithValue calls against the ? marks matters.
            cmdSBXPC.Parameters.Clear()
            cmdSBXPC.Parameters.AddWithValue("@idAgente", oComunicacionCFG.Estacion)
            lrdrSBXPC = cmdSBXPC.ExecuteReader
            ' One pass per clock. lrdrSBXPC stays open while the nested reader and the delete
            ' commands run on the same oCNX.
            While lrdrSBXPC.Read
                estadoComando = "Ciclo de relojes"
                My.Application.DoEvents()
                ' oRegistrador is one instance reused for every clock, so each field is reassigned
                ' per row. Only puerto_serie and actualizar_hora are checked for null here; a null
                ' serial port falls back to COM1, and a null actualizar_hora means no time update.
                oRegistrador.Archivo = lrdrSBXPC.Item("archivo_reg")

                If lrdrSBXPC("borrar_al_descargar") = "S" Then
                    oRegistrador.Borrar = True
                Else
                    oRegistrador.Borrar = False
                End If
                oRegistrador.Descripcion = lrdrSBXPC.Item("descripcion")
                oRegistrador.Clave = lrdrSBXPC("clave_comunicacion")
                oRegistrador.IDRegistrador = lrdrSBXPC("id_reloj")
                oRegistrador.IP = Trim(lrdrSBXPC("ip_tcp"))
                oRegistrador.Modelo = lrdrSBXPC("id_tipo_reloj")
                oRegistrador.Numero = lrdrSBXPC("id_fabrica")
                If Not IsDBNull(lrdrSBXPC("puerto_serie")) Then
                    oRegistrador.serie = lrdrSBXPC("puerto_serie")
                Else
                    oRegistrador.serie = "COM1"
                End If
                oRegistrador.TCP = lrdrSBXPC("puerto_tcp")
                oRegistrador.TipoComunicacion = lrdrSBXPC("id_tipo_comunicacion")
                oRegistrador.Velocidad = lrdrSBXPC("velocidad")

                If Not IsDBNull(lrdrSBXPC("actualizar_hora")) Then
                    If lrdrSBXPC("actualizar_hora") = "S" Then
                        oRegistrador.ActualizarFechaHora = True
                    Else
                        oRegistrador.ActualizarFechaHora = False
                    End If
                Else
                    oRegistrador.ActualizarFechaHora = False
                End If

                oRegistrador.EsLector = lrdrSBXPC("es_lector")

                ' lote and the command counter ii restart for each clock, so the CantidadComandos
                ' limit applies per clock, not per run.
                lote = 0
                ii = 1

                estadoComando = "procesar comandos reloj"

                ' Commands run grouped by batch and, inside a batch, by orden, which is also part
                ' of the key used to delete each one later.
                cmdLote.CommandText = "SELECT * FROM lote_agente WHERE id_reloj = ? ORDER BY id_lote, orden"
                cmdLote.Parameters.Clear()
                cmdLote.Parameters.AddWithValue("@idReloj", oRegistrador.IDRegistrador)
                cmdLote.Connection = oCNX
                drdrSBXPC = cmdLote.ExecuteReader
                ' A clock with no pending commands is never contacted. The labels, the log lines
                ' and the connection attempt below only happen when at least one row exists.
                If drdrSBXPC.HasRows Then

                    LogSBXPC.WriteLine()
                    LogSBXPC.WriteLine(Now & " - Cmienza proceso de comandos SBXPC. Version agente: " & My.Application.Info.Version.ToString())

                    frmPrincipal.pAgregarItmMonitoreo(Now(), "--", "--", "Comienza proceso de comandos FC", 0)

                    fGrabarLogAgente(oCNX, "Conectando: IP " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    frmPrincipal.lblComEstado.Text = "Procesando comandos ..."
                    frmPrincipal.lblComInfo.Text = "Conectando con: " & oRegistrador.Descripcion
                    frmPrincipal.lblComComienzo.Text = "Comienzo: " & Now()
                    frmPrincipal.lblComComienzo.Visible = True
                    frmPrincipal.lblComComienzo.Refresh()
                    frmPrincipal.lblComEstado.Refresh()
                    frmPrincipal.lblComInfo.Refresh()
                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "IP: " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, 0)
                    fGrabarLogAgente(oCNX, "Conectando: IP " & oRegistrador.IP & ". EsLector: " & oRegistrador.EsLector, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    LogSBXPC.WriteLine(" >>>> Registrador: " & oRegistrador.Descripcion & ". Es lector: " & oRegistrador.EsLector)
                    ' RegCargarComandos is never reset, so once any clock had commands the
                    ' end-of-run log at the bottom is written.
                    RegCargarComandos = True

                    LogSBXPC.WriteLine(" >>>> ip: " & oRegistrador.IP & ", tcp: " & oRegistrador.TCP & ", num: " & oRegistrador.Numero & ", clave: " & oRegistrador.Clave)

                    ' k is the device number passed as the first argument of every regSBXPC call
                    ' below. j and valor are only used by the serial connection.
                    j = fNumeroPuerto(oRegistrador.serie)
                    k = oRegistrador.Numero
                    valor = oRegistrador.Velocidad
                    numeroReloj = oRegistrador.TCP
                    clavePersonaInt = oRegistrador.Clave

                    estadoComando = "Conexion con registrador"

                    frmPrincipal.regSBXPC.DotNET()
                    ' conxFC is reset before each attempt. A TipoComunicacion other than 1 or 2
                    ' leaves it False, which leads to the connection-error branch. CInt on the
                    ' stored key throws into the outer Catch if the key is not numeric.
                    conxFC = False
                    If oRegistrador.TipoComunicacion = 1 Then
                        conxFC = frmPrincipal.regSBXPC.ConnectSerial(k, j, valor)
                    ElseIf oRegistrador.TipoComunicacion = 2 Then
                        conxFC = frmPrincipal.regSBXPC.ConnectTcpip(k, Trim(oRegistrador.IP), oRegistrador.TCP, CInt(oRegistrador.Clave))
                    End If
                End If

                ' Commands are read only after a successful connection. When the connection fails,
                ' the rows stay in lote_agente for a later run.
                If drdrSBXPC.HasRows And conxFC Then

                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "Conectado con exito !!", 0)
                    fGrabarLogAgente(oCNX, "Conectando: Conectado con exito !!", oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    LogSBXPC.WriteLine(" >>>> Conectado con exito.")

                    While drdrSBXPC.Read
                        ' lote and puedeBorrar are taken fresh from each row, so the delete below
                        ' targets only this row and an earlier failure cannot keep this command
                        ' queued.
                        lote = drdrSBXPC.Item("id_lote")
                        puedeBorrar = True

                        estadoComando = "leyendo parametro"

                        If Not IsDBNull(drdrSBXPC.Item("params")) Then
                            ' Only the first ;-separated field is used as the enroll id; for
                            ' example, params "123;abc" gives 123. A non-numeric first field makes
                            ' CLng throw into the outer Catch, which ends the run for all
                            ' remaining clocks.
                            valorParametro = CLng(Split(drdrSBXPC.Item("params"), ";")(0))
                            ' The bound is exclusive, so 2147483647 itself is rejected along with
                            ' anything larger. Rejected and parameterless commands jump to
                            ' siguiente with puedeBorrar still True, so they are deleted from the
                            ' queue rather than retried.
                            If valorParametro < 2147483647 Then
                                idEnroll = CInt(valorParametro)
                            Else
                                idEnroll = -1
                                LogSBXPC.WriteLine(" >>>> Comando invalido: " & drdrSBXPC.Item("cmd") & ": " & drdrSBXPC.Item("params") & " = Error: Id Enroll supera valores posibles. Id Enroll: " & valorParametro)
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & drdrSBXPC.Item("cmd"), "Error: Id Enroll supera valores posibles. Id Enroll: " & valorParametro, 2)

                                fGrabarLogAgente(oCNX, " >> Cmd: " & drdrSBXPC.Item("cmd") & ". Error: Id Enroll supera valores posibles. Id Enroll: " & valorParametro, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                                GoTo siguiente
                            End If
                        Else
                            idEnroll = -1
                            LogSBXPC.WriteLine(" >>>> Comando invalido: " & drdrSBXPC.Item("cmd") & ": " & drdrSBXPC.Item("params") & " = Error: sin parametros. Id_lote: " & lote)
                            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & drdrSBXPC.Item("cmd"), "Error sin parametro.", 2)

                            fGrabarLogAgente(oCNX, " >> Cmd: " & drdrSBXPC.Item("cmd") & ". Error sin parametro.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                            GoTo siguiente
                        End If

                        estadoComando = "buscando persona"

                        ' The person and the fingerprint templates are loaded for every command
                        ' that has a valid id, including bajaTarjeta and command names that
                        ' neither branch matches. The privilege and key read here are the values
                        ' bajaTarjeta passes to GetEnrollData1.
                        oPersona = fBuscarPersonaIdEnroll(idEnroll, oCNX, oSistemaCFG)
                        oPersona.HuellasFC = fBuscarHuellasFC(oPersona.IDPersona, oCNX)

                        privilegioReloj = oPersona.PrivilegioReloj
                        clavePersona = oPersona.ClaveReloj

                        If drdrSBXPC.Item("cmd") = "bajaTarjeta" Then

                            estadoComando = "baja tarjeta SBXPC"
                            existe = False

                            dedo = 0
                            ' Probes backup numbers 0 through 17, eighteen calls in all, and
                            ' counts the enrollment as present if any one call succeeds. The loop
                            ' does not stop at the first hit.
                            Do
                                If frmPrincipal.regSBXPC.GetEnrollData1(k, idEnroll, dedo, privilegioReloj, sTemp, clavePersona) Then
                                    existe = True
                                End If
                                dedo = dedo + 1
                            Loop Until dedo > 17

                            ' If the id is not on the clock, the command still counts as done and
                            ' is deleted. Only a failed DeleteEnrollData keeps it queued.
                            If existe Then
                                estadoComando = "baja tarjeta SBXPC existe"
                                If frmPrincipal.regSBXPC.DeleteEnrollData(k, idEnroll, k, 12) Then
                                    LogSBXPC.WriteLine(" >>>> Procesando comando: " & drdrSBXPC.Item("cmd") & ": " & idEnroll & ". OK")
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Cmd: " & drdrSBXPC.Item("cmd"), "Baja de persona. idEnroll: " & idEnroll & " OK", 0)
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & drdrSBXPC.Item("cmd") & ". Baja de persona. idEnroll: " & idEnroll & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    frmPrincipal.regSBXPC.GetLastError(iError)
                                    frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & drdrSBXPC.Item("cmd"), "idEnroll: " & idEnroll & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iError), 1)
                                    fGrabarLogAgente(oCNX, " >> Cmd: " & drdrSBXPC.Item("cmd") & ". idEnroll: " & idEnroll & ". No se puedo borrar la huella. Error: " & fDescripcionErrorCode(iError), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    LogSBXPC.WriteLine(" >>>> Procesando comando: " & drdrSBXPC.Item("cmd") & ": " & idEnroll & " No se puedo borrar la huella. Error: " & iError & ", " & fDescripcionErrorCode(iError))
                                    puedeBorrar = False
                                End If
                            Else
                                frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & drdrSBXPC.Item("cmd"), "idEnroll: " & idEnroll & ". No se puedo borrar la persona. Error: no existe en el reloj.", 2)
                                fGrabarLogAgente(oCNX, " >> Cmd: " & drdrSBXPC.Item("cmd") & ". idEnroll: " & idEnroll & ". No se puedo borrar la persona. Error: no existe en el reloj.", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                LogSBXPC.WriteLine(" >>>> Procesando comando: " & drdrSBXPC.Item("cmd") & ": " & idEnroll & " No se puedo borrar la persona. Error: no existe en el reloj ")
                            End If

                        ElseIf drdrSBXPC.Item("cmd") = "altaTarjetaPerfil" Or drdrSBXPC.Item("cmd") = "altaTarjeta" Then
                            estadoComando = "alta tarjeta SBXP claveReloj, privilegioReeloj"
                            LogSBXPC.WriteLine(" >>>> Procesando comando: " & drdrSBXPC.Item("cmd") & " Parametros: " & drdrSBXPC.Item("params") & "- Persona: idEnroll: " & oPersona.IDEnroll & "- PErsona (id, nombre): " & oPersona.IDPersona & ", " & oPersona.Apellido & " " & oPersona.Nombre & ". Display: " & oPersona.NombreCorto & ". Tarj: " & oPersona.Tarjeta & ". Cant. de huellas: " & oPersona.HuellasFC.Count)

                            frmPrincipal.pAgregarItmMonitoreo(Now, oRegistrador.Descripcion, "Cmd: " & drdrSBXPC.Item("cmd"), ". Parametros: " & drdrSBXPC.Item("params") & " idEnrol: " & oPersona.IDEnroll, 0)
                            fGrabarLogAgente(oCNX, " >> Cmd: " & drdrSBXPC.Item("cmd") & ". Parametros: " & drdrSBXPC.Item("params") & " idEnrol: " & oPersona.IDEnroll, oComunicacionCFG.Estacion, oRegistrador.Descripcion)


                            ' The stored privilege is remapped for the clock: 0 stays 0, 1 becomes
                            ' 2, and 2 or 3 become 1. Any other value keeps the unmapped value
                            ' already read from oPersona.PrivilegioReloj.
                            If oPersona.PrivilegioReloj = 0 Then
                                privilegioReloj = 0
                            End If

                            If oPersona.PrivilegioReloj = 1 Then
                                privilegioReloj = 2
                            End If

                            If oPersona.PrivilegioReloj = 2 Or oPersona.PrivilegioReloj = 3 Then
                                privilegioReloj = 1
                            End If

                            ' clavePersonaInt is reloaded from the person's key because an earlier
                            ' card upload may have left a card number in it. The call with 10 is
                            ' the one logged as user info, and its failure is logged but does not
                            ' keep the command queued.
                            clavePersonaInt = oPersona.ClaveReloj
                            If frmPrincipal.regSBXPC.SetEnrollData1(k, oPersona.IDEnroll, 10, privilegioReloj, pointerHuella, clavePersonaInt) Then
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Info Usuario", "idEnroll: " & oPersona.IDEnroll & " OK", 0)
                                fGrabarLogAgente(oCNX, ">> Info Usuario: idEnroll: " & oPersona.IDEnroll & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                                LogSBXPC.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) OK")
                            Else
                                frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Info Usuario", "idEnroll: " & oPersona.IDEnroll & " ERROR", 2)
                                fGrabarLogAgente(oCNX, ">> Info Usuario: idEnroll: " & oPersona.IDEnroll & " ERROR", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                LogSBXPC.WriteLine(" >>>>>> Subiendo info usuario (clave, privilegio) ERROR")

                            End If


                            estadoComando = "alta tarjeta SBXPC cara"

                            ' The face is sent only when the stored length is exactly 6917. The
                            ' template must then split on + into at least 6917 parts, and each
                            ' non-empty part must convert to Integer, or the conversion throws
                            ' into the outer Catch. Empty parts become 0.
                            If oPersona.iFacelenFC = 6917 Then
                                arrHuellaDecod = Split(oPersona.sFaceTmpFC, "+")
                                For posHuella = 0 To 6916
                                    If Not arrHuellaDecod(posHuella).Length = 0 Then
                                        arrHuella(posHuella) = arrHuellaDecod(posHuella)
                                    Else
                                        arrHuella(posHuella) = 0
                                    End If
                                Next

                                estadoComando = "alta tarjeta SBXPC cara por subiral reloj"

                                LogSBXPC.WriteLine("inum " & k & ", idEnr " & oPersona.IDEnroll & ", priv " & oPersona.PrivilegioReloj & ", iLen " & oPersona.iFacelenFC)
                                ' The call with 17 is the one logged as the face. Its failure is
                                ' written only to the text log and never blocks deletion of the
                                ' command.
                                If frmPrincipal.regSBXPC.SetEnrollData1(k, oPersona.IDEnroll, 17, privilegioReloj, pointerHuella, clavePersonaInt) Then
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Rostro", "idEnroll: " & oPersona.IDEnroll & " OK", 0)
                                    fGrabarLogAgente(oCNX, ">> Rostro: idEnroll: " & oPersona.IDEnroll & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    LogSBXPC.WriteLine(" >>>>>> Subiendo ROSTRO OK")
                                Else
                                    LogSBXPC.WriteLine(" >>> Subiendo ROSTRO: No tiene rostro o el reloj no admita esta funcionalidad")
                                End If
                            Else
                                LogSBXPC.WriteLine(" >>>>>> Subiendo ROSTRO: No tiene rostro FC")
                            End If

                            estadoComando = "alta tarjeta SBXPC huellas"

                            ' Counts successful fingerprint uploads for this command only, so the
                            ' check after the loop can tell whether every template failed.
                            cantidadTemplate2 = 0
                            For indiceHuella = 0 To oPersona.HuellasFC.Count - 1

                                ' Each template upload is a blocking call, so pending window
                                ' messages are pumped between templates.
                                System.Windows.Forms.Application.DoEvents()

                                arrHuellaDecod = Split(oPersona.HuellasFC(indiceHuella).Tmp, "+")
                                ' Only the first 354 slots are rewritten, and an empty field writes
                                ' 0. Any slot beyond keeps whatever the previous face or
                                ' fingerprint left there. The template must split into at
                                ' least 354 parts, or the index throws into the outer Catch.
                                For posHuella = 0 To 353
                                    If Not arrHuellaDecod(posHuella).Length = 0 Then
                                        arrHuella(posHuella) = arrHuellaDecod(posHuella)
                                    Else
                                        arrHuella(posHuella) = 0
                                    End If
                                Next

                                ' The template's Dedo value is passed as the backup number. The
                                ' buffer holds this template's first 354 values plus any slots
                                ' left from earlier uploads.
                                If frmPrincipal.regSBXPC.SetEnrollData1(k, oPersona.IDEnroll, oPersona.HuellasFC(indiceHuella).Dedo, privilegioReloj, pointerHuella, clavePersonaInt) Then
                                    cantidadTemplate2 = cantidadTemplate2 + 1
                                    LogSBXPC.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFC(indiceHuella).Dedo & " OK.")
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFC(indiceHuella).Dedo & " OK", 0)
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: Dedo: " & oPersona.HuellasFC(indiceHuella).Dedo & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                Else
                                    frmPrincipal.regSBXPC.GetLastError(iError)
                                    LogSBXPC.WriteLine(" >>>>>> Subiendo huella: " & oPersona.HuellasFC(indiceHuella).Dedo & " ERROR: " & iError & " " & fDescripcionErrorCode(iError))
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo huella", " >> Dedo: " & oPersona.HuellasFC(indiceHuella).Dedo & " Error: " & fDescripcionErrorCode(iError), 1)
                                    fGrabarLogAgente(oCNX, ">> Subiendo huella: Dedo: " & oPersona.HuellasFC(indiceHuella).Dedo & " Error: " & fDescripcionErrorCode(iError), oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    cantidadRostros2 = cantidadRostros2 + 1
                                End If

                            Next
                            ' The command is kept only when the person has templates and none
                            ' uploaded. For example, 3 templates with 1 success still lets the
                            ' command be deleted, and a person with 0 templates never blocks it
                            ' here.
                            If oPersona.HuellasFC.Count > 0 And cantidadTemplate2 = 0 Then
                                puedeBorrar = False
                            End If

                            If oPersona.Tarjeta > 0 Then

                                estadoComando = "alta tarjeta SBXPC tarjeta"

                                tarjeta = oPersona.Tarjeta
                                ' The card number travels through the Integer key argument, so
                                ' values are wrapped into its range: 3000000000 is above
                                ' 2147483647 and becomes 3000000000 - 4294967296 = -1294967296.
                                ' Values of 4294967296 or more are logged as invalid and keep the
                                ' command queued.
                                If tarjeta < 4294967296 Then
                                    If tarjeta > 2147483647 Then
                                        tarjeta = tarjeta - 4294967296
                                    End If
                                    ' From here, clavePersonaInt holds the card number rather than
                                    ' the person's key. The call with 11 is the one logged as the
                                    ' card upload, and its failure keeps the command queued.
                                    clavePersonaInt = tarjeta
                                    If frmPrincipal.regSBXPC.SetEnrollData1(k, oPersona.IDEnroll, 11, privilegioReloj, pointerHuella, clavePersonaInt) Then
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo tarjeta", "Tarjeta: " & oPersona.Tarjeta & " OK", 0)
                                        fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: " & oPersona.Tarjeta & " OK", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                        LogSBXPC.WriteLine(" >>>>>> Subiendo tarjeta " & oPersona.Tarjeta & "  OK")
                                    Else
                                        frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo tarjeta", "Tarjeta: " & oPersona.Tarjeta & " ERROR", 1)
                                        fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: " & oPersona.Tarjeta & " ERROR", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                        LogSBXPC.WriteLine(" >>>>>> Subiendo tarjeta " & oPersona.Tarjeta & "  ERROR")
                                        puedeBorrar = False
                                    End If
                                Else
                                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, ">> Subiendo tarjeta", "ERROR: Tarjeta: " & oPersona.Tarjeta & " invalida", 0)
                                    fGrabarLogAgente(oCNX, ">> Subiendo tarjeta: ERROR Tarjeta: " & oPersona.Tarjeta & " invalida", oComunicacionCFG.Estacion, oRegistrador.Descripcion)
                                    LogSBXPC.WriteLine(" >>>>>> Subiendo tarjeta ERROR" & oPersona.Tarjeta & " invalida")
                                    puedeBorrar = False
                                End If
                            End If

                        End If

' Both the invalid-parameter jumps and the normal end of every command branch arrive here, so the
' delete and the counter apply to each row read.
siguiente:

                        ' The delete is keyed on id_lote, id_reloj and orden, so it removes only
                        ' the current command. puedeBorrar is reset to True for
                        ' each command at the top of the loop.
                        If puedeBorrar Then
                            cmdSBXPC2.CommandText = "delete from lote_agente where id_lote = ? and id_reloj = ? and orden = ?"
                            cmdSBXPC2.Parameters.Clear()
                            cmdSBXPC2.Parameters.AddWithValue("@idLote", lote)
                            cmdSBXPC2.Parameters.AddWithValue("@idReloj", oRegistrador.IDRegistrador)
                            cmdSBXPC2.Parameters.AddWithValue("@orden", drdrSBXPC.Item("orden"))
                            cmdSBXPC2.ExecuteNonQuery()
                            LogSBXPC.WriteLine(" >>>>>> Comando borrado id_lote = " & lote)
                        Else
                            LogSBXPC.WriteLine(" >>>>>> No se borra el comando.")
                        End If
                        ii = ii + 1

                        ' Caps the commands per clock at CantidadComandos. With a limit of 50, the
                        ' jump happens after the fiftieth command, when ii becomes 51. Because the
                        ' check follows the first command, at least one command runs even when the
                        ' limit is 0 or less.
                        If ii > oComunicacionCFG.CantidadComandos Then
                            GoTo salirBucleSBXPC
                        End If
                    End While


                    ' Reached only when the rows run out. The limit jump goes straight to
                    ' salirBucleSBXPC and leaves the end label unchanged.
                    If RegCargarComandos Then
                        frmPrincipal.lblFin.Text = "Fin: " & Now()
                        frmPrincipal.lblFin.Visible = True
                        frmPrincipal.lblFin.Refresh()
                    End If
salirBucleSBXPC:

                    frmPrincipal.regSBXPC.Disconnect()

                ElseIf drdrSBXPC.HasRows Then

                    ' Rows exist but the connection failed. The error code is read from the
                    ' component and the station's communication error counter grows, while the
                    ' commands wait for a later run.
                    frmPrincipal.regSBXPC.GetLastError(iErrorConexion)
                    frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "Conectando", "Error en la conexion. Error: " & iErrorConexion, 1)
                    fGrabarLogAgente(oCNX, "Conectando: Error en la conexion. Error: " & iErrorConexion, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

                    LogSBXPC.WriteLine(" >>> Error en la conexion. Error: " & iErrorConexion)
                    oComunicacionCFG.contadorErroresComunicacion += 1
                End If
                ' The inner reader is closed before the next clock reuses cmdLote. Errors from
                ' closing or disconnecting are swallowed so they cannot stop the loop over clocks.
                Try
                    drdrSBXPC.Close()
                    frmPrincipal.regSBXPC.Disconnect()
                Catch ex As Exception

                End Try
            End While

            lrdrSBXPC.Close()
        Catch ex As Exception
            ' Any unhandled error ends processing of all remaining clocks. iError holds the last
            ' code fetched from the clock, which may come from an earlier command than the one
            ' that failed.
            LogSBXPC.WriteLine(" Excepcion en rutina pProcesarComandosSBXPC. Detalle:  " & ex.ToString & ". Estado de la rutina: " & estadoComando & ", posible codigo error del reloj: " & iError)

            ' The log is closed here because Exit Sub below skips the Close at the end of the
            ' routine.
            LogSBXPC.Close()

            fEscribirExcepcion(ex.ToString, "pProcesarComandosSBXPC", estadoComando)

            frmPrincipal.pAgregarItmMonitoreo(Now(), oRegistrador.Descripcion, "error", ex.ToString, 1)
            fGrabarLogAgente(oCNX, "Error: " & ex.ToString, oComunicacionCFG.Estacion, oRegistrador.Descripcion)

            Try
                frmPrincipal.regSBXPC.Disconnect()
                If drdrSBXPC IsNot Nothing Then drdrSBXPC.Close()
                If lrdrSBXPC IsNot Nothing Then lrdrSBXPC.Close()
            Catch exCierre As Exception

            End Try
            ' The pinned buffer is released, and the shared connection is cancelled, closed and
            ' reset before leaving, so the next call reopens oCNX at the top.
            gcHandleHuella.Free()
            cmdSBXPC.Cancel()
            oCNX.Close()
            oCNX.ResetState()

            Exit Sub
        End Try
        ' Runs only on the normal path, and only when at least one clock had commands.
        If RegCargarComandos Then
            LogSBXPC.WriteLine(Now & " - Fin proceso de comandos SBXP")
            frmPrincipal.pAgregarItmMonitoreo(Now(), "--", "--", "Fin proceso de comando FC", 0)
        End If
        ' On normal exit the pinned buffer is freed only after every clock has been processed,
        ' while the shared oCNX is left open.
        gcHandleHuella.Free()
        LogSBXPC.Close()
    End Sub
End Module
End Namespace
