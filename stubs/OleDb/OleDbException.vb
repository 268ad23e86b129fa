' Stands in for System.Data.OleDb.OleDbException (System.Data): the error raised when the
' database refuses a connection or a command. It carries the Npgsql error as InnerException.
Namespace System.Data.OleDb

    Public Class OleDbException
        Inherits Exception

        Friend Sub New(sMensaje As String, oInterna As Exception)
            MyBase.New(sMensaje, oInterna)
        End Sub
    End Class

End Namespace
