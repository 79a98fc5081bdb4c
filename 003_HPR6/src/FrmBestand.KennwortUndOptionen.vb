Partial Friend Class FrmBestand
	Inherits System.Windows.Forms.Form
	
#Region "Kopie Lizenz Seite General"

	''' <summary>
	''' Removes the DB account, then checks the licence. On success it rebuilds the result grid and
	''' the start screen behind a wait screen, then either opens the demo info window or warns that
	''' no mortality table is present. On failure it only re-adds the account.
	''' </summary>
	Private Sub btnLicenceOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLicenceOk.Click

		Try
			' The account is removed before checkLicence and added back only when the check fails.
			' A passing check leaves it removed.
			StartModul.removeMyDbAccount()
			If checkLicence() Then
				' glob_break stays False while the rebuild runs and is set back to True at the end
				' on every path.
				glob_break = False
				ScreenWait(True, "")
				' Both buttons are disabled while the rebuild runs, so neither can be clicked
				' again until it finishes.
				btnLicenceCancel.Enabled = False
				btnLicenceOk.Enabled = False

				Try
                    resetGrdErgebnis()
					buildStartScreen()


					' A demo licence opens a new FrmHprInfo without blocking and keeps it in
					' locFrmInfo.
					If isDemoLizenz Then
						locFrmInfo = New FrmHprInfo
                        locFrmInfo.Show()
                    Else
                        ' The warning appears only when globRT2018G, globRT2005G and globRT98Tafel
                        ' are all False. Any one set flag suppresses it.
                        If Not globRT2018G Then
                            If Not globRT2005G Then
                                If Not globRT98Tafel Then
                                    If Not globRT2005G Then
                                        MsgBox("Fehler: keine Richttafel gefunden", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                                    End If
                                End If
                            End If
                        End If
                    End If
				Catch ex As Exception
				End Try
				' These lines sit after the inner Try, so the buttons are re-enabled even when the
				' rebuild throws and the error is swallowed.
				btnLicenceCancel.Enabled = True
				btnLicenceOk.Enabled = True
			Else
				StartModul.addMyDbAccount()
			End If

		Catch ex As Exception

		End Try
		' This runs on every path, also after a swallowed exception, so the wait screen is always
		' hidden.
		glob_break = True
		ScreenWait(False, "")
	End Sub

	Private Sub btnLicenceCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLicenceCancel.Click
        'restore
        abbrechen()

    End Sub
#End Region

#Region "Kennwortverwaltung"
    ''' <summary>
    ''' Checks the startup password entry in one of two modes: user passwords through
    ''' readBenutzerBerechtigungen, or the single database password. In both modes a short numeric
    ''' PIN is the fallback. On success a remote run calculates and ends the process, and any other
    ''' run builds the start screen. Each rejection jumps to BADKENNWORT.
    ''' </summary>
    Private Sub saveKennwortEingabe()

        Dim neuesKennwort As String
        ' Static, so the count of failed attempts survives between clicks on this form instance.
        Static count As Integer
        Dim neuerBenutzername As String

        ' The checks use the trimmed entries, but the user name stored on success is the untrimmed
        ' box text.
        neuesKennwort = txtKennWort.Text.Trim
        neuerBenutzername = txtKennWortName.Text.Trim
        ' An empty entry shows the prompt and then falls past End If into BADKENNWORT, so it also
        ' counts as a failed attempt and clears the box.
        If neuesKennwort.Length = 0 Then
            MsgBox("Sie wollen eine Datenbank öffnen die mit einem Kennwort gesichert ist." & vbNewLine & _
                   "Bitte geben Sie das von Ihnen vergebene Kennwort ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtKennWort.Focus()
        Else
            'If OK
            If HPRSettings.isBenutzerKennwortAktiv Then
                ' A valid name and password pair sets kennwortEingabeOk and records the logged-in
                ' user.
                If HPRSettings.readBenutzerBerechtigungen(neuerBenutzername, neuesKennwort) Then
                    kennwortEingabeOk = True
                    HPRSettings.angemeldeterBenutzer = txtKennWortName.Text
                Else

                    ' PIN fallback: the entry must be numeric and at most 4 characters. "1234" is
                    ' compared as 1234 with HPRSettings.pin, while "12345" or "abcd" is rejected
                    ' without a PIN check.
                    If IsNumeric(neuesKennwort) And neuesKennwort.Length < 5 Then
                        ' A PIN login in user mode sets kennwortEingabeOk but leaves
                        ' angemeldeterBenutzer unchanged.
                        If HPRSettings.pin = CInt(neuesKennwort) Then
                            kennwortEingabeOk = True
                        Else
                            MsgBox("Falsches Kennwort/PIN eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                            GoTo BADKENNWORT
                        End If
                    Else
                        MsgBox("Falsches Kennwort eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        GoTo BADKENNWORT
                    End If
                End If
            Else

                ' Database-password mode: an exact match with the stored password passes straight
                ' to the success code below.
                If neuesKennwort <> HPRSettings.datenBankKennWort Then

                    If IsNumeric(neuesKennwort) And neuesKennwort.Length < 5 Then
                        If HPRSettings.pin = CInt(neuesKennwort) Then
                            ' A matching PIN clears the stored database password, which removes
                            ' the protection, and the login then continues as successful.
                            HPRSettings.datenBankKennWort = ""
                            MsgBox("Das Kennwort wurde deaktiviert. Die Datenbank ist nicht mehr geschützt!", MsgBoxStyle.Exclamation)
                        Else
                            MsgBox("Falsches Kennwort/PIN eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                            GoTo BADKENNWORT
                        End If


                    Else
                        MsgBox("Das Kennwort stimmt nicht mit dem der Datenbank überein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        GoTo BADKENNWORT
                    End If
                End If
                ' Reached both by a matching database password and by the PIN path.
                kennwortEingabeOk = True
            End If

            ' A remote run builds its own start screen, calculates and closes the form. End then
            ' terminates the process whether or not the calculation threw.
            If isRemote Then
                Try
                    buildStartScreenRemote()
                    remoteBerechnen()
                    Me.Close()
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End Try
                End
            Else
                buildStartScreen()
            End If
            ' Exit Sub keeps the success path from falling into BADKENNWORT.
            Exit Sub

        End If

' The shared rejection target for every wrong password, wrong PIN and empty entry.
BADKENNWORT:
        count += 1
        txtKennWort.Focus()
        txtKennWort.Clear()
        ' The first two failures set count to 1 and 2 and clear the box for another try. The third
        ' sets it to 3, closes the form and ends the program.
        If count > 2 Then Me.Close() : End

    End Sub

    Private Sub btnKennwortEingabeOk_Click(sender As System.Object, e As System.EventArgs) Handles btnKennwortEingabeOk.Click
        saveKennwortEingabe()

    End Sub

    Private Sub btnKennwortEingabeAbbruch_Click(sender As System.Object, e As System.EventArgs) Handles btnKennwortEingabeAbbruch.Click
        'restore
        abbrechen()

    End Sub

    ''' <summary>
    ''' Changes a password and returns True only once the new one has been stored. User-password
    ''' mode and non-Access servers take the first branch. Plain Access databases take the
    ''' database-password branch, where an empty new password removes the protection.
    ''' </summary>
    Private Function saveKennwortVerwaltung() As Boolean

        Dim tmp As Object
        Dim txtMsg As String
        Dim frm As frmLogin

        ' On Access the old password is checked here in code. On other servers it is checked by
        ' the server through OLD_PASSWORD in the ALTER LOGIN statement.
        If HPRSettings.isBenutzerKennwortAktiv Or hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                If Not HPRSettings.isBenutzerKennwortOK(HPRSettings.angemeldeterBenutzer, txtKennwortBisher.Text) Then
                    If txtKennwortBisher.Text.Length = 0 Then
                        MsgBox("Bitte tragen Sie das momentan benutzte Kennwort in das Feld '" & lblKwBisher.Text & "' ein.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Else
                        MsgBox("Der Eintrag im Feld '" & lblKwBisher.Text & "' muß mit dem momentan benutzen Kennwort übereinstimmen!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    End If

                    txtKennwortBisher.Text = ""
                    txtKennwortBisher.Focus()
                    Return False
                End If
            End If

            ' In this branch an empty (or blank) new password is always refused.
            If (txtNeuesKennwort.Text.Trim).Length = 0 Then
                MsgBox("Sie haben kein neues Kennwort eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtNeuesKennwort.Focus()
                Return False
            End If

            ' The comparison uses the untrimmed text, so "abc" and "abc " count as different.
            If txtNeuesKennwort.Text <> txtNeuesKennwortBest.Text Then
                MsgBox("Der Eintrag im Feld '" & lblNeuesKennwort.Text & "' muß mit dem Eintrag im Feld '" & lblNeuesKennwortBest.Text & "' übereinstimmen!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                txtNeuesKennwort.Text = ""
                txtNeuesKennwortBest.Text = ""
                txtNeuesKennwort.Focus()
                Return False
            End If

            ' A numeric new password equal to the PIN is refused, which keeps PIN and password
            ' distinct. Both boxes are cleared.
            If IsNumeric(txtNeuesKennwort.Text) Then
                If txtNeuesKennwort.Text = HPRSettings.pin Then
                    MsgBox("unzulässiges Kennwort!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    txtNeuesKennwort.Text = ""
                    txtNeuesKennwortBest.Text = ""
                    Return False
                End If
            End If


            If hpr5Conn.server <> HPRDB.serverTyp.ACCESS Then

                ' The user id is bracketed with "]" doubled, and the passwords are quoted with "'"
                ' doubled. A password O'Neil is sent as 'O''Neil'.
                txtMsg = "ALTER LOGIN [" & hpr5Conn.userid.Replace("]", "]]") & "] WITH  PASSWORD = '" & txtNeuesKennwort.Text.Replace("'", "''") & "' " & _
                            "OLD_PASSWORD = '" & txtKennwortBisher.Text.Replace("'", "''") & "';"
                tmp = hpr5Conn.CallSQL(txtMsg, True, False)

                ' The result is checked by type name. A SqlException object means the change
                ' failed, and its message is shown.
                If TypeName(tmp) = "SqlException" Then
                    MsgBox(tmp.message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    Return False
                End If

                'alte DBconn als Objekt mit neuem Kennwort wieder eröffnen 
                frm = New frmLogin
                ' After the login password has changed, the connection is rebuilt through frmLogin
                ' with the new password, and its connection string replaces hpr5Conn's.
                frm.init(hpr5Conn.source, hpr5Conn.db, sqlAuthMode, hpr5Conn.userid, "Account")
                frm.do_login(hpr5Conn.userid, txtNeuesKennwort.Text, hpr5Conn.source, hpr5Conn.db, "Account", sqlAuthMode, False, False)
                hpr5Conn.SetConn(frm.getConn.GetConnStr)

            Else
                ' Access with user passwords: setBenutzerKennwort receives both the new and the
                ' old password, and only its True result counts as success.
                If HPRSettings.setBenutzerKennwort(txtNeuesKennwort.Text, txtKennwortBisher.Text) Then
                    show_msg("Das neue Kennwortes ist übernommen worden!", MsgBoxStyle.Information)
                Else
                    show_msg("Das Setzen des neuen Kennwortes ist fehlgeschlagen!", MsgBoxStyle.Critical)
                    Return False
                End If
            End If
            Return True
        Else


            ' The old password is checked only when a database password is currently set.
            If HPRSettings.datenBankKennWort.Length > 0 Then
                If HPRSettings.datenBankKennWort <> txtKennwortBisher.Text Then

                    If txtKennwortBisher.Text.Length = 0 Then
                        MsgBox("Bitte tragen Sie das momentan benutzte Kennwort in das Feld '" & lblKwBisher.Text & "' ein.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Else
                        MsgBox("Der Eintrag im Feld '" & lblKwBisher.Text & "' muß mit dem momentan benutzen Kennwort übereinstimmen!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    End If

                    txtKennwortBisher.Text = ""
                    txtKennwortBisher.Focus()

                    Return False
                End If
            End If

            ' The match check runs before the empty check, so two empty boxes pass it and reach
            ' the removal case below.
            If txtNeuesKennwort.Text <> txtNeuesKennwortBest.Text Then
                MsgBox("Der Eintrag im Feld '" & lblNeuesKennwort.Text & "' muß mit dem Eintrag im Feld '" & lblNeuesKennwortBest.Text & "' übereinstimmen!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                txtNeuesKennwort.Text = ""
                txtNeuesKennwortBest.Text = ""
                txtNeuesKennwort.Focus()
                Return False
            End If

            ' An empty new password with an old one entered warns and then stores an empty
            ' password, which removes the protection. With both empty the function returns False
            ' without a message.
            If (txtNeuesKennwort.Text.Trim).Length = 0 Then
                If txtKennwortBisher.TextLength > 0 Then
                    MsgBox("Sie haben kein neues Kennwort eingegeben. Der Kennwortschutz der Datenbank wird entfernt!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Else
                    txtNeuesKennwort.Focus()
                    Return False
                End If
            End If

            If IsNumeric(txtNeuesKennwort.Text) Then
                If txtNeuesKennwort.Text = HPRSettings.pin Then
                    MsgBox("unzulässiges Kennwort!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    txtNeuesKennwort.Text = ""
                    txtNeuesKennwortBest.Text = ""
                    Return False
                End If
            End If

            ' The stored password takes effect at the next start, as the message says.
            HPRSettings.datenBankKennWort = txtNeuesKennwort.Text
            If (txtNeuesKennwort.Text.Trim).Length > 0 Then
                show_msg("Das neue Kennwort wurde übernommen ist ab dem nächsten Starten aktiv.", MsgBoxStyle.Information)
            End If

            ' goBack is called only in this branch. The first branch returns without it.
            goBack()
            Return True
        End If
    End Function

    ''' <summary>
    ''' The OK button goes through save().
    ''' </summary>
    Private Sub btnKennwortVerwaltungOk_Click(sender As System.Object, e As System.EventArgs) Handles btnKennwortVerwaltungOk.Click
        save()

    End Sub

    Private Sub btnKennwortVerwaltungCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnKennwortVerwaltungCancel.Click
        'restore
        abbrechen()

    End Sub
#End Region

#Region "Pnl Optionen"

    ''' <summary>
    ''' The flag is raised only for the SelectTab call and lowered right after it.
    ''' </summary>
    Private Sub menuOptionen_Click(sender As System.Object, e As System.EventArgs)
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabOptionen)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Moves the split containers, the tab control and both lists into one of four arrangements
    ''' chosen by the Ansicht setting. The splitter positions come from saved settings when they are
    ''' in range, and otherwise from defaults per layout. Errors are swallowed, and the Finally
    ''' block still shows the layout and resets the cursor.
    ''' </summary>
    Private Sub erstelleAnsicht()
        Dim intErgebnis, intDistance2 As Integer
        Dim ansicht As String

        ' A Nothing setting compares equal to "" in VB string comparison, so it selects the first
        ' layout.
        ansicht = My.Settings.Ansicht

        Try
            Dim intWert As Integer

            Try

                Application.DoEvents()

                ' Ansicht1: lists side by side above the tabs. Ansicht2: lists stacked above the
                ' tabs. Ansicht3: lists stacked on the left, tabs on the right. Any other value:
                ' person list on top, client list and tabs side by side below.
                Select Case ansicht
                    Case "Ansicht1", ""
                        SplitContainer1.Orientation = Orientation.Horizontal
                        SplitContainer2.Parent = SplitContainer1.Panel1
                        SplitContainer2.Orientation = Orientation.Vertical
                        tabControl1.Parent = SplitContainer1.Panel2
                        lstMandanten.Parent = SplitContainer2.Panel1
                        lstPersonen.Parent = SplitContainer2.Panel2
                        ' Half the form width, e.g. 1164 gives 582. intErgebnis is the default for
                        ' SplitContainer1 and intDistance2 the default for SplitContainer2.
                        intDistance2 = Me.Width / 2
                        intErgebnis = 100
                    Case "Ansicht2"
                        SplitContainer1.Orientation = Orientation.Horizontal
                        SplitContainer2.Parent = SplitContainer1.Panel1
                        SplitContainer2.Orientation = Orientation.Horizontal
                        tabControl1.Parent = SplitContainer1.Panel2
                        lstMandanten.Parent = SplitContainer2.Panel1
                        lstPersonen.Parent = SplitContainer2.Panel2
                        intDistance2 = 70
                        intErgebnis = 150
                    Case "Ansicht3"
                        SplitContainer1.Orientation = Orientation.Vertical
                        SplitContainer2.Parent = SplitContainer1.Panel1
                        SplitContainer2.Orientation = Orientation.Horizontal
                        tabControl1.Parent = SplitContainer1.Panel2
                        lstMandanten.Parent = SplitContainer2.Panel1
                        lstPersonen.Parent = SplitContainer2.Panel2
                        intDistance2 = Me.Height / 2
                        intErgebnis = 250
                    Case Else
                        SplitContainer1.Orientation = Orientation.Horizontal
                        SplitContainer2.Parent = SplitContainer1.Panel2
                        SplitContainer2.Orientation = Orientation.Vertical
                        tabControl1.Parent = SplitContainer2.Panel2
                        lstMandanten.Parent = SplitContainer2.Panel1
                        lstPersonen.Parent = SplitContainer1.Panel1
                        intDistance2 = 180
                        intErgebnis = 90
                End Select
            Catch ex As Exception

            End Try


            tabControl1.Visible = True
            SplitContainer2.Visible = True
            lstMandanten.Visible = True
            lstPersonen.Visible = True


            Try
                intWert = My.Settings.SplitterDistance1
                ' A saved value is used only in 0..449. A value of 500 or -1 falls back to the
                ' layout default, e.g. 100 for Ansicht1.
                If intWert > -1 And intWert < 450 Then
                    SplitContainer1.SplitterDistance = intWert
                Else
                    SplitContainer1.SplitterDistance = intErgebnis
                End If
            Catch ex As Exception
                ' Setting SplitterDistance can throw when the value does not fit the panel sizes,
                ' so the default is tried instead. If that throws too, the outer Catch swallows
                ' it.
                SplitContainer1.SplitterDistance = intErgebnis
            End Try

            Try
                intWert = My.Settings.SplitterDistance2
                ' The second splitter accepts saved values in 0..599.
                If intWert > -1 And intWert < 600 Then
                    SplitContainer2.SplitterDistance = intWert
                Else
                    SplitContainer2.SplitterDistance = intDistance2

                End If
            Catch ex As Exception
                SplitContainer2.SplitterDistance = intDistance2
            End Try

        Catch ex As Exception

        Finally
            ' The Finally block makes the outer container visible and resets the cursor even after
            ' an error. resizeTabControl then runs on every path.
            SplitContainer1.Visible = True
            Application.DoEvents()
            Me.Cursor = Cursors.Default
        End Try

        resizeTabControl()

    End Sub

    ''' <summary>
    ''' Loads the options panel from My.Settings and from the system parameter list. The whole fill
    ''' runs only when Ansicht is not Nothing, and the first exception shows its message and skips
    ''' the remaining fields.
    ''' </summary>
    Private Sub fillPnlOptionen()

        Dim liste As Collection
        Dim tmp As Object
        Dim i As Integer
        Dim prndlg As PrintDialog

        ' liste is read once and passed to most getSysPar calls. The calls without it use the
        ' two-argument form.
        liste = getSysParAllItems()

        If My.Settings.Ansicht IsNot Nothing Then
            Try

                ' Same mapping as erstelleAnsicht: "" selects the first option, and unknown values
                ' select the fourth.
                Select Case My.Settings.Ansicht
                    Case "Ansicht1", ""
                        optAnsicht1.Checked = True
                    Case "Ansicht2"
                        optAnsicht2.Checked = True
                    Case "Ansicht3"
                        optAnsicht3.Checked = True
                    Case Else
                        optAnsicht4.Checked = True

                End Select

                Try
                    ' Creating the COM object probes whether the Crystal Reports runtime is
                    ' registered. If it is not, both choices are disabled and FastReports is
                    ' forced, also in My.Settings.fr.
                    tmp = CreateObject("CrystalReports13.CellModeller.1")
                    rbCrystalReports.Enabled = True
                    rbFastReports.Enabled = True
                    rbFastReports.Checked = My.Settings.fr
                    rbCrystalReports.Checked = Not My.Settings.fr
                Catch ex As Exception
                    rbCrystalReports.Enabled = False
                    rbFastReports.Enabled = False
                    rbFastReports.Checked = True
                    My.Settings.fr = True
                End Try

                rbNeuerImportExport.Checked = My.Settings.NeuerImportExport

                ' "A" selects sorting by name and "N" by number. Any other stored value checks
                ' neither option.
                Select Case getSysPar("PersSort", liste, "A")
                    Case "A"
                        optSortierungPersonName.Checked = True
                    Case "N"
                        optSortierungPersonNummer.Checked = True
                End Select

                ' The defaults apply when a parameter is missing: 5 years, and the current label
                ' texts for the extra fields.
                txtOptionenAnzJahre.Text = getSysPar("AnzTeilwertZeilen", liste, "5")
                txtOptionenZusatz1.Text = getSysPar("BeschriftungZusatz1", liste, lblPersonZusatz1.Text)
                txtOptionenZusatz2.Text = getSysPar("BeschriftungZusatz2", liste, lblPersonZusatz2.Text)
                txtEmailAdresse.Text = "support@vendor.example"
                txtOptBeschriftungMandant.Text = getSysPar("BeschriftungMandant", liste, "Mandant")

                If option_gutachten Then
                    Try
                        ' The printer list is filled only while it is empty, so repeated calls add
                        ' no duplicates.
                        If cmbGutaPrinter.Items.Count = 0 Then
                            For i = 0 To Printing.PrinterSettings.InstalledPrinters.Count - 1
                                cmbGutaPrinter.Items.Add(Printing.PrinterSettings.InstalledPrinters.Item(i))
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    cmbGutaPrinter.Text = getSysPar("GutaDrucker", liste, "")
                    txtRgReportGuta.Text = getSysPar("GutaReport", liste, "")

                    ' Without option_eakte both boxes are disabled. The print flag is still
                    ' loaded, but the duplex flag is not.
                    If option_eakte Then
                        chkGutaDruck.Checked = CBool(getSysPar("GUTADrucken", liste, CStr(False)))
                        chkOptDuplex.Checked = CBool(getSysPar("GUTADuplex", liste, CStr(False)))
                        chkGutaDruck.Enabled = True
                        chkOptDuplex.Enabled = True

                    Else
                        chkGutaDruck.Enabled = False
                        chkOptDuplex.Enabled = False
                        chkGutaDruck.Checked = CBool(getSysPar("GUTADrucken", liste, CStr(False)))
                    End If

                    chkAnoPersNr.Checked = CBool(getSysPar("OPT_ANO_PERSNR", CStr(True)))
                    chkAnoName.Checked = CBool(getSysPar("OPT_ANO_NAME", CStr(True)))
                    chkAnoZusatz.Checked = CBool(getSysPar("OPT_ANO_ZUSATZ", CStr(True)))

                End If


                ' With no saved printer, the name comes from a new PrintDialog's settings, which
                ' is the system default printer.
                If cmbGutaPrinter.Text.Length = 0 Then
                    prndlg = New PrintDialog
                    cmbGutaPrinter.Text = prndlg.PrinterSettings.PrinterName
                End If

                optDefDB.Checked = CBool(getSysPar("AnsichtJeDB", CStr(True)))
                ' The two options are kept opposite to each other.
                optDefMandant.Checked = Not optDefDB.Checked

                ' A numeric mnuPrint is used as the list index. Any other value selects the first
                ' entry.
                If IsNumeric(My.Settings.mnuPrint) Then
                    cmbMnuPrint.SelectedIndex = My.Settings.mnuPrint
                Else
                    cmbMnuPrint.SelectedIndex = 0
                End If
                chkNurRelevanteBerichte.Checked = My.Settings.relevanteBerichte

                Panel20.BackColor = My.Settings.FarbeHevorhebung

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try
        End If

    End Sub
#End Region

#Region "Pnl Einstellungen"

    ''' <summary>
    ''' Loads the scanner, SQL server, update and mode settings into the settings panel.
    ''' </summary>
    Private Sub fillPnlEinstellungen()

        cmbEinstellungenScanner.Text = My.Settings.ScannerName
        chkEinstellungenShowScannerDialog.Checked = My.Settings.ShowScannerDialog
        txtEinstellungenDefSqlServer.Text = My.Settings.defaultNewSQLDB

        'Updateverhalten nach Start
        chkEinstellungenUpdatesOnStart.Checked = CBool(getSysPar("searchUpdatesOnStart", "True"))

        cmbMode.Text = getSysPar("AUTOVersion", "")

        ' The automation panel is shown only when both global flags are set.
        pnlAuto.Visible = glob_BerechnungsAutomatisierung And glob_ErfassungsClient

    End Sub

    Private Sub Label12_Click(sender As Object, e As EventArgs) Handles Label12.Click
        Dim colorDialog As ColorDialog

        colorDialog = New ColorDialog
        colorDialog.Color = Label12.BackColor

        ' The dialog starts with the current colour and its result is not checked, so cancelling
        ' leaves the colour as it was.
        colorDialog.ShowDialog()
        Label12.BackColor = colorDialog.Color
    End Sub

    Private Sub Panel2_Click(sender As Object, e As EventArgs) Handles Panel2.Click
        Dim colorDialog As ColorDialog

        colorDialog = New ColorDialog
        colorDialog.Color = Panel2.BackColor

        ' Same pattern as for Label12: cancelling keeps the current panel colour.
        colorDialog.ShowDialog()
        Panel2.BackColor = colorDialog.Color
    End Sub

    Private Sub Panel3_Click(sender As Object, e As EventArgs) Handles Panel3.Click
        Dim colorDialog As ColorDialog

        colorDialog = New ColorDialog
        colorDialog.Color = Panel3.BackColor

        ' Same pattern again: the chosen colour, or the unchanged one after cancelling, becomes
        ' the panel background.
        colorDialog.ShowDialog()
        Panel3.BackColor = colorDialog.Color
    End Sub

#End Region

End Class
