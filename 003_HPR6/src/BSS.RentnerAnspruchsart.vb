' Turns one input record at a time into person data for a calculation run. get_next_line reads the
' next row into the shared array varr, either from the first sheet in dtExcel or from
' objStreamReader. getData then hands the row to the reader that matches umsetzungslogik. The
' default path is getDataPerson: get_anspruchsart first sets the module-level anspruchsart, which
' picks the fields read after it. fill_rentner later turns anspruchsart, pens, hblanteil and
' renteBis into values on a person row and its dynamic row, so those must be read for the same
' record first.
Imports HPR6.PrConst

Partial Module BSS

    ''' <summary>
    ''' Compared against umsetzungslogik in getData, get_padresse, get_anspruchsart and
    ''' fill_rentner's callers' format checks; its rows are read by getDataPerson.
    ''' </summary>
    Private Const bssWelser As String = "Welser"


    'Auszugsdaten Rentner aus Welser bzw. DynamikOld
    Private Sub fill_rentner(ByVal drPerson As DataRow, ByVal drPersDyn As DataRow)

        ' Versorgungsart is set before anything else because the later branches test it against
        ' "Beamtenversorgung". Every format except bssMuenster gets that value here. Codes 8 to 10
        ' overwrite it with bssDyn just below.
        Select Case umsetzungslogik
            Case bssMuenster
                drPerson.Item("Versorgungsart") = bssDyn
            Case Else
                drPerson.Item("Versorgungsart") = "Beamtenversorgung"
        End Select
        Select Case anspruchsart
            Case 3

                ' Appending "" turns a DBNull into an empty string, so the comparison cannot fail
                ' on a null cell.
                If drPerson.Item("Versorgungsart") & "" = "Beamtenversorgung" Then
                    drPerson.Item("Personengruppe") = "Versorgungsempfänger"
                Else
                    drPerson.Item("Personengruppe") = "Rentner(in)"
                End If
            Case 4 'Witwe
                drPerson.Item("Personengruppe") = "Witwe(r)"
            Case 5
                drPerson.Item("Personengruppe") = "Waise"
            Case 6
                drPerson.Item("Personengruppe") = "Invalide"
            Case 7
                drPerson.Item("Personengruppe") = "Waise (lebensl. Zahlung)"
            Case 8, 9, 10
                drPerson.Item("Versorgungsart") = bssDyn
                drPerson.Item("Personengruppe") = "Rentner(in)"
        End Select

        ' These reset fields are written for every code, so no value from an earlier row survives
        ' on drPerson.
        drPerson.Item("DatumAbgang") = System.DBNull.Value
        drPerson.Item("AbgangAusBv") = False

        drPerson.Item("RgfGehaltErrechnen") = False
        ' The fixed placeholder career and salary values are only written for rows still marked
        ' "Beamtenversorgung". Codes 8 to 10 and bssMuenster rows skip them.
        If drPerson.Item("Versorgungsart") & "" = "Beamtenversorgung" Then
            drPerson.Item("Laufbahn") = Tab_LBS(0)
            drPerson.Item("Besoldungsgruppe") = "X"
            drPerson.Item("Familienzuschlag") = "unbekannt"
            drPerson.Item("Zulage") = "keine"
            drPerson.Item("RgfGehaltEingabe") = 0
        End If
        drPerson.Item("DatumErstZugang") = System.DBNull.Value
        drPerson.Item("DatumZusage") = System.DBNull.Value
        drPerson.Item("AnrSVJahre") = 0
        drPerson.Item("RenteAb") = 0
        drPerson.Item("DatumAnrBeg") = System.DBNull.Value

        ' Codes not listed here (0, 1, 2, 11) leave drPersDyn untouched, apart from IrAbgekuerzt
        ' at the end.
        Select Case anspruchsart
            Case 3
                Select Case umsetzungslogik
                    Case bssTALVONIA
                        ' The birth date plus vgSonst_arab years is compared with the current
                        ' time. For example, a birth date 70 years back with vgSonst_arab 65 lies
                        ' in the past, so the pension goes to ArWert; with vgSonst_arab 75 it goes
                        ' to IrWert instead.
                        If DateAdd("yyyy", vgSonst_arab, drPerson.Item("Gebdat")) < Now Then 'Altersrentner
                            drPerson.Item("ArJN") = True
                            drPerson.Item("ArWert") = pens
                            drPerson.Item("IrJN") = False
                            drPerson.Item("IrWert") = 0
                        Else 'Invaliditätsrentner
                            drPerson.Item("ArJN") = False
                            drPerson.Item("ArWert") = 0
                            drPerson.Item("IrJN") = True
                            drPerson.Item("IrWert") = pens
                        End If

                    Case bssMuenster
                        ' Overrides the 0 written to RenteAb above. Exit Sub then skips both the
                        ' settings shared by the other pensioner branches and the IrAbgekuerzt
                        ' reset at the end.
                        drPerson.Item("RenteAb") = System.DBNull.Value
                        drPersDyn.Item("ArJN") = True
                        drPersDyn.Item("ArWert") = pens
                        drPersDyn.Item("IrJN") = False
                        drPersDyn.Item("IrWert") = 0
                        drPersDyn.Item("HrJN") = False
                        drPersDyn.Item("StgJN") = False
                        drPersDyn.Item("IrWert") = 0
                        drPersDyn.Item("HrWert") = 0
                        drPersDyn.Item("HrWertArt") = "%"
                        drPersDyn.Item("StgWert") = 0
                        drPersDyn.Item("StgWertArt") = "%"
                        Exit Sub

                    Case Else
                        ' The retirement entry data is filled before the flags. Every code 3
                        ' pensioner that is neither bssTALVONIA nor bssMuenster passes through
                        ' here.
                        Call fillRentenEintrittRentner(drPerson)
                        drPersDyn.Item("ArJN") = True
                        drPersDyn.Item("ArWert") = pens
                        drPersDyn.Item("IrJN") = False
                        drPersDyn.Item("IrWert") = 0
                End Select

                ' These settings are shared by TalvoNia and all other retirees, but not by Münster.
                drPersDyn.Item("HrJN") = True
                drPersDyn.Item("StgJN") = True
                drPersDyn.Item("IrWert") = 0

                ' A hblanteil of -1 means no value, so it is stored as DBNull instead of a number.
                ' The same rule is applied for codes 6 and 8.
                If hblanteil = -1 Then
                    drPersDyn.Item("HrWert") = System.DBNull.Value
                Else
                    drPersDyn.Item("HrWert") = hblanteil
                End If
                drPersDyn.Item("HrWertArt") = "%"
                ' The StgWert for code 3 pensioners is the fixed value 200, stored with the unit
                ' "%".
                drPersDyn.Item("StgWert") = 200
                drPersDyn.Item("StgWertArt") = "%"

            ' For codes 4 and 7 the yearly pension goes into HrWert as an amount in EUR, not into
            ' ArWert. ArJN stays True while ArWert is 0.
            Case 4, 7
                drPersDyn.Item("ArJN") = True
                drPersDyn.Item("IrJN") = False
                drPersDyn.Item("HrJN") = True
                drPersDyn.Item("StgJN") = False
                drPersDyn.Item("ArWert") = 0
                drPersDyn.Item("IrWert") = 0
                drPersDyn.Item("HrWert") = pens
                drPersDyn.Item("HrWertArt") = "EUR"
            Case 5
                drPersDyn.Item("ArJN") = True
                drPersDyn.Item("IrJN") = False
                drPersDyn.Item("HrJN") = True
                drPersDyn.Item("StgJN") = False
                drPersDyn.Item("ArWert") = 0
                drPersDyn.Item("IrWert") = 0
                drPersDyn.Item("HrWert") = pens
                drPersDyn.Item("HrWertArt") = "EUR"
                ' renteBis is written only when it is positive. getRenteBis leaves it at 0 when
                ' its column is empty or missing, so RenteBis then keeps whatever the row already
                ' held.
                If renteBis > 0 Then drPerson.Item("RenteBis") = renteBis
            Case 6
                ' This has no DBNull guard, because Versorgungsart was always set at the start of
                ' this method.
                If drPerson.Item("Versorgungsart") = "Beamtenversorgung" Then
                    Call fillRentenEintrittRentner(drPerson)
                End If
                drPersDyn.Item("ArJN") = False
                drPersDyn.Item("ArWert") = 0
                drPersDyn.Item("IrJN") = True
                drPersDyn.Item("IrWert") = pens
                ' For code 6 the pension is an EUR amount in IrWert, while HrWert stays a
                ' percentage taken from hblanteil.
                drPersDyn.Item("IrWertArt") = "EUR"
                drPersDyn.Item("HrJN") = True
                If hblanteil = -1 Then
                    drPersDyn.Item("HrWert") = System.DBNull.Value
                Else
                    drPersDyn.Item("HrWert") = hblanteil
                End If
                drPersDyn.Item("HrWertArt") = "%"
                drPersDyn.Item("StgJN") = True
                drPersDyn.Item("StgWert") = 200
                drPersDyn.Item("StgWertArt") = "%"
            Case 8, 9, 10
                ' Codes 8 to 10 always reach this call, since their Versorgungsart was forced to
                ' bssDyn above and the "Beamtenversorgung" test would not apply to them.
                Call fillRentenEintrittRentner(drPerson)
                drPersDyn.Item("ArJN") = True
                drPersDyn.Item("ArWert") = pens
                drPersDyn.Item("IrJN") = False
                drPersDyn.Item("IrWert") = 0

                ' Code 8 keeps HrJN with the hblanteil value. Codes 9 and 10 switch both HrJN and
                ' StgJN off and clear their values.
                Select Case anspruchsart
                    Case 8
                        drPersDyn.Item("HrJN") = True
                        drPersDyn.Item("StgJN") = False
                        If hblanteil = -1 Then
                            drPersDyn.Item("HrWert") = System.DBNull.Value
                        Else
                            drPersDyn.Item("HrWert") = hblanteil
                        End If
                        drPersDyn.Item("StgWert") = System.DBNull.Value
                    Case 9, 10
                        drPersDyn.Item("HrJN") = False
                        drPersDyn.Item("StgJN") = False
                        drPersDyn.Item("HrWert") = System.DBNull.Value
                        drPersDyn.Item("StgWert") = System.DBNull.Value
                End Select

                drPersDyn.Item("IrWert") = 0
                drPersDyn.Item("HrWertArt") = "%"
                drPersDyn.Item("StgWertArt") = "%"

        End Select

        ' This runs for every code except a bssMuenster code 3 row, which has already left the
        ' method.
        drPersDyn.Item("IrAbgekuerzt") = False


    End Sub

    ''' <summary>
    ''' Column 11 is optional: a row with fewer than 12 fields, or a blank cell, gives an empty
    ''' value and success. If CSng rejects the text, the Catch falls through to the error report
    ''' with the raw cell, and the method returns False.
    ''' </summary>
    Private Function get_VZins(ByVal zeile As Integer) As Boolean
        Try
            If varr.Length < 12 Then
                mVZins = ""
                Return True
            End If

            If Not varr(11).Trim = "" Then
                mVZins = CSng(varr(11))
            Else
                mVZins = ""
            End If

            Return True
        Catch ex As Exception

        End Try
        schreibe_fehler(zeile, "ungültiger Zins Versorgung: " & varr(11))
        Return False
    End Function

    ''' <summary>
    ''' Same pattern as get_VZins, but for column 12 into mBZins. A row with fewer than 13 fields
    ''' counts as valid.
    ''' </summary>
    Private Function get_BZins(ByVal zeile As Integer) As Boolean
        Try
            If varr.Length < 13 Then
                mBZins = ""
                Return True
            End If
            If Not varr(12).Trim = "" Then
                mBZins = CSng(varr(12))
            Else
                mBZins = ""
            End If

            Return True
        Catch ex As Exception

        End Try
        schreibe_fehler(zeile, "ungültiger Zins Beihilfe: " & varr(12))
        Return False
    End Function

    ''' <summary>
    ''' Same pattern for column 13 into mATZZins. A row with fewer than 14 fields counts as valid.
    ''' </summary>
    Private Function get_ATZZins(ByVal zeile As Integer) As Boolean
        Try
            If varr.Length < 14 Then
                mATZZins = ""
                Return True
            End If

            If Not varr(13).Trim = "" Then
                mATZZins = CSng(varr(13))
            Else
                mATZZins = ""
            End If

            Return True
        Catch ex As Exception

        End Try
        schreibe_fehler(zeile, "ungültiger Zins ATZ: " & varr(13))
        Return False
    End Function

    ''' <summary>
    ''' Despite its name, result flags an error: False means no error so far. The soft getters set
    ''' it and keep going, so every message for the row is written before the method returns Not
    ''' result. On Error Resume Next lets an exception inside a step continue with the next
    ''' statement.
    ''' </summary>
    Private Function getDataPerson(ByVal zeile As Integer) As Boolean
        On Error Resume Next '...und alle nachfolgenden Fehler
        Dim result As Boolean = False 'per Default Fehler

        If Not get_mbilmon(zeile) Then result = True 'setzt RE_month () global, d.h. auch Info nach außen
        ' Its outcome is not checked, so a name that cannot be read never rejects the row.
        Call get_padresse(zeile)
        If Not get_gebdatum(zeile) Then result = True
        If Not get_geschlecht(zeile) Then result = True
        If Not get_zahlanz(zeile) Then result = True
        ' These checks are hard stops: a False from any of them returns False at once and skips
        ' the remaining reads, because the branches below depend on anspruchsart and these values.
        If Not get_anspruchsart(zeile) Then
            getDataPerson = False
            Exit Function
        End If
        If Not get_hblanteil(zeile) Then
            getDataPerson = False
            Exit Function
        End If

        If Not getRenteBis(zeile) Then
            getDataPerson = False
            Exit Function
        End If

        If Not getATZRenteneintritt(zeile) Then
            getDataPerson = False
            Exit Function
        End If

        If Not get_IRJN(zeile) Then
            getDataPerson = False
            Exit Function
        End If

        If Not getBeteiligungsfaktor(zeile) Then
            getDataPerson = False
            Exit Function
        End If


        Select Case anspruchsart
            Case 0 ' ATZ-Angestellte
                Select Case umsetzungslogik
                    Case bssAtzAngestellte
                        ' Here the return value of get_atzdaten is stored as the error flag
                        ' without negation, so a True from it makes the row fail. The call is made
                        ' only when glob_atz is set and no error has occurred yet.
                        If glob_atz And result = False Then result = get_atzdaten(zeile)

                        If Not get_arab(zeile) Then result = True

                End Select
            ' Codes 1, 2 and 11 read the full active-employee data. Each failure only marks the
            ' row, so later fields are still checked and reported.
            Case 1, 2, 11
                If Not get_laufbahndaten(zeile) Then result = True
                If Not get_eindatum(zeile) Then result = True
                If Not get_austrittDatum(zeile) Then result = True
                If Not get_zusdatum(zeile) Then result = True
                If Not get_familienzuschlag(zeile) Then result = True
                Call get_fzulage(zeile)
                Call get_tzulage(zeile)
                If Not get_svjahre(zeile) Then result = True
                If Not get_anrfak(zeile) Then result = True
                If Not get_anrbeg(zeile) Then result = True 'Fehlermeldung auch erst am Schluß
                If Not get_tzvals(zeile) Then result = True
                If Not get_RechenZinsPersonV(zeile) Then result = True 'Rechenzins Person
                If Not get_RechenZinsPersonATZ(zeile) Then result = True 'Rechenzins Person
                ' kuerzfak is reset to 1 for every row. That way a factor read for an earlier row
                ' does not carry over when get_kuerzfak is skipped because tzvals_vorhanden is
                ' set.
                kuerzfak = 1
                '--- Kürzungsfaktor
                If Not tzvals_vorhanden Then
                    If Not get_kuerzfak(zeile) Then result = True
                End If
                'Jetzt kann die Rente als Berechnungsparameter gelesen werden
                If Not get_arab(zeile) Then result = True
                If glob_atz And result = False Then result = result Or get_atzdaten(zeile)

                ' Anniversary data is read only for code 1 and only when glob_Jubilaeum is on; its
                ' return value is ORed into the error flag.
                If glob_Jubilaeum And anspruchsart = 1 Then result = result Or get_Jubi_Daten(zeile)

                ' The plausibility check runs only when no error has been found, and its return
                ' value becomes the error flag directly.
                If Not result Then result = plausi_aktivendaten(zeile)

            Case 3, 4, 5, 6, 7, 8, 9, 10
                ' The pensioner codes 3 to 10 clear feubea for each row before reading the yearly
                ' pension field and get_arab.
                feubea = False
                If Not get_pens(zeile) Then result = True 'Feld Jahresrente
                If Not get_arab(zeile) Then result = True

        End Select

        ' When glob_beih is set, the beih fields are read for every anspruchsart, including codes
        ' that fall outside the Select.
        If glob_beih Then
            If Not get_beih(zeile) Then result = True
        End If

        getDataPerson = Not result
    End Function


    ''' <summary>
    ''' Formats without their own reader here, such as TalvoNia, Aachen, Münster and the standard
    ''' layout, go through getDataPerson.
    ''' </summary>
    Private Function getData(ByVal zeile As Integer) As Boolean
        ' Each format with its own reader gets the current varr and the row index. bssWelser and
        ' every value not listed fall back to getDataPerson, which works on the same varr.
        Select Case umsetzungslogik
            Case bssVektor
                getData = bssVektoren.getDataVektoren(varr, zeile)
            Case bssMandantIL
                getData = bssMandant.getDataMandant(varr, zeile)
            Case bssWelser
                getData = getDataPerson(zeile)
            Case bssTORLALINBestand
                getData = HPR6.bssTORLALIN.getDataTORLALINBestand(varr, zeile)
            Case bssDyn
                getData = bssDynamik.getDataDynamik(varr, zeile)
            Case bssEvtaVik
                getData = HPR6.bssEVTAVIK.getDataEVTAVIK(varr, zeile)
            Case bssTORLALIN
                getData = HPR6.bssTORLALIN.getDataTORLALIN(varr, zeile)
            Case bssJubilaeumsRueckstellung
                getData = bssJubi.getDataJubi(varr, zeile)
            Case bssAtzAngestellte
                getData = bssATZ.getDataATZ(varr, zeile)
            Case bssBRIVOFENBerlin
                getData = bssBRIVOFEN.getDataBRIVOFEN(varr, zeile)
            Case bssBEA
                getData = bssBeamtenrecht.getDataBEA(varr, zeile)
            Case bssKapital
                getData = bssKapitalzusage.getDataKapitalzusage(varr, zeile)
            Case bssVKD
                Return bssVKDa.getDataVKD(varr, zeile)

            Case Else
                getData = getDataPerson(zeile)
        End Select
    End Function

    ''' <summary>
    ''' Return codes: 0 means a row was read, 1 means at least one Excel cell failed, 2 means end of
    ''' data and 3 means an empty row. For Excel input zeile is the zero-based row index; error
    ''' messages show zeile + 1.
    ''' </summary>
    Private Function get_next_line(Optional ByVal zeile As Integer = 0) As Integer
        Dim result As Integer = 0
        On Error GoTo L0 'default

        Dim spalte As Integer
        Dim dummy As Object
        Dim leerzeile As Boolean = True

        If isExcel Then 'xlsx
            ' With as many rows as or fewer than zeile, there is nothing left to read.
            If dtExcel(0).Rows.Count <= zeile Then
                result = 2 'Datenende
                Return result
            End If

            ' From here on, a failing cell jumps to L1, which reports it and resumes with the next
            ' statement, so the remaining columns of the row are still read.
            On Error GoTo L1 'Spaltenweise auslesen für Fehlerabfang

            ' TalvoNia leaves varr untouched and always returns 0. Its fields are read later by column
            ' name straight from dtExcel.
            If umsetzungslogik <> bssTALVONIA Then
                ' varr is written in place and not resized here, so it must already hold at least
                ' as many elements as the sheet has columns.
                For spalte = 0 To dtExcel(0).Columns.Count - 1
                    dummy = dtExcel(0).Rows(zeile).Item(spalte)
                    If IsDBNull(dummy) Then
                        varr(spalte) = ""
                    Else
                        varr(spalte) = dummy.ToString
                        If varr(spalte).Length > 0 Then leerzeile = False
                    End If
                Next
                ' A row whose cells are all DBNull or empty strings is reported as an empty row.
                If leerzeile Then result = 3
            End If
            Return result
        End If

        On Error GoTo L0

        If objStreamReader.EndOfStream Then
            Return 2 'Dateiende
        End If

        inpzei = objStreamReader.ReadLine
        'hier noch Teile, die zu einer Zeile gehören, abfangen (Zeilenumbruch bei Anschriften o.ä.)
        inpzei = inpzei.Replace(vbCr, "").Replace(vbLf, "")

        ' An empty line returns 3 and leaves varr as it was for the previous row. Callers have to
        ' act on the code and not on varr.
        If inpzei <> "" Then
            'noch die Tabulatoren prüfen!!
            Select Case umsetzungslogik
                Case bssBRIVOFENBerlin
                    ' Tab is tried first, and semicolons are used if that gives fewer than 5
                    ' fields. For example, "a;b;c;d;e" without tabs splits into 1 element, so it
                    ' is split again on ";" into 5.
                    varr = Split(inpzei, vbTab)
                    If varr.Length < 5 Then
                        varr = Split(inpzei, ";")
                    End If

                Case Else
                    varr = Split(inpzei, ";")
            End Select
            result = 0 'ok
        Else
            result = 3 'Leerzeile ohne Inhalte
        End If
        Return result
' Any error on the text path ends here. At the end of the stream it returns 2; otherwise it
' returns the current result, which is still 0 unless it was already set.
L0: 'auch für "sonstige Informationen"!
        If objStreamReader.EndOfStream Then
            result = 2 'Dateiende
            Return result
        End If

        Return result

L1:
        ' Row and column are shown one-based. Error 3349 stores "0" in the cell, and result 1
        ' marks the row as faulty.
        schreibe_fehler(zeile + 1, "Datenfehler in Zeile " & CStr(zeile + 1) & ",Spalte " & CStr(spalte + 1) & ": " & Err.Description)
        If Err.Number = 3349 Then 'nicht gesetztes Objekt
            varr(spalte) = "0"
        End If
        result = 1
        Resume Next
    End Function


    ''' <summary>
    ''' All output fields are cleared first, so a value from the previous row cannot remain. With On
    ''' Error Resume Next, a missing column leaves its field empty and the remaining fields are
    ''' still read. bssVektor rows keep an empty pname.
    ''' </summary>
    Private Sub get_padresse(ByVal zeile As Integer)
        Dim vorname As String = ""
        pname = ""
        pZinfo1 = ""
        pZinfo2 = ""
        pZinfo2e = ""

        On Error Resume Next 'ignore
        Select Case umsetzungslogik
            Case bssWelser
                pname = Trim$(varr(1))
                vorname = Trim$(varr(2))
            Case bssTALVONIA
                ' TalvoNia reads by the column names from dFeldName, because varr is not filled for
                ' that format.
                pname = Trim$(dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 5)).ToString)
                vorname = Trim$(dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 4)).ToString)
                pZinfo1 = Trim$(dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 6)).ToString)
                pZinfo2 = Trim$(dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 7)).ToString)
                pZinfo2e = Trim$(dtExcel(0).Rows(zeile).Item(HPR6.bssTALVONIA.dFeldName(0, 8)).ToString)

            Case bssAachen
                pname = Trim$(varr(0))
                vorname = Trim$(varr(1))
                pZinfo1 = ""
                pZinfo2 = ""
                pZinfo2e = ""
            Case bssMuenster
                pname = Trim$(varr(1))
                vorname = Trim$(varr(2))

            Case bssVektor
                'nothing

            Case Else
                ' The default layout keeps name, first name and the three extra fields in columns
                ' 10 to 14.
                pname = Trim$(varr(10))
                vorname = Trim$(varr(11))
                pZinfo1 = Trim$(varr(12))
                pZinfo2 = Trim$(varr(13))
                pZinfo2e = Trim$(varr(14))
        End Select

        ' A first name is appended after a comma, for example "A" and "B" become "A, B"; without
        ' one, pname stays the bare name.
        If vorname.Length > 0 Then pname = pname & ", " & vorname
    End Sub

    ''' <summary>
    ''' Sets the module-level anspruchsart from the row and returns False when the code cannot be
    ''' mapped. Every early GoTo L1 returns the current result unchanged.
    ''' </summary>
    Private Function get_anspruchsart(ByVal zeile As Integer) As Boolean
        Dim result As Boolean = True
        Dim idummy As String
        Dim anspruchsart_kz As String 'im Rechner Bewerbung: "anspruchsart" = PersonenKzTalvoNia
        Dim feld As String

        Try

            Select Case umsetzungslogik
                ' bssAtzAngestellte leaves anspruchsart as it is and reports success.
                Case bssAtzAngestellte
                    GoTo L1

                Case bssWelser
                    anspruchsart = 1
                    GoTo L1

                Case bssTALVONIA
                    feld = HPR6.bssTALVONIA.dFeldName(0, 9)
                    anspruchsart_kz = dtExcel(0).Rows(zeile).Item(feld).ToString
                    ' Only the person codes 0, 2 and 3 are accepted for TalvoNia.
                    If anspruchsart_kz = "" OrElse InStr("0|2|3", anspruchsart_kz) = 0 Then
                        schreibe_fehler(zeile, "ungültige Anspruchsart (Spalte " & feld & "): " & anspruchsart_kz)
                        result = False
                        GoTo L1
                    End If

                    ' get_austrittDatum is called first so that ausdatum is filled for this row
                    ' before it is tested. A departure date gives code 2; without one the code is
                    ' 1.
                    Select Case anspruchsart_kz
                        Case "0", "3" 'Aktive , nur Anwärterengehalt (ohne GK)
                            If Not get_austrittDatum(zeile) Then
                                schreibe_fehler(zeile, "Anspruchsart kann nicht bestimmt werden, ungültiges Abgangsdatum")
                                result = False
                            ElseIf Trim(ausdatum) <> "" Then
                                anspruchsart = 2
                            Else
                                anspruchsart = 1
                            End If
                        Case "2" 'Versorgungsempfänger
                            feld = HPR6.bssTALVONIA.dFeldName(0, 12)
                            idummy = dtExcel(0).Rows(zeile).Item(feld).ToString
                            ' The code is compared as text: "01" gives 3, "02" gives 4, and "03"
                            ' or "04" give 5. A cell holding "1" would therefore be rejected.
                            Select Case idummy
                                Case "01"
                                    anspruchsart = 3
                                Case "02"
                                    anspruchsart = 4
                                Case "03", "04"
                                    anspruchsart = 5
                                Case Else
                                    schreibe_fehler(zeile, "ungültiges Kennzeichen Versorgungsempfänger (Spalte " & feld & "): " & dtExcel(0).Rows(zeile).Item(feld))
                                    result = False
                            End Select
                    End Select
                    GoTo L1

                Case bssAachen
                    ' Column 18 holds the departure date and column 19 the code. An empty code
                    ' becomes 2 only when the departure text is accepted by IsDate; a blank or
                    ' unparsable departure gives 1.
                    Dim austritt As String = varr(18)
                    anspruchsart_kz = varr(19)
                    Select Case Trim(anspruchsart_kz)
                        Case "Halbwaise"
                            anspruchsart = 5
                            GoTo L1

                        Case "Vollwaise"
                            anspruchsart = 5
                            GoTo L1

                        Case "Witwe/Witwer"
                            anspruchsart = 4
                            GoTo L1

                        Case "Versorgungsurheber"
                            anspruchsart = 3
                            GoTo L1

                        Case ""
                            If Trim(austritt) = "" Then
                                anspruchsart = 1
                            ElseIf IsDate(austritt) Then
                                anspruchsart = 2
                            Else
                                anspruchsart = 1
                            End If
                            GoTo L1

                        Case Else
                            schreibe_fehler(zeile, "ungültige Anspruchsart: '" & anspruchsart_kz & "'")
                            result = False 'ungültige Anspruchsart -Prozess abbrechen
                            ' This jumps to the end of the Try block and then to L1, returning
                            ' False without the standard mapping.
                            GoTo L0
                    End Select

                Case bssMuenster
                    ' Only an exact "R" in column 8 counts as a pensioner (code 3); any other
                    ' text, including "r", gives 1.
                    Select Case varr(8)
                        Case "R"  'Pensionär
                            anspruchsart = 3
                        Case Else
                            anspruchsart = 1
                    End Select
                    GoTo L1

                Case Else
                    'jetzt: Standard ATZ

            End Select

            Select Case umsetzungslogik 'Andere und "Standard"
                Case Else '(Standard)
                    ' Every other format reads its code from column 15.
                    anspruchsart_kz = varr(15)
            End Select

            ' The code is upper-cased and trimmed, so " wa " becomes "WA" and gives 5.
            Select Case Trim(anspruchsart_kz.ToUpper)
                Case "A"
                    ' Code "A" needs a readable departure date: with a date it becomes 2, without
                    ' one 1. An unreadable date rejects the row.
                    If get_austrittDatum(zeile) Then
                        If Trim(ausdatum) <> "" Then
                            anspruchsart = 2  'aktiver ausgeschiedener Mitarbeiter
                        Else
                            anspruchsart = 1  'aktiver Mitarbeiter
                        End If
                    Else
                        schreibe_fehler(zeile, "Anspruchsart kann nicht bestimmt werden, ungültiges Abgangsdatum")
                        result = False 'ungültige Anspruchsart -Prozess abbrechen
                    End If
                Case "R"
                    anspruchsart = 3  'Rentner
                Case "W"
                    anspruchsart = 4  'Witwe
                Case "WA"
                    anspruchsart = 5  'Waise
                Case "I"
                    anspruchsart = 6  'Invalide
                Case "WB"
                    anspruchsart = 7  'Waise
                Case "EHE"
                    anspruchsart = 8  'Eintritts-FR
                Case "ERP"
                    anspruchsart = 9  'Eintritts-FR
                Case "U"
                    anspruchsart = 10  'unverfallbar
                Case "BAZ"
                    anspruchsart = 11  'unverfallbar
                Case Else
                    schreibe_fehler(zeile, "ungültige Anspruchsart: '" & anspruchsart_kz & "'")
                    result = False 'ungültige Anspruchsart -Prozess abbrechen
            End Select
