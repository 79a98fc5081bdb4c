' Rearranges the Abweichungen and Bezüge group boxes and the Teilzeit tab of the form to match a
' view code such as "B-AK", "D-RE" or "K-EAK", setting only Top and Visible on existing controls.
' Each build routine first maps "B-AZ" to "B-AK" and then picks the layout with a Select Case on
' the code. Rows in the Abweichungen box are spaced 20 pixels apart, and rows in the Bezüge box 22
' pixels apart. The controls themselves are the shared state: buildPnlAbweichungen and
' buildPnlBezuege both set Visible on txtHrWertBeamte and lblHrWertBeamte, so whichever of them
' runs last decides that pair. Any control a branch does not touch keeps the values left by the
' previous call.
Imports DynamicDotNetTWAIN
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

#Region " Abweichende Inhalte Einzelpanels. build-Routinen "

    ''' <summary>
    ''' Lays out the Abweichungen group box for one view code. It resets a small baseline, then lets
    ''' the matching Case set Top and Visible for each label and field pair. The Zins row and the
    ''' gbBezuegeAbw box depend on the code's suffix and prefix. Afterwards the tab order of
    ''' pnlAbweichungen's direct children is rebuilt from their Top positions. If the code matches
    ''' no Case, the group box stays hidden and MaxWidth stays 0.
    ''' </summary>
    Private Sub buildPnlAbweichungen(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)
        ' "B-AZ" is given the B-AK layout. Without this it would match no Case, leaving the box
        ' hidden, and EndsWith("AK") below would be False, so the Zins row would move to Top 6.
        If Ansicht = "B-AZ" Then Ansicht = "B-AK"
        ' This is the baseline that every view starts from. The HrWertBeamte pair is shown, the
        ' ArRenDynProz pair is moved to row 46, and the box is hidden until a Case shows it again.
        Me.txtHrWertBeamte.Visible = True
        Me.lblHrWertBeamte.Visible = True
        Me.txtArRenDynProz.Top = 46
        Me.lblArRenDynProz.Top = 46
        Me.gbAbweichungen.Visible = False

        Dim MaxWidth As Integer
        ' Only the .Visible assignments go through the With block; every other name is a form
        ' member.
        With Me.gbAbweichungen
            Select Case Ansicht
                ' The Beamten views place six visible rows from 46 to 146: AnzZahlungen,
                ' HrWertBeamte, RenteAb, AnrSVJahre, AnrSVProzent and Beteiligungsfaktor. Row 26
                ' is left to the Zins fields, which the AK-suffix rule below puts there.
                Case "B-AK", "B-EAK"
                    .Visible = True
                    MaxWidth = 498
                    lblAnzahlZahlungen.Top = 46
                    txtAnzZahlungen.Top = 46
                    lblHrWertBeamte.Top = 66
                    txtHrWertBeamte.Top = 66
                    lblRenteAb.Top = 86
                    txtRenteAb.Top = 86
                    lblAnrSVJahre.Top = 106
                    txtAnrSVJahre.Top = 106
                    lblAnrSVProzent.Top = 126
                    txtAnrSVProzent.Top = 126
                    txtBeteiligungsfaktor.Top = 146
                    lblBeteiligungsfaktor.Top = 146
                    lblArRenDynProz.Visible = False
                    txtArRenDynProz.Visible = False
                    lblRenteBis.Visible = False
                    txtRenteBis.Visible = False
                    lblFinanzierungsBeginn.Visible = False
                    cmbFinanzierungsBeginn.Visible = False
                    lblGebDatPartner.Visible = False
                    txtGebDatPartner.Visible = False

                    lblAnrSVProzent.Visible = True
                    txtAnrSVProzent.Visible = True
                    lblAnrSVJahre.Visible = True
                    txtAnrSVJahre.Visible = True
                    lblRenteAb.Visible = True
                    txtRenteAb.Visible = True
                    lblHrWertBeamte.Visible = True
                    txtHrWertBeamte.Visible = True
                    lblAnzahlZahlungen.Visible = True
                    txtAnzZahlungen.Visible = True
                ' The visible rows are RenteAb at 46, Beteiligungsfaktor at 66 and
                ' FinanzierungsBeginn at 86. The AnrSV pairs are moved to 66 and 86 but stay
                ' hidden, so they share rows with visible controls without showing.
                Case "K-AK", "K-EAK"
                    .Visible = True
                    MaxWidth = 375
                    lblRenteAb.Top = 46
                    txtRenteAb.Top = 46
                    lblAnrSVJahre.Top = 66
                    txtAnrSVJahre.Top = 66
                    lblAnrSVProzent.Top = 86
                    txtAnrSVProzent.Top = 86
                    lblAnzahlZahlungen.Visible = False
                    txtAnzZahlungen.Visible = False
                    lblHrWertBeamte.Visible = False
                    txtHrWertBeamte.Visible = False
                    lblRenteAb.Visible = True
                    txtRenteAb.Visible = True
                    lblAnrSVJahre.Visible = False
                    txtAnrSVJahre.Visible = False
                    lblAnrSVProzent.Visible = False
                    txtAnrSVProzent.Visible = False
                    txtBeteiligungsfaktor.Top = 66
                    lblBeteiligungsfaktor.Top = 66

                    lblArRenDynProz.Visible = False
                    txtArRenDynProz.Visible = False
                    lblRenteBis.Visible = False
                    txtRenteBis.Visible = False
                    lblFinanzierungsBeginn.Top = 86
                    cmbFinanzierungsBeginn.Top = 86
                    lblFinanzierungsBeginn.Visible = True
                    cmbFinanzierungsBeginn.Visible = True

                    lblGebDatPartner.Visible = False
                    txtGebDatPartner.Visible = False

                ' Three If chains follow, and later ones overwrite Top and Visible values set by
                ' earlier ones. For example, D-IN ends with AnzZahlungen at 26, ArRenDynProz at
                ' 46, GebDatPartner at 66, RenteAb at 86 and Beteiligungsfaktor at 106. B-RE ends
                ' with AnzZahlungen at 26, HrWertBeamte at 46 and Beteiligungsfaktor at 66.
                Case "B-RE", "D-RE", "D-IN", "B-IN"
                    .Visible = True
                    MaxWidth = 498
                    lblAnzahlZahlungen.Visible = True
                    txtAnzZahlungen.Visible = True
                    lblAnzahlZahlungen.Top = 26
                    txtAnzZahlungen.Top = 26

                    lblAnrSVJahre.Visible = False
                    txtAnrSVJahre.Visible = False
                    lblAnrSVProzent.Visible = False
                    txtAnrSVProzent.Visible = False

                    ' Only the D views show the dynamic percentage field.
                    If Ansicht.StartsWith("B") Then
                        lblArRenDynProz.Visible = False
                        txtArRenDynProz.Visible = False
                    Else
                        lblArRenDynProz.Visible = True
                        txtArRenDynProz.Visible = True
                    End If
                    lblRenteBis.Visible = False
                    txtRenteBis.Visible = False
                    lblFinanzierungsBeginn.Visible = False
                    cmbFinanzierungsBeginn.Visible = False
                    ' D-RE gets the partner birth-date row. B-RE, B-IN and D-IN get HrWertBeamte
                    ' at 46 here, but D-IN's value is overridden two chains further down.
                    If Ansicht = "D-RE" Then
                        lblArRenDynProz.Top = 46
                        txtArRenDynProz.Top = 46
                        lblGebDatPartner.Visible = True
                        txtGebDatPartner.Visible = True
                    Else
                        lblArRenDynProz.Top = 66
                        txtArRenDynProz.Top = 66
                        lblHrWertBeamte.Visible = True
                        txtHrWertBeamte.Visible = True
                        lblHrWertBeamte.Top = 46
                        txtHrWertBeamte.Top = 46
                        lblGebDatPartner.Visible = False
                        txtGebDatPartner.Visible = False

                    End If
                    ' B-IN also moves RenteAb to 66. The row is free because ArRenDynProz, placed
                    ' there just above, is hidden for B views.
                    If Ansicht = "B-RE" Then
                        txtBeteiligungsfaktor.Top = 66
                        lblBeteiligungsfaktor.Top = 66
                    ElseIf Ansicht = "B-IN" Then
                        txtBeteiligungsfaktor.Top = 86
                        lblBeteiligungsfaktor.Top = 86

                        lblRenteAb.Top = 66
                        txtRenteAb.Top = 66
                    Else
                        ' Only D-RE and D-IN reach this branch. It shows GebDatPartner at 66 and
                        ' hides HrWertBeamte, which undoes the HrWertBeamte row that D-IN received
                        ' in the chain above.
                        lblRenteAb.Top = 86
                        txtRenteAb.Top = 86
                        If Ansicht = "D-RE" Then
                            txtBeteiligungsfaktor.Top = 86
                            lblBeteiligungsfaktor.Top = 86

                        Else
                            txtBeteiligungsfaktor.Top = 108
                            lblBeteiligungsfaktor.Top = 108
                        End If

                        lblGebDatPartner.Top = 66
                        txtGebDatPartner.Top = 66
                        lblGebDatPartner.Visible = True
                        txtGebDatPartner.Visible = True
                        lblHrWertBeamte.Visible = False
                        txtHrWertBeamte.Visible = False
                    End If
                    ' This last chain decides whether RenteAb is visible for all four views. D-IN
                    ' pulls ArRenDynProz up to 46 and the Beteiligungsfaktor to 106, replacing the
                    ' 66 and 108 set earlier. D-RE moves RenteAb below the Beteiligungsfaktor to
                    ' 106.
                    If Ansicht = "D-IN" Then
                        txtArRenDynProz.Top = 46
                        lblArRenDynProz.Top = 46
                        txtBeteiligungsfaktor.Top = 106
                        lblBeteiligungsfaktor.Top = 106
                        txtRenteAb.Visible = True
                        lblRenteAb.Visible = True
                        txtHrWertBeamte.Visible = False
                        lblHrWertBeamte.Visible = False
                    ElseIf Ansicht = "B-IN" Then
                        lblRenteAb.Visible = True
                        txtRenteAb.Visible = True
                    ElseIf Ansicht = "D-RE" Then
                        lblRenteAb.Visible = True
                        txtRenteAb.Visible = True
                        txtRenteAb.Top = 106
                        lblRenteAb.Top = 106
                    Else
                        lblRenteAb.Visible = False
                        txtRenteAb.Visible = False
                    End If
                    ' Witwen / Witwerrente
                Case "B-WI", "B-WB", "D-WI", "D-WB"
                    ' The Witwen views have no RenteAb, HrWertBeamte or AnrSV rows. Only
                    ' AnzZahlungen at 26 and the Beteiligungsfaktor, plus the dynamic percentage
                    ' for D views, stay visible.
                    .Visible = True
                    MaxWidth = 498
                    lblAnzahlZahlungen.Top = 26
                    txtAnzZahlungen.Top = 26
                    lblAnzahlZahlungen.Visible = True
                    txtAnzZahlungen.Visible = True
                    lblHrWertBeamte.Visible = False
                    txtHrWertBeamte.Visible = False
                    lblRenteAb.Visible = False
                    txtRenteAb.Visible = False
                    lblAnrSVJahre.Visible = False
                    txtAnrSVJahre.Visible = False
                    lblAnrSVProzent.Visible = False
                    txtAnrSVProzent.Visible = False

                    ' B views put the Beteiligungsfaktor directly under AnzZahlungen at 46. D
                    ' views insert ArRenDynProz at 46 and push the Beteiligungsfaktor down to 66.
                    If Ansicht.StartsWith("B") Then
                        txtBeteiligungsfaktor.Top = 46
                        lblBeteiligungsfaktor.Top = 46
                        lblArRenDynProz.Visible = False
                        txtArRenDynProz.Visible = False
                    Else
                        lblArRenDynProz.Top = 46
                        txtArRenDynProz.Top = 46
                        txtBeteiligungsfaktor.Top = 66
                        lblBeteiligungsfaktor.Top = 66
                        lblArRenDynProz.Visible = True
                        txtArRenDynProz.Visible = True
                    End If
                    lblRenteBis.Visible = False
                    txtRenteBis.Visible = False
                    lblFinanzierungsBeginn.Visible = False
                    cmbFinanzierungsBeginn.Visible = False
                    lblGebDatPartner.Visible = False
                    txtGebDatPartner.Visible = False
                    ' Waisenrente
                Case "B-WA", "D-WA"
                    ' The Waisen views are the only ones that show RenteBis. It sits directly
                    ' below AnzZahlungen for B views and one row lower for D views.
                    .Visible = True
                    MaxWidth = 498
                    lblAnzahlZahlungen.Top = 26
                    txtAnzZahlungen.Top = 26
                    lblAnzahlZahlungen.Visible = True
                    txtAnzZahlungen.Visible = True
                    lblHrWertBeamte.Visible = False
                    txtHrWertBeamte.Visible = False
                    lblRenteAb.Visible = False
                    txtRenteAb.Visible = False
                    lblAnrSVJahre.Visible = False
                    txtAnrSVJahre.Visible = False
                    lblAnrSVProzent.Visible = False
                    txtAnrSVProzent.Visible = False

                    ' For D-WA the rows are ArRenDynProz at 46, RenteBis at 66 and
                    ' Beteiligungsfaktor at 86. For B-WA each row moves up by 20 because
                    ' ArRenDynProz is hidden.
                    If Ansicht.StartsWith("D") Then
                        lblArRenDynProz.Top = 46
                        txtArRenDynProz.Top = 46
                        lblRenteBis.Top = 66
                        txtRenteBis.Top = 66
                        txtBeteiligungsfaktor.Top = 86
                        lblBeteiligungsfaktor.Top = 86
                        lblArRenDynProz.Visible = True
                        txtArRenDynProz.Visible = True
                    Else
                        lblRenteBis.Top = 46
                        txtRenteBis.Top = 46
                        txtBeteiligungsfaktor.Top = 66
                        lblBeteiligungsfaktor.Top = 66
                        lblArRenDynProz.Visible = False
                        txtArRenDynProz.Visible = False
                    End If
                    lblRenteBis.Visible = True
                    txtRenteBis.Visible = True
                    lblFinanzierungsBeginn.Visible = False
                    cmbFinanzierungsBeginn.Visible = False
                    lblGebDatPartner.Visible = False
                    txtGebDatPartner.Visible = False
                ' These views use seven rows from 26 to 146: the Zins row, then AnzZahlungen,
                ' RenteAb, FinanzierungsBeginn, GebDatPartner, ArRenDynProz and
                ' Beteiligungsfaktor. Of all views, only these leave gbBezuegeAbw untouched below.
                Case "D-AK", "D-EAK"
                    .Visible = True
                    MaxWidth = 375

                    lblAnzahlZahlungen.Top = 46
                    txtAnzZahlungen.Top = 46
                    lblAnzahlZahlungen.Visible = True
                    txtAnzZahlungen.Visible = True
                    lblRenteAb.Top = 66
                    txtRenteAb.Top = 66
                    lblFinanzierungsBeginn.Top = 86
                    cmbFinanzierungsBeginn.Top = 86
                    lblGebDatPartner.Top = 106
                    txtGebDatPartner.Top = 106
                    lblArRenDynProz.Top = 127
                    txtArRenDynProz.Top = 127
                    txtBeteiligungsfaktor.Top = 146
                    lblBeteiligungsfaktor.Top = 146
                    lblHrWertBeamte.Visible = False
                    txtHrWertBeamte.Visible = False
                    lblHrWertBeamte.Visible = False
                    txtHrWertBeamte.Visible = False
                    lblRenteAb.Visible = True
                    txtRenteAb.Visible = True
                    lblAnrSVJahre.Visible = False
                    txtAnrSVJahre.Visible = False
                    lblAnrSVProzent.Visible = False
                    txtAnrSVProzent.Visible = False
                    lblRenteBis.Visible = False
                    txtRenteBis.Visible = False
                    lblFinanzierungsBeginn.Visible = True
                    cmbFinanzierungsBeginn.Visible = True
                    lblGebDatPartner.Visible = True
                    txtGebDatPartner.Visible = True
                    lblArRenDynProz.Visible = True
                    txtArRenDynProz.Visible = True

            End Select
        End With
        ' The width is derived from the Personendaten box. For example, a width of 800 with
        ' MaxWidth 498 gives 800 - 498 + 6 = 308. When no Case matched, MaxWidth is 0, so the
        ' result is the full width plus 6.
        Dim pnlWidth As Integer = Me.gbPersonendaten.Width - MaxWidth + 6

        ' Using Top as TabIndex makes the tab order follow the vertical rows just set. A label and
        ' a field on the same row get the same TabIndex. This step must run after the Select so
        ' that it sees the final positions.
        For Each ctl As Control In pnlAbweichungen.Controls
            ctl.TabIndex = ctl.Top
        Next
        ' EndsWith("AK") matches B-AK, B-EAK, K-AK, K-EAK, D-AK and D-EAK, and B-AZ after its
        ' mapping. These views have row 26 free for the Zins fields. All other views use row 26
        ' for AnzZahlungen, so the Zins row moves up to 6.
        If Ansicht.EndsWith("AK") Then
            Me.txtPersonZinsFuss.Top = 26
            Me.lblPersonZins.Top = 26
            Me.txtZinsHerkunft.Top = 25
        Else
            Me.txtPersonZinsFuss.Top = 6
            Me.lblPersonZins.Top = 6
            Me.txtZinsHerkunft.Top = 6
        End If
        ' gbBezuegeAbw is hidden for every view except D-AK and D-EAK. For those two, this method
        ' leaves its visibility as it was.
        Select Case Ansicht
            Case "D-AK", "D-EAK"
            Case Else
                Me.gbBezuegeAbw.Visible = False
        End Select

    End Sub

    ''' <summary>
    ''' Shows the Teilzeit tab only for B-AK, B-EAK and B-AZ, and removes it for every other code.
    ''' </summary>
    Private Sub buildPnlKuerzungsFaktor(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)
        If Ansicht = "B-AZ" Then Ansicht = "B-AK"
        If Ansicht = "B-AK" Or Ansicht = "B-EAK" Then
            Me.hideModules(Me.tbcModules, Me.tabTeilzeit, True)
        Else
            Me.hideModules(Me.tbcModules, Me.tabTeilzeit, False)

        End If
    End Sub

    ''' <summary>
    ''' With enable True the page is added, and with False it is removed; the Contains checks make
    ''' repeated calls do nothing. TabPages.Add appends, so a page that is removed and added again
    ''' ends up as the last tab.
    ''' </summary>
    Private Sub hideModules(ByVal tbc As TabControl, ByVal page As TabPage, enable As Boolean)
        If enable AndAlso Not tbc.TabPages.Contains(page) Then tbc.TabPages.Add(page)
        If Not enable AndAlso tbc.TabPages.Contains(page) Then tbc.TabPages.Remove(page)
    End Sub
    ''' <summary>
    ''' Reports whether the page is currently in the tab control, which is the state that the last
    ''' hideModules call for that page left.
    ''' </summary>
    Private Function isModuleVisible(ByVal tbc As TabControl, ByVal page As TabPage) As Boolean
        Return tbc.TabPages.Contains(page)
    End Function


    ''' <summary>
    ''' Chooses between the Beamten Bezüge box, the general Bezüge box with per-view fields and
    ''' labels, or neither. Beamten views and unmatched codes leave through Exit Sub. Every other
    ''' Case falls through to the final line, which shows gbBezuege.
    ''' </summary>
    Private Sub buildPnlBezuege(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)
        ' These label tops and the HrWertBeamte pair are reset for every view before the Select.
        ' Because the same pair is also set in buildPnlAbweichungen, calling this method
        ' afterwards shows HrWertBeamte even for views where that method hid it.
        Me.lblBezArWertEUR.Top = 8
        Me.lblBezArWert.Top = 8
        Me.txtHrWertBeamte.Visible = True
        Me.lblHrWertBeamte.Visible = True

        If Ansicht = "B-AZ" Then Ansicht = "B-AK"
        Select Case Ansicht
            ' Beamten
            Case "B-AK", "B-EAK"
                ' BringToFront puts the Beamten box on top of gbBezuege in the z-order. The
                ' individual fields are still hidden so that none of them shows through.
                Me.gbBezuegeBeamten.BringToFront()
                Me.gbBezuegeBeamten.Visible = True
                Me.gbBezuege.Visible = False
                Me.txtBezIrWert.Visible = False
                Me.chkBezRenteAb.Visible = False
                Me.txtBezRenteAb.Visible = False
                Me.chkBezIrJN.Visible = False
                Me.lblBezWertEUR.Visible = False
                Me.lblBezArWertEUR.Visible = False
                Me.lblBezArWert.Visible = False
                Me.chkBezHrJN.Visible = False
                Me.chkBezStgJN.Visible = False
                Me.txtBezHrWert.Visible = False
                Me.txtBezStgWert.Visible = False
                Me.cmbBezHrWertArt.Visible = False
                Me.cmbBezStgWertArt.Visible = False
                Me.txtBezArWert.Visible = False
                ' Exit Sub is needed here because the shared last line of the method would
                ' otherwise show gbBezuege again.
                Exit Sub
            ' A single amount row at Top 8 with the EUR label is shown. All checkbox, Hr and Stg
            ' rows are hidden.
            Case "B-RE", "B-IN"
                Me.txtBezArWert.Top = 8
                Me.gbBezuege.Text = "Bezüge"
                Me.lblBezArWert.Text = "Versorgungsleistung"
                Me.lblBezArWert.Visible = True
                Me.txtBezIrWert.Visible = False
                Me.chkBezRenteAb.Visible = False
                Me.txtBezRenteAb.Visible = False
                Me.chkBezIrJN.Visible = False
                Me.lblBezWertEUR.Visible = False
                Me.lblBezArWertEUR.Top = 8
                Me.lblBezArWertEUR.Visible = True
                Me.chkBezHrJN.Visible = False
                Me.chkBezStgJN.Visible = False
                Me.txtBezHrWert.Visible = False
                Me.txtBezStgWert.Visible = False
                Me.cmbBezHrWertArt.Visible = False
                Me.cmbBezStgWertArt.Visible = False
                Me.txtBezArWert.Visible = True
                Me.gbBezuegeBeamten.Visible = False
                Me.gbBezuege.Visible = True
            ' The Witwen views show the HrWert text box at row 8 as the only amount field, with
            ' lblBezArWert as its caption.
            Case "B-WI", "D-WI"
                Me.gbBezuege.Text = "Bezüge"
                Me.txtBezHrWert.Top = 8
                Me.lblBezArWert.Text = "Witwen / Witwerrente"
                Me.lblBezArWert.Visible = True
                Me.txtBezIrWert.Visible = False
                Me.chkBezRenteAb.Visible = False
                Me.txtBezRenteAb.Visible = False
                Me.chkBezIrJN.Visible = False
                Me.lblBezWertEUR.Visible = False
                Me.chkBezHrJN.Visible = False
                Me.chkBezStgJN.Visible = False
                Me.txtBezHrWert.Visible = True
                Me.txtBezStgWert.Visible = False
                Me.cmbBezHrWertArt.Visible = False
                Me.cmbBezStgWertArt.Visible = False
                Me.txtBezArWert.Visible = False
                Me.gbBezuegeBeamten.Visible = False
                Me.gbBezuege.Visible = True
            ' This Case has the same layout as the Witwen views and differs only in the caption
            ' text.
            Case "B-WA", "B-WB", "D-WA", "D-WB"
                Me.txtBezHrWert.Top = 8
                Me.gbBezuege.Text = "Bezüge"
                Me.lblBezArWert.Text = "Waisenrente"
                Me.lblBezArWert.Visible = True
                Me.txtBezIrWert.Visible = False
                Me.chkBezRenteAb.Visible = False
                Me.txtBezRenteAb.Visible = False
                Me.chkBezIrJN.Visible = False
                Me.lblBezWertEUR.Visible = False
                Me.chkBezHrJN.Visible = False
                Me.chkBezStgJN.Visible = False
                Me.txtBezHrWert.Visible = True
                Me.txtBezStgWert.Visible = False
                Me.cmbBezHrWertArt.Visible = False
                Me.cmbBezStgWertArt.Visible = False
                Me.txtBezArWert.Visible = False
                Me.gbBezuegeBeamten.Visible = False
                Me.gbBezuege.Visible = True
            ' Three rows are stacked 22 pixels apart. The Rentenleistung amount is at 8, the Hr
            ' checkbox, value and type are at 30, and the Stg checkbox, value and type are at 52.
            Case "D-RE"
                Me.gbBezuege.Text = "Bezüge"
                Me.lblBezArWert.Text = "Rentenleistung"
                Me.chkBezHrJN.Top = 30
                Me.chkBezStgJN.Top = 52
                Me.txtBezHrWert.Top = 30
                Me.txtBezStgWert.Top = 52
                Me.cmbBezHrWertArt.Top = 30
                Me.cmbBezStgWertArt.Top = 52
                Me.lblBezArWertEUR.Left = 224
                Me.txtBezArWert.Left = 159
                Me.txtBezArWert.Top = 8
                Me.lblBezArWert.Visible = True
                Me.txtBezIrWert.Visible = False
                Me.chkBezRenteAb.Visible = False
                Me.txtBezRenteAb.Visible = False
                Me.chkBezIrJN.Visible = False
                Me.lblBezWertEUR.Visible = False
                Me.chkBezHrJN.Visible = True
                Me.chkBezStgJN.Visible = True
                Me.txtBezHrWert.Visible = True
                Me.txtBezStgWert.Visible = True
                Me.cmbBezHrWertArt.Visible = True
                Me.cmbBezStgWertArt.Visible = True
                Me.txtBezArWert.Visible = True
                Me.gbBezuegeBeamten.Visible = False
                Me.gbBezuege.Visible = True
            ' Four rows are stacked 22 pixels apart: RenteAb at 8, Ir at 30, Hr at 52 and Stg at
            ' 74. The caption label is hidden, and the amount box is placed at 8 beside the
            ' RenteAb checkbox.
            Case "D-IN"
                Me.gbBezuege.Text = "Bezüge"
                Me.txtBezArWert.Left = 159
                Me.txtBezArWert.Top = 8
                Me.lblBezArWertEUR.Left = 227
                Me.lblBezArWert.Visible = False
                Me.chkBezRenteAb.Top = 8
                Me.txtBezRenteAb.Top = 8
                Me.chkBezIrJN.Top = 30
                Me.txtBezIrWert.Top = 30
                Me.lblBezWertEUR.Top = 30
                Me.chkBezHrJN.Top = 52
                Me.txtBezHrWert.Top = 52
                Me.cmbBezHrWertArt.Top = 52
                Me.chkBezStgJN.Top = 74
                Me.txtBezStgWert.Top = 74
                Me.cmbBezStgWertArt.Top = 74
                Me.chkBezRenteAb.Visible = True
                Me.txtBezRenteAb.Visible = True
                Me.chkBezIrJN.Visible = True
                Me.txtBezIrWert.Visible = True
                Me.lblBezWertEUR.Visible = True
                Me.chkBezHrJN.Visible = True
                Me.chkBezStgJN.Visible = True
                Me.txtBezHrWert.Visible = True
                Me.txtBezStgWert.Visible = True
                Me.cmbBezHrWertArt.Visible = True
                Me.cmbBezStgWertArt.Visible = True
                Me.txtBezArWert.Visible = True
                Me.gbBezuegeBeamten.Visible = False
                Me.gbBezuege.Visible = True

            ' This branch also covers K-AK and K-EAK, so the K views show no Bezüge box at all.
            Case Else
                Me.gbBezuege.Visible = False
                Me.gbBezuegeBeamten.Visible = False
                Me.chkBezHrJN.Visible = False
                Me.chkBezStgJN.Visible = False
                Me.txtBezHrWert.Visible = False
                Me.txtBezStgWert.Visible = False
                Me.cmbBezHrWertArt.Visible = False
                Me.cmbBezStgWertArt.Visible = False
                Me.txtBezArWert.Visible = False
                ' Exit Sub keeps the last line from showing gbBezuege again after it was just
                ' hidden.
                Exit Sub
        End Select
        ' Only the B-RE, B-IN, Witwen, Waisen, D-RE and D-IN cases reach this line.
        Me.gbBezuege.Visible = True
    End Sub

#End Region

#Region " Methoden zur Steuerung der Panels "

    ''' <summary>
    ''' Reads MandantName from the first row of the "Mandant" table in mdsPersonen. Any exception
    ''' during the lookup is caught and ignored, and the function then returns an empty string.
    ''' </summary>
    Private Function getMandantNrFromActPerson() As String
        Try
            ' Rows(0) means only the first Mandant row is ever read, even if the table holds more
            ' than one.
            Return Me.mdsPersonen.DataTable("Mandant").Rows(0)("MandantName").ToString
        Catch excExc As Exception
        End Try
        ' This line is reached only when the lookup above throws.
        Return ""
    End Function

#End Region
End Class
