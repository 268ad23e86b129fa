' Stands in for System.Data.OleDb.OleDbConnection (System.Data), whose Mono build throws
' NotImplementedException. Only "Provider=PostgreSQL OLE DB Provider" connection strings open:
' they are handed on to Npgsql. Any other provider fails on Open, as a provider that is not
' installed does.
Imports System.Data.Common
Imports Npgsql

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Private Const cPROVEEDOR_PG As String = "PostgreSQL OLE DB Provider"
        Private Const cPUERTO_PG As Integer = 5432

        Private sCadena As String = ""
        Private oCnxPg As NpgsqlConnection
        Private bAbierta As Boolean

        Public Property ConnectionString As String
            Get
                Return sCadena
            End Get
            Set(value As String)
                sCadena = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' Open or Closed, as OLE DB reports it: a connection that broke stays Open until
        ''' Close or ResetState.
        ''' </summary>
        Public ReadOnly Property State As ConnectionState
            Get
                Return If(bAbierta, ConnectionState.Open, ConnectionState.Closed)
            End Get
        End Property

        ''' <summary>The Npgsql connection the commands run on (Nothing before the first Open).</summary>
        Friend ReadOnly Property ConexionPg As NpgsqlConnection
            Get
                Return oCnxPg
            End Get
        End Property

        Public Sub Open()
            Dim sCadenaPg As String = fCadenaPg()
            If oCnxPg Is Nothing Then oCnxPg = New NpgsqlConnection()
            oCnxPg.ConnectionString = sCadenaPg
            Try
                oCnxPg.Open()
                bAbierta = True
            Catch ex As NpgsqlException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        Public Sub Close()
            If oCnxPg IsNot Nothing Then oCnxPg.Close()
            bAbierta = False
        End Sub

        ''' <summary>Closes a connection that broke, so that State reports it Closed.</summary>
        Public Sub ResetState()
            If bAbierta AndAlso (oCnxPg.FullState And ConnectionState.Open) = 0 Then Close()
        End Sub

        ''' <summary>
        ''' Turns "Provider=PostgreSQL OLE DB Provider;Data Source=host[:port];location=base;
        ''' User ID=usuario;password=clave;" into an Npgsql connection string. Keys are read
        ''' case-insensitively; the port defaults to 5432.
        ''' </summary>
        Private Function fCadenaPg() As String
            If sCadena.Trim() = "" Then
                Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            End If
            Dim oLeida As New DbConnectionStringBuilder()
            oLeida.ConnectionString = sCadena

            Dim sProveedor As String = fValor(oLeida, "Provider").Trim()
            If sProveedor = "" Then
                Throw New ArgumentException("An OLE DB Provider was not specified in the ConnectionString.  An example would be, 'Provider=SQLOLEDB;'.")
            End If
            If Not String.Equals(sProveedor, cPROVEEDOR_PG, StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("The '" & sProveedor & "' provider is not registered on the local machine.")
            End If

            Dim sServidor As String = fValor(oLeida, "Data Source").Trim()
            Dim iPuerto As Integer = cPUERTO_PG
            Dim iDosPuntos As Integer = sServidor.LastIndexOf(":"c)
            If iDosPuntos >= 0 Then
                iPuerto = CInt(sServidor.Substring(iDosPuntos + 1))
                sServidor = sServidor.Substring(0, iDosPuntos)
            End If

            Dim oPg As New NpgsqlConnectionStringBuilder()
            oPg.Host = sServidor
            oPg.Port = iPuerto
            oPg.Database = fValor(oLeida, "location")
            oPg.Username = fValor(oLeida, "User ID")
            oPg.Password = fValor(oLeida, "password")
            Return oPg.ConnectionString
        End Function

        Private Shared Function fValor(oLeida As DbConnectionStringBuilder, sClave As String) As String
            Dim oValor As Object = Nothing
            If oLeida.TryGetValue(sClave, oValor) Then Return CStr(oValor)
            Return ""
        End Function
    End Class

End Namespace