L0:
        Catch ex As Exception
            ' Any exception while reading, such as an index beyond varr or an unknown column name
            ' in dtExcel, is reported here and the row is rejected.
            schreibe_fehler(zeile, "Fehler Anspruchsart: " & ex.Message)
            result = False 'ungültige Anspruchsart -Prozess abbrechen
        End Try
L1:
        Return result
    End Function

    Private Function get_IRJN(ByVal zeile As Integer) As Boolean
        ' Only bssMuenster sets IRJn, from dummy2 compared to "ja" case-insensitively. Every other
        ' format leaves IRJn unchanged, and the method always returns True.
        Select Case umsetzungslogik
            Case bssAtzAngestellte
            Case bssMuenster
                If dummy2.ToLower = "ja" Then
                    IRJn = True
                Else
                    IRJn = False
                End If
            Case Else


        End Select

        Return True 'default für alle fehlende Auswertungen

    End Function

    Private Function getRenteBis(ByVal zeile As Integer) As Boolean
        Dim errortext As String = "fehlerhaftes Waisenendalter"
        On Error GoTo L0

        Select Case umsetzungslogik
            Case Else
                ' Column 43 is read only when varr has more than 43 elements. Prefixing "0" turns
                ' an empty cell into 0 and "18" into "018", which gives 18. Text such as "x", or
                ' "-5" (which becomes "0-5"), fails CInt and jumps to L0.
                If UBound(varr) > 42 Then
                    errortext = "fehlerhaftes Waisenendalter: " & varr(43)
                    renteBis = CInt("0" & varr(43))
                Else
                    renteBis = 0
                End If

        End Select

        Return True

L0:
        ' The message carries the raw cell text once column 43 was reached. The False returned
        ' here makes getDataPerson reject the row.
        schreibe_fehler(zeile, errortext)
        Return False

    End Function
End Module
