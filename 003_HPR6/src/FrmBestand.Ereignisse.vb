' Event handlers for the FrmBestand form that turn clicks, key presses and value changes into
' actions. The actions include writing a system parameter, launching the external export program,
' opening dialogs and then refreshing the mandant and person lists, filtering persons by group,
' and scaling the control tree when zooming. Several handlers share form-level state: aktAnsicht,
' searchFilter, selectedPersonen, oldZoom and planungsDingsStarted. Persons dragged from
' lstPersonen reach lstMandanten only as a ListView selected-item collection. The many small
' change handlers under "Validierungen" hand the affected tab page to execute, and
' tbcErweiterungen draws each tab header with a colour chosen by the page's Tag.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.IO.Compression
Imports System.Data.SqlTypes

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private WithEvents labatzswitch As Label


#Region "Events"
    ''' <summary>
    ''' Maps the three combo texts to the one-letter codes I, V and N and stores them as system
    ''' parameter "JubiAllg". Any other text writes nothing, but the person data view is still
    ''' rebuilt.
    ''' </summary>
    Private Sub cmbJubiAllgemein_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbJubiAllgemein.SelectedValueChanged
        Select Case cmbJubiAllgemein.Text
            Case "immer verwenden"
                sysparFNC.setSysPar("JubiAllg", "I")
            Case "als Vorgabe"
                sysparFNC.setSysPar("JubiAllg", "V")
            Case "nicht verwenden"
                sysparFNC.setSysPar("JubiAllg", "N")
        End Select
        ' aktAnsicht is reset to empty before buildPersonenDatenAnsicht rebuilds the view with the
        ' changed setting.
        aktAnsicht = ""
        buildPersonenDatenAnsicht()
    End Sub

    ''' <summary>
    ''' Starts the export program only when HPRExport.exe exists in the application path; otherwise
    ''' it just reports the missing file.
    ''' </summary>
    Private Sub mnuExportbaustein_Click(sender As Object, e As EventArgs) Handles mnuExportbaustein.Click
        Try
            If System.IO.File.Exists(Path.Combine(applicationPath, "HPRExport.exe")) Then
                ' The calculation bases are saved to the database first, so the separately started
                ' program sees the current values through the DATA_MDB argument it is given.
                rechengrundlagen.saveRGToDB()
                Dim Programmstart As Process = Process.Start(Path.Combine(GlobalVars.applicationPath, "HPRExport.exe"), "DATA_MDB=" & GlobalVars.DATA_MDB)
                ' Process.Start returns as soon as the process is launched, so this flag records
                ' only that the start happened, not that the export finished.
                planungsDingsStarted = True
            Else
                MsgBox(Path.Combine(GlobalVars.applicationPath, "HPRExport.exe") & " nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 16631: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Toggling the BAZ checkbox first shows or hides the election-date fields, then refreshes the
    ''' civil-servant vector shown on screen.
    ''' </summary>
    Private Sub chkIsBeamterAufZeit_CheckedChanged(sender As Object, e As EventArgs) Handles chkIsBeamterAufZeit.CheckedChanged
        handleBAZBeginn()
        updateBeamtenVektorOnScreen()
    End Sub

    Private Sub handleBAZBeginn()
        lblBAZWahl.Visible = chkIsBeamterAufZeit.Checked
        txtBAZWahl.Visible = chkIsBeamterAufZeit.Checked
    End Sub

    Private Sub ctxMandantsuchen_Click(sender As Object, e As EventArgs) Handles ctxMandantsuchen.Click
        mandantenSuchmaskeOpen()
    End Sub

    Private Sub mnuMandantPersonenInsert_Click(sender As Object, e As EventArgs) Handles mnuMandantPersonenInsert.Click
        personenEinfügen()
    End Sub

    Private Sub ctxMandantVektorenBerechnen_Click(sender As Object, e As EventArgs) Handles ctxMandantVektorenBerechnen.Click
        mandantVektorenBerechnen()
    End Sub

    ''' <summary>
    ''' Typing "g" or "G" replaces the whole field content with an uppercase "G" and discards the
    ''' keystroke itself; sender is late-bound, so it must be a control with a Text property.
    ''' </summary>
    Private Sub txtBSSAGEAbschlaege_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBSSAGEAbschlaege.KeyPress
        If e.KeyChar.ToString.ToUpper = "G" Then
            sender.Text = "G"
            e.Handled = True
            Exit Sub
        End If
        ' Allowed are digits, backspace (Chr 8), Ctrl+V (Chr 22) and Ctrl+C (Chr 3); every other
        ' key is swallowed.
        If ("1234567890" & Chr(08) & Chr(22) & Chr(03) & Chr(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Both lists are refilled after the modal dialog closes, so imported data shows at once;
    ''' ScreenWait(False) runs after the Try block, so it also runs when an error was shown.
    ''' </summary>
    Private Sub mnuImportExportNeu_Click(sender As Object, e As EventArgs) Handles mnuImportExportNeu.Click
        Try
            Dim f As New frmImpExp
            f.ShowDialog()
            mandantenFillLstVw()
            personenFillLstVw(False, "", False, False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ScreenWait(False, "")
    End Sub

    Private Sub EinstellungenÄndernToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EinstellungenÄndernToolStripMenuItem.Click
        ' Collects the Tag of every selected mandant and joins them with commas; for example, tags
        ' 3 and 7 give "3,7". The form is opened non-modally.
        Dim selmand As New List(Of String)
        For Each lstv As ListViewItem In lstMandanten.SelectedItems
            selmand.Add(lstv.Tag)
        Next
        Dim f As New frmMassenAenderungen(Join(selmand.ToArray, ","))
        f.Show()
    End Sub

    Private Sub menBestandMassenAenderungen_Click(sender As Object, e As EventArgs) Handles menBestandMassenAenderungen.Click
        ' Same form as the context-menu entry, but constructed with an empty selection string.
        Dim f As New frmMassenAenderungen("")
        f.Show()

    End Sub

    Private Sub mnuRentenDynamisieren_Click(sender As Object, e As EventArgs) Handles mnuRentenDynamisieren.Click
        Dim dynFRM As New frmRentenDynamisierung
        ' ShowDialog blocks until the dynamisation dialog closes, so the dialog is disposed and
        ' the mandant redisplayed only after any changes are done.
        dynFRM.ShowDialog()
        dynFRM.Dispose()

        'dynamischer mandant Neuaufbau
        mandantAnzeigen(True)

    End Sub

    'added 14.01.2015: Personenfilterung anstoßen in Bestand-Ansicht
    Private Sub ctxPersonFiltern_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ctxPersonFiltern.DropDownItemClicked
        Dim appmn = DirectCast(e.ClickedItem, ToolStripMenuItem)
        ' The clicked item is toggled before the loop, so the filter built below already includes
        ' the new state.
        appmn.Checked = Not appmn.Checked
        Dim filterBed = "AND Personengruppe in ("
        Dim filtervalue = ""
        Dim tssiSub As ToolStripItem
        ' Every drop-down item is cast to ToolStripMenuItem, so the menu must hold only such
        ' items; any other item type raises InvalidCastException.
        For Each tssiSub In ctxPersonFiltern.DropDownItems
            Dim itm = DirectCast(tssiSub, ToolStripMenuItem)
            If itm.Checked Then
                ' Single quotes in a group name are doubled for the SQL literal; each value is
                ' followed by ", ".
                filtervalue += "'" & itm.Text.Replace("'", "''") & "', "
            End If
        Next
        ' With nothing checked, the list is refilled without a condition, which removes the
        ' filter.
        If filtervalue.Length = 0 Then
            personenFillLstVw(True, "", False, False)
        Else
            ' The trailing ", " is cut off. For example, checking "Aktive(r)" and "Witwe(r)" gives
            ' "AND Personengruppe in ('Aktive(r)', 'Witwe(r)')".
            personenFillLstVw(True, filterBed & filtervalue.Substring(0, filtervalue.Length - 2) & ")", False, False)
        End If
    End Sub

    Private Sub NeuAufbauenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NeuAufbauenToolStripMenuItem.Click
        ' The BhtAlternativ table is emptied before fillBhtAlternativ runs, so the rebuild starts
        ' from an empty table instead of adding to old rows.
        GlobalVars.hpr5Conn.CallSQL("DELETE FROM BhtAlternativ", False, False)
        fillBhtAlternativ()

    End Sub


    Private Sub cmdPersonenSuchen_Click(sender As Object, e As EventArgs) Handles cmdPersonenSuchen.Click
        ' A red button marks an active search filter: clicking while it is red clears the filter
        ' and reloads all persons, otherwise the search is opened.
        If cmdPersonenSuchen.BackColor <> Color.Red Then
            ctxPersonenSuchen_Click(sender, e)
        Else

            cmdPersonenSuchen.BackColor = SystemColors.Control
            personenFillLstVw(False, "", False, False)
            searchFilter = False
        End If

    End Sub

    Private Sub mnuEvtenor_Click(sender As Object, e As EventArgs) Handles mnuEvtenor.Click
        Dim t As New frmEvtenorAnalyse
        t.ShowDialog()

    End Sub
    Private Sub lstMandanten_DragEnter(sender As Object, e As DragEventArgs) Handles lstMandanten.DragEnter

        ' Check for the custom DataFormats.
        If e.Data.GetDataPresent("System.Windows.Forms.ListView+SelectedListViewItemCollection") Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub lstMandanten_DragDrop(sender As Object, e As DragEventArgs) Handles lstMandanten.DragDrop
        ' Translate from screen coordinates
        ' to client area coordinates.
        Dim clientpoint As Point = New Point(e.X, e.Y)
        ' DragEventArgs gives screen coordinates, so the point is converted to client coordinates
        ' before GetItemAt can find the mandant row under the pointer.
        Dim pos As Point = lstMandanten.PointToClient(clientpoint)

        ' Retrieve the ListViewItem that the
        ' mouse pointer is over.
        Dim item As ListViewItem = lstMandanten.GetItemAt(pos.X, pos.Y)

        Dim personen As New List(Of Integer)
        ' selectedPersonen is rebuilt from scratch on each drop as a semicolon list of the dragged
        ' tags; for example, tags 12 and 15 give "12;15".
        selectedPersonen = ""
        ' Retrieve the data stored inside
        ' the SelectedListViewItemCollection.
        For Each lvi As ListViewItem In e.Data.GetData("System.Windows.Forms.ListView+SelectedListViewItemCollection", True)

            ' CInt requires every dragged item's Tag to be numeric; a non-numeric tag throws here.
            personen.Add(CInt(lvi.Tag))
            If selectedPersonen = "" Then
                selectedPersonen = lvi.Tag
            Else
                selectedPersonen = selectedPersonen & (";" & lvi.Tag)
            End If
        Next


    End Sub
#End Region

    ''' <summary>
    ''' Looks up a mandant name by numeric id and returns the ToString of whatever CallSQL returns
    ''' for that query.
    ''' </summary>
    Private Function getName(id As Integer) As String
        Dim result = GlobalVars.hpr5Conn.CallSQL("SELECT MandantName FROM Mandant WHERE id=" & id, True, False)
        Return result.ToString
    End Function

    ''' <summary>
    ''' Rebuilds the person-group choices for the selected provision type. Beamtenversorgung and
    ''' Dynamik differ only in "Versorgungsempfänger" versus "Rentner(in)", Kapitalzusage offers
    ''' only active and former active, and any other type offers just the blank entry.
    ''' </summary>
    Private Sub cmbMandantVersorgungsart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMandantVersorgungsart.SelectedIndexChanged
        Dim text = cmbMandantVersorgungsart.Text.Trim
        If text = "Beamtenversorgung" Then
            With cmbMandantPersonengruppe.Items
                .Clear()
                .Add("")
                .Add("Aktive(r)")
                .Add("ehem. Aktive(r)")
                .Add("Versorgungsempfänger")
                .Add("Waise")
                .Add("Waise (lebensl. Zahlung)")
                .Add("Witwe(r)")
                .Add("Invalide")
            End With
        ElseIf text = "Dynamik" Then
            With cmbMandantPersonengruppe.Items
                .Clear()
                .Add("")
                .Add("Aktive(r)")
                .Add("ehem. Aktive(r)")
                .Add("Rentner(in)")
                .Add("Waise")
                .Add("Waise (lebensl. Zahlung)")
                .Add("Witwe(r)")
                .Add("Invalide")
            End With
        ElseIf text = "Kapitalzusage" Then
            With cmbMandantPersonengruppe.Items
                .Clear()
                .Add("")
                .Add("Aktive(r)")
                .Add("ehem. Aktive(r)")

            End With
        Else
            With cmbMandantPersonengruppe.Items
                .Clear()
                .Add("")
            End With

        End If
        ' Every branch adds an empty first entry, so selecting "" is always possible and leaves no
        ' group chosen after the switch.
        cmbMandantPersonengruppe.SelectedItem = ""
    End Sub

    Private Sub txtSuchenPerson_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSuchenPerson.KeyDown
        If e.KeyCode = Keys.Tab Then

            ' SuppressKeyPress stops the KeyPress that would follow for Tab, so no tab character
            ' is entered into the search text.
            e.SuppressKeyPress = True

        End If
    End Sub

    Private Sub ctxPersonHistorie_Click(sender As Object, e As EventArgs) Handles ctxPersonHistorie.Click
        ' Works only with exactly one selected person; afterwards the person panel is reloaded
        ' from the same tag so changes made in the history dialog show up.
        If lstPersonen.SelectedItems.Count = 1 Then
            Dim historieFrm As New frmHistorie(CInt(lstPersonen.SelectedItems(0).Tag))
            historieFrm.ShowDialog()
            historieFrm.Dispose()
            fillPnlPerson(lstPersonen.SelectedItems(0).Tag)
        End If
    End Sub

    Private Sub lstPersonen_ItemDrag(sender As Object, e As EventArgs) Handles lstPersonen.ItemDrag
        ' The drag starts when a person is dragged with a mouse button held and carries the currently
        ' selected items, and DoDragDrop returns only when the drag has ended.
        lstPersonen.DoDragDrop(lstPersonen.SelectedItems, DragDropEffects.Copy)
    End Sub

    Private Sub txtRechengrundlagen_Click(sender As Object, e As EventArgs) Handles txtRechengrundlagen.Click
        MessageBox.Show(txtRechengrundlagen.Text, "Hinweise", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub cmdReportsSpeichern_Click(sender As Object, e As EventArgs) Handles cmdReportsSpeichern.Click
        globFrmBestand.ScreenWait(True, "")
        ReportViewer.saveSettingsFromGridView(grdReports)
        globFrmBestand.ScreenWait(False, "")
    End Sub

    Private Sub btnAbbrechen_Click(sender As Object, e As EventArgs)
        globFrmBestand.goBack()
    End Sub

    Private Sub mnuZoom_Click(sender As Object, e As EventArgs) Handles mnuZoom100.Click, mnuZoom150.Click, mnuZoom200.Click
        ' One handler serves all three zoom entries: it finds the level from the clicked item's
        ' name, checks only that item, and scales from the previously stored level.
        Dim mnu = DirectCast(sender, ToolStripMenuItem)
        Dim newZoom As Integer = 100
        Select Case mnu.Name
            Case mnuZoom100.Name
                newZoom = 100
            Case mnuZoom150.Name
                newZoom = 150
            Case mnuZoom200.Name
                newZoom = 200
            Case Else
                newZoom = 100
        End Select
        mnuZoom100.Checked = False
        mnuZoom150.Checked = False
        mnuZoom200.Checked = False
        mnu.Checked = True

        zoom(newZoom, oldZoom)
        ' oldZoom must be updated after scaling, because zoomControl scales relative to it; for
        ' example, going from 150 to 200 uses factor 200/150 ≈ 1.33.
        oldZoom = newZoom

    End Sub

    Private Sub zoom(zoom As Integer, oldZoom As Integer)
        ' No scaling happens when the level is unchanged; otherwise the content panel gets scroll
        ' bars and is brought to the front together with the status strip.
        If zoom <> oldZoom Then
            zoomControl(zoom, oldZoom, SplitContainer1)
            pnlContent.AutoScroll = True
            pnlContent.HorizontalScroll.Visible = True
            pnlContent.VerticalScroll.Visible = True
            pnlContent.BringToFront()
            StatusStrip1.BringToFront()

        End If
    End Sub

    Private Sub zoomControl(zoom As Integer, oldZoom As Integer, control As Control)
        ' The factor is relative to the current size. For example, 100 to 150 gives 1.5, so a
        ' 200-pixel-wide control becomes 300 and location (40,10) becomes (60,15); results are
        ' converted back to integers on assignment.
        Dim factor As Single = zoom / oldZoom
        control.Width = control.Width * factor
        control.Height = control.Height * factor
        control.Location = New Point(control.Location.X * factor, control.Location.Y * factor)
        ' The recursion scales every descendant, so the whole SplitContainer1 tree keeps its
        ' proportions.
        For Each child As Control In control.Controls
            zoomControl(zoom, oldZoom, child)
        Next

    End Sub

    Private Sub loadReports()
        Try
            ' Downloads ReportsFR.zip from updateRootPath to Reports\Reports.zip under the program
            ' data folder.
            Dim url = getProgramData() & "\Reports\Reports.zip"
            Dim WC = New WebClient
            WC.DownloadFile(updateRootPath & "ReportsFR.zip", url)
            WC = Nothing
            ' Each call extracts into a new GUID-named temp folder, so ExtractToDirectory never
            ' meets files left from an earlier run.
            Dim tempd = Path.GetTempPath + Guid.NewGuid.ToString
            ZipFile.ExtractToDirectory(url, tempd)
            ' The extracted files are copied over the Reports folder with overwrite set to True.
            My.Computer.FileSystem.CopyDirectory(tempd, getProgramData() & "\Reports\", True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


#Region "Validierungen"

    Private Sub txtBemerkungen_TextChanged(sender As Object, e As EventArgs) Handles txtBemerkungen.TextChanged
        ' The tab's tooltip mirrors the remark text, so the remark can be read by hovering over
        ' the tab header.
        tabHinweis.ToolTipText = txtBemerkungen.Text
        execute(tabHinweis)
    End Sub

#Region "Teilzeit"
    ''' <summary>
    ''' This and the following change handlers each pass the tab page they belong to to execute, so
    ''' any edit on a tab leads to the same call for that page.
    ''' </summary>
    Private Sub optKuerzNichtErrechnen_CheckedChanged(sender As Object, e As EventArgs) Handles optKuerzNichtErrechnen.CheckedChanged
        execute(tabTeilzeit)
    End Sub

    Private Sub txtKuerzfaktor_TextChanged(sender As Object, e As EventArgs) Handles txtKuerzfaktor.TextChanged
        execute(tabTeilzeit)
    End Sub

    Private Sub grdKuerzungsFaktor_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdKuerzungsFaktor.CellValueChanged
        execute(tabTeilzeit)
    End Sub

#End Region

#Region "Jubiläum"
    Private Sub grdJubi_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdJubi.RowsAdded
        execute(tabJubilaeum)
    End Sub

    Private Sub grdJubi_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles grdJubi.RowsRemoved
        execute(tabJubilaeum)
    End Sub

    Private Sub txtJubiStart_textChanged(sender As Object, e As EventArgs) Handles txtJubiStart.TextChanged
        execute(tabJubilaeum)
    End Sub

#End Region

#Region "Beihilfe"

    Private Sub chkBeihilfeVBetrag_CheckedChanged(sender As Object, e As EventArgs) Handles chkBeihilfeVBetrag.CheckedChanged
        execute(tabBeihilfePerson)
    End Sub

    Private Sub chkBeihilfePBetrag_CheckedChanged(sender As Object, e As EventArgs) Handles chkBeihilfePBetrag.CheckedChanged
        execute(tabBeihilfePerson)
    End Sub

#End Region
#Region "Abweich HBL"
    Private Sub chkAbwHBL_checkchanged(sender As Object, e As EventArgs) Handles chkAbwHBL.CheckedChanged
        execute(tabAbwZusagen)
    End Sub


#End Region
#Region "Abweich stg"
    Private Sub chkAbwstg_checkchanged(sender As Object, e As EventArgs) Handles chkAbwStg.CheckedChanged
        execute(tabAbwZusagen)
    End Sub


#End Region

#Region "abweich"
    Private Sub txtPersonZinsFuss_TextChanged(sender As Object, e As EventArgs) Handles txtPersonZinsFuss.TextChanged
        execute(tabAbweichungen)
    End Sub
#End Region


#End Region

    Private Sub txtVertragsDatum_Validating(sender As Object, e As CancelEventArgs) Handles txtVertragsDatum.Validating
        ' Normalises the date text when focus leaves the field.
        normalize_date(sender)
    End Sub

    Private Sub txtRentenBeginn_Validating(sender As Object, e As CancelEventArgs)
        normalize_date(sender)
    End Sub

    Private Sub txtBeginnFreistellungsPhase_Validating(sender As Object, e As CancelEventArgs) Handles txtBeginnFreistellungsPhase.Validating
        normalize_date(sender)
    End Sub

    Private Sub txtBeginnArbeitsPhase_Validating(sender As Object, e As CancelEventArgs) Handles txtBeginnArbeitsPhase.Validating
        normalize_date(sender)
    End Sub

    Private Sub txtRentenEintritt_KeyUp(sender As Object, e As KeyEventArgs) Handles txtRentenEintritt.KeyUp
        ' Removes the parentheses as soon as the text starts with "("; for example, "(01.01.2030)"
        ' becomes "01.01.2030".
        If txtRentenEintritt.Text.StartsWith("(") Then
            txtRentenEintritt.Text = txtRentenEintritt.Text.Replace("(", "").Replace(")", "")
        End If
    End Sub

    Private Sub txtRentenEintritt_Validating(sender As Object, e As CancelEventArgs) Handles txtRentenEintritt.Validating
        ' Date normalisation is skipped while the text still starts with "(".
        If Not sender.text.ToString.StartsWith("(") Then
            normalize_date(sender)
        End If
    End Sub

    Private Sub cmbATZArt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbATZArt.SelectedIndexChanged
        Dim text = cmbATZArt.Text
        ' Chooses the label caption from the ATZ type; any type other than the two named ones
        ' shows "Brutto-Teilzeitgehalt".
        If text = "EStG Pauschalwertverfahren" Then
            labatzswitch.Text = "Altersteilzeitaufwand"
        ElseIf text = "Doppik Rheinland-Pfalz" Then
            labatzswitch.Text = "Erfüllungsrückstand"
        Else
            labatzswitch.Text = "Brutto-Teilzeitgehalt"
        End If
    End Sub

    Private Sub frmATZ_KeyUp(sender As Object, e As KeyEventArgs)
        ' Enter is turned into a Tab keystroke so focus moves on to the next field; Keys.Enter and
        ' Keys.Return have the same value.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub

    Private Sub frmATZ_KeyDown(sender As Object, e As KeyEventArgs)
        ' Without berechtigungSpeichern, every key is suppressed, so the user cannot change the
        ' field by typing.
        If Not berechtigungSpeichern Then
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub ATZDateKeys_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBeginnFreistellungsPhase.KeyPress, txtBeginnArbeitsPhase.KeyPress, txtVertragsDatum.KeyPress, txtRentenEintritt.KeyPress

        ' Date fields accept digits and "." plus the same control characters as the deduction
        ' field.
        If ("1234567890." & Chr(08) & Chr(22) & Chr(03) & Chr(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

    End Sub
    Private Sub ATZDecimalKeys_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtATZAnzZahlungen.KeyPress, txtAufstockungsBetrag.KeyPress, txtEinmalAufwand.KeyPress, txtSVBeitraege.KeyPress, txtZinsFuss.KeyPress, txtBruttoTz.KeyPress, txtZusatzBeitragGRV.KeyPress

        ' Amount fields additionally accept "," and ".", but only the first comma is let through;
        ' for example, typing "," into "12,5" is swallowed.
        If ("1234567890,." & Chr(08) & Chr(22) & Chr(03) & Chr(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
        If e.KeyChar = "," Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If

    End Sub

    Private Sub chkATZ_CheckedChanged(sender As Object, e As EventArgs) Handles chkATZ.CheckedChanged
        execute(tabATZ)
    End Sub


    Private Sub tbcErweiterungen_DrawItem(sender As Object, e As DrawItemEventArgs) Handles tbcErweiterungen.DrawItem
        Dim back As Color
        Dim fore As Color
        ' When a non-Access server connection exists, the colours are read through getDBInfo, with
        ' the My.Settings colours as defaults; otherwise the settings are used directly.
        If GlobalVars.hpr5Conn IsNot Nothing AndAlso GlobalVars.hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
            With My.Settings
                back = Color.FromArgb(getDBInfo("FarbeBezeichner", .FarbeBezeichner.ToArgb))
                fore = Color.FromArgb(getDBInfo("FarbeHevorhebung", .FarbeHevorhebung.ToArgb))
            End With
        Else
            With My.Settings
                back = .FarbeBezeichner
                fore = .FarbeHevorhebung
            End With
        End If


        ' Under Visual Basic string comparison, a Tag of Nothing equals "", so untagged pages get
        ' the label colour and tagged pages get the highlight colour.
        If tbcErweiterungen.TabPages(e.Index).Tag = "" Then
            e.Graphics.FillRectangle(
                           New SolidBrush(back),
                           e.Bounds
             )
        Else
            e.Graphics.FillRectangle(
                            New SolidBrush(fore),
                            e.Bounds
              )
        End If

        Dim r As Rectangle = e.Bounds
        ' The text rectangle is shrunk by 2 pixels at the top and bottom, and the caption is drawn
        ' in bold Tahoma on top of the fill.
        r.Inflate(0, -2)
        Dim f As New Font("Tahoma", 8.25, FontStyle.Bold)
        e.Graphics.DrawString(tbcErweiterungen.TabPages(e.Index).Text, f, SystemBrushes.ControlText, r)
    End Sub

End Class
