' Imports rows of Beamtenrecht data into the person tables of a clsMultiDS data set; each row
' arrives already split into a string array varr. initBEA selects the column layout first, and
' from then on every field is read by key through colReihenfolge. testGueltigBeamtenRecht checks a
' row, getDataBEA parses it into the module-level bssItem and the shared atz_* variables, and
' putDataBEA writes that state into the Person, PersDyn, persTZ, persjub and PersVek tables,
' branching to fill_aktive or fill_rentner by Personengruppe text. Because bssItem and the ATZ
' state are shared, getDataBEA and putDataBEA must run for the same row in that order.
' noMandantBEA fills mandant master data from a row, and problems are reported through
' schreibe_fehler with the row number zeile.
Option Explicit On

Module bssBeamtenrecht

    ''' <summary>
    ''' Semicolon-separated list of 55 field keys in the column order of an input row. initBEA hands
    ''' it to loadReihenfolge to build colReihenfolge, and every method in this module then reads
    ''' fields by key rather than by position. Adding, removing or reordering a key shifts the
    ''' column positions for all of them, and captionsBEA has to change in step.
    ''' </summary>
    Private Const reihenfolgeLang As String = "mnr;orgeinheit;mname;mstrasse;" &
                                                "mplz;mOrt;bilanzmonat;persnr;gebdat;geschlecht;" &
                                               "pname;pvorname;pstrasse;pplz;port;anspruchsart;" &
                                               "eintrittsdatum;austrittsdatum;zusagedatum;laufbahn;" &
                                               "bsg;fam;zulage;rgf;anrJahreGRV;" &
                                               "anrfaktorGRV;anrBeginn;" &
                                               "teilzeitdaten;kz;anzZahlungen;arwert;" &
                                               "renteAb;beihilfeJN;hblFaktor;vertragsdatum;arbeitsphase;" &
                                               "freiphase;bruttoATZ;svATZ;aufstGehalt;aufstGRV;einmalaufwand;ATZvariante;WaisenEndalter;rentenEintrittATZ;Jubi;Beteiligungsfaktor;mbl;rechenzins;zinsATZ;atzAnzZahlungen;BeihilfeV;BeihilfeP;Wahldatum;hinweis"

    ''' <summary>
    ''' Display captions for the same 55 columns, in the same order as reihenfolgeLang, so caption n
    ''' belongs to key n. For example, the 48th caption "Bundesland Mandant" pairs with the key mbl.
    ''' Keep both strings the same length when editing either one.
    ''' </summary>
    Friend Const captionsBEA As String = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;PLZ Mandant;Ort Mandant;" &
                                         "Bilanzmonat;Personennummer;Geburtsdatum;Geschlecht;Name Person;Vorname Person;" &
                                         "Zusatzinfo 1;Zusatzinfo 2a;Zusatzinfo 2b;Anspruchsart;Eintrittsdatum;Austrittsdatum;" &
                                         "Zusagedatum;Laufbahn;Besoldungsgruppe;Familienzuschlag;Zulage;Rgf. Gehalt;" &
                                         "Anrechnungsjahre GRV;Anrechnungsfaktor GRV;Anrechnungsbeginn;Teilzeitdaten;Kürzungsfaktor;" &
                                         "Rentenzahl;Rentenhöhe;Rente ab;Beihilfe;HBL-Faktor;Vertragsdatum;Beginn Arbeitsphase;" &
                                         "Beginn Freistellungsphase;Brutto Teilzeitgehalt;SV Beiträge;Aufstockungsbetrag;" &
                                         "Zusatzbeitrag GRV;Einmalaufwand;ATZ Berechnungsvariante;Waisenendalter;Renteneintrittsdatum ATZ;" &
                                         "Jubiläumsrückstellung;Beteiligungsfaktor;Bundesland Mandant;Rechenzins;Rechenzins für ATZ;" &
                                         "Anzahl Zahlungen ATZ;Beihilfe Versicherter;Beihilfe Partner;Wahldatum;Hinweis"


    ''' <summary>
    ''' Selects the Beamtenrecht layout by setting the shared colReihenfolge, reihenfolge and
    ''' captions. It must run before any other method here, because all of them index varr through
    ''' colReihenfolge.
    ''' </summary>
    Friend Sub initBEA()
        colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge
        captions = captionsBEA
    End Sub

    ''' <summary>
    ''' Checks one split row and returns the string "True" or "False" rather than a Boolean. Checks
    ''' run in a fixed order and stop at the first failure, which is logged through schreibe_fehler
    ''' for row zeile, so a row with several problems reports only the first one. Date fields pass
    ''' through dataufbe before IsDate. Besides checking, it uppercases the anspruchsart field
    ''' inside varr and, with glob_atz set, updates the shared ATZ state through fillATZGrundDaten.
    ''' </summary>
    Friend Function testGueltigBeamtenRecht(ByRef varr() As String, ByVal zeile As Integer) As String

        ' Mandant and person numbers only need to contain one non-blank character; their format is
        ' not checked.
        If varr(colReihenfolge("mnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            Return "False"
        End If
        If varr(colReihenfolge("persnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Personennummer fehlt")
            Return "False"
        End If
        If Not IsDate(dataufbe(varr(colReihenfolge("gebdat")))) Then
            schreibe_fehler(zeile, "Geburtsdatum fehlt")
            Return "False"
        Else
            Dim gebDat As Date = CDate(dataufbe(varr(colReihenfolge("gebdat"))))
            ' Year window: with the current year Y, birth years from Y-115 up to Y pass. A person
            ' may therefore be up to 115 years old, and a birth date later in the current year is
            ' still accepted.
            If gebDat.Year < Now.Year - 115 Then
                schreibe_fehler(zeile, "Geburtsdatum falsch: " & CStr(gebDat))
                Return "False"
            End If
            If gebDat.Year > Now.Year Then
                schreibe_fehler(zeile, "Geburtsdatum falsch: " & CStr(gebDat))
                Return "False"
            End If
        End If
        ' The value is uppercased but not trimmed, so "m" or "weiblich" pass while " M" with a
        ' leading blank is rejected.
        Select Case varr(colReihenfolge("geschlecht")).ToUpper
            Case "M", "1", "MÄNNLICH", "W", "2", "WEIBLICH", "F"
            Case Else
                schreibe_fehler(zeile, "ungültiges Geschlechtskennzeichen: '" & varr(colReihenfolge("geschlecht")) & "'")
                Return "False"
        End Select

        ' Writes the uppercased code back into varr, so getDataBEA later reads the uppercased
        ' value. The Trim in the Select below applies only to the comparison; surrounding blanks
        ' stay in the array.
        varr(colReihenfolge("anspruchsart")) = varr(colReihenfolge("anspruchsart")).ToUpper
        ' Each group of codes has its own required fields. EHE/ERP and A/BAZ/U only check that
        ' dates that are present are valid. The R/W/I family needs a positive numeric arwert, RAG
        ' needs both dates and a numeric rgf, and AG needs a numeric arwert. Any other code
        ' rejects the row.
        Select Case varr(colReihenfolge("anspruchsart")).Trim
            Case "EHE", "ERP"    'Beamter
                If varr(colReihenfolge("eintrittsdatum")).Trim <> "" Then
                    If Not IsDate(dataufbe(varr(colReihenfolge("eintrittsdatum")))) Then
                        schreibe_fehler(zeile, "Eintrittsdatum falsch: " & varr(colReihenfolge("eintrittsdatum")))
                        Return "False"
                    End If
                End If
                ' An empty austrittsdatum is accepted. A non-empty one must be a date after
                ' dataufbe or exactly the eight-zero string, which is let through as "no exit
                ' date".
                If varr(colReihenfolge("austrittsdatum")).Trim <> "" Then
                    If Not IsDate(dataufbe(varr(colReihenfolge("austrittsdatum")))) Then
                        If varr(colReihenfolge("austrittsdatum")) = "00000000" Then
                            'OK
                        Else
                            schreibe_fehler(zeile, "Austrittsdatum falsch: " & varr(colReihenfolge("austrittsdatum")))
                            Return "False"
                        End If
                    End If
                End If

                If varr(colReihenfolge("zusagedatum")).Trim <> "" Then
                    If Not IsDate(dataufbe(varr(colReihenfolge("zusagedatum")))) Then
                        schreibe_fehler(zeile, "Zusagedatum falsch: " & varr(colReihenfolge("zusagedatum")))
                        Return "False"
                    End If
                End If

            ' These codes follow the same date rules as EHE and ERP above.
            Case "A", "BAZ", "U"
                If varr(colReihenfolge("eintrittsdatum")).Trim <> "" Then
                    If Not IsDate(dataufbe(varr(colReihenfolge("eintrittsdatum")))) Then
                        schreibe_fehler(zeile, "Eintrittsdatum falsch: " & varr(colReihenfolge("eintrittsdatum")))
                        Return "False"
                    End If
                End If
                If varr(colReihenfolge("austrittsdatum")).Trim <> "" Then
                    If Not IsDate(dataufbe(varr(colReihenfolge("austrittsdatum")))) Then
                        If varr(colReihenfolge("austrittsdatum")) = "00000000" Then
                            'OK
                        Else
                            schreibe_fehler(zeile, "Austrittsdatum falsch: " & varr(colReihenfolge("austrittsdatum")))
                            Return "False"
                        End If
                    End If
                End If
                If varr(colReihenfolge("zusagedatum")).Trim <> "" Then
                    If Not IsDate(dataufbe(varr(colReihenfolge("zusagedatum")))) Then
                        schreibe_fehler(zeile, "Zusagedatum falsch: " & varr(colReihenfolge("zusagedatum")))
                        Return "False"
                    End If
                End If
            Case "R", "W", "WA", "I", "WB", "AWB", "AW", "AWA", "AI"
                ' arwert must be a number greater than zero, given as a cent amount. "12a" fails
                ' the first check, and "0" or "-100" fail the second.
                If Not IsNumeric(varr(colReihenfolge("arwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage: Centbetrag erwartet: '" & varr(colReihenfolge("arwert")) & "'")
                    Return "False"
                End If
                If CDbl(varr(colReihenfolge("arwert"))) <= 0 Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage: ein Wert größer 0 Euro (Cent) erwartet: '" & varr(colReihenfolge("arwert")) & "'")
                    Return "False"
                End If
            Case "RAG"
                ' Unlike the groups above, RAG requires eintritts- and austrittsdatum to be
                ' present, not just valid when given.
                If Not IsDate(dataufbe(varr(colReihenfolge("eintrittsdatum")))) Then
                    schreibe_fehler(zeile, "ruhender AGE: Eintrittsdatum fehlt '" & varr(colReihenfolge("eintrittsdatum")) & "'")
                    Return "False"
                End If
                If Not IsDate(dataufbe(varr(colReihenfolge("austrittsdatum")))) Then
                    schreibe_fehler(zeile, "ruhender AGE: austrittsdatum fehlt '" & varr(colReihenfolge("austrittsdatum")) & "'")
                    Return "False"
                End If
                If Not IsNumeric(varr(colReihenfolge("rgf"))) Then
                    schreibe_fehler(zeile, "ruhender AGE: Höhe Bezüge falsch: " & varr(colReihenfolge("rgf")))
                    Return "False"
                End If
            Case "AG"
                If Not IsNumeric(varr(colReihenfolge("arwert"))) Then
                    schreibe_fehler(zeile, "Altersgeldempfänger: Höhe Bezüge falsch: " & varr(colReihenfolge("arwert")))
                    Return "False"
                End If
            Case Else
                schreibe_fehler(zeile, "Anspruchsart falsch: " & varr(colReihenfolge("anspruchsart")))
                Return "False"
        End Select
        ' Optional numeric fields follow: a blank value is accepted, and any other value must pass
        ' IsNumeric. The keys are written in varying case (anzZahlungen and anzzahlungen,
        ' waisenendalter for the key WaisenEndalter), so these lookups rely on colReihenfolge
        ' matching keys without regard to case.
        If varr(colReihenfolge("anzZahlungen")).Trim <> "" Then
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

        'Modul Covid   16.02.2022
        If varr(colReihenfolge("Beteiligungsfaktor")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("Beteiligungsfaktor"))) Then
                schreibe_fehler(zeile, "Beteiligungsfaktor muss nummerisch sein: " & varr(colReihenfolge("Beteiligungsfaktor")))
                Return "False"
            End If
        End If
        If varr(colReihenfolge("rechenzins")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("rechenzins"))) Then
                schreibe_fehler(zeile, "Rechenzins muss nummerisch sein: " & varr(colReihenfolge("rechenzins")))
                Return "False"
            End If
        End If
        If varr(colReihenfolge("zinsATZ")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("zinsATZ"))) Then
                schreibe_fehler(zeile, "Rechenzins muss nummerisch sein: " & varr(colReihenfolge("zinsATZ")))
                Return "False"
            End If
        End If
        If varr(colReihenfolge("waisenendalter")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("waisenendalter"))) Then
                schreibe_fehler(zeile, "Waisenendalter muss nummerisch sein: " & varr(colReihenfolge("waisenendalter")))
                Return "False"
            End If
        End If

        ' With glob_atz set, the ATZvariante field decides through fillATZGrundDaten whether the
        ' row carries ATZ data. Only then must arbeitsphase and freiphase be dates and bruttoATZ
        ' be numeric. berechnungsVariante, atzJn and atzVorhanden stay set for later steps.
        If glob_atz Then
            fillATZGrundDaten(varr)
            If atzVorhanden Then
                If Not IsDate(dataufbe(varr(colReihenfolge("arbeitsphase")))) Then
                    schreibe_fehler(zeile, "Beginn Arbeitsphase fehlt")
                    Return "False"
                End If
                If Not IsDate(dataufbe(varr(colReihenfolge("freiphase")))) Then
                    schreibe_fehler(zeile, "Beginn Freistellungsphase fehlt")
                    Return "False"
                End If
                If Not IsNumeric(varr(colReihenfolge("bruttoATZ"))) Then
                    schreibe_fehler(zeile, "Brutto Teilzeitgehalt fehlt")
                    Return "False"
                End If

            End If
        End If 'glob_atz

        Return "True"
    End Function

    ''' <summary>
    ''' Maps the ATZvariante field onto the shared berechnungsVariante, atzJn and atzVorhanden. The
    ''' trimmed field is compared in lower case with the lowercased literals, so "p", "V" or "IENTL"
    ''' all match their canonical spelling. Matches for P, V, IEntl, IAbf, DRP and RG set both flags
    ''' to True.
    ''' </summary>
    Private Sub fillATZGrundDaten(varr() As String)

        Dim inStr As String = Trim(varr(colReihenfolge("ATZvariante")).ToLower)
        If inStr = "P".ToLower Then

            berechnungsVariante = "P"
            atzJn = True
            atzVorhanden = True

        ElseIf inStr = "V".ToLower Then

            berechnungsVariante = "V"
            atzJn = True
            atzVorhanden = True

        ElseIf inStr = "IEntl".ToLower Then

            berechnungsVariante = "IEntl"
            atzJn = True
            atzVorhanden = True

        ElseIf inStr = "IAbf".ToLower Then

            berechnungsVariante = "IAbf"
            atzJn = True
            atzVorhanden = True

        ElseIf inStr = "DRP".ToLower Then

            berechnungsVariante = "DRP"
            atzJn = True
            atzVorhanden = True

        ElseIf inStr = "RG".ToLower Then

            berechnungsVariante = "RG"

            atzJn = True
            atzVorhanden = True

        Else

            ' Short forms are accepted as well: "i" and "ia" stand for "IAbf" and "ie" for
            ' "IEntl". Any other text, including an empty field, clears all three values, so no
            ' ATZ data is written for the row.
            If inStr = "i" OrElse inStr = "ia" Then

                berechnungsVariante = "IAbf"

                atzJn = True
                atzVorhanden = True

            ElseIf inStr = "ie" Then

                berechnungsVariante = "IEntl"

                atzJn = True
                atzVorhanden = True

            Else
                berechnungsVariante = ""

                atzJn = False
                atzVorhanden = False

            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies one validated row into a new module-level bssItem, which putDataBEA reads afterwards.
    ''' Returns True when every assignment succeeded. Any exception not caught by the inner Try
    ''' blocks is logged with its message and yields False, leaving bssItem partly filled. It also
    ''' resets and refills the shared ATZ state through get_atzdaten.
    ''' </summary>
    Friend Function getDataBEA(ByVal varr() As String, ByVal zeile As Integer) As Boolean
        Try
            Dim feldNr As Integer
            ' A row with fewer fields than colReihenfolge holds is padded with empty strings, so a
            ' line whose trailing optional columns were left off can still be read by key without
            ' an index error. ReDim Preserve assigns a new array to the ByVal parameter, so only
            ' this method sees the padded copy.
            If varr.Length < colReihenfolge.Count Then
                ReDim Preserve varr(colReihenfolge.Count - 1)
                For feldNr = 0 To varr.Length - 1
                    If varr(feldNr) Is Nothing Then
                        varr(feldNr) = ""
                    End If
                Next feldNr
            End If

            'Für Protokollierung abspeichern
            bssVarr = varr

            bssItem = New bssBestand With {
                .privZeile = zeile,
                .importLogik = "Beamtenrecht" 'Korrektur 16.06.2022
            }

            bssItem.mnr(varr(colReihenfolge("mnr")), "J")
            bssItem.orgEinheit = varr(colReihenfolge("orgeinheit"))
            bssItem.name = varr(colReihenfolge("mname"))
            bssItem.mstrasse = varr(colReihenfolge("mstrasse"))
            bssItem.mplz = varr(colReihenfolge("mplz"))
            bssItem.mort = varr(colReihenfolge("mOrt"))
            bssItem.bilanzMonat = varr(colReihenfolge("bilanzmonat"))
            bssItem.bundesLandM = varr(colReihenfolge("mbl")) 'Mandantenbundesland 11.05.2022

            bssItem.persNr(varr(colReihenfolge("persnr")), "J")
            bssItem.gebDat(varr(colReihenfolge("gebdat")), "")
            bssItem.geschlecht = varr(colReihenfolge("geschlecht"))
            bssItem.name = varr(colReihenfolge("pname"))
            bssItem.vorname = varr(colReihenfolge("pvorname"))
            bssItem.pstrasse = varr(colReihenfolge("pstrasse"))
            bssItem.pplz = varr(colReihenfolge("pplz"))
            bssItem.port = varr(colReihenfolge("port"))

            bssItem.anspruchsArt = varr(colReihenfolge("anspruchsart"))
            bssItem.eintrittDat(varr(colReihenfolge("eintrittsdatum")))
            bssItem.austrittsDat = varr(colReihenfolge("austrittsdatum"))
            bssItem.zusageDat = varr(colReihenfolge("zusagedatum"))

            ' Versorgungsart is decided on the uppercased, trimmed raw code: RAG, AG and the
            ' AW-family codes become "Dynamik", and every other code becomes "Beamtenversorgung".
            ' fill_aktive and fill_rentner later write the Versorgungsart column again.
            Select Case varr(colReihenfolge("anspruchsart")).ToUpper.Trim
                Case "RAG", "AG", "AW", "AWA", "AWB", "AI"
                    bssItem.versart = "Dynamik"
                Case Else
                    bssItem.versart = "Beamtenversorgung"
            End Select

            ' This Select compares bssItem.anspruchsArt with display texts, not with the raw code.
            ' get_laufbahndaten therefore runs only when the value read back from bssItem is one
            ' of these three texts. Its Boolean result is not checked here; problems are only
            ' logged.
            Select Case bssItem.anspruchsArt
                Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                    get_laufbahndaten(bssItem, varr, zeile)
            End Select

            bssItem.familienZuschlag = varr(colReihenfolge("fam"))
            bssItem.zulageBeamtenrecht = varr(colReihenfolge("zulage"))
            bssItem.rgfGehalt = varr(colReihenfolge("rgf"))

            bssItem.anrfaktorGRV = varr(colReihenfolge("anrfaktorGRV"))
            bssItem.anrJahreGRV = varr(colReihenfolge("anrJahreGRV"))
            bssItem.anrBeginn = varr(colReihenfolge("anrBeginn"))

            bssItem.teilzeit = varr(colReihenfolge("teilzeitdaten"))
            bssItem.kzFaktor = varr(colReihenfolge("kz"))
            bssItem.anzZahlungen = varr(colReihenfolge("anzzahlungen"))

            bssItem.arWert = varr(colReihenfolge("arwert"))
            bssItem.renteAb(varr(colReihenfolge("renteAb")), "J")
            bssItem.beihilfe = varr(colReihenfolge("beihilfeJN"))

            ' A missing hinweis column, or any other error while reading it, leaves the remark
            ' unset instead of failing the whole row. The two Beihilfe amounts below use the same
            ' pattern.
            Try
                bssItem.hinweis = varr(colReihenfolge("hinweis"))

            Catch ex As Exception
                'ohne Bemerkungsfeld
            End Try

            ' The HBL share is kept as text here; fill_aktive and fill_rentner pass it through
            ' screenToDb into HrWert.
            bssItem.HBLAnteil = varr(colReihenfolge("hblFaktor"))

            ' Resets and refills the shared atz_* variables, berechnungsVariante, atzJn and
            ' atzVorhanden from this row. fill_aktive reads them later through putDataBEA, and the
            ' Boolean result is not used.
            get_atzdaten(zeile, varr)

            'Jubi Beteiligung etc.

            bssItem.waisenEndAlter = varr(colReihenfolge("waisenendalter"))
            bssItem.rentenEintrittATZ(varr(colReihenfolge("rentenEintrittATZ")), "")
            ' Reads the field by the fixed index 45, which is the zero-based position of Jubi in
            ' reihenfolgeLang, instead of through colReihenfolge. This line must change whenever
            ' the column order changes. Semicolons in the field are replaced by "|" before the
            ' text is stored.
            bssItem.jubiDaten = varr(45).Replace(";", "|") 'Kleine Klimmzüge

            bssItem.beteiligungsFaktor = varr(colReihenfolge("beteiligungsfaktor"))
            bssItem.zinsVorsorge = varr(colReihenfolge("rechenzins"))
            bssItem.zinsATZ = varr(colReihenfolge("zinsATZ"))

            Try
                bssItem.beihB = varr(colReihenfolge("BeihilfeV"))
                bssItem.beihEP = varr(colReihenfolge("BeihilfeP"))

            Catch ex As Exception
                'ohne Beihilfeangaben
            End Try

            Try
                ' A Wahldatum that is empty, not a date, or whose lookup fails leaves wahlDatum as
                ' Nothing, which for a Date means year 1. putDataBEA turns any year before 1900
                ' into DBNull.
                Dim wahlDat As String = dataufbe(varr(colReihenfolge("Wahldatum")))
                If IsDate(wahlDat) Then
                    bssItem.wahlDatum = CDate(wahlDat)
                Else
                    bssItem.wahlDatum = Nothing
                End If
            Catch ex As Exception
                bssItem.wahlDatum = Nothing
            End Try

            getDataBEA = True

        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            getDataBEA = False
        End Try

    End Function

    ''' <summary>
    ''' Returns the raw, untrimmed mandant number of a row, read by key.
    ''' </summary>
    Friend Function getMnrBEA(ByVal varr() As String, ByVal zeile As Integer) As String
        getMnrBEA = varr(colReihenfolge("mnr"))
    End Function
    ''' <summary>
    ''' Returns the raw, untrimmed person number of a row, read by key.
    ''' </summary>
    Friend Function getPnrBEA(ByVal varr() As String, ByVal zeile As Integer) As String
        getPnrBEA = varr(colReihenfolge("persnr"))
    End Function

    ''' <summary>
    ''' Copies mandant master data from a row into dr. Each value is joined with "" so that Nothing
    ''' becomes an empty string, then trimmed; an empty name is stored as "UNBEKANNT". The function
    ''' returns False whenever it completes, and an exception in a column assignment passes to the
    ''' caller.
    ''' </summary>
    Friend Function noMandantBEA(ByVal dr As DataRow, ByVal varr() As String) As Boolean
        Dim BlString As String
        With dr
            If (CStr(varr(colReihenfolge("mname")) & "")).Trim = "" Then
                !MandantName = "UNBEKANNT"
            Else
                !MandantName = CStr(varr(colReihenfolge("mname")) & "").Trim
            End If
            !Mitglied = CStr(varr(colReihenfolge("mnr")) & "").Trim

            !MandantPLZ = screenToDb(CStr(varr(colReihenfolge("mplz")) & "").Trim)
            !MandantStrasse = screenToDb(CStr(varr(colReihenfolge("mstrasse")) & "").Trim)
            !MandantOrt = screenToDb(CStr(varr(colReihenfolge("mOrt")) & "").Trim)
            !BilMon = screenToDb(CStr(varr(colReihenfolge("bilanzmonat")) & "").Trim)
            !Orgeinheit = screenToDb(CStr(varr(colReihenfolge("orgeinheit")) & "").Trim)   '11.05.2022

            ' The Bundesland is matched without regard to case against PrConst.bundesLand, after
            ' korrigiereSachsen. When nothing matches, the Bundesland column is left unchanged.
            BlString = varr(colReihenfolge("mbl")).Trim.ToLower()      '13.05.2023
            ' A blank Bundesland field leaves the Bundesland column untouched.
            If BlString.Length() > 0 Then

                BlString = HPRSettings.korrigiereSachsen(BlString)
                ' The loop reads indices 0 to 17, so PrConst.bundesLand needs at least 18 entries;
                ' the first match wins.
                For i = 0 To 17
                    If PrConst.bundesLand(i).ToLower() = BlString Then
                        !Bundesland = PrConst.bundesLand(i)
                        Exit For
                    End If
                Next


            End If

            noMandantBEA = False
        End With
    End Function

    ''' <summary>
    ''' Replaces the part-time rows of one person in dtPersTz. Existing rows for persid are deleted
    ''' first. Then, if bssItem.teilzeit is true, one row is added for each year whose factor
    ''' differs from 1. KuerzErrechnen on the person row records whether part-time data exists.
    ''' </summary>
    Private Sub putDataTZ(ByVal dtPersTz As DataTable, ByVal persid As Long, ByVal drPerson As DataRow)

        Dim drTZ As DataRow
        Dim dvTZ As DataView
        Dim i As Integer
        dvTZ = dtPersTz.DefaultView
        dvTZ.RowFilter = "PersId=" & persid
        ' Deletes from the last view index down to 0. Each Delete drops the row out of the
        ' filtered view, so counting downwards keeps the remaining indices valid.
        i = dvTZ.Count - 1
        While i >= 0
            dvTZ.Item(i).Delete()
            i = i - 1
        End While


        If CBool(bssItem.teilzeit) Then
            drPerson("KuerzErrechnen") = True
            ' Pairs tzJarr(i) with tzFarr(i) and runs to UBound(tzJarr) - 1, so the element at the
            ' upper bound is not written. A factor of exactly 1 means full time and gives no row.
            ' For a four-element array with factors 1, 0.5 and 0.75 at indices 0 to 2, rows are
            ' added for indices 1 and 2.
            For i = 0 To UBound(bssItem.tzJarr) - 1
                If CDbl(bssItem.tzFarr(i)) <> 1.0# Then
                    drTZ = dtPersTz.NewRow
                    drTZ("PersId") = persid
                    drTZ("Jahr") = bssItem.tzJarr(i)
                    drTZ("Faktor") = bssItem.tzFarr(i)
                    dtPersTz.Rows.Add(drTZ)
                End If
            Next i

        Else
            drPerson("KuerzErrechnen") = False
        End If

    End Sub

    ''' <summary>
    ''' Writes the current bssItem into the data set tables and returns a status letter. "N" means a
    ''' newly created person, "U" an update of an existing one, and "F" means an exception occurred
    ''' or bssItem.fehlertext is not empty; both failure cases are logged for row zeile. getDataBEA
    ''' must have filled bssItem and the shared ATZ state for the same row first.
    ''' </summary>
    Friend Function putDataBEA(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String
        '24.05.2022
        'mandantpflege

        Dim dtPerson As DataTable
        Dim drPerson, drDyn As DataRow
        Dim drDynArr() As DataRow
        Dim drPersArr() As DataRow
        Dim dtDyn As DataTable
        Dim dtPersTz As DataTable
        Dim dvMand As DataView
        Dim status As String
        Dim dtJub As DataTable
        Dim dtVek As DataTable
        Dim personId As Long
        Dim mId As Long
        Dim statusPerson As String = ""
        dtPerson = mds.get_DataTable("Person")
        dtDyn = mds.get_DataTable("PersDyn")
        dvMand = mds.get_DataTable("Mandant").DefaultView
        dtPersTz = mds.get_DataTable("persTZ")

        dtJub = mds.get_DataTable("persjub")
        drPersArr = Nothing
        drDynArr = Nothing

        dtVek = mds.get_DataTable("PersVek")
        Try
            mId = sucheMandantId(bssItem.mnr)

            ' With bssDBisEmpty set, no lookup is made and every row creates a new person with the
            ' next Person sequence number. Otherwise the person is looked up by mandant id and
            ' PersNr, with single quotes doubled so that a PersNr such as O'1 does not break the
            ' filter expression. When several rows match, the first one is updated.
            If bssDBisEmpty Then
                drPerson = dtPerson.NewRow
                dtPerson.Rows.Add(drPerson)
                personId = mds.GetNextSequence("Person", True)
                drPerson("id") = personId
                statusPerson = "N"
            Else
                drPersArr = dtPerson.Select("MID = '" & mId & "' AND PersNr = '" & bssItem.persNr().Replace("'", "''") & "'")

                If drPersArr.Length = 0 Then '24.05.2022
                    drPerson = dtPerson.NewRow
                    dtPerson.Rows.Add(drPerson)
                    personId = mds.GetNextSequence("Person", True)
                    drPerson("id") = personId
                    statusPerson = "N"

                Else
                    drPerson = drPersArr(0)
                    personId = CLng(drPerson("id"))
                    statusPerson = "U"
                End If
            End If
            ' One PersDyn row per person is used here; it is created and keyed by persid when
            ' missing.
            drDynArr = dtDyn.Select("PersID = " & personId)
            If drDynArr.Length = 0 Then
                drDyn = dtDyn.NewRow
                dtDyn.Rows.Add(drDyn)
                drDyn("persid") = personId
            Else
                drDyn = drDynArr(0)
            End If

            ' PersNr, MID, import status and timestamps are written for new and existing persons
            ' alike, so an update overwrites the previous values.
            drPerson("PersNr") = bssItem.persNr()
            drPerson("MID") = mId

            drPerson("AendDatum") = Now
            drPerson("Status") = "Import"
            drPerson("Datum") = Now
            drPerson("Versorgungsart") = bssItem.versart
            drPerson("Gebdat") = bssItem.gebDat
            drPerson("Geschlecht") = bssItem.geschlecht
            drPerson("Personengruppe") = bssItem.anspruchsArt
            drPerson("Name") = screenToDb(bssItem.nameFormatted)
            drPerson("ZusatzInfo1") = screenToDb(bssItem.pstrasse)
            drPerson("ZusatzInfo2") = screenToDb(bssItem.pplz & " " & bssItem.port)
            drPerson("DatumErstZugang") = screenToDb(bssItem.eintrittDat)
            drPerson("DatumAbgang") = screenToDb(bssItem.austrittsDat)
            drPerson("DatumZusage") = screenToDb(bssItem.zusageDat)
            drPerson("ZinsVorsorge") = screenToDb(bssItem.zinsVorsorge)
            drPerson("ZinsATZ") = screenToDb(bssItem.zinsATZ)
            drPerson("AnzZahlungen") = screenToDb(bssItem.anzZahlungen)
            drPerson("Bemerkungen") = screenToDb(bssItem.hinweis)

            ' With glob_beih set, the Beihilfe code maps to the two flags: "0" or blank gives
            ' neither, "1" gives the insured person only, and "2" gives both. Any other value is
            ' only reported through schreibe_info, leaving the flags as they were on an existing
            ' row.
            If glob_beih Then  'Übertragungsparameter Beihilfe

                Select Case bssItem.beihilfe.Trim

                    Case "0", "" 'Kein Anspruch
                        drPerson("BeihilfeVJN") = False
                        drPerson("BeihilfePJN") = False

                    Case "1" 'Versicherter nur
                        drPerson("BeihilfeVJN") = True
                        drPerson("BeihilfePJN") = False
                    Case "2" 'Eheleute

                        drPerson("BeihilfeVJN") = True
                        drPerson("BeihilfePJN") = True

                    Case Else
                        schreibe_info(zeile, "Ungültiger Wert in Beihilfe: '" & bssItem.beihilfe & "'")

                        'korrekturen können in der PersonenMaske vorgenommen werden

                End Select
                ' After the code mapping, some Personengruppe texts clear flags again: "ehem.
                ' Aktive(r)" loses both, and Waise and Witwe(r) texts lose the partner flag.
                Try
                    Select Case bssItem.anspruchsArt
                        Case "ehem. Aktive(r)"
                            drPerson("BeihilfeVJN") = False
                            drPerson("BeihilfePJN") = False

                        Case "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)"
                            drPerson("BeihilfePJN") = False

                        Case Else

                    End Select
                Catch ex As Exception
                End Try
            Else
                drPerson("BeihilfeVJN") = False
                drPerson("BeihilfePJN") = False
            End If 'Übertragungsparameter Beihilfe

            ' All PersDyn flags, dynamics percentages and values are reset before fill_aktive or
            ' fill_rentner set the ones that apply. This keeps values from an earlier import of
            ' the same person off an updated row.
            drDyn("ArJN") = False
            drDyn("ArhJN") = False
            drDyn("IrJN") = False
            drDyn("IrhJN") = False
            drDyn("HrJN") = False
            drDyn("StgJN") = False
            drDyn("ArRenDynProz") = 0
            drDyn("ArhRenDynProz") = 0
            drDyn("IrRenDynProz") = 0
            drDyn("IrhRenDynProz") = 0
            drDyn("StgRenDynProz") = 0
            drDyn("HrRenDynProz") = 0
            drDyn("IrAbgekuerzt") = False

            drDyn("ArWert") = 0
            drDyn("ArhWert") = 0
            drDyn("IrWert") = 0
            drDyn("IrhWert") = 0
            drDyn("HrWert") = 0
            drDyn("StgWert") = 0

            drDyn("arnuraktiver") = False 'm

            ' Active and former active persons, "ruhender Altersgeldempfänger" and "Beamte auf
            ' Zeit" go through fill_aktive. Every other Personengruppe text goes through
            ' fill_rentner.
            Select Case bssItem.anspruchsArt
                Case "Aktive(r)", "ehem. Aktive(r)", "ruhender Altersgeldempfänger", "Beamte auf Zeit"
                    fill_aktive(drPerson, drDyn, dtJub, dtPersTz, dtVek)

                Case Else

                    fill_rentner(drPerson, drDyn)

            End Select

            'CoVid Modul 06.01.2022

            drPerson("Beteiligung") = screenToDb(bssItem.beteiligungsFaktor)
            drPerson("BeihilfeVBetrag") = screenToDb(bssItem.beihB)
            drPerson("BeihilfePBetrag") = screenToDb(bssItem.beihEP)
            ' A wahlDatum year below 1900, including the Nothing left by getDataBEA, is stored as
            ' DBNull.
            If bssItem.wahlDatum.Year < 1900 Then
                drPerson("Wahldatum") = DBNull.Value
            Else
                drPerson("Wahldatum") = screenToDb(CStr(bssItem.wahlDatum))
            End If

            ' fill_aktive may have appended a Jubiläum error to fehlertext. A non-empty text turns
            ' the status into "F", although the rows have already been written.
            If bssItem.fehlertext <> "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                status = "F"
            Else
                status = statusPerson
            End If
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            status = "F"
        End Try
        putDataBEA = status
    End Function

    ''' <summary>
    ''' Fills Person and PersDyn for active persons. It first sets Versorgungsart with the
    ''' altersgeld and beamteraufzeit flags, then RenteAb, then the Personengruppe from the exit
    ''' date. For Beamtenversorgung it fills the Laufbahn and salary columns, fixed percentage
    ''' values and part-time rows; otherwise it fills Altersgeld values and the PersVek vector. Last
    ''' come the ATZ columns and optional jubilee rows. The order matters: vektorAltersgeld reads
    ''' RenteAb, gebdat and DatumZusage, which are set before it is called.
    ''' </summary>
    Private Sub fill_aktive(ByRef drPerson As DataRow, ByRef drPersDyn As DataRow, ByRef dtJub As DataTable, ByVal dtTZ As DataTable, ByVal dtpersvek As DataTable)
        Dim persId As Long

        '----------------Spezialversorgungsarten abarbeiten vor gemeinsamer Ausführung aktive-------------:
        If glob_beamt Then
            Select Case bssItem.anspruchsArt
                Case "ruhender Altersgeldempfänger"
                    drPerson("Versorgungsart") = "Dynamik"
                    drPerson("altersgeld") = True
                    drPerson("beamteraufzeit") = False
                Case "Beamte auf Zeit"
                    drPerson("Versorgungsart") = "Beamtenversorgung"
                    drPerson("altersgeld") = False
                    drPerson("beamteraufzeit") = True
                Case Else
                    drPerson("Versorgungsart") = "Beamtenversorgung"
                    drPerson("altersgeld") = False
                    drPerson("beamteraufzeit") = False
            End Select
        Else
            drPerson("Versorgungsart") = "Dynamik"
        End If


        'Rententeintrittsalter füllen
        fillRentenEintrittAktivex(drPerson)

        '----------------------------------------------------------

        If IsDate(bssItem.austrittsDat) Then
            drPerson("Personengruppe") = "ehem. Aktive(r)"
            drPerson("DatumAbgang") = screenToDb(bssItem.austrittsDat)
        Else
            drPerson("Personengruppe") = "Aktive(r)"
            drPerson("DatumAbgang") = DBNull.Value
        End If
        drPerson("AbgangAusBv") = False 'Keine Bestände außerhalb des BV führen

        If drPerson("Versorgungsart") = "Beamtenversorgung" Then

            ' A Laufbahn above 0 means a regular Besoldungsgruppe was found, so the salary is
            ' computed from Laufbahn, Besoldungsgruppe, Familienzuschlag and Zulage. Laufbahn 0,
            ' which get_laufbahndaten sets together with BSG "X", switches to a directly entered
            ' salary taken from rgfGehalt, with placeholder texts for Familienzuschlag and Zulage.
            ' CDbl raises here if laufbahn is not numeric, and putDataBEA then returns "F".
            If CDbl(bssItem.laufbahn) > 0 Then

                drPerson("Laufbahn") = Tab_LBS(CInt(bssItem.laufbahn))
                drPerson("Besoldungsgruppe") = bssItem.BSG
                drPerson("Familienzuschlag") = bssItem.familienZuschlag
                drPerson("RgfGehaltErrechnen") = True

                drPerson("Zulage") = screenToDb(bssItem.zulageBeamtenrecht)
                drPerson("RgfGehaltEingabe") = 0

            Else 'bssItem.laufbahn = 0  X  AMB
                drPerson("RgfGehaltErrechnen") = False
                drPerson("Laufbahn") = Tab_LBS(CInt(bssItem.laufbahn))
                drPerson("Besoldungsgruppe") = bssItem.BSG
                drPerson("Familienzuschlag") = "unbekannt"
                drPerson("Zulage") = "keine"
                If IsNumeric(CStr(bssItem.rgfGehalt & "")) Then
                    ' The entered salary is round-tripped through the Currency format, which
                    ' rounds it to the currency decimals of the current culture.
                    drPerson("RgfGehaltEingabe") = CDec(Format(CDec(bssItem.rgfGehalt), "Currency"))
                End If
            End If

        End If

        drPerson("DatumErstZugang") = bssItem.eintrittDat
        drPerson("DatumZusage") = bssItem.zusageDat

        drPerson("DatumAnrBeg") = screenToDb(bssItem.anrBeginn)
        ' On an Access server the value is assigned directly. On other servers, a failing
        ' assignment is retried with the value converted by CInt.
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            drPerson("AnrSVJahre") = screenToDb(bssItem.anrJahreGRV)
        Else
            Try
                drPerson("AnrSVJahre") = screenToDb(bssItem.anrJahreGRV)

            Catch ex As Exception
                drPerson("AnrSVJahre") = CInt(bssItem.anrJahreGRV)
            End Try

        End If
        drPerson("AnrSVProzent") = screenToDb(bssItem.anrfaktorGRV) 'GrundfreieRente) 2013-11-25
        drPerson("Kuerzfaktor") = screenToDb(bssItem.kzFaktor)

        ' For Beamtenversorgung, the dynamics row gets fixed values: IrWert 100 %, StgWert 200 %,
        ' HrWert the HBL share from the row, and 0 for all dynamics percentages.
        If drPerson("Versorgungsart") = "Beamtenversorgung" Then
            drPersDyn("ArJN") = True
            drPersDyn("IrJN") = True
            drPersDyn("IrhJN") = False

            drPersDyn("HrJN") = True
            drPersDyn("StgJN") = True

            drPersDyn("ArhJN") = False
            drPersDyn("IrAbgekuerzt") = False

            ' ArWert keeps the 0 set by putDataBEA when rgfGehalt is numeric and becomes DBNull
            ' when it is not.
            If Not IsNumeric(bssItem.rgfGehalt) Then  '25.10.2023
                drPersDyn("ArWert") = DBNull.Value
            End If


            drPersDyn("ArRenDynProz") = 0

            drPersDyn("ArhWert") = 0 '0,00
            drPersDyn("ArhWert") = 0 '0,00
            drPersDyn("ArhRenDynProz") = 0

            'Rente
            '----------------------------------------------------------

            drPersDyn("IrWert") = 100 'bis Kz-Entscheidung
            drPersDyn("IrWertArt") = "%"
            drPersDyn("IrRenDynProz") = 0
            drPersDyn("IrhWert") = 0 '0,00
            drPersDyn("IrhRenDynProz") = 0
            drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
            drPersDyn("HrWertArt") = "%"
            drPersDyn("HrRenDynProz") = 0
            drPersDyn("StgWert") = 200 'bessere Konstante machen
            drPersDyn("StgWertArt") = "%"
            drPersDyn("StgRenDynProz") = 0
            ' putDataTZ reads the person id from the row, which putDataBEA has already set for new
            ' and existing persons.
            putDataTZ(dtTZ, CLng(drPerson("id")), drPerson)

        Else 'Altersgeld aktiv
            ' Altersgeld: ArWert is rgfGehalt. Ir, Hr and Stg are switched on only when the
            ' matching setting vgAGEIR, vgAGEHR or vgAGEStg is a number above 0, and then that
            ' number is stored as a percentage. Otherwise the flag is False and the value 0.
            drPersDyn("ArJN") = True
            drPersDyn("ArWert") = bssItem.rgfGehalt
            If IsNumeric(vgAGEIR) AndAlso CDbl(vgAGEIR) > 0 Then
                drPersDyn("IrJN") = True
                drPersDyn("IrWert") = vgAGEIR
                drPersDyn("IrWertArt") = "%"
            Else
                drPersDyn("IrJN") = False
                drPersDyn("IrWert") = 0
            End If

            If IsNumeric(vgAGEHR) AndAlso CDbl(vgAGEHR) > 0 Then
                drPersDyn("HrJN") = True
                drPersDyn("HrWert") = vgAGEHR
                drPersDyn("HrWertArt") = "%"
            Else
                drPersDyn("HrJN") = False
                drPersDyn("HrWert") = 0
            End If

            If IsNumeric(vgAGEStg) AndAlso CDbl(vgAGEStg) > 0 Then
                drPersDyn("StgJN") = True
                drPersDyn("StgWert") = vgAGEStg
                drPersDyn("StgWertArt") = "%"
            Else
                drPersDyn("StgJN") = False
                drPersDyn("StgWert") = 0
            End If

            drPersDyn("IrhJN") = False
            drPersDyn("ArhJN") = False 'G

            ' Rebuilds the yearly reduction vector from the birth year. It depends on RenteAb and
            ' DatumZusage being set earlier in this method.
            vektorAltersgeld(drPerson, dtpersvek, CDate(drPerson("gebdat")).Year)

        End If
        'ATZ
        If atzVorhanden Then
            drPerson("ATZBerArt") = berechnungsVariante
            If IsDate(atz_atzvdatum) Then
                drPerson("VertragsDatum") = screenToDb(atz_atzvdatum)
            Else
                drPerson("VertragsDatum") = DBNull.Value
            End If
            drPerson("BeginnArbeitsphase") = screenToDb(CStr(atz_atzadatum))
            drPerson("BeginnFreistellungsPhase") = screenToDb(CStr(atz_atzfdatum))
            drPerson("BruttoTeilzeitGehalt") = (atz_atzgehalt)
            drPerson("atzAnzZahlungen") = atzAnzZahlungen
            drPerson("SVBeitraege") = (atz_atzsv)
            drPerson("AufstockungsBetrag") = atz_atzaufstockung
            drPerson("ZusatzbeitragGRV") = atz_atzgrvzusatzbeitrag
            drPerson("EinmalAufwand") = atz_atzeinmal
            drPerson("ATZJN") = atzJn
            '25.06.2021
            drPerson("ATZRentenEintritt") = screenToDb(bssItem.rentenEintrittATZ)

        Else
            drPerson("ATZJN") = False
            drPerson("ATZBerArt") = DBNull.Value
            drPerson("VertragsDatum") = DBNull.Value
            drPerson("BeginnArbeitsphase") = DBNull.Value
            drPerson("BeginnFreistellungsPhase") = DBNull.Value
            drPerson("BruttoTeilzeitGehalt") = DBNull.Value
            drPerson("SVBeitraege") = DBNull.Value
            drPerson("AufstockungsBetrag") = DBNull.Value
            drPerson("ZusatzbeitragGRV") = DBNull.Value
            drPerson("EinmalAufwand") = DBNull.Value
        End If

        ' Jubilee rows are written only when glob_Jubilaeum is set and jubiDaten is not empty. An
        ' error text from putJubi2Table is appended to bssItem.fehlertext, which makes putDataBEA
        ' return "F".
        If glob_Jubilaeum Then

            If Not bssItem.jubiDaten.ToString = "" Then
                persId = CLng(drPerson("id"))
                Dim jubiFehler As String = putJubi2Table(dtJub, bssItem.jubiDaten, persId)
                If jubiFehler <> "" Then bssItem.fehlertext &= jubiFehler & vbCrLf
            End If
        End If

    End Sub

    ''' <summary>
    ''' Derives bssItem.laufbahn and the normalised Besoldungsgruppe BSG from the bsg field; when no
    ''' mapping exists it logs an error and returns False. The bssItem parameter hides the module
    ''' field of the same name, and getDataBEA passes that field, so both refer to the same object.
    ''' Single-digit groups are padded with a zero: "A7" becomes "A07" with Laufbahn 2, "B3" becomes
    ''' "B03" with Laufbahn 4, and "A12" stays "A12" with Laufbahn 3.
    ''' </summary>
    Private Function get_laufbahndaten(bssItem As bssBestand, varr() As String, zeile As Integer) As Boolean
        Dim amtszulage As Boolean
        Dim bsgOK As Boolean
        Dim BSGTemp As String
        ' get_amtszulage reads the separate laufbahn field. A result of True moves group A09 in
        ' the A6 to A9 case to Laufbahn 5, and group A13 in the A10 to A13 case to Laufbahn 6.
        amtszulage = get_amtszulage(bssItem, varr, zeile)
        bsgOK = True
        BSGTemp = Trim(varr(colReihenfolge("bsg")))

        Select Case BSGTemp.ToUpper
            Case "A1", "A2", "A3", "A4", "A5"
                bssItem.laufbahn = 1
                bssItem.BSG = "A0" & Mid(BSGTemp, 2, 1)
                get_laufbahndaten = True

            Case "A6", "A7", "A8", "A9", "A9 M.D."
                ' Plain "A9", and plain "A13" below, clear bsgOK. Their final Laufbahn then comes
                ' from the numeric laufbahn field, mapped at the end of this function.
                If BSGTemp = "A9" Then bsgOK = False
                bssItem.laufbahn = 2
                bssItem.BSG = "A0" & Mid(BSGTemp, 2, 1)
                get_laufbahndaten = True
                If bssItem.BSG = "A09" Then
                    If amtszulage Then
                        bssItem.laufbahn = 5
                    End If
                End If
            Case "A9 G.D."
                bssItem.laufbahn = 3
                bssItem.BSG = "A09"
                get_laufbahndaten = True

            Case "A10", "A11", "A12", "A13", "A13 G.D."
                If BSGTemp = "A13" Then bsgOK = False
                bssItem.laufbahn = 3
                bssItem.BSG = "A" & Mid(BSGTemp, 2, 2)
                get_laufbahndaten = True
                If bssItem.BSG = "A13" Then
                    If amtszulage Then
                        bssItem.laufbahn = 6
                    End If
                End If
            ' Left(..., 3) cuts "A13 H.D." to "A13" and keeps "A14" to "A16" unchanged; all of
            ' them get Laufbahn 4.
            Case "A13 H.D.", "A14", "A15", "A16"
                bssItem.laufbahn = 4
                bssItem.BSG = Left(BSGTemp, 3)
                get_laufbahndaten = True
            Case "B1", "B2", "B3", "B4", "B5", "B6", "B7", "B8", "B9"
                bssItem.laufbahn = 4
                bssItem.BSG = "B0" & Mid(BSGTemp, 2, 1)
                get_laufbahndaten = True
            Case "B10", "B11"
                bssItem.laufbahn = 4
                bssItem.BSG = Mid(BSGTemp, 1, 3)
                get_laufbahndaten = True
            ' Fixed salaries and an empty bsg field get Laufbahn 0 and BSG "X", which makes
            ' fill_aktive use the directly entered salary.
            Case "FEST G.D", "FEST M.D", ""

                bssItem.laufbahn = 0
                bssItem.BSG = "X"
                get_laufbahndaten = True
            Case "C1", "C2", "C3", "C4"

                bssItem.laufbahn = 4
                bssItem.BSG = "C0" & Mid(BSGTemp, 2, 1)
                get_laufbahndaten = True

            ' Three-character C codes are already padded and are kept as given.
            Case "C01", "C02", "C03", "C04"
                bssItem.laufbahn = 4
                bssItem.BSG = BSGTemp
                get_laufbahndaten = True

            ' The comparison runs on the uppercased text, so "anwärtmd" matches as well; it maps
            ' to group A05 with Laufbahn 2.
            Case "ANWÄRTMD"
                bssItem.laufbahn = 2
                bssItem.BSG = "A05"
                get_laufbahndaten = True

            Case "ANWÄRTGD"
                bssItem.laufbahn = 3
                bssItem.BSG = "A09"
                get_laufbahndaten = True

            Case ""
                'Bundesland          26.08.2022

                get_gehalt(bssItem, varr, zeile)

                If CDbl(bssItem.rgfGehalt) >= 0 Then
                    bssItem.laufbahn = 0
                    bssItem.BSG = "X"
                    get_laufbahndaten = True
                Else
                    get_laufbahndaten = False
                End If


            ' Any other text, such as "A17", is rejected with Laufbahn 0 and BSG "X".
            Case Else
                bssItem.laufbahn = 0
                bssItem.BSG = "X"
                get_laufbahndaten = False
        End Select

        If get_laufbahndaten = False Then
            schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
        Else
            ' For plain "A9" or "A13", the laufbahn field must be a number from 0 to 6. It maps
            ' 0→1, 1→2, 2→5, 3→3, 4→6, 5→4 and 6→7, so a field value of 4 gives Laufbahn 6. This
            ' overrides the value set in the Select, including the amtszulage step.
            If Not bsgOK Then
                If Not IsNumeric(varr(colReihenfolge("laufbahn"))) Then
                    schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
                    get_laufbahndaten = False
                Else
                    Select Case varr(colReihenfolge("laufbahn"))
                        Case 0
                            bssItem.laufbahn = 1
                        Case 1
                            bssItem.laufbahn = 2
                        Case 2
                            bssItem.laufbahn = 5
                        Case 3
                            bssItem.laufbahn = 3
                        Case 4
                            bssItem.laufbahn = 6
                        Case 5
                            bssItem.laufbahn = 4
                        Case 6
                            bssItem.laufbahn = 7
                        Case Else
                            schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
                            get_laufbahndaten = False
                    End Select
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets RenteAb for active persons. Rows flagged feuBea use vgFeu_arab when it is above 0 and
    ''' DBNull otherwise. For all other rows, the cmbSonst_arab choice "v" always clears the column.
    ''' A numeric renteAb from the row is taken as is, including 0. Without one, "g" clears the
    ''' column, and any other choice falls back to vgSonst_arab when it is 0 or higher.
    ''' </summary>
    Private Sub fillRentenEintrittAktivex(drPerson As System.Data.DataRow)
        Dim renteAb As String = bssItem.renteAb

        If bssItem.feuBea Then
            If vgFeu_arab > 0 Then
                drPerson("RenteAb") = vgFeu_arab
            Else
                drPerson("RenteAb") = DBNull.Value
            End If

        Else

            If cmbSonst_arab.Text.ToLower = "v" Then
                drPerson("RenteAb") = DBNull.Value
                Exit Sub
            End If

            If IsNumeric(renteAb) Then
                drPerson("RenteAb") = renteAb
            Else

                If cmbSonst_arab.Text.ToLower = "g" Then
                    drPerson("RenteAb") = DBNull.Value
                Else
                    If vgSonst_arab > -1 Then
                        drPerson("RenteAb") = vgSonst_arab
                    Else
                        drPerson("RenteAb") = DBNull.Value
                    End If

                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills Person and PersDyn for persons already receiving payments. Versorgungsart follows the
    ''' Personengruppe text, with the five Altersgeld texts becoming "Dynamik". The Personengruppe
    ''' is normalised, and entry, grant and exit data are cleared. The dynamics values are chosen
    ''' per text: arWert goes into HrWert as a fixed EUR amount for Witwe(r) and Waise, into IrWert
    ''' for Invalide, and into ArWert for pension recipients.
    ''' </summary>
    Private Sub fill_rentner(ByVal drPerson As DataRow, ByVal drPersDyn As DataRow)

        Select Case bssItem.anspruchsArt

            Case "Witwenaltersgeld", "Waisenaltersgeld",
                 "Waisenaltersgeld (lebensl.)", "Altersgeldempfänger", "Invalidenaltersgeld"
                drPerson("Versorgungsart") = "Dynamik"
                drPerson("altersgeld") = True

            Case Else
                drPerson("Versorgungsart") = "Beamtenversorgung"


        End Select

        'wie mitglied

        Select Case bssItem.anspruchsArt
            Case 3, "Versorgungsempfänger", "Rentner(in)"

                ' Recipients are named by Versorgungsart: Beamtenversorgung gives
                ' "Versorgungsempfänger", anything else "Rentner(in)".
                If drPerson("Versorgungsart") & "" = "Beamtenversorgung" Then
                    drPerson("Personengruppe") = "Versorgungsempfänger"
                Else
                    drPerson("Personengruppe") = "Rentner(in)"
                End If

            Case "Witwe(r)"
                drPerson("Personengruppe") = "Witwe(r)"

            Case "Waise"
                drPerson("Personengruppe") = "Waise"

            Case "Invalide"

                drPerson("Personengruppe") = "Invalide"


            Case "Waise (lebensl. Zahlung)"
                drPerson("Personengruppe") = "Waise (lebensl. Zahlung)"

            Case 8, 9, 10

                drPerson("Versorgungsart") = "Dynamik"
                drPerson("Personengruppe") = "Rentner(in)"
            Case Else
                ' Each Altersgeld text is given the matching ordinary Personengruppe, for example
                ' "Witwenaltersgeld" becomes "Witwe(r)", while Versorgungsart stays "Dynamik".
                If bssItem.anspruchsArt = "Altersgeldempfänger" Then
                    'Keine Berechtigung

                    drPerson("Versorgungsart") = "Dynamik"

                    drPerson("Personengruppe") = "Rentner(in)"
                ElseIf bssItem.anspruchsArt = "Witwenaltersgeld" Then

                    drPerson("Personengruppe") = "Witwe(r)"
                    drPerson("Versorgungsart") = "Dynamik"
                ElseIf bssItem.anspruchsArt = "Waisenaltersgeld" Then
                    drPerson("Personengruppe") = "Waise"
                    drPerson("Versorgungsart") = "Dynamik"
                ElseIf bssItem.anspruchsArt = "Waisenaltersgeld (lebensl.)" Then
                    drPerson("Personengruppe") = "Waise (lebensl. Zahlung)"
                    drPerson("Versorgungsart") = "Dynamik"
                ElseIf bssItem.anspruchsArt = "Invalidenaltersgeld" Then
                    drPerson("Personengruppe") = "Invalide"
                    drPerson("Versorgungsart") = "Dynamik"
                End If
        End Select

        drPerson("DatumAbgang") = DBNull.Value
        drPerson("AbgangAusBv") = False

        ' Persons in payment never get a computed salary. Beamtenversorgung cases get Laufbahn
        ' Tab_LBS(0) and placeholder values so that the salary columns are still filled.
        drPerson("RgfGehaltErrechnen") = False
        If drPerson("Versorgungsart") & "" = "Beamtenversorgung" Then
            drPerson("Laufbahn") = Tab_LBS(0)
            drPerson("Besoldungsgruppe") = " "
            drPerson("Familienzuschlag") = "unbekannt"
            drPerson("Zulage") = "keine"
            drPerson("RgfGehaltEingabe") = 0
        End If

        drPerson("DatumErstZugang") = DBNull.Value

        drPerson("DatumZusage") = DBNull.Value
        drPerson("AnrSVJahre") = 0

        ' RenteAb starts at 0, and branches below may replace it through
        ' fillRentenEintrittRentnerx. For the Witwe(r) and Waise texts it stays 0.
        drPerson("RenteAb") = 0

        drPerson("DatumAnrBeg") = DBNull.Value

        Select Case bssItem.anspruchsArt
            Case "Altersgeldempfänger"
                fillRentenEintrittRentnerx(drPerson)

                drPersDyn("ArJN") = True

                ' arWert is stored as given, without conversion.
                drPersDyn("ArWert") = bssItem.arWert 'vorgabe dynamischer Rentenbetrag      

                ' In this branch the Ir flag ends False whether or not vgAGEIR is set; only the
                ' unit "%" differs. Hr and Stg follow vgAGEHR and vgAGEStg as in fill_aktive.
                If IsNumeric(vgAGEIR) AndAlso CDbl(vgAGEIR) > 0 Then
                    drPersDyn("IrJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("IrWertArt") = "%"
                Else
                    drPersDyn("IrJN") = False
                    drPersDyn("IrWert") = 0
                End If

                If IsNumeric(vgAGEHR) AndAlso CDbl(vgAGEHR) > 0 Then
                    drPersDyn("HrJN") = True
                    drPersDyn("HrWert") = vgAGEHR
                    drPersDyn("HrWertArt") = "%"
                Else
                    drPersDyn("HrJN") = False
                    drPersDyn("HrWert") = 0
                End If

                If IsNumeric(vgAGEStg) AndAlso CDbl(vgAGEStg) > 0 Then
                    drPersDyn("StgJN") = True
                    drPersDyn("StgWert") = vgAGEStg
                    drPersDyn("StgWertArt") = "%"
                Else
                    drPersDyn("StgJN") = False
                    drPersDyn("StgWert") = 0
                End If

            Case 3, "Versorgungsempfänger"        'Anlage dynische Daten

                fillRentenEintrittRentnerx(drPerson)

                drPersDyn("ArJN") = True

                drPersDyn("ArWert") = bssItem.arWert

                drPersDyn("IrJN") = False
                drPersDyn("IrWert") = 0

                drPersDyn("HrJN") = True
                drPersDyn("StgJN") = True
                drPersDyn("IrWert") = 0
                drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
                drPersDyn("HrWertArt") = "%"

                drPersDyn("StgWert") = 200 'bessere Konstante machen
                drPersDyn("StgWertArt") = "%"

            ' Survivor pensions keep the payment as a fixed EUR amount in HrWert, with ArJN set
            ' but ArWert 0.
            Case "Witwe(r)", "Waise (lebensl. Zahlung)", "Witwenaltersgeld", "Waisenaltersgeld (lebensl.)"

                drPersDyn("ArJN") = True
                drPersDyn("IrJN") = False
                drPersDyn("HrJN") = True
                drPersDyn("StgJN") = False
                drPersDyn("ArWert") = 0
                drPersDyn("IrWert") = 0
                drPersDyn("HrWert") = bssItem.arWert
                drPersDyn("HrWertArt") = "EUR"

            ' Orphans are stored like survivors, and RenteBis is set from waisenEndAlter.
            Case "Waise", "Waisenaltersgeld"
                drPersDyn("ArJN") = True
                drPersDyn("IrJN") = False
                drPersDyn("HrJN") = True
                drPersDyn("StgJN") = False
                drPersDyn("ArWert") = 0
                drPersDyn("IrWert") = 0
                drPersDyn("HrWert") = bssItem.arWert
                drPersDyn("HrWertArt") = "EUR"
                ''Waisenendalter festlegen
                drPerson("RenteBis") = screenToDb(bssItem.waisenEndAlter)
            Case "Invalide", "Invalidenaltersgeld"

                ' Only Beamtenversorgung invalids get RenteAb from the defaults;
                ' Invalidenaltersgeld keeps 0. The payment is stored as an EUR amount in IrWert.
                If drPerson("Versorgungsart") = "Beamtenversorgung" Then
                    fillRentenEintrittRentnerx(drPerson)
                End If

                drPersDyn("ArJN") = False
                drPersDyn("ArWert") = 0
                drPersDyn("IrJN") = True
                drPersDyn("IrWert") = bssItem.arWert
                drPersDyn("IrWertArt") = "EUR"
                drPersDyn("HrJN") = True
                drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
                drPersDyn("HrWertArt") = "%"
                drPersDyn("StgJN") = True
                drPersDyn("StgWert") = 200 'bessere Konstante machen
                drPersDyn("StgWertArt") = "%"
            Case 8, 9, 10      '22.03.2022
                fillRentenEintrittRentnerx(drPerson)

                drPersDyn("ArJN") = True

                drPersDyn("ArWert") = bssItem.arWert

                drPersDyn("IrJN") = False
                drPersDyn("IrWert") = 0
                Select Case bssItem.anspruchsArt
                    Case 8
                        drPersDyn("HrJN") = True
                        drPersDyn("StgJN") = False
                        drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
                        drPersDyn("StgWert") = DBNull.Value
                    Case 9, 10
                        drPersDyn("HrJN") = False
                        drPersDyn("StgJN") = False
                        drPersDyn("HrWert") = DBNull.Value
                        drPersDyn("StgWert") = DBNull.Value
                End Select
                drPersDyn("IrWert") = 0
                drPersDyn("HrWertArt") = "%"
                drPersDyn("StgWertArt") = "%"
        End Select

        drPersDyn("IrAbgekuerzt") = False
    End Sub

    ''' <summary>
    ''' Applies the same rules as fillRentenEintrittAktivex without the feuBea branch, except that a
    ''' renteAb from the row must be above 0. For example "0" falls through to the cmbSonst_arab and
    ''' vgSonst_arab defaults.
    ''' </summary>
    Private Sub fillRentenEintrittRentnerx(drPerson As DataRow)
        Dim renteAb As String
        renteAb = bssItem.renteAb
        If cmbSonst_arab.Text.ToLower = "v" Then
            drPerson("RenteAb") = DBNull.Value
            Exit Sub
        End If

        If IsNumeric(renteAb) AndAlso CDbl(renteAb) > 0 Then
            drPerson("RenteAb") = renteAb
        Else

            If cmbSonst_arab.Text.ToLower = "g" Then
                drPerson("RenteAb") = DBNull.Value
            Else

                If vgSonst_arab > -1 Then
                    drPerson("RenteAb") = vgSonst_arab
                Else
                    drPerson("RenteAb") = DBNull.Value
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Resets the shared ATZ state, then refills it from the row. The five amount fields must be
    ''' whole cent values: a "." or "," in any of them is logged and ends the method with the state
    ''' still reset, so no ATZ data is written. Data are read only when vertragsdatum is a date and
    ''' ATZvariante names a variant. The method returns False on every path, so errors show only
    ''' through schreibe_fehler.
    ''' </summary>
    Private Function get_atzdaten(ByVal zeile As Integer, varr() As String) As Boolean

        'ATZ Berechnung
        berechnungsVariante = ""
        atz_atzvdatum = ""
        atz_atzadatum = Nothing
        atz_atzfdatum = Nothing
        atz_atzgehalt = 0
        atz_atzsv = 0
        atz_atzaufstockung = 0
        atz_atzgrvzusatzbeitrag = CSng("0")
        atz_atzeinmal = 0
        atzAnzZahlungen = 0


        atzJn = False

        atzVorhanden = False

        Try
            Dim inStr As String = CStr(varr(colReihenfolge("bruttoATZ")) & "")
            If inStr.IndexOf(".") > -1 OrElse inStr.IndexOf(",") > -1 Then
                schreibe_fehler(zeile, "Brutto Teilzeitgehalt muss in Centbeträgen angegeben werden: " & inStr)
                Return False

            End If
            inStr = CStr(varr(colReihenfolge("svATZ")) & "")
            If inStr.IndexOf(".") > -1 OrElse inStr.IndexOf(",") > -1 Then
                schreibe_fehler(zeile, "SV Beiträge muss in Centbeträgen angegeben werden: " & inStr)
                Return False

            End If
            inStr = CStr(varr(colReihenfolge("aufstGehalt")) & "")
            If inStr.IndexOf(".") > -1 OrElse inStr.IndexOf(",") > -1 Then
                schreibe_fehler(zeile, "Aufstockung muss in Centbeträgen angegeben werden: " & inStr)
                Return False

            End If

            inStr = CStr(varr(colReihenfolge("aufstGRV")) & "")
            If inStr.IndexOf(".") > -1 OrElse inStr.IndexOf(",") > -1 Then
                schreibe_fehler(zeile, "Zusatzbeitrag GRV muss in Centbeträgen angegeben werden: " & inStr)
                Return False

            End If

            inStr = CStr(varr(colReihenfolge("einmalaufwand")) & "")
            If inStr.IndexOf(".") > -1 OrElse inStr.IndexOf(",") > -1 Then
                schreibe_fehler(zeile, "Einmalaufwand muss in Centbeträgen angegeben werden: " & inStr)
                Return False

            End If

            ' Without a valid vertragsdatum, the variant field is not read and atzVorhanden stays
            ' False.
            If Not IsDate(dataufbe("" & varr(colReihenfolge("vertragsdatum")))) Then

            Else

                fillATZGrundDaten(varr)
                If atzVorhanden Then

                    atz_atzvdatum = dataufbe(varr(colReihenfolge("vertragsdatum")))      'Vertragsdatum
                    ' CDate raises when arbeitsphase or freiphase is not a date. The outer Catch
                    ' then logs "Fehler in ATZ Daten", keeping the values read so far, with
                    ' atzVorhanden already True.
                    atz_atzadatum = CDate(dataufbe(varr(colReihenfolge("arbeitsphase"))))    'Beginn Arbeitsphase
                    atz_atzfdatum = CDate(dataufbe(varr(colReihenfolge("freiphase"))))       'Beginn Freistellungsphase
                    ' Prefixing "0" turns an empty field into "0" and leaves the value of a digit
                    ' string unchanged. Dividing by 100 converts cents to euros, so "123456" gives
                    ' 1234.56. A negative "-5" becomes "0-5", which CDbl rejects, ending in the
                    ' Catch.
                    atz_atzgehalt = CDbl("0" & varr(colReihenfolge("bruttoATZ"))) / 100    'Brutto Teilzeitgehalt
                    Try
                        ' atzAnzZahlungen falls back to 12 when the field is blank or not numeric.
                        If IsNumeric(varr(colReihenfolge("atzAnzZahlungen"))) Then
                            atzAnzZahlungen = CSng(varr(colReihenfolge("atzAnzZahlungen")))      'ANZZAHLUNGEN atz
                        Else
                            atzAnzZahlungen = 12      'ANZZAHLUNGEN atz
                        End If
                    Catch ex As Exception

                    End Try

                    atz_atzsv = CDbl("0" & varr(colReihenfolge("svATZ"))) / 100   'SV Beiträge

                    atz_atzaufstockung = CDbl("0" & varr(colReihenfolge("aufstGehalt"))) / 100 'Aufstockungsbetrag
                    atz_atzgrvzusatzbeitrag = CDbl("0" & varr(colReihenfolge("aufstGRV"))) / 100 '  Zusatzbeitrag RV
                    atz_atzeinmal = CDbl("0" & varr(colReihenfolge("einmalaufwand"))) / 100     'Einmalaufwand
                End If

            End If
            get_atzdaten = False
            Exit Function
        Catch ex As Exception
            schreibe_fehler(zeile, "Fehler in ATZ Daten")
            get_atzdaten = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the laufbahn field is numeric and equal to 2, 4 or 6. For example "4"
    ''' gives True, while "3" or a blank field give False.
    ''' </summary>
    Private Function get_amtszulage(bssItem As bssBestand, varr() As String, zeile As Integer) As Boolean
        get_amtszulage = False
        If Not IsNumeric(varr(colReihenfolge("laufbahn"))) Then

            get_amtszulage = False
        Else
            Select Case varr(colReihenfolge("laufbahn"))
                Case 2, 4, 6

                    get_amtszulage = True
                Case Else
                    get_amtszulage = False
            End Select

        End If
    End Function
    ''' <summary>
    ''' Reads rgf as whole cents and stores it in euros in bssItem.rgfGehalt: a blank field gives 0
    ''' and "345678" gives 3456.78. A value containing "." or "," is rejected with a message. Any
    ''' runtime error, such as CDbl on "12a", jumps to L0 and logs "ungültiges Gehalt". Returns True
    ''' only when rgfGehalt was set.
    ''' </summary>
    Private Function get_gehalt(bssItem As bssBestand, varr() As String, zeile As Integer) As Boolean
        Dim rgfGehalt As String = ""
        'Spezialprüfungnicht numerischer Werte nicht sauber getrennt.
        On Error GoTo L0  '27.08.2021

        rgfGehalt = "0"

        If Trim(CStr(varr(colReihenfolge("rgf")) & "")) = "" Then


        Else
            rgfGehalt = varr(colReihenfolge("rgf"))
            If rgfGehalt.IndexOf(".") > -1 OrElse rgfGehalt.IndexOf(",") > -1 Then
                schreibe_fehler(zeile, "Gehalt muss in Centbeträgen angegeben werden: " & rgfGehalt)
                Return False
            End If
            ' The Double result is stored back into the String rgfGehalt, so the IsNumeric check
            ' below tests its text form before CDbl converts it again.
            rgfGehalt = CDbl(varr(colReihenfolge("rgf"))) / 100
        End If



        If Trim(rgfGehalt) = "" Then rgfGehalt = 0
        If IsNumeric(rgfGehalt) Then
            bssItem.rgfGehalt = CDbl(rgfGehalt)
            get_gehalt = True
        Else
            schreibe_fehler(zeile, "ungültiges Gehalt")
            get_gehalt = False
        End If
        Exit Function
L0:
        schreibe_fehler(zeile, "ungültiges Gehalt")
        get_gehalt = False

    End Function

    ''' <summary>
    ''' Rebuilds the yearly Ar vector of an Altersgeld person in dtPersVek. Existing rows for the
    ''' person are deleted, then 115 rows are added, one for each age from 0 to 114 counted from the
    ''' birth year, each dated on the month and day of DatumZusage. The value is 100 from the
    ''' retirement age on; before it, 3.6 points are deducted per missing year, up to 10.2. With a
    ''' retirement age of 65, age 64 gives 96.4, age 63 gives 92.8, and age 62 or younger gives
    ''' 89.8.
    ''' </summary>
    Private Sub vektorAltersgeld(drPerson As DataRow, dtPersVek As DataTable, gebjahr As Integer)
        Dim rwert As Single
        Dim altersrenteAb As Integer
        Dim pid As Long
        Dim dbJahr As Integer
        Dim drInsert As DataRow
        Dim dvVek As DataView

        'loesche eventuelle bestehende Daten
        '21.05.2022
        dvVek = dtPersVek.DefaultView
        pid = CLng(drPerson("id"))
        dvVek.RowFilter = "Persid=" & pid
        ' Delete(0) removes the first row of the filtered view each time, until the person has no
        ' rows left.
        While dvVek.Count > 0
            dvVek.Delete(0)
        End While

        ' A numeric vgAGEAbschlaege overrides the retirement age. Otherwise it comes from
        ' getRenteAbmitAnhebungAGE and is also kept in buf_Altersrente_ab. A result of 0 gives
        ' every year the value 100.
        If IsNumeric(vgAGEAbschlaege) Then
            altersrenteAb = CInt(vgAGEAbschlaege)
        Else
            buf_Altersrente_ab = getRenteAbmitAnhebungAGE(CStr(drPerson("RenteAb") & ""), CStr(drPerson("gebdat") & ""))
            altersrenteAb = buf_Altersrente_ab

        End If
        ' Precondition: DatumZusage must hold a date. DBNull makes CDate raise, which putDataBEA
        ' reports as "F".
        Dim dbZusage As Date = CDate(drPerson("DatumZusage"))
        For dbJahr = 0 To 114 'ohne Begrenzung 24.01.2022

            drInsert = dtPersVek.NewRow

            drInsert("Vektorart") = "Ar"
            drInsert("Persid") = pid
            drInsert("jahr") = gebjahr + dbJahr

            ' DateSerial rolls invalid days over, so a grant date of 29 February gives 1 March in
            ' non-leap years.
            drInsert("Datum") = DateSerial(gebjahr + dbJahr, dbZusage.Month, dbZusage.Day)

            If dbJahr >= altersrenteAb Then
                drInsert("wert") = 100
            Else
                rwert = 3.6 * (altersrenteAb - dbJahr)
                If rwert > 10.2 Then rwert = 10.2
                If rwert < 0 Then rwert = 0

                drInsert("wert") = 100 - rwert
            End If
            dtPersVek.Rows.Add(drInsert)
        Next dbJahr

    End Sub


    ''' <summary>
    ''' Returns the retirement age used for the Altersgeld vector. The person's value wins when it
    ''' is above 20, then a numeric cmbSonst_arab text above 20, both rounded by CInt. Without a
    ''' birth date the result is 0. Otherwise the age follows the birth year, with its own
    ''' thresholds when clsbundesland.name equals PrConst.bundesLand(11).
    ''' </summary>
    Private Function getRenteAbmitAnhebungAGE(renteAbPerson As String, gebDat As String) As Integer

        'Vorgabe des Pensionsalters

        If IsNumeric(renteAbPerson) AndAlso CDbl(renteAbPerson) > 20 Then
            Return CInt(renteAbPerson)

        End If
        If IsNumeric(cmbSonst_arab.Text) AndAlso CDbl(cmbSonst_arab.Text) > 20 Then
            Return CInt(cmbSonst_arab.Text)

        End If

        If Not IsDate(gebDat) Then Return 0
        Dim gebJahr As Integer = CDate(gebDat).Year

        Dim rata As Integer

        Select Case clsbundesland.name
            Case PrConst.bundesLand(11) 'NW
                ' Under bundesLand(11), birth years before 1956 give 65; elsewhere 65 needs a year
                ' before 1953. Years up to 1961 give 66 and later years 67, so a person born in
                ' 1954 gets 65 here and 66 elsewhere.
                If gebJahr < 1956 Then
                    rata = 65
                ElseIf gebJahr < 1962 Then
                    rata = 66
                Else
                    rata = 67
                End If

            Case Else
                If gebJahr < 1953 Then
                    rata = 65
                ElseIf gebJahr < 1962 Then
                    rata = 66
                Else
                    rata = 67
                End If
        End Select

        Return rata

    End Function

End Module
