' Computes one day's attendance totals, in minutes, for a single result record: possible, real,
' normal, night, holiday, Saturday and overtime figures, the split across concept quantities for
' schedule types 3 and 6, and the final discount. Schedule bounds E1/S1/E2/S2, the overtime window
' ExE/ExS and the punch pairs Entrada/Salida are minutes from midnight, with -9999 meaning unset.
' The function first zeroes the totals and derives the possible minutes. It then moves punches
' from neighbouring dates by 1440 and clips each worked interval against the schedule and overtime
' windows, moving holiday and Saturday minutes out of each interval through fCalcularFeriado and
' fCalcularSabadoIngles. Finally it runs fCalcularConceptosJustificaciones, restores the punch
' offsets, applies fAplicarUlTol with the values pBuscarUL_TOL looks up, caps and floors overtime,
' computes the discount and clamps negative totals to zero.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports AlteVel.Funciones

Namespace AlteVel
Partial Module modProsesamiento
    ''' <summary>
    ''' Returns gResultado once all totals are filled in; CNX is used only by
    ''' fCalcularConceptosJustificaciones. When the punch count is odd, everything after the
    ''' possible-minutes step is skipped, including the justification pass. The record then comes
    ''' back with hPosibles set and the other zeroed totals still at zero.
    ''' </summary>
    Public Function fCalcularConceptos(ByVal fResultado As cResultado, ByVal CNX As OleDbConnection) As cResultado
        ' aEntradaL1/aSalidaT1 are the start and end of the interval each section measures. All
        ' sections share them and none resets them, except where a section sets aEntradaL1 to
        ' -9999 to mean that no interval was found.
        Dim aEntradaL1 As Integer
        Dim aSalidaT1 As Integer
        ' aEntradaL2/aSalidaT2 clip the second punch pair. As locals they start at 0, and only the
        ' second-block step of split schedules assigns them.
        Dim aEntradaL2 As Integer
        Dim aSalidaT2 As Integer
        ' i and j receive the two values pBuscarUL_TOL looks up for a concept and are passed on to
        ' fAplicarUlTol. Each application uses whatever lookup ran last, so a lookup must come
        ' before the values it governs. The comparisons of i and j near the end depend on that
        ' too.
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' acu sums the Saturday minutes removed from normal-schedule intervals, but not those
        ' removed from overtime intervals, so that the discount at the end does not count them as
        ' missing time.
        Dim acu As Integer
        ' acuPila counts the minutes charged against Cantidad1..3 for schedule types 3 and 6. It
        ' is filled either pair by pair or as one span, and is then split across the three
        ' concepts in order.
        Dim acuPila As Integer
        ' hComienzoSabadoIngles is the point from which minutes may count as Saturday time in the
        ' quantity path. Only Saturdays set it; on other days it stays 0.
        Dim hComienzoSabadoIngles As Integer
        ' m is the end of the allowed span for types 3 and 6, meaning the first punch plus the
        ' three quantities. Saturday minutes are not taken beyond it.
        Dim m As Integer
        Dim addMinutos As Integer
        ' vDescuento holds a sum of deviation minutes as Object; CInt converts it when it is
        ' stored in hDescuento.
        Dim vDescuento As Object

        Dim gResultado As New cResultado
        ' Supera is True only when the day's holiday minutes are to be separated out. Every
        ' interval step checks it before calling fCalcularFeriado.
        Dim Supera As Boolean
        Dim f As Date
        ' SabadoIngles receives each fCalcularSabadoIngles result. Its iTotal and iTotalNocturno
        ' are the Saturday minutes, and their night part, for the interval just passed in.
        Dim SabadoIngles As New cSabadoIngles
        ' Feriado carries the holiday window hComienzo..hFin set below into every fCalcularFeriado
        ' call and is replaced by its result, so hFeriado and hFeriadoNocturnas hold the holiday
        ' minutes reported for the last interval. The Saturday steps subtract those figures, so
        ' the same minutes are not moved twice.
        Dim Feriado As New cFeriado
        ' All further reads and writes go through gResultado, which starts as the passed record.
        ' The totals below are zeroed because many steps add with +=, and leftovers from an
        ' earlier run would otherwise be summed in. dAusente, dTrabajados and hAnormalidad1 are
        ' not reset here.
        gResultado = fResultado
        gResultado.hAusente = 0
        gResultado.hNormales = 0
        gResultado.hExtrasAntes = 0
        gResultado.hExtrasPosteriores = 0
        gResultado.hExtrasIntermedias = 0
        gResultado.hExtrasId3 = 0
        gResultado.hExtrasId4 = 0
        gResultado.hExtrasId5 = 0
        gResultado.hFeriado = 0
        gResultado.hFeriadoNocturnas = 0
        gResultado.hPosibles = 0
        gResultado.hReales = 0
        gResultado.hNocturnasNormales = 0
        gResultado.hNocturnas = 0
        gResultado.hNocturnasExtrasAntes = 0
        gResultado.hNocturnasExtrasIntermedias = 0
        gResultado.hNocturnasExtrasPosteriores = 0
        gResultado.hNocturnasExtrasId3 = 0
        gResultado.hNocturnasExtrasId4 = 0
        gResultado.hNocturnasExtrasId5 = 0
        gResultado.hSabadoIngles = 0
        gResultado.hSabadoInglesNocturnas = 0
        gResultado.hConcepto1 = 0
        gResultado.hConcepto2 = 0
        gResultado.hConcepto3 = 0
        gResultado.hNocturnasCpto1 = 0
        gResultado.hNocturnasCpto2 = 0
        gResultado.hNocturnasCpto3 = 0
        gResultado.hDescuento = 0

        acu = 0

        ' Possible minutes depend on the schedule type. For types 1 and 4 (two blocks), E1=480,
        ' S1=720, E2=780 and S2=1020 give 240 + 240 = 480. If E2 is unset but E1 and S1 are set,
        ' only the first block counts; if E1 is unset, hPosibles stays 0.
        If gResultado.TipoHorario = "1" Or gResultado.TipoHorario = "4" Then

            If gResultado.E1 <> -9999 And gResultado.E2 <> -9999 Then
                gResultado.hPosibles = gResultado.S2 - gResultado.E2 + (gResultado.S1 - gResultado.E1)
            ElseIf gResultado.E1 <> -9999 And gResultado.S1 <> -9999 Then
                gResultado.hPosibles = gResultado.S1 - gResultado.E1
            End If

        ElseIf gResultado.TipoHorario = "2" Or gResultado.TipoHorario = "5" Then
            ' Types 2 and 5 use one block. With PausaDescontar "N" or "R" the pause is not removed
            ' from the possible minutes. With any other value PauT is removed, so 480..1020 with
            ' PauT 60 gives 480.
            If gResultado.E1 <> -9999 And gResultado.S1 <> -9999 Then
                If gResultado.PausaDescontar = "N" Or gResultado.PausaDescontar = "R" Then
                    gResultado.hPosibles = gResultado.S1 - gResultado.E1
                Else
                    ' An unset PauT is rewritten to 0 on the record itself, so later checks of the
                    ' form PauT <> -9999 see 0 instead of the sentinel.
                    If gResultado.PauT = -9999 Then gResultado.PauT = 0
                    gResultado.hPosibles = gResultado.S1 - gResultado.E1 - gResultado.PauT

                End If
            End If

        ElseIf gResultado.TipoHorario = "3" Or gResultado.TipoHorario = "6" Then
            ' Types 3 and 6 have possible minutes only when Concepto1 is 1, and the value is then
            ' Cantidad1.
            If gResultado.Concepto1 = 1 Then
                gResultado.hPosibles = CInt(gResultado.Cantidad1)
            End If
        End If

        ' Punches are used as entry/exit pairs, so only an even count, including zero, is
        ' processed. An odd count leaves hPosibles as the only computed total.
        If fEsImpar(gResultado.Fichadas.Count) = False Then
            ' A day flagged "A" in AnorE1 is recorded as a full absence: the possible minutes
            ' become both the absent minutes and hAnormalidad1, and no worked time is calculated.
            If gResultado.AnorE1 = "A" Then
                gResultado.hAusente = gResultado.hPosibles
                gResultado.dAusente = 1
                gResultado.hAnormalidad1 = gResultado.hPosibles
            Else

                ' The day is marked as worked as soon as there is at least one punch.
                If gResultado.Fichadas.Count > 0 Then gResultado.dTrabajados = 1
                ' Punches stored under a neighbouring date are moved onto this day's minute scale,
                ' so that intervals crossing midnight subtract correctly. A 23:00 punch dated the
                ' day before (1380) becomes -60, and a 02:00 punch dated the day after (120)
                ' becomes 1560. The sign and size checks stop a value that is already shifted from
                ' being moved again. Dates are compared as text, which orders correctly for the
                ' yyyymmdd form read below.
                For k = 0 To gResultado.Fichadas.Count - 1
                    If gResultado.Fecha > gResultado.Fichadas(k).Fecha And gResultado.Fichadas(k).Hora >= 0 Then
                        gResultado.Fichadas(k).Hora -= 1440
                    End If
                    If gResultado.Fecha < gResultado.Fichadas(k).Fecha And gResultado.Fichadas(k).Hora <= 1440 Then
                        gResultado.Fichadas(k).Hora += 1440
                    End If
                Next
                If gResultado.Fichadas.Count > 0 Then
                    ' Real minutes are the sum of each pair's length, so punches 480, 720, 780 and
                    ' 1020 give 240 + 240 = 480. Gaps between pairs are not counted.
                    For k = 0 To gResultado.Fichadas.Count - 2 Step 2
                        gResultado.hReales += (gResultado.Fichadas(k + 1).Hora - gResultado.Fichadas(k).Hora)
                    Next
                End If
                Supera = False
                ' Holiday separation applies only when idFeriado is 0 or more, FeriadoExtras is
                ' "S" and there are punches. With both flags "N" the window is the whole day,
                ' 0..1440. With FeriadoCruzaDia "S" it runs from fMenorEntrada to fMayorSalida.
                ' With FeriadoManana "S" and FeriadoCruzaDia "N" it starts at 1440, so only the
                ' part after midnight counts.
                If gResultado.idFeriado >= 0 And gResultado.FeriadoExtras = "S" And gResultado.Fichadas.Count > 0 Then
                    Supera = True
                    If gResultado.FeriadoManana = "N" And gResultado.FeriadoCruzaDia = "N" Then
                        Feriado.hComienzo = 0
                        Feriado.hFin = 1440
                    ElseIf gResultado.FeriadoManana = "N" And gResultado.FeriadoCruzaDia = "S" Or gResultado.FeriadoManana = "S" And gResultado.FeriadoCruzaDia = "S" Then
                        Feriado.hComienzo = fMenorEntrada(gResultado)
                        Feriado.hFin = fMayorSalida(gResultado)
                    ElseIf gResultado.FeriadoManana = "S" And gResultado.FeriadoCruzaDia = "N" Then
                        Feriado.hComienzo = 1440
                        Feriado.hFin = fMayorSalida(gResultado)
                    End If

                End If

                ' For single-block schedules (types 2 and 5), normal minutes are the overlap of
                ' the first punch pair with E1..S1.
                If (gResultado.TipoHorario = "2" Or gResultado.TipoHorario = "5") And gResultado.E1 <> -9999 Then 'Por entrada y salida

                    'Primero calculo horas normales
                    ' Rev.466
                    If gResultado.Entrada1 <> -9999 And gResultado.Salida1 <> -9999 Then
                        ' The overlap takes the later start and the earlier end, so punches
                        ' 470..1030 against 480..1020 give 480..1020 = 540 minutes. If the pair
                        ' lies outside the block, the end comes before the start and hNormales
                        ' stays 0.
                        If gResultado.Entrada1 > gResultado.E1 Then
                            aEntradaL1 = gResultado.Entrada1
                        Else
                            aEntradaL1 = gResultado.E1
                        End If
                        If gResultado.Salida1 > gResultado.S1 Then
                            aSalidaT1 = gResultado.S1
                        Else
                            aSalidaT1 = gResultado.Salida1
                        End If

                        If aSalidaT1 >= aEntradaL1 Then gResultado.hNormales = aSalidaT1 - aEntradaL1
                        ' The pause is removed only from a positive result. PauT is removed when
                        ' PausaDescontar is "T" and PauT is set, hPausa when it is "R", and
                        ' nothing for "N". The night part gets the same deduction and is then
                        ' floored at 0.
                        If gResultado.hNormales > 0 And gResultado.PausaDescontar = "T" And gResultado.PauT <> -9999 Then
                            gResultado.hNormales = gResultado.hNormales - gResultado.PauT
                        End If
                        If gResultado.hNormales > 0 And gResultado.PausaDescontar = "R" Then
                            gResultado.hNormales = gResultado.hNormales - gResultado.hPausa
                        End If

                        ' The night minutes are taken from the clipped interval before any pause
                        ' is deducted, using the settings in oAsistenciaCFG.
                        gResultado.hNocturnasNormales = fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)
                        If gResultado.hNocturnasNormales > 0 And gResultado.PausaDescontar = "T" And gResultado.PauT <> -9999 Then
                            gResultado.hNocturnasNormales = gResultado.hNocturnasNormales - gResultado.PauT
                        End If
                        If gResultado.hNocturnasNormales > 0 And gResultado.PausaDescontar = "R" Then
                            gResultado.hNocturnasNormales = gResultado.hNocturnasNormales - gResultado.hPausa
                        End If

                        If gResultado.hNocturnasNormales < 0 Then gResultado.hNocturnasNormales = 0


                        ' Holiday minutes inside the interval move from the normal totals to the
                        ' holiday totals, both overall and night.
                        If Supera = True Then
                            Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                            If Feriado.hFeriado > 0 Then
                                gResultado.hNormales -= Feriado.hFeriado
                                gResultado.hNocturnasNormales -= Feriado.hFeriadoNocturnas
                                gResultado.hFeriado += Feriado.hFeriado
                                gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                            End If
                        End If

                        ' Saturday minutes found in the interval are moved out of the normal
                        ' totals after subtracting the holiday minutes already moved from the same
                        ' interval, so those minutes are not taken a second time. acu still
                        ' receives the full iTotal for the discount.
                        If gResultado.SabadoIngles = "S" Then

                            SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                            If SabadoIngles.iTotal > 0 Then
                                acu += SabadoIngles.iTotal
                                gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                '------------------
                                gResultado.hNormales -= SabadoIngles.iTotal - Feriado.hFeriado
                                gResultado.hNocturnasNormales -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                            End If
                        End If
                    End If

                ElseIf (gResultado.TipoHorario = "1" Or gResultado.TipoHorario = "4") And gResultado.E1 <> -9999 Then
                    ' Split schedules (types 1 and 4) are processed only for pause modes "R", "T"
                    ' and "N". No pause is deducted here; the gap S1..E2 is simply not part of
                    ' either block.
                    If gResultado.PausaDescontar = "R" _
                         Or gResultado.PausaDescontar = "T" _
                         Or gResultado.PausaDescontar = "N" Then

                        'Primero calculo horas normales
                        ' Rev.466
                        If gResultado.Entrada1 <> -9999 And gResultado.Salida1 <> -9999 Then
                            ' First block: the overlap of the first pair with E1..S1, counted only
                            ' when its end is not before its start.
                            If gResultado.Entrada1 > gResultado.E1 Then
                                aEntradaL1 = gResultado.Entrada1
                            Else
                                aEntradaL1 = gResultado.E1
                            End If
                            If gResultado.Salida1 > gResultado.S1 Then
                                aSalidaT1 = gResultado.S1
                            Else
                                aSalidaT1 = gResultado.Salida1
                            End If

                            If aSalidaT1 >= aEntradaL1 Then
                                gResultado.hNormales = aSalidaT1 - aEntradaL1
                                gResultado.hNocturnasNormales = fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)

                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                                    If Feriado.hFeriado > 0 Then
                                        gResultado.hNormales -= Feriado.hFeriado

                                        gResultado.hNocturnasNormales -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado
                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                    End If
                                End If

                                If gResultado.SabadoIngles = "S" Then

                                    SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                    If SabadoIngles.iTotal > 0 Then
                                        acu += SabadoIngles.iTotal
                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                        '------------------
                                        gResultado.hNormales -= SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hNocturnasNormales -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                    End If

                                End If
                            End If

                            ' Rev.466
                            If gResultado.Salida1 > gResultado.E2 And gResultado.Salida1 < gResultado.S2 Then
                                ' When the first pair's exit falls inside the second block, the
                                ' part from E2 to that exit is also normal time. With blocks
                                ' 480..720 and 780..1020 and a pair 470..1000, this adds 780..1000
                                ' = 220 to the first block's 240.
                                aSalidaT1 = gResultado.Salida1
                                aEntradaL1 = gResultado.E2
                                gResultado.hNormales += aSalidaT1 - aEntradaL1

                                gResultado.hNocturnasNormales += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)
                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)
                                    If Feriado.hFeriado > 0 Then
                                        gResultado.hNormales -= Feriado.hFeriado

                                        gResultado.hNocturnasNormales -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado

                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                    End If

                                End If

                                If gResultado.SabadoIngles = "S" Then

                                    SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)

                                    If SabadoIngles.iTotal > 0 Then
                                        acu += SabadoIngles.iTotal
                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                        '------------------
                                        gResultado.hNormales -= SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hNocturnasNormales -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas


                                    End If
                                End If
                            ElseIf gResultado.Salida1 >= gResultado.S2 Then
                                ' An exit at or after S2 credits the whole second block E2..S2.
                                aSalidaT1 = gResultado.S2
                                aEntradaL1 = gResultado.E2
                                gResultado.hNormales += aSalidaT1 - aEntradaL1
                                gResultado.hNocturnasNormales += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)
                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)
                                    If Feriado.hFeriado > 0 Then
                                        gResultado.hNormales -= Feriado.hFeriado
                                        gResultado.hNocturnasNormales -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado
                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                    End If
                                End If
                                If gResultado.SabadoIngles = "S" Then
                                    SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                    If SabadoIngles.iTotal > 0 Then
                                        acu += SabadoIngles.iTotal
                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                        '------------------
                                        gResultado.hNormales -= SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hNocturnasNormales -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas


                                    End If
                                End If
                            End If

                        End If ' fin de rev.466
                        ' Second pair: its start is raised to E2 when it enters early, and its end
                        ' lowered to S2 when it leaves late. For example, 770..1030 becomes
                        ' 780..1020 = 240 minutes, which is added only when the clipped end is not
                        ' before the start.
                        If gResultado.Entrada2 <> -9999 And gResultado.Salida2 <> -9999 Then

                            If gResultado.Entrada2 < gResultado.E2 Then
                                aEntradaL2 = gResultado.E2
                            End If
                            If gResultado.Entrada2 >= gResultado.E2 And gResultado.Entrada2 < gResultado.S2 Then
                                aEntradaL2 = gResultado.Entrada2
                            End If
                            If gResultado.Entrada2 < gResultado.S2 And gResultado.Salida2 > gResultado.S2 Then
                                aSalidaT2 = gResultado.S2
                            End If
                            If gResultado.Salida2 <= gResultado.S2 Then
                                aSalidaT2 = gResultado.Salida2
                            End If
                            If aSalidaT2 >= aEntradaL2 Then
                                gResultado.hNormales += aSalidaT2 - aEntradaL2

                                gResultado.hNocturnasNormales += fCalcularNocturnidad(aEntradaL2, aSalidaT2, oAsistenciaCFG)

                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL2, aSalidaT2, Feriado)

                                    If Feriado.hFeriado > 0 Then
                                        gResultado.hNormales -= Feriado.hFeriado

                                        gResultado.hNocturnasNormales -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado

                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                    End If
                                End If

                                'sabado ingles

                                If gResultado.SabadoIngles = "S" Then
                                    SabadoIngles = fCalcularSabadoIngles(aEntradaL2, aSalidaT2, oAsistenciaCFG, gResultado.Fecha)

                                    If SabadoIngles.iTotal > 0 Then
                                        acu += SabadoIngles.iTotal
                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas


                                        '------------------
                                        gResultado.hNormales -= SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hNocturnasNormales -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas


                                    End If

                                End If
                            End If
                            ' A second pair that starts before S1 and runs past it also adds
                            ' Entrada2..S1 as normal time. With Entrada2=700 and S1=720 this adds
                            ' 20 minutes, with night, holiday and Saturday handled as in the
                            ' blocks above.
                            If gResultado.Entrada2 < gResultado.S1 And gResultado.Salida2 > gResultado.S1 Then
                                aSalidaT2 = gResultado.S1
                                aEntradaL2 = gResultado.Entrada2
                                gResultado.hNormales += aSalidaT2 - aEntradaL2
                                gResultado.hNocturnasNormales += fCalcularNocturnidad(aEntradaL2, aSalidaT2, oAsistenciaCFG)

                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL2, aSalidaT2, Feriado)

                                    If Feriado.hFeriado > 0 Then
                                        gResultado.hNormales -= Feriado.hFeriado

                                        gResultado.hNocturnasNormales -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado

                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                    End If
                                End If
                                'sabado ingles

                                If gResultado.SabadoIngles = "S" Then
                                    SabadoIngles = fCalcularSabadoIngles(aEntradaL2, aSalidaT2, oAsistenciaCFG, gResultado.Fecha)

                                    If SabadoIngles.iTotal > 0 Then
                                        acu += SabadoIngles.iTotal
                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas


                                        '------------------
                                        gResultado.hNormales -= SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hNocturnasNormales -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If


                ' Overtime is computed only when extras are authorized and there is at least one
                ' full pair. Each window (before, intermediate, after) is routed by Ext1, Ext2 or
                ' Ext3. Values 3, 4 and 5 go to hExtrasId3..5, with night parts only when
                ' oAsistenciaCFG.Nocturnas is on. Value 1 folds the minutes back into normal time,
                ' and any other value leaves them only in the window's own total.
                If gResultado.AutorizacionExtras = "S" And gResultado.Fichadas.Count > 1 Then
                    'extras antes
                    If gResultado.TipoHorario <> "3" And gResultado.TipoHorario <> "6" Then
                        ' Early overtime needs an entry before E1, an overtime window whose start
                        ' ExE is before E1, and a concept in Ext1.
                        If gResultado.Entrada1 < gResultado.E1 _
                        And gResultado.ExE <> -9999 _
                        And gResultado.ExE < gResultado.E1 _
                        And gResultado.Ext1 > 0 Then

                            ' The early interval runs from the later of the entry and ExE to the
                            ' earlier of ExS and E1. With ExE=360, an entry at 420 and E1=480 it
                            ' is 420..480 = 60 minutes.
                            If gResultado.Entrada1 < gResultado.ExE Then
                                aEntradaL1 = gResultado.ExE
                            Else
                                aEntradaL1 = gResultado.Entrada1
                            End If
                            If gResultado.ExS < gResultado.E1 Then
                                aSalidaT1 = gResultado.ExS
                            Else
                                aSalidaT1 = gResultado.E1
                            End If

                            gResultado.hExtrasAntes = aSalidaT1 - aEntradaL1
                            gResultado.hNocturnasExtrasAntes += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)

                            If Supera = True Then
                                Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                                If Feriado.hFeriado > 0 Then
                                    gResultado.hExtrasAntes -= Feriado.hFeriado
                                    gResultado.hNocturnasExtrasAntes -= Feriado.hFeriadoNocturnas
                                    gResultado.hFeriado += Feriado.hFeriado
                                    gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                End If
                            End If

                            'sabado ingles

                            If gResultado.SabadoIngles = "S" Then
                                ' Saturday minutes inside overtime are moved out of the overtime
                                ' total, but acu is not touched. Only Saturday minutes taken from
                                ' normal time offset the discount.
                                SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                If SabadoIngles.iTotal > 0 Then
                                    gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                    '------------------
                                    gResultado.hExtrasAntes -= SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hNocturnasExtrasAntes -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                End If

                            End If
                        End If
                    End If
                    ' In per-window mode ("P") the early minutes and their night part pass through
                    ' fAplicarUlTol with the values looked up for Ext1. This step and the routing
                    ' below run even when no early interval was found, including for types 3 and
                    ' 6.
                    If gResultado.Calculo = "P" Then
                        pBuscarUL_TOL(gResultado.Ext1, oConceptos, i, j)
                        gResultado.hExtrasAntes = fAplicarUlTol(gResultado.hExtrasAntes, i, j)
                        gResultado.hNocturnasExtrasAntes = fAplicarUlTol(gResultado.hNocturnasExtrasAntes, i, j)
                    End If
                    If gResultado.Ext1 = 3 Then
                        gResultado.hExtrasId3 += gResultado.hExtrasAntes
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId3 += gResultado.hNocturnasExtrasAntes
                    ElseIf gResultado.Ext1 = 4 Then
                        gResultado.hExtrasId4 += gResultado.hExtrasAntes
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId4 += gResultado.hNocturnasExtrasAntes
                    ElseIf gResultado.Ext1 = 5 Then
                        gResultado.hExtrasId5 += gResultado.hExtrasAntes
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId5 += gResultado.hNocturnasExtrasAntes
                    ElseIf gResultado.Ext1 = 1 Then
                        gResultado.hNormales += gResultado.hExtrasAntes
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasNormales += gResultado.hNocturnasExtrasAntes
                    End If

                    ' Intermediate overtime applies to split schedules with a concept in Ext2 and
                    ' an overtime window that opens before E2. It measures time worked in the gap
                    ' between the blocks, ending at E2.
                    If (gResultado.TipoHorario = "1" Or gResultado.TipoHorario = "4") AndAlso _
                    (gResultado.ExE > -9999 And _
                    gResultado.Ext2 > 0 And _
                    gResultado.ExE < gResultado.E2) Then


                        ' With a single punch pair, the gap part runs from S1 (or from ExE when
                        ' the window opens after S1) up to E2. It is cut at Salida1 when the
                        ' worker left before E2 and not after ExS. For S1=720, E2=780, ExE=700 and
                        ' a pair 470..1000, this gives 720..780 = 60.
                        If gResultado.Entrada2 = -9999 And gResultado.Salida2 = -9999 Then
                            aSalidaT1 = gResultado.E2

                            If gResultado.Entrada1 < gResultado.S1 And gResultado.S1 > gResultado.ExE Then
                                aEntradaL1 = gResultado.S1
                                If gResultado.Salida1 < gResultado.E2 And gResultado.Salida1 <= gResultado.ExS Then
                                    aSalidaT1 = gResultado.Salida1

                                End If
                            ElseIf gResultado.Entrada1 < gResultado.S1 And gResultado.S1 < gResultado.ExE Then
                                aEntradaL1 = gResultado.ExE
                            End If
                        Else
                            ' With two pairs the gap is measured in two parts. The first is the
                            ' stretch covered by the second pair when it enters inside the gap.
                            ' The second is the stretch covered by the first pair when it runs
                            ' past S1. aEntradaL1 = -9999 marks a part that found nothing.
                            If gResultado.ExS < gResultado.E2 Then
                                aSalidaT1 = gResultado.ExS
                            Else
                                aSalidaT1 = gResultado.E2
                            End If


                            aEntradaL1 = -9999


                            'Rev 466
                            ' Primer intervalo
                            ' SI ME FICHO DESPUES DE LA SALIDA DE LA EXTRA
                            ' y ANTES DE LA SALIDA DE LA N DE LAS NORMALES?
                            '----------------------------------------------
                            'Agrege el <
                            If gResultado.Entrada2 < gResultado.E2 And gResultado.Entrada2 > gResultado.S1 Then

                                ' SI... ": cuando me voy a computar como extra? al entrar?
                                If gResultado.Entrada2 > gResultado.ExE Then
                                    aEntradaL1 = gResultado.Entrada2


                                Else
                                    aEntradaL1 = gResultado.ExE

                                End If

                                '  Salió despues del inicio de las normales intermedias
                                '  Entonces, ya sea que se haya ido antes o después de la salida, considero como extra la primera 
                                '  rafaga de las normales intermedias si se fue después del fin de la extra  y antes del inicio de las normales
                                '  porque con eso ya "pago" las normales intermedias
                                If gResultado.Salida2 < gResultado.E2 Then
                                    aSalidaT1 = gResultado.Salida2


                                End If

                                ' Primer intervalo

                            ElseIf gResultado.Entrada2 < gResultado.S1 Then

                                If gResultado.S1 > gResultado.ExE Then
                                    aEntradaL1 = gResultado.S1
                                Else
                                    aEntradaL1 = gResultado.ExE
                                End If
                            End If

                            ' Example for the first part: S1=720, E2=780, ExE=700, ExS=800, with
                            ' pairs 480..730 and 740..1020. The end starts at min(ExS, E2) = 780.
                            ' Entrada2=740 lies inside the gap and after ExE, so the part is
                            ' 740..780 = 40 minutes.
                            If aEntradaL1 <> -9999 And aSalidaT1 >= aEntradaL1 Then

                                gResultado.hExtrasIntermedias += aSalidaT1 - aEntradaL1
                                gResultado.hNocturnasExtrasIntermedias += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)
                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                                    If Feriado.hFeriado > 0 Then
                                        gResultado.hExtrasIntermedias -= Feriado.hFeriado

                                        gResultado.hNocturnasExtrasIntermedias -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado
                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                    End If
                                End If
                                If gResultado.SabadoIngles = "S" Then
                                    SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                    If SabadoIngles.iTotal > 0 Then

                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                        '------------------
                                        gResultado.hExtrasIntermedias -= SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hNocturnasExtrasIntermedias -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                    End If

                                End If
                            End If
                            'Begin Rev.466 - salvo el sabado ingles
                            aSalidaT1 = gResultado.E2
                            ' The second part is measured afresh: its end defaults to E2, not ExS,
                            ' and -9999 again means that nothing was found. In the same example
                            ' the first pair leaves at 730, after S1, with S1 >= ExE, which gives
                            ' 720..730 = 10. The intermediate total becomes 50.
                            aEntradaL1 = -9999

                            ' Segundo intervalo
                            ' Si me ficho durante las normales
                            ' si salio antes del fin de las normales l u se voy cuando queria salir
                            ' si salio despues del fin de las normales, entonces considero que prolongo la salida de esta rafaga hasta la entrada a la extra
                            If gResultado.Salida1 > gResultado.S1 And gResultado.Entrada1 < gResultado.S1 And gResultado.S1 >= gResultado.ExE Then
                                ' La extra es anterior a la salida de dentro de las normales
                                ' entonces puedo prolongar la salida hasta la entrada fuera de las normales
                                aEntradaL1 = gResultado.S1
                                If gResultado.Salida1 < gResultado.E2 Then
                                    aSalidaT1 = gResultado.Salida1
                                Else
                                    aSalidaT1 = gResultado.E2
                                End If
                            ElseIf gResultado.Salida1 > gResultado.S1 And gResultado.Entrada1 < gResultado.S1 And gResultado.S1 < gResultado.ExE Then

                                'la extra es posterior a la salida de dentro de las normales
                                ' entonces puedo prolongar la salida hasta el inicio de la extra
                                aEntradaL1 = gResultado.ExE
                                If gResultado.Salida1 < gResultado.E2 Then
                                    aSalidaT1 = gResultado.Salida1
                                Else
                                    aSalidaT1 = gResultado.E2
                                End If

                            ElseIf gResultado.Entrada1 > gResultado.S1 And gResultado.Entrada1 < gResultado.E2 Then

                                ' la entrada 2 (el fin de esta rafaga debería ser antes que cualquier extra: 
                                ' si se fue antes que la el inicio de la extra
                                '   me la pagan, tomo su fin como fin de mis extras
                                '   sino, como salio despues de la extra tomo la extra (prolongando la rafaga hasta el comienzo de la extra)
                                If gResultado.Entrada1 < gResultado.ExE Then
                                    aEntradaL1 = gResultado.ExE
                                Else
                                    aEntradaL1 = gResultado.Entrada1

                                End If
                                If gResultado.Salida1 < gResultado.E2 Then
                                    aSalidaT1 = gResultado.Salida1
                                End If
                            End If
                            ' Fin de Rev 466
                        End If

                        ' This addition serves both the single-pair case and the second part of
                        ' the two-pair case, with the same night, holiday and Saturday handling as
                        ' every other interval.
                        If aEntradaL1 <> -9999 Then
                            gResultado.hExtrasIntermedias += aSalidaT1 - aEntradaL1
                            gResultado.hNocturnasExtrasIntermedias += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)

                            If Supera = True Then
                                Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                                If Feriado.hFeriado > 0 Then
                                    gResultado.hExtrasIntermedias -= Feriado.hFeriado

                                    gResultado.hNocturnasExtrasIntermedias -= Feriado.hFeriadoNocturnas
                                    gResultado.hFeriado += Feriado.hFeriado

                                    gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                End If
                            End If

                            If gResultado.SabadoIngles = "S" Then
                                SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)

                                If SabadoIngles.iTotal > 0 Then


                                    gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                    '------------------
                                    gResultado.hExtrasIntermedias -= SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hNocturnasExtrasIntermedias -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                End If

                            End If

                        End If

                        ' Intermediate minutes get the same fAplicarUlTol and routing steps as
                        ' early minutes, keyed by Ext2. This happens only inside the
                        ' split-schedule branch.
                        If gResultado.Calculo = "P" Then
                            pBuscarUL_TOL(gResultado.Ext2, oConceptos, i, j)
                            gResultado.hExtrasIntermedias = fAplicarUlTol(gResultado.hExtrasIntermedias, i, j)
                            gResultado.hNocturnasExtrasIntermedias = fAplicarUlTol(gResultado.hNocturnasExtrasIntermedias, i, j)

                        End If
                        If gResultado.Ext2 = 3 Then
                            gResultado.hExtrasId3 += gResultado.hExtrasIntermedias
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId3 += gResultado.hNocturnasExtrasIntermedias
                        ElseIf gResultado.Ext2 = 4 Then
                            gResultado.hExtrasId4 += gResultado.hExtrasIntermedias
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId4 += gResultado.hNocturnasExtrasIntermedias
                        ElseIf gResultado.Ext2 = 5 Then
                            gResultado.hExtrasId5 += gResultado.hExtrasIntermedias
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId5 += gResultado.hNocturnasExtrasIntermedias
                        ElseIf gResultado.Ext2 = 1 Then
                            gResultado.hNormales += gResultado.hExtrasIntermedias
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasNormales += gResultado.hNocturnasExtrasIntermedias
                        End If
                    End If
                    ' For single-block schedules, late overtime runs from the later of S1 and ExE
                    ' to the earlier of the exit and ExS. With S1=1020, ExE=1000, ExS=1140 and an
                    ' exit at 1080 it is 1020..1080 = 60.
                    If gResultado.TipoHorario = "2" Or gResultado.TipoHorario = "5" Then

                        'extras posteriores
                        If gResultado.Salida1 > gResultado.S1 _
                        And gResultado.ExS <> -9999 _
                        And gResultado.Ext3 > 0 _
                        And gResultado.ExS > gResultado.S1 _
                        And gResultado.E1 <> -9999 _
                        And gResultado.S1 <> -9999 Then

                            If gResultado.Salida1 > gResultado.ExS Then
                                aSalidaT1 = gResultado.ExS
                            Else
                                aSalidaT1 = gResultado.Salida1
                            End If

                            If gResultado.S1 > gResultado.ExE Then
                                aEntradaL1 = gResultado.S1
                            Else
                                aEntradaL1 = gResultado.ExE
                            End If
                            gResultado.hExtrasPosteriores = aSalidaT1 - aEntradaL1

                            gResultado.hNocturnasExtrasPosteriores += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)

                            If Supera = True Then
                                Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                                If Feriado.hFeriado > 0 Then
                                    gResultado.hExtrasPosteriores -= Feriado.hFeriado

                                    gResultado.hNocturnasExtrasPosteriores -= Feriado.hFeriadoNocturnas
                                    gResultado.hFeriado += Feriado.hFeriado

                                    gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                End If
                            End If

                            If gResultado.SabadoIngles = "S" Then
                                SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)

                                If SabadoIngles.iTotal > 0 Then
                                    gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                    '------------------
                                    gResultado.hExtrasPosteriores -= SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hNocturnasExtrasPosteriores -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                End If
                            End If
                            ' With pause mode "R", hPausaSabadoIngles is taken off the Saturday
                            ' total here, and only inside this late-overtime branch.
                            If gResultado.PausaDescontar = "R" Then
                                gResultado.hSabadoIngles -= gResultado.hPausaSabadoIngles
                            End If

                        End If

                    ElseIf gResultado.TipoHorario = "1" Or gResultado.TipoHorario = "4" Then

                        'extras posteriores
                        If gResultado.Salida1 > gResultado.S2 _
                    And gResultado.ExS <> -9999 _
                    And gResultado.Ext3 > 0 _
                    And gResultado.E1 <> -9999 _
                    And gResultado.S2 <> -9999 Then

                            ' For split schedules, a first pair that ends after S2 yields
                            ' S2..min(Salida1, ExS). ExE is not consulted, so the interval starts
                            ' at S2.
                            If gResultado.Salida1 > gResultado.ExS Then
                                aSalidaT1 = gResultado.ExS
                            Else
                                aSalidaT1 = gResultado.Salida1
                            End If
                            aEntradaL1 = gResultado.S2


                            gResultado.hExtrasPosteriores = aSalidaT1 - aEntradaL1

                            gResultado.hNocturnasExtrasPosteriores += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)


                            If Supera = True Then
                                Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)
                                If Feriado.hFeriado > 0 Then
                                    gResultado.hExtrasPosteriores -= Feriado.hFeriado

                                    gResultado.hNocturnasExtrasPosteriores -= Feriado.hFeriadoNocturnas
                                    gResultado.hFeriado += Feriado.hFeriado

                                    gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas

                                End If
                            End If

                            If gResultado.SabadoIngles = "S" Then
                                SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                If SabadoIngles.iTotal > 0 Then

                                    gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                    '------------------
                                    gResultado.hExtrasPosteriores -= SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hNocturnasExtrasPosteriores -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                End If

                            End If

                            ' If a second pair also exists, the whole pair Entrada2..Salida2 is
                            ' added to late overtime without clipping to ExS.
                            If gResultado.Salida2 <> -9999 Then
                                aSalidaT1 = gResultado.Salida2
                                aEntradaL1 = gResultado.Entrada2


                                gResultado.hExtrasPosteriores += aSalidaT1 - aEntradaL1

                                gResultado.hNocturnasExtrasPosteriores += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)


                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)
                                    If Feriado.hFeriado > 0 Then
                                        gResultado.hExtrasPosteriores -= Feriado.hFeriado

                                        gResultado.hNocturnasExtrasPosteriores -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado

                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas

                                    End If
                                End If

                                If gResultado.SabadoIngles = "S" Then
                                    SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                    If SabadoIngles.iTotal > 0 Then

                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                        '------------------
                                        gResultado.hExtrasPosteriores -= SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hNocturnasExtrasPosteriores -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                    End If
                                End If
                            End If
                        ElseIf gResultado.Salida2 > gResultado.S2 _
                        And gResultado.ExS <> -9999 _
                        And gResultado.Ext3 > 0 Then

                            ' Otherwise the second pair supplies late overtime from S2 to the
                            ' earlier of Salida2 and ExS. With S2=1020, ExS=1140 and Salida2=1100
                            ' this gives 80.
                            If gResultado.Salida2 > gResultado.ExS Then
                                aSalidaT1 = gResultado.ExS
                            Else
                                aSalidaT1 = gResultado.Salida2
                            End If
                            aEntradaL1 = gResultado.S2


                            gResultado.hExtrasPosteriores = aSalidaT1 - aEntradaL1

                            gResultado.hNocturnasExtrasPosteriores += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)

                            If Supera = True Then
                                Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)
                                If Feriado.hFeriado > 0 Then
                                    gResultado.hExtrasPosteriores -= Feriado.hFeriado

                                    gResultado.hNocturnasExtrasPosteriores -= Feriado.hFeriadoNocturnas
                                    gResultado.hFeriado += Feriado.hFeriado

                                    gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas

                                End If
                            End If

                            If gResultado.SabadoIngles = "S" Then
                                SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                If SabadoIngles.iTotal > 0 Then
                                    gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                    '------------------
                                    gResultado.hExtrasPosteriores -= SabadoIngles.iTotal - Feriado.hFeriado
                                    gResultado.hNocturnasExtrasPosteriores -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                End If
                            End If

                        End If

                    End If

                    ' Late minutes get fAplicarUlTol for Ext3 and are routed like the other
                    ' windows. This runs for every schedule type once extras are authorized.
                    If gResultado.Calculo = "P" Then

                        pBuscarUL_TOL(gResultado.Ext3, oConceptos, i, j)
                        gResultado.hExtrasPosteriores = fAplicarUlTol(gResultado.hExtrasPosteriores, i, j)
                        gResultado.hNocturnasExtrasPosteriores = fAplicarUlTol(gResultado.hNocturnasExtrasPosteriores, i, j)
                    End If



                    If gResultado.Ext3 = 3 Then
                        gResultado.hExtrasId3 += gResultado.hExtrasPosteriores
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId3 += gResultado.hNocturnasExtrasPosteriores

                    ElseIf gResultado.Ext3 = 4 Then
                        gResultado.hExtrasId4 += gResultado.hExtrasPosteriores
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId4 += gResultado.hNocturnasExtrasPosteriores
                    ElseIf gResultado.Ext3 = 5 Then
                        gResultado.hExtrasId5 += gResultado.hExtrasPosteriores
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId5 += gResultado.hNocturnasExtrasPosteriores
                    ElseIf gResultado.Ext3 = 1 Then
                        gResultado.hNormales += gResultado.hExtrasPosteriores
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasNormales += gResultado.hNocturnasExtrasPosteriores
                    End If

                    ' Rev.434
                    If (gResultado.E1 = -9999 And gResultado.S1 = -9999 And gResultado.E2 = -9999 And gResultado.S2 = -9999) _
                    AndAlso (gResultado.ExE > -9999 _
                    And gResultado.ExS > gResultado.ExE _
                    And gResultado.Ext1 = gResultado.Ext2 _
                    And gResultado.Ext1 = gResultado.Ext3 _
                    And gResultado.Ext1 > 0) _
                    AndAlso (gResultado.TipoHorario = "2" Or gResultado.TipoHorario = "5" Or gResultado.TipoHorario = "1" Or gResultado.TipoHorario = "4") Then
                        'extras posteriores cuando no tiene horario 
                        If gResultado.Entrada1 < gResultado.ExE Then
                            ' For a day with no schedule blocks, a valid overtime window and the
                            ' same concept in Ext1, Ext2 and Ext3, the first pair clipped to
                            ' ExE..ExS counts as late overtime. With ExE=600, ExS=900 and a pair
                            ' 580..840 this gives 600..840 = 240. hExtrasPosteriores is
                            ' reassigned, while its night part is added to what the earlier steps
                            ' left.
                            aEntradaL1 = gResultado.ExE
                        Else
                            aEntradaL1 = gResultado.Entrada1
                        End If
                        If gResultado.Salida1 > gResultado.ExS Then
                            aSalidaT1 = gResultado.ExS
                        Else
                            aSalidaT1 = gResultado.Salida1
                        End If


                        gResultado.hExtrasPosteriores = aSalidaT1 - aEntradaL1

                        gResultado.hNocturnasExtrasPosteriores += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)

                        If Supera = True Then
                            Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)
                            If Feriado.hFeriado > 0 Then
                                gResultado.hExtrasPosteriores -= Feriado.hFeriado
                                gResultado.hNocturnasExtrasPosteriores -= Feriado.hFeriadoNocturnas
                                gResultado.hFeriado += Feriado.hFeriado
                                gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                            End If


                        End If

                        If gResultado.SabadoIngles = "S" Then
                            SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)

                            If SabadoIngles.iTotal > 0 Then
                                gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas
                                '------------------
                                gResultado.hExtrasPosteriores -= SabadoIngles.iTotal - Feriado.hFeriado
                                gResultado.hNocturnasExtrasPosteriores -= SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                            End If
                        End If


                        ' Pause mode "T" takes PauT from the overtime when the overtime exceeds
                        ' it. Otherwise it takes PauT from the Saturday total if that exceeds it,
                        ' and from neither when both are smaller. Mode "R" subtracts hPausa and
                        ' hPausaSabadoIngles unconditionally.
                        If gResultado.PausaDescontar = "T" And gResultado.PauT <> -9999 Then
                            If gResultado.hExtrasPosteriores > gResultado.PauT Then
                                gResultado.hExtrasPosteriores -= gResultado.PauT
                            ElseIf gResultado.hSabadoIngles > gResultado.PauT Then
                                gResultado.hSabadoIngles -= gResultado.PauT
                            End If
                        End If
                        If gResultado.PausaDescontar = "R" Then
                            gResultado.hExtrasPosteriores -= gResultado.hPausa
                            gResultado.hSabadoIngles -= gResultado.hPausaSabadoIngles
                        End If
                        If gResultado.Calculo = "P" Then
                            pBuscarUL_TOL(gResultado.Ext3, oConceptos, i, j)
                            gResultado.hExtrasPosteriores = fAplicarUlTol(gResultado.hExtrasPosteriores, i, j)
                            gResultado.hNocturnasExtrasPosteriores = fAplicarUlTol(gResultado.hNocturnasExtrasPosteriores, i, j)

                            ' For the Saturday total the lookup switches to concept 3 when
                            ' SabadoInglesConcepto is 3, and otherwise to Ext3's 4 or 5. In any
                            ' other case, i and j still hold the Ext3 lookup made just before.
                            If oAsistenciaCFG.SabadoInglesConcepto = 3 Then
                                pBuscarUL_TOL(3, oConceptos, i, j)
                            ElseIf gResultado.Ext3 = 4 Then
                                pBuscarUL_TOL(4, oConceptos, i, j)
                            ElseIf gResultado.Ext3 = 5 Then
                                pBuscarUL_TOL(5, oConceptos, i, j)
                            End If

                            gResultado.hSabadoIngles = fAplicarUlTol(gResultado.hSabadoIngles, i, j)
                            gResultado.hSabadoInglesNocturnas = fAplicarUlTol(gResultado.hSabadoInglesNocturnas, i, j)
                        End If


                        ' Routing by Ext3 happens again here. The late minutes of the general step
                        ' were routed above, so both amounts are added to the target bucket.
                        If gResultado.Ext3 = 3 Then
                            gResultado.hExtrasId3 += gResultado.hExtrasPosteriores
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId3 += gResultado.hNocturnasExtrasPosteriores
                        ElseIf gResultado.Ext3 = 4 Then
                            gResultado.hExtrasId4 += gResultado.hExtrasPosteriores
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId4 += gResultado.hNocturnasExtrasPosteriores
                        ElseIf gResultado.Ext3 = 5 Then
                            gResultado.hExtrasId5 += gResultado.hExtrasPosteriores
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasExtrasId5 += gResultado.hNocturnasExtrasPosteriores
                        ElseIf gResultado.Ext3 = 1 Then
                            gResultado.hNormales += gResultado.hExtrasPosteriores
                            If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasNormales += gResultado.hNocturnasExtrasPosteriores
                        End If

                    End If

                End If

                ' For types 3 and 6 with punches, worked minutes are not clipped to schedule
                ' blocks. Instead they are charged against the three consecutive quantities
                ' Cantidad1..3, which belong to Concepto1..3.
                If (gResultado.TipoHorario = "3" Or gResultado.TipoHorario = "6") And gResultado.Fichadas.Count > 0 Then
                    ' Negative quantities are raised to 0 on the record, so they neither shorten
                    ' the span nor take minutes in the split below.
                    If gResultado.Cantidad1 < 0 Then gResultado.Cantidad1 = 0
                    If gResultado.Cantidad2 < 0 Then gResultado.Cantidad2 = 0
                    If gResultado.Cantidad3 < 0 Then gResultado.Cantidad3 = 0


                    ' addMinutos is the most the day can charge, and m is where that allowance
                    ' ends when counted from the first punch. A first punch at 480 with quantities
                    ' 240, 120 and 60 gives addMinutos 420 and m 900.
                    addMinutos = (gResultado.Cantidad1 + gResultado.Cantidad2 + gResultado.Cantidad3)

                    m = gResultado.Fichadas(0).Hora + addMinutos
                    ' Fecha is read as yyyymmdd and rebuilt as day/month/year text for CDate,
                    ' which parses with the current culture. The weekday test therefore relies on
                    ' a culture that reads that order.
                    f = CDate(Mid(gResultado.Fecha, 7, 2) & "/" & Mid(gResultado.Fecha, 5, 2) & "/" & Mid(gResultado.Fecha, 1, 4))
                    ' On a Saturday, Saturday minutes start at the later of the first punch and
                    ' oAsistenciaCFG.SabadoInglesInicio.
                    If f.DayOfWeek = DayOfWeek.Saturday And gResultado.Fichadas(0).Hora >= oAsistenciaCFG.SabadoInglesInicio Then
                        hComienzoSabadoIngles = gResultado.Fichadas(0).Hora
                    End If
                    If f.DayOfWeek = DayOfWeek.Saturday And gResultado.Fichadas(0).Hora < oAsistenciaCFG.SabadoInglesInicio Then
                        hComienzoSabadoIngles = oAsistenciaCFG.SabadoInglesInicio
                    End If

                    ' for pila
                    acuPila = 0
                    ' In per-pair mode ("P") each pair is added in turn until the allowance is
                    ' used up, and the pair that crosses it is cut short.
                    If gResultado.Calculo = "P" Then
                        For k = 0 To gResultado.Fichadas.Count - 2 Step 2

                            aEntradaL1 = gResultado.Fichadas(k).Hora

                            ' Example with addMinutos 420 and pairs 480..720 and 780..1080. The
                            ' first pair adds 240. The second would reach 540, so it ends at 780 +
                            ' 420 - 240 = 960 and adds 180. Any later pair then ends at its own
                            ' start and adds 0.
                            If acuPila + gResultado.Fichadas(k + 1).Hora - aEntradaL1 > addMinutos Then
                                aSalidaT1 = aEntradaL1 + addMinutos - acuPila
                            Else
                                aSalidaT1 = gResultado.Fichadas(k + 1).Hora
                            End If
                            'rev 461
                            If aEntradaL1 <= aSalidaT1 Then
                                'fin de la revision
                                acuPila += aSalidaT1 - aEntradaL1
                                ' Night minutes accumulate directly in hNocturnas here, not in
                                ' hNocturnasNormales. Holiday minutes are taken out of the charged
                                ' minutes and out of the night total.
                                gResultado.hNocturnas += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)
                                If Supera = True Then
                                    Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                                    If Feriado.hFeriado > 0 Then
                                        acuPila -= Feriado.hFeriado

                                        gResultado.hNocturnas -= Feriado.hFeriadoNocturnas
                                        gResultado.hFeriado += Feriado.hFeriado
                                        gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                                    End If
                                End If

                                If gResultado.SabadoIngles = "S" And aSalidaT1 >= hComienzoSabadoIngles And aEntradaL1 <= m Then
                                    'rafaga:   i           i + 1
                                    '         11:58    12:02

                                    'sabado ingles aE1 - aS1
                                    ' 12:00 - 12:02 = 2

                                    If aEntradaL1 <= hComienzoSabadoIngles Then
                                        ' The Saturday part of the pair is clipped to
                                        ' hComienzoSabadoIngles..m, so only time after the
                                        ' Saturday start and within the allowance counts. These
                                        ' clipped bounds are not reused, because the next pair
                                        ' reassigns both.
                                        aEntradaL1 = hComienzoSabadoIngles
                                    End If

                                    If aSalidaT1 > hComienzoSabadoIngles And aSalidaT1 > m Then
                                        aSalidaT1 = m
                                    End If

                                    If aSalidaT1 >= aEntradaL1 Then
                                        SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                                    End If

                                    ' Resta el feriado
                                    If SabadoIngles.iTotal > 0 And SabadoIngles.iTotal >= Feriado.hFeriado Then

                                        ' Saturday minutes are added only when they are at least
                                        ' the holiday minutes of the same pair. The difference
                                        ' keeps holiday minutes from also being counted as
                                        ' Saturday time.
                                        gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                        gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                                    End If
                                End If
                            End If
                        Next
                    Else
                        ' revision 170610

                        aEntradaL1 = gResultado.Fichadas(0).Hora
                        ' Outside per-pair mode the day is one span from the first punch to the
                        ' last, gaps included, capped at the allowance. Punches 480, 720, 780 and
                        ' 1020 give 540, which addMinutos 420 caps to 420, ending at 900.
                        If gResultado.Fichadas(gResultado.Fichadas.Count - 1).Hora - gResultado.Fichadas(0).Hora > addMinutos Then
                            aSalidaT1 = gResultado.Fichadas(0).Hora + addMinutos
                        Else
                            aSalidaT1 = gResultado.Fichadas(gResultado.Fichadas.Count - 1).Hora
                        End If
                        acuPila = aSalidaT1 - aEntradaL1

                        gResultado.hNocturnas += fCalcularNocturnidad(aEntradaL1, aSalidaT1, oAsistenciaCFG)
                        If Supera = True Then
                            Feriado = fCalcularFeriado(aEntradaL1, aSalidaT1, Feriado)

                            If Feriado.hFeriado > 0 Then
                                acuPila -= Feriado.hFeriado

                                gResultado.hNocturnas -= Feriado.hFeriadoNocturnas
                                gResultado.hFeriado += Feriado.hFeriado
                                gResultado.hFeriadoNocturnas += Feriado.hFeriadoNocturnas
                            End If
                        End If
                        ' The single span gets the same holiday deduction and Saturday clipping as
                        ' the per-pair path.
                        If gResultado.SabadoIngles = "S" And aSalidaT1 >= hComienzoSabadoIngles And aEntradaL1 <= m Then
                            If aEntradaL1 <= hComienzoSabadoIngles Then
                                aEntradaL1 = hComienzoSabadoIngles
                            End If

                            If aSalidaT1 > hComienzoSabadoIngles And aSalidaT1 > m Then
                                aSalidaT1 = m
                            End If

                            If aSalidaT1 >= aEntradaL1 Then
                                SabadoIngles = fCalcularSabadoIngles(aEntradaL1, aSalidaT1, oAsistenciaCFG, gResultado.Fecha)
                            End If

                            ' Resta el feriado
                            If SabadoIngles.iTotal > 0 And Feriado.hFeriado <= SabadoIngles.iTotal Then

                                gResultado.hSabadoIngles += SabadoIngles.iTotal - Feriado.hFeriado
                                gResultado.hSabadoInglesNocturnas += SabadoIngles.iTotalNocturno - Feriado.hFeriadoNocturnas

                            End If
                        End If

                    End If

                    ' Saturday minutes are removed from the charged minutes before the split and
                    ' the result is floored at 0, so those minutes go only to the Saturday total.
                    acuPila -= gResultado.hSabadoIngles
                    If acuPila < 0 Then acuPila = 0
                    ' The charged minutes fill the quantities in order. With 400 minutes and
                    ' quantities 240, 120 and 60, concept 1 gets 240, concept 2 gets 120 and
                    ' concept 3 gets the remaining 40. With 200 minutes, concept 1 gets all 200
                    ' and the others stay 0.
                    If acuPila > gResultado.Cantidad1 Then
                        gResultado.hConcepto1 = CInt(gResultado.Cantidad1)
                        If acuPila - gResultado.Cantidad1 > 0 Then
                            If acuPila - gResultado.Cantidad1 > CInt(gResultado.Cantidad2) Then
                                gResultado.hConcepto2 = CInt(gResultado.Cantidad2)
                                If acuPila - (gResultado.Cantidad1 + gResultado.Cantidad2) > 0 Then
                                    If acuPila - (gResultado.Cantidad1 + gResultado.Cantidad2) > gResultado.Cantidad3 Then
                                        gResultado.hConcepto3 = CInt(gResultado.Cantidad3)
                                    Else
                                        gResultado.hConcepto3 = CInt(acuPila - (gResultado.Cantidad1 + gResultado.Cantidad2))
                                    End If
                                End If
                            Else
                                gResultado.hConcepto2 = CInt(acuPila - gResultado.Cantidad1)
                            End If
                        End If
                    Else
                        gResultado.hConcepto1 = CInt(acuPila)
                    End If

                    ' When night minutes are kept separate, Saturday night minutes are removed
                    ' first. When oAsistenciaCFG.Nocturnas is on, the night total is split across
                    ' the same three quantities in the same order.
                    If oAsistenciaCFG.NocturnasDiscriminar = True Then gResultado.hNocturnas -= gResultado.hSabadoInglesNocturnas
                    If oAsistenciaCFG.Nocturnas = True Then
                        If gResultado.hNocturnas > gResultado.Cantidad1 Then
                            gResultado.hNocturnasCpto1 = CInt(gResultado.Cantidad1)
                            If gResultado.hNocturnas - gResultado.Cantidad1 > 0 Then

                                If gResultado.hNocturnas - gResultado.Cantidad1 > gResultado.Cantidad2 Then
                                    gResultado.hNocturnasCpto2 = CInt(gResultado.Cantidad2)
                                    If gResultado.hNocturnas - (gResultado.Cantidad1 + gResultado.Cantidad2) > 0 Then
                                        If gResultado.hNocturnas - (gResultado.Cantidad1 + gResultado.Cantidad2) > gResultado.Cantidad3 Then
                                            gResultado.hNocturnasCpto3 = CInt(gResultado.Cantidad3)
                                        Else
                                            gResultado.hNocturnasCpto3 = CInt(gResultado.hNocturnas - (gResultado.Cantidad1 + gResultado.Cantidad2))
                                        End If
                                    End If
                                Else
                                    gResultado.hNocturnasCpto2 = CInt(gResultado.hNocturnas - gResultado.Cantidad1)
                                End If
                            End If
                        Else
                            gResultado.hNocturnasCpto1 = gResultado.hNocturnas
                        End If
                    End If

                    ' hNocturnas becomes the day's full night total by adding the holiday and
                    ' Saturday night minutes. When night minutes are kept separate, each concept
                    ' and the holiday total then lose their night part, so day and night figures
                    ' do not overlap.
                    gResultado.hNocturnas += gResultado.hFeriadoNocturnas + gResultado.hSabadoInglesNocturnas
                    If oAsistenciaCFG.NocturnasDiscriminar = True Then
                        gResultado.hConcepto1 -= gResultado.hNocturnasCpto1
                        gResultado.hConcepto2 -= gResultado.hNocturnasCpto2
                        gResultado.hConcepto3 -= gResultado.hNocturnasCpto3
                        gResultado.hFeriado -= gResultado.hFeriadoNocturnas

                    End If

                    ' Per-pair mode applies fAplicarUlTol to each concept with that concept's own
                    ' lookup, then to holiday minutes with lookup 6 and to the night total with
                    ' lookup 24. Night figures are adjusted only when oAsistenciaCFG.Nocturnas is
                    ' on.
                    If gResultado.Calculo = "P" Then
                        pBuscarUL_TOL(gResultado.Concepto1, oConceptos, i, j)
                        gResultado.hConcepto1 = fAplicarUlTol(gResultado.hConcepto1, i, j)
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasCpto1 = fAplicarUlTol(gResultado.hNocturnasCpto1, i, j)

                        pBuscarUL_TOL(gResultado.Concepto2, oConceptos, i, j)
                        gResultado.hConcepto2 = fAplicarUlTol(gResultado.hConcepto2, i, j)
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasCpto2 = fAplicarUlTol(gResultado.hNocturnasCpto2, i, j)

                        pBuscarUL_TOL(gResultado.Concepto3, oConceptos, i, j)
                        gResultado.hConcepto3 = fAplicarUlTol(gResultado.hConcepto3, i, j)
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnasCpto3 = fAplicarUlTol(gResultado.hNocturnasCpto3, i, j)

                        pBuscarUL_TOL(6, oConceptos, i, j)
                        gResultado.hFeriado = fAplicarUlTol(gResultado.hFeriado, i, j)
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hFeriadoNocturnas = fAplicarUlTol(gResultado.hFeriadoNocturnas, i, j)


                        pBuscarUL_TOL(24, oConceptos, i, j)
                        If oAsistenciaCFG.Nocturnas = True Then gResultado.hNocturnas = fAplicarUlTol(gResultado.hNocturnas, i, j)
                    End If
                    ' The concept split is copied into the result buckets. Concept 1 replaces
                    ' hNormales when Concepto1 is 1, or replaces an overtime bucket when it is 3,
                    ' 4 or 5 and extras are authorized. Concepts 2 and 3 are added to their
                    ' buckets only under authorization. Night buckets are set here whatever
                    ' oAsistenciaCFG.Nocturnas says.
                    If gResultado.Concepto1 = 1 Then
                        gResultado.hNormales = gResultado.hConcepto1
                        gResultado.hNocturnasNormales = gResultado.hNocturnasCpto1
                    ElseIf gResultado.AutorizacionExtras = "S" Then
                        If gResultado.Concepto1 = 3 Then
                            gResultado.hExtrasId3 = gResultado.hConcepto1
                            gResultado.hNocturnasExtrasId3 = gResultado.hNocturnasCpto1
                        ElseIf gResultado.Concepto1 = 4 Then
                            gResultado.hExtrasId4 = gResultado.hConcepto1
                            gResultado.hNocturnasExtrasId4 = gResultado.hNocturnasCpto1
                        ElseIf gResultado.Concepto1 = 5 Then
                            gResultado.hExtrasId5 = gResultado.hConcepto1
                            gResultado.hNocturnasExtrasId5 = gResultado.hNocturnasCpto1
                        End If
                    End If

                    If gResultado.AutorizacionExtras = "S" Then
                        If gResultado.Concepto2 = 3 Then
                            gResultado.hExtrasId3 += gResultado.hConcepto2
                            gResultado.hNocturnasExtrasId3 += gResultado.hNocturnasCpto2

                        ElseIf gResultado.Concepto2 = 4 Then
                            gResultado.hExtrasId4 += gResultado.hConcepto2
                            gResultado.hNocturnasExtrasId4 += gResultado.hNocturnasCpto2
                        ElseIf gResultado.Concepto2 = 5 Then
                            gResultado.hExtrasId5 += gResultado.hConcepto2
                            gResultado.hNocturnasExtrasId5 += gResultado.hNocturnasCpto2
                        End If

                    End If
                    If gResultado.AutorizacionExtras = "S" Then
                        If gResultado.Concepto3 = 3 Then
                            gResultado.hExtrasId3 += gResultado.hConcepto3
                            gResultado.hNocturnasExtrasId3 += gResultado.hNocturnasCpto3
                        ElseIf gResultado.Concepto3 = 4 Then
                            gResultado.hExtrasId4 += gResultado.hConcepto3
                            gResultado.hNocturnasExtrasId4 += gResultado.hNocturnasCpto3
                        ElseIf gResultado.Concepto3 = 5 Then
                            gResultado.hExtrasId5 += gResultado.hConcepto3
                            gResultado.hNocturnasExtrasId5 += gResultado.hNocturnasCpto3
                        End If
                    End If
                ElseIf (gResultado.TipoHorario = "3" Or gResultado.TipoHorario = "6") Then

                    ' Types 3 and 6 without punches keep only their possible minutes.
                    If gResultado.Concepto1 = 1 Then
                        gResultado.hPosibles = CInt(gResultado.Cantidad1)
                    End If
                End If

            End If
            'Fin Conceptos

            'Rev.392
            gResultado = fCalcularConceptosJustificaciones(gResultado, CNX)
            'Este es un error de base de datos
            For k = 0 To gResultado.Fichadas.Count - 1
                ' fCalcularConceptosJustificaciones has just run with the punches still shifted.
                ' This loop moves every punch dated before Fecha up by 1440 and every punch dated
                ' after it down by 1440, the opposite direction of the shift at the start. It runs
                ' for every processed day, absent days included.
                If gResultado.Fecha > gResultado.Fichadas(k).Fecha Then
                    gResultado.Fichadas(k).Hora += 1440
                End If

                If gResultado.Fecha < gResultado.Fichadas(k).Fecha Then
                    gResultado.Fichadas(k).Hora -= 1440
                End If

            Next

            ' The Saturday totals always get fAplicarUlTol with the Ext3 lookup, whatever the
            ' mode, and are then added to the bucket chosen by
            ' oAsistenciaCFG.SabadoInglesConcepto. Any value other than 3, 4 or 5 leaves them only
            ' in hSabadoIngles.
            pBuscarUL_TOL(gResultado.Ext3, oConceptos, i, j)
            gResultado.hSabadoIngles = fAplicarUlTol(gResultado.hSabadoIngles, i, j)
            gResultado.hSabadoInglesNocturnas = fAplicarUlTol(gResultado.hSabadoInglesNocturnas, i, j)


            If oAsistenciaCFG.SabadoInglesConcepto = 3 Then
                gResultado.hExtrasId3 += gResultado.hSabadoIngles
                gResultado.hNocturnasExtrasId3 += gResultado.hSabadoInglesNocturnas
            ElseIf oAsistenciaCFG.SabadoInglesConcepto = 4 Then
                gResultado.hExtrasId4 += gResultado.hSabadoIngles
                gResultado.hNocturnasExtrasId4 += gResultado.hSabadoInglesNocturnas
            ElseIf oAsistenciaCFG.SabadoInglesConcepto = 5 Then
                gResultado.hExtrasId5 += gResultado.hSabadoIngles
                gResultado.hNocturnasExtrasId5 += gResultado.hSabadoInglesNocturnas
            End If

            ' On a holiday flagged FeriadoNormales "S" with FeriadoManana "N", normal minutes are
            ' set to the full possible minutes, whatever was worked.
            If gResultado.idFeriado >= 0 And gResultado.FeriadoNormales = "S" And gResultado.FeriadoManana = "N" Then
                gResultado.hNormales = gResultado.hPosibles
            End If

            ' In per-pair mode, holiday minutes get the lookup-6 adjustment here; for types 3 and
            ' 6 this is a second application.
            If gResultado.hFeriado > 0 And gResultado.Calculo = "P" Then
                pBuscarUL_TOL(6, oConceptos, i, j)
                gResultado.hFeriado = fAplicarUlTol(gResultado.hFeriado, i, j)


            End If
            ' Normal minutes always get fAplicarUlTol with the concept-1 lookup, in every mode,
            ' and are then capped at hPosibles.
            pBuscarUL_TOL(1, oConceptos, i, j)

            gResultado.hNormales = fAplicarUlTol(gResultado.hNormales, i, j)

            If gResultado.hNormales > gResultado.hPosibles Then gResultado.hNormales = gResultado.hPosibles

            ' When normal minutes are above 0 but short of the possible ones and the looked-up i
            ' exceeds j, i itself is subtracted. For example, 470 of 480 possible with i=10 and
            ' j=5 gives 460.
            If gResultado.hNormales < gResultado.hPosibles And gResultado.hNormales > 0 And i > j Then
                gResultado.hNormales -= CInt(i)
            End If
            If j < i And j = 1 Then
                vDescuento = gResultado.hAusente + gResultado.hTarde + gResultado.hAnticipado
            End If

            ' Night normal minutes use the concept-2 lookup.
            pBuscarUL_TOL(2, oConceptos, i, j)

            gResultado.hNocturnasNormales = fAplicarUlTol(gResultado.hNocturnasNormales, i, j)

            ' For schedule types 1, 2, 4 and 5 the night total is rebuilt from the night normal,
            ' night overtime 3..5 and night holiday minutes, replacing what accumulated before.
            ' When night minutes are kept separate, each day bucket then loses its night part.
            If gResultado.TipoHorario = "2" Or gResultado.TipoHorario = "1" Or gResultado.TipoHorario = "5" Or gResultado.TipoHorario = "4" Then
                gResultado.hNocturnas = gResultado.hNocturnasNormales + gResultado.hNocturnasExtrasId3 + gResultado.hNocturnasExtrasId4 + gResultado.hNocturnasExtrasId5 + gResultado.hFeriadoNocturnas


                If oAsistenciaCFG.NocturnasDiscriminar = True Then
                    gResultado.hNormales -= gResultado.hNocturnasNormales
                    gResultado.hExtrasId3 -= gResultado.hNocturnasExtrasId3
                    gResultado.hExtrasId4 -= gResultado.hNocturnasExtrasId4
                    gResultado.hExtrasId5 -= gResultado.hNocturnasExtrasId5

                    gResultado.hFeriado -= gResultado.hFeriadoNocturnas
                End If
            End If

            ' In total mode ("T") the record also passes through fAplicarTotalUL.
            If gResultado.Calculo = "T" Then
                gResultado = fAplicarTotalUL(gResultado)
            End If



            ' A positive ExtrasMaximo caps each overtime bucket separately. It then trims night
            ' overtime one minute at a time, bucket 5 first and then bucket 4, until the night sum
            ' fits or the bucket is empty. With a limit of 120 and night minutes 80, 30 and 40,
            ' bucket 5 falls to 10 and bucket 4 stays at 30. Night bucket 3 is not trimmed here.
            If oAsistenciaCFG.ExtrasMaximo > 0 Then
                If gResultado.hExtrasId3 > oAsistenciaCFG.ExtrasMaximo Then gResultado.hExtrasId3 = oAsistenciaCFG.ExtrasMaximo
                If gResultado.hExtrasId4 > oAsistenciaCFG.ExtrasMaximo Then gResultado.hExtrasId4 = oAsistenciaCFG.ExtrasMaximo
                If gResultado.hExtrasId5 > oAsistenciaCFG.ExtrasMaximo Then gResultado.hExtrasId5 = oAsistenciaCFG.ExtrasMaximo

                Do While gResultado.hNocturnasExtrasId3 + gResultado.hNocturnasExtrasId4 + gResultado.hNocturnasExtrasId5 > oAsistenciaCFG.ExtrasMaximo _
                And gResultado.hNocturnasExtrasId5 > 0
                    gResultado.hNocturnasExtrasId5 -= 1
                Loop

                Do While gResultado.hNocturnasExtrasId3 + gResultado.hNocturnasExtrasId4 > oAsistenciaCFG.ExtrasMaximo _
                And gResultado.hNocturnasExtrasId4 > 0
                    gResultado.hNocturnasExtrasId4 -= 1
                Loop
            End If
            ' A positive ExtrasMinimo sets any overtime bucket below it to 0, after the cap has
            ' been applied. Night parts are left as they are.
            If oAsistenciaCFG.ExtrasMinimo > 0 Then
                If gResultado.hExtrasId3 < oAsistenciaCFG.ExtrasMinimo Then gResultado.hExtrasId3 = 0
                If gResultado.hExtrasId4 < oAsistenciaCFG.ExtrasMinimo Then gResultado.hExtrasId4 = 0
                If gResultado.hExtrasId5 < oAsistenciaCFG.ExtrasMinimo Then gResultado.hExtrasId5 = 0
            End If


            Supera = False

            ' The concept-1 lookup is repeated because later lookups overwrote i and j, and the
            ' discount choice below depends on them.
            pBuscarUL_TOL(1, oConceptos, i, j)
            ' When j is 1 and below i, the discount is the sum of hAusente, hTarde, hAnticipado
            ' and hPausaExceso. Otherwise it is the shortfall against possible minutes, leaving
            ' out acu and, when night minutes are separate, the night normal minutes. For example,
            ' 480 possible, 400 normal and 30 in acu give 50.
            If j < i And j = 1 Then
                vDescuento = gResultado.hAusente + gResultado.hTarde + gResultado.hAnticipado + gResultado.hPausaExceso
                gResultado.hDescuento = CInt(vDescuento)
            ElseIf oAsistenciaCFG.NocturnasDiscriminar Then
                gResultado.hDescuento = gResultado.hPosibles - gResultado.hNormales - gResultado.hNocturnasNormales - acu
            Else
                gResultado.hDescuento = gResultado.hPosibles - gResultado.hNormales - acu
            End If

            ' Holidays with FeriadoManana "N" get no discount.
            If gResultado.idFeriado >= 0 And gResultado.FeriadoManana = "N" Then
                gResultado.hDescuento = 0
            End If

            ' Negative totals left by the subtractions above are floored at 0 only now, after the
            ' discount has used them. hDescuento, the Saturday and concept totals and the night
            ' overtime buckets are not floored.
            If gResultado.hNormales < 0 Then gResultado.hNormales = 0
            If gResultado.hNocturnasNormales < 0 Then gResultado.hNocturnasNormales = 0
            If gResultado.hExtrasPosteriores < 0 Then gResultado.hExtrasPosteriores = 0
            If gResultado.hExtrasIntermedias < 0 Then gResultado.hExtrasIntermedias = 0
            If gResultado.hExtrasAntes < 0 Then gResultado.hExtrasAntes = 0
            If gResultado.hFeriado < 0 Then gResultado.hFeriado = 0
            If gResultado.hFeriadoNocturnas < 0 Then gResultado.hFeriadoNocturnas = 0
            If gResultado.hPosibles < 0 Then gResultado.hPosibles = 0
            If gResultado.hReales < 0 Then gResultado.hReales = 0
            If gResultado.hNocturnas < 0 Then gResultado.hNocturnas = 0
            If gResultado.hNocturnasExtrasAntes < 0 Then gResultado.hNocturnasExtrasAntes = 0
            If gResultado.hNocturnasExtrasIntermedias < 0 Then gResultado.hNocturnasExtrasIntermedias = 0
            If gResultado.hNocturnasExtrasPosteriores < 0 Then gResultado.hNocturnasExtrasPosteriores = 0
            If gResultado.hExtrasId3 < 0 Then gResultado.hExtrasId3 = 0
            If gResultado.hExtrasId4 < 0 Then gResultado.hExtrasId4 = 0
            If gResultado.hExtrasId5 < 0 Then gResultado.hExtrasId5 = 0
        End If

        Return gResultado

    End Function

End Module

End Namespace
