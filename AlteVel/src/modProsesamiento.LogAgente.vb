Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Namespace AlteVel
Partial Module modProsesamiento

    ''' <summary>
    ''' Writes one line of the agent's activity log to log_agente (id_agente, fecha, reloj_descripcion,
    ''' descripcion). The callers pass in reloj either the clock's description or its id; its
    ''' text is stored. Returns True when the row was written. A failure is only reported back, so
    ''' a reading pass is never stopped by its log.
    ''' </summary>
    Public Function fGrabarLogAgente(ByVal oCNX As OleDbConnection, ByVal sDescripcion As String, ByVal idAgente As Long, ByVal reloj As Object) As Boolean
        Dim cmd As New OleDbCommand
        Dim oLog As New cLogAgente

        oLog.idAgente = idAgente
        oLog.fecha = Now
        If reloj Is Nothing OrElse IsDBNull(reloj) Then
            oLog.RelojDescripcion = ""
        Else
            oLog.RelojDescripcion = CStr(reloj)
        End If
        oLog.Descripcion = If(sDescripcion, "")

        Try
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.Connection = oCNX
            cmd.CommandText = "insert into log_agente (id_agente, fecha, reloj_descripcion, descripcion) values (?, ?, ?, ?)"
            cmd.Parameters.AddWithValue("?", oLog.idAgente)
            cmd.Parameters.AddWithValue("?", oLog.fecha)
            cmd.Parameters.AddWithValue("?", oLog.RelojDescripcion)
            cmd.Parameters.AddWithValue("?", oLog.Descripcion)
            Return cmd.ExecuteNonQuery() > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
End Namespace
