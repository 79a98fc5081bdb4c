' Imports person records for the "Dynamik" benefit type into the Person and PersDyn tables of a
' clsMultiDS data set. initDyn runs first: it resets the vector collections and makes
' reihenfolgeLang the column layout that the shared BSS code uses, so each field name maps to a
' position in a split input row. For each row, testGueltigDynamik pads and validates the array and
' getDataDynamik copies it into the shared BSS.bssItem. putDataDynamik then writes that item into
' the Person and PersDyn rows and returns N, U or F. Rows with adjustment vectors are recorded in
' colMid and colPers, and berVektorenDyn computes the vectors for those Mandanten after all rows
' are imported.
Imports HPR6.BSS

Module bssDynamik
    ''' <summary>
    ''' colMid holds each distinct Mandant id that has at least one vector to compute, and colPers
    ''' holds one entry per Mandant/person pair. Both are created in initDyn and filled by
    ''' VektorMerker, and berVektorenDyn reads them after the import loop. They are keyed string
    ''' collections, so repeated calls for the same ids add nothing.
    ''' </summary>
    Private colMid As Collection
    Private colPers As Collection



    ''' <summary>
    ''' This is the import layout: 56 semicolon-separated field names, where the position of a name
    ''' is the column index in the split input row. Slot 41 is empty, so a column sits between
    ''' vektorstg and arhwertart that no field name refers to. Code in this module never uses fixed
    ''' indexes and looks every column up by name through colReihenfolge. Reordering the names here
    ''' therefore moves the columns without any other change, but renaming one breaks every lookup
    ''' that uses the old name.
    ''' </summary>
    Const reihenfolgeLang As String = "mnr" & ";" & _
                                  "orgeinheit" & ";" & _
                                  "mname" & ";" & _
                       "mstrasse" & ";" & _
                       "mplz" & ";" & _
                       "mort" & ";" & _
                       "bilanzmonat" & ";" & _
                       "persnr" & ";" & _
                       "gebdat" & ";" & _
                       "geschlecht" & ";" & _
                       "pname" & ";" & _
                       "pvorname" & ";" & _
                       "pstrasse" & ";" & _
                       "pplz" & ";" & _
                       "port" & ";" & _
                   "anspruchsart" & ";" & _
                       "eintrittsdatum" & ";" & _
                       "austrittsdatum" & ";" & _
                       "zusagedatum" & ";" & _
                       "arwert" & ";" & _
                       "arhwert" & ";" & _
                       "irwert" & ";" & _
                       "irhwert" & ";" & _
                       "hrwert" & ";" & _
                       "stgwert" & ";" & _
                       "gebdatpartner" & ";" & _
                       "rentendynamik" & ";" & _
                       "irabgek" & ";" & _
                       "nurAlsAktiver" & ";" & _
                       "anzzahlungen" & ";" & _
                       "waisenendalter" & ";" & _
                       "renteAb" & ";" & _
                       "beihilfeJN" & ";" & _
                       "finanzierungsbeginn" & ";" & _
                       "vektorar" & ";" & _
                       "vektorarh" & ";" & _
                       "vektorir" & ";" & _
                       "vektorirh" & ";" & _
                       "vektorhr" & ";" & _
                       "vektorstg" & ";" & _
                       ";" & _
                       "arhwertart" & ";" & _
                       "irwertart" & ";" & _
                       "irhwertart" & ";" & _
                       "hrwertart" & ";" & _
                       "stgwertart" & ";" & _
                       "Beteiligungsfaktor" & ";" & _
                       "mbl" & ";" & _
                       "rechenzins" & ";" & _
                       "ArStg" & ";" & _
                       "ArStgWertArt" & ";" & _
                       "IrStg" & ";" & _
                        "IrStgWertArt" & ";" & _
                       "abwSterbegeld" & ";" & _
                      "vwwert" & ";" & _
                       "hinweis"

    ''' <summary>
    ''' These display captions line up position by position with reihenfolgeLang, including the
    ''' empty slot 41. For example, the 48th name, mbl, is shown as "Bundesland", and anzzahlungen
    ''' is shown as "Rentenzahl". A column added to or removed from one list must be added to or
    ''' removed from the other at the same position, or the headers shift against the data.
    ''' </summary>
    Friend Const captionsDYN As String = "Mandantennummer" & ";" & _
                                         "Organisationseinheit" & ";" & _
                                         "Name Mandant" & ";" & _
                                         "Strasse Mandant" & ";" & _
                                         "PLZ Mandant" & ";" & _
                                         "Ort Mandant" & ";" & _
                                         "Bilanzmonat" & ";" & _
                                         "Personennummer" & ";" & _
                                         "Geburtsdatum" & ";" & _
                                         "Geschlecht" & ";" & _
                                         "Name Person" & ";" & _
                                         "Vorname Person" & ";" & _
                                         "Zusatzinfo 1" & ";" & _
                                         "Zusatzinfo 2a" & ";" & _
                                         "Zusatzinfo 2b" & ";" & _
                                         "Anspruchsart" & ";" & _
                                         "Eintrittsdatum" & ";" & _
                                         "Austrittsdatum" & ";" & _
                                         "Zusagedatum" & ";" & _
                                         "Altersrente" & ";" & _
                                         "Hinterbliebenenrente aus Altersrente" & ";" & _
                                         "Invalidenrente" & ";" & _
                                         "Hinterbliebenenrente aus Invalidenrente" & ";" & _
                                         "Hinterbliebenenrente" & ";" & _
                                         "Sterbegeld" & ";" & _
                                         "Geburtsdatum Ehepartner" & ";" & _
                                         "Rentendynamik" & ";" & _
                                         "abgek. Invalidenrente" & ";" & _
                                         "nur als Aktiver" & ";" & _
                                         "Rentenzahl" & ";" & _
                                         "Waisenendalter" & ";" & _
                                         "Rente ab" & ";" & _
                                         "Beihilfe JN" & ";" & _
                                         "Finanzierungsbeginn" & ";" & _
                                         "Vektor Altersrente" & ";" & _
                                         "Vektor ARH" & ";" & _
                                         "Vektor Invalidenrente " & ";" & _
                                         "Vektor IRH" & ";" & _
                                         "Vektor Hinterbliebenenrente" & ";" & _
                                         "Vektor Sterbegeld" & ";" & _
                                         ";" & _
                                         "Wertart ARH" & ";" & _
                                         "Wertart Invalidenrente" & ";" & _
                                         "Wertart IRH" & ";" & _
                                         "Wertart Hinterbliebenenrente" & ";" & _
                                         "Wertart Sterbegeld" & ";" & _
                                         "Beteiligungsfaktor" & ";" & _
                                         "Bundesland" & ";" & _
                                         "Rechenzins" & ";" & _
                                         "Sterbegeld Rentner" & ";" & _
                                         "Wertart Sterbegeld Rentner" & ";" & _
                                         "Sterbegeld Invalide" & ";" & _
                                         "Wertart Sterbegeld Invalide" & ";" & _
                                         "Aweichende Sterbegeldzusagen" & ";" & _
                                         "übernommene Vermögenswerte" & ";" & _
                                         "Hinweis"

    ''' <summary>
    ''' The function validates one split input row and returns the strings "True" or "False", not a
    ''' Boolean. zeile is passed through to schreibe_fehler only so the message can name the row.
    ''' varr is ByRef because the array may be enlarged here, and later calls such as getDataDynamik
    ''' rely on that padding.
    ''' </summary>
    Friend Function testGueltigDynamik(ByRef varr() As String, ByVal zeile As Integer) As String
        Dim vorZeichen As Integer
        Dim gebdat As Date
        Dim satz As String
        Dim i As Integer

        ' Input rows with fewer fields than the layout are extended to the full column count, and
        ' the new slots are set to "". Without this, the name lookups below would fail with an
        ' index error, and calling .Trim on a Nothing slot would fail as well. A row that is
        ' longer than the layout is left as it is.
        If varr.Length < BSS.colReihenfolge.Count Then
            ReDim Preserve varr(BSS.colReihenfolge.Count - 1)
            For i = 0 To varr.Length - 1
                If varr(i) Is Nothing Then varr(i) = ""
            Next
        End If


        'Pflichtfelder
        ' Mandantennummer
        If varr(colReihenfolge("mnr")).Trim.Length = 0 Then
            ' A number made only of blanks counts as missing. Each failing check writes exactly
            ' one message and returns at once, so only the first problem in a row is ever
            ' reported.
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            Return "False"
        End If

        ' Personennummer
        If varr(colReihenfolge("persnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Personennummer fehlt")
            Return "False"
        End If

        ' Geburtsdatum
        If Not IsDate(varr(colReihenfolge("gebdat"))) Then
            ' IsDate fails both for an empty field and for text that cannot be read as a date, so
            ' both cases produce the "fehlt" message.
            schreibe_fehler(zeile, "Geburtsdatum fehlt")
            Return "False"
        Else
            gebdat = CDate(varr(colReihenfolge("gebdat")))
            ' The check compares only the year against the current year. A birth year that is 116
            ' or more years back is rejected, while exactly 115 years back is still accepted.
            If gebdat.Year < (Now.Year - 115) Then
                schreibe_fehler(zeile, "Geburtsdatum falsch: " & gebdat)
                Return "False"
            End If

            ' Only the exact values "WA" and "WB" skip the minimum-age check. This comparison does
            ' not upper-case or trim the value, unlike the Select further down. For every other
            ' claim type, a birth year within the last nine years fails: with the current year Y,
            ' year Y-9 is rejected and Y-10 passes.
            If Not varr(colReihenfolge("anspruchsart")) = "WA" And
                    Not varr(colReihenfolge("anspruchsart")) = "WB" Then
                If gebdat.Year > (Now.Year - 10) Then
                    schreibe_fehler(zeile, "Geburtsdatum falsch: " & gebdat)
                    Return "False"
                End If
            End If
        End If

        ' Geschlecht
        satz = varr(colReihenfolge("geschlecht"))
        ' The gender code is compared after upper-casing, so "m", "1" and "Männlich" all pass. An
        ' empty field matches no case and falls into the Case Else below.
        Select Case satz.ToUpper
            Case "M", "1", "MÄNNLICH" ' männlich
                Exit Select
            Case "W", "2", "WEIBLICH", "F" ' weiblich oder fehlend
                Exit Select
            Case Else
                schreibe_fehler(zeile, "ungültiges Geschlechtskennzeichen:" & satz)
                Return "False"
        End Select

        ' Prüfung person
        satz = varr(colReihenfolge("anspruchsart")).ToUpper
        Select Case satz.Trim
            ' For type A, an entry date is required, while the exit date and the commitment date
            ' are optional. Each of these is checked only if it is filled.
            Case "A"
                ' Eintrittsdatum
                If Not IsDate(varr(colReihenfolge("eintrittsdatum"))) Then
                    schreibe_fehler(zeile, "Eintrittsdatum falsch: " & varr(colReihenfolge("eintrittsdatum")))
                    Return "False"
                End If

                ' Austrittsdatum
                If varr(colReihenfolge("austrittsdatum")).Trim <> "" Then
                    If Not IsDate(varr(colReihenfolge("austrittsdatum"))) Then
                        schreibe_fehler(zeile, "Austrittsdatum falsch: " & varr(colReihenfolge("austrittsdatum")))
                        Return "False"
                    End If
                End If

                ' Zusagedatum
                If varr(colReihenfolge("zusagedatum")).Trim <> "" Then
                    If Not IsDate(varr(colReihenfolge("zusagedatum"))) Then
                        schreibe_fehler(zeile, "Zusagedatum falsch: " & varr(colReihenfolge("zusagedatum")))
                        Return "False"
                    End If
                End If
            ' For type R, the arwert amount must be numeric and greater than zero. Both "0" and
            ' "-5" are rejected with the same message.
            Case "R"
                ' Höhe Rentenzusage
                If Not IsNumeric(varr(colReihenfolge("arwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("arwert")))
                    Return "False"
                Else
                    If CDbl(varr(colReihenfolge("arwert"))) <= 0 Then
                        schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("arwert")))
                        Return "False"
                    End If
                End If
            ' Type W is accepted without any amount check.
            Case "W"
            ' nichts machen
            Case "WA"
                ' Höhe Rentenzusage
                If Not IsNumeric(varr(colReihenfolge("hrwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                    Return "False"
                Else
                    If CDbl(varr(colReihenfolge("hrwert"))) <= 0 Then
                        schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                        Return "False"
                    End If
                End If
            Case "I"
                ' Höhe Rentenzusage
                If Not IsNumeric(varr(colReihenfolge("irwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("irwert")))
                    Return "False"
                Else
                    If CDbl(varr(colReihenfolge("irwert"))) <= 0 Then
                        schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("irwert")))
                        Return "False"
                    End If
                End If
            Case "WB"
                ' Höhe Rentenzusage
                If Not IsNumeric(varr(colReihenfolge("hrwert"))) Then
                    schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                    Return "False"
                Else
                    If CDbl(varr(colReihenfolge("hrwert"))) <= 0 Then
                        schreibe_fehler(zeile, "Höhe Rentenzusage falsch: " & varr(colReihenfolge("hrwert")))
                        Return "False"
                    End If
                End If
            ' EHE, ERP and U are accepted without further checks. Any other value, including an
            ' empty one, is rejected in Case Else.
            Case "EHE", "ERP", "U"
                ' unwichtig
            Case Else
                schreibe_fehler(zeile, "Anspruchsart falsch: '" & satz & "'")
                Return "False"
        End Select

        ' Gebdat Partner
        If varr(colReihenfolge("gebdatpartner")).Trim <> "" Then
            ' The partner's birth date uses the same 115-year and 10-year limits as the person's,
            ' but with no exemption for any claim type. A blank field skips the check.
            If Not IsDate(varr(colReihenfolge("gebdatpartner"))) Then
                schreibe_fehler(zeile, "Gebdat. Partner falsch: " & varr(colReihenfolge("gebdatpartner")))
                Return "False"
            Else
                gebdat = CDate(varr(colReihenfolge("gebdatpartner")))
                If gebdat.Year < (Now.Year - 115) Then
                    schreibe_fehler(zeile, "Gebdat. Partner falsch: " & gebdat)
                    Return "False"
                End If

                If gebdat.Year > (Now.Year - 10) Then
                    schreibe_fehler(zeile, "Gebdat. Partner falsch: " & gebdat)
                    Return "False"
                End If
            End If
        End If

        ' rentendynamik
        If varr(colReihenfolge("rentendynamik")).Trim <> "" Then
            ' This and the blocks that follow apply the same rule: a blank field is allowed, and a
            ' filled field must pass IsNumeric. The range of these values is not checked here.
            If Not IsNumeric(varr(colReihenfolge("rentendynamik"))) Then
                schreibe_fehler(zeile, "Rentendynamik falsch: " & varr(colReihenfolge("rentendynamik")))
                Return "False"
            End If
        End If

        ' arwert
        If varr(colReihenfolge("arwert")).Trim <> "" Then
            ' arwert is checked again for every claim type. For type R, the stricter check above
            ' has already required it to be above zero.
            If Not IsNumeric(varr(colReihenfolge("arwert"))) Then
                schreibe_fehler(zeile, "Rentenhöhe muss nummerisch sein: " & varr(colReihenfolge("arwert")))
                Return "False"
            End If
        End If

        ' arhwert
        If varr(colReihenfolge("arhwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("arhwert"))) Then
                schreibe_fehler(zeile, "HBL aus AR muss nummerisch sein: " & varr(colReihenfolge("arhwert")))
                Return "False"
            End If
        End If

        ' irwert
        If varr(colReihenfolge("irwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("irwert"))) Then
                schreibe_fehler(zeile, "Höhe Invalidenrente muss nummerisch sein: " & varr(colReihenfolge("irwert")))
                Return "False"
            End If
        End If

        ' irhwert
        If varr(colReihenfolge("irhwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("irhwert"))) Then
                schreibe_fehler(zeile, " Höhe HBL aus IR muss nummerisch sein: " & varr(colReihenfolge("irhwert")))
                Return "False"
            End If
        End If

        ' hrwert
        If varr(colReihenfolge("hrwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("hrwert"))) Then
                schreibe_fehler(zeile, "Höhe Hinterbliebenenzusage muss nummerisch sein: " & varr(colReihenfolge("hrwert")))
                Return "False"
            End If
        End If

        ' stgwert
        If varr(colReihenfolge("stgwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("stgwert"))) Then
                schreibe_fehler(zeile, "Sterbegeld muss nummerisch sein: " & varr(colReihenfolge("stgwert")))
                Return "False"
            End If
        End If

        ' vwwert
        If varr(colReihenfolge("vwwert")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("vwwert"))) Then
                schreibe_fehler(zeile, "Übernommener Vermögenswert muss nummerisch sein: " & varr(colReihenfolge("vwwert")))
                Return "False"
            End If
        End If


        ' anZZahlungen
        If varr(colReihenfolge("anzzahlungen")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("anzzahlungen"))) Then
                schreibe_fehler(zeile, "Anzahl Zahlungen p.a. muss nummerisch sein: " & varr(colReihenfolge("anzzahlungen")))
                Return "False"
            End If
        End If

        ' Rente Ab alter
        If varr(colReihenfolge("renteAb")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("renteAb"))) Then
                schreibe_fehler(zeile, "Rente ab Alter muss nummerisch sein: " & varr(colReihenfolge("renteAb")))
                Return "False"
            End If
        End If

        ' beteiligungsfaktor
        If varr(colReihenfolge("Beteiligungsfaktor")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("Beteiligungsfaktor"))) Then
                schreibe_fehler(zeile, "Beteiligungsfaktor muss nummerisch sein: " & varr(colReihenfolge("Beteiligungsfaktor")))
                Return "False"
            End If
        End If

        ' rechenzins
        If varr(colReihenfolge("rechenzins")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("rechenzins"))) Then
                schreibe_fehler(zeile, "Rechenzins muss nummerisch sein: " & varr(colReihenfolge("rechenzins")))
                Return "False"
            End If
        End If

        ' IRABGEK entfällt


        ' waisenendalter
        If varr(colReihenfolge("waisenendalter")).Trim <> "" Then
            If Not IsNumeric(varr(colReihenfolge("waisenendalter"))) Then
                schreibe_fehler(zeile, "Waisenendalter muss nummerisch sein: " & varr(colReihenfolge("waisenendalter")))
                Return "False"
            End If
        End If

        ' This point is reached only if every check passed. Checking the string result against
        ' "True" is how the caller tells success from failure.
        Return "True"

    End Function
    ''' <summary>
    ''' The function copies one row that has already been validated into a new bssBestand, held in
    ''' BSS.bssItem. That item is the only input of putDataDynamik, so the two must be called in
    ''' this order for each row. Any exception that is not caught by one of the inner Try blocks is
    ''' reported for the row and makes the function return False.
    ''' </summary>
    Friend Function getDataDynamik(ByVal varr() As String, ByVal zeile As Integer) As Boolean
        Try


            ' The raw array is also kept in the shared bssVarr, next to the item built from it.
            bssVarr = varr
            ' A fresh item is created for every row, so values from an earlier row cannot carry
            ' over into this one.
            BSS.bssItem = New bssBestand
            With BSS.bssItem
                .mnr(varr(colReihenfolge("mnr")), "J")
                .orgEinheit = varr(colReihenfolge("orgeinheit"))
                .name = varr(colReihenfolge("mname"))
                .mstrasse = varr(colReihenfolge("mstrasse"))
                .mplz = varr(colReihenfolge("mplz"))
                .mort = varr(colReihenfolge("mort"))

                .bilanzMonat = varr(colReihenfolge("bilanzmonat"))

                .bundesLandM = varr(colReihenfolge("mbl"))

                .persNr(varr(colReihenfolge("persnr")), "J")
                .gebDat(varr(colReihenfolge("gebdat")), "")
                .geschlecht = varr(colReihenfolge("geschlecht"))
                ' A failed hinweis lookup is ignored, and the item is built without a note.
                Try
                    .hinweis = varr(colReihenfolge("hinweis"))
                Catch ex As Exception
                End Try

                .name = varr(colReihenfolge("pname"))
                .vorname = varr(colReihenfolge("pvorname"))
                .pstrasse = varr(colReihenfolge("pstrasse"))
                .pplz = varr(colReihenfolge("pplz"))
                .port = varr(colReihenfolge("port"))

                .anspruchsArt = varr(colReihenfolge("anspruchsart"))
                .eintrittDat(varr(colReihenfolge("eintrittsdatum")))
                .austrittsDat = varr(colReihenfolge("austrittsdatum"))
                .zusageDat = varr(colReihenfolge("zusagedatum"))

                ' versart is set to the fixed value "Dynamik". putDataDynamik writes it to
                ' Versorgungsart and falls back to the same text only if versart is empty.
                .versart = "Dynamik"

                .finanzierungsBeginn = varr(colReihenfolge("finanzierungsbeginn"))
                .gebDatPartner = varr(colReihenfolge("gebdatpartner"))
                .rentenDynamik = varr(colReihenfolge("rentendynamik"))
                .beteiligungsFaktor = varr(colReihenfolge("beteiligungsfaktor"))
                .anzZahlungen = varr(colReihenfolge("anzzahlungen"))

                .arWert = varr(colReihenfolge("arwert"))
                .arhWert = varr(colReihenfolge("arhwert"))
                .irWert = varr(colReihenfolge("irwert"))
                .irhWert = varr(colReihenfolge("irhwert"))
                .hrWert = varr(colReihenfolge("hrwert"))
                .stgWert = varr(colReihenfolge("stgwert"))
                .ÜbVermWerte = varr(colReihenfolge("vwwert"))

                .arhWertArt = varr(colReihenfolge("arhWertArt"))
                .irWertArt = varr(colReihenfolge("irWertArt"))
                .irhWertArt = varr(colReihenfolge("irhWertArt"))
                .hrWertArt = varr(colReihenfolge("hrWertArt"))
                .stgWertArt = varr(colReihenfolge("stgWertArt"))
                .irAbgek = varr(colReihenfolge("irabgek"))

                ' The J/N flags are taken from the amounts: a flag is True only if the amount is
                ' numeric and above zero. For example, an arWert of "1200" gives arJN True, while
                ' "0" or "" gives False. The cases match descriptive labels that are read back
                ' from .anspruchsArt. If none of them matches, the flags keep whatever value the
                ' new bssBestand starts with.
                Select Case .anspruchsArt
                    Case "Aktive(r)", "Beamte auf Zeit"
                        .arJN = (IsNumeric(.arWert) AndAlso CDbl(.arWert) > 0)
                        .irJN = (IsNumeric(.irWert) AndAlso CDbl(.irWert) > 0)
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = (IsNumeric(.stgWert) AndAlso CDbl(.stgWert) > 0)
                    Case "ehem. Aktive(r)"
                        .arJN = (IsNumeric(.arWert) AndAlso CDbl(.arWert) > 0)
                        .irJN = (IsNumeric(.irWert) AndAlso CDbl(.irWert) > 0)
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = (IsNumeric(.stgWert) AndAlso CDbl(.stgWert) > 0)
                    ' Retirees and pension recipients never get an invalidity flag. Their other
                    ' flags depend on the amounts as usual.
                    Case "Rentner(in)"
                        .arJN = (IsNumeric(.arWert) AndAlso CDbl(.arWert) > 0)
                        .irJN = False
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = (IsNumeric(.stgWert) AndAlso CDbl(.stgWert) > 0)
                    Case "Versorgungsempfänger"
                        .arJN = (IsNumeric(.arWert) AndAlso CDbl(.arWert) > 0)
                        .irJN = False
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = (IsNumeric(.stgWert) AndAlso CDbl(.stgWert) > 0)
                    ' For the three survivor types, only hrJN can be True. hrWertArt is forced to
                    ' "EUR", which also lets putDataDynamik store a vektorHR for these rows.
                    Case "Witwe(r)"
                        .arJN = False
                        .hrWertArt = "EUR"
                        .irJN = False
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = False
                    Case "Waise"
                        .arJN = False
                        .hrWertArt = "EUR"
                        .irJN = False
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = False
                    Case "Waise (lebensl. Zahlung)"
                        .arJN = False
                        .hrWertArt = "EUR"
                        .irJN = False
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = False
                    ' For invalids, irWertArt is forced to "EUR". arJN is not taken from arWert
                    ' but from the irabgek column.
                    Case "Invalide"
                        .irWertArt = "EUR"
                        ' CBool accepts values such as "True", "False" or numbers. If irAbgek
                        ' cannot be converted, the exception goes to the outer Catch and the row
                        ' fails.
                        If CBool(.irAbgek) Then
                            .arJN = True
                        Else
                            .arJN = False
                        End If

                        .irJN = (IsNumeric(.irWert) AndAlso CDbl(.irWert) > 0)
                        .hrJN = (IsNumeric(.hrWert) AndAlso CDbl(.hrWert) > 0)
                        .stgJN = (IsNumeric(.stgWert) AndAlso CDbl(.stgWert) > 0)


                End Select

                .nurAlsAktiver = varr(colReihenfolge("nurAlsAktiver"))
                .vektorAR = varr(colReihenfolge("vektorar"))
                .vektorARh = varr(colReihenfolge("vektorarh"))
                .vektorIR = varr(colReihenfolge("vektorir"))
                .vektorIRh = varr(colReihenfolge("vektorirh"))
                .vektorHR = varr(colReihenfolge("vektorhr"))
                .vektorStg = varr(colReihenfolge("vektorstg"))
                .waisenEndAlter = varr(colReihenfolge("waisenendalter"))
                .zinsVorsorge = varr(colReihenfolge("rechenzins"))
                .beihilfe = varr(colReihenfolge("beihilfeJN"))
                ' The renteAb value is passed with the "J" flag, in the same way as mnr and persNr
                ' above.
                .renteAb(varr(colReihenfolge("renteAb")), "J")

                ' Any failure in this block skips the remaining Sterbegeld assignments without an
                ' error, and the function still returns True.
                Try
                    .ArStgWert = varr(colReihenfolge("ArStg"))
                    .IrStgWert = varr(colReihenfolge("irStg"))
                    .arStgWertArt = varr(colReihenfolge("ArStgWertArt"))
                    .irStgWertArt = varr(colReihenfolge("IrStgWertArt"))
                    .abwSterbegeld = varr(colReihenfolge("abwSterbegeld"))
                Catch ex As Exception
                    ' alte datei
                End Try
            End With

            Return True
        Catch ex As Exception
            ' The exception message is logged against the row number, and False tells the caller
            ' that bssItem was not completely filled.
            schreibe_fehler(zeile, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The function writes the current BSS.bssItem into one Person row and one PersDyn row of mds.
    ''' It returns "N" when a new person was created, "U" when an existing person was updated, and
    ''' "F" when an error was logged. getDataDynamik must have filled bssItem for this row before
    ''' this function is called.
    ''' </summary>
    Friend Function putDataDynamik(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String
        Dim dr As DataRow
        Dim dr2 As DataRow
        ' Person holds the master data, and PersDyn holds the benefit amounts and flags. The two
        ' tables are linked through PersDyn.PersID = Person.id.
        Dim persTable As DataTable = mds.getDataTable("Person")
        Dim persDynTable As DataTable = mds.getDataTable("PersDyn")
        Dim persView As DataView = persTable.DefaultView
        Dim persView2 As DataView = persDynTable.DefaultView
        Dim mandantView As DataView = mds.getDataTable("Mandant").DefaultView

        Dim mid As Long
        Dim persid As Long
        Dim status As String
        Dim dml As String = ""

        Dim persjubTable As DataTable = mds.getDataTable("persjub")


        Try


            ' The Mandant id is found by the Mandant number. It is used both to match an existing
            ' person and to record vectors.
            mid = sucheMandantId(bssItem.mnr)

            ' If the target database is empty, no match is searched for, and every row creates a
            ' new person with the next "Person" sequence number.
            If bssDBisEmpty Then
                ' es wird immer neu eingetragen
                dr = persTable.NewRow
                persTable.Rows.Add(dr)
                persid = mds.GetNextSequence("Person", True)
                dr("id") = persid
                dml = "N"
            Else
                ' neu oder wiederholung vorhandener Satz
                persView.RowFilter = "MID = '" & mid & "' AND PersNr = '" & bssItem.persNr & "'"
                ' A person is identified by the pair of Mandant id and personnel number. If a
                ' match exists, the first matching row is updated in place and its id is reused.
                If persView.Count = 0 Then
                    ' neu
                    dr = persTable.NewRow
                    persTable.Rows.Add(dr)
                    persid = mds.GetNextSequence("Person", True)
                    dr("id") = persid
                    dml = "N"
                Else
                    ' vorhandener Satz
                    dr = persView(0).Row
                    persid = dr("id")
                    dml = "U"
                End If
            End If

            ' The PersDyn row is looked up by the person id, which was either just created or
            ' found. If none exists, a new row is added and linked through persid.
            persView2.RowFilter = "PersID = " & persid
            If persView2.Count = 0 Then
                ' neu
                dr2 = persDynTable.NewRow
                persDynTable.Rows.Add(dr2)
                dr2("persid") = persid
            Else
                ' vorhandener Satz
                dr2 = persView2(0).Row
            End If


            ' From here on, the same values are written whether the row is new or updated, so an
            ' update overwrites these columns with the import values.
            dr("PersNr") = bssItem.persNr
            dr("MID") = mid
            ' An empty versart falls back to "Dynamik", which is the same value getDataDynamik
            ' sets.
            If bssItem.versart = "" Then
                dr("Versorgungsart") = "Dynamik"
            Else
                dr("Versorgungsart") = bssItem.versart
            End If

            dr("Personengruppe") = bssItem.anspruchsArt
            dr("Name") = screenToDb(bssItem.nameFormatted)
            ' ZusatzInfo1 combines postcode and town with a space. For example, "12345" and
            ' "Musterstadt" become "12345 Musterstadt".
            dr("ZusatzInfo1") = screenToDb(bssItem.pplz + " " + bssItem.port)
            dr("ZusatzInfo2") = screenToDb(bssItem.pstrasse)
            dr("DatumErstZugang") = screenToDb(bssItem.eintrittDat)
            dr("DatumAbgang") = screenToDb(bssItem.austrittsDat)
            dr("DatumZusage") = screenToDb(bssItem.zusageDat)
            dr("Bemerkungen") = screenToDb(bssItem.hinweis)
            dr("FinBeg") = screenToDb(bssItem.finanzierungsBeginn)

            dr("GebDatPartner") = screenToDb(bssItem.gebDatPartner)
            dr("RenteAb") = screenToDb(bssItem.renteAb)

            ' A single rentendynamik percentage is copied to the dynamics columns of all six
            ' benefit types.
            dr2("ArRenDynProz") = screenToDb(bssItem.rentenDynamik)
            dr2("ArRenDynProz") = screenToDb(bssItem.rentenDynamik)
            dr2("ArhRenDynProz") = screenToDb(bssItem.rentenDynamik)
            dr2("IrRenDynProz") = screenToDb(bssItem.rentenDynamik)
            dr2("IrhRenDynProz") = screenToDb(bssItem.rentenDynamik)
            dr2("HrRenDynProz") = screenToDb(bssItem.rentenDynamik)
            dr2("StgRenDynProz") = screenToDb(bssItem.rentenDynamik)

            dr("Beteiligung") = screenToDb(bssItem.beteiligungsFaktor)

            ' Mode "V" leaves AnzZahlungen unchanged, so an existing person keeps its value. Mode
            ' "G" stores DBNull when the import has no number. Any other mode stores the imported
            ' value through screenToDb.
            If cmbBSSAnzZahlungenPA.Text.ToUpper = "V" Then
            ElseIf cmbBSSAnzZahlungenPA.Text.ToUpper = "G" And Not IsNumeric(bssItem.anzZahlungen) Then ' keine Zahlung vorhanden
                dr("AnzZahlungen") = DBNull.Value

            Else
                dr("AnzZahlungen") = screenToDb(bssItem.anzZahlungen)
            End If

            ' The combo box decides RenteAb in three ways. "V" always clears it. "G" clears it
            ' when the import has no numeric age, for example an empty field. Any other mode
            ' stores the imported age.
            If cmbSonst_arab.Text.ToUpper = "V" Then
                dr("RenteAb") = DBNull.Value
            ElseIf cmbSonst_arab.Text.ToUpper = "G" And Not IsNumeric(bssItem.renteAb) Then ' kein renteAb  in der BSS - DB vorhanden
                dr("RenteAb") = DBNull.Value
            Else
                dr("RenteAb") = screenToDb(bssItem.renteAb)
            End If

            ' The amounts and their Wertart values are stored as imported. The flags below decide
            ' which benefits count as present.
            dr2("ArWert") = screenToDb(bssItem.arWert)
            dr2("arhwertart") = screenToDb(bssItem.arhWertArt)
            dr2("irwertart") = screenToDb(bssItem.irWertArt)
            dr2("irhwertart") = screenToDb(bssItem.irhWertArt)
            dr2("hrwertart") = screenToDb(bssItem.hrWertArt)
            dr2("stgwertart") = screenToDb(bssItem.stgWertArt)

            dr2("arhwert") = screenToDb(bssItem.arhWert)
            dr2("irwert") = screenToDb(bssItem.irWert)
            dr2("irhwert") = screenToDb(bssItem.irhWert)
            dr2("hrwert") = screenToDb(bssItem.hrWert)
            dr2("stgwert") = screenToDb(bssItem.stgWert)
            dr2("vwWert") = screenToDb(bssItem.ÜbVermWerte)

            ' arjn, irjn, hrjn and stgjn take the flags worked out in getDataDynamik.
            dr2("arjn") = bssItem.arJN

            ' For example, an arhWert of "250" gives arhjn True, and "0" gives False.
            dr2("arhjn") = (CDbl(bssItem.arhWert) > 0)
            dr2("irjn") = bssItem.irJN


            dr2("irhjn") = (CDbl(bssItem.irhWert) > 0)
            dr2("hrjn") = bssItem.hrJN
            dr2("stgjn") = bssItem.stgJN
            ' A blank transferred asset value gives False without calling CDbl, because AndAlso
            ' skips the conversion.
            dr2("vwjn") = ((bssItem.ÜbVermWerte <> "") AndAlso CDbl(bssItem.ÜbVermWerte) > 0)

            ' If exactly one of the two survivor benefits (from retirement or from invalidity) is
            ' present, the missing one is filled from the general survivor benefit. For example,
            ' with irhjn True, arhjn False and hrwert 500, arhjn becomes hrjn and arhwert becomes
            ' 500 with hrwertart. The first block can make arhjn True, but the second then sees
            ' irhjn True and does nothing.
            If dr2("irhjn") And Not dr2("arhjn") Then
                dr2("arhjn") = dr2("hrjn")
                dr2("arhwert") = dr2("hrwert")
                dr2("arhwertart") = dr2("hrwertart")
            End If
            If Not dr2("irhjn") And dr2("arhjn") Then
                dr2("irhjn") = dr2("hrjn")
                dr2("irhwert") = dr2("hrwert")
                dr2("irhwertart") = dr2("hrwertart")
            End If

            ' A failure here leaves the remaining Sterbegeld columns unset, and the import of the
            ' row continues without an error.
            Try
                dr2("ArStg") = bssItem.ArStgWert
                dr2("IrStg") = bssItem.IrStgWert
                dr2("ArStgJN") = CBool(bssItem.abwSterbegeld)
                dr2("IrStgJN") = CBool(bssItem.abwSterbegeld)
                dr2("ArStgWertArt") = bssItem.arStgWertArt
                dr2("IrStgWertArt") = bssItem.irStgWertArt
            Catch ex As Exception
            End Try

            ' An empty field is stored as False. Any other value is assigned to the column as it
            ' is.
            If bssItem.nurAlsAktiver <> "" Then dr2("ArNurAktiver") = bssItem.nurAlsAktiver Else dr2("ArNurAktiver") = False

            If bssItem.irAbgek <> "" Then dr2("IrAbgekuerzt") = bssItem.irAbgek Else dr2("IrAbgekuerzt") = False

            ' RenteBis takes the orphan end age from the input.
            dr("RenteBis") = screenToDb(bssItem.waisenEndAlter)
            dr("ZinsVorsorge") = screenToDb(bssItem.zinsVorsorge)

            dr("RenteAb") = screenToDb(bssItem.renteAb)


            dr("gebdat") = bssItem.gebDat
            dr("Geschlecht") = bssItem.geschlecht

            dr("DatumAbgang") = screenToDb(bssItem.austrittsDat)


            ' Fehlertext is cleared so that an older error on an updated person does not remain.
            dr("Fehlertext") = DBNull.Value

            ' The Beihilfe columns are filled from the input only if glob_beih is set. In that
            ' case, "0" gives neither flag, "1" gives only the V flag and "2" gives both. Any
            ' other value leaves both columns unchanged.
            If glob_beih Then
                Select Case bssItem.beihilfe
                    Case "0"
                        dr("BeihilfeVJN") = False
                        dr("BeihilfePJN") = False
                    Case "1"
                        dr("BeihilfeVJN") = True
                        dr("BeihilfePJN") = False
                    Case "2"
                        dr("BeihilfeVJN") = True
                        dr("BeihilfePJN") = True
                End Select
            Else
                dr("BeihilfeVJN") = False
                dr("BeihilfePJN") = False

            End If


            ' Every imported person gets the current time and the status "Import", whether it is
            ' new or updated.
            dr("AendDatum") = Now
            dr("Status") = "Import"
            dr("Datum") = Now

            ' A vector code is stored and the person is queued for vector computation whenever
            ' vektorAR is filled. For the other five types, this happens only when their Wertart
            ' is exactly "EUR". Several vectors for the same person register that person only
            ' once.
            If bssItem.vektorAR <> "" Then
                VektorMerker(mid, persid)
                dr2("ArAnwDynArt") = bssItem.vektorAR
            End If
            If bssItem.vektorARh <> "" And bssItem.arhWertArt = "EUR" Then
                VektorMerker(mid, persid)
                dr2("ArhAnwDynArt") = bssItem.vektorARh
            End If
            If bssItem.vektorIR <> "" And bssItem.irWertArt = "EUR" Then
                VektorMerker(mid, persid)
                dr2("irAnwDynArt") = bssItem.vektorIR
            End If
            If bssItem.vektorIRh <> "" And bssItem.irhWertArt = "EUR" Then
                VektorMerker(mid, persid)
                dr2("irhAnwDynArt") = bssItem.vektorIRh
            End If
            If bssItem.vektorHR <> "" And bssItem.hrWertArt = "EUR" Then
                VektorMerker(mid, persid)
                dr2("hrAnwDynArt") = bssItem.vektorHR
            End If
            If bssItem.vektorStg <> "" And bssItem.stgWertArt = "EUR" Then
                VektorMerker(mid, persid)
                dr2("stgAnwDynArt") = bssItem.vektorStg
            End If

            ' Errors that bssItem collected itself also make the row fail. The Person and PersDyn
            ' values set above stay in the tables.
            If bssItem.fehlertext <> "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                Return "F"
            Else
                Return dml
            End If


        Catch ex As Exception
            ' Any other failure is logged with its message, and the row is reported as "F".
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try
    End Function
    ''' <summary>
    ''' sammelt die Mid und Persid, um am Ende die Vektoren zu berechnen
    ''' </summary>
    ''' <param name="mid"></param>
    ''' <param name="persid"></param>
    ''' <remarks></remarks>
    Private Sub VektorMerker(ByVal mid As Long, ByVal persid As Long)
        ' The collection keys are the ids with a prefix, for example "i7" for Mandant 7 and
        ' "i7x42" for person 42 of that Mandant. Contains on the key keeps both collections free
        ' of duplicates. colPers stores the Mandant id as its item, and the person id is only part
        ' of the key.
        If Not colMid.Contains("i" & mid) Then
            colMid.Add(mid, "i" & mid)
        End If
        ' colMid and colPers must have been created by initDyn before this is called.
        If Not colPers.Contains("i" & mid & "x" & persid) Then
            colPers.Add(mid, "i" & mid & "x" & persid)
        End If
    End Sub
    ''' <summary>
    ''' This must run before each import: it empties the vector collections and makes the Dynamik
    ''' layout and captions the active ones for the shared BSS code.
    ''' </summary>
    Friend Sub initDyn()
        ' Init Dynamik
        colMid = New Collection
        ' New collections drop the vector entries of any earlier import run.
        colPers = New Collection

        ' colReihenfolge is built from reihenfolgeLang, and all later name lookups in this module
        ' resolve their column index through it.
        BSS.colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge
        ' The captions are swapped together with the layout so that headers and columns stay in
        ' step.
        captions = captionsDYN
        ' The "RenteAb" setting of the calculation basis is loaded into vmb.rgRenteAb, with 65
        ' passed to getDrRGa.
        vmb.rgRenteAb = rechengrundlagen.getDrRGa("RenteAb", 65)
    End Sub
    ''' <summary>
    ''' This must be called once after all rows have gone through putDataDynamik, because only then
    ''' does colMid list every Mandant that has vectors.
    ''' </summary>
    Friend Sub berVektorenDyn()
        ' Vektoren berechnen muss extra laufen, da vorher nicht alle Mandanten den Detailds grdet sind und
        ' dadurch beim Berechnen die Rentenanpassung nicht gelesen wird.
        Dim i As Integer
        Dim mid As Long

        ' Collection indexes start at 1. berechneVektoren runs once for each distinct Mandant and
        ' receives the whole colPers every time.
        For i = 1 To colMid.Count
            mid = colMid(i)
            frmVektor.berechneVektoren(Nothing, mid, colPers)
        Next
    End Sub
    ''' <summary>
    ''' The returned text explains the current RenteAb mode of cmbSonst_arab. "V" and "G" are fixed
    ''' modes, and any other text is shown as the age that applies.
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
    ''' <summary>
    ''' This describes the AnzZahlungen modes that putDataDynamik applies. As with RenteAb, any text
    ''' other than "V" or "G" is shown as the number of payments.
    ''' </summary>
    Friend Function getINFOanzZahlungen() As String
        Select Case cmbBSSAnzZahlungenPA.Text.ToUpper
            Case "V"
                Return "Das Feld Anzahl Zahlungen p. a. wird ignoriert. Vorhandene Angaben bei der Person bleiben unverändert"
            Case "G"
                Return "Für die Anzahl Zahlungen p. a. gilt die Angabe in der Rechengrundlage, wenn bei der Person nichts angegeben wurde"
            Case Else
                Return "Es werden " & cmbBSSAnzZahlungenPA.Text & " Zahlungen p. a. eingetragen, wenn bei der Person nichts angegeben wurde"
        End Select
    End Function

    ''' <summary>
    ''' The function fills a Mandant DataRow from the Mandant columns of an input row. Appending ""
    ''' turns a Nothing field into an empty string before Trim, so a short row does not fail on
    ''' these fields.
    ''' </summary>
    Friend Function noMandantDYN(ByVal dr As DataRow, ByVal varr() As String) As Boolean
        With dr
            ' A Mandant without a name is stored as "UNBEKANNT", so the name column is never left
            ' empty.
            If (varr(colReihenfolge("mname")) & "").Trim = "" Then
                .Item("MandantName") = "UNBEKANNT"
            Else
                .Item("MandantName") = (varr(colReihenfolge("mname")) & "").Trim
            End If
            .Item("Mitglied") = (varr(colReihenfolge("mnr")) & "").Trim
            ' Address, billing month and unit go through screenToDb after trimming. The number is
            ' stored as plain trimmed text.
            .Item("MandantPLZ") = screenToDb((varr(colReihenfolge("mplz")) & "").Trim)
            .Item("MandantStrasse") = screenToDb((varr(colReihenfolge("mstrasse")) & "").Trim)
            .Item("MandantOrt") = screenToDb((varr(colReihenfolge("mOrt")) & "").Trim)
            .Item("BilMon") = screenToDb((varr(colReihenfolge("bilanzmonat")) & "").Trim)
            .Item("Orgeinheit") = screenToDb((varr(colReihenfolge("orgeinheit")) & "").Trim)

            ' The state is matched only when the input has something in mbl. The input is
            ' lower-cased and passed through korrigiereSachsen first, and the stored value is the
            ' spelling from PrConst.bundesLand.
            Dim datEingabe As String = varr(colReihenfolge("mbl")).Trim.ToLower
            If datEingabe.Length > 0 Then
                Dim i As Integer
                ' The comparison ignores case. Without a match, Bundesland stays unset.
                datEingabe = korrigiereSachsen(datEingabe)
                ' Indexes 0 to 17 of PrConst.bundesLand are compared, and the first match wins.
                For i = 0 To 17
                    If PrConst.bundesLand(i).ToLower = datEingabe Then
                        .Item("Bundesland") = PrConst.bundesLand(i)
                        Exit For
                    End If
                Next
            End If
        End With
        ' The result is always False.
        Return False
    End Function
    ''' <summary>
    ''' The Mandant number is returned exactly as it stands in the row, without trimming.
    ''' </summary>
    Friend Function getMnrDYN(ByVal varr() As String, ByVal zeile As Integer) As String
        Return varr(BSS.colReihenfolge("mnr"))
    End Function
End Module
