' Edits and deletes client records ("Mandant") and their persons on the stock form, and also
' handles menu commands for database maintenance, the calculation-basis and licence tabs, and the
' person-group choices. mandantToDataRow copies the client panel into a DataRow. The delete
' handlers build a comma-separated id list from the selected list items and pass it to
' deleteDbRows, which confirms with the user and runs the SQL deletes; the handlers then refill
' the lists and panels. Programmatic tab switches raise alllowTabControlDeselect around SelectTab
' and reset it afterwards. ansichtNicht suppresses the person-group handler while its item list is
' being rebuilt.
Imports System.IO

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    'für Berechnung RG zeigen

    Private WithEvents txtLicence As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Writes every client panel field into dr and returns an empty string on success, or otherwise
    ''' a message for the user. Text beginning with "(" counts as no entered value, and each column
    ''' handles it its own way. Bundesland is then left untouched, ZinsGrundLage gets an empty
    ''' string, BilMon and the numeric columns get DBNull. Because fields are written in order, an
    ''' early return on a bad month name leaves the columns before BilMon already changed in dr.
    ''' </summary>
    Private Function mandantToDataRow(ByVal dr As DataRow) As String
        ' -1 means "no month matched yet". 0 is stored for a blank month field.
        Dim monthIndex As Integer = -1
        Dim month As Integer

        Try
            dr.Item("Mitglied") = PrAllg.screenToDb(txt_mp_Mitglied.Text)
            dr.Item("Orgeinheit") = PrAllg.screenToDb(txt_mp_OrgEinh.Text)
            dr.Item("Mandantname") = PrAllg.screenToDb(txt_mp_Name.Text)
            dr.Item("MandantPlz") = PrAllg.screenToDb(txt_mp_Plz.Text)
            dr.Item("MandantOrt") = PrAllg.screenToDb(txt_mp_Ort.Text)
            dr.Item("MandantStrasse") = PrAllg.screenToDb(txt_mp_Strasse.Text)
            dr.Item("textnr") = PrAllg.screenToDb(txt_mp_Gutachten.Text)
            dr.Item("hinweis") = PrAllg.screenToDb(txtMandantHinweis.Text)
            dr.Item("archiviert") = chkMandantArchiviert.Checked

            dr.Item("versorgungsart") = cmbMandantVersorgungsart.Text
            dr.Item("personengruppe") = cmbMandantPersonengruppe.Text

            ' No Else branch, so a "(" text keeps whatever Bundesland the row already holds.
            If cmb_mp_BundesLand.Text.StartsWith("(") = False Then dr.Item("Bundesland") = PrAllg.screenToDb(cmb_mp_BundesLand.Text)
            If txtMandantRenteAb.Text.StartsWith("(") = False Then
                dr.Item("RenteAb") = PrAllg.screenToDb(txtMandantRenteAb.Text)
            Else
                dr.Item("RenteAb") = System.DBNull.Value
            End If
            If txtMandantWaisenEA.Text.StartsWith("(") Then
                dr.Item("WaisenEndAlter") = System.DBNull.Value
            Else
                dr.Item("WaisenEndAlter") = PrAllg.screenToDb(txtMandantWaisenEA.Text)
            End If
            If cmbMandantZins.Text.StartsWith("(") = False Then
                dr.Item("ZinsGrundLage") = PrAllg.screenToDb(cmbMandantZins.Text)
            Else
                dr.Item("ZinsGrundLage") = ""
            End If
            If txtMandantZinsVers.Text.StartsWith("(") Then
                dr.Item("RechnungsZins") = System.DBNull.Value
            Else
                dr.Item("RechnungsZins") = PrAllg.screenToDb(txtMandantZinsVers.Text)
            End If
            If txtMandantZinsBH.Text.StartsWith("(") Then
                dr.Item("RechnungsZinsBH") = System.DBNull.Value
            Else
                dr.Item("RechnungsZinsBH") = PrAllg.screenToDb(txtMandantZinsBH.Text)
            End If

            If txtMandantZinsATZ.Text.StartsWith("(") Then
                dr.Item("RechnungsZinsATZ") = System.DBNull.Value
            Else
                dr.Item("RechnungsZinsATZ") = PrAllg.screenToDb(txtMandantZinsATZ.Text)
            End If

            If txtMandantAnrechGesRenteProz.Text.StartsWith("(") Then
                dr.Item("AnrSVProzent") = System.DBNull.Value
            Else
                dr.Item("AnrSVProzent") = PrAllg.screenToDb(txtMandantAnrechGesRenteProz.Text)
            End If

            If txtMandantAnzRen.Text.StartsWith("(") Then
                dr.Item("AnzZahlungen") = System.DBNull.Value
            Else
                dr.Item("AnzZahlungen") = PrAllg.screenToDb(txtMandantAnzRen.Text)
            End If
            If txtMandantHRWert.Text.StartsWith("(") Then
                dr.Item("HrWert") = System.DBNull.Value
            Else
                dr.Item("HrWert") = PrAllg.screenToDb(txtMandantHRWert.Text)
            End If
            dr.Item("finbeg") = PrAllg.screenToDb(cmbMandantFinBeg.Text)

            ' Resolves the month name to 1..12 by comparing case-insensitively against
            ' PrConst.monText(1) to (12). Example: if the text equals the third entry in any
            ' casing, monthIndex becomes 3. Blank text gives 0. Unmatched text puts focus on the
            ' month box and aborts with a message.
            If cmb_mp_BilMon.Text.StartsWith("(") Then
            Else
                If cmb_mp_BilMon.Text.Trim = "" Then
                    monthIndex = 0
                Else
                    For month = 1 To 12
                        If PrConst.monText(month).ToLower = cmb_mp_BilMon.Text.ToLower Then
                            monthIndex = month
                            Exit For
                        End If
                    Next
                    If monthIndex = -1 Then
                        cmb_mp_BilMon.Focus()
                        Return "Bitte geben Sie einen gültigen Monatsnamen ein."
                    End If
                End If
            End If
            ' This repeats the "(" test so that the placeholder case, which skipped the block
            ' above, stores DBNull instead of the initial -1.
            If cmb_mp_BilMon.Text.StartsWith("(") Then
                dr.Item("BilMon") = System.DBNull.Value
            Else
                dr.Item("BilMon") = monthIndex
            End If
            If cmbMandantBewertungsverfahren.Text = "" Then
                dr.Item("bewertungsverfahren") = ""
            Else
                dr.Item("bewertungsverfahren") = cmbMandantBewertungsverfahren.Text
            End If
            ' Sets the column only for a non-negative SQLBestand, so a negative value leaves the
            ' row's existing value.
            If sqlServer.SQLBestand > -1 Then dr("SQLBestand") = sqlServer.SQLBestand
        Catch ex As Exception
            Return "Fehler beim Schreiben des Mandanten: " & ex.Message
        End Try
        Return ""
    End Function
    Private Sub toolMandantNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles toolMandantNeu.Click
        '20051205
        fillPnlMandant("")
    End Sub
    Private Sub mnuMandantHinzufügen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMandantHinzufügen.Click
        '20051205
        fillPnlMandant("")
    End Sub
    Private Sub mnuMandantDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMandantDelete.Click

        MandantenDelete()

    End Sub
    ''' <summary>
    ''' Confirms with the user and then deletes rows of the given table whose Id is in the list. It
    ''' returns True only when the deletion ran without an exception. Every entry must parse as a
    ''' Long, otherwise it returns False before any prompt or SQL, because the ids are inserted
    ''' directly into the SQL text. A single id (no comma) gets a prompt naming the current client
    ''' or person, and several ids get a generic prompt.
    ''' </summary>
    Private Function deleteDbRows(ByVal commaSeparatedIds As String, ByVal table As String) As Boolean
        For Each idText As String In commaSeparatedIds.Split(","c)
            Dim idValue As Long
            If Not Long.TryParse(idText.Trim, idValue) Then Return False
        Next

        If table = "Mandant" Then
            If commaSeparatedIds.IndexOf(",") = -1 Then

                If MsgBox("Wollen Sie den Mandanten '" & Me.txt_mp_Name.Text & "' mit allen zugehörigen Personen löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Return False
            Else
                If MsgBox("Wollen Sie wirklich alle markierte Mandanten und dessen Personen löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Return False
            End If
        Else 'delete a Person from the list for a Mandant

            ' Only in the automation or capture-client mode: if any selected person has apiStatus
            ' 0, an extra confirmation is asked. Any error in this check is swallowed and the
            ' normal prompt follows.
            If GlobalVars.glob_BerechnungsAutomatisierung Or GlobalVars.glob_ErfassungsClient Then
                Try
                    Dim abgesendetWarning As Boolean = False
                    Dim mds As New clsMultiDS("SELECT apiStatus FROM Person WHERE id in (" & commaSeparatedIds & ")", "Person", GlobalVars.hpr5Conn, False, Nothing, False)
                    For Each dr As DataRow In mds.DataTable("Person").Rows
                        If dr.Item("apiStatus") = 0 Then abgesendetWarning = True
                    Next
                    If abgesendetWarning = True Then
                        Dim d As MsgBoxResult = MsgBox("Es sind Personen zum Berechnen versendet worden! Sind Sie sicher, dass Sie die Personen löschen wollen?", MsgBoxStyle.YesNo)
                        If d = MsgBoxResult.No Then Return False
                    End If
                Catch ex As Exception


                End Try

            End If


            If commaSeparatedIds.IndexOf(",") = -1 Then
                If MsgBox("Wollen Sie die Person '" & Me.txtPersonName.Text & "' des Mandanten '" & Me.getMandantNrFromActPerson & "' löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Return False
            Else
                If MsgBox("Wollen Sie wirklich alle markierte Personen löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Return False
            End If
        End If

        Try
            Me.Cursor = Cursors.WaitCursor
            ScreenWait(True, "")
            ' For persons, jub.jubiLoeschWeitergabe receives the id list before the delete
            ' statement runs.
            If table = "Person" Then jub.jubiLoeschWeitergabe(commaSeparatedIds)

            Dim S As String = "delete from " & table & " where Id in ( " & commaSeparatedIds & ")"
            ' For clients, the person rows with a matching mId are deleted and the client delete
            ' statement is issued a second time. Both happen only when the first CallSQL returned
            ' something other than Nothing.
            If Not GlobalVars.hpr5Conn.CallSQL(S, True, False) Is Nothing Then
                If table = "Mandant" Then
                    'Personen löschen
                    S = "delete from Person where mId in ( " & commaSeparatedIds & ")"
                    GlobalVars.hpr5Conn.CallSQL(S, True, False)
                    'Mandanten löschen
                    S = "delete from " & table & " where Id in ( " & commaSeparatedIds & ")"
                    GlobalVars.hpr5Conn.CallSQL(S, True, False)
                End If
            End If

        Catch ex As Exception
            ' On failure the wait screen and cursor are still restored by the Finally block, and
            ' False tells the caller not to refresh.
            PrAllg.show_msg("Fehler beim Löschen aus der Übersichtsliste: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            Return False
        Finally
            ScreenWait(False, "")
            Me.Cursor = Cursors.Default
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Collects the Tag of each selected client as ",id" and strips the leading comma. Example:
    ''' tags 4 and 7 give ",4,7" and then "4,7". Nothing happens without a selection. After a
    ''' confirmed delete it reloads the client list and selects the first client, or clears the
    ''' panel when none remain. The person list is then refilled.
    ''' </summary>
    Private Sub MandantenDelete()
        Dim i As System.Windows.Forms.ListViewItem
        Dim commaSeparatedIds As String = ""
        If lstMandanten.SelectedItems.Count = 0 Then Exit Sub
        For Each i In lstMandanten.SelectedItems
            commaSeparatedIds &= "," & i.Tag
        Next
        If deleteDbRows(commaSeparatedIds.Substring(1), "Mandant") = False Then Exit Sub
        frmBestandFunc.mandantenFillLstVw()
        If lstMandanten.Items.Count = 0 Then
            fillPnlMandant("")
        Else
            lstMandanten.Items.Item(0).Selected = True
            showMandant(True)
        End If
        personenFillLstVw(False, "", False, False)
    End Sub


    Private Sub ctxMandantenDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantenDelete.Click
        MandantenDelete()
    End Sub

    ''' <summary>
    ''' If the person tab is open, saving is allowed and the person was edited, it sets
    ''' showRGinterim and personIsDirty. It then loads the current template into the
    ''' calculation-basis panel and switches to that tab. The wait screen is closed in Finally even
    ''' when loading fails.
    ''' </summary>
    Private Sub showRG()
        Try
            ScreenWait(True, "")
            If tabControl1.SelectedTab Is tabPerson Then
                'Problem: wenn man zwichen Personen hin und her schaltet, wird normalerweise danach gefragt, ob die Personendaten gespeichert werden sollen
                If HPRSettings.berechtigungSpeichern Then
                    If Me.isPersonChanged = True Then
                        showRGinterim = True
                        personIsDirty = True
                    End If
                End If
            End If
            cmbBewertungsVerfahren.Text = HPRSettings.getAktVorlage

            fillPnlRechenGrundlagen(cmbBewertungsVerfahren.Text)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 6881: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ScreenWait(False, "")
        End Try

        ' alllowTabControlDeselect is true only for the duration of this programmatic switch and
        ' is reset right after.
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabRechenGrundLage)
        alllowTabControlDeselect = False


    End Sub


    Private Sub menuRechenGrundLagen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuRechenGrundLagen.Click
        showRG()
    End Sub


    Private Sub mnuLizenz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuLizenz.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPageLizenz)
        alllowTabControlDeselect = False

    End Sub

    Private Sub mnuDBKomprimieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBKomprimieren.Click
        ' Access databases are compacted via frmBestandFunc. For other servers, DBCC
        ' SHRINKDATABASE is run on the database named in hpr5Conn.db.
        If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            frmBestandFunc.komprimiereMDB()
        Else
            Try
                GlobalVars.hpr5Conn.CallSQL("DBCC SHRINKDATABASE ( " & GlobalVars.hpr5Conn.db & " )", True, False)
                MsgBox("Komprimieren der Datenbank beendet", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Catch ex As Exception
                MsgBox("Fehler beim Komprimieren: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try
        End If
    End Sub

    Private Sub mnuDBSichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBSichern.Click
        Try


            ' For Access, backupMDB returns the backup path, and an empty string means no backup
            ' was made. On OK the path is added to the recent list, and the form switches to it
            ' only if the file exists. Other servers use sqlServer.backupSQLDB.
            If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                Dim tgtDb As String = frmBestandFunc.backupMDB()
                If tgtDb <> "" Then
                    Dim d As MsgBoxResult = MsgBox("Wollen Sie die Datenbank öffnen?", MsgBoxStyle.OkCancel, "Datenbank öffnen")
                    If d = MsgBoxResult.Ok Then
                        recentlist.addRecentList(GlobalVars.DATA_MDB, tgtDb)
                        If File.Exists(tgtDb) Then changeDb(tgtDb)    'Neuaufbau
                    End If
                End If
            Else
                sqlServer.backupSQLDB()
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Komprimieren: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub
    Private Sub btnDatabasesSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabasesSearch.Click
        ' The start screen is rebuilt only when sucheMDB returns True.
        If frmBestandFunc.sucheMDB Then buildStartScreen()


    End Sub

    Private Sub mnuPersonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuPersonDelete.Click
        personenDelete()

    End Sub
    ''' <summary>
    ''' Without a list selection, only the person currently shown in txtPersonId is deleted. After a
    ''' confirmed delete the list is refilled. The first remaining person is selected and loaded by
    ''' its Tag id, or -1 is passed to clear the panel when the list is empty.
    ''' </summary>
    Private Sub personenDelete()
        Dim i As System.Windows.Forms.ListViewItem
        Dim commaSeparatedIds As String = ""
        If lstPersonen.SelectedItems.Count = 0 Then
            commaSeparatedIds = "," & txtPersonId.Text
        Else
            For Each i In lstPersonen.SelectedItems
                commaSeparatedIds &= "," & i.Tag
            Next
        End If
        If deleteDbRows(commaSeparatedIds.Substring(1), "Person") = False Then Exit Sub
        '++Aus dem Screen auch löschen
        personenFillLstVw(False, "", False, False)
        'Wir showen Markierten, Actualize gestrichen und ersetz durch Markierten, denn wenn Markierter nicht gefunden wird, dann wird markierten 0 geshowd und man kann sich den Actualize oparat
        If lstPersonen.Items.Count > 0 Then
            lstPersonen.Items.Item(0).Selected = True
            fillPnlPerson(CLng(Me.lstPersonen.SelectedItems.Item(0).Tag))

        Else
            fillPnlPerson(-1)
        End If
    End Sub
    Private Sub ctxPersonenDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonenDelete.Click
        personenDelete()
    End Sub

    ''' <summary>
    ''' Sets the delete menu text by selection count, for example "3 Mandanten löschen", and enables
    ''' it only with delete permission. Without a selection it is disabled with an explanatory text.
    ''' The vector menu entry is enabled only while the client tab is selected.
    ''' </summary>
    Private Sub mandantMnuBerechtigungen()
        'neu 20051218

        If lstMandanten.SelectedItems.Count = 0 Then
            mnuMandantDelete.Text = "Kein Mandant markiert"
            mnuMandantDelete.Enabled = False
        Else
            ctxMandantenDelete.Enabled = True
            mnuMandantDelete.Enabled = HPRSettings.berechtigungDelete

            If lstMandanten.SelectedItems.Count = 1 Then
                mnuMandantDelete.Text = "Mandant löschen"
            Else
                mnuMandantDelete.Text = lstMandanten.SelectedItems.Count & " Mandanten löschen"

            End If
        End If
        If tabControl1.SelectedTab.Name = Me.tabMandant.Name Then
            mnuVekBerMandant.Enabled = True
        Else
            mnuVekBerMandant.Enabled = False
        End If

    End Sub
    Private Sub mnuMandant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMandant.Click
        mandantMnuBerechtigungen()

    End Sub
    Private Sub personenMnuBerechtigungen()
        Dim sizes() As String
        Dim s As String = HPRSettings.getListViewSetting("lstPersonen")
        sizes = s.Split(CType(";", Char))

        ' Zero and one selected person both show the singular text. Only a multiple selection
        ' shows the count and enables the entry here.
        If lstPersonen.SelectedItems.Count = 0 Then

            mnuPersonDelete.Text = "Person löschen"

        ElseIf lstPersonen.SelectedItems.Count = 1 Then

            mnuPersonDelete.Text = "Person löschen"

        Else

            mnuPersonDelete.Text = lstPersonen.SelectedItems.Count & " Personen löschen"
            mnuPersonDelete.Enabled = True
            Application.DoEvents()

        End If

    End Sub
    Private Sub mnuPerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPerson.Click
        personenMnuBerechtigungen()
        setMnuInfolist()
    End Sub
    Private Sub ctxPersonPersonenEinfügen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonPersonenEinfügen.Click
        personenEinfügen()
    End Sub
    ''' <summary>
    ''' Routes the generic delete command to the handler of the selected tab, and other tabs do
    ''' nothing. setBerechtigungen runs in Finally so menu and button states are refreshed even
    ''' after an error.
    ''' </summary>
    Private Sub delete()
        Me.Cursor = Cursors.WaitCursor
        Try
            Select Case tabControl1.SelectedTab.Name
                Case tabMandant.Name
                    MandantenDelete()
                Case tabPerson.Name
                    personenDelete()
                Case tabBeihilfe.Name
                    deleteBeihilfeTarif()
            End Select
        Catch ex As Exception
            PrAllg.show_msg("Fehler: " & ex.Message & vbCrLf & "Das Löschen konnte nicht durchgeführt werden!", Nothing, True, MsgBoxStyle.Exclamation)
        Finally
            setBerechtigungen()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub toolDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles toolDelete.Click
        delete()
    End Sub
    Private Sub FrmBestand_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Der Fernlauf (BERECHNE|…) schließt das Fenster schon im Load; es hat dann keine Seiten mehr.
        If IsDisposed Then Exit Sub
        ' Puts the cursor in the licence box when the form opens on the licence tab.
        If tabControl1.SelectedTab.Name = tabPageLizenz.Name Then txtLicence.Focus()

    End Sub

    ''' <summary>
    ''' The vector question is asked once the drop-down closes, separate from the item-list rebuild
    ''' in SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbVersorgungsart_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmbVersorgungsart.DropDownClosed
        askKeepingVektor()
    End Sub
    Private Sub cmbVersorgungsart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmbVersorgungsart.SelectedIndexChanged
        '20060714 vorhandene Vektoren werden jetzt je nach Auswahl der Versorgungsart gelöscht
        '         dieses Löschen ist nur beim ersten bestätigten Mal mit Löschen
        'jetzt 20060712
        Dim selIndex As Integer = Me.cmbPersonenGruppe.SelectedIndex
        ' While ansichtNicht is True, cmbPersonenGruppe_SelectedIndexChanged exits at once.
        ' Clearing and refilling the items therefore doesn't trigger a view rebuild for each
        ' change. handleBAZ and buildPersonenDatenAnsicht run once at the end.
        ansichtNicht = True
        Try

            ' Column 1 of the anniversary grid is visible only for Beamtenversorgung.
            grdJubi.Columns(1).Visible = (Me.cmbVersorgungsart.Text = "Beamtenversorgung")
            If Me.cmbVersorgungsart.Text = "Beamtenversorgung" Then
                With Me.cmbPersonenGruppe.Items
                    .Clear()
                    .Add("Aktive(r)")
                    .Add("ehem. Aktive(r)")
                    .Add("Versorgungsempfänger")
                    .Add("Waise")
                    .Add("Waise (lebensl. Zahlung)")
                    .Add("Witwe(r)")
                    .Add("Invalide")

                End With
                ' "Beamte auf Zeit" is appended as an eighth entry only when the client's state
                ' equals PrConst.bundesLand(13) or (14).
                If _modBundesland.clsbundesland.name = PrConst.bundesLand(13) OrElse _modBundesland.clsbundesland.name = PrConst.bundesLand(14) Then cmbPersonenGruppe.Items.Add("Beamte auf Zeit")
                ' The previous person-group index is restored when it still fits. Otherwise
                ' Beamtenversorgung falls back to index 5 ("Witwe(r)") and the other lists fall
                ' back to 0. Example: "Invalide" (index 6) followed by a switch to Kapitalzusage,
                ' which has only 2 items, gives index 0.
                If selIndex < cmbPersonenGruppe.Items.Count Then
                    cmbPersonenGruppe.SelectedIndex = selIndex
                Else
                    cmbPersonenGruppe.SelectedIndex = 5
                End If
            ElseIf Me.cmbVersorgungsart.Text = "Kapitalzusage" Then
                With Me.cmbPersonenGruppe.Items
                    .Clear()
                    .Add("Aktive(r)")
                    .Add("ehem. Aktive(r)")
                End With
                If selIndex < cmbPersonenGruppe.Items.Count Then
                    Me.cmbPersonenGruppe.SelectedIndex = selIndex
                Else
                    Me.cmbPersonenGruppe.SelectedIndex = 0
                End If

            Else
                With Me.cmbPersonenGruppe.Items
                    .Clear()
                    .Add("Aktive(r)")
                    .Add("ehem. Aktive(r)")
                    .Add("Rentner(in)")
                    .Add("Waise")
                    .Add("Waise (lebensl. Zahlung)")
                    .Add("Witwe(r)")
                    .Add("Invalide")

                End With
                If selIndex < cmbPersonenGruppe.Items.Count Then
                    Me.cmbPersonenGruppe.SelectedIndex = selIndex
                Else
                    Me.cmbPersonenGruppe.SelectedIndex = 0
                End If

            End If
        Catch ex As Exception
            ' Any failure while rebuilding leaves the first person group selected.
            Me.cmbPersonenGruppe.SelectedIndex = 0
        End Try
        Me.ansichtNicht = False
        handleBAZ()
        buildPersonenDatenAnsicht()
    End Sub
    ''' <summary>
    ''' Acts only if the chosen Versorgungsart differs from the non-empty buffered
    ''' vmb.buf_sd_versregel, the person has PersVek rows and the new choice isn't
    ''' Beamtenversorgung. After a Yes it deletes every row of the vector view. It always removes
    ''' index 0 because each deleted row drops out of the view and Count shrinks until the loop
    ''' ends.
    ''' </summary>
    Private Sub askKeepingVektor()
        If Me.cmbVersorgungsart.Text <> vmb.buf_sd_versregel AndAlso vmb.buf_sd_versregel <> Nothing Then
            If mdsPersonen.DataTable("PersVek").Rows.Count > 0 Then
                If Me.cmbVersorgungsart.Text <> "Beamtenversorgung" Then
                    Dim tmpv As DataView = mdsPersonen.DataTable("PersVek").DefaultView
                    If tmpv.Count > 0 Then
                        If MsgBox("Wollen Sie den vorhandenen Vektor nach Beamtenrecht löschen?", vbQuestion Or vbYesNo, "HPR Pensionsrückstellung") = vbYes Then
                            Do While tmpv.Count > 0
                                tmpv.Delete(0)
                            Loop
                        End If
                    End If
                End If
            End If
        End If


    End Sub
    Private Sub cmbPersonenGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmbPersonenGruppe.SelectedIndexChanged
        ' ansichtNicht is set while cmbVersorgungsart_SelectedIndexChanged rebuilds the items, and
        ' that handler does the rebuild itself afterwards.
        If Me.ansichtNicht Then Exit Sub
        If doNothing Then Exit Sub 'dient zur Sicherheitsabfrage Als Personengruppe Rentner geändert wird
        handleBAZ()
        buildPersonenDatenAnsicht()
        updateBeamtenVektorOnScreen()

        If PrConst.TORLALINVersion = True Then
            ' In the TORLALIN version, switching to "ehem. Aktive(r)" presets 100 %.
            If "ehem. Aktive(r)" = Me.cmbPersonenGruppe.Text Then
                Me.txtIrWert.Text = "100"
                Me.cmbIrWertArt.Text = "%"
            End If
        End If
        ' Every real change of the person group clears the civil-servant HR value.
        Me.txtHrWertBeamte.Text = ""

    End Sub
End Class
