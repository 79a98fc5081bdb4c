' Loads stored calculation settings and electronic-file parameters into the controls of the
' holdings form, and wires the toolbar and menu handlers of the electronic-file page.
' fillPnlRechenGrundlagen scopes the settings object to one valuation method, reads every value
' with a fallback default and maps older stored spellings to current list texts. It lifts that
' scope again in its Finally block. fillPnlEakteParam and saveEakteParams form a load/save pair
' around the Eakte object, and the save ends by reloading. The tab-switch handlers raise
' alllowTabControlDeselect only around their own SelectTab call.
Imports HPR6.CDP
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms.ListViewItem

Partial Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads each setting through getSettetRG, which takes a key and a default, and writes it into
    ''' a control. Several Boolean controls get strings such as "True" or "false" and rely on
    ''' implicit conversion, which ignores case.
    ''' </summary>
    Private Sub fillPnlRechenGrundlagen(bewertungsverfahren As String)
        Try
            ' Scopes every following lookup to the given method. The Finally block undoes this, so
            ' the scope is lifted even when a step below throws.
            rechengrundlagen.setBewertungsverfahren(bewertungsverfahren)

            fillCmbMntelVersorgung()

            Dim bilmon As String
            bilmon = rechengrundlagen.getSettetRG("BilMon", 12)
            ' A numeric month such as the default 12 is shown as month text via monText. Any other
            ' stored text is shown unchanged.
            If IsNumeric(bilmon) Then
                cmbRgBilmon.Text = monText(bilmon)
            Else
                cmbRgBilmon.Text = bilmon.ToString
            End If

            fillCmbRT(rechengrundlagen.getSettetRG("Richttafel", defaultRichttafel))
            Me.optDominanzAnrechnung.Checked = rechengrundlagen.getSettetRG("DomiAnr", "False")
            Me.optDominanzEintritt.Checked = rechengrundlagen.getSettetRG("DomiZus", "True")

            chkEhemAktiveBereitsRatierlich.Checked = rechengrundlagen.getSettetRG("ratierlich", "False")

            ' The two list entries are added only on the first fill, so repeated calls do not
            ' duplicate them.
            If cmbErmittlungGRV.Items.Count = 0 Then
                cmbErmittlungGRV.Items.Add("bis 2007:BMF IV A 6 - S 2176-1/03")
                cmbErmittlungGRV.Items.Add("ab  2007:BMF IV B 2 - S 2176/07/0003")
            End If
            cmbErmittlungGRV.Text = rechengrundlagen.getSettetRG("ErmittlungGRV", "bis 2007:BMF IV A 6 - S 2176-1/03")
            ' If the stored text leaves the box empty, it falls back to the first entry.
            If cmbErmittlungGRV.Text = "" Then
                cmbErmittlungGRV.Text = "bis 2007:BMF IV A 6 - S 2176-1/03"
            End If

            ' The reference date comes from getDrRGa, not getSettetRG, so it is not read through
            ' the same lookup as the other values here.
            txtRgBerech_STG.Text = rechengrundlagen.getDrRGa("Stichtag", defStichtag)
            Me.Berech_AktEnd.Text = rechengrundlagen.getSettetRG("RenteAb", 65)
            Me.txtRgEndalterFWB.Text = rechengrundlagen.getSettetRG("RenteAbFWB", "G")
            Me.Berech_WaiEnd.Text = rechengrundlagen.getSettetRG("WaisenEndAlter", 27)
            txtZinsVers.Text = rechengrundlagen.getSettetRG("RechnungsZinsVers", "6")
            txtRGZinsVers2.Text = rechengrundlagen.getSettetRG("RechnungsZins2", "")
            txtZinsATZ.Text = rechengrundlagen.getSettetRG("RechnungsZinsATZ", "5,5")
            txtZinsBH.Text = rechengrundlagen.getSettetRG("RechnungsZinsBH", "5,5")
            ' The anniversary rate defaults to the pension rate loaded two lines earlier, so
            ' txtZinsVers must be filled before this line.
            txtZinsJubi.Text = rechengrundlagen.getSettetRG("RechnungsZinsJubi", txtZinsVers.Text)
            cmbFluktuation.Text = rechengrundlagen.getSettetRG("FluktuationVariante", "Keine")
            txtProjektSpez.Text = rechengrundlagen.getSettetRG("RUFaktor", defProjektSpez())
            chkJubiRatierlich.Checked = rechengrundlagen.getSettetRG("JubiRatierlich", "False")
            cmbfbeg.Text = rechengrundlagen.getSettetRG("FBegGrundlage", "EStG")
            cmbdynart.Text = rechengrundlagen.getSettetRG("RDynZeitpunkt", "gleichmäßig")
            cmbanspgew.Text = rechengrundlagen.getSettetRG("AnspGewErstJ", "anteilig")
            ' Prefixing "0" lets a missing value still convert to a number. For example, a stored
            ' 3 becomes "03", compares as 3 > 0, and is shown. Zero or nothing leaves the box
            ' empty.
            If ("0" + rechengrundlagen.getSettetRG("FBeginn", 0)) > 0 Then
                fbeginn.Text = rechengrundlagen.getSettetRG("FBeginn", "")
            Else
                fbeginn.Text = ""
            End If

            ' Any stored value other than "vt" selects the exact-age option, and both radio
            ' buttons are set explicitly.
            If rechengrundlagen.getSettetRG("AltersGenauigkeit", "vt") <> "vt" Then
                Me.opt_vtalter.Checked = False
                Me.opt_genauesalter.Checked = True
            Else
                Me.opt_vtalter.Checked = True
                Me.opt_genauesalter.Checked = False
            End If

            Me.berech_anzren.Text = rechengrundlagen.getSettetRG("AnzZahlungen", 13)
            ' Defaults to the first entry of bundesLand, and the stored name passes through
            ' korrigiereSachsen before display.
            Dim s1 As String = rechengrundlagen.getSettetRG("BundesLand", bundesLand(0))
            Me.cmbRGBundesLand.Text = korrigiereSachsen(s1)

            ' These controls are filled only when glob_beamt is set. Otherwise they keep whatever
            ' they already show.
            If glob_beamt Then
                Dim rente45DJ = rechengrundlagen.getSettetRG("rente45DJ", "False")
                If rente45DJ = "N" Then '2004 nur ein Boolean-Feld
                End If

                Me.cmbRG45Dienstjahre.SelectedValue = rechengrundlagen.getSettetRG("rente45DJneu", "N")
                Me.chkRG45Dienstjahre.Checked = rechengrundlagen.getSettetRG("rente45DJ", "False")
                ' The pay-table list is filled before its text is set. A blank result falls back
                ' to the highest-known-table entry.
                fillCMBBesTab()
                cmbBesTabelle.Text = rechengrundlagen.getSettetRG("besTab", "höchste bekannte Besoldungstabelle")
                If cmbBesTabelle.Text.Trim = "" Then
                    cmbBesTabelle.Text = "höchste bekannte Besoldungstabelle"
                End If
                Me.chkRGAmtszeitBeachten.Checked = rechengrundlagen.getSettetRG("Amtszeitregelung", "True")

            End If

            Me.Berech_AnrSV.Text = rechengrundlagen.getSettetRG("AnrSVProzent", 100)
            Me.Berech_MaxAnrRente_EUR.Text = rechengrundlagen.getSettetRG("SVAnrechEUR", 9999)

            Me.berech_hblproz.Text = rechengrundlagen.getSettetRG("HrWert", 60)

            ' The part-time retirement list is filled only once, when it is still empty.
            If cmbRgATZBerech.Items.Count = 0 Then
                ATZ.fillCmbAtz(cmbRgATZBerech, False)
            End If

            Dim strAtz As String = rechengrundlagen.getSettetRG("ATZVariante", "EStG Pauschalwertverfahren")
            ' Two stored names are translated to current display texts. "IDW", for example, is
            ' shown as "IDW mit Abfindungscharakter", and any other value is shown as stored.
            Select Case strAtz
                Case "EStG versicherungsmathematisch"
                    Me.cmbRgATZBerech.Text = "Versicherungsmathematisch"
                Case "IDW"
                    Me.cmbRgATZBerech.Text = "IDW mit Abfindungscharakter"
                Case Else
                    Me.cmbRgATZBerech.Text = strAtz
            End Select

            Me.chkMindestversorgung.Checked = rechengrundlagen.getSettetRG("MindestVersbeachten", "True")

            If showRentnerEndalter Then
                Me.Berech_RentEnd.Text = rechengrundlagen.getSettetRG("Renend", 115)
            End If


            ' The anniversary list is rebuilt on every call, and its entries depend on the
            ' selected valuation method, compared without regard to case.
            If glob_Jubilaeum Then
                cmbRGJubi.Items.Clear()
                If cmbBewertungsVerfahren.Text.ToLower = "EStG Teilwertverfahren".ToLower Then
                    cmbRGJubi.Items.Add("Pauschalwertverfahren")
                    cmbRGJubi.Items.Add("Teilwertverfahren")
                    Dim jubiVar As String
                    jubiVar = rechengrundlagen.getSettetRG("VarianteJubi", "Pauschalwertverfahren")
                    ' Under the tax part-value method, "Versicherungsmathematisch" is still
                    ' accepted as text although it is not a list entry. Any unknown value becomes
                    ' "Teilwertverfahren".
                    Select Case jubiVar
                        Case "Teilwertverfahren", "Pauschalwertverfahren", "Versicherungsmathematisch"
                            cmbRGJubi.Text = jubiVar
                        Case Else
                            cmbRGJubi.Text = "Teilwertverfahren"
                    End Select
                Else
                    cmbRGJubi.Items.Add("Versicherungsmathematisch")
                    cmbRGJubi.Text = "Versicherungsmathematisch"
                    ' Outside the tax part-value method, the lump-sum entry is offered only when
                    ' glob_beamt is set. The stored variant is then shown as it is, without any
                    ' check.
                    If glob_beamt Then
                        cmbRGJubi.Items.Add("Pauschalwertverfahren")
                    End If
                    Dim jubiVar As String
                    jubiVar = rechengrundlagen.getSettetRG("VarianteJubi", "Versicherungsmathematisch")
                    cmbRGJubi.Text = jubiVar
                End If
            End If

            If glob_beih Then
                Dim rs As DataRow
                Me.cmbRgBeihilfetarif.Items.Clear()
                Dim sqlBeih As String
                ' A SQLBestand above -1 limits the tariffs to that holding. Otherwise all tariffs
                ' are listed, sorted by name.
                If SQLBestand > -1 Then
                    sqlBeih = "Select Name,Id from BhTarif WHERE SQLBestand=" & SQLBestand & " order by Name"
                Else
                    sqlBeih = "Select Name,Id from BhTarif order by Name"
                End If
                Dim mds As New clsMultiDS(sqlBeih, "BhTarif", hpr5Conn, False, Nothing, False)
                Dim dt As DataTable = mds.DataTable("BhTarif")
                For Each rs In dt.Rows
                    ' Appending "" turns a database null in Name into an empty string before the
                    ' item is added.
                    cmbRgBeihilfetarif.Items.Add(rs("Name") & "")
                Next

                ' The per-holding tariff is loaded and editable only while the system parameter
                ' BeihAllgemein is "False". Otherwise the box is disabled and its text is left as
                ' it is.
                If getSysPar("BeihAllgemein", "False") = "False" Then
                    Me.cmbRgBeihilfetarif.Text = rechengrundlagen.getSettetRG("BeihTarif", "Beispieltarif")
                    Me.cmbRgBeihilfetarif.Enabled = True
                Else
                    Me.cmbRgBeihilfetarif.Enabled = False
                End If
            Else
                Me.cmbRgBeihilfetarif.Enabled = False
            End If
            Me.txtRGBilmogGehaltstrend.Text = rechengrundlagen.getSettetRG("Gehaltstrend", "0")
            Me.txtRGBilmogRententrend.Text = rechengrundlagen.getSettetRG("Rententrend", "0")
            Me.chkRgmntelBeih.Checked = rechengrundlagen.getSettetRG("mntelBeih", "False")
            chkGehaltsTrendJubi.Checked = rechengrundlagen.getSettetRG("ghTrendJubi", "False")
            chkGehaltstrendATZ.Checked = rechengrundlagen.getSettetRG("ghTrendATZ", "True")
            chkRgGhEhAktive.Checked = rechengrundlagen.getSettetRG("ghTrendEhAktive", "false")
            chkRgGhTechRentner.Checked = rechengrundlagen.getSettetRG("ghTrendTechnRentner", "false")
            chkTrendBeih.Checked = rechengrundlagen.getSettetRG("ghTrendBeih", "false")
            chkRgGHKapital.Checked = rechengrundlagen.getSettetRG("ghTrendKap", "False")

            ' Fluctuation settings are disabled under the tax part-value method and enabled for
            ' every other method.
            If cmbBewertungsVerfahren.Text.ToLower = "EStG Teilwertverfahren".ToLower Then
                pnlRgFluktuation.Enabled = False
            Else
                pnlRgFluktuation.Enabled = True
            End If

            Dim mntelVer = rechengrundlagen.getSettetRG("mntelVerfahren", "")
            Select Case mntelVer
                ' An empty value means the record has no m/n-tel setting, so the older flags are
                ' read instead. bilmogratierlich wins when both it and degressivesmntel are
                ' "True".
                Case ""
                    ' Legacy support
                    If CBool(rechengrundlagen.getSettetRG("bilmogratierlich", "False")) Then
                        Me.cmbMntelVersorgung.Text = "Keine m/n-tel Kürzung"
                    ElseIf CBool(rechengrundlagen.getSettetRG("degressivesmntel", "False")) Then
                        Me.cmbMntelVersorgung.Text = "Kürzung nach degressivem m/n-tel"
                    Else ' Bedeutet progressives m/n-tel oder gar keins (Anm.: In Barwerttool sowohl BilMoG als auch Nebenrecht)
                        Me.cmbMntelVersorgung.Text = "Kürzung nach m/n-tel ab Eintritt"
                    End If

                ' The stored variant text is shown only when TORLALINVersion is set. Otherwise the
                ' general degressive text is shown.
                Case "degressives m/n-tel TORLALIN"
                    ' Bei der TORLALIN-Version soll der String "degressives m/n-tel TORLALIN" in der Combobox angezeigt werden
                    If TORLALINVersion Then
                        Me.cmbMntelVersorgung.Text = "degressives m/n-tel TORLALIN"
                    Else ' Bei allen nicht TORLALIN-Versionen wird das safe neutral als "Kürzung nach degressivem m/n-tel" angezeigt
                        Me.cmbMntelVersorgung.Text = "Kürzung nach degressivem m/n-tel"
                    End If

                ' Both stored spellings of the progressive variant map to the same display text.
                Case "progressives m/n-tel", "progressives m/n-tel ab Eintritt"
                    Me.cmbMntelVersorgung.Text = "progressives m/n-tel ab Eintritt"

                Case Else
                    Me.cmbMntelVersorgung.Text = mntelVer

            End Select

            ' If the box is enabled but nothing was matched, the first list entry is selected,
            ' provided the list is not empty.
            If Me.cmbMntelVersorgung.Enabled And Me.cmbMntelVersorgung.Text = "" Then
                If Me.cmbMntelVersorgung.Items.Count > 0 Then
                    Me.cmbMntelVersorgung.SelectedIndex = 0
                End If
            End If

            Me.chkRgATZAbfindung.Checked = rechengrundlagen.getSettetRG("ATZAbfindung", "False")

            Me.txtRgFLukEndAlter.Text = rechengrundlagen.getSettetRG("flEndAlter", "40")
            txtRgFlukWahrscheinlichkeit.Text = rechengrundlagen.getSettetRG("flWert", "5")
            ' The fluctuation flag for anniversary bonuses is read only when glob_Jubilaeum is
            ' set. Otherwise it is always cleared.
            If glob_Jubilaeum Then
                Me.chkRGFlukJubi.Checked = rechengrundlagen.getSettetRG("flukJubi", "True")
            Else
                Me.chkRGFlukJubi.Checked = False
            End If
            Me.chkRentenEinIR.Checked = rechengrundlagen.getSettetRG("RentenEinIR", "False")

            ' The age shift comes from the system parameter, not from the per-method settings. A
            ' numeric value is rounded to a whole number by CInt, and any other value becomes 0.
            If GlobalVars.glob_AltersVerschiebung Then
                Me.txtRgAltersVerschiebung.Text = getSysPar("altersVerschiebung", "0")
                Try
                    If IsNumeric(Me.txtRgAltersVerschiebung.Text) Then
                        Me.txtRgAltersVerschiebung.Text = CInt(Me.txtRgAltersVerschiebung.Text)
                    Else
                        Me.txtRgAltersVerschiebung.Text = "0"
                    End If
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 11850: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                End Try
            Else
                Me.txtRgAltersVerschiebung.Text = "0"
            End If

            Me.chkRGVerteilung.Checked = rechengrundlagen.getSettetRG("Verteilung", "True")

            ' Runs last, after every control has been filled, so it acts on the loaded values.
            setBerechtigungRG()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 12366: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ' Lifts the method scope set at the start on both the success path and the error path.
            rechengrundlagen.resetBewertungsverfahren()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the mortality-table list from license flags. The demo table is added when no regular
    ''' table is licensed, and it is forced and locked under a demo license. Tables from
    ''' indivRichttafeln are appended after the built-in ones.
    ''' </summary>
    Private Sub fillCmbRT(ByVal richttafel As String)
        Combo_RT.Items.Clear()
        If isDemoLizenz Then
            Combo_RT.Items.Add("Demorichttafel")
            Combo_RT.Enabled = False
        Else
            If globRT2018G Then Combo_RT.Items.Add("Heubeck2018G")
            If globRT2005G Then Combo_RT.Items.Add("Heubeck2005G")
            If globRT98Tafel Then Combo_RT.Items.Add("Heubeck1998")
            If globRT2005G = False And globRT98Tafel = False And globRT2018G = False Then Combo_RT.Items.Add("Demorichttafel")
        End If

        ' The DAV table is added whenever its flag is set, including under a demo license.
        If glob_DAV2004R Then
            Combo_RT.Items.Add("DAV 2004 R")
        End If


        ' A failure while reading individual tables is reported, and the list keeps the entries
        ' added so far.
        Try
            Dim col As Collection
            col = indivRichttafeln.getIndivRichttafeln
            For Each rt2 In col

                Combo_RT.Items.Add(rt2)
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
        ' If the stored name leaves the text empty, the first entry is selected instead.
        If Combo_RT.Text.Length = 0 Then
            Combo_RT.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' The Static flag keeps its value between calls on this form instance, so the schema lookup
    ''' runs only on the first call.
    ''' </summary>
    Private Sub fillPnlEakteParam()

        Static First As Boolean = True
        Try
            Me.Cursor = Cursors.WaitCursor

            If First Then
                Dim mds As clsMultiDS
                Dim tb As DataTable
                ' The condition 1=2 returns no rows, so only the table structure is loaded to read
                ' the column length of Wert.
                mds = New clsMultiDS("select * from Syspar where 1=2", "Syspar", hpr5Conn, False, Nothing, False)
                tb = mds.DataTable("Syspar")

                ' nur einmal je Start die Länge abfragen
                txtpfad.MaxLength = GetFieldLengthFromSchema(tb, mds, "Wert", False)
                First = False
                mds = Nothing
            End If

            ' Parameters are reloaded from storage on every call before they are shown. "J" in the
            ' two flags maps to a checked box, and any other value maps to unchecked.
            Eakte.loadEakteParams()

            txtpfad.Text = Eakte.archiveWurzel
            If Eakte.eaUnterOrdner = "J" Then
                chkunterordner.Checked = True
            Else
                chkunterordner.Checked = False
            End If
            If Eakte.eaGruppierung = "J" Then
                chkgruppierung.Checked = True
            Else
                chkgruppierung.Checked = False
            End If
            txtstellen.Text = Eakte.eaGruppenStellen

            ' Lets the form repaint before the report grid is filled.
            Application.DoEvents()

            Eakte.fillGridEAkteReports(grdEAkteParam)

        Catch ex As Exception
            MsgBox("Fehler beim Laden der Parameter elektronische Akte: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ' Restores the normal cursor in Finally, so it is reset even if loading fails.
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub mnuParameterElAkte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuParameterElAkte.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(TabPageEAP)
        alllowTabControlDeselect = False
    End Sub
    ''' <summary>
    ''' Returns True only when every step below completes. The cursor is reset after the Try block
    ''' on both paths.
    ''' </summary>
    Private Function saveEakteParams() As Boolean
        Me.Cursor = Cursors.WaitCursor
        saveEakteParams = False
        Try
            ' Moving focus and calling EndEdit commits a pending cell or text edit before the
            ' values are copied into Eakte.
            txtpfad.Focus()
            grdEAkteParam.EndEdit()
            Eakte.archiveWurzel = txtpfad.Text
            Eakte.eaUnterOrdner = chkunterordner.Checked
            Eakte.eaGruppierung = chkgruppierung.Checked
            Eakte.eaGruppenStellen = txtstellen.Text
            Eakte.saveGridEakteReports(grdEAkteParam)

            ' Reloads the panel after saving, so it shows what was read back rather than what was
            ' typed.
            fillPnlEakteParam()

            show_msg("Parameter elektronische Akte gespeichert.", Nothing, False, MsgBoxStyle.Exclamation)

            saveEakteParams = True
        Catch ex As Exception
            MsgBox("Fehler beim Speichern der Parameter elektronische Akte: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        Me.Cursor = Cursors.Default
    End Function
    ''' <summary>
    ''' Binds the list of three letter/text pairs. SelectedValue then reads or sets the letter, so
    ''' setting "E" shows "Ja - Eintritt".
    ''' </summary>
    Private Sub FillComboBoxArt(cmb As ComboBox)
        Try
            Dim cbiList = New List(Of ComboBoxItemStr)()
            cbiList.Add(New ComboBoxItemStr() With {.dataValue = "N", .textValue = "Nein"})
            cbiList.Add(New ComboBoxItemStr() With {.dataValue = "E", .textValue = "Ja - Eintritt"})
            cbiList.Add(New ComboBoxItemStr() With {.dataValue = "A", .textValue = "Ja - Anrechnung"})
            cmb.DataSource = cbiList
            cmb.DisplayMember = "textValue"
            cmb.ValueMember = "dataValue"
        Catch ex As Exception
            MessageBox.Show("Fehler bei der Initialisierung der ComboBox (Art): " + ex.ToString(), "HPR Pensionsrückstellung", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Starts the dialog at the current path. Any result other than Cancel takes the chosen folder.
    ''' </summary>
    Private Sub btnEakteParamPfad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEakteParamPfad.Click
        Using fd As New FolderBrowserDialog
            fd.SelectedPath = txtpfad.Text
            If fd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                txtpfad.Text = fd.SelectedPath
            End If
        End Using

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Works only with exactly one selected client, whose Tag is copied into the ID box before
    ''' switching tabs.
    ''' </summary>
    Private Sub ctxElAkte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxElAkte.Click
        If Not (Me.lstMandanten.SelectedItems.Count() = 1) Then Exit Sub
        Me.txt_mp_MandantId.Text = Me.lstMandanten.SelectedItems(0).Tag

        ' The flag is raised only for this programmatic tab switch and lowered right after it.
        alllowTabControlDeselect = True
        pnlEakte.Dock = DockStyle.Fill
        tabControl1.SelectTab(TabPageEAkte)
        alllowTabControlDeselect = False

    End Sub
    ''' <summary>
    ''' Unlike the context menu, this switches only when the ID box already holds a number, and it
    ''' does not copy the selected client's Tag.
    ''' </summary>
    Private Sub mnuElAkte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMandantEAkte.Click

        If Not (Me.lstMandanten.SelectedItems.Count() = 1) Then Exit Sub
        If IsNumeric(txt_mp_MandantId.Text) Then
            alllowTabControlDeselect = True
            pnlEakte.Dock = DockStyle.Fill
            tabControl1.SelectTab(TabPageEAkte)

            alllowTabControlDeselect = False


        End If

    End Sub

    Private Sub tlEakteFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteFirst.Click
        eakteMoveFirst()

    End Sub

    Private Sub tlEakteLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteLast.Click
        eakteMoveLast()
    End Sub
    Private Sub tlEaktePrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEaktePrev.Click
        eakteMovePrev()
    End Sub
    ''' <summary>
    ''' Stops if image components cannot be loaded. Otherwise the page is prepared for scanning, and
    ''' a failed scan resets it to the start state. The date box is cleared in both cases.
    ''' </summary>
    Private Sub tlEakteScannen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteScannen.Click
        If fetchImageComponents() = False Then
            Exit Sub
        End If
        clearEakte("scannen")
        If eakteDoScan() = False Then
            clearEakte("start")
        End If
        Me.txtElAkteDatum.Text = ""

    End Sub
    Private Sub tlEakteNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteNext.Click
        eakteMoveNext()
    End Sub
    ''' <summary>
    ''' When removePage returns False, the page is reset to its start state.
    ''' </summary>
    Private Sub tlEakteSeiteLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteSeiteLoeschen.Click
        If removePage() = False Then
            clearEakte("start")
        End If
    End Sub

    Private Sub tlEakteZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteZoomIn.Click
        eakteZoomIn()

    End Sub
    Private Sub tlEakteFitToWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlEakteFitToWidth.Click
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

End Class
