' Checks and writes persona and reloj rows in an OleDb database, fills combo boxes and list views
' from caller-supplied SELECT text, and looks up a single ID or Descripcion value. Each routine
' opens the connection if it is closed and leaves it open, so a later call reuses it. The save
' routines run a chain of duplicate-check SELECTs before the UPDATE or INSERT, stop at a hit and
' return its negative code, with 0 or a new id meaning success. Most values reach the SQL through
' positional '?' parameters added by pAgregarParametro and pAgregarValor, so the order of those
' calls must match the order of placeholders in the command text.
Imports System.Data.OleDb

Namespace AlteVel
Partial Module General
    'Modalidades de operación

    Private Sub pAgregarParametro(cmd As OleDbCommand, sValor As String)
        ' OleDb binds parameters by position, not by name, so "?" is only a label. A Nothing
        ' string is sent as an empty string rather than NULL, so string columns set through this
        ' helper get '' instead of NULL.
        cmd.Parameters.AddWithValue("?", If(sValor, ""))
    End Sub

    ''' <summary>
    ''' Passes any object as it is, except that Nothing becomes DBNull.Value so the column receives
    ''' NULL; the CObj cast gives both branches of If() the common type Object.
    ''' </summary>
    Private Sub pAgregarValor(cmd As OleDbCommand, oValor As Object)
        cmd.Parameters.AddWithValue("?", If(oValor, CObj(DBNull.Value)))
    End Sub

    'Valor Retorno:
    '0 - OK
    '-1 a -5 - VALORES EXISTENTES
    'oPersona.IDPersona = -2 - Apellido y nombre
    'oPersona.IDPersona = -3 - Tarjeta
    'oPersona.IDEnroll = -4 - Numero
    'oPersona.legajo = -10 - error en constraint legajo (está duplicado)
    'oPersona.IDPersona = -11 - Desconocido
    'oPersona.IDPersona = -5 - Nombre corto
    Public Function fModificarPersona(oCNX As OleDbConnection, opersona As persona, bControl As Boolean) As Integer
        ' Validates opersona against the other persona rows, then updates it in place. Every check
        ' excludes the row's own id_persona, so saving a persona unchanged does not collide with
        ' itself. Checks run in the order name, nombre_corto, card, enroll id, legajo. With no
        ' duplicate and no exception the result is 0.
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim iRet As Integer
        ' iRet stays 0 until a check finds a row; each While loop sets the same code on every
        ' matching row, so two duplicates give the same value as one.
        iRet = 0
        Try
            ' Opens the connection only when it is closed; an open one is reused, and this
            ' function never closes it.
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            cmd.Connection = oCNX
            ' Apellido and nombre must match together, so a persona sharing only one of them
            ' passes. E.g. saving id 5 as 'Perez','Ana' returns -2 if id 9 is also 'Perez','Ana',
            ' but not if id 9 is 'Perez','Luis'.
            cmd.CommandText = "select * from persona where apellido = ? and nombre  = ? and not id_persona = ?"
            ' The same command object serves every query, so its parameters are cleared before
            ' each new set of placeholders is added.
            cmd.Parameters.Clear()
            pAgregarParametro(cmd, opersona.Apellido)
            pAgregarParametro(cmd, opersona.Nombre)
            pAgregarValor(cmd, opersona.IDPersona)
            dr = cmd.ExecuteReader
            While dr.Read
                'VALOR EXISTENTE: Apellido y nombre están duplicados
                iRet = -2
            End While
            ' The reader must be closed before the next ExecuteReader on this command and
            ' connection.
            dr.Close()
            If iRet < 0 Then GoTo Salida
            ' An empty nombre_corto is not checked, so any number of personas may share a blank
            ' short name; a Nothing value also compares equal to "" here and skips the check.
            If opersona.NombreCorto <> "" Then
                cmd.CommandText = "select * from persona where nombre_corto = ? and not id_persona = ?"
                cmd.Parameters.Clear()
                pAgregarParametro(cmd, opersona.NombreCorto)
                pAgregarValor(cmd, opersona.IDPersona)
                dr = cmd.ExecuteReader
                While dr.Read
                    'VALOR EXISTENTE: Nombre corto está duplicado
                    iRet = -5
                End While
                dr.Close()
                If iRet < 0 Then GoTo Salida
            End If

            ' A card value of '0' is never reported as a duplicate, because rows whose tarjeta_zk
            ' is '0' are excluded; a Nothing card goes in as DBNull, which matches no row.
            cmd.CommandText = "select * from persona where tarjeta_zk = ? and not tarjeta_zk = '0' and not id_persona = ?"
            cmd.Parameters.Clear()
            pAgregarValor(cmd, opersona.Tarjeta)
            pAgregarValor(cmd, opersona.IDPersona)
            dr = cmd.ExecuteReader
            While dr.Read
                'VALOR EXISTENTE: Tarjeta duplicada
                iRet = -3
            End While
            dr.Close()
            If iRet < 0 Then GoTo Salida
            ' The enroll id is checked only when positive, against the tarjeta column where the
            ' update below stores it. No jump follows this check, so the legajo check still runs
            ' and, on a hit, eLEGAJO replaces -4 in iRet.
            If opersona.IDEnroll > 0 Then
                cmd.CommandText = "select * from persona where tarjeta = ? and not id_persona = ?"
                cmd.Parameters.Clear()
                pAgregarValor(cmd, opersona.IDEnroll)
                pAgregarValor(cmd, opersona.IDPersona)
                dr = cmd.ExecuteReader
                While dr.Read
                    'VALOR EXISTENTE: ID enroll está duplicado
                    iRet = -4
                End While
                dr.Close()
            End If
            'oPersona.legajo = -10 - error en constraint legajo (está duplicado)

            If Not (Not bControl And opersona.Legajo = "") Then
                ' The legajo check is skipped only when bControl is False and the legajo is empty.
                ' E.g. bControl False with Legajo '' skips it, while bControl True checks even an
                ' empty legajo against other personas with an empty legajo.
                cmd.CommandText = "select * from persona where legajo = ? " & " and not id_persona = ?"
                cmd.Parameters.Clear()
                pAgregarParametro(cmd, opersona.Legajo)
                pAgregarValor(cmd, opersona.IDPersona)
                dr = cmd.ExecuteReader
                While dr.Read
                    'VALOR EXISTENTE: legajo está duplicado
                    iRet = eLEGAJO
                End While
                dr.Close()
            End If

            ' This single test stops the update for either an enroll-id or a legajo duplicate.
            If iRet < 0 Then GoTo Salida

            Dim oIDE As Object
            ' A zero or negative enroll id means none, so tarjeta is written as NULL rather than
            ' that number.
            If opersona.IDEnroll <= 0 Then
                oIDE = DBNull.Value
            Else
                oIDE = opersona.IDEnroll
            End If

            ' There are 13 placeholders: 12 columns of persona in SET order, then IDPersona for the
            ' WHERE clause. The enroll id goes to tarjeta and the card to tarjeta_zk, as
            ' fAltaPersona stores them.
            cmd.CommandText = "update persona set apellido = ?, nombre = ?, nombre_corto = ?, tarjeta = ?, tarjeta_zk = ?, legajo = ?, fecha_alta = ?, fecha_baja = ?, id_perfil_acceso = ?, id_tipo_persona = ?, tipo_privilegio_reloj = ?, empresa_visita = ? where id_persona = ?"
            cmd.Parameters.Clear()
            pAgregarParametro(cmd, opersona.Apellido)
            pAgregarParametro(cmd, opersona.Nombre)
            pAgregarParametro(cmd, opersona.NombreCorto)
            pAgregarValor(cmd, oIDE)
            pAgregarValor(cmd, opersona.Tarjeta)
            pAgregarParametro(cmd, opersona.Legajo)
            ' FechaAlta goes in as a string, and Nothing becomes '' through pAgregarParametro,
            ' unlike FechaBaja on the next line.
            pAgregarParametro(cmd, opersona.FechaAlta)
            ' An empty FechaBaja becomes Nothing and then DBNull through pAgregarValor, so
            ' clearing the end date stores NULL.
            pAgregarValor(cmd, If(opersona.FechaBaja = "", Nothing, opersona.FechaBaja))
            pAgregarValor(cmd, opersona.idPerfil)
            pAgregarValor(cmd, opersona.TipoPersona)
            pAgregarValor(cmd, opersona.PrivilegioReloj)
            pAgregarParametro(cmd, opersona.EmpresaVisita)
            pAgregarValor(cmd, opersona.IDPersona)

            ' iRet is already 0 at this point, so the result is 0 whether or not a row with that
            ' id_persona was changed.
            If cmd.ExecuteNonQuery > 0 Then
                iRet = 0
            End If

        Catch ex As OleDbException
            ' Only OleDbException is caught; it is shown to the user and reported as eDESCONOCIDO,
            ' and any other exception type reaches the caller.
            MessageBox.Show(ex.Message)
            iRet = eDESCONOCIDO
        End Try

