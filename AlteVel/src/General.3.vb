' Reads and writes user, justification, access-schedule and holiday records through OLE DB, and
' fills WinForms ListView controls from queries the caller supplies. pAsignarParametros is the
' shared binder: every statement with '?' placeholders gets its values through it, so the order of
' its arguments must follow the order of the placeholders. The Alta and Editar functions share one
' flow: run duplicate lookups on code, description or date, then insert or update, and for inserts
' read the new row's id back into the object passed in. They report the outcome as an Integer: 0,
' -9, -6 or eDESCONOCIDO. The list loaders and fBuscarDatosUsuario report errors in message boxes
' instead. The list loaders use the module's oCNX connection, and the other routines use the
' connection they are given.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Drawing.Color



Namespace AlteVel
Partial Module General


    ''' <summary>
    ''' Binds values in the order given, because OLE DB matches '?' placeholders by position and
    ''' ignores the "?" name. A Nothing value is sent as an empty string. Clearing first lets one
    ''' OleDbCommand be reused across several statements, and calling with no values only removes
    ''' the previous bindings. The array is typed String, so every argument is converted to text
    ''' before binding; a date or number arrives as its string form.
    ''' </summary>
    Private Sub pAsignarParametros(ByVal CMM As OleDbCommand, ByVal ParamArray aValores() As String)

        CMM.Parameters.Clear()
        For Each sValor As String In aValores
            CMM.Parameters.AddWithValue("?", If(sValor, ""))
        Next

    End Sub

    ''' <summary>
    ''' Looks up one active user of the configured company: by ID when sLogin is empty, otherwise by
    ''' login. The id of the returned object also carries a status. It holds the matched id_usuario
    ''' when a row is found, -2 when no row matched, and -3 when the company has no active users at
    ''' all. An exception shows a message box, and the object is returned as far as it was filled.
    ''' </summary>
    Public Function fBuscarDatosUsuario(ByVal CNX As OleDbConnection, ByVal ID As Integer, ByVal sLogin As String) As cUsuario

        Dim oCliente As New cUsuario
        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        ' -2 survives only if the read loop below never runs, and the follow-up check after the
        ' loop depends on that.
        oCliente.id = -2

        Try
            ' An empty login selects the ID branch. That branch has no placeholders because the ID
            ' is concatenated into the text.
            If sLogin = "" Then

                CMM.CommandText = "select id_usuario, id_perfil, id_empresa, nombre, apellido, login, clave, " & vbCrLf _
                                & "id_idioma, usuario_alta, usuario_modif, mensajes_popup, cambiar_clave, " & vbCrLf _
                                & "email, id_tipo_asignacion_grupo, id_superior_inmediato, es_usuario_ad " & vbCrLf _
                                & "from usuario " & vbCrLf _
                                & "where id_empresa = " & oSistemaCFG.EmpresaID & " and fecha_baja is null and id_usuario = " & ID

            Else

                CMM.CommandText = "select id_usuario, id_perfil, id_empresa, nombre, apellido, login, clave, " & vbCrLf _
                                & "id_idioma, usuario_alta, usuario_modif, mensajes_popup, cambiar_clave, " & vbCrLf _
                                & "email, id_tipo_asignacion_grupo, id_superior_inmediato, es_usuario_ad" & vbCrLf _
                                & "from usuario where id_empresa = " & oSistemaCFG.EmpresaID & " and fecha_baja is null and login = ?"
                ' The single login value fills the one placeholder in the WHERE clause.
                pAsignarParametros(CMM, sLogin)

            End If


            CMM.Connection = CNX
            ' Opens the connection only when it is closed, so a connection the caller already
            ' opened is reused and left open afterwards.
            If CNX.State = ConnectionState.Closed Then CNX.Open()

            dr = CMM.ExecuteReader

            ' If several rows match, each one overwrites the fields set by the previous one, so
            ' the last row read wins.
            Do While dr.Read

                oCliente.Apellido = dr("apellido")
                oCliente.Clave = dr("clave")
                oCliente.id = dr("id_usuario")
                oCliente.Login = dr("login")
                oCliente.Nombre = dr("nombre")
                ' Every user found gets full control in each permission; none is read from the row.
                oCliente.PermisoRegistros = gePermiso.FullControl
                oCliente.PermisoComunicacionCfg = gePermiso.FullControl
                oCliente.PermisoRegistradores = gePermiso.FullControl
                oCliente.PermisoPersonas = gePermiso.FullControl
                oCliente.PermisoDownload = gePermiso.FullControl
                oCliente.PermisoUpload = gePermiso.FullControl

            Loop
            dr.Close()

            ' Separates a missing user from an empty table. If login "x" is not found while the
            ' company has two active users, id stays -2. If the company has no active users, id
            ' becomes -3.
            If oCliente.id = -2 Then
                CMM.CommandText = "select * from usuario where  fecha_baja is null and id_empresa = " & oSistemaCFG.EmpresaID
                ' Called with no values to drop the login parameter left over from the lookup,
                ' because this statement has no placeholders.
                pAsignarParametros(CMM)
                dr = CMM.ExecuteReader
                If dr.HasRows = False Then oCliente.id = -3
                dr.Close()
            End If

        Catch ex As Exception
            ' Errors do not reach the caller, who sees only the id that was set before the
            ' failure, for example -2.
            MessageBox.Show("Se ha producidor el error: " & ex.Message, "Rutina fBuscarDatosUsuario", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        Return oCliente
    End Function

    ''' <summary>
    ''' Fills a three-column details ListView from the caller's query. The query must return columns
    ''' named id, codigo and descripcion, and oCNX is opened if it is closed.
    ''' </summary>
    Public Sub pCargarListaGrupos(ByVal sSeleccion As String, ByVal oLista As ListView)

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim vl_i As Integer

        ' Headers and widths are rebuilt on every call, so a ListView reused from another loader
        ' takes this layout.
        oLista.Columns.Clear()

        oLista.Columns.Add("Id", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Codigo", 100, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 380, HorizontalAlignment.Left)

        oLista.View = View.Details

        CMM.CommandText = sSeleccion
        CMM.Connection = oCNX

        Try

            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            dr = CMM.ExecuteReader
            ' Items are cleared only after the reader opens. If the query throws, the old rows
            ' stay under the new headers.
            oLista.Items.Clear()

            Dim Item As ListViewItem

            Do While dr.Read

                Item = New ListViewItem

                ' id is used as it is. A null codigo or descripcion becomes empty text, so each
                ' item always has exactly two subitems for the shading below.
                Item.Text = dr("id")
                If Not IsDBNull(dr("codigo")) Then
                    Item.SubItems.Add(dr("codigo"))
                Else
                    Item.SubItems.Add("")
                End If
                If Not IsDBNull(dr("descripcion")) Then
                    Item.SubItems.Add(dr("descripcion"))
                Else
                    Item.SubItems.Add("")
                End If

                ' vl_i counts rows from its default of 0, so shading follows the row's position in
                ' the list. For example, if fEsImpar(1) is true, the second row is shaded.
                ' SubItems(0) is the item's own text, so indices 1 and 2 are the two cells added
                ' above.
                If fEsImpar(vl_i) Then
                    Item.BackColor = LightGray
                    Item.SubItems(1).BackColor = LightGray
                    Item.SubItems(2).BackColor = LightGray
                End If

                oLista.Items.Add(Item)
                vl_i += 1

            Loop

            dr.Close()

        Catch ex As Exception
            ' Rows added before the error stay in the list.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same pattern as pCargarListaGrupos with seven columns. The query must return
    ''' idjustificacion and every jus_ column read below.
    ''' </summary>
    Public Sub pCargarJustificaciones(ByVal sSeleccion As String, ByVal oLista As ListView)

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader

        oLista.Columns.Clear()

        oLista.Columns.Add("Id", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Codigo", 60, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 150, HorizontalAlignment.Left)
        oLista.Columns.Add("Justifica Hs.", 75, HorizontalAlignment.Left)
        oLista.Columns.Add("Exp. Horas", 90, HorizontalAlignment.Left)
        oLista.Columns.Add("Exp. Veces", 90, HorizontalAlignment.Left)
        oLista.Columns.Add("Premio", 50, HorizontalAlignment.Left)

        oLista.View = View.Details

        CMM.CommandText = sSeleccion
        CMM.Connection = oCNX

        Try

            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            dr = CMM.ExecuteReader
            oLista.Items.Clear()

            Dim Item As ListViewItem
            Dim iIndice As Integer = 0

            Do While dr.Read

                Item = New ListViewItem

                ' Each branch adds exactly one subitem, which keeps the six cells aligned with the
                ' six headers after "Id".
                Item.Text = dr("idjustificacion")
                If Not IsDBNull(dr("jus_codigo")) Then
                    Item.SubItems.Add(dr("jus_codigo"))
                Else
                    Item.SubItems.Add("")
                End If
                If Not IsDBNull(dr("jus_descripcion")) Then
                    Item.SubItems.Add(dr("jus_descripcion"))
                Else
                    Item.SubItems.Add("")
                End If
                If Not IsDBNull(dr("jus_pagahoras")) Then
                    Item.SubItems.Add(dr("jus_pagahoras"))
                Else
                    Item.SubItems.Add("")
                End If
                If Not IsDBNull(dr("jus_exportacion_horas")) Then
                    Item.SubItems.Add(dr("jus_exportacion_horas"))
                Else
                    Item.SubItems.Add("")
                End If
                If Not IsDBNull(dr("jus_exportacion_veces")) Then
                    Item.SubItems.Add(dr("jus_exportacion_veces"))
                Else
                    Item.SubItems.Add("")
                End If
                If Not IsDBNull(dr("jus_premio")) Then
                    Item.SubItems.Add(dr("jus_premio"))
                Else
                    ' A null premio is shown as "0", while the other null columns show empty text.
                    Item.SubItems.Add("0")
                End If

                ' Indices 1 to 6 cover the six cells added above for this row.
                If fEsImpar(iIndice) Then
                    Item.BackColor = LightGray
                    Item.SubItems(1).BackColor = LightGray
                    Item.SubItems(2).BackColor = LightGray
                    Item.SubItems(3).BackColor = LightGray
                    Item.SubItems(4).BackColor = LightGray
                    Item.SubItems(5).BackColor = LightGray
                    Item.SubItems(6).BackColor = LightGray
                End If

                oLista.Items.Add(Item)
                iIndice = iIndice + 1

            Loop

            dr.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts a justification unless its code or its description already exists. It returns -9
    ''' when only the code is taken. It returns -6 when the description is taken, and because the
    ''' description check runs second and overwrites the result, both being taken also gives -6. It
    ''' returns 0 after a successful insert, and eDESCONOCIDO when no row was inserted or any
    ''' exception occurred. On success, the new idjustificacion is written back into oJustificacion.
    ''' </summary>
    Public Function fAltaJustificacion(ByVal CNX As OleDbConnection, ByVal oJustificacion As cJustificacion) As Integer

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fExisteJus As Boolean

        CMM.Connection = CNX

        ' True means no duplicate has been found yet, so the insert may go ahead; a row found by
        ' either lookup sets it to False.
        fExisteJus = True
        Try
            If CNX.State = ConnectionState.Closed Then CNX.Open()

            CMM.CommandText = "select * from justificaciones where jus_codigo = ?"
            pAsignarParametros(CMM, oJustificacion.Codigo)
            dr = CMM.ExecuteReader
            Do While dr.Read
                ' Setting the return value inside the read loop means any matching row, not a
                ' count, decides the result.
                fAltaJustificacion = -9
                fExisteJus = False
            Loop
            dr.Close()

            CMM.CommandText = "select * from justificaciones where jus_descripcion  = ?"
            pAsignarParametros(CMM, oJustificacion.Descripcion)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fAltaJustificacion = -6
                fExisteJus = False
            Loop
            dr.Close()

            If fExisteJus Then

                ' Premio is written into the SQL text, leaving five placeholders. The five values
                ' below must keep the column order: code, description, hours export, times export,
                ' pays hours.
                CMM.CommandText = "insert into justificaciones " _
                        & "(jus_codigo, jus_descripcion, jus_exportacion_horas, " _
                        & " jus_exportacion_veces, jus_pagahoras, jus_premio) " _
                        & "values (?, ?, ?, ?, ?, " & oJustificacion.Premio & ")"
                pAsignarParametros(CMM, oJustificacion.Codigo, oJustificacion.Descripcion, oJustificacion.ExpoHoras, oJustificacion.ExpoVeces, oJustificacion.PagaHoras)

                If CMM.ExecuteNonQuery > 0 Then
                    fAltaJustificacion = 0
                    ' The code was just confirmed as unused, so looking it up again finds the row
                    ' just inserted and its generated id.
                    CMM.CommandText = "select * from justificaciones where jus_codigo = ?"
                    pAsignarParametros(CMM, oJustificacion.Codigo)
                    dr = CMM.ExecuteReader
                    Do While dr.Read
                        oJustificacion.IDJustificacion = dr("idjustificacion")
                    Loop
                    dr.Close()
                Else
                    fAltaJustificacion = eDESCONOCIDO
                End If

            End If


        Catch ex As Exception

            ' The exception is not shown; only the return value signals the failure.
            fAltaJustificacion = eDESCONOCIDO
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow and the same -9, -6, 0 and eDESCONOCIDO results as fAltaJustificacion,
    ''' for access schedules, and writes the new idhorario back into oHorarioAccesos. On an
    ''' exception it also shows the message together with the SQL text that failed.
    ''' </summary>
    Public Function fAltaHorarioAccesos(ByVal CNX As OleDbConnection, ByVal oHorarioAccesos As cHorarioAccesos) As Integer

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fExisteHorarioA As Boolean

        CMM.Connection = CNX

        fExisteHorarioA = True
        Try
            If CNX.State = ConnectionState.Closed Then CNX.Open()

            CMM.CommandText = "select * from accesoshorarios  where horacc_codigo = ?"
            pAsignarParametros(CMM, oHorarioAccesos.Codigo)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fAltaHorarioAccesos = -9
                fExisteHorarioA = False
            Loop
            dr.Close()

            CMM.CommandText = "select * from AccesosHorarios where horacc_descripcion  = ?"
            pAsignarParametros(CMM, oHorarioAccesos.Descripcion)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fAltaHorarioAccesos = -6
                fExisteHorarioA = False
            Loop
            dr.Close()

            If fExisteHorarioA Then

                ' The seven day flags and the from/to hours are concatenated as literals, so their
                ' string form must be valid SQL for the provider. Only code and description are
                ' bound, matching the two placeholders.
                CMM.CommandText = "insert into accesoshorarios " _
                        & "(horacc_codigo, horacc_descripcion, horacc_lunes, " _
                        & " horacc_martes, horacc_miercoles, horacc_jueves, horacc_viernes, horacc_sabado, horacc_domingo, horacc_desde, horacc_hasta) " _
                        & "values (?, ?, " & oHorarioAccesos.Lunes & "," & oHorarioAccesos.Martes _
                        & "," & oHorarioAccesos.Miercoles & "," & oHorarioAccesos.Jueves _
                        & "," & oHorarioAccesos.Viernes & "," & oHorarioAccesos.Sabado _
                        & "," & oHorarioAccesos.Domingo & ", " & oHorarioAccesos.HoraDesde _
                        & ", " & oHorarioAccesos.HoraHasta & " )"
                pAsignarParametros(CMM, oHorarioAccesos.Codigo, oHorarioAccesos.Descripcion)

                If CMM.ExecuteNonQuery > 0 Then
                    fAltaHorarioAccesos = 0
                    CMM.CommandText = "select * from accesoshorarios where horacc_codigo = ?"
                    pAsignarParametros(CMM, oHorarioAccesos.Codigo)
                    dr = CMM.ExecuteReader
                    Do While dr.Read
                        oHorarioAccesos.idHorario = dr("idhorario")
                    Loop
                    dr.Close()
                Else
                    fAltaHorarioAccesos = eDESCONOCIDO
                End If

            End If


        Catch ex As Exception
            fAltaHorarioAccesos = eDESCONOCIDO
            MessageBox.Show(ex.Message & " " & CMM.CommandText)
        End Try

    End Function

    ''' <summary>
    ''' Updates the schedule identified by idHorario. The duplicate lookups exclude the row itself,
    ''' so the schedule may keep its own code or description. For example, editing schedule 5 to
    ''' code "A" returns -9 only if another row, such as 7, already has "A". It returns 0 when a row
    ''' was updated and eDESCONOCIDO when none was or on error.
    ''' </summary>
    Public Function fEditarHorarioAccesos(ByVal CNX As OleDbConnection, ByVal ohorarioaccesos As cHorarioAccesos) As Integer

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fExisteHorarioA As Boolean

        CMM.Connection = CNX

        fExisteHorarioA = True
        ' Preset to 0 so that a run with no duplicates and a successful update ends with 0.
        fEditarHorarioAccesos = 0

        Try

            If CNX.State = ConnectionState.Closed Then CNX.Open()

            ' "not idhorario = n" leaves out the row being edited, so the row's unchanged code is
            ' not counted as a duplicate.
            CMM.CommandText = "select * from accesoshorarios where horacc_codigo = ? and not idhorario = " & ohorarioaccesos.idHorario
            pAsignarParametros(CMM, ohorarioaccesos.Codigo)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fEditarHorarioAccesos = -9
                fExisteHorarioA = False
            Loop
            dr.Close()

            CMM.CommandText = "select * from accesoshorarios where horacc_descripcion  = ? and not idhorario = " & ohorarioaccesos.idHorario
            pAsignarParametros(CMM, ohorarioaccesos.Descripcion)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fEditarHorarioAccesos = -6
                fExisteHorarioA = False
            Loop
            dr.Close()

            If fExisteHorarioA Then
                ' The hours and day flags are inlined as in the insert. The two bound values fill
                ' the code and description placeholders in that order.
                CMM.CommandText = "update accesoshorarios set  horacc_codigo = ?, horacc_descripcion = ?" _
                    & ", horacc_desde = " & ohorarioaccesos.HoraDesde _
                    & ", horacc_hasta = " & ohorarioaccesos.HoraHasta _
                    & ", horacc_lunes = " & ohorarioaccesos.Lunes _
                    & ", horacc_martes = " & ohorarioaccesos.Martes _
                    & ", horacc_miercoles = " & ohorarioaccesos.Miercoles _
                    & ", horacc_jueves = " & ohorarioaccesos.Jueves _
                    & ", horacc_viernes = " & ohorarioaccesos.Viernes _
                    & ", horacc_sabado = " & ohorarioaccesos.Sabado _
                    & ", horacc_domingo = " & ohorarioaccesos.Domingo _
                    & " where idhorario = " & ohorarioaccesos.idHorario
                pAsignarParametros(CMM, ohorarioaccesos.Codigo, ohorarioaccesos.Descripcion)
                If CMM.ExecuteNonQuery > 0 Then
                    fEditarHorarioAccesos = 0

                Else
                    fEditarHorarioAccesos = eDESCONOCIDO
                End If
            End If
        Catch ex As Exception
            ' Two message boxes appear in turn: the error detail, then the SQL text that failed.
            MessageBox.Show("Rutina update accesoshorarios. Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            MessageBox.Show(CMM.CommandText)
            fEditarHorarioAccesos = eDESCONOCIDO
        End Try

    End Function

    ''' <summary>
    ''' Works like fEditarHorarioAccesos for justifications. It checks code and then description
    ''' against other rows (-9, -6), then updates by IDJustificacion with Premio inlined and the
    ''' five bound values in the same order as fAltaJustificacion.
    ''' </summary>
    Public Function fEditarJustificacion(ByVal CNX As OleDbConnection, ByVal oJustificacion As cJustificacion) As Integer

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fExisteJus As Boolean

        CMM.Connection = CNX

        fExisteJus = True
        fEditarJustificacion = 0
        Try

            If CNX.State = ConnectionState.Closed Then CNX.Open()

            CMM.CommandText = "select * from justificaciones where jus_codigo = ? and not idjustificacion = " & oJustificacion.IDJustificacion
            pAsignarParametros(CMM, oJustificacion.Codigo)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fEditarJustificacion = -9
                fExisteJus = False
            Loop
            dr.Close()

            CMM.CommandText = "select * from justificaciones where jus_descripcion  = ? and not idjustificacion = " & oJustificacion.IDJustificacion
            pAsignarParametros(CMM, oJustificacion.Descripcion)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fEditarJustificacion = -6
                fExisteJus = False
            Loop
            dr.Close()

            If fExisteJus Then
                ' A result of 0 rows affected, for example when IDJustificacion matches no row,
                ' leads to eDESCONOCIDO below.
                CMM.CommandText = "update justificaciones set  jus_codigo = ?, jus_descripcion = ?" _
                    & ", jus_exportacion_horas = ?, jus_exportacion_veces = ?" _
                    & ", jus_pagahoras = ?" _
                    & ", jus_premio = " & oJustificacion.Premio _
                    & " where idjustificacion = " & oJustificacion.IDJustificacion
                pAsignarParametros(CMM, oJustificacion.Codigo, oJustificacion.Descripcion, oJustificacion.ExpoHoras, oJustificacion.ExpoVeces, oJustificacion.PagaHoras)
                If CMM.ExecuteNonQuery > 0 Then
                    fEditarJustificacion = 0
                Else
                    fEditarJustificacion = eDESCONOCIDO
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Rutina update justificaciones. Detalle: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            fEditarJustificacion = eDESCONOCIDO
        End Try

    End Function

    ''' <summary>
    ''' Loads holidays into a six-column list. A null flag column shows "N", and a null date or
    ''' description shows empty text.
    ''' </summary>
    Public Sub pCargarFeriados(ByVal sSeleccion As String, ByVal oLista As ListView)

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader

        oLista.Columns.Clear()

        oLista.Columns.Add("Id", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Fecha", 70, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 180, HorizontalAlignment.Left)
        oLista.Columns.Add("Paga Hs Feriado", 100, HorizontalAlignment.Left)
        oLista.Columns.Add("Paga Hs Normales", 100, HorizontalAlignment.Left)
        oLista.Columns.Add("Cruza de dia", 120, HorizontalAlignment.Left)

        oLista.View = View.Details

        CMM.CommandText = sSeleccion
        CMM.Connection = oCNX

        Try

            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            dr = CMM.ExecuteReader
            oLista.Items.Clear()

            Dim Item As ListViewItem
            Dim iIndice As Integer = 0

            Do While dr.Read

                Item = New ListViewItem

                Item.Text = dr("idFeriado")
                If Not IsDBNull(dr("fer_fecha")) Then
                    Item.SubItems.Add(dr("fer_fecha"))
                Else
                    Item.SubItems.Add("")
                End If
                If Not IsDBNull(dr("fer_descripcion")) Then
                    Item.SubItems.Add(dr("fer_descripcion"))
                Else
                    Item.SubItems.Add("")
                End If

                If Not IsDBNull(dr("fer_pagaferiado")) Then
                    ' The null test names fer_pagaferiado and the read names fer_pagaFeriado. The
                    ' data reader's name lookup falls back to a case-insensitive match, so both
                    ' refer to the same column.
                    Item.SubItems.Add(dr("fer_pagaFeriado"))
                Else
                    Item.SubItems.Add("N")
                End If

                If Not IsDBNull(dr("fer_paganormales")) Then
                    Item.SubItems.Add(dr("fer_paganormales"))
                Else
                    Item.SubItems.Add("N")
                End If

                If Not IsDBNull(dr("fer_cruce_dia")) Then
                    Item.SubItems.Add(dr("fer_cruce_dia"))
                Else
                    Item.SubItems.Add("N")
                End If

                ' Indices 1 to 5 cover the five cells added for this row.
                If fEsImpar(iIndice) Then
                    Item.BackColor = LightGray
                    Item.SubItems(1).BackColor = LightGray
                    Item.SubItems(2).BackColor = LightGray
                    Item.SubItems(3).BackColor = LightGray
                    Item.SubItems(4).BackColor = LightGray
                    Item.SubItems(5).BackColor = LightGray

                End If

                oLista.Items.Add(Item)
                iIndice = iIndice + 1

            Loop

            dr.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts a holiday unless one already exists on the same date, in which case it returns -9.
    ''' On success, the new idferiado is read back by date into oFeriado. An exception returns
    ''' eDESCONOCIDO without a message.
    ''' </summary>
    Public Function fAltaFeriado(ByVal CNX As OleDbConnection, ByVal oFeriado As cFeriado) As Integer

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fExisteHorario As Boolean

        CMM.Connection = CNX

        fExisteHorario = True
        Try
            If CNX.State = ConnectionState.Closed Then CNX.Open()

            CMM.CommandText = "select * from feriados where fer_fecha = ?"
            pAsignarParametros(CMM, oFeriado.Fecha)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fAltaFeriado = -9
                fExisteHorario = False
            Loop
            dr.Close()

            If fExisteHorario Then

                CMM.CommandText = "insert into feriados (fer_fecha, fer_fechaSTR, fer_descripcion, fer_paganormales, fer_pagaferiado, fer_cruce_dia) " _
                                & " values (?, ?, ?, ?, ?, ?)"
                ' fer_paganormales comes before fer_pagaferiado in the column list, so
                ' PagaHsNormales must be passed before PagaHsFeriado.
                pAsignarParametros(CMM, oFeriado.Fecha, oFeriado.FechaStr, oFeriado.Descripcion, oFeriado.PagaHsNormales, oFeriado.PagaHsFeriado, oFeriado.CruzaDia)

                If CMM.ExecuteNonQuery > 0 Then
                    fAltaFeriado = 0
                    ' The date was confirmed free before the insert, so this lookup finds only the
                    ' new row.
                    CMM.CommandText = "select * from feriados where fer_fecha  = ?"
                    pAsignarParametros(CMM, oFeriado.Fecha)
                    dr = CMM.ExecuteReader
                    Do While dr.Read
                        oFeriado.IDFeriado = dr("idferiado")
                    Loop
                    dr.Close()
                Else
                    fAltaFeriado = eDESCONOCIDO
                End If

            End If


        Catch ex As Exception
            fAltaFeriado = eDESCONOCIDO
        End Try

    End Function

    ''' <summary>
    ''' Updates a holiday by IDFeriado. Among other rows, only the description is checked for
    ''' duplicates (-6); the date is not checked as it is in fAltaFeriado. The connection is not
    ''' opened here, so the caller must pass an open CNX. It returns 0 when a row was updated, and
    ''' eDESCONOCIDO otherwise or on error, in which case a message is also shown.
    ''' </summary>
    Public Function fEditarferiado(ByVal CNX As OleDbConnection, ByVal oferiado As cFeriado) As Integer

        Dim CMM As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fExisteferiado As Boolean

        CMM.Connection = CNX

        fExisteferiado = True
        Try
            CMM.CommandText = "select * from feriados where fer_descripcion  = ? and not idferiado = " & oferiado.IDFeriado
            pAsignarParametros(CMM, oferiado.Descripcion)
            dr = CMM.ExecuteReader
            Do While dr.Read
                fEditarferiado = -6
                fExisteferiado = False
            Loop
            dr.Close()

            If fExisteferiado Then
                ' All six changed fields are bound. The id in the WHERE clause is inlined, so six
                ' values fill the six placeholders in the order listed.
                CMM.CommandText = "update feriados set fer_fecha  = ?" _
                    & ", fer_fechastr = ?" _
                    & ", fer_descripcion = ?, fer_paganormales = ?, fer_pagaferiado = ?, fer_cruce_dia = ? where idferiado = " & oferiado.IDFeriado
                pAsignarParametros(CMM, oferiado.Fecha, oferiado.FechaStr, oferiado.Descripcion, oferiado.PagaHsNormales, oferiado.PagaHsFeriado, oferiado.CruzaDia)
                If CMM.ExecuteNonQuery > 0 Then
                    fEditarferiado = 0
                    ' IDFeriado is read back from the edited row, which now has the new date.
                    CMM.CommandText = "select * from feriados where fer_fecha = ? and idferiado = ?"
                    ' IDFeriado is bound as text through pAsignarParametros, and the provider
                    ' converts it for the comparison with idferiado.
                    pAsignarParametros(CMM, oferiado.Fecha, oferiado.IDFeriado)
                    dr = CMM.ExecuteReader
                    Do While dr.Read
                        oferiado.IDFeriado = dr("idferiado")
                    Loop
                    dr.Close()

                Else
                    fEditarferiado = eDESCONOCIDO
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Rutina de actualizacion de feriado. Error: " & ex.Message, "General.fEditarFeriado", MessageBoxButtons.OK)
            fEditarferiado = eDESCONOCIDO
        End Try

    End Function

End Module
End Namespace
