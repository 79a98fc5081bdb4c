' Builds per-age factor vectors for a valuation: pro-rating factors under several methods, salary
' trend multipliers, and straight-line ramps of a value vector. Slot ct1 stands for the calendar
' year birth year + ct1, and the arrays have 117 or 118 slots. The prepareDegrMntel routines copy
' an rxi vector into three module fields. The matching handleDegrMNtel routine later calls
' getDegrMNtel, which builds degressive or CSC factors, multiplies them slot by slot with that
' copy and may apply gehaltsTrendVektor, so each prepare call must come first. Much input comes
' from module-level settings such as rgPUCBewertung, buf_sd_dv and buf_Altersrente_ab rather than
' from arguments.
Imports HPR6
Module Bilmog
    ''' <summary>
    ''' getDegrMNtel, getDegrMNtel2 and getDegrMNtel3 multiply slots 0 to 115 by these copies. They
    ''' stay Nothing until a prepare call runs with rgDegressiv set.
    ''' </summary>
    Private rxiBck As Double() = Nothing
    Private rxiBck2 As Double() = Nothing
    Private rxiBck3 As Double() = Nothing

    ''' <summary>
    ''' Clone copies the Double values, so later changes to the caller's array do not reach rxiBck.
    ''' With rgDegressiv off, the earlier snapshot is left in place.
    ''' </summary>
    Friend Sub prepareDegrMntel(ByRef rxi() As Double)
        If rgDegressiv Then
            rxiBck = rxi.Clone
        End If
    End Sub
    ''' <summary>
    ''' Same as prepareDegrMntel, but for the second snapshot, which getDegrMNtel2 reads.
    ''' </summary>
    Friend Sub prepareDegrMntel2(ByRef rxi() As Double)
        If rgDegressiv Then
            rxiBck2 = rxi.Clone
        End If
    End Sub
    ''' <summary>
    ''' Same as prepareDegrMntel, but for the third snapshot, which getDegrMNtel3 reads.
    ''' </summary>
    Friend Sub prepareDegrMntel3(ByRef rxi() As Double)
        If rgDegressiv Then
            rxiBck3 = rxi.Clone
        End If
    End Sub
    ''' <summary>
    ''' Reads row 0 of vek and returns 117 slots. Up to buf_Altersrente_ab, positive entries are
    ''' replaced by a straight line from the first positive value to the value at
    ''' buf_Altersrente_ab, and zero or negative entries give 0. From buf_Altersrente_ab on, that
    ''' target value is repeated until vek has a zero.
    ''' </summary>
    Friend Function beamtenVektor(ByVal vek(,) As Double) As Decimal()
        Dim diff As Single = 0
        Dim retVek(116) As Decimal
        Dim ct1 As Integer
        Dim ct2 As Integer = 0
        Dim mxVal, minVal As Decimal
        Dim isValSet As Boolean = False

        ' Target of the ramp; the second loop also writes it from buf_Altersrente_ab onward.
        mxVal = CDec(vek(0, buf_Altersrente_ab))
        For ct1 = 0 To buf_Altersrente_ab
            If vek(0, ct1) > 0 Then
                If isValSet = False Then
                    isValSet = True
                    minVal = CDec(vek(0, ct1))
                    ' diff stays 0 when the first positive entry sits at buf_Altersrente_ab
                    ' itself or one slot before it.
                    If buf_Altersrente_ab - ct1 > 1 Then diff = CDec((mxVal - minVal) / (buf_Altersrente_ab - ct1 - 1))
                End If
                ' Example: buf_Altersrente_ab 65, a first positive entry of 100 at slot 60 and 200
                ' at slot 65 give diff 100 / 4 = 25, so slots 60 to 64 become 100, 125, 150, 175
                ' and 200. Slot 65 first gets 225, then the next loop resets it to 200. ct2
                ' advances only on positive entries, so a zero inside the run does not move the
                ' line on.
                retVek(ct1) = minVal + diff * ct2
                ct2 += 1
            Else
                retVek(ct1) = 0
            End If
        Next

        ' Stops at the first zero in vek, leaving later slots at 0; negative entries do not stop
        ' it. Slot 116 is never written and stays 0.
        For ct1 = buf_Altersrente_ab To 115
            If vek(0, ct1) = 0 Then
                Exit For
            End If
            retVek(ct1) = mxVal
        Next

        Return retVek
    End Function
    ''' <summary>
    ''' Same ramp as beamtenVektor, but the target value is taken one slot after buf_Altersrente_ab.
    ''' The ramp still reaches it at buf_Altersrente_ab - 1, and the copy loop still starts at
    ''' buf_Altersrente_ab.
    ''' </summary>
    Friend Function beamtenVektorBAZ(ByVal vek(,) As Double) As Decimal()
        Dim diff As Single = 0
        Dim retVek(116) As Decimal
        Dim ct1 As Integer
        Dim ct2 As Integer = 0
        Dim mxVal, minVal As Decimal
        Dim isValSet As Boolean = False

        mxVal = CDec(vek(0, buf_Altersrente_ab + 1))
        For ct1 = 0 To buf_Altersrente_ab
            If vek(0, ct1) > 0 Then
                If isValSet = False Then
                    isValSet = True
                    minVal = CDec(vek(0, ct1))
                    If buf_Altersrente_ab - ct1 > 1 Then diff = CDec((mxVal - minVal) / (buf_Altersrente_ab - ct1 - 1))
                End If
                retVek(ct1) = minVal + diff * ct2
                ct2 += 1
            Else
                retVek(ct1) = 0
            End If
        Next

        For ct1 = buf_Altersrente_ab To 115
            If vek(0, ct1) = 0 Then
                Exit For
            End If
            retVek(ct1) = mxVal
        Next

        Return retVek
    End Function
    ''' <summary>
    ''' Returns 118 factors by slot: 0 before the year of startDat, then a day-based share of the
    ''' time from startDat to the retirement date, and 1 from the retirement year on. The
    ''' buf_Altersrente_ab parameter shadows the module value of that name.
    ''' </summary>
    Friend Function mntelVektor(ByVal startDat As Date, ByVal buf_gebdat As Date, ByVal buf_Altersrente_ab As Integer, ByVal personenGruppe As String) As Decimal()

        ' Despite its name, buf_Altersrente_ab_y holds the birth year, and each slot's calendar
        ' year is derived from it.
        Dim buf_Altersrente_ab_y As Integer = buf_gebdat.Year, buf_eintritt_jahr As Integer, ct1 As Integer
        Dim mntel(117) As Decimal, tws(117) As String
        Dim st As Date 'Startdat
        Dim rTg As Integer

        Try
            ' st is the retirement date from getRentenEintrittsDatum; rTg is the day count from
            ' startDat to st and serves as the divisor below.
            st = getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat)

            rTg = DateDiff(DateInterval.Day, startDat, st, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            For ct1 = 0 To 115 'Gültiges arb.verhältnis
                ' Takes the first six characters of startDat's text (the day and month when dates
                ' print as dd.MM.yyyy) and adds the slot's year. When that is no valid date, for
                ' example 29.02. in a year that is not a leap year, 28.02. is used instead.
                tws(ct1) = startDat.ToString.Substring(0, 6) & Format(buf_Altersrente_ab_y + ct1, "0000")
                If Not IsDate(tws(ct1)) Then tws(ct1) = "28.02." & Format(buf_Altersrente_ab_y + ct1, "0000")
                mntel(ct1) = 0
            Next

            ' Runs from the slot of startDat's year to the slot of the retirement year.
            For ct1 = Year(startDat) - buf_Altersrente_ab_y To Year(st) - buf_Altersrente_ab_y
                'berücksichtige NpA Passus
                If personenGruppe = "ehem. Aktive(r)" Or rTg = 0 Then
                    ' Former actives get a full share with no division. So does the case where rTg
                    ' is 0, meaning the retirement date equals startDat, which would otherwise
                    ' divide by zero.
                    mntel(ct1) = 1
                Else
                    ' Days from startDat to this slot's anniversary date, over rTg, passed to
                    ' runden with 8 and capped at 1. Example: rTg 3650 and an anniversary 730 days
                    ' after startDat give 0.2. In startDat's own year the date is startDat itself,
                    ' so that slot gets 0.
                    mntel(ct1) = runden(DateDiff(DateInterval.Day, startDat, CDate(tws(ct1)), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) / rTg, 8)
                    If mntel(ct1) > 1 Then mntel(ct1) = 1
                    'korrigiert 05.05.2017, da für TORLALIN unerheblich
                End If
            Next

            'neu 28.06.2016: Bei Beamtenversorgung etc. wird hier evtl. überschrieben.
            For ct1 = Year(st) - buf_Altersrente_ab_y To 116
                Try
                    ' Every slot from the retirement year to 116 becomes 1, overwriting the last
                    ' share from the loop above. An error on any single slot is swallowed, and the
                    ' loop goes on.
                    mntel(ct1) = 1
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
        End Try
        ' The outer Catch swallows errors from the whole body, so the caller gets the vector as
        ' far as it was filled, all zeros at worst.
        Return mntel
    End Function
    ''' <summary>
    ''' Returns 117 salary trend multipliers: 1 for early slots, compounding by rgGehaltsTrend
    ''' percent a year from the valuation year, and held flat from the end age on. It also writes
    ''' labGehaltsTrendStart and labGehaltsTrendFaktor65 as side outputs.
    ''' </summary>
    Friend Function gehaltsTrendVektor(ByVal alterAmStTg As Integer, ByVal alterRenteneintritt As Integer) As Decimal()
        Dim faktor As Decimal
        Dim gh As Boolean
        Dim ct1, altTag As Integer
        Dim maxERHDat As Date

        Dim retVal(116) As Decimal
        ' With rgGhTechnRentner set, the end age becomes alterAmStTg + 1, whatever retirement age
        ' was passed in.
        If rgGhTechnRentner Then
            alterRenteneintritt = alterAmStTg + 1
        End If
        Dim faktor1 As Double
        'Check Gehaltsteigerung
        If rgGehaltsTrend = 0 Then
            gh = False
        Else
            ' The trend applies to Aktive(r) and Beamte auf Zeit, to ehem. Aktive(r) only with
            ' rgGhEhAktive, and to no other group. A zero rgGehaltsTrend turns it off for
            ' everyone.
            Select Case buf_sd_dv
                Case "Aktive(r)", "Beamte auf Zeit" : gh = True
                Case "ehem. Aktive(r)" 'Gehalt nur bei klein DMH sd .. siehe Kontrollform
                    If rgGhEhAktive Then gh = True Else gh = False
                Case Else : gh = False
            End Select
        End If

        'Errechnung
        If Not gh Then
            ' With no trend, each slot is a neutral factor of 1.
            For ct1 = 0 To 116
                retVal(ct1) = 1
            Next
        Else
            faktor1 = 1
            ' faktor is the yearly growth, so 2 percent gives 1.02; faktor1 is the running
            ' product.
            faktor = 1 + (rgGehaltsTrend / 100)
            For ct1 = 0 To alterAmStTg - 1
                retVal(ct1) = 1
            Next
            If isBeamtenVersorgung Then
                ' For isBeamtenVersorgung the date comes from getMaxERHDat. Otherwise it is
                ' 1900-01-01, whose year is not above 2008, so the restricted branch below is
                ' skipped.
                maxERHDat = getMaxERHDat(rgBesTab.bundesLand, rgBerechnungsStichTag, rgBesTab.besTab)
            Else
                maxERHDat = DateSerial(1900, 1, 1)
            End If


            ' Each slot takes the product from before its own year's growth, so growth shows one
            ' slot later. Example: 2 percent with growth from slot 40 gives slot 40 = 1, slot 41 =
            ' 1.02, slot 42 = 1.0404. Growth needs the slot's buf_tws year to be at or after the
            ' valuation year; for Beamtenversorgung with a maxERHDat year after 2008, it also
            ' needs that year. Since the loop starts at alterAmStTg - 1, alterAmStTg must be at
            ' least 1.
            For ct1 = alterAmStTg - 1 To alterRenteneintritt
                retVal(ct1) = faktor1
                If buf_tws(ct1).Year >= rgBerechnungsStichTag.Year Then
                    If maxERHDat.Year > 2008 And buf_sd_versregel = "Beamtenversorgung" Then
                        If buf_tws(ct1).Year >= maxERHDat.Year Then
                            faktor1 *= faktor
                            ' Records the first slot that grew, but only while the value is still
                            ' 0; it is not reset here, so a value from an earlier call stays.
                            If labGehaltsTrendStart = 0 Then labGehaltsTrendStart = ct1
                        End If
                    Else
                        faktor1 *= faktor
                        If labGehaltsTrendStart = 0 Then labGehaltsTrendStart = ct1
                    End If
                End If
            Next

            ' After the loop, ct1 is alterRenteneintritt + 1, so ct1 - 1 is the end-age slot. Its
            ' value is copied to every slot up to 116.
            For altTag = alterRenteneintritt To 116
                retVal(altTag) = retVal(ct1 - 1)
            Next
        End If
        'wenn Technischer Rentner, dann kein Endaltersniveau => kein Aufzinsung
        If rgGhTechnRentner Then
            labGehaltsTrendFaktor65 = retVal(alterRenteneintritt)
        Else
            labGehaltsTrendFaktor65 = retVal(buf_Altersrente_ab)
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' TORLALIN accrual by age. Ages whose anniversary year is up to the valuation year get 1;
    ''' later ages get service to the valuation date over service to that age. Example: entry at 30
    ''' and valuation at 40 give 10 / 20 = 0.5 at age 50. Former actives get 1 in slots 1 to 115,
    ''' and slot 0 stays 0.
    ''' </summary>
    Friend Function mntelVektorDegressivTORLALIN(ByVal buf_eintritt As Date, ByVal buf_gebdat As Date, ByVal buf_Altersrente_ab As Integer, ByVal personenGruppe As String, ByVal berechnungsstichtag As Date) As Double()

        Dim buf_Altersrente_ab_y As Integer = buf_gebdat.Year, ct1 As Integer
        Dim mntel(117) As Double, tws(117) As String
        Dim st As Date 'Startdat
        Dim startAlter, endeAlter, altTB As Integer
        Dim startAlterMntel As Integer

        ' The group is read from buf_sd_dv.
        If buf_sd_dv = "ehem. Aktive(r)" Then
            For ct1 = 1 To 115
                mntel(ct1) = 1
            Next
            Return mntel
        End If

        st = getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat)

        ' Date strings use the entry date's day and month with the slot's year, falling back to
        ' 28.02. when the result is not a valid date.
        For ct1 = 1 To 115 'Gültiges arb.verhältnis
            tws(ct1) = buf_eintritt.ToString.Substring(0, 6) & Format(buf_Altersrente_ab_y + ct1, "0000")
            If Not IsDate(tws(ct1)) Then tws(ct1) = "28.02." & Format(buf_Altersrente_ab_y + ct1, "0000")
            mntel(ct1) = 0
        Next

        ' startAlter and endeAlter are ages from F_AlterVT at entry and at the valuation date, so
        ' att is the years served by then. endeAlter is reused inside the loop.
        startAlter = F_AlterVT(buf_gebdat, buf_eintritt)
        endeAlter = F_AlterVT(buf_gebdat, berechnungsstichtag)
        altTB = glob_z
        Dim att As Integer = endeAlter - startAlter
        'start ab halber lebenszeit' wenn versorgung (Annahme - alle attr
        'ab ct1>10 - immer nur bei NVO! (diff1 -> diff)

        For ct1 = 10 To 115
            ' The factor is stored at the age F_AlterVT returns for this slot's date, not at ct1.
            endeAlter = F_AlterVT(buf_gebdat, CDate(tws(ct1)))

            startAlterMntel = CDate(tws(ct1)).Year
            If startAlterMntel <= berechnungsstichtag.Year Then
                mntel(endeAlter) = 1
            End If
            If startAlterMntel > berechnungsstichtag.Year Then
                ' The divisor is the years from entry to that age, so the share shrinks as the age
                ' grows.
                mntel(endeAlter) = att / (endeAlter - startAlter)
            End If
            If startAlterMntel > DateAdd(DateInterval.Year, buf_Altersrente_ab, buf_gebdat).Year Then
            End If
        Next

        Return mntel
    End Function
    ''' <summary>
    ''' Returns 118 degressive factors by age. Slots up to the age at the valuation date get 1;
    ''' later ages up to buf_Altersrente_ab get years served at that date over years served by that
    ''' age; slots after that, up to rgEndRentner, get 0.
    ''' </summary>
    Friend Function mntelVektorDegressivJ(ByVal buf_gebdat As Date, ByVal buf_Altersrente_ab As Integer, ByVal personenGruppe As String, ByVal berechnungsStichTagYear As Integer, ByVal startDatum As Date) As Double()

        Dim buf_Altersrente_ab_y As Integer = buf_gebdat.Year, ct1 As Integer
        Dim endeAktivTJ As Boolean = False
        Dim mntel_i As Integer
        Dim mntel(117) As Double, tws(117) As String
        Dim st As Date 'Startdat
        Dim startAlter, endeAlter, altTB As Integer
        Dim startAlterMntel As Integer

        ' Former actives already pro-rated get 1 in slots 1 to 115, with slot 0 left at 0.
        ' Otherwise, when the valuation year is after the leaving year, the leaving date replaces
        ' the valuation date, so accrual stops there.
        If buf_sd_dv = "ehem. Aktive(r)" Then
            If bufEhemAktSchonRatierlich Then
                For ct1 = 1 To 115
                    mntel(ct1) = 1
                Next
                Return mntel
            Else
                If berechnungsStichTagYear > CDate(buf_sd_abgdat).Year Then
                    st = buf_sd_abgdat
                    endeAktivTJ = True
                Else
                    ' The valuation date is rebuilt in the given year with rgBerechnungsStichTag's
                    ' month and day.
                    st = DateSerial(berechnungsStichTagYear, rgBerechnungsStichTag.Month, rgBerechnungsStichTag.Day)
                End If
            End If
        Else
            st = DateSerial(berechnungsStichTagYear, rgBerechnungsStichTag.Month, rgBerechnungsStichTag.Day)
        End If

        altTB = F_AlterVT(buf_gebdat, st)
        startAlter = F_AlterVT(buf_gebdat, startDatum)
        ' mntel_i is the service one age past altTB and grows by one per slot, while att stays
        ' fixed.
        mntel_i = altTB - startAlter + 1 '12/2019 +1 für FBV

        Dim att As Integer = altTB - startAlter
        'start ab halber lebenszeit' wenn versorgung (Annahme - alle attr
        'ab ct1>10 - immer nur bei NVO! (diff1 -> diff)

        For ct1 = 0 To altTB
            mntel(ct1) = 1
        Next
        ' Example: startAlter 30 and altTB 40 give att 10, so slot 41 is 10 / 11, slot 42 is 10 /
        ' 12 and slot 65 is 10 / 35. The / operator divides as Double, so these are not truncated.
        ' With att 0, every slot after altTB is 0.
        For ct1 = altTB + 1 To buf_Altersrente_ab
            mntel(ct1) = att / mntel_i
            mntel_i += 1
        Next

        ' Slots past the retirement age are cleared up to rgEndRentner; slots beyond it keep their
        ' default 0.
        For ct1 = buf_Altersrente_ab + 1 To rgEndRentner
            mntel(ct1) = 0
        Next
        Return mntel
    End Function
    ''' <summary>
    ''' Returns 118 factors for the CSC methods, built backwards from one age past
    ''' buf_Altersrente_ab. Years up to the valuation year get 1, and each later year gets 1 over a
    ''' divisor that falls by one per step.
    ''' </summary>
    Friend Function mntelVektorCSCJ(ByVal buf_gebdat As Date, ByVal buf_Altersrente_ab As Integer, ByVal personenGruppe As String, ByVal berechnungsStichTagYear As Integer, ByVal startDatum As Date) As Double()

        Dim buf_Altersrente_ab_y As Integer = buf_gebdat.Year, ct1 As Integer, ct2 As Integer
        Dim endeAktivTJ As Boolean = False
        Dim mntel_i As Integer
        Dim mntel(117) As Double, tws(117) As String
        Dim st As Date 'Startdat
        Dim startAlter, endeAlter As Integer
        Dim startAlterMntel As Integer
        Dim aktivAltersEintritt As Integer
        Dim mntelTeiler As Single

        ' Every group other than Aktive(r) gets an all-zero vector.
        Select Case personenGruppe
            Case "Aktive(r)"

            Case Else
                'keine CSC außer für aktive
                Return mntel
        End Select

        st = DateSerial(berechnungsStichTagYear, rgBerechnungsStichTag.Month, rgBerechnungsStichTag.Day)
        startAlter = F_AlterVT(buf_gebdat, startDatum)
        ' endeAlter is F_AlterVT from startDatum to ultimo of the date buf_Altersrente_ab years
        ' after birth, plus 1. It is the first divisor used.
        endeAlter = F_AlterVT(startDatum, ultimo(DateAdd("yyyy", buf_Altersrente_ab, buf_gebdat)))
        endeAlter += 1
        ' Date strings cover only startAlter - 1 to buf_Altersrente_ab + 1, so startAlter must be
        ' at least 1.
        For ct1 = startAlter - 1 To buf_Altersrente_ab + 1
            tws(ct1) = startDatum.ToString.Substring(0, 6) & Format(buf_Altersrente_ab_y + ct1, "0000")
            If Not IsDate(tws(ct1)) Then tws(ct1) = "28.02." & Format(buf_Altersrente_ab_y + ct1, "0000")
            mntel(ct1) = 0
        Next

        ct2 = 1
        For ct1 = buf_Altersrente_ab + 1 To startAlter - 1 Step -1

            startAlterMntel = CDate(tws(ct1)).Year
            If startAlterMntel <= st.Year Then
                mntel(ct1) = 1
            End If
            If startAlterMntel > st.Year Then
                ' Full accrual when st.Year plus ct2 equals startDatum's year. A zero divisor
                ' gives 0 instead of a division.
                If st.Year + ct2 - startDatum.Year = 0 Then
                    mntel(ct1) = 1
                Else
                    If endeAlter = 0 Then
                        mntel(ct1) = 0
                    Else
                        mntel(ct1) = 1 / endeAlter
                    End If
                End If
                endeAlter -= 1
                ct2 += 1
            End If

            ' mntelTeiler keeps the factor at buf_Altersrente_ab for use in later slots.
            If ct1 = buf_Altersrente_ab Then
                mntelTeiler = mntel(ct1)
            End If

            ' Slots whose year is after the year reached at buf_Altersrente_ab are overwritten.
            ' endeAktivTJ stays False in this method, so they get 1.
            If startAlterMntel > DateAdd(DateInterval.Year, buf_Altersrente_ab, buf_gebdat).Year Then
                If endeAktivTJ Then
                    mntel(ct1) = mntelTeiler
                Else
                    mntel(ct1) = 1
                End If
            End If
        Next

        ' Outside Beamtenversorgung, a not yet pro-rated former active in buf_sd_dv gets
        ' mntelTeiler in slots 10 to 115 whose date is on or after the leaving date.
        Select Case buf_sd_versregel
            Case "Beamtenversorgung"

            Case Else
                If buf_sd_dv = "ehem. Aktive(r)" Then
                    If bufEhemAktSchonRatierlich = False Then 'degressiv aktiv -> aktive Vers.Ansp. nur ratieren in Bezug auf ehem. Aktive
                        For ct1 = 10 To 115 'für ehemalige Aktive kein CSC ab abg.Dat
                            If CDate(tws(ct1)) >= CDate(buf_sd_abgdat) Then
                                mntel(ct1) = mntelTeiler
                            End If
                        Next
                    End If
                End If
        End Select
        Return mntel
    End Function
    ''' <summary>
    ''' Works on the first rxi snapshot. Degressive and CSC methods return getDegrMNtel, optionally
    ''' times the salary trend. TORLALIN builds the vector from row vektorArt of buf_vek. Any other
    ''' method, or a vektorArt outside 0 to 4, returns Nothing.
    ''' </summary>
    Friend Function handleDegrMNtel(ByVal vektorArt As Integer, ByVal berechnungsStichTag As Date, ByVal alter As Integer) As Double()
        Dim sonder As Single
        Dim mntel() As Double
        Dim GH() As Decimal

        Select Case rgPUCBewertung
            Case PUC.degressiv, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                mntel = getDegrMNtel(berechnungsStichTag, alter)

                ' And binds tighter than Or, so the trend applies for isBeamtenVersorgung, for
                ' isDynamik, or for isKapital with rgGhKap. AndAlso skips these tests when
                ' rgGehaltsTrend is not positive.
                If rgGehaltsTrend > 0 AndAlso (isBeamtenVersorgung Or isDynamik Or rgGhKap And isKapital) Then
                    ' baustein.rente and baustein.ATZ always take the trend; baustein.jubi takes
                    ' it only with rgGhJubi outside Beamtenversorgung; other parts are left
                    ' without it. GH starts at alter and ends at the module's buf_Altersrente_ab,
                    ' and it scales slots 0 to 116 only.
                    Select Case berechnung
                        Case baustein.rente, baustein.ATZ '21.08.2020
                            'Wenn Trend vor Rentenbeginn (unabhängig von Startjahr?)
                            GH = gehaltsTrendVektor(alter, buf_Altersrente_ab)
                            Dim ct99 As Integer
                            For ct99 = 0 To 116
                                mntel(ct99) *= GH(ct99)
                            Next
                        Case baustein.jubi
                            If rgGhJubi And Not isBeamtenVersorgung Then
                                GH = gehaltsTrendVektor(alter, buf_Altersrente_ab)
                                Dim ct99 As Integer
                                For ct99 = 0 To 116
                                    mntel(ct99) *= GH(ct99)
                                Next
                            End If
                    End Select
                End If
                Return mntel
            Case PUC.TORLALIN
                Select Case vektorArt
                    Case 0 '@Ges.aB
                        ' The payment from handleSonderzahlungPA at buf_Altersrente_ab is scaled
                        ' by the accrual at that age; for example, a payment of 1200 and accrual
                        ' 0.5 give 600. Outside NVO, slots 0 to 115 all get that one amount times
                        ' bufAnhebungLebenserwartung, replacing the age pattern. With isNVO, the
                        ' bare accrual vector is returned.
                        sonder = (handleSonderzahlungPA(buf_vek(0, buf_Altersrente_ab) * buf_arbasiswert * buf_anz_renten / 100))
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        sonder = sonder * mntel(buf_Altersrente_ab)

                        If Not isNVO Then
                            For i099 As Integer = 0 To 115
                                mntel(i099) = sonder * bufAnhebungLebenserwartung
                            Next
                        End If

                        Return mntel
                    Case 1 '@Ges AH
                        ' Cases 1 to 4 scale each slot's accrual by the payment for that age,
                        ' taken from row vektorArt of buf_vek and its matching base value.
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(1, i099) * buf_arhbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 2 '@Ges IR
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(2, i099) * buf_irbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 3 '@Ges IRH
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(3, i099) * buf_irhbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 4 '@Ges HR
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(4, i099) * buf_hrbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                End Select
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Same logic as handleDegrMNtel, but the degressive and CSC branch uses the second rxi
    ''' snapshot through getDegrMNtel2, so prepareDegrMntel2 must run first.
    ''' </summary>
    Friend Function handleDegrMNtel2(ByVal vektorArt As Integer, ByVal berechnungsStichTag As Date, ByVal alter As Integer) As Double()
        Dim sonder As Single
        Dim mntel() As Double
        Dim GH() As Decimal

        Select Case rgPUCBewertung
            Case PUC.degressiv, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                mntel = getDegrMNtel2(berechnungsStichTag, alter)

                If rgGehaltsTrend > 0 AndAlso (isBeamtenVersorgung Or isDynamik Or rgGhKap And isKapital) Then
                    Select Case berechnung
                        Case baustein.rente, baustein.ATZ '21.08.2020
                            'Wenn Trend vor Rentenbeginn (unabhängig von Startjahr?)
                            GH = gehaltsTrendVektor(alter, buf_Altersrente_ab)
                            Dim ct99 As Integer
                            For ct99 = 0 To 116
                                mntel(ct99) *= GH(ct99)
                            Next
                        Case baustein.jubi
                            If rgGhJubi And Not isBeamtenVersorgung Then
                                GH = gehaltsTrendVektor(alter, buf_Altersrente_ab)
                                Dim ct99 As Integer
                                For ct99 = 0 To 116
                                    mntel(ct99) *= GH(ct99)
                                Next
                            End If
                    End Select
                End If
                Return mntel
            Case PUC.TORLALIN
                Select Case vektorArt
                    Case 0 '@Ges.aB
                        sonder = (handleSonderzahlungPA(buf_vek(0, buf_Altersrente_ab) * buf_arbasiswert * buf_anz_renten / 100))
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        sonder = sonder * mntel(buf_Altersrente_ab)

                        If Not isNVO Then
                            For i099 As Integer = 0 To 115
                                mntel(i099) = sonder * bufAnhebungLebenserwartung
                            Next
                        End If

                        Return mntel
                    Case 1 '@Ges AH
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(1, i099) * buf_arhbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 2 '@Ges IR
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(2, i099) * buf_irbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 3 '@Ges IRH
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(3, i099) * buf_irhbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 4 '@Ges HR
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(4, i099) * buf_hrbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                End Select
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Same logic as handleDegrMNtel, but the degressive and CSC branch uses the third rxi snapshot
    ''' through getDegrMNtel3, so prepareDegrMntel3 must run first.
    ''' </summary>
    Friend Function handleDegrMNtel3(ByVal vektorArt As Integer, ByVal berechnungsStichTag As Date, ByVal alter As Integer) As Double()
        Dim sonder As Single
        Dim mntel() As Double
        Dim GH() As Decimal

        Select Case rgPUCBewertung
            Case PUC.degressiv, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                mntel = getDegrMNtel3(berechnungsStichTag, alter)

                If rgGehaltsTrend > 0 AndAlso (isBeamtenVersorgung Or isDynamik Or rgGhKap And isKapital) Then
                    Select Case berechnung
                        Case baustein.rente, baustein.ATZ '21.08.2020
                            'Wenn Trend vor Rentenbeginn (unabhängig von Startjahr?)
                            GH = gehaltsTrendVektor(alter, buf_Altersrente_ab)
                            Dim ct99 As Integer
                            For ct99 = 0 To 116
                                mntel(ct99) *= GH(ct99)
                            Next
                        Case baustein.jubi
                            If rgGhJubi And Not isBeamtenVersorgung Then
                                GH = gehaltsTrendVektor(alter, buf_Altersrente_ab)
                                Dim ct99 As Integer
                                For ct99 = 0 To 116
                                    mntel(ct99) *= GH(ct99)
                                Next
                            End If
                    End Select
                End If
                Return mntel
            Case PUC.TORLALIN
                Select Case vektorArt
                    Case 0 '@Ges.aB
                        sonder = (handleSonderzahlungPA(buf_vek(0, buf_Altersrente_ab) * buf_arbasiswert * buf_anz_renten / 100))
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        sonder = sonder * mntel(buf_Altersrente_ab)

                        If Not isNVO Then
                            For i099 As Integer = 0 To 115
                                mntel(i099) = sonder * bufAnhebungLebenserwartung
                            Next
                        End If

                        Return mntel
                    Case 1 '@Ges AH
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(1, i099) * buf_arhbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 2 '@Ges IR
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(2, i099) * buf_irbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 3 '@Ges IRH
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(3, i099) * buf_irhbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                    Case 4 '@Ges HR
                        mntel = mntelVektorDegressivTORLALIN(buf_eintritt, buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag)
                        For i099 As Integer = 0 To 115
                            mntel(i099) *= handleSonderzahlungPA(buf_vek(4, i099) * buf_hrbasiswert * buf_anz_renten / 100)
                        Next
                        Return mntel
                End Select
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds degressive or CSC factors for the valuation year, starting from startDatDegressiv,
    ''' then multiplies slots 0 to 115 by rxiBck; slots 116 and 117 keep the raw factor.
    ''' prepareDegrMntel must have run with rgDegressiv set.
    ''' </summary>
    Private Function getDegrMNtel(ByVal berechnungsStichTag As Date, ByVal alter As Integer) As Double()
        Dim mntel() As Double = Nothing

        Select Case rgPUCBewertung
            Case PUC.degressiv, PUC.degressivAbZusage
                mntel = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag.Year, startDatDegressiv)
            Case PUC.CSCEintritt, PUC.CSCZusage
                mntel = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag.Year, startDatDegressiv)
            'StartDatum: weiter vorn; b.I.: voller Rbs ab normalem Rbf
            Case Else
                ' Any other method shows an error box and returns Nothing before rxiBck is read.
                ' handleDegrMNtel only calls here for the four methods handled above.
                MsgBox("Fehler: kein degressives Verfahren", MsgBoxStyle.Critical, "NORRERIO Pensionsrückstellung")
                Return mntel
        End Select

        For i099 As Integer = 0 To 115
            mntel(i099) *= rxiBck(i099)
        Next

        Return mntel
    End Function
    ''' <summary>
    ''' Same as getDegrMNtel, but multiplies by rxiBck2.
    ''' </summary>
    Private Function getDegrMNtel2(ByVal berechnungsStichTag As Date, ByVal alter As Integer) As Double()
        Dim mntel() As Double = Nothing

        Select Case rgPUCBewertung
            Case PUC.degressiv, PUC.degressivAbZusage
                mntel = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag.Year, startDatDegressiv)
            Case PUC.CSCEintritt, PUC.CSCZusage
                mntel = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag.Year, startDatDegressiv)
            'StartDatum: weiter vorn; b.I.: voller Rbs ab normalem Rbf
            Case Else
                MsgBox("Fehler: kein degressives Verfahren", MsgBoxStyle.Critical, "NORRERIO Pensionsrückstellung")
                Return mntel
        End Select

        For i099 As Integer = 0 To 115
            mntel(i099) *= rxiBck2(i099)
        Next

        Return mntel
    End Function
    ''' <summary>
    ''' Same as getDegrMNtel, but multiplies by rxiBck3.
    ''' </summary>
    Private Function getDegrMNtel3(ByVal berechnungsStichTag As Date, ByVal alter As Integer) As Double()
        Dim mntel() As Double = Nothing

        Select Case rgPUCBewertung
            Case PUC.degressiv, PUC.degressivAbZusage
                mntel = mntelVektorDegressivJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag.Year, startDatDegressiv)
            Case PUC.CSCEintritt, PUC.CSCZusage
                mntel = mntelVektorCSCJ(buf_gebdat, buf_Altersrente_ab, buf_sd_dv, berechnungsStichTag.Year, startDatDegressiv)
            'StartDatum: weiter vorn; b.I.: voller Rbs ab normalem Rbf
            Case Else
                MsgBox("Fehler: kein degressives Verfahren", MsgBoxStyle.Critical, "NORRERIO Pensionsrückstellung")
                Return mntel
        End Select

        For i099 As Integer = 0 To 115
            mntel(i099) *= rxiBck3(i099)
        Next

        Return mntel
    End Function

    ''' <summary>
    ''' Returns 118 factors using days rather than whole years. Years up to the valuation year get
    ''' 1; each later year gets days served at the valuation date over days served one, two or more
    ''' years later. Years after the retirement year get 1, or the factor at buf_Altersrente_ab.
    ''' </summary>
    Friend Function mntelVektorDegressiv(ByVal buf_eintritt As Date, ByVal buf_gebdat As Date, ByVal buf_Altersrente_ab As Integer, ByVal personenGruppe As String, ByVal berechnungsStichTag As Date) As Double()

        Dim buf_Altersrente_ab_y As Integer = buf_gebdat.Year, ct1 As Integer, ct2 As Integer
        Dim endeAktivTJ As Boolean = False
        Dim mntel_i As Integer
        Dim mntel(117) As Double, tws(117) As String
        Dim st As Date 'Startdat
        Dim startAlter, endeAlter As Integer
        Dim startAlterMntel As Integer

        ' For not yet pro-rated former actives, once the valuation year is past the leaving year,
        ' the valuation date is moved back to the leaving date. endeAktivTJ then makes
        ' post-retirement slots keep the factor at retirement age.
        If buf_sd_dv = "ehem. Aktive(r)" Then
            If bufEhemAktSchonRatierlich Then
                For ct1 = 1 To 115
                    mntel(ct1) = 1
                Next
                Return mntel
            Else
                If berechnungsStichTag.Year > CDate(buf_sd_abgdat).Year Then
                    berechnungsStichTag = buf_sd_abgdat
                    endeAktivTJ = True
                End If
            End If
        End If

        st = getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat)

        For ct1 = 0 To 115 'Gültiges arb.verhältnis
            tws(ct1) = buf_eintritt.ToString.Substring(0, 6) & Format(buf_Altersrente_ab_y + ct1, "0000")
            If Not IsDate(tws(ct1)) Then tws(ct1) = "28.02." & Format(buf_Altersrente_ab_y + ct1, "0000")
            mntel(ct1) = 0
        Next

        Dim att As Single
        Dim startY As Integer
        Dim endY As Single
        Dim mntelTeiler As Single

        startY = 1 '01.06.2021 -> +1
        ' endY is the fixed numerator: days from entry to the valuation date. startY counts the
        ' later years.
        endY = DateDiff(DateInterval.Day, buf_eintritt, berechnungsStichTag, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

        For ct1 = 0 To 115
            startAlterMntel = CDate(tws(ct1)).Year
            If startAlterMntel <= berechnungsStichTag.Year Then
                mntel(ct1) = 1
            End If
            If startAlterMntel > berechnungsStichTag.Year Then
                ' Full accrual when the entry year equals the valuation year plus startY.
                ' Otherwise, for example, entry 01.01.2010 and valuation 31.12.2019 give endY 3651
                ' and, one year on, 3651 + 366 = 4017 days, so the first later slot is about
                ' 0.909.
                If berechnungsStichTag.Year + startY - buf_eintritt.Year = 0 Then
                    mntel(ct1) = 1
                Else
                    mntel(ct1) = (endY / DateDiff(DateInterval.Day, buf_eintritt, DateAdd(DateInterval.Year, startY, berechnungsStichTag), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) 'Altersrente ermäßigt ab 65
                End If
                startY += 1
            End If

            ' mntelTeiler keeps the factor at buf_Altersrente_ab. Slots whose year is after the
            ' year reached at that age get it when endeAktivTJ is set, and 1 otherwise.
            If ct1 = buf_Altersrente_ab Then
                mntelTeiler = mntel(ct1)
            End If

            If startAlterMntel > DateAdd(DateInterval.Year, buf_Altersrente_ab, buf_gebdat).Year Then
                If endeAktivTJ Then
                    mntel(ct1) = mntelTeiler
                Else
                    mntel(ct1) = 1
                End If
            End If
        Next

        Return mntel
    End Function
End Module
