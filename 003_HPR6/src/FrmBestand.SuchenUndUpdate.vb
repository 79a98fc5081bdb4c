' Handlers of the stock form for switching the stock database, searching persons and navigating to
' them, context-menu printing and calculation, and online updates. The person search turns the
' search field, the chosen column and the unchecked group and type filters into SQL text. It fills
' the info list from that query and passes the condition part to personenFillLstVw.
' Double-clicking an info-list row loads that person, selects the person's mandant and refreshes
' the person list. The update check handles at most one kind of update per click, in a fixed
' order.
Option Explicit On

Imports System
Imports System.IO
Imports System.IO.File
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports System.Net
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

#Region "Datum"

    Private Sub changeDb(ByVal filepath As String)

        'Filepath wird Systemweit als Pfad zur Bestandsdatenbank gesetzt
        Dim IsValid As Collection = HPRDB.isHPR6ValidDB(filepath)
        ' The Collection from isHPR6ValidDB is read by the keys "ret" and "message"; 1 means an
        ' HPR-4 file, 2 means not a stock database, and any other value lets the switch go ahead.
        Select Case CShort(IsValid("ret"))
            Case 1
                MsgBox("Die Datei '" & filepath & "' ist eine HPR-4 Datenbank! Sie kann nur mit HPR Version 4 geöffnet werden." & vbNewLine & "Benutzen Sie ggf. das Menü 'Bestand->Import/Export->Daten aus HPR4 importieren' um die Daten zu übernehmen.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Exit Sub
            Case 2
                MsgBox("Die Datei '" & filepath & "' ist KEINE HPR Bestands Datenbank!" & vbNewLine & vbNewLine & IsValid("message"), MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Exit Sub
            Case Else
                ' Unsaved panel edits are checked before anything is closed, so cancelling here
                ' leaves the current database open and untouched.
                If lookForDirtyPanelOrCancel() Then
                    ScreenWait(False, "")
                    Exit Sub
                End If
                ' The old database is closed before the new path is set; if setDatabasesPath
                ' returns False the start screen is not rebuilt, but the rest of this branch still
                ' runs.
                closeDB()
                If setDatabasesPath(filepath) Then
                    If Not buildStartScreen() Then Exit Sub
                End If
                doNothing = False

                ' The first mandant is selected and shown; with no mandants the person list is
                ' emptied so no rows from the old database remain.
                If lstMandanten.Items.Count > 0 Then
                    lstMandanten.Items(0).Selected = True
                    showMandant(False)
                Else
                    lstPersonen.Items.Clear()
                End If

        End Select

    End Sub


    Private Sub mnuDBOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDBOpen.Click
        searchDatabase()
    End Sub



    Private Sub suchenPerson()

        Dim appendOrderBy As String = ""
        Dim appendWhere As String = ""
        Dim suchBegriff As String = txtSuchenPerson.Text.Trim
        Dim orderBy As String = ""
        Dim fieldname As String = ""
        Dim tSQL As String = ""
        Dim tSQLWhereOnly As String = ""

        ' orderBy holds the column that is searched and fieldname the column that is sorted.
        ' Example: "Nummer" searches and sorts by PersNr, while a Zusatz label searches
        ' ZusatzInfo1 or ZusatzInfo2 but sorts by Name.
        Select Case cmbSuchenPerson.Text.ToLower.Trim
            Case "name"
                orderBy = "Name"
                fieldname = "Name"
            Case "nummer"
                orderBy = "PersNr"
                fieldname = "PersNr"
            ' The two Zusatz entries are matched against their configured labels, lower-cased and
            ' trimmed; "name" and "nummer" are tested first, so a label equal to one of them never
            ' reaches these cases.
            Case LCase(Trim(getSysPar("BeschriftungZusatz1", "Zusatzinfo 1")))
                orderBy = "ZusatzInfo1"
                fieldname = "Name"
            Case LCase(Trim(getSysPar("BeschriftungZusatz2", "Zusatzinfo 2")))
                orderBy = "ZusatzInfo2"
                fieldname = "Name"
            Case "hinweis"
                orderBy = "Bemerkungen"
                fieldname = "Name"
            Case "status"
                fieldname = "Name"
        End Select
        ' There is no leading space here; the ORDER BY text follows the last quote of the
        ' condition directly.
        appendOrderBy = "ORDER BY " & fieldname

        'Wurde ein Suchbegriff eingegeben?
        If suchBegriff.Trim = "?" Then
            ' A single "?" matches every row whose search column is not empty, e.g. " Name <> ''".
            appendWhere = " " & orderBy & " <> ''"
        ElseIf suchBegriff.Contains("|") Then
            ' Each "|"-separated term becomes its own LIKE on the search column, joined by OR,
            ' with single quotes doubled and put in brackets. Example: "Meier|O'Neil" on Name gives
            ' " (Name LIKE '%Meier%' OR Name LIKE '%O''Neil%')".
            appendWhere = " (" & orderBy & " LIKE '%" & Join(suchBegriff.Replace("'", "''").Split("|"), "%' OR " & orderBy & " LIKE '%") & "%')"
        ElseIf suchBegriff.Contains(vbCrLf) Then
            ' Multi-line input, such as a pasted column of names, is turned into the same
            ' "|"-separated form that the branch above uses.
            Dim strLine As String = ""
            Dim strNew As String = ""
            For Each strLine In suchBegriff.Split(vbCrLf)
                ' Every line is trimmed of spaces and tabs, inner whitespace is collapsed, any CR
                ' or LF left in it is stripped, and a "|" is appended.
                strNew &= CleanString(TrimAllWhitespace(strLine)).Replace(vbLf, "").Replace(vbCr, "") & "|"
            Next
            ' Appending ")" and replacing "|)" drops only the trailing separator. Example: lines
            ' "Meier" and "Schulz" give "Meier|Schulz|", then "Meier|Schulz|)", then
            ' "Meier|Schulz". An empty line still leaves an empty term, which becomes LIKE '%%'.
            suchBegriff = (strNew & ")").Replace("|)", "").Trim
            appendWhere = " (" & orderBy & " LIKE '%" & Join(suchBegriff.Replace("'", "''").Split("|"), "%' OR " & orderBy & " LIKE '%") & "%')"
        Else
            ' A single term is matched anywhere in the column, with its quotes doubled, e.g. "Mei"
            ' gives " Name LIKE '%Mei%'".
            appendWhere = " " & orderBy & " LIKE '%" & suchBegriff.Replace("'", "''") & "%'"
        End If

        ' whereAdd collects one "AND column <> 'value'" clause for every unchecked filter entry,
        ' so unchecked groups or supply types are excluded.
        Dim whereAdd As String = ""
        Try
            Cursor = Cursors.WaitCursor
            'Prüfen ob bei Personengruppe oder Versorgungsart Filter gesetzt wurde
            'Wenn ja den entsprechenden Filter aufbauen
            Dim checkedFilter As Boolean = True
            Dim c As Integer

            'Personengruppe
            For c = 0 To chkLBFilterPersonengruppe.Items.Count - 1
                ' Any unchecked entry clears checkedFilter. Example: unchecking "Rentner" adds "
                ' AND Personengruppe <> 'Rentner'".
                If Not chkLBFilterPersonengruppe.GetItemChecked(c) Then
                    checkedFilter = False
                    whereAdd &= " AND Personengruppe <> '" & chkLBFilterPersonengruppe.Items(c).ToString.Replace("'", "''") & "'"
                End If
            Next
            'Versorgungsart
            For c = 0 To chkLBFilterVersorgungsart.Items.Count - 1
                If Not chkLBFilterVersorgungsart.GetItemChecked(c) Then
                    checkedFilter = False
                    whereAdd &= " AND Versorgungsart <> '" & chkLBFilterVersorgungsart.Items(c).ToString.Replace("'", "''") & "'"
                End If
            Next


            'Im Suchfield wurde kein Suchbegriff eingeben
            If txtSuchenPerson.Visible AndAlso txtSuchenPerson.Text.Trim.Length = 0 AndAlso checkedFilter = True Then
                show_msg("Bitte tragen Sie einen Begriff in das Suchfeld ein.", txtSuchenPerson, True, MsgBoxStyle.Exclamation)
            Else
                ' An empty search field with at least one unchecked filter searches by the filter
                ' clauses alone. No info-list query is run and tSQL stays empty.
                If txtSuchenPerson.Visible AndAlso txtSuchenPerson.Text.Trim.Length = 0 Then
                    tSQLWhereOnly = whereAdd
                Else
                    ' Every tSQLWhereOnly variant starts with AND and holds no WHERE keyword,
                    ' while tSQL is a full statement used only for the info list.
                    Select Case cmbSuchenPerson.Text.ToLower.Trim
                        Case LCase(Trim(getSysPar("BeschriftungZusatz2", "Zusatzinfo 2"))), _
                                LCase(Trim(getSysPar("BeschriftungZusatz1", "Zusatzinfo 1"))), _
                                "nummer", "name", "hinweis"
                            tSQL = "Select mid,id,Name,PersNr,Status from Person where" & appendWhere & whereAdd & appendOrderBy
                            tSQLWhereOnly = " AND" & appendWhere & whereAdd & appendOrderBy
                        Case "status"
                            ' The entry "<> OK" selects every status other than OK; any other
                            ' entry is matched exactly after its quotes are doubled.
                            If cmbSuchenStatus.Text = "<> OK" Then
                                tSQL = "Select mid,id,Name,PersNr,Status from Person where Status <> 'OK' order by Name"
                                tSQLWhereOnly = " and Status <> 'OK' " & whereAdd & appendOrderBy
                            Else
                                tSQL = "Select mid,id,Name,PersNr,Status from Person where Status = '" & cmbSuchenStatus.Text.Replace("'", "''") & "' order by Name"
                                tSQLWhereOnly = " and Status = '" & cmbSuchenStatus.Text.Replace("'", "''") & "' " & whereAdd & appendOrderBy
                            End If

                        ' Reached when the combo text matches none of the known fields, including
                        ' a Zusatz label that has been renamed since the list was filled.
                        Case Else
                            show_msg("Wählen Sie ein gültiges Feld aus in dem gesucht werden soll.", cmbSuchenPerson, True, MsgBoxStyle.Exclamation)
                            Exit Sub
                    End Select

                    'Infoliste
                    createGrdInfo(lstInfo)
                    lstInfo.Items.Clear()
                    listenstatus = "personsuchen"
                    ' The matching rows are read from the Person table of this clsMultiDS to build
                    ' the info list.
                    Dim mdsPerson As New clsMultiDS(tSQL, "Person", hpr5Conn, False, Nothing, False)
                    For Each rowIL As DataRow In mdsPerson.DataTable("Person").Rows

                        ' Rows without a mid or PersNr are skipped, so each info-list entry has
                        ' both keys.
                        If rowIL.Item("mid") Is DBNull.Value Then Continue For
                        If rowIL.Item("PersNr") Is DBNull.Value Then Continue For

                        'Infolistenfelder aufbauen und nur wenn kein Suchbegriff die Infoliste direkt zeigen
                        If Not suchBegriff.Contains("|") And Not suchBegriff.Contains(vbCrLf) And checkedFilter = True Then
                            ' Concatenating with "" turns a DBNull field into empty text before it
                            ' is passed on.
                            addInfoListItem(rowIL.Item("mid") & "", rowIL.Item("PersNr") & "", rowIL.Item("Name") & "", rowIL.Item("Status") & "", rowIL.Item("id") & "", colPID2MID)
                        End If
                    Next
                End If

                ' The condition part and the whole-stock checkbox are passed on whether or not the
                ' info list was filled.
                personenFillLstVw(False, tSQLWhereOnly, True, chkSuchenGanzerBestand.Checked)
            End If
        Catch ex As Exception
            MsgBox("Fehler bei der Suche: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' VB Trim removes only spaces, so spaces and tabs are stripped from each end in turn until
    ''' neither is left. Example: tab, " Meier ", tab gives "Meier". An empty string leaves both
    ''' loops at once.
    ''' </summary>
    Private Function TrimAllWhitespace(ByVal str As String) As String
        str = Trim(str)
        While Strings.Left(str, 1) = vbTab
            str = Trim(Mid(str, 2, Len(str) - 1))
        End While
        While Strings.Right(str, 1) = vbTab
            str = Trim(Strings.Left(str, Len(str) - 1))
        End While
        Return str
    End Function

    ''' <summary>
    ''' Tabs and CRLF become spaces, then double spaces are collapsed until InStr returns 0.
    ''' Example: "Anna", two tabs, "Meier" gives "Anna  Meier" and then "Anna Meier".
    ''' </summary>
    Function CleanString(ByVal strSource As String) As String
        strSource = Strings.Replace(strSource, vbTab, " ")
        strSource = Strings.Replace(strSource, vbCrLf, " ")
        Do While InStr(strSource, "  ")
            strSource = Strings.Replace(strSource, "  ", " ")
        Loop
        CleanString = Trim(strSource)
    End Function

    Private Sub btnSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSuchenPerson.Click
        suchenPerson()
    End Sub

    Private Sub mnuPersonSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPersonSuchen.Click
        ' alllowTabControlDeselect is raised only for the duration of SelectTab and lowered
        ' straight after, in the same way each time a tab is switched in this form.
        alllowTabControlDeselect = True
        pnlSuchenPerson.Visible = True
        pnlSuchenMandant.Visible = False
        tabControl1.SelectTab(TabPageSuchen)
        alllowTabControlDeselect = False
    End Sub

    Private Sub lstInfo_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles lstInfo.MouseDoubleClick
        ' The handler does nothing unless GlobalVars.glob_break is set.
        If Not GlobalVars.glob_break Then Exit Sub

        Try
            ' Sub item 5 of the info list row is read as the person id. With no selected row the
            ' indexing throws, and the Catch reports it and ends the handler.
            Dim PID As Long = CType(CType(sender, ListView).SelectedItems(0).SubItems.Item(5).Text, Long)

            'Zur Person wechseln
            fillPnlPerson(PID) 'Verhindert das löschen der MID im LstVw Mandanten
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabPerson)
            alllowTabControlDeselect = False

            'Berechtigungs-Abhängige Einstellungen vornehmen
            setBerechtigungen()

            'LetztePerson merken
            My.Settings.LetztePersonen = PID

            ' The mandant id is read from the first row of mdsPersonen's Person table after
            ' fillPnlPerson has run for PID, and it is stored as the last mandant.
            Dim DienstePersonenmid As Long = mdsPersonen.DataTable("Person").Rows(0).Item("MID")
            My.Settings.LetzteMandanten = mdsPersonen.DataTable("Person").Rows(0).Item("MID")

            'Mandant auswählen
            Dim lvi As ListViewItem
            ' Only the matching mandant stays selected; for it the person list is refilled without
            ' a condition, so the person below can be found in it.
            For Each lvi In lstMandanten.Items
                If lvi.Tag = DienstePersonenmid Then
                    lvi.Selected = True
                    lvi.EnsureVisible()
                    personenFillLstVw(False, "", False, False)
                Else
                    lvi.Selected = False
                End If
            Next

            Dim item As ListViewItem
            ' Earlier selections are cleared first, so only the found person ends up selected.
            For Each item In lstPersonen.SelectedItems
                item.Selected = False
            Next

            'Person auswählen
            For Each lvi In lstPersonen.Items
                ' The loop stops at the first row whose Tag equals PID; if none matches, no person
                ' is selected.
                If lvi.Tag = PID Then
                    lvi.Selected = True
                    lvi.EnsureVisible()
                    Exit Sub
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try

    End Sub

    Private Sub ctxPersonenSuchen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        alllowTabControlDeselect = True
        pnlSuchenPerson.Visible = True
        pnlSuchenMandant.Visible = False
        tabControl1.SelectTab(TabPageSuchen)
        alllowTabControlDeselect = False
    End Sub

    Private Sub mnuSystem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSystem.DropDownOpening
        ' Removing a lock is offered only while the lock icon is shown and the person or mandant
        ' tab is active; otherwise the entry is disabled.
        If StatusStripLockedIcon.Visible Then
            Select Case tabControl1.SelectedTab.Name
                Case tabPerson.Name
                    mnuSperrungloeschen.Enabled = True
                    mnuSperrungloeschen.ForeColor = My.Settings.FarbeHevorhebung
                Case tabMandant.Name
                    mnuSperrungloeschen.Enabled = True
                    mnuSperrungloeschen.ForeColor = My.Settings.FarbeHevorhebung
                Case Else
                    mnuSperrungloeschen.Enabled = False
            End Select
        Else
            mnuSperrungloeschen.Enabled = False
        End If

        ' A demo licence is marked by showing the licence entry in red; otherwise it takes the
        ' colour of the neighbouring entry.
        If isDemoLizenz Then
            mnuLizenz.ForeColor = Color.Red
        Else
            mnuLizenz.ForeColor = mnuBeihilfe.ForeColor
        End If


    End Sub

    Private Sub ctxPersonBerechnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonBerechnen.Click
        Try
            berechnen("")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 14780: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub ctxPersonDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxPersonDrucken.Click
        Dim strKriterium As String = ""
        ' The selected person Tags become a bracketed list. Example: Tags 12 and 15 give
        ' "(12,15,", then "(12,15,)", then "(12,15)". With no selection an empty criterion is
        ' passed.
        If lstPersonen.SelectedItems.Count <> 0 Then
            strKriterium = "("
            Dim itm As ListViewItem
            For Each itm In lstPersonen.SelectedItems
                strKriterium &= itm.Tag & ","
            Next
            strKriterium = (strKriterium & ")").Replace(",)", ")")
        End If
        listenDruck("Person", strKriterium)
    End Sub


    Private Sub ctxMandantDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantDrucken.Click
        listenDruck("Mandant", buildCustom)
    End Sub

    ''' <summary>
    ''' Builds the same bracketed id list from the selected mandants; with no selection or on any
    ''' exception it returns an empty string.
    ''' </summary>
    Function buildCustom() As String
        Try
            Dim strKriterium As String = ""
            If lstMandanten.SelectedItems.Count <> 0 Then
                strKriterium = "("
                Dim itm As ListViewItem
                For Each itm In lstMandanten.SelectedItems
                    strKriterium &= itm.Tag & ","
                Next
                strKriterium = (strKriterium & ")").Replace(",)", ")")
            End If
            Return strKriterium
        Catch ex As Exception
            Return ""
        End Try
    End Function


    Private Sub ctxMandantBerechnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantBerechnen.Click
        Try
            berechnen("")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 14793: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub cmbGeschlecht_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGeschlecht.SelectedIndexChanged
        fetchBeihilfe()
    End Sub

#End Region

#Region "Menü"


#End Region

#Region "UPDATE"

    Private Sub tlUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlUpdate.Click

        Dim Updatequelle As New WebClient
        Dim verfuegbareVersion As String = ""
        Dim aktuelleVersionen As New Collection
        Dim mdsUpdate As Collection = New Collection
        Dim tSQL As String = ""
        Dim newVersionText As String = ""

        ' Pending window messages are processed before the dirty-panel check and the online check
        ' start.
        Application.DoEvents()
        Try
            If lookForDirtyPanelOrCancel() Then
                Exit Sub
            End If

            ' A non-empty msg from checkUpdate ends the check and is shown as an information
            ' message at normalExit.
            Dim result As OnlineUpdate = checkUpdate()

            If result.msg <> "" Then
                newVersionText = result.msg
                GoTo normalExit
            End If

            If Not checkBerechtigungen() Then
                newVersionText = "Keine Berechtigungen!"
                GoTo normalExit
            End If

            ' The result flags are tested in the order program, system database, mortality tables,
            ' DB2, reports and message. Each branch ends the handler, so one click handles at most
            ' one kind of update.
            If result.result("Version") = True Then
                Dim versionFR As Version = modUpdate.getVersion(UpdateName.fr, updateRootPath & updateInfoFile)
                ' Without version data the jump lands at the end of the Try block, and execution
                ' goes on at normalExit, which shows the "no higher version" notice.
                If versionFR Is Nothing Then GoTo noVersion
                ' Answering No ends the handler without any further message.
                If MsgBox("Es ist eine neuere Version verfügbar. Diese beinhaltet folgende Erneuerungen: " & vbCrLf & versionFR.description & vbCrLf & " Soll die Aktualisierung jetzt geladen werden?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.No Then
                    Exit Sub
                Else
                    newVersionText = startUpdater()
                    ' Der Updater läuft und das Fenster ist geschlossen; "Keine höhere Version" gilt hier nicht.
                    Exit Sub
                End If

            End If

            If result.result("SystemDB") = True Then
                Dim neueVersion As Version = modUpdate.getVersion(UpdateName.systemDB, updateRootPath & updateInfoFile)
                If neueVersion Is Nothing Then Exit Sub
                Dim msg1 As String = "Es ist eine neuere System-Datenbank verfügbar. Diese beinhaltet folgende Erneuerungen: " & vbCrLf & neueVersion.description & vbCrLf & " Soll sie heruntergeladen werden?"
                Dim response As MsgBoxResult
                response = MsgBox(msg1, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                If response = MsgBoxResult.Yes Then
                    ' The system connection is closed before the file is replaced and the system
                    ' databases are opened again afterwards; the same close, load and reopen order
                    ' is used for the two databases below.
                    systemTabellen.hpr5SystemConn.CloseConn()
                    loadDB("hpr5system.mdb")
                    openSYSTEMDatabases()
                    MsgBox("Datenbank erfolgreich aktualisiert!")
                End If
                Exit Sub
            End If

            If result.result("hnDB") = True Then
                Dim neueVersion As Version = modUpdate.getVersion(UpdateName.hnDB, updateRootPath & updateInfoFile)
                If neueVersion Is Nothing Then Exit Sub
                Dim msg1 As String = "Es ist eine neuere Sterbetafal-Datenbank verfügbar. Diese beinhaltet folgende Erneuerungen: " & vbCrLf & neueVersion.description & vbCrLf & " Soll sie heruntergeladen werden?"
                Dim response As MsgBoxResult
                response = MsgBox(msg1, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                If response = MsgBoxResult.Yes Then
                    hprhnConn.CloseConn()
                    loadDB("hprhn.accdb")
                    hprhnConn.OpenConn()
                    MsgBox("Datenbank erfolgreich aktualisiert!")
                End If
                Exit Sub
            End If

            If result.result("DB2") = True Then
                Dim neueVersion As Version = modUpdate.getVersion(UpdateName.db2, updateRootPath & updateInfoFile)
                If neueVersion Is Nothing Then Exit Sub
                Dim msg1 As String = "Es ist eine neuere DB2-Datenbank verfügbar. Diese beinhaltet folgende Erneuerungen: " & vbCrLf & neueVersion.description & vbCrLf & " Soll sie heruntergeladen werden?"
                Dim response As MsgBoxResult
                response = MsgBox(msg1, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                If response = MsgBoxResult.Yes Then
                    hpr5db2Conn.CloseConn()
                    loadDB("hpr5db2.accdb")
                    hpr5db2Conn.OpenConn()
                    MsgBox("Datenbank erfolgreich aktualisiert!")
                End If
                Exit Sub
            End If

            If result.result("Reports") = True Then
                Dim neueVersion As Version = modUpdate.getVersion(UpdateName.reports, updateRootPath & updateInfoFile)
                If neueVersion Is Nothing Then Exit Sub
                Dim msg1 As String = "Es sind neue oder aktualisierte Reports verfügbar. Diese beinhalten folgende Erneuerungen: " & vbCrLf & neueVersion.description & vbCrLf & " Soll sie heruntergeladen werden?"
                Dim response As MsgBoxResult
                response = MsgBox(msg1, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                If response = MsgBoxResult.Yes Then
                    ' After a download the version id is stored in LastReportsUpdate.
                    loadReports()
                    My.Settings.LastReportsUpdate = neueVersion.id
                    MsgBox("Reports erfolgreich aktualisiert!")
                End If
                Exit Sub
            End If

            If result.result("Message") = True Then
                Dim nachricht As Message = modUpdate.getMessage(UpdateName.fr, updateRootPath & updateInfoFile)
                If nachricht Is Nothing Then Exit Sub
                Dim buttons As MsgBoxStyle
                ' A link makes the box offer Yes and No, and Yes opens the link. The title is
                ' stored in LastMessage whatever the answer is.
                If nachricht.link <> "" Then
                    buttons = MsgBoxStyle.YesNo
                Else
                    buttons = MsgBoxStyle.OkOnly
                End If
                Dim response As MsgBoxResult = MsgBox(nachricht.description, MsgBoxStyle.Information + buttons, nachricht.title)
                If response = MsgBoxResult.Yes Then Process.Start(nachricht.link)
                My.Settings.LastMessage = nachricht.title
                Exit Sub
            End If

            GoTo normalExit

noVersion:
        Catch ex As Exception
            ' Any exception in the checks or downloads is shown here and also ends the wait
            ' screen.
            PrAllg.show_msg("Die Aktualisierung konnte nicht gestartet werden: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            ScreenWait(False, "")
            Exit Sub
        End Try

normalExit:

        ' Text set by checkUpdate or by the permission check is shown, and the handler ends here.
        If newVersionText <> "" Then
            PrAllg.show_msg(newVersionText, MsgBoxStyle.Information)
            Exit Sub
        End If

        'Soll überhaupt ein Update durchgeführt werden
        If tSQL.Length = 0 Then
            PrAllg.show_msg("Keine höhere Version gefunden!", MsgBoxStyle.Information)
            Exit Sub
        End If

        Using frmAkt As New frmAktualisieren(General.Produktversion.HPR_65)
            frmAkt.ShowDialog(Me)

        End Using

    End Sub

    ''' <summary>
    ''' Looks for HPRUpdate.exe in applicationPath and starts it with the argument "FR". The form is
    ''' closed only after the start succeeds, and the wait cursor is reset in Finally on every path.
    ''' </summary>
    Private Function startUpdater() As String
        Dim newVersionText As String = ""
        Try
            Cursor = Cursors.WaitCursor

            ' A missing HPRUpdate.exe is reported and the form stays open. A failed start is
            ' shown by the inner Catch and the form also stays open.
            If Not File.Exists(Path.Combine(applicationPath, "HPRUpdate.exe")) Then
                MsgBox(Path.Combine(applicationPath, "HPRUpdate.exe") & " nicht vorhanden")
                Return newVersionText
            End If
            Try
                Dim UpdateProcessFR As Process = Process.Start(Path.Combine(applicationPath, "HPRUpdate.exe"), "FR")
            Catch ex As Exception
                MsgBox(ex.Message)
                Return newVersionText
            End Try
            'Beim Starten von HPRUpdate bzw. Datenbank sollen die Datenbanken geschlossen werden
            Me.Close()

            If newVersionText.Length > 0 Then
                MsgBox(newVersionText, , "HPR Pensionsrückstellung")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            Cursor = Cursors.Default

        End Try
        Return newVersionText
    End Function

#End Region

End Class
