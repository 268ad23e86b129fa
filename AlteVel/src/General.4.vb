' Data-access routines for categories, novedades, stations, schedules and people. The loaders run
' a SELECT passed in by the caller and fill a WinForms ListView in details view, and the
' fAlta/fEditar functions insert or update one row taken from an entity object. Each loader
' rebuilds its column headers first, then adds one item per row with subitems in header order, and
' shades rows through Funciones.fEsImpar on a zero-based counter. The write functions return 0 on
' success, -6 from the duplicate-checking ones when the description is taken, and eDESCONOCIDO
' otherwise, and they show exceptions in a MessageBox instead of rethrowing. Most routines open
' their connection when it is closed and leave it open afterward.
Option Explicit On

Imports System.Data.OleDb
Namespace AlteVel
Partial Module General


    ''' <summary>
    ''' Rebuilds the nine category columns, runs sSeleccion on the shared oCNX connection and adds
    ''' one item per row. The query must return idCategoria and the seven cat_* columns read below.
    ''' A missing column or a null idCategoria makes the loop throw, the Catch shows the message,
    ''' and the rows added so far stay in the list.
    ''' </summary>
    Public Sub pCargarCategorias(ByVal sSeleccion As String, ByVal oLista As System.Windows.Forms.ListView)
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader
        Dim oitem As ListViewItem
        Dim nCuenta As Integer

        ' Columns are reset on every call, so the same ListView can be reused by loaders with
        ' other layouts. The header order here is the order in which the loop must add subitems.
        oLista.Columns.Clear()
        oLista.Columns.Add("Id", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 110, HorizontalAlignment.Left)
        oLista.Columns.Add("Aus", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("Ll.T", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("S.Ant", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("PSP", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("PauEx", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("PauHo", 50, HorizontalAlignment.Left)
        oLista.Columns.Add("T.Fer", 50, HorizontalAlignment.Left)

        oLista.View = View.Details


        oCMD.CommandText = sSeleccion
        oCMD.Connection = oCNX

        Try
        If oCNX.State = ConnectionState.Closed Then
            oCNX.Open()
        End If


        ' Items are cleared only after the query has run, so if ExecuteReader fails the list keeps
        ' its previous rows under the new headers.
        oDR = oCMD.ExecuteReader
        oLista.Items.Clear()
        nCuenta = 0
        Do While oDR.Read

            oitem = New ListViewItem
            ' CStr on a DBNull value throws, so the id has no empty-string fallback, unlike every
            ' other column.
            oitem.Text = CStr(oDR("idCategoria"))

            ' Each nullable column becomes an empty subitem, so every item keeps exactly nine
            ' cells and later values never shift left under the wrong header.
            If IsDBNull(oDR("cat_descripcion")) = False Then
                oitem.SubItems.Add(oDR("cat_descripcion"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("cat_ausencia")) = False Then
                oitem.SubItems.Add(oDR("cat_ausencia"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("cat_tarde")) = False Then
                oitem.SubItems.Add(oDR("cat_tarde"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("cat_anticipada")) = False Then
                oitem.SubItems.Add(oDR("cat_anticipada"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("cat_psp")) = False Then
                oitem.SubItems.Add(oDR("cat_psp"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("cat_pausa")) = False Then
                oitem.SubItems.Add(oDR("cat_pausa"))
            Else
                oitem.SubItems.Add("")
            End If

            ' Unlike the other flags, a null cat_pausa_horario is shown as "N" rather than blank.
            If IsDBNull(oDR("cat_pausa_horario")) = False Then
                oitem.SubItems.Add(oDR("cat_pausa_horario"))
            Else
                oitem.SubItems.Add("N")
            End If

            If IsDBNull(oDR("cat_feriado")) = False Then
                oitem.SubItems.Add(oDR("cat_feriado"))
            Else
                oitem.SubItems.Add("")
            End If


            ' Shading depends on the count of rows already added, starting at 0, not on any value
            ' in the row. The item and all eight subitems get the same color.
            If Funciones.fEsImpar(nCuenta) = True Then
                oitem.BackColor = Color.LightGray
                oitem.SubItems(1).BackColor = Color.LightGray
                oitem.SubItems(2).BackColor = Color.LightGray
                oitem.SubItems(3).BackColor = Color.LightGray
                oitem.SubItems(4).BackColor = Color.LightGray
                oitem.SubItems(5).BackColor = Color.LightGray
                oitem.SubItems(6).BackColor = Color.LightGray
                oitem.SubItems(7).BackColor = Color.LightGray
                oitem.SubItems(8).BackColor = Color.LightGray

            End If
            oLista.Items.Add(oitem)
            nCuenta = nCuenta + 1
        Loop
        oDR.Close()


        Catch ex As Exception
            ' On failure the reader is closed here so it does not stay open on the shared
            ' connection used by the other routines.
            If oDR IsNot Nothing AndAlso Not oDR.IsClosed Then
                oDR.Close()
            End If
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts oCategoria unless another category already has the same description, then writes the
    ''' new row's id back into oCategoria.IDCategoria. Returns 0 on success, -6 when the description
    ''' is taken, and eDESCONOCIDO when the insert affects no rows or anything throws.
    ''' </summary>
    Public Function fAltaCategoria(ByVal CNX As OleDbConnection, ByVal oCategoria As cCatergoria) As Integer
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader
        Dim bOkey As Boolean

        oCMD.Connection = CNX
        bOkey = True
        Try

            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If
            oCMD.CommandText = "select * from categorias where cat_descripcion = ?"
            oCMD.Parameters.Clear()
            ' Appending "" turns a Nothing description into an empty string, so the check and the
            ' insert never bind a null. Every parameter below is bound as text in the same way.
            oCMD.Parameters.AddWithValue("?", oCategoria.Descripcion & "")
            oDR = oCMD.ExecuteReader
            ' Any matching row marks a duplicate. The body only sets -6 and the flag, so two
            ' matches give the same result as one.
            Do While oDR.Read

                fAltaCategoria = -6
                bOkey = False

            Loop
            oDR.Close()

            If bOkey Then
                ' OleDb ignores the "?" names and binds parameters by position, so the nine
                ' AddWithValue calls must follow this column list exactly, ending with feriado,
                ' franco, pausa_horario.
                oCMD.CommandText = "insert into categorias (cat_descripcion, cat_ausencia, cat_tarde, cat_anticipada, " & _
                                    " cat_psp, cat_pausa, cat_feriado, cat_franco, cat_pausa_horario) " & _
                                    "values (?,?,?,?,?,?,?,?,?)"
                oCMD.Parameters.Clear()
                oCMD.Parameters.AddWithValue("?", oCategoria.Descripcion & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlAusencia & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlTarde & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlAnticipado & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlPSP & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlPausa & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlFeriado & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlFranco & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlPausaHorario & "")

                If oCMD.ExecuteNonQuery > 0 Then
                    fAltaCategoria = 0
                    ' The id is looked up again by description, which the check above keeps
                    ' unique, so this finds the row just inserted. If several rows matched, the
                    ' last one read would win.
                    oCMD.CommandText = "select * from categorias  where cat_descripcion = ?"
                    oCMD.Parameters.Clear()
                    oCMD.Parameters.AddWithValue("?", oCategoria.Descripcion & "")
                    oDR = oCMD.ExecuteReader
                    Do While oDR.Read
                        oCategoria.IDCategoria = CLng(oDR("idcategoria"))
                    Loop
                    oDR.Close()
                Else
                    fAltaCategoria = eDESCONOCIDO
                End If
            End If

        Catch ex As Exception
            fAltaCategoria = eDESCONOCIDO
            MessageBox.Show(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Updates the category identified by IDCategoria and refuses a description already used by a
    ''' different category, with the same return codes as fAltaCategoria. It does not open CNX
    ''' itself, so the caller must pass an open connection; a closed one makes ExecuteReader throw
    ''' and the result is eDESCONOCIDO.
    ''' </summary>
    Public Function fEditarCategoria(ByVal CNX As OleDbConnection, ByVal oCategoria As cCatergoria) As Integer
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader
        Dim bOkey As Boolean

        oCMD.Connection = CNX
        bOkey = True
        Try
            ' Leaving out the category's own id lets a save that keeps the current description
            ' pass. For example, category 5 named "Admin" can be saved as "Admin" again, but
            ' renaming category 6 to "Admin" returns -6.
            oCMD.CommandText = "select * from categorias where cat_descripcion  = ? and not idcategoria = " & oCategoria.IDCategoria
            oCMD.Parameters.Clear()
            oCMD.Parameters.AddWithValue("?", oCategoria.Descripcion & "")
            oDR = oCMD.ExecuteReader
            Do While oDR.Read
                fEditarCategoria = -6
                bOkey = False
            Loop
            oDR.Close()

            If bOkey Then
                ' Here cat_pausa_horario comes before cat_franco, the reverse of the insert, and
                ' the parameters below follow this order. Keep both in step when columns are
                ' moved.
                oCMD.CommandText = "update categorias  set cat_descripcion = ?, " & _
                                    "cat_ausencia = ?, " & _
                                    "cat_tarde = ?, " & _
                                    "cat_anticipada = ?, " & _
                                    "cat_psp = ?, " & _
                                    "cat_pausa = ?, " & _
                                    "cat_feriado = ?, " & _
                                    "cat_pausa_horario = ?, " & _
                                    "cat_franco = ? where idcategoria = " & oCategoria.IDCategoria
                oCMD.Parameters.Clear()
                oCMD.Parameters.AddWithValue("?", oCategoria.Descripcion & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlAusencia & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlTarde & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlAnticipado & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlPSP & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlPausa & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlFeriado & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlPausaHorario & "")
                oCMD.Parameters.AddWithValue("?", oCategoria.ControlFranco & "")


                ' Zero affected rows, for example when IDCategoria matches no row, is reported as
                ' eDESCONOCIDO rather than success.
                If oCMD.ExecuteNonQuery > 0 Then
                    fEditarCategoria = 0

                Else
                    fEditarCategoria = eDESCONOCIDO
                End If
            End If
        Catch ex As Exception
            fEditarCategoria = eDESCONOCIDO
            ' The command text is shown with the message, so the SQL with the concatenated id is
            ' visible when the update fails.
            MessageBox.Show(ex.Message & " " & oCMD.CommandText)
        End Try


    End Function


    ''' <summary>
    ''' Fills the ListView with eleven columns per novedad. Horario and justificación ids are turned
    ''' into descriptions by calling fBuscarDescripcion with a lookup query on the same oCNX, so
    ''' each row costs two extra queries.
    ''' </summary>
    Public Sub pCargarNovedades(ByVal sSeleccion As String, ByVal oLista As System.Windows.Forms.ListView)
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader
        Dim oitem As ListViewItem
        Dim nCuenta As Integer

        oLista.Columns.Clear()
        oLista.Columns.Add("Id", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Descripcion", 120, HorizontalAlignment.Left)
        oLista.Columns.Add("Desde", 60, HorizontalAlignment.Left)
        oLista.Columns.Add("Hasta", 60, HorizontalAlignment.Left)
        oLista.Columns.Add("Tipo", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Afecta", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Horario", 60, HorizontalAlignment.Left)
        ' The header text comes from msgJustificacion rather than a literal.
        oLista.Columns.Add(msgJustificacion, 60, HorizontalAlignment.Left)
        oLista.Columns.Add("FPN", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("FPE", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("FCD", 40, HorizontalAlignment.Left)

        oLista.View = View.Details


        oCMD.CommandText = sSeleccion
        oCMD.Connection = oCNX

        Try
        If oCNX.State = ConnectionState.Closed Then
            oCNX.Open()
        End If


        oDR = oCMD.ExecuteReader

        ' As in pCargarCategorias, old items are removed only once the reader exists.
        oLista.Items.Clear()
        nCuenta = 0
        Do While oDR.Read

            oitem = New ListViewItem
            oitem.Text = CStr(oDR("idnovedad"))
            If IsDBNull(oDR("nov_descripcion")) = False Then
                oitem.SubItems.Add(oDR("nov_descripcion"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("nov_desde")) = False Then
                oitem.SubItems.Add(oDR("nov_Desde"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("nov_hasta")) = False Then
                oitem.SubItems.Add(oDR("nov_hasta"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("nov_tipo")) = False Then
                oitem.SubItems.Add(oDR("nov_tipo"))
            Else
                oitem.SubItems.Add("")
            End If

            If IsDBNull(oDR("nov_afecta")) = False Then
                oitem.SubItems.Add(oDR("nov_afecta"))
            Else
                oitem.SubItems.Add("")
            End If

            ' The raw nov_horario value is concatenated into the lookup query, and whatever
            ' fBuscarDescripcion returns becomes the cell text.
            oitem.SubItems.Add(fBuscarDescripcion("select hor_descripcion as descripcion from horarios where idhorario = " & oDR("nov_horario"), oCNX))

            oitem.SubItems.Add(fBuscarDescripcion("select jus_descripcion as descripcion from justificaciones where idjustificacion = " & oDR("nov_justificacion"), oCNX))

            ' The three feriado flags are added as read, without the empty-string fallback used
            ' for the other columns.
            oitem.SubItems.Add(oDR("nov_fer_paga_normales"))
            oitem.SubItems.Add(oDR("nov_fer_paga_Extras"))
            oitem.SubItems.Add(oDR("nov_fer_cruce_dia"))

            If Funciones.fEsImpar(nCuenta) = True Then
                oitem.BackColor = Color.LightGray
                oitem.SubItems(1).BackColor = Color.LightGray
                oitem.SubItems(2).BackColor = Color.LightGray
                oitem.SubItems(3).BackColor = Color.LightGray
                oitem.SubItems(4).BackColor = Color.LightGray
                oitem.SubItems(5).BackColor = Color.LightGray
                oitem.SubItems(6).BackColor = Color.LightGray
                oitem.SubItems(7).BackColor = Color.LightGray
                oitem.SubItems(8).BackColor = Color.LightGray
                oitem.SubItems(9).BackColor = Color.LightGray
            End If

            oLista.Items.Add(oitem)
            nCuenta = nCuenta + 1
        Loop
        oDR.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts oNovedad and stores the largest idnovedad as its new id. No duplicate check is made,
    ''' so the result is only 0 or eDESCONOCIDO.
    ''' </summary>
    Public Function fAltaNovedad(ByVal CNX As OleDbConnection, ByVal oNovedad As cNovedad) As Integer
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader
        Dim bOkey As Boolean

        oCMD.Connection = CNX
        bOkey = True
        Try

            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If


            If bOkey Then
                ' Desde and Hasta go into the SQL as quoted text, and Horario and Justificacion as
                ' bare values, leaving eight "?" placeholders. The parameters below bind to them
                ' in this order: description, desdestr, hastastr, tipo, afecta, paga normales,
                ' paga extras, cruce día.
                oCMD.CommandText = "insert into novedades (nov_descripcion, nov_desde, nov_hasta, nov_desdestr, nov_hastastr, nov_tipo, nov_afecta, nov_horario, " & _
                                    "nov_justificacion,  nov_fer_paga_normales, nov_fer_paga_extras, nov_fer_cruce_dia) " & _
                                    " values (?,'" & oNovedad.Desde & "','" & oNovedad.Hasta & "',?,?,?,?," & _
                                    oNovedad.Horario & "," & oNovedad.Justificacion & ",?,?,?)"
                oCMD.Parameters.Clear()
                oCMD.Parameters.AddWithValue("?", oNovedad.Descripcion & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.DesdeStr & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.HastaStr & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.Tipo & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.Afecta & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.FeriadoPagaNormales & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.FeriadoPagaExtras & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.FeraidoCruzaDia & "")
                If oCMD.ExecuteNonQuery > 0 Then
                    fAltaNovedad = 0
                    ' max(idnovedad) picks the row just inserted as long as ids grow with each
                    ' insert and no other insert came in between.
                    oCMD.CommandText = "select max(idnovedad) as ID from novedades "
                    oCMD.Parameters.Clear()
                    oDR = oCMD.ExecuteReader
                    Do While oDR.Read
                        oNovedad.IDNovedad = CLng(oDR("ID"))
                    Loop
                    oDR.Close()
                Else
                    fAltaNovedad = eDESCONOCIDO
                End If
            End If

        Catch ex As Exception
            fAltaNovedad = eDESCONOCIDO
            MessageBox.Show(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Rewrites every field of the novedad identified by IDNovedad. Returns 0 when a row was
    ''' changed and eDESCONOCIDO when none matched or an error occurred.
    ''' </summary>
    Public Function fEditarNovedad(ByVal CNX As OleDbConnection, ByVal oNovedad As cNovedad) As Integer
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader
        Dim bOkey As Boolean

        oCMD.Connection = CNX
        bOkey = True
        Try

            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If


            If bOkey Then
                ' In this statement paga_extras comes before paga_normales, the reverse of the
                ' insert, and the parameters below use the same order.
                oCMD.CommandText = "update novedades " & _
                                    "set nov_descripcion = ?, " & _
                                    "nov_desde  = '" & oNovedad.Desde & "', " & _
                                    "nov_hasta = '" & oNovedad.Hasta & "'," & _
                                    "nov_desdestr = ?," & _
                                    "nov_hastastr = ?, " & _
                                    "nov_tipo = ?, " & _
                                    "nov_afecta = ?, " & _
                                    "nov_horario = " & oNovedad.Horario & ", " & _
                                    "nov_justificacion = " & oNovedad.Justificacion & " , " & _
                                    "nov_fer_paga_extras = ?, " & _
                                    "nov_fer_paga_normales = ?, " & _
                                    "nov_fer_cruce_dia = ? " & _
                                    "where idnovedad = " & oNovedad.IDNovedad
                oCMD.Parameters.Clear()
                oCMD.Parameters.AddWithValue("?", oNovedad.Descripcion & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.DesdeStr & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.HastaStr & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.Tipo & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.Afecta & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.FeriadoPagaExtras & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.FeriadoPagaNormales & "")
                oCMD.Parameters.AddWithValue("?", oNovedad.FeraidoCruzaDia & "")

                If oCMD.ExecuteNonQuery > 0 Then
                    fEditarNovedad = 0
                Else
                    fEditarNovedad = eDESCONOCIDO
                End If
            End If

        Catch ex As Exception
            fEditarNovedad = eDESCONOCIDO
            MessageBox.Show(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same steps as fAltaCategoria for stations: -6 for a taken description, otherwise
    ''' insert and read max(idestacion) into IDEstacion.
    ''' </summary>
    Public Function fAltaEstacion(ByVal CNX As OleDbConnection, ByVal oEstacion As cEstacion) As Integer
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader
        Dim bOkey As Boolean

        oCMD.Connection = CNX
        bOkey = True
        Try

            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If

            oCMD.CommandText = "select * from estaciones where est_descripcion = ?"
            oCMD.Parameters.Clear()
            oCMD.Parameters.AddWithValue("?", oEstacion.Descripcion & "")
            oDR = oCMD.ExecuteReader
            Do While oDR.Read

                fAltaEstacion = -6
                bOkey = False

            Loop
            oDR.Close()

            If bOkey Then
                oCMD.CommandText = "insert into estaciones (est_descripcion) " & _
                                    "values (?)"
                oCMD.Parameters.Clear()
                oCMD.Parameters.AddWithValue("?", oEstacion.Descripcion & "")

                If oCMD.ExecuteNonQuery > 0 Then
                    fAltaEstacion = 0
                    ' The new id is found by max rather than by description, so it depends on ids
                    ' growing with each insert.
                    oCMD.CommandText = "select max(idestacion) as ID from estaciones"
                    oCMD.Parameters.Clear()
                    oDR = oCMD.ExecuteReader
                    Do While oDR.Read
                        oEstacion.IDEstacion = CLng(oDR("ID"))
                    Loop
                    oDR.Close()
                Else
                    fAltaEstacion = eDESCONOCIDO
                End If
            End If

        Catch ex As Exception
            fAltaEstacion = eDESCONOCIDO
            ' The error box names the routine and includes the SQL text.
            MessageBox.Show(ex.Message & " CMD: " & oCMD.CommandText, "Rutina fAltaEstacion", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Unlike fAltaEstacion, no description check is made. Returns 0 when a row with IDEstacion was
    ''' updated and eDESCONOCIDO otherwise.
    ''' </summary>
    Public Function fEditarEstacion(ByVal CNX As OleDbConnection, ByVal oEstacion As cEstacion) As Integer
        Dim oCMD As New OleDbCommand
        Dim bOkey As Boolean

        oCMD.Connection = CNX
        bOkey = True
        Try

            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If

            If bOkey Then
                oCMD.CommandText = "update estaciones " & _
                                    "set est_descripcion = ? " & _
                                    "where idestacion = " & oEstacion.IDEstacion
                oCMD.Parameters.Clear()
                oCMD.Parameters.AddWithValue("?", oEstacion.Descripcion & "")

                If oCMD.ExecuteNonQuery > 0 Then
                    fEditarEstacion = 0

                Else
                    fEditarEstacion = eDESCONOCIDO
                End If
            End If
        Catch ex As Exception
            fEditarEstacion = eDESCONOCIDO
            MessageBox.Show(ex.Message & " ocmd: " & oCMD.CommandText, "Rutina fEditarEstacion", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function


    ''' <summary>
    ''' Lists people as an ID plus "surname, name". The query must return ID, per_apellido and
    ''' per_nombre.
    ''' </summary>
    Public Sub pCargarPersonasNovedad(ByVal sComando As String, ByVal ocnx As OleDbConnection, ByVal oLista As System.Windows.Forms.ListView, Optional ByVal oIDNovedad As Object = Nothing)
        Dim oCMD As New OleDbCommand
        Dim oDR As OleDbDataReader

        Dim oItem As ListViewItem

        oLista.Items.Clear()

        oLista.Columns.Clear()

        oLista.Columns.Add("ID", 40, HorizontalAlignment.Left)
        oLista.Columns.Add("Apellido, Nombre", 200, HorizontalAlignment.Left)

        oLista.View = View.Details

        ' VB names ignore case, so the parameter ocnx hides the shared oCNX here and the routine
        ' uses the connection passed in.
        oCMD.Connection = ocnx
        Try
            If ocnx.State = ConnectionState.Closed Then
                ocnx.Open()
            End If
            oCMD.CommandText = sComando
            ' When oIDNovedad is given it binds to the first "?" in sComando. Without it no
            ' parameter is added, so sComando must then have no placeholder.
            If oIDNovedad IsNot Nothing Then oCMD.Parameters.AddWithValue("?", oIDNovedad)
            oDR = oCMD.ExecuteReader
            Dim nCuenta As Integer
            nCuenta = 0
            Do While oDR.Read
                oItem = New ListViewItem

                oItem.Text = CStr(oDR("ID"))
                ' Surname and name share one subitem, so each row has two cells and only subitem 1
                ' needs shading.
                oItem.SubItems.Add(oDR("per_apellido") & ", " & oDR("per_nombre"))
                If Funciones.fEsImpar(nCuenta) = True Then
                    oItem.BackColor = Color.LightGray
                    oItem.SubItems(1).BackColor = Color.LightGray
                End If
                oLista.Items.Add(oItem)
                nCuenta = nCuenta + 1
            Loop

            oDR.Close()


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads schedules into lvHorarios with five columns and turns the stored hor_tipo and
    ''' hor_calculo codes into display text through Funciones.fMsgTipoHorario and fMsgTipoCalculo.
    ''' </summary>
    Public Sub pCargarHorarios(ByVal sComando As String, ByRef lvHorarios As ListView)
        Dim oCMD As System.Data.OleDb.OleDbCommand
        Dim oDR As System.Data.OleDb.OleDbDataReader
        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If
            ' ListView.Clear removes both items and columns, so the headers are added after it.
            ' Since this runs after opening oCNX, a failed open leaves the old list untouched.
            lvHorarios.Columns.Clear()
            lvHorarios.Clear()
            lvHorarios.Columns.Add("ID", 40, HorizontalAlignment.Left)
            lvHorarios.Columns.Add("Codigo", 50, HorizontalAlignment.Left)
            lvHorarios.Columns.Add("Descripcion", 90, HorizontalAlignment.Left)
            lvHorarios.Columns.Add("Tipo", 110, HorizontalAlignment.Left)
            lvHorarios.Columns.Add("Calculo", 70, HorizontalAlignment.Center)
            lvHorarios.View = System.Windows.Forms.View.Details


            oCMD = New System.Data.OleDb.OleDbCommand(sComando, oCNX)
            oDR = oCMD.ExecuteReader
            Dim oItem As ListViewItem
            Dim nCuenta As Integer
            nCuenta = 0
            Do While oDR.Read
                oItem = New ListViewItem
                oItem.Text = CStr(oDR("Idhorario"))
                If IsDBNull(oDR("hor_codigo")) = False Then
                    oItem.SubItems.Add(oDR("hor_codigo"))
                Else
                    oItem.SubItems.Add("")
                End If

                If IsDBNull(oDR("hor_descripcion")) = False Then
                    oItem.SubItems.Add(oDR("hor_descripcion"))
                Else
                    oItem.SubItems.Add("")
                End If

                If IsDBNull(oDR("hor_tipo")) = False Then
                    ' The code is passed as text, and the helper's return value is what the Tipo
                    ' column shows. The Calculo column below works the same way.
                    oItem.SubItems.Add(Funciones.fMsgTipoHorario(CStr(oDR("hor_tipo"))))
                Else
                    oItem.SubItems.Add("")
                End If

                If IsDBNull(oDR("hor_calculo")) = False Then
                    oItem.SubItems.Add(Funciones.fMsgTipoCalculo(CStr(oDR("hor_calculo"))))
                Else
                    oItem.SubItems.Add("")
                End If

                ' Uses the same counter-based shading as the other loaders, over the item and its
                ' four subitems.
                If Funciones.fEsImpar(nCuenta) = True Then
                    oItem.BackColor = Color.LightGray
                    oItem.SubItems(1).BackColor = Color.LightGray
                    oItem.SubItems(2).BackColor = Color.LightGray
                    oItem.SubItems(3).BackColor = Color.LightGray
                    oItem.SubItems(4).BackColor = Color.LightGray

                End If
                lvHorarios.Items.Add(oItem)
                nCuenta = nCuenta + 1
            Loop

            oDR.Close()

        Catch ex As OleDbException
            ' Only OleDbException is caught, so other failures, such as the cast error from CStr
            ' on a null Idhorario, reach the caller instead of a message box.
            MessageBox.Show("error " & ex.Message)
        End Try
    End Sub

End Module
End Namespace
