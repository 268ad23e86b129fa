Namespace AlteVel
Partial Module modProsesamiento
    Function fCalcularAnormalidades(ByVal fResultado As cResultado, ByVal fPersona As persona, ByVal cnx As OleDb.OleDbConnection) As cResultado
        Dim Resultado As New cResultado
        Dim Comando2 As New OleDb.OleDbCommand
        Dim Lector2 As OleDb.OleDbDataReader = Nothing
        Dim fCategoria As New cCatergoria


        Resultado = fResultado
        ' Entries and exits are assigned by position, so the punches have to be sorted before
        ' fAsignarEntradasSalidas runs.
        Resultado.Fichadas = Funciones.fOrdenarFichadas(Resultado.Fichadas)
        Resultado = fAsignarEntradasSalidas(Resultado, fPersona)

        ' Buscamos informacion de la categoria del legajo
        Comando2.CommandText = "select * from categorias where idcategoria = " & fPersona.Categoria
        ' If no row matches, or the read fails (the error is shown), fCategoria keeps the values it
        ' was created with; if several rows match, the last one read wins.
        Comando2.Connection = cnx
        Try
            If cnx.State = ConnectionState.Closed Then
                cnx.Open()
            End If
            Lector2 = Comando2.ExecuteReader
            Do While Lector2.Read
                fCategoria.ControlAnticipado = Lector2("cat_anticipada")
                fCategoria.ControlAusencia = Lector2("cat_ausencia")
                fCategoria.ControlFeriado = Lector2("cat_feriado")
                fCategoria.ControlFranco = Lector2("cat_franco")
                fCategoria.ControlPausa = Lector2("cat_pausa")
                fCategoria.ControlPSP = Lector2("cat_psp")
                fCategoria.ControlTarde = Lector2("cat_tarde")
                fCategoria.ControlPausaHorario = Lector2("cat_pausa_horario")
            Loop
            Lector2.Close()
        Catch ex As Exception
            If Lector2 IsNot Nothing AndAlso Not Lector2.IsClosed Then
                Lector2.Close()
            End If
            MessageBox.Show(ex.Message, "funcion: fCalcularAnormalidades del moduloProcesamiento", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Every anomaly field is cleared first because later steps add to hTarde, hAnticipado and
        ' hAnormalidad4 instead of assigning them, and marks from an earlier pass would otherwise
        ' remain.
        Resultado.AnorE1 = ""
        Resultado.AnorS1 = ""
        Resultado.AnorE2 = ""
        Resultado.AnorS2 = ""
        Resultado.hPausa = 0
        Resultado.hPausaExceso = 0
        Resultado.vPausaExceso = 0
        Resultado.hPausaSabadoIngles = 0
        Resultado.hAnormalidad1 = 0
        Resultado.hAnormalidad2 = 0
        Resultado.hAnormalidad3 = 0
        Resultado.hAnormalidad4 = 0
        Resultado.hTarde = 0
        Resultado.hAnticipado = 0
        Resultado.hAusente = 0
        Resultado.hPausaExceso = 0
        Resultado.hPosibles = 0

        '   Aqui comienza la primera anormalidad
        '   Presente Pleno
        If Resultado.TipoHorario = "1" Or Resultado.TipoHorario = "2" Or Resultado.TipoHorario = "4" Or Resultado.TipoHorario = "5" Then
            ' -9999 marks an unset time. A person with punches but no scheduled or exception entry
            ' is marked "P" when the category controls it, and every later check is skipped.
            If Resultado.E1 = -9999 And Resultado.ExE = -9999 And fCategoria.ControlPSP = "S" And Resultado.Fichadas.Count > 0 Then
                Resultado.AnorE1 = "P"
                GoTo NoCalculaAnormalidades
            End If
        Else
            ' Schedule types other than 1, 2, 4 and 5 are described by concepts; with none of the
            ' three set, the same "P" rule applies.
            If Resultado.Concepto1 = -1 And Resultado.Concepto2 = -1 And Resultado.Concepto3 = -1 And fCategoria.ControlPSP = "S" And Resultado.Fichadas.Count > 0 Then
                Resultado.AnorE1 = "P"
                GoTo NoCalculaAnormalidades
            End If
        End If
        '   Fin de la primera anormalidad


        '   Aqui comienza el calculo de la segunda anormalidad
        '   Horas posibles y Feriado
        Dim bDiaFeriado As Boolean
        bDiaFeriado = False

        If Resultado.TipoHorario = "2" Or Resultado.TipoHorario = "1" Or Resultado.TipoHorario = "4" Or Resultado.TipoHorario = "5" Then
            ' bDiaFeriado ends True when this day has to be evaluated: a non-holiday, a shift that
            ' runs into a holiday the next day, or a holiday in a category that controls holidays.
            ' With no scheduled entry it stays False.
            If Resultado.E1 > -9999 Then
                ' Primer tipo de horario
                If Resultado.idFeriado < 0 Then
                    ' No se trata de un feriado
                    bDiaFeriado = True
                Else
                    ' Se trata de un feriado
                    If Resultado.FeriadoManana = "S" Then
                        ' El horario continua hasta el dia siguente
                        bDiaFeriado = True
                    Else
                        ' El horario pertenece al dia feriado
                        If fCategoria.ControlFeriado = "S" Then
                            bDiaFeriado = True
                        Else
                            bDiaFeriado = False
                        End If
                    End If
                End If
            End If
        Else
            ' Segundo tipo de horario
            If Resultado.Concepto1 = 1 Then
                ' Concepto1 = 1 makes Cantidad1 the expected amount for the day; worked time is
                ' compared with it further down.
                Resultado.hPosibles = Resultado.Cantidad1
                If Resultado.idFeriado < 0 Then
                    ' No se trata de un feriado
                    bDiaFeriado = True
                Else
                    ' Se trata de un feriado
                    If Resultado.FeriadoManana = "S" Then
                        bDiaFeriado = True
                    Else
                        If fCategoria.ControlFeriado = "S" Then
                            bDiaFeriado = True
                        Else
                            bDiaFeriado = False
                        End If
                    End If
                End If
            End If
        End If
        '   Fin del calculo de la segunda anormalidad
        Dim DiaActual As String = Format(Now, "yyyyMMdd")   '' Dia actual AAAAMMDD
        ' Positions 12 to 16 of the formatted text hold HH:mm, converted to the same scale as the
        ' schedule times.
        Dim HoraActual As Integer = Funciones.fHoraStrInt(Mid(Format(Now, "dd/MM/aaaa HH:mm"), 12, 5))    '' Hora actual en formato numerico

        '   Aqui comienza el calculo de la tercer anormalidad
        '   Ausente
        If Resultado.Fichadas.Count = 0 AndAlso (DiaActual > Resultado.Fecha Or (DiaActual = Resultado.Fecha And HoraActual >= Resultado.E1)) Then
            ' Schedule type 7 is never marked absent, and neither is a day with bDiaFeriado False.
            If bDiaFeriado = True And fCategoria.ControlAusencia = "S" And Resultado.TipoHorario <> "7" Then
                Resultado.AnorE1 = "A"
                ' For types 1, 2, 4 and 5 hPosibles is still 0 from the reset, so only
                ' concept-based schedules carry absence minutes.
                Resultado.hAnormalidad1 = Resultado.hPosibles
                GoTo NoCalculaAnormalidades
            End If
        Else
            ' Fin de calculo del ausente

            Resultado.hTarde = 0
            If bDiaFeriado = True And Resultado.Fichadas.Count > 0 Then


                ' Aqui comienza el calculo de la cuarta anormalidad
                ' Tarde
                If fCategoria.ControlTarde = "S" Then
                    If Resultado.TipoHorario = "2" Or Resultado.TipoHorario = "1" Or Resultado.TipoHorario = "4" Or Resultado.TipoHorario = "5" Then
                        ' Primer tipo de horario
                        If Resultado.Entrada1 > Resultado.E1 + Resultado.tolE1 Then
                            Resultado.AnorE1 = "T"
                            Resultado.vTarde = 1
                            Resultado.hAnormalidad1 = Resultado.Entrada1 - Resultado.E1
                            Resultado.hTarde = Resultado.hAnormalidad1
                        End If
                    Else
                        ' Segundo tipo de horario
                        If Resultado.EntradaTope > -9999 Then
                            If Resultado.Entrada1 > Resultado.EntradaTope + Resultado.tolE1 Then
                                Resultado.AnorE1 = "T"
                                Resultado.vTarde = 1
                                Resultado.hAnormalidad1 += Resultado.Entrada1 - Resultado.EntradaTope
                                Resultado.hTarde = Resultado.hAnormalidad1
                            End If
                        End If
                    End If
                End If
                ' Fin del calculo de la cuarta anormalidad
                ' Fin del calculo de la tarde

            End If

            ' Aqui comienza el calculo del incompleto
            If Resultado.Fichadas.Count > 0 And Resultado.Fichadas.Count Mod 2 > 0 Then
                If DiaActual > Resultado.Fecha Then
                    If Resultado.AnorE1 = "" Then
                        Resultado.AnorE1 = "I"
                    Else
                        Resultado.AnorS1 = "I"
                    End If
                Else
                    If (Resultado.TipoHorario = "2" Or Resultado.TipoHorario = "5") And HoraActual >= Resultado.S1 Then
                        If Resultado.AnorE1 = "" Then
                            Resultado.AnorE1 = "I"
                        Else
                            Resultado.AnorS1 = "I"
                        End If
                    ElseIf (Resultado.TipoHorario = "1" Or Resultado.TipoHorario = "4") And HoraActual >= Resultado.S2 Then
                        If Resultado.AnorE1 = "" Then
                            Resultado.AnorE1 = "I"
                        Else
                            Resultado.AnorS1 = "I"
                        End If
                    End If
                End If
            Else

                ' Calculo de la 5ta. y 6ta. anormalidades
                ' Anticipado y Tarde o Incompleto
                ' de acuerdo con el tipo de jornada
                If bDiaFeriado = True And Resultado.Fichadas.Count > 1 AndAlso fCategoria.ControlAnticipado = "S" Then
                    If Resultado.TipoHorario = "2" Or Resultado.TipoHorario = "1" Or Resultado.TipoHorario = "4" Or Resultado.TipoHorario = "5" Then
                        ' Early exit is marked only once the date is past or the current time has
                        ' reached S1, so someone still at work is not flagged. S1 = 1020, tolS1 =
                        ' 5 and an exit at 1000 record 20 minutes.
                        If Resultado.Salida1 < Resultado.S1 - Resultado.tolS1 AndAlso DiaActual > Resultado.Fecha Then
                            Resultado.AnorS1 = "S"
                            Resultado.vAnticipado = 1
                            Resultado.hAnormalidad2 = Resultado.S1 - Resultado.Salida1
                            Resultado.hAnticipado = Resultado.hAnormalidad2
                        ElseIf Resultado.Salida1 < Resultado.S1 - Resultado.tolS1 AndAlso HoraActual >= Resultado.S1 Then
                            Resultado.AnorS1 = "S"
                            Resultado.vAnticipado = 1
                            Resultado.hAnormalidad2 = Resultado.S1 - Resultado.Salida1
                            Resultado.hAnticipado = Resultado.hAnormalidad2
                        End If
                    Else
                        ' Arreglar las fichadas nocturnas.
                        For I As Integer = 0 To Resultado.Fichadas.Count - 1
                            ' Fichadas nocturnas del dia anterior
                            If Resultado.Fecha > Resultado.Fichadas(I).Fecha AndAlso Resultado.Fichadas(I).Hora >= 0 Then
                                ' A punch dated the day before moves onto this day's scale, so
                                ' 23:00 (1380) becomes -60 and stays ahead of this day's punches;
                                ' the Hora >= 0 guard keeps a value already shifted from moving
                                ' twice.
                                Resultado.Fichadas(I).Hora -= 1440
                            End If
                            ' Fichadas nocturnas del dia siguiente
                            If Resultado.Fecha < Resultado.Fichadas(I).Fecha AndAlso Resultado.Fichadas(I).Hora <= 1440 Then
                                Resultado.Fichadas(I).Hora += 1440
                            End If
                        Next

                        '' Si el tipo de calculo es por pares se suman los intervalos,
                        '' si no se toma desde la primer fichada hasta la ultima
                        Dim bn As Integer = 0
                        ' With punches 480, 720, 780 and 1020, pairs give 240 + 240 = 480 and the
                        ' span gives 540.
                        If Resultado.Calculo = "P" Then
                            For I As Integer = 0 To Resultado.Fichadas.Count - 2 Step 2
                                bn += Resultado.Fichadas(I + 1).Hora - Resultado.Fichadas(I).Hora
                            Next
                        Else
                            bn = Resultado.Fichadas(Resultado.Fichadas.Count - 1).Hora - Resultado.Fichadas(0).Hora
                        End If

                        ' hNormales is capped at Cantidad1, while the shortfall below uses the
                        ' uncapped bn.
                        If bn > Resultado.Cantidad1 Then
                            Resultado.hNormales = Resultado.Cantidad1
                        Else
                            Resultado.hNormales = bn
                        End If

                        ' The shortfall counts as early exit only for past dates; Cantidad1 = 480
                        ' and bn = 450 record 30 minutes.
                        If Resultado.Cantidad1 > Resultado.hNormales AndAlso DiaActual > Resultado.Fecha Then
                            Resultado.hAnticipado = Resultado.Cantidad1 - bn
                            Resultado.hAnormalidad2 = Resultado.Cantidad1 - bn
                            Resultado.AnorS1 = "S"
                            Resultado.vAnticipado = 1
                        End If

                        ' Restaurar las fichadas nocturnas.
                        For I As Integer = 0 To Resultado.Fichadas.Count - 1
                            ' Fichadas nocturnas
                            If Resultado.Fecha > Resultado.Fichadas(I).Fecha Then
                                ' This undoes the shift made before the totals, so the punches
                                ' leave this step with their original times.
                                Resultado.Fichadas(I).Hora += 1440
                            End If
                            If Resultado.Fecha < Resultado.Fichadas(I).Fecha Then
                                Resultado.Fichadas(I).Hora -= 1440
                            End If
                        Next
                    End If
                End If
                ' Fin Ciclo Anticipado y Tarde

                If Resultado.Fichadas.Count > 0 And Resultado.Fichadas.Count > 0 And bDiaFeriado = True And Resultado.Fichadas.Count < 2 Then
                    Resultado.AnorS1 = "R"
                End If

                If bDiaFeriado = True And (Resultado.TipoHorario = "1" Or Resultado.TipoHorario = "4") Then

                    ' Comparar con la tolerancia 
                    If Resultado.Fichadas.Count >= 3 And fCategoria.ControlTarde = "S" AndAlso Resultado.Entrada2 > Resultado.E2 + Resultado.tolE2 Then
                        Resultado.AnorE2 = "T"
                        Resultado.vTarde += 1
                        Resultado.hAnormalidad3 = Resultado.Entrada2 - Resultado.E2
                        Resultado.hTarde += Resultado.hAnormalidad3
                    End If


                    ' Two punches on a split schedule leave the second half without punches,
                    ' marked "R".
                    If Resultado.Fichadas.Count > 0 And Resultado.Fichadas.Count < 3 And Resultado.E2 > -9999 Then
                        Resultado.AnorE2 = "R"
                    End If

                    If Resultado.Fichadas.Count >= 4 And fCategoria.ControlAnticipado = "S" AndAlso Resultado.Salida2 < Resultado.S2 - Resultado.tolS2 Then
                        Resultado.AnorS2 = "S"
                        Resultado.vAnticipado += 1
                        Resultado.hAnormalidad4 = Resultado.S2 - Resultado.Salida2
                        Resultado.hAnticipado += Resultado.hAnormalidad4
                    End If


                    If Resultado.Fichadas.Count > 0 And Resultado.Fichadas.Count < 4 And Resultado.E2 > -9999 Then
                        Resultado.AnorS2 = "R"
                        If Resultado.AnorE2 = "R" Then
                            ' With the whole second half missing, its full length is recorded, for
                            ' example 1080 - 840 = 240.
                            Resultado.hAnormalidad3 = Resultado.S2 - Resultado.E2
                        End If
                    End If
                ElseIf (Resultado.TipoHorario = "2" Or Resultado.TipoHorario = "5") AndAlso Resultado.Fichadas.Count > 2 Then

                    ' Pausa con tres fichadas o mas
                    Resultado.hPausa = 0
                    ' Pauses are the gaps from each exit at an odd index to the next entry;
                    ' punches 480, 720, 780 and 1020 give one pause of 60. The total is kept even
                    ' when bDiaFeriado is False; only the marks below depend on it.
                    For I As Integer = 1 To Resultado.Fichadas.Count - 2 Step 2
                        Dim gSabadoIngles As cSabadoIngles
                        Dim E As Integer
                        Dim s2 As Integer
                        s2 = Resultado.Fichadas(I + 1).Hora
                        E = Resultado.Fichadas(I).Hora
                        Resultado.hPausa += s2 - E
                        ' *** SABADO INGLES PARA HORARIO PLENO ***
                        If Resultado.SabadoIngles = "S" Then
                            ' With SabadoIngles set, the minutes fCalcularSabadoIngles returns are
                            ' moved from hPausa to hPausaSabadoIngles, so they never count toward
                            ' the excess.
                            gSabadoIngles = fCalcularSabadoIngles(E, s2, General.oAsistenciaCFG, Resultado.Fecha)
                            If gSabadoIngles.iTotal > 0 Then
                                Resultado.hPausaSabadoIngles += gSabadoIngles.iTotal
                                Resultado.hPausa -= gSabadoIngles.iTotal
                            End If
                        End If
                    Next
                    ' Si tiene que evaluar anormalidades
                    If bDiaFeriado Then
                        ' Evaluamos la primer salida contra el inicio de la pausa
                        If Resultado.Fichadas.Item(1).Hora < Resultado.PauE And fCategoria.ControlPausaHorario = "S" Then
                            Resultado.AnorE2 = "H"
                            Resultado.vPausaFueraHora = 1
                        End If

                        ' Evaluamos la ultima entrada contra el fin de la pausa
                        If Resultado.Fichadas.Item(Resultado.Fichadas.Count - 2).Hora > Resultado.PauS And fCategoria.ControlPausaHorario = "S" Then
                            Resultado.AnorE2 = "H"
                            Resultado.vPausaFueraHora = 1
                        End If
                        '' En nuestro Proceso tenemos dos cuestiones. Una es la pausa en si
                        '' y la otra es cuando la pausa excede ======
                        '' como esto se ve envuelto en el calculo de anormalidad y presentacaion de 
                        '' alarmas lo vamos a separar, en hpausa va el total calculado de pausa sin hacer caso a los minutos que excedan 
                        '' en la hpausaExceso va aquellos minutos que recortamos a la pausa para llegar a la tolerancia 
                        '' establecida en el Horario

                        Resultado.hPausaExceso = 0
                        ' hPausa keeps the whole pause; only the part over PauT goes to
                        ' hPausaExceso and hAnormalidad4, so 75 minutes against PauT = 60 record
                        ' 15.
                        If Resultado.hPausa > Resultado.PauT And Resultado.PauT <> -9999 And fCategoria.ControlPausa = "S" Then
                            Resultado.AnorS2 = "E"
                            Resultado.vPausaExceso = 1
                            Resultado.hPausaExceso = Resultado.hPausa - Resultado.PauT
                            Resultado.hAnormalidad4 += Resultado.hPausa - Resultado.PauT
                        End If

                    End If
                End If

            End If
        End If



NoCalculaAnormalidades:
        Return Resultado

    End Function

    ''' <summary>
    ''' Slots without an anomaly are reset to -1. Rows come highest id first, and each row fills
    ''' only the first slot that has an anomaly and no justification yet, so successive rows go to
    ''' successive marked slots; a slot already justified keeps its value.
    ''' </summary>
    Function fAplicarNovedadesJustificacion(ByVal fResultado As cResultado, ByVal cnx As OleDb.OleDbConnection) As cResultado
        Dim Resultado As New cResultado
        Dim comando As New OleDb.OleDbCommand

        Resultado = fResultado
        comando.Connection = cnx

        ' Buscamos novedades de justificacion vigentes y relacionadas
        comando.CommandText = "select * from novedades where nov_tipo = 'J' and " & _
                              "(idnovedad in (select idnovedad from rel_novedad_persona where idpersona = " & Resultado.idPersona & ")" & _
                              " or  nov_afecta = 'E')" & _
                              "and nov_desdestr <= ? and nov_hastastr >= ? order by idnovedad desc"
        ' OleDb binds parameters by position, not by name, so these must stay in the order of the
        ' ? marks; both get Fecha, selecting notices whose range covers the day.
        comando.Parameters.AddWithValue("@desde", Resultado.Fecha)
        comando.Parameters.AddWithValue("@hasta", Resultado.Fecha)


        ' Si no hay anormalidad, aseguramos no haya justificacion
        If Resultado.AnorE1 = "" Then
            Resultado.justificacion1 = -1
        End If
        If Resultado.AnorS1 = "" Then
            Resultado.justificacion2 = -1
        End If
        If Resultado.AnorE2 = "" Then
            Resultado.justificacion3 = -1
        End If
        If Resultado.AnorS2 = "" Then
            Resultado.justificacion4 = -1
        End If

        Dim lector As OleDb.OleDbDataReader = Nothing
        Try
            If cnx.State = ConnectionState.Closed Then
                cnx.Open()
            End If
            lector = comando.ExecuteReader
            Do While lector.Read()
                If Resultado.AnorE1 <> "" And Resultado.justificacion1 < 0 Then
                    Resultado.justificacion1 = lector("nov_justificacion")
                ElseIf Resultado.AnorS1 <> "" And Resultado.justificacion2 < 0 Then
                    Resultado.justificacion2 = lector("nov_justificacion")
                ElseIf Resultado.AnorE2 <> "" And Resultado.justificacion3 < 0 Then
                    Resultado.justificacion3 = lector("nov_justificacion")
                ElseIf Resultado.AnorS2 <> "" And Resultado.justificacion4 < 0 Then
                    Resultado.justificacion4 = lector("nov_justificacion")
                End If
            Loop
            lector.Close()

        Catch ex As Exception
            If lector IsNot Nothing AndAlso Not lector.IsClosed Then
                lector.Close()
            End If
            MessageBox.Show(ex.Message, "Error en la rutina fAplicarNovedadJustificacion", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' Assigns Entrada1 to Salida2 from the sorted punches by position; a field without a punch
    ''' stays -9999, and types other than 1, 2, 4 and 5 get only Entrada1.
    ''' </summary>
    Function fAsignarEntradasSalidas(ByVal fResultado As cResultado, ByVal fPersona As persona) As cResultado
        Dim Resultado As cResultado

        '' Arreglar las fichadas nocturnas
        For I As Integer = 0 To fResultado.Fichadas.Count - 1
            'Fichadas nocturnas del dia anterior restamos 24 hs.
            If fResultado.Fecha > fResultado.Fichadas(I).Fecha AndAlso fResultado.Fichadas(I).Hora >= 0 Then
                ' Shifting before assignment keeps the entry and exit fields on one scale across
                ' midnight: an exit at 02:00 the next day is stored as 1560 (1440 + 120), so it
                ' stays after an entry at 22:00 (1320).
                fResultado.Fichadas(I).Hora -= 1440
            End If

            'Fichadas nocturnas del dia siguente sumamos 24 hs.
            If fResultado.Fecha < fResultado.Fichadas(I).Fecha AndAlso fResultado.Fichadas(I).Hora <= 1440 Then
                fResultado.Fichadas(I).Hora += 1440
            End If
        Next


        Resultado = fResultado
        Resultado.Entrada1 = -9999
        Resultado.Salida1 = -9999
        Resultado.Entrada2 = -9999
        Resultado.Salida2 = -9999

        ' Coloco la primer fichada en el campo de primer entrada
        If Resultado.Fichadas.Count > 0 Then
            Resultado.Entrada1 = Resultado.Fichadas(0).Hora
        End If
        ' Segun el tipo de horario:
        '   Tipos 1 y 4 => hasta 4 fichadas en orden
        '   Tipos 2 y 5 => la ultima fichada es la salida
        If Resultado.TipoHorario = "1" Or Resultado.TipoHorario = "4" Then
            If Resultado.Fichadas.Count > 1 Then
                Resultado.Salida1 = Resultado.Fichadas(1).Hora
            End If
            If Resultado.Fichadas.Count > 2 Then
                Resultado.Entrada2 = Resultado.Fichadas(2).Hora
            End If
            If Resultado.Fichadas.Count > 3 Then
                Resultado.Salida2 = Resultado.Fichadas(3).Hora
            End If

            ' Revisar primera entrada con la ultima salida
            ' usada como parámetro
            If Resultado.Fichadas.Count > 3 And Resultado.PrimeraUltima = "S" Then
                ' With PrimeraUltima = "S" and four or more punches, the last punch replaces the
                ' fourth as Salida2.
                Resultado.Salida2 = Resultado.Fichadas(Resultado.Fichadas.Count - 1).Hora
            End If

        ElseIf Resultado.TipoHorario = "2" Or Resultado.TipoHorario = "5" Then
            If Resultado.Fichadas.Count > 1 Then
                ' An odd count leaves Salida1 at -9999, matching the parity rule of the incomplete
                ' check.
                If Resultado.Fichadas.Count Mod 2 = 0 Then
                    Resultado.Salida1 = Resultado.Fichadas(Resultado.Fichadas.Count - 1).Hora
                End If
            End If
        End If

        '' Restaurar las fichadas nocturnas
        For I As Integer = 0 To fResultado.Fichadas.Count - 1
            'Fichadas nocturnas del dia anterior sumamos 24 hs.
            If fResultado.Fecha > fResultado.Fichadas(I).Fecha Then
                ' The restore runs after the fields are copied, so Entrada1 to Salida2 keep the
                ' shifted values while Fichadas goes back to its original times.
                fResultado.Fichadas(I).Hora += 1440
            End If

            'Fichadas nocturnas del dia siguente restamos 24 hs.
            If fResultado.Fecha < fResultado.Fichadas(I).Fecha Then
                fResultado.Fichadas(I).Hora -= 1440
            End If
        Next

        Return Resultado
    End Function


    ''' <summary>
    ''' Decides whether the day, or the next day for shifts crossing midnight, is a holiday, first
    ''' from the feriados table and then from the person's "F" notices. IDFeriado below zero means
    ''' none found; with several matching rows the last one read wins.
    ''' </summary>
    Function fBuscarFeriado(ByVal fResultado As cResultado, ByVal idPersona As Long, ByVal CNX As OleDb.OleDbConnection) As cResultado
        Dim Resultado As New cResultado
        Dim comando As New OleDb.OleDbCommand
        Dim Lector As OleDb.OleDbDataReader
        Dim fNovedad As New cNovedad
        Dim sFecha As String
        Dim dFecha As Date

        Dim Feriado_Manana As New cFeriado
        Dim Feriado_Noche As New cFeriado

        Feriado_Manana.Inicializar()
        Feriado_Noche.Inicializar()
        Resultado = fResultado
        ' Fecha is held as yyyyMMdd; the lookups use dd/MM/yyyy text.
        sFecha = Mid(Resultado.Fecha, 7, 2) & "/" & Mid(Resultado.Fecha, 5, 2) & "/" & Mid(Resultado.Fecha, 1, 4)
        dFecha = CDate(sFecha)

        Try
            ' Busco feriado en el dia actual
            comando.CommandText = "select * from feriados where fer_fecha = ?"
            comando.Parameters.Clear()
            comando.Parameters.AddWithValue("@fecha", sFecha)
            comando.Connection = CNX
            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If
            Lector = comando.ExecuteReader

            ' Proceso considerando el cruce de dia
            Do While Lector.Read
                Feriado_Manana.IDFeriado = Lector("idferiado")
                Feriado_Manana.PagaHsFeriado = Lector("fer_pagaferiado")
                Feriado_Manana.PagaHsNormales = Lector("fer_paganormales")
                Feriado_Manana.CruzaDia = Lector("fer_cruce_dia")
            Loop
            Lector.Close()

            ' Busco feriado al dia siguente
            dFecha = dFecha.AddDays(1)
            sFecha = Format(dFecha, "dd/MM/yyyy")
            ' The next day counts only for holidays that do not themselves cross the day.
            comando.CommandText = "select * from feriados where fer_fecha = ? and fer_cruce_dia = 'N'"
            comando.Parameters.Clear()
            comando.Parameters.AddWithValue("@fecha", sFecha)
            comando.Connection = CNX
            If CNX.State = ConnectionState.Closed Then
                CNX.Open()
            End If
            Lector = comando.ExecuteReader

            ' Si lo encontro no se le da bolilla, porque se busca desde la fecha actual
            Do While Lector.Read
                Feriado_Noche.IDFeriado = Lector("idferiado")
                Feriado_Noche.PagaHsFeriado = Lector("fer_pagaferiado")
                Feriado_Noche.PagaHsNormales = Lector("fer_paganormales")
                Feriado_Noche.CruzaDia = Lector("fer_cruce_dia")
            Loop
            Lector.Close()

            Do
                ' Today only: the schedule belongs to the holiday. Next day only: a shift starting
                ' today runs into it. Both: a night shift inside the holiday.
                If Feriado_Manana.IDFeriado >= 0 And Feriado_Noche.IDFeriado < 0 Then
                    ' Es un horario que pertenece a dia feriado
                    Resultado.idFeriado = Feriado_Manana.IDFeriado
                    Resultado.FeriadoExtras = Feriado_Manana.PagaHsFeriado
                    Resultado.FeriadoNormales = Feriado_Manana.PagaHsNormales
                    Resultado.FeriadoCruzaDia = Feriado_Manana.CruzaDia
                    Resultado.FeriadoManana = "N"
                    Exit Do
                ElseIf Feriado_Manana.IDFeriado < 0 And Feriado_Noche.IDFeriado >= 0 Then
                    ' Es un horario que empezó ayer y termina 
                    ' porque se le toma en el feriado
                    Resultado.idFeriado = Feriado_Noche.IDFeriado
                    Resultado.FeriadoExtras = Feriado_Noche.PagaHsFeriado
                    Resultado.FeriadoNormales = Feriado_Noche.PagaHsNormales
                    Resultado.FeriadoCruzaDia = "N"
                    Resultado.FeriadoManana = "S"
                    Exit Do
                ElseIf Feriado_Manana.IDFeriado >= 0 And Feriado_Noche.IDFeriado >= 0 Then
                    ' Es un horario nocturno que pertenece al feriado
                    ' de la manana
                    Resultado.idFeriado = Feriado_Manana.IDFeriado
                    Resultado.FeriadoExtras = Feriado_Manana.PagaHsFeriado
                    Resultado.FeriadoNormales = Feriado_Manana.PagaHsNormales
                    Resultado.FeriadoCruzaDia = "S"
                    Resultado.FeriadoManana = "S"
                    Exit Do
                ElseIf Feriado_Manana.IDFeriado < 0 And Feriado_Noche.IDFeriado < 0 Then
                    ' No se trata de un feriado
                    ' Busco si hay novedad feriado 
                    sFecha = Mid(Resultado.Fecha, 7, 2) & "/" & Mid(Resultado.Fecha, 5, 2) & "/" & Mid(Resultado.Fecha, 1, 4)
                    fNovedad = fBuscarNovedadVigente(Resultado.idPersona, "F", sFecha, CNX)
                    If fNovedad.IDNovedad > 0 Then
                        ' Hay novedad de feriado
                        Feriado_Manana.IDFeriado = 0
                        Feriado_Manana.PagaHsFeriado = fNovedad.FeriadoPagaExtras
                        Feriado_Manana.PagaHsNormales = fNovedad.FeriadoPagaNormales
                        Feriado_Manana.CruzaDia = fNovedad.FeraidoCruzaDia
                    End If
                    ' Busco si hay novedad de feriado en el dia siguente
                    dFecha = CDate(sFecha)
                    dFecha = dFecha.AddDays(1)
                    sFecha = Format(dFecha, "dd/MM/yyyy")
                    fNovedad = fBuscarNovedadVigente(Resultado.idPersona, "F", sFecha, CNX)
                    ' As with the table, a next-day notice counts only when it does not cross the
                    ' day.
                    If fNovedad.IDNovedad > 0 And fNovedad.FeraidoCruzaDia = "N" Then
                        Feriado_Noche.IDFeriado = 0
                        Feriado_Noche.PagaHsFeriado = fNovedad.FeriadoPagaExtras
                        Feriado_Noche.PagaHsNormales = fNovedad.FeriadoPagaNormales
                        Feriado_Noche.CruzaDia = fNovedad.FeraidoCruzaDia
                    End If
                End If
            Loop While Feriado_Manana.IDFeriado = 0 Or Feriado_Noche.IDFeriado = 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "funcion: fBuscarFeriado del moduloProcesamiento", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Resultado
    End Function



End Module
End Namespace
