' Part of the person-inventory form: fills the selection combo boxes with fixed option lists,
' opens the vector editor for each benefit type after checking that its amount field is not empty,
' and saves options and settings to My.Settings and to system parameters. It also checks entries
' in the reduction-factor grid and recomputes the calculated salary text when pay grade, family
' supplement, career path or allowance changes. The doNothing flag stops recalculation when it is
' set, and personIsDirty is set after a valid grid edit. fillCmbsWithConstants must run before any
' code that selects combo items by index, because several lists change length depending on feature
' flags.
Imports HPRDB

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    'Fields

    Private WithEvents chkGutaDruck As System.Windows.Forms.CheckBox
    Private WithEvents cmbGutaPrinter As System.Windows.Forms.ComboBox
    Private WithEvents txtRgReportGuta As System.Windows.Forms.TextBox
    Private WithEvents chkOptDuplex As System.Windows.Forms.CheckBox
    Private WithEvents cmbMnuPrint As System.Windows.Forms.ComboBox
    Private WithEvents txtOptionenAnzJahre As System.Windows.Forms.TextBox
    Private WithEvents optSortierungPersonNummer As System.Windows.Forms.RadioButton
    Private WithEvents optSortierungPersonName As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' saveOptionen stores Panel3's BackColor as FarbeHintergrund; Label12, Panel2 and Panel20
    ''' likewise hold the other stored colours.
    ''' </summary>
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' saveOptionen maps whichever of optAnsicht1 to optAnsicht4 is checked to the setting strings
    ''' "Ansicht1" to "Ansicht4".
    ''' </summary>
    Private WithEvents optAnsicht4 As System.Windows.Forms.RadioButton
    Private WithEvents optAnsicht1 As System.Windows.Forms.RadioButton
    Private WithEvents optAnsicht3 As System.Windows.Forms.RadioButton
    Private WithEvents optAnsicht2 As System.Windows.Forms.RadioButton
    Private WithEvents cmbRgFluktESTG As System.Windows.Forms.ComboBox
    Private WithEvents lblBesTab As Label
    ''' <summary>
    ''' updatTxtRechnerischOnScreen fills this box and skips its work while the box is hidden. The
    ''' grid edit handler refreshes the civil-servant vector only when the box holds text.
    ''' </summary>
    Private WithEvents txtRechnerisch As TextBox
    Private WithEvents lblStatus As Label
    Private WithEvents cmbJubiAllgemein As ComboBox
    Private WithEvents chkEinstellungenUpdatesOnStart As System.Windows.Forms.CheckBox
    Private WithEvents chkEinstellungenShowScannerDialog As System.Windows.Forms.CheckBox
    Private WithEvents txtEinstellungenDefSqlServer As System.Windows.Forms.TextBox
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents Panel20 As System.Windows.Forms.Panel
    Private WithEvents optKuerzErrechnen As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' The vector form is not opened while the amount box is empty. The warning names the field by
    ''' the caption of its label; other buttons use a checkbox caption instead. Only text length is
    ''' checked, so any non-empty text passes.
    ''' </summary>
    Private Sub btnAltersHinterBliebenenRente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAltersHinterBliebenenRente.Click

        If Me.txtArhWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & Me.lblARH.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Me.txtArhWert.Focus()
            Exit Sub
        End If

        ' The code string chooses which benefit's vector is shown. The other buttons follow the
        ' same pattern with "Ir", "Irh", "Hr" and "Sg".
        showVektorFrm("Arh")
        buildPnlVektor("")

    End Sub
    Private Sub btnInvalidenRente_Click(sender As Object, e As EventArgs) Handles btnInvalidenRente.Click

        If Me.txtIrWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & Me.chkIrJN.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Me.txtIrWert.Focus()
            Exit Sub
        End If

        showVektorFrm("Ir")
        buildPnlVektor("")

    End Sub
    Private Sub btnInvalidenHinterbliebenenRente_Click(sender As Object, e As EventArgs) Handles btnInvalidenHinterbliebenenRente.Click

        If Me.txtIrhWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & Me.lblIRH.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Me.txtIrhWert.Focus()
            Exit Sub
        End If

        showVektorFrm("Irh")
        buildPnlVektor("")

    End Sub

    Private Sub btnHinterbliebenenRente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHinterbliebenenRente.Click

        If Me.txtHrWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & Me.chkHrJN.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Me.txtHrWert.Focus()
            Exit Sub
        End If

        showVektorFrm("Hr")
        buildPnlVektor("")

    End Sub

    Private Sub btnSterbeGeld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSterbeGeld.Click

        If Me.txtStgWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & Me.chkStgJN.Text & "' ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Me.txtStgWert.Focus()
            Exit Sub
        End If

        showVektorFrm("Sg")
        buildPnlVektor("")

    End Sub

    ''' <summary>
    ''' Every list is cleared before it is filled, so repeated calls do not duplicate entries.
    ''' Consumers that work by index must allow for the optional entries. When quotBarwertverfahren
    ''' is True, "HGB modifiziertes Teilwertverfahren nach Engbroks" is at index 4; when it is
    ''' False, it is at index 3.
    ''' </summary>
    Private Sub fillCmbsWithConstants()

        Me.cmbBewertungsVerfahren.Items.Clear()
        Me.cmbBewertungsVerfahren.Items.Add("EStG Teilwertverfahren")
        Me.cmbBewertungsVerfahren.Items.Add("HGB Teilwertverfahren")
        Me.cmbBewertungsVerfahren.Items.Add("HGB Anwartschaftsbarwertverfahren (PUC)")
        If quotBarwertverfahren Then
            Me.cmbBewertungsVerfahren.Items.Add("HGB Anwartschaftsbarwertverfahren")
        End If
        Me.cmbBewertungsVerfahren.Items.Add("HGB modifiziertes Teilwertverfahren nach Engbroks")
        Me.cmbBewertungsVerfahren.Items.Add("IFRS (IAS 19) Anwartschaftsbarwertverfahren")

        Me.cmbMandantBewertungsverfahren.Items.Clear()
        ' The leading empty entry allows "no choice" at client level. It shifts every index by one
        ' compared with cmbBewertungsVerfahren: "EStG Teilwertverfahren" is at index 1 here but at
        ' index 0 there.
        Me.cmbMandantBewertungsverfahren.Items.Add("")
        Me.cmbMandantBewertungsverfahren.Items.Add("EStG Teilwertverfahren")
        Me.cmbMandantBewertungsverfahren.Items.Add("HGB Teilwertverfahren")
        Me.cmbMandantBewertungsverfahren.Items.Add("HGB Anwartschaftsbarwertverfahren (PUC)")
        If quotBarwertverfahren Then
            Me.cmbMandantBewertungsverfahren.Items.Add("HGB Anwartschaftsbarwertverfahren")
        End If
        Me.cmbMandantBewertungsverfahren.Items.Add("HGB modifiziertes Teilwertverfahren nach Engbroks")
        Me.cmbMandantBewertungsverfahren.Items.Add("IFRS (IAS 19) Anwartschaftsbarwertverfahren")

        Me.cmbMandantZins.Items.Clear()
        Me.cmbMandantZins.Items.Add("EStG Zinssätze")
        Me.cmbMandantZins.Items.Add("individuell")
        Me.cmbMandantZins.Items.Add("(Rechengrundlagen)")

        Me.cmbfbeg.Items.Clear()
        Me.cmbfbeg.Items.Add("EStG")
        Me.cmbfbeg.Items.Add("individuell")
        Me.cmbfbeg.Items.Add("Eintritt")
        Me.cmbfbeg.Items.Add("Zusage")

        Me.cmbdynart.Items.Clear()
        Me.cmbdynart.Items.Add("Jahresende")
        Me.cmbdynart.Items.Add("gleichmäßig")

        Me.cmbanspgew.Items.Clear()
        Me.cmbanspgew.Items.Add("voll")
        Me.cmbanspgew.Items.Add("anteilig")

        ' The state lists are filled only when glob_beamt is set; otherwise their previous items
        ' stay.
        If glob_beamt Then

            'Abo bundesland steuern
            Me.cmb_mp_BundesLand.Items.Clear()
            Me.cmbRGBundesLand.Items.Clear()

            ' Each lookup yields an Abo or Nothing. The entries added below depend only on whether
            ' these two objects exist.
            Dim AboBund As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Bund, "")
            Dim AboLand As modGekuendigteAbos.Abo = modGekuendigteAbos.getAbo(modGekuendigteAbos.AboType.Land, "")

            Me.cmb_mp_BundesLand.Items.Add("")
            For Each element In bundesLand
                Dim elem As String = element.ToString.Trim
                If elem = "" Then Continue For
                ' Because of the ElseIf, "Bund" is still added when AboBund is Nothing but AboLand
                ' exists, so it is left out only when both are missing. Every other non-blank
                ' entry needs AboLand. Only cmb_mp_BundesLand has a leading blank entry.
                If elem = "Bund" AndAlso AboBund IsNot Nothing Then
                    Me.cmb_mp_BundesLand.Items.Add(elem)
                    Me.cmbRGBundesLand.Items.Add(elem)
                ElseIf AboLand IsNot Nothing Then
                    Me.cmb_mp_BundesLand.Items.Add(elem)
                    Me.cmbRGBundesLand.Items.Add(elem)
                End If
            Next 'element

        End If

        Me.cmbGeschlecht.Items.Clear()
        Me.cmbGeschlecht.Items.Add("männlich")
        Me.cmbGeschlecht.Items.Add("weiblich")

        Me.cmbPersonenGruppe.Items.Clear()
        Me.cmbPersonenGruppe.Items.Add("Aktive(r)")
        Me.cmbPersonenGruppe.Items.Add("ehem. Aktive(r)")
        Me.cmbPersonenGruppe.Items.Add("Rentner(in)")
        Me.cmbPersonenGruppe.Items.Add("Witwe(r)")
        Me.cmbPersonenGruppe.Items.Add("Waise")

        Me.cmbVersorgungsart.Items.Clear()
        ' "Beamtenversorgung" comes first only when glob_beamt is set, so "Dynamik" is at index 1
        ' in that case and at index 0 otherwise.
        If glob_beamt Then Me.cmbVersorgungsart.Items.Add("Beamtenversorgung")
        Me.cmbVersorgungsart.Items.Add("Dynamik")
        Me.cmbVersorgungsart.Items.Add("Kapitalzusage")

        ' Items are added in table order 0,1,2,5,3,7,6,4, so a combo index is not a Tab_LBS index.
        ' For example, index 3 shows Tab_LBS(5). If a lookup throws, the exception is swallowed
        ' and the items added before it stay in the list.
        Try
            Me.cmbLaufbahn.Items.Clear()
            Me.cmbLaufbahn.Items.Add(Tab_LBS(0))
            Me.cmbLaufbahn.Items.Add(Tab_LBS(1))
            Me.cmbLaufbahn.Items.Add(Tab_LBS(2))
            Me.cmbLaufbahn.Items.Add(Tab_LBS(5))
            Me.cmbLaufbahn.Items.Add(Tab_LBS(3))
            Me.cmbLaufbahn.Items.Add(Tab_LBS(7))
            Me.cmbLaufbahn.Items.Add(Tab_LBS(6))
            Me.cmbLaufbahn.Items.Add(Tab_LBS(4))
        Catch ex As Exception

        End Try

        ' Each element of Tab_BSG is added in enumeration order. Any exception, for example when
        ' Tab_BSG is Nothing, is swallowed and leaves a partial or empty list.
        Try
            Me.cmbBesoldungsGruppe.Items.Clear()

            For Each element In Tab_BSG
                Me.cmbBesoldungsGruppe.Items.Add(element)
            Next

        Catch ex As Exception

        End Try

        Me.cmbFamilienZuschlag.Items.Clear()
        Me.cmbFamilienZuschlag.Items.Add("unbekannt")
        Me.cmbFamilienZuschlag.Items.Add("ledig")
        Me.cmbFamilienZuschlag.Items.Add("verheiratet")
        Me.cmbFamilienZuschlag.Items.Add("verh. beide im öff. Dienst")

        Me.cmbZulage.Items.Clear()
        Me.cmbZulage.Items.Add("keine")
        Me.cmbZulage.Items.Add("Technikerzulage")
        Me.cmbZulage.Items.Add("Feuerwehrzulage")
        Me.cmbZulage.Items.Add("Feuerwehrbeamter ohne Feuerwehrzulage")

        Me.cmbFinanzierungsBeginn.Items.Clear()
        Me.cmbFinanzierungsBeginn.Items.Add("")
        Me.cmbFinanzierungsBeginn.Items.Add("EStG")
        Me.cmbFinanzierungsBeginn.Items.Add("Eintritt")
        Me.cmbFinanzierungsBeginn.Items.Add("Zusage")

        Me.cmbMandantFinBeg.Items.Clear()
        Me.cmbMandantFinBeg.Items.Add("")
        Me.cmbMandantFinBeg.Items.Add("EStG")
        Me.cmbMandantFinBeg.Items.Add("Eintritt")
        Me.cmbMandantFinBeg.Items.Add("Zusage")

        ' This list starts at monText(1), but cmb_mp_BilMon starts at monText(0). SelectedIndex i
        ' therefore shows monText(i+1) here and monText(i) there.
        Me.cmbRgBilmon.Items.Clear()
        Me.cmbRgBilmon.Items.Add(monText(1))
        Me.cmbRgBilmon.Items.Add(monText(2))
        Me.cmbRgBilmon.Items.Add(monText(3))
        Me.cmbRgBilmon.Items.Add(monText(4))
        Me.cmbRgBilmon.Items.Add(monText(5))
        Me.cmbRgBilmon.Items.Add(monText(6))
        Me.cmbRgBilmon.Items.Add(monText(7))
        Me.cmbRgBilmon.Items.Add(monText(8))
        Me.cmbRgBilmon.Items.Add(monText(9))
        Me.cmbRgBilmon.Items.Add(monText(10))
        Me.cmbRgBilmon.Items.Add(monText(11))
        Me.cmbRgBilmon.Items.Add(monText(12))

        Me.cmb_mp_BilMon.Items.Clear()
        Me.cmb_mp_BilMon.Items.Add(monText(0))
        Me.cmb_mp_BilMon.Items.Add(monText(1))
        Me.cmb_mp_BilMon.Items.Add(monText(2))
        Me.cmb_mp_BilMon.Items.Add(monText(3))
        Me.cmb_mp_BilMon.Items.Add(monText(4))
        Me.cmb_mp_BilMon.Items.Add(monText(5))
        Me.cmb_mp_BilMon.Items.Add(monText(6))
        Me.cmb_mp_BilMon.Items.Add(monText(7))
        Me.cmb_mp_BilMon.Items.Add(monText(8))
        Me.cmb_mp_BilMon.Items.Add(monText(9))
        Me.cmb_mp_BilMon.Items.Add(monText(10))
        Me.cmb_mp_BilMon.Items.Add(monText(11))
        Me.cmb_mp_BilMon.Items.Add(monText(12))

        Me.cmbBesTabelle.Items.Clear()
        Me.cmbBesTabelle.Items.Add("zum Stichtag gültige")
        Me.cmbBesTabelle.Items.Add("höchste bekannte Besoldungstabelle")

        Me.cmbFluktuation.Items.Clear()
        Me.cmbFluktuation.Items.Add("Keine")
        Me.cmbFluktuation.Items.Add("nach Heubeck")
        Me.cmbFluktuation.Items.Add("Linear")

        ' The only choice, "Keine", is selected at once.
        Me.cmbRgFluktESTG.Items.Clear()
        Me.cmbRgFluktESTG.Items.Add("Keine")
        Me.cmbRgFluktESTG.SelectedIndex = 0

        Me.cmbJubiAllgemein.Items.Clear()
        Me.cmbJubiAllgemein.Items.Add("immer verwenden")
        Me.cmbJubiAllgemein.Items.Add("als Vorgabe")
        Me.cmbJubiAllgemein.Items.Add("nicht verwenden")
    End Sub

    ''' <summary>
    ''' Values go to two places: view, report and colour choices go to My.Settings, and list and
    ''' display options go to setSysPar as one dictionary. My.Settings.Save at the end writes the
    ''' settings values.
    ''' </summary>
    Private Sub saveOptionen()
        Dim liste As New Dictionary(Of String, Object)

        ' If no view radio is checked, Ansicht keeps its previous value.
        If optAnsicht1.Checked Then
            My.Settings.Ansicht = "Ansicht1"
        End If
        If optAnsicht2.Checked Then
            My.Settings.Ansicht = "Ansicht2"
        End If
        If optAnsicht3.Checked Then
            My.Settings.Ansicht = "Ansicht3"
        End If
        If optAnsicht4.Checked Then
            My.Settings.Ansicht = "Ansicht4"
        End If

        My.Settings.relevanteBerichte = chkNurRelevanteBerichte.Checked
        My.Settings.fr = rbFastReports.Checked

        My.Settings.NeuerImportExport = rbNeuerImportExport.Checked

        With My.Settings
            ' For an open connection other than Access, the colours are written through setDBInfo
            ' as ARGB integers in text form; for example, opaque white becomes "-1". Otherwise
            ' they go to My.Settings, and only that branch saves the highlight colour from
            ' Panel20.
            If hpr5Conn IsNot Nothing AndAlso hpr5Conn.server <> serverTyp.ACCESS Then
                Call setDBInfo("FarbeBezeichner", CStr(Me.Label12.BackColor.ToArgb))
                Call setDBInfo("FarbeGruppe", CStr(Me.Panel2.BackColor.ToArgb))
                Call setDBInfo("FarbeHintergrund", CStr(Me.Panel3.BackColor.ToArgb))
            Else
                .FarbeBezeichner = Me.Label12.BackColor
                .FarbeGruppe = Me.Panel2.BackColor
                .FarbeHintergrund = Me.Panel3.BackColor
                .FarbeHevorhebung = Me.Panel20.BackColor
            End If
        End With

        ' Dictionary.Add throws ArgumentException on a duplicate key, so PersSort is written at
        ' most once. If neither radio is checked, no PersSort entry is sent.
        If optSortierungPersonName.Checked Then
            liste.Add("PersSort", "A")
        End If
        If optSortierungPersonNummer.Checked Then
            liste.Add("PersSort", "N")
        End If

        ' The row count and labels are passed as raw text, without any numeric check.
        liste.Add("AnzTeilwertZeilen", Me.txtOptionenAnzJahre.Text)
        liste.Add("BeschriftungZusatz1", Me.txtOptionenZusatz1.Text)
        liste.Add("BeschriftungZusatz2", Me.txtOptionenZusatz2.Text)
        liste.Add("BeschriftungMandant", Me.txtOptBeschriftungMandant.Text)
        liste.Add("AnsichtJeDB", Me.optDefDB.Checked)

        ' The report printer and report name are saved only with option_gutachten; the print and
        ' duplex flags also need option_eakte.
        If option_gutachten Then
            liste.Add("GutaDrucker", cmbGutaPrinter.Text)
            liste.Add("GutaReport", Me.txtRgReportGuta.Text)
            If option_eakte Then
                liste.Add("GUTADrucken", Me.chkGutaDruck.Checked)
                liste.Add("GUTADuplex", Me.chkOptDuplex.Checked)
            End If
        End If
        liste.Add("OPT_ANO_PERSNR", Me.chkAnoPersNr.Checked)
        liste.Add("OPT_ANO_NAME", Me.chkAnoName.Checked)
        liste.Add("OPT_ANO_ZUSATZ", Me.chkAnoZusatz.Checked)

        Call setSysPar(liste)
        ' SelectedIndex is stored, so -1 is saved when nothing is selected.
        My.Settings.mnuPrint = Me.cmbMnuPrint.SelectedIndex

        ' Until Save runs, the My.Settings changes above exist only in memory.
        My.Settings.Save()
        show_msg("Optionen gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Scanner settings always go to My.Settings. The default SQL Server file is changed only when
    ''' the path is non-empty and the file exists. A missing file triggers a warning, and the rest
    ''' of the settings are still saved.
    ''' </summary>
    Private Sub saveEinstellungen()
        With My.Settings
            .ScannerName = Me.cmbEinstellungenScanner.Text.Trim
            .ShowScannerDialog = Me.chkEinstellungenShowScannerDialog.Checked
        End With
        If Me.txtEinstellungenDefSqlServer.Text <> "" Then
            If Not IO.File.Exists(Me.txtEinstellungenDefSqlServer.Text) Then
                MsgBox("Datei für Vorgaben neue SQL Server Bestand nicht vorhanden", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Else
                My.Settings.defaultNewSQLDB = Me.txtEinstellungenDefSqlServer.Text
            End If
        End If

        ' This overload takes a single key and value, unlike the dictionary form used in
        ' saveOptionen.
        Call setSysPar("searchUpdatesOnStart", chkEinstellungenUpdatesOnStart.Checked)
        Call setSysPar("AUTOVersion", cmbMode.Text)
        ' Permissions are applied before the title is rebuilt from release, variant and user.
        setBerechtigung()

        Me.Text = "HPR 6 Pensionsrückstellung " & getRelease() & " " & getVariante() & getUser()
        hideVariante()

    End Sub
    ''' <summary>
    ''' Checks an edited cell of the reduction table and clears it when the entry is invalid. Column
    ''' 0 takes a four-character year; every other column takes a factor from 0 to 1.
    ''' </summary>
    Private Sub grdKuerzungsFaktor_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdKuerzungsFaktor.CellEndEdit

        Dim res As Double
        Dim jahrWert As Integer
        Dim tb As String
        Dim zelle As String

        tb = CStr(Me.grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        ' From here, any runtime error, such as CInt("20a4") or CDbl("abc"), jumps to L1. The CStr
        ' read above runs before this handler is set.
        On Error GoTo L1
        If tb Is Nothing Then Exit Sub
        If tb.Trim.Length = 0 Then Exit Sub

        ' "2024" passes; "24" fails the length test and goes to L1. jahrWert only proves that the
        ' text converts and is not stored.
        If e.ColumnIndex = 0 Then
            zelle = "Jahr"
            If Not tb.Length = 4 Then GoTo L1
            jahrWert = CInt(tb)
        Else
            ' CDbl parses with the current culture. If "0,5" parses to 0.5, the Double is written
            ' back in place of the text; a value such as 1.2 goes to L1.
            res = CDbl(tb)
            If res > 1 Or res < 0 Then GoTo L1
            Me.grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = res
        End If

        ' The vector is refreshed only when a calculated salary is present.
        If Me.txtRechnerisch.TextLength > 0 Then
            updateBeamtenVektorOnScreen()
        End If

        ' The person is marked as changed only when the entry is valid.
        personIsDirty = True
        lblStatus.Text = "Geändert"
        Exit Sub
' The message matches the column, and the cell is then reset to an empty string.
L1:
        If e.ColumnIndex = 0 Then
            show_msg("Bitte tragen Sie das Jahr vierstellig in die Kürzungstabelle ein.", Nothing, True, MsgBoxStyle.Exclamation)
        Else
            show_msg("Bitte tragen Sie einen Wert zwischen 0 und 1 in den Faktor der Kürzungstabelle ein.", Nothing, True, MsgBoxStyle.Exclamation)
        End If
        Me.grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""

    End Sub

    ''' <summary>
    ''' This handler does not test doNothing itself; updatTxtRechnerischOnScreen tests it.
    ''' </summary>
    Private Sub cmbLaufbahn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLaufbahn.SelectedIndexChanged

        updatTxtRechnerischOnScreen()
        rebuildCmbLaufbahn()
    End Sub

    Private Sub rebuildCmbLaufbahn()

    End Sub

    ''' <summary>
    ''' The early exit skips the call when doNothing is set; the called method tests the same flag
    ''' as well.
    ''' </summary>
    Private Sub cmbFamilienZuschlag_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFamilienZuschlag.SelectedIndexChanged
        If doNothing Then Exit Sub
        updatTxtRechnerischOnScreen()
    End Sub

    Private Sub cmbZulage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZulage.SelectedIndexChanged
        updatTxtRechnerischOnScreen()
    End Sub
    ''' <summary>
    ''' Recomputes the calculated salary for the current selections. When doNothing is set, the box
    ''' is hidden, no person data is loaded or the birth date is not a date, it returns early and
    ''' leaves the box unchanged or empty.
    ''' </summary>
    Private Sub updatTxtRechnerischOnScreen()
        ' Any exception is swallowed, so the box can stay empty or half updated without a message.
        Try
            If doNothing Then Exit Sub
            If Not txtRechnerisch.Visible Then Exit Sub
            Me.txtRechnerisch.Text = ""
            If mdsPersonen Is Nothing Then Exit Sub
            If IsDate(Me.txtGebDat.Text) = False Then Exit Sub
            ' The key date is read again after getBundesland, so the value used below is the one
            ' present after that call.
            rgBerechnungsStichTag = getDrRGa("Stichtag", defStichtag)
            getBundesland(Me.mdsPersonen, rgBerechnungsStichTag)
            rgBerechnungsStichTag = getDrRGa("Stichtag", defStichtag)
            ' Retirement age defaults to 65 when getDrRGa supplies no value.
            rgRenteAb = getDrRGa("RenteAb", 65)
            ' A value in parentheses marks a computed retirement age. For example, a computed 67
            ' is shown as "(67)", and the next pass recomputes it because the text starts with
            ' "(". A plain number such as "63" is a user entry and is used as is. Or evaluates
            ' both sides, so IsNumeric always runs.
            If Me.txtRenteAb.Text.StartsWith("(") Or Not IsNumeric(Me.txtRenteAb.Text) Then
                Call fn_buf_ktab(Me.cmbVersorgungsart.Text, Me.mdsPersonen.DataTable("person").Rows(0), Me.mdsPersonen.DataTable("PersTZ").Select("persid>-1"), Me.txtGebDat.Text)
                buf_Altersrente_ab = getRenteAbmitAnhebung("", Me.txtPersonMID.Text, txtGebDat.Text, cmbPersonenGruppe.Text, cmbZulage.Text, txtDatumErstZugang.Text, cmbLaufbahn.Text, buf_ktab, Me.optKuerzErrechnen.Checked, New cache, True)
                Me.txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
            Else
                buf_Altersrente_ab = CInt(Me.txtRenteAb.Text)
            End If
            buf_besoldungsgruppe = cmbBesoldungsGruppe.Text
            ' The pay-grade amount from fn_g_a_b is formatted with numToText and the given
            ' arguments. buf_besoldungsgruppe is set first, from the same combo text.
            Me.txtRechnerisch.Text = numToText(fn_g_a_b(Me.cmbBesoldungsGruppe.Text, Me.cmbFamilienZuschlag.Text, Me.cmbLaufbahn.Text, Me.cmbZulage.Text, rgBerechnungsStichTag, False, Nothing), "JJ2J", 1)
            ' The label is set after fn_g_a_b and shows rgBesTab's state and info text.
            Me.lblBesTab.Text = rgBesTab.bundesLand & " " & rgBesTab.info
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recalculates the salary text when the pay grade changes, unless doNothing is set.
    ''' </summary>
    Private Sub cmbBesoldungsGruppe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBesoldungsGruppe.SelectedIndexChanged
        If doNothing Then Exit Sub

        updatTxtRechnerischOnScreen()
    End Sub

    ''' <summary>
    ''' Forwards the system-parameter collection unchanged to fillPnlBHT.
    ''' </summary>
    Private Sub fillpnlBeihilfe(ByVal colSysPar As Collection)
        '/ 14.12.2015
        Call fillPnlBHT(colSysPar)
    End Sub

End Class
