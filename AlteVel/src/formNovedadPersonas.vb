' Lets the user pick people to add to the current oNovedad record. On load, the three grouping
' combos are filled and the list shows every person not yet linked to oNovedad.IDNovedad in
' rel_novedad_persona. Clicking LabelX3 rebuilds that list from the grouping, surname and
' first-name criteria, always keeping the same exclusion. Two labels then check or uncheck every
' listed row.
Imports DevComponents.DotNetBar

Namespace AlteVel
Public Class formNovedadPersonas

    Private Sub Form10_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grouping captions come from the system configuration, so the labels match how each
        ' grouping is named there.
        lblAgrupacion1.Text = oSistemaCFG.Agrupacion1
        lblAgrupacion2.Text = oSistemaCFG.Agrupacion2
        lblAgrupacion3.Text = oSistemaCFG.Agrupacion3

        pCargarCombo("select agrup1_descripcion as descripcion from agrupacion1 order by agrup1_descripcion", cbAgrupacion1, oCNX)
        pCargarCombo("select agrup2_descripcion as descripcion from agrupacion2 order by agrup2_descripcion", cbAgrupacion2, oCNX)
        pCargarCombo("select agrup3_descripcion as descripcion from agrupacion3 order by agrup3_descripcion", cbAgrupacion3, oCNX)
        ' The first list is ordered by surname only. The filtered list is ordered by surname and
        ' then first name.
        pCargarPersonasNovedad("select idpersona as id, per_apellido, per_nombre from personas where idpersona not in (select idpersona from  rel_novedad_persona where idnovedad = " & oNovedad.IDNovedad & ") order by per_apellido", oCNX, lvSeleccionPersonas)

    End Sub

    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

    Private Sub LabelX3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelX3.Click
        ' The filters build up in sFiltro. The first condition that applies opens with " where"
        ' and each later one adds " and". For example, grouping 1 plus surname O'Neil gives "
        ' where per_agrupacion1 = <id> and per_apellido like '%O''Neil%'".
        Dim sSQL As String = "select idpersona as id, per_apellido, per_nombre from personas"
        Dim sFiltro As String = ""

        'Agrupación 1
        If cbAgrupacion1.Text <> "" Then
            ' fBuscarID turns the chosen description into its id. Single quotes are doubled so a
            ' description containing an apostrophe stays a literal.
            sFiltro = " where per_agrupacion1 = " & fBuscarID("select idagrupacion1 as id from agrupacion1 where agrup1_descripcion = '" & Replace(cbAgrupacion1.Text, "'", "''") & "'", oCNX)
        End If

        'Agrupación 2
        If cbAgrupacion2.Text <> "" Then
            If sFiltro = "" Then
                sFiltro = " where per_agrupacion2 = " & fBuscarID("select idagrupacion2 as id from agrupacion2 where agrup2_descripcion = '" & Replace(cbAgrupacion2.Text, "'", "''") & "'", oCNX)
            Else
                sFiltro = sFiltro & " and per_agrupacion2 = " & fBuscarID("select idagrupacion2 as id from agrupacion2 where agrup2_descripcion = '" & Replace(cbAgrupacion2.Text, "'", "''") & "'", oCNX)
            End If
        End If

        'Agrupación 3
        If cbAgrupacion3.Text <> "" Then
            If sFiltro = "" Then
                sFiltro = " where per_agrupacion3 = " & fBuscarID("select idagrupacion3 as id from agrupacion3 where agrup3_descripcion = '" & Replace(cbAgrupacion3.Text, "'", "''") & "'", oCNX)
            Else
                sFiltro = sFiltro & " and per_agrupacion3 = " & fBuscarID("select idagrupacion3 as id from agrupacion3 where agrup3_descripcion = '" & Replace(cbAgrupacion3.Text, "'", "''") & "'", oCNX)
            End If
        End If

        'Apellido: 
        If txtApellido.Text <> "" Then
            If sFiltro = "" Then
                ' The surname matches anywhere in per_apellido through the surrounding %
                ' wildcards. An empty box adds no condition.
                sFiltro = " where per_apellido like '%" & Replace(txtApellido.Text, "'", "''") & "%'"
            Else
                sFiltro = sFiltro & " and per_apellido like '%" & Replace(txtApellido.Text, "'", "''") & "%'"
            End If
        End If

        'Nombre: 
        If txtNombre.Text <> "" Then
            If sFiltro = "" Then
                sFiltro = " where per_nombre like '%" & Replace(txtNombre.Text, "'", "''") & "%'"
            Else
                sFiltro = sFiltro & " and per_nombre like '%" & Replace(txtNombre.Text, "'", "''") & "%'"
            End If
        End If

        ' The exclusion of people already linked is joined with " and" after existing filters, or
        ' opens the clause itself when there are none. Its ? is paired with oNovedad.IDNovedad,
        ' which is passed as the last argument below.
        If sFiltro <> "" Then
            sSQL = sSQL & sFiltro & " and idpersona not in (select idpersona from  rel_novedad_persona where idnovedad = ?) order by per_apellido, per_nombre"
        Else
            sSQL = sSQL & " where idpersona not in (select idpersona from  rel_novedad_persona where idnovedad = ?) order by per_apellido, per_nombre"
        End If
        pCargarPersonasNovedad(sSQL, oCNX, lvSeleccionPersonas, oNovedad.IDNovedad)
    End Sub

    Private Sub lblTodas_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTodas.Click
        ' Checks every row currently listed. An empty list leaves the loop without running.
        For i As Integer = 0 To lvSeleccionPersonas.Items.Count - 1
            lvSeleccionPersonas.Items(i).Checked = True
        Next
    End Sub

    Private Sub lblNinguna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNinguna.Click
        ' Unchecks every listed row, which is the reverse of lblTodas.
        For i As Integer = 0 To lvSeleccionPersonas.Items.Count - 1
            lvSeleccionPersonas.Items(i).Checked = False
        Next
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Closes the form. No handler here saves the checked rows.
        Me.Close()
    End Sub
End Class
End Namespace
