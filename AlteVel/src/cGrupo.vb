Namespace AlteVel
''' <summary>
''' Group record: id, code, description, a pending operation and a change flag.
''' </summary>
Public Class cGrupo
    Public IDGrupo As Long
    Public Codigo As String
    Public Descripcion As String
    Public Operacion As Integer
    Public cambio As Boolean
End Class
End Namespace
