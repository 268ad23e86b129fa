Imports System.Data.OleDb
Imports System.IO

Namespace AlteVel
Partial Module General

    ''' <summary>
    ''' The OLE DB connection string for the engine in oSistemaCFG.motorCC, built from the
    ''' settings of info.cfg. For SQL Server the port is appended only when it is set and differs
    ''' from the default 1433. "Firebird" gives an empty string.
    ''' </summary>
    Public Function fCadenaConexion() As String
        Dim saux As String = ""
        Select Case oSistemaCFG.motorCC
            Case "SQL-Server"
                If oSistemaCFG.puertoCC.Length > 0 And oSistemaCFG.puertoCC <> "1433" Then
                    saux = "," & oSistemaCFG.puertoCC
                End If
                Return "Provider=SQLOLEDB;" &
                        "Server=" & oSistemaCFG.serverCC &
                        saux & ";" &
                        "Database=" & oSistemaCFG.bdCC & ";" &
                        "Uid=" & oSistemaCFG.userCC & ";" &
                        "Pwd=" & oSistemaCFG.passCC & ";"
            Case "PostgreSQL"
                Return "Provider=PostgreSQL OLE DB Provider;" &
                        "Data Source=" & oSistemaCFG.serverCC & ";" &
                        "location=" & oSistemaCFG.bdCC & ";" &
                        "User ID=" & oSistemaCFG.userCC & ";" &
                        "password=" & oSistemaCFG.passCC & ";"
            Case "Oracle"
                Return "Provider=msdaora;" &
                           "Data Source=" & oSistemaCFG.bdCC & ";" &
                           "User Id=" & oSistemaCFG.userCC & ";" &
                           "Password=" & oSistemaCFG.passCC & ";"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Opens the global oCNX with the settings read from info.cfg and, when LeerCFG is True,
    ''' loads the agent's configuration onto the screen. A database that can't be reached is told
    ''' to the user, and the program stays open so that it can be set up on the system panel.
    ''' </summary>
    Public Function fConectarBaseDatos(ByVal LeerCFG As Boolean) As Boolean
        If oCNX IsNot Nothing Then oCNX.Close()
        oCNX = New OleDbConnection
        Try
            oCNX.ConnectionString = fCadenaConexion()
            oCNX.Open()
            If LeerCFG Then frmPrincipal.pLeerCFG(oCNX, True)
            Return True
        Catch ex As Exception
            MessageBox.Show("No se pudo conectar con la base de datos: " & ex.Message, "Base de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes info.cfg beside the exe from the settings, in the 13-line order that
    ''' pLeerInfoBasicaAplicacion reads.
    ''' </summary>
    Public Sub pGrabarInfoBasicaAplicacion()
        File.WriteAllLines(My.Application.Info.DirectoryPath & "\info.cfg", {
            "Estacion=" & oSistemaCFG.Estacion,
            "serverCC=" & oSistemaCFG.serverCC,
            "motorCC=" & oSistemaCFG.motorCC,
            "passCC=" & oSistemaCFG.passCC,
            "userCC=" & oSistemaCFG.userCC,
            "bdCC=" & oSistemaCFG.bdCC,
            "Cerrar=" & If(oSistemaCFG.CerrarAlterminar, "S", "N"),
            "LogTimerComunicacion=" & If(oSistemaCFG.LogTimerComunicacion, "S", "N"),
            "FormatoSalida=" & oComunicacionCFG.FormatoSalida,
            "SoloHuellas=" & oComunicacionCFG.SoloHuellas,
            "SoloAsistencia=" & oComunicacionCFG.SoloAsistencia,
            "SoloAccesos=" & oComunicacionCFG.SoloAccesos,
            "PuertoCC=" & oSistemaCFG.puertoCC})
    End Sub

End Module
End Namespace
