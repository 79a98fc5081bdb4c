' Part of the FrmBestand form covering two areas. The first fills the forecast grid from the
' prognose table and marks rows flagged by prognose.editProgByBesTab. The second, plausiRG, checks
' the calculation-basis inputs one after another and stops at the first failure, returning False
' after showing a message and usually focusing the offending control. Along the way plausiRG
' rewrites several combo and text values to a fixed spelling or a default of "0", so these
' controls can change even when a later check fails. Two small handlers open the update dialog and
' the calculation-basis view.
Imports HPR5_FW
Imports HPR5_FW.awinterface
Imports System.Data.SqlClient

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds dgrPrognose from scratch on each call. Rows that the forecast check reports are
    ''' shown in red and marked with a trailing " *". After the grid is filled, the hint text is
    ''' reloaded from the system parameters.
    ''' </summary>
    Private Sub fillpnlPrognose()
        ' This call sits outside the Try, so an exception here leaves the method without the
        ' message box below. Its result is looked up by grid row index further down, and any hit
        ' marks that row as flagged.
        Dim prfail = prognose.editProgByBesTab(Nothing)
        Try
            ' The warning label starts hidden and is turned on only if at least one loaded row is
            ' flagged.
            lblProgBesTab.Visible = False

            ' For non-civil-servant data, the pension-type column is hidden, and each row still
            ' gets the fixed value "Dynamik" further down.
            If Not glob_beamt Then
                cProgVersorgungsart.Visible = False
            End If
            Dim row As DataRow
            Dim rowIndex As Integer
            Dim strsql As String
            ' A SQLBestand of -1 or lower means no stock filter, so every forecast row is loaded.
            ' Otherwise only rows of that stock are read. In both cases the order is by validity
            ' date and then id.
            If SQLBestand > -1 Then
                strsql = "Select * from prognose WHERE SQLBestand=" & SQLBestand & " order by gueltig,id"
            Else
                strsql = "Select * from prognose order by gueltig,id"
            End If

            Dim mds As clsMultiDS = New clsMultiDS(strsql, "Prognose", hpr5Conn, False, Nothing, False)

            With dgrPrognose
                .Rows.Clear()
                .Enabled = True
                Dim table As DataTable = mds.DataTable("Prognose")
                For Each row In table.Rows

                    ' Rows.Add returns the index of the new row, and every cell write below for
                    ' this record uses that index.
                    rowIndex = .Rows.Add

                    .Rows(rowIndex).Cells(cPrognoseId.Name).Value = row.Item("id")
                    ' Concatenating with "" turns a DBNull into an empty string, so IsDate fails
                    ' and the cell is left blank instead of raising an error. Valid dates are
                    ' shown as day.month.year, for example 01.01.2024.
                    If IsDate("" & row.Item("gueltig")) Then
                        .Rows(rowIndex).Cells(cProgGueltig.Name).Value = Format(row.Item("gueltig"), "dd.MM.yyyy")
                    Else
                        .Rows(rowIndex).Cells(cProgGueltig.Name).Value = ""
                    End If
                    .Rows(rowIndex).Cells(cProgProzent.Name).Value = row.Item("wert")
                    .Rows(rowIndex).Cells(cProgAbBerStichtag.Name).Value = row.Item("abStichtag")
                    .Rows(rowIndex).Cells(cProgAktive.Name).Value = row.Item("aktive")
                    .Rows(rowIndex).Cells(cProgLe.Name).Value = row.Item("la")
                    .Rows(rowIndex).Cells(cProgArt.Name).Value = row.Item("art")
                    ' The Beihilfe cell is filled only when the Beihilfe product flag is set;
                    ' otherwise it keeps its new-row default.
                    If GlobalVars.glob_beih Then
                        .Rows(rowIndex).Cells(cProgBeihilfe.Name).Value = row.Item("beihilfe")
                    End If
                    If prfail.ContainsKey(rowIndex) Then
                        lblProgBesTab.Visible = True
                        .Rows(rowIndex).DefaultCellStyle.ForeColor = Color.Red
                        .Rows(rowIndex).DefaultCellStyle.SelectionForeColor = Color.Red
                        ' The marker is appended to the already formatted date text, so a flagged
                        ' row dated 01.01.2024 shows "01.01.2024 *".
                        .Rows(rowIndex).Cells(cProgGueltig.Name).Value = .Rows(rowIndex).Cells(cProgGueltig.Name).Value & " *"
                    End If
                    If Not GlobalVars.glob_beamt Then
                        .Rows(rowIndex).Cells(cProgVersorgungsart.Name).Value = "Dynamik"
                    Else
                        .Rows(rowIndex).Cells(cProgVersorgungsart.Name).Value = row.Item("versorgungsart")
                    End If
                Next
            End With
        Catch ex As Exception
            ' Any error while loading is reported and swallowed. The grid may then hold only the
            ' rows added before the failure, and the hint text below is still loaded.
            MsgBox("Fehler in Zeile 16697: " & ex.Message,
            MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
             "HPR Pensionsrückstellung")
        End Try
        txtHinweisPrognose.Text = getSysPar("PrognoseHinweis", "")
    End Sub

    ''' <summary>
    ''' Opens the update dialog modally for the HPR_65 product version. Using disposes the dialog
    ''' once it closes.
    ''' </summary>
    Private Sub mnuAktOhneInt_Click(sender As Object, e As EventArgs) Handles mnuAktOhneInt.Click
        Using frm = New frmAktualisieren(Produktversion.HPR_65)
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub tlRechengrundlagen_Click(sender As Object, e As EventArgs) Handles tlRechengrundlagen.Click
        showRG()
    End Sub

    ''' <summary>
    ''' Returns False only in one case: civil-servant mode is active, "zum Stichtag gültige" is
    ''' selected as the salary table, and the calculation date parses to a date before 31.12.2012.
    ''' For example, 30.12.2012 is rejected, while 31.12.2012 and any date that does not parse pass.
    ''' The Bundesland argument is not read.
    ''' </summary>
    Private Function plausiBundeslandBesoldung(ByVal berechnungsStichtag As String, ByVal bundesLandx As String, ByVal besoldung As String) As Boolean
        If GlobalVars.glob_beamt AndAlso besoldung = "zum Stichtag gültige" Then
            If IsDate(berechnungsStichtag) Then
                ' Both values go through CDate with the current culture's date parsing, so the
                ' day.month.year text form of the cut-off depends on that culture.
                If CDate(berechnungsStichtag) < CDate("31.12.2012") Then
                    MsgBox(
                        "Die aktuelle Besoldungstabelle kann erst ab einem Berechnungsstichtag ab 31.12.2012 verwendet werden" & vbNewLine &
                        "verwenden Sie statt dessen die höchste bekannte Erhöhung'.",
                        MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                        "HPR Pensionsrückstellung")
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Called before the calculation basis is used. Each check returns False at the first problem,
    ''' so the user sees one message at a time. Checks that depend on product flags (civil servants,
    ''' Beihilfe, ATZ, Jubiläum, Gutachten) run only when that flag is set.
    ''' </summary>
    Private Function plausiRG() As Boolean
        If cmbBewertungsVerfahren.Text = "" Then
            cmbBewertungsVerfahren.Focus()
            MsgBox("Bewertungsverfahren fehlt", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return False
        End If
        ' The calculation date has to pass this IsNumeric test and, further down, an IsDate test.
        If Not IsNumeric(txtRgBerech_STG.Text) Then
            txtRgBerech_STG.SelectAll()
            txtRgBerech_STG.Focus()
            MsgBox("Berechnungsstichtag falsch", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return False
        End If

        If GlobalVars.glob_beamt Then
            If Not plausiBundeslandBesoldung(txtRgBerech_STG.Text, cmbRGBundesLand.Text, cmbBesTabelle.Text) Then
                Return False
            End If
        End If

        ' These two rejections apply whenever this state is selected, whether or not civil-servant
        ' mode is on.
        If cmbRGBundesLand.Text = PrConst.bundesLand(8) Then
            ' Mecklenburg Vorpommern
            If txtRgEndalterFWB.Text.ToUpper.Trim = "G" Then
                txtRgEndalterFWB.SelectAll()
                txtRgEndalterFWB.Focus()
                MsgBox("Endalter Feuerwehrbeamter 'G' für MV nicht möglich." & vbNewLine & "Bitte setzen Sie sich mit unserem Support in Verbindung",
                   MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                   "HPR Pensionsrückstellung")
                Return False
            End If
            If chkRentenEinIR.Checked Then
                MsgBox("Abschlagfreies Alter für MV nicht möglich" & vbNewLine & "Bitte setzen Sie sich mit unserem Support in Verbindung",
                   MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                   "HPR Pensionsrückstellung")
                Return False
            End If
        End If

        ' Degressive m/n-tel reduction in a Barwert method is accepted only when the actuarial-age
        ' option is checked.
        If vma.isBarwertVerfahren And cmbMntelVersorgung.Text = "Kürzung nach degressivem m/n-tel" And opt_vtalter.Checked = False Then
            MsgBox("degressives m/n-tel Verfahren kann nur bei versicherungstechnischem Alter durchgeführt werden", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return False
        End If
        If Not IsDate(txtRgBerech_STG.Text) Then
            show_msg("Bitte geben Sie ein gültiges Datum als Berechnungsstichtag an.", txtRgBerech_STG, True, MsgBoxStyle.Information)
            Return False
        End If

        ' The trimmed, upper-cased text is written back, so an entry of " g " is stored as "G"
        ' before the checks below compare against it.
        Berech_AktEnd.Text = Berech_AktEnd.Text.ToUpper.Trim
        ' The active end age must be either a number or the literal "G".
        If Not IsNumeric(Berech_AktEnd.Text) And Berech_AktEnd.Text <> "G" Then
            show_msg("Bitte geben Sie ein gültiges Alter als Aktivenendalter an.", Berech_AktEnd, True, MsgBoxStyle.Information)
            Return False
        End If
        ' AndAlso keeps CDbl from running on "G". A numeric age below 20 is rejected, for example
        ' 19.5 fails and 20 passes.
        If IsNumeric(Berech_AktEnd.Text) AndAlso
              CDbl(Berech_AktEnd.Text) < 20 Then
            show_msg("Bitte geben Sie ein gültiges Alter als Aktivenendalter an.", Berech_AktEnd, True, MsgBoxStyle.Information)
            Return False
        End If
        If Not IsNumeric(Berech_WaiEnd.Text) Then
            show_msg("Bitte geben Sie ein gültiges Alter als Waisenendalter an.", Berech_WaiEnd, True, MsgBoxStyle.Information)
            Return False
        End If

        If GlobalVars.glob_beamt Then
            If cmbErmittlungGRV.Visible Then
                ' Matches case-insensitively against the two allowed method texts, including the
                ' double space in the second, and writes back the exact spelling. Any other text
                ' is rejected. The check is skipped while the combo is hidden.
                Select Case (cmbErmittlungGRV.Text.ToLower)
                    Case ("bis 2007:BMF IV A 6 - S 2176-1/03".ToLower)
                        cmbErmittlungGRV.Text = "bis 2007:BMF IV A 6 - S 2176-1/03"
                    Case ("ab  2007:BMF IV B 2 - S 2176/07/0003".ToLower)
                        cmbErmittlungGRV.Text = "ab  2007:BMF IV B 2 - S 2176/07/0003"
                    Case Else
                        show_msg("Bitte geben Sie ein gültiges Ermittlungsverfahren GRV an.", cmbErmittlungGRV, True, MsgBoxStyle.Information)
                        Return False
                End Select
            End If

            ' A "g" is normalised to "G". Unlike the active end age, this text is not trimmed
            ' first, and any numeric value is accepted without a range check.
            If txtRgEndalterFWB.Text.ToUpper = "G" Then
                txtRgEndalterFWB.Text = "G"
            ElseIf Not IsNumeric(txtRgEndalterFWB.Text) Then
                show_msg("Bitte geben Sie ein gültiges Alter als Aktivenendalter eines Feuerwehrbeamten an.", txtRgEndalterFWB, True, MsgBoxStyle.Information)
                Return False
            End If
            If Not IsNumeric(Berech_MaxAnrRente_EUR.Text) Then
                show_msg("Bitte geben Sie einen gültigen Betrag als Maximalanrechnung an.", Berech_MaxAnrRente_EUR, True, MsgBoxStyle.Information)
                Return False
            End If
            If Not IsNumeric(Berech_AnrSV.Text) Then
                show_msg("Bitte geben Sie einen gültigen Betrag als Anrechnung ges. Rente an.", Berech_AnrSV, True, MsgBoxStyle.Information)
                Return False
            End If
            ' CDbl is safe here because IsNumeric passed just above. Only the upper limit of 100
            ' percent is enforced, so negative values pass. The same holds for the HBL percentage
            ' below.
            If CDbl(Berech_AnrSV.Text) > 100 Then
                show_msg("Bitte geben Sie einen gültigen Betrag als Anrechnung ges. Rente an. ( <= 100% )", Berech_AnrSV, True, MsgBoxStyle.Information)
                Return False
            End If
            If Not IsNumeric(berech_hblproz.Text) Then
                show_msg("Bitte geben Sie einen gültigen Wert in 'Höhe der HBL-Leistung' an.", berech_hblproz, True, MsgBoxStyle.Information)
                Return False
            End If
            If CDbl(berech_hblproz.Text) > 100 Then
                show_msg("Bitte geben Sie einen gültigen Wert in 'Höhe der HBL-Leistung' an. ( <= 100% )", berech_hblproz, True, MsgBoxStyle.Information)
                Return False
            End If
        End If

        If GlobalVars.option_gutachten Then
            Dim test As Boolean
            ' test ends up True when the factor is not numeric or is above 100, for example "150"
            ' or "abc"; the value 100 itself passes.
            If IsNumeric(txtProjektSpez.Text) Then
                If CDbl(txtProjektSpez.Text) > 100 Then
                    test = True
                Else
                    test = False
                End If
            Else
                test = True
            End If
            If test Then
                txtProjektSpez.SelectAll()
                txtProjektSpez.Focus()
                ' No control is passed to show_msg, so the field is focused and selected by hand
                ' just above.
                show_msg("Bitte einen gültigen Faktor (0-100) eingeben", Nothing, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        ' Interest rates are required only for methods other than the EStG Teilwertverfahren. Each
        ' product flag then requires its own rate field.
        If cmbBewertungsVerfahren.Text <> "EStG Teilwertverfahren" Then
            ' The pension rate is skipped when the data set contains only ATZ or only Jubiläum.
            If Not GlobalVars.glob_NurAtz And Not GlobalVars.glob_NurJubi Then
                If Not IsNumeric(txtZinsVers.Text) Then
                    show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsVers, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If
            If GlobalVars.glob_beih Then
                If Not IsNumeric(txtZinsBH.Text) Then
                    show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsBH, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If
            If GlobalVars.glob_atz Then
                If Not IsNumeric(txtZinsATZ.Text) Then
                    show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsATZ, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If
            If GlobalVars.glob_Jubilaeum Then
                If Not IsNumeric(txtZinsJubi.Text) Then
                    show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsJubi, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If
        End If

        ' The financing start applies only to non-Barwert methods. Its text is matched
        ' case-insensitively and rewritten to the canonical spelling, and an empty or unknown
        ' value is rejected.
        If Not vma.isBarwertVerfahren Then
            Select Case (cmbfbeg.Text.ToLower)
                Case ("EStG").ToLower
                    cmbfbeg.Text = "EStG"
                Case ("individuell").ToLower
                    cmbfbeg.Text = "individuell"
                Case "eintritt"
                    cmbfbeg.Text = "Eintritt"
                Case "zusage"
                    cmbfbeg.Text = "Zusage"
                Case Else
                    show_msg("Finanzierungsbeginn wurde nicht angegeben", cmbfbeg, True, MsgBoxStyle.Information)
                    Return False
            End Select
            ' For "individuell", a numeric start age must be entered in fbeginn; its range is not
            ' checked here.
            If cmbfbeg.Text = "individuell" Then
                If Not IsNumeric(fbeginn.Text.Trim) Then
                    show_msg("Bitte geben Sie ein Alter für den Finanzierungsbeginn an.", fbeginn, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If
        End If

        ' Only the two pension-dynamics timings are accepted, matched case-insensitively and
        ' rewritten in canonical form.
        Select Case (cmbdynart.Text.ToLower)
            Case "Jahresende".ToLower
                cmbdynart.Text = "Jahresende"
            Case "gleichmäßig".ToLower
                cmbdynart.Text = "gleichmäßig"
            Case Else
                show_msg("Für die Rentendynamik sind nur die Werte 'Jahresende' und 'gleichmäßig' zulässig.", cmbdynart, True, MsgBoxStyle.Information)
                Return False
        End Select

        ' The combo is cleared before the mortality-table name is re-checked. As a result, the
        ' license-gated branches and the empty case leave it blank when they fail, while accepted
        ' names are written back.
        Dim RT = Combo_RT.Text.Trim
        Combo_RT.Text = ""

        Select Case RT
            ' The Heubeck tables require the matching license flag. Demorichttafel and DAV 2004 R
            ' are accepted without a license check.
            Case "Heubeck2018G"
                If globRT2018G Then
                    Combo_RT.Text = "Heubeck2018G"
                Else
                    show_msg("Ihre Lizenz reicht für die Richttafel 'Heubeck 2018 G' nicht aus.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If
            Case "Demorichttafel"
                Combo_RT.Text = RT
            Case "Heubeck2005G"
                If globRT2005G Then
                    Combo_RT.Text = "Heubeck2005G"
                Else
                    show_msg("Ihre Lizenz reicht für die Richttafel 'Heubeck 2005 G' nicht aus.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If
            Case "Heubeck1998"
                If globRT98Tafel Then
                    Combo_RT.Text = "Heubeck1998"
                Else
                    show_msg("Ihre Lizenz reicht für die Richttafel 'Heubeck 1998' nicht aus.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If
            Case ""
                show_msg("Bitte geben Sie eine Richttafel an.", Combo_RT, True, MsgBoxStyle.Information)
                Return False
            Case "DAV 2004 R"
                Combo_RT.Text = "DAV 2004 R"
            ' Any other name is written back first and then looked up through a new
            ' frmSterbetafeln instance, so an unknown name stays in the combo along with the error
            ' message.
            Case Else
                Combo_RT.Text = RT
                Dim tafeln As New frmSterbetafeln
                If Not tafeln.richtTafelExists(RT) Then
                    show_msg("Es wurde keine Richttafel mit dem Namen '" + RT + "' gefunden.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If
        End Select

        If Not IsNumeric(berech_anzren.Text) Then
            show_msg("Bitte geben Sie einen gültigen Wert in Anzahl Renten an.", berech_anzren, True, MsgBoxStyle.Information)
            Return False
        End If
        ' The text is compared with the number 0 through VB's implicit conversion, so any entry
        ' that converts to zero, such as "0" or "0.0", is rejected. IsNumeric above guarantees the
        ' conversion succeeds.
        If berech_anzren.Text = 0 Then
            show_msg("Bitte geben Sie einen gültigen Wert in Anzahl Renten an.", berech_anzren, True, MsgBoxStyle.Information)
            Return False
        End If

        ' Jubiläum data needs a chosen calculation variant.
        If GlobalVars.glob_Jubilaeum And cmbRGJubi.Text = "" Then
            show_msg("Bitte geben Sie eine Berechnungsvariante für die Jubiläumsrückstellung an.", cmbRGJubi, True, MsgBoxStyle.Information)
            Return False
        End If

        If GlobalVars.glob_beih Then
            ' A Beihilfe tariff is required only while its combo is enabled.
            If cmbRgBeihilfetarif.Enabled Then
                If cmbRgBeihilfetarif.Text.Trim = "" Then
                    show_msg("Bitte geben Sie einen Beihilfetarif an.", cmbRgBeihilfetarif, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If
        End If
        ' The fluctuation fields are checked only while the end-age box is enabled. Both messages
        ' focus cmbFluktuation rather than the text boxes. The end age must lie between 10 and 70
        ' inclusive.
        If txtRgFLukEndAlter.Enabled Then
            If Not IsNumeric(txtRgFLukEndAlter.Text) Then
                show_msg("Bitte geben Sie ein Endalter für die Fluktuation an.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            ElseIf CDbl(txtRgFLukEndAlter.Text) < 10 Or CDbl(txtRgFLukEndAlter.Text) > 70 Then
                show_msg("Endalter für die Fluktuation nicht plausibel.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            End If
            ' A blank probability is replaced with "0" before the checks, so it passes the 0 to
            ' 100 range below.
            If txtRgFlukWahrscheinlichkeit.Text.Trim = "" Then
                txtRgFlukWahrscheinlichkeit.Text = "0"
            End If
            If Not IsNumeric(txtRgFlukWahrscheinlichkeit.Text) Then
                show_msg("Bitte geben Sie einen Fluktuationswert an.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            ElseIf CDbl(txtRgFlukWahrscheinlichkeit.Text) < 0 Or CDbl(txtRgFlukWahrscheinlichkeit.Text) > 100 Then
                show_msg("Fluktuationswert nicht plausibel.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        ' The m/n-tel reduction must be chosen only while its combo is enabled.
        If cmbMntelVersorgung.Enabled Then
            If cmbMntelVersorgung.Text = "" Then
                show_msg("Kürzung der Versorgungszusage nicht angegeben.", cmbMntelVersorgung, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        ' A blank age shift defaults to "0". Any value must then be numeric and lie between -25
        ' and 25 inclusive, so -25 passes and 26 fails.
        If txtRgAltersVerschiebung.Text.Trim = "" Then
            txtRgAltersVerschiebung.Text = "0"
        End If

        If Not IsNumeric(txtRgAltersVerschiebung.Text) Then
            txtRgAltersVerschiebung.Focus()
            txtRgAltersVerschiebung.SelectAll()
            MsgBox("Altersverschiebung Zahlenwert erwartet", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return False
        End If

        If CDbl(txtRgAltersVerschiebung.Text) < -25 Or CDbl(txtRgAltersVerschiebung.Text) > 25 Then
            txtRgAltersVerschiebung.Focus()
            txtRgAltersVerschiebung.SelectAll()

            MsgBox("Altersverschiebung nur im Bereich -25 bis +25 zulässig", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return False
        End If

        ' The salary and pension trends follow the same pattern: blank becomes "0", and otherwise
        ' the value must be numeric and between -50 and 50 inclusive. For example, 2.5 passes and
        ' 51 is rejected.
        If txtRGBilmogGehaltstrend.Text.Trim = "" Then
            txtRGBilmogGehaltstrend.Text = "0"
        Else
            If Not IsNumeric(txtRGBilmogGehaltstrend.Text) Then
                txtRGBilmogGehaltstrend.Focus()
                txtRGBilmogGehaltstrend.SelectAll()
                MsgBox("Gehaltstrend nummerischer Wert erwartet", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                Return False
            End If
            If CDbl(txtRGBilmogGehaltstrend.Text) < -50 Or CDbl(txtRGBilmogGehaltstrend.Text) > 50 Then
                MsgBox("Gehaltstrend Wert unzulässig", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                txtRGBilmogGehaltstrend.Focus()
                txtRGBilmogGehaltstrend.SelectAll()
                Return False
            End If
        End If
        If txtRGBilmogRententrend.Text.Trim = "" Then
            txtRGBilmogRententrend.Text = "0"
        Else
            If Not IsNumeric(txtRGBilmogRententrend.Text) Then
                txtRGBilmogRententrend.Focus()
                txtRGBilmogRententrend.SelectAll()
                MsgBox("Rententrend nummerischer Wert erwartet", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                Return False
            End If
            If CDbl(txtRGBilmogRententrend.Text) < -50 Or CDbl(txtRGBilmogRententrend.Text) > 50 Then
                MsgBox("Rententrend Wert unzulässig", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                txtRGBilmogRententrend.Focus()
                txtRGBilmogRententrend.SelectAll()
                Return False
            End If
        End If
        ' Reaching this point means every check for the active product flags has passed, and the
        ' normalised control values are now in place for whatever reads them next.
        Return True
    End Function

End Class
