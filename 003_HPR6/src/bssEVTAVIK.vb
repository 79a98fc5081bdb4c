' Imports a semicolon-separated pension-commitment file row by row into the Person, PersDyn and
' GRV tables, and afterwards computes vectors for the clients it touched. initEVTAVIK must run
' first: it builds the column map, the caption string and the module-level collections and cache.
' For each row, testGueltigEVTAVIK checks the fields and may fill in a default. getDataEVTAVIK
' copies the row into the module-level bssItem, and putDataEVTAVIK then writes bssItem into the
' tables and records the client and person through VektorMerker. After all rows,
' berVektorenEVTAVIK runs the vector calculation over the recorded clients.
Imports System.Text

Module bssEVTAVIK
#Region "EVTAVIK/DT/neu"
    ''' <summary>
    ''' Column keys in file order. colReihenfolge maps each key to its position in the row array.
    ''' The empty entry between vektorstg and arhwertart keeps that column position unused.
    ''' captionsEVTAVIK must keep the same number and order of entries.
    ''' </summary>
    Private Const reihenfolgeLang As String = "mnr;orgeinheit;mname;mstrasse;mplz;mort;bilanzmonat;persnr;gebdat;geschlecht;pname;pvorname;Bruttomonatseinkommen;Mindestrente;Teilzeitfaktor;anspruchsart;eintrittsdatum;austrittsdatum;zusagedatum;arwert;maxvektor;irwert;GRVAbziehen;hrwert;stgwert;gebdatpartner;rentendynamik;irabgek;nurAlsAktiver;anzzahlungen;waisenendalter;renteAb;beihilfe;finanzierungsbeginn;vektorar;vektorarh;vektorir;vektorirh;vektorhr;vektorstg;;arhwertart;irwertart;irhwertart;hrwertart;stgwertart;Beteiligungsfaktor;mbl;rechenzins"
    ''' <summary>
    ''' Client ids recorded during import, keyed "i" &amp; mid; VektorMerker fills it and
    ''' berVektorenEVTAVIK walks it, so initEVTAVIK must have created it before either runs.
    ''' </summary>
    Private colMid As Collection
    ''' <summary>
    ''' Client/person pairs recorded during import, keyed "i" &amp; mid &amp; "x" &amp; persid with
    ''' the client id as value; the whole collection is handed to the vector calculation.
    ''' </summary>
    Private colPers As Collection
    ''' <summary>
    ''' Shared cache passed to both statutory-pension calls in putDataEVTAVIK; initEVTAVIK replaces
    ''' it, so each import run starts with an empty one.
    ''' </summary>
    Private cacheEVTAVIK As cache
    Friend Const captionsEVTAVIK As String = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;Geburtsdatum;Geschlecht;Name Person;Vorname Person;Buttomonatseinkommen;Mindestrente;Teilzeitfaktor;Anspruchsart;Eintrittsdatum;Austrittsdatum;Zusagedatum;Altersrente;maximal erreichbarer Vektor;Invalidenrente;Betrag aus GRV abziehen;Hinterbliebenenrente;Sterbegeld;Geburtsdatum Ehepartner;Rentendynamik;abgek. Invalidenrente;nur als Aktiver;Rentenzahl;Waisenendalter;Rente ab;Beihilfe;Finanzierungsbeginn;Vektor Altersrente;Vektor ARH;Vektor Invalidenrente ;Vektor IRH;Vektor Hinterbliebenenrente;Vektor Sterbegeld;;Wertart ARH;Wertart Invalidenrente;Wertart IRH;Wertart Hinterbliebenenrente;Wertart Sterbegeld;Beteiligungsfaktor;Bundesland;Rechenzins"

    ''' <summary>
    ''' Validates one raw row and returns the strings "True" or "False", not a Boolean. The first
    ''' failing check writes an error tagged with zeile and ends the method, so a row reports at
    ''' most one error. Checks run in this order: mandatory ids, birth date, gender, then rules for
    ''' each claim type, then the optional partner birth date and the numeric fields that only need
    ''' checking when filled.
    ''' </summary>
    Friend Function testGueltigEVTAVIK(ByRef varr() As String, ByVal zeile As Integer) As String
        Dim anspruchsart As String = varr(colReihenfolge("anspruchsart")).ToUpper.Trim
        ' Appending "" turns a Nothing field into an empty string, so the IsNumeric test on the
        ' fixed amount further down gets a string and not Nothing.
        Dim ArWertVG As String = varr(colReihenfolge("arwert")) & ""

        ' Client and person number must contain more than blanks; nothing else about their format
        ' is checked here.
        If varr(colReihenfolge("mnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            Return "False"
        End If
        If varr(colReihenfolge("persnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Personennummer fehlt")
            Return "False"
        End If
        If Not IsDate(varr(colReihenfolge("gebdat"))) Then
            schreibe_fehler(zeile, "Geburtsdatum fehlt")
            Return "False"
        End If
        ' The implicit conversion is safe only because IsDate has just accepted the same text.
        Dim gebDat As Date = varr(colReihenfolge("gebdat"))
        ' The birth year must lie between 115 and 10 years before the current year, both ends
        ' included. A person born 116 years ago fails this test, and one born 9 years ago fails
        ' the next one.
        If gebDat.Year < Now.Year - 115 Then
            schreibe_fehler(zeile, "Geburtsdatum falsch: " & gebDat)
            Return "False"
        End If
        If gebDat.Year > Now.Year - 10 Then
            schreibe_fehler(zeile, "Geburtsdatum falsch: " & gebDat)
            Return "False"
        End If
        Dim geschlecht As String = varr(colReihenfolge("geschlecht"))
        ' Accepted gender codes, compared after ToUpper: M, 1, MÄNNLICH for one sex and W, 2,
        ' WEIBLICH, F for the other. Anything else, including an empty field, rejects the row.
        Select Case geschlecht.ToUpper
            Case "M", "1", "MÄNNLICH", "W", "2", "WEIBLICH", "F"
            Case Else
                schreibe_fehler(zeile, "ungültiges Geschlechtskennzeichen:" & geschlecht)
                Return "False"
        End Select
        anspruchsart = varr(colReihenfolge("anspruchsart")).ToUpper
        ' Claim type picks the rules. "A" checks entry, exit and commitment dates, the optional
        ' maximum vector and the statutory-pension deduction. "R" needs a positive arwert, "WA"
        ' and "WB" a positive hrwert, "I" a positive irwert, and "W" has no extra check here. Any
        ' other code is an error.
        Select Case anspruchsart.Trim
            Case "A"
                ' For type A the entry date is mandatory, while exit and commitment dates are
                ' checked only when they are not blank.
                If Not IsDate(varr(colReihenfolge("eintrittsdatum"))) Then
                    schreibe_fehler(zeile, "Eintrittsdatum falsch: " & varr(colReihenfolge("eintrittsdatum")))
                    Return "False"
                End If
                If varr(colReihenfolge("austrittsdatum")).Trim <> "" Then
                    If Not IsDate(varr(colReihenfolge("austrittsdatum"))) Then
                        schreibe_fehler(zeile, "Austrittsdatum falsch: " & varr(colReihenfolge("austrittsdatum")))
                        Return "False"
                    End If
                End If
                If varr(colReihenfolge("zusagedatum")).Trim <> "" Then
                    If Not IsDate(varr(colReihenfolge("zusagedatum"))) Then
                        schreibe_fehler(zeile, "Zusagedatum falsch: " & varr(colReihenfolge("zusagedatum")))
                        Return "False"
                    End If
                End If

                ' A blank maximum vector is accepted; getDataEVTAVIK then uses 100.
                If varr(colReihenfolge("maxvektor")).Trim <> "" Then
                    If Not IsNumeric(varr(colReihenfolge("maxvektor"))) Then
                        schreibe_fehler(zeile, "maximal erreichbarer Vektor muss nummerisch sein: " & varr(colReihenfolge("maxvektor")))
                        Return "False"
                    End If
                End If

                ' When GRVAbziehen is empty, this writes a default back into the caller's row
                ' through ByRef. A numeric arwert counts as a fixed amount and gives "N". Anything
                ' else gives "J" with an info message. getDataEVTAVIK later reads this filled-in
                ' value, so validation must run on the same array before import.
                Dim blnGRVAbziehen As Boolean
                If varr(colReihenfolge("GRVAbziehen")).Trim = "" Then
                    If IsNumeric(ArWertVG) Then
                        varr(colReihenfolge("GRVAbziehen")) = "N"
                    Else
                        schreibe_info(zeile, " Betrag aus GRV abziehen nicht belegt: Ja wird angenommen da Festbetrag fehlt ")
                        varr(colReihenfolge("GRVAbziehen")) = "J"
                    End If
                End If
                ' Normalises the now filled-in flag: J, JA or 1 mean deduct, 0, N or NEIN mean
                ' don't deduct, and any other text rejects the row.
                Select Case varr(colReihenfolge("GRVAbziehen")).Trim.ToUpper
                    Case "J", "JA", "1", ""
                        blnGRVAbziehen = True
                    Case "0", "N", "NEIN"
                        blnGRVAbziehen = False
                    Case Else
                        schreibe_fehler(zeile, "Betrag aus GRV abziehen unbekannt: " & varr(colReihenfolge("GRVAbziehen")))
                        Return "False"
                End Select

                ' Salary and payments per year are only required when the deduction is on, because
                ' the yearly income for the statutory pension is built from them.
                If Not IsNumeric(varr(colReihenfolge("Bruttomonatseinkommen")).Trim) And blnGRVAbziehen Then
                    If varr(colReihenfolge("anspruchsart")).ToUpper.Trim = "A" Then
                        schreibe_fehler(zeile, "Bruttomonatseinkommen muss nummerisch sein: " & varr(colReihenfolge("Bruttomonatseinkommen")))
                        Return "False"
                    End If
                End If
                If Not IsNumeric(varr(colReihenfolge("anzzahlungen"))) And blnGRVAbziehen Then
                    If varr(colReihenfolge("anspruchsart")).ToUpper.Trim = "A" Then
                        schreibe_fehler(zeile, "Anzahl Zahlungen p.a. muss angegeben werden: " & varr(colReihenfolge("anzzahlungen")))
                        Return "False"
                    End If
                End If
            ' For a pensioner the commitment amount must be numeric and greater than zero; a value
            ' of 0 or -5 is rejected with the same message as a non-numeric one.
            Case "R"
                If Not IsNumeric(varr(colReihenfolge("arwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("arwert")))
                    Return "False"
                End If
                If CDbl(varr(colReihenfolge("arwert"))) <= 0 Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("arwert")))
                    Return "False"
                End If
            Case "W"
            Case "WA"
                If Not IsNumeric(varr(colReihenfolge("hrwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                    Return "False"
                End If
                If CDbl(varr(colReihenfolge("hrwert"))) <= 0 Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                    Return "False"
                End If
            Case "I"
                If Not IsNumeric(varr(colReihenfolge("irwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("irwert")))
                    Return "False"
                End If
                If CDbl(varr(colReihenfolge("irwert"))) <= 0 Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("irwert")))
                    Return "False"
                End If
            Case "WB"
                If Not IsNumeric(varr(colReihenfolge("hrwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                    Return "False"
                End If
                If CDbl(varr(colReihenfolge("hrwert"))) <= 0 Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                    Return "False"
                End If
            Case Else
                schreibe_fehler(zeile, "Anspruchsart falsch: " & anspruchsart)
                Return "False"
        End Select
        ' The partner's birth date is optional, but when given it must be a date and fall within
        ' the same 115-to-10-year window as the person's own birth date.
        If varr(colReihenfolge("gebdatpartner")).Trim <> "" Then
            If Not IsDate(varr(colReihenfolge("gebdatpartner"))) Then
                schreibe_fehler(zeile, "Gebdat. Partner falsch: " & varr(colReihenfolge("gebdatpartner")))
                Return "False"
            End If
            gebDat = varr(colReihenfolge("gebdatpartner"))
            If gebDat.Year < Now.Year - 115 Then
                schreibe_fehler(zeile, "Gebdat. Partner falsch: " & gebDat)
                Return "False"
            End If
            If gebDat.Year > Now.Year - 10 Then
                schreibe_fehler(zeile, "Gebdat. Partner falsch: " & gebDat)
                Return "False"
            End If
        End If

        ' From here on each field is optional: a blank value passes, and any other value must be
        ' numeric. These checks apply to every claim type, not only to type A.
        If varr(colReihenfolge("rentendynamik")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("rentendynamik"))) Then
                schreibe_fehler(zeile, "Rentendynamik falsch: " & varr(colReihenfolge("rentendynamik")))
                Return "False"
            End If
        End If

        If varr(colReihenfolge("arwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("arwert"))) Then
                schreibe_fehler(zeile, "Rentenhöhe muss nummerisch sein: " & varr(colReihenfolge("arwert")))
                Return "False"
            End If
        End If
        If varr(colReihenfolge("irwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("irwert"))) Then
                schreibe_fehler(zeile, "Höhe Invalidenrente muss nummerisch sein: " & varr(colReihenfolge("irwert")))
                Return "False"
            End If
        End If
        If varr(colReihenfolge("hrwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("hrwert"))) Then
                schreibe_fehler(zeile, "Höhe Hinterbliebenenzusage muss nummerisch sein: " & varr(colReihenfolge("hrwert")))
                Return "False"
            End If
        End If
        If varr(colReihenfolge("stgwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("stgwert"))) Then
                schreibe_fehler(zeile, "Sterbegeld muss nummerisch sein: " & varr(colReihenfolge("stgwert")))
                Return "False"
            End If
        End If


        If varr(colReihenfolge("anzzahlungen")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("anzzahlungen"))) Then
                schreibe_fehler(zeile, "Anzahl Zahlungen p.a. muss nummerisch sein: " & varr(colReihenfolge("anzzahlungen")))
                Return "False"
            End If
        End If


        If varr(colReihenfolge("renteAb")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("renteAb"))) Then
                schreibe_fehler(zeile, "Rente ab Alter muss nummerisch sein: " & varr(colReihenfolge("renteAb")))
                Return "False"
            End If
        End If


        If varr(colReihenfolge("Teilzeitfaktor")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("Teilzeitfaktor"))) Then
                schreibe_fehler(zeile, "Beteiligungsfaktor muss nummerisch sein: " & varr(colReihenfolge("Teilzeitfaktor")))
                Return "False"
            End If
        End If

        If varr(colReihenfolge("rechenzins")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("rechenzins"))) Then
                schreibe_fehler(zeile, "Rechenzins muss nummerisch sein: " & varr(colReihenfolge("rechenzins")))
                Return "False"
            End If
        End If


        If varr(colReihenfolge("waisenendalter")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("waisenendalter"))) Then
                schreibe_fehler(zeile, "Waisenendalter muss nummerisch sein: " & varr(colReihenfolge("waisenendalter")))
                Return "False"
            End If
        End If

        ' Reached only when every check above passed, so any row that gets here has no error
        ' written for it.
        Return "True"

    End Function
#End Region
#Region "EVTAVIK/NT/neu"
    ''' <summary>
    ''' Copies one row into a new module-level bssItem and returns False after writing the exception
    ''' message for zeile if any assignment throws. Unlike testGueltigEVTAVIK it does not validate,
    ''' and it does not write to the database.
    ''' </summary>
    Friend Function getDataEVTAVIK(ByVal varr() As String, ByVal zeile As Integer) As Boolean
        Dim ix As Integer

        Try
            ' Short rows are padded to the length of the column map, so later lookups by key don't
            ' go past the end. For example, a row with 40 fields and a map with 50 keys becomes 50
            ' fields. The new slots, and any Nothing among the old ones, become "".
            If varr.Length < colReihenfolge.Count Then
                ' ReDim Preserve creates a new array here, so the caller's array keeps its old
                ' length; only the local varr, and through it bssVarr, see the padded copy.
                ReDim Preserve varr(colReihenfolge.Count - 1)
                For ix = 0 To varr.Length - 1
                    If varr(ix) Is Nothing Then
                        varr(ix) = ""
                    End If
                Next
            End If
            ' The parsed row and item are kept at module level. putDataEVTAVIK reads bssItem, so
            ' getDataEVTAVIK must succeed for a row before putDataEVTAVIK is called for it.
            bssVarr = varr
            bssItem = New bssBestand
            bssItem.anspruchsArt = varr(BSS.colReihenfolge("anspruchsart"))
            ' pplz receives the Mindestrente column. putDataEVTAVIK reads it as the minimum pension.
            bssItem.pplz = varr(BSS.colReihenfolge("Mindestrente"))
            ' Defaults for every claim type: full participation and a maximum vector of 100. Only
            ' the two active groups below replace them from the row.
            bssItem.beteiligungsFaktor = 1
            bssItem.maxVektor = 100
            ' Salary, part-time factor, maximum vector and the deduction flag come from the row
            ' only for "Aktive(r)" and "ehem. Aktive(r)". Every other group gets GRVAbziehen =
            ' False.
            If bssItem.anspruchsArt = "Aktive(r)" Or bssItem.anspruchsArt = "ehem. Aktive(r)" Then
                bssItem.rgfGehalt = varr(BSS.colReihenfolge("Bruttomonatseinkommen"))
                bssItem.beteiligungsFaktor = varr(BSS.colReihenfolge("Teilzeitfaktor"))

                If IsNumeric(varr(BSS.colReihenfolge("maxvektor"))) Then
                    bssItem.maxVektor = varr(BSS.colReihenfolge("maxvektor"))
                End If
                ' A maximum vector of 0 is treated like a missing one and becomes 100, so the
                ' later product salary × vector / 100 can't drop to zero this way.
                If bssItem.maxVektor = 0 Then
                    bssItem.maxVektor = 100
                End If
                ' The statutory pension is deducted only when the maximum vector is below 100. For
                ' example, with a vector of 75 and flag "J" the deduction is on, while with a
                ' vector of 100 it is off whatever the flag says.
                If bssItem.maxVektor < 100 Then
                    Select Case varr(BSS.colReihenfolge("GRVAbziehen")).Trim.ToUpper
                        Case "J", "JA", "1", ""
                            bssItem.GRVAbziehen = True
                        Case "0", "N", "NEIN"
                            bssItem.GRVAbziehen = False
                        Case Else
                    End Select
                Else
                    bssItem.GRVAbziehen = False
                End If
            Else
                bssItem.GRVAbziehen = False
            End If
            bssItem.mnr(bssVarr(BSS.colReihenfolge("mnr")), "J")
            bssItem.orgEinheit = bssVarr(BSS.colReihenfolge("orgeinheit"))
            bssItem.name = bssVarr(BSS.colReihenfolge("mname"))
            bssItem.mstrasse = bssVarr(BSS.colReihenfolge("mstrasse"))
            bssItem.mort = bssVarr(BSS.colReihenfolge("mort"))
            bssItem.bilanzMonat = bssVarr(BSS.colReihenfolge("bilanzmonat"))
            bssItem.bundesLandM = bssVarr(BSS.colReihenfolge("mbl"))
            bssItem.persNr(bssVarr(BSS.colReihenfolge("persnr")), "J")
            bssItem.gebDat(bssVarr(BSS.colReihenfolge("gebdat")), "")
            bssItem.geschlecht = bssVarr(BSS.colReihenfolge("geschlecht"))
            bssItem.name = bssVarr(BSS.colReihenfolge("pname"))
            bssItem.vorname = bssVarr(BSS.colReihenfolge("pvorname"))
            bssItem.eintrittDat(bssVarr(BSS.colReihenfolge("eintrittsdatum")))
            bssItem.austrittsDat = bssVarr(BSS.colReihenfolge("austrittsdatum"))
            bssItem.zusageDat = bssVarr(BSS.colReihenfolge("zusagedatum"))
            ' Every imported row gets the pension type "Dynamik"; putDataEVTAVIK also falls back
            ' to this value when versart is empty.
            bssItem.versart = "Dynamik"
            bssItem.finanzierungsBeginn = bssVarr(BSS.colReihenfolge("finanzierungsbeginn"))
            bssItem.gebDatPartner = bssVarr(BSS.colReihenfolge("gebdatpartner"))
            bssItem.rentenDynamik = bssVarr(BSS.colReihenfolge("rentendynamik"))
            bssItem.anzZahlungen = bssVarr(BSS.colReihenfolge("anzzahlungen"))

            bssItem.arWert = bssVarr(BSS.colReihenfolge("arwert"))
            bssItem.irWert = bssVarr(BSS.colReihenfolge("irwert"))
            bssItem.hrWert = bssVarr(BSS.colReihenfolge("hrwert"))
            bssItem.stgWert = bssVarr(BSS.colReihenfolge("stgwert"))


            bssItem.irWertArt = bssVarr(BSS.colReihenfolge("irWertArt"))
            ' For widows and widowers the survivor amount is always taken as a euro amount,
            ' whatever the row's value-type column holds.
            If bssItem.anspruchsArt = "Witwe(r)" Then
                bssItem.hrWertArt = "EUR"
            Else
                bssItem.hrWertArt = bssVarr(BSS.colReihenfolge("hrWertArt"))
            End If
            bssItem.stgWertArt = bssVarr(BSS.colReihenfolge("stgWertArt"))

            bssItem.irAbgek = bssVarr(BSS.colReihenfolge("irabgek"))
            bssItem.nurAlsAktiver = bssVarr(BSS.colReihenfolge("nurAlsAktiver"))


            bssItem.vektorAR = bssVarr(BSS.colReihenfolge("vektorar"))
            bssItem.vektorARh = bssVarr(BSS.colReihenfolge("vektorarh"))
            bssItem.vektorIR = bssVarr(BSS.colReihenfolge("vektorir"))
            bssItem.vektorIRh = bssVarr(BSS.colReihenfolge("vektorirh"))
            bssItem.vektorHR = bssVarr(BSS.colReihenfolge("vektorhr"))
            bssItem.vektorStg = bssVarr(BSS.colReihenfolge("vektorstg"))
            bssItem.waisenEndAlter = bssVarr(BSS.colReihenfolge("waisenendalter"))
            bssItem.zinsVorsorge = bssVarr(BSS.colReihenfolge("rechenzins"))
            bssItem.beihilfe = bssVarr(BSS.colReihenfolge("beihilfe"))
            bssItem.renteAb(bssVarr(BSS.colReihenfolge("renteAb")), "J")
            Try

            Catch ex As Exception

            End Try
            ' Setting the result only after all assignments means a row that throws part-way
            ' returns False from the Catch below.
            getDataEVTAVIK = True

        Catch exc As Exception
            schreibe_fehler(zeile, exc.Message)
            getDataEVTAVIK = False

        End Try


    End Function
    ''' <summary>
    ''' Übertrage den Inhalt von bssitem (Klasse) in unsere Datenbank-Strukturen
    ''' </summary>
    ''' <param name="mds">Multi-DataSet mit den Datenbank-Tabellen</param>
    ''' <param name="zeile">Nummer der importierten Zeile (nur für Fehlermeldungen)</param>
    Friend Function putDataEVTAVIK(ByRef mds As clsMultiDS, ByVal zeile As Integer, ByVal dtPersAnrGRV As DataTable) As String
        ' Writes the module-level bssItem, which getDataEVTAVIK must have filled for this row,
        ' into the Person, PersDyn and GRV tables. Returns "N" for a new person, "U" for an
        ' updated one, or "F" when the item carries an error text or an exception occurred. Rows
        ' are only added or changed in the DataTables; nothing here saves them.
        Dim rsPers As DataTable = mds.DataTable("Person")
        Dim rsPI As DataTable = mds.DataTable("PersDyn")
        Dim rsJub As DataTable = mds.DataTable("persjub")
        Dim dvPers As DataView = rsPers.DefaultView
        Dim dvPi As DataView = rsPI.DefaultView
        Dim dvMand As DataView = mds.DataTable("Mandant").DefaultView

        Dim drPers As DataRow
        Dim drPi As DataRow
        Dim drGRV As DataRow

        Dim mid As Long
        Dim persid As Long
        Dim strStatus As String
        Dim status As String = ""
        Dim lng As Integer

        Try

            ' The client number is resolved to its database id; the person lookup below depends on
            ' it.
            mid = sucheMandantId(bssItem.mnr)

            ' Single quotes in the person number are doubled so that the RowFilter expression
            ' stays valid. For example, a person number O'K becomes 'O''K' in the filter.
            dvPers.RowFilter = "MID = '" & mid & "' AND PersNr = '" & CStr(bssItem.persNr).Replace("'", "''") & "'"
            ' A person is identified by client id plus person number. Without a match a new row
            ' gets its id from the Person sequence and the status becomes "N"; otherwise the first
            ' match is reused and the status becomes "U".
            If dvPers.Count = 0 Then
                drPers = rsPers.NewRow
                rsPers.Rows.Add(drPers)
                persid = mds.GetNextSequence("Person", True)
                drPers("id") = persid
                status = "N"
            Else
                drPers = dvPers(0).Row
                persid = drPers("id")
                status = "U"
            End If
            ' PersDyn holds one row per person id, so it is created the same way if missing and
            ' reused if present.
            dvPi.RowFilter = "PersID = " & persid
            If dvPi.Count = 0 Then
                drPi = rsPI.NewRow
                rsPI.Rows.Add(drPi)
                drPi("persid") = persid
            Else
                drPi = dvPi(0).Row
            End If
            drPers("PersNr") = bssItem.persNr
            drPers("MID") = mid

            If bssItem.versart = "" Then
                drPers("Versorgungsart") = "Dynamik"

            Else
                drPers("Versorgungsart") = bssItem.versart
            End If

            drPers("Personengruppe") = bssItem.anspruchsArt
            drPers("Name") = screenToDb(bssItem.nameFormatted)
            drPers("DatumErstZugang") = screenToDb(bssItem.eintrittDat)
            drPers("DatumAbgang") = screenToDb(bssItem.austrittsDat)
            drPers("DatumZusage") = screenToDb(bssItem.zusageDat)
            drPers("FinBeg") = screenToDb(bssItem.finanzierungsBeginn)
            drPers("GebDatPartner") = screenToDb(bssItem.gebDatPartner)
            drPers("RenteAb") = screenToDb(bssItem.renteAb)

            drPi("ArRenDynProz") = screenToDb(bssItem.rentenDynamik)
            drPi("ArRenDynProz") = screenToDb(bssItem.rentenDynamik)
            drPi("ArhRenDynProz") = screenToDb(bssItem.rentenDynamik)
            drPi("IrRenDynProz") = screenToDb(bssItem.rentenDynamik)
            drPi("IrhRenDynProz") = screenToDb(bssItem.rentenDynamik)
            drPi("HrRenDynProz") = screenToDb(bssItem.rentenDynamik)
            drPi("StgRenDynProz") = screenToDb(bssItem.rentenDynamik)


            drPers("Beteiligung") = 1

            ' How payments per year are handled depends on the combo setting. "V" leaves the
            ' stored value as it is, "G" writes null when the imported value isn't numeric, and
            ' any other setting copies the imported value.
            If cmbBSSAnzZahlungenPA.Text.ToUpper = "V" Then
            ElseIf cmbBSSAnzZahlungenPA.Text.ToUpper = "G" And Not IsNumeric(bssItem.anzZahlungen) Then
                drPers("AnzZahlungen") = DBNull.Value
            Else
                drPers("AnzZahlungen") = screenToDb(bssItem.anzZahlungen)
            End If
            If cmbSonst_arab.Text.ToUpper = "V" Then
                drPers("RenteAb") = DBNull.Value
            ElseIf cmbSonst_arab.Text.ToUpper = "G" And Not IsNumeric(bssItem.renteAb) Then
                drPers("RenteAb") = DBNull.Value
            Else
                drPers("RenteAb") = screenToDb(bssItem.renteAb)
            End If



            ' The GRV row for this person is reused, but every column is cleared first, so values
            ' from an earlier import can't survive. Persid is written back afterwards because
            ' clearing also removed it.
            Dim dra() = dtPersAnrGRV.Select("persid=" & persid)
            If dra.Length = 0 Then
                drGRV = dtPersAnrGRV.NewRow
                dtPersAnrGRV.Rows.Add(drGRV)
            Else
                drGRV = dra(0)
                For lng = 0 To drGRV.ItemArray.Length - 1
                    drGRV(lng) = DBNull.Value
                Next
            End If
            drGRV("Persid") = persid
            dra = Nothing
            ' Collects the messages for this person; the text is stored in the GRV row's meldung
            ' column.
            labGRVMeldung = New StringBuilder
            ' For an active person with a numeric salary, the old-age amount is calculated from
            ' salary, vector and participation; for everyone else it is copied straight from the
            ' arwert column.
            If (bssItem.anspruchsArt = "Aktive(r)" Or bssItem.anspruchsArt = "ehem. Aktive(r)") And
                IsNumeric(bssItem.rgfGehalt) Then
                ' Example: salary 3000, vector 80 and factor 0.5 give 3000 × 80 / 100 × 0.5 =
                ' 1200.00, rounded to two decimals.
                drPi("ArWert") = runden(CSng(bssItem.rgfGehalt * bssItem.maxVektor / 100 * bssItem.beteiligungsFaktor), 2)
                drGRV("Gehalt") = bssItem.rgfGehalt
                drGRV("Vektor") = bssItem.maxVektor
                If bssItem.GRVAbziehen Then
                    Dim rente As Single
                    Dim rente1 As Single
                    ' With no retirement age in the row, the age comes from RentenEintritt using
                    ' the birth date and claim type; otherwise the row's value is used. The value
                    ' is stored in column x and passed to the statutory-pension calculation.
                    If bssItem.renteAb = "" Then
                        rente = RentenEintritt.getRenteAbmitAnhebung("G", "", bssItem.gebDat, bssItem.anspruchsArt, "", "", "", Nothing, False, cacheEVTAVIK, False)
                        rente1 = rente
                    Else
                        rente = CSng(bssItem.renteAb)
                        rente1 = CSng(bssItem.renteAb)
                    End If
                    drGRV("x") = rente

                    ' The calculation date and the buffers for claim type, birth date and
                    ' allowance are filled from the current item just before the statutory-pension
                    ' call.
                    rgBerechnungsStichTag = Now
                    buf_sd_dv = bssItem.anspruchsArt
                    buf_gebdat = bssItem.gebDat
                    buf_zulage = bssItem.zulageBeamtenrecht
                    Dim dblGRV As Single
                    ' The yearly income passed on is monthly salary × payments per year ×
                    ' participation factor. For example, 3000 × 13 × 0.5 = 19500.
                    dblGRV = kuerzSVDynamik.getMonatsrenteGRVDynamik(bssItem.gebDat, 0, bssItem.rgfGehalt * bssItem.anzZahlungen * bssItem.beteiligungsFaktor, rente, CInt(rente1), False, cacheEVTAVIK)
                    ' The gross amount is kept in zusagewert before the monthly statutory pension
                    ' is subtracted from it.
                    drGRV("zusagewert") = drPi("ArWert")
                    drPi("ArWert") = drPi("ArWert") - dblGRV
                    ' When the statutory pension exceeds the commitment, for example 1200 − 1400 =
                    ' −200, the old-age amount is set to 0. Invalidity and survivor amounts are
                    ' also zeroed, and an info message is logged.
                    If drPi("ArWert") < 0 Then
                        drPi("ArWert") = 0
                        drPi("IRWert") = 0
                        drPi("HRWert") = 0
                        schreibe_info("Zeile " & zeile + 1 & ": maßgebende Monatsrente GRV ist höher als Zusagebetrag")
                        labGRVMeldung.AppendLine("maßgebende Monatsrente GRV ist höher als Zusagebetrag")
                    End If
                    ' The minimum pension from the Mindestrente column is divided by 100 and
                    ' replaces a smaller result. For example, 50000 gives 500, which lifts a net
                    ' amount of 0 to 500 EUR.
                    If IsNumeric(bssItem.pplz) Then
                        If CDbl(bssItem.pplz) / 100 > drPi("ArWert") Then
                            drPi("ArWert") = CDbl(bssItem.pplz) / 100
                            labGRVMeldung.AppendLine("Mindestrente: " & drPi("ArWert") & " EUR")
                            schreibe_info("Zeile " & zeile + 1 & ": Mindestrente: " & drPi("ArWert") & " EUR")

                        End If
                    End If

                    ' The intermediate module-level values for the statutory pension are copied
                    ' into the GRV row together with the monthly amount below, so the deduction
                    ' can be traced.
                    drGRV("bt") = labGRVBt
                    drGRV("ZFx") = labZFx
                    drGRV("EPx") = labEPx
                    drGRV("ergGRVRentenwert") = labGRVRentenwert
                    drGRV("ergGRVGD") = labGRVGD
                    drGRV("ergGRVBBG") = labGRVBBG


                    drGRV("monGRV") = dblGRV
                    drGRV("meldung") = labGRVMeldung.ToString
                End If
            Else
                drPi("ArWert") = screenToDb(bssItem.arWert)
            End If

            ' Value types and amounts for the other benefits are copied unchanged; only the
            ' old-age amount above is derived.
            drPi("arhwertart") = screenToDb(bssItem.arhWertArt)
            drPi("irwertart") = screenToDb(bssItem.irWertArt)
            drPi("irhwertart") = screenToDb(bssItem.irhWertArt)
            drPi("hrwertart") = screenToDb(bssItem.hrWertArt)
            drPi("stgwertart") = screenToDb(bssItem.stgWertArt)

            drPi("arhwert") = screenToDb(bssItem.arhWert)
            drPi("irwert") = screenToDb(bssItem.irWert)
            drPi("irhwert") = screenToDb(bssItem.irhWert)
            drPi("hrwert") = screenToDb(bssItem.hrWert)
            drPi("stgwert") = screenToDb(bssItem.stgWert)

            bssItem.arWert = drPi("Arwert") * 100            ' hier Wert auch mit %-Angabe
            bssItem.irWert = drPi("irWert") * 100
            bssItem.hrWert = drPi("hrWert") * 100
            bssItem.stgWert = drPi("stgWert") * 100


            ' Benefit flags depend on the person group. Invalidity, survivor and death-grant flags
            ' are set only for strictly positive amounts.
            Select Case bssItem.anspruchsArt
                ' Active people and fixed-term civil servants always get the old-age flag. The
                ' invalidity, survivor and death-grant flags depend on the scaled amounts set just
                ' above being positive.
                Case "Aktive(r)", "Beamte auf Zeit"
                    bssItem.arJN = True

                    bssItem.irJN = If(IsNumeric(bssItem.irWert) AndAlso CDbl(bssItem.irWert) > 0, True, False)

                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)

                    bssItem.stgJN = If(IsNumeric(bssItem.stgWert) AndAlso CDbl(bssItem.stgWert) > 0, True, False)

                Case "ehem. Aktive(r)"
                    bssItem.arJN = True

                    bssItem.irJN = If(IsNumeric(bssItem.irWert) AndAlso CDbl(bssItem.irWert) > 0, True, False)

                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)

                    bssItem.stgJN = If(IsNumeric(bssItem.stgWert) AndAlso CDbl(bssItem.stgWert) > 0, True, False)

                ' Pensioners never get invalidity, while survivor pension and death grant still
                ' depend on their amounts.
                Case "Rentner(in)"
                    bssItem.arJN = True
                    bssItem.irJN = False
                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)

                    bssItem.stgJN = If(IsNumeric(bssItem.stgWert) AndAlso CDbl(bssItem.stgWert) > 0, True, False)
                Case "Versorgungsempfänger"
                    bssItem.arJN = True
                    bssItem.irJN = False
                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)

                    bssItem.stgJN = If(IsNumeric(bssItem.stgWert) AndAlso CDbl(bssItem.stgWert) > 0, True, False)

                ' The survivor groups get only the survivor flag, based on its amount; old-age,
                ' invalidity and death-grant flags are cleared.
                Case "Witwe(r)"
                    bssItem.arJN = False
                    bssItem.hrWertArt = "EUR"
                    bssItem.irJN = False
                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)

                    bssItem.stgJN = False
                Case "Waise"
                    bssItem.arJN = False
                    bssItem.hrWertArt = "EUR"
                    bssItem.irJN = False
                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)
                    bssItem.stgJN = False
                Case "Waise (lebensl. Zahlung)"
                    bssItem.arJN = False
                    bssItem.hrWertArt = "EUR"
                    bssItem.irJN = False
                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)
                    bssItem.stgJN = False
                ' For an invalid person, the old-age flag follows the shortened-invalidity field,
                ' while the invalidity flag is set unconditionally.
                Case "Invalide"
                    bssItem.irWertArt = "EUR"

                    If bssItem.irAbgek Then
                        bssItem.arJN = True
                    Else
                        bssItem.arJN = False

                    End If
                    bssItem.irJN = True
                    bssItem.hrJN = If(IsNumeric(bssItem.hrWert) AndAlso CDbl(bssItem.hrWert) > 0, True, False)

                    bssItem.stgJN = If(IsNumeric(bssItem.stgWert) AndAlso CDbl(bssItem.stgWert) > 0, True, False)

            End Select
            drPi("arjn") = bssItem.arJN
            drPi("arhjn") = CDbl(bssItem.arhWert) > 0
            drPi("irjn") = bssItem.irJN
            drPi("irhjn") = CDbl(bssItem.irhWert) > 0
            drPi("hrjn") = bssItem.hrJN
            drPi("stgjn") = bssItem.stgJN

            ' Blank flag fields are stored as False; any other text is written to the column as it
            ' stands.
            If bssItem.nurAlsAktiver <> "" Then
                drPi("ArNurAktiver") = bssItem.nurAlsAktiver
            Else
                drPi("ArNurAktiver") = False
            End If
            If bssItem.irAbgek <> "" Then
                drPi("IrAbgekuerzt") = bssItem.irAbgek
            Else
                drPi("IrAbgekuerzt") = False
            End If
            drPers("RenteBis") = screenToDb(bssItem.waisenEndAlter)
            drPers("ZinsVorsorge") = screenToDb(bssItem.zinsVorsorge)

            drPers("RenteAb") = screenToDb(bssItem.renteAb)
            drPers("gebdat") = bssItem.gebDat
            drPers("Geschlecht") = bssItem.geschlecht

            drPers("DatumAbgang") = screenToDb(bssItem.austrittsDat)


            drPers("Fehlertext") = DBNull.Value
            ' With the global setting on, the codes for this field mean: 0 is neither flag, 1 is
            ' only BeihilfeVJN, and 2 is both flags. Any other code leaves the existing column
            ' values unchanged. With the setting off, both flags are cleared.
            If glob_beih Then
                Select Case bssItem.beihilfe
                    Case "0"
                        drPers("BeihilfeVJN") = False
                        drPers("BeihilfePJN") = False
                    Case "1"
                        drPers("BeihilfeVJN") = True
                        drPers("BeihilfePJN") = False
                    Case "2"
                        drPers("BeihilfeVJN") = True
                        drPers("BeihilfePJN") = True
                End Select
                Try

                Catch ex As Exception

                End Try
            Else
                drPers("BeihilfeVJN") = False
                drPers("BeihilfePJN") = False

            End If
            ' Every imported person is marked with status "Import" and the current time for both
            ' change date and date.
            drPers("AendDatum") = Now
            drPers("Status") = "Import"
            drPers("Datum") = Now


            ' The person is recorded for the later vector calculation in both branches. When the
            ' row gives no vector method, "m/n-tel ab Eintritt" is stored instead.
            If bssItem.vektorAR <> "" Then
                VektorMerker(mid, persid)
                drPi("ArAnwDynArt") = bssItem.vektorAR
            Else
                VektorMerker(mid, persid)
                drPi("ArAnwDynArt") = "m/n-tel ab Eintritt"
            End If


            ' An error text on the item turns the result into "F" even though the table rows were
            ' already filled.
            If bssItem.fehlertext <> "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                strStatus = "F"
            Else
                strStatus = status
            End If
        Catch exc As Exception
            schreibe_fehler(zeile, exc.Message)
            strStatus = "F"
        End Try
        putDataEVTAVIK = strStatus
    End Function

    ''' <summary>
    ''' Records a client and a client/person pair for berVektorenEVTAVIK. Collection.Add throws on a
    ''' duplicate key, so each key is added only when it isn't there yet. For example, mid 7 and
    ''' persid 42 give the keys "i7" and "i7x42", and importing the same person twice adds nothing.
    ''' </summary>
    Private Sub VektorMerker(ByVal mid As Long, ByVal persid As Long)
        If Not colMid.Contains("i" & mid) Then colMid.Add(mid, "i" & mid)
        If Not colPers.Contains("i" & mid & "x" & persid) Then colPers.Add(mid, "i" & mid & "x" & persid)
    End Sub
    ''' <summary>
    ''' Must run before every import, since it creates the collections and cache the other methods
    ''' use and resets any clients recorded by an earlier run.
    ''' </summary>
    Friend Sub initEVTAVIK()
        colMid = New Collection
        colPers = New Collection
        cacheEVTAVIK = New cache
        ' Builds the key-to-position map from the column string above; validation, data transfer
        ' and client handling all look fields up through it.
        colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge
        ' This longer caption list goes to captions, separate from captionsEVTAVIK.
        captions = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;Geburtsdatum;Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;Zusatzinfo 2a;Zusatzinfo 2b;Anspruchsart;Eintrittsdatum;Austrittsdatum;Zusagedatum;Altersrente;Hinterbliebenenrente aus Altersrente;Invalidenrente;Hinterbliebenenrente aus Invalidenrente;Hinterbliebenenrente;Sterbegeld;Geburtsdatum Ehepartner;Rentendynamik;abgek. Invalidenrente;nur als Aktiver;Rentenzahl;Waisenendalter;Rente ab;Beihilfe JN;Finanzierungsbeginn;Vektor Altersrente;Vektor ARH;Vektor Invalidenrente ;Vektor IRH;Vektor Hinterbliebenenrente;Vektor Sterbegeld;;Wertart ARH;Wertart Invalidenrente;Wertart IRH;Wertart Hinterbliebenenrente;Wertart Sterbegeld;Beteiligungsfaktor;Bundesland;Rechenzins;Sterbegeld Rentner;Sterbegeld Invalide;Wertart Sterbegeld Rentner;Wertart Sterbegeld Invalide;Aweichende Sterbegeldzusagen;übernommene Vermögenswerte;Hinweis"
    End Sub
    ''' <summary>
    ''' Berechnung der Vektoren für die gemerkten Mandanten und Personen
    ''' </summary>
    Friend Sub berVektorenEVTAVIK()
        Dim i As Integer
        Dim mid As Long
        ' Collection indexes start at 1. Each recorded client is processed once, and the full pair
        ' collection, which covers all clients, is passed along each time.
        For i = 1 To colMid.Count
            mid = colMid(i)
            frmVektor.berechneVektoren(Nothing, mid, colPers)
        Next

    End Sub
    ''' <summary>
    ''' Fills a client DataRow from the row's client columns. An empty name becomes "UNBEKANNT", and
    ''' appending "" turns Nothing fields into empty strings before Trim.
    ''' </summary>
    Friend Function noMandantEVTAVIK(ByVal dr As DataRow, ByVal varr() As String) As Boolean
        Dim x As Integer
        Dim tmp As String
        With dr
            If (varr(colReihenfolge("mname")) & "").Trim = "" Then
                .Item("MandantName") = "UNBEKANNT"
            Else
                .Item("MandantName") = (varr(colReihenfolge("mname")) & "").Trim
            End If
            ' Mitglied gets the trimmed client number, while the address, accounting-month and
            ' unit fields go through screenToDb.
            .Item("Mitglied") = (varr(colReihenfolge("mnr")) & "").Trim
            .Item("MandantPLZ") = screenToDb((varr(colReihenfolge("mplz")) & "").Trim)
            .Item("MandantStrasse") = screenToDb((varr(colReihenfolge("mstrasse")) & "").Trim)
            .Item("MandantOrt") = screenToDb((varr(colReihenfolge("mOrt")) & "").Trim)
            .Item("BilMon") = screenToDb((varr(colReihenfolge("bilanzmonat")) & "").Trim)
            .Item("Orgeinheit") = screenToDb((varr(colReihenfolge("orgeinheit")) & "").Trim)
            ' The state is matched case-insensitively against the 18 entries of bundesLand after
            ' korrigiereSachsen. If nothing matches, Bundesland is left unchanged.
            tmp = varr(colReihenfolge("mbl")).Trim.ToLower
            If tmp.Length > 0 Then
                tmp = korrigiereSachsen(tmp)
                For x = 0 To 17
                    If bundesLand(x).ToLower = tmp Then
                        .Item("Bundesland") = bundesLand(x)
                        Exit For
                    End If
                Next
            End If
        End With

    End Function

    ''' <summary>
    ''' Returns the client number exactly as it appears in the row, without trimming, and without
    ''' checking the row length first.
    ''' </summary>
    Friend Function getMnrEVTAVIK(ByVal varr() As String, ByVal zeile As Integer) As String
        getMnrEVTAVIK = varr(colReihenfolge("mnr"))
    End Function

#End Region

End Module
