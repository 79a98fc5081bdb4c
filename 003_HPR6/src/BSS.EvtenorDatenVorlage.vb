' Imports data for the BSS import and supports its settings screen. It carries preserved fields
' and part-time rows from the hpr5 database over to newly imported persons. It derives the
' retirement age, jubilee amounts and optional interest rates from the current import row in varr
' and module fields such as arab. It shows info text for each option, and it writes CSV header
' templates. evtenorSichereDaten must run before evtenorDatenschreiben, because it fills the
' mdsEvtenor snapshot that evtenorDatenschreiben filters. writeINFO runs again each time one of
' the option combo boxes changes text.
Imports System.IO
Imports HprCommon
Imports HprCommon.EnumGlobal
Imports System.Reflection

Partial Module BSS

#Region "Trierversiche"
    ''' <summary>
    ''' Loads a snapshot of Person, with only the listed columns, and all of PersTz over hpr5Conn
    ''' into mdsEvtenor. evtenorDatenschreiben later looks up every imported person in these two
    ''' tables.
    ''' </summary>
    Private Sub evtenorSichereDaten()
        Dim colIDzulesen As New Collection
        Dim drTemp As DataRow
        'Bestand
        mdsEvtenor = New clsMultiDS("Select PersNr,mid, ID,Name,GebDat,DatumAnrBeg,Familienzuschlag,Zulage,AnrSVJahre," &
                                  "KuerzErrechnen,Kuerzfaktor,Bemerkungen from Person", "Person",
                                  hpr5Conn, False, Nothing, True)
        mdsEvtenor.Add("Select * from PersTz", "PersTz", False, Nothing, False)
        'alle IDs aufzeichnen
        PrAllg.NativeMethods.Sleep(1000)
        For Each drTemp In mdsEvtenor.DataTable("person").Rows
            colIDzulesen.Add(drTemp("id"))
        Next
        colIDzulesen = New Collection
        For Each drTemp In mdsEvtenor.DataTable("PersTz").Rows
            colIDzulesen.Add(drTemp("id"))
        Next
    End Sub

    ''' <summary>
    ''' Übernehme die wichtigen Daten aus dem Dataset des Original-Acc
    ''' </summary>
    ''' <param name="drPerson"></param>
    ''' <param name="dtPersTz"></param>
    ''' <remarks></remarks>
    Private Sub evtenorDatenschreiben(ByRef drPerson As DataRow, ByRef dtPersTz As DataTable)
        Dim counter As Integer
        Dim drNeu As DataRow = Nothing, drOrig As DataRow = Nothing
        counter = 0
        ' Both are the shared default views of the snapshot tables. Their RowFilter is changed
        ' below and cleared again at the end, so other users of these views see them unfiltered.
        Dim dvP As DataView = mdsEvtenor.DataTable("Person").DefaultView
        Dim dvPtz As DataView = mdsEvtenor.DataTable("PersTZ").DefaultView
        ' Each pass looks up the person by personnel number and birth date. With no match, the
        ' filter is cleared and the lookup retried after 10 ms while counter is below 10, so at
        ' most 11 lookups run before the row is logged as a possibly new person. Exit Do leaves
        ' after a match or after that log.
        Do
            dvP.RowFilter = "PersNr='" & drPerson("Persnr") _
                            & "' AND gebdat='" & drPerson("gebdat") & "'"
            If dvP.Count = 0 Then
                If counter < 10 Then
                    dvP.RowFilter = ""
                    counter += 1
                    PrAllg.NativeMethods.Sleep(10)
                    Continue Do
                End If
                schreibe_fehler(0, "'" & drPerson("name") & "' Geb.Dat='" & drPerson("gebdat") & "' nicht gefunden: neue Person?")
            Else
                ' Several matches are reported but all are still processed. The Person fields end
                ' up with the last match's values, and the PersTz rows of every match are
                ' appended.
                If dvP.Count > 1 Then
                    schreibe_fehler(0, " Persnr=" & drPerson("Persnr") _
                                    & "' Geb.Dat='" & drPerson("gebdat") _
                                    & " wurde " & dvP.Count & " mal gefunden")
                End If
                For index = 0 To dvP.Count - 1
                    drOrig = dvP.Item(index).Row
                    ' Copies the preserved fields from the snapshot row into the freshly imported
                    ' person row.
                    drPerson("DatumAnrBeg") = drOrig("DatumAnrBeg")
                    drPerson("Familienzuschlag") = drOrig("Familienzuschlag")
                    drPerson("AnrSVJahre") = drOrig("AnrSVJahre")
                    drPerson("Zulage") = drOrig("Zulage")
                    drPerson("Kuerzfaktor") = drOrig("Kuerzfaktor")
                    drPerson("KuerzErrechnen") = drOrig("KuerzErrechnen")
                    drPerson("Bemerkungen") = drOrig("Bemerkungen")
                    ' drOrig("id") is read here, before the inner loop reuses drOrig for the
                    ' PersTz rows.
                    dvPtz.RowFilter = "PersId=" & drOrig("id")

                    For index2 = 0 To dvPtz.Count - 1
                        drOrig = dvPtz.Item(index2).Row
                        drNeu = dtPersTz.NewRow
                        ' Copies every column of the saved PersTz row, then repoints PersId to the
                        ' imported person. Example: a snapshot person with two PersTz rows yields
                        ' two new rows in dtPersTz, both carrying drPerson's id.
                        drNeu.ItemArray = drOrig.ItemArray
                        drNeu("Persid") = drPerson("id")
                        dtPersTz.Rows.Add(drNeu)
                    Next
                Next
            End If
            Exit Do
        Loop
        dvP.RowFilter = ""
        dvPtz.RowFilter = ""

    End Sub

    ''' <summary>
    ''' Sets RenteAb for an active person. With feubea, vgFeu_arab is used when above 0, else the
    ''' field is null. Otherwise: option "v" always clears; a numeric arab from the row wins, even
    ''' 0; option "g" clears; then vgSonst_arab is used if it is 0 or above, else null.
    ''' </summary>
    Private Sub fillRentenEintrittAktive(drPerson As DataRow)
        If feubea Then
            If vgFeu_arab > 0 Then
                drPerson("RenteAb") = vgFeu_arab
            Else
                drPerson("RenteAb") = DBNull.Value
            End If
        Else
            ' Options are compared lower-cased, so "V" and "v" behave alike, as in getINFOarab,
            ' which upper-cases.
            If cmbSonst_arab.Text.ToLower = "v" Then
                drPerson("RenteAb") = DBNull.Value
            Else
                If IsNumeric(arab) Then
                    drPerson("RenteAb") = arab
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
        End If
    End Sub
    ''' <summary>
    ''' Same precedence as the non-feubea path of fillRentenEintrittAktive, except the row's arab
    ''' only counts when above 0. Example: arab "0" is written as 0 for an active person, but here
    ''' it falls through to the "g" / vgSonst_arab checks.
    ''' </summary>
    Friend Sub fillRentenEintrittRentner(drPerson As DataRow)
        If cmbSonst_arab.Text.ToLower = "v" Then
            drPerson("RenteAb") = DBNull.Value
        Else
            If IsNumeric(arab) AndAlso CDbl(arab) > 0 Then
                drPerson("RenteAb") = arab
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

#End Region

    Private Function getMimevex(zeile As Integer) As Boolean
        ' A failing step is reported and the row counts as not read, as does a failed person
        ' number.
        On Error GoTo fehler
        getMimevex = False
        get_anspruchsart(zeile)
        If Not get_pnr(zeile) Then
            Return False
        End If
        get_padresse(zeile)
        get_eindatum(zeile)
        get_gebdatum(zeile)
        get_arab(zeile)
        get_zusdatum(zeile)
        get_geschlecht(zeile)
        ' Reads the module values arab, gebdatum and eindatum rather than the row, so they must
        ' already hold this row's data when it runs.
        getMimevexJubiBetrag(zeile)
        Return True
fehler:
        schreibe_fehler(zeile, Err.Description)
        Return False
    End Function

#Region "Parametrierung"

    ''' <summary>
    ''' Fills jubiDatenArr with three "years|amount" strings derived from the salary field varr(11).
    ''' Each amount is the step value jubi raised by agAnteilSV percent.
    ''' </summary>
    Private Sub getMimevexJubiBetrag(zeile As Integer)
        Dim bezug As Decimal, jubi As Decimal, jubiBasis As Decimal
        Dim jindex As Integer


        ' The "0" prefix makes an empty field parse as 0. Example: "12" becomes "012", so bezug =
        ' 1200 and jubiBasis = 57.6.
        bezug = (CDbl("0" & varr(11)) * 100)

        jubiBasis = bezug * 0.048


        ' ReDim without Preserve gives three empty slots (0 to 2) and drops the previous row's
        ' entries.
        ReDim jubiDatenArr(2)
        If tabelle.IndexOf("Midetia") > -1 Then
            'Es ergibt sich eine lineare Steigerung beim Bezug
            'daher könnte es sich anbieten, den Jubisatz so zu errechnen, dass der Verlauf linear ist.
            jubi = bezug + jubiBasis
            ' Example with bezug 1000, jubiBasis 48 and agAnteilSV 20: 25 years gives 1048 × 1.2 =
            ' 1257.6, and 40 years gives 2048 × 1.2 = 2457.6.
            jubiDatenArr(0) = "25" & "|" & (jubi + (jubi * (agAnteilSV / 100)))
            jubi = 2 * bezug + jubiBasis
            jubiDatenArr(1) = "40" & "|" & (jubi + (jubi * (agAnteilSV / 100)))
            ' Adds arab years to the birth date, moves one month on, then sets the day to the 1st.
            ' Example: 15.03.1970 with arab 67 gives 15.03.2037, then 15.04.2037, then 01.04.2037.
            ' A non-numeric arab or an unreadable date raises an error that getMimevex reports.
            Dim datumRenteneintritt As Date = DateAdd("yyyy", CInt(arab), CDate(gebdatum))
            datumRenteneintritt = DateAdd("m", 1, datumRenteneintritt)
            datumRenteneintritt = DateAdd("d", 1 + datumRenteneintritt.Day * -1, datumRenteneintritt)
            ' If the 50th service anniversary falls on or before the retirement date, the 45-year
            ' entry uses 3 × bezug + jubiBasis, otherwise 3 × bezug + 10 × jubiBasis. With bezug
            ' 1000, jubiBasis 48 and agAnteilSV 20 that is 3048 × 1.2 = 3657.6 versus 3480 × 1.2 =
            ' 4176.
            If DateAdd(DateInterval.Year, 50, CDate(eindatum)) <= datumRenteneintritt Then
                jubi = 3 * bezug + jubiBasis
                jubiDatenArr(2) = "45" & "|" & (jubi + (jubi * (agAnteilSV / 100)))
            Else
                jubi = 3 * bezug + 10 * jubiBasis
                jubiDatenArr(2) = "45" & "|" & (jubi + (jubi * (agAnteilSV / 100)))
            End If
        Else
            'Es ergibt sich eine lineare Steigerung beim Bezug
            'daher könnte es sich anbieten, den Jubisatz so zu errechnen, dass der Verlauf linear ist.
            jubi = bezug + jubiBasis
            jubiDatenArr(0) = "25" & "|" & (jubi + (jubi * (agAnteilSV / 100)))
            ' 1.5 × bezug yields a Double, and CDec turns it back into Decimal. Steps here are 25,
            ' 35 and 45 years with 1, 1.5 and 2 times bezug. Example: bezug 1000, jubiBasis 48 and
            ' agAnteilSV 0 give 1048, 1548 and 2048.
            jubi = CDec(1.5 * bezug + jubiBasis)
            jubiDatenArr(1) = "35" & "|" & (jubi + (jubi * (agAnteilSV / 100)))
            jubi = 2 * bezug + jubiBasis
            jubiDatenArr(2) = "45" & "|" & (jubi + (jubi * (agAnteilSV / 100)))
        End If

        jindex = 40

        ' Marks jubilee data as present for this row.
        jubiDatenVorhanden = True
    End Sub

    ''' <summary>
    ''' Reads the person's interest rate from field 48, which is the "Rechenzins" column of the BEA
    ''' template. "-1" stays when the row has no field 48 (UBound 47 or less). A blank field gives
    ''' DBNull and a numeric one its text; anything else is logged and returns False.
    ''' </summary>
    Private Function get_RechenZinsPersonV(zeile As Integer) As Boolean
        privRechenZinsPerson = "-1"
        If UBound(varr) > 47 Then
            Dim sp As String = varr(48)
            If sp.Trim <> "" Then
                If IsNumeric(sp) Then
                    privRechenZinsPerson = sp
                Else
                    schreibe_fehler(zeile, "Rechenzins Person ungültig: " & sp)
                    Return False
                End If
            Else
                privRechenZinsPerson = DBNull.Value
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same scheme for field 49, the "Rechenzins für ATZ" column: "-1" when absent, DBNull when
    ''' blank, the text when numeric, and False with a log entry otherwise.
    ''' </summary>
    Private Function get_RechenZinsPersonATZ(zeile As Integer) As Boolean
        privRechenZinsATZ = "-1"
        If UBound(varr) > 48 Then
            Dim sa As String = varr(49)
            If sa.Trim <> "" Then
                If IsNumeric(sa) Then
                    privRechenZinsATZ = sa
                Else
                    schreibe_fehler(zeile, "Rechenzins ATZ ungültig: " & sa)
                    Return False
                End If
            Else
                privRechenZinsATZ = DBNull.Value
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Guards on bssVarr.Length and reads from varr. An index at or past bssVarr.Length yields an
    ''' empty string instead of raising.
    ''' </summary>
    Friend Function feld(index As Integer) As String
        If bssVarr.Length > index Then
            Return varr(index)
        Else
            Return ""
        End If
    End Function
