' Builds one profile command from every row of accesoshorarios and queues it in comandos for each
' active row of registradores. fGenerarComandoPerfiles reads the schedules and passes each one
' through the shared oHorarioAccesos object to fDevolverCmdPerfil, which encodes it as text. It
' joins those pieces after a row-count header. The connection is opened here if it is closed.
Imports System.Data.OleDb
Namespace AlteVel
Module FuncionesProtocoloChkin


    Function fGenerarComandoPerfiles(ByVal oCNX As OleDbConnection) As Boolean
        Dim oDR As OleDbDataReader = Nothing
        Dim oCmd As New OleDbCommand
        Dim CantidadBatchs As Integer
        Dim sCmdTotales As String
        Dim oCmdReg As New OleDbCommand

        Try
            oCmd.Connection = oCNX

            If oCNX.State = ConnectionState.Closed Then
                oCNX.Open()
            End If


            ' The row count becomes the header of the command, so it must be read before the rows
            ' are concatenated.
            oCmd.CommandText = "select count(*) as CANT  from accesoshorarios"
            oDR = oCmd.ExecuteReader
            While oDR.Read
                CantidadBatchs = oDR("CANT")
            End While
            oDR.Close()

            sCmdTotales = ""


            oCmd.CommandText = "select count (*) as cant from accesoshorarios"

            oDR = oCmd.ExecuteReader
            While oDR.Read
                CantidadBatchs = oDR("cant")

            End While
            oDR.Close()

            oCmd.CommandText = "select * from accesoshorarios"

            ' Every schedule row reuses the same oHorarioAccesos object, so each row's text is
            ' built and appended before the next row overwrites it.
            oDR = oCmd.ExecuteReader()

            While oDR.Read
                oHorarioAccesos.Codigo = oDR("horacc_codigo")
                oHorarioAccesos.HoraDesde = oDR("horacc_desde")
                oHorarioAccesos.HoraHasta = oDR("horacc_hasta")
                oHorarioAccesos.Lunes = oDR("horacc_lunes")
                oHorarioAccesos.Martes = oDR("horacc_martes")
                oHorarioAccesos.Miercoles = oDR("horacc_miercoles")
                oHorarioAccesos.Jueves = oDR("horacc_jueves")
                oHorarioAccesos.Viernes = oDR("horacc_viernes")
                oHorarioAccesos.Sabado = oDR("horacc_sabado")
                oHorarioAccesos.Domingo = oDR("horacc_domingo")
                sCmdTotales &= fDevolverCmdPerfil(oHorarioAccesos)
            End While
            oDR.Close()

            ' oCmdReg is a separate command because oCmd's reader stays open while the inserts
            ' run.
            oCmdReg.Connection = oCNX

            oCmd.CommandText = "select * from registradores"
            oDR = oCmd.ExecuteReader

            While oDR.Read
                If oDR("rel_activo") = True Then
                    ' The header is "P" plus a count padded to two digits, so 3 rows give "P03".
                    ' Counts of 100 or more produce three digits.
                    Dim sCmd As String = "P" & Format(CantidadBatchs, "00") & sCmdTotales
                    oCmdReg.CommandText = "INSERT INTO comandos (cmd_idreloj, cmd_comando, cmd_descripcion)  values (?,?,'Alta Perfiles')"
                    ' OleDb binds "?" placeholders by position, so the parameters are cleared and
                    ' re-added in order for every register.
                    oCmdReg.Parameters.Clear()
                    oCmdReg.Parameters.AddWithValue("@idreloj", oDR("idreloj"))
                    oCmdReg.Parameters.AddWithValue("@comando", sCmd)
                    oCmdReg.ExecuteNonQuery()
                End If

            End While
            oDR.Close()


            Return True
        Catch ex As Exception
            ' Inserts that already ran are not undone, because no transaction wraps them.
            MessageBox.Show(ex.Message)
            Return False
        Finally
            ' This closes a reader left open when an exception skipped the normal Close.
            If oDR IsNot Nothing AndAlso Not oDR.IsClosed Then oDR.Close()
            oCmd.Dispose()
            oCmdReg.Dispose()
        End Try

    End Function

    Public Function fDevolverCmdPerfil(ByVal oHorarioAccesos As cHorarioAccesos) As String
        ' Each day flag sets one character: Monday sets position 8 and Sunday sets position 2. The
        ' leading "1" is never changed. With Monday and Friday set, the text goes from "10000000"
        ' to "10000001" and then to "10010001".
        Dim sCmdPerfil As String = "10000000"

        If oHorarioAccesos.Lunes Then
            sCmdPerfil = Mid(sCmdPerfil, 1, 7) & "1"
        End If

        If oHorarioAccesos.Martes Then
            sCmdPerfil = Mid(sCmdPerfil, 1, 6) & "1" & Mid(sCmdPerfil, 8, 1)
        End If

        If oHorarioAccesos.Miercoles Then
            sCmdPerfil = Mid(sCmdPerfil, 1, 5) & "1" & Mid(sCmdPerfil, 7, 2)
        End If

        If oHorarioAccesos.Jueves Then
            sCmdPerfil = Mid(sCmdPerfil, 1, 4) & "1" & Mid(sCmdPerfil, 6, 3)
        End If

        If oHorarioAccesos.Viernes Then
            sCmdPerfil = Mid(sCmdPerfil, 1, 3) & "1" & Mid(sCmdPerfil, 5, 4)
        End If

        If oHorarioAccesos.Sabado Then
            sCmdPerfil = Mid(sCmdPerfil, 1, 2) & "1" & Mid(sCmdPerfil, 4, 5)
        End If

        If oHorarioAccesos.Domingo Then
            sCmdPerfil = Mid(sCmdPerfil, 1, 1) & "1" & Mid(sCmdPerfil, 3, 6)
        End If

        ' The prefix is Codigo, then characters 1–2 and 4–5 of fHoraIntStr for the start time,
        ' then the same characters for the end time. The third character is skipped in each.
        sCmdPerfil = oHorarioAccesos.Codigo & Mid(fHoraIntStr(oHorarioAccesos.HoraDesde), 1, 2) & Mid(fHoraIntStr(oHorarioAccesos.HoraDesde), 4, 2) & Mid(fHoraIntStr(oHorarioAccesos.HoraHasta), 1, 2) & Mid(fHoraIntStr(oHorarioAccesos.HoraHasta), 4, 2) & sCmdPerfil

        Return sCmdPerfil
    End Function

End Module
End Namespace
