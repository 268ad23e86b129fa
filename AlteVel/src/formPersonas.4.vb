' Uploads identity and biometric data for every checked person to every checked time clock, and
' deletes fingerprint records from them. The upload handler opens upload.log. For each clock it
' looks up the clock's record and connects through the library that matches its model. For each
' person it then loads the fingerprint lists from the database and writes user info, face,
' fingerprints and card as the check boxes ask, logging every result. The device is disabled
' around each person's writes and re-enabled after them, and each clock is disconnected before the
' next one; oRegistrador and oPersona are form fields reused as the current clock and person,
' while pgProgreso and lblInfo report progress.
Imports System.Runtime.InteropServices
Imports DevComponents.Editors
Imports System.IO
Imports System.Math

Namespace AlteVel
Partial Public Class formPersonas
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' The whole upload runs on the UI thread, and Application.DoEvents in the loops keeps the form
  ''' repainting. If the log cannot be opened, the handler stops before any clock is touched. An
  ''' exception inside the clock loop abandons the remaining people and clocks, but the log is still
  ''' closed and the bar still set to 100.
  ''' </summary>
  Private Sub ButtonX1_Click(sender As System.Object, e As System.EventArgs) Handles btnSubirHuellas.Click
    ' One zkemkeeper object serves every BW and TFT clock in turn, connecting and disconnecting
    ' for each.
    Dim oFaceTemplateNoBackup As New zkemkeeper.CZKEM, oHuella As New cHuella
    Dim v1, v2, v3, v4 As Integer
    Dim dwCardNo As Long
    Dim enableflag As Boolean

    Dim strUsuario As String
    Dim oArchivoLog As System.IO.StreamWriter
    Dim dwPrivilege As Integer
    Dim i As Integer
    Dim j As Integer
    Dim oError As Integer
    Dim sPasoCodigo As String
    ' The 6918 slots hold the 6917-value FC face; FC fingerprints reuse the same buffer with 354
    ' values.
    Dim TmpBufferMexico(6917) As Integer
    ' The buffer is pinned, so pTmpImage keeps pointing at its first element for the whole run.
    ' The SBXPC calls read their data through that pointer, so filling TmpBufferMexico is what
    ' changes what they send.
    Dim imgBufferHandle As GCHandle = GCHandle.Alloc(TmpBufferMexico, GCHandleType.Pinned)
    Dim pTmpImage As IntPtr = imgBufferHandle.AddrOfPinnedObject()
    ' This 356-slot buffer serves FP_CLOCK and FPVL and goes to SetEnrollData as an array, not
    ' through a pointer.
    Dim TmpBufferVenezuela(355) As Integer
    Dim TemplatesHuellasStr() As String
    Dim numTotalReloj As Integer
    Dim porcionProgreso As Integer
    Dim contadorHuellasSubidas, contadorHuellas As Integer

    Dim rutexten As String

    Dim contadorFacesFC As Integer

    Cursor = Cursors.WaitCursor

    ' sPasoCodigo names the current step. It is passed to fEscribirExcepcion, so a logged
    ' exception shows where the handler was.
    sPasoCodigo = "inicio rutina"

    lblLog.Visible = False

    ' strUsuario carries the display name into SetUserName for SBXPC and FP. enableflag is passed
    ' to SSR_GetUserInfo in the TFT card step.
    strUsuario = ""
    enableflag = True

    ' Both lists need a checked item. These two checks also keep the divisor of the progress share
    ' below from being zero.
    If lvPersonas.CheckedItems.Count = 0 Then
      MessageBox.Show("No ha seleccionado ninguna persona para subir huellas.", "Subir huellas a los registradores", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Exit Sub
    End If


    If lvRegistradores.CheckedItems.Count = 0 Then
      MessageBox.Show("No ha seleccionado ningun registrador a donde subir las huellas.", "Subir huellas a los registradores", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Exit Sub
    End If

    ' Each clock-and-person pair gets an equal share of the 100-step bar, rounded down so the
    ' shares never pass 100. For example, 3 clocks and 2 people give 100 \ 6 = 16. With more than
    ' 100 pairs the share is 0, and the bar only jumps at the end.
    numTotalReloj = 100 \ (lvRegistradores.CheckedItems.Count * lvPersonas.CheckedItems.Count)
    pgProgreso.Value = 0

    Try
      sPasoCodigo = "Iniciando streamwriter para upload.log"
      ' Append is False, so each run overwrites upload.log in the dirLog folder under the
      ' application folder. Any exception while opening or writing it is reported and ends the
      ' handler here.
      oArchivoLog = New System.IO.StreamWriter(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\upload.log", False)

      sPasoCodigo = "Por escribir en log"
      oArchivoLog.WriteLine("AlteVel version " & My.Application.Info.Version.ToString)
      oArchivoLog.WriteLine(Now & " - Comienzo de la subida de biometria a registradores.")
      oArchivoLog.WriteLine()
      ' At this point oRegistrador still holds whatever clock the form last loaded; the loop below
      ' replaces it.
      lblInfo.Text = oRegistrador.Descripcion & "Comienzo de la subida de biometria al registradores."
      lblInfo.Refresh()
    Catch ex As Exception
      fEscribirExcepcion(ex.Message, "Subir biometria a registradores", sPasoCodigo)
      MessageBox.Show(ex.Message, "Subir huellas a los registradores", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Cursor = Cursors.Default
      Exit Sub
    End Try

    Dim bConecto As Boolean
    Dim dwTMachineNumber, v5, dwMachineNumberMBW As Integer
    Dim sDwEnrollNumber, Password, templateStr As String
    Dim dwEnrollNumber As Long


    Try
      sPasoCodigo = "por entrar al ciclo de relojes"
      For v3 = 0 To lvRegistradores.CheckedItems.Count - 1
        ' The checked item's text is the key passed to fBuscarRegistrador, and the record it
        ' returns replaces the form-level oRegistrador for this pass.
        oRegistrador = fBuscarRegistrador(lvRegistradores.CheckedItems(v3).Text, oCNX)

        oArchivoLog.WriteLine(" > Registrador: " & oRegistrador.Descripcion & fTextoModelo(oRegistrador.Modelo))
        lblInfo.Text = "Registrador: " & oRegistrador.Descripcion
        lblInfo.Refresh()

        ' Val turns an empty or non-numeric Clave or Velocidad into 0, so a clock with no password
        ' is given password 0.
        dwTMachineNumber = Val(oRegistrador.Clave)
        v5 = fNumeroPuerto(oRegistrador.serie)
        dwMachineNumberMBW = oRegistrador.Numero
        v4 = oRegistrador.TCP
        v2 = Val(oRegistrador.Velocidad)

        ' The counters are reset per clock, before it connects, so the FIN summary covers only
        ' this clock, and an unreachable one shows 0.
        contadorHuellas = 0
        contadorHuellasSubidas = 0
        contadorFacesFC = 0
        bConecto = False
        sPasoCodigo = "por conectar con reloj"
        ' ZK models go through zkemkeeper. TipoComunicacion 1 connects over a serial port, 3 over
        ' USB, and any other value over the network with IP and TCP port.
        If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then
          oFaceTemplateNoBackup.BASE64 = 1

          ' A failed SetCommPassword jumps to salto_logout, which ends the whole run, not just
          ' this clock. The clocks after it are not tried, and this one reaches no Disconnect
          ' call.
          If Not oFaceTemplateNoBackup.SetCommPassword(dwTMachineNumber) Then
            oArchivoLog.WriteLine(" >> Error al establecer la clave de comunicacion del registrador.")
            lblInfo.Text = "Error al establecer la clave de comunicacion del registrador."
            lblInfo.Refresh()
            GoTo salto_logout
          End If

          If oRegistrador.TipoComunicacion = 1 Then
            bConecto = oFaceTemplateNoBackup.Connect_Com(v5, dwMachineNumberMBW, v2)
          ElseIf oRegistrador.TipoComunicacion = 3 Then
            bConecto = oFaceTemplateNoBackup.Connect_USB(oRegistrador.Numero)
          Else
            bConecto = oFaceTemplateNoBackup.Connect_Net(oRegistrador.IP, v4)
          End If
        ElseIf oRegistrador.Modelo = mSBXPC Then
          ' SBXPC accepts only TipoComunicacion 1 or 2. Any other value leaves bConecto False, and
          ' the clock is logged as unreachable.
          upSBXPC.DotNET()
          If oRegistrador.TipoComunicacion = 1 Then
            bConecto = upSBXPC.ConnectSerial(dwMachineNumberMBW, v5, v2)
          ElseIf oRegistrador.TipoComunicacion = 2 Then
            bConecto = upSBXPC.ConnectTcpip(dwMachineNumberMBW, Trim(oRegistrador.IP), v4, dwTMachineNumber)
          End If
        ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
          ' FP models connect in two steps: address, port and password are set first, and the port
          ' is opened only if that succeeded.
          If upFPClock.SetIPAddress(oRegistrador.IP, v4, Val(oRegistrador.Clave)) Then
            bConecto = upFPClock.OpenCommPort(dwMachineNumberMBW)
          End If
        End If

        If bConecto Then
          sPasoCodigo = "por entrar al ciclo de personas"
          ' Every person is handled fully on this clock, covering info, face, fingers and card,
          ' before the next person starts.
          For j = 0 To lvPersonas.CheckedItems.Count - 1
            Application.DoEvents()
            porcionProgreso = 0

            ' Each person is reread from the database for every clock, together with the three
            ' fingerprint lists. With N checked clocks, every person is therefore looked up N
            ' times.
            oPersona = fBuscarPersona(lvPersonas.CheckedItems(j).Text, oCNX, oSistemaCFG)
            Password = oPersona.ClaveReloj
            dwCardNo = oPersona.Tarjeta
            oPersona.Huellas = fBuscarHuellas(oPersona.IDPersona, oCNX)
            oPersona.HuellasFC = fBuscarHuellasFC(oPersona.IDPersona, oCNX)
            oPersona.HuellasFPVL = fBuscarHuellasFPVL(oPersona.IDPersona, oCNX)
            ' sDwEnrollNumber carries IDEnroll as text into most device calls. The BW user-info
            ' calls and the photo upload pass IDEnroll itself.
            sDwEnrollNumber = oPersona.IDEnroll

            oArchivoLog.WriteLine(" >> IdEnroll: " & oPersona.IDEnroll & ". Persona (" & oPersona.IDPersona & "): " & oPersona.Apellido & " " & oPersona.Nombre & ". Display: " & oPersona.NombreCorto & ". Cant. de huellas ZK: " & oPersona.Huellas.Count & ". Cant. de huellas FC: " & oPersona.HuellasFC.Count & ". Cant. de huellas FPVL: " & oPersona.HuellasFPVL.Count)

            ' The per-finger share is set only when all three lists have entries, and CInt rounds
            ' it. With a clock-person share of 16 and 2 ZK, 1 FC and 1 FPVL fingers, it is 16 / 4
            ' = 4; with 3 fingers in all, 16 / 3 = 5.33 gives 5. Otherwise it stays 0, and the
            ' fallback after this person adds the whole share at once. Only the BW and TFT finger
            ' loops add the per-finger share.
            If oPersona.Huellas.Count > 0 And oPersona.HuellasFPVL.Count > 0 And oPersona.HuellasFC.Count > 0 Then
              porcionProgreso = CInt(numTotalReloj / (oPersona.Huellas.Count + oPersona.HuellasFPVL.Count + oPersona.HuellasFC.Count))
            End If

            ' A person with IDEnroll -1 is logged and skipped, but still moves the bar through the
            ' fallback at the end of the person loop.
            If oPersona.IDEnroll = -1 Then
              oArchivoLog.WriteLine(" >> No se puede subir una persona con idEnroll (idFicahda) = -1")
            Else
              If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then
                ' The device is disabled before any write for this person and re-enabled after the
                ' card step. BW and TFT also get RefreshData at both ends. SBXPC and FP pass 0
                ' here and -1 when re-enabling.
                oFaceTemplateNoBackup.EnableDevice(dwMachineNumberMBW, False)
                oFaceTemplateNoBackup.RefreshData(dwMachineNumberMBW)
              ElseIf oRegistrador.Modelo = mSBXPC Then
                upSBXPC.EnableDevice(dwMachineNumberMBW, 0)
              ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
                upFPClock.EnableDevice(dwMachineNumberMBW, 0)
              End If

              ' SBXPC and FP_CLOCK take the privilege and the password with every backup number
              ' (info, face, fingers, card), so both are set whatever is ticked. An unmapped
              ' PrivilegioReloj sends 0 instead of the previous person's value.
              dwPrivilege = 0
              If oPersona.PrivilegioReloj = 1 Then dwPrivilege = 2
              If oPersona.PrivilegioReloj = 2 Or oPersona.PrivilegioReloj = 3 Then dwPrivilege = 1
              ' An empty clock password reads as 0.
              dwEnrollNumber = Val(Password)

              sPasoCodigo = "por subir info de usuario"

              ' Each part of the upload (info, face, fingerprints, card) is written only when its
              ' box is ticked.
              If Not chkInfoUsuario.Checked Then
              ElseIf oRegistrador.Modelo = mBW Then
                ' BW user info takes the numeric IDEnroll and PrivilegioReloj as stored; only
                ' SBXPC and FP use the mapped dwPrivilege.
                If oFaceTemplateNoBackup.SetUserInfo(dwMachineNumberMBW, oPersona.IDEnroll, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) Then
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & " info usuairo OK"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo info de usuario OK.")
                Else
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & " info usuairo ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo info de usuario ERROR")
                End If
              ElseIf oRegistrador.Modelo = mTFT Then
                If oFaceTemplateNoBackup.SSR_SetUserInfo(dwMachineNumberMBW, sDwEnrollNumber, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) Then
                  lblInfo.Text = oRegistrador.Descripcion & ".. " & oPersona.NombreCorto & ", idenroll:  " & oPersona.IDEnroll & " info usuairo OK"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo informacion de usuario. OK")
                Else
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & " info usuairo ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo informacion de usuario. ERROR")
                End If
              ElseIf oRegistrador.Modelo = mSBXPC Then
                ' SBXPC sends privilege and password as a record with number 10, then sends the
                ' display name in a separate call. A failure of the first call does not stop the
                ' second.
                If upSBXPC.SetEnrollData1(dwMachineNumberMBW, sDwEnrollNumber, 10, dwPrivilege, pTmpImage, dwEnrollNumber) Then
                  lblInfo.Text = oRegistrador.Descripcion & ".. " & oPersona.NombreCorto & ", idenroll  " & oPersona.IDEnroll & " info usuairo OK"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo privilegio y clave de usuario  FC. OK")
                Else
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & " info usuairo ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo privilegio y clave de usuario  FC. ERROR")
                End If

                strUsuario = oPersona.NombreCorto
                If upSBXPC.SetUserName(0, dwMachineNumberMBW, sDwEnrollNumber, dwMachineNumberMBW, strUsuario) Then
                  oArchivoLog.WriteLine(" >>> Subiendo nombre display FC OK")
                Else
                  oArchivoLog.WriteLine(" >>> Subiendo nombre display FC ERROR")
                End If
              ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
                ' FP writes the display name only after privilege and password succeed. If
                ' SetEnrollData fails, the name is not sent.
                If upFPClock.SetEnrollData(dwMachineNumberMBW, sDwEnrollNumber, dwMachineNumberMBW, 10, dwPrivilege, TmpBufferVenezuela, dwEnrollNumber) Then
                  oArchivoLog.WriteLine(" >>> Subiendo clave y privilegio: OK")

                  strUsuario = oPersona.NombreCorto

                  If upFPClock.SetUserName(0, dwMachineNumberMBW, sDwEnrollNumber, dwMachineNumberMBW, strUsuario) Then
                    lblInfo.Text = oRegistrador.Descripcion & ".. " & oPersona.NombreCorto & ", idenroll  " & oPersona.IDEnroll & " info usuairo OK"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo nombre display FP OK")
                  Else
                    oArchivoLog.WriteLine(" >>> Subiendo nombre display FP ERROR")
                  End If
                Else
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & " info usuairo ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo clave y privilegio FP: ERROR")
                End If
              End If

              sPasoCodigo = "por subir rostro"

              'Subiendo Rostro  (IFace)
              If Not chkRostro.Checked Then
              ElseIf (oPersona.iFacelen > 0 Or oPersona.iFacelenVL > 0 Or oPersona.iFacelenFC > 0) And (oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT) Then
                sPasoCodigo = "subir rostro ZK"

                If oRegistrador.Modelo = mTFT Then
                  Try
                    ' The OK path runs whenever SetUserFaceStr returns without throwing, whatever
                    ' value it returns. Only an exception is logged as a failure.
                    oFaceTemplateNoBackup.SetUserFaceStr(dwMachineNumberMBW, sDwEnrollNumber, 50, oPersona.sFaceTmp, oPersona.iFacelen)
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro TFT OK"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo ROSTRO TFT OK")
                    contadorFacesFC += 1
                  Catch ex As Exception
                    oArchivoLog.WriteLine(" >>> Subiendo ROSTRO TFT ERROR. Posiblemente el reloj no admita esta funcionalidad")
                  End Try
                End If
              ElseIf oRegistrador.Modelo = mSBXPC Then
                sPasoCodigo = "subir rostro SBXPC"
                Try
                  ' The FC face is sent only when it has exactly 6917 values. Tokens are split on
                  ' "+", and an empty token writes 0 in that slot. Fewer than
                  ' 6917 tokens raises IndexOutOfRangeException, which the Catch below logs
                  ' without stopping the person.
                  If oPersona.iFacelenFC = 6917 Then

                    TemplatesHuellasStr = Split(oPersona.sFaceTmpFC, "+")
                    For v1 = 0 To 6917 - 1
                      If TemplatesHuellasStr(v1).Length > 0 Then
                        ' Each token is converted implicitly from text to Integer. A non-numeric
                        ' token throws, and the Catch below logs it.
                        TmpBufferMexico(v1) = TemplatesHuellasStr(v1)
                      Else
                        TmpBufferMexico(v1) = 0
                      End If
                    Next

                    ' Sent with backup number 17, using dwPrivilege and dwEnrollNumber set for this
                    ' person above.
                    If upSBXPC.SetEnrollData1(dwMachineNumberMBW, sDwEnrollNumber, 17, dwPrivilege, pTmpImage, dwEnrollNumber) Then
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro FC OK"
                      lblInfo.Refresh()
                      oArchivoLog.WriteLine(" >>> Subiendo ROSTRO FC OK")
                      ' Every successful face upload, in any branch, raises contadorFacesFC, which
                      ' the FIN line reports as faces uploaded.
                      contadorFacesFC += 1
                    Else
                      upSBXPC.GetLastError(oError)
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro FC ERROR"
                      lblInfo.Refresh()
                      oArchivoLog.WriteLine(" >>> Subiendo rostro FC ERROR: " & oError)
                    End If
                  End If
                Catch ex As Exception
                  oArchivoLog.WriteLine(" >>> Subiendo ROSTRO FC ERROR. Excepcion msg: " & ex.Message & ". ifcLen: " & oPersona.iFacelenFC & " priv: " & oPersona.PrivilegioReloj)
                End Try
              ElseIf oRegistrador.Modelo = mFPVL Then
                sPasoCodigo = "subir rostro VL"

                Dim p_idBuff As System.IntPtr
                ' These 400800 bytes of unmanaged memory hold either the photo or the template for
                ' SetEnrollPhotoCS, and they are released at the end of this branch.
                p_idBuff = System.Runtime.InteropServices.Marshal.AllocHGlobal(400800)

                ' si existe una foto con formato jpg - primera prioridad
                rutexten = My.Application.Info.DirectoryPath & "\FOTOS\" & oPersona.IDPersona & ".jpg"
                If System.IO.File.Exists(rutexten) Then
                  ' Only files of at most 90 * 1024 = 92160 bytes are sent. A larger JPG is logged
                  ' as a size error, and the stored template is not tried in its place.
                  If My.Computer.FileSystem.GetFileInfo(rutexten).Length <= 90 * 1024 Then
                    sPasoCodigo = "Subir rotro VL por imagen"
                    ' The file's bytes are copied unchanged into the unmanaged buffer, and the
                    ' file length is passed as the data size.
                    Dim foto_jpg() As Byte = System.IO.File.ReadAllBytes(rutexten)
                    System.Runtime.InteropServices.Marshal.Copy(foto_jpg, 0, p_idBuff, foto_jpg.Length)
                    If upFPClock.SetEnrollPhotoCS(CInt(oRegistrador.Numero), oPersona.IDEnroll, foto_jpg.Length, p_idBuff) Then
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro VL OK"
                      lblInfo.Refresh()
                      oArchivoLog.WriteLine(" >>> Subiendo ROSTRO VL por imagen OK")
                      contadorFacesFC += 1
                    Else
                      upFPClock.GetLastError(oError)
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro VL ERROR"
                      lblInfo.Refresh()
                      oArchivoLog.WriteLine(" >>> Subiendo ROSTRO VL por imagen ERROR. Posiblemente foto duplicada o el reloj no admita esta funcionalidad")
                    End If
                  Else
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro VL ERROR de tamaño."
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo ROSTRO VL por imagen ERROR de tamaña. Imagen permitida hasta 390 kb.")
                  End If
                Else
                  If oPersona.iFacelenVL > 0 Then
                    sPasoCodigo = "subir rostro VL template"
                    ' The template path is used only when no JPG exists. Each "+" token becomes
                    ' one byte, and empty tokens keep the zero the new array starts with. A token
                    ' above 255, a non-numeric token, or fewer tokens than iFacelenVL throws;
                    ' there is no local Catch, so the outer Catch ends the run.
                    Dim foto_vl(oPersona.iFacelenVL - 1) As Byte
                    TemplatesHuellasStr = Split(oPersona.sFaceTmpVL, "+")
                    For v1 = 0 To oPersona.iFacelenVL - 1
                      If TemplatesHuellasStr(v1).Length > 0 Then
                        foto_vl(v1) = TemplatesHuellasStr(v1)
                      End If
                    Next

                    System.Runtime.InteropServices.Marshal.Copy(foto_vl, 0, p_idBuff, foto_vl.Length)
                    If upFPClock.SetEnrollPhotoCS(CInt(oRegistrador.Numero), oPersona.IDEnroll, foto_vl.Length, p_idBuff) Then
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro vl OK"
                      lblInfo.Refresh()
                      oArchivoLog.WriteLine(Now & " >>> Subiendo ROSTRO VL template OK")
                      contadorFacesFC += 1
                    Else
                      upFPClock.GetLastError(oError)
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ". Rostro VL ERROR"
                      lblInfo.Refresh()
                      oArchivoLog.WriteLine(" >>> Subiendo ROSTRO VL template ERROR. Posiblemente foto duplicada o el reloj no admita esta funcionalidad")
                    End If
                  Else
                    oArchivoLog.WriteLine(" >>> No hay rostro vl para subir")
                  End If
                End If

                ' The pointer is zeroed after freeing, so the check reads as already released.
                If p_idBuff <> IntPtr.Zero Then
                  System.Runtime.InteropServices.Marshal.FreeHGlobal(p_idBuff)
                  p_idBuff = IntPtr.Zero
                End If
              ElseIf oPersona.iFacelenVL > 0 And oRegistrador.Modelo = mFPCLOCK Then
                ' FP_CLOCK with a VL face only logs that this model does not take faces; nothing
                ' is sent.
                oArchivoLog.WriteLine(" >>> Subiendo rostro: No se sube por que el modelo FP no gestiona.")
              End If

              sPasoCodigo = "por subir huellas"

              'subiendo huellas
              If Not chkHuella.Checked Then
              ElseIf oRegistrador.Modelo = mBW Then
                ' On BW, chkBWviejos selects SetUserTmpStr; otherwise SetUserTmpExStr is called
                ' with 1 as its extra argument. Both take the finger number from Dedo and the
                ' template string as stored.
                For i = 0 To oPersona.Huellas.Count - 1   'ciclo de huellas
                  Application.DoEvents()
                  templateStr = oPersona.Huellas(i).tmp
                  If chkBWviejos.Checked Then
                    If oFaceTemplateNoBackup.SetUserTmpStr(dwMachineNumberMBW, sDwEnrollNumber, oPersona.Huellas(i).Dedo, templateStr) Then
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", dedo: " & oPersona.Huellas(i).Dedo & " OK"
                      lblInfo.Refresh()
                      ' contadorHuellasSubidas counts uploaded fingers and contadorHuellas counts
                      ' failed ones. On failure, GetLastError fills oError and
                      ' fDescripcionErrorCode turns it into text for the log.
                      contadorHuellasSubidas += 1
                      oArchivoLog.WriteLine(" >>>>> B&W Subiendo huella: " & oPersona.Huellas(i).Dedo & " OK.")
                    Else
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", dedo: " & oPersona.Huellas(i).Dedo & " ERROR"
                      lblInfo.Refresh()
                      contadorHuellas += 1
                      oFaceTemplateNoBackup.GetLastError(oError)
                      oArchivoLog.WriteLine(" >>>>> B&W Subiendo huella: " & oPersona.Huellas(i).Dedo & " ERROR: " & oError & " " & FuncionesZK.fDescripcionErrorCode(oError))
                    End If
                  Else
                    If oFaceTemplateNoBackup.SetUserTmpExStr(dwMachineNumberMBW, sDwEnrollNumber, oPersona.Huellas(i).Dedo, 1, templateStr) Then
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", dedo: " & oPersona.Huellas(i).Dedo & " OK"
                      lblInfo.Refresh()
                      contadorHuellasSubidas += 1
                      oArchivoLog.WriteLine(" >>>>> B&W Subiendo huella: " & oPersona.Huellas(i).Dedo & " OK.")
                    Else
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", dedo: " & oPersona.Huellas(i).Dedo & " ERROR"
                      lblInfo.Refresh()
                      contadorHuellas += 1
                      oFaceTemplateNoBackup.GetLastError(oError)
                      oArchivoLog.WriteLine(" >>>>> B&W Subiendo huella: " & oPersona.Huellas(i).Dedo & " ERROR: " & oError & " " & FuncionesZK.fDescripcionErrorCode(oError))
                    End If
                  End If
                  ' Each finger adds porcionProgreso to the bar. With the example share of 4 and 2
                  ' ZK fingers, the bar moves 8 for this person here.
                  pgProgreso.Value = pgProgreso.Value + porcionProgreso
                  pgProgreso.Refresh()
                Next
              ElseIf oRegistrador.Modelo = mTFT Then
                For i = 0 To oPersona.Huellas.Count - 1   'ciclo de huellas
                  Application.DoEvents()
                  templateStr = oPersona.Huellas(i).tmp
                  ' TFT rewrites the user info before every finger. If that fails, the finger is
                  ' counted as not uploaded and its template is not sent.
                  If oFaceTemplateNoBackup.SSR_SetUserInfo(dwMachineNumberMBW, sDwEnrollNumber, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) Then
                    If oFaceTemplateNoBackup.SetUserTmpExStr(dwMachineNumberMBW, sDwEnrollNumber, oPersona.Huellas(i).Dedo, 1, templateStr) Then
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", dedo: " & oPersona.Huellas(i).Dedo & " OK"
                      lblInfo.Refresh()
                      contadorHuellasSubidas += 1
                      oArchivoLog.WriteLine(" >>>> Subiendo huella TFT: " & oPersona.Huellas(i).Dedo & " OK.")
                    Else        'Ciclo SetUsertmp
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", dedo: " & oPersona.Huellas(i).Dedo & " ERROR"
                      lblInfo.Refresh()
                      contadorHuellas += 1
                      oFaceTemplateNoBackup.GetLastError(oError)
                      oArchivoLog.WriteLine(" >>>> Subiendo huella TFT: " & oPersona.Huellas(i).Dedo & " ERROR: " & oError & " " & FuncionesZK.fDescripcionErrorCode(oError))
                    End If
                  Else 'Ciclo de la informacion del usuario
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", dedo: " & oPersona.Huellas(i).Dedo & " ERROR"
                    lblInfo.Refresh()
                    contadorHuellas += 1
                    oArchivoLog.WriteLine(" >>>> Subiendo huella TFT (info user): " & oPersona.Huellas(i).Dedo & " ERROR.")
                    oFaceTemplateNoBackup.GetLastError(oError)
                    oArchivoLog.WriteLine(oError & " " & FuncionesZK.fDescripcionErrorCode(oError))
                  End If
                  pgProgreso.Value = pgProgreso.Value + porcionProgreso
                  pgProgreso.Refresh()
                Next

              ElseIf oRegistrador.Modelo = mSBXPC Then
                sPasoCodigo = "huella FC"

                Try
                  For i = 0 To oPersona.HuellasFC.Count - 1   'ciclo de huellas FC
                    ' FC fingers reuse TmpBufferMexico and rewrite only slots 0 to 353, and the
                    ' send reads the buffer through pTmpImage. A template with fewer than 354
                    ' tokens, or with a non-numeric token, throws. The Catch logs it and skips
                    ' this person's remaining FC fingers, but the card step still runs.
                    TemplatesHuellasStr = Split(oPersona.HuellasFC(i).tmp, "+")

                    For v1 = 0 To 354 - 1
                      If TemplatesHuellasStr(v1).Length > 0 Then
                        TmpBufferMexico(v1) = TemplatesHuellasStr(v1)
                      Else
                        TmpBufferMexico(v1) = 0
                      End If
                    Next

                    ' The finger number in Dedo is passed where the other calls pass the record
                    ' number, together with this person's privilege and password.
                    If upSBXPC.SetEnrollData1(dwMachineNumberMBW, sDwEnrollNumber, oPersona.HuellasFC(i).Dedo, dwPrivilege, pTmpImage, dwEnrollNumber) Then
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", dedo: " & oPersona.HuellasFC(i).Dedo & " OK"
                      lblInfo.Refresh()
                      contadorHuellasSubidas += 1
                      oArchivoLog.WriteLine(" >>>> Subiendo huella FC " & oPersona.HuellasFC(i).Dedo & " OK.")
                    Else        'Ciclo SetUsertmp
                      lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", dedo: " & oPersona.HuellasFC(i).Dedo & " ERROR"
                      lblInfo.Refresh()
                      contadorHuellas += 1
                      upSBXPC.GetLastError(oError)
                      oArchivoLog.WriteLine(" >>>> Subiendo huella FC " & oPersona.HuellasFC(i).Dedo & " ERROR: " & oError & " " & FuncionesZK.fDescripcionErrorCode(oError))
                    End If

                  Next
                Catch ex As Exception
                  ' i still holds the index of the finger that threw, so the log names that
                  ' finger.
                  oArchivoLog.WriteLine(" >>>> Subiendo huella FC" & oPersona.HuellasFC(i).Dedo & " Excepcion msg: " & ex.Message)
                  fEscribirExcepcion(ex.Message, "subiendo huellas FC", sPasoCodigo)
                End Try
              ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
                sPasoCodigo = "subiendo huella FPVL"
                For i = 0 To oPersona.HuellasFPVL.Count - 1   'ciclo de huellas FPVL
                  ' There is no local Try here. A FPVL template with fewer than 355 tokens, or
                  ' with a non-numeric token, throws to the outer Catch and ends the run for all
                  ' remaining people and clocks.
                  TemplatesHuellasStr = Split(oPersona.HuellasFPVL(i).tmp, "+")

                  ' The first 355 tokens go into the 356-slot buffer, and an empty token writes 0.
                  For v1 = 0 To 355 - 1
                    If TemplatesHuellasStr(v1).Length > 0 Then
                      TmpBufferVenezuela(v1) = TemplatesHuellasStr(v1)
                    Else
                      TmpBufferVenezuela(v1) = 0
                    End If
                  Next

                  ' As in every SetEnrollData call, dwMachineNumberMBW is passed twice, and here
                  ' Dedo fills the record-number slot.
                  If upFPClock.SetEnrollData(dwMachineNumberMBW, sDwEnrollNumber, dwMachineNumberMBW, oPersona.HuellasFPVL(i).Dedo, dwPrivilege, TmpBufferVenezuela, dwEnrollNumber) Then
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", dedo: " & oPersona.HuellasFPVL(i).Dedo & " OK"
                    lblInfo.Refresh()
                    contadorHuellasSubidas += 1
                    oArchivoLog.WriteLine(" >>>> Subiendo huella FPVL " & oPersona.HuellasFPVL(i).Dedo & " OK.")
                  Else        'Ciclo SetUsertmp
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", dedo: " & oPersona.HuellasFPVL(i).Dedo & " ERROR"
                    lblInfo.Refresh()
                    contadorHuellas += 1
                    upFPClock.GetLastError(oError)
                    oArchivoLog.WriteLine(" >>>> Subiendo huella FPVL " & oPersona.HuellasFPVL(i).Dedo & " ERROR: " & oError & " " & FuncionesZK.fDescripcionErrorCode(oError))
                  End If
                Next
              End If

              sPasoCodigo = "por subir tarjeta"
              'Subir tarjeta
              If Not chkTarjetas.Checked Then
              ElseIf oRegistrador.Modelo = mBW Then
                ' For the BW card, the user is read back first. A failed read is only logged; the
                ' write below still runs.
                If oFaceTemplateNoBackup.GetUserInfo(dwMachineNumberMBW, oPersona.IDEnroll, strUsuario, Password, dwPrivilege, True) Then
                  dwCardNo = oFaceTemplateNoBackup.Value(0)
                  ' The number placed back in Value(0) is always the person's Tarjeta, replacing
                  ' the value read from it just before.
                  dwCardNo = oPersona.Tarjeta
                  oFaceTemplateNoBackup.Value(0) = dwCardNo
                Else
                  lblInfo.Text = " >> Error get info mBW"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Obteniendo informacion de usuario. ERROR")
                End If

                'Primero subo la info del usuario para asociar la tarjeta
                If oFaceTemplateNoBackup.SetUserInfo(dwMachineNumberMBW, oPersona.IDEnroll, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) Then
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " OK"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & dwCardNo & " OK")
                Else
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & dwCardNo & " ERROR")
                End If
              ElseIf oRegistrador.Modelo = mTFT Then
                ' For the TFT card, nothing is written unless SSR_GetUserInfo finds the user. The
                ' card is passed as text to SetStrCardNumber before SSR_SetUserInfo, whose result
                ' is logged as the card result, and RefreshData follows in either case.
                If oFaceTemplateNoBackup.SSR_GetUserInfo(dwMachineNumberMBW, sDwEnrollNumber, strUsuario, Password, dwPrivilege, enableflag) Then

                  oFaceTemplateNoBackup.SetStrCardNumber(dwCardNo.ToString)

                  If oFaceTemplateNoBackup.SSR_SetUserInfo(dwMachineNumberMBW, sDwEnrollNumber, oPersona.NombreCorto, Password, oPersona.PrivilegioReloj, True) Then
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " OK"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & dwCardNo & ". OK")
                  Else
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " ERROR"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & dwCardNo & ". ERROR")
                  End If
                  oFaceTemplateNoBackup.RefreshData(dwMachineNumberMBW)
                Else
                  oFaceTemplateNoBackup.GetLastError(oError)
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll: " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & dwCardNo & " ERROR: " & oError)
                End If
              ElseIf oRegistrador.Modelo = mSBXPC Then
                ' The card must fit in 32 unsigned bits. Values above 2147483647 are wrapped to
                ' their signed 32-bit form by subtracting 4294967296, so 3000000000 becomes
                ' -1294967296. The result goes out as dwEnrollNumber with record number 11. The OK
                ' log shows the original Tarjeta, while lblInfo shows the wrapped value.
                If dwCardNo < 4294967296 Then
                  If dwCardNo > 2147483647 Then
                    dwCardNo = dwCardNo - 4294967296
                  End If

                  dwEnrollNumber = dwCardNo

                  If upSBXPC.SetEnrollData1(dwMachineNumberMBW, sDwEnrollNumber, 11, dwPrivilege, pTmpImage, dwEnrollNumber) Then
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " OK"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & oPersona.Tarjeta & ". OK")
                  Else
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " ERROR"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & dwCardNo & ". ERORR")
                  End If
                Else
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & oPersona.Tarjeta & ". Error: Excede el rango de valores permitidos. Maximo valor posible 4294967295")
                End If
              ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
                ' The same 32-bit range check and wrap as in the SBXPC branch apply, and the card
                ' is sent through SetEnrollData with record number 11.
                If dwCardNo < 4294967296 Then
                  If dwCardNo > 2147483647 Then
                    dwCardNo = dwCardNo - 4294967296
                  End If

                  dwEnrollNumber = dwCardNo
                  If upFPClock.SetEnrollData(dwMachineNumberMBW, sDwEnrollNumber, dwMachineNumberMBW, 11, dwPrivilege, TmpBufferVenezuela, dwEnrollNumber) Then
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " OK"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & oPersona.Tarjeta & ". OK")
                  Else
                    lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " ERROR"
                    lblInfo.Refresh()
                    oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & oPersona.Tarjeta & ". ERORR")
                  End If
                Else
                  lblInfo.Text = oRegistrador.Descripcion & " .. " & oPersona.NombreCorto & ", idenroll " & oPersona.IDEnroll & ", Tarjeta: " & dwCardNo & " ERROR"
                  lblInfo.Refresh()
                  oArchivoLog.WriteLine(" >>> Subiendo tarjeta " & dwCardNo & ". Error: Excede el rango de valores permitidos. Maximo valor posible 4294967295")
                End If
              End If

              ' Re-enabling runs for every person who passed the IDEnroll check, even when some of
              ' their writes failed.
              If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then
                oFaceTemplateNoBackup.EnableDevice(dwMachineNumberMBW, True)
                oFaceTemplateNoBackup.RefreshData(dwMachineNumberMBW)
              ElseIf oRegistrador.Modelo = mSBXPC Then
                upSBXPC.EnableDevice(dwMachineNumberMBW, -1)
              ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
                upFPClock.EnableDevice(dwMachineNumberMBW, -1)
              End If

            End If

            ' A person with no per-finger share adds the whole clock-person share once here, so
            ' the bar still advances. With 16 per pair, each such person moves it 16.
            If porcionProgreso = 0 Then
              pgProgreso.Value = pgProgreso.Value + numTotalReloj
              pgProgreso.Refresh()
            End If
          Next
        Else
          oArchivoLog.WriteLine(" >> No se pudo establecer la comunicacion con el registrador.")
        End If

        ' Disconnect runs for every clock, whether or not the connection succeeded.
        If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then
          oFaceTemplateNoBackup.Disconnect()
        ElseIf oRegistrador.Modelo = mSBXPC Then
          upSBXPC.Disconnect()
        ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
          upFPClock.CloseCommPort()
        End If
        ' The FIN line reports this clock's counters only, since they were reset before it
        ' connected.
        oArchivoLog.WriteLine(" > FIN registrador: " & oRegistrador.Descripcion & ". Huellas subidas correctamente = " & contadorHuellasSubidas & ". Huellas NO subidas = " & contadorHuellas & ". Rostros subidos: " & contadorFacesFC)
        oArchivoLog.WriteLine()
      Next
    Catch ex As Exception
      ' i and v1 hold the last finger and token indexes reached, which helps locate where the
      ' exception happened.
      fEscribirExcepcion(ex.Message, "Subir biometria al registrador valor j: " & i & ". valor t: " & v1, sPasoCodigo)
    End Try
