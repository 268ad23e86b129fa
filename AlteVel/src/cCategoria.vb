' Holds a category's control settings as text flags, and a protection-key record whose Serie is an
' unsigned 32-bit value.
Namespace AlteVel
Public Class cCatergoria
    Public IDCategoria As Long
    Public Descripcion As String

    Public ControlAusencia As String
    Public ControlTarde As String
    Public ControlAnticipado As String
    Public ControlPSP As String
    Public ControlPausa As String
    Public ControlPausaHorario As String
    Public ControlFeriado As String
    Public ControlFranco As String

    ''' <summary>
    ''' Operacion is an Integer here, while some other entity classes keep it as a String.
    ''' </summary>
    Public Operacion As Integer
    Public Cambio As Boolean
End Class
Public Class cLlaveProteccion
    Public Serie As UInt32
    Public AsisXXI As Boolean
    Public F22net As Boolean
    Public ChekinXXI As Boolean
    Public Fecha As String
    Public Modulo As Integer
End Class
End Namespace
