' Builds yearly pension-percentage vectors for one person from module and global state, indexed by
' year steps on an annual date grid that the build functions write into buf_vdat.
' build_beamtenvektoren finds a credited start date that is never earlier than a floor date
' (birth, or birth plus 17 years, depending on state and table date) and an age at the reference
' date, then passes them to FNN_PKBea. FNN_PKBea combines accrual scales, early-retirement
' reductions, stage factors and a minimum provision. The two BAZ builders fill the date grid
' first, because FNN_PKBaz and FNN_PKBazSachsen count years in office from it, then raise entries
' to the FNN_PKBea vector where that is higher. vekToDataRow and textMatrix copy a shown grid into
' a DataTable.
Imports System.Text

Module BeamtenVektor
    ''' <summary>
    ''' Replaced by a new StringBuilder on each FNN_PKBea call, which appends the rounded value at
    ''' the end-of-service index when the minimum provision is applied.
    ''' </summary>
    Friend vektorDescriptor As StringBuilder
    ''' <summary>
    ''' Age up to which FNN_PKBea credits two thirds of the remaining years in the current accrual
    ''' scale.
    ''' </summary>
    Private Const rgZurechnungsAlter As Integer = 60
    Friend buf_isBeamterAufZeit As Boolean
    ''' <summary>
    ''' Start of the office-year count in FNN_PKBaz; grid dates before it stay 0, so it must be set
    ''' before build_beamtenvektorenBAZ runs.
    ''' </summary>
    Friend buf_Wahldatum As DateTime
    ''' <summary>
    ''' Returns the 76-entry vector from FNN_PKBea, then rewrites rows 0, 2, 4 and 5 of buf_vdat
    ''' with 117 yearly dates, so the grid is fresh for later readers but not for FNN_PKBea itself.
    ''' </summary>
    Friend Function build_beamtenvektoren(ByVal anrbeg As DateTime, ByVal ktab() As Double, ByVal buf_kuerzungsfaktor As Double, ByVal buf_kuerzErrechnen As Boolean, ByVal leaveOpen As Boolean) As Double()

        Dim geb17 As DateTime
        Dim anrbeg2 As DateTime
        Dim XArB As Single
        Dim i As Integer
        Dim tag As Integer
        Dim monat As Integer
        Dim jahr As Integer

        ' Age at the reference date, clamped to the range 12 to rgEndRentner; for example a
        ' computed age of 10 becomes 12.
        Dim xm As Double = PrAllg.maximum(12, PrAllg.minimum2(rgEndRentner, vmb.f_Alter(buf_gebdat, rgBerechnungsStichTag, "G")))
        ' Chooses the floor date for the credited start: most states use birth plus 17 years for
        ' older tables and plain birth from a cut-off table date on; some also depend on the
        ' commitment year.
        Select Case _modBundesland.clsbundesland.name()
            Case PrConst.bundesLand(0), PrConst.bundesLand(2), PrConst.bundesLand(5), PrConst.bundesLand(4), PrConst.bundesLand(13), PrConst.bundesLand(16), PrConst.bundesLand(17)
                If (systemTabellen.rgBesTab.zum.Year < 2017) Then
                    geb17 = DateAdd("yyyy", 17, buf_gebdat)
                Else
                    geb17 = buf_gebdat
                End If
            Case PrConst.bundesLand(1)
                If (systemTabellen.rgBesTab.zum.Year < 2011) Then
                    geb17 = DateAdd("yyyy", 17, buf_gebdat)
                ElseIf CDate(buf_sd_zusdat).Year < 2011 Then
                    geb17 = DateAdd("yyyy", 17, buf_gebdat)
                Else
                    geb17 = buf_gebdat
                End If
            Case PrConst.bundesLand(7)
                If (systemTabellen.rgBesTab.zum.Year > 2013) Then
                    If CDate(buf_sd_zusdat).Year < 1999 Then
                        geb17 = DateAdd("yyyy", 17, buf_gebdat)
                    Else
                        geb17 = buf_gebdat
                    End If
                Else
                    geb17 = DateAdd("yyyy", 17, buf_gebdat)
                End If
            Case PrConst.bundesLand(9)
                If (systemTabellen.rgBesTab.zum.Year > 2014) Then
                    geb17 = buf_gebdat
                Else
                    geb17 = DateAdd("yyyy", 17, buf_gebdat)
                End If
            Case PrConst.bundesLand(10)
                ' This state compares the full table date, so a table dated 30.06.2016 still uses
                ' the age-17 floor.
                If (systemTabellen.rgBesTab.zum >= CDate("01.07.2016")) Then
                    geb17 = buf_gebdat
                Else
                    geb17 = DateAdd("yyyy", 17, buf_gebdat)
                End If
            Case PrConst.bundesLand(11)
                If (systemTabellen.rgBesTab.zum.Year > 2013) Then
                    geb17 = buf_gebdat
                Else
                    geb17 = DateAdd("yyyy", 17, buf_gebdat)
                End If

            ' States not listed always use birth plus 17 years.
            Case Else
                geb17 = DateAdd("yyyy", 17, buf_gebdat)
        End Select


        ' A start date earlier than the floor is lifted to it, so XArB is never below the floor
        ' age (17 when the +17 floor applies).
        anrbeg2 = vma.fn_anrbeg(anrbeg, buf_eintritt, buf_sd_zusdat)
        If anrbeg2 < geb17 Then anrbeg2 = geb17

        XArB = vmb.f_Alter(buf_gebdat, anrbeg2, "G")

        ' FNN_PKBea reads the clamped xm and the floored start, not the raw anrbeg argument.
        build_beamtenvektoren = FNN_PKBea(XArB, xm, rgBerechnungsStichTag, anrbeg2, geb17, ktab, buf_kuerzungsfaktor, buf_kuerzErrechnen, systemTabellen.rgBesTab, leaveOpen, rgMindestVersorgungBeachten)

        ' Falls back to 31 December when no reference date is available; the grid dates use this
        ' day and month.
        If IsDate(rgBerechnungsStichTag) Then
            tag = rgBerechnungsStichTag.Day
            monat = rgBerechnungsStichTag.Month
        Else
            tag = 31
            monat = 12
        End If
        If IsDate(buf_gebdat) Then
            ' Strict comparison: born 15.08.1960 with reference day 30.06 gives 15.08.1960 >
            ' 30.06.1960, so the grid starts at 30.06.1961; born 15.08.1960 with 31.12 starts at
            ' 31.12.1960.
            If buf_gebdat > DateSerial(buf_gebdat.Year, monat, tag) Then
                jahr = buf_gebdat.Year + 1
            Else
                jahr = buf_gebdat.Year
            End If
        Else
            jahr = 0
        End If
        ' Entry i holds the reference day in year jahr + i; DateSerial rolls an invalid day such
        ' as 29 February into March in non-leap years.
        For i = 0 To 116
            buf_vdat(0, i) = Format(DateSerial(jahr + i, monat, tag), "dd.MM.yyyy")
            buf_vdat(2, i) = buf_vdat(0, i)
            buf_vdat(4, i) = buf_vdat(0, i)
            buf_vdat(5, i) = buf_vdat(0, i)
        Next
    End Function
    ''' <summary>
    ''' Unlike build_beamtenvektoren, always uses the birth-plus-17 floor and fills the date grid
    ''' before computing, because FNN_PKBaz reads buf_vdat.
    ''' </summary>
    Friend Function build_beamtenvektorenBAZ(ByVal buf_arbasiswert As Double, ByVal anrbeg As DateTime, ByVal ktab() As Double, ByVal leaveOpen As Boolean, ByVal mitVergleich As Boolean) As Double(,)

        Dim geb17 As DateTime
        Dim anrbeg2 As DateTime
        Dim XArB As Single
        Dim i As Integer
        Dim tag As Integer
        Dim monat As Integer
        Dim jahr As Integer

        Dim xm As Double = PrAllg.maximum(12, PrAllg.minimum2(rgEndRentner, vmb.f_Alter(buf_gebdat, rgBerechnungsStichTag, "G")))

        geb17 = DateAdd("yyyy", 17, buf_gebdat)

        anrbeg2 = vma.fn_anrbeg(anrbeg, buf_eintritt, buf_sd_zusdat)
        If anrbeg2 < geb17 Then anrbeg2 = geb17

        XArB = vmb.f_Alter(buf_gebdat, anrbeg2, "G")
        If IsDate(rgBerechnungsStichTag) Then
            tag = rgBerechnungsStichTag.Day
            monat = rgBerechnungsStichTag.Month
        Else
            tag = 31
            monat = 12
        End If
        If IsDate(buf_gebdat) Then
            ' Uses >= where build_beamtenvektoren uses >, so a birthday equal to the reference day
            ' and month starts the grid one year later here.
            If buf_gebdat >= DateSerial(buf_gebdat.Year, monat, tag) Then
                jahr = buf_gebdat.Year + 1
            Else
                jahr = buf_gebdat.Year
            End If
        Else
            jahr = 0
        End If
        ' Must run before FNN_PKBaz, which returns Nothing when the first grid entry is not a
        ' date.
        For i = 0 To 116
            buf_vdat(0, i) = Format(DateSerial(jahr + i, monat, tag), "dd.MM.yyyy")
            buf_vdat(2, i) = buf_vdat(0, i)
            buf_vdat(4, i) = buf_vdat(0, i)
            buf_vdat(5, i) = buf_vdat(0, i)
        Next
        build_beamtenvektorenBAZ = FNN_PKBaz(buf_arbasiswert, XArB, xm, rgBerechnungsStichTag, anrbeg2, geb17, ktab, leaveOpen, mitVergleich)

    End Function
    ''' <summary>
    ''' Counts years on the date grid from buf_Wahldatum to one year after the end of office and
    ''' assigns a stepped rate per year, copies it into rows 0 to 5 of a 9-row matrix, and when
    ''' mitVergleich is set raises entries to the FNN_PKBea vector. Rows 6 to 8 and column 116
    ''' remain 0.
    ''' </summary>
    Private Function FNN_PKBaz(ByVal buf_arbasiswert As Double, ByVal XArB As Double, ByVal xm As Double, ByVal stichtag As DateTime, ByVal anrbeg As DateTime, ByVal geb17 As DateTime, ByVal ktab() As Double, ByVal leaveOpen As Boolean, ByVal mitVergleich As Boolean) As Double(,)
        Dim w As Double
        Dim varge As Boolean
        Dim plus3 As Boolean
        Dim Vekaktiv() As Double
        Dim Vektor(,) As Double
        Dim j, i, iEndeAmtszeit As Integer
        Dim maxBAZ, bazSteigerung As Single
        Dim buf_datum As DateTime
        Vektor = New Double(8, 116) {}
        ReDim Vekaktiv(116)
        varge = False
        ' An empty end-of-office date is filled from the retirement-entry date and written back to
        ' the shared field, so later calls see it set.
        If (buf_EndeAmtszeit = "") Then
            buf_EndeAmtszeit = RentenEintritt.getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat)
        End If
        bazSteigerung = _modBundesland.clsbundesland.steigerungBAZ
        maxBAZ = _modBundesland.clsbundesland.maxWertBAZ

        plus3 = True
        iEndeAmtszeit = 0

        If buf_vdat Is Nothing Then
            Return Nothing
        End If
        ' i is still 0 here, so only the first grid date is checked before the loop converts every
        ' entry with CDate.
        If Not IsDate(buf_vdat(0, i)) Then Return Nothing
        For i = 0 To 115
            buf_datum = CDate(buf_vdat(0, i))
            ' Years before buf_Wahldatum keep 0.
            If buf_datum >= buf_Wahldatum Then

                ' Counts years up to one year past the end of office; later years keep the last
                ' rate w.
                If buf_datum <= DateAdd(DateInterval.Year, 1, CDate(buf_EndeAmtszeit)) Then
                    ' iEndeAmtszeit counts office years: counts 0 to 9 give 35, count 10 gives
                    ' basisWert8BAZ plus two steps, and each later year adds one step up to
                    ' maxBAZ; e.g. if counting starts at index 40, indices 40 to 49 are 35 and
                    ' index 51 is minimum of maxBAZ and index 50 plus one step.
                    Select Case iEndeAmtszeit
                        Case 10
                            w = _modBundesland.clsbundesland.basisWert8BAZ + 2 * bazSteigerung
                            Vekaktiv(i) = w
                        Case Is > 10
                            w = PrAllg.minimum2(maxBAZ, Vekaktiv(i - 1) + bazSteigerung)
                            Vekaktiv(i) = w
                        Case Else
                            w = 35
                            Vekaktiv(i) = w
                    End Select

                    iEndeAmtszeit = iEndeAmtszeit + 1
                Else
                    ' w still holds the last in-office rate here; if the loop never reached the
                    ' office window, w is 0.
                    Vekaktiv(i) = w
                End If
            End If
        Next

        For i = 0 To 115
            For j = 0 To 5
                Vektor(j, i) = Vekaktiv(i)
            Next
        Next
        ' FNN_PKBea is called with the minimum-provision flag forced to True; its result replaces
        ' Vekaktiv.
        If mitVergleich Then
            Vekaktiv = FNN_PKBea(XArB, xm, stichtag, anrbeg, geb17, ktab, buf_kuerzungsfaktor, buf_kuerzErrechnen, systemTabellen.rgBesTab, leaveOpen, True)
            ' FNN_PKBea returns 76 entries, so only indices 0 to 75 are compared.
            For i = 0 To 75
                For j = 0 To 5
                    If (Vektor(j, i) < Vekaktiv(i)) Then
                        Vektor(j, i) = Vekaktiv(i)
                        varge = True
                    End If
                Next
            Next
        End If
        FNN_PKBaz = Vektor

    End Function
    ''' <summary>
    ''' Returns 76 entries. It picks an old-law or current accrual scale, applies the office-end
    ''' cut-off, reductions before the threshold age, stage adjustment factors and a minimum
    ''' provision. It writes labels, error fields, prognose.aktFaktor and vektorDescriptor along the
    ''' way. On invalid input it returns all zeros.
    ''' </summary>
    Private Function FNN_PKBea(ByVal XArB As Double, ByVal xm As Double, ByVal stichtag As DateTime, ByVal anrbeg As DateTime, ByVal geb17 As DateTime, ByVal ktab() As Double, ByVal buf_kuerzungsfaktor As Double, ByVal buf_kuerzErrechnen As Boolean, ByVal bTab As systemTabellen.BesTab, ByVal leaveOpen As Boolean, ByVal bufMindestVersorgungBeachten As Boolean) As Double()
        Dim stuAnpFab, yatj As Double
        Dim mb1, minWerth As Single
        Dim s, maxMinderung As Double
        Dim ifxVar As Integer
        Dim anpassungen() As DateTime
        Dim mstzAnpFab() As Single = _modBundesland.clsbundesland.getAnpFaktoren()
        Dim mBStel() As Double
        Dim zuzeit1, yat As Double
        Dim iEndeAmtszeit As Integer
        Dim j As Integer
        Dim fK_TZ() As Double
        Dim ie, k1, kNeu, kAlt As Double
        Dim k As Integer
        Dim Vekaktiv19(75), VekaktivVergleichAlt2(75), VekaktivVergleich1(75) As Double
        Dim VekaktivNrw() As Double

        ReDim VekaktivNrw(75)
        ReDim mBStel(8)
        fK_TZ = Nothing

        ' The entry at this index is interpolated and held to the end; it must lie between 1 and
        ' 75 for the indexing below.
        iEndeAmtszeit = getEndAktiv()

        vektorDescriptor = New StringBuilder()
        Dim cvsvor26 As Boolean
        Dim i, ii, gz28 As Integer
        Dim XArB2, buf_alterEnde1991, alag, buf_alterende2001, buf_alterende2002, buf_alterende2003 As Double
        ' A commitment before 1992 selects the old-law scales Vekaktiv19 and VekaktivVergleich1.
        If CDate(buf_sd_zusdat).Year < 1992 Then
            cvsvor26 = True
        Else
            cvsvor26 = False
        End If
        For i = 0 To 75
            VekaktivNrw(i) = 0
        Next
        ' A negative end index returns the zero vector without touching status fields.
        If iEndeAmtszeit < 0 Then

            Return VekaktivNrw

        End If

        ' An age outside 0 to 115 marks the person as failed and returns zeros; a message box
        ' appears only when the person is on screen.
        If xm < 0 Or xm > 115 Then
            If berechenePersonOnScreen Then
                MsgBox("Alter am Stichtag nicht korrekt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If
            buf_berechnungsfehler = True
            buf_sd_status = "Fehler"
            buf_sd_fehler = "Alter am Stichtag nicht korrekt"
            Return VekaktivNrw
        End If
        gz28 = CInt(GZ(xm))
        ' yat is xm minus GZ(xm); it is added to each index i to give the age that the scales
        ' compare against.
        yat = xm - gz28
        ' fK_TZ is built only when tzvariante is not 1, and every later use of fK_TZ sits in a
        ' branch that runs only in that case. A fixed factor fills 116 equal entries; otherwise
        ' fn_K_TZ supplies them.
        If tzvariante <> 1 Then

            If Not buf_kuerzErrechnen Then
                ReDim fK_TZ(115)
                For j = 0 To 115
                    fK_TZ(j) = buf_kuerzungsfaktor
                Next
            Else
                fK_TZ = vmb.fn_K_TZ(vmb.f_Alter(buf_gebdat, f_anrbeg(), "O"), yat, ktab, False, True)
            End If
        End If
        ' With tzvariante 1 fK_TZ stays Nothing and the label is left unchanged.
        If fK_TZ IsNot Nothing Then lab_BE_KTZ = fK_TZ(GZ(xm))

        XArB2 = XArB
        buf_alterEnde1991 = vmb.f_Alter(buf_gebdat, "31.12.1991", "G")

        ' Whole years from the credited start to 31.12.1991 as computed by F_AlterVT, floored at
        ' 0, so a start after 1991 gives 0.
        ie = PrAllg.maximum(0, F_AlterVT(anrbeg, "31.12.1991"))
        ' Old-law scale: k counts service years plus one third of the years left to 55, then 35 up
        ' to 10 years, 2 per year up to 25, and 1 per year after that, capped at 75.
        If cvsvor26 = True Then
            For i = 0 To 75
                Vekaktiv19(i) = 0
            Next
            For i = 0 To 75
                ' Only ages after the credited start and before 75 get a value; the rest stay 0.
                If i + yat > XArB2 + 0.001 AndAlso i + yat < 75 Then
                    ' k is an Integer, so the sum is rounded; e.g. start age 25, yat 0, i = 45: 20
                    ' + 10/3 = 23.33 rounds to 23, giving 35 + 13 * 2 = 61.
                    k = i + yat - XArB2 + PrAllg.maximum(0, (55 - i - yat) / 3)
                    If k <= 10 Then Vekaktiv19(i) = 35
                    If k > 10 AndAlso k <= 25 Then Vekaktiv19(i) = 35 + (k - 10) * 2
                    If k > 25 Then Vekaktiv19(i) = 65 + (k - 25)
                    If tzvariante = 1 Then
                        If (Vekaktiv19(i) > 75) Then Vekaktiv19(i) = 75
                    Else
                        Vekaktiv19(i) = runden(Vekaktiv19(i) * fK_TZ(i), 2)
                        If (Vekaktiv19(i) > 75) Then Vekaktiv19(i) = 75
                    End If

                End If
            Next

            ' fiktive ZRZ bei Ausscheiden vor dem 31.12.91
            k = ie
            ' yatj applies the same scale to the years served by end of 1991; e.g. ie = 12 gives
            ' 35 + 2 * 2 = 39.
            If (k <= 10) Then yatj = 35
            If (k > 10 And k <= 25) Then yatj = 35 + (k - 10) * 2
            If (k > 25) Then yatj = 65 + (k - 25)

            If (tzvariante = 1) Then
                If (yatj > 75) Then yatj = 75
            Else
                ' The part-time factor is taken at the age reached at end of 1991.
                yatj = runden(yatj * fK_TZ(CInt(GZ(buf_alterEnde1991))), 2)
                If (yatj > 75) Then yatj = 75
            End If
        End If

        For i = 0 To 75
            VekaktivVergleichAlt2(i) = 0
        Next
        ' Current scale, used for every commitment: i is an Integer, so the start age is rounded;
        ' entries below the start stay 0.
        For i = XArB2 To 75
            ' Service years plus two thirds of the years left to age 60, rounded to 2 places and
            ' times 1.875 per year, floored at 35. For example, start 25, yat 0: i = 45 gives 30
            ' years, which is 56.25. i = 55 gives 33.33, which is 62.49. i = 65 gives 40, which
            ' reaches 75.
            k1 = i + yat - XArB2 + PrAllg.maximum(0, (rgZurechnungsAlter - i - yat) * 2 / 3)
            kAlt = runden(k1, 2)
            VekaktivVergleichAlt2(i) = kAlt * 1.875
            If VekaktivVergleichAlt2(i) < 35 Then VekaktivVergleichAlt2(i) = 35
            If tzvariante = 1 Then
                If (VekaktivVergleichAlt2(i) > 75) Then VekaktivVergleichAlt2(i) = 75
            Else
                VekaktivVergleichAlt2(i) = runden(VekaktivVergleichAlt2(i) * fK_TZ(i), 2)
                If (VekaktivVergleichAlt2(i) > 75) Then VekaktivVergleichAlt2(i) = 75
            End If
            VekaktivVergleichAlt2(i) = runden(VekaktivVergleichAlt2(i), 2)

        Next

        ' Transitional scale for old-law commitments: up to the age at end of 1991 it copies
        ' Vekaktiv19, and afterwards it adds the later years to the frozen yatj.
        If cvsvor26 Then
            For i = 0 To 75
                VekaktivVergleich1(i) = 0
            Next

            For i = 0 To 75
                If (i + yat) <= buf_alterEnde1991 Then
                    VekaktivVergleich1(i) = Vekaktiv19(i)
                ElseIf (i + yat) <= 75 Then
                    ' Years after 1991 plus one third of the years left to 55, rounded to 2
                    ' places.
                    k1 = i + yat - buf_alterEnde1991 + PrAllg.maximum(0, (55 - i - yat) / 3)
                    kNeu = runden(k1, 2)

                    If tzvariante = 1 Then
                        If (ie >= 10) Then VekaktivVergleich1(i) = yatj + kNeu
                        ' With fewer than 10 years by 1991, the first 10 - ie later years add
                        ' nothing; e.g. ie = 6 and kNeu = 8 adds 4.
                        If (ie < 10) Then VekaktivVergleich1(i) = yatj + PrAllg.maximum(0, kNeu - (10 - ie))
                    Else
                        If (ie >= 10) Then VekaktivVergleich1(i) = yatj + kNeu * fK_TZ(i)
                        If (ie < 10) Then VekaktivVergleich1(i) = yatj + PrAllg.maximum(0, kNeu - (10 - ie)) * fK_TZ(i)
                    End If

                    VekaktivVergleich1(i) = PrAllg.maximum(0, VekaktivVergleich1(i))
                    VekaktivVergleich1(i) = runden(VekaktivVergleich1(i), 2)
                    ' Capped by 75 and by the old-law value, then floored by the current scale;
                    ' the floor is applied last and so wins when the two conflict.
                    VekaktivVergleich1(i) = PrAllg.minimum(75, Vekaktiv19(i), VekaktivVergleich1(i))
                    VekaktivVergleich1(i) = PrAllg.maximum(VekaktivVergleich1(i), VekaktivVergleichAlt2(i))
                End If
            Next
        End If

        ' Old-law commitments whose 65th birthday falls in a calendar year up to 2001 keep the
        ' pure old-law scale; later ones use the transitional scale.
        If cvsvor26 Then
            If DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2001") >= 0 Then
                For i = 0 To 75
                    VekaktivNrw(i) = Vekaktiv19(i)
                Next
            Else
                For i = 0 To 75
                    VekaktivNrw(i) = VekaktivVergleich1(i)
                Next
            End If
        Else
            ' Array assignment shares the array, so clearing VekaktivVergleichAlt2 below leaves
            ' VekaktivNrw intact.
            VekaktivNrw = VekaktivVergleichAlt2

        End If

        VekaktivVergleich1 = Nothing
        VekaktivVergleichAlt2 = Nothing
        Vekaktiv19 = Nothing

        ' A zero last entry takes the value before it.
        If VekaktivNrw(75) = 0 Then VekaktivNrw(75) = VekaktivNrw(74)
        ' Interpolates between the previous and current entry by yat; e.g. 70 and 72 with yat 0.5
        ' give 71.
        VekaktivNrw(iEndeAmtszeit) = VekaktivNrw(iEndeAmtszeit - 1) + yat * (VekaktivNrw(iEndeAmtszeit) - VekaktivNrw(iEndeAmtszeit - 1))

        ' Holds the end-of-service value constant for all later ages.
        For i = iEndeAmtszeit + 1 To 75
            VekaktivNrw(i) = VekaktivNrw(iEndeAmtszeit)
        Next

        ' Former active persons with a leaving date get 1.875 per year between the later of entry
        ' and the floor date and the leaving date, from the leaving age on; e.g. 20 years gives
        ' 37.5.
        If buf_sd_dv = "ehem. Aktive(r)" And IsDate(buf_sd_abgdat) And (buf_BV_abg_aus_bv) Then
            If CDate(buf_eintritt) < geb17 Then
                zuzeit1 = f_Alter(geb17, buf_sd_abgdat, "G")
            Else
                zuzeit1 = f_Alter(CDate(buf_eintritt), buf_sd_abgdat, "G")
            End If
            For i = CInt(GZ(vmb.f_Alter(buf_gebdat, buf_sd_abgdat, "G"))) To 75
                If tzvariante = 1 Then
                    VekaktivNrw(i) = zuzeit1 * 1.875
                Else
                    VekaktivNrw(i) = zuzeit1 * 1.875 * fK_TZ(i)
                End If
            Next
        End If

        ' Abschlag
        If vmb.isFWB Then
            ' Threshold age for the reduction: the chosen retirement age with isFWB, otherwise 63.
            ifxVar = buf_Altersrente_ab
        Else
            ifxVar = 63
        End If
        ' Ages at the start of 2001 and at the ends of 2001 to 2003 set the phase-in limits for
        ' the reduction.
        alag = f_Alter(buf_gebdat, "01.01.2001", "G")
        buf_alterende2001 = f_Alter(buf_gebdat, "31.12.2001", "G")
        buf_alterende2002 = f_Alter(buf_gebdat, "31.12.2002", "G")
        buf_alterende2003 = f_Alter(buf_gebdat, "31.12.2003", "G")

        'Altersstufenumstellung für die Anpassungen der Beamtenbesoldung/-Versorgung zum 01.04.2003
        'und auch für die folgenden Anpassungen bzw. Altersstufenumstellungen
        mBStel(0) = f_Alter(buf_gebdat, "01.04.2003", "G")
        ' Ages at each adjustment date, in ascending order; get_anpfakstufe needs this order to
        ' find the stage.
        mBStel(1) = mBStel(0)
        mBStel(2) = f_Alter(buf_gebdat, "01.04.2004", "G")
        mBStel(3) = f_Alter(buf_gebdat, "01.08.2004", "G")
        ' 99999 is an age never reached, so unused slots stop the stage search.
        mBStel(4) = 99999
        mBStel(5) = 99999
        mBStel(6) = 99999
        mBStel(7) = 99999
        mBStel(8) = 99999
        If glob_haslandesabo Then
            anpassungen = _modBundesland.clsbundesland.getAnpassungen(rgBerechnungsStichTag)
            If anpassungen.Length > 0 Then
                ' For this state, a first adjustment dated 2003 is dropped because slots 0 to 3
                ' already cover 2003 and 2004.
                If _modBundesland.clsbundesland.name() = PrConst.bundesLand(3) And anpassungen(0).Year = 2003 Then
                    Dim tmp(anpassungen.Length - 2) As DateTime

                    For ii = 1 To anpassungen.Length - 1
                        tmp(ii - 1) = anpassungen(ii)
                    Next
                    anpassungen = tmp
                End If
            End If
        Else
            anpassungen = _modBundesland.clsbundesland.getAnpassungen(rgBerechnungsStichTag)
        End If
        If anpassungen IsNot Nothing Then
            ' Adds at most five adjustment dates into slots 4 to 8, stopping at the first date
            ' before 2000.
            For j = 0 To anpassungen.Length - 1
                If (j = 5 OrElse anpassungen(j).Year < 2000) Then Exit For
                mBStel(j + 4) = vmb.f_Alter(buf_gebdat, anpassungen(j), "G")
            Next
        End If

        ' Reduction: by default 3.6 percent per year before the threshold age, at most 10.8
        ' percent.
        For i = 0 To 75
            s = 0.036
            maxMinderung = 0.108

            ' With the disability-entry option and without isFWB, the threshold age comes from the
            ' state by birth year plus i.
            If Not vmb.isFWB AndAlso rgRentenEinWgIR Then
                ifxVar = _modBundesland.clsbundesland.getAbschlagsAlterDienstunfähigkeit(buf_gebdat.Year + i)
            End If
            If i + yat < ifxVar Then

                ' For entry up to 2001 (calendar-year difference), ages up to the end of 2003 get
                ' the phase-in rates; ages up to the start of 2001 get none.
                If DateDiff("yyyy", buf_eintritt, "01.01.2001") >= 0 Then
                    Select Case i + yat
                        Case Is <= alag
                            s = 0
                            maxMinderung = 0
                        Case Is <= buf_alterende2001
                            s = 0.018
                            maxMinderung = 0.036
                        Case Is <= buf_alterende2002
                            s = 0.024
                            maxMinderung = 0.072
                        Case Is <= buf_alterende2003
                            s = 0.03
                            maxMinderung = 0.108
                    End Select
                End If
                ' e.g. threshold 63 and age 61: 0.036 * 2 = 7.2 percent, so 70 becomes 64.96; at
                ' age 59, 14.4 percent is capped at 10.8, so 70 becomes 62.44.
                s = PrAllg.minimum2(s * (ifxVar - i - yat), maxMinderung)
                VekaktivNrw(i) = VekaktivNrw(i) * (1 - s)
            End If
        Next
        '
        For i = 0 To 75
            ' Ages after the end of 2002 are scaled by the state factor of their adjustment stage,
            ' which is also stored in prognose.aktFaktor; earlier ages keep factor 1.
            If i + yat <= 75 Then
                If buf_alterende2002 < i + yat Then
                    Select Case get_anpfakstufe(i + yat, mBStel)
                        Case 0
                            stuAnpFab = mstzAnpFab(0)
                            prognose.aktFaktor = 0
                        Case 1
                            stuAnpFab = mstzAnpFab(1)
                            prognose.aktFaktor = 1
                        Case 2
                            stuAnpFab = mstzAnpFab(2)
                            prognose.aktFaktor = 2
                        Case 3
                            stuAnpFab = mstzAnpFab(3)
                            prognose.aktFaktor = 3
                        Case 4
                            stuAnpFab = mstzAnpFab(4)
                            prognose.aktFaktor = 4
                        Case 5
                            stuAnpFab = mstzAnpFab(5)
                            prognose.aktFaktor = 5
                        Case 6
                            stuAnpFab = mstzAnpFab(6)
                            prognose.aktFaktor = 6
                        Case 7
                            stuAnpFab = mstzAnpFab(7)
                            prognose.aktFaktor = 7
                        Case 8
                            stuAnpFab = mstzAnpFab(8)
                            prognose.aktFaktor = 8
                        Case Else

                    End Select
                Else
                    stuAnpFab = 1
                End If
                VekaktivNrw(i) = stuAnpFab * VekaktivNrw(i)
            End If
        Next

        ' Re-holds the end value because the reduction and stage factors changed each entry
        ' separately.
        For i = iEndeAmtszeit + 1 To 75
            VekaktivNrw(i) = VekaktivNrw(iEndeAmtszeit)
        Next

        ' The minimum provision is skipped when the state excludes part-time: that is, a fixed
        ' factor other than 1 or -1, or a computed factor with any ktab entry other than 1 or -1.
        Dim mindesversorgungBeachten As Boolean = True
        If (Not _modBundesland.clsbundesland.mindestVersorgungFuerTeilzeitBeachten()) Then
            Dim kuerzungsfaktor As Double
            Dim kuerzErrechnen As Boolean
            Dim vergleichskuerzErrechnen As Boolean
            kuerzungsfaktor = buf_kuerzungsfaktor
            kuerzErrechnen = buf_kuerzErrechnen
            vergleichskuerzErrechnen = False
            For Each ffr As Double In ktab
                If ffr <> 1 And ffr <> -1 Then
                    vergleichskuerzErrechnen = True
                    Exit For
                End If
            Next


            If (Not kuerzErrechnen And kuerzungsfaktor <> 1 And kuerzungsfaktor <> -1) Or (kuerzErrechnen And vergleichskuerzErrechnen) Then
                mindesversorgungBeachten = False

                labMindesVersorgung = "Mindestversorgung wird aufgrund der angegebenen Teilzeit nicht beachtet!"

            End If

        End If
        ' Applies only if the caller asked for it and part-time did not disable it.
        If (bufMindestVersorgungBeachten And mindesversorgungBeachten) Then

            Dim fangehoben As Boolean
            fangehoben = False
            mb1 = _modBundesland.clsbundesland.getA4Betrag(bTab, leaveOpen)
            ' The state amount as a percentage of the base; e.g. 2000 on a base of 4000 gives a
            ' minimum of 50. With no positive base only the floor of 35 applies.
            If buf_arbasiswert > 0 Then minWerth = mb1 * 100 / buf_arbasiswert

            For i = 0 To 75
                ' Zero entries, before service, stay 0.
                If VekaktivNrw(i) > 0 Then

                    If buf_arbasiswert > 0 AndAlso VekaktivNrw(i) < minWerth Then
                        VekaktivNrw(i) = minWerth

                        Try
                            ' The label shows only when a raised entry falls in the reference-date
                            ' year; a failing lookup is reported and ignored.
                            If buf_tws(i).Year = rgBerechnungsStichTag.Year Then
                                fangehoben = True
                            End If

                        Catch xxx As Exception
                            debugMsgBox("Fehler in Zeile 1177: " & xxx.Message)
                        End Try
                    End If
                    If VekaktivNrw(i) < 35 Then
                        VekaktivNrw(i) = 35
                        Try
                            If buf_tws(i).Year = rgBerechnungsStichTag.Year Then
                                fangehoben = True
                            End If
                        Catch xxx As Exception
                            debugMsgBox("Fehler in Zeile 1189: " & xxx.Message)
                        End Try
                    End If
                End If
            Next

            Try

                ' Records the rounded value at the end-of-service index.
                vektorDescriptor.AppendLine("Anspruch Renteneintritt: " & runden(VekaktivNrw(iEndeAmtszeit), 2) & " %")
                If fangehoben = True Then labMindesVersorgung = _modBundesland.clsbundesland.mb.label

            Catch xxx As Exception
                debugMsgBox("Fehler in  Zeile 1207: " & xxx.Message)
            End Try

        End If

        FNN_PKBea = VekaktivNrw
    End Function
    ''' <summary>
    ''' Years between two dates as fractional years (month steps near 1/12, day steps near 1/360),
    ''' truncated to 6 decimals and rounded half up; e.g. 01.01.1980 to 31.12.1991 gives 11.999998,
    ''' which rounds to 12.
    ''' </summary>
    Private Function F_AlterVT(ByVal a As String, ByVal b As String) As Double
        Dim jede, jah As Double
        jah = Year(CDate(a)) + Month(CDate(a)) * 0.0833334 + DateAndTime.Day(CDate(a)) * 0.0027777 - 0.0861111
        jede = Year(CDate(b)) + Month(CDate(b)) * 0.0833334 + DateAndTime.Day(CDate(b)) * 0.0027777 - 0.0861111
        ' Int rounds down, so a negative difference rounds toward minus infinity; the caller
        ' floors the result at 0.
        F_AlterVT = Int(Int((jede - jah) * 1000000) / 1000000 + 0.5)

    End Function
    ''' <summary>
    ''' Takes the first usable field among start date, entry date and commitment date; on a
    ''' conversion error it shows a message and returns the default DateTime.
    ''' </summary>
    Friend Function f_anrbeg() As DateTime

        ' ermittelt und liefert das Anrechnungsbeginndatum

        If IsDate(buf_anrbeg) Then
            Try
                f_anrbeg = CDate(buf_anrbeg)
            Catch ex As Exception
                Call show_msg("Fehler beim Ermitteln des Anrechnungbeginns: Das Feld Anrechnungsbeginn ist nicht korrekt:" + buf_anrbeg, Nothing, False, MsgBoxStyle.Exclamation)
            End Try
        ElseIf IsDate(buf_eintritt) Then
            Try
                f_anrbeg = CDate(buf_eintritt)
            Catch ex As Exception
                Call show_msg("Fehler beim Ermitteln des Anrechnungbeginns: Das Feld Eintrittsdatum ist nicht korrekt:" + buf_eintritt, Nothing, False, MsgBoxStyle.Exclamation)
            End Try
        Else
            Try
                f_anrbeg = CDate(buf_sd_zusdat)
            Catch ex As Exception
                Call show_msg("Fehler beim Ermitteln des Anrechnungbeginns: Das Feld Zusagedatum ist nicht korrekt:" & buf_sd_zusdat, Nothing, False, MsgBoxStyle.Exclamation)
            End Try

        End If
    End Function
    ''' <summary>
    ''' Walks the ascending thresholds and returns the last index whose age is reached, stopping at
    ''' the first larger one; an age below the first threshold gives 0, e.g. age 45 against 40, 40,
    ''' 41, 41.3, 99999 gives 3.
    ''' </summary>
    Private Function get_anpfakstufe(ByVal alter As Single, ByVal anpstufe() As Double) As Integer
        Dim i, i_x As Integer

        For i = 0 To 8
            If anpstufe(i) <= alter Then
                i_x = i
            Else
                Exit For
            End If
        Next
        Return i_x
    End Function
    ''' <summary>
    ''' The argument named row selects the cell and col selects the grid row; any exception returns
    ''' "".
    ''' </summary>
    Friend Function textMatrix(ByVal vekgrid As DataGridView, ByVal row As Int16, ByVal col As Integer) As String
        Try
            Return vekgrid.Rows(col).Cells(row).Value
        Catch ex As Exception

        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Reads grid row 0 as dates or years and grid row 1 as values for cells 1 to 115, adding one
    ''' DataRow per cell.
    ''' </summary>
    Friend Sub vekToDataRow(ByVal dt As DataTable, pid As String, vektorArt As String, ByVal vekgrid As DataGridView)
        Dim dr As DataRow
        Dim i As Int16
        Try
            For i = 1 To 115


                ' The row is added before its fields are set; an exception ends the loop silently
                ' and leaves the rows added so far in the table.
                dr = dt.NewRow()
                dt.Rows.Add(dr)
                dr("PersId") = pid
                dr("VektorArt") = vektorArt
                ' Date cells give both Jahr and Datum; other text goes into Jahr unchanged.
                If IsDate(textMatrix(vekgrid, i, 0)) Then
                    dr("Jahr") = Year(CDate(textMatrix(vekgrid, i, 0)))
                    dr("Datum") = (textMatrix(vekgrid, i, 0))
                Else
                    dr("Jahr") = textMatrix(vekgrid, i, 0)
                End If
                dr("Wert") = PrAllg.screenToDb(textMatrix(vekgrid, i, 1))
                dr.EndEdit()

            Next

        Catch ex As Exception
            Return

        End Try
    End Sub
#Region "Anpassungen"
    ''' <summary>
    ''' Variant of FNN_PKBaz that counts office years from the entry date. Without bgazPlus3 it
    ''' scales by fixed stage factors, raises entries to the FNN_PKBea vector, and floors entries at
    ''' an amount-based minimum and at 35. It notes both raises in buf_Bemerk.
    ''' </summary>
    Private Function FNN_PKBazSachsen(ByVal buf_arbasiswert As Double, ByVal XArB As Double, ByVal xm As Double, ByVal stichtag As DateTime, ByVal anrbeg As DateTime, ByVal geb17 As DateTime, ByVal ktab() As Double, leaveOpen As Boolean) As Double(,)
        Dim w, faktor As Double
        Dim varge As Boolean
        Dim mindAngehoben As Boolean
        Dim Vekaktiv() As Double
        Dim Vektor(,) As Double
        Dim j, i, ii, iEndeAmtszeit, jaehrden, vergleichBis As Integer
        Dim bazSteigerung, bazEndstufe As Single
        Dim buf_datum As DateTime
        Dim mBStel() As Double
        Dim anpassungen() As DateTime
        Dim bgazPlus3 As Boolean
        Dim alterEndestufe, yat As Double
        Dim fnk, geamt As Single

        Vektor = New Double(5, 116) {}
        ReDim Vekaktiv(116)
        varge = False
        ReDim mBStel(8)
        ' An empty end-of-office date returns an all-zero matrix rather than deriving one.
        If buf_EndeAmtszeit = "" Then
            Return Vektor
        End If

        anpassungen = _modBundesland.clsbundesland.getAnpassungen(rgBerechnungsStichTag)
        ' More than four adjustment dates switch to the smaller step 1.91333 and the final rate
        ' 71.75, and skip the stage factors below.
        If anpassungen.Length > 4 Then
            bazSteigerung = 1.91333
            bazEndstufe = 71.75
            bgazPlus3 = True
        Else
            bazSteigerung = 2
            bazEndstufe = 75
            bgazPlus3 = False
        End If

        iEndeAmtszeit = 0
        If buf_vdat Is Nothing Then
            Return Nothing
        End If
        If Not IsDate(buf_vdat(0, i)) Then Return Nothing
        For i = 0 To 115
            buf_datum = CDate(buf_vdat(0, i))
            If buf_datum >= CDate(buf_eintritt) Then

                If buf_datum <= DateAdd(DateInterval.Year, 1, CDate(buf_EndeAmtszeit)) Then
                    Select Case iEndeAmtszeit
                        ' Same count as FNN_PKBaz with base 35; with step 2, counts 0 to 9 give
                        ' 35, 10 gives 39, 11 gives 41, up to 75.
                        Case 10
                            w = 35 + 2 * bazSteigerung
                            Vekaktiv(i) = w

                        Case Is > 10
                            w = PrAllg.minimum2(bazEndstufe, Vekaktiv(i - 1) + bazSteigerung)
                            Vekaktiv(i) = w
                        Case Else
                            w = 35
                            Vekaktiv(i) = w
                    End Select

                    iEndeAmtszeit = iEndeAmtszeit + 1
                Else
                    Vekaktiv(i) = w
                End If
            End If
        Next

        alterEndestufe = f_Alter(buf_gebdat, "31.12.2002", "G")
        jaehrden = CInt(GZ(xm))
        yat = xm - jaehrden
        If Not bgazPlus3 Then
            mBStel(0) = f_Alter(buf_gebdat, "01.04.2003", "G")
            mBStel(1) = mBStel(0)
            mBStel(2) = f_Alter(buf_gebdat, "01.04.2004", "G")
            mBStel(3) = f_Alter(buf_gebdat, "01.08.2004", "G")
            mBStel(4) = 99999
            mBStel(5) = 99999
            mBStel(6) = 99999
            mBStel(7) = 99999
            mBStel(8) = 99999

            anpassungen = _modBundesland.clsbundesland.getAnpassungen(rgBerechnungsStichTag)

            If anpassungen IsNot Nothing Then
                ' Takes the first five adjustment dates regardless of year, unlike FNN_PKBea.
                For i = 0 To anpassungen.Length - 1
                    If (i = 5) Then Exit For
                    mBStel(i + 4) = vmb.f_Alter(buf_gebdat, anpassungen(i), "G")
                Next
            End If

            ' Only the first 76 entries with age up to 75 are scaled; ages up to the end of 2002
            ' keep factor 1.
            For j = 0 To 75
                If j + yat <= 75 Then

                    If alterEndestufe < j + yat Then
                        Select Case get_anpfakstufe(j + yat, mBStel)
                            Case 0
                                faktor = 1.0
                                prognose.aktFaktor = 0
                            Case 1
                                faktor = 0.99458
                                prognose.aktFaktor = 1
                            Case 2
                                faktor = 0.98917
                                prognose.aktFaktor = 2
                            Case 3
                                faktor = 0.98375
                                prognose.aktFaktor = 3
                            Case 4
                                ' Stages 4 and 5 use slightly different factors for this state.
                                If _modBundesland.clsbundesland.name() = PrConst.bundesLand(11) Then
                                    faktor = 0.97883
                                Else
                                    faktor = 0.97833
                                End If
                                prognose.aktFaktor = 4

                            Case 5
                                If _modBundesland.clsbundesland.name() = PrConst.bundesLand(11) Then
                                    faktor = 0.97393
                                Else
                                    faktor = 0.97292
                                End If
                                prognose.aktFaktor = 5
                            Case 6
                                faktor = 0.9675
                                prognose.aktFaktor = 6
                            Case 7
                                faktor = 0.96208
                                prognose.aktFaktor = 7
                            Case 8
                                faktor = 0.95667
                                prognose.aktFaktor = 8
                        End Select
                    Else
                        faktor = 1
                    End If
                    Vekaktiv(j) = faktor * Vekaktiv(j)
                End If
            Next
        End If
        For i = 0 To 115
            For ii = 0 To 5
                Vektor(ii, i) = Vekaktiv(i)
            Next
        Next
        ' FNN_PKBea returns 76 entries, so the comparison covers indices 0 to 75.
        Vekaktiv = FNN_PKBea(XArB, xm, stichtag, anrbeg, geb17, ktab, buf_kuerzungsfaktor, buf_kuerzErrechnen, systemTabellen.rgBesTab, leaveOpen, rgMindestVersorgungBeachten)
        vergleichBis = Vekaktiv.Length - 1


        For i = 0 To vergleichBis
            For ii = 0 To 5
                If (Vektor(ii, i) < Vekaktiv(i)) Then
                    Vektor(ii, i) = Vekaktiv(i)
                    varge = True
                End If
            Next
        Next
        ' The note is added once; IndexOf prevents a duplicate on repeated runs.
        If varge Then
            If buf_Bemerk.IndexOf("Vektor für Beamter auf Lebenszeit ist teilweise oder im Ganzen günstiger") = -1 Then
                If buf_Bemerk.Length = 0 Then
                    buf_Bemerk = "Vektor für Beamter auf Lebenszeit ist teilweise oder im Ganzen günstiger"
                Else
                    buf_Bemerk = buf_Bemerk + vbCrLf + "Vektor für Beamter auf Lebenszeit ist teilweise oder im Ganzen günstiger"
                End If
            End If
        End If
        ' The family allowance counts fully when married, halved when both work in public service,
        ' and otherwise only for Bayern tables from 2023 on, by status.
        Select Case buf_familienzuschlag
            Case "verheiratet"
                fnk = systemTabellen.getFamilienZuschlagA(Tab_BSG(4), systemTabellen.rgBesTab, leaveOpen, "")
            Case "verh. beide im öff. Dienst"
                fnk = (systemTabellen.getFamilienZuschlagA(Tab_BSG(4), systemTabellen.rgBesTab, leaveOpen, "") / 2)
            Case Else
                If systemTabellen.rgBesTab.bundesLand = "Bayern" And systemTabellen.rgBesTab.zum.Year >= 2023 Then
                    fnk = (systemTabellen.getFamilienZuschlagA(Tab_BSG(4), systemTabellen.rgBesTab, leaveOpen, buf_familienzuschlag))
                Else
                    fnk = 0
                End If
        End Select
        ' Minimum amount: 65 percent of base pay plus allowance, plus a fixed 30.68.
        geamt = (systemTabellen.getBsgA(Tab_BSG(4), Tab_BSG(4), systemTabellen.rgBesTab, leaveOpen) + fnk) * 0.65

        geamt = geamt + 30.68

        mindAngehoben = False
        ' Starts at the credited start year minus the birth year, so earlier entries are not
        ' raised.
        For i = anrbeg.Year - buf_gebdat.Year To 115
            For ii = 0 To 5
                If Vektor(ii, i) > 0 Then
                    ' e.g. minimum 2100 on a base of 3000 raises the entry to 70.
                    If buf_arbasiswert > 0 AndAlso Vektor(ii, i) * buf_arbasiswert / 100 < geamt Then
                        Vektor(ii, i) = geamt * 100 / buf_arbasiswert
                        mindAngehoben = True
                    End If
                    If Vektor(ii, i) < 35 Then Vektor(ii, i) = 35
                End If
            Next
        Next
        If mindAngehoben Then
            ' The check matches the common prefix, so neither wording of the note is added twice.
            If buf_Bemerk.IndexOf("Mindestsatz angehoben auf") = -1 Then
                If buf_Bemerk.Length = 0 Then
                    buf_Bemerk = "Mindestsatz angehoben auf 65% der Endstufe der Besoldungsgruppe A04( zuzgl.30,68Eur)"
                Else
                    buf_Bemerk = buf_Bemerk + vbCrLf + "Mindestsatz angehoben auf 65% Endstufe der der Besoldungsgruppe A04( zuzgl.30,68Eur)"
                End If
            End If
        End If
        FNN_PKBazSachsen = Vektor
    End Function
    ''' <summary>
    ''' builds the vektor for sachsen.
    ''' </summary>
    Friend Function build_beamtenvektorenBAZSachsen(ByVal buf_arbasiswert As Double, ByVal anrbeg As DateTime, ByVal ktab() As Double, ByVal leaveOpen As Boolean) As Double(,)

        Dim geb17 As DateTime
        Dim anrbeg2 As DateTime
        Dim XArB As Single
        Dim i As Integer
        Dim tag As Integer
        Dim monat As Integer
        Dim jahr As Integer

        Dim xm As Double = PrAllg.maximum(12, PrAllg.minimum2(rgEndRentner, vmb.f_Alter(buf_gebdat, rgBerechnungsStichTag, "G")))

        ' Always uses birth plus 17 years as the floor for the credited start.
        geb17 = DateAdd("yyyy", 17, buf_gebdat)

        anrbeg2 = vma.fn_anrbeg(anrbeg, buf_eintritt, buf_sd_zusdat)
        If anrbeg2 < geb17 Then anrbeg2 = geb17

        XArB = vmb.f_Alter(buf_gebdat, anrbeg2, "G")
        If IsDate(rgBerechnungsStichTag) Then
            tag = rgBerechnungsStichTag.Day
            monat = rgBerechnungsStichTag.Month
        Else
            tag = 31
            monat = 12
        End If
        If IsDate(buf_gebdat) Then
            If buf_gebdat >= DateSerial(buf_gebdat.Year, monat, tag) Then
                jahr = buf_gebdat.Year + 1
            Else
                jahr = buf_gebdat.Year
            End If
        Else
            jahr = 0
        End If
        ' Filled before FNN_PKBazSachsen, which counts office years from these dates.
        For i = 0 To 116
            buf_vdat(0, i) = Format(DateSerial(jahr + i, monat, tag), "dd.MM.yyyy")
            buf_vdat(2, i) = buf_vdat(0, i)
            buf_vdat(4, i) = buf_vdat(0, i)
            buf_vdat(5, i) = buf_vdat(0, i)
        Next
        ' Passes the floored start date; its year also sets the first index for the minimum floor.
        build_beamtenvektorenBAZSachsen = FNN_PKBazSachsen(buf_arbasiswert, XArB, xm, rgBerechnungsStichTag, anrbeg2, geb17, ktab, leaveOpen)

    End Function
#End Region
End Module
