' Handles the ATZ import format: it defines the field order and captions, validates rows, reads a
' row into module-level ATZ values and a bssBestand item, and writes the result into the Person
' table of a clsMultiDS. initATZ must run first, because every other routine looks up columns
' through the shared colReihenfolge collection. For each row, getDataATZ fills bssItem and,
' through get_atzdaten, the atz_ variables. putDataATZi then copies both into a new or existing
' person row and reports N, U or F. Mandant rows are filled separately by noMandantATZ.
Option Strict Off
Option Explicit On

Imports HPR6
Imports HPR6.PrAllg
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports HPR6.BSS
Imports System.Data

Module bssATZ
    ''' <summary>
    ''' Internal field names in column order; entry j pairs with entry j of captionsATZ, so both
    ''' lists must keep the same length and order.
    ''' </summary>
    Private Const reihenfolgeLang As String = "mnr;orgeinheit;mname;mstrasse;mplz;mOrt;bilanzmonat;persnr;gebdat;geschlecht;pname;pvorname;pstrasse;pplz;port;anspruchsart;eintrittsdatum;austrittsdatum;zusagedatum;laufbahn;bsg;fam;zulage;rgf;anrJahreGRV;anrfaktorGRV;anrBeginn;teilzeitdaten;kz;anzZahlungen;arwert;renteAb;beihilfe;hblFaktor;vertragsdatum;arbeitsphase;freiphase;bruttoATZ;svATZ;aufstGehalt;aufstGRV;einmalaufwand;ATZvariante;zinsATZ;renteneintrittsdatum;atzanzZahlungen;hinweis"
    ''' <summary>
    ''' Captions matched against the import header; empty entries have no caption and are skipped by
    ''' readReihenfolge, so those fields never match a column. Example: entry 7, Personennummer,
    ''' pairs with persnr.
    ''' </summary>
    Friend Const captionsATZ As String = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;PLZ Mandant;Ort Mandant;;Personennummer;Geburtsdatum;Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;Zusatzinfo 2a;Zusatzinfo 2b;;;;;;;;;;;;;;;;;Rente ab;;;Vertragsdatum;Beginn Arbeitsphase;Beginn Freistellungsphase;Brutto Teilzeitgehalt;SV Beiträge;Aufstockung Gehalt;Aufstockung GRV;Einmalaufwand;Berechnungsvariante;Rechenzins;Renteneintrittsdatum;Anzahl Zahlungen ATZ;Hinweis"

    ''' <summary>
    ''' Checks the required fields in order and stops at the first failure, which is logged through
    ''' schreibe_fehler and returned as the string "False"; a passing row returns "True". Dates go
    ''' through dataufbe before IsDate.
    ''' </summary>
    Friend Function testGueltigATZ(ByRef varr() As String, ByVal zeile As Integer) As String

        If varr(colReihenfolge("mnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Mandantennummer fehlt")
            Return "False"
        End If

        If varr(colReihenfolge("persnr")).Trim.Length = 0 Then
            schreibe_fehler(zeile, "Personennummer fehlt")
            Return "False"
        End If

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

        'anzZahlungen weglassen für ATZ
        If IsNumeric(varr(colReihenfolge("atzanzZahlungen"))) Then
            ' A numeric payment count above 365 rejects the row without any error message; a
            ' missing or non-numeric count passes.
            Dim anzZ As Double = CDbl(varr(colReihenfolge("atzanzZahlungen")))
            If anzZ > 365 Then
                Return "False"
            End If
        End If

        Return "True"

    End Function


    'Reihenfolge und captions initialisieren
    Friend Sub initATZ()

        ' Sets the shared column map and caption text that every other routine in this module
        ' reads, so this must run before any row is tested or read.
        colReihenfolge = loadReihenfolge(Nothing, reihenfolgeLang)
        reihenfolge = reihenfolgeLang
        colReihenfolge = colReihenfolge
        captions = captionsATZ

    End Sub

    ''' <summary>
    ''' Resets the module-level ATZ values to defaults (12 payments, zero amounts, no variant) and
    ''' then fills them from the row. It returns False on every path and getDataATZ ignores the
    ''' result, so callers see only the variables it sets and the amount entries it rewrites in
    ''' varr.
    ''' </summary>
    Private Function get_atzdaten(ByVal zeile As Integer, ByVal varr() As String) As Boolean

        Dim index As Integer = 0

        Dim gefunden As Boolean = False

        berechnungsVariante = ""

        atz_atzvdatum = ""
        atz_atzadatum = Nothing
        atz_atzfdatum = Nothing
        atz_atzgehalt = 0
        atzAnzZahlungen = 12
        atz_atzsv = 0
        atz_atzaufstockung = 0
        atz_atzgrvzusatzbeitrag = "0"
        atz_atzeinmal = 0

        atzJn = False
        atzVorhanden = False

        '06.03.2013
        On Error Resume Next
        ' Amounts with a decimal separator are scaled by 100 in place, because the reads below
        ' divide by 100. Example: "1250" is read as 12.5, while "12,50" becomes 1250 and then
        ' 12.5, provided the text converts under the current culture. Errors in this block are
        ' skipped under Resume Next, and the entry keeps its text.
        index = colReihenfolge("bruttoATZ")
        Dim eintrag As String = varr(index) & ""
        If eintrag.IndexOf(".") > -1 OrElse eintrag.IndexOf(",") > -1 Then
            ' Because varr is an array, this rewrite also changes the caller's row and bssVarr,
            ' which getDataATZ set to the same array.
            varr(index) = ("0" & varr(index)) * 100
        End If
        index = colReihenfolge("svATZ")
        eintrag = varr(index) & ""
        If eintrag.IndexOf(".") > -1 OrElse eintrag.IndexOf(",") > -1 Then
            varr(index) = ("0" & varr(index)) * 100
        End If
        index = colReihenfolge("aufstGehalt")
        eintrag = varr(index) & ""
        If eintrag.IndexOf(".") > -1 OrElse eintrag.IndexOf(",") > -1 Then
            varr(index) = ("0" & varr(index)) * 100
        End If
        index = colReihenfolge("aufstGRV")
        eintrag = varr(index) & ""
        If eintrag.IndexOf(".") > -1 OrElse eintrag.IndexOf(",") > -1 Then
            varr(index) = ("0" & varr(index)) * 100
        End If
        index = colReihenfolge("einmalaufwand")
        eintrag = varr(index) & ""
        If eintrag.IndexOf(".") > -1 OrElse eintrag.IndexOf(",") > -1 Then
            varr(index) = ("0" & varr(index)) * 100
        End If

        ' From here any error jumps to L0 and leaves the values set so far in place.
        On Error GoTo L0

        ' Without a valid start of the working phase, the defaults stay and no variant is chosen.
        If Not IsDate(dataufbe("" & varr(colReihenfolge("arbeitsphase")))) Then
            Return False
        Else
            atz_atzvdatum = dataufbe(varr(colReihenfolge("vertragsdatum")))
            atz_atzadatum = dataufbe(varr(colReihenfolge("arbeitsphase")))
            atz_atzfdatum = dataufbe(varr(colReihenfolge("freiphase")))
            ' The "0" prefix makes an empty entry read as 0 instead of failing the division.
            atz_atzgehalt = ("0" & varr(colReihenfolge("bruttoATZ"))) / 100
            '06.03.2013 Ist jetzt Zahlungen ATZ
            If IsNumeric(varr(colReihenfolge("atzAnzZahlungen"))) Then atzAnzZahlungen = varr(colReihenfolge("atzAnzZahlungen"))

            If Not IsNumeric(atzAnzZahlungen) Then
                atzAnzZahlungen = 12
            End If

            atz_atzsv = ("0" & varr(colReihenfolge("svATZ"))) / 100
            atz_atzaufstockung = ("0" & varr(colReihenfolge("aufstGehalt"))) / 100
            atz_atzgrvzusatzbeitrag = ("0" & varr(colReihenfolge("aufstGRV"))) / 100
            atz_atzeinmal = ("0" & varr(colReihenfolge("einmalaufwand"))) / 100
            index = colReihenfolge("ATZvariante")
            ' An empty or Nothing entry defaults to RG; an entry of only spaces does not, and
            ' falls to Case Else after trimming.
            If varr(index) = vbNullString Then
                varr(index) = "RG"
            End If

            ' Codes are compared as trimmed lower-case text, so case does not matter; the short
            ' forms i and ia map to IAbf and ie maps to IEntl. Any other code clears the variant
            ' and sets atzJn and atzVorhanden to False.
            Select Case Trim(varr(index).ToLower)
                Case "P".ToLower
                    berechnungsVariante = "P"
                    atzJn = True
                    atzVorhanden = True
                Case "V".ToLower
                    berechnungsVariante = "V"
                    atzJn = True
                    atzVorhanden = True
                Case "IEntl".ToLower
                    berechnungsVariante = "IEntl"
                    atzJn = True
                    atzVorhanden = True
                Case "IAbf".ToLower
                    berechnungsVariante = "IAbf"
                    atzJn = True
                    atzVorhanden = True
                Case "DRP".ToLower
                    berechnungsVariante = "DRP"
                    atzJn = True
                    atzVorhanden = True
                Case "RG".ToLower
                    berechnungsVariante = "RG"
                    atzJn = True
                    atzVorhanden = True
                Case "i", "ia"
                    berechnungsVariante = "IAbf"
                    atzJn = True
                    atzVorhanden = True
                Case "ie"
                    berechnungsVariante = "IEntl"
                    atzJn = True
                    atzVorhanden = True
                Case Else
                    berechnungsVariante = ""
                    atzJn = False
                    atzVorhanden = False
            End Select

            Return False
        End If
L0:
        Return False

    End Function


    'Alle Daten holen, das Bestandsobjekt befüllen, do some tests
    Friend Function getDataATZ(ByVal varr() As String, ByVal zeile As Integer) As Boolean

        ' Reads one row into the shared bssItem and, through get_atzdaten, into the atz_
        ' variables. putDataATZi relies on both, so it must follow this call for the same row. Any
        ' exception is logged for the row and returns False.
        Try
            'Parameter für bestand setzen
            bssVarr = varr
            get_atzdaten(zeile, varr)

            bssItem = New bssBestand
            bssItem.persNr(varr(colReihenfolge("persnr")), "J")
            bssItem.mnr(varr(colReihenfolge("mnr")), "J")
            bssItem.gebDat(varr(colReihenfolge("gebdat")), "")
            bssItem.geschlecht = varr(colReihenfolge("geschlecht"))
            ' A failure while reading hinweis is swallowed, so the row still loads without a
            ' remark.
            Try
                bssItem.hinweis = varr(colReihenfolge("hinweis"))
            Catch ex As Exception

            End Try
            bssItem.name = varr(colReihenfolge("pname"))
            bssItem.vorname = varr(colReihenfolge("pvorname"))
            bssItem.pstrasse = varr(colReihenfolge("pstrasse"))
            bssItem.pplz = varr(colReihenfolge("pplz"))
            bssItem.port = varr(colReihenfolge("port"))

            bssItem.renteAb(varr(colReihenfolge("renteAb")), "J")
            bssItem.rentenEintrittATZ(feld(colReihenfolge("renteneintrittsdatum")), "")
            bssItem.zinsATZ = feld(colReihenfolge("zinsATZ"))

            getDataATZ = True

        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            getDataATZ = False
        End Try

    End Function


    'Daten in die Datenbank bringen bzw. auf dem Bildschirm anzeigen
    Friend Function putDataATZi(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String

        ' Writes bssItem and the atz_ values into the Person table. A new row with the next Person
        ' sequence id is created when no row matches both mandant id and person number; otherwise
        ' the first match is updated. Returns N for new, U for updated and F when bssItem carries
        ' an error text or an exception occurs, and both F cases log the error for the row.
        Dim dt, dtb As DataTable
        Dim view, viewPersDyn As DataView
        Dim dr As DataRow
        Dim mId As Long
        Dim persId As Long
        Dim status As String = ""

        dt = mds.DataTable("Person")
        dtb = mds.DataTable("PersDyn")
        view = dt.DefaultView
        viewPersDyn = dtb.DefaultView
        Dim dvMand As DataView = mds.DataTable("Mandant").DefaultView

        Try
            '- MandantID ermitteln
            mId = sucheMandantId(bssItem.mnr)

            '- Person suchen ------------------------------------------------------
            view.RowFilter = "MID = '" & mId & "' AND PersNr = '" & bssItem.persNr & "'"
            If view.Count = 0 Then
                dr = dt.NewRow
                dt.Rows.Add(dr)
                persId = mds.GetNextSequence("Person", True)
                dr("id") = persId
                status = "N"
            Else
                dr = view(0).Row
                persId = dr("id")
                status = "U"
            End If

            '---- Person auf Bild anzeigen -------------------------------------
            'Allgemeine Daten
            dr("PersNr") = bssItem.persNr
            dr("MID") = mId
            ' Versorgungsart is defaulted only when empty, so an existing value survives a
            ' re-import, while Personengruppe, DatumAbgang and Fehlertext are overwritten every
            ' time.
            If dr("Versorgungsart") & "" = "" Then dr("Versorgungsart") = "Dynamik"
            dr("Personengruppe") = "Aktive(r)"
            dr("Name") = screenToDb(bssItem.nameFormatted)
            dr("ZusatzInfo1") = screenToDb(bssItem.pplz & " " & bssItem.port)
            dr("ZusatzInfo2") = screenToDb(bssItem.pstrasse)
            dr("Bemerkungen") = screenToDb(bssItem.hinweis)
            If bssItem.gebDat() <> "" Then
                dr("gebdat") = bssItem.gebDat()
            End If
            If bssItem.geschlecht <> "" Then
                dr("Geschlecht") = bssItem.geschlecht
            End If
            dr("DatumAbgang") = DBNull.Value
            dr("Fehlertext") = DBNull.Value

            ' RenteAb follows the combo box: V always clears it, G clears it only when the
            ' person's value is not numeric, and any other setting stores the person's value.
            ' getINFOarab describes the same choices.
            If cmbSonst_arab.Text.ToUpper = "V" Then
                dr("RenteAb") = DBNull.Value
            ElseIf cmbSonst_arab.Text.ToUpper = "G" And Not IsNumeric(bssItem.renteAb) Then
                dr("RenteAb") = DBNull.Value
            Else
                dr("RenteAb") = screenToDb(bssItem.renteAb)
            End If

            dr("ATZBerArt") = berechnungsVariante
            ' A contract date that does not parse is stored as null instead of raising an error.
            If IsDate(atz_atzvdatum) Then
                dr("VertragsDatum") = screenToDb(atz_atzvdatum)
            Else
                dr("VertragsDatum") = DBNull.Value
            End If

            dr("BeginnArbeitsphase") = screenToDb(atz_atzadatum)
            dr("BeginnFreistellungsPhase") = screenToDb(atz_atzfdatum)
            dr("BruttoTeilzeitGehalt") = atz_atzgehalt
            dr("atzAnzZahlungen") = atzAnzZahlungen
            dr("SVBeitraege") = atz_atzsv
            dr("AufstockungsBetrag") = atz_atzaufstockung
            dr("ZusatzbeitragGRV") = atz_atzgrvzusatzbeitrag
            dr("EinmalAufwand") = atz_atzeinmal
            dr("ATZJN") = atzJn
            dr("ATZRentenEintritt") = screenToDb(bssItem.rentenEintrittATZ)
            dr("ZinsATZ") = screenToDb(bssItem.zinsATZ)

            dr("AendDatum") = Now
            dr("Status") = "Import"
            dr("Datum") = Now

            ' An error text collected on bssItem while reading turns the result into F, even
            ' though the row has already been filled.
            If bssItem.fehlertext <> "" Then
                schreibe_fehler(zeile, bssItem.fehlertext)
                putDataATZi = "F"
            Else
                putDataATZi = status
            End If

        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            putDataATZi = "F"
        End Try

    End Function

    Friend Function getINFOarab() As String

        ' Returns the explanatory text for the current cmbSonst_arab selection, compared
        ' case-insensitively as in putDataATZi.
        Select Case cmbSonst_arab.Text.ToUpper
            Case "V"
                Return "Das Feld Altersrente wird geleert. Es gelten immer die Angaben der Rechengrundlage"
            Case "G"
                Return "Beim Renteneintrittsalter gilt die Angabe in der Rechengrundlage, wenn bei der Person nichts angegeben wurde"
            Case Else
                Return "Das Renteneintrittsalter wird mit " & cmbSonst_arab.Text & " belegt, wenn bei der Person nichts angegeben wurde"
        End Select

    End Function

    Friend Function getMnrATZ(ByVal varr() As String, ByVal zeile As Integer) As String

        ' Returns the mandant number exactly as read, without trimming.
        Return varr(colReihenfolge("mnr"))

    End Function


    ''' <summary>
    ''' Fills a mandant row from the mandant fields of the import row; a blank name becomes
    ''' UNBEKANNT, and the trimmed mandant number goes into Mitglied. Returns False in every case.
    ''' </summary>
    Friend Function noMandantATZ(ByVal dr As DataRow, ByVal varr() As String) As Boolean

        With dr
            If (varr(colReihenfolge("mname")) & "").Trim = "" Then
                .Item("MandantName") = "UNBEKANNT"
            Else
                .Item("MandantName") = (varr(colReihenfolge("mname")) & "").Trim
            End If
            '--- Mitglied ist die Mandantennummer
            .Item("Mitglied") = (varr(colReihenfolge("mnr")) & "").Trim
            .Item("MandantPLZ") = screenToDb((varr(colReihenfolge("mplz")) & "").Trim)
            .Item("MandantStrasse") = screenToDb((varr(colReihenfolge("mstrasse")) & "").Trim)
            .Item("MandantOrt") = screenToDb((varr(colReihenfolge("mOrt")) & "").Trim)
            .Item("Orgeinheit") = screenToDb((varr(colReihenfolge("orgeinheit")) & "").Trim)

        End With

        Return False

    End Function

End Module
