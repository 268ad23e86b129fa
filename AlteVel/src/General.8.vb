' Checks whether a table or column exists by running throwaway queries, and loads the ids a user
' may reach. The ids are the cards of active people reached through the user's groups, and the
' active clocks assigned directly to the user. Both loads are limited to the configured company.
' Each function opens the passed connection if it is closed and leaves it open afterwards.
Namespace AlteVel
Partial Module General

#Region "VARIABLES GLOBALES"

#End Region

#Region "FUNCIONES GENERALES"

    ''' <summary>
    ''' Returns False only when the error text matches the "no value given" message in English or
    ''' Spanish. Any other error, including a missing table, still returns True.
    ''' </summary>
    Public Function fControlCampo(ByVal sCampo As String, ByVal sTabla As String, ByVal CNX As OleDb.OleDbConnection) As Boolean
        Dim cmdControlCampo As New OleDb.OleDbCommand
        Dim bOK As Boolean = True
        Try
            cmdControlCampo.Connection = CNX
            ' State 0 is ConnectionState.Closed, so a connection that is already open is reused as
            ' is.
            If CNX.State = 0 Then CNX.Open()
            ' The names are concatenated into the SQL unquoted, so they must be usable as bare
            ' identifiers.
            cmdControlCampo.CommandText = "select " & sCampo & " from " & sTabla
            ' Only whether the query executes matters. The reader is closed at once so the
            ' connection is free for the next command.
            cmdControlCampo.ExecuteReader.Close()
        Catch ex As Exception
            If InStr(ex.Message, "No value given for one") > 0 Or InStr(ex.Message, "No se han especificado") > 0 Then
                bOK = False
            End If
        End Try
        Return bOK
    End Function

    Public Function fControlTabla(ByVal sTabla As String, ByVal CNX As OleDb.OleDbConnection) As Boolean
        Dim oCommand As New OleDb.OleDbCommand
        Dim bOK As Boolean = True
        Try
            oCommand.CommandText = "select * from " & sTabla
            oCommand.Connection = CNX
            If CNX.State = 0 Then CNX.Open()
            oCommand.ExecuteReader.Close()
        Catch ex As Exception
            ' Every exception counts as a missing table, including a failed open.
            bOK = False
        End Try
        Return bOK
    End Function

    Public Function fCargarPersonasUsuario(ByVal fCNX As OleDb.OleDbConnection, ByVal ID As Double) As List(Of Double)

        Dim oGrupos As List(Of Double) = New List(Of Double)
        Dim fCommand As New OleDb.OleDbCommand
        Dim fReader As OleDb.OleDbDataReader

        oGrupos.Clear()
        Try
            fCommand.Connection = fCNX
            If fCNX.State = 0 Then fCNX.Open()
            ' OLE DB binds ? placeholders by position, so the company id must be added before the
            ' user id.
            fCommand.CommandText = "SELECT tarjeta
                                FROM persona 
                                WHERE fecha_baja is null
                                      and id_empresa = ? and id_persona in (
                                                        SELECT id_persona 
                                                        FROM rel_grupo_persona
                                                        WHERE id_grupo in (
                                                                         SELECT id_grupo 
                                                                         FROM rel_grupo_usuario 
                                                                         WHERE id_usuario = ?))"
            fCommand.Parameters.AddWithValue("?", oSistemaCFG.EmpresaID)
            fCommand.Parameters.AddWithValue("?", ID)
            fReader = fCommand.ExecuteReader
            While fReader.Read
                If Not IsDBNull(fReader!tarjeta) Then
                    ' Non-numeric cards are skipped. Numeric text is converted to Double on Add,
                    ' so "0123" becomes 123.
                    If IsNumeric(fReader!tarjeta) Then
                        oGrupos.Add(fReader!tarjeta)
                    End If
                End If
            End While
            fReader.Close()

        Catch ex As Exception
            ' The error is only shown and the partial list is returned, so callers cannot tell a
            ' failure from an empty result.
            MessageBox.Show(ex.Message)
        End Try
        Return oGrupos
    End Function

    Public Function fCargarRelojesUsuario(ByVal fCNX As OleDb.OleDbConnection, ByVal ID As Double) As List(Of Double)

        Dim oGrupos As List(Of Double) = New List(Of Double)
        Dim fCommand As New OleDb.OleDbCommand
        Dim fReader As OleDb.OleDbDataReader

        oGrupos.Clear()
        Try
            fCommand.Connection = fCNX
            If fCNX.State = 0 Then fCNX.Open()
            ' Only clocks linked directly in rel_reloj_usuario count; groups play no part here.
            fCommand.CommandText = "SELECT id_reloj
                                FROM reloj
                                WHERE fecha_baja is null
                                      and id_empresa = ? and id_reloj in ( SELECT id_reloj
                                                        FROM rel_reloj_usuario 
                                                        WHERE id_usuario = ?)"
            ' The parameters follow the same order as the placeholders, company first and then
            ' user.
            fCommand.Parameters.AddWithValue("?", oSistemaCFG.EmpresaID)
            fCommand.Parameters.AddWithValue("?", ID)
            fReader = fCommand.ExecuteReader
            While fReader.Read
                ' A failure here ends the loop, shows the error and returns the ids read so far.
                oGrupos.Add(fReader!id_reloj)
            End While
            fReader.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return oGrupos
    End Function

#End Region

End Module
End Namespace
