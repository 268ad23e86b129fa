' Stands in for System.Data.OleDb.OleDbCommand (System.Data). The SQL goes to PostgreSQL through
' the connection's Npgsql connection, unchanged except that each ? mark outside quotes and
' comments becomes a parameter bound by position, as OLE DB binds them. Values are sent as untyped
' text, so the server reads them as it would read a literal in their place.
Imports System.Globalization
Imports System.Text
Imports Npgsql
Imports NpgsqlTypes

Namespace System.Data.OleDb

    Public Class OleDbCommand
        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Private oEnCurso As NpgsqlCommand

        Public Sub New()
        End Sub

        Public Sub New(sComando As String, oConexion As OleDbConnection)
            CommandText = sComando
            Connection = oConexion
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Dim oCmdPg As NpgsqlCommand = fComandoPg()
            Try
                oEnCurso = oCmdPg
                Return oCmdPg.ExecuteNonQuery()
            Catch ex As NpgsqlException
                Throw New OleDbException(ex.Message, ex)
            Finally
                oEnCurso = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Runs the query and reads all its rows before returning, so that other commands can run
        ''' on the same connection while the caller walks the reader.
        ''' </summary>
        Public Function ExecuteReader() As OleDbDataReader
            Dim oCmdPg As NpgsqlCommand = fComandoPg()
            Try
                oEnCurso = oCmdPg
                Using rsPg As NpgsqlDataReader = oCmdPg.ExecuteReader()
                    Dim aNombres(rsPg.FieldCount - 1) As String
                    For i As Integer = 0 To rsPg.FieldCount - 1
                        aNombres(i) = rsPg.GetName(i)
                    Next
                    Dim aFilas As New List(Of Object())
                    While rsPg.Read()
                        Dim aFila(rsPg.FieldCount - 1) As Object
                        rsPg.GetValues(aFila)
                        aFilas.Add(aFila)
                    End While
                    Return New OleDbDataReader(aNombres, aFilas)
                End Using
            Catch ex As NpgsqlException
                Throw New OleDbException(ex.Message, ex)
            Finally
                oEnCurso = Nothing
            End Try
        End Function

        Public Sub Cancel()
            If oEnCurso IsNot Nothing Then oEnCurso.Cancel()
        End Sub

        ''' <summary>Nothing to free: each run makes its own Npgsql command.</summary>
        Public Sub Dispose()
        End Sub

        Private Function fComandoPg() As NpgsqlCommand
            Dim oCnxPg As NpgsqlConnection = Nothing
            If Connection IsNot Nothing Then oCnxPg = Connection.ConexionPg
            Dim oCmdPg As New NpgsqlCommand(fMarcasANombres(CommandText), oCnxPg)
            For i As Integer = 0 To Parameters.aValores.Count - 1
                oCmdPg.Parameters.Add(fParametroPg(i + 1, Parameters.aValores(i)))
            Next
            Return oCmdPg
        End Function

        ''' <summary>
        ''' Replaces the n-th ? outside '...' literals, "..." identifiers and comments by @pn.
        ''' </summary>
        Friend Shared Function fMarcasANombres(sSql As String) As String
            Dim sb As New StringBuilder(sSql.Length + 16)
            Dim n As Integer = 0
            Dim i As Integer = 0
            While i < sSql.Length
                Dim c As Char = sSql(i)
                Dim iFin As Integer = -1
                If c = "'"c OrElse c = """"c Then
                    ' A doubled quote inside closes and reopens, which copies the same text.
                    iFin = sSql.IndexOf(c, i + 1)
                ElseIf c = "-"c AndAlso i + 1 < sSql.Length AndAlso sSql(i + 1) = "-"c Then
                    iFin = sSql.IndexOf(ControlChars.Lf, i + 2)
                ElseIf c = "/"c AndAlso i + 1 < sSql.Length AndAlso sSql(i + 1) = "*"c Then
                    iFin = sSql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                    If iFin >= 0 Then iFin += 1
                ElseIf c = "?"c Then
                    n += 1
                    sb.Append("@p").Append(n)
                    i += 1
                    Continue While
                Else
                    sb.Append(c)
                    i += 1
                    Continue While
                End If
                If iFin < 0 Then iFin = sSql.Length - 1
                sb.Append(sSql, i, iFin - i + 1)
                i = iFin + 1
            End While
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The value as untyped text (PostgreSQL gives it the type the statement expects there);
        ''' DBNull is NULL and a Byte() is bytea.
        ''' </summary>
        Private Shared Function fParametroPg(n As Integer, oValor As Object) As NpgsqlParameter
            Dim oPar As New NpgsqlParameter("p" & n, NpgsqlDbType.Unknown)
            If oValor Is Nothing OrElse TypeOf oValor Is DBNull Then
                oPar.Value = oValor
            ElseIf TypeOf oValor Is Byte() Then
                oPar.NpgsqlDbType = NpgsqlDbType.Bytea
                oPar.Value = oValor
            ElseIf TypeOf oValor Is Date Then
                oPar.Value = CDate(oValor).ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", CultureInfo.InvariantCulture)
            Else
                oPar.Value = Convert.ToString(oValor, CultureInfo.InvariantCulture)
            End If
            Return oPar
        End Function
    End Class

End Namespace
