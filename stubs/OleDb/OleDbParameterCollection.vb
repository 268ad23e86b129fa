' Stands in for System.Data.OleDb.OleDbParameterCollection (System.Data). As in OLE DB, the names
' given to AddWithValue are ignored: values bind to the ? marks by the order they were added.
Namespace System.Data.OleDb

    Public Class OleDbParameterCollection
        Friend ReadOnly aValores As New List(Of Object)

        Public Sub AddWithValue(sNombre As String, oValor As Object)
            aValores.Add(oValor)
        End Sub

        Public Sub Clear()
            aValores.Clear()
        End Sub
    End Class

End Namespace
