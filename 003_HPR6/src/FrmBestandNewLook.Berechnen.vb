' Runs the pension calculation from the main screen: either for the one person on the person-data
' tab, or as a resumable batch over the persons in the info list. Each batch row is handled the
' same way: the person and the related PersDyn, PersTW, PersErg, PersErg2, PersVek, TZ, jubilee
' and interest rows are loaded, handed to vma.berechnePerson with the shared cache, and written
' back table by table. The method keeps its resume position in letzteBerechnetePerson and honours
' glob_break for cancelling. A single Finally block restores the screen and closes every
' connection, even when a branch leaves early with Exit Sub.
#Region "Imports"

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource

Imports Microsoft.Win32

#End Region

''' <summary>
''' Hauptscreen der HPR-Anwendung. Interaktions-Punkt für fast alle Form-Aufrufe
''' </summary>
''' <remarks></remarks>
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The selected tab decides the mode: the info and Mandant tabs fall through to the batch loop
    ''' over lstInfo, while the person-data tab calculates only the on-screen person and returns.
    ''' </summary>
    Friend Sub berechnen()
        ' A single cache instance serves every template lookup and is passed to each
        ' initBerechnungsLauf and berechnePerson call in this run.
        Dim cache As New HPR6.cache

        Dim mdsPers As clsMultiDS

        Dim oPersTZ As DataTable = Nothing
        Dim oPersJub As DataTable = Nothing

        Dim oPersErg As DataTable
        Dim oPersErg2 As DataTable
        Dim oPersDyn As DataRow
        Dim oPersVek As DataTable = Nothing
        Dim oPersTW As DataTable = Nothing
        Dim oPersErgZinsen As DataTable = Nothing

        ' Declared outside the loop so the Finally block can read where the loop stopped and store
        ' it as the resume position.
        Dim i As Integer = letzteBerechnetePerson
        Dim Verstrichen As Integer
        Dim sql As String
        Dim lvItem As ListViewItem
        Dim oStatus As ListViewItem.ListViewSubItem = Nothing
        Dim oPerson As DataRow
        Dim AktVorlage As String
        ' While True, the PersTZ and PersJub rows for all persons are read once before the loop
        ' and filtered per person in memory; while False, each person's rows are queried one by
        ' one.
        Dim ersteBerechnung As Boolean = True

        Dim PersID As String
        Dim PersIdList() As DataRow
        Dim PersIdListDyn() As DataRow
        ' True only for the active groups, whose PersVek rows were loaded; it also takes part in
        ' the decision to save PersDyn.
        Dim HasPersGrenzSchaeden As Boolean = False
        ' Reset for each person, and set only when PersErgZinsen was loaded, so that table is
        ' saved only when it actually holds this person's rows.
        Dim HasPersZinsenAuszahlen As Boolean = False
        ' True when at least one Mandant has a bewertungsverfahren; the calculation template is
        ' then set up again for each person's own Mandant instead of once per run.
        Dim hasBWMandant As Boolean
        ' True when no PersTW row existed for the person before calculation; it chooses the save
        ' path for PersTW.
        Dim HasTWPersonengruppe As Boolean

        Dim iStd As Integer
        Dim iMin As Integer
        Dim iSek As Integer

        Dim dtStart As DateTime
        Dim dtEnd As DateTime

        ' This exit comes before the cursor and buttons are changed, so there is nothing to
        ' restore.
        If hpr5Conn Is Nothing Then
            Exit Sub
        End If

        ' The ATZ check applies only to the batch tabs; the person-data tab may calculate while
        ' the ATZ screen is on.
        If Me.tbcRG.SelectedTab.Name <> tabPersonenDaten.Name Then
            If vma.isInterimATZ Then
                MsgBox("Schalten Sie bitte zuvor den ATZ Bildschirm aus", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor

        btnInfoOk.Enabled = False

        ' Moves the focus and lets queued window messages run before the long work starts; any
        ' failure here is ignored.
        Try
            Me.txtPersonName.Focus()
            Application.DoEvents()
        Catch ex As Exception
        End Try

        If PrConst.TORLALINVersion Then
            bssTORLALIN.openBausteineMDS(hpr5Conn)

        End If

        ' Run-level state is reset before any branch, so nothing is carried over from a previous
        ' run.
        vma.initBerechnungsLaufCache()
        rechengrundlagen.resetBewertungsverfahren()

        ' Any Exit Sub inside this Try still runs the Finally block, which resets the cursor and
        ' buttons and closes the connections.
        Try

            Select Case Me.tbcRG.SelectedTab.Name

                Case tabPageInfo.Name

                    If glob_standard Then
                        Exit Sub
                    End If

                    berechenePersonOnScreen = False

                    ' Bestimme AktVorlagenIDListe zum aktuellen Mandanten
                    ' Wenn Liste leer => berechne den ganzen Mandanten

                    If sqlServer.SQLBestand > -1 Then
                        ' With SQLBestand set (greater than -1), only Mandants of that stock are
                        ' checked for a bewertungsverfahren; otherwise all Mandants are checked.
                        sql = "Select bewertungsverfahren from Mandant where SQLBESTAND=" & sqlServer.SQLBestand & " AND not bewertungsverfahren is null and bewertungsverfahren<>''"

                    Else
                        sql = "Select bewertungsverfahren from Mandant WHERE not bewertungsverfahren is null and bewertungsverfahren<>''"

                    End If

                    mdsPers = New clsMultiDS(sql, "Mandant", hpr5Conn, False, Nothing, True)
                    ' Any such row switches to per-person template setup inside the loop; with
                    ' none, the run is set up once here from the cached template.
                    If mdsPers.DataTable("Mandant").Rows.Count > 0 Then
                        hasBWMandant = True
                    Else
                        hasBWMandant = False

                        ' If setup fails, the method stops before any person is touched.
                        If Not vma.initBerechnungsLauf(cache.getCachedAktVorlage, cache) Then
                            Exit Sub
                        End If

                    End If

                    ' The person list is redrawn only when the info panel shows the Mandant level.
                    If infoEbene = "Mandant" Then
                        fillPnlInfo("lstviewPersonen")
                    End If

                ' Same template check as the info tab, after which the Mandant's persons are put
                ' into the info list and the view switches to the info tab.
                Case tabMandant.Name

                    If glob_standard Then
                        Exit Sub
                    End If

                    berechenePersonOnScreen = False

                    ' Bestimme AktVorlagenIDListe zum aktuellen Mandanten
                    ' Wenn Liste leer => berechne den ganzen Mandanten
                    If sqlServer.SQLBestand > -1 Then
                        sql = "Select bewertungsverfahren from Mandant where SQLBESTAND=" & sqlServer.SQLBestand & " AND not bewertungsverfahren is null and bewertungsverfahren<>''"

                    Else
                        sql = "Select bewertungsverfahren from Mandant WHERE not bewertungsverfahren is null and bewertungsverfahren<>''"

                    End If

                    mdsPers = New clsMultiDS(sql, "Mandant", hpr5Conn, False, Nothing, True)

                    If mdsPers.DataTable("Mandant").Rows.Count > 0 Then
                        hasBWMandant = True
                    Else
                        hasBWMandant = False

                        If Not vma.initBerechnungsLauf(cache.getCachedAktVorlage, cache) Then
                            Exit Sub
                        End If

                    End If

                    ' The flag is raised only around SelectTab, so this programmatic tab change is
                    ' let through while a user change would not be.
                    alllowTabControlDeselect = True
                    fillPnlInfo("Mandant")
                    listenstatus = "mandantberechnen"

                    tbcRG.SelectTab(tabPageInfo)
                    alllowTabControlDeselect = False


                Case tabPersonenDaten.Name

                    '======================================================================================
                    '================================= Berechnen vom Stammdaten Screen   ===========================
                    '======================================================================================

                    Try

                        ' Commits a pending cell edit in the reduction-factor grid so ScreenToMDS
                        ' picks it up.
                        grdKuerzungsFaktor.EndEdit()

                        ScreenWait(True, "")

                        berechenePersonOnScreen = True

                        ' A failed plausibility check ends the method; the Finally block then
                        ' clears the wait screen.
                        If Not plausi_stammdaten("Berechnen", getVersorgungsArt(cmbVersorgungsart.Text, cmbPersonenGruppe.Text)) Then
                            Exit Sub
                        End If

                        ' Screen values are copied into mdsPersonen first, because the calculation
                        ' reads only the data set.
                        ScreenToMDS()

                        lblStatus.Text = "Berechne"

                        Application.DoEvents()

                        ' The template is looked up from the Mandant id in txtPersonMID; a
                        ' non-numeric value throws inside CLng and is shown by the catch below.
                        AktVorlage = cache.getAktVorlageMandant(CLng(Me.txtPersonMID.Text))

                        hasBWMandant = False

                        If Not vma.initBerechnungsLauf(AktVorlage, cache) Then
                            Exit Sub
                        End If

                        ' The screen mode passes True where the batch passes False, and filters TZ
                        ' and jubilee rows with persid>-1 instead of by person id.
                        oPersErg2 = mdsPersonen.DataTable("PersErg2")
                        'hier Rentenanhebung berechnen
                        berechneRenteAbMitAnhebung(Me.mdsPersonen.DataTable("Person").Rows(0))
                        ' berechne
                        vma.berechnePerson(Me.mdsPersonen.DataTable("Person").Rows(0), Me.mdsPersonen.DataTable("PersDyn").Rows(0), _
                                                                Me.mdsPersonen.DataTable("PersVek"), Me.mdsPersonen.DataTable("PersErg"), _
                                                                Me.mdsPersonen.DataTable("PersTW"), Me.mdsPersonen.DataTable("PersTZ").Select("persid>-1"), Me.mdsPersonen.DataTable("PersJub").Select("persid>-1") _
                                                                , Me.mdsPersonen.DataTable("PersErgZinsen"), oPersErg2, True, cache)

                        ' Both result grids, the full one and the short one, are refilled from the
                        ' data set that was just calculated.
                        fill_grid(Me.grdErgebnis, False)
                        fill_grid(Me.grdErgebnisKurz, True)


                        ' Text and Tag get the same string; Tag keeps the value that was shown.
                        Me.txtRechengrundlagen.Text = getRGString(Me.mdsPersonen)
                        Me.txtRechengrundlagen.Tag = getRGString(Me.mdsPersonen)

                        oPerson = Me.mdsPersonen.DataTable("Person").Rows(0)

                        Me.lblErgebnisDatum.Text = oPerson.Item("Datum") & ""
                        Me.lblStatus.Text = oPerson.Item("Status") & ""
                        Me.lblFehlertext.Text = oPerson.Item("Fehlertext") & ""

                        Try
                            ' In NVO mode the dynamic values are shown rounded to two places;
                            ' putting "0" in front turns a null or empty field into "0" before
                            ' rounding.
                            If TORLALIN.isNVO Then
                                oPersDyn = Me.mdsPersonen.DataTable("Persdyn").Rows(0)
                                Me.txtArWert.Text = General.runden("0" & oPersDyn!arwert, 2)
                                Try
                                    ' A value that cannot be rounded shows as 0 here, and the same
                                    ' holds for hrwert.
                                    Me.txtIrWert.Text = General.runden("0" & oPersDyn!irwert, 2)
                                Catch exirwert As Exception
                                    Me.txtIrWert.Text = 0
                                End Try

                                Me.cmbIrWertArt.Text = oPersDyn!irwertart
                                Me.cmbHrWertArt.Text = oPersDyn!hrwertart
                                Try
                                    Me.txtHrWert.Text = General.runden("0" & oPersDyn!hrwert, 2)
                                Catch exhrwert As Exception
                                    Me.txtHrWert.Text = 0
                                End Try

                                Me.txtBemerkungen.Text = oPerson.Item("Bemerkungen") & ""
                            End If
                        Catch ex As Exception
                            MsgBox("Fehler in Zeile 14008: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                        End Try

                        ' Marks the on-screen person as changed; this branch does not save.
                        personIsDirty = True

                        If Glob_Jubilaeum Then
                            Try
                                ' Errors while filling the jubilee panel are ignored, so the
                                ' calculated result stays on screen.
                                fillPnlJub(mdsPersonen.DataTable("persjub"), cache)

                            Catch ex As Exception
                            End Try
                        End If

                    Catch ex As Exception
                        ScreenWait(False, "")
                        MsgBox("Fehler beim Berechnen: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

                    Finally

                    End Try

                    ' The person tab never reaches the batch loop below.
                    Exit Sub
            End Select

            '--------------

            glob_break = False

            ' In remote mode the status strip, wait screen and buttons are left alone.
            If PrAllg.isRemote = False Then

                StatusStripInfo.Text = " Berechne " & Me.lstInfo.Items.Count & " Personen"

                ScreenWait(True, "")

                btnInfoOk.Enabled = False
            End If
            '---------------

            dtStart = Now

            ' "HH" is the 24-hour clock, so 14:05:00 shows as 14:05:00.
            lblDauer.Text = "Start: " & Format(dtStart, "HH:mm:ss")

            ' Loads the TZ factors, and the jubilee rows when Glob_Jubilaeum is set, for all
            ' persons in one query each; the rows for each person are then taken with Select on
            ' PersId.
            If ersteBerechnung Then
                mdsPers = New clsMultiDS("Select persid,jahr,faktor from PersTZ", "PersTZ", hpr5Conn, False, Nothing, True)

                oPersTZ = mdsPers.DataTable("PersTz")

                If Glob_Jubilaeum Then
                    mdsPers.Add("Select persid,jahr,Betrag,zins,Urlaub from PersJub", "PersJub", False, Nothing, True)
                    oPersJub = mdsPers.DataTable("persJub")

                End If

            End If


            ' Starting at letzteBerechnetePerson lets a cancelled or interrupted batch resume at
            ' the person it stopped on.
            For i = letzteBerechnetePerson To lstInfo.Items.Count - 1

                Try

                    ' glob_break is checked once per person, so a cancel takes effect before the
                    ' next person and i stays on that unprocessed index.
                    If glob_break Then
                        Exit For
                    End If

                    vmb.buf_sd_fehler = ""

                    lvItem = lstInfo.Items.Item(i)

                    oStatus = lvItem.SubItems.Item("Status")

                    ' Skips the summary row that addInfoBerechnungsDetails appends to the list.
                    If lvItem.Tag <> "Berechnungsdetails" Then

                        If Not lvItem.SubItems.Item("pid").Text Is Nothing Then
                            Try
                                oStatus.Text = "Lade Daten..."
                                lstInfo.EnsureVisible(i)
                            Catch
                            End Try
                            Application.DoEvents()



                            PersID = lvItem.SubItems.Item("pid").Text


                            Try
                                ' CLng then CStr turns the pid text into plain digits before it
                                ' goes into the SQL, e.g. " 42" becomes "42"; a non-numeric pid,
                                ' or no matching Person row (Rows(0) throws), shows as a load
                                ' error and the loop moves on.
                                PersID = CStr(CLng(PersID))
                                mdsPers = New clsMultiDS("Select * from Person where id=" & PersID, "Person", hpr5Conn, False, Nothing, True)
                                oPerson = mdsPers.DataTable("Person").Rows(0)


                            Catch ex As Exception
                                oStatus.Text = "Fehler beim Holen der Daten: " & ex.Message
                                Continue For

                            End Try


                            Try
                                ' In extended simulation mode, persons whose status is already OK
                                ' (any casing) are skipped and not recalculated.
                                If PrConst.isSimulationBWTab AndAlso PrConst.isSimulationBWTabErweitern Then
                                    If oPerson.Item("status").ToString.Equals("OK", StringComparison.CurrentCultureIgnoreCase) Then
                                        Continue For
                                    End If
                                End If

                                ' With per-Mandant templates, a failed setup ends the whole run;
                                ' the Finally block then saves i as the resume position.
                                If hasBWMandant Then
                                    AktVorlage = cache.getAktVorlageMandant(CLng(oPerson.Item("Mid")))

                                    If Not vma.initBerechnungsLauf(AktVorlage, cache) Then
                                        Exit Sub
                                    End If
                                End If

                                ' Every table added later lives in the same mdsPers set as the
                                ' Person row, so the updates after calculation write them
                                ' together.
                                mdsPers.Add("Select id,PersId,IrAbgekuerzt,ArNurAktiver,VwJN,VwWert,ArJN,ArWert,ArRenDynProz,ArhJN,ArhWert,ArhWertArt,IrJN,IrWert,IrWertArt,irhJN,IrhWert,IrhWertArt,HrJN,HrWert,HrWertArt,StgJN,StgWert,StgWertArt,ArStgJN,ArStg,ArStgWertArt,IrStgJN,IrStg,IrStgWertArt from PersDyn where PersId =" & PersID, "PersDyn", False, Nothing, True)
                                ' For Beamtenversorgung the PersTW query leaves out bwah and bwih;
                                ' all other types read them.
                                If oPerson.Item("versorgungsart") = "Beamtenversorgung" Then
                                    sql = "id,PersId,AlterAmST,Stichtag,Dezalter,twg,bwg,bwa,bwi,bwh,bwsg,isANW,Rechenzins,twg2,bwg2"
                                Else
                                    sql = "id,PersId,AlterAmST,Stichtag,Dezalter,twg,bwg,bwa,bwah,bwi,bwih,bwh,bwsg,isANW,Rechenzins,twg2,bwg2"
                                End If

                                ' pfaktor is read only for forecasting or the TORLALIN version.
                                If Glob_prognose Or PrConst.TORLALINVersion Then
                                    sql = sql & ",pfaktor"
                                End If

                                sql = sql & ",atz,atzerfrckstd,atzaufstck,atzeinmalaufw"
                                sql = sql & ",twj"
                                sql = sql & ",bhv,bhh,bht"


                                mdsPers.Add("Select " & sql & " from PersTW where PersId =" & PersID, "PersTW", False, Nothing, True)
                                HasTWPersonengruppe = False

                                ' At most one existing PersErg and one PersErg2 row is loaded for
                                ' each person.
                                mdsPers.Add("Select TOP 1 * from PersErg where PersId =" & PersID, "PersErg", False, Nothing, True)
                                mdsPers.Add("Select TOP 1 * from PersErg2 where PersId =" & PersID, "PersErg2", False, Nothing, True)

                                ' Without a Personengruppe the person is marked as failed and not
                                ' calculated, but still goes through EndEdit and the save block
                                ' below, so the error status is stored.
                                If oPerson.Item("Personengruppe") & "" = "" Then
                                    buf_sd_status = "Fehler: Keine Personengruppe angegeben"
                                    oPerson.Item("Status") = "Fehler"
                                    oPerson.Item("Datum") = Now
                                    oPerson.Item("Fehlertext") = "Keine Personengruppe angegeben"

                                Else

                                    ' These per-person references are cleared so values from the
                                    ' previous person cannot reach berechnePerson.
                                    PersIdList = Nothing
                                    PersIdListDyn = Nothing
                                    HasPersZinsenAuszahlen = False
                                    oPersErgZinsen = Nothing
                                    Try


                                        Select Case oPerson.Item("personengruppe").ToString

                                            ' Only these three groups get PersVek and TZ data; all
                                            ' other groups are calculated with Nothing for both.
                                            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"

                                                HasPersGrenzSchaeden = True

                                                mdsPers.Add("Select * from PersVek where PersId =" & PersID, "PersVek", False, Nothing, True)
                                                oPersVek = mdsPers.DataTable("PersVek")
                                                If Not ersteBerechnung Then
                                                    mdsPers.Add("Select * from PersJub where PersId =" & PersID, "PersJub", False, Nothing, True)
                                                    mdsPers.Add("Select * from PersTZ where PersId =" & PersID, "PersTZ", False, Nothing, True)
                                                End If

                                                ' TZ rows come from the bulk table while
                                                ' ersteBerechnung is set, otherwise from the
                                                ' per-person PersTZ query added just above.
                                                If ersteBerechnung Then
                                                    PersIdList = oPersTZ.Select("PersId = " & PersID)

                                                Else
                                                    PersIdList = mdsPers.DataTable("PersTZ").Select("Persid>-1")

                                                End If

                                                ' Jubilee data is used only for Aktive(r); for every
                                                ' other group in this branch, stored interest
                                                ' results are deleted.
                                                If Glob_Jubilaeum Then

                                                    Select Case oPerson.Item("personengruppe").ToString
                                                        Case "Aktive(r)"

                                                            If ersteBerechnung Then
                                                                PersIdListDyn = oPersJub.Select("PersId =" & PersID)
                                                            Else
                                                                PersIdListDyn = mdsPers.DataTable("PersJub").Select("Persid>-1")
                                                            End If

                                                            HasPersZinsenAuszahlen = False

                                                            Select Case rgJubiAllg
                                                                ' Under rule N, interest is kept only if the person
                                                                ' has jubilee rows; with none, the stored
                                                                ' PersErgZinsen rows are deleted straight away.
                                                                Case "N"
                                                                    If PersIdListDyn.Length > 0 Then
                                                                        HasPersZinsenAuszahlen = True
                                                                        mdsPers.Add("Select * from PersErgZinsen where PersId =" & PersID, "PersErgZinsen", False, Nothing, True)
                                                                        oPersErgZinsen = mdsPers.DataTable("persErgZinsen")
                                                                    Else
                                                                        'Zinsen löschen, wenn nicht ausgezahlt wird
                                                                        hpr5Conn.CallSQL("DELETE FROM PersErgZinsen where PersId =" & PersID, True, True)
                                                                    End If
                                                                Case "I", "V"
                                                                    HasPersZinsenAuszahlen = True
                                                                    mdsPers.Add("Select * from PersErgZinsen where PersId =" & PersID, "PersErgZinsen", False, Nothing, True)
                                                                    oPersErgZinsen = mdsPers.DataTable("persErgZinsen")

                                                            End Select
                                                        Case Else
                                                            'Zinsen löschen, wenn nicht aktive
                                                            hpr5Conn.CallSQL("DELETE FROM PersErgZinsen where PersId =" & PersID, True, True)

                                                    End Select

                                                End If

                                            ' Other groups get no PersVek, TZ or jubilee input.
                                            Case Else
                                                HasPersGrenzSchaeden = False

                                                oPersVek = Nothing
                                                PersIdList = Nothing
                                                PersIdListDyn = Nothing
                                        End Select
                                    Catch ex As Exception
                                        If Not oStatus Is Nothing Then
                                            oStatus.Text = "Fehler: " & ex.Message

                                        End If
                                        ' Each stage tags its error with F1 to F4 so the stored
                                        ' text shows where it failed; a message longer than 100
                                        ' characters is stored as its first 99, e.g. one of 150
                                        ' characters keeps 99.
                                        buf_sd_status = "F1:" & ex.Message
                                        oPerson.Item("Status") = "Fehler"
                                        oPerson.Item("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            oPerson.Item("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            oPerson.Item("Fehlertext") = buf_sd_status

                                        End If
                                        ' Jumps past the calculation so the person is still closed
                                        ' and saved with the error status.
                                        GoTo PersonAbschliessen
                                    End Try

                                    Try
                                        ' A person without a PersDyn row is calculated with
                                        ' Nothing for the dynamic data.
                                        If mdsPers.DataTable("PersDyn").Rows.Count = 0 Then
                                            oPersDyn = Nothing
                                        Else
                                            oPersDyn = mdsPers.DataTable("PersDyn").Rows(0)
                                        End If
                                    Catch ex As Exception
                                        If Not oStatus Is Nothing Then
                                            oStatus.Text = "Fehler: " & ex.Message

                                        End If
                                        buf_sd_status = "F2:" & ex.Message
                                        oPerson.Item("Status") = "Fehler"
                                        oPerson.Item("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            oPerson.Item("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            oPerson.Item("Fehlertext") = buf_sd_status

                                        End If
                                        GoTo PersonAbschliessen
                                    End Try

                                    Try
                                        oPersErg = mdsPers.DataTable("PersErg")
                                        oPersTW = mdsPers.DataTable("PersTW")

                                        ' An empty PersTW result means the person had no stored
                                        ' row, which selects the insert path when saving.
                                        If oPersTW.Rows.Count = 0 Then
                                            HasTWPersonengruppe = True
                                        Else
                                            HasTWPersonengruppe = False
                                        End If
                                    Catch ex As Exception
                                        If Not oStatus Is Nothing Then
                                            oStatus.Text = "Fehler: " & ex.Message

                                        End If
                                        buf_sd_status = "F3:" & ex.Message
                                        oPerson.Item("Status") = "Fehler"
                                        oPerson.Item("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            oPerson.Item("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            oPerson.Item("Fehlertext") = buf_sd_status

                                        End If
                                        GoTo PersonAbschliessen
                                    End Try

                                    ' Calculation errors are stored on the person and do not stop
                                    ' the batch; the save block still runs.
                                    Try

                                        oStatus.Text = "Berechne..."
                                        Application.DoEvents()

                                        ' False marks a batch calculation; the results are written
                                        ' into the tables loaded into mdsPers above.
                                        vma.berechnePerson(oPerson, oPersDyn, oPersVek, oPersErg, oPersTW, PersIdList, PersIdListDyn, oPersErgZinsen, mdsPers.DataTable("PersErg2"), False, cache)

                                        oStatus.Text = "Speichern..."

                                    Catch ex As Exception
                                        buf_sd_status = "Fehler beim Berechnen: " & ex.Message
                                        oPerson.Item("Status") = "Fehler"
                                        oPerson.Item("Datum") = Now
                                        If buf_sd_status.Length > 100 Then
                                            oPerson.Item("Fehlertext") = buf_sd_status.Substring(0, 99)
                                        Else
                                            oPerson.Item("Fehlertext") = buf_sd_status

                                        End If
                                    End Try
                                End If

' Every path for this person, including the error jumps, ends here before saving.
PersonAbschliessen:
                                oPerson.EndEdit()
                            Catch ex As Exception
                                oStatus.Text = "Fehler " & ex.Message
                                ' oPerson exists whenever this point is reached, because a failed
                                ' load already skipped the person with Continue For.
                                buf_sd_status = "F4: " & ex.Message
                                oPerson.Item("Status") = "Fehler"
                                oPerson.Item("Datum") = Now
                                If buf_sd_status.Length > 100 Then
                                    oPerson.Item("Fehlertext") = buf_sd_status.Substring(0, 99)
                                Else
                                    oPerson.Item("Fehlertext") = buf_sd_status

                                End If
                            End Try
                            ' Saving runs even for failed persons, so their Status, Datum and
                            ' Fehlertext reach the database.
                            Try
                                Application.DoEvents()
                                mdsPers.Update("Person")

                                ' On SQLServer10, a person with no earlier PersTW row has the
                                ' table written through SQLSERVERsaveMultipleInsert; otherwise a
                                ' normal Update is used.
                                If hpr5Conn.server = HPRDB.serverTyp.SQLServer10 And HasTWPersonengruppe Then
                                    mdsPers.SQLSERVERsaveMultipleInsert(oPersTW, True, Date.MinValue, -1)
                                Else
                                    mdsPers.Update("PersTW")
                                End If

                                mdsPers.Update("PersErg2")

                                ' PersDyn is written back only when buf_arstartwert is 0, or for
                                ' active groups under Beamtenversorgung; both values are set
                                ' outside this method.
                                If buf_arstartwert = 0 Or (HasPersGrenzSchaeden AndAlso buf_sd_versregel = "Beamtenversorgung") Then
                                    mdsPers.Update("PersDyn")
                                End If

                                mdsPers.Update("PersErg")

                                If Glob_Jubilaeum Then

                                    If HasPersZinsenAuszahlen Then
                                        mdsPers.Update("persErgZinsen")
                                    End If
                                End If
                                ' The list status shows the status and error text left in the
                                ' shared buffers; vmb.buf_sd_fehler is cleared at the start of
                                ' each person.
                                oStatus.Text = buf_sd_status & " " & buf_sd_fehler

                                Try
                                    If PrAllg.isRemote = False Then
                                        ' Refreshes the list row from the saved person; errors
                                        ' here are ignored so the batch goes on.
                                        aktualisierePersListe(CLng(oPerson.Item("id")), lvItem)
                                    End If
                                Catch

                                End Try

                            Catch ex As Exception
                                oStatus.Text = "Fehler beim Speichern " & ex.Message

                            End Try
                        Else
                            ' Reached when the pid sub-item holds no text.
                            oStatus.Text = "Fehler: Person nicht gefunden"

                        End If

                    End If

                Catch ex As Exception
                    ' Any error not caught further in is shown on the row and the loop goes on to
                    ' the next person.
                    If Not oStatus Is Nothing Then
                        oStatus.Text = "Fehler: " & ex.Message
                    End If
                End Try

            Next

            dtEnd = Now

            ' Elapsed whole seconds are split into hours, minutes and seconds, e.g. 3725 s gives 1
            ' h, then 125 s left gives 2 min and 5 s, shown as "Dauer: 1:2:05".
            Verstrichen = DateDiff(DateInterval.Second, dtStart, dtEnd)

            iStd = Math.Floor(Verstrichen / 3600)
            Verstrichen -= iStd * 3600
            iMin = Math.Floor(Verstrichen / 60)

            iSek = Verstrichen - (iMin * 60)

            lblDauer.Text = "Dauer: " & iStd & ":" & iMin & ":" & Format(iSek, "00")

        Catch ex As Exception
            MsgBox("Fehler in Zeile 15580: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            Try

                ' Resume bookkeeping applies only to batch runs on the local screen.
                If PrAllg.isRemote = False Then
                    If Me.tbcRG.SelectedTab.Name <> tabPersonenDaten.Name Then
                        addInfoBerechnungsDetails(Me.lstInfo)

                        ' After a full loop the VB For variable ends at Items.Count, e.g. 10 for a
                        ' list of 10, so the position resets to 0; after a cancel or early exit it
                        ' keeps the stopped index and enables the continue button.
                        If i = Me.lstInfo.Items.Count Then
                            letzteBerechnetePerson = 0
                            btnInfoFortsetzen.Enabled = False
                        Else
                            letzteBerechnetePerson = i

                            btnInfoFortsetzen.Enabled = True

                        End If
                    End If
                End If


                ' The calculation is closed and the connections are released on every path,
                ' including early exits and errors.
                vma.closeBerechnung()

                If Not hpr5Conn.isClosed Then
                    hpr5Conn.CloseConn()
                End If

                If Not hprhnConn.isClosed Then
                    hprhnConn.CloseConn()
                End If

                ' hpr5db2Conn may not be set up at all, so it is checked for Nothing before the
                ' closed check.
                If Not hpr5db2Conn Is Nothing Then
                    If Not hpr5db2Conn.isClosed Then
                        hpr5db2Conn.CloseConn()
                    End If

                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 13623: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
            ' Runs outside the Try above, so it also runs when closing one of the connections
            ' fails.
            systemTabellen.closeConn()
            Try
                GC.Collect()
            Catch ex As Exception
            End Try

            If Not PrAllg.isRemote Then
                ' Left set after a run; the batch path clears it again before its loop.
                glob_break = True


                ScreenWait(False, "")
                btnInfoAbbrechen.Enabled = True
                btnInfoOk.Enabled = True
                Me.Cursor = Cursors.Default
                Try
                    ' The dialog about the missing Landesbesoldung licence shows only if a value
                    ' is set, it is not yet "X" and this is not an ATZ-only run; setting "X"
                    ' afterwards stops it from showing again.
                    If noLic4Landesbesoldung.Length > 0 AndAlso noLic4Landesbesoldung <> "X" AndAlso Not glob_NurAtz Then
                        Dim fehlt As New frmLandesBesoldungFehlt()
                        fehlt.ShowDialog()
                        noLic4Landesbesoldung = "X"
                    End If
                    ' Releases the building blocks opened for TORLALIN at the start of the run.
                    bssTORLALIN.mdsBausteine = Nothing
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 13646: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                End Try
            End If
        End Try
    End Sub
End Class
