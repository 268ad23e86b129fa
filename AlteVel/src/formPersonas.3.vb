' Runs the person maintenance screen's events. Toolbar, menu and context-menu clicks route to the
' shared cancel, save and delete routines, and each edit field sets oPersona.Cambio when it
' changes. btnImportar loads people from a semicolon-separated text file through
' fAltaPersonaDelUsuario, then reloads the list. A clocks panel opened by btnHuellas locks the
' person list while fingerprints are enrolled, cleared from three tables, or their upload log is
' read. Photos are stored as FOTOS\<id>.jpg; a person still being added keeps the chosen path in
' sFotoNueva until it has an id.
Imports System.Data.OleDb
Imports DevComponents

Namespace AlteVel
Partial Public Class formPersonas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The cancel button shares pCancelarPersona with the menu and context-menu cancel items, so
    ''' all three behave the same.
    ''' </summary>
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        pCancelarPersona()
    End Sub

    ''' <summary>
    ''' Undoes what btnHuellas set (panel hidden, controls and list re-enabled) before closing the
    ''' form.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        panelRelojes.Visible() = False
        pHabilitarControles()
        lvPersonas.Enabled() = True
        Close()
    End Sub

    Private Sub SalirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem.Click
        Close()
    End Sub

    Private Sub tsmCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCancelar.Click, cmCancelar.Click
        pCancelarPersona()
    End Sub

    Private Sub tsmGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmGrabar.Click, cmGrabar.Click
        pGrabarPersona()
    End Sub

    Private Sub tsmBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmBorrar.Click
        pBorrarPersona()
    End Sub

    Private Sub SalirToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem1.Click
        Close()
    End Sub

    Private Sub cmBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmBorrar.Click
        pBorrarPersona()
    End Sub

    ''' <summary>
    ''' Left-pads the file number with zeros to oAsistenciaCFG.DigitosLegajo digits. For example,
    ''' with 6 digits "42" gives cantidad 4 and becomes "000042", and an empty box becomes "000000".
    ''' Longer text is left as it is. Each prepend fires txtLegajo_TextChanged, so padding alone
    ''' marks the person as changed.
    ''' </summary>
    Private Sub txtLegajo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLegajo.LostFocus
        Dim cantidad As Integer
        Dim i As Integer

        If txtLegajo.Text.Length < oAsistenciaCFG.DigitosLegajo Then
            cantidad = oAsistenciaCFG.DigitosLegajo - txtLegajo.Text.Length
            For i = 1 To cantidad
                txtLegajo.Text = "0" & txtLegajo.Text
            Next
        End If
    End Sub

    ''' <summary>
    ''' Controls are disabled on entry. Every path, including a cancelled dialog, ends at Fin, which
    ''' reloads the list and re-enables them.
    ''' </summary>
    Private Sub btnImportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportar.Click
        Dim sr As IO.StreamReader
        Dim lr() As String
        Dim marcada As String
        Dim oDialogo As New OpenFileDialog()
        Dim i As Integer
        Dim legajo As String
        Dim numero As String
        Dim nombreCompleto As String
        Dim nombre As String
        Dim apellido As String
        Dim nombreCorto As String
        Dim tarjeta As String
        Dim oNueva As persona
        pInhabilitarControles()
        oDialogo.Filter = "Archivos de texto (*.txt)" + "|*.txt| Todos los archivos (*.*)|*.*"
        oDialogo.FilterIndex = 1
        If oDialogo.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' State 0 is Closed, so the connection is opened only when needed. An open failure
                ' is reported and ends the import before the file is read.
                If oCNX.State = 0 Then
                    oCNX.Open()
                End If
            Catch ex As Exception
                MessageBox.Show("No se pudo abrir la base de datos. Error: " & ex.Message, "Rutina Importar Personas", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                GoTo Fin
            End Try
            ' Reading starts only once the connection is known to be open; i counts the inserted
            ' rows for the closing message.
            sr = New IO.StreamReader(oDialogo.FileName.ToString)
            i = 0

            While Not sr.EndOfStream
                Try
                    ' A line needs at least 12 semicolon fields (indexes 0 to 11). A shorter line
                    ' throws, and the catch below ends the whole import.
                    lr = sr.ReadLine().Split(";")

                    legajo = lr(0) 'codigo
                    numero = lr(1) 'numero
                    nombreCompleto = lr(2) 'nombre y apellido (se necesita apellido y nombre)
                    nombre = lr(7) 'nombre separado
                    ' When field 7 is empty, field 2 is split on spaces: the first word becomes
                    ' the surname and the second the name, so "PEREZ JUAN" gives Apellido "PEREZ"
                    ' and Nombre "JUAN". A one-word field 2 throws at aNombre(1) and stops the
                    ' import. When field 7 has a value, the whole of field 2 is kept as the
                    ' surname.
                    If nombre.Length = 0 Then
                        Dim aNombre() As String
                        aNombre = lr(2).Split(" ")
                        nombre = aNombre(1)
                        nombreCompleto = aNombre(0)
                    End If
                    tarjeta = lr(11) 'Tarjeta

                    ' Each line becomes a person of persona, as the screen's own save makes one:
                    ' the number is the enroll id, and the date (field 9, dd/mm/yyyy) takes the
                    ' screen's short form. Category, group, extras, schedule, sabado and
                    ' primera/ultima (fields 3 to 6, 8 and 10) have no place in persona.
                    oNueva = New persona
                    oNueva.Inicializar()
                    oNueva.Legajo = legajo
                    oNueva.Apellido = nombreCompleto
                    oNueva.Nombre = nombre
                    ' Val reads the leading digits and returns 0 for non-numeric text, so a blank
                    ' number or card field becomes 0 instead of raising an error.
                    oNueva.IDEnroll = Val(numero)
                    oNueva.Tarjeta = Val(tarjeta)
                    ' Field 9 is cut by position: characters 7 to 10 give the year, 4 to 5 the
                    ' month and 1 to 2 the day. Any other layout gives a wrong date or throws.
                    oNueva.FechaAlta = DateSerial(Mid(lr(9), 7, 4), Mid(lr(9), 4, 2), Mid(lr(9), 1, 2)).ToShortDateString
                    ' Counts only rows that were actually inserted; a duplicate is skipped.
                    If fAltaPersonaDelUsuario(oNueva) > 0 Then i = i + 1
                Catch ex As Exception
                    ' One bad line ends the import. Rows inserted before it stay in the database,
                    ' and the count message is not shown.
                    MessageBox.Show("Arhivo invalido. Error: " & ex.Message, "Rutina Importar Personas", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    sr.Close()
                    GoTo Fin
                End Try
            End While
            sr.Close()
            MessageBox.Show("Se importaron " & i & " registros", "Fin de la importacion", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
Fin:
        ' Calling the Load handler directly refreshes the person list so the imported rows appear.
        formPersonas_Load(Me, EventArgs.Empty)
        pHabilitarControles()
    End Sub

    ''' <summary>
    ''' Disabling then re-enabling returns the controls to their idle state. The operation is reset
    ''' to NULO before pMostrarPersona runs, so the screen is refilled from oPersona and unsaved
    ''' edits are dropped.
    ''' </summary>
    Private Sub pCancelarPersona()
        pInhabilitarControles()
        pHabilitarControles()
        oPersona.Operacion = Operacion.NULO
        pMostrarPersona()
    End Sub

    ''' <summary>
    ''' Each field handler that follows only raises oPersona.Cambio, the flag recording that the
    ''' displayed person was edited.
    ''' </summary>
    Private Sub txtFechaAlta_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFechaAlta.TextChanged
        oPersona.Cambio = True
    End Sub

    Private Sub txtLegajo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLegajo.TextChanged
        oPersona.Cambio = True
    End Sub

    Private Sub txtApellido_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtApellido.TextChanged
        oPersona.Cambio = True
    End Sub

    Private Sub txtNombre_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombre.TextChanged
        oPersona.Cambio = True
    End Sub

    Private Sub txtNombreCorto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNombreCorto.TextChanged
        oPersona.Cambio = True
    End Sub

    Private Sub txtIDEnroll_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIDEnroll.TextChanged
        oPersona.Cambio = True
    End Sub

    Private Sub txtTarjeta_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTarjeta.TextChanged
        oPersona.Cambio = True
    End Sub

    Private Sub cbAgrupacion1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    Private Sub cbAgrupacion2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    Private Sub cbAgrupacion3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    Private Sub dtiInicioRotacion_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    Private Sub cbCategoria_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    Private Sub chkExtras_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    Private Sub chkSabadoIngles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    Private Sub chkPrimeraUltima_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oPersona.Cambio = True
    End Sub

    ''' <summary>
    ''' While the clocks panel is visible, the person list and edit controls stay disabled, so the
    ''' selected oPersona cannot change under it. ToolStripButton2 and ToolStripButton1 undo this.
    ''' </summary>
    Private Sub btnHuellas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHuellas.Click
        panelRelojes.Visible() = True
        pInhabilitarControles()
        lvPersonas.Enabled() = False
    End Sub

    ''' <summary>Searches with the group and surname filters of the column-click query, by surname.</summary>
    Private Sub btnBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscar.Click
        ' Column index 2 is passed as if that header had been clicked, reusing the column-click
        ' query and its ordering.
        lvPersonas_ColumnClick(sender, New ColumnClickEventArgs(2))
    End Sub

    ''' <summary>Checks every clock (lblTodos) or none (lblNinguno).</summary>
    Private Sub lblTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTodos.Click, lblNinguno.Click
        For Each oItem As ListViewItem In lvRegistradores.Items
            ' Both labels share this handler: the comparison gives True for lblTodos and False for
            ' lblNinguno.
            oItem.Checked = (sender Is lblTodos)
        Next
    End Sub

    ''' <summary>Closes the clocks panel that btnHuellas opened, and the form stays open.</summary>
    Private Sub ToolStripButton2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        panelRelojes.Visible() = False
        pHabilitarControles()
        lvPersonas.Enabled() = True
    End Sub

    ''' <summary>Shows upload.log, the log the last upload wrote.</summary>
    Private Sub lblLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLog.Click
        ' The path is the application folder plus the configured oSistemaCFG.dirLog subfolder.
        MessageBox.Show(IO.File.ReadAllText(My.Application.Info.DirectoryPath & "\" & oSistemaCFG.dirLog & "\upload.log"), "upload.log", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>Enrols fingerprints of the selected person (oPersona) on the desktop reader.</summary>
    Private Sub lblEnrolar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEnrolar.Click
        FormURU.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' After confirmation, deletes the current person's rows from the three fingerprint tables,
    ''' then empties the matching in-memory lists so the redisplay agrees with the database.
    ''' </summary>
    Private Sub lblLimpiarHuellas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLimpiarHuellas.Click
        Dim oCmd As New OleDbCommand
        If MessageBox.Show("Realmente desea borrar las huellas de " & oPersona.Apellido & ", " & oPersona.Nombre & "?", "Limpiar huellas", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
        oCmd.Connection = oCNX
        For Each sTabla As String In {"huella_persona", "huella_persona_fc", "huella_persona_fpvl"}
            ' OleDb binds ? placeholders by position, so the "@id_persona" name is only a label.
            oCmd.CommandText = "delete from " & sTabla & " where id_persona = ?"
            ' The command is reused, so the parameter added on the previous pass must be cleared
            ' or a second value would be bound.
            oCmd.Parameters.Clear()
            oCmd.Parameters.AddWithValue("@id_persona", oPersona.IDPersona)
            oCmd.ExecuteNonQuery()
        Next
        ' Clearing all three lists mirrors the three deletes above; pMostrarPersona then shows the
        ' person with no fingerprints.
        oPersona.Huellas.Clear()
        oPersona.HuellasFC.Clear()
        oPersona.HuellasFPVL.Clear()
        pMostrarPersona()
    End Sub

    ''' <summary>
    ''' Stores the photo picked as FOTOS\&lt;id&gt;.jpg, the file pMostrarPersona shows. A person
    ''' being added has no id yet: the file is kept in sFotoNueva until pGrabarPersona gives one.
    ''' </summary>
    Private Sub pbCamara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbCamara.Click
        Dim oDialogo As New OpenFileDialog()
        oDialogo.Filter = "Imagenes (*.jpg;*.jpeg;*.png;*.bmp;*.gif)|*.jpg;*.jpeg;*.png;*.bmp;*.gif"
        If oDialogo.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' In add mode nothing is copied: the preview points at the original file and sFotoNueva
        ' keeps its path for the save. An existing person's photo is converted and written at
        ' once.
        If oPersona.Operacion = gEstado.eAgregar Then
            sFotoNueva = oDialogo.FileName
            pbCamara.ImageLocation = sFotoNueva
        Else
            pbCamara.ImageLocation = fGuardarFoto(oDialogo.FileName, oPersona.IDPersona)
        End If
    End Sub

    ''' <summary>
    ''' Path of the source image picked for a person being added; empty when none is pending.
    ''' </summary>
    Private sFotoNueva As String = ""

    ''' <summary>Saves the image sOrigen as FOTOS\&lt;id&gt;.jpg and returns that path.</summary>
    Private Function fGuardarFoto(ByVal sOrigen As String, ByVal iIDPersona As Integer) As String
        ' The file name is the person id, so a new photo replaces the earlier one for the same id.
        Dim sFoto As String = My.Application.Info.DirectoryPath & "\FOTOS\" & CStr(iIDPersona) & ".jpg"
        ' CreateDirectory does nothing when FOTOS already exists, so it runs on every save.
        IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\FOTOS")
        ' Any format Image.FromFile accepts is re-encoded as JPEG. Using releases the source file
        ' and closes the output even if Save throws.
        Using oFoto As Image = Image.FromFile(sOrigen), oArchivo As IO.Stream = IO.File.Create(sFoto)
            oFoto.Save(oArchivo, Imaging.ImageFormat.Jpeg)
        End Using
        Return sFoto
    End Function

End Class
End Namespace
