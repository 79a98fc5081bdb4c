' Handles events on the calculation-basis and forecast tabs of the inventory form and validates
' the calculation-basis inputs. Button, menu and combo handlers fill controls: an expert-report
' name, the licence fields, the forecast grid loaded from the database, and the visibility of the
' ratable-jubilee checkbox. plausiRG checks every calculation-basis field in a fixed order and
' stops at the first failure with a message and focus on the field. Many checks depend on shared
' module flags (glob_beamt, glob_beih, glob_atz, glob_Jubilaeum, option_gutachten) and on the
' chosen valuation method, so changing those flags changes which fields are checked.
Option Strict Off
Option Explicit On

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region "Rechnungsgrundlagen"


    ''' <summary>
    ''' Gets a report name from gutachten.selectGutachten and shows it in the text box; any
    ''' exception is shown in a message box instead of being passed on.
    ''' </summary>
    Private Sub cmdRgReportGuta_Click(sender As Object, e As EventArgs) Handles cmdRgReportGuta.Click
        Try
            Dim strGutaBez As String
            strGutaBez = gutachten.selectGutachten
            txtRgReportGuta.Text = strGutaBez
        Catch ex As Exception
            MsgBox("Fehler in Zeile 15928: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' The handler's name differs from the combo it handles (cmbBewertungsVerfahren). The panel is
    ''' refilled for the chosen method only when the combo can be selected, but the age-shift field
    ''' handling runs on every change.
    ''' </summary>
    Private Sub cmbBerechnungsVerfahren_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBewertungsVerfahren.SelectedIndexChanged
        If cmbBewertungsVerfahren.CanSelect = True Then fillPnlRechenGrundlagen(cmbBewertungsVerfahren.Text)
        handleTXTAltersverschiebung()
    End Sub


    ''' <summary>
    ''' On Error Resume Next makes a failing assignment skip to the next line, so a missing setting
    ''' still lets Accept and Cancel be assigned.
    ''' </summary>
    Private Sub fillPnlLicence()
        On Error Resume Next
        ' An empty licence string leaves whatever text the box already holds.
        If licenceString <> "" Then txtLicence.Text = licenceString

        txtBenutzerName.Text = HPRSettings.registrierterBenutzerName
        txtBenutzerFirma.Text = HPRSettings.firma
        ' Enter and Escape on the form now trigger the licence OK and Cancel buttons.
        AcceptButton = btnLicenceOk
        CancelButton = btnLicenceCancel
    End Sub
    Private Sub cmbRGJubi_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbRGJubi.TextChanged
        handleChkJubiRatierlich()
    End Sub
    ''' <summary>
    ''' Has no Handles clause; its body recomputes the checkbox the same way as the jubilee combo
    ''' handler.
    ''' </summary>
    Private Sub cmbRGzins_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        handleChkJubiRatierlich()
    End Sub
    ''' <summary>
    ''' Does nothing while either combo is empty. The checkbox may be shown only for the variants
    ''' "Teilwertverfahren" or "Versicherungsmathematisch" together with "HGB Teilwertverfahren",
    ''' and even then only if glob_Jubilaeum is set. Example: "Teilwertverfahren" with "EStG
    ''' Teilwertverfahren" goes to the Else branch.
    ''' </summary>
    Private Sub handleChkJubiRatierlich()
        If cmbRGJubi.Text = "" Or cmbBewertungsVerfahren.Text = "" Then Exit Sub
        If (cmbRGJubi.Text = "Teilwertverfahren" Or cmbRGJubi.Text = "Versicherungsmathematisch") And cmbBewertungsVerfahren.Text = "HGB Teilwertverfahren" Then
            ' When glob_Jubilaeum is False the box is hidden here, but its checked state is kept,
            ' unlike in the Else branch.
            chkJubiRatierlich.Visible = glob_Jubilaeum
        Else
            ' Any other combination hides the box and clears its check, so no hidden checked state
            ' carries into a later calculation.
            chkJubiRatierlich.Visible = False
            chkJubiRatierlich.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Marks the current person as dirty when leaving a changed personal-data tab with save rights,
    ''' refills the forecast grid and switches to the forecast tab. The grid is refilled on both
    ''' branches of the mandant test. Exceptions are swallowed, and the cursor is reset after the
    ''' Try block in either case.
    ''' </summary>
    Private Sub mnuPrognose_Click(sender As Object, e As EventArgs) Handles mnuPrognose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' AndAlso short-circuits, so isPersonChanged is only called when the personal-data tab
            ' is active and saving is allowed.
            If tbcRG.SelectedTab Is tabPersonenDaten _
            AndAlso HPRSettings.berechtigungSpeichern _
            AndAlso isPersonChanged() Then
                showRGinterim = True
                personIsDirty = True
            End If
            If mdsPersonen Is Nothing OrElse mdsPersonen.DataTable("mandant") Is Nothing Then
                fillpnlPrognose()
            Else
                fillpnlPrognose()
            End If
            ' The flag is raised only around this programmatic SelectTab call and cleared right
            ' after, so it is True only while this switch takes place.
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabPrognose)
            alllowTabControlDeselect = False
        Catch ex As Exception

        End Try
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Builds the query from sqlServer.SQLBestand: a value of 0 or more limits rows to that
    ''' inventory, while a negative value loads all rows. Example: SQLBestand 3 gives "Select * from
    ''' prognose WHERE SQLBestand=3 order by gueltig,id". Ordering by gueltig then id lists forecast
    ''' entries by validity and keeps a stable order for entries with the same date. The grid is
    ''' cleared and then gets one row per record.
    ''' </summary>
    Private Sub fillpnlPrognose()
        Dim SQLstring As String
        Try
            If sqlServer.SQLBestand > -1 Then
                SQLstring = "Select * from prognose WHERE SQLBestand=" & sqlServer.SQLBestand & " order by gueltig,id"
            Else
                SQLstring = "Select * from prognose order by gueltig,id"
            End If
            Dim mdsPrgnose As New clsMultiDS(SQLstring, "Prognose", hpr5Conn, False, Nothing, False)

            Dim rowPrognose As DataRow
            Dim row As Integer
            Dim tab As DataTable
            ' Clearing first prevents rows from a previous fill from staying below the new ones.
            dgrPrognose.Rows.Clear()
            dgrPrognose.Enabled = True
            tab = mdsPrgnose.DataTable("Prognose")
            For Each rowPrognose In tab.Rows
                row = dgrPrognose.Rows.Add
                dgrPrognose.Rows(row).Cells(cPrognoseId.Name).Value = rowPrognose.Item("id")
                ' Concatenating with "" turns a DBNull into an empty string, which is not a date,
                ' so the cell is left blank and Format is never called on a null value.
                If IsDate("" & rowPrognose.Item("gueltig")) Then
                    dgrPrognose.Rows(row).Cells(cProgGueltig.Name).Value = Format(rowPrognose.Item("gueltig"), "dd.MM.yyyy")
                Else
                    dgrPrognose.Rows(row).Cells(cProgGueltig.Name).Value = ""
                End If
                dgrPrognose.Rows(row).Cells(cProgProzent.Name).Value = rowPrognose.Item("wert")
                dgrPrognose.Rows(row).Cells(cProgAbBerStichtag.Name).Value = rowPrognose.Item("abStichtag")
                dgrPrognose.Rows(row).Cells(cProgAktive.Name).Value = rowPrognose.Item("aktive")
                dgrPrognose.Rows(row).Cells(cProgLe.Name).Value = rowPrognose.Item("la")

                ' The beihilfe column is filled only when glob_beih is set; otherwise its cells
                ' stay empty.
                If glob_beih Then
                    dgrPrognose.Rows(row).Cells(cProgBeihilfe.Name).Value = rowPrognose.Item("beihilfe")
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in Zeile 16697: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        ' Runs outside the Try, so the hint text is loaded even when the query or the grid fill
        ' fails.
        txtHinweisPrognose.Text = getSysPar("PrognoseHinweis", "")
    End Sub


    Private Sub mnuAktOhneInt_Click(sender As Object, e As EventArgs) Handles mnuAktOhneInt.Click
        ' Show is non-modal, so this handler returns at once while the form stays open.
        Dim form As New frmAktualisieren
        form.Show()
    End Sub
    Private Sub tlRechengrundlagen_Click(sender As Object, e As EventArgs) Handles tlRechengrundlagen.Click
        showRG()
    End Sub

    ''' <summary>
    ''' Rejects only when all four conditions hold: civil-servant mode, the "zum Stichtag gültige"
    ''' pay table, a parseable calculation date and that date lying before the cutoff in the code. A
    ''' date that cannot be parsed passes here and is caught later by plausiRG's IsDate check. CDate
    ''' parses using the current culture. The bundesLandx argument is not read.
    ''' </summary>
    Private Function plausiBundeslandBesoldung(berechnungsStichtag As String, bundesLandx As String, besoldung As String) As Boolean
        If glob_beamt AndAlso besoldung = "zum Stichtag gültige" AndAlso IsDate(berechnungsStichtag) AndAlso CDate(berechnungsStichtag) < CDate("31.12.2012") Then
            MsgBox("Die aktuelle Besoldungstabelle kann erst ab einem Berechnungsstichtag ab 31.12.2012 verwendet werden" & vbNewLine & "verwenden Sie statt dessen die höchste bekannte Erhöhung'.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Each check that fails sets focus on its field, shows a message and returns False at once, so
    ''' only the first problem is reported. Several checks also rewrite the fields: combo text is
    ''' put into canonical case, the end age is uppercased and trimmed, and blank age-shift, trend
    ''' and fluctuation fields become "0". A failing call can therefore still change the form. The
    ''' result is True only when every check that applies has passed.
    ''' </summary>
    Private Function plausiRG() As Boolean
        Dim fehler As Boolean
        If cmbBewertungsVerfahren.Text = "" Then
            cmbBewertungsVerfahren.Focus()
            MsgBox("Bewertungsverfahren fehlt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If
        ' The date text must pass this numeric test and the IsDate test further down.
        If Not IsNumeric(txtRgBerech_STG.Text) Then
            txtRgBerech_STG.SelectAll()
            txtRgBerech_STG.Focus()
            MsgBox("Berechnungsstichtag falsch", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If
        If glob_beamt Then
            ' Repeats the glob_beamt test already made inside plausiBundeslandBesoldung.
            If Not plausiBundeslandBesoldung(txtRgBerech_STG.Text, cmbRGBundesLand.Text, cmbBesTabelle.Text) Then Return False
        End If
        ' The state held at index 8 of bundesLand allows neither the firefighter end age "G" nor
        ' the option checked below.
        If cmbRGBundesLand.Text = bundesLand(8) AndAlso txtRgEndalterFWB.Text.ToUpper.Trim = "G" Then
            txtRgEndalterFWB.SelectAll()
            txtRgEndalterFWB.Focus()
            MsgBox("Endalter Feuerwehrbeamter 'G' für MV nicht möglich." & vbNewLine & "Bitte setzen Sie sich mit unserem Support in Verbindung", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If


        If cmbRGBundesLand.Text = bundesLand(8) AndAlso chkRentenEinIR.Checked Then
            MsgBox("Abschlagfreies Alter für MV nicht möglich" & vbNewLine & "Bitte setzen Sie sich mit unserem Support in Verbindung", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If


        ' And and AndAlso have equal precedence and group left to right, so this reads (Barwert
        ' AndAlso degressive) And Not actuarial age. The degressive m/n-tel option is refused
        ' unless the actuarial-age option is selected.
        If isBarwertVerfahren _
        AndAlso cmbMntelVersorgung.Text = "Kürzung nach degressivem m/n-tel" _
        And Not opt_vtalter.Checked Then
            MsgBox("degressives m/n-tel Verfahren kann nur bei versicherungstechnischem Alter durchgeführt werden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If

        If Not IsDate(txtRgBerech_STG.Text) Then
            show_msg("Bitte geben Sie ein gültiges Datum als Berechnungsstichtag an.", txtRgBerech_STG, True, MsgBoxStyle.Information)
            Return False
        End If


        ' Normalising first lets a typed "g " count as "G". The end age must then be "G" or a
        ' number of at least 20: "19" fails, "20" passes.
        Berech_AktEnd.Text = Berech_AktEnd.Text.ToUpper.Trim
        If Not IsNumeric(Berech_AktEnd.Text) And Not Berech_AktEnd.Text = "G" Then
            show_msg("Bitte geben Sie ein gültiges Alter als Aktivenendalter an.", Berech_AktEnd, True, MsgBoxStyle.Information)
            Return False
        End If
        If IsNumeric(Berech_AktEnd.Text) AndAlso CDbl(Berech_AktEnd.Text) < 20 Then
            show_msg("Bitte geben Sie ein gültiges Alter als Aktivenendalter an.", Berech_AktEnd, True, MsgBoxStyle.Information)
            Return False
        End If


        ' Only numeric form is checked for the orphan end age; there is no range check.
        If Not IsNumeric(Berech_WaiEnd.Text) Then
            show_msg("Bitte geben Sie ein gültiges Alter als Waisenendalter an.", Berech_WaiEnd, True, MsgBoxStyle.Information)
            Return False
        End If
        If glob_beamt Then
            Dim strComboGRV As String
            ' A hidden GRV combo is skipped. Otherwise the text is compared in lower case and
            ' rewritten to its exact canonical spelling, including the double space after "ab", so
            ' only case may differ from the list entries.
            If cmbErmittlungGRV.Visible Then
                strComboGRV = cmbErmittlungGRV.Text.ToLower
                If strComboGRV = "bis 2007:BMF IV A 6 - S 2176-1/03".ToLower Then
                    cmbErmittlungGRV.Text = ("bis 2007:BMF IV A 6 - S 2176-1/03")
                ElseIf strComboGRV = "ab  2007:BMF IV B 2 - S 2176/07/0003".ToLower Then
                    cmbErmittlungGRV.Text = ("ab  2007:BMF IV B 2 - S 2176/07/0003")
                Else
                    show_msg("Bitte geben Sie ein gültiges Ermittlungsverfahren GRV an.", cmbErmittlungGRV, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If


            ' "g" is stored as "G"; any other value must be numeric, with no range check.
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
            ' CDbl is safe here because the IsNumeric check above already returned on bad input.
            ' Values above 100 fail, and no lower bound is checked.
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

        ' Only when option_gutachten is set: text that is not numeric, or any value above 100,
        ' sets fehler. The message is shown without a control, so focus is set here by hand.
        If option_gutachten Then
            fehler = False
            If IsNumeric(txtProjektSpez.Text) Then
                fehler = CDbl(txtProjektSpez.Text) > 100
            Else
                fehler = True
            End If
            If fehler = True Then
                txtProjektSpez.SelectAll()
                txtProjektSpez.Focus()
                show_msg("Bitte einen gültigen Faktor (0-100) eingeben", Nothing, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        ' Interest rates are required for every method except "EStG Teilwertverfahren". Each rate
        ' is checked only when its benefit type is active, and the pension rate is skipped when
        ' only ATZ or only jubilee is licensed.
        If Not cmbBewertungsVerfahren.Text = "EStG Teilwertverfahren" Then
            If Not (glob_NurAtz Or glob_NurJubi) AndAlso Not IsNumeric(txtZinsVers.Text) Then
                show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsVers, True, MsgBoxStyle.Information)
                Return False
            End If
            If glob_beih AndAlso Not IsNumeric(txtZinsBH.Text) Then
                show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsBH, True, MsgBoxStyle.Information)
                Return False
            End If
            If glob_atz AndAlso Not IsNumeric(txtZinsATZ.Text) Then
                show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsATZ, True, MsgBoxStyle.Information)
                Return False
            End If
            If glob_Jubilaeum AndAlso Not IsNumeric(txtZinsJubi.Text) Then
                show_msg("Für einen individuellen Rechnungszins müssen Sie einen Zinssatz in % angeben.", txtZinsJubi, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        Dim strCombo As String

        ' The financing start applies only to methods that are not Barwert. Its text is matched
        ' case-insensitively to one of four canonical values and rewritten. "individuell" also
        ' needs a numeric age in fbeginn.
        If Not isBarwertVerfahren Then
            strCombo = cmbfbeg.Text.ToLower
            If strCombo = "EStG".ToLower Then
                cmbfbeg.Text = ("EStG")
            ElseIf strCombo = "individuell".ToLower Then
                cmbfbeg.Text = ("individuell")
            ElseIf strCombo = "eintritt" Then
                cmbfbeg.Text = ("Eintritt")
            ElseIf strCombo = "zusage" Then
                cmbfbeg.Text = ("Zusage")
            Else
                show_msg("Finanzierungsbeginn wurde nicht angegeben", cmbfbeg, True, MsgBoxStyle.Information)
                Return False
            End If

            If cmbfbeg.Text = "individuell" AndAlso Not IsNumeric(fbeginn.Text.Trim) Then
                show_msg("Bitte geben Sie ein Alter für den Finanzierungsbeginn an.", fbeginn, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        ' The dynamics type is always checked, whatever the method: only "Jahresende" or
        ' "gleichmäßig", in any letter case.
        strCombo = cmbdynart.Text.ToLower
        If strCombo = "Jahresende".ToLower Then
            cmbdynart.Text = ("Jahresende")
        ElseIf strCombo = "gleichmäßig".ToLower Then
            cmbdynart.Text = ("gleichmäßig")
        Else
            show_msg("Für die Rentendynamik sind nur die Werte 'Jahresende' und 'gleichmäßig' zulässig.", cmbdynart, True, MsgBoxStyle.Information)
            Return False
        End If

        ' The combo is cleared and rewritten only on accepting branches, so after a licence
        ' failure or an empty entry it stays blank. In Case Else the name is written back before
        ' the lookup, so an unknown name stays visible next to the error.
        Dim strMerkerRT As String = Combo_RT.Text.Trim
        Combo_RT.Text = ""

        Select Case strMerkerRT
            Case "Heubeck2018G"
                If HPR6.globRT2018G Then
                    Combo_RT.Text = ("Heubeck2018G")
                Else
                    show_msg("Ihre Lizenz reicht für die Richttafel 'Heubeck 2018 G' nicht aus.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If
            Case "Demorichttafel"
                Combo_RT.Text = strMerkerRT
            Case "Heubeck2005G"
                If HPR6.globRT2005G Then
                    Combo_RT.Text = ("Heubeck2005G")
                Else
                    show_msg("Ihre Lizenz reicht für die Richttafel 'Heubeck 2005 G' nicht aus.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If
            Case "Heubeck1998"
                If HPR6.globRT98Tafel Then
                    Combo_RT.Text = ("Heubeck1998")
                Else
                    show_msg("Ihre Lizenz reicht für die Richttafel 'Heubeck 1998' nicht aus.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If
            Case ""
                show_msg("Bitte geben Sie eine Richttafel an.", Combo_RT, True, MsgBoxStyle.Information)
                Return False
            Case "DAV 2004 R"
                Combo_RT.Text = ("DAV 2004 R")
            Case Else
                Combo_RT.Text = strMerkerRT
                ' A frmSterbetafeln instance is created only to call richtTafelExists for names
                ' outside the fixed cases.
                Dim sterbeFNC As New frmSterbetafeln

                If Not sterbeFNC.richtTafelExists(strMerkerRT) Then
                    show_msg("Es wurde keine Richttafel mit dem Namen '" & strMerkerRT & "' gefunden.", Combo_RT, True, MsgBoxStyle.Information)
                    Return False
                End If

        End Select

        ' The number of pensions must be numeric and not 0; negative values pass.
        If Not IsNumeric(berech_anzren.Text) Then
            show_msg("Bitte geben Sie einen gültigen Wert in Anzahl Renten an.", berech_anzren, True, MsgBoxStyle.Information)
            Return False
        End If
        If CDbl(berech_anzren.Text) = 0 Then
            show_msg("Bitte geben Sie einen gültigen Wert in Anzahl Renten an.", berech_anzren, True, MsgBoxStyle.Information)
            Return False
        End If


        If HPR6.glob_Jubilaeum Then
            If cmbRGJubi.Text = "" Then
                show_msg("Bitte geben Sie eine Berechnungsvariante für die Jubiläumsrückstellung an.", cmbRGJubi, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        If HPR6.glob_beih Then
            ' The tariff is required only while its combo is enabled.
            If cmbRgBeihilfetarif.Enabled Then
                If cmbRgBeihilfetarif.Text.Trim = "" Then
                    show_msg("Bitte geben Sie einen Beihilfetarif an.", cmbRgBeihilfetarif, True, MsgBoxStyle.Information)
                    Return False
                End If
            End If
        End If
        ' Fluctuation checks run only while the end-age box is enabled, and their messages put
        ' focus on cmbFluktuation instead of the text boxes. The end age must lie between 10 and
        ' 70 inclusive, so 71 fails. A blank probability becomes "0" and must lie between 0 and
        ' 100.
        If txtRgFLukEndAlter.Enabled Then
            If Not IsNumeric(txtRgFLukEndAlter.Text) Then
                show_msg("Bitte geben Sie ein Endalter für die Fluktuation an.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            End If
            If CDbl(txtRgFLukEndAlter.Text) < 10 Or CDbl(txtRgFLukEndAlter.Text) > 70 Then
                show_msg("Endalter für die Fluktuation nicht plausibel.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            End If
            If txtRgFlukWahrscheinlichkeit.Text.Trim = "" Then
                txtRgFlukWahrscheinlichkeit.Text = "0"
            End If
            If Not IsNumeric(txtRgFlukWahrscheinlichkeit.Text) Then
                show_msg("Bitte geben Sie einen Fluktuationswert an.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            End If
            If CDbl(txtRgFlukWahrscheinlichkeit.Text) < 0 Or CDbl(txtRgFlukWahrscheinlichkeit.Text) > 100 Then
                show_msg("Fluktuationswert nicht plausibel.", cmbFluktuation, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        If cmbMntelVersorgung.Enabled Then
            If cmbMntelVersorgung.Text = "" Then
                show_msg("Kürzung der Versorgungszusage nicht angegeben.", cmbMntelVersorgung, True, MsgBoxStyle.Information)
                Return False
            End If
        End If
        ' A blank age shift becomes "0". The range -25 to 25 is inclusive: "-25" passes, "26"
        ' fails.
        If txtRgAltersVerschiebung.Text.Trim = "" Then txtRgAltersVerschiebung.Text = "0"
        If Not IsNumeric(txtRgAltersVerschiebung.Text) Then
            txtRgAltersVerschiebung.Focus()
            txtRgAltersVerschiebung.SelectAll()
            MsgBox("Altersverschiebung Zahlenwert erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If
        If CDbl(txtRgAltersVerschiebung.Text) < -25 Or CDbl(txtRgAltersVerschiebung.Text) > 25 Then
            txtRgAltersVerschiebung.Focus()
            txtRgAltersVerschiebung.SelectAll()
            MsgBox("Altersverschiebung nur im Bereich -25 bis +25 zulässig", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End If
        ' A blank salary trend becomes "0" and skips the checks. Any other value must be numeric
        ' and between -50 and 50 inclusive.
        If txtRGBilmogGehaltstrend.Text.Trim = "" Then
            txtRGBilmogGehaltstrend.Text = "0"
        Else
            If Not IsNumeric(txtRGBilmogGehaltstrend.Text) Then
                txtRGBilmogGehaltstrend.Focus()
                txtRGBilmogGehaltstrend.SelectAll()
                MsgBox("Gehaltstrend nummerischer Wert erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            If CDbl(txtRGBilmogGehaltstrend.Text) < -50 Or CDbl(txtRGBilmogGehaltstrend.Text) > 50 Then
                MsgBox("Gehaltstrend Wert unzulässig", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                txtRGBilmogGehaltstrend.Focus()
                txtRGBilmogGehaltstrend.SelectAll()
                Return False
            End If
        End If
        ' Same rule as the salary trend: blank becomes "0", otherwise a number from -50 to 50.
        If txtRGBilmogRententrend.Text.Trim = "" Then
            txtRGBilmogRententrend.Text = "0"
        Else
            If Not IsNumeric(txtRGBilmogRententrend.Text) Then
                txtRGBilmogRententrend.Focus()
                txtRGBilmogRententrend.SelectAll()
                MsgBox("Rententrend nummerischer Wert erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End If
            If CDbl(txtRGBilmogRententrend.Text) < -50 Or CDbl(txtRGBilmogRententrend.Text) > 50 Then
                MsgBox("Rententrend Wert unzulässig", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                txtRGBilmogRententrend.Focus()
                txtRGBilmogRententrend.SelectAll()
                Return False
            End If
        End If
        ' Reached only after every check that applies to the current flags and method has passed.
        Return True

    End Function


#End Region


End Class
