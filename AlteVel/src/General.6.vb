' Fills WinForms ListView controls from OleDb queries and checks whether a clock punch repeats one
' already stored. Each loader opens the module-wide connection oCNX only if it is closed. It then
' runs a SELECT, either passed in by the caller or built locally, through a forward-only reader
' and adds one ListViewItem per row; most loaders also rebuild the list's columns first. Most
' loaders shade alternate rows LightGray using a zero-based row counter passed to fEsImpar. Errors
' are shown in a MessageBox and not rethrown, so a caller may get a partly filled or empty list.
' fControlFichadaDuplicada takes its connection as a parameter and returns False whenever its
' lookup fails.
Imports System.Data.OleDb


Namespace AlteVel
Partial Module General
#Region "Carga de listas"

    ''' <summary>
    ''' Rebuilds the audit grid with six columns. The column order must match the date text plus the
    ''' five SubItems added per row, because the shading addresses SubItems(1) to (5) by index.
    ''' </summary>
    Public Sub pCargarListaAuditoria(ByVal sComando As String, ByVal lvAuditoria As ListView)
        Dim reader As OleDbDataReader = Nothing
        Dim oCMD As New OleDbCommand(sComando, oCNX)
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            lvAuditoria.Columns.Clear()
            ' Clear removes both the items and any remaining columns, so the columns are re-added
            ' immediately after it.
            lvAuditoria.Clear()
            lvAuditoria.Columns.Add("Fecha", 100, HorizontalAlignment.Left)
            lvAuditoria.Columns.Add("Usuario", 100, HorizontalAlignment.Left)
            lvAuditoria.Columns.Add("Funcion", 80, HorizontalAlignment.Left)
            lvAuditoria.Columns.Add("Operacion", 70, HorizontalAlignment.Left)
            lvAuditoria.Columns.Add("Despues", 310, HorizontalAlignment.Left)
            lvAuditoria.Columns.Add("Antes", 310, HorizontalAlignment.Left)
            reader = oCMD.ExecuteReader
            Dim n As Integer = 0
            While reader.Read
                Dim lItem As New ListViewItem
                ' Shows the timestamp as day/month/year with a 24-hour clock, so a quarter past
                ' two in the afternoon appears as 14:15.
                lItem.Text = Format(reader.Item("aud_fecha"), "dd/MM/yyyy HH:mm")
                ' Runs one extra query per audit row to turn the user id into "surname, name". The
                ' id is concatenated into the SQL, so it must be numeric for the WHERE clause to
                ' parse.
                lItem.SubItems.Add(fBuscarDescripcion("select usuario_apellido & "", "" & usuario_nombre as descripcion from usuarios where usuario_id = " & reader.Item("aud_idusuario"), oCNX))
                lItem.SubItems.Add(reader.Item("aud_funcion"))
                lItem.SubItems.Add(reader.Item("aud_operacion"))
                lItem.SubItems.Add(reader.Item("aud_Despues"))
                lItem.SubItems.Add(reader.Item("aud_Antes"))
                ' n starts at zero and rises once per row. Rows for which fEsImpar(n) holds are
                ' painted gray on the item and on all five subitems, so they stand out from their
                ' neighbours.
                If fEsImpar(n) Then
                    lItem.BackColor = Color.LightGray
                    lItem.SubItems(1).BackColor = Color.LightGray
                    lItem.SubItems(2).BackColor = Color.LightGray
                    lItem.SubItems(3).BackColor = Color.LightGray
                    lItem.SubItems(4).BackColor = Color.LightGray
                    lItem.SubItems(5).BackColor = Color.LightGray
                End If
                lvAuditoria.Items.Add(lItem)
                n += 1
            End While
            reader.Close()
        Catch ex As OleDbException
            MessageBox.Show("Error en carga de lista auditoria. Error " & ex.Message & " CMD: " & oCMD.CommandText)
        Finally
            ' Also closes the reader on the error path, so the shared connection is not left with
            ' an open reader for the next command.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True if a stored punch with the same number falls in a minute window built from the
    ''' punch time and oComunicacionCFG.MinutosDuplicado. The recomputed time is the lower bound of
    ''' that window and the punch's own time is the upper bound.
    ''' </summary>
    Public Function fControlFichadaDuplicada(ByVal oFichada As cFichada, ByVal oCNX As OleDbConnection) As Boolean
        Dim oCMD As New OleDbCommand
        Dim sFecha, sHora, sFechaHoraPosterior, sHoraPosterior As String
        Dim bEncontrada As Boolean = False

        ' Fecha is read as yyyyMMdd: Mid(1,4) is the year, Mid(5,2) the month and Mid(7,2) the
        ' day. These are rebuilt as "dd/MM/yyyy HH:mm:00" for the date helper.
        sFecha = oFichada.Fecha
        sHora = fHoraIntStr(oFichada.Hora)
        sFechaHoraPosterior = Mid(oFichada.Fecha, 7, 2) & "/" & Mid(oFichada.Fecha, 5, 2) & "/" & Mid(oFichada.Fecha, 1, 4) & " " & sHora & ":00"
        ' Shifts the timestamp by the configured minute count. The result is then read back by
        ' character position, so the helper must return the same dd/MM/yyyy HH:mm layout.
        sFechaHoraPosterior = fCalcularFechaHoraDesdeStr(sFechaHoraPosterior, oComunicacionCFG.MinutosDuplicado)
        ' In "dd/MM/yyyy HH:mm:ss" the date takes 10 characters and a space follows, so characters
        ' 12 to 16 are HH:mm. fHoraStrInt converts them to the integer scale used by fichada_hora.
        sHoraPosterior = fHoraStrInt(Mid(sFechaHoraPosterior, 12, 5))
        ' Turns the date part back into yyyyMMdd. In that form a plain string comparison orders
        ' dates correctly, and the branch below depends on this.
        sFechaHoraPosterior = Mid(sFechaHoraPosterior, 7, 4) & Mid(sFechaHoraPosterior, 4, 2) & Mid(sFechaHoraPosterior, 1, 2)
        Try
            oCMD.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            'Controlo si en el periodo de n minutos a partir de la hora de la fichada existe alguna igual
            'en cada cambio de fecha se trunca el periodo de búsqueda a 23:59 para no contener fichadas del dia siguiente
            'sobre dias precedentes no controla duplicadas
            If sFechaHoraPosterior < sFecha Then
                ' Taken when the shifted time lands on an earlier day than the punch. The window
                ' is then split into two ranges: the earlier day from the shifted minute up to
                ' 1440, and the punch day from 0 up to the punch minute.
                oCMD.CommandText = "select * from fichadas where ((fichada_fecha = ? and fichada_hora >= " & sHoraPosterior & " and  fichada_hora <= 1440 ) or (fichada_fecha = ? and fichada_hora <= " & oFichada.Hora & " and  fichada_hora >= 0)) and fichada_numero = ?"
                ' OleDb binds ? placeholders by position and ignores parameter names. These calls
                ' must therefore stay in the order of the ? marks: earlier date, punch date,
                ' number.
                oCMD.Parameters.AddWithValue("@fechaposterior", sFechaHoraPosterior)
                oCMD.Parameters.AddWithValue("@fecha", sFecha)
                oCMD.Parameters.AddWithValue("@numero", oFichada.Numero)
            Else
                ' Same-day case: a single range from the shifted minute to the punch minute. If
                ' the shifted minute is greater than the punch minute, the range is empty and no
                ' row can match.
                oCMD.CommandText = "select * from fichadas where fichada_fecha = ? and fichada_hora >= " & sHoraPosterior & " and fichada_hora <= " & oFichada.Hora & " and fichada_numero = ?"
                oCMD.Parameters.AddWithValue("@fecha", sFecha)
                oCMD.Parameters.AddWithValue("@numero", oFichada.Numero)
            End If

            Dim reader As OleDbDataReader = oCMD.ExecuteReader
            ' Any returned row marks the punch as a duplicate; the loop only drains the reader.
            While reader.Read
                bEncontrada = True
            End While
            reader.Close()

        Catch ex As Exception
            ' On any failure the SQL text is shown and execution falls through to return False, so
            ' a failed check reads as "not duplicate".
            MessageBox.Show("Error: " & ex.Message & ". cmd: " & oCMD.CommandText, "Rutina fControlFichadaDuplicada")
        End Try
        Return bEncontrada
    End Function

    ''' <summary>
    ''' Adds each clock's id and description as an item and one subitem. No columns are created
    ''' here, so the visible headers come from whatever the caller already set up.
    ''' </summary>
    Public Sub pCargarListaRegistradoresDwn(ByVal sComando As String, ByVal vLista As ListView)
        Dim oCMD As New OleDbCommand
        Dim reader As OleDbDataReader
        ' Items are cleared before the Try block, so a failed query leaves the list empty rather
        ' than showing old rows.
        vLista.Items.Clear()
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            oCMD.Connection = oCNX
            oCMD.CommandText = sComando
            reader = oCMD.ExecuteReader
            While reader.Read
                ' Lets the form repaint and respond to input while a long result set is read row
                ' by row.
                Application.DoEvents()

                Dim lItem As New ListViewItem
                ' ToString turns a numeric or other typed id into the text the item needs.
                lItem.Text = reader.Item("id_reloj").ToString
                lItem.SubItems.Add(reader.Item("Descripcion"))
                vLista.Items.Add(lItem)
            End While
            reader.Close()

        Catch ex As Exception
            MessageBox.Show("Se ha producido el error: " & ex.Message & " CMD: " & sComando & ". Contacte al administrador del sistema o a su proveedor", "Rutina: pCargarListaRegistradoresDwn", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub


    ''' <summary>
    ''' Lists clocks of model '2' or '9' whose idreloj is not yet linked to the given access in
    ''' rel_acceso_registradores. Columns are not rebuilt here.
    ''' </summary>
    Public Sub pCargarRegistradoresDisponibles(ByVal oacceso As cAcceso, ByVal lvLista As ListView)
        Dim oCMD As New OleDbCommand
        Dim oLectorDatos As OleDbDataReader

        Try
            ' The model numbers are concatenated inside quotes, so rel_modelo is compared as text.
            ' idAcceso is concatenated without quotes and must be numeric for the subquery to
            ' parse.
            oCMD.CommandText = "select * from registradores where (rel_modelo = '" & 2 & "' or rel_modelo =  '" & 9 & "') and not idreloj in (select idReloj from rel_acceso_registradores where idacceso = " & oacceso.idAcceso & ")"
            oCMD.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            lvLista.Items.Clear()
            oLectorDatos = oCMD.ExecuteReader

            Dim n As Integer = 0
            While oLectorDatos.Read
                Dim lItem As New ListViewItem
                lItem.Text = oLectorDatos.Item("idreloj")
                ' A null description becomes an empty string. This keeps exactly one subitem per
                ' row, which the shading of SubItems(1) relies on.
                If Not IsDBNull(oLectorDatos.Item("rel_descripcion")) Then
                    lItem.SubItems.Add(oLectorDatos.Item("rel_descripcion"))
                Else
                    lItem.SubItems.Add("")
                End If
                If fEsImpar(n) Then
                    lItem.BackColor = Color.LightGray
                    lItem.SubItems(1).BackColor = Color.LightGray
                End If

                lvLista.Items.Add(lItem)
                n += 1
            End While
            oLectorDatos.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Rutina pCargarRegistradoresDisponibles", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' A second box shows the SQL that failed, after the error text.
            MessageBox.Show(oCMD.CommandText)

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds a twelve-column schedule grid: id, code, description, start and end times, then one
    ''' column per weekday from Monday to Sunday. Each row must add its SubItems in this same order,
    ''' because the shading indexes subitems 1 to 11.
    ''' </summary>
    Public Sub pCargarListaHorariosAccesos(ByVal sComando As String, ByVal oLista As ListView)
        Dim oCMD As New OleDbCommand
        oLista.Columns.Clear()

        oLista.Columns.Add("Id", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Codigo", 55, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 185, HorizontalAlignment.Left)
        oLista.Columns.Add("Desde", 55, HorizontalAlignment.Left)
        oLista.Columns.Add("Hasta", 55, HorizontalAlignment.Left)
        oLista.Columns.Add("Lu", 35, HorizontalAlignment.Left)
        oLista.Columns.Add("Ma", 35, HorizontalAlignment.Left)
        oLista.Columns.Add("Mi", 35, HorizontalAlignment.Left)
        oLista.Columns.Add("Ju", 35, HorizontalAlignment.Left)
        oLista.Columns.Add("Vi", 35, HorizontalAlignment.Left)
        oLista.Columns.Add("Sa", 35, HorizontalAlignment.Left)
        oLista.Columns.Add("Do", 35, HorizontalAlignment.Left)
        oLista.View = View.Details

        oCMD.CommandText = sComando
        oCMD.Connection = oCNX
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            Dim oLector As OleDbDataReader
            oLector = oCMD.ExecuteReader
            oLista.Items.Clear()
            Dim n As Integer = 0
            While oLector.Read
                Dim lItem As New ListViewItem
                lItem.Text = oLector.Item("idHorario")
                If Not IsDBNull(oLector.Item("horacc_codigo")) Then
                    lItem.SubItems.Add(oLector.Item("horacc_codigo"))
                Else
                    lItem.SubItems.Add("")
                End If
                If Not IsDBNull(oLector.Item("horacc_descripcion")) Then
                    lItem.SubItems.Add(oLector.Item("horacc_descripcion"))
                Else
                    lItem.SubItems.Add("")
                End If
                ' A null start time is shown as 06:00 and a null end time as 22:00. These defaults
                ' affect only the display; nothing is written back to the database.
                If Not IsDBNull(oLector.Item("horacc_desde")) Then
                    lItem.SubItems.Add(oLector.Item("horacc_desde"))
                Else
                    lItem.SubItems.Add("06:00")
                End If
                If Not IsDBNull(oLector.Item("horacc_hasta")) Then
                    lItem.SubItems.Add(oLector.Item("horacc_hasta"))
                Else
                    lItem.SubItems.Add("22:00")
                End If
                ' Each weekday flag is compared with True and shown as S or N. Seven such blocks
                ' fill subitems 5 to 11.
                If oLector.Item("horacc_lunes") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If
                If oLector.Item("horacc_martes") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If
                If oLector.Item("horacc_miercoles") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If
                If oLector.Item("horacc_jueves") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If

                If oLector.Item("horacc_viernes") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If

                If oLector.Item("horacc_sabado") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If

                If oLector.Item("horacc_domingo") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If


                ' Shades all eleven subitems as well as the item itself, so the whole row turns
                ' gray.
                If fEsImpar(n) Then
                    lItem.BackColor = Color.LightGray
                    lItem.SubItems(1).BackColor = Color.LightGray
                    lItem.SubItems(2).BackColor = Color.LightGray
                    lItem.SubItems(3).BackColor = Color.LightGray
                    lItem.SubItems(4).BackColor = Color.LightGray
                    lItem.SubItems(5).BackColor = Color.LightGray
                    lItem.SubItems(6).BackColor = Color.LightGray
                    lItem.SubItems(7).BackColor = Color.LightGray
                    lItem.SubItems(8).BackColor = Color.LightGray
                    lItem.SubItems(9).BackColor = Color.LightGray
                    lItem.SubItems(10).BackColor = Color.LightGray
                    lItem.SubItems(11).BackColor = Color.LightGray
                End If

                oLista.Items.Add(lItem)
                n += 1
            End While
            oLector.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a three-column list of accesses. The caller's SELECT must return idacceso, acc_codigo
    ''' and acc_descripcion, or Item() throws and the error box is shown.
    ''' </summary>
    Public Sub pCargarListaAccesos(ByVal sSeleccion As String, ByVal oLista As ListView)
        Dim oCMD As New OleDbCommand
        oLista.Columns.Clear()

        oLista.Columns.Add("Id", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("Codigo", 80, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 300, HorizontalAlignment.Left)
        oLista.View = View.Details
        oCMD.CommandText = sSeleccion
        oCMD.Connection = oCNX
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            Dim oLector As OleDbDataReader
            oLector = oCMD.ExecuteReader
            oLista.Items.Clear()
            Dim n As Integer = 0
            While oLector.Read
                Dim lItem As New ListViewItem
                ' The id is assigned to Text by implicit conversion. Code and description fall
                ' back to an empty string when null, which keeps two subitems per row for the
                ' shading.
                lItem.Text = oLector.Item("idacceso")
                If Not IsDBNull(oLector.Item("acc_codigo")) Then
                    lItem.SubItems.Add(oLector.Item("acc_codigo"))
                Else
                    lItem.SubItems.Add("")
                End If
                If Not IsDBNull(oLector.Item("acc_descripcion")) Then
                    lItem.SubItems.Add(oLector.Item("acc_descripcion"))
                Else
                    lItem.SubItems.Add("")
                End If
                If fEsImpar(n) Then
                    lItem.BackColor = Color.LightGray
                    lItem.SubItems(1).BackColor = Color.LightGray
                    lItem.SubItems(2).BackColor = Color.LightGray
                End If

                oLista.Items.Add(lItem)
                n += 1
            End While
            oLector.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Rutina pCargarAccesos")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a five-column notifications list. The query must return idnotificacion, not_codigo,
    ''' not_descripcion and the two flag fields.
    ''' </summary>
    Public Sub pCargarListaNotificaciones(ByVal sSeleccion As String, ByVal oLista As ListView)
        Dim oCMD As New OleDbCommand
        oLista.Columns.Clear()

        oLista.Columns.Add("Id", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("Codigo", 80, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 300, HorizontalAlignment.Left)
        oLista.Columns.Add("Mail", 300, HorizontalAlignment.Left)
        oLista.Columns.Add("Pantalla", 300, HorizontalAlignment.Left)
        oLista.View = View.Details
        oCMD.CommandText = sSeleccion
        oCMD.Connection = oCNX
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            Dim oLector As OleDbDataReader
            oLector = oCMD.ExecuteReader
            oLista.Items.Clear()
            Dim n As Integer = 0
            While oLector.Read
                Dim lItem As New ListViewItem
                lItem.Text = oLector.Item("idnotificacion")
                If Not IsDBNull(oLector.Item("not_codigo")) Then
                    lItem.SubItems.Add(oLector.Item("not_codigo"))
                Else
                    lItem.SubItems.Add("")
                End If
                If Not IsDBNull(oLector.Item("not_descripcion")) Then
                    lItem.SubItems.Add(oLector.Item("not_descripcion"))
                Else
                    lItem.SubItems.Add("")
                End If

                ' The mail flag and the screen flag below are each compared with True and shown as
                ' S or N. They fill subitems 3 and 4.
                If oLector.Item("not_mail") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If

                If oLector.Item("not_pantalla") = True Then
                    lItem.SubItems.Add("S")
                Else
                    lItem.SubItems.Add("N")
                End If
                ' Shades subitems 1 to 4, which matches the five columns created above.
                If fEsImpar(n) Then
                    lItem.BackColor = Color.LightGray
                    lItem.SubItems(1).BackColor = Color.LightGray
                    lItem.SubItems(2).BackColor = Color.LightGray
                    lItem.SubItems(3).BackColor = Color.LightGray
                    lItem.SubItems(4).BackColor = Color.LightGray
                End If

                oLista.Items.Add(lItem)
                n += 1
            End While
            oLector.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Rutina pCargarListaNOtificaciones")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a two-column list of profiles from the caller's SELECT, which must return idperfil
    ''' and per_descripcion.
    ''' </summary>
    Public Sub pCargarListaPerfilesAccesos(ByVal sSeleccion As String, ByVal oLista As ListView)
        Dim oCMD As New OleDbCommand
        oLista.Columns.Clear()

        oLista.Columns.Add("Id", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 300, HorizontalAlignment.Left)
        oLista.View = View.Details
        oCMD.CommandText = sSeleccion
        oCMD.Connection = oCNX
        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            Dim oLector As OleDbDataReader
            oLector = oCMD.ExecuteReader
            oLista.Items.Clear()
            Dim n As Integer = 0
            While oLector.Read
                Dim lItem As New ListViewItem
                lItem.Text = oLector.Item("idperfil")
                ' A null description becomes an empty string, so SubItems(1) always exists for the
                ' shading below.
                If Not IsDBNull(oLector.Item("per_descripcion")) Then
                    lItem.SubItems.Add(oLector.Item("per_descripcion"))
                Else
                    lItem.SubItems.Add("")
                End If
                If fEsImpar(n) Then
                    lItem.BackColor = Color.LightGray
                    lItem.SubItems(1).BackColor = Color.LightGray
                End If

                oLista.Items.Add(lItem)
                n += 1
            End While
            oLector.Close()
        Catch ex As Exception
            ' The error is reported and swallowed. The list is left with whatever rows were added
            ' before the failure, after having been cleared.
            MessageBox.Show("Se ha producido el error: " & ex.Message, "Rutina pCargarListaPerfilesAcceso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

#End Region

End Module
End Namespace
