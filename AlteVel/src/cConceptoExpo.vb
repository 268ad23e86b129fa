' Links a concept or justification to an export code and value, and carries the concept's label
' and code with it.
Namespace AlteVel
Public Class cConceptoExpo
    Public idConcepto As Long
    Public idJustificacion As Long
    Public Tipo As String
    Public CodigoExpo As String
    Public valor As Long

    Public concepto_etiqueta As String
    Public concepto_codigo As String
End Class
End Namespace
