' Reads rows of an import file for capital-commitment pensions (Kapitalzusage), checks them, and
' writes them into the Person and PersDyn tables of a clsMultiDS. initKapitalzusage has to run
' first: it creates the two collections and builds the shared column map colReihenfolge from
' reihenfolgeLang. testGueltigKapitalzusage validates a split row by field name.
' getDataKapitalzusage copies the row into the shared bssItem and bssVarr. putDataKapitalzusage
' reads only bssItem, so getDataKapitalzusage must have run for the same row before it. Persons
' whose vectors are written are recorded through VektorMerker, and berVektorenKapitalzusage then
' recalculates vectors once per recorded mandant.
Option Strict Off
Option Explicit On

Module bssKapitalzusage


    ' temp Basisschnittstelle Kapitalzusage, bis neu definiert

    Private colMid As Collection
    ''' <summary>
    ''' colPers gets one entry per mandant/person pair with a written vector, and colMid gets one
    ''' per mandant. Both are filled by VektorMerker and read by berVektorenKapitalzusage.
    ''' </summary>
    Private colPers As Collection
    ''' <summary>
    ''' True when the row last checked by testGueltigKapitalzusage held a state name instead of a
    ''' number in the Beteiligungsfaktor column.
    ''' </summary>
    Private fehlerVersion152 As Boolean
    ''' <summary>
    ''' Field names in column order. initKapitalzusage turns this list into colReihenfolge, through
    ''' which all lookups by name resolve. The double semicolon leaves one unnamed column between
    ''' stgwertart and Beteiligungsfaktor.
    ''' </summary>
    Private Const reihenfolgeLang As String = "mnr;orgeinheit;mname;mstrasse;mplz;mort;bilanzmonat;persnr;" _
           & "gebdat;geschlecht;pname;pvorname;pstrasse;pplz;port;" _
           & "anspruchsart;" _
           & "eintrittsdatum;austrittsdatum;zusagedatum;arwert;arhwert;irwert;irhwert;hrwert;stgwert;gebdatpartner;rentendynamik;" _
           & "irabgek;nurAlsAktiver;anzzahlungen;waisenendalter;renteAb;beihilfe;" _
           & "finanzierungsbeginn;vektorar;vektorarh;vektorir;vektorirh;vektorhr;vektorstg;" _
           & "arhwertart;irwertart;irhwertart;hrwertart;stgwertart;;" _
           & "Beteiligungsfaktor;mbl;rechenzins;hinweis"
    ''' <summary>
    ''' Column headings that match reihenfolgeLang position by position, 50 in all including the
    ''' blank one.
    ''' </summary>
    Friend Const captionsKapitalzusage As String = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;" _
           & "Geburtsdatum;Geschlecht;Name Person;Vorname Person;" _
           & "Zusatzinfo 1;Zusatzinfo 2a;Zusatzinfo 2b;" _
           & "Anspruchsart;" _
           & "Eintrittsdatum;Austrittsdatum;Zusagedatum;Altersrente;Hinterbliebenenrente aus Altersrente;Invalidenrente;" _
           & "Hinterbliebenenrente aus Invalidenrente;Hinterbliebenenrente;Sterbegeld;Geburtsdatum Ehepartner;Rentendynamik;" _
           & "abgek. Invalidenrente;nur als Aktiver;Rentenzahl;Waisenendalter;Rente ab;Beihilfe;" _
           & "Finanzierungsbeginn;Vektor Altersrente;Vektor ARH;Vektor Invalidenrente ;Vektor IRH;Vektor Hinterbliebenenrente;" _
           & "Vektor Sterbegeld;Wertart ARH;" _
           & "Wertart Invalidenrente;Wertart IRH;Wertart Hinterbliebenenrente;Wertart Sterbegeld;;" _
           & "Beteiligungsfaktor;Bundesland;Rechenzins;Hinweis"

    ''' <summary>
    ''' Checks one split row and returns the text "True" or "False", not a Boolean. Checking stops
    ''' at the first problem, and that failure writes one message for row zeile through
    ''' schreibe_fehler. No padding happens here, so varr must reach every position looked up
    ''' through colReihenfolge.
    ''' </summary>
    Friend Function testGueltigKapitalzusage(ByRef varr() As String, ByVal zeile As Integer) As String

        If varr(colReihenfolge("mnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            Return "False"
        End If

        If varr(colReihenfolge("persnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Personennummer fehlt")
            Return "False"
        End If

        ' IsDate is checked before CDate so that a missing or malformed birth date becomes an
        ' error message instead of an exception.
        If Not IsDate(varr(colReihenfolge("gebdat"))) Then
            schreibe_fehler(zeile, "Geburtsdatum fehlt")
            Return "False"
        End If
        Dim gebdat As Date = CDate(varr(colReihenfolge("gebdat")))
        ' The birth year must lie between 115 and 10 years before the current year, both ends
        ' included. With current year Y, the years Y-116 and Y-9 are rejected, while Y-115 and
        ' Y-10 pass. Only years are compared, not full dates.
        If gebdat.Year < Now.Year - 115 Then
            schreibe_fehler(zeile, "Geburtsdatum falsch: " & gebdat)
            Return "False"
        End If
        If gebdat.Year > Now.Year - 10 Then
            schreibe_fehler(zeile, "Geburtsdatum falsch: " & gebdat)
            Return "False"
        End If

        Dim x As String = varr(colReihenfolge("geschlecht"))
        ' Only the case is normalised, not surrounding spaces, so a value like " M" is rejected.
        ' The accepted codes are M, 1, MÄNNLICH, W, 2, WEIBLICH and F.
        Select Case x.ToUpper
            Case "M", "1", "MÄNNLICH", "W", "2", "WEIBLICH", "F"
            Case Else
                schreibe_fehler(zeile, "ungültiges Geschlechtskennzeichen:" & x)
                Return "False"
        End Select

        ' Anspruchsart

        x = varr(colReihenfolge("anspruchsart")).ToUpper
        ' Only A or blank pass; a blank later becomes A in getDataKapitalzusage. Every listed code
        ' and every other value are rejected with the same message, so the separate cases don't
        ' change the result.
        Select Case x.Trim
            Case "A", ""

                ' For the accepted group the entry date is mandatory. Exit and commitment dates
                ' may be blank but must parse as dates when filled.
                If Not IsDate(varr(colReihenfolge("eintrittsdatum"))) Then
                    schreibe_fehler(zeile, "Eintrittsdatum falsch: " & varr(colReihenfolge("eintrittsdatum")))
                    Return "False"
                End If

                If Not varr(colReihenfolge("austrittsdatum")).Trim = "" Then
                    If Not IsDate(varr(colReihenfolge("austrittsdatum"))) Then
                        schreibe_fehler(zeile, "Austrittsdatum falsch: " & varr(colReihenfolge("austrittsdatum")))
                        Return "False"
                    End If
                End If

                If Not varr(colReihenfolge("zusagedatum")).Trim = "" Then
                    If Not IsDate(varr(colReihenfolge("zusagedatum"))) Then
                        schreibe_fehler(zeile, "Zusagedatum falsch: " & varr(colReihenfolge("zusagedatum")))
                        Return "False"
                    End If
                End If
            Case "R"
                schreibe_fehler(zeile, "Anspruchsart " & x & " wird nicht übernommen")
                Return "False"
            Case "W"
                schreibe_fehler(zeile, "Anspruchsart " & x & " wird nicht übernommen")
                Return "False"
            Case "WA"
                schreibe_fehler(zeile, "Anspruchsart " & x & " wird nicht übernommen")
                Return "False"
            Case "I"
                schreibe_fehler(zeile, "Anspruchsart " & x & " wird nicht übernommen")
                Return "False"
            Case "WB"
                schreibe_fehler(zeile, "Anspruchsart " & x & " wird nicht übernommen")
                Return "False"
            Case Else
                schreibe_fehler(zeile, "Anspruchsart " & x & " wird nicht übernommen")
                Return "False"
        End Select

        ' Verpflichteter arwert

        If Not varr(colReihenfolge("arwert")).Trim = "" Then
            If Not IsNumeric(varr(colReihenfolge("arwert"))) Then
                schreibe_fehler(zeile, "Zusgenhöhe muss nummerisch sein: " & varr(colReihenfolge("arwert")))
                Return "False"
            End If
        End If

        If Not varr(colReihenfolge("irwert")).Trim = "" Then
            If Not IsNumeric(varr(colReihenfolge("irwert"))) Then
                schreibe_fehler(zeile, "Zusgenhöhe bei Invalidität muss nummerisch sein: " & varr(colReihenfolge("irwert")))
                Return "False"
            End If
        End If

        If Not varr(colReihenfolge("stgwert")).Trim = "" Then
            If Not IsNumeric(varr(colReihenfolge("stgwert"))) Then
                schreibe_fehler(zeile, "Zusgenhöhe Todesfall muss nummerisch sein: " & varr(colReihenfolge("stgwert")))
                Return "False"
            End If
        End If

        If Not varr(colReihenfolge("renteAb")).Trim = "" Then
            If Not IsNumeric(varr(colReihenfolge("renteAb"))) Then

                schreibe_fehler(zeile, "Rente ab Alter muss nummerisch sein: " & varr(colReihenfolge("renteAb")))
                Return "False"
            End If
        End If

        ' fehlerVersion152 is reset on every call. It becomes True only when the
        ' Beteiligungsfaktor column holds a state name, and such a row is still accepted.
        fehlerVersion152 = False
        If Not varr(colReihenfolge("Beteiligungsfaktor")).Trim = "" Then
            If Not IsNumeric(varr(colReihenfolge("Beteiligungsfaktor"))) Then
                Dim x1 As String = varr(colReihenfolge("Beteiligungsfaktor"))
                Dim gefunden As Boolean = False
                ' A non-numeric value is accepted only if it equals one of the entries 0 to 17 of
                ' PrConst.bundesLand, ignoring case and surrounding spaces.
                For b As Integer = 0 To 17
                    If PrConst.bundesLand(b).ToLower = x1.Trim.ToLower Then
                        gefunden = True
                        fehlerVersion152 = True
                        Exit For
                    End If
                Next
                If Not gefunden Then
                    schreibe_fehler(zeile, "Beteiligungsfaktor muss nummerisch sein: " & varr(colReihenfolge("Beteiligungsfaktor")))
                    Return "False"
                End If
            End If
        End If

        ' incZ becomes -1 when position 45 is numeric, when position 46 holds non-numeric text
        ' longer than two characters, or when position 47 is numeric. For example, a numeric value
        ' at 45 sets incZ to -1, so a rechenzins mapped to position p is read from p-1.
        Dim incZ As Integer = 0
        If IsNumeric(varr(45)) OrElse (Not IsNumeric(varr(46)) AndAlso varr(46).Trim.Length > 2) OrElse IsNumeric(varr(47)) Then
            incZ = -1
        End If
        If Not varr(colReihenfolge("rechenzins") + incZ).Trim = "" Then
            If Not IsNumeric(varr(colReihenfolge("rechenzins") + incZ)) Then
                schreibe_fehler(zeile, "Rechenzins muss nummerisch sein: " & varr(colReihenfolge("rechenzins") + incZ))
                Return "False"
            End If
        End If

        Return "True"
    End Function

    ''' <summary>
    ''' Copies one row into a new bssBestand held in the shared bssItem and keeps the row in
    ''' bssVarr. If any step throws, it logs the exception message and returns False. Validation
    ''' lives in testGueltigKapitalzusage, not here.
    ''' </summary>
    Friend Function getDataKapitalzusage(ByVal varr() As String, ByVal zeile As Integer) As Boolean


        Try

            ' ab v14.2 max. 53 Spalten
            If varr.Length < colReihenfolge.Count Then
                ReDim Preserve varr(colReihenfolge.Count - 1)
                For i As Integer = 0 To varr.Length - 1
                    If varr(i) Is Nothing Then varr(i) = ""
                Next
            End If

            ' bssVarr receives the padded array, not the caller's original.
            bssVarr = varr
            bssItem = New bssBestand()

            With bssItem
                .mnr(varr(colReihenfolge("mnr")), "J")
                .orgEinheit = varr(colReihenfolge("orgeinheit"))
                .name = varr(colReihenfolge("mname"))
                .mstrasse = varr(colReihenfolge("mstrasse"))
                .mplz = varr(colReihenfolge("mplz"))
                .mort = varr(colReihenfolge("mort"))
                .bilanzMonat = varr(colReihenfolge("bilanzmonat"))
                ' A failure while reading or setting hinweis is swallowed, which leaves hinweis
                ' unset while the rest of the row is still processed.
                Try
                    .hinweis = varr(colReihenfolge("hinweis"))
                Catch ex As Exception

                End Try
            End With

            ' Änderungen ab 6.5.0.0 statt Beteiligungsfaktor usw. nun vor Spalte 23 (Person) alternativ vor der Spalte 46 (Geschlecht)

            Dim mbl As String = varr(45)
            Dim bf As String = varr(46)
            Dim zv As String = varr(47)
            Dim w13iv As String = varr(48)

            ' This is the same column-shift rule as incZ in testGueltigKapitalzusage. If any of
            ' the three tests matches, inc is -1, and the mbl, beteiligungsfaktor and rechenzins
            ' lookups below each read one position earlier.
            Dim inc As Integer = 0
            If IsNumeric(mbl) Then
                inc = -1
            ElseIf Not IsNumeric(bf) And bf.Trim.Length > 2 Then
                inc = -1
            ElseIf IsNumeric(zv) Then
                inc = -1
            End If

            bssItem.bundesLandM = varr(colReihenfolge("mbl") + inc)
            bssItem.beteiligungsFaktor = varr(colReihenfolge("beteiligungsfaktor") + inc)
            bssItem.zinsVorsorge = varr(colReihenfolge("rechenzins") + inc)


            With bssItem
                .persNr(varr(colReihenfolge("persnr")), "J")
                .gebDat(varr(colReihenfolge("gebdat")), "")
                .geschlecht = varr(colReihenfolge("geschlecht"))
                .name = varr(colReihenfolge("pname"))
                .vorname = varr(colReihenfolge("pvorname"))
                .pstrasse = varr(colReihenfolge("pstrasse"))
                .pplz = varr(colReihenfolge("pplz"))
                .port = varr(colReihenfolge("port"))


                ' ---- Anspruchsgruppen noch alt
                If varr(colReihenfolge("anspruchsart")) = "" Then
                    .anspruchsArt = "A"
                Else
                    .anspruchsArt = varr(colReihenfolge("anspruchsart")).ToUpper
                End If

                .eintrittDat(varr(colReihenfolge("eintrittsdatum")))
                .austrittsDat = varr(colReihenfolge("austrittsdatum"))
                .zusageDat = varr(colReihenfolge("zusagedatum"))
                .versart = "Kapitalzusage"

                .finanzierungsBeginn = varr(colReihenfolge("finanzierungsbeginn"))

                .arWert = varr(colReihenfolge("arwert"))


                .irWert = varr(colReihenfolge("irwert"))
                .stgWert = varr(colReihenfolge("stgwert"))

                .irWertArt = varr(colReihenfolge("irWertArt"))
                .stgWertArt = varr(colReihenfolge("stgWertArt"))


                ' For the listed group texts, each JN flag is 1 when its amount is numeric and
                ' greater than zero, and 0 otherwise. For example, an arWert of "1500" gives arJN
                ' 1, while "0" or blank gives 0. Both branches compute the same flags.
                Select Case .anspruchsArt
                    Case "Aktive(r)", "Beamte auf Zeit"
                        .arJN = If(IsNumeric(.arWert) AndAlso .arWert > 0, 1, 0)
                        .irJN = If(IsNumeric(.irWert) AndAlso .irWert > 0, 1, 0)
                        .hrJN = If(IsNumeric(.hrWert) AndAlso .hrWert > 0, 1, 0)
                        .stgJN = If(IsNumeric(.stgWert) AndAlso .stgWert > 0, 1, 0)
                    Case "ehem. Aktive(r)"
                        .arJN = If(IsNumeric(.arWert) AndAlso .arWert > 0, 1, 0)
                        .irJN = If(IsNumeric(.irWert) AndAlso .irWert > 0, 1, 0)
                        .hrJN = If(IsNumeric(.hrWert) AndAlso .hrWert > 0, 1, 0)
                        .stgJN = If(IsNumeric(.stgWert) AndAlso .stgWert > 0, 1, 0)
                End Select


                .nurAlsAktiver = varr(colReihenfolge("nurAlsAktiver"))

                .vektorAR = varr(colReihenfolge("vektorar"))
                .vektorIR = varr(colReihenfolge("vektorir"))
                .vektorStg = varr(colReihenfolge("vektorstg"))

                .renteAb(varr(colReihenfolge("renteAb")), "J")

                Try
                Catch

                End Try

            End With

            Return True

        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes the shared bssItem into the Person and PersDyn rows of mds. It returns N for a new
    ''' person, U for an updated one, or F when bssItem.fehlertext is set or an exception occurs;
    ''' both F cases log a message for zeile. Rows are added to their tables before their fields are
    ''' filled.
    ''' </summary>
    Friend Function putDataKapitalzusage(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String

        Dim drPers As DataRow
        Dim drPrf As DataRow

        Dim personenTabelle As DataTable = mds.DataTable("Person")
        Dim prfTabelle As DataTable = mds.DataTable("PersDyn")
        Dim view1 As DataView = personenTabelle.DefaultView
        Dim view2 As DataView = prfTabelle.DefaultView
        Dim viewMan As DataView = mds.DataTable("Mandant").DefaultView

        Dim manid As Long
        Dim persid As Long
        Dim assoc As String

        Dim iudf As String = ""

        Dim jubTabelle As DataTable = mds.DataTable("persjub")

        Try
            ' Mandantensatz holen 
            manid = sucheMandantId(bssItem.mnr)
            If bssDBisEmpty Then
                drPers = personenTabelle.NewRow
                personenTabelle.Rows.Add(drPers)
                persid = mds.GetNextSequence("Person", True)
                drPers("id") = persid
                iudf = "N"
            Else
                ' Personensatz holen
                view1.RowFilter = "MID = '" & manid & "' AND PersNr = '" & Replace(CStr(bssItem.persNr), "'", "''") & "'"
                If personenTabelle.DefaultView.Count = 0 Then
                    drPers = personenTabelle.NewRow
                    personenTabelle.Rows.Add(drPers)
                    persid = mds.GetNextSequence("Person", True)
                    drPers("id") = persid
                    iudf = "N"
                Else
                    drPers = personenTabelle.DefaultView.Item(0).Row
                    persid = drPers("id")
                    iudf = "U"
                End If
            End If

            ' The first PersDyn row with this PersID is reused. If none exists, a new row is added
            ' and linked by persid.
            view2.RowFilter = "PersID = " & persid
            If prfTabelle.DefaultView.Count = 0 Then
                drPrf = prfTabelle.NewRow
                prfTabelle.Rows.Add(drPrf)
                drPrf("persid") = persid
            Else
                drPrf = prfTabelle.DefaultView.Item(0).Row
            End If

            ' Personenstammdaten
            drPers("PersNr") = bssItem.persNr
            drPers("MID") = manid

            drPers("Versorgungsart") = "Kapitalzusage"
            drPers("Personengruppe") = bssItem.anspruchsArt


            drPers("Name") = PrAllg.screenToDb(bssItem.nameFormatted)
            ' The person's address is folded into the two ZusatzInfo columns: postcode and town
            ' joined by a space go into the first, and the street goes into the second.
            drPers("ZusatzInfo1") = PrAllg.screenToDb(bssItem.pplz & " " & bssItem.port)
            drPers("ZusatzInfo2") = PrAllg.screenToDb(bssItem.pstrasse)

            drPers("Bemerkungen") = PrAllg.screenToDb(bssItem.hinweis) ' immer überschreiben

            drPers("DatumErstZugang") = screenToDb(bssItem.eintrittDat)

            drPers("DatumAbgang") = PrAllg.screenToDb(bssItem.austrittsDat)
            drPers("DatumZusage") = PrAllg.screenToDb(bssItem.zusageDat)

            drPers("FinBeg") = PrAllg.screenToDb(bssItem.finanzierungsBeginn)

            drPers("RenteAb") = PrAllg.screenToDb(bssItem.renteAb)

            drPers("Beteiligung") = PrAllg.screenToDb(bssItem.beteiligungsFaktor)

            ' Prüfung 

            If cmbSonst_arab.Text.ToUpper = "V" Then
                drPers("RenteAb") = DBNull.Value
            ElseIf cmbSonst_arab.Text.ToUpper = "G" And Not IsNumeric(bssItem.renteAb) Then
                drPers("RenteAb") = DBNull.Value
            Else
                drPers("RenteAb") = PrAllg.screenToDb(bssItem.renteAb)
            End If

            drPrf("ArWert") = PrAllg.screenToDb(bssItem.arWert)
            drPrf("irwert") = PrAllg.screenToDb(bssItem.irWert)
            drPrf("irwertart") = PrAllg.screenToDb(bssItem.irWertArt)

            ' Death-benefit amounts and their value type go into the HR columns, and HRjn takes
            ' stgJN.
            drPrf("HRwert") = PrAllg.screenToDb(bssItem.stgWert)
            drPrf("HRwertart") = PrAllg.screenToDb(bssItem.stgWertArt)

            drPrf("arjn") = bssItem.arJN
            ' arhjn, irhjn, stgjn and IrAbgekuerzt are fixed to False. Only arjn, irjn and HRjn
            ' come from the row.
            drPrf("arhjn") = False

            drPrf("irjn") = bssItem.irJN
            drPrf("irhjn") = False
            drPrf("stgjn") = False

            drPrf("HRjn") = bssItem.stgJN

            ' A filled nurAlsAktiver text is stored as given and left to the column's conversion;
            ' a blank one becomes False.
            If Not bssItem.nurAlsAktiver = "" Then
                drPrf("ArNurAktiver") = bssItem.nurAlsAktiver
            Else
                drPrf("ArNurAktiver") = False
            End If

            drPrf("IrAbgekuerzt") = False

            drPers("RenteBis") = PrAllg.screenToDb(bssItem.waisenEndAlter)
            drPers("ZinsVorsorge") = PrAllg.screenToDb(bssItem.zinsVorsorge)


            drPers("RenteAb") = screenToDb(bssItem.renteAb)

            drPers("gebdat") = bssItem.gebDat
            drPers("Geschlecht") = bssItem.geschlecht

            drPers("DatumAbgang") = PrAllg.screenToDb(bssItem.austrittsDat)
            drPers("Fehlertext") = DBNull.Value

            drPers("AendDatum") = Now
            drPers("Status") = "Import"
            drPers("Datum") = Now



            ' Änderungen
            If bssItem.vektorAR <> "" Then
                VektorMerker(manid, persid)
                drPrf("ArAnwDynArt") = bssItem.vektorAR
            End If


            If Not bssItem.vektorIR = "" And bssItem.irWertArt = "EUR" Then ' Verhalten bei mehWert
                VektorMerker(manid, persid)
                drPrf("irAnwDynArt") = bssItem.vektorIR
            End If

            If Not bssItem.vektorStg = "" And bssItem.stgWertArt = "EUR" Then ' Verhalten bei mehWert
                VektorMerker(manid, persid)
                drPrf("HRAnwDynArt") = bssItem.vektorStg
            End If

            ' A non-empty bssItem.fehlertext turns the result into F, even though the rows have
            ' already been written.
            If bssItem.fehlertext <> "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                putDataKapitalzusage = "F"
            Else
                putDataKapitalzusage = iudf
            End If


        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            putDataKapitalzusage = "F"
        End Try

    End Function

    ''' <summary>
    ''' Records each mandant once in colMid under the key "i"+mid, and each mandant/person pair once
    ''' in colPers under "i"+mid+"x"+persid; both store mid as the value. For example, mid 7 and
    ''' persid 42 give the keys "i7" and "i7x42", and repeated calls add nothing. Both collections
    ''' must already exist, so initKapitalzusage has to run first.
    ''' </summary>
    Private Sub VektorMerker(ByVal mid As Long, ByVal persid As Long)
        If Not colMid.Contains("i" & mid) Then
            colMid.Add(mid, "i" & mid)
        End If
        If Not colPers.Contains("i" & mid & "x" & persid) Then
            colPers.Add(mid, "i" & mid & "x" & persid)
        End If
    End Sub

    ''' <summary>
    ''' Prepares a run. New collections discard the pairs recorded in any earlier run, and the
    ''' column map is rebuilt from reihenfolgeLang. reihenfolge and captions are set to this layout;
    ''' the captions text differs from captionsKapitalzusage only in "Beihilfe JN".
    ''' </summary>
    Friend Sub initKapitalzusage()

        colMid = New Collection
        colPers = New Collection

        colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge

        captions = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;" _
            & "Geburtsdatum;Geschlecht;Name Person;Vorname Person;" _
            & "Zusatzinfo 1;Zusatzinfo 2a;Zusatzinfo 2b;" _
            & "Anspruchsart;" _
            & "Eintrittsdatum;Austrittsdatum;Zusagedatum;Altersrente;Hinterbliebenenrente aus Altersrente;Invalidenrente;" _
            & "Hinterbliebenenrente aus Invalidenrente;Hinterbliebenenrente;Sterbegeld;Geburtsdatum Ehepartner;Rentendynamik;" _
            & "abgek. Invalidenrente;nur als Aktiver;Rentenzahl;Waisenendalter;Rente ab;Beihilfe JN;" _
            & "Finanzierungsbeginn;Vektor Altersrente;Vektor ARH;Vektor Invalidenrente ;Vektor IRH;Vektor Hinterbliebenenrente;" _
            & "Vektor Sterbegeld;Wertart ARH;" _
            & "Wertart Invalidenrente;Wertart IRH;Wertart Hinterbliebenenrente;Wertart Sterbegeld;;" _
            & "Beteiligungsfaktor;Bundesland;Rechenzins;Hinweis"


        vmb.rgRenteAb = rechengrundlagen.getDrRGa("RenteAb", 65)

    End Sub

    ''' <summary>
    ''' Walks colMid with 1-based indexing and calls frmVektor.berechneVektoren once per recorded
    ''' mandant. Each call receives the full colPers, whose keys encode both mandant and person ids.
    ''' </summary>
    Friend Sub berVektorenKapitalzusage()

        ' jetzt noch die Mandanten in der Mandantensammlung durchgehen
        For i As Integer = 1 To colMid.Count
            Dim mid As Long = colMid(i)
            frmVektor.berechneVektoren(Nothing, mid, colPers)
        Next


    End Sub

    ''' <summary>
    ''' Returns the user-facing explanation for the current cmbSonst_arab choice. V and G have fixed
    ''' texts, and any other entry is quoted into the message as the retirement age.
    ''' </summary>
    Friend Function getINFOarab() As String
        Select Case cmbSonst_arab.Text.ToUpper
            Case "V"
                Return "Das Feld Altersrente wird geleert. Es gelten immer die Angaben der Rechengrundlage"
            Case "G"
                Return "Beim Renteneintrittsalter gilt die Angabe in der Rechengrundlage, wenn bei der Person nichts angegeben wurde"
            Case Else
                Return "Das Renteneintrittsalter wird mit " & cmbSonst_arab.Text & " belegt, wenn bei der Person nichts angegeben wurde"
        End Select
    End Function

    Friend Function getINFOanzZahlungen() As String
        Return "Kapitalzusage: Es werden keine Anzahl Zahlungen p.a. übernommen."
    End Function

    ''' <summary>
    ''' Fills a mandant DataRow from the row's mandant columns and always returns False. Appending
    ''' "" turns a Nothing cell into an empty string before Trim, and a blank name is stored as
    ''' UNBEKANNT.
    ''' </summary>
    Friend Function noMandantKapitalzusage(ByVal dr As DataRow, ByVal varr() As String) As Boolean

        With dr
            If (varr(colReihenfolge("mname")) & "").Trim = "" Then
                .Item("MandantName") = "UNBEKANNT"
            Else
                .Item("MandantName") = (varr(colReihenfolge("mname")) & "").Trim
            End If
            .Item("Mitglied") = (varr(colReihenfolge("mnr")) & "").Trim


            ' Achtung bei allen nachfolgenden kann eine Ausnahmebehandlung sinnvoll sein (z. B. bei Schnittstellen,
            ' wo die Mandantendaten pauschal aus der ersten Zeile übernommen werden, weil sie später selten usw.
            .Item("MandantPLZ") = PrAllg.screenToDb((varr(colReihenfolge("mplz")) & "").Trim)
            .Item("MandantStrasse") = PrAllg.screenToDb((varr(colReihenfolge("mstrasse")) & "").Trim)
            .Item("MandantOrt") = PrAllg.screenToDb((varr(colReihenfolge("mOrt")) & "").Trim)
            .Item("BilMon") = PrAllg.screenToDb((varr(colReihenfolge("bilanzmonat")) & "").Trim)
            .Item("Orgeinheit") = PrAllg.screenToDb((varr(colReihenfolge("orgeinheit")) & "").Trim)

            ' The state name is read from the mbl position without the column shift used in
            ' getDataKapitalzusage and passed through HPRSettings.korrigiereSachsen. It is then
            ' matched case-insensitively against the 18 entries of PrConst.bundesLand, and the
            ' stored value takes that list's spelling. With no match, Bundesland stays as it was.
            Dim s As String = varr(colReihenfolge("mbl")).Trim.ToLower
            If s.Length > 0 Then
                s = HPRSettings.korrigiereSachsen(s)
                For i As Integer = 0 To 17
                    If PrConst.bundesLand(i).ToLower = s Then
                        .Item("Bundesland") = PrConst.bundesLand(i)
                        Exit For
                    End If
                Next
            End If


        End With

        noMandantKapitalzusage = False ' die Schnittstelle ist noch OK

    End Function

    ''' <summary>
    ''' Returns the raw mandant-number cell without trimming it.
    ''' </summary>
    Friend Function getMnrKapitalzusage(ByVal varr() As String, ByVal zeile As Integer) As String
        getMnrKapitalzusage = varr(colReihenfolge("mnr"))
    End Function

End Module
