' Imports System.Text for the StringBuilder that collects error text. The BSS module part imports
' a data file into the pension database under the logic chosen in cmbUmsetzungsLogik. do_import
' confirms with the user, prepares the chosen logic, loads the needed tables into the shared
' multi-table container mds and reads the file line by line. For each line it checks validity, the
' Mandant and the person number, writes the data and updates the counters on the form. It then
' saves the tables in a logic-specific order, removes persons that were not imported and refreshes
' the view. fillVorgaben copies form inputs into module-level defaults and must run before any
' line is read.
Imports System.Text

Partial Module BSS
    ''' <summary>
    ''' Runs one whole import. The user's "No", a missing logic and failed logic checks all leave
    ''' before the Try block. From there on, results are shown only through the counter text boxes,
    ''' lblBssFehlertext and the shared fehlertab.
    ''' </summary>
    Private Sub do_import()
        ' A "No" answer leaves before dtExcel or any other module state is changed.
        If MessageBox.Show("Sind Sie sicher, dass Sie importieren wollen?", "Importieren?", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub
        ' Running line index handed to every line helper. User-visible messages show it plus one.
        Dim dummyZeile As Integer = 0
        ' ReDim without Preserve throws away the previous contents and gives dtanz + 1 empty
        ' elements.
        ReDim dtExcel(HPR6.bssTALVONIA.dtanz)
        Dim dtAnrGRV As DataTable = Nothing

        ' An empty logic is refused only while PrConst.BSSleereUmsetzungslogik is False. A license
        ' with glob_beamt silently falls back to bssBEA, and any other license gets a message and
        ' stops. When the flag is True, an empty text is kept as it is.
        umsetzungslogik = cmbUmsetzungsLogik.Text : If umsetzungslogik = "" AndAlso PrConst.BSSleereUmsetzungslogik = False Then
            If Not glob_beamt Then show_msg("Umsetzungslogik fehlt", cmbUmsetzungsLogik, True, MsgBoxStyle.Exclamation) : Exit Sub
            cmbUmsetzungsLogik.Text = bssBEA : umsetzungslogik = bssBEA
        End If
        ' Compared against the literal text "Evtenor-1", and called before any of the logic
        ' initializations below.
        If umsetzungslogik = "Evtenor-1" Then evtenorSichereDaten()

        ' Cleared before the logic-specific init routines run, so each import starts from empty
        ' values.
        captions = ""
        reihenfolge = ""
        colReihenfolge = Nothing
        ' Each case either initializes state for its logic or only checks the input path. An Exit
        ' Sub here happens before any counter, table or error text is touched.
        Select Case umsetzungslogik
            Case bssVektor : bssVektoren.initVektoren()
            Case bssJubilaeumsRueckstellung : bssJubi.initJubi()
            Case bssAtzAngestellte : bssATZ.initATZ()
            Case bssDyn : bssDynamik.initDyn()
            Case bssKapital : bssKapitalzusage.initKapitalzusage()
            Case bssEvtaVik : HPR6.bssEVTAVIK.initEVTAVIK()
            Case bssBEA : If Not glob_beamt Then MsgBox("Lizenz nicht für Beamtenrecht vorgesehen", MsgBoxStyle.Information, "HPR Pensionsrückstellung") : Exit Sub
                bssBeamtenrecht.initBEA()
            Case bssMandantIL : bssMandant.initMAN()
            ' BRIVOFEN has only a Mandant check here and no init call.
            Case bssBRIVOFENBerlin : If bssBRIVOFEN.checkBRIVOFENMandanten() = False Then Exit Sub
            Case bssSolveza
                ' The extension test is case-insensitive, so "Liste.TXT" passes.
                If txtimppfad.Text.ToLower.EndsWith(".txt") = False Then
                    show_msg("Es wird eine Schwesternliste.txt verlangt.", txtimppfad, True, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Case bssSolveza2
                ' Both .xls and .xlsx are accepted.
                If txtimppfad.Text.ToLower.EndsWith(".xls") = False And txtimppfad.Text.ToLower.EndsWith(".xlsx") = False Then
                    show_msg("Es wird eine Versorgungslücke.xls verlangt.", txtimppfad, True, MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Case bssMimevex
                ' The default "19,63" uses a decimal comma. IsNumeric and CSng follow the current
                ' culture. Cancel returns an empty string, which is not numeric and ends at
                ' ungueltig.
                Dim arbAnteilSV = InputBox("Arbeitgeberanteil SV:", "HPR Import Mimevex", "19,63")
                If IsNumeric(arbAnteilSV) Then
                    ' The allowed range is 2 to 50 inclusive. For example, 1,5 or 60 jumps to the
                    ' error message. agAnteilSV receives the text as typed.
                    If CSng(arbAnteilSV) < 2 OrElse CSng(arbAnteilSV) > 50 Then GoTo ungueltig
                    agAnteilSV = arbAnteilSV
                    GoTo gueltig
                End If
' A non-numeric entry falls straight through to this label. A valid value has already jumped past
' it to gueltig.
ungueltig:      MsgBox("Prozentzahl erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
gueltig:        ' nichts

            Case bssTORLALIN, bssTORLALINBestand
                ' Without TORLALINVersion only the date extraction below runs.
                If TORLALINVersion Then
                    If HPR6.bssTORLALIN.initTORLALIN() = False Then Exit Sub
                    ' The factor view is cleared first. A lookup with argument 30 that returns 0
                    ' is then treated as missing factors and stops the import.
                    TORLALIN.dvRentenfaktor = Nothing
                    If TORLALIN.getRentenFaktor(30) = 0 Then MsgBox("Rentenfaktoren noch nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung") : Exit Sub
                    If HPR6.bssTORLALIN.openBausteineMDS(hpr5Conn) = False Then Exit Sub
                End If
                ' The year is taken from the first "20" anywhere in the full path, directories
                ' included. For example, "...\Bestand2023.txt" gives 01.01.2023. If no "20" is
                ' found, or it does not start four digits, 01.01.1000 is used.
                Dim i As Integer = txtimppfad.Text.IndexOf("20")
                Dim jahr As Integer
                ' The length test stops Substring from running past the end, for example for a
                ' path ending in "20". NumberStyles.None rejects signs and spaces, so "20-1" fails
                ' and the fallback is used.
                If i > -1 AndAlso i + 4 <= txtimppfad.Text.Length AndAlso Integer.TryParse(txtimppfad.Text.Substring(i, 4), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, jahr) Then
                    HPR6.bssTORLALIN.bssDIHKdatenAusJahr = DateSerial(jahr, 1, 1)
                Else
                    HPR6.bssTORLALIN.bssDIHKdatenAusJahr = "01.01.1000"
                End If
            Case bssVKD : BssVKDa.initVKD()
        End Select
        Dim d1 As DateTime = Now
        Dim erg As Integer
        Dim totalImportKZ As Integer
        Dim importNewMan As Integer
        Dim feh As Integer
        Dim anzZuAEndern As Integer
        Dim imported As Integer
        Dim nichtZuUebernehmen As Integer
        ' The error label is emptied and the OK button disabled. Remove(0, Length) empties
        ' fehlertab but keeps the same StringBuilder instance.
        lblBssFehlertext.Text = ""
        btnBSSOK.Enabled = False
        fehlertab.Remove(0, fehlertab.Length)

        Try
            ' Checked on the combo box text, ignoring case. Solveza2 skips vorgabenOk,
            ' fillVorgaben and the whole line loop. It only resets the counters, gets a new
            ' fehlertab and hands off to importSolvezaVersLuecke2.
            If cmbUmsetzungsLogik.Text.ToLower = bssSolveza2.ToLower Then
                globFrmBestand.ScreenWait(True)
                anzZuAEndern = 0
                imported = 0
                feh = 0
                importNewMan = 0
                totalImportKZ = 0
                nichtZuUebernehmen = 0
                txtBSSErgAktualisiert.Text = CStr(0)
                txtBSSErgDSGelesen.Text = CStr(0)
                txtBSSErgFehlerhaft.Text = CStr(0)
                txtBSSErgNeu.Text = CStr(0)
                txtBSSErgNichtZuUebernehmen.Text = CStr(0)
                txtBSSErgSaetzeOK.Text = CStr(0)
                fehlertab = New StringBuilder
                importSolvezaVersLuecke2()
                Return
            End If

            ' fillVorgaben runs only after this check passes. Its CInt conversions of txtfeu_svanr
            ' and txtfeu_zurech throw on empty or non-numeric text.
            If Not vorgabenOk() Then Exit Sub

            ' The start time and these three collections are renewed for each run, before any line
            ' is processed.
            importStartDateTime = Now
            notMandantExists = New Collection
            mids = New Collection
            importierteMandanten = New Collection
            fillVorgaben()

            Try
                Cursor.Current = Cursors.WaitCursor
                ' If open_inpdata fails, the read and save block is skipped, but the view refresh
                ' and the result label below still run.
                If open_inpdata() Then
                    ' The field count decides below whether a heading line is read. A count of 0
                    ' or less starts the loop with erg = 0.
                    Dim anzFelder As Integer = analysiereImportDatei(";"c)

                    anzZuAEndern = 0
                    imported = 0
                    feh = 0
                    importNewMan = 0
                    totalImportKZ = 0
                    nichtZuUebernehmen = 0
                    txtBSSErgAktualisiert.Text = CStr(0)
                    txtBSSErgDSGelesen.Text = CStr(0)
                    txtBSSErgFehlerhaft.Text = CStr(0)
                    txtBSSErgNeu.Text = CStr(0)
                    txtBSSErgNichtZuUebernehmen.Text = CStr(0)
                    txtBSSErgSaetzeOK.Text = CStr(0)

                    ' Runs before mds is filled, so the tables loaded next already reflect this
                    ' deletion.
                    datenbank_loeschen()

                    Dim selectPerson As String
                    Dim selectMandant As String
                    Dim selectPersdyn As String
                    Dim selectPersVek As String
                    Dim selectPersTZ As String
                    Dim selectPersJub As String
                    Try
                        ' Reset for each run. Only the BRIVOFEN and TORLALIN branches set it to
                        ' True, when the loaded Person table has no rows.
                        bssDBisEmpty = False
                        ' Access, or SQLBestand = -1, loads the whole tables. Otherwise every
                        ' table except PersAnrGRV is limited to persons whose Mandant row carries
                        ' this SQLBestand.
                        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Or SQLBestand = -1 Then
                            Select Case cmbUmsetzungsLogik.Text
                                Case bssVektor
                                    mds = New clsMultiDS("Select * from Person", "Person", hpr5Conn)
                                    mds.Add("Select * from PersDyn", "PersDyn", False, Nothing, True)
                                    ' The Mandant table is registered under the name bssMandantIL,
                                    ' not "Mandant". The later Update(bssMandantIL) refers to this
                                    ' name.
                                    mds.Add("Select * from Mandant", bssMandantIL, False, Nothing, True)
                                    mds.Add("Select * from PersVek", "PersVek", False, Nothing, True)
                                Case bssMandantIL
                                    ' The Mandant logic loads only the Mandant table. No person
                                    ' tables exist in mds for this logic.
                                    mds = New clsMultiDS("Select * from Mandant", bssMandantIL, hpr5Conn)
                                Case bssBRIVOFENBerlin
                                    mds = New clsMultiDS("Select * from Person", "Person", hpr5Conn)
                                    mds.Add("Select * from PersDyn", "PersDyn", False, Nothing, True)
                                    mds.Add("Select * from Mandant", bssMandantIL, False, Nothing, True)
                                    If mds.get_DataTable("Person").Rows.Count = 0 Then
                                        bssDBisEmpty = True
                                    End If
                                Case bssTORLALIN, bssTORLALINBestand
                                    mds = New clsMultiDS("Select * from Person", "Person", hpr5Conn)
                                    mds.Add("Select * from PersDyn", "PersDyn", False, Nothing, True)
                                    mds.Add("Select * from Mandant", bssMandantIL, False, Nothing, True)
                                    mds.Add("Select * from persVek", "persVek", False, Nothing, True)
                                    If mds.get_DataTable("Person").Rows.Count = 0 Then
                                        bssDBisEmpty = True
                                    End If
                                Case Else
                                    mds = New clsMultiDS("Select * from Person", "Person", hpr5Conn)
                                    mds.Add("Select * from PersDyn", "PersDyn", False, Nothing, True)
                                    mds.Add("Select * from Mandant", bssMandantIL, False, Nothing, True)
                                    mds.Add("Select * from PersTZ", "PersTZ", False, Nothing, True)
                                    mds.Add("Select * from PersVek", "PersVek", False, Nothing, True)
                                    ' PersJub is loaded only with glob_Jubilaeum. The save step
                                    ' checks the same flag before updating it.
                                    If glob_Jubilaeum Then
                                        mds.Add("Select * from PersJub", "PersJub", False, Nothing, True)
                                    End If
                            End Select

                            ' Only EVTAVIK fills dtAnrGRV. For every other logic put_data receives
                            ' Nothing.
                            If cmbUmsetzungsLogik.Text = bssEvtaVik Then
                                mds.Add("Select * from PersAnrGRV", "PersAnrGRV", False, Nothing, True)
                                dtAnrGRV = mds.get_DataTable("PersAnrGRV")
                            End If
                        Else
                            ' Persons are filtered through mid, and the person-dependent tables
                            ' through persid, then Person, then Mandant. For example, SQLBestand 5
                            ' gives "SELECT * FROM Mandant WHERE SQLBestand=5".
                            selectPerson = "Select * from Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ")"
                            selectMandant = "SELECT * FROM Mandant WHERE SQLBestand=" & SQLBestand
                            selectPersdyn = "Select * from PersDyn WHERE persid in(SELECT id FROM Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))"
                            selectPersVek = "Select * from PersVek WHERE persid in(SELECT id FROM Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))"
                            selectPersTZ = "Select * from PersTZ WHERE persid in(SELECT id FROM Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))"
                            selectPersJub = "Select * from PersJub WHERE persid in(SELECT id FROM Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))"

                            Select Case cmbUmsetzungsLogik.Text
                                Case bssVektor
                                    mds = New clsMultiDS(selectPerson, "Person", hpr5Conn)
                                    mds.Add(selectPersdyn, "PersDyn", False, Nothing, True)
                                    mds.Add(selectMandant, bssMandantIL, False, Nothing, True)
                                    mds.Add(selectPersVek, "PersVek", False, Nothing, True)

                                Case bssMandantIL
                                    mds = New clsMultiDS(selectMandant, bssMandantIL, hpr5Conn)
                                Case bssBRIVOFENBerlin
                                    mds = New clsMultiDS(selectPerson, "Person", hpr5Conn)
                                    mds.Add(selectPersdyn, "PersDyn", False, Nothing, True)
                                    mds.Add(selectMandant, bssMandantIL, False, Nothing, True)
                                    If mds.get_DataTable("Person").Rows.Count = 0 Then
                                        bssDBisEmpty = True
                                    End If
                                Case bssTORLALIN, bssTORLALINBestand
                                    mds = New clsMultiDS(selectPerson, "Person", hpr5Conn)
                                    mds.Add(selectPersdyn, "PersDyn", False, Nothing, True)
                                    mds.Add(selectMandant, bssMandantIL, False, Nothing, True)
                                    mds.Add(selectPersVek, "persVek", False, Nothing, True)
                                    If mds.get_DataTable("Person").Rows.Count = 0 Then
                                        bssDBisEmpty = True
                                    End If
                                Case Else
                                    mds = New clsMultiDS(selectPerson, "Person", hpr5Conn)
                                    mds.Add(selectPersdyn, "PersDyn", False, Nothing, True)
                                    mds.Add(selectMandant, bssMandantIL, False, Nothing, True)
                                    mds.Add(selectPersTZ, "PersTZ", False, Nothing, True)
                                    mds.Add(selectPersVek, "PersVek", False, Nothing, True)
                                    If glob_Jubilaeum Then
                                        mds.Add(selectPersJub, "PersJub", False, Nothing, True)
                                    End If
                            End Select

                            If cmbUmsetzungsLogik.Text = bssEvtaVik Then
                                mds.Add("Select * from PersAnrGRV", "PersAnrGRV", False, Nothing, True)
                                dtAnrGRV = mds.get_DataTable("PersAnrGRV")
                            End If
                        End If
                    Catch exc As Exception
                        ' A loading failure stops the import after datenbank_loeschen has already
                        ' run.
                        MsgBox("Fehler in Zeile 1108: " & exc.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                        Exit Sub
                    End Try

                    If isExcel = False Then
                        ' Only text input gets a StreamReader, which uses the system's default
                        ' encoding. Excel input is read without it, and the reader is closed after
                        ' the outer Try.
                        objStreamReader = New System.IO.StreamReader(txtimppfad.Text, System.Text.Encoding.Default)
                    End If
                    If anzFelder > 0 Then
                        ' Überschriftenzeile
                        Select Case umsetzungslogik
                            Case bssSolveza
                                erg = get_next_line() ' Lesen der Überschrift
                                erg = get_next_line()
                            Case bssVelnoto
                                erg = get_next_line(1) ' Lesen der zu überspringenden zweiten Überschriftenzeile
                                dummyZeile = 1
                            Case Else
                                erg = get_next_line() ' Lesen der Überschrift
                                dummyZeile = 0
                        End Select
                    Else
                        ' With no fields, erg = 0 enters the loop, and the first line goes through
                        ' test_if_gueltig.
                        erg = 0
                    End If ' Lesen der Zeile 1 der Daten

                    ' erg decides the flow: 2 ends the loop, 3 skips the line without counting it,
                    ' and 1 counts the line as read and sends it to process_fehler for every logic
                    ' except Solletra.
                    While erg <> 2
                        ' Pending window messages are handled once per line, so the form stays
                        ' responsive during a long import.
                        System.Windows.Forms.Application.DoEvents()
                        Dim imported_i As Boolean = False

                        If erg <> 3 Then
                            ' anzZuAEndern counts the lines read and feeds the DSGelesen box.
                            anzZuAEndern += 1
                            txtBSSErgDSGelesen.Text = CStr(anzZuAEndern)


                            Select Case umsetzungslogik
                                Case bssSolletra
                                    ' Solletra skips the validity, client and person-number checks
                                    ' and all counters except lines read.
                                    get_pnr(dummyZeile)
                                    HPR6.bssSolletra.import_solletra(varr, txtBSSDatenAusJahr.Text, cmbSonst_arab.Text, mds)

                                Case Else

                                    ' test_if_gueltig returns text. "True" goes on to the checks,
                                    ' "False" counts as not taken over, and "Überschrift" and
                                    ' "Leerzeile" are only counted as read.
                                    If erg <> 1 Then
                                        Dim getret = test_if_gueltig(dummyZeile)
                                        If getret = "True" Then
                                            ' The checks run in order: Mandant, person number,
                                            ' getData, put_data. The first one that fails sends
                                            ' the line to process_fehler, which returns the
                                            ' updated error count.
                                            If get_mnr(dummyZeile) = False Then
                                                ' With the fmignore choice, a missing Mandant counts
                                                ' the line as not taken over instead of as an error.
                                                If cmbFehlendeMandanten.Text = fmignore Then
                                                    nichtZuUebernehmen += 1
                                                    txtBSSErgNichtZuUebernehmen.Text = CStr(nichtZuUebernehmen)
                                                Else

                                                    feh = process_fehler(feh)
                                                End If
                                            ElseIf get_pnr(dummyZeile) = False Then
                                                feh = process_fehler(feh)
                                            Else
                                                If getData(dummyZeile) = False Then
                                                    feh = process_fehler(feh)
                                                Else
                                                    ' put_data returns "F" for an error and "N" for a
                                                    ' new record. Any other value counts as an update.
                                                    ' For example, three lines returning "N", "X" and
                                                    ' "F" give SaetzeOK 2, Neu 1, Aktualisiert 1 and one
                                                    ' more error.
                                                    Dim retStr As String = put_data(dummyZeile, dtAnrGRV)
                                                    ' For a firefighter whose numeric arab is above 63,
                                                    ' for example 65, a HINWEIS line is written. The
                                                    ' line is still counted by put_data's result and not
                                                    ' as an error.
                                                    If IsNumeric(arab) Then
                                                        If feubea Then
                                                            If arab > 63 Then schreibe_fehler(dummyZeile, "HINWEIS: Feuerwehrbeamter mit Renteneintrittsalter von " & arab.ToString)
                                                        End If
                                                    End If
                                                    If retStr = "F" Then
                                                        feh = process_fehler(feh)
                                                    Else
                                                        imported += 1
                                                        txtBSSErgSaetzeOK.Text = CStr(imported)
                                                        If retStr = "N" Then
                                                            importNewMan += 1
                                                            txtBSSErgNeu.Text = CStr(importNewMan)
                                                        Else
                                                            totalImportKZ += 1
                                                            txtBSSErgAktualisiert.Text = CStr(totalImportKZ)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        ElseIf getret = "False" Then
                                            nichtZuUebernehmen += 1
                                            txtBSSErgNichtZuUebernehmen.Text = CStr(nichtZuUebernehmen)
                                            ' The message shows the one-based line number,
                                            ' dummyZeile + 1.
                                            schreibe_fehler(dummyZeile, "Zeile ungültig: " & CStr(dummyZeile + 1) & " - ")
                                        ElseIf getret = "Überschrift" Then
                                            ' Nichts tun
                                        ElseIf getret = "Leerzeile" Then
                                        Else
                                            Stop
                                        End If
                                    Else
                                        feh = process_fehler(feh)
                                    End If
                            End Select

                        End If

                        ' The break flag is checked only after a line is finished. After a break
                        ' the save step still runs, so lines already processed are stored.
                        If glob_break Then Exit While
                        dummyZeile += 1
                        erg = get_next_line(dummyZeile)
                        ' Non-Access servers write Person and PersDyn back after every line.
                        ' Access relies only on the Update calls after the loop. Errors are logged
                        ' with the index already advanced to the next line.
                        If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
                            Try
                                If mds.get_DataTable("Person") IsNot Nothing Then mds.Update("Person")
                                If mds.get_DataTable("PersDyn") IsNot Nothing Then mds.Update("PersDyn")
                            Catch ex As Exception
                                schreibe_fehler(dummyZeile, ex.Message)
                            End Try
                        End If
                    End While ' Schleifenende für erg = get_next_line
                    ' Cancelling is disabled for the save step.
                    btnBSSAbbrechen.Enabled = False
                    globFrmBestand.ScreenWait(True, "Speichere Daten")
                    System.Windows.Forms.Application.DoEvents()

                    ' The save order depends on the logic. Vektor saves only PersDyn and PersVek,
                    ' Mandant only its own table, and VKD only Person. Dyn, EvtaVik and Kapital
                    ' compute their vectors only after their tables have been saved.
                    Select Case umsetzungslogik
                        Case bssVektor
                            mds.Update("PersDyn")
                            mds.Update("PersVek")
                        Case bssMandantIL
                            mds.Update(bssMandantIL)
                        Case bssTORLALIN, bssTORLALINBestand
                            mds.Update("Person")
                            mds.Update("PersDyn")
                            mds.Update("PersVek")
                            ' The TORLALIN building-block container is saved only when it exists,
                            ' because openBausteineMDS ran only with TORLALINVersion.
                            If HPR6.bssTORLALIN.mdsBausteine IsNot Nothing Then HPR6.bssTORLALIN.mdsBausteine.Update("bausteineTORLALIN")
                        Case bssBRIVOFENBerlin
                            ' BRIVOFEN is closed before Person and PersDyn are saved.
                            bssBRIVOFEN.closeBRIVOFEN()
                            mds.Update("Person")
                            mds.Update("PersDyn")
                        Case bssDyn
                            globFrmBestand.ScreenWait(True, "Speichere Personen")
                            mds.Update("Person")
                            globFrmBestand.ScreenWait(True, "Speichere Zusagedaten")
                            mds.Update("PersDyn")
                            globFrmBestand.ScreenWait(True, "Speichere Teilzeitdaten")
                            mds.Update("PersTZ")
                            globFrmBestand.ScreenWait(True, "Berechne Vektoren")
                            bssDynamik.berVektorenDyn()

                        Case bssEvtaVik
                            globFrmBestand.ScreenWait(True, "Speichere Personen")
                            mds.Update("Person")
                            globFrmBestand.ScreenWait(True, "Speichere Zusagedaten")
                            mds.Update("PersDyn")
                            globFrmBestand.ScreenWait(True, "Speichere Teilzeitdaten")
                            mds.Update("PersTZ")
                            mds.Update("PersAnrGRV")
                            globFrmBestand.ScreenWait(True, "Berechne Vektoren")
                            HPR6.bssEVTAVIK.berVektorenEVTAVIK()

                        Case bssKapital
                            globFrmBestand.ScreenWait(True, "Speichere Personen")
                            mds.Update("Person")
                            globFrmBestand.ScreenWait(True, "Speichere Zusagedaten")
                            mds.Update("PersDyn")
                            globFrmBestand.ScreenWait(True, "Berechne Vektoren")
                            bssKapitalzusage.berVektorenKapitalzusage()
                        Case bssVKD
                            globFrmBestand.ScreenWait(True, "Speichere Personen")
                            mds.Update("Person")

                        Case Else
                            globFrmBestand.ScreenWait(True, "Speichere Personen")
                            mds.Update("Person")
                            globFrmBestand.ScreenWait(True, "Speichere Zusagedaten")
                            mds.Update("PersDyn")
                            globFrmBestand.ScreenWait(True, "Speichere Teilzeitdaten")
                            mds.Update("PersTZ")
                            If glob_Jubilaeum Then
                                globFrmBestand.ScreenWait(True, "Speichere Jubiläumsdaten")
                                mds.Update("PersJub")
                            End If
                            ' PersVek is saved for every logic that reaches Case Else, after
                            ' PersJub.
                            mds.Update("PersVek")
                    End Select
                    ' Runs after all saves, including after a break.
                    loescheNichtImportiertePersonen()
                End If

            Catch exc As Exception
                ' A failure during reading or saving is reported here. The stream close, the view
                ' refresh and the result label below still run.
                show_msg("Fehler beim Importieren der Daten: " & exc.Message, Nothing, True, MsgBoxStyle.Exclamation)
            End Try

            ' The reader is closed only for text input, and only when it was created.
            If isExcel = False Then If Not objStreamReader Is Nothing Then objStreamReader.Close()
            globFrmBestand.doNothing = True
            ' With mnr set, only that Mandant's panel is refreshed. Otherwise the whole Mandant
            ' list is filled again. doNothing stays True only for this refresh.
            If mnr <> "" Then
                globFrmBestand.refreshPnlMandant(sucheMandantId(mnr))
            Else
                mandantenFillLstVw()
            End If
            globFrmBestand.doNothing = False
            ' fehlertab can hold text while feh is 0, for example with only HINWEIS or "Zeile
            ' ungültig" entries. The label then shows that text and "Beendet." with no Fehlerhaft
            ' line. After a break with feh = 2 it ends with "Abgebrochen." and " Fehlerhaft:2".
            If fehlertab.Length = 0 And feh = 0 Then
                If glob_break Then
                    lblBssFehlertext.Text = "Abgebrochen. Keine Fehler."
                Else
                    lblBssFehlertext.Text = "Beendet. Keine Fehler."
                End If
            Else
                If glob_break Then
                    lblBssFehlertext.Text = fehlertab.ToString + vbNewLine + "Abgebrochen."
                Else
                    lblBssFehlertext.Text = fehlertab.ToString + vbNewLine + "Beendet."
                End If
                If feh > 0 Then lblBssFehlertext.Text += vbNewLine & " Fehlerhaft:" & feh
            End If
        Catch exc As Exception
            show_msg("Fehler in Zeile 998: " & exc.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            ' Runs on every path inside this Try, including the Solveza2 Return. It does not run
            ' for the early exits above the Try.
            closeImport()
        End Try

    End Sub
    ''' <summary>
    ''' Copies the form inputs into the module-level vg defaults used while lines are processed.
    ''' Numeric inputs are converted here, and several others are kept as raw text.
    ''' </summary>
    Private Sub fillVorgaben()
        ' Key dates are derived from the current year Y: 31.12. of Y, and one year earlier 31.12.
        ' of Y - 1.
        vgStichTag = DateSerial(Year(Now), 12, 31)
        vgVjStichTag = DateAdd("yyyy", -1, vgStichTag)
        ' CInt throws on empty or non-numeric text. vgFeu_arab is always set to -1 here, whatever
        ' the form shows.
        vgFeu_svanr = CInt(txtfeu_svanr.Text)
        vgFeu_arab = -1
        vgFeu_zurech = CInt(txtfeu_zurech.Text)
        ' The "0" prefix turns an empty box into 0, and "5" becomes "05", which is 5.
        vgMindestalterAnrechnung = CInt("0" & txtMindestAlterAnrechnung.Text)
        vgMindestalterEintritt = CInt("0" & txtMindestAlterEintritt.Text)
        ' "v" or "g" in any case maps to -1. Any other text must convert with CInt. vgArab always
        ' keeps the raw text.
        If (cmbSonst_arab.Text.ToLower = "v" Or cmbSonst_arab.Text.ToLower = "g") Then
            vgSonst_arab = -1
        Else
            vgSonst_arab = CInt(cmbSonst_arab.Text)
        End If
        vgArab = cmbSonst_arab.Text
        ' "v" becomes "0". Otherwise the combo text is stored unchanged as the number of payments.
        If cmbBSSAnzZahlungenPA.Text.ToLower = "v" Then vgRentenzahl = "0" Else vgRentenzahl = cmbBSSAnzZahlungenPA.Text
        ' The factor stays -1 unless the text is numeric. vgHBL keeps the raw text either way.
        vgHblfaktor = -1
        If IsNumeric(cmbBSSHBLfaktor.Text) Then vgHblfaktor = CSng(cmbBSSHBLfaktor.Text)
        vgHBL = cmbBSSHBLfaktor.Text

        ' Both dummy texts are copied unchanged.
        dummy = txtBSSDummy.Text
        dummy2 = txtBSSDummy2.Text

        ' The four AGE settings are stored as raw strings without any check.
        vgAGEAbschlaege = txtBSSAGEAbschlaege.Text
        vgAGEHR = txtBSSAGEHR.Text
        vgAGEIR = txtBSSAGEIR.Text
        vgAGEStg = txtBSSAGEStg.Text
    End Sub

End Module
