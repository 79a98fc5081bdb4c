Imports HPR6.PrAllg

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the password typed at startup and, once it is accepted, builds the start screen. In
    ''' user-password mode, the user name and password are checked together. Otherwise the entry is
    ''' compared with the single database password. In both modes, a short numeric PIN is accepted
    ''' as a fallback.
    ''' </summary>
    Private Sub saveKennwortEingabe()
        ' This Static counts failed attempts across calls on this form instance. The third failure
        ' (bk = 3, so bk > 2) closes the form and ends the application.
        Static bk As Integer = 0

        ' Both entries are trimmed, so an entry of only spaces counts as empty and gets the prompt
        ' below.
        Dim eingabe As String = txtKennWort.Text.Trim
        Dim benutzer As String = txtKennWortName.Text.Trim

        If eingabe.Length = 0 Then
            MsgBox("Sie wollen eine Datenbank öffnen die mit einem Kennwort gesichert ist." & vbNewLine & _
                   "Bitte geben Sie das von Ihnen vergebene Kennwort ein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            txtKennWort.Focus()
            Exit Sub
        End If

        ' User-password mode takes precedence. Only when it is off does the stored database
        ' password in HPRSettings apply.
        If isBenutzerKennwortAktiv() Then
            If readBenutzerBerechtigungen(benutzer, eingabe) Then
                kennwortEingabeOk = True
                angemeldeterBenutzer = txtKennWortName.Text
            Else
                ' The PIN fallback needs a numeric entry of at most four characters, compared as
                ' an integer. For example, "0042" compares equal to a PIN of 42. Both conditions
                ' are evaluated (And, not AndAlso), but CInt runs only inside.
                If IsNumeric(eingabe) And eingabe.Length < 5 Then
                    If pin() = CInt(eingabe) Then
                        GoTo Kennwortverwaltungok
                    Else
                        MsgBox("Falsches Kennwort/PIN eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        GoTo Kennworteingabe_Falsch
                    End If
                Else
                    MsgBox("Falsches Kennwort eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    GoTo Kennworteingabe_Falsch
                End If
            End If
        Else
            ' An exact match skips this block and falls through to the success label below.
            If eingabe <> HPRSettings.datenBankKennWort Then
                If (IsNumeric(eingabe) And eingabe.Length < 5) Then
                    ' In database-password mode, a correct PIN also clears the stored password, so
                    ' the database opens without protection from then on.
                    If pin() = CInt(eingabe) Then
                        HPRSettings.datenBankKennWort = ""
                        MsgBox("Das Kennwort wurde deaktiviert. Die Datenbank ist nicht mehr geschützt!", MsgBoxStyle.Exclamation)
                        GoTo Kennwortverwaltungok
                    Else
                        MsgBox("Falsches Kennwort/PIN eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        GoTo Kennworteingabe_Falsch
                    End If
                Else
                    MsgBox("Das Kennwort stimmt nicht mit dem der Datenbank überein.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    GoTo Kennworteingabe_Falsch
                End If
            End If
Kennwortverwaltungok:

            kennwortEingabeOk = True
        End If

        ' In remote mode, the start screen is built and the calculation runs unattended. The
        ' application then ends with End, whether or not an exception was shown.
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

        ' This Exit Sub keeps the success path from falling through into the failure handling
        ' below.
        Exit Sub
' Every failed check lands here. The counter rises, and the password box is emptied and focused
' for the next try.
Kennworteingabe_Falsch:
        bk = bk + 1
        txtKennWort.Focus()
        txtKennWort.Clear()

        If bk > 2 Then
            Me.Close()

            End
        End If

    End Sub

    Private Sub btnKennwortEingabeOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKennwortEingabeOk.Click


        saveKennwortEingabe()


    End Sub

    Private Sub btnKennwortEingabeAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKennwortEingabeAbbruch.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' Changes the password and returns True on success and False after any failed check. The first
    ''' branch covers per-user passwords on Access and SQL Server logins. The second branch stores
    ''' the single database password in HPRSettings.
    ''' </summary>
    Private Function saveKennwortVerwaltung() As Boolean
        Dim result As Object
        ' Or evaluates both sides. Any non-Access server enters this branch even when user
        ' passwords are inactive.
        If isBenutzerKennwortAktiv() Or Not hpr5Conn.server = HPRDB.serverTyp.ACCESS Then

            ' Only Access checks the old password here. For SQL Server, the server itself verifies
            ' OLD_PASSWORD in the ALTER LOGIN statement.
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                If Not isBenutzerKennwortOK(angemeldeterBenutzer, txtKennwortBisher.Text) Then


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

            ' In this branch, an empty new password is refused. In the database-password branch,
            ' it removes protection instead.
            If txtNeuesKennwort.Text.Trim.Length = 0 Then
                MsgBox("Sie haben kein neues Kennwort eingegeben.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtNeuesKennwort.Focus()
                Return False

            End If

            ' The two entries are compared untrimmed and with case, so they must match exactly.
            If txtNeuesKennwort.Text <> txtNeuesKennwortBest.Text Then
                MsgBox("Der Eintrag im Feld '" & lblNeuesKennwort.Text & "' muß mit dem Eintrag im Feld '" & lblNeuesKennwortBest.Text & "' übereinstimmen!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")

                txtNeuesKennwort.Text = ""
                txtNeuesKennwortBest.Text = ""
                txtNeuesKennwort.Focus()
                Return False

            End If
            ' A numeric password equal to the PIN is rejected so the two stay distinct. CDbl means
            ' "0042" or "42.0" count as 42.
            If IsNumeric(txtNeuesKennwort.Text) Then
                If CDbl(txtNeuesKennwort.Text) = pin() Then
                    MsgBox("unzulässiges Kennwort!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    txtNeuesKennwort.Text = ""
                    txtNeuesKennwortBest.Text = ""
                    Return False
                End If
            End If

            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                If Not setBenutzerKennwort(txtNeuesKennwort.Text, txtKennwortBisher.Text) Then
                    show_msg("Das Setzen des neuen Kennwortes ist fehlgeschlagen!", MsgBoxStyle.Critical)
                    Return False
                Else
                    show_msg("Das neue Kennwortes ist übernommen worden!", MsgBoxStyle.Information)
                End If

            Else
                Dim sql As String


                ' The login name is bracketed with "]" doubled, and both passwords are quoted with
                ' "'" doubled. For example, O'Neil becomes 'O''Neil'.
                sql = "ALTER LOGIN [" & Replace(hpr5Conn.userid, "]", "]]") & "] WITH  PASSWORD = '" & Replace(txtNeuesKennwort.Text, "'", "''") & "' OLD_PASSWORD = '" & Replace(txtKennwortBisher.Text, "'", "''") & "';"

                ' CallSQL returns an Object. A failure comes back as an SqlException value rather
                ' than being thrown, so its type name is checked.
                result = hpr5Conn.CallSQL(sql, True, False)


                If TypeName(result) = "SqlException" Then
                    MsgBox(result.message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    Return False
                End If

                ' A fresh login with the new password builds a connection. Its connection string
                ' is then given to hpr5Conn, so later connections use the changed password.
                Dim frm As New frmLogin
                frm.init(hpr5Conn.source, hpr5Conn.db, sqlAuthMode, hpr5Conn.userid, "Account")

                frm.do_login(hpr5Conn.userid, txtNeuesKennwort.Text, hpr5Conn.source, hpr5Conn.db, "Account", sqlAuthMode)
                hpr5Conn.SetConn(CType(frm.getConn, HPRDB).GetConnStr())

            End If

            ' Unlike the database-password branch, this path returns without calling goBack.
            Return True

        Else
            '  Access oder SQL mit provider=sqloledb
            If HPRSettings.datenBankKennWort.Length > 0 Then
                ' The old password is checked only when a database password is already set.
                ' Without one, any entry in the old-password field is ignored.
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

            ' Here the confirmation check comes before the empty check, so two empty fields pass
            ' it and reach the empty-password handling.
            If txtNeuesKennwort.Text <> txtNeuesKennwortBest.Text Then
                MsgBox("Der Eintrag im Feld '" & lblNeuesKennwort.Text & "' muß mit dem Eintrag im Feld '" & lblNeuesKennwortBest.Text & "' übereinstimmen!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")

                txtNeuesKennwort.Text = ""
                txtNeuesKennwortBest.Text = ""
                txtNeuesKennwort.Focus()
                Return False

            End If

            ' An empty new password with a filled old-password field removes protection: an empty
            ' string is stored below. If the old-password field is also empty, the method returns
            ' False without a message.
            If txtNeuesKennwort.Text.Trim.Length = 0 Then
                If txtKennwortBisher.TextLength > 0 Then
                    MsgBox("Sie haben kein neues Kennwort eingegeben. Der Kennwortschutz der Datenbank wird entfernt!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Else
                    txtNeuesKennwort.Focus()
                    Return False

                End If

            End If
            If IsNumeric(txtNeuesKennwort.Text) Then
                If CDbl(txtNeuesKennwort.Text) = pin() Then
                    MsgBox("unzulässiges Kennwort!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    txtNeuesKennwort.Text = ""
                    txtNeuesKennwortBest.Text = ""
                    Return False
                End If
            End If

            ' The new value is only written to the settings. The success message says it becomes
            ' active at the next start.
            HPRSettings.datenBankKennWort = txtNeuesKennwort.Text
            If txtNeuesKennwort.Text.Trim.Length > 0 Then
                show_msg("Das neue Kennwort wurde übernommen ist ab dem nächsten Starten aktiv.", MsgBoxStyle.Information)
            End If

            goBack()
            Return True
        End If


    End Function

    Private Sub btnKennwortVerwaltungOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKennwortVerwaltungOk.Click


        save()

    End Sub

    Private Sub btnKennwortVerwaltungCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKennwortVerwaltungCancel.Click
        abbrechen()


    End Sub

    ''' <summary>
    ''' The flag is true only for the duration of this SelectTab call and is reset right after it.
    ''' </summary>
    Private Sub menuOptionen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        alllowTabControlDeselect = True
        Me.tbcRG.SelectTab(tabOptionen)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Arranges the client list, person list and tab control in the split containers according to
    ''' My.Settings.Ansicht. It then restores the stored splitter positions, or falls back to
    ''' per-layout defaults.
    ''' </summary>
    Private Sub erstelleAnsicht()
        Dim abstand1, abstand2 As Integer

        Dim ansicht As String

        ansicht = My.Settings.Ansicht
        Try
            ' Layout errors are swallowed here, so the controls are still made visible and the
            ' splitters are still restored below.
            Try

                Application.DoEvents()
                Select Case ansicht
                    Case "Ansicht1", ""
                        Me.SplitContainer1.Orientation = Orientation.Horizontal
                        Me.SplitContainer2.Parent = Me.SplitContainer1.Panel1
                        Me.SplitContainer2.Orientation = Orientation.Vertical
                        Me.tbcRG.Parent = Me.SplitContainer1.Panel2
                        Me.lstMandanten.Parent = Me.SplitContainer2.Panel1
                        Me.lstPersonen.Parent = Me.SplitContainer2.Panel2
                        ' For example, a form 1001 pixels wide gives 500.5, which CInt rounds to
                        ' the even value 500.
                        abstand2 = CInt(Me.Width / 2)
                        abstand1 = 100
                    Case "Ansicht2"
                        Me.SplitContainer1.Orientation = Orientation.Horizontal
                        Me.SplitContainer2.Parent = Me.SplitContainer1.Panel1
                        Me.SplitContainer2.Orientation = Orientation.Horizontal
                        Me.tbcRG.Parent = Me.SplitContainer1.Panel2
                        Me.lstMandanten.Parent = Me.SplitContainer2.Panel1
                        Me.lstPersonen.Parent = Me.SplitContainer2.Panel2
                        abstand2 = CInt(70)
                        abstand1 = 150
                    Case "Ansicht3"
                        Me.SplitContainer1.Orientation = Orientation.Vertical
                        Me.SplitContainer2.Parent = Me.SplitContainer1.Panel1
                        Me.SplitContainer2.Orientation = Orientation.Horizontal
                        Me.tbcRG.Parent = Me.SplitContainer1.Panel2
                        Me.lstMandanten.Parent = Me.SplitContainer2.Panel1
                        Me.lstPersonen.Parent = Me.SplitContainer2.Panel2
                        abstand2 = CInt(Me.Height / 2)
                        abstand1 = 250
                    ' Any unrecognised layout name gets this arrangement. The person list takes
                    ' SplitContainer1's first panel, and the clients and tab control share
                    ' SplitContainer2.
                    Case Else
                        Me.SplitContainer1.Orientation = Orientation.Horizontal
                        Me.SplitContainer2.Parent = Me.SplitContainer1.Panel2
                        Me.SplitContainer2.Orientation = Orientation.Vertical
                        Me.tbcRG.Parent = Me.SplitContainer2.Panel2
                        Me.lstMandanten.Parent = Me.SplitContainer2.Panel1
                        Me.lstPersonen.Parent = Me.SplitContainer1.Panel1
                        abstand2 = 180
                        abstand1 = 90
                End Select
            Catch ex As Exception


            End Try
            Me.tbcRG.Visible = True
            Me.SplitContainer2.Visible = True
            Me.lstMandanten.Visible = True
            Me.lstPersonen.Visible = True

            Dim i As Integer
            Try
                ' Stored values from 0 to 449 are used. Anything else, a failed conversion, or a
                ' value the splitter refuses falls back to the layout default. For example, 500
                ' gives abstand1.
                i = CInt(My.Settings.SplitterDistance1)
                If i > -1 And i < 450 Then
                    Me.SplitContainer1.SplitterDistance = i
                Else
                    Me.SplitContainer1.SplitterDistance = abstand1
                End If
            Catch ex As Exception
                Me.SplitContainer1.SplitterDistance = abstand1
            End Try

            Try
                ' SplitContainer2 accepts stored values up to 599. Otherwise the layout-specific
                ' abstand2 is used.
                i = My.Settings.SplitterDistance2
                If i > -1 And i < 600 Then
                    Me.SplitContainer2.SplitterDistance = i
                Else
                    Me.SplitContainer2.SplitterDistance = abstand2
                End If
            Catch
                Me.SplitContainer2.SplitterDistance = abstand2
            End Try

            Try

                ' SplitContainer3 has no layout-specific default. It falls back to 200.
                i = My.Settings.splitterdistance3
                If i > -1 And i < 600 Then
                    Me.SplitContainer3.SplitterDistance = i
                Else
                    Me.SplitContainer3.SplitterDistance = 200
                End If
            Catch
                Me.SplitContainer3.SplitterDistance = 200
            End Try
        Catch ex As Exception

        Finally
            ' Runs even after an error, so the main container always becomes visible and the wait
            ' cursor is cleared.
            SplitContainer1.Visible = True
            Application.DoEvents()
            Me.Cursor = Cursors.Default
        End Try
        ' Called after the layout because the tab control may have a new parent, and its size and
        ' offsets are computed from that parent.
        resizeTabControl()
    End Sub
    ''' <summary>
    ''' Fills the options page from the system parameters and My.Settings. Nothing is filled when
    ''' Ansicht is Nothing. An error part-way shows a message and leaves the remaining fields as
    ''' they were.
    ''' </summary>
    Private Sub fillPnlOptionen()
        Dim i As Integer
        ' All system parameters are read once into this collection. The getSysPar calls that pass
        ' col look their values up in it.
        Dim col As Collection = getSysParAllItems()

        If My.Settings.Ansicht IsNot Nothing Then
            Try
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
                ' PersSort defaults to "A" (by name). Any other value leaves both sort radio
                ' buttons as they were.
                Select Case getSysPar("PersSort", col, "A")
                    Case "A"
                        optSortierungPersonName.Checked = True
                    Case "N"
                        optSortierungPersonNummer.Checked = True

                End Select
                txtOptionenAnzJahre.Text = getSysPar("AnzTeilwertZeilen", col, "5")
                ' When no caption is stored, the current label text on the person page is shown.
                txtOptionenZusatz1.Text = getSysPar("BeschriftungZusatz1", col, lblPersonZusatz1.Text)
                txtOptionenZusatz2.Text = getSysPar("BeschriftungZusatz2", col, lblPersonZusatz2.Text)
                txtEmailAdresse.Text = "support@vorsorge.example"

                txtOptBeschriftungMandant.Text = getSysPar("BeschriftungMandant", col, "Mandant")


                If GlobalVars.option_gutachten Then
                    Try
                        ' The printer list is filled only while empty, so repeated visits do not
                        ' add duplicates. Errors while enumerating printers are ignored.
                        If Me.cmbGutaPrinter.Items.Count = 0 Then
                            For i = 0 To Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                                Me.cmbGutaPrinter.Items.Add(Drawing.Printing.PrinterSettings.InstalledPrinters.Item(i))
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    cmbGutaPrinter.Text = getSysPar("GutaDrucker", col, "")

                    txtRgReportGuta.Text = getSysPar("GutaReport", col, "")
                    ' Without the electronic-file option, both checkboxes are disabled. The print
                    ' flag is still shown, but the duplex flag is not loaded.
                    If GlobalVars.option_eakte Then
                        chkGutaDruck.Checked = CBool(getSysPar("GUTADrucken", col, False))
                        chkOptDuplex.Checked = CBool(getSysPar("GUTADuplex", col, False))
                        chkGutaDruck.Enabled = True
                        chkOptDuplex.Enabled = True
                    Else
                        chkGutaDruck.Enabled = False
                        chkOptDuplex.Enabled = False
                        chkGutaDruck.Checked = CBool(getSysPar("GUTADrucken", col, False))
                    End If
                End If

                ' With no stored report printer, a new PrintDialog supplies the system default
                ' printer name.
                If cmbGutaPrinter.Text.Length = 0 Then
                    Dim printDialog1 As New PrintDialog
                    cmbGutaPrinter.Text = printDialog1.PrinterSettings.PrinterName
                End If
                cmbOptScanner.Text = My.Settings.ScannerName
                chkShowScannerDialog.Checked = My.Settings.ShowScannerDialog
                optDefDB.Checked = CBool(getSysPar("AnsichtJeDB", True))
                optDefMandant.Checked = Not optDefDB.Checked
                ' A non-numeric stored value selects the first entry. An out-of-range index throws
                ' and is reported by the handler below.
                If IsNumeric(My.Settings.mnuPrint) Then
                    cmbMnuPrint.SelectedIndex = My.Settings.mnuPrint
                Else
                    cmbMnuPrint.SelectedIndex = 0
                End If

                chkOptDataset.Checked = CBool(getSysPar("SQLServerDataset", "False"))
                chkOptUpdatesOnStart.Checked = CBool(getSysPar("searchUpdatesOnStart", "True"))



            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try

            txtOptDefSqlServer.Text = My.Settings.defaultNewSQLDB
        End If


    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim myColorDialog As New ColorDialog()


        ' The dialog starts at the current color. A cancelled dialog keeps that color, so the
        ' assignment below leaves the color unchanged.
        myColorDialog.Color = Me.gbOpt.ForeColor
        myColorDialog.ShowDialog()
        Me.gbOpt.ForeColor = myColorDialog.Color
    End Sub

    Private Sub Panel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Create an instance of ColorDialog
        Dim myColorDialog As New ColorDialog()

        myColorDialog.Color = Me.gbOpt.BackColor

        myColorDialog.ShowDialog()
        Me.gbOpt.BackColor = myColorDialog.Color
    End Sub

    ''' <summary>
    ''' Like the two handlers above, but this one applies the picked color to Panel3's own
    ''' background.
    ''' </summary>
    Private Sub Panel3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel3.Click
        ' Create an instance of ColorDialog
        Dim myColorDialog As New ColorDialog()

        myColorDialog.Color = Me.Panel3.BackColor

        myColorDialog.ShowDialog()

        Me.Panel3.BackColor = myColorDialog.Color
    End Sub


End Class
