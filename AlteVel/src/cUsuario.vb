' Holds a user's login data, one integer permission per module, and the clock and person id lists
' checked by personaOK and relojOK.
Namespace AlteVel
Public Class cUsuario
    Public id As Integer
    Public Apellido As String
    Public Nombre As String
    Public Login As String
    Public Clave As String

    Public PermisoRegistros As Integer
    Public PermisoUsuarios As Integer
    Public PermisoMantenimiento As Integer
    Public PermisoComunicacionCfg As Integer
    Public PermisoRegistradores As Integer
    Public PermisoEstaciones As Integer
    Public PermisoDownload As Integer
    Public PermisoUpload As Integer
    Public PermisoGrupos As Integer
    Public PermisoPersonas As Integer
    Public Operacion As Integer

    Public Cambio As Boolean
    Public CambioClave As Boolean

    Public Relojes As List(Of Double)
    Public Personas As List(Of Double)

    ''' <summary>
    ''' Scans Personas in order, returning True at the first exact match and False when nothing
    ''' matches or the list is empty. Personas must be assigned first, since nothing here creates
    ''' it. Values are compared as Double, so an id of 42 matches 42.0.
    ''' </summary>
    Public Function personaOK(ByVal idEnroll As Double) As Boolean
        Dim r As Boolean = False

        For i As Integer = 0 To Me.Personas.Count - 1

            If Me.Personas(i) = idEnroll Then
                Return True
            End If
        Next

        Return r
    End Function

    ''' <summary>
    ''' Runs the same scan over Relojes for a clock id, so Relojes must also be assigned beforehand.
    ''' </summary>
    Public Function relojOK(ByVal idReloj As Double) As Boolean
        Dim r As Boolean = False

        For i As Integer = 0 To Me.Relojes.Count - 1
            If Me.Relojes(i) = idReloj Then
                Return True
            End If
        Next

        Return r
    End Function
End Class
End Namespace
