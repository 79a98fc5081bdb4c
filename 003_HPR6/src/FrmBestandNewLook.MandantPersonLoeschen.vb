' Handles the client (Mandant) and person parts of the holdings form. It copies the client panel
' into a DataRow, confirms and deletes clients and persons, and opens the calculation-basis and
' licence tabs. It also compresses and backs up the database and keeps menu texts and the
' person-group list up to date. The menu, toolbar and context-menu delete entries all lead to
' MandantenDelete or personenDelete. These gather the selected ListView Tags into a comma list,
' pass it to deleteDbRows, and then refill the lists and panels. Two shared flags matter:
' alllowTabControlDeselect is raised around each programmatic tab switch, and ansichtNicht
' silences the person-group handler while its items are rebuilt.
Imports System.Windows.Forms
Imports PELLARIO.Controls

Imports HPR6.frmBestandFunc
Imports HPR6._modBundesland


Partial Friend Class FrmBestandNewLook
	Inherits System.Windows.Forms.Form


#Region "Functions for writing to DataRow"
  ''' <summary>
  ''' Copies the client panel into dr and returns an empty string on success or a German message on
  ''' failure. Columns written before a failure stay written in dr, so callers must check the result
  ''' before using the row.
  ''' </summary>
  Private Function mandantToDataRow(ByVal dr As DataRow) As String
    ' -1 means no month has been found yet; it remains only when the entered text matches none of
    ' the twelve month names.
    Dim monNr As Integer = -1
    Try
      dr("Mitglied") = screenToDb(txt_mp_Mitglied.Text)
      dr("Orgeinheit") = screenToDb(txt_mp_OrgEinh.Text)
      dr("Mandantname") = screenToDb(txt_mp_Name.Text)
      dr("MandantPlz") = screenToDb(txt_mp_Plz.Text)
      dr("MandantOrt") = screenToDb(txt_mp_Ort.Text)
      dr("MandantStrasse") = screenToDb(txt_mp_Strasse.Text)
      dr("textnr") = screenToDb(txt_mp_Gutachten.Text)
      dr("hinweis") = screenToDb(txtMandantHinweis.Text)
      dr("archiviert") = chkMandantArchiviert.Checked
      dr("versorgungsart") = cmbMandantVersorgungsart.Text
      dr("personengruppe") = cmbMandantPersonengruppe.Text

      ' A field text that begins with "(" is treated as a placeholder, not a value. For Bundesland
      ' such a text leaves the column unchanged, while the fields below write DBNull instead.
      If Not cmb_mp_BundesLand.Text.StartsWith("(") Then dr("Bundesland") = screenToDb(cmb_mp_BundesLand.Text)
      If Not txtMandantRenteAb.Text.StartsWith("(") Then
        dr("RenteAb") = screenToDb(txtMandantRenteAb.Text)
      Else
        dr("RenteAb") = DBNull.Value
      End If
      If Not txtMandantWaisenEA.Text.StartsWith("(") Then
        dr("WaisenEndAlter") = screenToDb(txtMandantWaisenEA.Text)
      Else
        dr("WaisenEndAlter") = DBNull.Value
      End If
      If Not cmbMandantZins.Text.StartsWith("(") Then
        dr("ZinsGrundLage") = screenToDb(cmbMandantZins.Text)
      Else
        ' Unlike the neighbouring fields, a placeholder interest basis is stored as an empty
        ' string rather than DBNull.
        dr("ZinsGrundLage") = ""
      End If
      If Not txtMandantZinsVers.Text.StartsWith("(") Then
        dr("RechnungsZins") = screenToDb(txtMandantZinsVers.Text)
      Else
        dr("RechnungsZins") = DBNull.Value
      End If
      If Not txtMandantZinsBH.Text.StartsWith("(") Then
        dr("RechnungsZinsBH") = screenToDb(txtMandantZinsBH.Text)
      Else
        dr("RechnungsZinsBH") = DBNull.Value
      End If
      If Not txtMandantZinsATZ.Text.StartsWith("(") Then
        dr("RechnungsZinsATZ") = screenToDb(txtMandantZinsATZ.Text)
      Else
        dr("RechnungsZinsATZ") = DBNull.Value
      End If
      If Not txtMandantAnrechGesRenteProz.Text.StartsWith("(") Then
        dr("AnrSVProzent") = screenToDb(txtMandantAnrechGesRenteProz.Text)
      Else
        dr("AnrSVProzent") = DBNull.Value
      End If
      If Not txtMandantAnzRen.Text.StartsWith("(") Then
        dr("AnzZahlungen") = screenToDb(txtMandantAnzRen.Text)
      Else
        dr("AnzZahlungen") = DBNull.Value
      End If
      If Not txtMandantHRWert.Text.StartsWith("(") Then
        dr("HrWert") = screenToDb(txtMandantHRWert.Text)
      Else
        dr("HrWert") = DBNull.Value
      End If
      dr("finbeg") = screenToDb(cmbMandantFinBeg.Text)

      ' Blank month text maps to 0. Otherwise the text is compared, ignoring case, with
      ' PrConst.monText(1) to (12), and the index of the first match is stored; a text equal to
      ' monText(4) stores 4.
      If Not cmb_mp_BilMon.Text.StartsWith("(") Then
        If cmb_mp_BilMon.Text.Trim = "" Then
          monNr = 0
        Else
          For z As Integer = 1 To 12
            If PrConst.monText(z).ToLower = cmb_mp_BilMon.Text.ToLower Then
              monNr = z
              Exit For
            End If
          Next
          ' With no match, focus goes back to the combo box so the entry can be corrected, and the
          ' message is returned to the caller.
          If monNr = -1 Then
            cmb_mp_BilMon.Focus()
            Return "Bitte geben Sie einen gültigen Monatsnamen ein."
          End If
        End If
      End If
      ' The placeholder check is repeated so that a placeholder month stores DBNull, while monNr
      ' is used only for real or blank entries.
      If Not cmb_mp_BilMon.Text.StartsWith("(") Then
        dr("BilMon") = monNr
      Else
        dr("BilMon") = DBNull.Value
      End If

      If cmbMandantBewertungsverfahren.Text = "" Then
        dr("bewertungsverfahren") = ""
      Else
        dr("bewertungsverfahren") = cmbMandantBewertungsverfahren.Text
      End If

      ' SQLBestand is written only when sqlServer.SQLBestand is zero or higher; otherwise the
      ' column keeps its value.
      If sqlServer.SQLBestand > -1 Then dr("SQLBestand") = sqlServer.SQLBestand

    Catch ex As Exception
      Return "Fehler beim Schreiben des Mandanten: " & ex.Message
    End Try

    Return ""
  End Function
#End Region

  Private Sub toolMandantNeu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolMandantNeu.Click
    fillPnlMandant("")
  End Sub

  Private Sub mnuMandantHinzufügen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMandantHinzufügen.Click
    fillPnlMandant("")
  End Sub

  Private Sub mnuMandantDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMandantDelete.Click
    MandantenDelete()
  End Sub

  ''' <summary>
  ''' Asks for confirmation, then deletes the given Ids from the named table. Returns False on
  ''' refusal, on an Id that does not parse, or on an error, and True otherwise. A single Id (no
  ''' comma) gets a prompt naming the current client or person; several Ids get a generic prompt.
  ''' </summary>
  Private Function deleteDbRows(ByVal commaSeparatedIds As String, ByVal table As String) As Boolean
    Dim sqlStr As String
    If table = "Mandant" Then
      If commaSeparatedIds.IndexOf(",") = -1 Then
        If MsgBox("Wollen Sie den Mandanten '" & txt_mp_Name.Text & "' mit allen zugehörigen Personen löschen?", _
                    MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
          Return False
        End If
      Else
        If MsgBox("Wollen Sie wirklich alle markierte Mandanten und dessen Personen löschen?", _
                   MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
          Return False
        End If
      End If
    Else
      If commaSeparatedIds.IndexOf(",") = -1 Then
        If MsgBox("Wollen Sie die Person '" & txtPersonName.Text & "' des Mandanten '" & getMandantNrFromActPerson() & "' löschen?", _
                  MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
          Return False
        End If
      Else
        If MsgBox("Wollen Sie wirklich alle markierte Personen löschen?", _
                   MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
          Return False
        End If
      End If
    End If


    Try
      Cursor = Cursors.WaitCursor
      ScreenWait(True, "")

      ' Each part is trimmed, parsed as Long and written back, so " 12, 7" becomes "12,7" before
      ' it goes into the SQL text. Any part that fails to parse, including an empty input, ends
      ' the method with False.
      Dim idList As New List(Of String)
      For Each idPart As String In commaSeparatedIds.Split(","c)
        Dim idValue As Long
        If Not Long.TryParse(idPart.Trim, idValue) Then Return False
        idList.Add(idValue.ToString)
      Next
      commaSeparatedIds = String.Join(",", idList)

      ' For persons, jub.jubiLoeschWeitergabe receives the same Id list before the rows are
      ' removed.
      If table = "Person" Then
        jub.jubiLoeschWeitergabe(commaSeparatedIds)
      End If

      sqlStr = "delete from " & table & " where Id in ( " & commaSeparatedIds & ")"
      ' When the first client delete returns a non-Nothing result, the persons whose mId is in the
      ' list are deleted, and then the client delete is issued once more.
      If hpr5Conn.CallSQL(sqlStr, True, False) IsNot Nothing Then
        If table = "Mandant" Then
          sqlStr = "delete from Person where mId in ( " & commaSeparatedIds & ")"
          hpr5Conn.CallSQL(sqlStr, True, False)
          sqlStr = "delete from " & table & " where Id in ( " & commaSeparatedIds & ")"
          hpr5Conn.CallSQL(sqlStr, True, False)
        End If
      End If


    Catch ex As Exception
      show_msg("Fehler beim Löschen aus der Übersichtsliste: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
      Return False
    Finally
      ' Runs on every exit from the Try, including the early False returns while parsing Ids, so
      ' the wait screen and cursor are reset each time.
      ScreenWait(False, "")
      Cursor = Cursors.Default
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Collects the Tags of all selected clients, deletes them through deleteDbRows and refreshes the
  ''' screen. It does nothing when no client is selected.
  ''' </summary>
  Private Sub MandantenDelete()
    Dim item As ListViewItem
    Dim commaSeparatedIds As String = ""
    If lstMandanten.SelectedItems.Count = 0 Then Return
    For Each item In lstMandanten.SelectedItems
      ' The list is built as ",a,b"; Substring(1) drops the leading comma before the call.
      commaSeparatedIds &= "," & item.Tag
    Next
    If Not deleteDbRows(commaSeparatedIds.Substring(1), "Mandant") Then
      Exit Sub
    End If
    ' After the list is refilled, an empty list clears the client panel; otherwise the first
    ' client is selected and shown. The person list is refreshed in both cases.
    mandantenFillLstVw()
    If lstMandanten.Items.Count = 0 Then
      fillPnlMandant("")
    Else
      lstMandanten.Items(0).Selected = True
      showMandant(True)
    End If
    personenFillLstVw(False, "", False, False)
  End Sub

  Private Sub ctxMandantenDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMandantenDelete.Click
    MandantenDelete()
  End Sub

  ''' <summary>
  ''' Shows the calculation-basis tab, loaded with the active template from HPRSettings.
  ''' </summary>
  Private Sub showRG()
    Try
      ScreenWait(True, "")

      ' Leaving the person tab with changes and save permission sets both showRGinterim and
      ' personIsDirty.
      If tbcRG.SelectedTab Is tabPersonenDaten AndAlso HPRSettings.berechtigungSpeichern AndAlso isPersonChanged() Then
        showRGinterim = True
        personIsDirty = True
      End If
      cmbBewertungsVerfahren.Text = HPRSettings.getAktVorlage()
      fillPnlRechenGrundlagen(cmbBewertungsVerfahren.Text)

    Catch ex As Exception
      MsgBox("Fehler in Zeile 6881: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
    Finally
      ScreenWait(False, "")
    End Try

    ' alllowTabControlDeselect is raised only for this programmatic tab switch and lowered right
    ' after it; mnuLizenz_Click follows the same pattern.
    alllowTabControlDeselect = True
    tbcRG.SelectTab(tabRechenGrundLage)
    alllowTabControlDeselect = False
  End Sub

  Private Sub menuRechenGrundLagen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRechenGrundLagen.Click
    showRG()
  End Sub

  Private Sub mnuLizenz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLizenz.Click
    alllowTabControlDeselect = True
    tbcRG.SelectTab(tabPageLizenz)
    alllowTabControlDeselect = False
  End Sub

  Private Sub mnuDBKomprimieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDBKomprimieren.Click
    If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
      komprimiereMDB()
    Else
      Try
        ' Databases other than Access are shrunk with DBCC SHRINKDATABASE. Each "]" in the name is
        ' doubled so the name stays one bracketed identifier; for example, "a]b" becomes "[a]]b]".
        hpr5Conn.CallSQL("DBCC SHRINKDATABASE ( [" & hpr5Conn.db.Replace("]", "]]") & "] )", True, False)
        MsgBox("Komprimieren der Datenbank beendet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
      Catch ex As Exception
        MsgBox("Fehler beim Komprimieren: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
      End Try
    End If
  End Sub

  Private Sub mnuDBSichern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDBSichern.Click
    Try
      If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
        backupMDB()
      Else
        sqlServer.backupSQLDB()
      End If
    Catch ex As Exception
      MsgBox("Fehler beim Komprimieren: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
    End Try
  End Sub

  Private Sub btnDatabasesSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    If sucheMDB() Then buildStartScreen()
  End Sub

  Private Sub mnuPersonDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPersonDelete.Click
    personenDelete()
  End Sub

  ''' <summary>
  ''' When no person is selected in the list, the Id held in txtPersonId is deleted instead.
  ''' </summary>
  Private Sub personenDelete()
    Dim item As ListViewItem
    Dim commaSeparatedIds As String = ""
    If lstPersonen.SelectedItems.Count = 0 Then
      commaSeparatedIds = "," & txtPersonId.Text
    Else
      For Each item In lstPersonen.SelectedItems
        commaSeparatedIds &= "," & item.Tag
      Next
    End If
    If Not deleteDbRows(commaSeparatedIds.Substring(1), "Person") Then
      Exit Sub
    End If
    ' After the list is refilled, the first person is selected and both panels are filled from its
    ' Tag; an empty list fills them with -1.
    personenFillLstVw(False, "", False, False)
    If lstPersonen.Items.Count > 0 Then
      lstPersonen.Items(0).Selected = True
      fillPnlPerson(CLng(lstPersonen.SelectedItems(0).Tag))
      fillPnlEigeneFelder(CLng(lstPersonen.SelectedItems(0).Tag))
    Else
      fillPnlPerson(-1L)
      fillPnlEigeneFelder(-1L)
    End If
  End Sub

  Private Sub ctxPersonenDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxPersonenDelete.Click
    personenDelete()
  End Sub

  ''' <summary>
  ''' Sets up the client menu before it opens. The delete entry's text follows the selection count,
  ''' so three selected clients give "3 Mandanten löschen", and the entry is enabled only with
  ''' delete permission.
  ''' </summary>
  Private Sub mandantMnuBerechtigungen()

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
    ' The per-client vector calculation entry is enabled only while the client tab is selected.
    If tbcRG.SelectedTab.Name = tabMandant.Name Then
      mnuVekBerMandant.Enabled = True
    Else
      mnuVekBerMandant.Enabled = False
    End If
  End Sub

  Private Sub mnuMandant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMandant.Click
    mandantMnuBerechtigungen()
  End Sub

  Private Sub personenMnuBerechtigungen()

    Dim settingParts() As String
    Dim res As String = HPRSettings.getListViewSetting("lstPersonen")
    settingParts = res.Split(";"c)

    ' The delete entry is enabled here only when several persons are selected; with zero or one
    ' selected, its Enabled state is left as it was.
    If lstPersonen.SelectedItems.Count = 0 Then
      mnuPersonDelete.Text = "Person löschen"
    ElseIf lstPersonen.SelectedItems.Count = 1 Then
      mnuPersonDelete.Text = "Person löschen"
    Else
      mnuPersonDelete.Text = lstPersonen.SelectedItems.Count & " Personen löschen"
      mnuPersonDelete.Enabled = True
      ' DoEvents processes pending window messages before the handler returns.
      System.Windows.Forms.Application.DoEvents()
    End If
  End Sub

  Private Sub mnuPerson_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPerson.Click
    personenMnuBerechtigungen()
    setMnuInfolist()
  End Sub

  Private Sub ctxPersonPersonenEinfügen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxPersonPersonenEinfügen.Click
    personenEinfügen()
  End Sub

  ''' <summary>
  ''' Sends the toolbar delete to the handler for the selected tab; other tabs do nothing.
  ''' Permissions are refreshed and the cursor is reset afterwards, even when a delete throws.
  ''' </summary>
  Private Sub delete()
    Cursor = Cursors.WaitCursor
    Try
      Select Case tbcRG.SelectedTab.Name
        Case tabMandant.Name
          MandantenDelete()

        Case tabPersonenDaten.Name
          personenDelete()

        Case tabBeihilfe.Name
          deleteBeihilfeTarif()

      End Select
    Catch ex As Exception
      show_msg("Fehler: " & ex.Message & vbNewLine & "Das Löschen konnte nicht durchgeführt werden!", Nothing, True, MsgBoxStyle.Exclamation)
    Finally
      setBerechtigungen()
      Cursor = Cursors.Default
    End Try
  End Sub

  Private Sub toolDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolDelete.Click
    delete()
  End Sub

  Private Sub FrmBestand_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    ' When the form opens on the licence tab, focus moves into the licence box so typing can start
    ' at once.
    If tbcRG.SelectedTab.Name = tabPageLizenz.Name Then
      txtLicence.Focus()
    End If
  End Sub

  Private Sub cmbVersorgungsart_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVersorgungsart.DropDownClosed
    askKeepingVektor()
  End Sub

  ''' <summary>
  ''' Rebuilds the person-group list for the chosen type of provision while trying to keep the
  ''' previously selected index.
  ''' </summary>
  Private Sub cmbVersorgungsart_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbVersorgungsart.SelectedIndexChanged
    Dim ind As Integer = cmbPersonenGruppe.SelectedIndex
    ' While ansichtNicht is set, cmbPersonenGruppe_SelectedIndexChanged returns early as the items
    ' are cleared and refilled; the view is rebuilt once at the end instead.
    ansichtNicht = True
    Try
      ' Column 1 of grdJubi is visible only for Beamtenversorgung.
      grdJubi.Columns(1).Visible = (cmbVersorgungsart.Text = "Beamtenversorgung")
      If cmbVersorgungsart.Text = "Beamtenversorgung" Then
        With cmbPersonenGruppe.Items
          .Clear()
          .Add("Aktive(r)")
          .Add("ehem. Aktive(r)")
          .Add("Versorgungsempfänger")
          .Add("Waise")
          .Add("Waise (lebensl. Zahlung)")
          .Add("Witwe(r)")
          .Add("Invalide")
        End With
        ' The extra group is added only when the Bundesland name equals entry 13 or 14 of
        ' PrConst.bundesLand.
        If clsbundesland.name = PrConst.bundesLand(13) OrElse clsbundesland.name = PrConst.bundesLand(14) Then
          cmbPersonenGruppe.Items.Add("Beamte auf Zeit")
        End If

        ' An old index beyond the new list falls back to a default, which is 5 here and 0 in the
        ' other branches. For example, "Invalide" (index 6) followed by a switch to Kapitalzusage,
        ' which has two items, selects "Aktive(r)".
        If ind < cmbPersonenGruppe.Items.Count Then cmbPersonenGruppe.SelectedIndex = ind Else cmbPersonenGruppe.SelectedIndex = 5
      ElseIf cmbVersorgungsart.Text = "Kapitalzusage" Then
        With cmbPersonenGruppe.Items
          .Clear()
          .Add("Aktive(r)")
          .Add("ehem. Aktive(r)")
        End With
        If ind < cmbPersonenGruppe.Items.Count Then cmbPersonenGruppe.SelectedIndex = ind Else cmbPersonenGruppe.SelectedIndex = 0
      Else
        With cmbPersonenGruppe.Items
          .Clear()
          .Add("Aktive(r)")
          .Add("ehem. Aktive(r)")
          .Add("Rentner(in)")
          .Add("Waise")
          .Add("Waise (lebensl. Zahlung)")
          .Add("Witwe(r)")
          .Add("Invalide")
        End With
        If ind < cmbPersonenGruppe.Items.Count Then cmbPersonenGruppe.SelectedIndex = ind Else cmbPersonenGruppe.SelectedIndex = 0
      End If
    Catch ex As Exception
      ' On any error the first group is selected; ansichtNicht is still set at that point, so the
      ' group handler skips its work.
      cmbPersonenGruppe.SelectedIndex = 0
    End Try
    ansichtNicht = False
    handleBAZ()
    buildPersonenDatenAnsicht()
  End Sub

  Private Sub askKeepingVektor()
  End Sub

  ''' <summary>
  ''' Rebuilds the person view for the new group unless a list rebuild (ansichtNicht) or doNothing
  ''' suppresses it.
  ''' </summary>
  Private Sub cmbPersonenGruppe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPersonenGruppe.SelectedIndexChanged
    If ansichtNicht Then Return
    If doNothing = True Then Return
    handleBAZ()
    buildPersonenDatenAnsicht()
    updateBeamtenVektorOnScreen()
    ' In the TORLALIN version, choosing a former active person sets the value to 100 %.
    If PrConst.TORLALINVersion AndAlso "ehem. Aktive(r)" = cmbPersonenGruppe.Text Then
      txtIrWert.Text = "100"
      cmbIrWertArt.Text = "%"
    End If
  End Sub

End Class
