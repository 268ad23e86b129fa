' Enrolls fingerprints for the person held in oPersona through the uru reader control and stores
' each template in the huella_persona table over the shared oCNX connection. Load starts the
' engine and fills the person's labels and the list of free fingers. Enrolar then arms an
' enrollment: iVeces and bEnrolando are shared with the image and finger events, which count
' touches and prompt the user. The engine's OnEnroll event ends the cycle. After the user
' confirms, it inserts the template, reloads the person's templates and rebuilds the summaries
' here and on formPersonas.
Namespace AlteVel
Public Class FormURU

    ''' <summary>
    ''' Touches still expected in the current enrollment: set to 3 by Enrolar, lowered once per
    ''' image received while enrolling, and read when the finger leaves to decide whether to ask for
    ''' another touch.
    ''' </summary>
    Public iVeces As Integer
    ''' <summary>
    ''' True from BeginEnroll until the OnEnroll handler runs; only then do received images count as
    ''' enrollment touches.
    ''' </summary>
    Public bEnrolando As Boolean


    ''' <summary>
    ''' The InitEngine return code chooses the path: 0 sets up the form, 1 reports a driver problem,
    ''' 2 reports a missing device, and any other value gives a generic error; every failure ends
    ''' the engine and closes the form.
    ''' </summary>
    Private Sub FormURU_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        i = uru.InitEngine()

        If i = 0 Then '0=Inicilizo bie el dispositivo

            lblStatus.Text = "Haga clic en Enrolar y apoye el dedo 3 veces. Siga las intrucciones"
            ' Checking this option can also raise its CheckedChanged handler, which sets the same
            ' version "10".
            rbAlgoritmo10.Checked = True
            uru.FPEngineVersion = "10"
            Me.Text = "Dispositivo URU inicializado. Version: " & uru.FPEngineVersion
            ' oPersona must already be loaded before this form opens, since its names, id and
            ' templates are read here.
            lblPersona.Text = oPersona.Apellido & ", " & oPersona.Nombre
            lblidFichada.Text = oPersona.IDEnroll
            lblHuellas.Text = oPersona.Huellas.Count()
            lblDedosEnrolados.Text = ""
            lblDedosEnrolados.Text = fDedosEnrolados(oPersona.Huellas)
            ' An empty result from fDedosEnrolados means no fingers are enrolled, so a readable
            ' message is shown instead.
            If lblDedosEnrolados.Text.Length = 0 Then lblDedosEnrolados.Text = "No hay dedos enrolados"
            cbDedosDisponibles.Text = ""
            ' Fills the combo with the fingers not yet enrolled, which is where Enrolar takes the
            ' finger to record.
            pDedosNoEnrolados(oPersona.Huellas, cbDedosDisponibles)

        ElseIf i = 1 Then
            MessageBox.Show("Problemas con el driver del dispositivo URU. Verifique que este instalado", "Rutina FormURU.Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
            uru.EndEngine()
            Me.Close()
        ElseIf i = 2 Then
            MessageBox.Show("No esta conectado el dispositivo URU.", "Verifique", MessageBoxButtons.OK, MessageBoxIcon.Error)
            uru.EndEngine()
            Me.Close()
        Else
            MessageBox.Show("No se pudo inicializar el dispositivo URU.", "Verique dispositivo URU", MessageBoxButtons.OK, MessageBoxIcon.Error)
            uru.EndEngine()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Enrollment is refused at 10 ZK templates or when no finger is chosen; otherwise three
    ''' touches are expected and the engine starts collecting them.
    ''' </summary>
    Private Sub btnEnrolar_Click(sender As Object, e As EventArgs) Handles btnEnrolar.Click

        If oPersona.Huellas.Count() < 10 Then
            If cbDedosDisponibles.Text = "" Then
                MessageBox.Show("Debe elegir el dedo que va a Enrolar")
                cbDedosDisponibles.Select()
            Else
                iVeces = 3
                bEnrolando = True
                lblStatus.Text = "ENROLANDO ....  Apoye el dedo en el dispositivo"
                uru.BeginEnroll()
            End If
        Else
            MessageBox.Show("La persona ya tiene 10 huellas enroladas. Si desea volver a enrolar, limpie las huellas y vuelva a enrolar", "No se puede enrolar mas de 10 huellas.", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' The finger index is read from the combo when the event fires. On failure only a message is
    ''' shown. On success, the string from GetTemplateAsString overwrites the encoded one and is the
    ''' value saved, and only if the user answers OK.
    ''' </summary>
    Private Sub uru_OnEnroll(sender As Object, e As AxZKFPEngXControl.IZKFPEngXEvents_OnEnrollEvent) Handles uru.OnEnroll
        Dim strTemplate As String
        Dim aTemplate As Object
        Dim bGrabar As Boolean
        Dim oCmd As New OleDb.OleDbCommand
        strTemplate = ""
        Dim iDedo As Integer = fIndiceDedo(cbDedosDisponibles.Text)
        If Not e.actionResult Then
            MsgBox("No se ha podido registrar la huella, por favor repita la operacion nuevamente.", MsgBoxStyle.Exclamation, "Error de enrolamiento")
        Else

            aTemplate = e.aTemplate
            Dim i As Object = uru.GetTemplate
            uru.EncodeTemplate(aTemplate, strTemplate)
            lblTemplate.Text = strTemplate

            strTemplate = uru.GetTemplateAsString
            lblTemplate1.Text = strTemplate

            If MsgBox("Se ha registrado correctamente la huella. Desea grabarla definitivamente?.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "Exito de registracion") = MsgBoxResult.Ok Then
                bGrabar = True

            End If

        End If
        ' Cleared whatever the outcome, so later images no longer lower iVeces.
        bEnrolando = False

        If bGrabar Then
            Try
                oCmd.Connection = oCNX
                If oCNX.State = ConnectionState.Closed Then
                    oCNX.Open()
                End If

                ' OleDb binds the ? markers by position, so the three parameters must be added in
                ' the column order; their names play no part in binding.
                oCmd.CommandText = "insert into huella_persona (id_Persona,dedo,huella) values (?,?,?)"
                oCmd.Parameters.AddWithValue("@id_Persona", oPersona.IDPersona)
                oCmd.Parameters.AddWithValue("@dedo", iDedo.ToString())
                oCmd.Parameters.AddWithValue("@huella", strTemplate)

                MessageBox.Show("se ha grabado la huella correctamente. Para registrar otra, haga clic en el boton Enrolar")
                oCmd.ExecuteNonQuery()
                'Actualizo las huellas
                oPersona.Huellas = fBuscarHuellas(oPersona.IDPersona, oCNX)
                lblHuellas.Text = oPersona.Huellas.Count
                lblHuellas.Refresh()
                lblDedosEnrolados.Text = fDedosEnrolados(oPersona.Huellas)
                lblDedosEnrolados.Refresh()
                cbDedosDisponibles.Text = ""
                ' Rebuilding the combo removes the finger just enrolled from the choices.
                pDedosNoEnrolados(oPersona.Huellas, cbDedosDisponibles)

                ' The person's summary on formPersonas, rebuilt from scratch. For example, 2 ZK and 1 FC
                ' templates with a ZK face give "Huellas  ZK: 2 FC: 1. Rostro  ZK".
                formPersonas.lblHuellas.Text = "Sin huellas. "
                ' Any ZK, FC or FPVL template replaces the "Sin huellas." start with "Huellas ".
                If oPersona.Huellas.Count > 0 Or oPersona.HuellasFC.Count > 0 Or oPersona.HuellasFPVL.Count > 0 Then
                    formPersonas.lblHuellas.Text = "Huellas "
                End If
                If oPersona.Huellas.Count > 0 Then
                    formPersonas.lblHuellas.Text &= " ZK: " & oPersona.Huellas.Count
                End If
                If oPersona.HuellasFPVL.Count > 0 Then
                    formPersonas.lblHuellas.Text &= " FPVL: " & oPersona.HuellasFPVL.Count
                End If
                If oPersona.HuellasFC.Count > 0 Then
                    formPersonas.lblHuellas.Text &= " FC: " & oPersona.HuellasFC.Count
                End If

                ' With no face in any of the three kinds, ". Sin rostros" is appended instead of
                ' the face list.
                If oPersona.iFacelen > 0 Or oPersona.iFacelenFC > 0 Or oPersona.iFacelenVL > 0 Then
                    formPersonas.lblHuellas.Text &= ". Rostro "
                    If oPersona.iFacelen > 0 Then
                        formPersonas.lblHuellas.Text &= " ZK"
                    End If
                    If oPersona.iFacelenFC > 0 Then
                        formPersonas.lblHuellas.Text &= " FC"
                    End If
                    If oPersona.iFacelenVL > 0 Then
                        formPersonas.lblHuellas.Text &= " VL"
                    End If
                Else
                    formPersonas.lblHuellas.Text &= ". Sin rostros"
                End If

                formPersonas.lblHuellas.Refresh()
            Catch ex As Exception
                ' The SQL text is shown with the error to tell which command failed.
                MessageBox.Show("Error: " & ex.Message & ". cmd: " & oCmd.CommandText, "Se ha producido un error en la rutina uru.OnEnroll", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        lblStatus.Text = "Fin de registracion de huella. Para registrar otra, haga clic en el boton Enrolar"
    End Sub
    ''' <summary>
    ''' Paints each image from the reader onto lblImage through a device context, drawn at 1,1 in a
    ''' 120 by 150 ellipse. ReleaseHdc must follow GetHdc before the Graphics is disposed.
    ''' </summary>
    Private Sub AxZKFPEngX1_OnImageReceived(sender As Object, e As AxZKFPEngXControl.IZKFPEngXEvents_OnImageReceivedEvent) Handles uru.OnImageReceived
        Dim x As Long
        Dim y As Long
        Dim drawHDC As Long

        x = 1
        y = 1
        Dim oGrafico As Graphics = lblImage.CreateGraphics()
        drawHDC = oGrafico.GetHdc

        'dibuja la imagen en el control
        If bEnrolando Then 'Estoy enrolando?
            uru.PrintImageEllipseAt(drawHDC, x, y, 120, 150, Color.White.ToKnownColor)
            lblStatus.Text = "Levante el dedo."
            ' Each image is one touch, so three touches take iVeces from 3 to 0.
            iVeces -= 1
        Else
            uru.PrintImageEllipseAt(drawHDC, x, y, 120, 150, Color.White.ToKnownColor)
        End If
        oGrafico.ReleaseHdc()
        oGrafico.Dispose()

    End Sub

    Private Sub btnSalir_Click(sender As Object, e As EventArgs) Handles btnSalir.Click

        ' The engine is ended before the form closes, matching the shutdown done on the
        ' failed-load paths.
        uru.EndEngine()
        Me.Close()
    End Sub

    Private Sub uru_OnFingerTouching(sender As Object, e As EventArgs) Handles uru.OnFingerTouching
        lblImage.Visible = True
    End Sub

    Private Sub uru_OnFingerLeaving(sender As Object, e As EventArgs) Handles uru.OnFingerLeaving
        Dim x As Integer
        ' The DoEvents loop keeps the image shown a little longer while the window keeps handling
        ' messages.
        For x = 0 To 150000
            Application.DoEvents()
        Next
        lblImage.Visible = False
        ' Example: after the first touch iVeces is 2, so the user is asked to touch again; after
        ' the third it is 0 and no prompt appears.
        If bEnrolando And iVeces > 0 Then
            lblStatus.Text = "Apoye el dedo una vez mas"
        End If
    End Sub


    ''' <summary>
    ''' Switches the engine to algorithm version 9 and shows it in the title; version 10 is handled
    ''' the same way below.
    ''' </summary>
    Private Sub rbAlgoritmo9_CheckedChanged(sender As Object, e As EventArgs) Handles rbAlgoritmo9.CheckedChanged
        If rbAlgoritmo9.Checked Then
            uru.FPEngineVersion = "9"
            Me.Text = "Dispositivo URU inicializado. Version: " & uru.FPEngineVersion
        End If
    End Sub

    Private Sub rbAlgoritmo10_CheckedChanged(sender As Object, e As EventArgs) Handles rbAlgoritmo10.CheckedChanged
        If rbAlgoritmo10.Checked Then
            uru.FPEngineVersion = "10"
            Me.Text = "Dispositivo URU inicializado. Version: " & uru.FPEngineVersion
        End If
    End Sub
   
End Class
End Namespace
