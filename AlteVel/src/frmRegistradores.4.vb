' Saves and deletes registradores from the form and writes an audit row for each change.
' pGrabarRegistrador checks the form controls in a fixed order and copies them into the shared
' oRegistrador object. It then calls fAltaRegistrador or fModificarRegistrador, chosen by
' oRegistrador.Operacion, writes the audit row and, for the two Chekin models, queues a state
' command. pBorrarRegistrador deletes either every checked row of lvRegistradores or the record
' currently shown in oRegistrador, auditing each deletion. Both routines share the oCNX
' connection, open it when it is closed, and end by reloading the list and resetting the controls;
' the small handlers check or uncheck all list items or forward menu clicks.
Imports System.Data.OleDb

Namespace AlteVel
Partial Public Class frmRegistradores
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each failed check shows a message, focuses the control at fault and exits before
    ''' oRegistrador is changed. The stored object therefore stays as it was, and the user can
    ''' correct the field and save again.
    ''' </summary>
    Private Sub pGrabarRegistrador()

        Dim lngResultado As Integer
        Dim auditoria As New cAuditoria
        ' One command object serves both the audit insert and the later insert into comandos.
        Dim cmdAuditoria As New OleDbCommand
        Dim tagAuditoria As String
        auditoria.Usuario = oUsuarioLogueado.id
        ' Fecha is taken once, so the audit row carries the time the save began, not the time the
        ' row is written.
        auditoria.Fecha = Now

        auditoria.Funcion = "Registradores"
        ' Antes is built before any form value is copied into oRegistrador, so it records the
        ' previous state. Despues is built later with the same layout, so the two strings can be
        ' compared field by field.
        auditoria.Antes = "Des: " & oRegistrador.Descripcion & ", Bor: " & oRegistrador.Borrar & ", Mod: " & oRegistrador.Modelo & ", Num: " & oRegistrador.Numero _
            & ", Act: " & oRegistrador.Activo & ", Arch: " & oRegistrador.Archivo & ", Fec: " & oRegistrador.Fecha & ", TCom: " & oRegistrador.TipoComunicacion _
            & ", IP: " & oRegistrador.IP & ", PRed: " & oRegistrador.TCP & ", COM: " & oRegistrador.serie & ", Vel: " & oRegistrador.Velocidad & ", Est: " & oRegistrador.Estado


        'VALIDACIONES!
        If oRegistrador.Operacion = 0 Then
            ' Operacion 0 means neither new nor edit is in progress, so nothing is checked or
            ' saved.
            MessageBox.Show("Debe editar al registrador antes de grabar")
        Else
            If txtDescripcion.Text = "" Then
                MessageBox.Show("No puede dejar en blanco la descripcion.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtDescripcion.Select()
                Exit Sub
            End If

            ' Descripcion is limited to 30 characters; on overflow its text is selected so that
            ' typing replaces it.
            If txtDescripcion.Text.Length > 30 Then
                MessageBox.Show("El campo descripcion acepta hasta 30 caracteres. Reingrese", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtDescripcion.Select()
                txtDescripcion.SelectAll()
                Exit Sub
            End If

            If txtNumero.Text = "" Then
                MessageBox.Show("No puede dejar en blanco el numero de reloj.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtNumero.Select()
                Exit Sub
            End If
            ' The clock number allows at most 3 characters; only its length is checked here, not
            ' whether it is numeric.
            If txtNumero.Text.Length > 3 Then
                MessageBox.Show("El campo numer admite hasta 3 cifras. Reingrese", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtNumero.Select()
                txtNumero.SelectAll()
                Exit Sub
            End If

            If cbModelo.Text = "Elija" Then
                MessageBox.Show("Debe elegir el modelo de reloj.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cbModelo.Select()
                Exit Sub
            Else
                ' Only these five model texts pass, so any free text typed into the combo is
                ' rejected.
                If cbModelo.Text <> "OPTUM" And cbModelo.Text <> "ZK - BW" And cbModelo.Text <> "ZK - TFT" And cbModelo.Text <> "Chekin II" And cbModelo.Text <> "Chekin XXI" Then
                    MessageBox.Show("Modelo de registrador incorrecto. Verifique.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cbModelo.Select()
                    Exit Sub
                End If
            End If

            If cbTipoComunicacion.Text = "Elija" Then
                MessageBox.Show("Debe elegir el tipo de comunicacion.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cbTipoComunicacion.Select()
                Exit Sub
            Else
                ' Only Serie, Ethernet and USB pass; the mapping to stored numbers below covers
                ' exactly these three.
                If cbTipoComunicacion.Text <> "Serie" And cbTipoComunicacion.Text <> "Ethernet" And cbTipoComunicacion.Text <> "USB" Then
                    MessageBox.Show("Error en el tipo de comunicacion. Reingrese.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cbTipoComunicacion.Select()
                    Exit Sub
                End If
            End If

            ' The IP address and the TCP port are required only when the type is Ethernet.
            If txtIP.Text = "" And cbTipoComunicacion.Text = "Ethernet" Then
                MessageBox.Show("Debe setear la direccion IP del reloj.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtIP.Select()
                Exit Sub
            End If

            If txtTCP.Text = "" And cbTipoComunicacion.Text = "Ethernet" Then
                MessageBox.Show("Debe setear el puerto TCP para la comunicacion del reloj.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtTCP.Select()
                Exit Sub
            End If

            ' This numeric check runs for every communication type, so a Serie or USB clock also
            ' needs a numeric value in txtTCP; an empty box fails it.
            If Not IsNumeric(txtTCP.Text) Then
                MessageBox.Show("El campo Puerto TCP tiene un valor incorrecto.", "Verifique", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtTCP.Select()
                txtTCP.SelectAll()
                Exit Sub
            End If

            If cbModelo.Text = "Elija" Or cbModelo.Text = "" Then
                MessageBox.Show("Debe elegir el modelo de reloj.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cbModelo.Select()
                Exit Sub
            End If

            ' Port and speed are required only for Serie; an empty text counts the same as the
            ' Elija placeholder.
            If (cbSerie.Text = "Elija" Or cbSerie.Text = "") And cbTipoComunicacion.Text = "Serie" Then
                MessageBox.Show("Debe elegir el puerto serie del reloj.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cbSerie.Select()
                Exit Sub
            End If

            If (cbVelocidad.Text = "Elija" Or cbVelocidad.Text = "") And cbTipoComunicacion.Text = "Serie" Then
                MessageBox.Show("Debe elegir la velocidad serie del  reloj.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cbVelocidad.Select()
                Exit Sub
            End If
            ' Only OPTUM and the two Chekin models require a state; the ZK models may be saved
            ' without one.
            If cbModelo.Text = "OPTUM" Or cbModelo.Text = "Chekin II" Or cbModelo.Text = "Chekin XXI" Then
                If (cbEstado.Text = "" Or cbEstado.Text = "Elija") Then
                    MessageBox.Show("Debe elegir el estado del registrador.", "Edicion de registrador", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cbEstado.Select()
                    Exit Sub
                End If
            End If

            'Todo correcto. Se investiga que hayan cambios!
            'completo los datos del reloj
            oRegistrador.Descripcion = txtDescripcion.Text
            ' Trim(" ") strips spaces only; tabs and other whitespace stay.
            oRegistrador.Numero = txtNumero.Text.Trim(" ")

            ' Maps the text shown in the combo to the model constant stored in
            ' oRegistrador.Modelo.
            Select Case cbModelo.Text
                Case "OPTUM"
                    oRegistrador.Modelo = mOPTUM
                Case "ZK - BW"
                    oRegistrador.Modelo = mBW
                Case "ZK - TFT"
                    oRegistrador.Modelo = mTFT
                Case "Chekin II"
                    oRegistrador.Modelo = mCHK2
                Case "Chekin XXI"
                    oRegistrador.Modelo = mCHK3
                Case "Punto de Entrada"
                    oRegistrador.Modelo = mPE
            End Select


            ' Communication types are stored as 1 for Serie, 2 for Ethernet and 3 for USB. For
            ' Serie the IP box is cleared first, so oRegistrador.IP is saved empty.
            If cbTipoComunicacion.Text = "Serie" Then
                oRegistrador.TipoComunicacion = 1
                txtIP.Text = ""
            ElseIf cbTipoComunicacion.Text = "Ethernet" Then
                oRegistrador.TipoComunicacion = 2
            ElseIf cbTipoComunicacion.Text = "USB" Then
                oRegistrador.TipoComunicacion = 3
            End If

            ' Port, serial port, speed, key and file are copied as raw text whatever the
            ' communication type.
            oRegistrador.IP = Trim(txtIP.Text)
            oRegistrador.TCP = txtTCP.Text
            oRegistrador.serie = cbSerie.Text
            oRegistrador.Velocidad = cbVelocidad.Text
            oRegistrador.Clave = txtClave.Text
            oRegistrador.Archivo = txtArchivo.Text


            If chkActivo.Checked Then
                oRegistrador.Activo = True
            Else
                oRegistrador.Activo = False
            End If

            If oRegistrador.CambioClave = True Then
                auditoria.Despues += "; Hubo cambio de clave"
            End If

            ' Estacion holds the agente id found by station name; single quotes in the name are
            ' doubled so the SQL literal stays valid.
            oRegistrador.Estacion = fBuscarID("select id_agente as id from agente  where estacion = '" & Replace(cbEstacion.Text, "'", "''") & "'", oCNX)

            oRegistrador.Estado = fCodigoEstado(cbEstado.Text)


            ' Despues is rebuilt from the updated object after Estado is resolved, so it shows the
            ' values being written.
            auditoria.Despues = "Des: " & oRegistrador.Descripcion & ", Bor: " & oRegistrador.Borrar & ", Mod: " & oRegistrador.Modelo & ", Num: " & oRegistrador.Numero _
                & ", Act: " & oRegistrador.Activo & ", Arch: " & oRegistrador.Archivo & ", Fec: " & oRegistrador.Fecha & ", TCom: " & oRegistrador.TipoComunicacion _
                & ", IP: " & oRegistrador.IP & ", PRed: " & oRegistrador.TCP & ", COM: " & oRegistrador.serie & ", Vel: " & oRegistrador.Velocidad & ", Est: " & oRegistrador.Estado

            oRegistrador.ActualizarFechaHora = chkActualizarFechaHora.Checked
            If chkEsLector.Checked Then
                oRegistrador.EsLector = "S"
            Else
                oRegistrador.EsLector = "N"
            End If
            ' Operacion 1 means a new record; any other nonzero value is handled as an edit.
            If oRegistrador.Operacion = 1 Then
                auditoria.Operacion = "Alta"
                ' A new record has no previous state, so Antes is emptied.
                auditoria.Antes = ""
                ' A positive result is the new id. It is kept in oRegistrador so that the comandos
                ' row queued below refers to this clock.
                lngResultado = fAltaRegistrador(oCNX, oRegistrador)
                If lngResultado > 0 Then
                    oRegistrador.IDRegistrador = lngResultado
                    MessageBox.Show("Se ha realizado el alta del registrador correctamente.", "Alta exitosa", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    pMostrarRegistrador()
                Else
                    ' -6 marks a duplicate description and -7 a duplicate IP. The early Exit Sub
                    ' skips the audit, the command row and the reset of Operacion, so the form
                    ' stays in new mode for correction.
                    If lngResultado = -6 Then
                        MessageBox.Show("No se puede realizar el alta por que la descripcion ya existe", "Descripcion duplicada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtDescripcion.Select()
                        txtDescripcion.SelectAll()
                        Exit Sub
                    End If
                    If lngResultado = -7 Then
                        MessageBox.Show("No se puede realizar el alta por que la direccion IP ingresada ya existe", "Direccion IP duplicada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtIP.Select()
                        txtIP.SelectAll()
                        Exit Sub
                    End If
                    If lngResultado = -11 Then
                        MessageBox.Show("Error desconocidio")
                    End If
                End If
            Else
                auditoria.Operacion = "Edicion"
                ' For edits, 0 means success, and -6 and -7 have the same meaning and the same
                ' early exit as for new records.
                lngResultado = fModificarRegistrador(oCNX, oRegistrador)

                If lngResultado = 0 Then
                    MessageBox.Show("Se han actualizado los datos del registrador", "Confirmacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If lngResultado = -6 Then
                        MessageBox.Show("No se pueden actualizar los datos por que la descripcion ya existe", "Descripcion duplicada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtDescripcion.Select()
                        txtDescripcion.SelectAll()
                        Exit Sub
                    End If
                    If lngResultado = -7 Then
                        MessageBox.Show("No se pueden actualizar los datos por que la direccion IP ingresada ya existe", "Direccion IP duplicada", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtIP.Select()
                        txtIP.SelectAll()
                        Exit Sub
                    End If
                End If
            End If

            ' Opens the shared connection if it is closed; any exception raised while opening it
            ' is swallowed here.
            Try
                cmdAuditoria.Connection = oCNX
                If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            Catch ex As Exception
            End Try


            ' An audit row is written only when oRegistrador.Cambio is set and the save returned
            ' zero or a positive id.
            If oRegistrador.Cambio = True And lngResultado >= 0 Then
                Try
                    ' The date and the user go straight into the SQL text; the other four values
                    ' are positional ? parameters. OleDb ignores parameter names and binds by
                    ' order, so the AddWithValue calls must stay in column order: funcion, antes,
                    ' despues, operacion. If(x, "") turns Nothing into an empty string.
                    cmdAuditoria.CommandText = "insert into auditoria (aud_fecha, aud_idusuario, aud_funcion, aud_antes, aud_despues , aud_operacion) values ('" & auditoria.Fecha & "', " _
                        & auditoria.Usuario & ",?,?,?,?)"
                    cmdAuditoria.Parameters.Clear()
                    cmdAuditoria.Parameters.AddWithValue("@funcion", If(auditoria.Funcion, ""))
                    cmdAuditoria.Parameters.AddWithValue("@antes", If(auditoria.Antes, ""))
                    cmdAuditoria.Parameters.AddWithValue("@despues", If(auditoria.Despues, ""))
                    cmdAuditoria.Parameters.AddWithValue("@operacion", If(auditoria.Operacion, ""))

                    cmdAuditoria.ExecuteNonQuery()
                Catch e As Exception
                    MessageBox.Show("Rutina de auditoria en grabacion de feriados. cmd: " & cmdAuditoria.CommandText)
                End Try
            End If
            ' Cambio is cleared whether or not the audit row was written, so the next save starts
            ' with no pending change.
            oRegistrador.Cambio = False

            tagAuditoria = ""
            ' For the two Chekin models a comandos row is queued with a one-character code taken
            ' from Estado: 1 gives "3", 2 gives "6", 3 gives "R", and any other value leaves it
            ' empty. For example, Estado 2 on a Chekin XXI inserts cmd_comando '6' for that
            ' clock's id.
            If oRegistrador.Modelo = mCHK2 Or oRegistrador.Modelo = mCHK3 Then
                If oRegistrador.Estado = 1 Then
                    tagAuditoria = "3"
                End If
                If oRegistrador.Estado = 2 Then
                    tagAuditoria = "6"
                End If
                If oRegistrador.Estado = 3 Then
                    tagAuditoria = "R"
                End If
                ' The four audit parameters are still attached to the reused command, so they are
                ' cleared before this insert, which has no parameters.
                cmdAuditoria.Parameters.Clear()
                cmdAuditoria.CommandText = "INSERT INTO comandos (cmd_idreloj,cmd_comando, cmd_descripcion) values (" & oRegistrador.IDRegistrador & ",'" & tagAuditoria & "','Estado registrador')"
                cmdAuditoria.ExecuteNonQuery()
            End If

            ' Setting Operacion back to 0 ends the edit session, so a repeated save is refused
            ' until new or edit is chosen again.
            oRegistrador.Operacion = 0
            ' The list is reloaded with the clocks Load shows.
            pCargarListaRegistradores(fSQLRegistradores() & " ORDER BY descripcion", lvRegistradores)
            ' The list is rebuilt first; then the selection and the detail fields are refreshed,
            ' and the controls are disabled and re-enabled by the two helpers in that order.
            pSeleccionarRegistrador(False)
            pMostrarRegistrador()
            pInhabilitarControles()
            pHabilitarControles()
        End If
    End Sub
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

    End Sub

    Private Sub NuevoToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles cmNuevo.Click
        pNuevoRegistrador()
    End Sub

    ''' <summary>
    ''' The context menu and the toolbar edit item both go to pEditarRegistrador.
    ''' </summary>
    Private Sub EditarToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles cmEditar.Click
        pEditarRegistrador()
    End Sub

    Private Sub EditarToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsmEditar.Click
        pEditarRegistrador()
    End Sub

    ''' <summary>
    ''' Checks every item in lvRegistradores. When more than one item is checked, pBorrarRegistrador
    ''' deletes all checked items.
    ''' </summary>
    Private Sub NuevoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NuevoToolStripMenuItem.Click

        Dim i As Integer
        For i = 0 To lvRegistradores.Items.Count - 1
            lvRegistradores.Items(i).Checked = True
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every item in lvRegistradores.
    ''' </summary>
    Private Sub EditarToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles EditarToolStripMenuItem1.Click
        Dim i As Integer
        For i = 0 To lvRegistradores.Items.Count - 1
            lvRegistradores.Items(i).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Disables the controls and leaves edit mode, so a later save is refused.
    ''' </summary>
    Private Sub btnCancelar_Click(sender As Object, e As EventArgs)
        pInhabilitarControles()
        oRegistrador.Operacion = 0
    End Sub

    ''' <summary>
    ''' Checks every list item, like the menu handler above.
    ''' </summary>
    Private Sub ToolStripLabel4_Click(sender As Object, e As EventArgs) Handles ToolStripLabel4.Click
        Dim i As Integer
        For i = 0 To lvRegistradores.Items.Count - 1
            lvRegistradores.Items(i).Checked = True
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every list item.
    ''' </summary>
    Private Sub ToolStripLabel5_Click(sender As Object, e As EventArgs) Handles ToolStripLabel5.Click
        Dim i As Integer
        For i = 0 To lvRegistradores.Items.Count - 1
            lvRegistradores.Items(i).Checked = False
        Next
    End Sub


    ''' <summary>
    ''' Only shows panelLimpiarDatos; nothing is deleted here.
    ''' </summary>
    Private Sub btnBorrar_Click(sender As Object, e As EventArgs) Handles btnBorrar.Click
        panelLimpiarDatos.Visible = True
    End Sub


    ''' <summary>
    ''' Deletes rows from reloj and audits each one. With two or more checked items, every checked
    ''' row is deleted after one confirmation. Otherwise the confirmation names oRegistrador and
    ''' deletes that record.
    ''' </summary>
    Private Sub pBorrarRegistrador()
        'hago lo mismo que en pborrarequipo. Veo si necesito borrar varios relojes o solo uno
        Dim cmd As New OleDbCommand
        Dim i As Integer
        ' j counts the rows actually deleted; it decides the final message and whether the list is
        ' reloaded.
        Dim j As Integer
        Dim fin As Boolean
        Dim auditoria As New cAuditoria
        auditoria.Usuario = oUsuarioLogueado.id
        auditoria.Fecha = Now
        auditoria.Funcion = "Registradores"
        auditoria.Operacion = "Baja"

        Try
            cmd.Connection = oCNX
            ' Opens the shared connection if it is closed; an OleDbException raised while opening
            ' is ignored.
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
        Catch ex As OleDbException
        End Try

        If lvRegistradores.CheckedIndices.Count > 1 Then
            If MessageBox.Show("Hay mas de un  registrador seleccionad. Realmente desdea eliminarlos a todos?", "Baja de registrador", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                Exit Sub
            Else

                i = 0
                j = 0
                fin = False
                ' Items are removed in place, so i advances only when the current item stays;
                ' after a removal the next item has shifted into position i. Example: with A and B
                ' checked and C not, i=0 removes A, i=0 removes B, and i=0 skips C to i=1. That
                ' passes the last index, 0, and ends the loop with j=2.
                While Not fin
                    If lvRegistradores.Items(i).Checked = True Then
                        Dim quitado As Boolean = False
                        ' oRegistrador is overwritten with each checked row's id from the first
                        ' column and description from the second, to build the delete and the
                        ' audit text.
                        oRegistrador.IDRegistrador = lvRegistradores.Items(i).Text
                        oRegistrador.Descripcion = lvRegistradores.Items(i).SubItems(1).Text
                        Try

                            ' Parameters are cleared on each pass because the previous pass's
                            ' audit insert left four parameters on the shared command.
                            cmd.Parameters.Clear()
                            cmd.CommandText = "delete from reloj where id_reloj = " & oRegistrador.IDRegistrador
                            ' The item is removed and audited only if the delete affected a row;
                            ' otherwise the item stays and the loop moves past it.
                            If cmd.ExecuteNonQuery > 0 Then
                                j = j + 1
                                lvRegistradores.Items(i).Remove()
                                quitado = True

                                auditoria.Antes = "Id: " & oRegistrador.IDRegistrador & "; " & "Des: " & oRegistrador.Descripcion

                                ' The same positional layout as the save audit: the order of
                                ' parameters must match the column order.
                                cmd.CommandText = "insert into auditoria (aud_fecha, aud_idusuario, aud_funcion, aud_antes, aud_despues , aud_operacion) values ('" & auditoria.Fecha & "', " _
                                & auditoria.Usuario & ",?,?,?,?)"
                                cmd.Parameters.AddWithValue("@funcion", If(auditoria.Funcion, ""))
                                cmd.Parameters.AddWithValue("@antes", If(auditoria.Antes, ""))
                                cmd.Parameters.AddWithValue("@despues", If(auditoria.Despues, ""))
                                cmd.Parameters.AddWithValue("@operacion", If(auditoria.Operacion, ""))

                                cmd.ExecuteNonQuery()
                            End If
                        Catch e As OleDbException
                            ' An OleDb error on one row is reported, and the loop goes on with the
                            ' next item.
                            MessageBox.Show("Error en la rutina de borrado de registrador. Detalle: " & e.Message)
                        End Try
                        If Not quitado Then i += 1
                    Else
                        i += 1
                    End If

                    If i > (lvRegistradores.Items.Count - 1) Then fin = True
                End While
            End If

        Else
            ' With zero or one checked item, the record currently held in oRegistrador is deleted
            ' after OK.
            If MessageBox.Show("Realmente desea borrar al registrador" & oRegistrador.Descripcion & ".", "Baja de registrador", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                Try
                    cmd.CommandText = "delete from reloj where id_reloj = " & oRegistrador.IDRegistrador
                    If cmd.ExecuteNonQuery > 0 Then
                        j = j + 1

                        auditoria.Antes = "Id: " & oRegistrador.IDRegistrador & "; " & "Des: " & oRegistrador.Descripcion
                        cmd.CommandText = "insert into auditoria (aud_fecha, aud_idusuario, aud_funcion, aud_antes, aud_despues , aud_operacion) values ('" & auditoria.Fecha & "', " _
                        & auditoria.Usuario & ",?,?,?,?)"
                        cmd.Parameters.AddWithValue("@funcion", If(auditoria.Funcion, ""))
                        cmd.Parameters.AddWithValue("@antes", If(auditoria.Antes, ""))
                        cmd.Parameters.AddWithValue("@despues", If(auditoria.Despues, ""))
                        cmd.Parameters.AddWithValue("@operacion", If(auditoria.Operacion, ""))

                        cmd.ExecuteNonQuery()
                    End If
                Catch ex As OleDbException
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End If
        ' The list is reloaded only if at least one row was deleted; if the list is then empty,
        ' the detail controls are cleared instead of showing a record.
        If j > 0 Then
            If j > 1 Then
                MessageBox.Show("Se han eliminado " & j & " registradores.", "Baja de registrador", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Se ha borrado correctamente al registrador", "Baja exitosa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' The list is reloaded with the clocks Load shows.
            pCargarListaRegistradores(fSQLRegistradores() & " order by descripcion", lvRegistradores)
            pSeleccionarRegistrador(True)
            If lvRegistradores.Items.Count > 0 Then
                pMostrarRegistrador()
            Else
                pLimpiarControles()
            End If
        End If
        ' Runs on every path except a refused multi-row confirmation, which exits earlier.
        pInhabilitarControles()
        pHabilitarControles()

    End Sub

End Class
End Namespace
