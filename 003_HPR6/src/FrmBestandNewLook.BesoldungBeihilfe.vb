' Handles part of a pension-provision form. Five buttons check that an amount box is filled before
' opening a vector editor for one benefit kind. Other code fills the drop-down lists with fixed
' choices, saves user and system options, validates the reduction-factor grid, and recalculates
' the figure shown in txtRechnerisch. Several combo handlers lead into
' updatTxtRechnerischOnScreen, which reads the person dataset and the current field values and
' writes a formatted result. The shared doNothing flag lets callers suppress these recalculations
' while controls are being filled.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports HPR6.JuBiAls
Imports HPR6.PensionsMerkmale
Imports System.Linq

Partial Friend Class FrmBestandNewLook
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' All five button handlers follow one pattern: if the amount box is empty, show an exclamation
    ''' message box (style 48) naming the field's caption, put focus in the box and stop; otherwise
    ''' open the vector form. Only the text length is checked, so a box holding just spaces or
    ''' non-numeric text counts as filled and reaches showVektorFrm.
    ''' </summary>
    Private Sub btnAltersHinterBliebenenRente_Click(
              ByVal sender As System.Object,
              ByVal e As System.EventArgs) Handles btnAltersHinterBliebenenRente.Click

        If txtArhWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & lblARH.Text & "' ein.", 48, "HPR Pensionsrückstellung")
            txtArhWert.Focus()
            Exit Sub
        End If
        ' The short code tells showVektorFrm which vector to open; the other handlers pass "Ir",
        ' "Irh", "Hr" and "Sg".
        showVektorFrm("Arh")
    End Sub
    Private Sub btnInvalidenRente_Click(
              ByVal sender As System.Object,
              ByVal e As System.EventArgs) Handles btnInvalidenRente.Click
        If txtIrWert.TextLength = 0 Then
            ' Here the field's caption is taken from the checkbox chkIrJN rather than from a
            ' label, as it is for the survivors' and death-benefit buttons.
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & chkIrJN.Text & "' ein.", 48, "HPR Pensionsrückstellung")
            txtIrWert.Focus()
            Exit Sub
        End If
        showVektorFrm("Ir")
    End Sub
    Private Sub btnInvalidenHinterbliebenenRente_Click(
              ByVal sender As System.Object,
              ByVal e As System.EventArgs) Handles btnInvalidenHinterbliebenenRente.Click
        If txtIrhWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & lblIRH.Text & "' ein.", 48, "HPR Pensionsrückstellung")
            txtIrhWert.Focus()
            Exit Sub
        End If
        showVektorFrm("Irh")
    End Sub

    Private Sub btnHinterbliebenenRente_Click(
          ByVal sender As System.Object,
          ByVal e As System.EventArgs) Handles btnHinterbliebenenRente.Click
        If txtHrWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & chkHrJN.Text & "' ein.", 48, "HPR Pensionsrückstellung")
            txtHrWert.Focus()
            Exit Sub
        End If
        showVektorFrm("Hr")
    End Sub

    Private Sub btnSterbeGeld_Click(
          ByVal sender As System.Object,
          ByVal e As System.EventArgs) Handles btnSterbeGeld.Click
        If txtStgWert.TextLength = 0 Then
            MsgBox("Bitte geben Sie einen Betrag in das Feld '" & chkStgJN.Text & "' ein.", 48, "HPR Pensionsrückstellung")
            txtStgWert.Focus()
            Exit Sub
        End If
        showVektorFrm("Sg")
    End Sub

    ''' <summary>
    ''' Every list is cleared before filling, so calling this again does not duplicate entries. Code
    ''' that reads SelectedIndex depends on this order. For example, with quotBarwertverfahren set,
    ''' the Engbroks method is index 4 in cmbBewertungsVerfahren; without it, the method is index 3.
    ''' </summary>
    Private Sub fillCmbsWithConstants()
        cmbBewertungsVerfahren.Items.Clear()

        cmbBewertungsVerfahren.Items.Add("EStG Teilwertverfahren")
        cmbBewertungsVerfahren.Items.Add("HGB Teilwertverfahren")
        cmbBewertungsVerfahren.Items.Add("HGB Anwartschaftsbarwertverfahren (PUC)")
        If GlobalVars.quotBarwertverfahren = True Then
            cmbBewertungsVerfahren.Items.Add("HGB Anwartschaftsbarwertverfahren")
        End If
        cmbBewertungsVerfahren.Items.Add("HGB modifiziertes Teilwertverfahren nach Engbroks")
        cmbBewertungsVerfahren.Items.Add("IFRS (IAS 19) Anwartschaftsbarwertverfahren")


        cmbMandantBewertungsverfahren.Items.Clear()
        ' The mandant list starts with an empty entry, so each of its indices is one higher than
        ' the same method in cmbBewertungsVerfahren.
        cmbMandantBewertungsverfahren.Items.Add("")
        cmbMandantBewertungsverfahren.Items.Add("EStG Teilwertverfahren")
        cmbMandantBewertungsverfahren.Items.Add("HGB Teilwertverfahren")
        cmbMandantBewertungsverfahren.Items.Add("HGB Anwartschaftsbarwertverfahren (PUC)")
        If GlobalVars.quotBarwertverfahren = True Then
            cmbMandantBewertungsverfahren.Items.Add("HGB Anwartschaftsbarwertverfahren")
        End If
        cmbMandantBewertungsverfahren.Items.Add("HGB modifiziertes Teilwertverfahren nach Engbroks")
        cmbMandantBewertungsverfahren.Items.Add("IFRS (IAS 19) Anwartschaftsbarwertverfahren")


        cmbMandantZins.Items.Clear()
        cmbMandantZins.Items.Add("EStG Zinssätze")
        cmbMandantZins.Items.Add("individuell")
        cmbMandantZins.Items.Add("(Rechengrundlagen)")

        cmbfbeg.Items.Clear()
        cmbfbeg.Items.Add("EStG")
        cmbfbeg.Items.Add("individuell")
        cmbfbeg.Items.Add("Eintritt")
        cmbfbeg.Items.Add("Zusage")

        cmbdynart.Items.Clear()
        cmbdynart.Items.Add("Jahresende")
        cmbdynart.Items.Add("gleichmäßig")

        cmbanspgew.Items.Clear()
        cmbanspgew.Items.Add("voll")
        cmbanspgew.Items.Add("anteilig")

        ' The state lists are refilled only when glob_beamt is set, and blank entries in
        ' PrConst.bundesLand are skipped. Only cmb_mp_BundesLand gets a leading empty choice, so
        ' the two lists' indices differ by one.
        If GlobalVars.glob_beamt = True Then
            cmb_mp_BundesLand.Items.Clear()
            cmbRGBundesLand.Items.Clear()
            cmb_mp_BundesLand.Items.Add("")
            For Each t As Object In PrConst.bundesLand
                If t.ToString.Trim <> "" Then
                    cmb_mp_BundesLand.Items.Add(t)
                    cmbRGBundesLand.Items.Add(t)
                End If
            Next
        End If

        cmbGeschlecht.Items.Clear()
        cmbGeschlecht.Items.Add("männlich")
        cmbGeschlecht.Items.Add("weiblich")

        cmbPersonenGruppe.Items.Clear()
        cmbPersonenGruppe.Items.Add("Aktive(r)")
        cmbPersonenGruppe.Items.Add("ehem. Aktive(r)")
        cmbPersonenGruppe.Items.Add("Rentner(in)")
        cmbPersonenGruppe.Items.Add("Witwe(r)")
        cmbPersonenGruppe.Items.Add("Waise")

        cmbVersorgungsart.Items.Clear()
        ' With glob_beamt, "Beamtenversorgung" comes first and moves "Dynamik" from index 0 to
        ' index 1.
        If GlobalVars.glob_beamt Then
            cmbVersorgungsart.Items.Add("Beamtenversorgung")
        End If

        cmbVersorgungsart.Items.Add("Dynamik")
        cmbVersorgungsart.Items.Add("Kapitalzusage")
        ' Tab_LBS entries are added in the order 0, 1, 2, 5, 3, 7, 6, 4, so a cmbLaufbahn index is
        ' not the Tab_LBS index. Any exception ends the filling without a message and keeps the
        ' entries added so far.
        Try
            cmbLaufbahn.Items.Clear()
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(0))
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(1))
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(2))
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(5))
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(3))
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(7))
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(6))
            cmbLaufbahn.Items.Add(PrConst.Tab_LBS(4))
        Catch ex As Exception
        End Try
        ' If reading Tab_BSG fails partway, the group list keeps the entries added before the
        ' failure and no message is shown.
        Try
            cmbBesoldungsGruppe.Items.Clear()
            For Each t As Object In PrConst.Tab_BSG
                cmbBesoldungsGruppe.Items.Add(t)
            Next
        Catch ex As Exception
        End Try

        cmbFamilienZuschlag.Items.Clear()
        cmbFamilienZuschlag.Items.Add("unbekannt")
        cmbFamilienZuschlag.Items.Add("ledig")
        cmbFamilienZuschlag.Items.Add("verheiratet")
        cmbFamilienZuschlag.Items.Add("verh. beide im öff. Dienst")

        cmbZulage.Items.Clear()
        cmbZulage.Items.Add("keine")
        cmbZulage.Items.Add("Technikerzulage")
        cmbZulage.Items.Add("Feuerwehrzulage")
        cmbZulage.Items.Add("Feuerwehrbeamter ohne Feuerwehrzulage")

        cmbFinanzierungsBeginn.Items.Clear()
        cmbFinanzierungsBeginn.Items.Add("")
        cmbFinanzierungsBeginn.Items.Add("EStG")
        cmbFinanzierungsBeginn.Items.Add("Eintritt")
        cmbFinanzierungsBeginn.Items.Add("Zusage")

        cmbMandantFinBeg.Items.Clear()
        cmbMandantFinBeg.Items.Add("")
        cmbMandantFinBeg.Items.Add("EStG")
        cmbMandantFinBeg.Items.Add("Eintritt")
        cmbMandantFinBeg.Items.Add("Zusage")

        cmbRgBilmon.Items.Clear()
        ' Only monText(1) to monText(12) are added, so cmbRgBilmon index n shows monText(n+1).
        ' cmb_mp_BilMon also includes monText(0), so its index equals the monText index.
        cmbRgBilmon.Items.Add(PrConst.monText(1))
        cmbRgBilmon.Items.Add(PrConst.monText(2))
        cmbRgBilmon.Items.Add(PrConst.monText(3))
        cmbRgBilmon.Items.Add(PrConst.monText(4))
        cmbRgBilmon.Items.Add(PrConst.monText(5))
        cmbRgBilmon.Items.Add(PrConst.monText(6))
        cmbRgBilmon.Items.Add(PrConst.monText(7))
        cmbRgBilmon.Items.Add(PrConst.monText(8))
        cmbRgBilmon.Items.Add(PrConst.monText(9))
        cmbRgBilmon.Items.Add(PrConst.monText(10))
        cmbRgBilmon.Items.Add(PrConst.monText(11))
        cmbRgBilmon.Items.Add(PrConst.monText(12))

        cmb_mp_BilMon.Items.Clear()
        cmb_mp_BilMon.Items.Add(PrConst.monText(0))
        cmb_mp_BilMon.Items.Add(PrConst.monText(1))
        cmb_mp_BilMon.Items.Add(PrConst.monText(2))
        cmb_mp_BilMon.Items.Add(PrConst.monText(3))
        cmb_mp_BilMon.Items.Add(PrConst.monText(4))
        cmb_mp_BilMon.Items.Add(PrConst.monText(5))
        cmb_mp_BilMon.Items.Add(PrConst.monText(6))
        cmb_mp_BilMon.Items.Add(PrConst.monText(7))
        cmb_mp_BilMon.Items.Add(PrConst.monText(8))
        cmb_mp_BilMon.Items.Add(PrConst.monText(9))
        cmb_mp_BilMon.Items.Add(PrConst.monText(10))
        cmb_mp_BilMon.Items.Add(PrConst.monText(11))
        cmb_mp_BilMon.Items.Add(PrConst.monText(12))

        cmbBesTabelle.Items.Clear()
        cmbBesTabelle.Items.Add("zum Stichtag gültige")
        cmbBesTabelle.Items.Add("höchste bekannte Besoldungstabelle")


        cmbFluktuation.Items.Clear()
        cmbFluktuation.Items.Add("Keine")
        cmbFluktuation.Items.Add("nach Heubeck")
        cmbFluktuation.Items.Add("Linear")

        cmbRgFluktESTG.Items.Clear()
        cmbRgFluktESTG.Items.Add("Keine")
        ' The EStG fluctuation list has a single choice and is preselected.
        cmbRgFluktESTG.SelectedIndex = 0

        cmbJubiAllgemein.Items.Clear()
        cmbJubiAllgemein.Items.Add("immer verwenden")
        cmbJubiAllgemein.Items.Add("als Vorgabe")
        cmbJubiAllgemein.Items.Add("nicht verwenden")
    End Sub
    ''' <summary>
    ''' Options go to three stores. Per-user items go to My.Settings. Colours go to the database
    ''' info table on server connections. System parameters go through setSysPar, built from two
    ''' parallel collections: sysPar lists the names in order, and SysParWert holds the values keyed
    ''' by the same names.
    ''' </summary>
    Private Sub saveOptionen()

        Dim sysPar As New Collection
        Dim SysParWert As New Collection
        If optAnsicht1.Checked Then My.Settings.Ansicht = "Ansicht1"
        If optAnsicht2.Checked Then My.Settings.Ansicht = "Ansicht2"
        If optAnsicht3.Checked Then My.Settings.Ansicht = "Ansicht3"
        If optAnsicht4.Checked Then My.Settings.Ansicht = "Ansicht4"
        My.Settings.newDesign = chkOptNeuesDesign.Checked

        With My.Settings
            ' On a non-Access server, colours are stored as ARGB integers converted to strings.
            ' With no connection or an Access connection, they are stored as Color values in
            ' My.Settings.
            If GlobalVars.hpr5Conn IsNot Nothing AndAlso GlobalVars.hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
                DBInfo.setDBInfo("FarbeBezeichner", CStr(gbOpt.TextBackColor.ToArgb))
                DBInfo.setDBInfo("FarbeGruppe", CStr(gbOpt.RealBackColor.ToArgb))
                DBInfo.setDBInfo("FarbeHintergrund", CStr(Panel3.BackColor.ToArgb))
                DBInfo.setDBInfo("FarbeGrenze", CStr(gbOpt.BorderColor.ToArgb))
            Else
                .FarbeBezeichner = gbOpt.TextBackColor
                .FarbeGruppe = gbOpt.RealBackColor
                .FarbeHintergrund = Panel3.BackColor
                .FarbeGrenze = gbOpt.BorderColor
            End If
            .ShowScannerDialog = chkShowScannerDialog.Checked
            .ScannerName = cmbOptScanner.Text.Trim
        End With

        ' At most one of these two branches may add an entry, because a second Add with the key
        ' "PersSort" to SysParWert raises an error.
        If optSortierungPersonName.Checked Then
            sysPar.Add("PersSort")
            SysParWert.Add("A", "PersSort")
        End If
        If optSortierungPersonNummer.Checked Then
            sysPar.Add("PersSort")
            SysParWert.Add("N", "PersSort")
        End If

        sysPar.Add("AnzTeilwertZeilen")
        SysParWert.Add(txtOptionenAnzJahre.Text, "AnzTeilwertZeilen")

        sysPar.Add("BeschriftungZusatz1")
        SysParWert.Add(txtOptionenZusatz1.Text, "BeschriftungZusatz1")

        sysPar.Add("BeschriftungZusatz2")
        SysParWert.Add(txtOptionenZusatz2.Text, "BeschriftungZusatz2")

        sysPar.Add("BeschriftungMandant")
        SysParWert.Add(txtOptBeschriftungMandant.Text, "BeschriftungMandant")

        sysPar.Add("AnsichtJeDB")
        SysParWert.Add(optDefDB.Checked, "AnsichtJeDB")

        ' The report printer and report name are saved only with option_gutachten; the print and
        ' duplex flags also need option_eakte.
        If GlobalVars.option_gutachten Then
            sysPar.Add("GutaDrucker")
            SysParWert.Add(cmbGutaPrinter.Text, "GutaDrucker")

            sysPar.Add("GutaReport")
            SysParWert.Add(txtRgReportGuta.Text, "GutaReport")

            If GlobalVars.option_eakte Then
                sysPar.Add("GUTADrucken")
                SysParWert.Add(chkGutaDruck.Checked, "GUTADrucken")

                sysPar.Add("GUTADuplex")
                SysParWert.Add(chkOptDuplex.Checked, "GUTADuplex")
            End If
        End If

        ' Both names are added first and their values afterwards, keyed by name, so the order of
        ' the Add calls for values does not have to match.
        sysPar.Add("SQLServerDataset")
        sysPar.Add("searchUpdatesOnStart")
        SysParWert.Add(chkOptDataset.Checked, "SQLServerDataset")
        SysParWert.Add(chkOptUpdatesOnStart.Checked, "searchUpdatesOnStart")
        setSysPar(sysPar, SysParWert)

        ' If nothing is selected, SelectedIndex is -1, and that value is stored as it is.
        My.Settings.mnuPrint = CShort(cmbMnuPrint.SelectedIndex)
        ' The default SQL Server file is stored only if the path exists. Otherwise a warning
        ' appears and the old setting remains. All other options are already saved by then, and
        ' the success message still follows.
        If txtOptDefSqlServer.Text <> "" Then
            If Not System.IO.File.Exists(txtOptDefSqlServer.Text) Then
                MsgBox("Datei für Vorgaben neue SQL Server Bestand nicht vorhanden", 48, "HPR Pensionsrückstellung")
            Else
                My.Settings.defaultNewSQLDB = txtOptDefSqlServer.Text
            End If
        End If
        show_msg("Optionen gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)

    End Sub
    ''' <summary>
    ''' Validates an edited cell of the reduction table. Column 0 takes a four-character year; other
    ''' columns take a number from 0 to 1 inclusive. Empty cells are accepted as they are. On Error
    ''' routes any conversion failure to L1 as well. For example, "0.5" is stored as a Double, "1.5"
    ''' fails the range check, and "99" in column 0 fails the length check.
    ''' </summary>
    Private Sub grdKuerzungsFaktor_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
         Handles grdKuerzungsFaktor.CellEndEdit
        Dim wert As Double
        Dim jahrWert As Integer
        Dim str As String = CStr(grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)

        On Error GoTo L1
        If str Is Nothing Then
            Exit Sub
        End If
        If str.Trim.Length = 0 Then
            Exit Sub
        End If

        ' "20a5" passes the length check, but CInt raises and jumps to L1. A valid year stays in
        ' the cell as typed.
        If e.ColumnIndex = 0 Then
            If str.Length <> 4 Then
                GoTo L1
            End If
            jahrWert = CInt(str)
        Else
            wert = CDbl(str)
            If wert > 1 Or wert < 0 Then
                GoTo L1
            End If
            ' The factor is written back as a Double, replacing the typed text.
            grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = wert
        End If
        ' The displayed vector is refreshed only when txtRechnerisch already holds a calculated
        ' value.
        If txtRechnerisch.TextLength > 0 Then updateBeamtenVektorOnScreen()
        personIsDirty = True
        lblStatus.Text = "Geändert"
        Exit Sub
' For invalid input, the hint matching the column is shown and the cell is cleared. personIsDirty
' and the status label stay unchanged on this path.
L1:
        If e.ColumnIndex = 0 Then
            show_msg("Bitte tragen Sie das Jahr vierstellig in die Kürzungstabelle ein.", Nothing, True, MsgBoxStyle.Exclamation)
        Else
            show_msg("Bitte tragen Sie einen Wert zwischen 0 und 1 in den Faktor der Kürzungstabelle ein.", Nothing, True, MsgBoxStyle.Exclamation)
        End If
        grdKuerzungsFaktor.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""
    End Sub

    ''' <summary>
    ''' This handler does not check doNothing itself; updatTxtRechnerischOnScreen does that check
    ''' before doing any work.
    ''' </summary>
    Private Sub cmbLaufbahn_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLaufbahn.SelectedIndexChanged
        updatTxtRechnerischOnScreen()
        rebuildCmbLaufbahn()
    End Sub
    Private Sub rebuildCmbLaufbahn()

    End Sub

    Private Sub cmbFamilienZuschlag_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFamilienZuschlag.SelectedIndexChanged
        If doNothing Then Exit Sub
        updatTxtRechnerischOnScreen()
    End Sub

    Private Sub cmbZulage_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbZulage.SelectedIndexChanged
        updatTxtRechnerischOnScreen()
    End Sub
    ''' <summary>
    ''' Clears txtRechnerisch and then recomputes it, but only if the box is visible, person data is
    ''' loaded and the birth date parses. If any of these fails, the box stays empty. Steps: read
    ''' the key date from the calculation settings, with defStichtag as the fallback; resolve the
    ''' state; determine the retirement age; compute the amount. Any exception is caught and nothing
    ''' is reported, leaving the box empty or partly updated.
    ''' </summary>
    Private Sub updatTxtRechnerischOnScreen()
        Try
            If doNothing Then Exit Sub
            If txtRechnerisch.Visible = False Then Exit Sub
            txtRechnerisch.Text = ""
            If mdsPersonen Is Nothing Then Exit Sub
            If Not IsDate(txtGebDat.Text) Then Exit Sub
            vmb.rgBerechnungsStichTag = CDate(getDrRGa("Stichtag", CStr(defStichtag)))
            getBundesland(mdsPersonen, vmb.rgBerechnungsStichTag)

            vmb.rgBerechnungsStichTag = CDate(getDrRGa("Stichtag", CStr(defStichtag)))
            ' "65" is passed as the fallback when the settings give no RenteAb value.
            vmb.rgRenteAb = getDrRGa("RenteAb", CStr(65))
            ' Parentheses mark a derived retirement age. When the box is bracketed or non-numeric,
            ' the age is recalculated and shown as, for example, "(67)", so the next call
            ' recognises it and recalculates again. A plain number typed by the user is used
            ' directly.
            If txtRenteAb.Text.StartsWith("(") Or Not IsNumeric(txtRenteAb.Text) Then
                ' Only PersTZ rows with persid greater than -1 are passed on.
                fn_buf_ktab(cmbVersorgungsart.Text, mdsPersonen.get_DataTable("person").Rows(0), mdsPersonen.get_DataTable("PersTZ").Select("persid>-1"), txtGebDat.Text)

                vmb.buf_Altersrente_ab = getRenteAbmitAnhebung("", txtPersonMID.Text, txtGebDat.Text, cmbPersonenGruppe.Text, cmbZulage.Text,
                                 txtDatumErstZugang.Text, cmbLaufbahn.Text, vmb.buf_ktab, optKuerzErrechnen.Checked, New cache, True)
                txtRenteAb.Text = "(" & vmb.buf_Altersrente_ab & ")"
            Else
                vmb.buf_Altersrente_ab = CInt(txtRenteAb.Text)
            End If

            vmb.buf_besoldungsgruppe = cmbBesoldungsGruppe.Text

            ' The result depends on the group, family supplement, career path and allowance
            ' selections, which is why each of those combo boxes calls this method when it
            ' changes.
            txtRechnerisch.Text = numToText(vmb.fn_g_a_b(cmbBesoldungsGruppe.Text,
                                cmbFamilienZuschlag.Text, cmbLaufbahn.Text, cmbZulage.Text, vmb.rgBerechnungsStichTag, False), "JJ2J", 1)

            ' The label shows the state and info of rgBesTab as the calculation leaves them.
            lblBesTab.Text = rgBesTab.bundesLand & " " & rgBesTab.info
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbBesoldungsGruppe_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBesoldungsGruppe.SelectedIndexChanged
        If doNothing Then Exit Sub
        updatTxtRechnerischOnScreen()
    End Sub
    ''' <summary>
    ''' Forwards the system-parameter collection unchanged to fillPnlBHT.
    ''' </summary>
    Private Sub fillpnlBeihilfe(ByVal colSysPar As Collection)
        fillPnlBHT(colSysPar)
    End Sub

End Class
