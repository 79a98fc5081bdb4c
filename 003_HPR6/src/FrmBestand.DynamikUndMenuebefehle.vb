' Part of the FrmBestand form: it fills default values into a second data row for civil-servant
' pension records according to the person's group, keeps the calculation info list and the person
' list in step with calculation results, and enables, disables or presets the settings controls
' according to the chosen valuation method and the glob_ feature flags. The menu handlers open
' panels by filling them first and then switching tabs. They set alllowTabControlDeselect to True
' only around each programmatic SelectTab and back to False right after. The calculation commands
' all end in berechnen(""), and only the info OK button clears letzteBerechnetePerson first.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports HPR6.VersorgungsModul
Imports HPR6.ZinsVerarbeitung
Imports VB = Microsoft.VisualBasic
Imports HPR6.Forms

Partial Friend Class FrmBestand
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only rows whose Versorgungsart is "Beamtenversorgung" are handled; for any other kind
    ''' neither row is touched, not even altersgeld. Inside, the Personengruppe picks which drDyn
    ''' columns are switched on and which are cleared to DBNull. A group matching no Case writes
    ''' nothing into drDyn but still has altersgeld reset below.
    ''' </summary>
    Private Sub fillDynRow(ByVal dr As DataRow, ByVal drDyn As DataRow)
        If dr.Item("Versorgungsart") = "Beamtenversorgung" Then
            Select Case dr.Item("Personengruppe")
                ' Active and fixed-term officials: ArJN is on with a salary value, Arh is off, Ir
                ' is set to 100 with unit "%", Hr is on with unit "%" but its value cleared, and
                ' Stg is set to 200 with unit "%".
                Case "Aktive(r)", "Beamte auf Zeit"
                    drDyn.Item("ArJN") = True
                    ' rgfGehaltErrechnen decides the source of ArWert. When set, fn_g_a_b computes
                    ' it from Besoldungsgruppe, Familienzuschlag, Laufbahn and Zulage at
                    ' rgBerechnungsStichTag. Otherwise the manually entered rgfGehaltEingabe is
                    ' copied unchanged.
                    If dr.Item("rgfGehaltErrechnen") Then
                        Dim ArWert As Double

                        ArWert = fn_g_a_b(dr.Item("Besoldungsgruppe"),
                        dr.Item("Familienzuschlag"),
                        dr.Item("Laufbahn"),
                        dr.Item("Zulage"),
                        rgBerechnungsStichTag, False, Nothing)

                        drDyn.Item("ArWert") = ArWert
                    Else
                        drDyn.Item("ArWert") = dr.Item("rgfGehaltEingabe")
                    End If


                    drDyn.Item("ArhJN") = False
                    drDyn.Item("ArhWert") = DBNull.Value
                    drDyn.Item("ArhWertArt") = DBNull.Value

                    drDyn.Item("IrJN") = True
                    ' IrWert receives the text "100", while StgWert further down receives the
                    ' number 200.
                    drDyn.Item("IrWert") = "100"
                    drDyn.Item("IrWertArt") = "%"
                    drDyn.Item("IrAbgekuerzt") = False
                    drDyn.Item("IrhJN") = False
                    drDyn.Item("IrhWert") = DBNull.Value
                    drDyn.Item("IrhWertArt") = DBNull.Value

                    drDyn.Item("HrJN") = True
                    drDyn.Item("HrWert") = DBNull.Value
                    drDyn.Item("HrWertArt") = "%"

                    drDyn.Item("StgJN") = True
                    drDyn.Item("StgWert") = 200
                    drDyn.Item("StgWertArt") = "%"

                ' Former active officials get the same columns set to the same values as the
                ' branch above, including the salary choice between computed and entered value.
                Case "ehem. Aktive(r)"
                    drDyn.Item("ArJN") = True
                    If dr.Item("rgfGehaltErrechnen") Then
                        Dim ArWert As Double

                        ArWert = fn_g_a_b(dr.Item("Besoldungsgruppe"),
                        dr.Item("Familienzuschlag"),
                        dr.Item("Laufbahn"),
                        dr.Item("Zulage"),
                        rgBerechnungsStichTag, False, Nothing)

                        drDyn.Item("ArWert") = ArWert
                    Else
                        drDyn.Item("ArWert") = dr.Item("rgfGehaltEingabe")
                    End If
                    drDyn.Item("ArhJN") = False
                    drDyn.Item("ArhWert") = DBNull.Value
                    drDyn.Item("ArhWertArt") = DBNull.Value

                    drDyn.Item("IrJN") = True
                    drDyn.Item("IrWert") = "100"
                    drDyn.Item("IrWertArt") = "%"
                    drDyn.Item("IrAbgekuerzt") = False
                    drDyn.Item("IrhJN") = False
                    drDyn.Item("IrhWert") = DBNull.Value
                    drDyn.Item("IrhWertArt") = DBNull.Value

                    drDyn.Item("HrJN") = True
                    drDyn.Item("HrWert") = DBNull.Value
                    drDyn.Item("HrWertArt") = "%"

                    drDyn.Item("StgJN") = True
                    drDyn.Item("StgWert") = 200
                    drDyn.Item("StgWertArt") = "%"

                ' IrJN is on with unit "EUR", but IrWert is not assigned, so it keeps whatever
                ' drDyn already held. ArWertArt and ArhWertArt are also left as they were.
                Case "Invalide"
                    drDyn.Item("ArJN") = False
                    drDyn.Item("ArWert") = DBNull.Value
                    drDyn.Item("ArhJN") = False
                    drDyn.Item("ArhWert") = DBNull.Value

                    drDyn.Item("IrJN") = True
                    drDyn.Item("IrWertArt") = "EUR"
                    drDyn.Item("IrAbgekuerzt") = False
                    drDyn.Item("IrhJN") = False
                    drDyn.Item("IrhWert") = DBNull.Value
                    drDyn.Item("IrhWertArt") = DBNull.Value

                    drDyn.Item("HrJN") = True
                    drDyn.Item("HrWert") = DBNull.Value
                    drDyn.Item("HrWertArt") = "%"

                    drDyn.Item("StgJN") = True
                    drDyn.Item("StgWert") = 200
                    drDyn.Item("StgWertArt") = "%"


                ' ArJN is switched on without assigning ArWert, so an existing value is kept. The
                ' whole Ir group is off and cleared, and ArhWertArt is not touched.
                Case "Rentner(in)", "Versorgungsempfänger"
                    drDyn.Item("ArJN") = True
                    drDyn.Item("ArhJN") = False
                    drDyn.Item("ArhWert") = DBNull.Value

                    drDyn.Item("IrJN") = False
                    drDyn.Item("IrWert") = DBNull.Value
                    drDyn.Item("IrWertArt") = DBNull.Value
                    drDyn.Item("IrAbgekuerzt") = False
                    drDyn.Item("IrhJN") = False
                    drDyn.Item("IrhWert") = DBNull.Value
                    drDyn.Item("IrhWertArt") = DBNull.Value

                    drDyn.Item("HrJN") = True
                    drDyn.Item("HrWert") = DBNull.Value
                    drDyn.Item("HrWertArt") = "%"

                    drDyn.Item("StgJN") = True
                    drDyn.Item("StgWert") = 200
                    drDyn.Item("StgWertArt") = "%"

                ' Only Hr stays on, with unit "EUR" and HrWert left as it was. Stg is switched off
                ' and its value cleared, but StgWertArt keeps its old value, unlike the two orphan
                ' branches below.
                Case "Witwe(r)"
                    drDyn.Item("ArJN") = False
                    drDyn.Item("ArWert") = DBNull.Value
                    drDyn.Item("ArhJN") = False
                    drDyn.Item("ArhWert") = DBNull.Value

                    drDyn.Item("IrJN") = False
                    drDyn.Item("IrWert") = DBNull.Value
                    drDyn.Item("IrWertArt") = DBNull.Value
                    drDyn.Item("IrAbgekuerzt") = False
                    drDyn.Item("IrhJN") = False
                    drDyn.Item("IrhWert") = DBNull.Value
                    drDyn.Item("IrhWertArt") = DBNull.Value

                    drDyn.Item("HrJN") = True
                    drDyn.Item("HrWertArt") = "EUR"

                    drDyn.Item("StgJN") = False
                    drDyn.Item("StgWert") = DBNull.Value

                ' Like the widow branch, except that StgWertArt is also cleared.
                Case "Waise"

                    drDyn.Item("ArJN") = False
                    drDyn.Item("ArWert") = DBNull.Value
                    drDyn.Item("ArhJN") = False
                    drDyn.Item("ArhWert") = DBNull.Value

                    drDyn.Item("IrJN") = False
                    drDyn.Item("IrWert") = DBNull.Value
                    drDyn.Item("IrWertArt") = DBNull.Value
                    drDyn.Item("IrAbgekuerzt") = False
                    drDyn.Item("IrhJN") = False
                    drDyn.Item("IrhWert") = DBNull.Value
                    drDyn.Item("IrhWertArt") = DBNull.Value

                    drDyn.Item("HrJN") = True
                    drDyn.Item("HrWertArt") = "EUR"

                    drDyn.Item("StgJN") = False
                    drDyn.Item("StgWert") = DBNull.Value
                    drDyn.Item("StgWertArt") = DBNull.Value

                ' Writes exactly the same columns and values as the "Waise" branch.
                Case "Waise (lebensl. Zahlung)"
                    drDyn.Item("ArJN") = False
                    drDyn.Item("ArWert") = DBNull.Value
                    drDyn.Item("ArhJN") = False
                    drDyn.Item("ArhWert") = DBNull.Value

                    drDyn.Item("IrJN") = False
                    drDyn.Item("IrWert") = DBNull.Value
                    drDyn.Item("IrWertArt") = DBNull.Value
                    drDyn.Item("IrAbgekuerzt") = False
                    drDyn.Item("IrhJN") = False
                    drDyn.Item("IrhWert") = DBNull.Value
                    drDyn.Item("IrhWertArt") = DBNull.Value

                    drDyn.Item("HrJN") = True
                    drDyn.Item("HrWertArt") = "EUR"

                    drDyn.Item("StgJN") = False
                    drDyn.Item("StgWert") = DBNull.Value
                    drDyn.Item("StgWertArt") = DBNull.Value
            End Select


            ' This runs for every Beamtenversorgung row after the group branch, whether or not a
            ' Case matched. It resets the flag on the source row dr, not on drDyn.
            dr.Item("altersgeld") = False
        End If
    End Sub

    ''' <summary>
    ''' Recolours lstInfo: entries whose status subitem does not begin with "OK" turn red and are
    ''' counted, and all other entries turn black. Any earlier entry tagged "Berechnungsdetails" is
    ''' removed, and a new entry with that tag is then created.
    ''' </summary>
    Private Sub addInfoBerechnungsDetails(ByVal lstInfo As ListView)
        Dim fehlerCount As Integer
        Dim li As ListViewItem
        Dim lviberechnungsDetails As ListViewItem = Nothing
        fehlerCount = 0
        Try
            ' With more than 2000 entries the method returns at once, so no colouring is done and
            ' no summary entry is removed or created.
            If lstInfo.Items.Count > 2000 Then
                Exit Sub
            End If
            For Each li In lstInfo.Items
                ' The tag test comes first, so the summary entry is never coloured or counted. If
                ' several entries carry the tag, only the last one found is held and removed.
                If li.Tag = "Berechnungsdetails" Then
                    lviberechnungsDetails = li
                ElseIf Not li.SubItems.Item("status").Text.StartsWith("OK") Then
                    fehlerCount += 1
                    li.ForeColor = Color.Red
                Else
                    li.ForeColor = Color.Black
                End If
            Next

            ' Removal happens after the loop because removing an item while For Each walks
            ' lstInfo.Items would change the collection being enumerated.
            If Not lviberechnungsDetails Is Nothing Then
                lviberechnungsDetails.Remove()
            End If

            lviberechnungsDetails = New ListViewItem("")
            lviberechnungsDetails.Tag = "Berechnungsdetails"
            Dim lvsi As New ListViewItem.ListViewSubItem

        Catch ex As Exception
            ' Every exception is reported with its message and stack trace and is not rethrown.
            MsgBox("Fehler in Zeile 172: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Try
    End Sub


    ''' <summary>
    ''' Copies the outcome of a calculation entry lviR onto the person entry in lstPersonen whose
    ''' key equals id, and stamps the current time on it.
    ''' </summary>
    Private Sub aktualisierePersListe(ByVal id As Long, ByVal lviR As ListViewItem)
        Dim lvi As ListViewItem
        Dim lvic() As ListViewItem

        ' With more than 200 persons listed, nothing is updated.
        If lstPersonen.Items.Count > 200 Then
            Return
        End If

        ' Find matches the item key (Name), not the displayed text, and searches no subitems. Only
        ' an exact single match is updated; no match or duplicate keys leave the list unchanged.
        lvic = lstPersonen.Items.Find(id, False)

        If lvic.Length = 1 Then
            lvi = lvic(0)
            ' Success means the status is exactly "OK" after trimming; any other text, such as
            ' "OK, Hinweis", counts as an error. For "OK " the trimmed value matches, and the
            ' untrimmed "OK " is copied across.
            If lviR.SubItems.Item("status").Text.Trim <> "OK" Then
                ' Each person subitem is checked for Nothing before writing, so a person entry
                ' without that column is skipped silently. The status of lviR itself is not
                ' checked.
                If Not lvi.SubItems.Item("status") Is Nothing Then lvi.SubItems.Item("status").Text = "Fehler"
                ' The error text comes from the shared field buf_sd_fehler, not from lviR.
                If Not lvi.SubItems.Item("Fehlertext") Is Nothing Then lvi.SubItems.Item("Fehlertext").Text = buf_sd_fehler
            Else
                If Not lvi.SubItems.Item("Fehlertext") Is Nothing Then lvi.SubItems.Item("Fehlertext").Text = ""
                If Not lvi.SubItems.Item("status") Is Nothing Then lvi.SubItems.Item("status").Text = lviR.SubItems.Item("status").Text
            End If
            ' VB.Now is converted to text in the current culture's date format.
            If Not lvi.SubItems.Item("Datum") Is Nothing Then lvi.SubItems.Item("Datum").Text = VB.Now
        End If

    End Sub


    ''' <summary>
    ''' Clears letzteBerechnetePerson before calculating. The menu calculation handlers below call
    ''' berechnen("") without this reset.
    ''' </summary>
    Private Sub btnInfoOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnInfoOk.Click
        letzteBerechnetePerson = 0
        Try
            berechnen("")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13665: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub txtRgBerech_STG_Validating(ByVal eventSender As Object, ByVal eventArgs As CancelEventArgs) Handles txtRgBerech_STG.Validating
        ' While doNothing is set, the check is skipped entirely.
        If doNothing Then Exit Sub
        Try
            ' The date is normalised first, so IsDate and CDate see the normalised text.
            normalize_date(txtRgBerech_STG)
            ' Text that is not a date is left as it is, with no message. Cancel is never set, so
            ' focus may always leave the field.
            If Not IsDate(txtRgBerech_STG.Text) Then Exit Sub
            ' CDate parses the dotted literal using the current culture. A calculation date before
            ' that limit shows a notice and empties the field instead of blocking input.
            If CDate(txtRgBerech_STG.Text) < CDate("16.05.1995") Then
                MsgBox("Der Berechnungsstichtag darf nicht vor dem 16.05.1995 liegen", vbInformation, "HPR Pensionsrückstellung")
                txtRgBerech_STG.Text = ""
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 14390: " & ex.Message, vbExclamation + vbOKOnly, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub txtKuerzfaktor_Validating(ByVal eventSender As Object, ByVal eventArgs As CancelEventArgs) Handles txtKuerzfaktor.Validating
        Dim txtSender As TextBox = CType(eventSender, TextBox)
        ' Surrounding blanks are removed before the beamten vector is refreshed.
        txtSender.Text = Trim(txtSender.Text)

        ' The on-screen vector is recomputed only when txtRechnerisch already holds text; while it
        ' is empty nothing is refreshed.
        If txtRechnerisch.TextLength > 0 Then
            updateBeamtenVektorOnScreen()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same guard as the reduction-factor field, so leaving this option also refreshes the
    ''' vector only when txtRechnerisch has text.
    ''' </summary>
    Private Sub optKuerzNichtErrechnen_Validating(ByVal eventSender As Object, ByVal eventArgs As CancelEventArgs) Handles optKuerzNichtErrechnen.Validating

        If txtRechnerisch.TextLength > 0 Then
            updateBeamtenVektorOnScreen()
        End If

    End Sub

    ''' <summary>
    ''' Sets which settings controls may be edited, and some of their values, from the text of
    ''' cmbBewertungsVerfahren and the glob_ feature flags. The second block later re-enables or
    ''' overrides some of what the first part set.
    ''' </summary>
    Private Sub setBerechtigungRG()
        ' For "EStG Teilwertverfahren" the four interest rates are fixed to "6" and "5,5", with a
        ' comma as decimal separator, and locked. For other methods the values are kept, and each
        ' field is enabled according to its feature flag.
        If cmbBewertungsVerfahren.Text = "EStG Teilwertverfahren" Then
            txtZinsVers.Text = "6"
            txtZinsVers.Enabled = False

            txtZinsBH.Text = "5,5"
            txtZinsBH.Enabled = False

            txtZinsATZ.Text = "5,5"
            txtZinsATZ.Enabled = False

            txtZinsJubi.Text = "5,5"
            txtZinsJubi.Enabled = False
        Else
            ' The Versorgung rate is editable only when neither glob_NurAtz nor glob_NurJubi is
            ' set.
            txtZinsVers.Enabled = Not glob_NurAtz And Not glob_NurJubi
            txtZinsBH.Enabled = glob_beih
            txtZinsATZ.Enabled = glob_atz
            txtZinsJubi.Enabled = glob_Jubilaeum
        End If

        ' The same "neither NurAtz nor NurJubi" condition also controls Berech_WaiEnd and
        ' chkEhemAktiveBereitsRatierlich.
        If Not glob_NurAtz And Not glob_NurJubi Then
            Berech_WaiEnd.Enabled = True
            chkEhemAktiveBereitsRatierlich.Enabled = True
        Else
            Berech_WaiEnd.Enabled = False
            chkEhemAktiveBereitsRatierlich.Enabled = False
        End If

        Call handleChkJubiRatierlich()

        ' This block always runs. cmbRgFluktESTG is hidden first, and only the EStG branch shows
        ' it again.
        If True Then
            cmbRgFluktESTG.Visible = False
            pnlRgBilmog.Enabled = True
            With cmbBewertungsVerfahren
                Select Case .Text
                    ' PUC fixes cmbfbeg to "Eintritt", locks and empties fbeginn, and disables
                    ' cmbRgBilmon. The 7-year rate field and the interest curve button follow
                    ' their glob_ flags.
                    Case "HGB Anwartschaftsbarwertverfahren (PUC)"
                        txtRGBilmogGehaltstrend.Enabled = True
                        lblRGRentenTrend.Text = "Rententrend/Rentendynamik"
                        chkGehaltstrendATZ.Enabled = True
                        chkGehaltsTrendJubi.Enabled = True
                        chkRgGhEhAktive.Enabled = True

                        cmbfbeg.Text = "Eintritt"
                        cmbfbeg.Enabled = False
                        fbeginn.Enabled = False
                        fbeginn.Text = ""

                        txtZinsATZ.Enabled = glob_atz
                        txtZinsJubi.Enabled = glob_Jubilaeum

                        Panel7.Enabled = True
                        chkRgmntelBeih.Enabled = glob_beih

                        cmbRgBilmon.Enabled = False

                        cmbMntelVersorgung.Enabled = True
                        txtRGZinsVers2.Enabled = glob_7jahreZins
                        cmdZinsKurve.Enabled = glob_zinsvektor
                        lblRGZins7Jahre.Enabled = glob_7jahreZins

                    ' EStG forces the m/n-tel choice to "Keine m/n-tel Kürzung" and unchecks
                    ' chkRgmntelBeih. It disables Panel7, the 7-year rate field (which is emptied)
                    ' and the curve button, and enables cmbRgBilmon.
                    Case "EStG Teilwertverfahren"
                        txtRGBilmogGehaltstrend.Enabled = True
                        chkGehaltstrendATZ.Enabled = True
                        chkGehaltsTrendJubi.Enabled = True
                        chkRgGhEhAktive.Enabled = True
                        lblRGRentenTrend.Text = "Rentendynamik"
                        cmbfbeg.Text = "EStG"
                        cmbfbeg.Enabled = False
                        fbeginn.Text = ""
                        fbeginn.Enabled = False

                        cmbMntelVersorgung.Enabled = True

                        cmbMntelVersorgung.Text = "Keine m/n-tel Kürzung"
                        chkRgmntelBeih.Checked = False

                        cmbRgFluktESTG.Visible = True

                        ' Copying cmbFluktuation's Location stacks the EStG fluctuation combo
                        ' exactly over it. BringToFront makes it the one drawn and clicked.
                        cmbRgFluktESTG.Location = cmbFluktuation.Location
                        cmbRgFluktESTG.BringToFront()

                        Panel7.Enabled = False

                        cmbRgBilmon.Enabled = True

                        txtRGZinsVers2.Enabled = False
                        txtRGZinsVers2.Text = ""
                        cmdZinsKurve.Enabled = False
                        lblRGZins7Jahre.Enabled = False

                    ' Same as PUC, except that the fbeginn text is not emptied and lblRGZins7Jahre
                    ' is enabled regardless of glob_7jahreZins.
                    Case "HGB Anwartschaftsbarwertverfahren", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                        txtRGBilmogGehaltstrend.Enabled = True
                        chkGehaltstrendATZ.Enabled = True
                        chkGehaltsTrendJubi.Enabled = True
                        chkRgGhEhAktive.Enabled = True
                        lblRGRentenTrend.Text = "Rententrend/Rentendynamik"

                        cmbfbeg.Text = "Eintritt"
                        cmbfbeg.Enabled = False
                        fbeginn.Enabled = False
                        cmbMntelVersorgung.Enabled = True
                        txtZinsATZ.Enabled = glob_atz
                        txtZinsJubi.Enabled = glob_Jubilaeum

                        Panel7.Enabled = True
                        chkRgmntelBeih.Enabled = glob_beih
                        cmbRgBilmon.Enabled = False

                        txtRGZinsVers2.Enabled = glob_7jahreZins
                        cmdZinsKurve.Enabled = glob_zinsvektor
                        lblRGZins7Jahre.Enabled = True


                    ' Here cmbfbeg stays selectable, and fbeginn is editable only while cmbfbeg
                    ' reads "individuell". The m/n-tel choice is forced to none, as in EStG.
                    Case "HGB Teilwertverfahren", "HGB modifiziertes Teilwertverfahren nach Engbroks"
                        txtRGBilmogGehaltstrend.Enabled = True
                        chkGehaltstrendATZ.Enabled = True
                        chkGehaltsTrendJubi.Enabled = True
                        chkRgGhEhAktive.Enabled = True

                        lblRGRentenTrend.Text = "Rententrend/Rentendynamik"
                        cmbfbeg.Enabled = True
                        If cmbfbeg.Text = "individuell" Then
                            fbeginn.Enabled = True
                        Else
                            fbeginn.Enabled = False
                        End If

                        Panel7.Enabled = False

                        cmbMntelVersorgung.Text = "Keine m/n-tel Kürzung"
                        chkRgmntelBeih.Checked = False
                        chkRgmntelBeih.Enabled = glob_beih
                        cmbRgBilmon.Enabled = True

                        txtRGZinsVers2.Enabled = glob_7jahreZins
                        cmdZinsKurve.Enabled = glob_zinsvektor
                        lblRGZins7Jahre.Enabled = True

                End Select
                ' Reads cmbfbeg after the branch above may have set it. "EStG" or "Eintritt"
                ' enables both dominance options, and anything else disables them. For example,
                ' HGB Teilwertverfahren with "individuell" disables both. An unknown method text
                ' changes no branch control and only reapplies this rule.
                Select Case cmbfbeg.Text
                    Case "EStG"
                        optDominanzAnrechnung.Enabled = True
                        optDominanzEintritt.Enabled = True
                    Case "Eintritt"
                        optDominanzAnrechnung.Enabled = True
                        optDominanzEintritt.Enabled = True
                    Case Else
                        optDominanzAnrechnung.Enabled = False
                        optDominanzEintritt.Enabled = False
                End Select

            End With

        End If
    End Sub

    ''' <summary>
    ''' Fills the info panel and sets listenstatus to "bestandberechnen" before switching to the
    ''' info tab and calculating. The deselect flag is raised only for the programmatic tab switch.
    ''' </summary>
    Private Sub mnuBestandBerechnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuBestandBerechnen.Click
        Try
            fillPnlInfo("Bestand", "")
            alllowTabControlDeselect = True
            listenstatus = "bestandberechnen"
            tabControl1.SelectTab(tabPageInfo)
            alllowTabControlDeselect = False
            Call berechnen("")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13794: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub mnuMandantBerechnen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMandantBerechnen.Click
        Try
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabMandant)


            ' DoEvents processes pending window messages, so the newly selected mandant tab can be
            ' handled before the flag is lowered and the calculation starts.
            Application.DoEvents()
            alllowTabControlDeselect = False
            Call berechnen("")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13802: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Calculates without switching tabs and without clearing letzteBerechnetePerson.
    ''' </summary>
    Private Sub mnuPersonBerechnen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPersonBerechnen.Click
        Try
            Call berechnen("")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13805: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' A "%" unit disables the button for entering amounts, and any other unit text enables it. The
    ''' four handlers that follow apply the same rule to their own combo and button.
    ''' </summary>
    Private Sub cmbArhWertArt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbArhWertArt.SelectedIndexChanged

        If cmbArhWertArt.Text = "%" Then
            btnAltersHinterBliebenenRente.Enabled = False
        Else
            btnAltersHinterBliebenenRente.Enabled = True
        End If

    End Sub

    Private Sub cmbHrWertArt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbHrWertArt.SelectedIndexChanged

        If cmbHrWertArt.Text = "%" Then
            btnHinterbliebenenRente.Enabled = False
        Else
            btnHinterbliebenenRente.Enabled = True
        End If

    End Sub

    Private Sub cmbIrhWertArt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbIrhWertArt.SelectedIndexChanged

        If cmbIrhWertArt.Text = "%" Then
            btnInvalidenHinterbliebenenRente.Enabled = False
        Else
            btnInvalidenHinterbliebenenRente.Enabled = True
        End If

    End Sub

    Private Sub cmbIrWertArt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbIrWertArt.SelectedIndexChanged

        If cmbIrWertArt.Text = "%" Then
            btnInvalidenRente.Enabled = False
        Else
            btnInvalidenRente.Enabled = True
        End If

    End Sub

    Private Sub cmbStgWertArt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbStgWertArt.SelectedIndexChanged

        If cmbStgWertArt.Text = "%" Then
            btnSterbeGeld.Enabled = False
        Else
            btnSterbeGeld.Enabled = True
        End If

    End Sub


#Region "Menüaufrufe"


    Private Sub mnuProgrammBeenden_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProgrammBeenden.Click
        ' Close raises the form's closing events rather than ending the process directly.
        Me.Close()
    End Sub

    Private Sub mnuHilfeSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHilfeSupport.Click
        ' The contact dialog is initialised with mdsPersonen before it is shown.
        Dim kf As New frmKontakt
        kf.init(mdsPersonen)
        kf.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly.
        kf.Dispose()
    End Sub

    Private Sub mnuInfo_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles mnuInfo.Click
        Dim frm As New FrmHprInfo
        frm.Text = "Info über HPR Pensionsrückstellung"
        frm.ShowDialog()
        ' Disposed explicitly for the same reason as the contact dialog.
        frm.Dispose()
    End Sub

    Private Sub mnuOptionen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOptionen.Click
        Try
            ' ScreenWait(False) comes after the Try block, so the wait state is always ended: the
            ' Catch shows the error and lets execution continue.
            ScreenWait(True, "")
            fillPnlOptionen()
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabOptionen)
            alllowTabControlDeselect = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        ScreenWait(False, "")
    End Sub

    ''' <summary>
    ''' Same flow as the options panel, except that any exception is ignored without a message.
    ''' </summary>
    Private Sub mnuEinstellungen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEinstellungen.Click
        Try
            ScreenWait(True, "")
            fillPnlEinstellungen()
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabEinstellungen)
            alllowTabControlDeselect = False
        Catch ex As Exception
        End Try
        ScreenWait(False, "")
    End Sub

    Private Sub mnuUniversalschnittstelleToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUniversalschnittstelleToolStripMenuItem.Click
        Try
            ScreenWait(True, "")
            fillPnlImpExp()
            alllowTabControlDeselect = True
            tabControl1.SelectTab(TabPageImpExp)
            alllowTabControlDeselect = False
            ' The import/export schema is filled only after its tab has been selected.
            ImpExp.fillIESchema()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ScreenWait(False, "")
    End Sub

    Private Sub mnuBSS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuBSS.Click
        Try
            ScreenWait(True, "")
            ' fetchControls is called on BSS before its panel is filled. The wait state is ended
            ' after the Try block, as in the other panel handlers.
            BSS.fetchControls()
            BSS.fillPnlBSS()
            alllowTabControlDeselect = True
            tabControl1.SelectTab(TabPageBeamtenSchnittstelle)
            alllowTabControlDeselect = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ScreenWait(False, "")
    End Sub

#End Region
End Class