#End Region
    ''' <summary>
    ''' Explains the HBL option. "V" means the field is cleared, "G" means the calculation basis
    ''' applies, and any other entry is quoted as the percentage used when the person has none.
    ''' </summary>
    Private Function getINFOHBL() As String
        Select Case cmbBSSHBLfaktor.Text.ToUpper
            Case "V"
                Return "Das Feld HBL-Versorgungssatz wird geleert. Es gelten immer " _
                & "die Angaben der Rechengrundlage"
            Case "G"
                Return "Beim HBL Versorgungssatz gilt die Angabe in der Rechengrundlage, wenn bei der Person nichts angegeben wurde"
            Case Else
                Return "Es werden beim HBL Versorgungssatz " & cmbBSSHBLfaktor.Text _
                        & " % eingetragen, wenn bei der Person nichts angegeben wurde"
        End Select
    End Function

    ''' <summary>
    ''' Explains the retirement-age option in the same terms that fillRentenEintrittAktive and
    ''' fillRentenEintrittRentner apply: "V" clears, "G" defers to the calculation basis, and any
    ''' other entry is the default age.
    ''' </summary>
    Private Function getINFOarab() As String
        Select Case cmbSonst_arab.Text.ToUpper
            Case "V"
                Return "Das Feld Altersrente wird geleert. Es gelten immer " _
                    & "die Angaben der Rechengrundlage"
            Case "G"
                Return "Beim Renteneintrittsalter gilt die Angabe in der Rechengrundlage, wenn bei der Person nichts angegeben wurde"
            Case Else
                Return "Das Renteneintrittsalter wird mit " & cmbSonst_arab.Text _
                        & " belegt, wenn bei der Person nichts angegeben wurde"
        End Select
    End Function

    ''' <summary>
    ''' Explains the payments-per-year option. "V" ignores the field and keeps existing person
    ''' values.
    ''' </summary>
    Private Function getINFOanzZahlungen() As String
        Select Case cmbBSSAnzZahlungenPA.Text.ToUpper
            Case "V"
                Return "Das Feld Anzahl Zahlungen p. a. wird ignoriert. Vorhandene Angaben bei der Person bleiben unverändert"
            Case "G"
                Return "Für die Anzahl Zahlungen p. a. gilt die Angabe in der Rechengrundlage, wenn bei der Person nichts angegeben wurde"
            Case Else
                Return "Es werden " & cmbBSSAnzZahlungenPA.Text _
                       & " Zahlungen p. a. eingetragen, wenn bei der Person nichts angegeben wurde"
        End Select
    End Function

    ''' <summary>
    ''' Each refresh first clears the label, hides the template button and disables pnlBSSf. Any
    ''' logic not listed below, and any exception caught at the end, leaves that reset state. Only
    ''' the blank and bssBEA logics re-enable the panel. The button returns for bssBEA, bssDyn,
    ''' bssKapital, bssEvtaVik and bssVektor.
    ''' </summary>
    Friend Sub writeINFO()
        lblINFO.Text = ""
        Try
            cmdBssVorlage.Visible = False
            pnlBSSf.Enabled = False
            Select Case cmbUmsetzungsLogik.Text
                Case ""
                    lblINFO.Text = getINFOanzZahlungen() _
                        & vbCrLf & getINFOarab() _
                        & vbCrLf & getINFOHBL

                    pnlBSSf.Enabled = True
                Case bssBEA
                    lblINFO.Text = getINFOanzZahlungen() _
                        & vbCrLf & getINFOarab() _
                        & vbCrLf & getINFOHBL
                    cmdBssVorlage.Visible = True
                    pnlBSSf.Enabled = True
                Case bssDyn
                    ' bssDyn and bssEvtaVik both take their texts from bssDynamik.
                    lblINFO.Text = bssDynamik.getINFOanzZahlungen() _
                        & vbCrLf & bssDynamik.getINFOarab()
                    cmdBssVorlage.Visible = True
                Case bssKapital
                    lblINFO.Text = bssKapitalzusage.getINFOanzZahlungen() _
                        & vbCrLf & bssKapitalzusage.getINFOarab()
                    cmdBssVorlage.Visible = True
                Case bssEvtaVik
                    lblINFO.Text = bssDynamik.getINFOanzZahlungen() _
                        & vbCrLf & bssDynamik.getINFOarab()
                    cmdBssVorlage.Visible = True
                Case bssJubilaeumsRueckstellung
                    lblINFO.Text = bssJubi.getINFOarab()
                Case bssAtzAngestellte
                    lblINFO.Text = bssATZ.getINFOarab()
                Case bssMandantIL
                    'Info besteht in den einzelnen Feldern
                Case bssVektor
                    cmdBssVorlage.Visible = True
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each of the three option boxes refreshes the info text whenever its text changes, by typing
    ''' or by selection.
    ''' </summary>
    Private Sub cmbBSSAnzZahlungenPA_TextChanged(sender As Object, e As EventArgs) Handles cmbBSSAnzZahlungenPA.TextChanged
        writeINFO()
    End Sub


    Private Sub cmbBSSHBLfaktor_TextChanged(sender As Object, e As EventArgs) Handles cmbBSSHBLfaktor.TextChanged
        writeINFO()
    End Sub

    Private Sub cmbSonst_arab_TextChanged(sender As Object, e As EventArgs) Handles cmbSonst_arab.TextChanged
        writeINFO()
    End Sub

    ''' <summary>
    ''' Writes an empty CSV template holding only the semicolon-separated header line of the
    ''' selected import logic. Any other logic returns before the dialog opens.
    ''' </summary>
    Private Sub cmdBssVorlage_Click(sender As Object, e As EventArgs) Handles cmdBssVorlage.Click
        Dim atz As String
        Select Case cmbUmsetzungsLogik.Text
            Case bssBEA
                ' Counted from zero, "Rechenzins" is column 48 and "Rechenzins für ATZ" is column
                ' 49, the fields that get_RechenZinsPersonV and get_RechenZinsPersonATZ read.
                atz = "Mandantennummer;Organisationseinheit;Name Mandant;Strasse Mandant;" &
                    "PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;Geburtsdatum;" &
                    "Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;Zusatzinfo 2a;" &
                    "Zusatzinfo 2b;Anspruchsart;Eintrittsdatum;Austrittsdatum;Zusagedatum;" &
                    "Laufbahn;Besoldungsgruppe;Familienzuschlag;Zulage;Rgf. Gehalt;" &
                    "Anrechnungsjahre GRV;Anrechnungsfaktor GRV;Anrechnungsbeginn;" &
                    "Teilzeitdaten;Kürzungsfaktor;Rentenzahl;Rentenhöhe;Rente ab;" &
                    "Beihilfe;HBL-Faktor;Vertragsdatum;Beginn Arbeitsphase;" &
                    "Beginn Freistellungsphase;Brutto Teilzeitgehalt;SV Beiträge;" &
                    "Aufstockungsbetrag;Zusatzbeitrag GRV;Einmalaufwand;" &
                    "ATZ Berechnungsvariante;Waisenendalter;Renteneintrittsdatum ATZ;" &
                    "Jubiläumsrückstellung;Beteiligungsfaktor;Bundesland Mandant;" &
                    "Rechenzins;Rechenzins für ATZ;Anzahl Zahlungen ATZ;" &
                    "Beihilfe Versicherter;Beihilfe Partner;Wahldatum;" &
                    "Hinweis"
            Case bssDyn
                atz = "Mandantennummer;Organisationseinheit;Name Mandant;" &
        "Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;" &
        "Geburtsdatum;Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;" &
        "Zusatzinfo 2a;Zusatzinfo 2b;Anspruchsart;Eintrittsdatum;" &
        "Austrittsdatum;Zusagedatum;Altersrente;" &
        "Hinterbliebenenrente aus Altersrente;Invalidenrente;" &
        "Hinterbliebenenrente aus Invalidenrente;Hinterbliebenenrente;" &
        "Sterbegeld;Geburtsdatum Ehepartner;Rentendynamik;abgek. Invalidenrente;" &
        "nur als Aktiver;Rentenzahl;Waisenendalter;Rente ab;Beihilfe JN;" &
        "Finanzierungsbeginn;Vektor Altersrente;Vektor ARH;Vektor Invalidenrente ;" &
        "Vektor IRH;Vektor Hinterbliebenenrente;Vektor Sterbegeld;;" &
        "Wertart ARH;Wertart Invalidenrente;Wertart IRH;Wertart Hinterbliebenenrente;" &
        "Wertart Sterbegeld;Beteiligungsfaktor;Bundesland;Rechenzins;Sterbegeld Rentner;" &
        "Sterbegeld Invalide;Wertart Sterbegeld Rentner;" &
        "Wertart Sterbegeld Invalide;Aweichende Sterbegeldzusagen;" &
        "übernommene Vermögenswerte;" &
        "Hinweis"
            Case bssEvtaVik
                atz = "Mandantennummer;Organisationseinheit;Name Mandant;" &
        "Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;" &
        "Geburtsdatum;Geschlecht;Name Person;Vorname Person;Buttomonatseinkommen;" &
        "Mindestrente;Teilzeitfaktor;Anspruchsart;Eintrittsdatum;" &
        "Austrittsdatum;Zusagedatum;Altersrente;maximal erreichbarer Vektor;" &
        "Invalidenrente;Betrag aus GRV abziehen;" &
        "Hinterbliebenenrente;Sterbegeld;Geburtsdatum Ehepartner;" &
        "Rentendynamik;abgek. Invalidenrente;" &
        "nur als Aktiver;Rentenzahl;Waisenendalter;Rente ab;Beihilfe;" &
        "Finanzierungsbeginn;Vektor Altersrente;Vektor ARH;Vektor Invalidenrente ;" &
        "Vektor IRH;Vektor Hinterbliebenenrente;Vektor Sterbegeld;;" &
        "Wertart ARH;Wertart Invalidenrente;Wertart IRH;Wertart Hinterbliebenenrente;" &
        "Wertart Sterbegeld;Beteiligungsfaktor;Bundesland;Rechenzins"
            Case bssAtzAngestellte
                ' Empty names leave placeholder columns, so the later headers keep fixed
                ' positions.
                atz = "Mandantennummer;Organisationseinheit;Name Mandant;" &
        "Strasse Mandant;PLZ Mandant;Ort Mandant;;Personennummer;" &
        "Geburtsdatum;Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;" &
        "Zusatzinfo 2a;Zusatzinfo 2b;;;;;;;;;;;;;;;;;Rente ab;;;Vertragsdatum;" &
        "Beginn Arbeitsphase;Beginn Freistellungsphase;Brutto Teilzeitgehalt;" &
        "SV Beiträge;Aufstockung Gehalt;Aufstockung GRV;" &
        "Einmalaufwand;Berechnungsvariante;Rechenzins;" &
        "Renteneintrittsdatum;Anzahl Zahlungen ATZ;Hinweis"
            Case bssJubilaeumsRueckstellung
                atz = "Mandantennummer;Organisationseinheit;Name Mandant;" &
        "Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;" &
        "Geburtsdatum;Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;" &
        "Zusatzinfo 2a;Zusatzinfo 2b;;Eintrittsdatum; Datum Austritt;;;;;;;" &
        ";;;;;;;Rente ab;;;;;;;;;;;;;;Jubiläumsdaten;Jubiläum Startdatum;" &
        "Hinweis"
            Case bssMandantIL
                atz = "Mandantennummer;Organisationseinheit;Name Mandant;" &
        "Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;" &
        "Bundesland;Rente ab;Waisenendalter;Zinsgrundlage;Rechenzins;" &
        "Rechenzins für Beihilfe;Rechenzins für ATZ;Anrechnungsfaktor GRV;" &
        "Rentenzahl;HBL-Faktor;Textnr;Finanzierungsbeginn"
            Case bssKapital
                atz = "Mandantennummer;Organisationseinheit;Name Mandant;" &
                "Strasse Mandant;PLZ Mandant;Ort Mandant;Bilanzmonat;Personennummer;" &
                "Geburtsdatum;Geschlecht;Name Person;Vorname Person;Zusatzinfo 1;" &
                "Zusatzinfo 2a;Zusatzinfo 2b;Anspruchsart;Eintrittsdatum;" &
                "Austrittsdatum;Zusagedatum;Altersrente;" &
                "Hinterbliebenenrente aus Altersrente;Invalidenrente;" &
                "Hinterbliebenenrente aus Invalidenrente;Hinterbliebenenrente;" &
                "Sterbegeld;Geburtsdatum Ehepartner;Rentendynamik;abgek. Invalidenrente;" &
                "nur als Aktiver;Rentenzahl;Waisenendalter;Rente ab;Beihilfe;" &
                "Finanzierungsbeginn;Vektor Altersrente;" &
                "Vektor ARH;Vektor Invalidenrente ;Vektor IRH;Vektor Hinterbliebenenrente;" &
                "Vektor Sterbegeld;" &
                "Wertart ARH;Wertart Invalidenrente;Wertart IRH;" &
                "Wertart Hinterbliebenenrente;Wertart Sterbegeld;;" &
                "Beteiligungsfaktor;Bundesland;Rechenzins;" &
                "Hinweis"
            Case bssVektor
                atz = "Mandantennummer;Personennummer;Vektor;Art;Grundbetrag;" &
        "Steigerung Wert;Wartezeit Anspruch;Wartezeit Dynamik;Begrenzung;" &
        "Begrenzung Wert;Werte"
            Case Else
                Return
        End Select
        Dim sFD As New SaveFileDialog()
        sFD.CheckPathExists = True
        sFD.CheckFileExists = False
        sFD.InitialDirectory = "c:\"
        sFD.Filter = "Excel-CSV (*.csv)|*.csv"
        sFD.FilterIndex = 1
        sFD.RestoreDirectory = True
        ' The dialog reopens only when the file is missing after writing; Cancel ends the loop.
        Do
            If (sFD.ShowDialog() = DialogResult.OK) Then
                If File.Exists(sFD.FileName) Then
                    ' Deleting first means the append-mode StreamWriter below starts an empty file
                    ' instead of extending an old one.
                    Kill(sFD.FileName)
                End If

                ' Writes the header with the system default encoding and without a line
                ' terminator.
                Using fw As New StreamWriter(sFD.FileName, True, Text.Encoding.Default)
                    fw.Write(atz)
                    fw.Close()
                End Using
                If Not File.Exists(sFD.FileName) Then
                    MsgBox("Das Speichern der Datei war fehlerhaft!")
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
    End Sub

#Region "Deklarationsteil"

#End Region


    ''' <summary>
    ''' Bildet die Collection für die alternative Reihenfolge
    ''' </summary>
    ''' <param name="reihenfolgeLang"></param>
    ''' <returns></returns>
    ''' 
    Friend Function loadReihenfolge(colReihenfolge As Collection, reihenfolgeLang As String) As Collection
        Dim zaehler As Integer
        ' A collection is built only when none is passed in; an existing one comes back unchanged.
        ' The parameter is ByVal, so a newly built collection reaches the caller only through the
        ' return value.
        If colReihenfolge Is Nothing Then
            Dim artArray() As String = reihenfolgeLang.Split(";")
            colReihenfolge = New Collection
            Try
                For zaehler = 0 To artArray.Length - 1
                    ' Keys are the trimmed names, and values are their positions in the list. A
                    ' duplicate keeps its first position, and Collection keys ignore case, so
                    ' "Rente" and "rente" count as one. Example: "A; B ;A" gives A→0 and B→1.
                    If Not colReihenfolge.Contains(artArray(zaehler).Trim) Then
                        colReihenfolge.Add(zaehler, artArray(zaehler).Trim)
                    End If
                Next
            Catch ex As Exception
                ' The error is shown as an information box, and the collection built up to that
                ' point is still returned.
                MsgBox("Fehler in Zeile 220: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try

        End If
        Return colReihenfolge
    End Function

End Module
