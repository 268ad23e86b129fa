' Lists, shows, adds, edits and deletes people in the persona table, limited to active rows of the
' configured company that belong to any group linked to the logged user. Load fills the combos,
' counts people, loads up to 500 rows with an engine-specific limit and loads the clock list.
' Selecting a row loads the shared General.oPersona from the database with its fingerprints, and
' pMostrarPersona copies it into the controls. General.oPersona.Operacion holds the mode
' (navigation, add, modify), and every mode change first disables all actions with
' pInhabilitarControles, then re-enables those the user's permissions allow. Saving and deleting
' rerun formPersonas_Load to rebuild the list and selection.
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Imaging


Namespace AlteVel
Partial Public Class formPersonas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Besides the form's Load event, pGrabarPersona and pBorrarPersona call this directly to
    ''' reload the list, the count and the clocks after a change.
    ''' </summary>
    Private Sub formPersonas_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim odrPersonas As OleDbDataReader
        Dim ocmd As New OleDbCommand
        Dim sSQL As String

        ' Disabling comes first because pHabilitarControles only turns controls on; calling it
        ' alone would leave anything enabled by an earlier mode still on.
        pInhabilitarControles()
        pHabilitarControles()
        lblLog.Visible = False

        chkHuella.Checked = True
        chkInfoUsuario.Checked = True
        chkTarjetas.Checked = True
        ' Mono lays out a toolbar text box with no width; the hosted box keeps the designer's.
        txtBuscarApellido.TextBox.MinimumSize = New Size(100, 0)

        ' The agrupacion query is filtered by company, but the grupo query is not. ColumnClick
        ' later turns the chosen grupo text back into an id to filter the list.
        General.pCargarComboTS("select descripcion  from agrupacion where fecha_baja is null and  id_empresa = " & CStr(General.oSistemaCFG.EmpresaID) & " order by descripcion", cbAgrupacion, General.oCNX)
        General.pCargarComboTS("select descripcion  from grupo where  fecha_baja is null order by descripcion", cbGrupo, General.oCNX)

        'Carga la coleccion de tipos de enroll
        cbTipoEnroll.Items.Clear()
        ' The order of these items is the stored privilege value: pGrabarPersona saves the index
        ' of the chosen text, so Fichador is 0, Enrolador 1, Administrador 2 and Supervisor 3.
        ' Reordering or inserting items changes what gets written for existing choices.
        cbTipoEnroll.Items.Add("Fichador")
        cbTipoEnroll.Items.Add("Enrolador")
        cbTipoEnroll.Items.Add("Administrador")
        cbTipoEnroll.Items.Add("Supervisor")

        ocmd.Connection = General.oCNX
        ' The shared connection is opened only if closed. ExecuteReader needs an open connection,
        ' and the same connection is reused by the list and clock loads below.
        If (General.oCNX.State = ConnectionState.Closed) Then
            General.oCNX.Open()
        End If

        'Calcular la cantidad de personas
        sSQL = "select count(id_persona) as CONT  from persona where fecha_baja is null" &
            " AND id_empresa = " & General.oSistemaCFG.EmpresaID & " AND id_persona in (" &
            "        SELECT id_persona " &
            "        FROM rel_grupo_persona" &
            "        WHERE id_grupo in (" &
            "                           SELECT id_grupo " &
            "                           FROM rel_grupo_usuario " &
            "                           WHERE id_usuario = " & General.oUsuarioLogueado.id & "))"
        ' The count uses the same filter as the list query built below: active rows of this
        ' company whose id appears in a group linked to the logged user.
        ocmd.CommandText = sSQL
        Try
            odrPersonas = ocmd.ExecuteReader
            ' The query returns one row. iTotalPersonas keeps the full count, while the label
            ' warns when it exceeds the 500-row limit applied below. For example, a count of 730
            ' shows 730 in the label and explains that only the first 500 are listed.
            While odrPersonas.Read
                Me.iTotalPersonas = odrPersonas.Item("cont")
                If odrPersonas.Item("cont") > 500 Then
                    lblPersonas.Text = "Total de personas: " & odrPersonas.Item("cont") & ". Se muestran las primeras 500 personas, use las funciones de busqueda y ordenamiento para ampliar o reducir esta cantidad."
                Else
                    lblPersonas.Text = "Total de personas: " & odrPersonas.Item("cont")
                End If
            End While
            odrPersonas.Close()
        Catch ex As Exception
            ' A failure is reported together with the command text, and Load carries on to build
            ' the list anyway.
            MessageBox.Show("Problemas al calcular la cantidad de personas. Error: " & ex.Message &
                            ". Ultimo CMD: " & ocmd.CommandText, "Calculando cantidad de persoans",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        sSQL = "SELECT "

        ' The 500-row limit is written per engine. Oracle wraps the whole query in a subselect and
        ' filters rownum outside it, so the limit applies after ORDER BY; a plain rownum filter
        ' would be evaluated before sorting. SQL-Server puts TOP 500 right after SELECT, and
        ' PostgreSQL appends LIMIT 500 after ORDER BY. Any other motorCC value gets no limit.
        If (General.oSistemaCFG.motorCC = "Oracle") Then
            sSQL = "SELECT * FROM ( SELECT "
        Else
            If (General.oSistemaCFG.motorCC = "SQL-Server") Then
                sSQL = sSQL & " TOP 500"
            End If
        End If

        ' The same column list is used by ColumnClick, and both feed General.CargarListaPersona,
        ' so a column added here belongs there too.
        sSQL = sSQL & " id_persona, id_empresa, id_tipo_persona, nombre, apellido,  tarjeta, 
                        email, foto, id_destino_sector, id_perfil_acceso, es_comensal, 
                        lista_exclusion, id_destino_empleado, empresa_visita, control_personal, control_comedor,
                        observacion, tarjeta_zk, legajo, login, clave, control_acceso, nombre_corto, tipo_privilegio_reloj,
                        clave_reloj, id_superior_inmediato "

        ' Sorting by apellido, nombre and nombre_corto gives the default alphabetical list. Under
        ' the row limit, it also decides which 500 people appear.
        sSQL = sSQL & " FROM persona 
                          WHERE fecha_baja is null 
                              AND id_empresa = " & General.oSistemaCFG.EmpresaID & " AND id_persona in (
                                      SELECT id_persona 
                                      FROM rel_grupo_persona
                                      WHERE id_grupo in (
                                                         SELECT id_grupo 
                                                         FROM rel_grupo_usuario 
                                                         WHERE id_usuario = " & General.oUsuarioLogueado.id & "))
                           ORDER BY apellido, nombre, nombre_corto"

        ' This is appended after ORDER BY, where PostgreSQL expects LIMIT.
        If (General.oSistemaCFG.motorCC = "PostgreSQL") Then
            sSQL = sSQL & " LIMIT 500 "
        End If

        If (General.oSistemaCFG.motorCC = "Oracle") Then
            ' This closes the subselect opened for Oracle at the start of the query.
            sSQL = sSQL & " ) WHERE rownum <= 500"
        End If

        ' Focusing the list and then selecting with bItmFocused True loads the focused row. If
        ' nothing has focus, it loads row 0 into General.oPersona, and pMostrarPersona then fills
        ' the controls.
        General.CargarListaPersona(sSQL, Me.lvPersonas, General.oCNX)
        Me.lvPersonas.Select()
        pSeleccionarPersona(True)
        pMostrarPersona()

        ' The clocks shown are active ones of this company with id above 0, assigned to the logged
        ' user, belonging to this station's agent and of the listed tipo_reloj ids.
        sSQL = "SELECT id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, 
                         descripcion, velocidad, touch, activo, filtro, puerto_serie, 
                         ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, 
                         archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, 
                         mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, 
                         estado_default, clave_comunicacion,  id_tipo_acceso_reloj, 
                         tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia
                    FROM reloj
                    WHERE fecha_baja is null 
                                 AND id_reloj in (SELECT id_reloj FROM rel_reloj_usuario WHERE id_usuario = " & General.oUsuarioLogueado.id & ")
                                 AND id_agente = " & General.oComunicacionCFG.Estacion & "
                                 AND id_reloj > 0 
                                 AND id_empresa = " & General.oSistemaCFG.EmpresaID & " 
                                 AND id_tipo_reloj in (8,7,11,12,13)"
        ' Only one flag set to S narrows the list: attendance only keeps es_lector N, access only
        ' keeps es_lector S. Both S, both N or any other values leave es_lector unfiltered.
        If General.oComunicacionCFG.SoloAsistencia = "S" And General.oComunicacionCFG.SoloAccesos = "N" Then
            sSQL = sSQL & " and es_lector = 'N'"
        Else
            If General.oComunicacionCFG.SoloAsistencia = "N" And General.oComunicacionCFG.SoloAccesos = "S" Then
                sSQL = sSQL & " and es_lector = 'S'"
            End If
        End If

        sSQL = sSQL & "  order by descripcion"
        General.pCargarListaRegistradoresDwn(sSQL, lvRegistradores)

    End Sub

    ''' <summary>
    ''' Clicking one of the first seven column headers reruns the query sorted by that column.
    ''' Unlike Load, it applies no row limit, and it adds the grupo combo and surname search
    ''' filters. Clicks on higher columns do nothing.
    ''' </summary>
    Private Sub lvPersonas_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvPersonas.ColumnClick
        Dim iGrupoID As Long
        Dim sSQL As String

        'Si se presionó encima de la cabecera:
        If (e.Column <= 6) Then
            sSQL = "SELECT id_persona, id_empresa, id_tipo_persona, nombre, apellido,  tarjeta, 
                               email, foto, id_destino_sector, id_perfil_acceso, es_comensal, 
                              lista_exclusion, id_destino_empleado, empresa_visita, control_personal, control_comedor,
                              observacion, tarjeta_zk, legajo, login, clave, control_acceso, nombre_corto, tipo_privilegio_reloj,
                              clave_reloj, id_superior_inmediato
                            FROM persona
                    WHERE fecha_baja is null and id_empresa = " & General.oSistemaCFG.EmpresaID
            If (Me.cbGrupo.Text.Length > 0) Then
                ' The group is looked up by its description with quotes doubled, then used to keep
                ' only persons in rel_grupo_persona for that id.
                iGrupoID = General.fBuscarID("select id_grupo as id from grupo where descripcion = '" & Replace(Me.cbGrupo.Text, "'", "''") & "'", General.oCNX)
                sSQL = sSQL & " and id_persona in (select id_persona from rel_grupo_persona where id_grupo = " & iGrupoID & ")"
            End If
            ' This is a case-insensitive substring match on the surname: typing gar adds
            ' upper(apellido) like '%GAR%'.
            If (Me.txtBuscarApellido.Text.Length > 0) Then sSQL = sSQL & " and upper(apellido) like '%" & Replace(Me.txtBuscarApellido.Text.ToUpper, "'", "''") & "%'"
            ' The logged user's group restriction is always added, so sorting never shows people
            ' that Load would hide.
            sSQL = sSQL & " And id_persona In (Select id_persona
                                         From rel_grupo_persona
                                         Where id_grupo In (Select id_grupo
                                                            From rel_grupo_usuario
                                                            Where id_usuario = " & General.oUsuarioLogueado.id & "))"

            ' Each column index maps to one sort. For example, column 3 sorts by nombre then
            ' apellido, and column 6 by tarjeta_zk.
            If (e.Column = 0) Then sSQL = sSQL & " order by id_persona"
            If (e.Column = 1) Then sSQL = sSQL & " order by legajo"
            If (e.Column = 2) Then sSQL = sSQL & " order by apellido, nombre"
            If (e.Column = 3) Then sSQL = sSQL & " order by nombre, apellido"
            If (e.Column = 4) Then sSQL = sSQL & " order by nombre_corto"
            If (e.Column = 5) Then sSQL = sSQL & " order by tarjeta"
            If (e.Column = 6) Then sSQL = sSQL & " order by tarjeta_zk"

            General.CargarListaPersona(sSQL, Me.lvPersonas, General.oCNX)
        End If
    End Sub

    Private Sub lvPersonas_DoubleClick(sender As Object, e As System.EventArgs) Handles lvPersonas.DoubleClick
        ' A double-click goes straight into edit mode for the person already loaded by the
        ' selection.
        pEditarPersona()
    End Sub

    Private Sub lvPersonas_ItemSelectionChanged(sender As Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvPersonas.ItemSelectionChanged
        ' Every selection change reloads the person from the database and returns to navigation
        ' mode. Any add or edit in progress is left without saving.
        pSeleccionarPersona(True)
        pMostrarPersona()
        General.oPersona.Operacion = gEstado.eNavegacion
        pInhabilitarControles()
        pHabilitarControles()
    End Sub

    Private Sub MarcarTodasToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MarcarTodasToolStripMenuItem.Click, lblTodas.Click
        Dim n As Integer

        ' Checks every row. pBorrarPersona deletes the checked rows when more than one is checked.
        For n = 0 To Me.lvPersonas.Items.Count - 1
            Me.lvPersonas.Items(n).Checked = True
        Next

    End Sub

    Private Sub MarcarNingunaToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles MarcarNingunaToolStripMenuItem.Click, lblNinguna.Click
        Dim n As Integer

        For n = 0 To Me.lvPersonas.Items.Count - 1
            Me.lvPersonas.Items(n).Checked = False
        Next
    End Sub

    Private Sub NuevaPersonaToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsmNueva.Click
        pNuevaPersona()
    End Sub

    Private Sub pNuevaPersona()
        ' The add mode is what makes pGrabarPersona insert instead of update.
        General.oPersona.Operacion = gEstado.eAgregar
        pLimpiarControles()
        ' The dd/MM/yyyy format is already ten characters long, so Mid keeps the whole date.
        txtFechaAlta.Text = Mid(Format(Now(), "dd/MM/yyyy"), 1, 10)
        dtiFechaAlta.Value = Now()
        ' The photo path is cleared so a photo picked for an earlier new person is not saved with
        ' this one.
        sFotoNueva = ""
        Dim sSilueta As String = My.Application.Info.DirectoryPath & "\FOTOS\silueta.gif"
        ' The placeholder is assigned only when it differs, for the same reason given in
        ' pMostrarPersona.
        If Me.pbCamara.ImageLocation <> sSilueta Then Me.pbCamara.ImageLocation = sSilueta
        pInhabilitarControles()
        pHabilitarControlesEdicion()
    End Sub

    ''' <summary>
    ''' Loads the person for a list row into General.oPersona. With bItmFocused True it uses the
    ''' focused row, or row 0 when FocusedItem is Nothing and the access throws. With False it
    ''' searches for the row whose text equals the current IDPersona and selects it, which is how
    ''' pGrabarPersona returns to the saved person. If no row matches, iItem stays 0 and the first
    ''' row is loaded. An empty list sets IDPersona to -1.
    ''' </summary>
    Public Sub pSeleccionarPersona(ByVal bItmFocused As Boolean)
        Dim i As Integer
        Dim iItem As Integer

        If (Me.lvPersonas.Items.Count > 0) Then
            If bItmFocused Then
                Try
                    iItem = Me.lvPersonas.FocusedItem.Index
                Catch ex As NullReferenceException
                    iItem = 0
                End Try
            Else
                For i = 0 To Me.lvPersonas.Items.Count - 1
                    If (Me.lvPersonas.Items(i).Text = General.oPersona.IDPersona) Then
                        iItem = Me.lvPersonas.Items(i).Index
                        Me.lvPersonas.Items(iItem).Selected = True
                    End If
                Next i
            End If
            If (iItem >= 0) Then
                'Busca a la persona seleccionada y la carga en la variable de sesión oPersona:
                General.oPersona.IDPersona = Me.lvPersonas.Items(iItem).Text
                ' General.oPersona is replaced by the object fBuscarPersona returns, so anything
                ' set on the old object, such as the id assigned above, only survives if that
                ' function carries it.
                General.oPersona = General.fBuscarPersona(General.oPersona.IDPersona, General.oCNX, General.oSistemaCFG)
                'Recupera la/s huella/s:
                General.oPersona.Huellas = General.fBuscarHuellas(General.oPersona.IDPersona, General.oCNX)
                General.oPersona.HuellasFC = General.fBuscarHuellasFC(General.oPersona.IDPersona, General.oCNX)
                General.oPersona.HuellasFPVL = General.fBuscarHuellasFPVL(General.oPersona.IDPersona, General.oCNX)
            End If
        Else
            General.oPersona.IDPersona = -1
        End If
    End Sub

    Public Sub pMostrarPersona()
        ' With an id of -1 (empty list) nothing is written, and the controls keep whatever they
        ' showed before.
        If (General.oPersona.IDPersona >= 0) Then
            Me.txtIDPersona.Text = General.oPersona.IDPersona
            Me.txtLegajo.Text = General.oPersona.Legajo
            Me.txtApellido.Text = General.oPersona.Apellido
            Me.txtNombre.Text = General.oPersona.Nombre
            Me.txtNombreCorto.Text = General.oPersona.NombreCorto

            ' An enroll id of zero or less is shown as a blank box, not as 0.
            If (General.oPersona.IDEnroll <= 0) Then
                Me.txtIDEnroll.Text = ""
            Else
                Me.txtIDEnroll.Text = General.oPersona.IDEnroll
            End If
            Me.txtTarjeta.Text = General.oPersona.Tarjeta
            Try
                ' The dates are strings. An empty string leaves the picker as it was, and a value
                ' that won't convert throws into the message below. The fields after this block
                ' are still filled.
                If (General.oPersona.FechaAlta <> "") Then Me.dtiFechaAlta.Text = General.oPersona.FechaAlta

                If (General.oPersona.FechaBaja <> "") Then Me.dtiFechaBaja.Value = General.oPersona.FechaBaja
            Catch ex As Exception
                MessageBox.Show("Se detectaron problemas con las fecha de alta y/0 baja. Verifique.", "Control de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' cbTipoEnroll shows the text for the stored privilege; the index of that text is what
            ' pGrabarPersona saves back.
            Me.cbTipoEnroll.Text = fTipoMsgEnroll(General.oPersona.PrivilegioReloj)     'Muestra el texto de tipo de acceso del usuario
            'Carga la foto:
            Dim sFoto As String = My.Application.Info.DirectoryPath & "\FOTOS\" & CStr(General.oPersona.IDPersona) & ".jpg"
            ' Photos are files named by person id with a .jpg extension in the FOTOS folder under
            ' the application directory. A person without a file shows the silhouette.
            If Not System.IO.File.Exists(sFoto) Then sFoto = My.Application.Info.DirectoryPath & "\FOTOS\silueta.gif"
            ' Set only when it changes: under Mono a second load that starts before the first ends
            ' throws, and a selection change shows the same person twice.
            If Me.pbCamara.ImageLocation <> sFoto Then Me.pbCamara.ImageLocation = sFoto

            ' The label is built piece by piece. For example, two ZK fingerprints, one FPVL, none
            ' FC and a ZK face give "Huellas  ZK: 2 FPVL: 1. Rostro ZK".
            Me.lblHuellas.Text = "Sin huellas. "
            If (General.oPersona.Huellas.Count > 0 Or General.oPersona.HuellasFC.Count > 0 Or General.oPersona.HuellasFPVL.Count > 0) Then Me.lblHuellas.Text = "Huellas "
            If (General.oPersona.Huellas.Count > 0) Then Me.lblHuellas.Text &= " ZK: " & General.oPersona.Huellas.Count
            If (General.oPersona.HuellasFPVL.Count > 0) Then Me.lblHuellas.Text &= " FPVL: " & General.oPersona.HuellasFPVL.Count
            If (General.oPersona.HuellasFC.Count > 0) Then Me.lblHuellas.Text &= " FC: " & General.oPersona.HuellasFC.Count

            If (General.oPersona.iFacelen > 0 Or General.oPersona.iFacelenFC > 0 Or General.oPersona.iFacelenVL > 0) Then
                Me.lblHuellas.Text &= ". Rostro "
                If (General.oPersona.iFacelen > 0) Then Me.lblHuellas.Text &= "ZK"
                If (General.oPersona.iFacelenFC > 0) Then Me.lblHuellas.Text &= " FC"
                If (General.oPersona.iFacelenVL > 0) Then Me.lblHuellas.Text &= " VL"

            Else
                Me.lblHuellas.Text &= ". Sin rostros"
            End If
        End If
    End Sub

    Public Sub pLimpiarControles()
        ' Resets the edit fields. Enroll id and tarjeta become "0", which Val reads as 0 on save,
        ' and the enroll type becomes index 0. The date pickers and photo are left untouched.
        Me.txtIDPersona.Text = ""
        Me.txtLegajo.Text = ""
        Me.txtApellido.Text = ""
        Me.txtNombre.Text = ""
        Me.txtNombreCorto.Text = ""
        Me.txtIDEnroll.Text = "0"
        Me.txtTarjeta.Text = "0"
        Me.txtFechaAlta.Text = ""
        Me.cbTipoEnroll.Text = "Fichador"
    End Sub

    Private Sub NuevaPersonaToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles cmNueva.Click
        pNuevaPersona()
    End Sub

    ''' <summary>
    ''' Stores the person on screen in persona: fAltaPersona for a new one (who joins the groups of
    ''' the logged user, the groups the list shows) and fModificarPersona for an edit. A duplicate
    ''' keeps the edit open; otherwise the list is reloaded as Load reads it, on the saved person.
    ''' </summary>
    Private Sub pGrabarPersona()
        Dim iRet As Integer
        ' Copies the controls into General.oPersona. Val turns a blank or non-numeric enroll id or
        ' card into 0.
        General.oPersona.Legajo = txtLegajo.Text
        General.oPersona.Apellido = txtApellido.Text
        General.oPersona.Nombre = txtNombre.Text
        General.oPersona.NombreCorto = txtNombreCorto.Text
        General.oPersona.IDEnroll = Val(txtIDEnroll.Text)
        General.oPersona.Tarjeta = Val(txtTarjeta.Text)
        General.oPersona.FechaAlta = dtiFechaAlta.Text
        ' A type text typed in that is not one of the four items gives IndexOf -1.
        General.oPersona.PrivilegioReloj = cbTipoEnroll.Items.IndexOf(cbTipoEnroll.Text)
        If General.oPersona.Operacion = gEstado.eAgregar Then
            iRet = fAltaPersonaDelUsuario(General.oPersona)
            If iRet > 0 Then General.oPersona.IDPersona = iRet
            ' The photo is saved only after the insert returned an id, because the photo file is
            ' named by that id.
            If iRet > 0 And sFotoNueva <> "" Then fGuardarFoto(sFotoNueva, iRet)
        Else
            iRet = General.fModificarPersona(General.oCNX, General.oPersona, True)
        End If
        Select Case iRet
            ' Each duplicate code gets its own message. The form stays in edit mode so the user
            ' can correct the field and save again.
            Case eApynom : MessageBox.Show("Ya existe una persona con ese apellido y nombre.", "Apellido y nombre duplicados", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case eNombreCorto : MessageBox.Show("Ya existe una persona con ese nombre corto.", "Nombre corto duplicado", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case eTarjeta : MessageBox.Show("Ya existe una persona con esa tarjeta.", "Tarjeta duplicada", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case eIDEnroll : MessageBox.Show("Ya existe una persona con ese ID enroll.", "ID enroll duplicado", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case eLEGAJO : MessageBox.Show("Ya existe una persona con ese legajo.", "Legajo duplicado", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Select
        If iRet < eOK Then Exit Sub
        ' The id is kept aside because Load selects the focused row and overwrites
        ' General.oPersona. After the reload, pSeleccionarPersona(False) finds the saved person's
        ' row by this id.
        iRet = General.oPersona.IDPersona
        formPersonas_Load(Me, EventArgs.Empty)
        General.oPersona.IDPersona = iRet
        pSeleccionarPersona(False)
        pInhabilitarControles()
        pHabilitarControles()
        ' The mode is set on the object just loaded by pSeleccionarPersona, since that call
        ' replaced General.oPersona.
        General.oPersona.Operacion = gEstado.eNavegacion
        pMostrarPersona()
    End Sub

    ''' <summary>
    ''' Adds a person with fAltaPersona and joins them to the groups of the logged user, the groups
    ''' the list shows. Returns what fAltaPersona returns: the new id, or a negative e* code.
    ''' </summary>
    Private Function fAltaPersonaDelUsuario(ByVal oNueva As persona) As Integer
        Dim ocmd As New OleDbCommand
        Dim iRet As Integer = General.fAltaPersona(General.oCNX, oNueva, True)
        If iRet > 0 Then
            ocmd.Connection = General.oCNX
            ' One insert-select copies every group of the logged user. A user in groups 3 and 7
            ' gives the new id rows for both. Without these rows the new person would fail the
            ' group filter and never appear in the list. OleDb binds ? parameters by position, not
            ' by name, so the two AddWithValue calls must stay in this order.
            ocmd.CommandText = "insert into rel_grupo_persona (id_grupo, id_persona) select id_grupo, ? from rel_grupo_usuario where id_usuario = ?"
            ocmd.Parameters.AddWithValue("@id_persona", iRet)
            ocmd.Parameters.AddWithValue("@id_usuario", General.oUsuarioLogueado.id)
            ocmd.ExecuteNonQuery()
        End If
        Return iRet
    End Function

    Private Sub EditarPersonaToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles cmEditar.Click
        pEditarPersona()
    End Sub

    Private Sub EditarPersonaToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles tsmEditar.Click
        pEditarPersona()
    End Sub

    Private Sub pEditarPersona()
        ' Edit mode makes pGrabarPersona update instead of insert. The edit panel opens only for
        ' users with full control over personas.
        General.oPersona.Operacion = gEstado.eModificar
        pInhabilitarControles()
        pHabilitarControlesEdicion()
        ' Cambio is cleared when editing starts.
        General.oPersona.Cambio = False

    End Sub

    Private Sub btnSalir_Click(sender As System.Object, e As System.EventArgs)
        Close()
    End Sub

    Private Sub btnBorrar_Click(sender As System.Object, e As System.EventArgs)
        pBorrarPersona()
    End Sub

    Private Sub btnCancelar_Click(sender As System.Object, e As System.EventArgs)
        pInhabilitarControles()
        General.oPersona.Operacion = gEstado.eNavegacion
    End Sub

    ''' <summary>
    ''' Deletes people and writes one auditoria row per deleted person, all sharing the date
    ''' captured at the start. More than one checked row takes the loop path. One checked row or
    ''' none takes the single path, which deletes the person currently loaded in General.oPersona.
    ''' </summary>
    Private Sub pBorrarPersona()
        Dim ocmd As New OleDbCommand
        Dim iItem As Integer, iBorrados As Integer
        Dim bBorrarPersona As Boolean
        Dim oAuditoria As New cAuditoria

        oAuditoria.Usuario = General.oUsuarioLogueado.id
        oAuditoria.Fecha = Now()
        oAuditoria.Funcion = "Personas"
        oAuditoria.Operacion = "Baja"

        ' If opening fails, the exception is dropped, and the delete commands below raise their
        ' own OleDbException, which is caught and shown there.
        Try
            ocmd.Connection = General.oCNX
            If (General.oCNX.State = ConnectionState.Closed) Then
                General.oCNX.Open()
            End If
        Catch ex As OleDb.OleDbException

        End Try

        If (lvPersonas.CheckedIndices.Count > 1) Then
            If (MessageBox.Show("Hay mas de una persona seleccionada. Realmente desdea eliminarlas a todas?", "Baja de personas", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then Exit Sub
            iItem = 0
            iBorrados = 0
            bBorrarPersona = False
            ' The index advances only when the current row is not removed, because removing a row
            ' shifts the later rows down into the same index. For example, with rows 0 to 3 and
            ' rows 1 and 2 checked: row 1 is deleted, index 1 now holds old row 2, which is
            ' deleted; index 1 then holds old row 3, which is unchecked, so the index moves to 2,
            ' past the last row, and the loop ends.
            Do Until bBorrarPersona
                If (lvPersonas.Items(iItem).Checked) Then
                    ' The id and sub-items 1 to 3 (legajo, apellido, nombre) are read from the row
                    ' only to build the audit text.
                    General.oPersona.IDPersona = lvPersonas.Items(iItem).Text
                    General.oPersona.Legajo = lvPersonas.Items(iItem).SubItems(1).Text
                    General.oPersona.Apellido = lvPersonas.Items(iItem).SubItems(2).Text
                    General.oPersona.Nombre = lvPersonas.Items(iItem).SubItems(3).Text
                    Try
                        ocmd.CommandText = "delete from persona where id_persona = " & General.oPersona.IDPersona
                        ' A delete that affects no rows skips the row, so the loop does not try it
                        ' again.
                        If (ocmd.ExecuteNonQuery > 0) Then
                            iBorrados = iBorrados + 1
                            lvPersonas.Items(iItem).Remove()

                            oAuditoria.Antes = "Id: " & General.oPersona.IDPersona & "; Leg: " & General.oPersona.Legajo & "; AyN: " & General.oPersona.Apellido & " " & General.oPersona.Nombre
                            ocmd.CommandText = "insert into auditoria (aud_fecha, aud_idusuario, aud_funcion, aud_antes, aud_despues , aud_operacion) values ('" & oAuditoria.Fecha & "', " &
                                oAuditoria.Usuario & ",'" & oAuditoria.Funcion & "','" & Replace(oAuditoria.Antes, "'", "''") & "','" & oAuditoria.Despues & "','" & oAuditoria.Operacion & "')"
                            ocmd.ExecuteNonQuery()

                            'Borra las marcaciones de la persona y la/s huella/s:
                            ocmd.CommandText = "delete from resultados where res_idpersona = " & General.oPersona.IDPersona
                            ocmd.ExecuteNonQuery()

                            ocmd.CommandText = "delete from huella where id_persona = " & General.oPersona.IDPersona
                            ocmd.ExecuteNonQuery()
                        Else
                            iItem = iItem + 1
                        End If
                    Catch ex As OleDb.OleDbException
                        MessageBox.Show(ex.Message)
                        ' After an error, the index moves past the row only if that row is still
                        ' there. Otherwise the loop would retry the same failing row without end.
                        If (iItem < lvPersonas.Items.Count) Then
                            If (lvPersonas.Items(iItem).Text = General.oPersona.IDPersona) Then iItem = iItem + 1
                        End If
                    End Try
                Else
                    iItem = iItem + 1
                End If
                If (iItem > lvPersonas.Items.Count - 1) Then bBorrarPersona = True
            Loop
        Else
            ' The confirmation names the person in General.oPersona, not any checked row.
            If (MessageBox.Show("Realmente desea borrar a la persona " & General.oPersona.Apellido & ", " & General.oPersona.Nombre & " (Legajo: " & General.oPersona.Legajo & ")", "Confirmacion de borrado", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel) Then Exit Sub
            Try
                ocmd.CommandText = "delete from persona where id_persona = " & General.oPersona.IDPersona
                If (ocmd.ExecuteNonQuery > 0) Then
                    iBorrados = iBorrados + 1
                    oAuditoria.Antes = "Id: " & General.oPersona.IDPersona & "; Leg: " & General.oPersona.Legajo & "; AyN: " & General.oPersona.Apellido & " " & General.oPersona.Nombre
                    ocmd.CommandText = "insert into auditoria (aud_fecha, aud_idusuario, aud_funcion, aud_antes, aud_despues , aud_operacion) values ('" & oAuditoria.Fecha & "', " &
                                oAuditoria.Usuario & ",'" & oAuditoria.Funcion & "','" & Replace(oAuditoria.Antes, "'", "''") & "','" & oAuditoria.Despues & "','" & oAuditoria.Operacion & "')"
                    ocmd.ExecuteNonQuery()

                    'Borra las marcaciones de la persona:
                    ocmd.CommandText = "delete from resultados where res_idpersona = " & General.oPersona.IDPersona
                    ocmd.ExecuteNonQuery()
                End If
            Catch ex As OleDb.OleDbException
                MessageBox.Show(ex.Message)
            End Try
        End If

        If (iBorrados > 0) Then
            If (iBorrados > 1) Then
                MessageBox.Show("Se han eliminado " & iBorrados & " personas.", "Baja de personas", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Se ha borrado correctamente a la persona", "Baja exitosa", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Reloading refocuses the list. If the list is now empty, the fields are cleared
            ' instead of shown.
            formPersonas_Load(Me, EventArgs.Empty)
            pSeleccionarPersona(True)
            If (Me.lvPersonas.Items.Count > 0) Then
                pMostrarPersona()
            Else
                pLimpiarControles()
            End If
        End If

    End Sub

    Private Sub pInhabilitarControles()
        ' Turns off every edit and menu action, but not the fingerprint buttons. The caller then
        ' re-enables whatever the new mode and permissions allow.
        Me.txtIDPersona.Enabled = False
        panelEdicion.Enabled = False

        btnGrabar.Enabled = False
        btnCancelar.Enabled = False
        btnNuevo.Enabled = False
        btnBorrar.Enabled = False
        btnImportar.Enabled = False

        tsmGrabar.Enabled = False
        tsmCancelar.Enabled = False
        tsmNueva.Enabled = False
        tsmBorrar.Enabled = False
        tsmEditar.Enabled = False

        cmEditar.Enabled = False
        cmGrabar.Enabled = False
        cmBorrar.Enabled = False
        cmCancelar.Enabled = False
        cmNueva.Enabled = False
    End Sub

    Private Sub pHabilitarControlesEdicion()
        ' Only full control over personas opens the edit panel and the save and cancel actions.
        ' For other users the call leaves them disabled, so edit mode has no effect on screen.
        If General.oUsuarioLogueado.PermisoPersonas = gePermiso.FullControl Then
            panelEdicion.Enabled = True

            btnGrabar.Enabled = True
            btnCancelar.Enabled = True
            tsmGrabar.Enabled = True
            tsmCancelar.Enabled = True
            cmCancelar.Enabled = True
            cmGrabar.Enabled = True
        End If
        'Parche/solucion para saber que Enrollador usa la ID:
        If (General.sPRODUCTO = "Belnezo XXI") Then
            btnImportar.Enabled = False
        End If
        ' Focus goes back to the list.
        lvPersonas.Select()
    End Sub

    Private Sub pHabilitarControles()
        ' The navigation actions (new, delete, edit, import) depend on the personas permission,
        ' and the three fingerprint buttons on the upload permission.
        If General.oUsuarioLogueado.PermisoPersonas = gePermiso.FullControl Then
            btnNuevo.Enabled = True
            btnBorrar.Enabled = True
            btnImportar.Enabled = True

            tsmNueva.Enabled = True
            tsmBorrar.Enabled = True
            tsmEditar.Enabled = True

            cmEditar.Enabled = True
            cmBorrar.Enabled = True
            cmNueva.Enabled = True
        End If
        If General.oUsuarioLogueado.PermisoUpload = gePermiso.FullControl Then
            btnHuellas.Enabled = True
            btnSubirHuellas.Enabled = True
            btnBorrarHuellas.Enabled = True
        End If


        If (General.sPRODUCTO = "Belnezo XXI") Then btnImportar.Enabled = False
        ' This last step enables btnSubirHuellas for every user, whatever PermisoUpload holds.
        btnSubirHuellas.Enabled = True
    End Sub

    Private Sub ToolStripButton4_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles btnNuevo.Click
        pNuevaPersona()
    End Sub

    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles btnGrabar.Click
        ' Save goes through pGrabarPersona, which inserts or updates depending on the current
        ' Operacion.
        pGrabarPersona()
    End Sub

    Private Sub ToolStripButton3_Click(sender As System.Object, e As System.EventArgs) Handles btnBorrar.Click
        ' Deletes the checked rows when more than one is checked, otherwise the selected person.
        pBorrarPersona()
    End Sub


End Class
End Namespace