salto_logout:
    ' This point is reached after the last clock, after the GoTo on a password failure, or after
    ' the Catch, and the log is closed in each case.
    oArchivoLog.WriteLine()
    oArchivoLog.WriteLine(Now & " - Fin de subida de biometria.")
    oArchivoLog.Close()
    lblLog.Visible = True

    ' The bar is forced to 100 because the rounded shares seldom add up to it. For example, 3
    ' clocks and 2 people taking only fallback shares of 16 reach 96.
    pgProgreso.Value = 100

    Cursor = Cursors.Default

  End Sub

  ''' <summary>
  ''' Deletes fingers 0 to 9 of every checked person from every checked clock, connecting to each
  ''' clock as the upload does (an empty password or speed reads as 0). lblInfo shows, clock by
  ''' clock, how many were deleted.
  ''' </summary>
  Private Sub btnBorrarHuellas_Click(sender As System.Object, e As System.EventArgs) Handles btnBorrarHuellas.Click
    ' A new zkemkeeper object is created on each click and serves every BW and TFT clock in turn;
    ' SBXPC and FP go through upSBXPC and upFPClock.
    Dim oZK As New zkemkeeper.CZKEM
    Dim oPersonaBorrar As persona
    Dim bConecto, bBorro As Boolean
    Dim iNumero, iDedo, iBorradas As Integer

    ' Each checked clock is looked up, connected, cleared for all checked people and disconnected
    ' before the next one, and iBorradas restarts at 0 for each clock.
    For Each oItemReloj As ListViewItem In lvRegistradores.CheckedItems
      oRegistrador = fBuscarRegistrador(oItemReloj.Text, oCNX)
      iNumero = oRegistrador.Numero
      iBorradas = 0
      bConecto = False
      ' Connection follows the same rules as the upload, except that a failed SetCommPassword is
      ' ignored here and the connect is still tried.
      If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then
        oZK.SetCommPassword(Val(oRegistrador.Clave))
        If oRegistrador.TipoComunicacion = 1 Then
          bConecto = oZK.Connect_Com(fNumeroPuerto(oRegistrador.serie), iNumero, Val(oRegistrador.Velocidad))
        ElseIf oRegistrador.TipoComunicacion = 3 Then
          bConecto = oZK.Connect_USB(iNumero)
        Else
          bConecto = oZK.Connect_Net(oRegistrador.IP, oRegistrador.TCP)
        End If
      ElseIf oRegistrador.Modelo = mSBXPC Then
        upSBXPC.DotNET()
        If oRegistrador.TipoComunicacion = 1 Then
          bConecto = upSBXPC.ConnectSerial(iNumero, fNumeroPuerto(oRegistrador.serie), Val(oRegistrador.Velocidad))
        ElseIf oRegistrador.TipoComunicacion = 2 Then
          bConecto = upSBXPC.ConnectTcpip(iNumero, Trim(oRegistrador.IP), oRegistrador.TCP, Val(oRegistrador.Clave))
        End If
      ElseIf oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then
        If upFPClock.SetIPAddress(oRegistrador.IP, oRegistrador.TCP, Val(oRegistrador.Clave)) Then bConecto = upFPClock.OpenCommPort(iNumero)
      End If

      If bConecto Then
        For Each oItemPersona As ListViewItem In lvPersonas.CheckedItems
          oPersonaBorrar = fBuscarPersona(oItemPersona.Text, oCNX, oSistemaCFG)
          ' Fingers 0 to 9 are tried for each person, ten calls per person. No other record
          ' numbers are passed, so user info and card are not targeted.
          For iDedo = 0 To 9
            If oRegistrador.Modelo = mTFT Then
              ' TFT uses the SSR_ form with the enroll number as text, and the other models pass
              ' the clock number twice, as in the upload.
              bBorro = oZK.SSR_DeleteEnrollData(iNumero, CStr(oPersonaBorrar.IDEnroll), iDedo)
            ElseIf oRegistrador.Modelo = mBW Then
              bBorro = oZK.DeleteEnrollData(iNumero, oPersonaBorrar.IDEnroll, iNumero, iDedo)
            ElseIf oRegistrador.Modelo = mSBXPC Then
              bBorro = upSBXPC.DeleteEnrollData(iNumero, oPersonaBorrar.IDEnroll, iNumero, iDedo)
            Else
              bBorro = upFPClock.DeleteEnrollData(iNumero, oPersonaBorrar.IDEnroll, iNumero, iDedo)
            End If
            ' iBorradas counts calls that returned True, so with 3 checked people it is at most 30
            ' for this clock.
            If bBorro Then iBorradas += 1
          Next
        Next
        ' Only BW and TFT get RefreshData before disconnecting.
        If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Then
          oZK.RefreshData(iNumero)
          oZK.Disconnect()
        ElseIf oRegistrador.Modelo = mSBXPC Then
          upSBXPC.Disconnect()
        Else
          upFPClock.CloseCommPort()
        End If
        ' lblInfo is overwritten for each clock and refreshed at the end of each pass, so after
        ' the loop it shows only the last clock's result.
        lblInfo.Text = oRegistrador.Descripcion & ": huellas borradas: " & iBorradas
      Else
        lblInfo.Text = oRegistrador.Descripcion & ": no se pudo establecer la comunicacion con el registrador."
      End If
      lblInfo.Refresh()
    Next
  End Sub

End Class
End Namespace
