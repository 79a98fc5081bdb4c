' Shows, hides and arranges the form's deviation, reduction-factor and salary inputs for a view
' code such as "B-AK", "D-RE" or "K-EAK", and repositions the group boxes and optional tab pages
' that go with them. The three buildPnl methods each branch on the same view codes, and all three
' map "B-AZ" onto "B-AK" first. buildPnlAbweichungen sets each label/input pair's Visible and
' Enabled flags and then calls setPosition, which packs the enabled inputs of two fixed columns
' upward. Tab pages are removed with hideTab and restored with addTab and insertTab, which put a
' page back at its recorded index in tbcErweiterungen. buildPnlAbweichungen and buildPnlBezuege
' both write the Visible and Enabled flags of txtHrWertBeamte and lblHrWertBeamte, so whichever of
' them runs last decides those flags.
Imports HPR6
Imports System.Data.SqlClient
Imports FastReport
Imports Microsoft.VisualBasic.CompilerServices

Partial Class FrmBestand
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets the deviation inputs for one view code, packs the visible rows with setPosition, sets
    ''' the tab order from the new positions and then enables or removes the commitments tab.
    ''' pnlHeight and pnlTop are only passed on, in the "D-AK" and "D-EAK" branch.
    ''' </summary>
    Private Sub buildPnlAbweichungen(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)


        ' Top and Höhe are never assigned here, so they still hold 0 when they are passed to
        ' konzeptAGAktiver.
        Dim Top As Integer
        Dim Höhe As Integer

        Dim ctrl As Control

        ' "B-AZ" gets the same layout as "B-AK". The other two builders apply the same mapping.
        If Ansicht = "B-AZ" Then
            Ansicht = "B-AK"
        End If

        ' Default for the civil-servant value field. Most cases below set it again. A view code
        ' that matches no case keeps this default, and every other control keeps its previous
        ' state.
        txtHrWertBeamte.Visible = True
        txtHrWertBeamte.Enabled = True
        lblHrWertBeamte.Visible = True

        Select Case Ansicht

            ' Civil-servant views show the social-security crediting fields (years and percent),
            ' the start field, the civil-servant value and the number of payments. They hide
            ' dynamics, end date, financing start and partner birth date.
            Case "B-AK", "B-EAK"

                lblArRenDynProz.Visible = False
                txtArRenDynProz.Visible = False
                txtArRenDynProz.Enabled = False
                lblRenteBis.Visible = False
                txtRenteBis.Visible = False
                txtRenteBis.Enabled = False
                lblFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Enabled = False
                lblGebDatPartner.Visible = False
                txtGebDatPartner.Visible = False
                txtGebDatPartner.Enabled = False
                lblAnrSVProzent.Visible = True
                txtAnrSVProzent.Visible = True
                txtAnrSVProzent.Enabled = True
                lblAnrSVJahre.Visible = True
                txtAnrSVJahre.Visible = True
                txtAnrSVJahre.Enabled = True
                lblRenteAb.Visible = True
                txtRenteAb.Visible = True
                txtRenteAb.Enabled = True

                lblHrWertBeamte.Visible = True
                txtHrWertBeamte.Visible = True
                txtHrWertBeamte.Enabled = True

                lblAnzahlZahlungen.Visible = True
                txtAnzZahlungen.Visible = True
                txtAnzZahlungen.Enabled = True

            ' These views hide the number of payments and the civil-servant value. They show the
            ' start field and the financing-start combo.
            Case "K-AK", "K-EAK"

                lblAnzahlZahlungen.Visible = False
                txtAnzZahlungen.Visible = False
                txtAnzZahlungen.Enabled = False

                lblHrWertBeamte.Visible = False
                txtHrWertBeamte.Visible = False
                txtHrWertBeamte.Enabled = False

                lblRenteAb.Visible = True
                txtRenteAb.Visible = True
                txtRenteAb.Enabled = True
                lblAnrSVJahre.Visible = False
                txtAnrSVJahre.Visible = False
                txtAnrSVJahre.Enabled = False
                lblAnrSVProzent.Visible = False
                txtAnrSVProzent.Visible = False
                txtAnrSVProzent.Enabled = False

                lblArRenDynProz.Visible = False
                txtArRenDynProz.Visible = False
                txtArRenDynProz.Enabled = False
                lblRenteBis.Visible = False
                txtRenteBis.Visible = False
                txtRenteBis.Enabled = False

                lblFinanzierungsBeginn.Visible = True
                cmbFinanzierungsBeginn.Visible = True
                cmbFinanzierungsBeginn.Enabled = True
                lblGebDatPartner.Visible = False
                txtGebDatPartner.Visible = False
                txtGebDatPartner.Enabled = False

            ' The later If blocks override the earlier ones, so the last assignment decides each
            ' flag. Traced results: "D-RE" and "D-IN" end with the partner birth date shown and
            ' the civil-servant value hidden. "B-RE" and "B-IN" end with the reverse. The start
            ' field is hidden only for "B-RE".
            Case "B-RE", "D-RE", "D-IN", "B-IN"

                lblAnzahlZahlungen.Visible = True
                txtAnzZahlungen.Visible = True
                txtAnzZahlungen.Enabled = True
                lblAnrSVJahre.Visible = False
                txtAnrSVJahre.Visible = False
                txtAnrSVJahre.Enabled = False
                lblAnrSVProzent.Visible = False
                txtAnrSVProzent.Visible = False
                txtAnrSVProzent.Enabled = False

                ' Views beginning with "B" never show the dynamics percentage. Views beginning
                ' with "D" do.
                If Ansicht.StartsWith("B") Then
                    lblArRenDynProz.Visible = False
                    txtArRenDynProz.Visible = False
                    txtArRenDynProz.Enabled = False

                Else
                    lblArRenDynProz.Visible = True
                    txtArRenDynProz.Visible = True
                    txtArRenDynProz.Enabled = True
                End If

                lblRenteBis.Visible = False
                txtRenteBis.Visible = False
                txtRenteBis.Enabled = False
                lblFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Enabled = False

                If Ansicht = "D-RE" Then
                    lblGebDatPartner.Visible = True
                    txtGebDatPartner.Visible = True
                    txtGebDatPartner.Enabled = True

                Else
                    lblHrWertBeamte.Visible = True
                    txtHrWertBeamte.Visible = True
                    txtHrWertBeamte.Enabled = True

                    lblGebDatPartner.Visible = False
                    txtGebDatPartner.Visible = False
                    txtGebDatPartner.Enabled = False
                End If

                ' True for "D-RE" and "D-IN". For "D-IN" this undoes the civil-servant value that
                ' the Else branch above had just shown.
                If Not (Ansicht = "B-RE") And Not (Ansicht = "B-IN") Then
                    lblGebDatPartner.Visible = True
                    txtGebDatPartner.Visible = True
                    txtGebDatPartner.Enabled = True

                    lblHrWertBeamte.Visible = False
                    txtHrWertBeamte.Visible = False
                    txtHrWertBeamte.Enabled = False
                End If

                ' Only "B-RE" reaches the final Else, so it is the one view in this group without
                ' a start field.
                If Ansicht = "D-IN" Then
                    txtRenteAb.Visible = True
                    txtRenteAb.Enabled = True
                    lblRenteAb.Visible = True
                    txtHrWertBeamte.Visible = False
                    txtHrWertBeamte.Enabled = False
                    lblHrWertBeamte.Visible = False

                ElseIf Ansicht = "B-IN" Then
                    lblRenteAb.Visible = True
                    txtRenteAb.Visible = True
                    txtRenteAb.Enabled = True

                ElseIf Ansicht = "D-RE" Then
                    lblRenteAb.Visible = True
                    txtRenteAb.Visible = True
                    txtRenteAb.Enabled = True

                Else
                    lblRenteAb.Visible = False
                    txtRenteAb.Visible = False
                    txtRenteAb.Enabled = False
                End If

            ' Benefit views of this group hide every start, crediting and partner field. Only the
            ' number of payments, plus dynamics for "D" views, stays visible.
            Case "B-WI", "B-WB", "D-WI", "D-WB"

                lblAnzahlZahlungen.Visible = True
                txtAnzZahlungen.Visible = True
                txtAnzZahlungen.Enabled = True
                lblHrWertBeamte.Visible = False
                txtHrWertBeamte.Visible = False
                txtHrWertBeamte.Enabled = False

                lblRenteAb.Visible = False
                txtRenteAb.Visible = False
                txtRenteAb.Enabled = False
                lblAnrSVJahre.Visible = False
                txtAnrSVJahre.Visible = False
                txtAnrSVJahre.Enabled = False
                lblAnrSVProzent.Visible = False
                txtAnrSVProzent.Visible = False
                txtAnrSVProzent.Enabled = False

                If Ansicht.StartsWith("B") Then

                    lblArRenDynProz.Visible = False
                    txtArRenDynProz.Visible = False
                    txtArRenDynProz.Enabled = False

                Else

                    lblArRenDynProz.Visible = True
                    txtArRenDynProz.Visible = True
                    txtArRenDynProz.Enabled = True

                End If

                lblRenteBis.Visible = False
                txtRenteBis.Visible = False
                txtRenteBis.Enabled = False
                lblFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Enabled = False
                lblGebDatPartner.Visible = False
                txtGebDatPartner.Visible = False
                txtGebDatPartner.Enabled = False

            ' These two views are the only ones in this method that show the end-date field.
            Case "B-WA", "D-WA"

                lblAnzahlZahlungen.Visible = True
                txtAnzZahlungen.Visible = True
                txtAnzZahlungen.Enabled = True
                lblHrWertBeamte.Visible = False
                txtHrWertBeamte.Visible = False
                txtHrWertBeamte.Enabled = False
                lblRenteAb.Visible = False
                txtRenteAb.Visible = False
                txtRenteAb.Enabled = False
                lblAnrSVJahre.Visible = False
                txtAnrSVJahre.Visible = False
                txtAnrSVJahre.Enabled = False
                lblAnrSVProzent.Visible = False
                txtAnrSVProzent.Visible = False
                txtAnrSVProzent.Enabled = False

                If Ansicht.StartsWith("D") Then

                    lblArRenDynProz.Visible = True
                    txtArRenDynProz.Visible = True
                    txtArRenDynProz.Enabled = True

                Else

                    lblArRenDynProz.Visible = False
                    txtArRenDynProz.Visible = False
                    txtArRenDynProz.Enabled = False

                End If

                lblRenteBis.Visible = True
                txtRenteBis.Visible = True
                txtRenteBis.Enabled = True
                lblFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Visible = False
                cmbFinanzierungsBeginn.Enabled = False
                lblGebDatPartner.Visible = False
                txtGebDatPartner.Visible = False
                txtGebDatPartner.Enabled = False

            ' This view shows the most fields in this method: payments, start, financing start,
            ' partner birth date and dynamics all at once.
            Case "D-AK", "D-EAK"

                lblAnzahlZahlungen.Visible = True
                txtAnzZahlungen.Visible = True
                txtAnzZahlungen.Enabled = True
                lblHrWertBeamte.Visible = False
                txtHrWertBeamte.Visible = False
                txtHrWertBeamte.Enabled = False
                lblRenteAb.Visible = True
                txtRenteAb.Visible = True
                txtRenteAb.Enabled = True
                lblAnrSVJahre.Visible = False
                txtAnrSVJahre.Visible = False
                txtAnrSVJahre.Enabled = False
                lblAnrSVProzent.Visible = False
                txtAnrSVProzent.Visible = False
                txtAnrSVProzent.Enabled = False
                lblRenteBis.Visible = False
                txtRenteBis.Visible = False
                txtRenteBis.Enabled = False
                lblFinanzierungsBeginn.Visible = True
                cmbFinanzierungsBeginn.Visible = True
                cmbFinanzierungsBeginn.Enabled = True
                lblGebDatPartner.Visible = True
                txtGebDatPartner.Visible = True
                txtGebDatPartner.Enabled = True
                lblArRenDynProz.Visible = True
                txtArRenDynProz.Visible = True
                txtArRenDynProz.Enabled = True

        End Select

        ' setPosition decides placement from Enabled, not Visible, so every case must keep the two
        ' flags in step for a field to be packed correctly.
        setPosition()

        ' Setting TabIndex to Top makes the tab order follow the vertical order set by
        ' setPosition. Controls of the two columns in the same row get equal TabIndex values.
        For Each ctrl In tabAbweichungen.Controls
            ctrl.TabIndex = ctrl.Top
        Next

        Select Case Ansicht
            Case "D-AK", "D-EAK"

                ' Höhe and Top are 0 here, as noted at their declaration.
                konzeptAGAktiver(pnlHeight, pnlTop, Höhe, Top)

            Case Else
                ' All other views turn off both deviation checkboxes and remove the commitments
                ' tab. hideTab does nothing when that tab is already gone.
                chkAbwHBL.Enabled = False
                chkAbwStg.Enabled = False
                hideTab(tabAbwZusagen)
        End Select

        ' Runs last, after visibility, positions and tab order are final.
        execute(tabAbweichungen)


    End Sub

    ''' <summary>
    ''' Packs two columns of five input/label pairs from the top down. Each enabled pair moves into
    ''' the next free row of its column, and the columns keep their X coordinates.
    ''' </summary>
    Private Sub setPosition()
        Dim aC(4) As Control
        Dim aL(4) As Control
        Dim P1(5) As Point
        Dim P2(5) As Point

        ' The index in each array fixes a row's rank. txtPersonZinsFuss is never changed by
        ' buildPnlAbweichungen, so its Enabled state comes from elsewhere.
        aC(0) = txtPersonZinsFuss
        aC(1) = txtAnzZahlungen
        aC(2) = txtRenteAb
        aC(3) = txtArRenDynProz
        aC(4) = txtRenteBis

        aL(0) = lblPersonZins
        aL(1) = lblAnzahlZahlungen
        aL(2) = lblRenteAb
        aL(3) = lblArRenDynProz
        aL(4) = lblRenteBis


        Dim aC1(4) As Control
        Dim aL1(4) As Control
        Dim P11(5) As Point
        Dim P12(5) As Point
        Dim i As Integer
        Dim y As Integer

        ' Second column, packed independently of the first with the same row grid.
        aC1(0) = cmbFinanzierungsBeginn
        aC1(1) = txtGebDatPartner
        aC1(2) = txtHrWertBeamte
        aC1(3) = txtAnrSVJahre
        aC1(4) = txtAnrSVProzent

        aL1(0) = lblFinanzierungsBeginn
        aL1(1) = lblGebDatPartner
        aL1(2) = lblHrWertBeamte
        aL1(3) = lblAnrSVJahre
        aL1(4) = lblAnrSVProzent


        ' The row grid starts at Y=7 with a pitch of 27 pixels.
        Dim töp As Integer = 7

        ' These first loops reset the rows to their home slots at Y = 7, 34, 61, 88 and 115 and
        ' record those points as the target slots.
        For i = 0 To 4
            aC(i).Location = New Point(aC(i).Location.X, töp)
            P2(i) = aC(i).Location
            aL(i).Location = New Point(aL(i).Location.X, töp)
            P1(i) = aL(i).Location
            töp += 27
        Next
        töp = 7

        For i = 0 To 4
            aC1(i).Location = New Point(aC1(i).Location.X, töp)
            P11(i) = aC1(i).Location
            aL1(i).Location = New Point(aL1(i).Location.X, töp)
            P12(i) = aL1(i).Location
            töp += 27
        Next

        ' Packing example: with only aC(0), aC(2) and aC(4) enabled, txtRenteAb moves from 61 to
        ' 34 and txtRenteBis from 115 to 61. The disabled inputs stay in their home slots.
        y = 0
        For i = 0 To 4
            If aC(i).Enabled Then
                y += 1
                aC(i).Location = P2(y - 1)
                aL(i).Location = P1(y - 1)
            End If
        Next
        y = 0
        For i = 0 To 4
            If aC1(i).Enabled Then
                y += 1
                aC1(i).Location = P11(y - 1)
                aL1(i).Location = P12(y - 1)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Shows the part-time tab only for "B-AK" and "B-EAK" (and "B-AZ"). Every other view removes
    ''' it. pnlHeight and pnlTop are not read.
    ''' </summary>
    Private Sub buildPnlKuerzungsFaktor(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)


        If Ansicht = "B-AZ" Then Ansicht = "B-AK"

        If Ansicht = "B-AK" Or Ansicht = "B-EAK" Then
            addTab(tabTeilzeit)
        Else
            hideTab(tabTeilzeit)
        End If

    End Sub
    ''' <summary>
    ''' Removes the page only if it is present, so repeated calls change nothing further.
    ''' </summary>
    Private Sub hideTab(tab As TabPage)
        If tbcErweiterungen.TabPages.Contains(tab) Then
            tbcErweiterungen.TabPages.Remove(tab)
        End If

    End Sub


    ''' <summary>
    ''' Puts a removed page back near its home position. A page that is already shown is left as it
    ''' is.
    ''' </summary>
    Private Sub addTab(tab As TabPage)

        ' The target position is looked up by the page's Name.
        Dim index As Integer = tbcErweiterungenIndex(tab.Name)
        If Not tbcErweiterungen.TabPages.Contains(tab) Then
            ' If enough pages are present, the page is inserted at its index. Otherwise it is
            ' appended. Example: target index 3 with only 2 pages shown puts it at position 2.
            If tbcErweiterungen.TabCount > index Then

                insertTab(tbcErweiterungen, tab, index)

            Else
                tbcErweiterungen.TabPages.Add(tab)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stacks flwPnl under grpDienstverhältnis, or in its place when that group is hidden. It then
    ''' puts splData under flwPnl and stretches it to 3 pixels above the bottom of tabPerson.
    ''' </summary>
    Private Sub resizeGroupboxes()
        Dim Y, Y1 As Single

        ' Despite its name, Top holds the group's height.
        Dim Top As Integer = grpDienstverhältnis.Size.Height

        If grpDienstverhältnis.Visible Then
            ' Example: group at Y=10 with height 100 puts flwPnl at 110. A flwPnl height of 50
            ' then puts splData at 160, with height tabPerson.Height - 163.
            Y = grpDienstverhältnis.Location.Y + Top
            flwPnl.Location = New Point(flwPnl.Location.X, Y)
            Y = flwPnl.Location.Y + flwPnl.Size.Height
            splData.Location = New Point(splData.Location.X, Y)
            splData.Size = New Size(splData.Size.Width, tabPerson.Height - 3 - splData.Location.Y)
        Else
            ' The hidden group's top is reused so no empty gap is left above flwPnl.
            Y1 = grpDienstverhältnis.Location.Y
            flwPnl.Location = New Point(flwPnl.Location.X, Y1)
            Y1 = flwPnl.Location.Y + flwPnl.Size.Height
            splData.Location = New Point(splData.Location.X, Y1)
            splData.Size = New Size(splData.Size.Width, tabPerson.Height - 3 - splData.Location.Y)
        End If
    End Sub
    ''' <summary>
    ''' Inserts tb so that it ends up at position index. Pages from index onward are removed, tb is
    ''' added, and those pages are appended again in their old order.
    ''' </summary>
    Private Sub insertTab(tbc As TabControl, tb As TabPage, index As Integer)


        ' Positions at or past the end need no shifting, so the page is simply appended.
        If index >= tbc.TabPages.Count Then

            tbc.TabPages.Add(tb)

            Exit Sub

        End If


        ' The trailing pages are copied to a list first, because removing them while indexing
        ' TabPages would shift the remaining indices.
        Dim a As New List(Of TabPage)

        Dim i As Integer
        Dim m As TabPage


        For i = index To tbc.TabPages.Count - 1

            a.Add(tbc.TabPages(i))

        Next

        For Each m In a

            tbc.TabPages.Remove(m)

        Next


        ' Example: pages A B C D with index 1 becomes A, then tb, then B C D again.
        tbc.TabPages.Add(tb)


        For Each m In a

            tbc.TabPages.Add(m)

        Next

    End Sub
    ''' <summary>
    ''' Picks the salary group for a view code. Civil-servant views get grpBezuegeBeamte, the "RE",
    ''' "IN", "WI", "WA" and "WB" views get grpBezuege with a single row or several rows, and every
    ''' other code gets grpVersorgungsLeistungen. Rows are aligned to the main entry rows
    ''' (txtArWert, chkIrJN, chkHrJN, chkStgJN), and the group is shortened to its last row.
    ''' </summary>
    Private Sub buildPnlBezuege(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)


        ' Puts both pension labels on the row of txtArWert before any case uses them.
        lblBezArWertEUR.Top = txtArWert.Top
        lblBezArWert.Top = txtArWert.Top

        ' Restores the civil-servant value field each time this method runs, whatever
        ' buildPnlAbweichungen set before.
        txtHrWertBeamte.Visible = True
        txtHrWertBeamte.Enabled = True
        lblHrWertBeamte.Visible = True

        If Ansicht = "B-AZ" Then Ansicht = "B-AK"
        Select Case Ansicht
            ' The civil-servant group is brought to the front and shown alone, with all single-row
            ' controls of grpBezuege hidden.
            Case "B-AK", "B-EAK"
                grpBezuegeBeamte.BringToFront()
                grpBezuegeBeamte.Visible = True
                grpBezuege.Visible = False
                grpVersorgungsLeistungen.Visible = False

                txtBezIrWert.Visible = False
                chkBezRenteAb.Visible = False
                txtBezRenteAb.Visible = False
                chkBezIrJN.Visible = False
                lblBezWertEUR.Visible = False
                lblBezArWertEUR.Visible = False
                lblBezArWert.Visible = False
                chkBezHrJN.Visible = False
                chkBezStgJN.Visible = False
                txtBezHrWert.Visible = False
                txtBezStgWert.Visible = False
                cmbBezHrWertArt.Visible = False
                cmbBezStgWertArt.Visible = False
                txtBezArWert.Visible = False

            ' One value row. Its label text tells the retirement variant from the invalidity one.
            Case "B-RE", "B-IN"

                grpBezuege.Visible = True
                grpBezuegeBeamte.Visible = False
                grpVersorgungsLeistungen.Visible = False

                txtBezArWert.Top = txtArWert.Top
                grpBezuege.Text = "Bezüge"

                If Ansicht = "B-RE" Then
                    lblBezArWert.Text = "Versorgungsleistung (AR)"
                Else
                    lblBezArWert.Text = "Invalidenleistung (IR)"
                End If
                ' The label takes over the position and width of the hidden start checkbox.
                lblBezArWert.Left = chkBezRenteAb.Left
                lblBezArWert.Width = chkBezRenteAb.Width

                lblBezArWert.Visible = True
                txtBezIrWert.Visible = False
                chkBezRenteAb.Visible = False
                txtBezRenteAb.Visible = False
                chkBezIrJN.Visible = False
                lblBezWertEUR.Visible = False
                lblBezArWertEUR.Top = txtArWert.Top
                lblBezArWertEUR.Visible = True
                chkBezHrJN.Visible = False
                chkBezStgJN.Visible = False
                txtBezHrWert.Visible = False
                txtBezStgWert.Visible = False
                cmbBezHrWertArt.Visible = False
                cmbBezStgWertArt.Visible = False
                txtBezArWert.Visible = True
                ' Group height is the label row plus 29 pixels, so only that one row shows.
                grpBezuege.Height = lblBezArWert.Top + 29

            ' Widow views reuse the surviving-dependant value box, moved up to the txtArWert row.
            Case "B-WI", "D-WI"

                grpBezuegeBeamte.Visible = False
                grpVersorgungsLeistungen.Visible = False
                grpBezuege.Visible = True
                grpBezuege.Text = "Bezüge"

                txtBezHrWert.Top = txtArWert.Top

                lblBezArWert.Text = "Witwen / Witwerrente (HR)"
                lblBezArWert.Left = chkBezRenteAb.Left
                lblBezArWert.Width = chkBezRenteAb.Width

                lblBezArWert.Visible = True


                txtBezIrWert.Visible = False
                chkBezRenteAb.Visible = False
                txtBezRenteAb.Visible = False
                chkBezIrJN.Visible = False
                lblBezWertEUR.Visible = False

                chkBezHrJN.Visible = False
                chkBezStgJN.Visible = False
                txtBezHrWert.Visible = True
                txtBezStgWert.Visible = False
                cmbBezHrWertArt.Visible = False
                cmbBezStgWertArt.Visible = False
                txtBezArWert.Visible = False
                grpBezuege.Height = lblBezArWert.Top + 29

            ' Orphan views use the same single-row layout as the widow views, with a different
            ' label.
            Case "B-WA", "B-WB", "D-WA", "D-WB"

                grpBezuegeBeamte.Visible = False
                grpBezuege.Visible = True
                grpVersorgungsLeistungen.Visible = False

                txtBezHrWert.Top = txtArWert.Top

                grpBezuege.Text = "Bezüge"

                lblBezArWert.Text = "Waisenrente (HR)"
                lblBezArWert.Left = chkBezRenteAb.Left
                lblBezArWert.Width = chkBezRenteAb.Width

                lblBezArWert.Visible = True
                txtBezIrWert.Visible = False
                chkBezRenteAb.Visible = False
                txtBezRenteAb.Visible = False
                chkBezIrJN.Visible = False
                lblBezWertEUR.Visible = False

                chkBezHrJN.Visible = False
                chkBezStgJN.Visible = False
                txtBezHrWert.Visible = True
                txtBezStgWert.Visible = False
                cmbBezHrWertArt.Visible = False
                cmbBezStgWertArt.Visible = False
                txtBezArWert.Visible = False
                grpBezuege.Height = lblBezArWert.Top + 29

            ' The dependant and increase rows move up one slot onto the invalidity and dependant
            ' rows of the main entry, since the invalidity row is hidden here.
            Case "D-RE"

                grpBezuegeBeamte.Visible = False
                grpBezuege.Visible = True
                grpVersorgungsLeistungen.Visible = False
                grpBezuege.Text = "Bezüge"

                lblBezArWert.Text = "Rentenleistung (AR)"
                lblBezArWert.Left = chkBezRenteAb.Left
                lblBezArWert.Width = chkBezRenteAb.Width

                lblBezArWertEUR.Visible = True
                chkBezHrJN.Top = chkIrJN.Top
                txtBezHrWert.Top = chkIrJN.Top
                cmbBezHrWertArt.Top = chkIrJN.Top

                chkBezStgJN.Top = chkHrJN.Top
                txtBezStgWert.Top = chkHrJN.Top
                cmbBezStgWertArt.Top = chkHrJN.Top

                txtBezArWert.Top = txtArWert.Top
                lblBezArWert.Visible = True
                txtBezIrWert.Visible = False
                chkBezRenteAb.Visible = False
                txtBezRenteAb.Visible = False
                chkBezIrJN.Visible = False
                lblBezWertEUR.Visible = False
                chkBezHrJN.Visible = True
                chkBezStgJN.Visible = True
                txtBezHrWert.Visible = True
                txtBezStgWert.Visible = True
                cmbBezHrWertArt.Visible = True
                cmbBezStgWertArt.Visible = True
                txtBezArWert.Visible = True
                ' The group ends 29 pixels below the last visible row, the increase row.
                grpBezuege.Height = txtBezStgWert.Top + 29

            ' Full layout: start, invalidity, dependant and increase rows, each on the top of its
            ' matching main entry control. The pension label gives way to the start checkbox.
            Case "D-IN"

                grpBezuege.Visible = True
                grpBezuegeBeamte.Visible = False
                grpVersorgungsLeistungen.Visible = False

                grpBezuege.Text = "Bezüge"

                txtBezArWert.Top = txtArWert.Top
                chkBezRenteAb.Top = txtArWert.Top
                txtBezRenteAb.Top = txtArWert.Top

                chkBezIrJN.Top = chkIrJN.Top
                txtBezIrWert.Top = chkIrJN.Top
                lblBezWertEUR.Top = chkIrJN.Top

                chkBezHrJN.Top = chkHrJN.Top
                txtBezHrWert.Top = chkHrJN.Top
                cmbBezHrWertArt.Top = chkHrJN.Top

                chkBezStgJN.Top = chkStgJN.Top
                txtBezStgWert.Top = chkStgJN.Top
                cmbBezStgWertArt.Top = chkStgJN.Top

                lblBezArWert.Visible = False
                chkBezRenteAb.Visible = True
                txtBezRenteAb.Visible = True
                chkBezIrJN.Visible = True
                txtBezIrWert.Visible = True
                lblBezWertEUR.Visible = True
                chkBezHrJN.Visible = True
                chkBezStgJN.Visible = True
                txtBezHrWert.Visible = True
                txtBezStgWert.Visible = True
                cmbBezHrWertArt.Visible = True
                cmbBezStgWertArt.Visible = True
                txtBezArWert.Visible = True
                grpBezuege.Height = txtBezStgWert.Top + 29

            ' Covers "K" views, "D-AK", "D-EAK" and unknown codes. Only grpVersorgungsLeistungen
            ' is shown.
            Case Else
                grpBezuege.Visible = False
                grpBezuegeBeamte.Visible = False

                grpVersorgungsLeistungen.Visible = True

                chkBezHrJN.Visible = False
                chkBezStgJN.Visible = False
                txtBezHrWert.Visible = False
                txtBezStgWert.Visible = False
                cmbBezHrWertArt.Visible = False
                cmbBezStgWertArt.Visible = False
                txtBezArWert.Visible = False

        End Select

    End Sub


    ''' <summary>
    ''' Returns the MandantName of the first row of the "Mandant" table, or "" when the value cannot
    ''' be read.
    ''' </summary>
    Private Function getMandantNrFromActPerson() As String
        Try
            ' A database null also comes back as "", because DBNull.ToString returns an empty
            ' string.
            Return mdsPersonen.DataTable("Mandant").Rows(0).Item("MandantName").ToString
        Catch ex As Exception
            ' Any exception, such as an empty table or a missing table or column, yields ""
            ' instead of being passed up.
            Return ""
        End Try

    End Function

End Class
