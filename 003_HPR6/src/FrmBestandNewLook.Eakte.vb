' Loads stored calculation settings into the calculation-basis controls, fills the electronic-file
' parameter page, and drives the electronic-file toolbar: scanning through a TWAIN component,
' paging, zooming, rotating and opening a PDF for viewing. fillPnlRechenGrundlagen first sets the
' valuation method on the shared rechengrundlagen object. It then reads each setting through
' getSettetRG with a fallback default, and resets the method in its Finally block. The parameter
' page reads through Eakte.loadEakteParams and writes back through saveEakteParams, which then
' reloads the page. The menu handlers switch tabs by setting alllowTabControlDeselect just around
' SelectTab and clearing it again.
Imports Dynamsoft.DotNet.TWAIN

Partial Friend Class FrmBestandNewLook
    Inherits Form

#Region "Rechengrundlagen"
    ''' <summary>
    ''' Fills the calculation-basis panel for the given valuation method. Each read passes the
    ''' default that is shown when nothing is stored. Boolean settings are stored as text and turned
    ''' into Checked states with CBool, so an unconvertible stored value jumps to the outer Catch
    ''' and leaves every later control unfilled.
    ''' </summary>
    Private Sub fillPnlRechenGrundlagen(ByVal bewertungsverfahren As String)
        Try
            ' The method is set before any read and undone in the Finally block, so the pairing
            ' holds even when a read throws.
            rechengrundlagen.setBewertungsverfahren(bewertungsverfahren)
            fillCmbMntelVersorgung()
            ' A numeric balance month, such as the default 12, is turned into its display text by
            ' monText. Any non-numeric stored text is shown as it is.
            Dim bilMon As String = rechengrundlagen.getSettetRG("BilMon", 12)
            If IsNumeric(bilMon) Then
                cmbRgBilmon.Text = monText(bilMon)
            Else
                cmbRgBilmon.Text = bilMon.ToString
            End If

            ' fillCmbRT rebuilds the table list before the stored name is selected, so the
            ' selection is made against the current entries.
            fillCmbRT(rechengrundlagen.getSettetRG("Richttafel", defaultRichttafel))
            optDominanzAnrechnung.Checked = CBool(rechengrundlagen.getSettetRG("DomiAnr", "False"))
            optDominanzEintritt.Checked = CBool(rechengrundlagen.getSettetRG("DomiZus", "True"))
            chkEhemAktiveBereitsRatierlich.Checked = CBool(rechengrundlagen.getSettetRG("ratierlich", "False"))

            ' The two GRV choices are added only on the first fill, so repeated fills do not
            ' duplicate them.
            If cmbErmittlungGRV.Items.Count = 0 Then
                cmbErmittlungGRV.Items.Add("bis 2007:BMF IV A 6 - S 2176-1/03")
                cmbErmittlungGRV.Items.Add("ab  2007:BMF IV B 2 - S 2176/07/0003")
            End If

            cmbErmittlungGRV.Text = rechengrundlagen.getSettetRG("ErmittlungGRV", "bis 2007:BMF IV A 6 - S 2176-1/03")
            ' If the stored value was empty, or the combo ends up without text, the pre-2007 entry
            ' is used.
            If cmbErmittlungGRV.Text = "" Then cmbErmittlungGRV.Text = "bis 2007:BMF IV A 6 - S 2176-1/03"

            txtRgBerech_STG.Text = rechengrundlagen.getDrRGa("Stichtag", defStichtag)
            Berech_AktEnd.Text = rechengrundlagen.getSettetRG("RenteAb", 65)
            txtRgEndalterFWB.Text = rechengrundlagen.getSettetRG("RenteAbFWB", "G")
            Berech_WaiEnd.Text = rechengrundlagen.getSettetRG("WaisenEndAlter", 27)
            txtZinsVers.Text = rechengrundlagen.getSettetRG("RechnungsZinsVers", "6")
            txtRGZinsVers2.Text = rechengrundlagen.getSettetRG("RechnungsZins2", "")
            txtZinsATZ.Text = rechengrundlagen.getSettetRG("RechnungsZinsATZ", "5,5")
            txtZinsBH.Text = rechengrundlagen.getSettetRG("RechnungsZinsBH", "5,5")
            txtZinsJubi.Text = rechengrundlagen.getSettetRG("RechnungsZinsJubi", txtZinsVers.Text)
            cmbFluktuation.Text = rechengrundlagen.getSettetRG("FluktuationVariante", "Keine")
            txtProjektSpez.Text = rechengrundlagen.getSettetRG("RUFaktor", defProjektSpez)
            chkJubiRatierlich.Checked = CBool(rechengrundlagen.getSettetRG("JubiRatierlich", "False"))

            cmbfbeg.Text = rechengrundlagen.getSettetRG("FBegGrundlage", "EStG")
            cmbdynart.Text = rechengrundlagen.getSettetRG("RDynZeitpunkt", "gleichmäßig")
            cmbanspgew.Text = rechengrundlagen.getSettetRG("AnspGewErstJ", "anteilig")
            ' Prefixing "0" lets an empty stored value convert to 0 instead of failing. For
            ' example, a stored "" gives CDbl("0") = 0 and the field is cleared, while a stored
            ' "3" gives "03" = 3 and the value is shown.
            If CDbl("0" & rechengrundlagen.getSettetRG("FBeginn", 0)) > 0 Then
                fbeginn.Text = rechengrundlagen.getSettetRG("FBeginn", "")
            Else
                fbeginn.Text = ""
            End If

            ' Any stored value other than "vt" selects exact age, and a missing setting defaults
            ' to "vt". Both options are set together, so exactly one is checked.
            If rechengrundlagen.getSettetRG("AltersGenauigkeit", "vt") <> "vt" Then
                opt_vtalter.Checked = False
                opt_genauesalter.Checked = True
            Else
                opt_vtalter.Checked = True
                opt_genauesalter.Checked = False
            End If

            berech_anzren.Text = rechengrundlagen.getSettetRG("AnzZahlungen", 13)

            ' The stored federal state defaults to the first bundesLand entry and passes through
            ' korrigiereSachsen before it is shown.
            Dim Bund As String = rechengrundlagen.getSettetRG("BundesLand", bundesLand(0))
            cmbRGBundesLand.Text = HPRSettings.korrigiereSachsen(Bund)
            ' The civil-servant fields are filled only when glob_beamt is set; otherwise those
            ' controls keep whatever they held before.
            If glob_beamt = True Then
                chkRG45Dienstjahre.Checked = CBool(rechengrundlagen.getSettetRG("rente45DJ", "False"))
                fillCMBBesTab()
                cmbBesTabelle.Text = rechengrundlagen.getSettetRG("besTab", "höchste bekannte Besoldungstabelle")
                ' A blank or whitespace-only result falls back to the highest known pay table.
                If cmbBesTabelle.Text.Trim = "" Then cmbBesTabelle.Text = "höchste bekannte Besoldungstabelle"
                chkRGAmtszeitBeachten.Checked = CBool(rechengrundlagen.getSettetRG("Amtszeitregelung", "True"))
            End If

            Berech_AnrSV.Text = rechengrundlagen.getSettetRG("AnrSVProzent", 100)
            Berech_MaxAnrRente_EUR.Text = rechengrundlagen.getSettetRG("SVAnrechEUR", 9999)

            berech_hblproz.Text = rechengrundlagen.getSettetRG("HrWert", 60)
            ' The ATZ list is filled once. Stored names of older variants are mapped to the
            ' current item texts, so "IDW" shows as "IDW mit Abfindungscharakter", and any other
            ' text is shown unchanged.
            If cmbRgATZBerech.Items.Count = 0 Then ATZ.fillCmbAtz(cmbRgATZBerech, False)
            Dim cAtz As String = rechengrundlagen.getSettetRG("ATZVariante", "EStG Pauschalwertverfahren")
            Select Case cAtz
                Case "EStG versicherungsmathematisch"
                    cmbRgATZBerech.Text = "Versicherungsmathematisch"
                Case "IDW"
                    cmbRgATZBerech.Text = "IDW mit Abfindungscharakter"
                Case Else
                    cmbRgATZBerech.Text = cAtz
            End Select
            chkMindestversorgung.Checked = CBool(rechengrundlagen.getSettetRG("MindestVersbeachten", "True"))

            'Rechnungsgrundlagen
            If showRentnerEndalter Then
                Berech_RentEnd.Text = rechengrundlagen.getSettetRG("Renend", "115")
            End If

            If glob_Jubilaeum Then
                ' The jubilee list is rebuilt on every fill because its items depend on the
                ' selected valuation method, which is compared case-insensitively.
                cmbRGJubi.Items.Clear()
                If cmbBewertungsVerfahren.Text.ToLower = "EStG Teilwertverfahren".ToLower Then
                    cmbRGJubi.Items.Add("Pauschalwertverfahren")            'weitere Auswahl besteht hinsichtlich der Regelung nach AR
                    cmbRGJubi.Items.Add("Teilwertverfahren")

                    Dim sJubi As String = rechengrundlagen.getSettetRG("VarianteJubi", "Pauschalwertverfahren")
                    ' A stored value outside the three accepted names falls back to the
                    ' partial-value method.
                    Select Case sJubi
                        Case "Pauschalwertverfahren", "Teilwertverfahren", "Versicherungsmathematisch"
                            cmbRGJubi.Text = sJubi
                        Case Else
                            cmbRGJubi.Text = "Teilwertverfahren"
                    End Select
                Else
                    ' For any other method the actuarial entry is the default. The lump-sum entry
                    ' is added only for civil servants, and the stored value is then shown without
                    ' checking it against the list.
                    cmbRGJubi.Items.Add("Versicherungsmathematisch")
                    cmbRGJubi.Text = "Versicherungsmathematisch"

                    If glob_beamt Then
                        cmbRGJubi.Items.Add("Pauschalwertverfahren")
                    End If

                    Dim sJubi As String = rechengrundlagen.getSettetRG("VarianteJubi", "Versicherungsmathematisch")     'JubiVerfahren bei Teilwertverfahren nicht pauschales Verfahern erlaubt
                    cmbRGJubi.Text = sJubi
                End If
            End If
            If glob_beih Then
                cmbRgBeihilfetarif.Items.Clear()
                Dim sel As String
                ' A SQLBestand of -1 or lower lists the tariffs of all stocks; otherwise only the
                ' tariffs of the current stock are listed.
                If sqlServer.SQLBestand > -1 Then
                    sel = "Select Name,Id from BhTarif WHERE SQLBestand=" & sqlServer.SQLBestand & " order by Name"
                Else
                    sel = "Select Name,Id from BhTarif order by Name"
                End If
                Dim myMultDS As clsMultiDS = New clsMultiDS(sel, "BhTarif", hpr5Conn, False, Nothing, False)

                Dim myTable As DataTable = myMultDS.DataTable("BhTarif")
                For Each dr As DataRow In myTable.Rows
                    ' Appending "" turns a DBNull name into an empty string instead of throwing.
                    cmbRgBeihilfetarif.Items.Add(dr("Name") & "")
                Next

                ' With the general allowance system parameter set to anything but "False", the
                ' tariff is not read from the settings and the combo is locked.
                If sysparFNC.getSysPar("BeihAllgemein", "False") = "False" Then
                    cmbRgBeihilfetarif.Text = rechengrundlagen.getSettetRG("BeihTarif", "Beispieltarif")
                    cmbRgBeihilfetarif.Enabled = True
                Else
                    cmbRgBeihilfetarif.Enabled = False
                End If
            Else
                cmbRgBeihilfetarif.Enabled = False
            End If
            txtRGBilmogGehaltstrend.Text = rechengrundlagen.getSettetRG("Gehaltstrend", "0")
            txtRGBilmogRententrend.Text = rechengrundlagen.getSettetRG("Rententrend", "0")

            chkRgmntelBeih.Checked = CBool(rechengrundlagen.getSettetRG("mntelBeih", "False"))
            chkGehaltsTrendJubi.Checked = CBool(rechengrundlagen.getSettetRG("ghTrendJubi", "False"))
            chkGehaltstrendATZ.Checked = CBool(rechengrundlagen.getSettetRG("ghTrendATZ", "True"))
            chkRgGhEhAktive.Checked = CBool(rechengrundlagen.getSettetRG("ghTrendEhAktive", "false"))
            chkTrendBeih.Checked = CBool(rechengrundlagen.getSettetRG("ghTrendBeih", "false"))
            chkRgGHKapital.Checked = CBool(rechengrundlagen.getSettetRG("ghTrendKap", "False"))
            ' hideModules gets False for the EStG partial-value method and True for any other
            ' method, so the fluctuation tab follows the selected method.
            If cmbBewertungsVerfahren.Text.ToLower = "EStG Teilwertverfahren".ToLower Then
                hideModules(tbcRGModules, tabFluktuation, False)
            Else
                hideModules(tbcRGModules, tabFluktuation, True)
            End If

            Dim mi As String = rechengrundlagen.getSettetRG("mntelVerfahren", "")
            Select Case mi
                ' An empty mntelVerfahren falls back to the older flag settings. bilmogratierlich
                ' wins over degressivesmntel, and with neither flag set the cut from entry is
                ' shown.
                Case ""
                    If CBool(rechengrundlagen.getSettetRG("bilmogratierlich", "False")) Then
                        cmbMntelVersorgung.Text = "Keine m/n-tel Kürzung"
                    ElseIf CBool(rechengrundlagen.getSettetRG("degressivesmntel", "False")) Then
                        cmbMntelVersorgung.Text = "Kürzung nach degressivem m/n-tel"
                    Else
                        cmbMntelVersorgung.Text = "Kürzung nach m/n-tel ab Eintritt"
                    End If
                ' The TORLALIN entry is only kept with TORLALINVersion. Otherwise it is shown as
                ' the plain degressive cut.
                Case "degressives m/n-tel TORLALIN"
                    If TORLALINVersion Then
                        cmbMntelVersorgung.Text = "degressives m/n-tel TORLALIN"
                    Else
                        cmbMntelVersorgung.Text = "Kürzung nach degressivem m/n-tel"
                    End If
                ' Both progressive spellings are shown as the single "ab Eintritt" entry.
                Case "progressives m/n-tel", "progressives m/n-tel ab Eintritt"
                    cmbMntelVersorgung.Text = "progressives m/n-tel ab Eintritt"
                Case Else
                    cmbMntelVersorgung.Text = mi
            End Select
            ' If nothing matched and the combo is enabled and has items, the first item is
            ' selected so the field is not left blank.
            If cmbMntelVersorgung.Enabled AndAlso
                    cmbMntelVersorgung.Text = "" AndAlso cmbMntelVersorgung.Items.Count > 0 Then
                cmbMntelVersorgung.SelectedIndex = 0
            End If

            chkRgATZAbfindung.Checked = CBool(rechengrundlagen.getSettetRG("ATZAbfindung", "False"))
            txtRgFLukEndAlter.Text = rechengrundlagen.getSettetRG("flEndAlter", "40")
            txtRgFlukWahrscheinlichkeit.Text = rechengrundlagen.getSettetRG("flWert", "5")
            ' Jubilee fluctuation is forced off when glob_Jubilaeum is not set, whatever the
            ' stored value.
            If glob_Jubilaeum Then
                chkRGFlukJubi.Checked = CBool(rechengrundlagen.getSettetRG("flukJubi", "True"))
            Else
                chkRGFlukJubi.Checked = False
            End If
            chkRentenEinIR.Checked = CBool(rechengrundlagen.getSettetRG("RentenEinIR", "False"))

            If glob_AltersVerschiebung Then
                ' The age shift comes from the system parameters, not from the calculation
                ' settings. Non-numeric text becomes "0", and numeric text with decimals is
                ' rounded by CInt, so "4" stays "4".
                txtRgAltersVerschiebung.Text = sysparFNC.getSysPar("altersVerschiebung", "0")
                Try
                    If IsNumeric(txtRgAltersVerschiebung.Text) Then
                        txtRgAltersVerschiebung.Text = CInt(txtRgAltersVerschiebung.Text)
                    Else
                        txtRgAltersVerschiebung.Text = "0"
                    End If
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 11850: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                End Try
            Else
                txtRgAltersVerschiebung.Text = "0"
            End If
            chkRGVerteilung.Checked = CBool(rechengrundlagen.getSettetRG("Verteilung", "True"))
            ' Runs after every value has been set, so it acts on the filled controls.
            setBerechtigungRG()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 12366: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            rechengrundlagen.resetBewertungsverfahren()

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the table list from the licence flags, the optional DAV entry and the individually
    ''' defined tables, then selects the given name. Under a demo licence only the demo table is
    ''' offered and the combo is locked. Without any licensed standard table, the demo table is
    ''' added instead.
    ''' </summary>
    Private Sub fillCmbRT(ByVal richttafel As String)
        Combo_RT.Items.Clear()
        If isDemoLizenz Then
            Combo_RT.Items.Add("Demorichttafel")
            Combo_RT.Enabled = False
        Else
            If globRT2018G Then
                Combo_RT.Items.Add("Heubeck2018G")
            End If
            If globRT2005G Then
                Combo_RT.Items.Add("Heubeck2005G")
            End If
            If globRT98Tafel Then
                Combo_RT.Items.Add("Heubeck1998")
            End If
            If Not (globRT2005G) And Not (globRT98Tafel) And Not (globRT2018G) Then
                Combo_RT.Items.Add("Demorichttafel")
            End If
        End If
        If glob_DAV2004R Then
            Combo_RT.Items.Add("DAV 2004 R")
        End If

        ' A failure while reading the individual tables is reported, but the built-in entries stay
        ' in the list.
        Try
            Dim IndvRihttaf As Collection
            IndvRihttaf = indivRichttafeln.getIndivRichttafeln
            For Each e In IndvRihttaf
                Combo_RT.Items.Add(e)
            Next

        Catch ex As Exception
            MsgBox("Fehler beim Öffnen der Richttafeln: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        If isDemoLizenz Then
            Combo_RT.Text = "Demorichttafel"
            Combo_RT.Enabled = False
        Else
            Combo_RT.Text = richttafel
            Combo_RT.Enabled = True
        End If
        ' If the given name leaves the combo blank, the first entry is chosen. The list is never
        ' empty here, because either a licensed table or the demo table was added above.
        If Combo_RT.Text.Length = 0 Then
            Combo_RT.SelectedIndex = 0
        End If
    End Sub

#Region "EAkte Params"
    Private Sub fillPnlEakteParam()
        ' This static flag keeps its value across calls on this form, so the length lookup runs
        ' only on the first call.
        Static initMaxLength As Boolean = True

        Try
            Me.Cursor = Cursors.WaitCursor
            If initMaxLength Then
                ' The query "where 1=2" returns no rows but still yields the Syspar schema, whose
                ' Wert column length caps the path box.
                Dim myMultiDS As New clsMultiDS("select * from Syspar where 1=2", "Syspar", hpr5Conn, False, Nothing, False)
                Dim sysparTable As DataTable = myMultiDS.DataTable("Syspar")
                txtpfad.MaxLength = GetFieldLengthFromSchema(sysparTable, myMultiDS, "Wert", False)
                initMaxLength = False
                myMultiDS = Nothing
            End If

            ' The parameters are reloaded before they are shown, then copied into the controls.
            ' The two flags count as set only when they equal "J".
            Eakte.loadEakteParams()
            txtpfad.Text = Eakte.archiveWurzel
            If eaUnterOrdner = "J" Then
                chkunterordner.Checked = True
            Else
                chkunterordner.Checked = False
            End If
            If eaGruppierung = "J" Then
                chkgruppierung.Checked = True
            Else
                chkgruppierung.Checked = False
            End If

            txtstellen.Text = eaGruppenStellen
            ' DoEvents lets the controls repaint before the report grid is filled.
            Application.DoEvents()

            Eakte.fillGridEAkteReports(grdEAkteParam)

        Catch ex As Exception
            MsgBox("Fehler beim Laden der Parameter el. Akte: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub mnuParameterElAkte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuParameterElAkte.Click
        ' The flag is set only for the SelectTab call and cleared right after, so it is in effect
        ' only for this switch.
        alllowTabControlDeselect = True
        tbcRG.SelectTab(TabPageEAP)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Returns True only when all writes, the grid save and the reload succeed. On any error the
    ''' message is shown and False is returned.
    ''' </summary>
    Private Function saveEakteParams() As Boolean
        Me.Cursor = Cursors.WaitCursor
        saveEakteParams = False
        Try
            ' Moving focus and ending the grid edit commits a pending cell edit before the values
            ' are read.
            txtpfad.Focus()
            grdEAkteParam.EndEdit()

            eakte.archiveWurzel = txtpfad.Text
            eakte.eaUnterOrdner = chkunterordner.Checked
            eakte.eaGruppierung = chkgruppierung.Checked
            eaGruppenStellen = txtstellen.Text

            Eakte.saveGridEakteReports(grdEAkteParam)
            ' Reloading the page after the save shows the values as they are now stored.
            fillPnlEakteParam()
            show_msg("Parameter elektronische Akte gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)
            saveEakteParams = True
        Catch ex As Exception
            MsgBox("Fehler beim Speichern der Parameter el. Akte: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Me.Cursor = Cursors.Default
    End Function

    Private Sub btnEakteParamPfad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using myFolderBrowserDialog As New FolderBrowserDialog
            ' The dialog starts at the current path, and any result other than Cancel takes the
            ' chosen folder.
            myFolderBrowserDialog.SelectedPath = txtpfad.Text
            If myFolderBrowserDialog.ShowDialog <> DialogResult.Cancel Then
                txtpfad.Text = myFolderBrowserDialog.SelectedPath
            End If
        End Using
        Me.Cursor = Cursors.Default
    End Sub

#End Region

    Private Sub ctxElAkte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxElAkte.Click
        ' Acts only when exactly one client is selected; that client's Tag becomes the client id
        ' before the file page opens.
        If lstMandanten.SelectedItems.Count <> 1 Then Exit Sub
        txt_mp_MandantId.Text = lstMandanten.SelectedItems(0).Tag
        alllowTabControlDeselect = True
        pnlEakte.Dock = DockStyle.Fill
        tbcRG.SelectTab(TabPageEAkte)
        alllowTabControlDeselect = False
    End Sub

    Private Sub mnuElAkte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMandantEAkte.Click
        If lstMandanten.SelectedItems.Count <> 1 Then Exit Sub

        ' Unlike the context-menu path, this keeps the current client id and opens the page only
        ' when that id is numeric.
        If IsNumeric(txt_mp_MandantId.Text) Then
            alllowTabControlDeselect = True
            pnlEakte.Dock = DockStyle.Fill
            tbcRG.SelectTab(TabPageEAkte)
            alllowTabControlDeselect = False
        End If
    End Sub
#Region "EAkte"
    Private Sub tlEakteFirst_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlEakteFirst.Click
        eakteMoveFirst()
    End Sub

    Private Sub tlEakteLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteLast.Click
        eakteMoveLast()
    End Sub

    Private Sub tlEaktePrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEaktePrev.Click
        eakteMovePrev()
    End Sub

    Private Sub tlEakteScannen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteScannen.Click
        ' The image components must be ready first. The view is then put into scan mode, and a
        ' failed scan resets it to the start state. The date box is cleared in either case.
        If fetchImageComponents() = False Then Exit Sub

        clearEakte("scannen")

        If eakteDoScan() = False Then
            clearEakte("start")
        End If

        txtElAkteDatum.Text = ""
    End Sub

    Private Sub tlEakteNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteNext.Click
        eakteMoveNext()
    End Sub

    Private Sub tlEakteSeiteLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteSeiteLoeschen.Click
        ' A False result from RemovePage resets the view to the start state.
        If RemovePage() = False Then
            clearEakte("start")
        End If
    End Sub

    Private Sub tlEakteZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteZoomIn.Click
        eakteZoomIn()
    End Sub

    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteFitToWidth.Click
        eakteFitToWidth()
    End Sub

    Private Sub tlEakteZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteZoomOut.Click
        eakteZoomOut()
    End Sub

    Private Sub tlEakteRotateRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteRotateRight.Click
        eakteRotateRight()
    End Sub

    Private Sub tlEakteRotateLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteRotateLeft.Click
        eakteRotateLeft()
    End Sub

    ''' <summary>
    ''' Lets the user pick a PDF and shows a temporary copy of it in the browser control, which is
    ''' laid over the image area. Without a configured archive root, it stops with a hint before any
    ''' dialog opens.
    ''' </summary>
    Private Sub eakteVorgangHinzufuegen()
        Dim myOpenFile As New OpenFileDialog
        Dim fileCop As String
        Dim pdfFileToView As Boolean = True

        Try
            loadEakteParams()

            If archiveWurzel = "" Then
                Dim msg As String = "Vor der Verwendung der el. Akte müssen Sie zuerst im Menü 'System -> Parameter el. Akte' die el. Akte einrichten."
                show_msg(msg, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            clearEakte("openFile")
            ' Falls back to c:\ when no folder was remembered or the remembered folder no longer
            ' exists.
            If My.Settings.initialDirEakte = "" OrElse Not IO.Directory.Exists(My.Settings.initialDirEakte) Then
                myOpenFile.InitialDirectory = "c:\"
            Else
                myOpenFile.InitialDirectory = My.Settings.initialDirEakte
            End If
            myOpenFile.Filter = "Vorgänge (*.pdf)|*.pdf"
            myOpenFile.FilterIndex = 1
            myOpenFile.RestoreDirectory = True
            If myOpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then

                pdfFileToView = myOpenFile.FileName.ToLower.EndsWith(".pdf")
                If Not pdfFileToView Then
                    eakteOpenFile()
                ElseIf pdfFileToView = True Then
                    ' The browser shows a copy in a temporary file, not the chosen file itself.
                    fileCop = FileIO.FileSystem.GetTempFileName
                    FileCopy(myOpenFile.FileName, fileCop)
                    WebBrowser1.Size = lblImageControl.Size
                    WebBrowser1.Location = lblImageControl.Location
                    WebBrowser1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

                    WebBrowser1.Navigate(fileCop)
                    WebBrowser1.Visible = True
                    Application.DoEvents()
                    txtEakteDatei.Text = myOpenFile.FileName
                    txtEakteInhalt.Focus()
                    ' Remembers the folder part for the next dialog, so c:\akten\a.pdf gives
                    ' c:\akten.
                    My.Settings.initialDirEakte = myOpenFile.FileName.Substring(0, myOpenFile.FileName.LastIndexOf("\"))

                End If
            Else
                ' Cancelling the dialog resets the view to the start state.
                clearEakte("start")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 12087: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

        End Try
    End Sub

    ''' <summary>
    ''' Places the TWAIN component, hidden, over the image area inside the file panel, then returns
    ''' what Eakte.init returns after binding the form's controls. An exception while placing the
    ''' component returns False without calling init. A Nothing component is skipped, and init still
    ''' runs.
    ''' </summary>
    Private Function fetchImageComponents() As Boolean
        Try
            Dim myTwain As DynamicDotNetTwain

            myTwain = getTwain()
            If Not myTwain Is Nothing Then
                With myTwain
                    .Parent = pnlEakte
                    .Visible = False
                    .Location = lblImageControl.Location
                    .Size = lblImageControl.Size
                End With
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 12850: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End Try

        Return Eakte.init(txtEakteDatei, txtEakteInhalt, txt_mp_Mitglied, txt_mp_Name,
                                       txt_mp_MandantId, tlEakteSave, tlEakteSaveRemove, lblSeiten, txtElAkteDatum)
    End Function

#End Region

End Class
