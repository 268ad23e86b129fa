Namespace AlteVel
''' <summary>
''' Access point with the clocks assigned to it. Inicializar always gives an empty list, never
''' Nothing.
''' </summary>
Public Class cAcceso
    'antes era estacion, pasadoa a acceso
    Public idAcceso As Long
    Public Descripcion As String
    Public Codigo As String

    ' Lista de Relojes por estacion
    Public ListaRegistradores As List(Of cRegistrador)

    Public Operacion As String
    Public Cambio As Boolean

    Public Sub Inicializar()
        idAcceso = -1
        Descripcion = ""
        Codigo = ""
        Operacion = 0
        Cambio = False
        ListaRegistradores = New List(Of cRegistrador)

    End Sub

End Class
End Namespace
