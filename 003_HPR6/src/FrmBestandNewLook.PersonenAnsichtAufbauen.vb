' Rebuilds the person-data screen to match a view code derived from the selected Versorgungsart
' and Personengruppe, such as "D-IN" or "K-AK". buildPersonenDatenAnsicht is the entry point. It
' skips the work when the view has not changed, and applies the ATZ-only or Jubi-only layout when
' one of those project flags is set. Otherwise it runs the build helpers in a fixed order, with
' positions chosen per view code. The helpers mostly switch visibility, captions and positions of
' existing controls and turn tab pages on or off through hideModules; buildPnlATZ also creates a
' fresh frmATZ and hosts its panel. Order matters, because buildPnlOption runs after buildPnlATZ
' and decides the Altersteilzeit tab last.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Class FrmBestandNewLook
	Inherits System.Windows.Forms.Form

    Private Sub buildPersonenDatenAnsicht()
		Dim Ansicht As String = ""

		' While ansichtNicht is set, the screen is left exactly as it is.
		If ansichtNicht Then
			Exit Sub
		End If

		Try
            Ansicht = frmBestandFunc.getVersorgungsArt(cmbVersorgungsart.Text, _
                                                       cmbPersonenGruppe.Text)
            ' An empty code means the combo selection maps to no view. An equal code means the
            ' layout already fits. aktAnsicht is stored before any building starts, so a failed
            ' build still leaves the new code recorded, and the same selection returns here on the
            ' next call.
            If Ansicht.Length = 0 Then
                Exit Sub
            ElseIf Ansicht = aktAnsicht Then
                'Nichts machen
                Exit Sub
            Else
                aktAnsicht = Ansicht
            End If


			Dim kopfWidth As Integer
			Dim KopfTop As Integer

			' The ATZ-only hiding runs only while tabPersonenDaten holds no control keyed
			' "pnlAtz", because the keyed Controls lookup yields Nothing when the key is absent.
			If glob_NurAtz Then        'Es soll nur ATZ vorhanden sein

				kopfWidth = gbPersonendaten.Width

				If tabPersonenDaten.Controls("pnlAtz") Is Nothing Then
					Me.gbDienstverhaeltnis.Visible = False
					Me.gbVersorgungsart.Visible = False
					Me.gbBezuege.Visible = False
					Me.hideModules(tbcModules, Me.tabTeilzeit, False)
                    Me.hideModules(tbcModules, Me.tabJubiDaten, False)
                    hideModules(tbcModules, Me.tabBeamtenVektor, False)
                    hideModules(tbcModules, Me.tabBeihilfeDaten, False)
                    Me.gbBezuegeBeamten.Visible = False
                    Me.gbBezuege.Text = "Bezüge"
                    Me.gbBezuegeDynamik.Visible = False

                    '////////////////////////////////////////////////////////////////////
                    '/ Variablen Werte, je nach Ansicht
                    kopfWidth = gbPersonendaten.Width

					Me.gbBezuegeAbw.Visible = False
					Me.gbVersorgungsart.Text = "Altersteilzeit"
					Me.gbAbweichungen.Visible = False

					Dim c As Control
					' Each child of pnlAbweichungen is hidden one by one, besides the group box
					' itself.
					For Each c In Me.pnlAbweichungen.Controls
						c.Visible = False
                    Next

                    lblRenteAb.Visible = True
                    txtRenteAb.Visible = True
                    txtRenteAb.Left = 140
                    lblRenteAb.Left = 35
                End If
            Else
                ' On leaving ATZ-only mode while pnlAtz is still on the tab, gbBezuegeAbw is shown
                ' again and backFromNurATZ restores the rest.
                If Not (tabPersonenDaten.Controls("pnlAtz") Is Nothing) Then
                    gbBezuegeAbw.Visible = True

                    backFromNurATZ()
                End If
            End If


            ' This check is independent of the ATZ-only block. With both flags set both blocks
            ' run, and the normal build below is skipped.
            If glob_NurJubi Then 'Nur Projekt Jubi
                kopfWidth = gbPersonendaten.Width
                Me.gbDienstverhaeltnis.Visible = False
                Me.gbVersorgungsart.Visible = False
                Me.gbBezuege.Visible = False
                Me.hideModules(tbcModules, Me.tabJubiDaten, False)
                hideModules(tbcModules, Me.tabTeilzeit, False)
                Me.hideModules(tbcModules, Me.tabBeamtenVektor, False)
                hideModules(tbcModules, Me.tabBeihilfeDaten, False)
                Me.gbBezuegeBeamten.Visible = False
                Me.gbBezuege.Text = "Bezüge"
                Me.gbBezuegeDynamik.Visible = False

                '////////////////////////////////////////////////////////////////////
                '/ Variablen Werte, je nach Ansicht
                kopfWidth = gbPersonendaten.Width

                Me.gbAbweichungen.Visible = False
                lblRenteAb.Visible = True
                txtRenteAb.Visible = True
                txtRenteAb.Left = 140
                lblRenteAb.Left = 35
            End If

			' Normal path: the Dienstverhältnis and Versorgungsart panels are built first, then
			' DoEvents lets the form repaint before the position-dependent builders run.
			If Not (glob_NurAtz Or glob_NurJubi) Then   'Kein Projekt
				Call buildPnlDienstVerhältnis(Ansicht)
                Call buildPnlVersorgungsArt(Ansicht)
                Application.DoEvents()

                '////////////////////////////////////////////////////////////////////
                '/ Variablen Werte, je nach Ansicht
                kopfWidth = gbPersonendaten.Width

                Dim lblTop As Integer
                Dim pnlTop As Integer
                Dim pnlHeight As Integer

                ' Each row steps 20 pixels further down. KopfTop is always pnlTop + 84. For
                ' "D-IN": lblTop 135, pnlTop 265, KopfTop 349, pnlHeight 124. The K views and Case
                ' Else use pnlHeight 163, and their pnlTop sits 169 below lblTop instead of 130,
                ' absorbing the 39 extra pixels.
                Select Case Ansicht
                    Case "B-WI", "B-WB"
                        lblTop = 75
                        pnlTop = 205
                        KopfTop = 289
                        pnlHeight = 124
                    Case "D-WB", "D-WI", "B-WA"
                        lblTop = 95
                        pnlTop = 225
                        KopfTop = 309
                        pnlHeight = 124
                    Case "B-RE", "D-WA", "B-IN"
                        lblTop = 115
                        pnlTop = 245
                        KopfTop = 329
                        pnlHeight = 124
                    Case "D-IN", "D-RE"
                        lblTop = 135
                        pnlTop = 265
                        KopfTop = 349
                        pnlHeight = 124
                    Case "K-AK", "K-EAK"
                        lblTop = 155
                        pnlTop = 324
                        KopfTop = 408
                        pnlHeight = 163
                    Case Else
                        lblTop = 175
                        pnlTop = 344
                        KopfTop = 428
                        pnlHeight = 163
                End Select

                ' All four panel builders and buildTabJubi get the same lblTop and pnlHeight pair.
                ' buildPnlVektor and buildPnlOption get pnlTop instead.
                Me.buildPnlBezuege(Ansicht, lblTop, pnlHeight)
				Me.buildPnlVersorgung(Ansicht, lblTop, pnlHeight)
				Me.buildPnlKuerzungsFaktor(Ansicht, lblTop, pnlHeight)
				Me.buildPnlAbweichungen(Ansicht, lblTop, pnlHeight)
                Me.buildTabJubi(Ansicht, lblTop, pnlHeight)
                ' buildPnlATZ must come before buildPnlOption, which makes the final decision on
                ' the Altersteilzeit tab for most views.
                Me.buildPnlATZ()
                Application.DoEvents()
                Me.buildPnlVektor(Ansicht, kopfWidth, pnlTop)
                Me.buildPnlOption(Ansicht, pnlTop)
            End If
            Application.DoEvents()
        Catch ex As Exception

        End Try
        ' Any exception from the steps above is dropped by the empty Catch. This DoEvents still
        ' lets pending repaint messages run, so a partly built screen is drawn.
        Application.DoEvents()
    End Sub
    Private Sub buildPnlATZ()
        If glob_atz Then 'Projekt Altersteilzeit
            Me.hideModules(Me.tbcModules, Me.tabAltersteilzeit, True)

            ' An old ATZ panel still hosted on the tab is removed and disposed together with its
            ' frmATZ before a new one is made, so only one ATZ panel lives on the tab.
            If Not (Me.lofFrmATZ Is Nothing) Then
                If Me.lofFrmATZ.pnlAtz.Parent Is Me.tabAltersteilzeit Then
                    Me.tabAltersteilzeit.Controls.Remove(Me.lofFrmATZ.pnlAtz)
                    Me.lofFrmATZ.pnlAtz.Dispose()
                    Me.lofFrmATZ.Dispose()
                End If
            End If
            Me.lofFrmATZ = New frmATZ
            Me.tabAltersteilzeit.Controls.Add(Me.lofFrmATZ.pnlAtz)
            ' The panel starts 30 pixels down and fills the rest of the tab. For a tab 400 high it
            ' spans y 30 to 400 at height 370. Anchoring on all four sides keeps that gap as the
            ' tab resizes.
            Me.lofFrmATZ.pnlAtz.Location = New Point(0, 30)
            Me.lofFrmATZ.pnlAtz.Width = Me.tabAltersteilzeit.Width
            Me.lofFrmATZ.pnlAtz.Height = Me.tabAltersteilzeit.Height - 30
            Me.lofFrmATZ.pnlAtz.Anchor = AnchorStyles.Bottom Or _
                                         AnchorStyles.Left Or _
                                         AnchorStyles.Right Or _
                                         AnchorStyles.Top

        Else
            ' Without the Altersteilzeit project, no frmATZ is created and the tab is turned off.
            Me.hideModules(Me.tbcModules, Me.tabAltersteilzeit, False)

        End If
    End Sub
    Private Sub buildTabJubi(ByVal Ansicht As String, _
                                    ByVal width As Integer, _
                                    ByVal pnlTop As Integer)
        ' Not binds only to glob_Jubilaeum. Because VB's Or does not short-circuit, getSysPar is
        ' called on every pass. The tab is off when the project is absent or JubiAllg equals "I",
        ' with "N" as the default.
        If Not glob_Jubilaeum Or sysparFNC.getSysPar("JubiAllg", "N") = "I" Then
            hideModules(Me.tbcModules, Me.tabJubiDaten, False)
        Else
            hideModules(Me.tbcModules, Me.tabJubiDaten, True)
        End If
    End Sub
    Private Sub buildPnlVektor(ByVal Ansicht As String, ByVal width As Integer, ByVal pnlTop As Integer)
        ' Ansicht is passed ByVal, so this remap affects only this method. "B-AZ" gets the same
        ' Beamtenvektor tab as "B-AK".
        If Ansicht = "B-AZ" Then
            Ansicht = "B-AK"
        End If

        Select Case Ansicht
            Case "B-AK", "B-EAK"
                hideModules(Me.tbcModules, Me.tabBeamtenVektor, True)
            Case Else
                hideModules(Me.tbcModules, Me.tabBeamtenVektor, False)
        End Select
    End Sub
    Private Sub buildPnlVersorgung(ByVal Ansicht As String, ByVal pnlHeight As Integer, ByVal pnlTop As Integer)
        ' "B-AK" falls into Case Else below, so the remap matters for the Jubi start fields.
        ' "B-AZ".EndsWith("-AK") is False, but after the remap it is True.
        If Ansicht = "B-AZ" Then
            Ansicht = "B-AK"
        End If

        Select Case Ansicht
            ' Pension wording. All survivor-pension value fields, buttons and type combos are
            ' shown for the D annuity views.
            Case "D-AK", "D-EAK"
                Me.chkArJN.Text = "Altersrente"
                Me.gbBezuegeDynamik.Text = "Zugesagte Versorgungsleistung"
                Me.gbBezuegeDynamik.Visible = True
                Me.chkStgJN.Visible = True
                Me.txtStgWert.Visible = True
                Me.btnSterbeGeld.Visible = True
                Me.cmbStgWertArt.Visible = True
                Me.chkVwJN.Visible = True
                Me.txtVwWert.Visible = True
                Me.cmbVermoegensWert.Visible = True
                Me.chkIrJN.Text = "Invalidenrente"
                Me.chkIrAbgekuerzt.Text = "abgekürzt"
                Me.chkIrAbgekuerzt.Visible = True
                Me.chkAbwHBL.Visible = True
                Me.chkHrJN.Text = "Hinterbliebenenrente"
                Me.chkStgJN.Text = "Sterbegeld"
                Me.txtArhWert.Visible = True
                Me.txtIrhWert.Visible = True
                Me.btnAltersHinterBliebenenRente.Visible = True
                Me.btnInvalidenHinterbliebenenRente.Visible = True
                Me.cmbArhWertArt.Visible = True
                Me.cmbIrhWertArt.Visible = True

            ' Capital wording. The survivor-pension rows are hidden, and the survivor row is moved
            ' to top 61 and the invalidity row to top 39. The D branch sets no Top values, so
            ' these positions remain after a later switch to a D view.
            Case "K-AK", "K-EAK"
                Me.gbBezuegeDynamik.Text = "Zugesagte Kapitalleistung"
                Me.chkArJN.Text = "Kapitalleistung"
                Me.chkAbwHBL.Visible = False
                Me.chkIrJN.Text = "Kapitalleistung bei Invalidität"
                Me.chkIrAbgekuerzt.Visible = False
                Me.chkAbwHBL.Visible = False
                Me.chkHrJN.Text = "Todesfallleistung als Aktiver"
                Me.chkStgJN.Text = "Todesfallleistung als Invalide"
                Me.chkStgJN.Visible = True
                Me.txtStgWert.Visible = True
                Me.btnSterbeGeld.Visible = True
                Me.cmbStgWertArt.Visible = True
                Me.txtArhWert.Visible = False
                Me.txtIrhWert.Visible = False
                Me.btnAltersHinterBliebenenRente.Visible = False
                Me.btnInvalidenHinterbliebenenRente.Visible = False
                Me.cmbArhWertArt.Visible = False
                Me.cmbIrhWertArt.Visible = False
                Me.btnHinterbliebenenRente.Top = 61
                Me.txtHrWert.Top = 61
                Me.cmbHrWertArt.Top = 61
                Me.chkHrJN.Top = 61

                Me.btnInvalidenRente.Top = 39
                Me.cmbIrWertArt.Top = 39
                Me.txtIrWert.Top = 39
                Me.chkIrJN.Top = 39

                Me.gbBezuegeDynamik.Visible = True
            Case Else
                Me.gbBezuegeDynamik.Visible = False
        End Select

        ' The Jubi start field and its label show only when glob_JubilaeumAb is set and the view,
        ' after remap, ends in "-AK".
        Me.txtJubiStart.Visible = (glob_JubilaeumAb And Ansicht.EndsWith("-AK"))
        Me.lblJubiAb.Visible = (glob_JubilaeumAb And Ansicht.EndsWith("-AK"))

    End Sub
    Private Sub buildPnlVersorgungsArt(ByVal Ansicht As String)
        ' The empty Then branch leaves chkAbgangAusBv as it was for "B-EAK". Every other view
        ' hides it.
        If Ansicht = "B-EAK" Then
        Else
            Me.chkAbgangAusBv.Visible = False
        End If

        ' The Altersgeld checkbox follows glob_beamt for D views only and is hidden for all
        ' others.
        If Ansicht.StartsWith("D-") Then
            Me.chkisAltersgeld.Visible = glob_beamt
        Else
            Me.chkisAltersgeld.Visible = False
        End If

    End Sub
    Private Sub handleBAZ()

        ' pnlBAZ is visible only for the exact combo texts "Beamtenversorgung" with "Aktive(r)",
        ' and then only when glob_beamt is set.
        If Me.cmbVersorgungsart.Text = "Beamtenversorgung" Then
            If Me.cmbPersonenGruppe.Text = "Aktive(r)" Then
                Me.pnlBAZ.Visible = glob_beamt
            Else
                Me.pnlBAZ.Visible = False
            End If
        Else
            Me.pnlBAZ.Visible = False
        End If

    End Sub
    Private Sub buildPnlOption(ByVal Ansicht As String, ByVal pnlTop As Integer)

        ' The remap gives "B-AZ" the same Beihilfe amounts as "B-AK", both V and P.
        If Ansicht = "B-AZ" Then
            Ansicht = "B-AK"
        End If

        Select Case Ansicht
            ' K views and EAK views turn the Beihilfe tab off and return early, which skips the
            ' Altersteilzeit decision below.
            Case "K-AK", "K-EAK"
                Me.hideModules(Me.tbcModules, Me.tabBeihilfeDaten, False)
                Exit Sub
            Case "B-EAK", "D-EAK"
                Me.hideModules(Me.tbcModules, Me.tabBeihilfeDaten, False)
                Exit Sub
            Case "B-AK", "D-AK"
                Me.chkBeihilfeVBetrag.Visible = True
                Me.txtBeihilfeVBetrag.Visible = True
                Me.chkBeihilfePBetrag.Visible = True
                Me.txtBeihilfePBetrag.Visible = True
            Case "B-RE", "D-RE", "D-IN", "B-IN"
                Me.chkBeihilfeVBetrag.Visible = True
                Me.txtBeihilfeVBetrag.Visible = True
                Me.chkBeihilfePBetrag.Visible = True
                Me.txtBeihilfePBetrag.Visible = True
            ' The widow, widower and orphan views (WI, WB, WA) show only the V amount and hide the
            ' P amount.
            Case "B-WI", "D-WI"
                Me.chkBeihilfeVBetrag.Visible = True
                Me.txtBeihilfeVBetrag.Visible = True
                Me.chkBeihilfePBetrag.Visible = False
                Me.txtBeihilfePBetrag.Visible = False
            Case "B-WB", "D-WB"
                Me.chkBeihilfeVBetrag.Visible = True
                Me.txtBeihilfeVBetrag.Visible = True
                Me.chkBeihilfePBetrag.Visible = False
                Me.txtBeihilfePBetrag.Visible = False
            Case "B-WA", "D-WA"
                Me.chkBeihilfeVBetrag.Visible = True
                Me.txtBeihilfeVBetrag.Visible = True
                Me.chkBeihilfePBetrag.Visible = False
                Me.txtBeihilfePBetrag.Visible = False
            ' Unlisted views keep their previous amount-field visibility but still continue to the
            ' tab steps below.
            Case Else
        End Select

        ' This runs after buildPnlATZ, so for every view that reaches it, the Altersteilzeit tab
        ' is shown only when glob_atz is set and the view ends in "-AK". The K- and EAK cases
        ' return above and keep buildPnlATZ's choice.
        If glob_atz And Ansicht.EndsWith("-AK") Then
            Me.hideModules(Me.tbcModules, Me.tabAltersteilzeit, True)
        Else
            Me.hideModules(Me.tbcModules, Me.tabAltersteilzeit, False)
        End If
        ' The Beihilfe tab is turned on for every view that did not return early, including Case
        ' Else.
        Me.hideModules(Me.tbcModules, Me.tabBeihilfeDaten, True)

    End Sub

End Class