' Every early exit from a duplicate check lands here with its negative code.
Salida:
        Return iRet
    End Function

    ''' <summary>
    ''' Replaces the combo's items with the descripcion column of each row returned by sSeleccion,
    ''' in query order. The query must return a column named descripcion, or the reader throws and
    ''' the error box names the combo and the query. Items are cleared before the Try, so a failing
    ''' query leaves the combo empty.
    ''' </summary>
    Public Sub pCargarCombo(sSeleccion As String, oCombo As ComboBox, oCNX As OleDbConnection)
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader

        oCombo.Items.Clear()
        cmd.CommandText = sSeleccion
        cmd.Connection = oCNX
        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            dr = cmd.ExecuteReader
            While dr.Read
                ' Items receive the raw column value, so a NULL descripcion is added as a DBNull
                ' object.
                oCombo.Items.Add(dr("descripcion"))
            End While
            dr.Close()
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message & ". cb: " & oCombo.Name & ". Query: " & sSeleccion, "Rutina pCargarCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same as pCargarCombo for a ToolStripComboBox, but the clearing sits inside the Try and the
    ''' error box shows only the message.
    ''' </summary>
    Public Sub pCargarComboTS(sSeleccion As String, oCombo As ToolStripComboBox, oCNX As OleDbConnection)
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Try
            oCombo.Items.Clear()
            cmd.CommandText = sSeleccion
            cmd.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            dr = cmd.ExecuteReader
            While dr.Read
                oCombo.Items.Add(dr("descripcion"))
            End While
            dr.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs sComando and returns the ID column of the last row read, as a Long. It returns -1 both
    ''' when there is no row and when anything throws, because the exception is caught and ignored,
    ''' so the caller cannot tell the two apart.
    ''' </summary>
    Public Function fBuscarID(sComando As String, oCNX As OleDbConnection) As Long
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim lRet As Long = -1

        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            cmd.Connection = oCNX
            cmd.CommandText = sComando
            dr = cmd.ExecuteReader
            While dr.Read
                ' Every row overwrites lRet, so with several rows only the last one is kept.
                lRet = dr("ID")
            End While
            dr.Close()
        Catch ex As Exception

        End Try

        Return lRet
    End Function

    ''' <summary>
    ''' Returns the Descripcion of the last row of sComando, or an empty string when there is no row
    ''' or any exception is thrown.
    ''' </summary>
    Public Function fBuscarDescripcion(sComando As String, oCNX As OleDbConnection) As String
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim sRet As String = ""

        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            cmd.Connection = oCNX
            cmd.CommandText = sComando
            dr = cmd.ExecuteReader
            While dr.Read
                ' A NULL Descripcion is skipped, so it keeps the value from an earlier row or the
                ' empty default.
                If Not IsDBNull(dr("Descripcion")) Then
                    sRet = dr("Descripcion")
                End If
            End While
            dr.Close()
            Return sRet
        Catch ex As Exception
            Return sRet
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds lvRegistradores with eleven fixed columns and one row per reloj row from
    ''' sSeleccion, running on oCNX. Item text fills column 0 and ten subitems fill columns 1 to 10
    ''' in header order, so adding or moving a column means changing the header list, the subitem
    ''' order and both color blocks that index SubItems up to 10.
    ''' </summary>
    Public Sub pCargarListaRegistradores(sSeleccion As String, lvRegistradores As ListView)
        Dim cmd As New OleDbCommand

        lvRegistradores.Columns.Clear()
        lvRegistradores.Columns.Add("ID", 40, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Descripcion", 90, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Numero", 50, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Modelo", 50, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Dir. IP", 60, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Puerto TCP", 70, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("COM", 30, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Velocidad", 30, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Archivo", 80, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Activo", 50, HorizontalAlignment.Left)
        lvRegistradores.Columns.Add("Enrola", 50, HorizontalAlignment.Left)

        ' Details view is what shows the columns and subitems as a grid.
        lvRegistradores.View = View.Details

        cmd.CommandText = ""
        ' dr starts as Nothing so the Catch block can tell whether a reader was opened before
        ' closing it.
        Dim dr As OleDbDataReader = Nothing
        Try
            cmd.CommandText = sSeleccion
            cmd.Connection = oCNX

            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            lvRegistradores.Items.Clear()

            dr = cmd.ExecuteReader

            Dim iCont As Integer
            iCont = 0
            While dr.Read
                Dim lvi As New ListViewItem

                ' id_reloj is read without a NULL check, so every row the query returns needs one.
                lvi.Text = dr("id_reloj")
                If Not IsDBNull(dr("descripcion")) Then
                    lvi.SubItems.Add(dr("descripcion"))
                Else
                    lvi.SubItems.Add("")
                End If
                If Not IsDBNull(dr("id_fabrica")) Then
                    lvi.SubItems.Add(dr("id_fabrica"))
                Else
                    lvi.SubItems.Add("")
                End If
                ' id_tipo_reloj is mapped through nested equality tests to one of the module's
                ' model label constants, with code 9 shown as literal text; any code not listed
                ' gives an empty Modelo cell.
                If dr("id_tipo_reloj") = 1 Then
                    lvi.SubItems.Add(msgOPTUM)
                Else
                    If dr("id_tipo_reloj") = 8 Then
                        lvi.SubItems.Add(msgBW)
                    Else
                        If dr("id_tipo_reloj") = 7 Then
                            lvi.SubItems.Add(msgTFT)
                        Else
                            If dr("id_tipo_reloj") = 2 Then
                                lvi.SubItems.Add(msgCHK2)
                            Else
                                If dr("id_tipo_reloj") = 9 Then
                                    lvi.SubItems.Add("Chekin XXI")
                                Else
                                    If dr("id_tipo_reloj") = 3 Then
                                        lvi.SubItems.Add(msgRUGBY)
                                    Else
                                        If dr("id_tipo_reloj") = 4 Then
                                            lvi.SubItems.Add(msgTEMPUS)
                                        Else
                                            If dr("id_tipo_reloj") = 5 Then
                                                lvi.SubItems.Add(msgPE)
                                            Else
                                                If dr("id_tipo_reloj") = 11 Then
                                                    lvi.SubItems.Add(msgSBXPC)
                                                Else
                                                    If dr("id_tipo_reloj") = 12 Then
                                                        lvi.SubItems.Add(msgFP_CLOCK)
                                                    Else
                                                        If dr("id_tipo_reloj") = 13 Then
                                                            lvi.SubItems.Add(msgFP_VL)
                                                        Else
                                                            lvi.SubItems.Add("")
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                If Not IsDBNull(dr("ip_tcp")) Then
                    lvi.SubItems.Add(dr("ip_tcp"))
                Else
                    lvi.SubItems.Add("")
                End If

                If Not IsDBNull(dr("puerto_tcp")) Then
                    lvi.SubItems.Add(dr("puerto_tcp"))
                Else
                    lvi.SubItems.Add("")
                End If

                If Not IsDBNull(dr("puerto_serie")) Then
                    lvi.SubItems.Add(dr("puerto_serie"))
                Else
                    lvi.SubItems.Add("")
                End If

                If Not IsDBNull(dr("velocidad")) Then
                    lvi.SubItems.Add(dr("velocidad"))
                Else
                    lvi.SubItems.Add("")
                End If

                If Not IsDBNull(dr("archivo_reg")) Then
                    lvi.SubItems.Add(dr("archivo_reg"))
                Else
                    lvi.SubItems.Add("")
                End If

                ' activo is compared with 'S'; any other stored value is shown as 'N'.
                If dr("activo") = "S" Then
                    lvi.SubItems.Add("S")
                Else
                    lvi.SubItems.Add("N")
                End If

                ' A NULL es_enrolador is shown as 'N'; a stored value is shown as it is.
                If Not IsDBNull(dr("es_enrolador")) Then
                    lvi.SubItems.Add(dr("es_enrolador"))
                Else
                    lvi.SubItems.Add("N")
                End If

                ' iCont starts at 0 and is passed to fEsImpar; each row it accepts gets light gray
                ' on the item and all ten subitems.
                If (fEsImpar(iCont)) Then
                    lvi.BackColor = Color.LightGray
                    lvi.SubItems(1).BackColor = Color.LightGray
                    lvi.SubItems(2).BackColor = Color.LightGray
                    lvi.SubItems(3).BackColor = Color.LightGray
                    lvi.SubItems(4).BackColor = Color.LightGray
                    lvi.SubItems(5).BackColor = Color.LightGray
                    lvi.SubItems(6).BackColor = Color.LightGray
                    lvi.SubItems(7).BackColor = Color.LightGray
                    lvi.SubItems(8).BackColor = Color.LightGray
                    lvi.SubItems(9).BackColor = Color.LightGray
                    lvi.SubItems(10).BackColor = Color.LightGray
                End If

                ' Active clocks get dark green text across the whole row; inactive ones keep the
                ' default color.
                If dr("activo") = "S" Then
                    lvi.ForeColor = Color.DarkGreen
                    lvi.SubItems(1).ForeColor = Color.DarkGreen
                    lvi.SubItems(2).ForeColor = Color.DarkGreen
                    lvi.SubItems(3).ForeColor = Color.DarkGreen
                    lvi.SubItems(4).ForeColor = Color.DarkGreen
                    lvi.SubItems(5).ForeColor = Color.DarkGreen
                    lvi.SubItems(6).ForeColor = Color.DarkGreen
                    lvi.SubItems(7).ForeColor = Color.DarkGreen
                    lvi.SubItems(8).ForeColor = Color.DarkGreen
                    lvi.SubItems(9).ForeColor = Color.DarkGreen
                    lvi.SubItems(10).ForeColor = Color.DarkGreen
                End If

                lvRegistradores.Items.Add(lvi)
                iCont += 1
            End While

            dr.Close()
        Catch ex As Exception
            ' Closes a reader left open by a failure mid-read so the connection can run later
            ' commands; the message includes the SQL text that failed.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            MessageBox.Show(ex.Message & ".  CMD: " & cmd.CommandText, "Error en rutina pCargarListaRegistradores", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a reloj row on oCNX and returns its new id_reloj, or -6 for a repeated descripcion,
    ''' -7 for an IP already held by a type-2 row, eDESCONOCIDO on a database error, or 0 if the
    ''' insert changed nothing. Unlike fModificarRegistrador, the descripcion check looks at every
    ''' reloj row, including rows with fecha_baja set and rows of other empresas. After the insert
    ''' the row is found again by descripcion.
    ''' </summary>
    Public Function fAltaRegistrador(CNX As OleDbConnection, Registrador As cRegistrador) As Integer
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader

        Dim iRet As Integer
        iRet = 0
        cmd.Connection = oCNX

        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            cmd.CommandText = "select * from reloj where descripcion = ?"
            cmd.Parameters.Clear()
            pAgregarParametro(cmd, Registrador.Descripcion)
            dr = cmd.ExecuteReader
            While dr.Read
                'Valor existente: Descripcion
                iRet = -6
            End While
            dr.Close()
            If iRet < 0 Then
                Return iRet
            End If

            ' A Nothing IP is sent as '' by pAgregarParametro, so it matches rows whose ip_tcp is
            ' an empty string but not rows where it is NULL.
            cmd.CommandText = "select * from reloj where ip_tcp = ?"
            cmd.Parameters.Clear()
            pAgregarParametro(cmd, Registrador.IP)
            dr = cmd.ExecuteReader
            While dr.Read
                ' An existing IP counts as a duplicate only when that row's id_tipo_comunicacion
                ' is 2; other rows with the same IP are allowed.
                If dr("id_tipo_comunicacion") = 2 Then
                    'Valor existente: IP
                    iRet = -7
                End If
            End While
            dr.Close()
            If iRet < 0 Then
                Return iRet
            End If

            ' id_reloj is the next after the highest, as reloj has no sequence of its own.
            cmd.CommandText = "insert into reloj (id_reloj, id_empresa, descripcion, id_fabrica, id_tipo_reloj, id_tipo_comunicacion, ip_tcp, puerto_tcp, puerto_serie, velocidad, archivo_reg, clave_comunicacion, activo, id_agente, estado_default, actualizar_hora, es_lector) values ((select coalesce(max(id_reloj), 0) + 1 from reloj), ?,?,?,?,?,?,?,?,?,?,?,?,?, ?,?,?)"
            cmd.Parameters.Clear()
            ' Seventeen columns take id_reloj from the subquery and sixteen '?' values, so these
            ' calls must follow that column order, starting with the configured empresa id. Numero
            ' goes to id_fabrica and Modelo to id_tipo_reloj, the columns
            ' pCargarListaRegistradores shows as Numero and Modelo.
            pAgregarValor(cmd, oSistemaCFG.EmpresaID)
            pAgregarParametro(cmd, Registrador.Descripcion)
            pAgregarParametro(cmd, Registrador.Numero)
            pAgregarParametro(cmd, Registrador.Modelo)
            ' TipoComunicacion is sent as text here but as its own value in fModificarRegistrador.
            pAgregarParametro(cmd, CStr(Registrador.TipoComunicacion))
            pAgregarParametro(cmd, Registrador.IP)
            pAgregarValor(cmd, Registrador.TCP)
            pAgregarParametro(cmd, Registrador.serie)
            pAgregarParametro(cmd, Registrador.Velocidad)
            pAgregarParametro(cmd, Registrador.Archivo)
            pAgregarParametro(cmd, Registrador.Clave)
            ' Booleans are stored as 'S' or 'N' flags.
            pAgregarParametro(cmd, If(Registrador.Activo, "S", "N"))
            pAgregarValor(cmd, Registrador.Estacion)
            pAgregarParametro(cmd, Registrador.Estado)
            pAgregarParametro(cmd, If(Registrador.ActualizarFechaHora, "S", "N"))
            pAgregarParametro(cmd, Registrador.EsLector)
            Dim iCant As Integer
            iCant = cmd.ExecuteNonQuery
            ' The new id is read back only after a successful insert; if several rows share the
            ' descripcion, the last one read is kept.
            If iCant > 0 Then
                cmd.CommandText = "select * from reloj where descripcion =  ?"
                cmd.Parameters.Clear()
                pAgregarParametro(cmd, Registrador.Descripcion)
                dr = cmd.ExecuteReader
                While dr.Read
                    iRet = dr("id_reloj")
                End While
            End If
            ' When the insert affected nothing, dr still refers to the reader closed above, and
            ' closing it again has no effect.
            dr.Close()
            ' The new clock is linked to the logged user: the list shows only the user's clocks.
            If iRet > 0 Then
                ' Runs only when a positive id was read back; iRet still holds that id and is
                ' returned below.
                cmd.CommandText = "insert into rel_reloj_usuario (id_reloj, id_usuario) values (?, ?)"
                cmd.Parameters.Clear()
                pAgregarValor(cmd, iRet)
                pAgregarValor(cmd, oUsuarioLogueado.id)
                cmd.ExecuteNonQuery()
            End If
            Return iRet
        Catch ex As OleDbException
            ' Only OleDbException is handled; the message and then the failing SQL are shown in
            ' two separate boxes.
            iRet = eDESCONOCIDO
            MessageBox.Show(ex.Message)
            MessageBox.Show(cmd.CommandText)
            Return iRet
        End Try
    End Function


    ''' <summary>
    ''' Updates an existing reloj row on oCNX and returns 0, -6, -7 or eDESCONOCIDO with the same
    ''' meanings as fAltaRegistrador. Its duplicate checks skip the row itself, rows with a
    ''' fecha_baja and rows of other empresas, so a retired clock's description or IP can be reused.
    ''' </summary>
    Public Function fModificarRegistrador(CNX As OleDbConnection, Registrador As cRegistrador) As Integer
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader

        Dim iRet As Integer
        iRet = 0
        cmd.Connection = oCNX
        Try
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            'VALOR EXISTENTE: Descripcion duplicada
            cmd.CommandText = "select * from reloj where fecha_baja is null and descripcion = ? and not id_reloj = ? and id_empresa = ?"
            cmd.Parameters.Clear()
            pAgregarParametro(cmd, Registrador.Descripcion)
            pAgregarValor(cmd, Registrador.IDRegistrador)
            pAgregarValor(cmd, oSistemaCFG.EmpresaID)

            dr = cmd.ExecuteReader
            While dr.Read
                'Valor existente: Descripcion
                iRet = -6
            End While
            dr.Close()
            If iRet < 0 Then
                Return iRet
            End If

            'VALOR EXISTENTE: IP duplicada
            cmd.CommandText = "select * from reloj where fecha_baja is null and ip_tcp = ? and not id_reloj = ? and id_empresa = ?"
            cmd.Parameters.Clear()
            pAgregarParametro(cmd, Registrador.IP)
            pAgregarValor(cmd, Registrador.IDRegistrador)
            pAgregarValor(cmd, oSistemaCFG.EmpresaID)
            dr = cmd.ExecuteReader
            While dr.Read
                ' As on insert, an existing IP counts only for an Ethernet row (type 2).
                If dr("id_tipo_comunicacion") = 2 Then
                    'Valor existente: IP
                    iRet = -7
                End If
            End While
            dr.Close()
            If iRet < 0 Then
                Return iRet
            End If

            ' activo and actualizar_hora are placed in the SQL text as 'S' or 'N' rather than
            ' passed as parameters, so they take no '?' slot; the fourteen calls below fill
            ' fourteen placeholders.
            Dim sActivo As String
            If Registrador.Activo Then
                sActivo = "S"
            Else
                sActivo = "N"
            End If

            Dim sActualizar As String
            If Registrador.ActualizarFechaHora Then
                sActualizar = "S"
            Else
                sActualizar = "N"
            End If

            cmd.CommandText = "update reloj set descripcion = ?, id_fabrica = ?, id_tipo_reloj = ?, id_tipo_comunicacion = ?, ip_tcp = ?, puerto_tcp = ?, puerto_serie = ?, velocidad = ?, clave_comunicacion = ?, archivo_reg = ?, activo = '" & sActivo & "', actualizar_hora = '" & sActualizar & "', id_agente = ?, estado_default = ?, es_lector = ? where id_reloj = ?"
            cmd.Parameters.Clear()
            pAgregarParametro(cmd, Registrador.Descripcion)
            ' Numero and IP are trimmed here but not in fAltaRegistrador, so surrounding spaces
            ' are kept on insert and dropped on update.
            pAgregarParametro(cmd, Trim(Registrador.Numero))
            pAgregarParametro(cmd, Registrador.Modelo)
            pAgregarValor(cmd, Registrador.TipoComunicacion)
            pAgregarParametro(cmd, Trim(Registrador.IP))
            pAgregarValor(cmd, Registrador.TCP)
            pAgregarParametro(cmd, Registrador.serie)
            pAgregarParametro(cmd, Registrador.Velocidad)
            ' Clave comes before Archivo because the SET list names clave_comunicacion first, the
            ' reverse of the insert's column order.
            pAgregarParametro(cmd, Registrador.Clave)
            pAgregarParametro(cmd, Registrador.Archivo)
            pAgregarValor(cmd, Registrador.Estacion)
            pAgregarParametro(cmd, Registrador.Estado)
            pAgregarParametro(cmd, Registrador.EsLector)
            pAgregarValor(cmd, Registrador.IDRegistrador)
            Dim iCant As Integer
            iCant = cmd.ExecuteNonQuery
            ' A zero row count also leaves iRet at 0, so the result does not show whether id_reloj
            ' existed.
            If iCant > 0 Then
                iRet = 0
            End If
            Return iRet

        Catch ex As OleDbException
            iRet = eDESCONOCIDO
            MessageBox.Show("Rutina de modificar registrador. Error: " & ex.Message)
            MessageBox.Show(cmd.CommandText)
            Return iRet
        End Try
    End Function

    ''' <summary>
    ''' Fills lvUsuarios with four columns from the usuario_id, usuario_apellido, usuario_nombre and
    ''' usuario_login columns of sSeleccion, running on oCNX and using the same gray row coloring as
    ''' the clock list. Any error shows a fixed message with no detail.
    ''' </summary>
    Public Sub pCargarListaUsuarios(sSeleccion As String, lvUsuarios As ListView)
        Dim cmd As New OleDbCommand

        lvUsuarios.Columns.Clear()
        lvUsuarios.Columns.Add("ID", 40, HorizontalAlignment.Left)
        lvUsuarios.Columns.Add("Apellido", 130, HorizontalAlignment.Left)
        lvUsuarios.Columns.Add("Nombre", 130, HorizontalAlignment.Left)
        lvUsuarios.Columns.Add("Usuario", 200, HorizontalAlignment.Left)


        lvUsuarios.View = View.Details

        Try
            cmd.CommandText = sSeleccion
            cmd.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If

            lvUsuarios.Items.Clear()
            Dim dr As OleDbDataReader
            dr = cmd.ExecuteReader
            Dim iCont As Integer
            iCont = 0
            While dr.Read
                Dim lvi As New ListViewItem

                ' usuario_id has no NULL check, while each of the other three columns shows ''
                ' when NULL.
                lvi.Text = dr("usuario_id")
                If Not IsDBNull(dr("usuario_apellido")) Then
                    lvi.SubItems.Add(dr("usuario_apellido"))
                Else
                    lvi.SubItems.Add("")
                End If
                If Not IsDBNull(dr("usuario_nombre")) Then
                    lvi.SubItems.Add(dr("usuario_nombre"))
                Else
                    lvi.SubItems.Add("")
                End If
                If Not IsDBNull(dr("usuario_login")) Then
                    lvi.SubItems.Add(dr("usuario_login"))
                Else
                    lvi.SubItems.Add("")
                End If

                ' Only the item and three subitems are colored, one for each of the four columns.
                If (fEsImpar(iCont)) Then
                    lvi.BackColor = Color.LightGray
                    lvi.SubItems(1).BackColor = Color.LightGray
                    lvi.SubItems(2).BackColor = Color.LightGray
                    lvi.SubItems(3).BackColor = Color.LightGray
                End If

                lvUsuarios.Items.Add(lvi)
                iCont += 1
            End While
            dr.Close()
        Catch ex As Exception
            MessageBox.Show("error en cargar usuarios")
        End Try
    End Sub
End Module
End Namespace
