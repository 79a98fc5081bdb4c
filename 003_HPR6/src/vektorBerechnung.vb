''' <summary>
''' Builds a year-by-year entitlement table of 117 rows by 4 string columns, where row i belongs to
''' the year gebJahr + i and holds a date, a percentage and an amount. doComputeBasisVektor parses
''' the form inputs into a start amount, waiting times, a yearly step and limits. It then passes
''' them to one of four builders, depending on the dynamic type. Each builder first dates every row
''' from the start date's day and month, then fills percent and amount up to the target date and
''' freezes them afterwards. Finally the builder zeroes the leading rows that fall within the
''' entitlement waiting time.
''' </summary>
Module vektorBerechnung

    ' BASIS VEKTOR
#Region "Vektor"

    '#########################################################################################################################################################
    '#########################################################################################################################################################
    '##########################################################                   ############################################################################
    '##########################################################  VEKTORBERECHNUNG ############################################################################
    '##########################################################                   ############################################################################
    '#########################################################################################################################################################
    '#########################################################################################################################################################

#Region "Vektor"

    ''' <summary>
    ''' Column indexes into each table row; cjahr and cprozent also index the cells of the grdTZ
    ''' rows read by the builders.
    ''' </summary>
    Friend Const cjahr As Integer = 0
    Friend Const cprozent As Integer = 1
    Friend Const cbetrag As Integer = 2
    Friend Const cbilmog As Integer = 3
    Friend Const captionRow0 As String = "Jahr"
    Friend Const captionRow1 As String = "Vektor (%)"
    Friend Const captionRow2 As String = "Betrag (EUR)"

    'm/n-tel bis 65 + Steigerung
    Friend Function compute_vektorMNTEL(eintrittDatum As Date, zusageDAtum As Date, startWert As Single, startDatum As Date, zielDatum As String, gebJahr As Integer, anspruchWarteZeit As Integer, dynamikWarteZeit As Integer, cmbDynArt As String, dat65 As Date, steigerung As Single) As String(,)
        ' Grows the entitlement linearly by elapsed days from the start date to the target date,
        ' reaching 100 % of startWert at the target year. In the "bis 65" variant it can then keep
        ' adding steigerung for each year past age 65.
        Dim datumEnde As Date
        Dim i As Integer
        Dim j As Integer
        Dim anzJahre As Integer
        Dim vektor(,) As String
        ReDim vektor(116, 3)

        'Datum eintragen & Startwert
        i = 0
        ' Every row gets the first six characters of startDatum's string form plus its year, so a
        ' dd.MM.yyyy culture turns 15.03. into 15.03.1960, 15.03.1961 and so on; percent and
        ' amount start at zero.
        Do While (i <= 116)
            vektor(i, cjahr) = startDatum.ToString.Substring(0, 6) + Format((gebJahr + i), "0000")
            If Not IsDate(vektor(i, cjahr)) Then
                ' A 29.02. start date produces invalid rows in non-leap years, for example
                ' 29.02.2001, which fall back to 28.02.2001.
                vektor(i, cjahr) = "28.02." + Format((gebJahr + i), "0000")
            End If
            vektor(i, cprozent) = "0"
            vektor(i, cbetrag) = "0"
            i += 1
        Loop
        ' Runs after the rows are dated, so the "ab Eintritt" and "ab Zusage" cases move only the
        ' start of the day count, while rows keep the original start date's day and month.
        Select Case cmbDynArt
            Case "m/n-tel bis 65 + Steigerung %"
                ' datumEnde keeps the uncapped target, and zielDatum is cut back to dat65, so the
                ' yearly step below can cover the years between 65 and the real target.
                datumEnde = CDate(zielDatum)
                If CDate(zielDatum) > dat65 Then
                    zielDatum = dat65.ToString
                End If
            Case "m/n-tel ab Startdatum"
            Case "m/n-tel ab Eintritt"
                startDatum = eintrittDatum
            Case "m/n-tel ab Zusage"
                startDatum = zusageDAtum
        End Select

        ' Despite its name, anzJahre holds days: a start of 01.01.2020 and a target of 01.01.2030
        ' give 3653. The row dated 01.01.2025 then lies 1827 days in and gets 1827 / 3653 * 100 ≈
        ' 50.01 %.
        anzJahre = DateDiff(DateInterval.Day, startDatum, CDate(zielDatum))
        For i = Year(startDatum) - gebJahr To Year(CDate(zielDatum)) - gebJahr
            'Prozent eintragen
            vektor(i, cprozent) = DateDiff(DateInterval.Day, startDatum, CDate(vektor(i, cjahr))) / anzJahre * 100
            'Betrag errechnen
            vektor(i, cbetrag) = startWert * CDbl(vektor(i, cprozent)) / 100
        Next
        'Zielwert eintragen
        For i = Year(CDate(zielDatum)) - gebJahr To 116
            ' From the target year to the last row the entitlement is the full startWert, which
            ' overwrites the target year's own pro-rata value.
            vektor(i, cprozent) = "100"
            vektor(i, cbetrag) = startWert
        Next
        Select Case cmbDynArt
            Case "m/n-tel bis 65 + Steigerung %"
                If steigerung > 0 Then
                    ' The range is empty unless the target lay after dat65. Each year past 65 adds
                    ' steigerung * 100 percentage points to the previous row, so 0.02 raises 100
                    ' to 102, then 104.
                    For i = Year(CDate(zielDatum)) - gebJahr + 1 To Year(datumEnde) - gebJahr
                        vektor(i, cprozent) = CDbl(vektor(i - 1, cprozent)) + (steigerung * 100)
                        vektor(i, cbetrag) = startWert * CDbl(vektor(i, cprozent)) / 100
                    Next
                    ' After the real target year the last increased percentage is carried forward
                    ' unchanged.
                    For i = Year(datumEnde) - gebJahr + 1 To 116
                        vektor(i, cprozent) = vektor(i - 1, cprozent)
                        vektor(i, cbetrag) = startWert * CDbl(vektor(i, cprozent)) / 100
                    Next
                End If
        End Select

        ' Row 116 was filled by the loop above, so unlike the other builders every row here is
        ' set.
        Return vektor
    End Function

    'Gehalt mit steigerung %
    Friend Function compute_vektorGehalt(eintrittDatum As Date, zusageDAtum As Date, startWert As Single, startDatum As Date, zielDatum As String, steigerungProz As Single, gebJahr As Integer, anspruchWarteZeit As Integer, dynamikWarteZeit As Integer,
                                          maxAnzahlSteigungen As Integer, maxBetrag As Single, privRenteAb As Single, privGebDat As Date, grdTZ As DataGridView) As String(,)
        ' Salary-linked variant. Each year a step of steigerungProz * 100, scaled by that year's
        ' factor from grdTZ, is added to a running value that starts at startWert; the amount is
        ' startWert * value / 100.
        Dim aktWert As Single
        Dim Startdatum1 As Date
        Dim i As Integer
        Dim j As Integer
        Dim anzJahre As Integer
        Dim vektor(,) As String
        Dim maxPROZENT As Single
        ReDim vektor(116, 3)
        Dim firstLoop As Boolean = True
        Dim tz1 As Boolean = True
        Dim rentenDatum = RentenEintritt.getRentenEintrittsDatum(privRenteAb, privGebDat)
        Dim tempDate As Date

        'Datum eintragen & Startwert
        i = 0
        ' Same row dating as the other builders, including the 28.02. fallback.
        Do While (i <= 116)
            vektor(i, cjahr) = startDatum.ToString.Substring(0, 6) + Format((gebJahr + i), "0000")
            If Not IsDate(vektor(i, cjahr)) Then
                vektor(i, cjahr) = "28.02." + Format((gebJahr + i), "0000")
            End If
            vektor(i, cprozent) = "0"
            vektor(i, cbetrag) = "0"
            i += 1
        Loop
        aktWert = startWert
        i = Year(startDatum) - gebJahr
        ' A start year outside the table makes Exit Function return Nothing instead of a table.
        If i < 0 OrElse i > 116 Then Exit Function
        ' The start row's percent column receives startWert itself, so with startWert 100 the
        ' start row shows 100 and an amount of 100.
        vektor(i, cprozent) = aktWert
        vektor(i, cbetrag) = startWert
        ' Maps "i" plus year to the grdTZ factor for that year. Rows with an empty year cell are
        ' skipped, and a repeated year makes Collection.Add throw for the duplicate key.
        Dim tzProzent = New Collection
        For Each row As DataGridViewRow In grdTZ.Rows
            If row.Cells(cjahr).Value Is Nothing Then
                Continue For
            End If
            tzProzent.Add(row.Cells(cprozent).Value(), "i" & row.Cells(cjahr).Value)
        Next

        Dim prozentToAdd As Double
        Dim dynamikWarteZeitTZ As Integer = 0 'eigentlich Dynamik
        ' Stops at row 115, so row 116 keeps its initial "0" values.
        For i = Year(startDatum) - gebJahr + 1 To 115
            ' The counter is incremented before the test, so with dynamikWarteZeit 3 the first two
            ' years after the start stay flat and increases begin in the third. With 0 or 1,
            ' increases begin in the first year.
            dynamikWarteZeitTZ = dynamikWarteZeitTZ + 1
            tempDate = CDate(vektor(i, cjahr))
            ' Years missing from grdTZ use a factor of 1, meaning the full step.
            If tzProzent.Contains("i" & Year(tempDate)) Then
                prozentToAdd = tzProzent("i" & Year(tempDate))
            Else
                prozentToAdd = 1
            End If
            If tempDate <= CDate(zielDatum) Then
                If dynamikWarteZeitTZ >= dynamikWarteZeit Then
                    ' maxAnzahlSteigungen of -1 means unlimited, because it is non-zero and never
                    ' counted down. A positive value counts down to 0, after which no further step
                    ' is added.
                    If maxAnzahlSteigungen <> 0 Then
                        aktWert = aktWert + steigerungProz * 100 * prozentToAdd
                    End If
                    If maxAnzahlSteigungen > 0 Then
                        maxAnzahlSteigungen = maxAnzahlSteigungen - 1
                    End If
                    ' maxBetrag of -1 disables the cap; otherwise the running value is clamped to
                    ' it.
                    If maxBetrag > -1 AndAlso aktWert > maxBetrag Then
                        aktWert = maxBetrag
                    End If
                End If
                vektor(i, cprozent) = aktWert
                ' With startWert 100, steigerungProz 0.03 and a factor of 1, the value goes 100 →
                ' 103, and the amount is 100 * 103 / 100 = 103.
                vektor(i, cbetrag) = startWert * aktWert / 100
            ElseIf firstLoop Then
                'anteilig
                If dynamikWarteZeitTZ >= dynamikWarteZeit Then
                    ' The first row dated after the target date still gets a full, unprorated
                    ' step; every later row repeats the value from then on.
                    If maxAnzahlSteigungen <> 0 Then
                        aktWert = aktWert + steigerungProz * 100 * prozentToAdd
                    End If

                    If maxAnzahlSteigungen > 0 Then
                        maxAnzahlSteigungen = maxAnzahlSteigungen - 1
                    End If
                    If maxBetrag > -1 AndAlso aktWert > maxBetrag Then
                        aktWert = maxBetrag
                    End If
                End If
                vektor(i, cprozent) = aktWert
                vektor(i, cbetrag) = startWert * aktWert / 100
                ' Ensures only one row past the target can receive a step.
                firstLoop = False
            Else
                vektor(i, cprozent) = aktWert
                vektor(i, cbetrag) = startWert * aktWert / 100
            End If

        Next
        'compute Betrag
        dynamikWarteZeitTZ = 0 'eigentlich Dynamik
        ' Zeroes the first anspruchWarteZeit rows counted from the start row, the start row
        ' included, but never beyond the target year. With a value of 2 and a start in 2020, the
        ' rows for 2020 and 2021 are zeroed.
        For i = Year(startDatum) - gebJahr To Year(CDate(zielDatum)) - gebJahr
            dynamikWarteZeitTZ = dynamikWarteZeitTZ + 1
            If dynamikWarteZeitTZ > anspruchWarteZeit Then Exit For
            vektor(i, cprozent) = "0"
            vektor(i, cbetrag) = "0"
        Next
        ' From here on any runtime error jumps to L0 and returns the table as built so far.
        On Error GoTo L0

L0:
        Return vektor

    End Function
    ''' <summary>
    ''' Builds a table with no dynamics: every row is 100 % with an amount of "0", and the
    ''' entitlement waiting years are zeroed.
    ''' </summary>
    Friend Function computeKeinVektor(ByVal startDatum As Date,
                                     ByVal gebJahr As Integer,
                                     ByVal anspruchWarteZeit As Integer,
                                     ByVal dynamikWarteZeit As Integer) As String(,)
        Dim aktWert As Single
        Dim Startdatum1 As Date
        Dim i As Integer
        Dim j As Integer
        Dim anzJahre As Integer
        Dim vektor(,) As String
        Dim maxPROZENT As Single
        ReDim vektor(116, 3)

        'Datum eintragen & Startwert
        i = 0
        Do While (i <= 116)
            vektor(i, cjahr) = startDatum.ToString.Substring(0, 6) + Format((gebJahr + i), "0000")
            If Not IsDate(vektor(i, cjahr)) Then
                vektor(i, cjahr) = "28.02." + Format((gebJahr + i), "0000")
            End If
            vektor(i, cprozent) = "100"
            vektor(i, cbetrag) = "0"
            i += 1
        Loop

        Dim dynamikWarteZeit1 As Integer = 0
        ' Like the other builders, the first anspruchWarteZeit rows from the start row are zeroed;
        ' the loop cannot pass row 115.
        For i = Year(startDatum) - gebJahr To 115 'eigentlich Dynamik
            dynamikWarteZeit1 = dynamikWarteZeit1 + 1
            If dynamikWarteZeit1 > anspruchWarteZeit Then Exit For
            vektor(i, cprozent) = "0"
            vektor(i, cbetrag) = "0"
        Next
        Return vektor
    End Function
    ''' <summary>
    ''' Converts the form's text inputs into numbers and sentinels, then chooses the builder by
    ''' cmbDynArt and returns its table unchanged.
    ''' </summary>
    Friend Function doComputeBasisVektor(ByVal txtSockelbetrag As String,
                                        ByVal txtStartDatum As Date,
                                        ByVal privGebDat As Date,
                                        ByVal txtWartezeit As String,
                                        ByVal txtDynWartezeit As String,
                                        ByVal cmbDynArt As String,
                                        ByVal txtDynBetrag As String,
                                        ByVal eintrittDatum As Date,
                                        ByVal zusageDatum As Date,
                                        ByVal cmbBegrArt As String,
                                        ByVal txtBegrWert As String,
                                        ByVal RentenEintrittDatum As Date,
                                        ByVal privRenteAb As Single,
                                        ByVal dat65 As Date,
                                        ByVal grdTZ As DataGridView) As String(,)

        Dim ret(,) As String
        Dim startbetrag As Single
        Dim startDatum As Date
        Dim gebJahr As Integer
        Dim anspruchWarteZeit As Integer
        Dim dynamikWarteZeit As Integer
        Dim steigerungProz As Single
        Dim steigerungBetragAbs As Single
        Dim steigerungBetragZielWert As Single
        Dim maxAnzahlSteigungen As Integer
        Dim maxBetrag As Single

        startbetrag = texttonum(txtSockelbetrag, 1)
        startDatum = txtStartDatum
        gebJahr = privGebDat.Year
        ' An empty waiting-time text means no waiting time, 0.
        If txtWartezeit.Length > 0 Then anspruchWarteZeit = CInt(texttonum(txtWartezeit, 1)) Else anspruchWarteZeit = 0
        If txtDynWartezeit.Length > 0 Then dynamikWarteZeit = CInt(texttonum(txtDynWartezeit, 1)) Else dynamikWarteZeit = 0
        ' Each case fills exactly one kind of step and leaves the others at 0. compute_vektor
        ' relies on this, because it prefers a target value, then an absolute step, then a
        ' percentage. A cmbDynArt value matched by no case leaves all three at 0.
        Select Case cmbDynArt
            Case "Keine"
                steigerungProz = 0
                steigerungBetragAbs = 0
                steigerungBetragZielWert = 0
            Case "Steigerung (Betrag)"
                steigerungBetragAbs = texttonum(txtDynBetrag, 1)
                steigerungProz = 0
                steigerungBetragZielWert = 0
            ' The builders use steigerungProz as a fraction, so 0.03 grows a value of 100 to 103.
            Case "Steigerung (Prozent)", "Gehaltsabhängig (Steigerung %)"
                steigerungProz = texttonum(txtDynBetrag, 100)
                steigerungBetragAbs = 0
                steigerungBetragZielWert = 0
            Case "Zielwert"
                steigerungBetragZielWert = texttonum(txtDynBetrag, 1)
                steigerungProz = 0
                steigerungBetragAbs = 0
            Case "m/n-tel ab Startdatum"
                steigerungBetragZielWert = texttonum(txtDynBetrag, 1)
                steigerungProz = 0
                steigerungBetragAbs = 0
            ' The same text feeds both the target value and the yearly percentage, each parsed
            ' with a different second argument.
            Case "m/n-tel bis 65 + Steigerung %"
                steigerungBetragZielWert = texttonum(txtDynBetrag, 1)
                steigerungProz = texttonum(txtDynBetrag, 100)
                steigerungBetragAbs = 0
            Case "m/n-tel ab Eintritt"
                steigerungBetragZielWert = texttonum(txtDynBetrag, 1)
                steigerungProz = 0
                steigerungBetragAbs = 0
                ' The m/n-tel builder counts days from this date instead of the start date.
                startDatum = eintrittDatum
            Case "m/n-tel ab Zusage"
                steigerungBetragZielWert = texttonum(txtDynBetrag, 1)
                steigerungProz = 0
                steigerungBetragAbs = 0
                startDatum = zusageDatum
        End Select

        ' -1 is the "no limit" sentinel for both limits, tested as <> 0 or > -1 by the builders.
        maxAnzahlSteigungen = -1
        maxBetrag = -1
        ' A target-value dynamic ignores limits, so both stay -1.
        If Not cmbDynArt = "Zielwert" Then
            Select Case cmbBegrArt
                Case "Keine Begrenzung"
                Case "(maximale) Anzahl Steigerungen"
                    ' CInt throws on non-numeric text, and nothing in this method catches it.
                    If txtBegrWert.Length > 0 Then maxAnzahlSteigungen = CInt(txtBegrWert)
                    maxBetrag = -1
                Case "Begrenzung auf Höchstbetrag"
                    maxBetrag = CSng("0" & txtBegrWert)
                    maxAnzahlSteigungen = -1
            End Select
        End If

        '27.05.2024 auch ab Eintritt/Zusage
        Select Case cmbDynArt
            ' The m/n-tel variants receive startDatum after any swap above; the retirement date
            ' becomes their target date.
            Case "m/n-tel ab Startdatum", "m/n-tel ab Eintritt", "m/n-tel ab Zusage", "m/n-tel bis 65 + Steigerung %"
                ret = compute_vektorMNTEL(eintrittDatum, zusageDatum, startbetrag, startDatum, RentenEintrittDatum, gebJahr, anspruchWarteZeit, dynamikWarteZeit, cmbDynArt, dat65, steigerungProz)
                txtStartDatum = startDatum
            Case "Gehaltsabhängig (Steigerung %)"
                ret = compute_vektorGehalt(eintrittDatum, zusageDatum, startbetrag, startDatum, RentenEintrittDatum, steigerungProz, gebJahr, anspruchWarteZeit, dynamikWarteZeit, maxAnzahlSteigungen, maxBetrag, privRenteAb, privGebDat, grdTZ)
            Case "Keine"
                ret = computeKeinVektor(startDatum, gebJahr, anspruchWarteZeit, dynamikWarteZeit)
            ' Absolute step, percentage and target value all go to compute_vektor, which tells
            ' them apart by which step is non-zero.
            Case Else
                ret = compute_vektor(eintrittDatum, zusageDatum, startbetrag, steigerungBetragZielWert, startDatum, RentenEintrittDatum, steigerungProz, steigerungBetragAbs, gebJahr, anspruchWarteZeit, dynamikWarteZeit, maxAnzahlSteigungen, maxBetrag, RentenEintrittDatum, grdTZ)
        End Select

        Return ret

    End Function

    ''' <summary>
    ''' Builds the table for an absolute step, a percentage step or a target value. It also fills
    ''' rows before the start date back to the entry date when there is no entitlement waiting time.
    ''' </summary>
    Private Function compute_vektor(eintrittDatum As Date,
                                    zusageDAtum As Date,
                                    ByVal startWert As Single,
                                    ByVal zielWert As Single,
                                    ByVal startDatum As Date,
                                    ByVal zielDatum As String,
                                    ByVal steigerungProz As Single,
                                    ByVal steigerungBetrag As Single,
                                    ByVal gebJahr As Integer,
                                    ByVal anspruchWarteZeit As Integer,
                                    ByVal dynamikWarteZeit As Integer,
                                    ByVal maxAnzahlSteigungen As Integer,
                                    ByVal maxBetrag As Single,
                                    ByVal rentenEintrittsdatum As Date, grdTZ As DataGridView) As String(,)

        Dim i As Integer
        Dim j As Integer
        Dim anzJahre As Integer
        Dim vektor(,) As String
        ' Stays -1 (no cap) unless maxBetrag is given; it is the cap expressed as a percentage of
        ' startWert for the percentage branch.
        Dim maxPROZENT As Single = -1
        ReDim vektor(116, 3)
        Dim firstLoop As Boolean = True
        Dim tz1 As Boolean = True
        Dim rentenDatum = rentenEintrittsdatum
        Dim tempDate As Date

        'Datum eintragen & Startwert
        i = 0
        Do While (i <= 116)
            vektor(i, cjahr) = startDatum.ToString.Substring(0, 6) + Format((gebJahr + i), "0000")
            If Not IsDate(vektor(i, cjahr)) Then
                vektor(i, cjahr) = "28.02." + Format((gebJahr + i), "0000")
            End If
            vektor(i, cprozent) = "0"
            vektor(i, cbetrag) = "0"
            i += 1
        Loop

        ' Same yearly factor lookup as in compute_vektorGehalt, with the same skipping of empty
        ' rows and the same duplicate-key behaviour.
        Dim tzProzent = New Collection
        For Each row As DataGridViewRow In grdTZ.Rows
            If row.Cells(cjahr).Value Is Nothing Then
                Continue For
            End If
            tzProzent.Add(row.Cells(cprozent).Value(), "i" & row.Cells(cjahr).Value)
        Next

        Dim prozentToAdd As Double

        'abhaängig davon ob Zielwert oder Betrag eingegeben wurde gehen wir weiter
        'Zeilwert verwendet
        'Steigerung in jedem Jahr => kann nicht verwendet werden, falls steigerungProz abweichend zur Anzahl der Jahre != 0
        'steigerung pro Jahr ermitteln  x% + ((Z-x%) / (ZJahr-AKTJahr+1 ))
        If zielWert <> 0 Then
            ' A target value is turned into an equal yearly absolute step over the fractional
            ' number of years to the target.
            Dim differenz = zielWert - startWert

            ' DateDiff "yyyy" counts year boundaries, so 01.07.2020 to 01.01.2030 gives 10 even
            ' though the target is less than ten full years away.
            Dim anzahlJahre As Integer = DateDiff("yyyy", startDatum, CDate(zielDatum))
            Dim aktJahrUeberschreiten1 As Date = DateAdd("yyyy", anzahlJahre, startDatum)
            Dim aktJahrUeberschreiten2 = DateDiff("d", aktJahrUeberschreiten1, CDate(zielDatum)) - 1
            Dim vektorBetrag As Single
            ' If adding the years overshoots the target, one year is taken back. For 01.07.2020 to
            ' 01.01.2030 this gives 9 years plus 184 days, about 9.504. For 01.01.2020 to
            ' 01.01.2030 it gives exactly 9 + 365 / 365 = 10.
            If aktJahrUeberschreiten2 > 0 Then
                vektorBetrag = anzahlJahre + aktJahrUeberschreiten2 / 365
            Else
                anzahlJahre = anzahlJahre - 1
                aktJahrUeberschreiten1 = DateAdd("yyyy", anzahlJahre, startDatum)
                aktJahrUeberschreiten2 = DateDiff("d", aktJahrUeberschreiten1, CDate(zielDatum))
                vektorBetrag = anzahlJahre + aktJahrUeberschreiten2 / 365
            End If
            ' Years inside the dynamic waiting time add no step, so dynamikWarteZeit 3 removes two
            ' years: 10 becomes 8.
            If dynamikWarteZeit > 0 Then vektorBetrag = vektorBetrag - dynamikWarteZeit + 1
            ' A difference of 2000 over 10 years gives a step of 200 per year.
            steigerungBetrag = differenz / vektorBetrag
        End If
        ' For example, maxBetrag 1200 with startWert 1000 gives maxPROZENT 120.
        If maxBetrag > -1 Then maxPROZENT = maxBetrag / startWert * 100
        If steigerungBetrag <> 0 Then
            Dim aktWert = startWert
            ' The start row is 100 % when rising but 0 when falling, because a falling table is
            ' turned into its complement below.
            i = Year(startDatum) - gebJahr
            If steigerungBetrag > 0 Then
                vektor(i, cprozent) = "100"
                vektor(i, cbetrag) = aktWert
            Else
                vektor(i, cprozent) = "0"
                vektor(i, cbetrag) = "0"
            End If

            Dim dynamikWarteZeit1 As Integer = 0
            ' The running amount aktWert grows by the step times the year's factor; percent is
            ' derived from it, for example 1200 / 1000 * 100 = 120.
            For i = Year(startDatum) - gebJahr + 1 To 115
                dynamikWarteZeit1 = dynamikWarteZeit1 + 1
                'prozent zum addieren
                tempDate = CDate(vektor(i, cjahr))
                If tzProzent.Contains("i" & Year(tempDate)) Then
                    prozentToAdd = tzProzent("i" & Year(tempDate))
                Else
                    prozentToAdd = 1
                End If

                ' Rows dated on or before the target date get the full step.
                If tempDate <= CDate(zielDatum) Then
                    If dynamikWarteZeit1 >= dynamikWarteZeit Then
                        If maxAnzahlSteigungen <> 0 Then
                            aktWert = aktWert + steigerungBetrag * prozentToAdd
                        End If
                        If maxAnzahlSteigungen > 0 Then
                            maxAnzahlSteigungen = maxAnzahlSteigungen - 1
                        End If
                        If maxBetrag > -1 AndAlso aktWert > maxBetrag Then
                            aktWert = maxBetrag
                        End If
                    End If
                    vektor(i, cbetrag) = aktWert
                    vektor(i, cprozent) = aktWert / startWert * 100
                ElseIf firstLoop Then
                    'anteilig
                    Dim verh As Single = (365 - (DateDiff("d", CDate(zielDatum), CDate(vektor(i, cjahr))) - 1)) / 365
                    ' The first row past the target gets a prorated step. With a target of
                    ' 01.01.2030 and a row dated 01.07.2030 (181 days later), the share is (365 −
                    ' 180) / 365 ≈ 0.507.
                    If dynamikWarteZeit1 >= dynamikWarteZeit Then
                        If maxAnzahlSteigungen <> 0 Then
                            aktWert = aktWert + steigerungBetrag * verh
                        End If

                        If maxAnzahlSteigungen > 0 Then
                            maxAnzahlSteigungen = maxAnzahlSteigungen - 1
                        End If
                        If maxBetrag > -1 AndAlso aktWert > maxBetrag Then
                            aktWert = maxBetrag
                        End If
                    End If
                    vektor(i, cprozent) = aktWert / startWert * 100
                    vektor(i, cbetrag) = aktWert
                    firstLoop = False
                Else
                    vektor(i, cprozent) = aktWert / startWert * 100
                    vektor(i, cbetrag) = aktWert
                End If

            Next

            ' A negative step becomes a rising entitlement from zero. With startWert 1000 and a
            ' step of −100, a running value of 900 is stored as an amount of 100 and 10 %.
            If steigerungBetrag < 0 Then
                For i = Year(startDatum) - gebJahr + 1 To 115
                    vektor(i, cprozent) = 100 - CDbl(vektor(i, cprozent))
                    vektor(i, cbetrag) = startWert - CDbl(vektor(i, cbetrag))
                Next
            End If

        Else
            'kein Betrag eingegeben
            Dim aktWert As Single = 100
            ' A start year outside the table returns Nothing through Exit Function.
            i = Year(startDatum) - gebJahr
            If i < 0 OrElse i > 116 Then Exit Function
            vektor(i, cprozent) = aktWert
            vektor(i, cbetrag) = startWert
            Dim dynamikWarteZeit1 As Integer = 0
            For i = Year(startDatum) - gebJahr + 1 To 115
                dynamikWarteZeit1 = dynamikWarteZeit1 + 1
                'prozent zum addieren
                tempDate = CDate(vektor(i, cjahr))
                If tzProzent.Contains("i" & Year(tempDate)) Then
                    prozentToAdd = tzProzent("i" & Year(tempDate))
                Else
                    prozentToAdd = 1
                End If
                If tempDate <= CDate(zielDatum) Then
                    If dynamikWarteZeit1 >= dynamikWarteZeit Then
                        If maxAnzahlSteigungen <> 0 Then
                            ' Compounds on a 100 % base: 0.03 gives 103, then 106.09; the year's
                            ' factor scales the rate.
                            aktWert = aktWert * (1 + steigerungProz * prozentToAdd)
                        End If
                        If maxAnzahlSteigungen > 0 Then
                            maxAnzahlSteigungen = maxAnzahlSteigungen - 1
                        End If
                        ' Caps the percentage at maxPROZENT, which is derived from maxBetrag.
                        If maxPROZENT > -1 AndAlso aktWert > maxPROZENT Then
                            aktWert = maxPROZENT
                        End If
                    End If
                    vektor(i, cprozent) = aktWert
                    vektor(i, cbetrag) = startWert * aktWert / 100
                ElseIf firstLoop Then
                    'anteilig
                    Dim verh As Single = (365 - (DateDiff("d", rentenDatum, CDate(vektor(i, cjahr))))) / 365
                    ' The first row past the target compounds with a rate scaled by the share of
                    ' the year left, measured from rentenDatum and not from zielDatum.
                    If dynamikWarteZeit1 >= dynamikWarteZeit Then
                        If maxAnzahlSteigungen <> 0 Then
                            aktWert = aktWert * (1 + steigerungProz * verh)
                        End If

                        If maxAnzahlSteigungen > 0 Then
                            maxAnzahlSteigungen = maxAnzahlSteigungen - 1
                        End If
                        If maxPROZENT > -1 AndAlso aktWert > maxPROZENT Then
                            aktWert = maxPROZENT
                        End If
                    End If
                    vektor(i, cprozent) = aktWert
                    vektor(i, cbetrag) = startWert * aktWert / 100
                    firstLoop = False
                Else
                    vektor(i, cprozent) = aktWert
                    vektor(i, cbetrag) = startWert * aktWert / 100
                End If

            Next
        End If

        'Berechnung des Betrages und Vektorprozentwert bei Wartezeit
        Dim dynamikWarteZeit2 As Integer = 0
        ' Same entitlement waiting zeroing as in compute_vektorGehalt: the first anspruchWarteZeit
        ' rows from the start row, up to the target year.
        For i = Year(startDatum) - gebJahr To Year(CDate(zielDatum)) - gebJahr
            dynamikWarteZeit2 = dynamikWarteZeit2 + 1
            If dynamikWarteZeit2 > anspruchWarteZeit Then Exit For
            vektor(i, cprozent) = "0"
            vektor(i, cbetrag) = "0"
        Next
        ' Errors in the backfill below, such as an unparsable row date, end the method at L0 with
        ' the table as built so far.
        On Error GoTo L0

        ' Without an entitlement waiting time, rows before the start year are filled by walking
        ' backwards from the year before the start down to row 0. Each row derives from the row
        ' after it, so the walk must run downwards. With a start in row 0 the range is empty.
        If anspruchWarteZeit = 0 Then
            For i = Year(startDatum) - gebJahr - 1 To 0 Step -1 'In Schleife sichern
                ' Years dated before the entry date stay zero.
                If CDate(vektor(i, cjahr)) < eintrittDatum Then
                    vektor(i, cprozent) = "0"
                    vektor(i, cbetrag) = "0"
                ElseIf dynamikWarteZeit = 0 Then
                    If steigerungBetrag <> 0 Then
                        ' Reverses an absolute step: 1000, then 950 and 900 for a step of 50. The
                        ' first amount that is not positive, and every one after it, is stored as
                        ' 0.
                        vektor(i, cbetrag) = CDbl(vektor(i + 1, cbetrag)) - steigerungBetrag
                        If CDbl(vektor(i, cbetrag)) > 0 Then
                            vektor(i, cprozent) = CDbl(vektor(i, cbetrag)) / startWert * 100
                        Else
                            vektor(i, cprozent) = "0"
                            vektor(i, cbetrag) = "0"
                        End If
                    ElseIf steigerungProz <> 0 Then
                        ' Reverses compounding: 103 with 0.03 gives 100 for the year before.
                        vektor(i, cbetrag) = CDbl(vektor(i + 1, cbetrag)) * (1 / (1 + steigerungProz))
                        If CDbl(vektor(i, cbetrag)) > 0 Then
                            vektor(i, cprozent) = CDbl(vektor(i, cbetrag)) / startWert * 100
                        Else
                            vektor(i, cprozent) = "0"
                            vektor(i, cbetrag) = "0"
                        End If
                    Else
                        vektor(i, cprozent) = "100"
                        vektor(i, cbetrag) = startWert
                    End If
                Else
                    ' With a dynamic waiting time, the years before the start keep the full start
                    ' amount.
                    vektor(i, cprozent) = "100"
                    vektor(i, cbetrag) = startWert
                End If
            Next
        End If
L0:
        ' Reached normally or by an error jump after On Error; in both cases the table as filled
        ' so far is returned.
        Return vektor
    End Function

#End Region

#End Region

End Module
