Namespace AlteVel
''' <summary>
''' Download of user data and fingerprints from the enrolling clocks into persona and
''' huella_persona*. The download itself is the enroller step of the reading passes:
''' pLeerRelojes for ZK clocks (models 7 and 8, into huella_persona) and pLeerRelojesFP_CLOCK for
''' Cronos FP / VL clocks (models 12 and 13, into huella_persona_fpvl). Each pass reads every
''' active clock of its family for this agent, as the timer does.
''' </summary>
Partial Public Class FormDownload
    Inherits System.Windows.Forms.Form

    Private Sub FormDownload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblEstado.Text = ""
        ' The enroller step only runs for clocks with es_enrolador = 'S', so only those are listed.
        pCargarListaRegistradoresDwn("SELECT id_reloj, descripcion FROM reloj " &
                                     "WHERE fecha_baja is null AND activo = 'S' AND es_enrolador = 'S' AND id_reloj > 0 " &
                                     "AND id_empresa = " & oSistemaCFG.EmpresaID & " AND id_agente = " & oComunicacionCFG.Estacion & " " &
                                     "AND id_tipo_reloj in (7,8,12,13) ORDER BY descripcion", lvRegistradores)
    End Sub

    Private Sub btnDescargar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDescargar.Click
        Dim bZK As Boolean = False
        Dim bFP As Boolean = False
        Dim oReg As cRegistrador

        If lvRegistradores.CheckedItems.Count = 0 Then
            MessageBox.Show("No ha seleccionado ningun registrador.", "Descargar huellas", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        For Each lvi As ListViewItem In lvRegistradores.CheckedItems
            oReg = fBuscarRegistrador(CLng(lvi.Text), oCNX)
            If oReg.Modelo = mTFT Or oReg.Modelo = mBW Then bZK = True
            If oReg.Modelo = mFPCLOCK Or oReg.Modelo = mFPVL Then bFP = True
        Next

        ' The passes download users only while sincronizarHuellasAsistencia is "S": it is set for
        ' this download and put back afterwards. ComunicacionEnEjecucion keeps the timer from
        ' starting a pass of its own meanwhile.
        Dim sSincronizar As String = oComunicacionCFG.sincronizarHuellasAsistencia
        Dim bEnEjecucion As Boolean = oComunicacionCFG.ComunicacionEnEjecucion
        btnDescargar.Enabled = False
        btnCerrar.Enabled = False
        Cursor = Cursors.WaitCursor
        Try
            oComunicacionCFG.sincronizarHuellasAsistencia = "S"
            oComunicacionCFG.ComunicacionEnEjecucion = True
            If bZK Then
                lblEstado.Text = "Descargando de registradores ZK ..."
                lblEstado.Refresh()
                pLeerRelojes(oComunicacionCFG.Estacion)
            End If
            If bFP Then
                lblEstado.Text = "Descargando de registradores Cronos FP / VL ..."
                lblEstado.Refresh()
                pLeerRelojesFP_CLOCK(oComunicacionCFG.Estacion)
            End If
            lblEstado.Text = "Descarga terminada. El detalle esta en el monitor de comunicacion."
        Finally
            oComunicacionCFG.sincronizarHuellasAsistencia = sSincronizar
            oComunicacionCFG.ComunicacionEnEjecucion = bEnEjecucion
            Cursor = Cursors.Default
            btnDescargar.Enabled = True
            btnCerrar.Enabled = True
        End Try
    End Sub

    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrar.Click
        Me.Close()
    End Sub

End Class
End Namespace
