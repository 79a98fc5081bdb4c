' Handles part of the main form's work. Edits to client fields recolor themselves through one
' shared routine. The RT adjustment panel is loaded from, checked against and saved to system
' parameters, and can be reset to defaults. The form also starts the external stock analysis
' program and logs on to SQL Server or creates a new SQL Server database. Logging on replaces the
' shared connection `hpr5Conn` and the current database key `DATA_MDB`, then picks the active
' stock and rebuilds menus and status bar. Menu visibility differs between SQL Server and Access
' mode through the two buildScreen routines.
Imports System.IO
Imports System.Xml
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clause below can attach; the SQL Server layout disables
    ''' this item and the Access layout enables it.
    ''' </summary>
    Private WithEvents mnuBestandsanalyse As ToolStripMenuItem
    Private WithEvents txtNeuesKennwortBest As TextBox
    Private WithEvents txtKennwortBisher As TextBox
    Private WithEvents txtNeuesKennwort As TextBox
    ''' <summary>
    ''' RT factor boxes: filled by fillPnlRTmod, reset by cmdRTModStandardWerte_Click and checked
    ''' and stored by saveRTmod.
    ''' </summary>
    Private WithEvents txtRTmodsx As TextBox
    Private WithEvents txtRTmodqxi As TextBox
    Private WithEvents txtRTmodix As TextBox
    Private WithEvents txtRTmodqxaa As TextBox

    ''' <summary>
    ''' Every client field's TextChanged handler passes its sender to mandantTextColor, so the
    ''' coloring rule lives in one place; a new field needs only one more such handler.
    ''' </summary>
    Private Sub txtMandantWaisenEA_TextChanged(sender As Object, e As EventArgs) Handles txtMandantWaisenEA.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantAnzRen_TextChanged(sender As Object, e As EventArgs) Handles txtMandantAnzRen.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub cmb_mp_BundesLand_TextChanged(sender As Object, e As EventArgs) Handles cmb_mp_BundesLand.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantAnrechGesRenteProz_TextChanged(sender As Object, e As EventArgs) Handles txtMandantAnrechGesRenteProz.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantHRWert_TextChanged(sender As Object, e As EventArgs) Handles txtMandantHRWert.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txt_mp_Gutachten_TextChanged(sender As Object, e As EventArgs) Handles txt_mp_Gutachten.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub cmbMandantFinBeg_TextChanged(sender As Object, e As EventArgs) Handles cmbMandantFinBeg.TextChanged
        mandantTextColor(sender)
    End Sub

    ''' <summary>
    ''' Pending person edits are only flagged (showRGinterim, personIsDirty) when the person tab is
    ''' active, the user may save and isPersonChanged reports a change.
    ''' </summary>
    Private Sub mnuRTmod_Click(sender As Object, e As EventArgs) Handles mnuRTmod.Click

        If tabControl1.SelectedTab Is tabPerson Then
            If HPRSettings.berechtigungSpeichern Then
                If isPersonChanged() Then
                    showRGinterim = True
                    personIsDirty = True
                End If
            End If
        End If

        ' The flag is true only for the duration of this programmatic tab switch and is reset
        ' straight after it.
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabRTMod)
        alllowTabControlDeselect = False
    End Sub

    ''' <summary>
    ''' Stored RT values go into their boxes. Multiplying factors default to "1", the yx summand and
    ''' the age shift default to "0", and the projection end defaults to empty, which saveRTmod also
    ''' accepts.
    ''' </summary>
    Private Sub fillPnlRTmod()

        txtRTmodqxaa.Text = sysparFNC.getSysPar("RTmodqxaa", "1")
        txtRTmodix.Text = sysparFNC.getSysPar("RTmodIX", "1")
        txtRTmodsx.Text = sysparFNC.getSysPar("RTmodsx", "1")
        txtRTmodqxi.Text = sysparFNC.getSysPar("RTmodqxi", "1")
        txtRtModhx.Text = sysparFNC.getSysPar("RTmodhx", "1")
        txtRtModqxr.Text = sysparFNC.getSysPar("RTmodqxr", "1")
        txtRtModqxw.Text = sysparFNC.getSysPar("RTmodqxw", "1")
        txtRtModyx.Text = sysparFNC.getSysPar("RTmodyx", "0")
        txtRTAltersverschiebung.Text = sysparFNC.getSysPar("altersverschiebung", "0")

        txtModRtProjektionEnde.Text = sysparFNC.getSysPar("RTEndeProjektion", "")

    End Sub

    ''' <summary>
    ''' Runs every check in order and returns False at the first failure. Only when all checks pass
    ''' are all keys set and saveSysPar called once, so a failed check leaves the stored values as
    ''' they were. Any exception is shown and also yields False.
    ''' </summary>
    Private Function saveRTmod() As Boolean
        ' speichern der geänderten RT Werte

        Try
            ' Seven boxes go through the factor check; only the yx box goes through the summand
            ' check.
            If Not modRT.plausiRTModTextFaktoren(txtRTmodqxaa) Then
                Return False
            End If
            If Not modRT.plausiRTModTextFaktoren(txtRTmodqxi) Then
                Return False
            End If
            If Not modRT.plausiRTModTextFaktoren(txtRTmodsx) Then
                Return False
            End If
            If Not modRT.plausiRTModTextFaktoren(txtRTmodix) Then
                Return False
            End If
            If Not modRT.plausiRTModTextFaktoren(txtRtModhx) Then
                Return False
            End If
            If Not modRT.plausiRTModTextFaktoren(txtRtModqxr) Then
                Return False
            End If
            If Not modRT.plausiRTModTextFaktoren(txtRtModqxw) Then
                Return False
            End If
            If Not modRT.plausiRTModTextSummand(txtRtModyx) Then
                Return False
            End If


            If Not IsNumeric(txtRTAltersverschiebung.Text) Then
                txtRTAltersverschiebung.Focus()
                MsgBox("Altersverschiebung Zahlenwert erwartet", vbInformation, "HPR Pensionsrückstellung")
                Return False
            End If

            ' The range is inclusive: -25 and 25 pass, 25.5 fails; IsNumeric above guarantees both
            ' CDbl calls succeed.
            If CDbl(txtRTAltersverschiebung.Text) < -25 Or CDbl(txtRTAltersverschiebung.Text) > 25 Then
                txtRTAltersverschiebung.Focus()
                MsgBox("Altersverschiebung nur im Bereich -25 bis +25 zulässig", vbInformation, "HPR Pensionsrückstellung")
                Return False
            End If
            ' Trimming is written back to the box, so whitespace only becomes empty, skips the
            ' checks below and is stored as "".
            txtModRtProjektionEnde.Text = txtModRtProjektionEnde.Text.Trim

            If txtModRtProjektionEnde.Text <> "" Then
                If Not IsNumeric(txtModRtProjektionEnde.Text) Then
                    txtModRtProjektionEnde.Focus()
                    MsgBox("Projektionsende Zahlenwert erwartet", vbInformation, "HPR Pensionsrückstellung")
                    Return False
                End If

                ' The year must lie between rgRTStartJahr and rgRTEndeProjektion inclusive. CInt
                ' rounds first, so "2030.6" is compared as 2031, but the text is stored as typed.
                If CInt(txtModRtProjektionEnde.Text) < modRT.rgRTStartJahr Then
                    txtModRtProjektionEnde.Focus()
                    MsgBox("Projektionsende muss größer als " & CStr(modRT.rgRTStartJahr) & " sein", vbInformation, "HPR Pensionsrückstellung")
                    Return False
                End If

                If CInt(txtModRtProjektionEnde.Text) > modRT.rgRTEndeProjektion Then
                    txtModRtProjektionEnde.Focus()
                    MsgBox("Projektionsende kann in dieser Version von HPR das Geburtsjahr " & CStr(modRT.rgRTEndeProjektion) & " nicht überschreiten." & vbCrLf & "Bitte wenden Sie sicht ggf. an den Support von HPR.", vbInformation, "HPR Pensionsrückstellung")
                    Return False
                End If
            End If


            ' Keys match those read in fillPnlRTmod, including the spelling "RTmodIX".
            sysparFNC.setSysPar("RTmodqxaa", txtRTmodqxaa.Text)
            sysparFNC.setSysPar("RTmodIX", txtRTmodix.Text)
            sysparFNC.setSysPar("RTmodsx", txtRTmodsx.Text)
            sysparFNC.setSysPar("RTmodhx", txtRtModhx.Text)
            sysparFNC.setSysPar("RTmodqxr", txtRtModqxr.Text)
            sysparFNC.setSysPar("RTmodqxw", txtRtModqxw.Text)
            sysparFNC.setSysPar("RTmodyx", txtRtModyx.Text)

            sysparFNC.setSysPar("RTmodqxi", txtRTmodqxi.Text)

            sysparFNC.setSysPar("altersverschiebung", txtRTAltersverschiebung.Text)
            sysparFNC.setSysPar("RTmodTrendJahre", txtRTmodTrendJahre.Text)


            sysparFNC.setSysPar("RTEndeProjektion", txtModRtProjektionEnde.Text)

            ' One save after all values are set, so the parameters are persisted together.
            sysparFNC.saveSysPar()
            Return True


        Catch ex As Exception
            MsgBox("Fehler in Zeile 18550: " & ex.Message, vbExclamation, "HPR Pensionsrückstellung")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same defaults as fillPnlRTmod. The integers are converted to "1" and "0" for Text. Nothing
    ''' is stored until saveRTmod runs.
    ''' </summary>
    Private Sub cmdRTModStandardWerte_Click(sender As Object, e As EventArgs) Handles cmdRTModStandardWerte.Click
        txtRTmodqxaa.Text = 1
        txtRTmodix.Text = 1
        txtRTmodsx.Text = 1
        txtRTmodqxi.Text = 1
        txtRtModhx.Text = 1
        txtRtModqxr.Text = 1
        txtRtModqxw.Text = 1
        txtRtModyx.Text = 0

        txtRTAltersverschiebung.Text = "0"
        txtModRtProjektionEnde.Text = ""

    End Sub

    Private Sub cmdRTmodAbbruch_Click(sender As Object, e As EventArgs) Handles cmdRTmodAbbruch.Click
        goBack()
    End Sub

    ''' <summary>
    ''' Saves the calculation bases to the database first, so the external program sees current
    ''' values. The program gets the current database key as its "DATA_MDB=" argument and runs
    ''' without being waited for.
    ''' </summary>
    Private Sub mnuBestandsanalyse_Click(sender As Object, e As EventArgs) Handles mnuBestandsanalyse.Click
        Try
            If File.Exists(Path.Combine(applicationPath, "HPRBestandsanalyse.exe")) Then
                rechengrundlagen.saveRGToDB()

                Dim prozessExport1 As Process = Process.Start(Path.Combine(applicationPath, "HPRBestandsanalyse.exe"), "DATA_MDB=" & DATA_MDB)
            Else
                MsgBox(Path.Combine(applicationPath, "HPRBestandsanalyse.exe") & " nicht vorhanden", vbInformation, "HPR Pensionsrückstellung")
                Exit Sub

            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 18752: " & ex.Message, vbExclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Several buttons share save() and abbrechen(), so their behavior cannot differ.
    ''' </summary>
    Private Sub cmdSaveModRT_Click(sender As Object, e As EventArgs) Handles cmdSaveModRT.Click
        save()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        save()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        abbrechen()
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        abbrechen()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        save()
    End Sub

    ''' <summary>
    ''' Logs on through frmLogin, then swaps the shared connection and rebuilds the form around it.
    ''' Returns True on success or when the database is master. Returns False on cancel, failed
    ''' login or when the user keeps unsaved edits. After an exception it also returns False, the
    ''' Boolean default.
    ''' </summary>
    Private Function openSQLSERVER(serverName As String, db As String, authMode As String, userId As String, newSQLBestand As String) As Boolean

        Dim frmLogin As frmLogin
        Dim loginSuccess As Boolean

        Try
            frmLogin = New frmLogin

            Try
                ' For "x/y" the two splits leave db as "y", the part after the first slash.
                If db.IndexOf("/") > -1 Then
                    db = db.Split("/")(1)
                    db = db.Split("/")(0)
                End If
                frmLogin.init(serverName, db, authMode, userId, "Anmelden")
                ' Windows authentication ("W", any case) logs on without the dialog; any other
                ' mode shows it, and cancelling disposes the form and returns False.
                If authMode.ToUpper = "W" Then
                    frmLogin.do_login("", "", serverName, db, "Anmelden", authMode, False, False)
                Else
                    frmLogin.ShowDialog()
                    If frmLogin.cancelAction Then
                        frmLogin.Dispose()
                        Return False
                    End If
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 19410:" & ex.Message & vbCrLf & ex.StackTrace, vbExclamation, "HPR Pensionsrückstellung")
            End Try

            ' Read even after an exception in the block above, so a failed login ends in the False
            ' branch.
            loginSuccess = frmLogin.getLoginSuccess

            If loginSuccess Then

                ' Checked before closeDB, so answering to cancel keeps the old connection open and
                ' untouched.
                If lookForDirtyPanelOrCancel() Then
                    ScreenWait(False, "")
                    Return False
                End If

                closeDB()

                hpr5Conn = frmLogin.getConn

                ' A master connection stops here, after the swap, with no recent list entry,
                ' checks or screen rebuild.
                If hpr5Conn.db.ToLower = "master" Then
                    Return True
                End If
                If frmLogin.getAuthMode() = "W" Then
                    sqlAuthMode = "W"
                Else
                    sqlAuthMode = "S"
                End If

                ' The recent list gets the old key before DATA_MDB is overwritten. The new key has
                ' the form mode:source:db, for example "S:server:dbname".
                recentlist.addRecentList(DATA_MDB, sqlAuthMode & ":" & hpr5Conn.source & ":" & hpr5Conn.db)
                DATA_MDB = sqlAuthMode & ":" & hpr5Conn.source & ":" & hpr5Conn.db
                My.Settings.LetzteDatenbank = DATA_MDB

                checkDatabases(hpr5Conn, -1)
                checkSQLDatabase()

                frmLogin.Close()
                frmLogin = Nothing

                Call DBInfo.init(hpr5Conn)

                ' An empty argument asks getSQLBestand. "stichtag/bestand" is looked up by
                ' Stichtagtext and Bestand with single quotes doubled. Anything else is taken as
                ' the numeric id.
                If newSQLBestand <> "" Then
                    If newSQLBestand.IndexOf("/") > -1 Then
                        Dim tagesdatum As String
                        Dim bestand As String
                        Dim result As Object
                        bestand = newSQLBestand.Split("/")(1)
                        tagesdatum = newSQLBestand.Split("/")(0)

                        result = hpr5Conn.CallSQL("SELECT id from sqlbestand WHERE Stichtagtext='" & tagesdatum.Replace("'", "''") & "' AND Bestand='" & bestand.Replace("'", "''") & "'", True, False)

                        ' A failed lookup is shown and falls back to getSQLBestand instead of
                        ' aborting the logon.
                        If TypeOf result Is Exception Then
                            MsgBox(result.ToString)
                            SQLBestand = getSQLBestand()
                        Else
                            newSQLBestand = result
                            SQLBestand = CInt(newSQLBestand)
                        End If
                    Else
                        SQLBestand = CInt(newSQLBestand)
                    End If
                Else
                    SQLBestand = getSQLBestand()
                End If


                readBenutzerBerechtigungen(hpr5Conn.userid, "*")

                buildStartScreen()

                Try

                    ' -1 means no stock is selected. Otherwise the display name becomes
                    ' "Stichtag/Bestand". Any error while reading it is ignored and leaves
                    ' SQLBestandName as it was.
                    If SQLBestand > -1 Then

                        Dim dt As DataTable
                        Dim multiDs As clsMultiDS
                        Dim dr As DataRow


                        multiDs = New clsMultiDS("SELECT stichtag , bestand FROM SQLBestand WHERE id=" & CStr(SQLBestand), "SQLBestand", hpr5Conn, False, Nothing, False)

                        dt = multiDs.DataTable("SQLBestand")
                        If dt.Rows.Count > 0 Then
                            dr = dt.Rows(0)
                            SQLBestandName = dr.Item("Stichtag") & "/" & dr.Item("Bestand")
                        Else
                            SQLBestandName = ""
                        End If
                    Else
                        SQLBestandName = ""
                    End If
                Catch ex As Exception

                End Try

                ' Status bar shows source/db, plus the stock name when one is selected.
                If SQLBestand = -1 Then
                    globFrmBestand.StatusStripDatenbank.Text = hpr5Conn.source & "/" & hpr5Conn.db
                Else
                    globFrmBestand.StatusStripDatenbank.Text = hpr5Conn.source & "/" & hpr5Conn.db & "/" & SQLBestandName
                End If
                doNothing = False
                ' The first client is selected and shown; with no clients the person list is
                ' emptied instead.
                If lstMandanten.Items.Count > 0 Then
                    lstMandanten.Items(0).Selected = True
                    showMandant(False)
                Else
                    lstPersonen.Items.Clear()
                End If

                buildScreenSQLSERVER()
                Return True
            End If
            ' Only the failure path disposes here; the success path closed the login form earlier.
            frmLogin.Dispose()
            Return False

        Catch ex As Exception
            MsgBox("Fehler in Zeile 19300:" & ex.Message, vbExclamation, "HPR Pensionsrückstellung")
        End Try


    End Function

    ''' <summary>
    ''' Joins the Tag of each selected client with commas, e.g. tags 3, 7 and 12 give "3,7,12". With
    ''' no selection it returns -1, which becomes the string "-1".
    ''' </summary>
    Private Function getSelektierteMAndanten() As String
        Dim myListViewItem As ListViewItem
        Dim result As String = ""
        If lstMandanten.SelectedItems.Count = 0 Then
            Return -1
        End If
        For Each myListViewItem In lstMandanten.SelectedItems
            If result.Length = 0 Then
                result = myListViewItem.Tag
            Else
                result = result & "," & myListViewItem.Tag
            End If

        Next

        Return result

    End Function

    ''' <summary>
    ''' Compacting is visible only with save permission, user management follows glob_BV, and
    ''' changing the user password stays disabled in this mode.
    ''' </summary>
    Private Sub buildScreenSQLSERVER()
        mnuDatenbankKennwort.Visible = True
        mnuBestandsanalyse.Enabled = False  'verwenden Sie den Befehl „Bestandsanalyse in Excel durchführen“


        mnuDatenAusHPR4Importieren.Visible = False
        mnuDBKomprimieren.Visible = berechtigungSpeichern
        mnuDBSichern.Visible = True
        mnuDBWiederherstellen.Visible = True
        tlSeparatorDBACCESS.Visible = False
        mnuPlanungsBaustein.Visible = False
        tlSeparatorKennwort.Visible = False
        mnuBenutzerKennwortAendern.Enabled = False
        mnuBenutzerverwaltung.Enabled = glob_BV

    End Sub

    ''' <summary>
    ''' Here hpr5Conn.db is used as a file path. Files above 2,000,000,000 bytes trigger a warning
    ''' to compact.
    ''' </summary>
    Private Sub buildScreenACCESS()
        mnuBestandsanalyse.Enabled = True
        mnuDBKomprimieren.Visible = True
        mnuDBSichern.Visible = True
        mnuDBWiederherstellen.Visible = False
        tlSeparatorDBACCESS.Visible = True
        ' The planning module is shown only if it is already enabled.
        mnuPlanungsBaustein.Visible = mnuPlanungsBaustein.Enabled

        mnuDatenbankKennwort.Visible = True
        tlSeparatorKennwort.Visible = True
        mnuBenutzerverwaltung.Enabled = glob_BV
        mnuBenutzerKennwortAendern.Enabled = glob_BV

        If My.Computer.FileSystem.GetFileInfo(hpr5Conn.db).Length > 2000000000 Then
            MsgBox("Der Bestand hat beinahe die maximale Größe erreicht. Verkleinern Sie die Datei über den Menüpunkt Bestand > Komprimieren.", vbExclamation, "HPR Pensionsrückstellung")
        End If
        ' Colors are applied only when the global SQL Server flag is set.
        If glob_SQLSERVER Then
            setzeFarben(Me)
        End If


    End Sub

    ''' <summary>
    ''' Clearing the shared fields opens the logon empty; an empty authMode is not "W", so the
    ''' dialog is shown.
    ''' </summary>
    Private Sub mnuSQLServerLogin_Click(sender As Object, e As EventArgs) Handles mnuSQLServerLogin.Click
        dataBaseName = ""
        serverName = ""
        authMode = ""
        userId = ""
        openSQLSERVER(serverName, dataBaseName, authMode, userId, "")
    End Sub

    ''' <summary>
    ''' Takes the server from the current connection, otherwise from HPRconfig.xml. Creates a
    ''' database named "HPR_" plus the date as yyyyMMdd, then opens it through openSQLSERVER.
    ''' </summary>
    Private Sub SQLcreateNewDB()
        Dim newConn As clsConn

        Dim filecontent As String
        Try
            Dim xmldoc As XmlDocument
            ' Reading the source fails without a connection; the error is ignored and serverName
            ' keeps its previous value.
            Try
                serverName = hpr5Conn.source
            Catch ex As Exception

            End Try

            If serverName = "" Then


                If File.Exists(Path.Combine(applicationPath, "HPRconfig.xml")) Then

                    Using reader As StreamReader = New StreamReader(Path.Combine(applicationPath, "HPRconfig.xml"), System.Text.Encoding.Default)

                        filecontent = reader.ReadToEnd
                        'Schreibe Inhalt in Objekt

                    End Using


                    dataBaseName = ""
                    serverName = ""
                    authMode = ""
                    userId = ""


                    xmldoc = New XmlDocument
                    ' With no resolver, external resources referenced by the XML are not loaded.
                    xmldoc.XmlResolver = Nothing

                    xmldoc.LoadXml(filecontent.ToString)

                    Dim i As Integer
                    ' Expects entries as children of the last child of the last node, each with
                    ' "key" and "value" attributes. Keys are compared in lower case, and an entry
                    ' without "key" throws into the outer handler.
                    For i = 0 To xmldoc.LastChild.LastChild.ChildNodes.Count - 1
                        Select Case xmldoc.LastChild.LastChild.ChildNodes(i).Attributes("key").Value.ToLower
                            Case "databasename"
                                dataBaseName = xmldoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                            Case "servername"
                                serverName = xmldoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                            Case "authmode"
                                authMode = xmldoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                            Case "userid"
                                userId = xmldoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                        End Select
                    Next

                End If
            Else
                ' With an existing connection the auth mode comes from PrAllg.sqlAuthMode and
                ' userId keeps its current value.
                authMode = PrAllg.sqlAuthMode
            End If


            newConn = doNewDatabase(serverName, "HPR_" & Now.ToString("yyyyMMdd"), authMode, userId)

            If newConn IsNot Nothing Then

                ' A connection string containing "USER ID" in any case means SQL authentication
                ' (empty mode shows the dialog); otherwise Windows authentication logs on
                ' directly.
                If newConn.GetConnStr.IndexOf("USER ID", StringComparison.CurrentCultureIgnoreCase) > -1 Then
                    authMode = ""
                Else
                    authMode = "W"
                End If
                openSQLSERVER(newConn.source, newConn.db, authMode, newConn.userid, "")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 20031: " & ex.Message, vbInformation, "HPR Pensionsrückstellung")
        End Try

    End Sub

    ''' <summary>
    ''' Selecting all on entry lets typing replace the old password instead of appending to it.
    ''' </summary>
    Private Sub txtKennwortBisher_Enter(sender As Object, e As EventArgs) Handles txtKennwortBisher.Enter
        txtKennwortBisher.SelectAll()
    End Sub

    Private Sub txtNeuesKennwort_Enter(sender As Object, e As EventArgs) Handles txtNeuesKennwort.Enter
        txtNeuesKennwort.SelectAll()
    End Sub

    Private Sub txtNeuesKennwortBest_Enter(sender As Object, e As EventArgs) Handles txtNeuesKennwortBest.Enter
        txtNeuesKennwortBest.SelectAll()
    End Sub

    Private Sub cmdBVSqlServerCancel_Click(sender As Object, e As EventArgs) Handles cmdBVSqlServerCancel.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' Only delegates; all saving logic is in saveBVSqlServer.
    ''' </summary>
    Private Sub cmdBVSqlServerOK_Click(sender As Object, e As EventArgs) Handles cmdBVSqlServerOK.Click
        saveBVSqlServer()
    End Sub
End Class
