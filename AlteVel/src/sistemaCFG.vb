' Holds system-wide settings: the company and its three grouping labels, database folder, station,
' tax id, and the CC server, database, user, password, engine and port. It also holds the closing
' and logging options, the agent type and the log folder.
Namespace AlteVel
Public Class sistemaCFG
    Public Empresa As String
    Public EmpresaID As Long
    Public Agrupacion1 As String
    Public Agrupacion2 As String
    Public Agrupacion3 As String

    Public DirBaseDatos As String
    Public Estacion As String
    Public CUIT As String
    Public CambioCFG As Boolean
    Public CambioAgr As Boolean

    Public serverCC As String
    Public bdCC As String
    Public userCC As String
    Public passCC As String
    Public motorCC As String
    Public puertoCC As String

    Public CerrarAlterminar As Boolean

    Public LogTimerComunicacion As Boolean

    Public tipoAgente As Integer    '1-adm,2-agente,3-toma de presencia, 4-gestor

    Public dirLog As String

    'iniciando la aplicacion
    Public Inicializando As Boolean
End Class
End Namespace
