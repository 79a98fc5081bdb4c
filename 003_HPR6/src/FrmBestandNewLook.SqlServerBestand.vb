' Validates and stores the RT modification inputs as system parameters, starts the external
' Bestandsanalyse program, and opens SQL Server databases through a frmLogin dialog. openSQLSERVER
' is the central path: it logs in, closes the current database, records the new connection in
' DATA_MDB and the settings, checks the database, resolves which SQLBestand to show, then rebuilds
' the start screen and menus. SQLcreateNewDB feeds it the connection of a newly created database,
' taking the server details from the open connection or from HPRconfig.xml. Several buttons share
' save() and abbrechen(), and buildScreenACCESS is the Access counterpart of buildScreenSQLSERVER.
Option Strict Off
Option Explicit On

Imports System.Data.SqlTypes
Imports System.Xml

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks every RT input before writing any parameter, so a failed check leaves the stored
    ''' values untouched; it returns False at the first failing field and True only after saveSysPar
    ''' ran.
    ''' </summary>
    Private Function saveRTmod() As Boolean
        Try

            ' The seven factor boxes use the factor check, while yx uses the summand check below.
            If modRT.plausiRTModTextFaktoren(txtRTmodqxaa) = False Then
                Return False
            End If
            If modRT.plausiRTModTextFaktoren(txtRTmodqxi) = False Then
                Return False
            End If
            If modRT.plausiRTModTextFaktoren(txtRTmodsx) = False Then
                Return False
            End If
            If modRT.plausiRTModTextFaktoren(txtRTmodix) = False Then
                Return False
            End If
            If modRT.plausiRTModTextFaktoren(txtRtModhx) = False Then
                Return False
            End If
            If modRT.plausiRTModTextFaktoren(txtRtModqxr) = False Then
                Return False
            End If
            If modRT.plausiRTModTextFaktoren(txtRtModqxw) = False Then
                Return False
            End If
            If modRT.plausiRTModTextSummand(txtRtModyx) = False Then
                Return False
            End If
            If IsNumeric(txtRTAltersverschiebung.Text) = False Then
                txtRTAltersverschiebung.Focus()
                MsgBox("Altersverschiebung Zahlenwert erwartet",
                       MsgBoxStyle.Information,
                       "HPR Pensionsrückstellung")
                Return False
            End If
            ' With Option Strict Off the text is converted to a number for the comparison, and
            ' both bounds are inclusive: "-25" and "25" pass, "26" fails.
            If txtRTAltersverschiebung.Text < -25 Or txtRTAltersverschiebung.Text > 25 Then
                txtRTAltersverschiebung.Focus()
                MsgBox("Altersverschiebung nur im Bereich -25 bis +25 zulässig",
                       MsgBoxStyle.Information,
                       "HPR Pensionsrückstellung")
                Return False
            End If
            ' Trimming first makes a box holding only spaces count as empty, so no projection end
            ' is checked and an empty value is stored.
            txtModRtProjektionEnde.Text = txtModRtProjektionEnde.Text.Trim
            If txtModRtProjektionEnde.Text <> "" Then
                If IsNumeric(txtModRtProjektionEnde.Text) = False Then
                    txtModRtProjektionEnde.Focus()
                    MsgBox("Projektionsende Zahlenwert erwartet",
                           MsgBoxStyle.Information,
                           "HPR Pensionsrückstellung")
                    Return False
                End If
                ' The accepted range runs from rgRTStartJahr to rgRTEndeProjektion, both
                ' inclusive; a value equal to rgRTStartJahr passes.
                If CInt(txtModRtProjektionEnde.Text) < rgRTStartJahr Then
                    txtModRtProjektionEnde.Focus()
                    MsgBox("Projektionsende muss größer als " & rgRTStartJahr & " sein",
                           MsgBoxStyle.Information,
                           "HPR Pensionsrückstellung")
                    Return False
                End If
                If CInt(txtModRtProjektionEnde.Text) > rgRTEndeProjektion Then
                    txtModRtProjektionEnde.Focus()
                    MsgBox("Projektionsende kann in dieser Version von HPR das Geburtsjahr " & rgRTEndeProjektion &
                           " nicht überschreiten." &
                           vbNewLine &
                           "Bitte wenden Sie sicht ggf. an den Support von HPR.",
                           MsgBoxStyle.Information,
                           "HPR Pensionsrückstellung")
                    Return False
                End If
            End If


            ' Reached only when all checks passed; the parameters are then persisted by
            ' saveSysPar.
            setSysPar("RTmodqxaa", txtRTmodqxaa.Text)
            setSysPar("RTmodIX", txtRTmodix.Text)
            setSysPar("RTmodsx", txtRTmodsx.Text)
            setSysPar("RTmodhx", txtRtModhx.Text)
            setSysPar("RTmodqxr", txtRtModqxr.Text)
            setSysPar("RTmodqxw", txtRtModqxw.Text)
            setSysPar("RTmodyx", txtRtModyx.Text)
            setSysPar("RTmodqxi", txtRTmodqxi.Text)
            setSysPar("altersverschiebung", txtRTAltersverschiebung.Text)
            setSysPar("RTmodTrendJahre", txtRTmodTrendJahre.Text)
            setSysPar("RTEndeProjektion", txtModRtProjektionEnde.Text)

            saveSysPar()

            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 18550: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the boxes with neutral defaults (factors 1, summand yx 0, age shift 0, no projection
    ''' end) without saving; the user still has to save.
    ''' </summary>
    Private Sub cmdRTModStandardWerte_Click(eventSender As Object, eventArgs As EventArgs) Handles _
        cmdRTModStandardWerte.Click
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

    Private Sub cmdRTmodAbbruch_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdRTmodAbbruch.Click
        goBack()
    End Sub

    Private Sub mnuBestandsanalyse_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuBestandsanalyse.Click
        Try

            ' The program runs only if it sits in the application folder; saveRGToDB is called
            ' first so the current Rechengrundlagen are in the database, and the open database is
            ' passed as DATA_MDB argument.
            If System.IO.File.Exists(applicationPath & "\HPRBestandsanalyse.exe") Then
                rechengrundlagen.saveRGToDB()

                Dim checkProc As Process
                checkProc = Process.Start(applicationPath & "\HPRBestandsanalyse.exe", "DATA_MDB=" & DATA_MDB)
            Else
                MsgBox(applicationPath & "\HPRBestandsanalyse.exe nicht vorhanden", MsgBoxStyle.Information,
                       "HPR Pensionsrückstellung")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 18752: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub cmdSaveModRT_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdSaveModRT.Click
        save()
    End Sub

    ''' <summary>
    ''' Button9 and Button11 save like cmdSaveModRT; Button8 and Button10 cancel via abbrechen.
    ''' </summary>
    Private Sub Button9_Click(eventSender As Object, eventArgs As EventArgs) Handles Button9.Click
        save()
    End Sub

    Private Sub Button8_Click(eventSender As Object, eventArgs As EventArgs) Handles Button8.Click
        abbrechen()
    End Sub

    Private Sub Button10_Click(eventSender As Object, eventArgs As EventArgs) Handles Button10.Click
        abbrechen()
    End Sub

    Private Sub Button11_Click(eventSender As Object, eventArgs As EventArgs) Handles Button11.Click
        save()
    End Sub

    ''' <summary>
    ''' Returns True once a login succeeded and the database is set up (or right after login to
    ''' "master"), False on cancel or failed login; newSQLBestand may be empty, an id, or
    ''' "Stichtagtext/Bestand".
    ''' </summary>
    Private Function openSQLSERVER(serverName As String, db As String, authMode As String, userId As String,
                                   newSQLBestand As String) As Boolean
        Try
            Dim myForm = New frmLogin

            Try
                ' For a name with a slash the part after the first slash is kept: "A/B" and
                ' "A/B/C" both give "B".
                If db.IndexOf("/") > -1 Then
                    db = db.Split("/")(1)
                    db = db.Split("/")(0)
                End If
                myForm.init(serverName, db, authMode, userId, "Anmelden")

                ' Windows authentication ("W", any case) logs in directly without showing the
                ' dialog; every other mode shows it, and cancelling ends here with False.
                If authMode.ToUpper = "W" Then
                    myForm.do_login("", "", serverName, db, "Anmelden", authMode)
                Else
                    myForm.ShowDialog()
                    If myForm.cancelAction Then
                        myForm.Dispose()
                        Return False
                    End If
                End If
            Catch ex As Exception
                ' Errors while logging in are only reported; getLoginSuccess below still decides
                ' the outcome.
                MsgBox("Fehler in Zeile 19410:" & ex.Message & vbNewLine & ex.StackTrace,
                       MsgBoxStyle.Exclamation,
                       "HPR Pensionsrückstellung")
            End Try

            If myForm.getLoginSuccess Then
                ' Unsaved panel changes are handled before the current database is closed; if the
                ' user cancels, the old state stays.
                If lookForDirtyPanelOrCancel() Then
                    ScreenWait(False, "")
                    Return False
                End If

                closeDB()

                hpr5Conn = myForm.getConn
                ' For the master database the connection is kept but DATA_MDB, Bestand and screen
                ' are left as they were.
                If hpr5Conn.db.ToLower = "master" Then
                    Return True
                End If

                If myForm.getAuthMode = "W" Then
                    PrAllg.sqlAuthMode = "W"
                Else
                    PrAllg.sqlAuthMode = "S"
                End If

                ' DATA_MDB becomes "mode:server:database", e.g. "S:SRV1:HPR"; the same string is
                ' stored as the last used database in the settings.
                addRecentList(DATA_MDB, sqlAuthMode & ":" & hpr5Conn.source & ":" & hpr5Conn.db)
                DATA_MDB = sqlAuthMode & ":" & hpr5Conn.source & ":" & hpr5Conn.db
                My.Settings.LetzteDatenbank = DATA_MDB

                checkDatabases(hpr5Conn, -1)

                checkSQLDatabase()
                myForm.Close()
                myForm = Nothing

                DBInfo.init(hpr5Conn)

                ' "Stichtagtext/Bestand" is looked up by its id with single quotes doubled; a
                ' query error is shown and the default Bestand from getSQLBestand is used instead.
                ' A value without slash, e.g. "5", is taken as the id directly.
                If newSQLBestand <> "" Then
                    If newSQLBestand.IndexOf("/") > -1 Then
                        Dim bestand As String = newSQLBestand.Split("/")(1)
                        Dim stichtag As String = newSQLBestand.Split("/")(0)

                        Dim help As Object = hpr5Conn.CallSQL("SELECT id from sqlbestand WHERE Stichtagtext='" &
                                                              stichtag.Replace("'", "''") & "' AND Bestand='" &
                                                              bestand.Replace("'", "''") & "'", True, False)
                        If TypeOf (help) Is Exception Then
                            MsgBox(help.ToString)
                            newSQLBestand = getSQLBestand()
                        Else
                            newSQLBestand = help
                        End If
                    End If
                    SQLBestand = CInt(newSQLBestand)
                Else
                    SQLBestand = getSQLBestand()
                End If

                readBenutzerBerechtigungen(hpr5Conn.userid, "*")

                buildStartScreen()

                Try
                    ' -1 means no Bestand is selected; otherwise the name "Stichtag/Bestand" is
                    ' read for the status strip.
                    If SQLBestand > -1 Then
                        Dim strSQLBnd As String = "SELECT stichtag , bestand FROM SQLBestand WHERE id=" & SQLBestand
                        Dim mySQLBnd As New clsMultiDS(strSQLBnd, "SQLBestand", hpr5Conn, False, Nothing, False)
                        Dim ds As DataTable = mySQLBnd.DataTable("SQLBestand")
                        Dim row As DataRow
                        If ds.Rows.Count > 0 Then
                            row = ds.Rows(0)
                            sqlBestandName = row("Stichtag") & "/" & row("Bestand")
                        Else
                            sqlBestandName = ""
                        End If
                    Else
                        sqlBestandName = ""
                    End If
                Catch ex As Exception
                    ' nur zur Sicherheit
                End Try

                If SQLBestand = -1 Then
                    globFrmBestand.StatusStripDatenbank.Text = hpr5Conn.source & "/" & hpr5Conn.db
                Else
                    globFrmBestand.StatusStripDatenbank.Text = hpr5Conn.source & "/" & hpr5Conn.db & "/" & sqlBestandName
                End If

                doNothing = False

                ' With Mandanten present the first one is selected and shown; with none the person
                ' list is cleared.
                If lstMandanten.Items.Count > 0 Then
                    lstMandanten.Items(0).Selected = True
                    showMandant(False)
                Else
                    lstPersonen.Items.Clear()
                End If

                buildScreenSQLSERVER()

                Return True
            End If
            ' Reached only when the login did not succeed.
            myForm.Dispose()
            Return False
        Catch ex As Exception
            ' After this message the function returns its default, False.
            MsgBox("Fehler in Zeile 19300:" & ex.Message,
                   MsgBoxStyle.Exclamation,
                   "HPR Pensionsrückstellung")
        End Try
    End Function

    ''' <summary>
    ''' Joins the Tags of all selected Mandanten with commas, e.g. "3,7"; with none selected it
    ''' returns -1, which becomes the string "-1".
    ''' </summary>
    Private Function getSelektierteMAndanten() As String
        Dim retval As String = ""
        If lstMandanten.SelectedItems.Count = 0 Then
            Return -1
        End If
        Dim mandant As ListViewItem
        For Each mandant In lstMandanten.SelectedItems
            If retval.Length = 0 Then
                retval = mandant.Tag
            Else
                retval = retval & "," & mandant.Tag
            End If
        Next
        Return retval
    End Function

    ''' <summary>
    ''' Menu state for SQL Server: compression only with berechtigungSpeichern, user management per
    ''' glob_BV, Bestandsanalyse disabled and the Access-only entries hidden.
    ''' </summary>
    Private Sub buildScreenSQLSERVER()
        mnuDatenbankKennwort.Visible = True
        mnuBestandsanalyse.Enabled = False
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

    Private Sub buildScreenACCESS()
        mnuBestandsanalyse.Enabled = True
        mnuDBKomprimieren.Visible = True
        mnuDBSichern.Visible = True
        mnuDBWiederherstellen.Visible = False
        tlSeparatorDBACCESS.Visible = True
        mnuPlanungsBaustein.Visible = mnuPlanungsBaustein.Enabled
        mnuDatenbankKennwort.Visible = True
        tlSeparatorKennwort.Visible = True
        mnuBenutzerverwaltung.Enabled = glob_BV
        mnuBenutzerKennwortAendern.Enabled = glob_BV

        ' Here hpr5Conn.db is the Access file path; above 2,000,000,000 bytes the file nears the 2
        ' GB limit of Access, so compressing is suggested.
        If My.Computer.FileSystem.GetFileInfo(hpr5Conn.db).Length > 2000000000 Then
            MsgBox(
                "Der Bestand hat beinahe die maximale Größe erreicht. Verkleinern Sie die Datei über den Menüpunkt Bestand > Komprimieren.",
                MsgBoxStyle.Exclamation,
                "HPR Pensionsrückstellung")
        End If

        If glob_SQLSERVER Then
            setzeFarben(Me)
        End If

    End Sub

    ''' <summary>
    ''' Clears the shared connection fields so the dialog opens blank; an empty authMode is not "W",
    ''' so the login dialog is always shown.
    ''' </summary>
    Private Sub SQLServerBToolStripMenuItem_Click(eventSender As Object, eventArgs As EventArgs) Handles _
        mnuSQLServerLogin.Click

        dataBaseName = ""
        serverName = ""
        authMode = ""
        userId = ""

        openSQLSERVER(serverName, dataBaseName, authMode, userId, "")
    End Sub

    Private Sub SQLcreateNewDB()
        Try
            ' Without an open connection this read can throw; the error is ignored and serverName
            ' keeps its previous value.
            Try
                serverName = hpr5Conn.source
            Catch ex As Exception
            End Try
            ' Only without a known server are the last connection details read from HPRconfig.xml;
            ' with one, the current authentication mode is reused.
            If serverName = "" Then
                ' letzte Verbindung lesen
                If System.IO.File.Exists(applicationPath & "\HPRconfig.xml") Then
                    Dim rtdString As String
                    Using reader As New System.IO.StreamReader(applicationPath & "\HPRconfig.xml",
                                                               System.Text.Encoding.[Default])
                        rtdString = reader.ReadToEnd()
                    End Using

                    dataBaseName = ""
                    serverName = ""
                    authMode = ""
                    userId = ""
                    Dim xmlDoc As XmlDocument = New XmlDocument()
                    ' No external resources such as DTDs are resolved while loading the file.
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.LoadXml(rtdString.ToString())
                    ' Each child of the last node inside the document's last node is one setting
                    ' with "key" and "value" attributes; keys match in any case and unknown keys
                    ' are ignored.
                    For i = 0 To xmlDoc.LastChild.LastChild.ChildNodes.Count - 1
                        Select Case xmlDoc.LastChild.LastChild.ChildNodes(i).Attributes("key").Value.ToLower
                            Case "databasename"
                                dataBaseName = xmlDoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                            Case "servername"
                                serverName = xmlDoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                            Case "authmode"
                                authMode = xmlDoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                            Case "userid"
                                userId = xmlDoc.LastChild.LastChild.ChildNodes(i).Attributes("value").Value
                        End Select
                    Next
                End If
            Else
                authMode = sqlAuthMode
            End If

            Dim myConn As clsConn
            ' The new database is named "HPR_" followed by today's date in yyyyMMdd form; Nothing
            ' means it was not created.
            myConn = doNewDatabase(serverName, "HPR_" & Now().ToString("yyyyMMdd"), authMode, userId)

            If Not (myConn Is Nothing) Then
                ' A connection string containing "USER ID" (any case) means SQL login, so authMode
                ' "" makes openSQLSERVER show the dialog; otherwise "W" logs in with Windows
                ' authentication directly.
                If myConn.GetConnStr.IndexOf("USER ID", StringComparison.CurrentCultureIgnoreCase) > -1 Then
                    authMode = ""
                Else
                    authMode = "W"
                End If
                openSQLSERVER(myConn.source, myConn.db, authMode, myConn.userid, "")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 20031: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets the user overwrite the password field at once.
    ''' </summary>
    Private Sub txtKennwortBisher_Enter(eventSender As Object, eventArgs As EventArgs) Handles txtKennwortBisher.Enter
        txtKennwortBisher.SelectAll()
    End Sub

    Private Sub txtNeuesKennwort_Enter(eventSender As Object, eventArgs As EventArgs) Handles txtNeuesKennwort.Enter
        txtNeuesKennwort.SelectAll()
    End Sub

    Private Sub txtNeuesKennwortBest_Enter(eventSender As Object, eventArgs As EventArgs) Handles _
        txtNeuesKennwortBest.Enter
        txtNeuesKennwortBest.SelectAll()
    End Sub

    Private Sub cmdBVSqlServerCancel_Click(eventSender As Object, eventArgs As EventArgs) Handles _
        cmdBVSqlServerCancel.Click
        abbrechen()
    End Sub

    ''' <summary>
    ''' OK stores the user management entries through saveBVSqlServer; Cancel discards them via
    ''' abbrechen.
    ''' </summary>
    Private Sub cmdBVSqlServerOK_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdBVSqlServerOK.Click
        saveBVSqlServer()
    End Sub

End Class
