' Rearranges the personnel data screen of FrmBestand to match the view code that getVersorgungsArt
' derives from the selected pension type and person group. buildPersonenDatenAnsicht is the entry
' point. It skips the work when the code is empty or equals the last applied one in aktAnsicht.
' Otherwise it switches tabs, group boxes and the splitter according to global mode flags such as
' glob_NurAtz and glob_NurJubi, and in normal mode calls the buildPnl methods in a fixed order
' with layout values picked per code. tabsATZAndJubiToGrps moves the controls of the ATZ and
' anniversary tabs into group boxes on flwPnl and back again, while the isBeihilfe functions
' repeat the Beihilfe rules of buildPnlOption for callers that only need the answer.
Imports HPR6.clsSqlDb
Imports FastReport
Imports FastReport.Data
Imports FastReport.Design
Imports FastReport.Utils
Imports System.Linq
Imports System.Net.Mail
Imports System.Drawing.SystemIcons
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Benefit controls whose captions and visibility buildPnlVersorgung rewrites per view; for
    ''' example chkStgJN reads "Sterbegeld (Stg)" for D codes but becomes a death benefit as invalid
    ''' for K codes.
    ''' </summary>
    Private WithEvents btnSterbeGeld As System.Windows.Forms.Button
    Private WithEvents chkStgJN As System.Windows.Forms.CheckBox
    Private WithEvents chkHrJN As System.Windows.Forms.CheckBox
    Private WithEvents chkIrAbgekuerzt As System.Windows.Forms.CheckBox
    Private WithEvents chkIrJN As System.Windows.Forms.CheckBox
    Private WithEvents chkArJN As System.Windows.Forms.CheckBox
    Private WithEvents lblRenteAb As Label
    ''' <summary>
    ''' Asset value entry, made visible together with chkVwJN and cmbVermoegensWert for the D-AK and
    ''' D-EAK views.
    ''' </summary>
    Private WithEvents txtVwWert As TextBox
    Private WithEvents cmbVermoegensWert As ComboBox
    Private WithEvents chkVwJN As CheckBox

#Region "Angaben aufbereiten"

    ''' <summary>
    ''' Toggles between two layouts of flwPnl. In ATZ-only mode the controls of tabATZ, and of
    ''' tabJubilaeum when glob_Jubilaeum is set, are re-parented into new group boxes on flwPnl and
    ''' every other flwPnl child is hidden. Otherwise any such group boxes are emptied back into
    ''' their tabs and removed, and all flwPnl children become visible again. Both paths end with
    ''' resizeATZBildschirm.
    ''' </summary>
    Private Sub tabsATZAndJubiToGrps()
        Dim grpATZ As HPRGroupBox
        Dim grpJubi As HPRGroupBox
        If glob_NurAtz Then
            ' An existing "grpATZ" means the controls were already moved; building again would add
            ' a second group, so only the sizing is refreshed.
            If flwPnl.Controls.ContainsKey("grpATZ") Then
                resizeATZBildschirm()
                Exit Sub
            End If
            For Each c As Control In flwPnl.Controls
                c.Visible = False
            Next
            grpATZ = New HPRGroupBox
            grpATZ.Name = "grpATZ"
            grpATZ.Text = tabATZ.Text
            grpATZ.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ' The two groups share one row: with the anniversary group present, the ATZ group
            ' leaves 350 pixels for it, so a 1200 wide flwPnl gives 850 for grpATZ and 350 for
            ' grpJubi; otherwise grpATZ takes all but 10.
            If glob_Jubilaeum Then
                grpATZ.Width = flwPnl.Width - 350
            Else
                grpATZ.Width = flwPnl.Width - 10
            End If
            ' Height runs from the top of flwPnl to 10 pixels above splData, so the group ends
            ' just above the splitter.
            grpATZ.Height = splData.Location.Y - flwPnl.Location.Y - 10
            addTab(tabATZ)
            ' ToList takes a snapshot first, because setting Parent removes each control from
            ' tabATZ.Controls, and walking the live collection while it shrinks could skip
            ' controls.
            For Each c As Control In tabATZ.Controls.Cast(Of Control)().ToList()
                c.Parent = grpATZ
            Next
            flwPnl.Controls.Add(grpATZ)
            If glob_Jubilaeum Then
                grpJubi = New HPRGroupBox
                grpJubi.Name = "grpJubi"
                grpJubi.Text = tabJubilaeum.Text
                grpJubi.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                grpJubi.Width = 350
                grpJubi.Height = splData.Location.Y - flwPnl.Location.Y - 10
                addTab(tabJubilaeum)
                For Each c As Control In tabJubilaeum.Controls.Cast(Of Control)().ToList()
                    c.Parent = grpJubi
                    ' The controls inside each moved container are forced visible, so whatever
                    ' visibility they had inside the tab does not carry over into the group.
                    For Each d As Control In c.Controls
                        d.Visible = True
                    Next
                Next
                flwPnl.Controls.Add(grpJubi)
            End If
            ' The tabs themselves are hidden at the end, since their content now lives in the
            ' group boxes.
            hideTab(tabJubilaeum)
            hideTab(tabATZ)
        Else
            ' Reverse path: the controls go back to their tabs before the group is removed, so
            ' removing the group does not take them with it.
            If flwPnl.Controls.ContainsKey("grpATZ") Then
                For Each c As Control In flwPnl.Controls("grpATZ").Controls.Cast(Of Control)().ToList()
                    c.Parent = tabATZ
                Next

                flwPnl.Controls.RemoveByKey("grpATZ")
                addTab(tabATZ)
            End If

            If flwPnl.Controls.ContainsKey("grpJubi") Then
                For Each c As Control In flwPnl.Controls("grpJubi").Controls.Cast(Of Control)().ToList()
                    c.Parent = tabJubilaeum
                Next

                flwPnl.Controls.RemoveByKey("grpJubi")
                addTab(tabJubilaeum)
            End If


            ' Undoes the hiding of flwPnl children done when the ATZ groups were built.
            For Each c As Control In flwPnl.Controls
                c.Visible = True
            Next
        End If
        resizeATZBildschirm()
    End Sub

    ''' <summary>
    ''' Entry point for rebuilding the personnel view. It exits early when ansichtNicht is set, when
    ''' the derived code is empty, or when it equals aktAnsicht, so repeated calls for the same
    ''' selection do no layout work; aktAnsicht is updated before any layout step runs.
    ''' </summary>
    Private Sub buildPersonenDatenAnsicht()
        Dim Ansicht As String = ""
        If ansichtNicht Then Exit Sub
        ' Any exception ends the remaining steps without a message; only the final DoEvents after
        ' the block still runs.
        Try
            Ansicht = getVersorgungsArt(cmbVersorgungsart.Text, cmbPersonenGruppe.Text)
            If Ansicht.Length = 0 Then Exit Sub
            If Ansicht = aktAnsicht Then
                Exit Sub
            End If
            aktAnsicht = Ansicht
            If glob_liquiditaet Then
                addTab(tabLiquiditaet)
            Else
                hideTab(tabLiquiditaet)
            End If
            ' ATZ-only mode: the ATZ groups replace the normal panels, the service and pension
            ' type groups are hidden, and the splitter moves up to sit 3 pixels under
            ' grpPersonenDaten.
            If glob_NurAtz Then
                tabsATZAndJubiToGrps()
                grpDienstverhältnis.Visible = False
                grpVersorgungsart.Visible = False
                ' For a tabPerson 600 high and a grpPersonenDaten 150 high, the splitter starts at
                ' 153 and is 445 high, filling the rest of the tab.
                Dim tmpWert As Integer = tabPerson.Height - grpPersonenDaten.Height - 5
                splData.Location = New Point(splData.Location.X, grpPersonenDaten.Height + 3)
                splData.Height = tmpWert
                Dim tmpwert2 As Double = grpPersonenDaten.Location.Y + grpPersonenDaten.Height
                grpDienstverhältnis.Location = New Point(grpDienstverhältnis.Location.X, CInt(tmpwert2))
                hideTab(tabHinweis)
                hideTab(tabTeilzeit)
                hideTab(tabBeihilfePerson)
                hideTab(tabVerteilung)
                hideTab(tabAbweichungen)
                hideTab(tabVW)
                hideTab(tabAbwZusagen)
                If Not glob_Jubilaeum Then
                    hideTab(tabJubilaeum)
                End If
                If Not glob_atz Then
                    hideTab(tabATZ)

                End If
            Else
                ' Normal mode: tabsATZAndJubiToGrps first returns any ATZ group content to its
                ' tabs, then the splitter is placed 3 pixels below flwPnl and given the remaining
                ' height of tabPerson minus 5.
                tabsATZAndJubiToGrps()
                flwPnl.Visible = True
                grpDienstverhältnis.Visible = True
                grpVersorgungsart.Visible = True
                Dim Atz_FlowHöhe As Integer = tabPerson.Height - (flwPnl.Location.Y + flwPnl.Height + 5)
                splData.Location = New Point(splData.Location.X, flwPnl.Location.Y + flwPnl.Height + 3)
                splData.Height = Atz_FlowHöhe
                addTab(tabHinweis)
                addTab(tabTeilzeit)
                addTab(tabBeihilfePerson)
                addTab(tabVerteilung)
                addTab(tabAbweichungen)
                addTab(tabVW)
                addTab(tabAbwZusagen)
                If Not glob_Jubilaeum Then
                    addTab(tabJubilaeum)
                End If
                If Not glob_atz Then
                    hideTab(tabATZ)
                End If
            End If
            ' Anniversary-only mode hides the service, pension and salary sections and their tabs,
            ' and shows the pension start field at fixed positions instead; it runs after the ATZ
            ' branch, so its settings override what that branch made visible.
            If glob_NurJubi Then
                Dim tmpWidth = grpPersonenDaten.Width

                grpDienstverhältnis.Visible = False
                grpVersorgungsart.Visible = False
                grpBezuege.Visible = False
                hideTab(tabTeilzeit)
                tabJubilaeum.Visible = False
                txtBemerkungen.Visible = False
                hideTab(tabBeihilfePerson)
                grpBezuegeBeamte.Visible = False
                grpBezuege.Text = "Bezüge"
                grpVersorgungsLeistungen.Visible = False
                chkAbwHBL.Enabled = False
                chkAbwStg.Enabled = False
                hideTab(tabAbwZusagen)
                hideTab(tabVW)
                grpDynVektoren.Visible = False
                tmpWidth = grpPersonenDaten.Width
                tabAbweichungen.Visible = False
                lblRenteAb.Visible = True
                txtRenteAb.Visible = True
                txtRenteAb.Enabled = True
                txtRenteAb.Left = 140
                lblRenteAb.Left = 35

                If glob_Jubilaeum Then
                    tabJubilaeum.Visible = True
                End If

                If Not glob_atz Then
                    Call hideTab(tabATZ)
                End If

                Dim bottomVal As Integer = tabJubilaeum.Top + tabJubilaeum.Height + 6
            End If
            ' The detail panels are built only when neither restricted mode is active. Service and
            ' pension type panels come first, then the panels that take layout values, then the
            ' vector grid and the Beihilfe and ATZ options, and resizeGroupboxes last.
            If Not glob_NurAtz And Not glob_NurJubi Then
                buildPnlDienstVerhältnis(Ansicht)
                buildPnlVersorgungsArt(Ansicht)
                System.Windows.Forms.Application.DoEvents()

                '+++++++++++++++++++++++++
                Dim topVal As Integer
                Dim leftVal As Integer
                Dim buttomVal As Integer
                Dim lefVal2 As Integer
                Dim tmpWidth = grpPersonenDaten.Width
                ' Layout values rise by 20 from one code group to the next, with a larger jump for
                ' the K codes; "D-IN" gives topVal 135, leftVal 265, buttomVal 349, lefVal2 124,
                ' while "K-AK" gives 155, 324, 408, 163. Any unlisted code, such as "B-AK", takes
                ' the last set.
                With Ansicht
                    Select Case Ansicht
                        Case "B-WI", "B-WB"
                            topVal = 75
                            leftVal = 205
                            buttomVal = 289
                            lefVal2 = 124
                        Case "D-WB", "D-WI", "B-WA"
                            topVal = 95
                            leftVal = 225
                            buttomVal = 309
                            lefVal2 = 124
                        Case "B-RE", "D-WA", "B-IN"
                            topVal = 115
                            leftVal = 245
                            buttomVal = 329
                            lefVal2 = 124
                        Case "D-IN", "D-RE"
                            topVal = 135
                            leftVal = 265
                            buttomVal = 349
                            lefVal2 = 124
                        Case "K-AK", "K-EAK"
                            topVal = 155
                            leftVal = 324
                            buttomVal = 408
                            lefVal2 = 163
                        Case Else
                            topVal = 175
                            leftVal = 344
                            buttomVal = 428
                            lefVal2 = 163
                    End Select
                End With
                buildPnlKuerzungsFaktor(Ansicht, topVal, lefVal2)
                buildPnlBezuege(Ansicht, topVal, lefVal2)
                buildPnlVersorgung(Ansicht, topVal, lefVal2)
                buildPnlAbweichungen(Ansicht, topVal, lefVal2)
                buildPnlJubi(Ansicht, tmpWidth, topVal, lefVal2)
                System.Windows.Forms.Application.DoEvents()
                buildPnlVektor(Ansicht)
                buildPnlOption(Ansicht, leftVal)

                '+++++++++++++++++++++++++
                resizeGroupboxes()

            End If

            ' Pending window messages are processed before the vector row and the ATZ screen are
            ' resized, in every mode.
            System.Windows.Forms.Application.DoEvents()
            resizeVektorToFillRow()
            resizeATZBildschirm()

        Catch ex As Exception

        End Try
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows the dynamic vector group only for the AK and EAK codes of the B, K and D families.
    ''' B-AK and B-EAK use updateBeamtenVektorOnScreen; the other codes build the grid from PersVek
    ''' and the first PersDyn row, and no grid is built when the data set, the table or its rows are
    ''' missing. rebuild_flowpanel follows in every case unless an exception occurred.
    ''' </summary>
    Private Sub buildPnlVektor(Optional ByVal Ansicht As String = "")
        ' An empty argument makes the method derive the code from the current combo selection, so
        ' it can also be called on its own.
        If Ansicht = "" Then
            Ansicht = getVersorgungsArt(Me.cmbVersorgungsart.Text, Me.cmbPersonenGruppe.Text)
        End If
        ' B-AZ is shown with the active civil servant vector.
        If Ansicht = "B-AZ" Then Ansicht = "B-AK"
        Select Case Ansicht
            Case "B-AK", "B-EAK", "K-AK", "K-EAK", "D-AK", "D-EAK"

                grpDynVektoren.Visible = True
            Case Else
                grpDynVektoren.Visible = False
        End Select
        Try
            Select Case Ansicht
                Case "B-AK", "B-EAK"
                    updateBeamtenVektorOnScreen()
                Case Else
                    If Not mdsPersonen Is Nothing Then
                        If Not mdsPersonen.DataTable("PersDyn") Is Nothing Then

                            If mdsPersonen.DataTable("PersDyn").Rows.Count > 0 Then
                                buildVektorGrid(Me.txtDatumErstZugang.Text,
                                        Me.txtGebDat.Text,
                                        buf_Altersrente_ab,
                                        mdsPersonen.DataTable("PersVek"),
                                        mdsPersonen.DataTable("PersDyn").Rows(0))
                            End If
                        End If
                    End If
            End Select
            rebuild_flowpanel()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Sets captions, visibility and the deviation tab of the benefit section per code. D-AK and
    ''' D-EAK get the full benefit set with the deviation boxes preset from PersDyn, the K codes get
    ''' capital payment captions, and B-AK, B-EAK and all other codes hide the section.
    ''' </summary>
    Private Sub buildPnlVersorgung(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)
        If Ansicht = "B-AZ" Then Ansicht = "B-AK"

        With Ansicht
            Select Case Ansicht
                Case "D-AK", "D-EAK"
                    chkArJN.Text = "Altersrente (AR)"
                    grpVersorgungsLeistungen.Visible = True

                    chkAbwHBL.Enabled = True
                    chkAbwStg.Enabled = True
                    addTab(tabAbwZusagen)
                    addTab(tabVW)
                    grpDynVektoren.Visible = True
                    chkStgJN.Visible = True
                    txtStgWert.Visible = True
                    btnSterbeGeld.Visible = True
                    cmbStgWertArt.Visible = True
                    chkVwJN.Visible = True
                    txtVwWert.Visible = True
                    cmbVermoegensWert.Visible = True


                    chkIrJN.Text = "Invalidenrente (IR)"
                    chkIrAbgekuerzt.Text = "abgekürzt"
                    chkIrAbgekuerzt.Visible = True

                    chkHrJN.Text = "Hinterbliebenenrente (HR)"
                    chkStgJN.Text = "Sterbegeld (Stg)"
                    Call showHibliAbw(chkAbwHBL.Checked)
                    chkAbwHBL.Enabled = True
                    chkAbwStg.Enabled = True
                    addTab(tabAbwZusagen)

                    Dim tmpHIBL As Boolean = False
                    Dim tmpStG As Boolean = False
                    If Not mdsPersonen Is Nothing Then
                        If Not mdsPersonen.DataTable("PersDyn") Is Nothing Then

                            If mdsPersonen.DataTable("PersDyn").Rows.Count > 0 Then
                                Dim dynRow As DataRow = mdsPersonen.DataTable("PersDyn").Rows(0)
                                ' The survivor deviation box is preset when either the old-age or
                                ' the invalidity part marks a survivor pension, and the death
                                ' grant box likewise; without a PersDyn row both stay False.
                                tmpHIBL = dynRow("ArhJN") Or dynRow("IrhJN")
                                tmpStG = dynRow("ArStgJN") Or dynRow("IrStgJN")

                            End If
                        End If
                    End If
                    chkAbwHBL.Checked = tmpHIBL
                    chkAbwStg.Checked = tmpStG

                    chkArJN.Enabled = True
                Case "K-AK", "K-EAK"


                    chkArJN.Text = "Kapitalleistung (AR)"

                    chkIrJN.Text = "Kapitalleistung bei Invalidität (IR)"

                    chkIrAbgekuerzt.Visible = False

                    chkHrJN.Text = "Todesfallleistung als Aktiver (HR)"

                    chkStgJN.Text = "Todesfallleistung als Invalide (Stg)"
                    chkStgJN.Visible = True
                    txtStgWert.Visible = True
                    btnSterbeGeld.Visible = True
                    cmbStgWertArt.Visible = True

                    chkAbwHBL.Enabled = False
                    chkAbwStg.Enabled = False
                    Call hideTab(tabAbwZusagen)
                    grpVersorgungsLeistungen.Visible = True
                    chkAbwHBL.Enabled = True
                    chkAbwStg.Enabled = True
                    addTab(tabAbwZusagen)
                    addTab(tabVW)
                    grpDynVektoren.Visible = True
                    grpBezuegeBeamte.Visible = False
                Case "B-AK", "B-EAK"
                    grpVersorgungsLeistungen.Visible = False

                    chkAbwHBL.Enabled = False
                    chkAbwStg.Enabled = False
                    Call hideTab(tabAbwZusagen)
                    Call hideTab(tabVW)

                Case Else
                    grpVersorgungsLeistungen.Visible = False
                    chkAbwHBL.Enabled = False
                    chkAbwStg.Enabled = False
                    Call hideTab(tabAbwZusagen)
                    Call hideTab(tabVW)
                    grpDynVektoren.Visible = False

            End Select
        End With
        ' The anniversary start field shows only with glob_JubilaeumAb and a code ending in "-AK";
        ' since B-AZ became B-AK above it qualifies too, while "B-EAK" does not.
        txtJubiStart.Visible = glob_JubilaeumAb And Ansicht.EndsWith("-AK")
        lblJubiAb.Visible = glob_JubilaeumAb And Ansicht.EndsWith("-AK")
    End Sub

    ''' <summary>
    ''' chkAbgangAusBv is hidden for every code except B-EAK, whose setting is left unchanged;
    ''' chkisAltersgeld is shown for D codes only when glob_beamt is set.
    ''' </summary>
    Private Sub buildPnlVersorgungsArt(ByVal Ansicht As String)
        Select Case Ansicht
            Case "B-EAK"
            Case Else
                chkAbgangAusBv.Visible = False
        End Select
        If Ansicht.StartsWith("D-") Then
            chkisAltersgeld.Visible = glob_beamt
        Else
            chkisAltersgeld.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' pnlBAZ shows only for "Beamtenversorgung" with "Aktive(r)", and then only when glob_beamt is
    ''' set; every other combination hides it.
    ''' </summary>
    Private Sub handleBAZ()
        If cmbVersorgungsart.Text = "Beamtenversorgung" Then
            If cmbPersonenGruppe.Text = "Aktive(r)" Then
                pnlBAZ.Visible = glob_beamt

            Else
                pnlBAZ.Visible = False
            End If
        Else
            pnlBAZ.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Chooses the Beihilfe tab and amount fields per code: both amounts for AK, RE and IN codes,
    ''' only the V amount for WI, WB and WA codes. K and EAK codes hide the tab and return at once,
    ''' so the ATZ handling below is skipped for them.
    ''' </summary>
    Private Sub buildPnlOption(ByVal Ansicht As String, ByVal pnlTop As Integer)
        If Ansicht = "B-AZ" Then Ansicht = "B-AK"


        With Ansicht
            Select Case Ansicht
                Case "K-AK", "K-EAK"
                    hideTab(tabBeihilfePerson)
                    Exit Sub
                Case "B-EAK", "D-EAK"
                    hideTab(tabBeihilfePerson)
                    Exit Sub
                Case "B-AK", "D-AK"
                    chkBeihilfeVBetrag.Visible = True
                    txtBeihilfeVBetrag.Visible = True
                    chkBeihilfePBetrag.Visible = True
                    txtBeihilfePBetrag.Visible = True
                    addTab(tabBeihilfePerson)

                Case "B-RE", "D-RE", "D-IN", "B-IN"
                    chkBeihilfeVBetrag.Visible = True
                    txtBeihilfeVBetrag.Visible = True
                    chkBeihilfePBetrag.Visible = True
                    txtBeihilfePBetrag.Visible = True
                    addTab(tabBeihilfePerson)
                Case "B-WI", "D-WI"
                    chkBeihilfeVBetrag.Visible = True
                    txtBeihilfeVBetrag.Visible = True
                    chkBeihilfePBetrag.Visible = False
                    txtBeihilfePBetrag.Visible = False
                    addTab(tabBeihilfePerson)


                Case "B-WB", "D-WB"
                    chkBeihilfeVBetrag.Visible = True
                    txtBeihilfeVBetrag.Visible = True
                    chkBeihilfePBetrag.Visible = False
                    txtBeihilfePBetrag.Visible = False
                    addTab(tabBeihilfePerson)
                Case "B-WA", "D-WA"
                    chkBeihilfeVBetrag.Visible = True
                    txtBeihilfeVBetrag.Visible = True
                    chkBeihilfePBetrag.Visible = False
                    txtBeihilfePBetrag.Visible = False
                    addTab(tabBeihilfePerson)
            End Select
        End With
        ' AK codes add tabATZ when glob_atz is set and otherwise leave it as it is; all other
        ' codes hide it.
        If Ansicht.EndsWith("-AK") Then
            If glob_atz Then
                addTab(tabATZ)
            End If
        Else
            hideTab(tabATZ)
        End If
        ' Reached by every code that does not return early, including codes no case matches, which
        ' get the tab with their amount fields left untouched.
        addTab(tabBeihilfePerson)
    End Sub

    ''' <summary>
    ''' Repeats the V amount rule of buildPnlOption for the current selection; B-AZ is listed itself
    ''' because no mapping to B-AK happens here, and both places must change together when codes
    ''' change.
    ''' </summary>
    Private Function isBeihilfeVVisible() As Boolean
        Dim Ansicht As String = getVersorgungsArt(Me.cmbVersorgungsart.Text, Me.cmbPersonenGruppe.Text)
        Select Case Ansicht
            Case "B-AK", "B-AZ", "D-AK", "B-RE", "D-RE", "D-IN", "B-IN"
                isBeihilfeVVisible = True
            Case "B-WI", "D-WI"
                isBeihilfeVVisible = True
            Case "B-WB", "D-WB"
                isBeihilfeVVisible = True
            Case "B-WA", "D-WA"
                isBeihilfeVVisible = True
            Case Else
                isBeihilfeVVisible = False
        End Select
    End Function

    ''' <summary>
    ''' The P amount applies only to AK, B-AZ, RE and IN codes; the W codes, the K codes and the EAK
    ''' codes return False.
    ''' </summary>
    Private Function isBeihilfePVisible() As Boolean
        Dim Ansicht As String = getVersorgungsArt(Me.cmbVersorgungsart.Text, Me.cmbPersonenGruppe.Text)
        Select Case Ansicht
            Case "B-AK", "B-AZ", "D-AK"
                isBeihilfePVisible = True
            Case "B-RE", "D-RE", "D-IN", "B-IN"
                isBeihilfePVisible = True
            Case Else
                isBeihilfePVisible = False
        End Select
    End Function

    ''' <summary>
    ''' The tab is hidden unless glob_Jubilaeum is set and system parameter "JubiAllg" is not "I";
    ''' Or evaluates both sides, so getSysPar is queried even when the flag is off.
    ''' </summary>
    Private Sub buildPnlJubi(ByVal ansicht As String, ByVal width As Integer, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)
        If Not glob_Jubilaeum Or sysparFNC.getSysPar("JubiAllg", "N") = "I" Then
            hideTab(tabJubilaeum)
            Exit Sub
        End If

        ' Only codes ending in "-AZ" or "-AK" show the tab and keep grdJubi in the tab order; all
        ' others hide the tab and take the grid out of the tab order.
        If ansicht.EndsWith("-AZ") OrElse ansicht.EndsWith("-AK") Then
            If sysparFNC.getSysPar("JubiAllg", "N") = "I" Then
                hideTab(tabJubilaeum)
            Else
                addTab(tabJubilaeum)
            End If
            grdJubi.TabStop = True
        Else
            grdJubi.TabStop = False
            hideTab(tabJubilaeum)
        End If


    End Sub

#End Region

End Class
