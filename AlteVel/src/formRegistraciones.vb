' Lists clock punch records (fichadas) joined to their people, filtered by surname, registrar,
' date or "No Asignadas", and lets the user pick an import file and format before starting a read
' through the main form. The load handler fills both combos, shows today's and later records, and
' maps the stored one-letter format code to a combo entry; cbFormato_TextChanged maps the entry
' back. The read path and format are kept in the shared oComunicacionCFG object, which the file
' picker updates and the Read button overrides only while reading. pReasignar links records from
' the processing list to people by matching per_numero.
Imports System.Data.OleDb
Imports DevComponents.DotNetBar.Controls
Imports DevComponents
Namespace AlteVel
Public Class formRegistraciones
    Private Sub formRegistraciones_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The Read button is enabled only when PermisoRegistros is 0; any other value disables it.
        If General.oUsuarioLogueado.PermisoRegistros = 0 Then
            btnLeer.Enabled = True
        Else
            btnLeer.Enabled = False
        End If
        With cbBuscar
            .Items.Clear()
            .Items.Add("Apellido")
            .Items.Add("Registrador")
            .Items.Add("Fecha")
            .Items.Add("No Asignadas")
            ' Starting in Fecha mode matches the date placed in txtBuscar below, so a later search
            ' repeats the date filter.
            .Text = "Fecha"
        End With
        Dim stringFechaActual As String
        ' Today as yyyymmdd, the text form fichada_fecha is compared with.
        stringFechaActual = Format(Now, "yyyyMMdd")
        ' Takes the first 10 characters of the current date-time as text. Their layout depends on
        ' the current culture, and the search code later expects slashes at positions 3 and 6
        ' (dd/mm/yyyy).
        txtBuscar.Text = Mid(Now, 1, 10)
        ' Because fichada_fecha is stored as yyyymmdd text, the >= string comparison orders the
        ' same way as the dates, so this keeps today's records and later ones, newest first.
        Dim selRegistraciones As String = "select idfichada, fichada_fecha, fichada_hora, fichada_numero, fichada_registrador, fichada_estado, per_apellido, per_nombre from fichadas, personas where fichada_idpersona = idpersona and  fichada_fecha >= '" & stringFechaActual & "' order by fichada_fecha desc, fichada_hora desc"
        pbProcesando.Visible = True
        pCargarRegistraciones(selRegistraciones, lvRegistraciones)
        pbProcesando.Visible = False

        With cbFormato
            .Items.Clear()
            .Items.Add("CRONOS")
            .Items.Add("CRONOS 8")
            .Items.Add("CRONOS 10")
            .Items.Add("PEN-ZK")
            .Items.Add("REIWIN")
            .Items.Add("ZK-2008")
        End With
        ' Setting cbFormato.Text raises cbFormato_TextChanged, which writes the same code back. A
        ' code not listed here leaves the combo text as it was.
        If oComunicacionCFG.FormatoArchivoLectura = "C" Then
            cbFormato.Text = "CRONOS"
        ElseIf oComunicacionCFG.FormatoArchivoLectura = "P" Then
            cbFormato.Text = "PEN-ZK"
        ElseIf oComunicacionCFG.FormatoArchivoLectura = "8" Then
            cbFormato.Text = "CRONOS 8"
        ElseIf oComunicacionCFG.FormatoArchivoLectura = "0" Then
            cbFormato.Text = "CRONOS 10"
        ElseIf oComunicacionCFG.FormatoArchivoLectura = "N" Then
            cbFormato.Text = "REIWIN"
        ElseIf oComunicacionCFG.FormatoArchivoLectura = "Z" Then
            cbFormato.Text = "ZK-2008"
        End If
        txtArchivo.Text = oComunicacionCFG.ArchivoLectura
    End Sub
    ''' <summary>
    ''' Assembles the query from three pieces (select, where, order by) so each filter mode can
    ''' extend or replace the where clause. The result is always sorted newest first.
    ''' </summary>
    Private Sub pBuscar()
        pbProcesando.Visible = True
        Dim selRegistraciones As String
        Dim selWhere As String, selOrderBy As String

        selRegistraciones = "select idfichada, fichada_fecha, fichada_hora, fichada_numero, fichada_registrador, fichada_estado, per_apellido, per_nombre from fichadas, personas"
        selWhere = " where fichada_idpersona = idpersona"
        selOrderBy = " order by fichada_fecha desc, fichada_hora desc"
        ' An empty search text in Apellido mode adds no filter, so every record that has a person
        ' is listed.
        If cbBuscar.Text = "Apellido" And txtBuscar.Text.Length > 0 Then
            selWhere &= " and fichada_idpersona in (select idpersona as id from personas where per_apellido like '%" & txtBuscar.Text.Replace("'", "''") & "%')"
        ElseIf cbBuscar.Text = "Fecha" Then
            Dim stringFecha As String
            If txtBuscar.Text <> "" Then
                ' Only the slash positions are checked. Text in dd/mm/yyyy form becomes yyyymmdd
                ' by taking characters 7–10, then 4–5, then 1–2. An empty text skips the date
                ' filter entirely.
                If Not (Mid(txtBuscar.Text, 3, 1) = "/" And Mid(txtBuscar.Text, 6, 1) = "/") Then
                    MessageBox.Show("Fecha incorrecta")
                    txtBuscar.Select()
                    pbProcesando.Visible = False
                    Exit Sub
                End If
                stringFecha = Mid(txtBuscar.Text, 7, 4) & Mid(txtBuscar.Text, 4, 2) & Mid(txtBuscar.Text, 1, 2)
                selWhere &= " and fichada_fecha = '" & stringFecha.Replace("'", "''") & "'"
            End If
        ElseIf cbBuscar.Text = "No Asignadas" Then
            ' Drops the join with personas and fills the two name columns with constants, so the
            ' result keeps the same column layout. Only records whose fichada_idpersona is -1 are
            ' selected.
            selRegistraciones = "select idfichada, fichada_fecha, fichada_hora, fichada_numero, fichada_registrador, fichada_estado, """"  as per_apellido, """" as per_nombre from fichadas"
            selWhere = " where fichada_idpersona = -1"
        ElseIf cbBuscar.Text = "Registrador" Then
            Dim oRegistrador As New cRegistrador
            oRegistrador.IDRegistrador = -1
            ' The -1 preset is replaced by the object the lookup returns. When no registrar with
            ' an ID above 0 is found, the filter uses the text -1 instead of a registrar number.
            oRegistrador = fBuscarRegistradorPorDES(txtBuscar.Text, oCNX)
            If oRegistrador.IDRegistrador > 0 Then
                selWhere &= " and fichada_registrador = '" & oRegistrador.Numero & "'"
            Else
                selWhere &= " and fichada_registrador = '" & -1 & "'"
            End If
        End If
        pCargarRegistraciones(selRegistraciones & selWhere & selOrderBy, lvRegistraciones)
        pbProcesando.Visible = False
    End Sub

    Private Sub LabelX1_Click(sender As System.Object, e As System.EventArgs) Handles LabelX1.Click

    End Sub
    ''' <summary>
    ''' Opens a file picker preset to *.cro (index 2) for format code "C" and to *.dat (index 3) for
    ''' any other code. An accepted file is stored both in the text box and in the shared
    ''' configuration.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As System.Object, e As System.EventArgs) Handles ButtonX1.Click
        Dim fdlg As New OpenFileDialog()
        ' Cargar los parámetros iniciales del control.
        fdlg.Filter = "Archivos de texto (*.txt)|*.txt| Archivos cronos (*.cro)|*.cro| Archivos DAT (*.dat)|*.dat| Todos los archivos (*.*)|*.*"
        If oComunicacionCFG.FormatoArchivoLectura = "C" Then
            fdlg.FilterIndex = 2
        Else
            fdlg.FilterIndex = 3
        End If

        ' Presentar el cuadro de diálogo y capturar el resultado 
        Dim iResult As DialogResult = fdlg.ShowDialog()
        ' ¿Se ha presionado el botón aceptar?? 
        If iResult = DialogResult.OK Then
            txtArchivo.Text = fdlg.FileName
            oComunicacionCFG.ArchivoLectura = fdlg.FileName
        End If
    End Sub

    Private Sub btnSalir_Click(sender As System.Object, e As System.EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts the text box path into the shared configuration only for the call to pLeerArchivo and
    ''' then restores the previous value. Read and Exit stay disabled during the read so neither can
    ''' be clicked again.
    ''' </summary>
    Private Sub btnLeer_Click(sender As System.Object, e As System.EventArgs) Handles btnLeer.Click
        Dim sArchivo As String = oComunicacionCFG.ArchivoLectura
        oComunicacionCFG.ArchivoLectura = txtArchivo.Text
        pbProcesando.Visible = True
        btnLeer.Enabled = False
        btnSalir.Enabled = False
        frmPrincipal.pLeerArchivo()
        oComunicacionCFG.ArchivoLectura = sArchivo
        pbProcesando.Visible = False
        btnLeer.Enabled = True
        btnSalir.Enabled = True
    End Sub
    ''' <summary>
    ''' For each record in the processing list, looks up the person whose per_numero equals the
    ''' record's Numero. A result above 0 sets that person as the record's fichada_idpersona.
    ''' </summary>
    Private Sub pReasignar()
        Dim oComando As New OleDbCommand
        Dim i As Integer
        Dim l As Long
        Dim oProcesamiento As New cProcesamiento
        oProcesamiento.CargarListaFichadas(oCNX)
        Dim iCont As Integer = 0
        For i = 0 To oProcesamiento.ListaFichadas.Count - 1
            ' A record with no matching person is skipped and not counted.
            l = fBuscarID("select idpersona as id from personas where per_numero = " & oProcesamiento.ListaFichadas(i).Numero, oCNX)
            If l > 0 Then
                oComando.CommandText = "update fichadas set fichada_idpersona = " & l & " where idfichada = " & oProcesamiento.ListaFichadas(i).id
                ' A failing update only shows a warning and the loop goes on with the next record.
                ' iCont adds the rows each update reports, so failed updates are not counted.
                Try
                    oComando.Connection = oCNX
                    '----- abre la conexion si esta cerrada ------'
                    If oCNX.State = 0 Then oCNX.Open()
                    '---------------------------------------------'
                    iCont += oComando.ExecuteNonQuery()
                Catch ex As Exception
                    MessageBox.Show("Se ha producido un error: " & ex.Message, "Rutina REASIGNAR FICHADAS", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
        Next
        MessageBox.Show("Se han reasignado " & iCont & " fichadas", "Fin de reasignacion de fichadas", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub btnBuscar_Click(sender As System.Object, e As System.EventArgs) Handles btnBuscar.Click
        pBuscar()
    End Sub

    ''' <summary>
    ''' Rebuilds the current search with a sort chosen by the clicked column. It differs from
    ''' pBuscar in three ways: Apellido filters even with an empty text, Fecha is checked only when
    ''' text is present, and the registrar number is passed as a query parameter. For example,
    ''' clicking column 4 sorts by fichada_numero ascending, then newest first.
    ''' </summary>
    Private Sub lvRegistraciones_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvRegistraciones.ColumnClick
        pbProcesando.Visible = True
        Dim selRegistraciones As String
        Dim selWhere As String, selOrderBy As String
        Dim sRegistrador As String = Nothing

        selRegistraciones = "select idfichada, fichada_fecha, fichada_hora, fichada_numero, fichada_registrador, fichada_estado, per_apellido, per_nombre from fichadas, personas"
        selWhere = " where fichada_idpersona = idpersona"
        If cbBuscar.Text = "Apellido" Then
            selWhere &= " and fichada_idpersona in(select idpersona as id from personas where per_apellido like '%" & txtBuscar.Text.Replace("'", "''") & "%')"
        ElseIf cbBuscar.Text = "Fecha" And txtBuscar.Text.Length > 0 Then
            Dim stringFecha As String
            If Not (Mid(txtBuscar.Text, 3, 1) = "/" And Mid(txtBuscar.Text, 6, 1) = "/") Then
                MessageBox.Show("Fecha incorrecta")
                txtBuscar.Select()
                pbProcesando.Visible = False
                Exit Sub
            End If
            stringFecha = Mid(txtBuscar.Text, 7, 4) & Mid(txtBuscar.Text, 4, 2) & Mid(txtBuscar.Text, 1, 2)
            selWhere &= " and fichada_fecha = '" & stringFecha.Replace("'", "''") & "'"
        ElseIf cbBuscar.Text = "No Asignadas" Then
            selRegistraciones = "select idfichada, fichada_fecha, fichada_hora, fichada_numero, fichada_registrador, fichada_estado, """"  as per_apellido, """" as per_nombre from fichadas"
            selWhere = " where fichada_idpersona = -1"
        ElseIf cbBuscar.Text = "Registrador" Then
            Dim oRegistrador As New cRegistrador
            oRegistrador.IDRegistrador = -1
            oRegistrador = fBuscarRegistradorPorDES(txtBuscar.Text, oCNX)
            selWhere &= " and fichada_registrador = ?"
            ' sRegistrador stays Nothing in every mode except Registrador. It is handed to
            ' pCargarRegistraciones together with the ? placeholder.
            sRegistrador = If(oRegistrador.IDRegistrador > 0, oRegistrador.Numero, "-1")
        End If

        Select Case e.Column
            Case 0
                selOrderBy = " order by idfichada"
            Case 1, 2
                selOrderBy = " order by fichada_fecha desc, fichada_hora desc"
            Case 3, 4
                selOrderBy = " order by fichada_numero asc, fichada_fecha desc, fichada_hora desc"
            Case 5
                selOrderBy = " order by per_apellido, per_nombre, fichada_fecha desc, fichada_hora desc"
            ' Clicking any column above 5 leaves the list as it is, because no reload happens
            ' without an order clause.
            Case Else
                selOrderBy = ""
        End Select
        If selOrderBy <> "" Then
            pCargarRegistraciones(selRegistraciones & selWhere & selOrderBy, lvRegistraciones, sRegistrador)
        End If
        pbProcesando.Visible = False
    End Sub


    ''' <summary>
    ''' Reverse of the mapping done at load. Text that matches no entry leaves the stored format
    ''' code unchanged.
    ''' </summary>
    Private Sub cbFormato_TextChanged(sender As System.Object, e As System.EventArgs) Handles cbFormato.TextChanged
        If cbFormato.Text = "CRONOS" Then
            oComunicacionCFG.FormatoArchivoLectura = "C"
        ElseIf cbFormato.Text = "PEN-ZK" Then
            oComunicacionCFG.FormatoArchivoLectura = "P"
        ElseIf cbFormato.Text = "CRONOS 8" Then
            oComunicacionCFG.FormatoArchivoLectura = "8"
        ElseIf cbFormato.Text = "CRONOS 10" Then
            oComunicacionCFG.FormatoArchivoLectura = "0"
        ElseIf cbFormato.Text = "REIWIN" Then
            oComunicacionCFG.FormatoArchivoLectura = "N"
        ElseIf cbFormato.Text = "ZK-2008" Then
            oComunicacionCFG.FormatoArchivoLectura = "Z"
        End If

    End Sub
    Private Sub lvRegistraciones_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvRegistraciones.SelectedIndexChanged

    End Sub
End Class
End Namespace
