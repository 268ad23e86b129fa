' Saves an edited attendance result and provides the export and time-window calculations used with
' it. pActualizarResultado reads the stored result and builds before/after audit text from the
' change flags. It then updates the resultados row, replaces its punches and can write an audit
' row, all on the caller's connection. fCargarConceptosExpo builds the export list with zero
' values, fCalcularConceptosFijosExpo fills its concept entries from a result's totals, and
' fSumarConceptosExpo adds amounts to single entries; both change the list they are given.
' fCalcularNocturnidad clips an interval to the night window and is reused by the weekend and
' holiday routines.
Namespace AlteVel
Partial Module modProsesamiento
    ''' <summary>
    ''' Writes oresultadommd back to the database. The audit text is built only when Cambio is True,
    ''' and only the sections whose flags are set are included. Without Cambio, oAuditoria keeps its
    ''' initial values, so any audit row written then gets empty text fields. The connection is
    ''' opened if it is closed and is left open afterwards.
    ''' </summary>
    Public Sub pActualizarResultado(ByVal oresultadommd As cResultado, oCNX As OleDb.OleDbConnection, bGrabarAuditoria As Boolean)
        Dim iIndice As Integer
        Dim oCom As New OleDb.OleDbCommand
        Dim iIndiceFichadas As Integer
        Dim oAuditoria As New cAuditoria
        Dim oResultadoAnterior As New cResultado

        If oresultadommd.Cambio = True Then
            ' The stored copy has to be read before the update runs. If it were read afterwards,
            ' Antes would show the new values instead of the old ones.
            oResultadoAnterior = fBuscarResultado(oresultadommd.ID, oCNX)
            oAuditoria.Usuario = oUsuarioLogueado.id
            oAuditoria.Fecha = Now
            oAuditoria.Funcion = "MMD"
            oAuditoria.Antes = "Fec: " & oResultadoAnterior.Fecha & "; Per: " & oResultadoAnterior.idPersona

            If oresultadommd.CambioOtros = True Then
                oAuditoria.Antes = oAuditoria.Antes & " Par.Grales= AutExt: " & oResultadoAnterior.AutorizacionExtras & "; T-Calc: " & oResultadoAnterior.Calculo & "; FerEx: " & oResultadoAnterior.FeriadoExtras & "; FerN: " & oResultadoAnterior.FeriadoNormales & "; PauDto: " & oResultadoAnterior.PausaDescontar & "; TolE1: " & oResultadoAnterior.tolE1 & "; TolS1: " & oResultadoAnterior.tolS1 & "; TolE2: " & oResultadoAnterior.tolE2 & "TolS2: " & oResultadoAnterior.tolS2
            End If

            If oresultadommd.CambioFichadas = True Then
                oAuditoria.Antes = oAuditoria.Antes & "; Fichadas: "
                ' The punch times are joined with "-" after formatting each one with fHoraIntStr.
                ' For example, two punches at 480 and 720 give fHoraIntStr(480) & "-" &
                ' fHoraIntStr(720). With no punches, only the "; Fichadas: " label is written.
                If oResultadoAnterior.Fichadas.Count > 0 Then
                    oAuditoria.Antes = oAuditoria.Antes & fHoraIntStr(oResultadoAnterior.Fichadas.Item(0).Hora)
                    For iIndiceFichadas = 1 To oResultadoAnterior.Fichadas.Count - 1
                        oAuditoria.Antes = oAuditoria.Antes & "-" & fHoraIntStr(oResultadoAnterior.Fichadas.Item(iIndiceFichadas).Hora)
                    Next
                End If
            End If

            If oresultadommd.CambioHorario = True Then
                oAuditoria.Antes = oAuditoria.Antes & "; Horario="
                oAuditoria.Antes = oAuditoria.Antes & " Ent1: " & fHoraIntStr(oResultadoAnterior.E1) & "; Sal1: " & fHoraIntStr(oResultadoAnterior.S1) & "; Ent2: " & fHoraIntStr(oResultadoAnterior.E2) & "; Sal2: " & fHoraIntStr(oResultadoAnterior.S2)
            End If

            If oresultadommd.CambioJustificaciones = True Then
                oAuditoria.Antes = oAuditoria.Antes & " Cambio de Justificaciones"
            End If
            ' Despues repeats the same sections as Antes, driven by the same flags and read from
            ' the edited object, so the two texts can be compared piece by piece.
            oAuditoria.Despues = "Fec: " & oresultadommd.Fecha & "; Per: " & oresultadommd.idPersona
            If oresultadommd.CambioOtros = True Then
                oAuditoria.Despues = oAuditoria.Despues & "ParGrales= AutExt: " & oresultadommd.AutorizacionExtras & "; T-Calc: " & oresultadommd.Calculo & "; FerEx: " & oresultadommd.FeriadoExtras & "; FerN: " & oresultadommd.FeriadoNormales & "; PauDto: " & oresultadommd.PausaDescontar & "; TolE1: " & oresultadommd.tolE1 & "; TolS1: " & oresultadommd.tolS1 & "; TolE2: " & oresultadommd.tolE2 & "TolS2: " & oresultadommd.tolS2
            End If

            If oresultadommd.CambioFichadas = True Then
                oAuditoria.Despues = oAuditoria.Despues & "; Fichadas: "
                If oresultadommd.Fichadas.Count > 0 Then
                    oAuditoria.Despues = oAuditoria.Despues & fHoraIntStr(oresultadommd.Fichadas.Item(0).Hora)
                    For iIndiceFichadas = 1 To oresultadommd.Fichadas.Count - 1
                        oAuditoria.Despues = oAuditoria.Despues & "-" & fHoraIntStr(oresultadommd.Fichadas.Item(iIndiceFichadas).Hora)
                    Next
                End If
            End If


            If oresultadommd.CambioHorario = True Then
                oAuditoria.Despues = oAuditoria.Despues & "; Horario="
                oAuditoria.Despues = oAuditoria.Despues & " Ent1: " & fHoraIntStr(oresultadommd.E1) & "; Sal1: " & fHoraIntStr(oresultadommd.S1) & "; Ent2: " & fHoraIntStr(oresultadommd.E2) & "; Sal2: " & fHoraIntStr(oresultadommd.S2)
            End If
            If oresultadommd.CambioJustificaciones = True Then
                oAuditoria.Despues = oAuditoria.Despues & "Cambio de Justificaciones"
            End If
        End If

        Dim sSQL As String
        ' Numeric fields are concatenated straight into the statement, while the text fields use
        ' "?" placeholders. OleDb fills the placeholders by position, not by name, so the twenty
        ' AddWithValue calls below must stay in the same order as the "?" marks here. Adding,
        ' removing or reordering a column means changing both lists together.
        sSQL = "update resultados set res_tole1 = " & oresultadommd.tolE1 & ", " & _
                                                  "res_tole2 = " & oresultadommd.tolE2 & ", " & _
                                                  "res_tols1 = " & oresultadommd.tolS1 & ", " & _
                                                  "res_tols2 = " & oresultadommd.tolS2 & ", " & _
                                                  "res_pausa_descontar = ?, " & _
                                                  "res_pausa_paga_extras = ?, " & _
                                                  "res_tipo_horario = ?, " & _
                                                  "res_e1 = " & oresultadommd.E1 & ", " & _
                                                  "res_e2 = " & oresultadommd.E2 & ", " & _
                                                  "res_s1 = " & oresultadommd.S1 & ", " & _
                                                  "res_s2 = " & oresultadommd.S2 & ", " & _
                                                  "res_exe = " & oresultadommd.ExE & ", " & _
                                                  "res_exs = " & oresultadommd.ExS & ", " & _
                                                  "res_paue = " & oresultadommd.PauE & ", " & _
                                                  "res_paus = " & oresultadommd.PauS & ", " & _
                                                  "res_paut = " & oresultadommd.PauT & ", " & _
                                                  "res_ext1 = " & oresultadommd.Ext1 & ", " & _
                                                  "res_ext2 = " & oresultadommd.Ext2 & ", " & _
                                                  "res_ext3 = " & oresultadommd.Ext3 & ", " & _
                                                  "res_calculo = ?, " & _
                                                  "res_anore1 = ?, " & _
                                                  "res_anore2 = ?, " & _
                                                  "res_anors1 = ?, " & _
                                                  "res_anors2 = ?, " & _
                                                  "res_cantidad1 = " & oresultadommd.Cantidad1 & ", " & _
                                                  "res_cantidad2 = " & oresultadommd.Cantidad2 & ", " & _
                                                  "res_cantidad3 = " & oresultadommd.Cantidad3 & ", " & _
                                                  "res_concepto1 = " & oresultadommd.Concepto1 & ", " & _
                                                  "res_concepto2 = " & oresultadommd.Concepto2 & ", " & _
                                                  "res_concepto3 = " & oresultadommd.Concepto3 & ", " & _
                                                  "res_entrada_tope = " & oresultadommd.EntradaTope & ", " & _
                                                  "res_idferiado = " & oresultadommd.idFeriado & ", " & _
                                                  "res_feriadonormales = ?, " & _
                                                  "res_feriadoextras = ?, " & _
                                                  "res_justificacion1 = ?, " & _
                                                  "res_justificacion2 = ?, " & _
                                                  "res_justificacion3 = ?, " & _
                                                  "res_justificacion4 = ?, " & _
                                                  "res_autorizacion_extras = ?, " & _
                                                  "res_observacion = ?, " & _
                                                  "res_idhorario = " & oresultadommd.idHorario & ", " & _
                                                  "res_Sabado_Ingles = ?, " & _
                                                  "res_Primera_Ultima = ?, " & _
                                                  "res_feriado_cruce_dia = ?, " & _
                                                  "res_feriado_manana = ? " & _
                                "where idresultado = " & oresultadommd.ID


        oCom.CommandText = sSQL
        oCom.Connection = oCNX
        ' If(x, "") sends an empty string in place of Nothing for each text property. The four
        ' justificacion values go through CStr instead.
        oCom.Parameters.AddWithValue("@pausa_descontar", If(oresultadommd.PausaDescontar, ""))
        oCom.Parameters.AddWithValue("@pausa_paga_extras", If(oresultadommd.PausaPagaExtras, ""))
        oCom.Parameters.AddWithValue("@tipo_horario", If(oresultadommd.TipoHorario, ""))
        oCom.Parameters.AddWithValue("@calculo", If(oresultadommd.Calculo, ""))
        oCom.Parameters.AddWithValue("@anore1", If(oresultadommd.AnorE1, ""))
        oCom.Parameters.AddWithValue("@anore2", If(oresultadommd.AnorE2, ""))
        oCom.Parameters.AddWithValue("@anors1", If(oresultadommd.AnorS1, ""))
        oCom.Parameters.AddWithValue("@anors2", If(oresultadommd.AnorS2, ""))
        oCom.Parameters.AddWithValue("@feriadonormales", If(oresultadommd.FeriadoNormales, ""))
        oCom.Parameters.AddWithValue("@feriadoextras", If(oresultadommd.FeriadoExtras, ""))
        oCom.Parameters.AddWithValue("@justificacion1", CStr(oresultadommd.justificacion1))
        oCom.Parameters.AddWithValue("@justificacion2", CStr(oresultadommd.justificacion2))
        oCom.Parameters.AddWithValue("@justificacion3", CStr(oresultadommd.justificacion3))
        oCom.Parameters.AddWithValue("@justificacion4", CStr(oresultadommd.justificacion4))
        oCom.Parameters.AddWithValue("@autorizacion_extras", If(oresultadommd.AutorizacionExtras, ""))
        oCom.Parameters.AddWithValue("@observacion", If(oresultadommd.Observacion, ""))
        oCom.Parameters.AddWithValue("@sabado_ingles", If(oresultadommd.SabadoIngles, ""))
        oCom.Parameters.AddWithValue("@primera_ultima", If(oresultadommd.PrimeraUltima, ""))
        oCom.Parameters.AddWithValue("@feriado_cruce_dia", If(oresultadommd.FeriadoCruzaDia, ""))
        oCom.Parameters.AddWithValue("@feriado_manana", If(oresultadommd.FeriadoManana, ""))
        Try
            ' A row count of zero means no row has this idresultado. In that case only a message
            ' is shown and the stored punches are left untouched.
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()
            If oCom.ExecuteNonQuery() <= 0 Then
                MessageBox.Show("No se han podido guardar los datos modificados", "Error al grabar los datos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' Punches are replaced as a whole: all stored rows for this result are deleted,
                ' and then every punch in the edited list is inserted. An empty Fichadas list
                ' therefore leaves the result with no punches. The parameters are cleared first so
                ' the update's twenty values do not carry over into these statements.
                oCom.Parameters.Clear()
                oCom.CommandText = "delete from fichadasresultado where idresultado = " & oresultadommd.ID
                oCom.ExecuteNonQuery()
                For iIndice = 0 To oresultadommd.Fichadas.Count - 1
                    oCom.Parameters.Clear()
                    ' Each insert embeds the result ID and the quoted Hora value in the text, and
                    ' passes Fecha as the one positional parameter.
                    oCom.CommandText = "insert into fichadasresultado (idResultado, fichada_res_fecha,fichada_res_hora) values (" & oresultadommd.ID & ",?,'" & oresultadommd.Fichadas.Item(iIndice).Hora & "')"
                    oCom.Parameters.AddWithValue("@fecha", If(oresultadommd.Fichadas.Item(iIndice).Fecha, ""))
                    oCom.ExecuteNonQuery()
                Next
            End If

            ' The audit insert runs after the update block, whatever row count the update
            ' returned. It uses the Fecha and Usuario captured when the audit text was built.
            ' Operacion is written as an empty string when it is Nothing.
            If bGrabarAuditoria Then
                oCom.Parameters.Clear()
                oCom.CommandText = "insert into auditoria (aud_fecha, aud_idusuario, aud_funcion, aud_antes, aud_despues , aud_operacion) values ('" & oAuditoria.Fecha & "', " & oAuditoria.Usuario & ",?,?,?,?)"
                oCom.Parameters.AddWithValue("@funcion", If(oAuditoria.Funcion, ""))
                oCom.Parameters.AddWithValue("@antes", If(oAuditoria.Antes, ""))
                oCom.Parameters.AddWithValue("@despues", If(oAuditoria.Despues, ""))
                oCom.Parameters.AddWithValue("@operacion", If(oAuditoria.Operacion, ""))
                oCom.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ' Any failure, including while opening the connection, shows the message together with
            ' the command text that was running, so the failing statement can be identified.
            ' Statements that already ran before the failure are not undone here.
            MessageBox.Show(ex.Message & " " & oCom.CommandText, "Rutina Actualizar resultado", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns one entry per exportable concept and per exportable justification unit, each
    ''' starting at valor 0. Concept entries carry idJustificacion -1 and justification entries
    ''' carry idConcepto -1, and the summing routines use these values to tell the two kinds apart.
    ''' </summary>
    Public Function fCargarConceptosExpo(ByVal oCNX As OleDb.OleDbConnection) As List(Of cConceptoExpo)
        Dim lRetorno As New List(Of cConceptoExpo)
        Dim oConceptosExpo As cConceptoExpo
        Dim oReader As OleDb.OleDbDataReader = Nothing
        Dim oCom As New OleDb.OleDbCommand

        lRetorno.Clear()

        Try


            oCom.Connection = oCNX
            If oCNX.State = ConnectionState.Closed Then oCNX.Open()

            ' Only concepts with a non-empty export code are loaded, in idconcepto order.
            oCom.CommandText = "select * from conceptos where not con_exportacion = '' order by idconcepto"

            oReader = oCom.ExecuteReader

            While oReader.Read
                oConceptosExpo = New cConceptoExpo

                oConceptosExpo.idConcepto = oReader.Item("idconcepto")
                oConceptosExpo.idJustificacion = -1

                oConceptosExpo.CodigoExpo = oReader.Item("con_exportacion")
                oConceptosExpo.valor = 0
                oConceptosExpo.concepto_etiqueta = oReader.Item("con_etiqueta")
                oConceptosExpo.concepto_codigo = oReader.Item("con_codigo")

                ' The concept ID chooses the unit: the listed hour concepts get "H", and 17 to 20,
                ' 22 and 23 get "V". Any other ID leaves Tipo at whatever cConceptoExpo sets by
                ' default.
                Select Case oReader.Item("idconcepto")
                    Case 1, 3, 4, 5, 6, 24, 2
                        oConceptosExpo.Tipo = "H"
                    Case 7, 8, 9, 10, 11, 12, 13
                        oConceptosExpo.Tipo = "H"
                    Case 14, 15, 16, 25
                        oConceptosExpo.Tipo = "H"
                    Case 17, 18, 19, 20, 23, 22
                        oConceptosExpo.Tipo = "V"
                End Select

                lRetorno.Add(oConceptosExpo)
            End While
            ' The first reader must be closed before the same command runs the second query on
            ' this connection.
            oReader.Close()
            ' A justification can have an hours code, a times code or both. Each non-empty code
            ' adds its own entry, so one row can produce two entries that share an idJustificacion
            ' and differ only in Tipo.
            oCom.CommandText = "select * from justificaciones where not jus_exportacion_horas = '' or not jus_exportacion_veces = '' order by idjustificacion"
            oReader = oCom.ExecuteReader

            While oReader.Read
                If oReader.Item("jus_exportacion_horas").ToString.Length > 0 Then
                    oConceptosExpo = New cConceptoExpo

                    oConceptosExpo.idConcepto = -1
                    oConceptosExpo.idJustificacion = oReader.Item("idjustificacion")
                    oConceptosExpo.Tipo = "H"
                    oConceptosExpo.CodigoExpo = oReader.Item("jus_exportacion_horas")
                    oConceptosExpo.valor = 0
                    oConceptosExpo.concepto_etiqueta = oReader.Item("jus_descripcion")
                    oConceptosExpo.concepto_codigo = oReader.Item("jus_codigo")
                    lRetorno.Add(oConceptosExpo)
                End If
                If oReader.Item("jus_exportacion_veces").ToString.Length > 0 Then
                    oConceptosExpo = New cConceptoExpo

                    oConceptosExpo.idConcepto = -1
                    oConceptosExpo.idJustificacion = oReader.Item("idjustificacion")
                    oConceptosExpo.Tipo = "V"
                    oConceptosExpo.CodigoExpo = oReader.Item("jus_exportacion_veces")
                    oConceptosExpo.valor = 0
                    oConceptosExpo.concepto_etiqueta = oReader.Item("jus_descripcion")
                    oConceptosExpo.concepto_codigo = oReader.Item("jus_codigo")
                    lRetorno.Add(oConceptosExpo)
                End If
            End While
            oReader.Close()

        Catch ex As Exception
            ' On error, the reader is closed if it is still open and a message is shown. The list
            ' is then returned with whatever entries were added before the failure.
            If oReader IsNot Nothing AndAlso Not oReader.IsClosed Then oReader.Close()
            MessageBox.Show("Error cargando lista de conceptos de exportacion. Detalle: " & ex.Message, "Rutina fCargarConceptosExpo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return lRetorno
    End Function

    ''' <summary>
    ''' Adds iValor to the first entry matching ID and returns the same list the caller passed in,
    ''' so the caller's entries are changed directly. A justification match counts only when Tipo
    ''' equals sTipo. For example, with entries (just 5,"H") then (just 5,"V") and a call with ID 5,
    ''' sTipo "V" and iValor 30, the first entry is skipped and the second gains 30.
    ''' </summary>
    Public Function fSumarConceptosExpo(ByVal lConceptosExpo As List(Of cConceptoExpo), ByVal ID As Long, ByVal bJustificacion As Boolean, ByVal sTipo As String, ByVal bConcepto As Boolean, ByVal iValor As Long) As List(Of cConceptoExpo)
        Dim iIndice As Integer
        Dim lRetorno As New List(Of cConceptoExpo)
        lRetorno = lConceptosExpo
        Try
            For iIndice = 0 To lRetorno.Count - 1
                ' When the justification ID matches but the unit does not, Continue For skips the
                ' concept test for this entry and moves on to the next one.
                If bJustificacion = True And lRetorno.Item(iIndice).idJustificacion = ID Then
                    If lRetorno.Item(iIndice).Tipo = sTipo Then
                        lRetorno.Item(iIndice).valor += iValor
                        Exit For
                    Else
                        Continue For
                    End If
                End If

                ' A concept match adds the value and stops at once, so only one entry is changed
                ' per call.
                If bConcepto = True And lRetorno.Item(iIndice).idConcepto = ID Then
                    lRetorno.Item(iIndice).valor += iValor
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return lRetorno
    End Function

    ''' <summary>
    ''' Overwrites valor on each concept entry of fResultado's list with the matching total from the
    ''' result. Because oresultado is set to fResultado, the caller's object is the one changed and
    ''' returned. Justification entries (idConcepto -1) keep the values added by
    ''' fSumarConceptosExpo. Concept 22, which the loader marks "V", has no case here and keeps its
    ''' current value.
    ''' </summary>
    Public Function fCalcularConceptosFijosExpo(ByVal fResultado As cResultado) As cResultado
        Dim oresultado As New cResultado
        oresultado.lConceptosExpo = New List(Of cConceptoExpo)
        Dim iIndiceConceptos As Integer
        oresultado = fResultado

        ' Entries whose concept has no case here are left as they are.
        For iIndiceConceptos = 0 To oresultado.lConceptosExpo.Count - 1
            Select Case oresultado.lConceptosExpo.Item(iIndiceConceptos).idConcepto
                Case 1
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hNormales
                Case 3
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hExtrasId3
                Case 4
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hExtrasId4
                Case 5
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hExtrasId5
                Case 6
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hFeriado
                Case 24
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hNocturnas
                Case 2
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hNocturnasNormales
                Case 7
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hNocturnasExtrasId3
                Case 8
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hNocturnasExtrasId4
                Case 9
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hNocturnasExtrasId5
                Case 10
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hPausa
                Case 11
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hPausaExceso
                Case 12
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hTarde
                Case 13
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hAnticipado
                Case 14
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hAusente
                Case 15
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hPosibles
                Case 16
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hReales
                Case 17
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.dAusente
                Case 18
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.vTarde
                Case 19
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.vAnticipado
                Case 20
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.dTrabajados
                Case 25
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.hFeriadoNocturnas
                Case 23
                    oresultado.lConceptosExpo.Item(iIndiceConceptos).valor = oresultado.cPremio
            End Select
        Next

        Return oresultado

    End Function

    ''' <summary>
    ''' Returns how much of iDesde..iHasta falls inside the configured night window, or 0 when
    ''' nocturnal time is disabled. Times are integers on a scale where 1440 marks the end of the
    ''' day, so a window that crosses midnight ends above 1440.
    ''' </summary>
    Public Function fCalcularNocturnidad(ByVal iDesde As Integer, ByVal iHasta As Integer, ByVal oAsistenciaCfg As cAsistenciaCFG) As Integer
        Dim iDesdeNocturnasHastaDia As Integer
        Dim iHastaNocturnasHastaDia As Integer
        Dim iTotal As Integer
        iTotal = 0
        ' First branch: a direct overlap with the window. For example, with a window of 1320 to
        ' 1800 and an interval of 1380 to 1500, both ends are already inside the window and the
        ' result is 120.
        If oAsistenciaCfg.Nocturnas = True And iHasta >= oAsistenciaCfg.NocturnasDesde And iDesde <= oAsistenciaCfg.NocturnasHasta Then
            If oAsistenciaCfg.NocturnasDesde > iDesde Then iDesde = oAsistenciaCfg.NocturnasDesde
            If oAsistenciaCfg.NocturnasHasta < iHasta Then iHasta = oAsistenciaCfg.NocturnasHasta
            If iHasta >= iDesde Then
                iTotal = iHasta - iDesde
            End If
        ElseIf oAsistenciaCfg.Nocturnas = True And iHasta >= iDesde And (oAsistenciaCfg.NocturnasHasta > 1440) Then
            iHastaNocturnasHastaDia = oAsistenciaCfg.NocturnasHasta - 1440
            iDesdeNocturnasHastaDia = 0
            If iDesdeNocturnasHastaDia > iDesde Then iDesde = iDesdeNocturnasHastaDia
            If iHastaNocturnasHastaDia < iHasta Then iHasta = iHastaNocturnasHastaDia
            If iHasta >= iDesde Then
                iTotal = iHasta - iDesde
            End If
        End If

        Return iTotal

    End Function

    ''' <summary>
    ''' Counts the part of the interval that falls in the weekend period, along with its nocturnal
    ''' share. On Saturday this is the part from SabadoInglesInicio on; on Sunday it is the whole
    ''' interval up to 1440. On any other day both totals stay 0.
    ''' </summary>
    Public Function fCalcularSabadoIngles(ByVal iDesde As Integer, ByVal iHasta As Integer, ByVal oAsistenciaCfg As cAsistenciaCFG, ByVal sFecha As String) As cSabadoIngles
        Dim oSabadoIngles As New cSabadoIngles

        oSabadoIngles.iTotal = 0
        oSabadoIngles.iTotalNocturno = 0

        Dim oFfecha As Date
        ' sFecha is read as yyyyMMdd and rearranged to day/month/year before CDate. CDate parses
        ' using the current culture, so this relies on a culture that reads the day first.
        oFfecha = CDate(Mid(sFecha, 7, 2) & "/" & Mid(sFecha, 5, 2) & "/" & Mid(sFecha, 1, 4))

        Select Case oFfecha.DayOfWeek
            Case DayOfWeek.Saturday
                ' Only the start is moved forward; the end is not capped. For example, with
                ' SabadoInglesInicio 780 and an interval of 480 to 1020, iDesde becomes 780 and
                ' iTotal is 240.
                If iHasta >= oAsistenciaCfg.SabadoInglesInicio Then
                    If oAsistenciaCfg.SabadoInglesInicio > iDesde Then iDesde = oAsistenciaCfg.SabadoInglesInicio
                    If iHasta >= iDesde Then
                        oSabadoIngles.iTotal = iHasta - iDesde
                        oSabadoIngles.iTotalNocturno = fCalcularNocturnidad(iDesde, iHasta, oAsistenciaCfg)
                    End If
                End If
            Case DayOfWeek.Sunday
                If iHasta >= iDesde Then
                    ' On Sunday the end is capped at 1440, so time past midnight is not counted.
                    ' An interval of 1200 to 1560 gives 240.
                    If iHasta > 1440 Then iHasta = 1440
                    oSabadoIngles.iTotal = iHasta - iDesde
                    oSabadoIngles.iTotalNocturno = fCalcularNocturnidad(iDesde, iHasta, oAsistenciaCfg)
                End If
        End Select

        Return oSabadoIngles

    End Function

    ''' <summary>
    ''' Clips the interval to the holiday's hComienzo..hFin range and stores the length and its
    ''' nocturnal share in hFeriado and hFeriadoNocturnas. Because oFeriado is set to auxFeriado,
    ''' the caller's object is reset and updated in place. For example, with a range of 0 to 1440
    ''' and an interval of 1200 to 1560, the result is 240.
    ''' </summary>
    Public Function fCalcularFeriado(ByVal iDesde As Integer, ByVal iHasta As Integer, ByVal auxFeriado As cFeriado) As cFeriado
        Dim oFeriado As New cFeriado
        oFeriado = auxFeriado
        oFeriado.hFeriado = 0
        oFeriado.hFeriadoNocturnas = 0
        If iHasta >= oFeriado.hComienzo Then
            If oFeriado.hComienzo > iDesde Then iDesde = oFeriado.hComienzo
            If oFeriado.hFin < iHasta Then iHasta = oFeriado.hFin
            If iHasta >= iDesde Then
                oFeriado.hFeriado = iHasta - iDesde
                ' The night window comes from the module-level oAsistenciaCFG, since this function
                ' takes no configuration parameter.
                oFeriado.hFeriadoNocturnas = fCalcularNocturnidad(iDesde, iHasta, oAsistenciaCFG)
            End If
        End If
        Return oFeriado
    End Function

End Module
End Namespace
