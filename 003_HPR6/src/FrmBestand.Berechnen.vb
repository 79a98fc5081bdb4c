' Runs the pension-provision calculation either for the person shown on screen or, in batch, for
' every person listed in lstInfo, and writes the results back to the database. The selected tab
' picks the path: the person tab calculates from the in-memory mdsPersonen tables and returns,
' while the info and Mandant tabs prepare the list and then fall through to the batch loop. For
' each listed person, the batch loop loads Person, PersDyn, PersTW, PersErg and PersErg2 rows into
' one clsMultiDS, plus vector, part-time and jubilee rows for active groups, passes them to
' berechnePerson and saves them table by table. vma.initBerechnungsLauf must succeed before any
' person is calculated; it runs once per run, or once per person when Mandant rows carry their own
' valuation method. The Finally block records where a batch stopped in letzteBerechnetePerson,
' closes the connections and restores the UI.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Friend Sub berechnen(Optional mandanten As String = "")
        Dim zeile As DataRow
        Dim cmdS As String
        Dim datZeile As DataRow
        Dim erg As DataTable
        Dim JubTab As DataTable
        Dim tATzZuBerechnen As Boolean
        Dim stPersVek() As DataRow
        ' Index starts at the resume position so that, if the loop never runs, the Finally block
        ' leaves letzteBerechnetePerson unchanged unless it already equals the item count.
        Dim Index As Integer = letzteBerechnetePerson
        Dim pid As String
        Dim infoBC As ListViewItem
        Dim w1 As Boolean
        Dim tw2 As DataTable
        Dim pvek As DataTable
        ' One cache instance serves the whole run and is passed to every initBerechnungsLauf and
        ' berechnePerson call, so templates fetched once can be reused across persons.
        Dim cachedAktVorlage As cache = New cache
        Dim statusatzberechnung As Boolean
        Dim individualBWPersonenGruppen As Boolean
        Dim bigCalc As Boolean
        Dim inPersGrAktive As Boolean
        Dim itmLVItem2 As ListViewItem.ListViewSubItem
        itmLVItem2 = Nothing
        pvek = Nothing
        tw2 = Nothing
        JubTab = Nothing
        Dim tz2 As DataTable
        Dim mdsBackup As clsMultiDS = Nothing
        ' w1 is always True here, so the batch preloads all PersTZ and PersJub rows once and later
        ' filters them per person, instead of querying both tables for each person.
        w1 = True
        Dim PJub As DataTable
        PJub = Nothing
        Dim szAnzahl As Integer
        szAnzahl = 0
        Dim persAnz As Integer
        persAnz = 0
        tz2 = Nothing
        Dim perszinsen As Boolean
        Dim tb() As DataRow

        ' Returns before any UI change when there is no database connection, so the cursor and
        ' buttons stay as they were.
        If GlobalVars.hpr5Conn Is Nothing Then
            Exit Sub
        End If

        ' A batch started from the info or Mandant tab is refused while the interim ATZ screen is
        ' active; calculating the on-screen person is allowed regardless.
        If tabControl1.SelectedTab.Name <> tabPerson.Name Then
            If isInterimATZ Then
                MsgBox("Schalten Sie bitte zuvor den ATZ Bildschirm aus", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor
        btnInfoOk.Enabled = False

        ' Moving focus and pumping messages runs before the calculation; any failure here is
        ' ignored so it cannot stop the run.
        Try
            txtPersonName.Focus()
            Application.DoEvents()
        Catch ex As Exception

        End Try

        ' TORLALIN runs open their building blocks here; the Finally block sets
        ' bssTORLALIN.mdsBausteine back to Nothing.
        If PrConst.TORLALINVersion Then
            bssTORLALIN.openBausteineMDS(GlobalVars.hpr5Conn)
        End If

        If GlobalVars.glob_liquiditaet = True Then
            initDatabase()
        End If
        ' The calculation tables are loaded and the valuation method is reset before any branch,
        ' so every path starts from the same state.
        vma.initBerechnungsLaufCache() 'Tabellen laden die für die Berechnung benötigt werden
        resetBewertungsverfahren()
        ' Every Exit Sub inside this Try still passes through Finally, so connections are closed
        ' and the wait screen, cursor and buttons are restored even on early exits.
        Try

            Select Case tabControl1.SelectedTab.Name
                Case tabPageInfo.Name
                    ' In standard mode no batch is started from the info tab; the Finally block
                    ' still runs.
                    If GlobalVars.glob_standard Then
                        Exit Sub
                    End If
                    berechenePersonOnScreen = False
                    ' SQLBestand of -1 or less means all Mandant rows are checked; otherwise only
                    ' those of that stock number.
                    If sqlServer.SQLBestand > -1 Then
                        cmdS = "Select bewertungsverfahren from Mandant where SQLBESTAND=" & sqlServer.SQLBestand & " AND not bewertungsverfahren is null and bewertungsverfahren<>''"
                    Else
                        cmdS = "Select bewertungsverfahren from Mandant WHERE not bewertungsverfahren is null and bewertungsverfahren<>''"
                    End If

                    mdsBackup = New clsMultiDS(cmdS, "Mandant", hpr5Conn, False, Nothing, True)
                    ' If at least one Mandant has a non-empty valuation method, the setup is
                    ' deferred and redone per person with that person's Mandant template inside
                    ' the loop; otherwise it is done once here, and a failed setup ends the sub.
                    If mdsBackup.dataTable("Mandant").Rows.Count > 0 Then
                        individualBWPersonenGruppen = True
                    Else
                        individualBWPersonenGruppen = False
                        If vma.initBerechnungsLauf(cachedAktVorlage.getCachedAktVorlage(), cachedAktVorlage) = False Then
                            Exit Sub
                        End If
                    End If

                    ' With no mandanten argument the list is filled from the person list view;
                    ' with one it is filled for those Mandant values.
                    If infoEbene = "Mandant" Then
                        If mandanten = "" Then
                            fillPnlInfo("lstviewPersonen", "")
                        Else
                            fillPnlInfo("Mandant", mandanten)
                        End If

                    End If

                Case tabMandant.Name
                    If GlobalVars.glob_standard Then
                        Exit Sub
                    End If
                    berechenePersonOnScreen = False
                    If sqlServer.SQLBestand > -1 Then
                        cmdS = "Select bewertungsverfahren from Mandant where SQLBESTAND=" & sqlServer.SQLBestand & " AND not bewertungsverfahren is null and bewertungsverfahren<>''"
                    Else
                        cmdS = "Select bewertungsverfahren from Mandant WHERE not bewertungsverfahren is null and bewertungsverfahren<>''"
                    End If

                    mdsBackup = New clsMultiDS(cmdS, "Mandant", hpr5Conn, False, Nothing, True)
                    If mdsBackup.dataTable("Mandant").Rows.Count > 0 Then
                        individualBWPersonenGruppen = True
                    Else
                        individualBWPersonenGruppen = False
                        If vma.initBerechnungsLauf(cachedAktVorlage.getCachedAktVorlage(), cachedAktVorlage) = False Then
                            Exit Sub
                        End If
                    End If
                    ' Deselection is allowed only while the code switches to the info tab, then
                    ' blocked again; the batch loop below then works on the freshly filled
                    ' lstInfo.
                    alllowTabControlDeselect = True
                    fillPnlInfo("Mandant", "")
                    ' listenstatus records that this list was built by a Mandant calculation.
                    listenstatus = "mandantberechnen"
                    tabControl1.SelectTab(tabPageInfo)
                    alllowTabControlDeselect = False

                Case tabPerson.Name
                    Try
                        ' EndEdit commits a pending cell edit in the reduction-factor grid, so
                        ' ScreenToMDS picks up the typed value.
                        grdKuerzungsFaktor.EndEdit()
                        ScreenWait(True, "")
                        berechenePersonOnScreen = True
                        ' A failed plausibility check of the master data stops the calculation
                        ' before anything is copied from the screen.
                        If plausi_stammdaten("Berechnen", frmBestandFunc.getVersorgungsArt(cmbVersorgungsart.Text, cmbPersonenGruppe.Text)) = False Then
                            Exit Sub
                        End If
                        ' Screen values must be in mdsPersonen before vma.berechnePerson reads
                        ' those tables.
                        ScreenToMDS()
                        lblStatus.Text = "Berechne"
                        Application.DoEvents()

                        individualBWPersonenGruppen = False
                        ' The setup uses the template of the person's own Mandant, taken from the
                        ' MID text box; a non-numeric value throws and is reported by the Catch
                        ' below.
                        If vma.initBerechnungsLauf(cachedAktVorlage.getAktVorlageMandant(CLng(txtPersonMID.Text)), cachedAktVorlage) = False Then
                            Exit Sub
                        End If
                        pvek = mdsPersonen.dataTable("PersErg2")
                        berechneRenteAbMitAnhebung(mdsPersonen.dataTable("Person").Rows(0)) 'berechnet alle Fälle bei denen in der Rentenausnahme eine Altersgrenze hochgesetzt wurde.

                        ' Only part-time and jubilee rows with persid greater than -1 are passed,
                        ' and vma does the calculation, unlike the batch, which calls the form's
                        ' own berechnePerson.
                        vma.berechnePerson(mdsPersonen.dataTable("Person").Rows(0), mdsPersonen.dataTable("PersDyn").Rows(0),
                                           mdsPersonen.dataTable("PersVek"), mdsPersonen.dataTable("PersErg"),
                                           mdsPersonen.dataTable("PersTW"), mdsPersonen.dataTable("PersTZ").Select("persid>-1"),
                                           mdsPersonen.dataTable("PersJub").Select("persid>-1"), mdsPersonen.dataTable("PersErgZinsen"),
                                           pvek, True, cachedAktVorlage)
                        fill_grdErgebnis()

                        '11.01.2018
                        fill_grdErgebnisKompakt(False)

                        If GlobalVars.glob_liquiditaet = True Then
                            buildGrdLiquiditaetTemporary(grdLiquiditaet)
                        End If
                        Dim strrg As String
                        ' The same calculation-basis string goes into the text, the Tag and the
                        ' tooltip, so all three stay identical.
                        strrg = frmBestandFunc.getRGString(mdsPersonen)
                        txtRechengrundlagen.Text = strrg
                        txtRechengrundlagen.Tag = strrg
                        ToolTip1.SetToolTip(txtRechengrundlagen, strrg)
                        zeile = mdsPersonen.dataTable("Person").Rows(0)
                        ' Concatenating with an empty string turns DBNull into an empty label text
                        ' instead of an exception.
                        lblErgebnisDatum.Text = zeile("Datum") & ""
                        lblStatus.Text = zeile("Status") & ""
                        lblFehlertext.Text = zeile("Fehlertext") & ""

                        Try
                            ' For NVO, the stored dynamic values are shown again after the
                            ' calculation; prefixing "0" turns an empty value into "0" before
                            ' rounding, and the inner Try blocks fall back to 0.
                            If isNVO Then
                                datZeile = mdsPersonen.dataTable("Persdyn").Rows(0)
                                txtArWert.Text = General.runden("0" & datZeile("arwert"), 2)
                                Try
                                    txtIrWert.Text = General.runden("0" & datZeile("irwert"), 2)
                                Catch
                                    txtIrWert.Text = 0
                                End Try
                                cmbIrWertArt.Text = datZeile("irwertart")
                                cmbHrWertArt.Text = datZeile("hrwertart")
                                Try
                                    txtHrWert.Text = General.runden("0" & datZeile("hrwert"), 2)
                                Catch
                                    txtHrWert.Text = 0
                                End Try
                                txtBemerkungen.Text = zeile("Bemerkungen") & ""
                            End If

                        Catch ex As Exception
                            MsgBox("Fehler in Zeile 14008: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                        End Try


                        ' The person on screen is flagged as changed after the calculation.
                        personIsDirty = True
                        If glob_Jubilaeum = True Then
                            If PJub IsNot Nothing Then
                                mdsBackup.Update("persErgZinsen")
                            End If

                            Try
                                fillPnlJub(mdsPersonen.dataTable("persjub"), cachedAktVorlage) 'fillpnlJub ist an mdsPersonen gebunden
                            Catch ex As Exception

                            End Try

                        End If


                        ' The person tab ends here, so the batch code below runs only for the info
                        ' and Mandant tabs.
                        Exit Sub
                    Catch ex As Exception
                        ScreenWait(False, "")
                        MsgBox("Fehler beim Berechnen: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Exit Sub
                    Finally
                    End Try

            End Select

            ' Bestand
            glob_break = False
            If Not isRemote Then

                ' Remote runs skip every status-bar, wait-screen and button update, here and in
                ' the Finally block.
                StatusStripInfo.Text = " " & "Berechne " & lstInfo.Items.Count & " " & "Personen"
                ScreenWait(True, "")

                btnInfoOk.Enabled = False
            End If

            If lstInfo.Items.Count > 20000 Then
                bigCalc = True
            Else
                bigCalc = False
            End If

            ' The format "HH" is the 24-hour clock, so a start at 14:05:09 shows as 14:05:09.
            Dim start_time As DateTime = Now
            lblDauer.Text = "Start: " & Format(start_time, "HH:mm:ss")

            'Berechnen
            If w1 = True Then
                ' One query loads all part-time rows and, when jubilee handling is on, all jubilee
                ' rows; later Select calls on tz2 and JubTab hand each person only their own rows.
                mdsBackup = New clsMultiDS("Select persid,jahr,faktor from PersTZ", "PersTZ", hpr5Conn, False, Nothing, True)
                tz2 = mdsBackup.dataTable("PersTz")
                If GlobalVars.glob_Jubilaeum Then
                    mdsBackup.Add("Select persid,jahr,Betrag,zins,Urlaub from PersJub", "PersJub", False, Nothing, True)
                    JubTab = mdsBackup.dataTable("persJub")
                End If
            End If

            ' The loop resumes at letzteBerechnetePerson, so a run stopped by the cancel flag
            ' continues from the person where it stopped.
            For Index = letzteBerechnetePerson To lstInfo.Items.Count - 1
                Try

                    ' The cancel flag is checked only at the start of each person, so a started
                    ' person is always finished and saved; the DoEvents calls in the loop let
                    ' pending UI messages run between persons.
                    If glob_break = True Then
                        Exit For
                    End If

                    ' Both error buffers are cleared so the list status of one person never shows
                    ' text left from the previous one.
                    buf_sd_fehler = ""
                    tATzZuBerechnen = False

                    infoBC = lstInfo.Items(Index)
                    itmLVItem2 = infoBC.SubItems("Status")

                    ' Items tagged "Berechnungsdetails" are skipped.
                    If infoBC.Tag <> "Berechnungsdetails" Then

                        If Not infoBC.SubItems("pid").Text Is Nothing Then
                            Try
                                itmLVItem2.Text = "Lade Daten..."
                                lstInfo.EnsureVisible(Index)

                            Catch ex2 As Exception

                            End Try
                            Application.DoEvents()

                            pid = infoBC.SubItems("pid").Text

                            'Daten
                            Try
                                ' Converting the id to Long and back leaves only digits before it
                                ' is put into the SQL text; a non-numeric id or a missing Person
                                ' row throws, and the item is marked and skipped.
                                pid = CLng(pid).ToString()
                                mdsBackup = New clsMultiDS("Select * from Person where id=" & pid, "Person", hpr5Conn, False, Nothing, True)
                                zeile = mdsBackup.dataTable("Person").Rows(0)
                            Catch ex As Exception
                                itmLVItem2.Text = "Fehler beim Holen der Daten: " & ex.Message
                                Continue For
                            End Try

                            Try

                                ' In extended simulation mode, persons whose status is already
                                ' "ok" (any letter case) are not calculated again.
                                If PrConst.isSimulationBWTab AndAlso PrConst.isSimulationBWTabErweitern AndAlso zeile("status").ToString().Equals("ok", StringComparison.CurrentCultureIgnoreCase) = True Then
                                    Continue For
                                End If
                                If individualBWPersonenGruppen = True Then
                                    ' The per-Mandant setup happens here when valuation methods
                                    ' are set per Mandant; a failed setup ends the whole batch,
                                    ' and the Finally block stores the current index for resuming.
                                    If vma.initBerechnungsLauf(cachedAktVorlage.getAktVorlageMandant(CLng(zeile("Mid"))), cachedAktVorlage) = False Then
                                        Exit Sub
                                    End If
                                End If
                                mdsBackup.Add("Select id,PersId,IrAbgekuerzt,ArNurAktiver,VwJN,VwWert,ArJN,ArWert,ArRenDynProz,ArhJN,ArhWert,ArhWertArt,IrJN,IrWert,IrWertArt,irhJN,IrhWert,IrhWertArt,HrJN,HrWert,HrWertArt,StgJN,StgWert,StgWertArt,ArStgJN,ArStg,ArStgWertArt,IrStgJN,IrStg,IrStgWertArt from PersDyn where PersId =" & pid, "PersDyn", False, Nothing, True)

                                ' Civil-service pensions load PersTW without the bwah and bwih
                                ' columns; prognosis and TORLALIN runs add pfaktor, and all
                                ' variants add the ATZ, twj and bh columns.
                                If zeile("versorgungsart") = "Beamtenversorgung" Then
                                    cmdS = "id,PersId,AlterAmST,Stichtag,Dezalter,twg,bwg,bwa,bwi,bwh,bwsg,isANW,Rechenzins,Rechenzins2,twg2,bwg2"
                                Else
                                    cmdS = "id,PersId,AlterAmST,Stichtag,Dezalter,twg,bwg,bwa,bwah,bwi,bwih,bwh,bwsg,isANW,Rechenzins,Rechenzins2,twg2,bwg2"
                                End If
                                If glob_prognose Or TORLALINVersion Then
                                    cmdS = cmdS & ",pfaktor"
                                End If
                                cmdS = cmdS & ",atz,atzerfrckstd,atzaufstck,atzeinmalaufw"
                                cmdS = cmdS & ",twj"
                                cmdS = cmdS & ",bhv,bhh,bht"
                                mdsBackup.Add("Select " & cmdS & " from PersTW where PersId =" & pid, "PersTW", False, Nothing, True)
                                ' TOP 1 limits PersErg and PersErg2 to at most one row per person,
                                ' and that row is the one updated later.
                                mdsBackup.Add("Select TOP 1 * from PersErg where PersId =" & pid, "PersErg", False, Nothing, True)
                                mdsBackup.Add("Select TOP 1 * from PersErg2 where PersId =" & pid, "PersErg2", False, Nothing, True)
                                'Verfeinern (Altersversorgung nicht Berechnen usw)
                                If (zeile("Personengruppe") & "") = "" Then 'Keine Perssonengruppe angegeben -> fehler
                                    buf_sd_status = "Fehler: Keine Personengruppe angegeben"
                                    zeile("Status") = "Fehler"
                                    zeile("Datum") = Now
                                    zeile("Fehlertext") = "Keine Personengruppe angegeben"
                                Else
                                    tb = Nothing
                                    stPersVek = Nothing

                                    perszinsen = False
                                    PJub = Nothing
                                    Try
                                        'nur 1 mal ausführen, da  nun Vektortabelle statt Sortliste
                                        'Vektoren
                                        Select Case zeile("personengruppe").ToString
                                            Case "Aktive(r)" : GoTo aktBer
                                            Case "ehem. Aktive(r)" : GoTo aktBer
                                            Case "Beamte auf Zeit" : GoTo aktBer
                                            Case Else : GoTo naktBer
                                        End Select
aktBer:
                                        inPersGrAktive = True
                                        mdsBackup.Add("Select * from PersVek where PersId =" & pid, "PersVek", False, Nothing, True)
                                        pvek = mdsBackup.dataTable("PersVek")
                                        If w1 = False Then
                                            mdsBackup.Add("Select * from PersJub where PersId =" & pid, "PersJub", False, Nothing, True)
                                            mdsBackup.Add("Select * from PersTZ where PersId =" & pid, "PersTZ", False, Nothing, True)
                                        End If
                                        If w1 Then
                                            ' tz2 holds every person's part-time rows, so
                                            ' filtering by PersId keeps only this person's rows.
                                            tb = tz2.Select("PersId = " & pid)
                                        Else
                                            tb = mdsBackup.dataTable("PersTZ").Select("Persid>-1")
                                        End If
                                        ' Jubilee interest rows are handled only for "Aktive(r)";
                                        ' for the other active groups, existing PersErgZinsen rows
                                        ' of the person are deleted.
                                        If GlobalVars.glob_Jubilaeum Then
                                            If zeile("personengruppe").ToString = "Aktive(r)" Then
                                                If w1 Then
                                                    stPersVek = JubTab.Select("PersId =" & pid)
                                                Else
                                                    stPersVek = mdsBackup.dataTable("PersJub").Select("Persid>-1")
                                                End If
                                                perszinsen = False
                                                ' With rule "N", interest rows are loaded only if
                                                ' the person has jubilee rows; without them, old
                                                ' interest rows are deleted. With "I" or "V", they
                                                ' are always loaded. Any other value leaves PJub as
                                                ' Nothing and perszinsen False, so nothing is saved
                                                ' for it.
                                                Select Case rgJubiAllg
                                                    Case "N"
                                                        If stPersVek.Length > 0 Then
                                                            perszinsen = True
                                                            mdsBackup.Add("Select * from PersErgZinsen where PersId =" & pid, "PersErgZinsen", False, Nothing, True)
                                                            PJub = mdsBackup.dataTable("persErgZinsen")
                                                        Else
                                                            hpr5Conn.CallSQL("DELETE FROM PersErgZinsen where PersId =" & pid, True, True)
                                                        End If
                                                    Case "I", "V"
                                                        perszinsen = True
                                                        mdsBackup.Add("Select * from PersErgZinsen where PersId =" & pid, "PersErgZinsen", False, Nothing, True)
                                                        PJub = mdsBackup.dataTable("persErgZinsen")
                                                End Select
                                            Else
                                                hpr5Conn.CallSQL("DELETE FROM PersErgZinsen where PersId =" & pid, True, True)
                                            End If
                                        End If
                                        GoTo weiter
naktBer:
                                        inPersGrAktive = False
                                        pvek = Nothing
                                        tb = Nothing
                                        stPersVek = Nothing
weiter:
                                    Catch ex As Exception ' Vek
                                        If itmLVItem2 IsNot Nothing Then
                                            itmLVItem2.Text = "Fehler: " & ex.Message
                                        End If
                                        buf_sd_status = "F1:" & ex.Message
                                        zeile("Status") = "Fehler"
                                        zeile("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            zeile("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            zeile("Fehlertext") = buf_sd_status
                                        End If

                                        GoTo naechsteStufe
                                    End Try
                                    Try
                                        ' A person without a PersDyn row gets a new one, filled
                                        ' from the Person row by fillDynRow and added to the
                                        ' table, so berechnePerson always receives a dynamic row.
                                        If mdsBackup.dataTable("PersDyn").Rows.Count = 0 Then
                                            datZeile = mdsBackup.dataTable("PersDyn").NewRow
                                            datZeile("PersId") = pid
                                            fillDynRow(zeile, datZeile)  '01.10.2013'23.1.2007 
                                            mdsBackup.dataTable("PersDyn").Rows.Add(datZeile)
                                        Else
                                            datZeile = mdsBackup.dataTable("PersDyn").Rows(0)
                                        End If
                                    Catch ex As Exception ' Dyn
                                        If itmLVItem2 IsNot Nothing Then
                                            itmLVItem2.Text = "Fehler: " & ex.Message
                                        End If
                                        buf_sd_status = "F2:" & ex.Message
                                        zeile("Status") = "Fehler"
                                        zeile("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            zeile("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            zeile("Fehlertext") = buf_sd_status
                                        End If

                                        GoTo naechsteStufe
                                    End Try
                                    Try
                                        erg = mdsBackup.dataTable("PersErg")

                                        tw2 = mdsBackup.dataTable("PersTW")
                                        If inPersGrAktive = True Then
                                            If pvek.Rows.Count = 0 Then
                                                statusatzberechnung = True
                                            Else
                                                statusatzberechnung = False
                                            End If
                                        End If

                                        ' No existing PersTW row means the results will be new
                                        ' rows; on SQL Server 10 these are then written with the
                                        ' bulk insert instead of Update.
                                        If tw2.Rows.Count = 0 Then
                                            tATzZuBerechnen = True
                                        Else
                                            tATzZuBerechnen = False
                                        End If
                                    Catch ex As Exception  'ATZ
                                        If itmLVItem2 IsNot Nothing Then
                                            itmLVItem2.Text = "Fehler: " & ex.Message
                                        End If
                                        buf_sd_status = "F3:" & ex.Message
                                        zeile("Status") = "Fehler"
                                        zeile("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            zeile("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            zeile("Fehlertext") = buf_sd_status
                                        End If
                                        GoTo naechsteStufe
                                    End Try
                                    Try
                                        itmLVItem2.Text = "Berechne..."
                                        Application.DoEvents()

                                        Dim midForBundesland As Integer

                                        ' The person's Mandant is read again by id so
                                        ' getBundesland gets that Mandant's row; the personal
                                        ' Stichtag, or PrConst.defStichtag, is passed along with
                                        ' it.
                                        midForBundesland = CInt(hpr5Conn.CallSQL("SELECT MID FROM Person WHERE id=" & pid, True, False))

                                        Dim bundeslandDS As New clsMultiDS("SELECT Mandant.* FROM Mandant WHERE ID=" & midForBundesland, "Mandant", hpr5Conn, False, Nothing, False)
                                        '10.12.2018 die Bundeslandberechnung muss aufgrund des persönlichen Stichtages verschoben werden.
                                        '27.12.2019 Stichtag 01.01.2012 Bayern

                                        getBundesland(bundeslandDS, getDrRGa("Stichtag", PrConst.defStichtag)) 'Person.row 30.11.2016

                                        ' The tables passed in are the same objects saved back
                                        ' after the calculation, so what berechnePerson leaves in
                                        ' them is what reaches the database.
                                        berechnePerson(zeile, datZeile, pvek, erg, tw2, tb, stPersVek, PJub, mdsBackup.dataTable("PersErg2"), False, cachedAktVorlage)

                                        itmLVItem2.Text = "Speichern..."
                                    Catch ex As Exception
                                        ' A calculation error is kept on the Person row only; the
                                        ' list status shows it later through buf_sd_status.
                                        buf_sd_status = "Fehler beim Berechnen: " & ex.Message
                                        zeile("Status") = "Fehler"
                                        zeile("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            zeile("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            zeile("Fehlertext") = buf_sd_status
                                        End If
                                    End Try
                                End If 'Keine Personengruppe angegeben -> fehler
naechsteStufe:
                                ' EndEdit commits the pending changes of the Person row before
                                ' mdsBackup.Update writes it.
                                zeile.EndEdit()
                            Catch ex As Exception
                                ' An error outside the inner handlers, for example a failing query
                                ' for group data, is marked as F4 and the person is still saved
                                ' below.
                                itmLVItem2.Text = "Fehler " & ex.Message
                                buf_sd_status = "F4: " & ex.Message
                                zeile("Status") = "Fehler"
                                zeile("Datum") = Now
                                If buf_sd_status.Length > 100 Then
                                    zeile("Fehlertext") = buf_sd_status.Substring(0, 99)
                                Else
                                    zeile("Fehlertext") = buf_sd_status
                                End If
                            End Try

                            ' Saving runs after every path above, including errors, so status,
                            ' date and error text of each person always reach the Person table
                            ' unless saving itself fails.
                            Try
                                Application.DoEvents()
                                If GlobalVars.glob_liquiditaet = True Then
                                    speicherePersLiq(CInt(zeile("id")), liqJahre)
                                End If

                                mdsBackup.Update("Person")

                                If hpr5Conn.server = HPRDB.serverTyp.SQLServer10 And tATzZuBerechnen = True Then
                                    mdsBackup.SQLSERVERsaveMultipleInsert(tw2, True, DateTime.MinValue, -1)
                                Else
                                    mdsBackup.Update("PersTW")
                                End If
                                mdsBackup.Update("PersErg2") 'Eindeutig, aber Fehler wegen SQL??!! 27.2.2008
                                ' PersDyn is written only when buf_arstartwert is 0, or for an
                                ' active person under civil-service rules.
                                If buf_arstartwert = 0 Or (inPersGrAktive And buf_sd_versregel = "Beamtenversorgung") Then
                                    mdsBackup.Update("PersDyn")
                                End If
                                mdsBackup.Update("PersErg")
                                If GlobalVars.glob_Jubilaeum = True Then
                                    If perszinsen = True Then
                                        mdsBackup.Update("persErgZinsen")
                                    End If

                                End If
                                ' After a successful save, the list item shows the status and
                                ' error text left by the calculation.
                                itmLVItem2.Text = buf_sd_status & " " & buf_sd_fehler
                                Try
                                    If isRemote = False Then
                                        ' Refreshing the person list is skipped in remote runs,
                                        ' and its errors never count as a save failure.
                                        aktualisierePersListe(zeile("id"), infoBC)
                                    End If
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception
                                ' A save failure is shown on that list item only; the loop goes on
                                ' with the next person.
                                itmLVItem2.Text = "Fehler beim Speichern " & ex.Message
                            End Try
                        Else
                            itmLVItem2.Text = "Fehler: Person nicht gefunden"

                        End If
                    End If
                Catch ex As Exception
                    ' Any other error of a person ends up on that item's status, and the loop
                    ' carries on.
                    If itmLVItem2 IsNot Nothing Then
                        itmLVItem2.Text = "Fehler: " & ex.Message
                    End If
                End Try
            Next 'For Personen berechnen

            Dim end_time As DateTime = Now
            Dim iDauerSekunden, iDauerStunden, iDauerMinuten, iDauerSek As Integer
            ' The elapsed seconds are split into hours, minutes and seconds; for example 3725
            ' seconds give 1 hour, leaving 125, then 2 minutes and 5 seconds, shown as "Dauer:
            ' 1:2:05", with only the seconds padded to two digits.
            iDauerSekunden = CInt(DateDiff(DateInterval.Second, start_time, end_time))

            iDauerStunden = Math.Floor(iDauerSekunden / (60 * 60))
            iDauerSekunden = iDauerSekunden - (iDauerStunden * (60 * 60))
            iDauerMinuten = Math.Floor(iDauerSekunden / (60))
            iDauerSek = iDauerSekunden - (iDauerMinuten * (60))

            lblDauer.Text = "Dauer: " & iDauerStunden & ":" & iDauerMinuten & ":" & Format(iDauerSek, "00")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 15580: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        Finally
            Try
                If Not isRemote Then
                    ' The resume position is kept only for batch runs started from the info or
                    ' Mandant tab.
                    If tabControl1.SelectedTab.Name <> tabPerson.Name Then
                        addInfoBerechnungsDetails(lstInfo)
                        ' After a complete loop Index is one past the last item, so the resume
                        ' position goes back to 0 and Fortsetzen is disabled; after a cancel,
                        ' Index is the first person not calculated and Fortsetzen is enabled.
                        If Index = lstInfo.Items.Count Then
                            letzteBerechnetePerson = 0
                            btnInfoFortsetzen.Enabled = False
                        Else
                            letzteBerechnetePerson = Index
                            btnInfoFortsetzen.Enabled = True
                        End If
                    End If
                End If
                ' The calculation run is closed before the connections, and each connection is
                ' closed only if it is still open; hpr5db2Conn may be Nothing.
                vma.closeBerechnung()
                If hpr5Conn.isClosed = False Then
                    hpr5Conn.CloseConn()
                End If

                If hprhnConn.isClosed = False Then
                    hprhnConn.CloseConn()
                End If

                If Not hpr5db2Conn Is Nothing Then
                    If hpr5db2Conn.isClosed = False Then
                        hpr5db2Conn.CloseConn()
                    End If
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 13623: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
            ' closeConn runs outside the Try, so it is still called when closing one of the
            ' connections above fails.
            closeConn()
            Try
                GC.Collect()
            Catch ex As Exception

            End Try


            If Not isRemote Then
                ' Setting the cancel flag after the run leaves it set until the next batch clears
                ' it before its loop.
                glob_break = True
                ScreenWait(False, "")
                btnInfoAbbrechen.Enabled = True
                btnInfoOk.Enabled = True
                Me.Cursor = Cursors.Default

                'Listen
                Try
                    ' The missing Landesbesoldung licence dialog appears only when the marker
                    ' holds text other than "X" and not in ATZ-only mode; setting the marker to
                    ' "X" keeps later runs from showing it while it stays "X".
                    If noLic4Landesbesoldung.Length > 0 AndAlso noLic4Landesbesoldung <> "X" AndAlso glob_NurAtz = False Then
                        Dim f As New frmLandesBesoldungFehlt
                        f.ShowDialog()
                        f.Dispose()
                        noLic4Landesbesoldung = "X"
                    End If
                    ' The building blocks opened at the start of a TORLALIN run are released here.
                    bssTORLALIN.mdsBausteine = Nothing
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 13646: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

                End Try

            End If

        End Try
    End Sub

End Class
