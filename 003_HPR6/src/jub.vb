Imports HPR6
Imports System.Data.DataColumn
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Math
Imports HPR6.HPRDB

Friend Module jub
    ''' <summary>
    ''' Holds the per-mille factor from the most recent getJubiPauschal call. get_Jubi copies it
    ''' into the "faktor" result column right after that call, so any lookup in between (for example
    ''' getTw92) would change what gets stored.
    ''' </summary>
    Private jubiFaktor As Integer

    Friend Const jubiAbEintritt$ = "Eintritt"
    Friend Const jubiAbZusage$ = "Zusage"

    ''' <summary>
    ''' One table per anniversary year from 15 to 60 in steps of 5. Each table has as many entries
    ''' as its anniversary year and rises to 1000 in its last entry. Entry n-1 is the per-mille
    ''' share of the amount that belongs to service year n, and getJubiPauschal divides it by 1000.
    ''' </summary>
    Private ReadOnly jub15_3 As Integer() = {26, 55, 88, 125, 167, 215, 269, 330, 399, 475, 561, 655, 759, 873, 1000}
    Private ReadOnly jub20_3 As Integer() = {14, 30, 48, 68, 90, 115, 144, 175, 211, 251, 296, 346, 402, 465, 535, 612, 696, 788, 889, 1000}
    Private ReadOnly jub25_3 As Integer() = {9, 18, 29, 41, 54, 68, 84, 102, 122, 145, 169, 197, 228, 262, 301, 344, 392, 446, 505, 571, 642, 720, 805, 898, 1000}
    Private ReadOnly jub30_3 As Integer() = {5, 11, 18, 25, 34, 43, 53, 64, 76, 89, 104, 121, 139, 159, 181, 205, 232, 263, 296, 334, 376, 423, 475, 532, 594, 663, 737, 817, 904, 1000}
    Private ReadOnly jub35_3 As Integer() = {4, 7, 12, 16, 22, 28, 34, 41, 49, 58, 67, 77, 89, 101, 115, 130, 146, 165, 185, 207, 231, 258, 288, 321, 358, 399, 445, 495, 551, 611, 677, 749, 825, 909, 1000}
    Private ReadOnly jub40_3 As Integer() = {2, 5, 8, 11, 15, 18, 23, 27, 32, 38, 44, 51, 59, 67, 76, 85, 96, 108, 120, 134, 149, 166, 184, 204, 226, 250, 277, 307, 339, 376, 416, 461, 511, 565, 624, 688, 757, 832, 912, 1000}
    Private ReadOnly jub45_3 As Integer() = {2, 3, 5, 7, 10, 12, 15, 19, 22, 26, 30, 35, 39, 45, 51, 57, 64, 72, 80, 90, 100, 110, 122, 135, 149, 164, 181, 199, 219, 241, 265, 292, 321, 354, 390, 430, 474, 523, 576, 634, 697, 764, 837, 915, 1000}
    Private ReadOnly jub50_3 As Integer() = {1, 2, 4, 5, 7, 9, 11, 13, 15, 18, 21, 24, 27, 31, 35, 39, 44, 49, 55, 61, 68, 75, 83, 91, 101, 111, 122, 134, 147, 161, 176, 193, 211, 231, 253, 277, 304, 333, 365, 401, 441, 484, 532, 585, 642, 703, 770, 840, 917, 1000}
    Private ReadOnly jub55_3 As Integer() = {1, 2, 3, 4, 5, 6, 7, 9, 10, 12, 14, 16, 18, 21, 24, 27, 30, 33, 37, 41, 46, 50, 56, 61, 68, 74, 82, 90, 98, 107, 118, 129, 140, 154, 168, 183, 200, 219, 240, 263, 288, 316, 347, 381, 418, 458, 501, 547, 597, 650, 708, 771, 840, 916, 1000}
    Private ReadOnly jub60_3 As Integer() = {1, 1, 2, 2, 3, 4, 5, 6, 7, 8, 10, 11, 13, 14, 16, 18, 20, 23, 25, 28, 31, 34, 38, 41, 46, 50, 55, 60, 66, 72, 79, 86, 94, 102, 111, 121, 132, 145, 158, 172, 188, 206, 226, 247, 271, 297, 324, 354, 386, 420, 457, 496, 539, 586, 638, 695, 759, 830, 910, 1000}

    ''' <summary>
    ''' Picks the table by jubiJahr and returns the entry for dienstJahr at index dienstJahr-1. For
    ''' example, getTW(10, 20) returns jub20_3(9) = 251.
    ''' </summary>
    Private Function getTW(dienstJahr As Integer, jubiJahr As Integer) As Integer
        Try
            Select Case jubiJahr
                Case 15
                    Return jub15_3(dienstJahr - 1)
                Case 20
                    Return jub20_3(dienstJahr - 1)
                Case 25
                    Return jub25_3(dienstJahr - 1)
                Case 30
                    Return jub30_3(dienstJahr - 1)
                Case 35
                    Return jub35_3(dienstJahr - 1)
                Case 40
                    Return jub40_3(dienstJahr - 1)
                Case 45
                    Return jub45_3(dienstJahr - 1)
                Case 50
                    Return jub50_3(dienstJahr - 1)
                Case 55
                    Return jub55_3(dienstJahr - 1)
                Case 60
                    Return jub60_3(dienstJahr - 1)
                ' Any anniversary year that is not a multiple of 5 between 15 and 60 has no table,
                ' so it gives a factor of 0.
                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            ' A dienstJahr below 1 or above the table length indexes outside the array. The
            ' exception lands here, so the factor becomes 0 instead of stopping the run.
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Scales the amount by the table factor in per mille. Worked case: Betrag 500, dienstJahr 10,
    ''' jubiJahr 20 gives 251 * 500 / 1000 = 125.5. The factor is also kept in jubiFaktor as a side
    ''' effect.
    ''' </summary>
    Friend Function getJubiPauschal(ByVal Betrag As Single, ByVal dienstJahr As Integer, ByVal jubiJahr As Integer) As Single
        jubiFaktor = getTW(dienstJahr, jubiJahr)
        getJubiPauschal = jubiFaktor * Betrag / 1000
    End Function


    ''' <summary>
    ''' Values one anniversary as a single lump sum due at the age the person reaches on the
    ''' anniversary. It saves the module-level settings, replaces them so that
    ''' vmb.getKapitalleistung treats the payment as one capital amount, calls it into a fresh
    ''' matrix, and then restores the settings. Callers read row 1 of the result, or row 2 in the
    ''' present-value method, one column per valuation date.
    ''' </summary>
    Friend Function getJubiMath(ByVal Betrag As Single, ByVal jubiJahr As Integer, ByVal rechnungsZinsSatz As Double, ByVal buf_tw(,) As Double) As Double(,)

        ' Row 0 is copied from buf_tw for columns 0 to 115, so rgEndRentner + 1 must be at least
        ' 115.
        Dim bufJubiMath(13, rgEndRentner + 1) As Double

        Dim rgNurAlsAktiver As Boolean = buf_ar_nur_als_aktiver

        Dim bufAlter As Single = f_Alter(buf_gebdat, DateAdd(DateInterval.Year, jubiJahr, CDate(buf_eintritt)), "O")
        Dim kBetrag = Betrag

        ' The age is counted from birth to the start date plus jubiJahr years. The start date is
        ' bufjubiAb when it holds a date, otherwise the entry date.
        If IsDate(bufjubiAb) Then
            bufAlter = f_Alter(buf_gebdat, DateAdd(DateInterval.Year, jubiJahr, CDate(bufjubiAb)), "O")
        Else
            bufAlter = f_Alter(buf_gebdat, DateAdd(DateInterval.Year, jubiJahr, CDate(buf_eintritt)), "O")
        End If

        Dim bufAnzRenten As Single = buf_anz_renten
        Dim bufVersRegel$ = buf_sd_versregel
        Dim bufRentenLeistung As Boolean = buf_rentenleistung
        Dim bufAltersrente_ab As Single = buf_Altersrente_ab

        ' This buffer receives rows 0 to 5 of buf_vek so they can be restored after the call.
        Dim bufVek(6, 116) As Double
        Dim bufAnrBeg$

        Dim buf_tw_zwischen(,) As Double

        bufAnrBeg = buf_anrbeg
        buf_tw_zwischen = buf_tw
        ' While the calculation runs, the start of service recognition is set to the entry date.
        ' bufAnrBeg puts the old value back afterwards.
        buf_anrbeg = buf_eintritt


        Try

            'Die Kuecken bei xm und sc werden nicht beruecksichtigt.
            'Jedoch muss der Erwartungswert um xmg verringert werden.

            For z = 0 To 5
                ' Each saved cell is replaced by 100 for the duration of getKapitalleistung.
                For i = 0 To 115
                    bufVek(z, i) = buf_vek(z, i) : buf_vek(z, i) = 100
                Next
            Next

            'bis jetzt alles vorhandene buf_tw 1:1 uebertragen
            For i = 0 To 115
                bufJubiMath(0, i) = buf_tw(0, i)
            Next

            ' These settings describe a single capital payment with no pension and one payment.
            ' This is what getKapitalleistung sees for as long as the call lasts.
            buf_rentenleistung = False
            buf_sd_versregel = "Kapitalzusage"
            buf_anz_renten = 1
            ' CInt rounds to the nearest whole number, with halves going to the even neighbour. An
            ' age of 52.5 therefore becomes 52, while 53.5 becomes 54.
            buf_Altersrente_ab = CInt(bufAlter)

            'rgNurAlsAktiver auf True (dient als Switch) damit die Eltern nicht in die Berechnung mit einheziehen
            buf_ar_nur_als_aktiver = True

            Dim kXm As Double
            ' Persoenliche Elternzeit wurde noch in initgehalt uebernommen
            kXm = xm - xmg
            vmb.getKapitalleistung(bufJubiMath, rechnungsZinsSatz, kXm, bufAlter, kBetrag, True,
                               buf_ktab)

            ' The caller's settings are restored in reverse, so code after this function sees the
            ' same pension setup as before.
            buf_Altersrente_ab = CInt(bufAltersrente_ab)
            buf_anz_renten = bufAnzRenten
            buf_sd_versregel = bufVersRegel
            buf_rentenleistung = bufRentenLeistung

            For z = 0 To 5
                For i = 0 To 115
                    buf_vek(z, i) = bufVek(z, i)
                Next
            Next

        Catch ex As Exception
            Err.Raise(vbObjectError + 513, "Jubiläumsberechnung", ex.Message)
        End Try

        ' These two values are restored after the Try block, which means an error raised inside it
        ' skips these lines as well.
        buf_ar_nur_als_aktiver = rgNurAlsAktiver

        buf_anrbeg = bufAnrBeg

        getJubiMath = bufJubiMath

    End Function

    ''' <summary>
    ''' Processes each anniversary row of one person. A row counts only if it is not deleted, has
    ''' both Jahr and Betrag, and its anniversary date falls before the age limit. Vacation pay may
    ''' be added to the amount. The row is then valued by the table method, the fixed-rate method or
    ''' the interest-rate method. Each amount is added into buf_tw row 16, and a row goes into
    ''' dtErgZinsen for each anniversary still ahead of the calculation date. The returned array is
    ''' the same object as buf_tw, updated in place.
    ''' </summary>
    Friend Function get_Jubi(ByVal drsJub() As DataRow, ByVal dtErgZinsen As DataTable,
                         ByVal buf_tw(,) As Double, ByVal cache As cache, ByVal mid As Long) As Double(,)
        Dim rgJubiMath(13, 116) As Double
        Dim drErgZins As DataRow = Nothing

        Dim tmpExp As DateTime
        Dim stichTagTWDatum As DateTime
        Dim bufZinsErg As Double

        Dim persKonto As DataRow
        Dim dienstJahr As Integer
        Dim dienstZeit As Single
        Dim altersgrenzeJahr As Integer
        Dim zins As Single

        Dim twJubimath92 As Double

        Dim tmpTW As Single
        Dim stichtagIndex As Double

        Dim buf_tw_zwischen(,) As Double
        Dim jubiBetrag As Single

        Dim zinsJahresZinsFuss As Collection = Nothing
        Dim jahresZinssatz As Single

        Dim UrlaubVerg As Single = 0

        Dim SignatureJubiFleks() As Single
        Dim dienstJ As Single

        ' VB array assignment copies the reference, so this variable and buf_tw point to the same
        ' matrix and the caller gets the updated values back.
        buf_tw_zwischen = buf_tw

        Try

            ' The age limit is whatever BSS.ultimo returns for the birth date plus
            ' buf_Altersrente_ab years. Anniversaries on or after it are skipped further down.
            Dim altersgrenze As Date = BSS.ultimo(DateAdd("yyyy", buf_Altersrente_ab, buf_gebdat))
            Dim stichtagEStG As Date

            ' Under isRechtEStG, values dated earlier than ten years after entry are set to zero,
            ' and twJub becomes 0 while the calculation date is still before that point.
            If isRechtEStG Then
                stichtagEStG = DateAdd(DateInterval.Year, 10, CDate(buf_eintritt))
            Else
                stichtagEStG = CDate(buf_eintritt)
            End If

            Dim expDate As Date

            For j = 0 To drsJub.Length - 1
                persKonto = drsJub(j)
                If Not persKonto.RowState = DataRowState.Deleted Then
                    ' Joining with "" turns DBNull into an empty string, so rows missing a year or
                    ' an amount are skipped without raising an error.
                    If ("" & persKonto.Item("Jahr") <> "") AndAlso ("" & persKonto.Item("Betrag") <> "") Then
                        dienstJahr = CInt(persKonto.Item("Jahr"))

                        ' Under isRechtEStG, anniversaries below 15 service years are ignored
                        ' completely.
                        If Not (isRechtEStG AndAlso dienstJahr < 15) Then
                            If IsDate(bufjubiAb) Then
                                expDate = DateAdd(DateInterval.Year, dienstJahr, CDate(bufjubiAb))
                            Else
                                expDate = DateAdd(DateInterval.Year, dienstJahr, CDate(buf_eintritt))
                            End If

                            ' Only anniversaries that fall strictly before the age limit get a
                            ' value.
                            If Not expDate < altersgrenze Then
                                Continue For
                            End If

                            jubiBetrag = persKonto.Item("Betrag")
                            UrlaubVerg = 0

                            'mit Urlaubsvergütung erhoehen. 
                            If isBeamtenVersorgung Then
                                If persKonto.Item("Urlaub") IsNot DBNull.Value Then
                                    If persKonto.Item("Urlaub") > 0 Then
                                        ' The daily vacation value starts from buf_arbasiswert.
                                        ' With rgGhJubi set, it is first projected forward to the
                                        ' anniversary date.
                                        UrlaubVerg = buf_arbasiswert
                                        stichTagTWDatum = rgBerechnungsStichTag
                                        If rgGhJubi And isBeamtenVersorgung Then
                                            Dim tmpDatum As Date = getMaxERHDat(rgBesTab.bundesLand,
                                                                                rgBerechnungsStichTag,
                                                                                rgBesTab.besTab)
                                            ' The projection starts from the calculation date or
                                            ' from the date getMaxERHDat returns, whichever is
                                            ' later.
                                            If stichTagTWDatum < tmpDatum Then
                                                stichTagTWDatum = tmpDatum
                                            End If

                                            ' Only whole years are counted. For example, 40 months
                                            ' gives Floor(3.33) = 3 years of trend.
                                            Dim rest_zwoelf As Integer = Floor(DateDiff(DateInterval.Month,
                                                stichTagTWDatum, expDate) / 12)
                                            UrlaubVerg = runden(UrlaubVerg * (1 + rgGehaltsTrend / 100) ^ (rest_zwoelf), 2)
                                        End If

                                        ' gehalttab richtig skalieren
                                        UrlaubVerg = runden(UrlaubVerg / 21, 2)

                                        ' Worked case: a base of 2100 with a 2% trend over 3 years
                                        ' gives 2100 * 1.061208 = 2228.54. Dividing by 21 gives
                                        ' 106.12 per day, so 5 vacation days add 530.60 to the
                                        ' amount.
                                        jubiBetrag = jubiBetrag + (UrlaubVerg * persKonto.Item("Urlaub"))
                                    End If
                                End If
                            End If
                            If rgJubiVariante = "Pauschalwertverfahren" Then
                                'Pauschalwertverfahren Baustein als Jubiläumsbetrag wird nur bei Personen, die vor dem 01.01.1993 eingetreten sind verwendet

                                If Not (CStr(dienstJahr).EndsWith("0") Or CStr(dienstJahr).EndsWith("5")) Then
                                    buf_sd_fehler = "Pauschalwertverfahren nur für Dienstjahre, die durch fünf ohne Rest teilbar sind " & _
                                                    "möglich"
                                    buf_sd_status = "Fehler"
                                    ' Exit Try stops the whole loop, so later anniversary rows are
                                    ' left unprocessed. The Finally block still runs.
                                    Exit Try
                                Else
                                    ' For entries before the fixed cut-off date, the share earned
                                    ' up to that date (getTw92) is subtracted from every table
                                    ' value.
                                    If CDate(buf_eintritt) < CDate("01.01.1993") Then
                                        twJubimath92 = getTw92(jubiBetrag, dienstJahr)
                                    Else twJubimath92 = 0
                                    End If

                                    drErgZins = dtErgZinsen.NewRow()
                                    ' Goes through the valuation dates from column 11 up to the
                                    ' pension age column. Only dates after 10 years of service and
                                    ' up to the anniversary year produce a value.
                                    For jj = 11 To buf_Altersrente_ab
                                        If IsDate(bufjubiAb) Then
                                            dienstZeit = (DateDiff(DateInterval.Day, CDate(bufjubiAb), buf_tws(jj)) / 365.25)
                                        Else
                                            dienstZeit = (DateDiff(DateInterval.Day, CDate(buf_eintritt), buf_tws(jj)) / 365.25)
                                        End If
                                        ' Service years are rounded to a whole year before the
                                        ' table lookup. For example, 12.6 years reads the table
                                        ' entry for year 13.
                                        altersgrenzeJahr = runden(dienstZeit, 0)
                                        If dienstZeit > 10 AndAlso
                                           dienstZeit <= dienstJahr Then
                                            If buf_tws(jj) < expDate Then
                                                ' Worked case: amount 1000, anniversary 20 and 13
                                                ' service years give 465 minus the pre-cut-off
                                                ' share. A zero or negative difference leaves the
                                                ' matrix cell unchanged.
                                                tmpTW = (getJubiPauschal(jubiBetrag, altersgrenzeJahr,
                                                                    dienstJahr) -
                                                         twJubimath92)

                                                If tmpTW > 0 Then

                                                    buf_tw(16, jj) = tmpTW + buf_tw(16, jj)

                                                    ' The column GZ(xm) is the one reported in the
                                                    ' results row. jubiFaktor still holds the factor
                                                    ' from the getJubiPauschal call just above.
                                                    If jj = GZ(xm) Then
                                                        drErgZins("twJub") = runden(tmpTW, 0)
                                                        drErgZins("faktor") = jubiFaktor
                                                        drErgZins("dienstJahr") = altersgrenzeJahr

                                                        ' The fluctuation percentage comes from
                                                        ' getFlukVektor, using an end age no higher than
                                                        ' buf_Altersrente_ab, and is read at column GZ(xm).
                                                        If rgFlukJubi Then
                                                            If useLinearFluktuation Then
                                                                If rgFlukEndalter > buf_Altersrente_ab Then
                                                                    SignatureJubiFleks = getFlukVektor(buf_Altersrente_ab, rgFlukWert)
                                                                Else
                                                                    SignatureJubiFleks = getFlukVektor(rgFlukEndalter, rgFlukWert)
                                                                End If

                                                                dienstJ = SignatureJubiFleks(GZ(xm))

                                                                ' Reduces the value by that percentage. For example,
                                                                ' twJub 1000 with a 5% entry becomes 950.
                                                                drErgZins("twJub") = drErgZins("twJub") - ((dienstJ / 100) * drErgZins("twJub"))
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                    ' A results row is written only for anniversaries still ahead
                                    ' of the calculation date.
                                    If rgBerechnungsStichTag < expDate Then
                                        drErgZins.Item("jahr") = dienstJahr
                                        drErgZins.Item("zins") = DBNull.Value
                                        drErgZins.Item("persid") = bufPersId

                                        drErgZins.Item("restlaufzeit") = DBNull.Value
                                        drErgZins.Item("zusage") = persKonto.Item("betrag")
                                        drErgZins.Item("Urlaub") = persKonto.Item("Urlaub")
                                        If UrlaubVerg > 0 Then
                                            drErgZins.Item("UrlaubBetrag") = UrlaubVerg
                                        Else
                                            drErgZins.Item("UrlaubBetrag") = DBNull.Value
                                        End If
                                        ' If the loop never reached GZ(xm), twJub is still empty,
                                        ' and tw92 is written as 0 instead of the subtracted
                                        ' share.
                                        If drErgZins.Item("twJub") & "" = "" Then
                                            drErgZins.Item("tw92") = 0
                                        Else
                                            If drErgZins.Item("twJub") = 0 Then
                                                drErgZins.Item("tw92") = 0
                                            Else
                                                drErgZins.Item("tw92") = twJubimath92
                                            End If
                                        End If

                                        dtErgZinsen.Rows.Add(drErgZins)
                                    End If
                                End If
                            Else

                                If isRechtEStG Then
                                    ' The fixed-rate path values the lump sum at the rate given by
                                    ' the string "5,5" divided by 100, with no interest lookup.
                                    rgJubiMath = getJubiMath(jubiBetrag, dienstJahr, "5,5" / 100, buf_tw)

                                    If CDate(buf_eintritt) < CDate("01.01.1993") Then
                                        For jj = 11 To buf_Altersrente_ab

                                            ' Finds the first column dated in the cut-off year and
                                            ' takes the value at the year end. The column value is
                                            ' used directly when the column is the year end or
                                            ' opt_vtalter is set. Otherwise the code interpolates
                                            ' by days toward the next column.
                                            If buf_tws(jj).Year = 1992 Then
                                                If buf_tws(jj) = DateSerial(1992, 12, 31) Or opt_vtalter Then ' Datum ist gleich Eintritt Altersgrenze
                                                    twJubimath92 = rgJubiMath(1, jj)
                                                    Exit For
                                                Else
                                                    ' Worked case: values of 1000 and 1200 with 73 days
                                                    ' left to year end give 200 / 365 * 73 = 40, so the
                                                    ' share is 1040.
                                                    bufZinsErg = rgJubiMath(1, jj + 1) - rgJubiMath(1, jj)
                                                    bufZinsErg = bufZinsErg / 365 * DateDiff(DateInterval.Day, buf_tws(jj), DateSerial(1992, 12, 31))
                                                    twJubimath92 = rgJubiMath(1, jj) + bufZinsErg
                                                    Exit For
                                                End If
                                            End If
                                        Next

                                        ' Subtracts that share from every column of row 1 and
                                        ' floors the result at 0, so no column goes negative.
                                        For jj = 11 To buf_Altersrente_ab
                                            rgJubiMath(1, jj) = runden(rgJubiMath(1, jj) - twJubimath92, 0)
                                            If rgJubiMath(1, jj) < 0 Then rgJubiMath(1, jj) = 0
                                        Next
                                    End If

                                    If rgBerechnungsStichTag < expDate Then
                                        drErgZins = dtErgZinsen.NewRow()
                                        ' Before the EStG start date the reported value is 0. In
                                        ' that case tw92 is stored as DBNull instead of the share.
                                        If rgBerechnungsStichTag >= stichtagEStG Then
                                            drErgZins.Item("twJub") = runden(rgJubiMath(1, GZ(xm)), 0)
                                        Else
                                            drErgZins.Item("twJub") = 0
                                        End If
                                        drErgZins.Item("jahr") = dienstJahr
                                        drErgZins.Item("zins") = "5,5"
                                        drErgZins.Item("persid") = bufPersId
                                        drErgZins.Item("restlaufzeit") = DBNull.Value
                                        drErgZins.Item("zusage") = persKonto.Item("betrag")
                                        drErgZins.Item("Urlaub") = persKonto.Item("Urlaub")
                                        If UrlaubVerg > 0 Then
                                            drErgZins.Item("UrlaubBetrag") = UrlaubVerg
                                        Else
                                            drErgZins.Item("UrlaubBetrag") = DBNull.Value
                                        End If
                                        If drErgZins.Item("twJub") = 0 Then
                                            drErgZins.Item("tw92") = DBNull.Value
                                        Else
                                            drErgZins.Item("tw92") = twJubimath92
                                        End If
                                        dtErgZinsen.Rows.Add(drErgZins)
                                    End If
                                Else

                                    ' Service time up to the calculation date. When it is not
                                    ' positive, no interest lookup or recalculation happens, and
                                    ' rgJubiMath keeps whatever it held before.
                                    dienstZeit = (DateDiff(DateInterval.Day, CDate(buf_eintritt),
                                                                    rgBerechnungsStichTag) / 365.25)

                                    Dim anZ As Integer
                                    ' Sets which row of the getJubiMath result is used: row 2 in
                                    ' the present-value method, row 1 otherwise.
                                    If isBarwertVerfahren Then
                                        anZ = 2
                                    Else
                                        anZ = 1
                                    End If

                                    If dienstZeit > 0 Then

                                        ' A rate stored on the row is passed to the cache. -1 is
                                        ' passed when no numeric rate is present.
                                        If IsNumeric("" & persKonto.Item("zins")) Then
                                            'jahreszins auslesen. wenn nicht gefunden den zins aus Projektdaten setzen
                                            zins = CSng(persKonto.Item("zins"))
                                        Else
                                            zins = -1
                                        End If
                                        ' The interest rate is looked up for the anniversary date,
                                        ' which is the start date moved forward by the row's Jahr.
                                        If IsDate(bufjubiAb) Then
                                            zinsJahresZinsFuss = cache.getJahresZinsFuss(mid, Vart.jubi, zins,
                                                                                         DateSerial(CInt(CDate(bufjubiAb).Year + persKonto.Item("jahr")),
                                                                                                    CDate(bufjubiAb).Month, CDate(bufjubiAb).Day))
                                        Else
                                            zinsJahresZinsFuss = cache.getJahresZinsFuss(mid, Vart.jubi, zins,
                                                                                         DateSerial(CInt(CDate(buf_eintritt).Year + persKonto.Item("jahr")),
                                                                                                    CDate(buf_eintritt).Month, CDate(buf_eintritt).Day))
                                        End If

                                        jahresZinssatz = CSng(zinsJahresZinsFuss.Item("zins"))

                                        If Not isBarwertVerfahren Then

                                            ' Ratable variant: each column is scaled by elapsed
                                            ' service over the anniversary year. For example, 3000
                                            ' at 6 years of a 25-year anniversary becomes 3000 * 6
                                            ' / 25 = 720.
                                            If rgJubiRatierlich Then
                                                rgJubiMath = getJubiMath(jubiBetrag, dienstJahr, jahresZinssatz / 100, buf_tw)
                                                For jj = 11 To buf_Altersrente_ab
                                                    If IsDate(bufjubiAb) Then
                                                        dienstZeit = (DateDiff(DateInterval.Day, CDate(bufjubiAb), buf_tws(jj)) / 365.25)
                                                    Else
                                                        dienstZeit = (DateDiff(DateInterval.Day, CDate(buf_eintritt), buf_tws(jj)) / 365.25)
                                                    End If
                                                    rgJubiMath(anZ, jj) = rgJubiMath(anZ, jj) * dienstZeit / dienstJahr
                                                Next

                                            Else
                                                rgJubiMath = getJubiMath(jubiBetrag, dienstJahr, jahresZinssatz / 100, buf_tw)
                                            End If
                                        Else
                                            rgJubiMath = getJubiMath(jubiBetrag, dienstJahr, jahresZinssatz / 100, buf_tw)
                                        End If

                                        ' Same cut-off-year interpolation as the fixed-rate path,
                                        ' applied to row anZ. Here the share is only reported in
                                        ' tw92 and is not subtracted from the values.
                                        For jj = 11 To buf_Altersrente_ab
                                            tmpExp = buf_tws(jj)
                                            If tmpExp.Year = 1992 Then
                                                If buf_tws(jj) = DateSerial(1992, 12, 31) Or opt_vtalter Then ' Datum ist gleich Eintritt Altersgrenze
                                                    twJubimath92 = rgJubiMath(anZ, jj)
                                                    Exit For
                                                Else
                                                    bufZinsErg = rgJubiMath(anZ, jj + 1) - rgJubiMath(anZ, jj)
                                                    bufZinsErg = bufZinsErg / 365 * DateDiff(DateInterval.Day, buf_tws(jj), DateSerial(1992, 12, 31))
                                                    twJubimath92 = rgJubiMath(anZ, jj) + bufZinsErg
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If

                                    If rgBerechnungsStichTag < expDate Then
                                        'neuen Datensatz anlegen, dabei zinsen noch einsetzen
                                        drErgZins = dtErgZinsen.NewRow()
                                        ' The reported value is the one at column GZ(xm), with the
                                        ' same optional fluctuation reduction as in the table
                                        ' method.
                                        drErgZins.Item("twJub") = runden(rgJubiMath(anZ, GZ(xm)), 0)

                                        If rgFlukJubi Then
                                            If useLinearFluktuation Then
                                                If rgFlukEndalter > buf_Altersrente_ab Then
                                                    SignatureJubiFleks = getFlukVektor(buf_Altersrente_ab, rgFlukWert)
                                                Else
                                                    SignatureJubiFleks = getFlukVektor(rgFlukEndalter, rgFlukWert)
                                                End If

                                                dienstJ = SignatureJubiFleks(GZ(xm))

                                                drErgZins.Item("twJub") = drErgZins.Item("twJub") - ((dienstJ / 100) * drErgZins.Item("twJub"))
                                            End If
                                        End If

                                        drErgZins.Item("jahr") = dienstJahr
                                        drErgZins.Item("zins") = jahresZinssatz
                                        drErgZins.Item("persid") = bufPersId
                                        drErgZins.Item("zusage") = persKonto.Item("betrag")
                                        drErgZins.Item("Urlaub") = persKonto.Item("Urlaub")
                                        If UrlaubVerg > 0 Then
                                            drErgZins.Item("UrlaubBetrag") = UrlaubVerg
                                        Else
                                            drErgZins.Item("UrlaubBetrag") = DBNull.Value
                                        End If
                                        ' tw92 is filled in only when a nonzero twJub was
                                        ' reported.
                                        If drErgZins.Item("twJub") & "" = "" Then
                                            drErgZins.Item("tw92") = 0
                                        Else
                                            If drErgZins.Item("twJub") = 0 Then
                                                drErgZins.Item("tw92") = 0
                                            Else
                                                drErgZins.Item("tw92") = twJubimath92
                                            End If
                                        End If

                                        dtErgZinsen.Rows.Add(drErgZins)
                                    End If
                                End If

                                ' Stops with an error if no result matrix exists for a non-table
                                ' anniversary.
                                If rgJubiMath Is Nothing Then Err.Raise(vbObjectError + 513, "Jubiläumsberechnung", "Fehler in Berechung Jubiläumsrückstellung")

                                ' Adds the result into row 16 for columns up to the anniversary
                                ' date. Row 2 is used in the present-value method and row 1
                                ' otherwise. Columns before the EStG start date are set to 0,
                                ' which also clears anything earlier anniversaries added there.
                                For jj = 11 To buf_Altersrente_ab
                                    If expDate < buf_tws(jj) Then Exit For
                                    If buf_tws(jj) >= stichtagEStG Then
                                        If isBarwertVerfahren Then
                                            buf_tw(16, jj) = runden(rgJubiMath(2, jj) + buf_tw(16, jj), 0)
                                        Else
                                            buf_tw(16, jj) = runden(rgJubiMath(1, jj) + buf_tw(16, jj), 0)
                                        End If
                                    Else
                                        buf_tw(16, jj) = 0
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Err.Raise(vbObjectError + 513, "Jubiläumsberechnung", ex.Message)

        Finally
            ' This runs even after an error or Exit Try. It publishes the value at GZ(xm) and at
            ' the following column as labTWJub and labTWJubFJ, with negatives clamped to 0.
            stichtagIndex = GZ(xm)
            labTWJub = buf_tw(16, stichtagIndex)
            If labTWJub < 0 Then labTWJub = 0
            labTWJubFJ = buf_tw(16, stichtagIndex + 1)
            If labTWJubFJ < 0 Then labTWJubFJ = 0

        End Try


        Return buf_tw_zwischen

    End Function

    ''' <summary>
    ''' Works out the table share already earned at the cut-off year end. Years from entry to that
    ''' date are divided by 365.25 and rounded, then looked up with the same table as the
    ''' anniversary. For example, 7.6 years rounds to 8 and reads entry 8.
    ''' </summary>
    Private Function getTw92(betrag As Single, jubiJahr As Integer) As Double

        Dim einstiegsJahr As Single
        Dim dientsJahr As Integer

        einstiegsJahr = (DateDiff(DateInterval.Day, CDate(buf_eintritt), CDate("31.12.1992")) / 365.25)
        dientsJahr = runden(einstiegsJahr, 0)

        getTw92 = getJubiPauschal(betrag, dientsJahr, jubiJahr)
    End Function
    ''' <summary>
    ''' Checks the anniversary grid before saving. Column 0 is the year, column 1 the vacation days
    ''' and column 2 the amount. The first failing row shows a message and returns False.
    ''' </summary>
    Friend Function plausiJubiDatenFromGrid(ByVal grdJubi As DataGridView) As Boolean
        Dim jahrkoll As Collection = New Collection
        Dim jahretxt As String
        Dim r As DataGridViewRow

        ' Commits any cell still being edited so that its value is included in the checks.
        grdJubi.EndEdit()

        For Each r In grdJubi.Rows
            If ("" & r.Cells(0).Value).ToString.Trim <> "" Then
                ' The "0" prefix keeps the text numeric for later conversion. The same prefixed
                ' text is used as the duplicate key, so "5" and "05" are stored as different keys.
                jahretxt = "0" & r.Cells(0).Value
                If Not IsNumeric(jahretxt) Then
                    MsgBox("Zahl erwartet", MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
                    Return False
                ElseIf CDbl(jahretxt) <= 0 Then
                    MsgBox("Jubiläumsjahr muss größer 0 sein", MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
                    Return False
                ElseIf jahrkoll.Contains(jahretxt) Then
                    MsgBox("Das Jahr " & jahretxt & " ist mehrmals vorhanden", MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
                    Return False
                Else
                    jahrkoll.Add("", jahretxt)
                End If
            End If
            ' The factor tables stop at 60 years, so larger years are rejected here. An empty cell
            ' converts to 0 and passes this check.
            If CInt("0" & r.Cells(0).Value) > 60 Then
                grdJubi.Focus()
                show_msg("Eine Dienstzeit von mehr als 60 Jahren kann nicht berücksichtigt werden.", MsgBoxStyle.Exclamation)
                Return False
            End If
            If r.Cells(0).Value IsNot Nothing Then
                ' A year without an amount, or an amount without a year, is rejected.
                If r.Cells(0).Value & "" <> "" AndAlso "" & r.Cells(2).Value = "" Then
                    grdJubi.Focus()
                    show_msg("Bitte geben Sie ein Jubiläumsjahr und einen Betrag in Euro ein.", MsgBoxStyle.Exclamation)
                    Return False
                ElseIf r.Cells(0).Value & "" = "" AndAlso r.Cells(2).Value & "" <> "" Then
                    grdJubi.Focus()
                    show_msg("Bitte geben Sie ein Jubiläumsjahr und einen Betrag in Euro ein.", MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            If ("" & r.Cells(2).Value).ToString.Trim <> "" Then
                If Not IsNumeric(r.Cells(2).Value) Then
                    grdJubi.Focus()
                    show_msg("Bitte geben einen Betrag in Euro ein.", MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            If ("" & r.Cells(1).Value).ToString.Trim <> "" Then
                If Not IsNumeric(r.Cells(1).Value) Then
                    grdJubi.Focus()
                    show_msg("Bitte geben Sie eine Tagesanzahl ein.", MsgBoxStyle.Exclamation)
                    Return False
                Else
                    Dim out As Integer
                    ' Days must be a whole number written exactly as CStr prints it. "3.5" fails
                    ' because Int gives 3, and "03" fails because it prints as "3".
                    out = CInt(Int(r.Cells(1).Value))
                    If CStr(out) <> CStr(r.Cells(1).Value).Trim Then
                        grdJubi.Focus()
                        show_msg("Bitte geben Sie eine Tagesanzahl ein.", MsgBoxStyle.Exclamation)
                        Return False
                    End If
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Sets up the result grid's context menu. Item i stands for grid column i-2. Fixed items from
    ''' 12 to 24 are then shown or hidden by the global feature flags.
    ''' </summary>
    Friend Sub openContextMenuGrdErgebnis(ContextMenuGrdErgebnis As ContextMenuStrip, grdErgebnis As DataGridView)

        ' With AutoClose off, the menu stays open while several columns are toggled.
        ContextMenuGrdErgebnis.AutoClose = False

        ' In the ATZ-only or anniversary-only mode, the first two column items are shown and every
        ' other column item is hidden.
        If glob_NurAtz Or glob_NurJubi Then
            ContextMenuGrdErgebnis.Items(2).Visible = True
            ContextMenuGrdErgebnis.Items(3).Visible = True

            For i As Integer = 4 To grdErgebnis.ColumnCount + 1
                Dim menuItem As ToolStripMenuItem = ContextMenuGrdErgebnis.Items.Item(i)
                menuItem.Visible = False
            Next
        Else

            ' Checkmarks follow the current column visibility. The menu must have at least
            ' ColumnCount + 2 items.
            For i As Integer = 2 To grdErgebnis.ColumnCount + 1
                'Die Spalten können über das Kontextmenu ein-/ausgeblendet werden.
                Dim menuItem As ToolStripMenuItem = ContextMenuGrdErgebnis.Items.Item(i)
                menuItem.Checked = grdErgebnis.Columns(i - 2).Visible
            Next
        End If
        ' These flag settings run last, so for items 12 to 24 they override any visibility set in
        ' the column loop above.
        If Not glob_beih Then
            ContextMenuGrdErgebnis.Items(13).Visible = False
            ContextMenuGrdErgebnis.Items(14).Visible = False
            ContextMenuGrdErgebnis.Items(12).Visible = False
        Else
            ContextMenuGrdErgebnis.Items(13).Visible = True
            ContextMenuGrdErgebnis.Items(14).Visible = True
            ContextMenuGrdErgebnis.Items(12).Visible = True
        End If

        If Not glob_atz Then
            ContextMenuGrdErgebnis.Items(15).Visible = False
            ContextMenuGrdErgebnis.Items(16).Visible = False
            ContextMenuGrdErgebnis.Items(17).Visible = False
            ContextMenuGrdErgebnis.Items(18).Visible = False
        Else
            ContextMenuGrdErgebnis.Items(15).Visible = True
            ContextMenuGrdErgebnis.Items(16).Visible = True
            ContextMenuGrdErgebnis.Items(17).Visible = True
            ContextMenuGrdErgebnis.Items(18).Visible = True
        End If

        If Not glob_Jubilaeum Then
            ContextMenuGrdErgebnis.Items(19).Visible = False
        Else
            ContextMenuGrdErgebnis.Items(19).Visible = True
        End If
        If glob_prognose Then
            ContextMenuGrdErgebnis.Items(20).Visible = True
        Else
            ContextMenuGrdErgebnis.Items(20).Visible = False
        End If
        If glob_zinsvektor Then
            ContextMenuGrdErgebnis.Items(21).Visible = True
        Else
            ContextMenuGrdErgebnis.Items(21).Visible = False
        End If
        ContextMenuGrdErgebnis.Items(22).Visible = glob_7jahreZins
        ContextMenuGrdErgebnis.Items(23).Visible = glob_7jahreZins
        ContextMenuGrdErgebnis.Items(24).Visible = glob_7jahreZins

    End Sub
    ''' <summary>
    ''' Finds the highest numeric PersNr for the given MID and returns it plus one. Non-numeric
    ''' numbers are ignored, and a MID with no persons gets "1". For example, 3, 7 and "A1" give
    ''' "8".
    ''' </summary>
    Friend Function get_new_persnr(ByVal mid As Long, leaveOpen As Boolean) As String
        'Jede Person einer Mitarbeiter Id bekommt eine fortlaufende Nummer
        Dim m_df As New clsMultiDS
        Dim dt As DataTable
        Dim r As DataRow

        get_new_persnr = 0
        m_df.setFromTo("Select PersNr " & _
                    "from Person " & _
                    "where MID = " & mid & " " & _
                    "order by PersNr", "Person", hpr5Conn, leaveOpen:=leaveOpen)
        dt = m_df.get_DataTable("Person")

        get_new_persnr = 0
        If dt.Rows.Count > 0 Then
            For Each r In dt.Rows
                If IsNumeric(r.Item("PersNr")) Then
                    If CLng(get_new_persnr) < CLng(r.Item("PersNr")) Then _
                     get_new_persnr = CStr(r.Item("PersNr"))
                End If
            Next
        End If
        m_df = Nothing

        ' The result is converted to a string through the String return type.
        get_new_persnr = CDbl(get_new_persnr) + 1

    End Function

    ''' <summary>
    ''' Keeps only the comma-separated parts that parse as Long and joins them back with commas, so
    ''' only integers reach the SQL text. For example, "12, x,7" gives "12,7", and Nothing gives "".
    ''' </summary>
    Private Function nurZahlenListe(ByVal idListe As String) As String
        Dim teile As New List(Of String)
        Dim wert As Long
        For Each teil As String In ("" & idListe).Split(","c)
            If Long.TryParse(teil.Trim, wert) Then teile.Add(wert.ToString)
        Next
        Return String.Join(",", teile)
    End Function

    ''' <summary>
    ''' For an ACCESS server, deletes the stored results of the listed persons from the dependent
    ''' tables. The anniversary tables are included only when glob_Jubilaeum is set.
    ''' </summary>
    Friend Sub jubiLoeschWeitergabe(persId As String)


        Try
            Dim idListe As String = nurZahlenListe(persId)
            If hpr5Conn.server = serverTyp.ACCESS Then
                If glob_Jubilaeum Then
                    hpr5Conn.CallSQL("delete from persjub where  persid in(" & idListe & ")", True, False)
                    hpr5Conn.CallSQL("delete from persErgZinsen where  persid in(" & idListe & ")", True, False)
                End If
                hpr5Conn.CallSQL("delete from persErg2 where  persid in(" & idListe & ")", True, False)
                hpr5Conn.CallSQL("delete from persErg where  persid in(" & idListe & ")", True, False)
                hpr5Conn.CallSQL("delete from persTW where  persid in(" & idListe & ")", True, False)

            End If
        Catch ex As Exception
            ' A failure shows a message box and is not raised further. Deletes that ran before the
            ' failure remain done.
            MsgBox("Fehler in Zeile 784: " & ex.Message, MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
        End Try

    End Sub
    ''' <summary>
    ''' For an ACCESS server, deletes rows in the dependent tables whose persid no longer exists in
    ''' Person. PersAnrGRV is handled in its own Try, so a failure there does not affect the other
    ''' deletes.
    ''' </summary>
    Friend Sub jubiLoeschWeitergabe()
    
        Try
            If hpr5Conn.server = serverTyp.ACCESS Then
                If glob_Jubilaeum Then
                    hpr5Conn.CallSQL("delete from persjub where not persid in(select id from Person)", True, False)
                    hpr5Conn.CallSQL("delete from persErgZinsen where not persid in(select id from Person)", True, False)
                End If
                hpr5Conn.CallSQL("delete from persErg2 where not persid in(select id from Person)", True, False)
                hpr5Conn.CallSQL("delete from persErg where not persid in(select id from Person)", True, False)
                hpr5Conn.CallSQL("delete from persTW where not persid in(select id from Person)", True, False)
                Try ' if necessary PersAnrGRV follows
                    hpr5Conn.CallSQL("delete from PersAnrGRV where not persid in(select id from Person)", True, False)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 784: " & ex.Message, MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
        End Try

    End Sub

End Module
