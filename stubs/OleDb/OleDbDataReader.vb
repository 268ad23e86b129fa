' Stands in for System.Data.OleDb.OleDbDataReader (System.Data): forward-only rows of one query,
' read in full by OleDbCommand.ExecuteReader. Values are those Npgsql gives (DBNull for NULL,
' Integer, Long, Decimal, String, Date, Boolean...), the types OLE DB gives for the same columns.
Namespace System.Data.OleDb

    Public Class OleDbDataReader
        Private ReadOnly aNombres As String()
        Private ReadOnly aFilas As List(Of Object())
        Private iFila As Integer = -1
        Private bCerrado As Boolean

        Friend Sub New(nombres As String(), filas As List(Of Object()))
            aNombres = nombres
            aFilas = filas
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return aFilas.Count > 0
            End Get
        End Property

        Public Function Read() As Boolean
            If iFila < aFilas.Count Then iFila += 1
            Return iFila < aFilas.Count
        End Function

        Default Public ReadOnly Property Item(indice As Integer) As Object
            Get
                If iFila < 0 OrElse iFila >= aFilas.Count Then
                    Throw New InvalidOperationException("No data exists for the row/column.")
                End If
                Return aFilas(iFila)(indice)
            End Get
        End Property

        ''' <summary>The column by name: an exact match first, then one that differs only in case.</summary>
        Default Public ReadOnly Property Item(nombre As String) As Object
            Get
                Dim i As Integer = Array.IndexOf(aNombres, nombre)
                If i < 0 Then
                    i = Array.FindIndex(aNombres, Function(s) String.Equals(s, nombre, StringComparison.OrdinalIgnoreCase))
                End If
                If i < 0 Then Throw New IndexOutOfRangeException(nombre)
                Return Item(i)
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return bCerrado
            End Get
        End Property

        Public Sub Close()
            bCerrado = True
        End Sub
    End Class

End Namespace
