' Reads one input row's salary, pension and service-crediting values and stores them in
' module-level fields such as gehalt, svjahre, anrbeg, kuerzfak, pens and the part-time arrays.
' The value comes either from the DataTable array dtExcel or from the split field array varr, and
' umsetzungslogik selects which source and which column is read. Each Boolean getter returns True
' on success. On bad input it writes a message through schreibe_fehler with the row index and
' returns False. Some getters read fields set earlier: get_kuerzfak converts anrbeg and gebdatum,
' and get_tzvals checks years against gebjahr, so those fields must already hold valid values.
Partial Module BSS


    ''' <summary>
    ''' Produces gehalt as a number. For the default layout, column 23 must hold whole cents, so
    ''' "123456" becomes 1234.56. Text containing "." or "," is rejected, and a blank cell keeps
    ''' "0".
    ''' </summary>
    Private Function get_gehalt(zeile As Integer) As Boolean

        Dim gehaltstring As String = ""

        ' Any runtime error below, such as a failed conversion or a missing column, jumps to the
        ' handler at the end, which reports a generic invalid salary.
        On Error GoTo err_glfehler
        Select Case umsetzungslogik
            Case bssTALVONIA
                gehaltstring = dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 15))
            Case bssVelnoto
                gehaltstring = 0
            Case bssSolveza
                ' Each getter checks UBound before indexing varr, so a short row falls back to a
                ' default instead of raising an index error.
                If UBound(varr) > 8 Then
                    If IsNumeric(varr(9)) Then
                        gehaltstring = varr(9)
                        ' The string-to-number comparison treats any numeric zero as 0. For
                        ' example, "0" & "0" gives "00", which equals 0, so a zero amount is
                        ' replaced by "0" & dummy.
                        If "0" & gehaltstring = 0 Then gehaltstring = "0" & dummy
                    Else
                        gehaltstring = "0" & dummy
                    End If
                Else
                    gehaltstring = "0" & dummy
                End If
            Case Else
                gehaltstring = "0"
                If UBound(varr) > 22 Then
                    If Trim(varr(23) & "") = "" Then
                        'nur im Parallellauf
                    Else
                        gehaltstring = varr(23)
                        If gehaltstring.IndexOf(".") > -1 OrElse gehaltstring.IndexOf(",") > -1 Then
                            schreibe_fehler(zeile, "Gehalt muss in Centbeträgen angegeben werden: " & gehaltstring)
                            Return False
                        Else
                            ' The Double result is stored back into the String variable, so the
                            ' numeric check further down sees its text form.
                            gehaltstring = CDbl(varr(23)) / 100
                        End If
                    End If
                End If
        End Select

        ' A blank result, for example from an empty table cell, becomes zero rather than an error.
        If Trim(gehaltstring) = "" Then gehaltstring = 0
        If IsNumeric(gehaltstring) Then
            gehalt = gehaltstring
            Return True
        Else
            schreibe_fehler(zeile, "ungültiges Gehalt")
            Return False
        End If
        Exit Function
err_glfehler:
        schreibe_fehler(zeile, "ungültiges Gehalt")
        Return False
    End Function

    ''' <summary>
    ''' Sets tzulage without any error reporting. For bssTALVONIA it is True when dtExcel(3) has at
    ''' least one row with this row's BuKr and PersNr and Lohnart '0325'.
    ''' </summary>
    Private Sub get_tzulage(zeile As Integer)
        Dim dv As DataView

        Select Case umsetzungslogik
            Case bssTALVONIA
                dv = dtExcel(3).DefaultView
                ' Single quotes are doubled so the values stay literal inside the RowFilter
                ' expression. The filter stays set on the table's DefaultView after this method
                ' returns.
                dv.RowFilter = "BuKr = '" & Replace(dtExcel(0).Rows(zeile).Item("BuKr") & "", "'", "''") & "' and PersNr = '" & Replace(dtExcel(0).Rows(zeile).Item("PersNr") & "", "'", "''") & "' and Lohnart = '0325'"
                If dv.Count = 0 Then
                    tzulage = False
                Else
                    tzulage = True
                End If
            Case bssVelnoto
                tzulage = False
            Case Else
                tzulage = False
                If UBound(varr) > 21 Then
                    ' Only the exact text "T" in column 22 sets the flag.
                    If varr(22) = "T" Then tzulage = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Sets svjahre from column 24 for the default layout. Only a non-blank, non-numeric entry
    ''' fails.
    ''' </summary>
    Private Function get_svjahre(zeile As Integer) As Boolean
        Dim ret_state As Boolean

        On Error GoTo err_svjfehler
        Select Case umsetzungslogik
            Case bssSolveza
                svjahre = 0
                ret_state = True
            Case bssTALVONIA
                If feubea Then svjahre = vgFeu_svanr Else svjahre = 0
                ret_state = True
            Case bssVelnoto
                svjahre = 0
                ret_state = True
            Case Else
                If UBound(varr) > 23 Then
                    If Trim(varr(24)) = "" Then
                        svjahre = 0
                        ret_state = True
                    ElseIf IsNumeric(varr(24)) Then
                        ' CInt rounds fractional text to a whole number. A value outside the
                        ' Integer range raises an error that goes to the handler.
                        svjahre = CInt(varr(24))
                        ret_state = True
                    Else
                        svjahre = 0
                        ret_state = False
                        schreibe_fehler(zeile, "ungültige Anzahl Anrechnungsjahre SV: " & varr(24))
                    End If
                Else
                    svjahre = 0
                    ret_state = True
                End If
        End Select
        ' This runs after every layout, so a zero result, including an explicit "0" in column 24,
        ' is replaced by vgFeu_svanr when feubea is set and vgFeu_svanr is positive.
        If svjahre = 0 AndAlso feubea AndAlso vgFeu_svanr > 0 Then svjahre = vgFeu_svanr
        Return ret_state
        Exit Function
err_svjfehler:
        ret_state = False
        schreibe_fehler(zeile, "ungültige Anzahl Anrechnungsjahre SV: " & varr(24))
        Return ret_state
    End Function

    ''' <summary>
    ''' Reads column 25 for every layout, because the Select has only Case Else. anrFaktorVorhanden
    ''' records whether an entry exists, and anrfak is only written when it does.
    ''' </summary>
    Private Function get_anrfak(zeile As Integer) As Boolean
        Dim err_text As String = "ungültiger Anrechnungsfaktor SV"
        Try
            Select Case umsetzungslogik
                Case Else
                    If UBound(varr) > 24 Then
                        ' The message is built before the conversion, so a conversion failure
                        ' reports the raw text.
                        err_text = "ungültiger Anrechnungsfaktor SV: " & varr(25)
                        If varr(25).Trim = "" Then
                            anrFaktorVorhanden = False
                        Else
                            anrFaktorVorhanden = True
                            ' The "0" prefix lets an entry that starts with the decimal separator
                            ' still convert. Any text that still fails, or a missing element, is
                            ' caught and reported.
                            anrfak = CSng("0" & varr(25))
                        End If
                    Else
                        anrFaktorVorhanden = False
                    End If
            End Select
            Return True
        Catch ex As Exception
            schreibe_fehler(zeile, err_text)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sets anrbeg as date text. For the default layout it comes from column 26 via dataufbe,
    ''' falling back to eindatum, and then has the feubea shift and the minimum-age limit applied in
    ''' that order.
    ''' </summary>
    Private Function get_anrbeg(zeile As Integer) As Boolean
        Select Case umsetzungslogik
            Case bssTALVONIA
                ' With feubea and a date value, the start moves back vgFeu_zurech whole years with
                ' the same day and month. Otherwise the cell is taken unchecked.
                If feubea AndAlso IsDate(dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 15))) Then anrbeg = Format(DateAdd("yyyy", vgFeu_zurech * -1, CDate(dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 15)))), "dd.MM.yyyy") Else anrbeg = dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 15))
                Return True
            Case bssVelnoto
                anrbeg = eindatum
                Return True
            Case Else
                If UBound(varr) > 25 Then
                    If Not IsDate(dataufbe(varr(26))) Then
                        anrbeg = eindatum
                    Else
                        anrbeg = dataufbe(varr(26))
                    End If
                Else
                    anrbeg = eindatum
                End If
                ' This check also rejects an eindatum fallback that is not a date.
                If Not IsDate(anrbeg) Then
                    schreibe_fehler(zeile, "fehlerhafter Anrechnungsbeginn: '" & anrbeg & "'")
                    Return False
                Else
                    If feubea AndAlso vgFeu_zurech > 0 Then
                        anrbeg = Format(DateAdd("yyyy", vgFeu_zurech * -1, CDate(anrbeg)), "dd.MM.yyyy")
                        ' schreibe_fehler is used here as a notice; the method still returns True.
                        schreibe_fehler(zeile, "Feuerwehrbeamter: Anrechnungsbeginn geändert auf: " & anrbeg)
                    End If
                    Dim anrdate As Date
                    ' The limit is the birth date plus vgMindestalterAnrechnung years. For
                    ' example, with a birth year of 1980 and a value of 17, any earlier start
                    ' becomes the same day and month in 1997. Because it runs after the feubea
                    ' shift, it can undo part of that shift.
                    If vgMindestalterAnrechnung > 0 Then
                        anrdate = DateAdd(DateInterval.Year, vgMindestalterAnrechnung, CDate(gebdatum))
                        If CDate(anrbeg) < anrdate Then
                            ' Assigning the Date formats it with the current culture's short date
                            ' format, not the fixed "dd.MM.yyyy" used above.
                            anrbeg = anrdate
                            schreibe_fehler(zeile, "Anrechnungsbeginn wg. Mindestalter geändert auf: " & anrbeg)
                        End If
                    End If
                    Return True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Empty entries, such as the piece after the last ")", are skipped. For layouts other than
    ''' bssTallaNia, each entry needs "|" or ";" between year and factor.
    ''' </summary>
    Private Function plausiTZ(zeile As Integer, arr As String()) As Boolean
        ' Keys the Collection by the trimmed text before the first "|", so Add throws on a
        ' repeated year. For example, "2010|0.5" followed by "2010|1" throws. Any exception raised
        ' inside the Try is reported as a duplicate year.
        Dim teilzeitinfo As New Collection
        For i = 0 To arr.Length - 1
            If arr(i) = "" Then
                'leer
            Else
                Try
                    Dim tzstring As String = arr(i)
                    If umsetzungslogik <> bssTallaNia Then
                        If tzstring.IndexOf("|") = -1 And tzstring.IndexOf(";") = -1 Then
                            schreibe_fehler(zeile, "Fehler in den Teilzeitdaten: Format nicht richtig '(Jahr1|Faktor1)(Jahr2|Faktor2) ...'")
                            Return False
                        End If
                    End If
                    teilzeitinfo.Add(tzstring, Trim(Split(tzstring, "|")(0)))
                Catch ex As Exception
                    schreibe_fehler(zeile, "Fehler in den Teilzeitdaten: das Jahr " & Trim(Split(arr(i), "|")(0)) & " ist mehrfach vorhanden")
                    Return False
                End Try
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Parses column 27, for example "(2010|a)(2012;b)", into parallel arrays: tzjarr holds years
    ''' and tzfarr holds factors. Removing "(" and mapping ";" to "|" gives "2010|a)2012|b)".
    ''' Splitting on ")" then yields three pieces, the last one empty.
    ''' </summary>
    Private Function get_tzvals(zeile As Integer) As Boolean
        On Error GoTo err_tz
        tzvals_vorhanden = False
        Dim ret As Boolean = False
        Select Case umsetzungslogik
            Case bssTALVONIA
                Exit Function
            Case Else
                Dim i As Integer
                ' A row with fewer than 28 fields counts as success with no part-time data.
                If UBound(varr) < 27 Then 'sp (27) bzw.(28)
                    Return True
                Else
                    ' Text of two characters or fewer, such as "()", means no part-time data.
                    If varr(27).Trim().Length > 2 Then
                        Dim tzstring As String
                        If umsetzungslogik = bssTallaNia Then
                            tzstring = Replace(HPR6.bssTallaNia.getKDZtz(Trim(varr(27))), "(", "").Replace(";", "|")
                            ' For a String, "= Nothing" is also True for the empty string, so an
                            ' empty conversion result is rejected too.
                            If tzstring = Nothing Then schreibe_fehler(zeile, "Teilzeitdaten ungültig " & varr(27)) : Return False
                        Else
                            tzstring = Replace(Trim(varr(27)), "(", "").Replace(";", "|")
                        End If
                        tzfjarr = Split(tzstring, ")")
                        If Not plausiTZ(zeile, tzfjarr) Then Return False
                        ' The arrays match tzfjarr in size, but only indices up to UBound-1 are
                        ' filled. The final split piece, which is the text after the last ")", is
                        ' skipped by the loop.
                        ReDim tzfarr(UBound(tzfjarr)), tzjarr(UBound(tzfjarr))
                        For i = 0 To UBound(tzfjarr) - 1
                            tzfjarr(i) = Trim(Replace(tzfjarr(i), ")", ""))
                            Dim tzarr() As String = Split(tzfjarr(i), "|")
                            If UBound(tzarr) = 1 Then
                                ' Implicit conversions; non-numeric text raises a conversion
                                ' error, which gets the generic message.
                                Dim sngtz As Single = tzarr(1)
                                Dim jahrtz As Integer = tzarr(0)
                                ' Years must lie between gebjahr and gebjahr+115, and factors
                                ' between 0 and 1 inclusive. With gebjahr 1970, for example, 1969
                                ' and 2086 raise error 98, while 2085 passes.
                                If jahrtz < gebjahr Then
                                    Err.Raise(98)
                                ElseIf jahrtz > gebjahr + 115 Then
                                    Err.Raise(98)
                                ElseIf sngtz < 0 Then
                                    Err.Raise(97)
                                ElseIf sngtz > 1 Then
                                    Err.Raise(97)
                                Else
                                    tzjarr(i) = jahrtz
                                    tzfarr(i) = sngtz
                                End If
                            Else
                                ' A pair must split into exactly two parts; none or several "|"
                                ' raise error 99.
                                Err.Raise(99, "", "")
                            End If
                        Next
                        tzvals_vorhanden = True
                        Return True
                    Else
                        tzvals_vorhanden = False
                        Return True
                    End If
                End If
        End Select
        Exit Function
' Custom error numbers select the message, and every failure clears tzvals_vorhanden.
err_tz:
        Select Case Err.Number
            Case 99
                schreibe_fehler(zeile, "Unvollständiges Teilzeit-Wertepaar in " & varr(27))
            Case 98
                schreibe_fehler(zeile, "Ungültiges Jahr in Teilzeitinfo " & varr(27))
            Case 97
                schreibe_fehler(zeile, "Ungültiger Faktor in Teilzeitinfo " & varr(27))
            Case Else
                schreibe_fehler(zeile, "Fehler in Teilzeitinformationen: " & varr(27))
        End Select
        tzvals_vorhanden = False
        Return False
    End Function

    ''' <summary>
    ''' Sets kuerzfak. A non-blank ausdatum forces 1 before any layout is considered. For
    ''' bssSolveza, and for short default-layout rows, the existing value is left unchanged.
    ''' </summary>
    Private Function get_kuerzfak(zeile As Integer) As Boolean
        On Error GoTo err_vmfehler
        If Trim(ausdatum) <> "" Then
            kuerzfak = 1
            Return True
        End If
        Dim kf As String
        Select Case umsetzungslogik
            Case bssSolveza
                Return True
            Case bssTALVONIA
                If HPR6.bssTALVONIA.get_TalvoNia_utage(zeile, dtExcel, feubea, vgFeu_zurech, vgFeu_arab, vgVjStichTag, vgStichTag) Then
                    ' Converts anrbeg and gebdatum to dates, so both must already be valid here.
                    kuerzfak = HPR6.bssTALVONIA.get_TalvoNia_kuerzfak(zeile, dtExcel, CDate(anrbeg), feubea, vgFeu_zurech, vgFeu_arab, CDate(gebdatum), vgVjStichTag, vgStichTag)
                    Return True
                Else
                    Return False
                End If
            Case bssVelnoto
                ' Only rows whose column 14 is exactly "Sonderurlaub unbezahlt" can get a factor
                ' other than 1.
                If varr(14) = "Sonderurlaub unbezahlt" Then
                    Dim vonabs As String
                    Dim vonBerech As String
                    Dim bisBerech As String
                    Dim krzfak As Single
                    If Trim(varr(21)) <> "" Then
                        If IsDate(Trim(varr(21))) Then
                            vonBerech = Format(CDate(Trim(varr(21))), "yyyyMMdd")
                        Else
                            schreibe_fehler(zeile, "fehlerhafter Abwesenheitsbeginn: " & varr(21))
                            Return False
                        End If
                    Else
                        ' Dates become yyyyMMdd text, so string comparison follows date order. A
                        ' blank start becomes "00000000" and a blank end becomes "99999999",
                        ' leaving that side open.
                        vonBerech = "00000000"
                    End If
                    If Trim(varr(22)) <> "" Then
                        If IsDate(Trim(varr(22))) Then
                            vonabs = Format(CDate(Trim(varr(22))), "yyyyMMdd")
                        Else
                            schreibe_fehler(zeile, "fehlerhaftes Abwesenheitsende: " & varr(22))
                            Return False
                        End If
                    Else
                        vonabs = "99999999"
                    End If
                    bisBerech = Format(vgStichTag, "yyyyMMdd")
                    ' The factor is 0.5 only when vgStichTag falls within start and end inclusive.
                    ' For example, a start of "20200101", a blank end and a key date of "20221231"
                    ' gives 0.5.
                    If bisBerech >= vonBerech Then
                        If bisBerech <= vonabs Then
                            krzfak = 0.5
                            kuerzfak = krzfak
                            Return True
                        Else
                            krzfak = 1
                            kuerzfak = krzfak
                            Return True
                        End If
                    Else
                        krzfak = 1
                        kuerzfak = krzfak
                        Return True
                    End If
                Else
                    kuerzfak = 1
                    Return True
                End If
            Case Else
                If UBound(varr) > 27 Then
                    If Trim(varr(28)) = "" Then
                        kf = "1"
                    Else
                        kf = varr(28)
                    End If
                    ' Text is converted on assignment. Text that does not convert jumps to the
                    ' handler, which reports the raw kf.
                    kuerzfak = kf
                End If
        End Select
        Return True
        Exit Function
err_vmfehler:
        schreibe_fehler(zeile, "fehlerhafter Kürzungsfaktor: " & kf)
        Return False
    End Function

    ''' <summary>
    ''' Sets pens according to the layout. For the default layout, column 30 is in whole cents, and
    ''' the "0" prefix turns a blank cell into 0, while "150000" gives 1500.
    ''' </summary>
    Private Function get_pens(zeile As Integer) As Boolean
        On Error GoTo err_rente
        Dim betragstring As String = ""
        Select Case umsetzungslogik
            Case bssTALVONIA
                Dim dv As DataView
                dv = dtExcel(2).DefaultView
                dv.RowFilter = "BuKr = '" & Replace(dtExcel(0).Rows(zeile).Item("BuKr") & "", "'", "''") & "' and PersNr = '" & Replace(dtExcel(0).Rows(zeile).Item("PersNr") & "", "'", "''") & "'"
                If dv.Count = 0 Then
                Else
                    ' Only the first matching row of dtExcel(2) is used. With no match, the amount
                    ' stays "".
                    betragstring = dv(0)("Betrag")
                End If
            Case bssVelnoto
                If UBound(varr) > 24 Then
                    betragstring = varr(25)
                End If
            Case bssSolveza
                If UBound(varr) > 8 Then
                    If IsNumeric(varr(9)) Then
                        betragstring = varr(9)
                        ' Same zero replacement as for the salary in column 9.
                        If "0" & betragstring = 0 Then betragstring = "0" & dummy
                    Else
                        betragstring = "0" & dummy
                    End If
                Else
                    betragstring = "0" & dummy
                End If
            Case Else
                If UBound(varr) > 29 Then
                    betragstring = varr(30) & ""
                    If betragstring.IndexOf(".") > -1 OrElse betragstring.IndexOf(",") > -1 Then
                        schreibe_fehler(zeile, "Rentenhöhe muss in Centbeträgen angegeben werden")
                        Return False
                    Else
                        betragstring = CDbl("0" & varr(30)) / 100
                    End If
                End If
        End Select
        ' A value that cannot be stored in pens raises an error that goes to the handler below.
        pens = betragstring
        Return True
        Exit Function
err_rente:
        schreibe_fehler(zeile, "fehlerhafter Rentenbetrag: " & betragstring)
        Return False
    End Function

    ''' <summary>
    ''' Sets arab. For bssMimevex it is the DateDiff year count between the dates in columns 3 and
    ''' 8. For the default layout it is the raw text of column 31. For the other two layouts it is
    ''' empty.
    ''' </summary>
    Private Function get_arab(zeile As Integer) As Boolean
        Dim error_info As String = "Ungültiger Wert in 'Altersrente ab'"
        On Error GoTo err_glfehler
        Dim arabstring As String
        Dim aaa As Date
        Dim aba As Date
        Select Case umsetzungslogik
            Case bssMimevex
                aaa = CDate(varr(3))
                aba = CDate(varr(8))
                ' DateDiff with a year interval counts calendar-year boundaries, not full years.
                ' The last day of one year to the first day of the next already counts as 1.
                arab = DateDiff(DateInterval.Year, aaa, aba, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Case bssTALVONIA
                arab = ""
            Case bssVelnoto
                arab = ""
            Case Else
                If UBound(varr) > 30 Then
                    arabstring = varr(31) & ""
                Else
                    arabstring = ""
                End If
                If Trim(arabstring) <> "" Then
                    ' The message is updated before the assignment, so a conversion failure
                    ' reports the offending text.
                    error_info = "Ungültiger Wert in 'Altersrente ab': " & arabstring
                    arab = arabstring
                Else
                    arab = ""
                End If
        End Select
        Return True
        Exit Function
err_glfehler:
        schreibe_fehler(zeile, error_info)
        Return False
    End Function

End Module
