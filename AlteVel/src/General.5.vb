' Loads a schedule, an access schedule, an access point or an access profile from an OLE DB
' database into the program's own objects, each function keyed by one id. Each opens the shared
' connection if it is closed, reads a header row and then, where there is one, a set of child rows
' into a list on the result. A failed query shows a message box and returns whatever was filled in
' so far, so callers should check the id field before use. The Operacion value is copied in from
' the matching shared object (oHorario, oAcceso or oPerfilAcceso), so that object must be set
' before the call.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Data
Imports DevComponents.DotNetBar

Namespace AlteVel
Partial Module General


    ''' <summary>
    ''' Returns a cHorario whose idHorario stays -1 when no row in horarios matches, so callers can
    ''' test it to detect a missing schedule. If several rows match, the last one read wins, because
    ''' each pass overwrites the same fields.
    ''' </summary>
    Public Function fBuscarDatosHorario(ByVal id As Long, ByVal oCNX As OleDbConnection) As cHorario
        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fHor As New cHorario

        Dim cFuncion As String = "fBuscarDatosHorario"

        fHor.idHorario = -1

        Try
            cmd.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            cmd.CommandText = "Select * from horarios where idhorario = " & id
            dr = cmd.ExecuteReader
            While dr.Read

                fHor.idHorario = id
                fHor.Codigo = dr("hor_codigo")
                fHor.PausaDdescontar = dr("hor_pausa_descontar")
                fHor.PausaPagaExtras = dr("hor_pausa_paga_extra")
                fHor.Tipo = dr("hor_tipo")
                fHor.Calculo = dr("hor_calculo")
                fHor.TolE1 = dr("hor_tole1")
                fHor.TolE2 = dr("hor_tole2")
                fHor.TolS1 = dr("hor_tols1")
                fHor.TolS2 = dr("hor_tols2")
                If Not IsDBNull(dr("hor_descripcion")) Then fHor.Descripcion = dr("hor_descripcion") Else fHor.Descripcion = ""

            End While
            dr.Close()
            fHor.Operacion = oHorario.Operacion    'Migro la operacion desde la que se llamo
            ' Any stored id below 1 also returns here, so the jornadas query below runs only for a
            ' real schedule and Jornadas stays unset otherwise.
            If fHor.idHorario < 1 Then Return fHor

            ' Tipo picks the child table: 1 and 4 read split shifts, 2 and 5 continuous shifts,
            ' and 3 and 6 flexible ones. Tipo 4 is then read like 1, 5 like 2 and 6 like 3, except
            ' that they key each jornada by day number (DiaNum) rather than by DiasStr.
            If fHor.Tipo = "1" Or fHor.Tipo = "4" Then
                cmd.CommandText = "Select * from jornadas_partidas where jor_idhorario = " & id
            ElseIf fHor.Tipo = "2" Or fHor.Tipo = "5" Then
                cmd.CommandText = "Select * from jornadas_corridas where jor_idhorario = " & id
            ElseIf fHor.Tipo = "3" Or fHor.Tipo = "6" Then
                cmd.CommandText = "Select * from jornadas_flexibles where jor_idhorario = " & id
            End If
            dr = cmd.ExecuteReader
            fHor.Jornadas = New List(Of cJornada)
            While dr.Read
                Dim fJor As New cJornada
                fJor.Inicializar()

                fJor.ID = dr("idJornada")
                fJor.IDHorario = dr("jor_idhorario")

                ' A split shift holds two entry/exit pairs. Tipo 1 writes -1 for a null time,
                ' while tipo 4 skips null columns and keeps whatever Inicializar set.
                If fHor.Tipo = "1" Then

                    fJor.DiasStr = dr("jor_diasstr")

                    If Not IsDBNull(dr("jor_e1")) Then fJor.E1 = dr("jor_e1") Else fJor.E1 = -1
                    If Not IsDBNull(dr("jor_e2")) Then fJor.E2 = dr("jor_e2") Else fJor.E2 = -1
                    If Not IsDBNull(dr("jor_s1")) Then fJor.S1 = dr("jor_s1") Else fJor.S1 = -1
                    If Not IsDBNull(dr("jor_s2")) Then fJor.S2 = dr("jor_s2") Else fJor.S2 = -1
                    If Not IsDBNull(dr("jor_exe")) Then fJor.ExE = dr("jor_exe")
                    If Not IsDBNull(dr("jor_exs")) Then fJor.ExS = dr("jor_exs")
                    fJor.Ext1 = dr("jor_ext1")
                    fJor.Ext2 = dr("jor_ext2")
                    fJor.Ext3 = dr("jor_ext3")

                ElseIf fHor.Tipo = "2" Then

                    fJor.DiasStr = dr("jor_diasstr")
                    If Not IsDBNull(dr("jor_e1")) Then fJor.E1 = dr("jor_e1")
                    If Not IsDBNull(dr("jor_s1")) Then fJor.S1 = dr("jor_s1")
                    If Not IsDBNull(dr("jor_exe")) Then fJor.ExE = dr("jor_exe")
                    If Not IsDBNull(dr("jor_exs")) Then fJor.ExS = dr("jor_exs")
                    fJor.Ext1 = dr("jor_ext1")
                    fJor.Ext2 = dr("jor_ext2")
                    fJor.Ext3 = dr("jor_ext3")
                    fJor.PausaE = dr("jor_pausa_e")
                    fJor.PausaS = dr("jor_pausa_s")
                    fJor.PausaTiempo = dr("jor_pausa_tiempo")

                ElseIf fHor.Tipo = "3" Then

                    fJor.DiasStr = dr("jor_diasstr")

                    fJor.Concepto1 = dr("jor_concepto1")
                    fJor.Concepto2 = dr("jor_concepto2")
                    fJor.Concepto3 = dr("jor_concepto3")
                    fJor.Cantidad1 = dr("jor_cantidad1")
                    fJor.Cantidad2 = dr("jor_cantidad2")
                    fJor.Cantidad3 = dr("jor_cantidad3")
                    fJor.EntradaTope = dr("jor_entrada_tope")
                    If Not IsDBNull(dr("jor_cambio_dia")) Then fJor.CambioDia = dr("jor_cambio_dia") Else fJor.CambioDia = 0

                ElseIf fHor.Tipo = "4" Then

                    fJor.DiaNum = dr("jor_diasnum")
                    If Not IsDBNull(dr("jor_e1")) Then fJor.E1 = dr("jor_e1")
                    If Not IsDBNull(dr("jor_e2")) Then fJor.E2 = dr("jor_e2")
                    If Not IsDBNull(dr("jor_s1")) Then fJor.S1 = dr("jor_s1")
                    If Not IsDBNull(dr("jor_s2")) Then fJor.S2 = dr("jor_s2")
                    If Not IsDBNull(dr("jor_exe")) Then fJor.ExE = dr("jor_exe")
                    If Not IsDBNull(dr("jor_exs")) Then fJor.ExS = dr("jor_exs")
                    fJor.Ext1 = dr("jor_ext1")
                    fJor.Ext2 = dr("jor_ext2")
                    fJor.Ext3 = dr("jor_ext3")

                ElseIf fHor.Tipo = "5" Then

                    fJor.DiaNum = dr("jor_diasnum")
                    If Not IsDBNull(dr("jor_e1")) Then fJor.E1 = dr("jor_e1")
                    If Not IsDBNull(dr("jor_s1")) Then fJor.S1 = dr("jor_s1")
                    If Not IsDBNull(dr("jor_exe")) Then fJor.ExE = dr("jor_exe")
                    If Not IsDBNull(dr("jor_exs")) Then fJor.ExS = dr("jor_exs")
                    fJor.Ext1 = dr("jor_ext1")
                    fJor.Ext2 = dr("jor_ext2")
                    fJor.Ext3 = dr("jor_ext3")
                    fJor.PausaE = dr("jor_pausa_e")
                    fJor.PausaS = dr("jor_pausa_s")
                    fJor.PausaTiempo = dr("jor_pausa_tiempo")

                ElseIf fHor.Tipo = "6" Then

                    fJor.DiaNum = dr("jor_diasnum")
                    fJor.Concepto1 = dr("jor_concepto1")
                    fJor.Concepto2 = dr("jor_concepto2")
                    fJor.Concepto3 = dr("jor_concepto3")
                    fJor.Cantidad1 = dr("jor_cantidad1")
                    fJor.Cantidad2 = dr("jor_cantidad2")
                    fJor.Cantidad3 = dr("jor_cantidad3")
                    fJor.EntradaTope = dr("jor_entrada_tope")
                    If Not IsDBNull(dr("jor_cambio_dia")) Then fJor.CambioDia = dr("jor_cambio_dia") Else fJor.CambioDia = 0

                End If

                fHor.Jornadas.Add(fJor)
            End While
            dr.Close()
        Catch ex As Exception
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            MessageBox.Show("buscar datos horario  " & ex.Message)
        End Try

        Return fHor
    End Function

    ''' <summary>
    ''' Unlike fBuscarDatosHorario, this function skips the database entirely for id -1 and returns
    ''' the blank object with idHorario -1. It also copies Operacion from oHorario.
    ''' </summary>
    Public Function fBuscarDatosHorarioAccesos(ByVal id As Long, ByVal oCNX As OleDbConnection) As cHorarioAccesos

        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fHor As New cHorarioAccesos

        Dim cFuncion As String = "fBuscarDatosHorarioAccesos"

        fHor.idHorario = -1

        If id <> -1 Then

            Try
                cmd.Connection = oCNX
                If oCNX.State = ConnectionState.Closed Then oCNX.Open()
                cmd.CommandText = "Select * from accesoshorarios where idhorario = " & id
                dr = cmd.ExecuteReader
                While dr.Read

                    fHor.idHorario = id
                    fHor.Codigo = dr("horacc_codigo")
                    fHor.Descripcion = dr("horacc_descripcion")

                    ' Each weekday column is copied to its own flag, and together with HoraDesde
                    ' and HoraHasta they set when access is allowed.
                    fHor.Lunes = dr("horacc_lunes")
                    fHor.Martes = dr("horacc_Martes")
                    fHor.Miercoles = dr("horacc_Miercoles")
                    fHor.Jueves = dr("horacc_Jueves")
                    fHor.Viernes = dr("horacc_viernes")
                    fHor.Sabado = dr("horacc_sabado")
                    fHor.Domingo = dr("horacc_domingo")


                    fHor.HoraDesde = dr("horacc_desde")
                    fHor.HoraHasta = dr("horacc_hasta")
                    ' A freshly loaded object is marked as unchanged.
                    fHor.Cambio = False

                End While
                dr.Close()
                fHor.Operacion = oHorario.Operacion    'Migro la operacion desde la que se llamo

            Catch ex As Exception
                MessageBox.Show("buscar datos horario accesos  " & ex.Message)
            End Try

        End If

        Return fHor
    End Function

    ''' <summary>
    ''' Builds a cAcceso with the registradores (clocks) linked to it. When no row matches, idAcceso
    ''' keeps the value Inicializar gave it. The check after the first read then decides whether the
    ''' second query runs.
    ''' </summary>
    Public Function fBuscarDatosAcceso(ByVal id As Long, ByVal oCNX As OleDbConnection) As cAcceso

        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fAcceso As New cAcceso
        fAcceso.Inicializar()

        Dim cFuncion As String = "fBuscarDatosAcceso"

        Try
            cmd.Connection = oCNX

            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            cmd.CommandText = "Select * from accesosaccesos  where idacceso = " & id

            dr = cmd.ExecuteReader
            While dr.Read
                fAcceso.idAcceso = id
                ' Null description and code become empty strings, so later string use does not
                ' meet DBNull.
                If Not IsDBNull(dr("acc_descripcion")) Then fAcceso.Descripcion = dr("acc_descripcion") Else fAcceso.Descripcion = ""
                If Not IsDBNull(dr("acc_codigo")) Then fAcceso.Codigo = dr("acc_codigo") Else fAcceso.Codigo = ""

            End While
            dr.Close()

            fAcceso.Operacion = oAcceso.Operacion    'Migro la operacion desde la que se llamo
            If fAcceso.idAcceso < 1 Then Return fAcceso


            ' The subquery takes the clock ids for this access from the link table
            ' rel_acceso_registradores, and the outer query loads the clock rows themselves. Only
            ' the id and description of each clock are kept.
            cmd.CommandText = "Select * from registradores where idreloj in (select idReloj from rel_acceso_registradores where idAcceso = " & id & ")"
            dr = cmd.ExecuteReader
            While dr.Read
                Dim fReloj As New cRegistrador

                fReloj.IDRegistrador = dr("idreloj")
                fReloj.Descripcion = dr("rel_descripcion")
                fAcceso.ListaRegistradores.Add(fReloj)

            End While
            dr.Close()

        Catch ex As Exception
            MessageBox.Show("Error en rutina pBuscarDatosAcceso  " & ex.Message)
        End Try

        Return fAcceso

    End Function


    ''' <summary>
    ''' Returns a profile with idPerfil -1 when no header row matches. The detail query still runs
    ''' in that case, so a ListaDetalle may be filled even though the header is missing.
    ''' </summary>
    Public Function fBuscarDatosPerfilAcceso(ByVal id As Long, ByVal oCNX As OleDbConnection) As cPerfilAcceso

        Dim cmd As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim fGrupo As New cPerfilAcceso
        Dim fGrupoD As cPerfilAccesoDetalle

        fGrupo.Inicializar()

        Dim cFuncion As String = "fBuscarDatosPerfilAcceso"

        fGrupo.idPerfil = -1

        Try
            cmd.Connection = oCNX

            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            cmd.CommandText = "Select * from accesosperfiles  where idperfil  = " & id

            dr = cmd.ExecuteReader
            While dr.Read

                fGrupo.idPerfil = dr("idperfil")
                fGrupo.Descripcion = dr("per_descripcion")

            End While
            dr.Close()

            cmd.CommandText = "Select * from accesosrelperfilregistradoreshorarios  where idperfil= " & id
            dr = cmd.ExecuteReader
            ' Each detail row links one clock to two schedule ids, idhorario1 and idhorario2, for
            ' this profile.
            While dr.Read

                fGrupoD = New cPerfilAccesoDetalle
                fGrupoD.IdReloj = dr("idreloj")
                fGrupoD.IdHorario1 = dr("idhorario1")
                fGrupoD.Idhorario2 = dr("idhorario2")
                fGrupo.ListaDetalle.Add(fGrupoD)
            End While
            dr.Close()

            ' Operacion is copied only after both reads succeed. If either fails, it keeps the
            ' value Inicializar left.
            fGrupo.Operacion = oPerfilAcceso.Operacion    'Migro la operacion desde la que se llamo

        Catch ex As Exception
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            ' The message shows the command text that failed and uses cFuncion as the dialog
            ' caption, so the failing query can be seen directly.
            MessageBox.Show("Se ha producido error: " & ex.Message & ". cmd: " & cmd.CommandText, cFuncion, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return fGrupo

    End Function

End Module
End Namespace
