' Shows the clock records of the reloj table for the configured station, the company and the
' logged user, and lets the user search, sort, view and start editing them. Load fills the combos
' and calls fSQLRegistradores, and pCargarListaRegistradores fills lvRegistradores.
' pSeleccionarRegistrador then reloads the chosen row into the shared oRegistrador through oCNX,
' and pMostrarRegistrador copies it into the edit controls. Commands are always reset by
' pInhabilitarControles first, after which pHabilitarControles or pHabilitarControlesEdicion turn
' some back on, depending on PermisoRegistradores and the record's model. oComunicacionCFG flags
' SoloAsistencia and SoloAccesos shape both the list query and the model filter combo.
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports DevComponents.DotNetBar
Imports System.Windows.Forms.Screen

Namespace AlteVel
Partial Public Class frmRegistradores
    Inherits System.Windows.Forms.Form

    Private Sub frmRegistradores_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String

        ' Mono lays out a toolbar text box with no width; the hosted box keeps the designer's.
        txtDato.TextBox.MinimumSize = New Size(132, 0)

        ' The combos are filled before the list loads and the first record is shown, so texts that
        ' pMostrarRegistrador later writes, such as "Sin Estacion", match items that already
        ' exist.
        Me.cbBuscarPor.Items.Clear()
        Me.cbBuscarPor.Items.Add("Numero")
        Me.cbBuscarPor.Items.Add("Descripcion")
        Me.cbBuscarPor.Items.Add("Modelo")
        Me.cbBuscarPor.Items.Add("Tipo comunicacion")
        Me.cbBuscarPor.Items.Add("Direccion IP")

        Me.tscbModelos.Items.Clear()
        If oComunicacionCFG.SoloAsistencia = "N" And oComunicacionCFG.SoloAccesos = "N" Then
            Me.tscbModelos.Items.Add("Biometricos asistencia")
            Me.tscbModelos.Items.Add("Lector biometrico")
            Me.tscbModelos.Items.Add("Todos biometricos")
            Me.tscbModelos.Items.Add("Todos")
            Me.tscbModelos.Text = "Todos biometricos"
        End If
        If oComunicacionCFG.SoloAsistencia = "S" Then
            Me.tscbModelos.Items.Add("Biometricos asistencia")
        End If
        If oComunicacionCFG.SoloAccesos = "S" Then
            Me.tscbModelos.Items.Add("Lector biometrico")
        End If

        Me.cbTipoComunicacion.Items.Clear()
        Me.cbTipoComunicacion.Items.Add("Serie")
        Me.cbTipoComunicacion.Items.Add("Ethernet")
        Me.cbTipoComunicacion.Items.Add("USB")

        Me.cbModelo.Items.Clear()
        Me.cbModelo.Items.Add("OPTUM")
        Me.cbModelo.Items.Add("ZK - BW")
        Me.cbModelo.Items.Add("ZK - TFT")
        Me.cbModelo.Items.Add("Chekin II")
        Me.cbModelo.Items.Add("Chekin XXI")
        Me.cbModelo.Text = "Elija"

        Me.cbEstado.Items.Clear()
        Me.cbEstado.Items.Add("Habilitado")
        Me.cbEstado.Items.Add("Inhabilitado")
        Me.cbEstado.Items.Add("Por accesos")

        Me.cbVelocidad.Items.Clear()
        Me.cbVelocidad.Items.Add("9600")
        Me.cbVelocidad.Items.Add("115200")

        Me.cbSerie.Items.Clear()
        Dim i As Integer
        ' Adds the nine fixed port names COM1 through COM9.
        For i = 1 To 9
            Me.cbSerie.Items.Add("COM" & i)
        Next

        ' Lists the company's stations that have no fecha_baja, sorted by name. "Sin Estacion" is
        ' appended last and is shown when a clock's station lookup returns empty text.
        Call pCargarCombo("SELECT  estacion AS descripcion FROM agente WHERE id_empresa = " & oSistemaCFG.EmpresaID & " AND fecha_baja IS NULL ORDER BY estacion", Me.cbEstacion, oCNX)
        Me.cbEstacion.Items.Add("Sin Estacion")

        ' ORDER BY is appended last because every WHERE condition must come before it.
        s = fSQLRegistradores() & "  order by descripcion"
        Call pCargarListaRegistradores(s, Me.lvRegistradores)

        ' At load there may be no focused row, in which case pSeleccionarRegistrador falls back to
        ' row 0, so the first listed clock is shown.
        pSeleccionarRegistrador(True)

        ' An empty list leaves oRegistrador as it was, so the controls are cleared instead of
        ' showing stale data.
        If lvRegistradores.Items.Count > 0 Then
            Call pMostrarRegistrador()
        Else
            Call pLimpiarControles()
        End If

        ' The order matters: everything is disabled first, and then only what the permission and
        ' model allow is re-enabled. Reversing the two calls would leave every command disabled.
        Call pInhabilitarControles()
        Call pHabilitarControles()
    End Sub

    ''' <summary>
    ''' The clocks the screen lists, without ORDER BY: live clocks (no fecha_baja) of this station
    ''' and company with id_reloj > 0 and type 8, 7, 11, 12 or 13, linked to the logged user in
    ''' rel_reloj_usuario. Load, the column sort and the reloads after save and delete use it.
    ''' </summary>
    Private Function fSQLRegistradores() As String
        Dim s As String
        s = "SELECT id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, 
                         descripcion, velocidad, touch, activo, filtro, puerto_serie, 
                         ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, 
                         archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, 
                         mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, 
                         estado_default, clave_comunicacion, id_tipo_acceso_reloj, 
                         tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia, es_enrolador
                  FROM reloj 
                  WHERE fecha_baja is null AND id_agente = " & oComunicacionCFG.Estacion & " AND id_reloj > 0 AND id_empresa = " & oSistemaCFG.EmpresaID & " AND id_tipo_reloj in (8,7,11,12,13)
                          AND  id_reloj In (SELECT id_reloj
                                            FROM rel_reloj_usuario
                                            WHERE id_usuario = " & oUsuarioLogueado.id & ")"

        ' An es_lector condition is added only when exactly one flag is "S". With both "N" or both
        ' "S", readers and non-readers are both listed. The condition is appended after the
        ' closing parenthesis of the subquery, so it restricts the outer query.
        If oComunicacionCFG.SoloAsistencia = "S" And oComunicacionCFG.SoloAccesos = "N" Then
            s = s & " And es_lector = 'N'"
        End If

        If oComunicacionCFG.SoloAsistencia = "N" And oComunicacionCFG.SoloAccesos = "S" Then
            s = s & " and es_lector = 'S'"
        End If
        Return s
    End Function

    ''' <summary>
    ''' Assigning txtIP in code also raises this handler. That is why pNuevoRegistrador and
    ''' pEditarRegistrador reset Cambio to False only after they fill the controls.
    ''' </summary>
    Private Sub TextBoxX5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIP.TextChanged
        oRegistrador.Cambio = True
    End Sub


    Private Sub ExpandablePanel1_MarkupLinkClick(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.MarkupLinkClickEventArgs)

    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub panelPersonas_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Sorting runs a new query rather than sorting the rows in place. It reapplies the current
    ''' search from cbBuscarPor and txtDato so the list keeps its filter. Clicks on columns beyond 4
    ''' do nothing.
    ''' </summary>
    Private Sub lvRegistradores_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvRegistradores.ColumnClick
        Dim s As String

        If e.Column = 0 Or e.Column = 1 Or e.Column = 2 Or e.Column = 3 Or e.Column = 4 Then
            s = fSQLRegistradores()
            If Me.tscbModelos.Text = "Solo ZK" Then
                s = s & " and id_tipo_reloj in (8,7)"
            End If

            If Me.cbBuscarPor.Text = "Numero" Then
                ' Doubling single quotes keeps typed text inside the SQL literal, so d'a becomes
                ' 'd''a'. The surrounding % signs make it a contains match.
                s = s & " and id_fabrica like '%" & Me.txtDato.Text.Replace("'", "''") & "%'"
            ElseIf Me.cbBuscarPor.Text = "Descripcion" Then
                s = s & " and descripcion like '%" & Me.txtDato.Text.Replace("'", "''") & "%'"
            ElseIf Me.cbBuscarPor.Text = "Tipo comunicacion" Then
                ' Here the variable is a String, so an assigned 1 becomes "1". When nothing
                ' matches, the query compares against ''. The second If runs last, so "SERIE TCP"
                ' yields "2".
                Dim tipocomunicacion_ As String = ""
                If Me.txtDato.Text.ToUpper Like "*SERIE*" Then tipocomunicacion_ = 1
                If Me.txtDato.Text.ToUpper Like "*ETH*" Or Me.txtDato.Text.ToUpper Like "*TCP*" Or Me.txtDato.Text.ToUpper Like "*IP*" Then tipocomunicacion_ = 2
                s = s & " and id_tipo_comunicacion = '" & tipocomunicacion_ & "'"
            ElseIf Me.cbBuscarPor.Text = "Direccion IP" Then
                s = s & " and ip_tcp  like '%" & Me.txtDato.Text.Replace("'", "''") & "%'"
            End If

            If e.Column = 0 Then
                s = s & " order by id_reloj"
            ElseIf e.Column = 1 Then
                s = s & " order by descripcion"
            ElseIf e.Column = 2 Then
                s = s & " order by id_fabrica"
            ElseIf e.Column = 3 Then
                s = s & " order by id_tipo_reloj"
            ElseIf e.Column = 4 Then
                s = s & " order by ip_tcp"
            End If

            Call pCargarListaRegistradores(s, Me.lvRegistradores)
        End If
    End Sub

    ''' <summary>
    ''' A double-click or a selection change reloads the record from the database rather than
    ''' reading the list row, and then recomputes which commands apply to that record's model.
    ''' </summary>
    Private Sub lvRegistradores_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvRegistradores.MouseDoubleClick
        pSeleccionarRegistrador(True)
        pMostrarRegistrador()
        pInhabilitarControles()
        pHabilitarControles()
    End Sub

    Private Sub lvRegistradores_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvRegistradores.SelectedIndexChanged
        pSeleccionarRegistrador(True)
        pMostrarRegistrador()
        pInhabilitarControles()
        pHabilitarControles()
    End Sub
    ''' <summary>
    ''' With bItmFocused True, the focused row is used, and row 0 is used when FocusedItem is
    ''' Nothing and raises. With False, the row whose first-column text equals
    ''' oRegistrador.IDRegistrador is looked up and selected. If none matches, iIndex keeps its
    ''' default 0. If several match, the last one wins. An empty list leaves oRegistrador untouched.
    ''' </summary>
    Private Sub pSeleccionarRegistrador(ByVal bItmFocused As Boolean)
        Dim iIndex As Integer
        Dim i As Integer
        If Me.lvRegistradores.Items.Count > 0 Then
            If bItmFocused Then
                Try
                    iIndex = Me.lvRegistradores.FocusedItem.Index
                Catch ex As System.NullReferenceException
                    iIndex = 0
                End Try
            Else
                For i = 0 To Me.lvRegistradores.Items.Count - 1
                    If Me.lvRegistradores.Items(i).Text = oRegistrador.IDRegistrador Then
                        iIndex = Me.lvRegistradores.Items(i).Index
                        Me.lvRegistradores.Items(i).Selected = True
                    End If
                Next
            End If
            ' The list row's first-column text is the id. oRegistrador is then replaced by
            ' whatever fBuscarRegistrador returns for that id.
            oRegistrador.IDRegistrador = Me.lvRegistradores.Items.Item(iIndex).Text
            oRegistrador = fBuscarRegistrador(oRegistrador.IDRegistrador, oCNX)
        End If

    End Sub
    ''' <summary>
    ''' Copies oRegistrador into the controls. A TipoComunicacion other than 1, 2 or 3 leaves
    ''' cbTipoComunicacion showing the previous record's text.
    ''' </summary>
    Private Sub pMostrarRegistrador()
        Me.txtID.Text = oRegistrador.IDRegistrador
        Me.txtDescripcion.Text = oRegistrador.Descripcion
        Me.txtNumero.Text = oRegistrador.Numero
        Me.txtIP.Text = oRegistrador.IP
        Me.txtTCP.Text = oRegistrador.TCP
        If oRegistrador.TipoComunicacion = 1 Then
            Me.cbTipoComunicacion.Text = "Serie"
        ElseIf oRegistrador.TipoComunicacion = 2 Then
            Me.cbTipoComunicacion.Text = "Ethernet"
        ElseIf oRegistrador.TipoComunicacion = 3 Then
            Me.cbTipoComunicacion.Text = "USB"
        End If

        ' Modelo is compared as a string code. For example, "8" shows "ZK - BW", an item of
        ' cbModelo. Codes such as "4" or "11" show text that has no matching list item, and any
        ' unlisted code shows "Otro Modelo".
        Select Case oRegistrador.Modelo
            Case "8"
                Me.cbModelo.Text = "ZK - BW"
            Case "7"
                Me.cbModelo.Text = "ZK - TFT"
            Case "1"
                Me.cbModelo.Text = "OPTUM"
            Case "2"
                Me.cbModelo.Text = "Chekin II"
            Case "9"
                Me.cbModelo.Text = "Chekin XXI"
            Case "4"
                Me.cbModelo.Text = "TEMPUS"
            Case "3"
                Me.cbModelo.Text = "RUGBY"
            Case "5"
                Me.cbModelo.Text = "Punto de Entrada"
            Case "11"
                Me.cbModelo.Text = "Cronos FC"
            Case "12"
                Me.cbModelo.Text = "Cronos FP"
            Case "13"
                Me.cbModelo.Text = "Cronos VL"
            Case Else
                Me.cbModelo.Text = "Otro Modelo"
        End Select

        Me.cbSerie.Text = oRegistrador.serie
        Me.cbVelocidad.Text = oRegistrador.Velocidad
        Me.txtClave.Text = oRegistrador.Clave
        Me.txtArchivo.Text = oRegistrador.Archivo
        If oRegistrador.Activo = True Then
            chkActivo.Checked = True
        Else
            chkActivo.Checked = False
        End If
        ' The station name is read from agente by id. An empty result is replaced by "Sin
        ' Estacion" on the next line.
        Me.cbEstacion.Text = fBuscarDescripcion("select estacion as descripcion from agente where id_agente = " & oRegistrador.Estacion, oCNX)
        If Me.cbEstacion.Text.Length = 0 Then Me.cbEstacion.Text = "Sin Estacion"
        Me.cbEstado.Text = fTextoEstado(oRegistrador.Estado)
        Me.chkActualizarFechaHora.Checked = oRegistrador.ActualizarFechaHora
        ' EsLector and esEnrolador hold "S" or "N" text. Any value other than "S" leaves the box
        ' unchecked.
        If oRegistrador.EsLector = "S" Then
            chkEsLector.Checked = True
        Else
            chkEsLector.Checked = False
        End If
        If oRegistrador.esEnrolador = "S" Then
            chkEsEnrolador.Checked = True
        Else
            chkEsEnrolador.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Builds its own query instead of calling fSQLRegistradores, because the type restriction
    ''' depends on tscbModelos. Search conditions are added first, then the user-link subquery, and
    ''' ORDER BY last.
    ''' </summary>
    Private Sub btnBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscar.Click
        Dim s As String
        s = "SELECT id_reloj, id_empresa, id_agente, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, 
                         descripcion, velocidad, touch, activo, filtro, puerto_serie, 
                         ip_tcp, puerto_tcp, modelo_modem, telefono_modem, archivo_reg, 
                         archivo_mascara, actualizar_hora, envia_reg_mail, envia_reg_ftp, 
                         mail_destino, ftp_login, ftp_clave, domingo_uno, controla_permanencia, 
                         estado_default, clave_comunicacion, id_tipo_acceso_reloj, 
                         tiempo_acceso, es_lector, id_reloj_asoc, reloj_asistencia, es_enrolador
                   FROM reloj
                   WHERE fecha_baja is null AND id_agente = " & oComunicacionCFG.Estacion & " AND id_reloj > 0 AND id_empresa = " & oSistemaCFG.EmpresaID
        If oComunicacionCFG.SoloAsistencia = "S" And oComunicacionCFG.SoloAccesos = "N" Then
            s = s & " and es_lector = 'N'"
        End If
        If oComunicacionCFG.SoloAsistencia = "N" And oComunicacionCFG.SoloAccesos = "S" Then
            s = s & " and es_lector = 'S'"
        End If

        If oComunicacionCFG.SoloAccesos = "N" And oComunicacionCFG.SoloAsistencia = "N" Then
            If (tscbModelos.Text = "Todos biometricos") Then s = s & " and id_tipo_reloj in (8,7,11,12,13)"
            If (tscbModelos.Text = "Lector biometrico") Then s = s & " and id_tipo_reloj in (8,7,11,12,13) and es_lector = 'S'"
            If (tscbModelos.Text = "Biometricos asistencia") Then s = s & " and id_tipo_reloj in (8,7,11,12,13) and es_lector = 'N'"
        End If
        If cbBuscarPor.Text = "Numero" Then
            s = s & " and id_fabrica like '%" & txtDato.Text.Replace("'", "''") & "%'"
        ElseIf cbBuscarPor.Text = "Descripcion" Then
            s = s & " and descripcion like '%" & txtDato.Text.Replace("'", "''") & "%'"
        ElseIf cbBuscarPor.Text = "Tipo comunicacion" Then
            ' Text containing none of the patterns leaves 0 here, so the query compares against '0'.
            Dim tipocomunicacion_ As Integer = 0
            If txtDato.Text.ToUpper Like "*SERIE*" Then tipocomunicacion_ = 1
            If txtDato.Text.ToUpper Like "*ETH*" Or txtDato.Text.ToUpper Like "*TCP*" Or txtDato.Text.ToUpper Like "*IP*" Then tipocomunicacion_ = 2
            s = s & " and  id_tipo_comunicacion = '" & tipocomunicacion_ & "'"
        ElseIf cbBuscarPor.Text = "Modelo" Then
            ' Text containing none of BW, TFT or ZK adds no model condition.
            If txtDato.Text.ToUpper Like "*BW*" Then s = s & " and id_tipo_reloj = " & 8
            If txtDato.Text.ToUpper Like "*TFT*" Then s = s & " and id_tipo_reloj = " & 7
            If txtDato.Text.ToUpper Like "*ZK*" Then s = s & " and  (id_tipo_reloj = " & 8 & " or id_tipo_reloj = " & 7 & ")"

        ElseIf cbBuscarPor.Text = "Direccion IP" Then
            s = s & " and  ip_tcp like  '%" & txtDato.Text.Replace("'", "''") & "%'"
        End If
        ' Every condition is joined with AND, so the subquery's position among them does not
        ' change the result. It only has to come before ORDER BY.
        s = s & " AND  id_reloj In (SELECT id_reloj
                                            FROM rel_reloj_usuario
                                            WHERE id_usuario = " & oUsuarioLogueado.id & ")"
        s = s & " order by descripcion"
        Call pCargarListaRegistradores(s, Me.lvRegistradores)
    End Sub
    ''' <summary>
    ''' Prepares the controls for a new record with Ethernet defaults. The serial port and speed
    ''' combos are disabled because they do not apply to Ethernet. Operacion 1 marks the shared
    ''' record as new, while pEditarRegistrador uses 2.
    ''' </summary>
    Private Sub pNuevoRegistrador()
        Me.txtID.Text = ""
        Me.txtDescripcion.Text = ""
        Me.txtNumero.Text = ""
        Me.txtIP.Text = "192.168.1.230"
        Me.txtTCP.Text = "4370"
        Me.cbTipoComunicacion.Text = "Ethernet"
        Me.cbSerie.Enabled = False
        Me.cbModelo.SelectedIndex = -1
        Me.cbModelo.Text = "Elija"
        Me.cbSerie.Text = "COM1"
        Me.cbVelocidad.Text = "115200"
        Me.cbVelocidad.Enabled = False
        Me.txtClave.Text = "0"
        oRegistrador.Operacion = 1

        Call pInhabilitarControles()
        Call pHabilitarControlesEdicion()
        ' The default register file path is the application directory plus regis.cro.
        Me.txtArchivo.Text = My.Application.Info.DirectoryPath & "\" & "regis.cro"
        ' Reset last because the assignments above, such as txtIP, raise change handlers that set
        ' Cambio to True.
        oRegistrador.Cambio = False



    End Sub
    ''' <summary>
    ''' Shows the stored record again, which discards any unsaved edits in the controls. It then
    ''' marks Operacion 2 and clears both change flags, so they reflect only the user's later edits.
    ''' </summary>
    Private Sub pEditarRegistrador()
        Call pMostrarRegistrador()
        oRegistrador.Operacion = 2
        Call pInhabilitarControles()
        Call pHabilitarControlesEdicion()

        oRegistrador.Cambio = False
        oRegistrador.CambioClave = False

    End Sub
    ''' <summary>
    ''' Only PermisoRegistradores 0 opens the data panel and save and cancel. For any other value,
    ''' everything stays as pInhabilitarControles left it, so this method must run after that one.
    ''' </summary>
    Private Sub pHabilitarControlesEdicion()
        If oUsuarioLogueado.PermisoRegistradores = 0 Then
            Me.panelDatos.Enabled = True
            Me.btnGrabar.Enabled = True
            Me.btnCancelar.Enabled = True
            Me.tsmCancelar.Enabled = True
            Me.tsmGrabar.Enabled = True
            Me.cmGrabar.Enabled = True
            Me.cmCancelar.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Permission 0 enables the record commands, and permission 1 adds nothing. Independently of
    ''' permission, a record whose Modelo equals mBW, mTFT, mSBXPC, mFPCLOCK or mFPVL gets the
    ''' administrator, date-time and connection commands. The connection commands are enabled only
    ''' by this model check. The method ends by moving focus back to the list.
    ''' </summary>
    Private Sub pHabilitarControles()
        If oUsuarioLogueado.PermisoRegistradores = 0 Then
            Me.btnNuevo.Enabled = True
            Me.btnBorrar.Enabled = True
            Me.tsmNuevo.Enabled = True
            Me.tsmBorrar.Enabled = True
            Me.tsmEditar.Enabled = True
            Me.cmBorrar.Enabled = True
            Me.cmNuevo.Enabled = True
            Me.cmEditar.Enabled = True
            Me.cmAdministradores.Enabled = True
            Me.cmFechaHora.Enabled = True
            Me.tsmAdministradores.Enabled = True
            Me.tsmFechaHora.Enabled = True
            Me.btnAdministradores.Enabled = True
            Me.btnFechaHora.Enabled = True

        ElseIf oUsuarioLogueado.PermisoRegistradores = 1 Then
        End If
        If oRegistrador.Modelo = mBW Or oRegistrador.Modelo = mTFT Or oRegistrador.Modelo = mSBXPC Or oRegistrador.Modelo = mFPCLOCK Or oRegistrador.Modelo = mFPVL Then

            Me.btnAdministradores.Enabled = True
            Me.btnFechaHora.Enabled = True
            Me.cmAdministradores.Enabled = True
            Me.cmFechaHora.Enabled = True
            Me.tsmAdministradores.Enabled = True
            Me.tsmFechaHora.Enabled = True
            Me.btnConexion.Enabled = True
            Me.tsmConexion.Enabled = True
        End If
        Me.lvRegistradores.Select()
    End Sub
    ''' <summary>
    ''' The common baseline that every enabling method builds on. It disables all commands,
    ''' including the data panel and txtID.
    ''' </summary>
    Private Sub pInhabilitarControles()
        Me.txtID.Enabled = False
        Me.panelDatos.Enabled = False
        Me.btnGrabar.Enabled = False
        Me.btnCancelar.Enabled = False
        Me.btnNuevo.Enabled = False
        Me.btnBorrar.Enabled = False
        Me.tsmCancelar.Enabled = False
        Me.tsmGrabar.Enabled = False
        Me.tsmNuevo.Enabled = False
        Me.tsmBorrar.Enabled = False
        Me.tsmEditar.Enabled = False
        Me.cmBorrar.Enabled = False
        Me.cmNuevo.Enabled = False
        Me.cmGrabar.Enabled = False
        Me.cmCancelar.Enabled = False
        Me.cmEditar.Enabled = False
        Me.cmAdministradores.Enabled = False
        Me.cmFechaHora.Enabled = False
        Me.tsmAdministradores.Enabled = False
        Me.tsmFechaHora.Enabled = False
        Me.btnAdministradores.Enabled = False
        Me.btnFechaHora.Enabled = False
        Me.btnConexion.Enabled = False
        Me.tsmConexion.Enabled = False

    End Sub
End Class
End Namespace
