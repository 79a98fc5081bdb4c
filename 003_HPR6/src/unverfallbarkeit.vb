' Decides whether an occupational pension entitlement is vested, and from which date, using age
' and service thresholds that depend on the year of first provision. The sub get_Unverfallbarkeit
' reads the shared buf_* variables, rgBerechnungsStichTag and isBeamtenVersorgung, and writes a
' J/N flag and a reason code through its ByRef arguments. The function of the same name first
' copies its arguments into those shared variables, overwriting them, and then returns only the
' reason. getUnverfallbarDatum computes the vesting date from its parameters alone.
' testUnverfallbarkeit runs both over many year combinations and stops in the debugger where they
' disagree.
Imports Microsoft.VisualBasic.DateAndTime
Module unverfallbarkeit
    ' Diese SUb entspricht der Getunverfall aus vmbeta
    Friend Sub get_Unverfallbarkeit(ByRef buf_Unverfallbar As String, ByRef buf_Unverfallbargrund As String)
        Dim buf_abgdat As Date
        Dim buf_status180 As Boolean = False

        Select Case buf_sd_dv
            Case "Rentner(in)", "Witwe(r)", "Waise", "Versorgungsempfänger", "Waise (lebensl. Zahlung)", "Invalide"
                buf_Unverfallbar = "J"
                buf_Unverfallbargrund = "L"
                buf_status180 = True
            Case Else
                Dim buf_erstversorgdat As Date = CDate(buf_sd_zusdat)

                ' For former actives the leaving date is the reference date; everyone else is
                ' judged at the calculation cut-off.
                If buf_sd_dv = "ehem. Aktive(r)" Then
                    buf_abgdat = CDate(buf_sd_abgdat)
                Else
                    buf_abgdat = rgBerechnungsStichTag
                End If
                ' Civil-servant provision needs only five years since first provision, with no age
                ' condition, and skips every other rule including U18.
                If isBeamtenVersorgung Then
                    If DateAdd("yyyy", 5, buf_erstversorgdat) <= buf_abgdat Then
                        buf_status180 = True
                        buf_Unverfallbar = "J"
                        buf_Unverfallbargrund = "B"
                    End If
                Else

                    'Änderungen ab 01.01.2018
                    If Year(buf_erstversorgdat) >= 2018 Then
                        ' For first provision from 2018 on, age 21 and three years of provision,
                        ' both reached by the reference date, give N18.
                        If DateAdd(DateInterval.Year, 21, buf_gebdat) <= buf_abgdat Then
                            If DateAdd(DateInterval.Year, 3, buf_erstversorgdat) <= buf_abgdat Then
                                buf_status180 = True
                                buf_Unverfallbar = "J"
                                buf_Unverfallbargrund = "N18"
                            End If
                        End If
                    ElseIf Year(buf_erstversorgdat) >= 2009 Then
                        'Änderungen ab 10.07.2009
                        If DateAdd("yyyy", 25, buf_gebdat) <= buf_abgdat Then
                            If DateAdd("yyyy", 5, buf_erstversorgdat) <= buf_abgdat Then
                                buf_status180 = True
                                buf_Unverfallbar = "J"
                                buf_Unverfallbargrund = "N09"
                            End If
                        End If
                    ElseIf Year(buf_erstversorgdat) >= 2001 Then
                        'Änderungen ab 09.12.2003
                        If DateAdd("yyyy", 30, buf_gebdat) <= buf_abgdat Then
                            If DateAdd("yyyy", 5, buf_erstversorgdat) <= buf_abgdat Then
                                buf_status180 = True
                                buf_Unverfallbar = "J"
                                buf_Unverfallbargrund = "N"
                            End If
                        End If
                        'Änderungen ab 21.12.1999
                        If DateAdd("yyyy", 25, buf_gebdat) <= DateSerial(2014, 1, 1) Then
                            If DateAdd("yyyy", 5, buf_erstversorgdat) <= buf_abgdat Then
                                buf_status180 = True
                                buf_Unverfallbar = "J"
                                buf_Unverfallbargrund = "U"
                            End If
                        End If
                    Else

                        'Alte Regelung vor dem 21.12.1999 (§ 30 EGH Aufnahmevertrag/§ 30 EGH Satzung)
                        If DateAdd("yyyy", 35, buf_gebdat) <= buf_abgdat Then
                            ' For provision before 2001, from age 35 either ten years of
                            ' provision, or three years of provision plus twelve years since
                            ' buf_eintritt, give A.
                            If DateAdd("yyyy", 10, buf_sd_zusdat) <= buf_abgdat Then
                                buf_status180 = True
                                buf_Unverfallbar = "J"
                                buf_Unverfallbargrund = "A"
                            Else
                                If DateAdd("yyyy", 3, CDate(buf_sd_zusdat)) <= buf_abgdat Then
                                    If DateAdd("yyyy", 12, CDate(buf_eintritt)) <= buf_abgdat Then
                                        buf_status180 = True
                                        buf_Unverfallbar = "J"
                                        buf_Unverfallbargrund = "A"
                                    End If
                                End If
                            End If
                        End If
                        If Not buf_status180 Then
                            'Altregelung in Abhängigkeit vom AG für die Zeit ab dem 1.1.2006
                            If buf_abgdat >= DateSerial(2005, 12, 31) Then
                                If DateAdd("yyyy", 30, buf_gebdat) <= buf_abgdat Then
                                    buf_status180 = True
                                    buf_Unverfallbar = "J"
                                    buf_Unverfallbargrund = "U"
                                End If
                            End If
                        End If
                    End If
                    'Änderungen ab 01.01.2018 neuer Grund "U18"
                    If Not buf_status180 Then
                        ' U18 is a fallback for every non-civil-servant case still unvested with a
                        ' reference year of 2018 or later: it needs three years of provision and
                        ' age 21.
                        If Year(buf_abgdat) >= 2018 Then
                            If DateAdd("yyyy", 3, buf_sd_zusdat) <= buf_abgdat Then
                                If DateAdd(DateInterval.Year, 21, buf_gebdat) <= buf_abgdat Then
                                    buf_status180 = True
                                    buf_Unverfallbar = "J"
                                    buf_Unverfallbargrund = "U18"
                                End If
                            End If
                        End If
                    End If
                End If
        End Select


        ' Reached when no rule applied; resets whatever the caller passed in.
        If Not buf_status180 Then
            buf_Unverfallbargrund = ""
            buf_Unverfallbar = "N"
        End If
    End Sub

    ''' <summary>
    ''' Computes the vesting date as the later of the age date and the provision-length date of the
    ''' applicable rule. The reference date only chooses the rule set and enables the 2006
    ''' adjustment; it is never returned as a cap.
    ''' </summary>
    Friend Function getUnverfallbarDatum(ByVal buf_sd_zusdat As String, ByVal buf_sd_dv As String, ByVal buf_gebdat As Date, ByVal buf_sd_abgdat As String, ByVal rgBerechnungsStichTag As Date, ByVal buf_eintritt As Date) As Date
        Dim erstversorgungsdatum As Date = CDate(buf_sd_zusdat)
        Dim buf_24monate As Date
        Dim datum1 As Date
        Dim datum2 As Date
        Dim datum3 As Date

        Dim buf_satz_ww As Integer = 12
        Dim dat_neuzug As Date

        Dim buf_sd_abgdat1 As Date
        If buf_sd_dv = "ehem. Aktive(r)" Then
            buf_sd_abgdat1 = CDate(buf_sd_abgdat)
        Else
            buf_sd_abgdat1 = rgBerechnungsStichTag
        End If

        'NEuregelung ab 10.06.2016 Mindestalter bei 21
        'Neuregelung Alter 21 ab 01.01.2018
        If Year(erstversorgungsdatum) > 2017 Or Year(buf_sd_abgdat1) > 2017 Then
            'Notwendiges Mindestalter Erreicht? Oder 3 Jahre nach Zugang, wenn das spätere Datum ist....
            datum1 = DateAdd(DateInterval.Year, 21, buf_gebdat)
            datum2 = DateAdd(DateInterval.Year, 3, erstversorgungsdatum)
            ' The later of age 21 and three years since first provision wins. Example: first
            ' provision at age 19 reaches age 21 after two years and the three-year mark after
            ' three, so the three-year date is returned. This branch also applies to any
            ' first-provision year once buf_sd_abgdat1 is after 2017.
            If datum1 > datum2 Then
                getUnverfallbarDatum = datum1
            Else
                getUnverfallbarDatum = datum2
            End If
            Exit Function
        ElseIf Year(erstversorgungsdatum) >= 2009 Then
            'Neuregelung ab 09.07.2009
            'Notwendiges Mindestalter Erreicht? Oder 5 Jahre nach Zugang, wenn das spätere Datum ist....
            datum1 = DateAdd(DateInterval.Year, 25, buf_gebdat)
            datum2 = DateAdd(DateInterval.Year, 5, erstversorgungsdatum)
            ' Example: born 1990-01-01 with first provision 2010-07-01: age 25 is 2015-01-01 and
            ' five years end 2015-07-01, so 2015-07-01 is returned.
            If datum1 > datum2 Then
                getUnverfallbarDatum = datum1
            Else
                getUnverfallbarDatum = datum2
            End If
            Exit Function
        ElseIf Year(erstversorgungsdatum) >= 2001 Then
            'Neuregelung 21.12.1999
            datum1 = DateAdd(DateInterval.Year, 30, buf_gebdat)
            datum2 = DateAdd(DateInterval.Year, 5, erstversorgungsdatum)
            If datum1 > datum2 Then
                getUnverfallbarDatum = datum1
            Else
                getUnverfallbarDatum = datum2
            End If

            datum1 = DateAdd(DateInterval.Year, 25, buf_gebdat)
            datum2 = DateAdd(DateInterval.Year, 5, erstversorgungsdatum)

            ' A 25th birthday on or before 2014-01-01 allows the five-year date if it is earlier;
            ' the function then exits, so the 2006 adjustment below never applies to this branch.
            If datum1 <= DateSerial(2014, 1, 1) Then
                If getUnverfallbarDatum > datum2 Then
                    getUnverfallbarDatum = datum2
                End If
            End If
            Exit Function
        Else
            'Neuregelung seit 9.12.1999
            'jüngste Änderung für Versicherte, die vor dem 1.1.95 ausgeschieden sind!!
            datum1 = DateAdd(DateInterval.Year, 35, buf_gebdat)
            ' Pre-2001 rule, first alternative: the later of age 35 and ten years of provision.
            buf_24monate = DateAdd(DateInterval.Year, 10, erstversorgungsdatum)

            If datum1 <= buf_24monate Then
                datum2 = buf_24monate
            Else
                datum2 = datum1
            End If

            buf_24monate = DateAdd(DateInterval.Year, 3, erstversorgungsdatum)
            ' Second alternative: the later of three years of provision and buf_satz_ww (12) years
            ' after buf_eintritt, raised to age 35 if that is later; the earlier of the two
            ' alternatives wins.
            dat_neuzug = DateAdd(DateInterval.Year, buf_satz_ww, buf_eintritt)

            If buf_24monate > dat_neuzug Then
                datum3 = buf_24monate
            Else
                datum3 = dat_neuzug
            End If
            If datum1 > datum3 Then
                datum3 = datum1
            End If

            If datum2 < datum3 Then
                getUnverfallbarDatum = datum2
            Else
                getUnverfallbarDatum = datum3
            End If
        End If

        'Altregelung in Abhängigkeit vom AG für die Zeit ab dem 1.1.2006
        If getUnverfallbarDatum >= DateSerial(2005, 12, 31) Then
            If buf_sd_abgdat1 >= DateSerial(2005, 12, 31) Then
                If DateAdd("yyyy", 30, buf_gebdat) <= buf_sd_abgdat1 Then
                    datum1 = DateAdd(DateInterval.Year, 30, buf_gebdat)
                    If datum1 < DateSerial(2005, 12, 31) Then datum1 = DateSerial(2005, 12, 31)
                    If datum1 < getUnverfallbarDatum Then getUnverfallbarDatum = datum1
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Tries 51 × 71 × 51 × 51 combinations, shifting the tmp start dates by whole years, for a
    ''' current active with no leaving date.
    ''' </summary>
    Friend Sub testUnverfallbarkeit()
        Dim tmpDV As String = ""
        Dim tmpAusschidGrund As String = "" 'wieso?
        Dim tmpDVAusscheiden As String = "Aktive(r)"
        Dim tmpAbgDatGebDat As String = "01.01.1970"
        Dim tmpZugangOFF2 As Date = "01.01.1950"
        Dim tmpGebDatOFF4 As Date = "01.01.1970"
        Dim tmpAbgDatOFF2 As Date = "31.12.1980"

        Dim tmpdb1 As Date
        Dim tmpdb2 As String

        Dim i, j, k, l As Integer

        For i = 0 To 50
            For j = 0 To 70
                For k = 0 To 50

                    For l = 0 To 50
                        ' Both calls get the same dates, so the date result and the reason code
                        ' describe one case; isBeamtenVersorgung keeps whatever value it already
                        ' has.
                        tmpdb1 = getUnverfallbarDatum(DateAdd(DateInterval.Year, i, CDate(tmpAbgDatGebDat)), tmpDVAusscheiden, DateAdd(DateInterval.Year, j, tmpZugangOFF2), tmpAusschidGrund, DateAdd(DateInterval.Year, k, tmpAbgDatOFF2), DateAdd(DateInterval.Year, l, tmpGebDatOFF4))
                        tmpdb2 = get_Unverfallbarkeit(DateAdd(DateInterval.Year, i, CDate(tmpAbgDatGebDat)), tmpDVAusscheiden, tmpAusschidGrund, DateAdd(DateInterval.Year, k, tmpAbgDatOFF2), DateAdd(DateInterval.Year, j, tmpZugangOFF2), DateAdd(DateInterval.Year, l, tmpGebDatOFF4))
                        ' A vesting date on or before the cut-off must come with a reason code,
                        ' and a later date with none; Stop breaks into the debugger on any
                        ' mismatch.
                        If tmpdb1 <= DateAdd(DateInterval.Year, k, tmpAbgDatOFF2) Then
                            If tmpdb2 = "" Then Stop 'Wieso keine Unverfallbarkeit wenn Geburtsjahr und Abgangjahr gleich sind!
                        Else
                            If tmpdb2 <> "" Then 'Wieso soll zu frühzeitig unverfallbar zu werden?
                                Stop 'Wieso unverfallbar?
                            End If
                        End If
                    Next
                Next
            Next

        Next
        Stop
    End Sub

    ''' <summary>
    ''' Copies its arguments into the shared variables the sub reads, so after a call they hold this
    ''' case's values; the J/N flag is discarded.
    ''' </summary>
    Friend Function get_Unverfallbarkeit(ByRef pbuf_sd_zusdat As String, ByRef pbuf_sd_dv As String, ByVal pbuf_sd_abgdat As String, ByVal prgBerechnungsStichTag As Date, ByVal pbuf_gebdat As Date, ByVal pbuf_eintritt As Date) As String

        Dim buf_unverfallbar As String = ""
        Dim buf_unverfallbargrund As String = ""

        buf_sd_zusdat = pbuf_sd_zusdat
        buf_sd_dv = pbuf_sd_dv
        buf_sd_abgdat = pbuf_sd_abgdat
        rgBerechnungsStichTag = prgBerechnungsStichTag
        buf_gebdat = pbuf_gebdat
        buf_eintritt = pbuf_eintritt

        Call get_Unverfallbarkeit(buf_unverfallbar, buf_unverfallbargrund)
        get_Unverfallbarkeit = buf_unverfallbargrund
    End Function
End Module
