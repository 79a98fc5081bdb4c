' Handles a batch of form events for the client and person views. They open a person from the info
' list, check for an update and start it, and copy a client together with every person in its
' list. They also mark the person as changed when a panel's cached data differs on validation, and
' set the interest fields from the chosen interest basis. The field alllowTabControlDeselect is
' raised only around programmatic tab switches and lowered right after. mandantKopieren sets
' selectedPersonen and selectedPersonen4move before it calls saveMandant and personEinfügen, and
' the constructor registers the form with frmBestandFunc, which also receives both list selection
' changes.
Option Explicit On
Imports System.Net
Imports System.Text
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml
Imports HPR6.FrmBestand.colBVitem
Imports HPR6.FrmBestand.colBVitem.colVektorItem
Imports System.ComponentModel

Partial Friend Class FrmBestandNewLook
	Inherits System.Windows.Forms.Form

	Private Sub lstInfo_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstInfo.MouseDoubleClick
		' The handler does nothing unless glob_break is True.
		If glob_break = False Then Exit Sub
		Try
			Dim PersID As Long

			' Sub-item index 5 carries the person id. An empty selection or non-numeric text
			' throws, and the catch reports it and ends the handler.
			PersID = CType(sender, System.Windows.Forms.ListView).SelectedItems(0).SubItems(5).Text

			' Personenpanel füllen
			fillPnlPerson(PersID)
			' eigene Felder füllen
			fillPnlEigeneFelder(PersID)
			' The flag is True only for the duration of this SelectTab call, which marks the
			' switch to the person data tab as programmatic.
			alllowTabControlDeselect = True
			Me.tbcRG.SelectTab(tabPersonenDaten)
			alllowTabControlDeselect = False
			' die Funktionen und Panelberechtigungen rausfiltern
			setBerechtigungen()

			My.Settings.LetztePersonen = CStr(PersID)

			Dim lstVwItem As System.Windows.Forms.ListViewItem
			' The client id comes from the first row of the Person table; if that table has no
			' rows, this throws and the catch shows the message.
			Dim mId As Long = mdsPersonen.DataTable("Person").Rows(0)("MID")
			My.Settings.LetzteMandanten = mdsPersonen.DataTable("Person").Rows(0)("MID")
			For Each lstVwItem In lstMandanten.Items
				' Each client whose Tag equals mId is selected, scrolled into view and triggers a
				' refill of the person list, and every other client is deselected.
				If lstVwItem.Tag = mId Then
					lstVwItem.Selected = True
					lstVwItem.EnsureVisible()
					personenFillLstVw(False, "", False, False)
				Else
					lstVwItem.Selected = False
				End If
			Next

			' die Selection der Personen löschen vor einem Suchlauf
			For Each lstVwItem In Me.lstPersonen.SelectedItems
				lstVwItem.Selected = False
			Next

			' dann adressierte Person wieder auswählen und sichtbar machen
			For Each lstVwItem In Me.lstPersonen.Items
				' Only the first person whose Tag equals PersID is reselected, because the loop
				' exits on the first match.
				If lstVwItem.Tag = PersID Then
					lstVwItem.Selected = True
					lstVwItem.EnsureVisible()
					Exit For
				End If
			Next

		Catch exp As Exception
			' An empty selection, a non-numeric id and any failure in the fill calls all end up
			' here as one warning box.
			MsgBox(exp.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
		End Try
	End Sub

	Private Sub ctxPersonenSuchen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' Shows the person search panel in place of the client search panel and switches to the
		' search tab with the deselect flag raised.
		alllowTabControlDeselect = True
		pnlSuchenPerson.Visible = True
		pnlSuchenMandant.Visible = False
		Me.tbcRG.SelectTab(TabPageSuchen)
		alllowTabControlDeselect = False
	End Sub

	Private Sub mnuSystem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSystem.DropDownOpening
		' Removing a lock is offered only while the lock icon is visible and the person data tab
		' or the client tab is selected.
		If StatusStripLockedIcon.Visible = True Then
			Select Case tbcRG.SelectedTab.Name
				Case tabPersonenDaten.Name
					mnuSperrungloeschen.Enabled = True
				Case tabMandant.Name
					mnuSperrungloeschen.Enabled = True
				Case Else
					mnuSperrungloeschen.Enabled = False
			End Select
		Else
			mnuSperrungloeschen.Enabled = False
		End If

		If isDemoLizenz Then
			mnuLizenz.ForeColor = Color.Red
		Else
			' Without a demo licence, the licence entry takes another menu item's colour as its
			' normal colour.
			mnuLizenz.ForeColor = mnuBeihilfe.ForeColor
		End If
	End Sub

	Private Sub ctxPersonBerechnen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxPersonBerechnen.Click
		Try
			berechnen()
		Catch exp As Exception
			MsgBox("Fehler in Zeile 14780: " & exp.Message & vbCrLf & exp.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
		End Try

	End Sub

	Private Sub ctxPersonDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonDrucken.Click
		listenDruck("Person")
	End Sub

	Private Sub ctxMandantDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantDrucken.Click
		listenDruck("Mandant")
	End Sub

	Private Sub ctxMandantBerechnen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMandantBerechnen.Click
		Try
			berechnen()
		Catch exp As Exception
			MsgBox("Fehler in Zeile 14793: " & exp.Message & vbCrLf & exp.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
		End Try
	End Sub

	Private Sub cmbGeschlecht_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		fetchBeihilfe()
	End Sub

	Private Sub tlUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlUpdate.Click

		Dim wcUpdater As New WebClient
		Dim dokument As String
		Dim newVersOnInternet As String = ""
		Dim colOnline As New Collection
		Dim colOffline As New Collection
		Dim myString As String = ""
		Dim myText As String = ""
		' ToString(1) keeps only the major component, so version 6.x.y gives "6".
		Dim currentVersion As String = My.Application.Info.Version.ToString(1)

		System.Windows.Forms.Application.DoEvents()
		Try
			Try
				Me.Cursor = Cursors.WaitCursor
				dokument = wcUpdater.DownloadString("http://www.rueckstellung-service.example/download/updates/version.xml")
				Dim newDokument As New XmlDocument
				' With no resolver, loading the document fetches no external DTDs or entities.
				newDokument.XmlResolver = Nothing
				newDokument.LoadXml(dokument)
				newVersOnInternet = newDokument.GetElementsByTagName("Version").Item(0).InnerText
				' Collects the MSGn texts between the two versions: with current "6" and online
				' "8" it appends MSG7 and then MSG8, and with online not above current the loop
				' runs zero times.
				For i As Integer = CInt(CDbl(currentVersion) + 1) To CInt(newVersOnInternet)
					If newDokument.GetElementsByTagName("MSG" & i).Count > 0 Then
						myText = myText & newDokument.GetElementsByTagName("MSG" & i).Item(0).InnerText & vbCrLf
					End If
				Next
			Catch ex As Exception
				' A failed download, parse or conversion leaves its text here, which skips the
				' comparison below and opens frmAktualisieren at the end.
				myString = "show frmAktualisieren" & vbCrLf & ex.Message
			Finally
				Me.Cursor = Cursors.Default
			End Try

			If myString.Length = 0 Then
				' A document without version text leads to the same dialog.
				If newVersOnInternet.Length = 0 Then
					myString = "show frmAktualisieren"
				Else
					If Not IsNumeric(currentVersion) Then currentVersion = "0"
					If Not IsNumeric(newVersOnInternet) Then
						MsgBox("Keine Berechtigung vorhanden!", vbInformation, "HPR Pensionsrückstellung")
						Exit Sub
					End If

					' Compares as Single after prefixing "0" to the current version: "6" becomes
					' "06", or 6, so online "7" asks the user and online "6" reports no newer
					' version and exits.
					If CSng(newVersOnInternet) > CSng("0" & currentVersion) Then
						If MsgBox("Es ist eine neuere Version verfügbar. Soll die Aktualisierung jetzt geladen werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Exit Sub
					Else
						MsgBox("Keine höhere Version gefunden!", vbInformation, "HPR Pensionsrückstellung")
						Exit Sub
					End If
					' Open unsaved changes can cancel the update before anything is written.
					If lookForDirtyPanelOrCancel() Then Exit Sub
					Try
						Me.Cursor = Cursors.WaitCursor
						' Checks write access by creating and then deleting upd.txt in the current
						' directory; any failure shows the missing rights message for
						' applicationPath and returns.
						Dim fileScopeDataInput As FileStream = File.Create("upd.txt") ' neue Datei anlegen
						fileScopeDataInput.Close()
						If Dir("upd.txt") = "" Then
							show_msg("Sie haben keine Berechtigung im Verzeichnis " & applicationPath & " Dateien zu erstellen." &
											vbCrLf & "Bitte wenden Sie sich an Ihren Administrator.", vbExclamation)
							Return
						Else
							Kill("upd.txt")
						End If
					Catch exc As Exception
						show_msg("Sie haben keine Berechtigung im Verzeichnis " & applicationPath & " Dateien zu erstellen." &
										vbCrLf & "Bitte wenden Sie sich an Ihren Administrator.", vbExclamation)
						Return
					Finally
						Me.Cursor = Cursors.Default
					End Try

					Try
						Me.Cursor = Cursors.WaitCursor
					Catch exp As System.Exception

					Finally
						Me.Cursor = Cursors.Default
					End Try

					' The online version is stored in the settings before the updater is launched.
					My.Settings.InternetVersion = newVersOnInternet
					Try
						' A missing updater is only reported; the start is still attempted, its
						' failure is also only shown, and the form closes either way.
						If Not System.IO.File.Exists(applicationPath & "\Updater60.exe") Then
							MsgBox(applicationPath & "\Updater60.exe nicht vorhanden")
						End If
					Catch exp As Exception
						MsgBox(exp.Message)
					End Try

					Try
						Process.Start(applicationPath & "\Updater60.exe")
					Catch exp As Exception
						MsgBox(exp.Message)
					End Try
					' The collected MSG texts are shown after the form has been closed.
					Me.Close()
					If myText.Length > 0 Then
						MsgBox(myText, , "HPR Pensionsrückstellung")
					End If
					Exit Sub
				End If
			End If
		Catch exUpdate As Exception
			' Any other failure in the update path is reported here and the wait screen is turned
			' off.
			show_msg("Die Aktualisierung konnte nicht gestartet werden: " & exUpdate.Message, Nothing, True, MsgBoxStyle.Exclamation)
			ScreenWait(False, "")
			Exit Sub
		End Try

		If myString.Length = 0 Then
			PrAllg.show_msg("Keine höhere Version gefunden!", vbInformation)
		Else
			' Reached when the check failed or returned no version, so the user can go on through
			' the frmAktualisieren dialog.
			Dim obj As New frmAktualisieren
			obj.ShowDialog()
		End If

	End Sub

	Private Sub DownloadFileCallback(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
		' After the asynchronous download finishes, starts updater.exe, closes the form and ends
		' the process at once with End.
		Process.Start(applicationPath & "\updater.exe")
		Me.Close()
		End
	End Sub

	Private Sub DownloadProgressCallback(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
		' ProgressPercentage runs from 0 to 100, which matches the bar's value range.
		ToolStripProgressBar1.Value = e.ProgressPercentage
	End Sub

	Private Sub lstPersonen_RetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs) Handles lstPersonen.RetrieveVirtualItem
		' In virtual mode each requested item only shows its own index as text.
		e.Item = New ListViewItem(e.ItemIndex.ToString())
	End Sub

	Private Sub ToolStripMenuGrdErgebnisKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuGrdErgebnisKopieren.Click
		' Selecting all cells first makes the copied content cover the whole grid and not just the
		' current selection.
		grdErgebnis.SelectAll()
		Clipboard.SetDataObject(grdErgebnis.GetClipboardContent())
		ContextMenuGrdErgebnis.Close()

	End Sub

	Private Sub cmbMandantZinsArt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMandantZins.SelectedIndexChanged
		' ZINSEN
		Select Case cmbMandantZins.Text
			' EStG bases show fixed rates in parentheses and lock all three fields.
			Case "EStG", "EStG Zinssätze"
				txtMandantZinsVers.Text = "(6)"
				txtMandantZinsBH.Text = "(5,5)"
				txtMandantZinsATZ.Text = "(5,5)"
				txtMandantZinsVers.Enabled = False
				txtMandantZinsBH.Enabled = False
				txtMandantZinsATZ.Enabled = False
			' The calculation-basis choice clears and locks all three fields.
			Case "(Rechengrundlagen)"
				txtMandantZinsATZ.Text = ""
				txtMandantZinsBH.Text = ""
				txtMandantZinsVers.Text = ""
				txtMandantZinsVers.Enabled = False
				txtMandantZinsBH.Enabled = False
				txtMandantZinsATZ.Enabled = False
			Case Else
				' Each field is enabled by the global flags, and the pension field only when
				' neither glob_NurAtz nor glob_NurJubi is set.
				txtMandantZinsVers.Enabled = Not GlobalVars.glob_NurAtz And Not GlobalVars.glob_NurJubi
				txtMandantZinsBH.Enabled = GlobalVars.glob_beih
				txtMandantZinsATZ.Enabled = GlobalVars.glob_atz
				txtMandantZinsVers.Text = ""
				txtMandantZinsBH.Text = ""
				txtMandantZinsATZ.Text = ""
		End Select
		' Applies the client text colouring after the fields change.
		mandantTextColor(sender)
	End Sub

	Private Sub txtRgfGehaltEingabe_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRgfGehaltEingabe.TextChanged
	End Sub

	''' <summary>
	''' Copies the current client by saving it under a new name with an empty id, then inserting all
	''' persons of its person list into the copy.
	''' </summary>
	Private Sub mandantKopieren()
		Dim intI As Integer
		Dim personenMid As New StringBuilder

		intI = 1
		Try
			ScreenWait(True, "")
			show_msg("Kopiere Mandant", Nothing, False, MsgBoxStyle.Exclamation)
			System.Windows.Forms.Application.DoEvents()
			' Joins the Tags of all listed persons with a leading ";", for example tags 12 and 15
			' give ";12;15", and Substring(1) trims that to "12;15"; an empty list gives "".
			For intI = 0 To lstPersonen.Items.Count - 1
				personenMid = personenMid.Append(";" & lstPersonen.Items(intI).Tag.ToString)
			Next
			If personenMid.Length = 0 Then
				selectedPersonen = ""
			Else
				selectedPersonen = personenMid.ToString.Substring(1)
			End If
			selectedPersonen4move = False
			txt_mp_MandantId.Text = ""

			' The name is cut to 40 characters so the suffix fits, and then to 50 after it is
			' added.
			If txt_mp_Mitglied.TextLength > 40 Then txt_mp_Mitglied.Text = txt_mp_Mitglied.Text.Substring(0, 40)
			' "Name (Kopie)" is used when free; otherwise the counter rises until "Name (Kopie n
			' )" is not yet in the client list.
			If frmBestandFunc.existsMandantNummer(txt_mp_Mitglied.Text & " (Kopie)", Me.lstMandanten) = True Then
				While frmBestandFunc.existsMandantNummer(txt_mp_Mitglied.Text & " (Kopie " & intI & " )", Me.lstMandanten) = True
					intI += 1
				End While
				txt_mp_Mitglied.Text = txt_mp_Mitglied.Text & " (Kopie " & intI & " )"
			Else
				txt_mp_Mitglied.Text = txt_mp_Mitglied.Text & " (Kopie)"
			End If
			If txt_mp_Mitglied.TextLength > 50 Then txt_mp_Mitglied.Text = txt_mp_Mitglied.Text.Substring(0, 50)
			' Persons are copied only when the client was saved successfully.
			If saveMandant() = True Then 'Speichert den Mandanten und verändert die Pnl_Mandant_Tag
				show_msg("Kopiere Personen", Nothing, False, MsgBoxStyle.Exclamation)
				System.Windows.Forms.Application.DoEvents()
				selectedPersonen4move = False
				personenEinfügen()
			End If
		Catch exp As Exception
			show_msg(exp.Message, Nothing, True, MsgBoxStyle.Exclamation)
		Finally
			' The wait screen is always turned off, and the status message is cleared afterwards.
			ScreenWait(False, "")
		End Try
		show_msg("", Nothing, True, MsgBoxStyle.Exclamation)
	End Sub


	Private Sub mnuMandantKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMandantKopieren.Click
		mandantKopieren()
	End Sub

	Private Sub pnlPersonenDaten_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gbPersonendaten.Validating
		' Each Validating handler below sets the status to changed, stamps the current time and
		' sets personIsDirty when FormHelper finds the group's cached data changed.
		If FormHelper.isDatenCacheChanged(gbPersonendaten) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlBezuegeBeamten_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gbBezuegeBeamten.Validating
		If FormHelper.isDatenCacheChanged(gbBezuegeBeamten) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlKuerzungsFaktor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tabTeilzeit.Validating
		If FormHelper.isDatenCacheChanged(tabTeilzeit) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlAbweichung_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gbAbweichungen.Validating
		If FormHelper.isDatenCacheChanged(pnlAbweichungen) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlOption_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tabBeihilfeDaten.Validating
		If FormHelper.isDatenCacheChanged(tabBeihilfeDaten) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlBezuege_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gbBezuege.Validating
		If FormHelper.isDatenCacheChanged(gbBezuege) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlVersorgungsLeistungen_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles gbBezuegeDynamik.Validating
		If FormHelper.isDatenCacheChanged(gbBezuegeDynamik) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	Private Sub pnlErgebnis_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles tabTeilwerte.Validating
		If FormHelper.isDatenCacheChanged(tabTeilwerte) Then
			lblStatus.Text = "Geändert"
			lblAendDatum.Text = Now
			personIsDirty = True
		End If
	End Sub

	''' <summary>
	''' The context menu uses the same copy routine as the main menu.
	''' </summary>
	Private Sub ctxMandantKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxMandantKopieren.Click
		mandantKopieren()
	End Sub

	Private Sub btnOptionenHPRFarben_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Restores the fixed colour scheme of the options group and panel.
		gbOpt.ForeColor = Color.Black
		Panel3.BackColor = Color.SlateGray
		gbOpt.BackColor = SystemColors.ControlLight
		gbOpt.TextBackColor = Color.Gold
		gbOpt.BorderColor = Color.FromArgb(0, 70, 80, 100)
	End Sub

	'MANDANTEN NAVIGATION

	Private Sub lstMandanten_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMandanten.SelectedIndexChanged
		' Both list selection changes are passed on unchanged to frmBestandFunc.
		frmBestandFunc.mandantIndexChanged()
	End Sub

	Private Sub lstPersonen_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPersonen.SelectedIndexChanged
		frmBestandFunc.personIndexChanged()
	End Sub

	Dim tabLetztesAktivesName As String = "tabMandant"
	''' <summary>
	''' True only while this class switches tabs in code.
	''' </summary>
	Dim alllowTabControlDeselect As Boolean = False
	Dim lstMandantenSortCol As Integer = -1
	Dim lstPersonenSortCol As Integer = -1
	''' <summary>
	''' Semicolon-separated person ids, filled by mandantKopieren before the persons are inserted.
	''' </summary>
	Dim selectedPersonen As String = ""
	''' <summary>
	''' Set to True by the Validating handlers when a panel's cached data differs.
	''' </summary>
	Dim personIsDirty As Boolean = False
	Dim kennwortEingabeOk As Boolean = False
	Dim datenCacheMP As System.Data.DataTable = Nothing
	Dim datenCache2 As System.Data.DataTable = Nothing
	Dim ansichtNicht As Boolean = False
	Dim doNothing As Boolean = False
	Dim letzteBerechnetePerson As Long = 0
	Dim showRGinterim As Boolean = False
	Dim planungsDingsStarted As Boolean = False
	Dim frmDeactiveated As Boolean = False

#Region "talking to frmclass"   ' Functions, Being called OUTSIDE of this calss
	''' <summary>
	''' Builds the controls first, then runs frmBestandFunc.frmNew and registers this form as
	''' globFrmBestandNew.
	''' </summary>
	Public Sub New()

		InitializeComponent()

		frmBestandFunc.frmNew()

		frmBestandFunc.globFrmBestandNew = Me

	End Sub
#End Region

#Region "Mandantennavigation"
	Friend mVersArt As String = ""
	Friend mPersGruppe As String = ""
	Friend aktAnsicht As String = ""
	''' <summary>
	''' Shown text for an incomplete installation that lacks the report runtime.
	''' </summary>
	Dim fehlerMeldungCRX As String = "Die Installation ist nicht vollständig!" & vbCrLf & vbCrLf & "Auf dem Stick befindet sich das Verzeichnis 'SAP CrystalReports'." & vbCrLf & "Bitte starten Sie von dort die Datei 'CRRuntime_32bit_13_0_xx.msi'" & vbCrLf & vbCrLf & "Bei Bedarf können Sie sich mit unserem Support support@rueckstellung-service.example in Verbindung setzen"


#End Region

End Class
