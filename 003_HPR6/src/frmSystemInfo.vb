' Fills one shared grid, grdBesoldung, with a different kind of system information depending on
' which entry of the list lst1 is clicked: adjustment counts and dates per Bundesland, licensed
' components, database versions, permissions, paths and the files of the working directory. Each
' fetch method sets headers and widths, clears the rows and then adds rows in a fixed order, so
' the literal row indices used after each Rows.Add match the order of insertion. Only the
' adjustment view needs a third column, named Reserve, which the list click handler removes before
' any view is rebuilt. A separate button looks for copies under the user's VirtualStore folder and
' offers to delete them.
Imports Microsoft.VisualBasic.FileIO

Friend Class frmSystemInfo

    Private Sub frmSystemInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On opening, users for whom glob_beamt is set see the adjustment view, and all others see
        ' the path view.
        If glob_beamt Then
            fetchBesoldungenBL()
        Else
            fetchPathes()
        End If
        lst1.SelectedIndex = 0
    End Sub

    Private Function bool2deutsch(ByVal b As Boolean) As String
        ' Turns a permission flag into the text shown in the value column: True gives "Erlaubt",
        ' False gives "Verboten".
        If b = True Then
            Return "Erlaubt"
        Else
            Return "Verboten"
        End If
    End Function

    Private Sub fetchDatabases()
        grdBesoldung.Columns(0).HeaderText = "Datenbank"
        grdBesoldung.Columns(1).HeaderText = "Version/Datum"

        grdBesoldung.Columns(0).Width = 100
        grdBesoldung.Columns(1).Width = 200

        ' Clearing first keeps the fixed indices 0 to 3 below pointing at the rows added here
        ' rather than at rows from the previous view.
        grdBesoldung.Rows.Clear()
        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(0).Cells(0).Value = "hpr5system.mdb"
        grdBesoldung.Rows(0).Cells(1).Value = getSystemVersion()

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(1).Cells(0).Value = "hprhn.accdb"
        grdBesoldung.Rows(1).Cells(1).Value = getHNVersion()

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(2).Cells(0).Value = "hpr5db2.mdb"
        grdBesoldung.Rows(2).Cells(1).Value = getDB2Version()

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(3).Cells(0).Value = "Bestand"
        grdBesoldung.Rows(3).Cells(1).Value = getBestandsVersion()
    End Sub

    Private Sub fetchPathes()
        grdBesoldung.Columns(0).HeaderText = "Datei"
        grdBesoldung.Columns(1).HeaderText = "Pfad"

        grdBesoldung.Columns(0).Width = 75
        grdBesoldung.Columns(1).Width = 420

        grdBesoldung.Rows.Clear()
        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(0).Cells(0).Value = "Bestand"
        grdBesoldung.Rows(0).Cells(1).Value = DATA_MDB

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(1).Cells(0).Value = "System"
        ' The system folder is shown as the program data folder with "\Daten\" appended, and the
        ' report folder as crx_lib with "\reports\" appended.
        grdBesoldung.Rows(1).Cells(1).Value = getProgramData() & "\Daten\"

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(2).Cells(0).Value = "Listen"
        grdBesoldung.Rows(2).Cells(1).Value = crx_lib & "\reports\"

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(3).Cells(0).Value = "Anwendung"
        grdBesoldung.Rows(3).Cells(1).Value = hpr6ApplicationPath
    End Sub

    Private Sub fetchBerechtigung()
        grdBesoldung.Columns(0).HeaderText = "Berechtigung"
        grdBesoldung.Columns(1).HeaderText = "Wert"

        grdBesoldung.Columns(0).Width = 180
        grdBesoldung.Columns(1).Width = 80

        grdBesoldung.Rows.Clear()
        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(0).Cells(0).Value = "Speichern"
        grdBesoldung.Rows(0).Cells(1).Value = bool2deutsch(berechtigungSpeichern)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(1).Cells(0).Value = "Löschen"
        grdBesoldung.Rows(1).Cells(1).Value = bool2deutsch(berechtigungDelete)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(2).Cells(0).Value = "Neu Anlegen"
        grdBesoldung.Rows(2).Cells(1).Value = bool2deutsch(berechtigungNeu)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(3).Cells(0).Value = "Berechnen"
        grdBesoldung.Rows(3).Cells(1).Value = bool2deutsch(berechtigungBerechnung)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(4).Cells(0).Value = "Drucken"
        grdBesoldung.Rows(4).Cells(1).Value = bool2deutsch(berechtigungDrucken)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(5).Cells(0).Value = "eigenes Kennwort ändern"
        grdBesoldung.Rows(5).Cells(1).Value = bool2deutsch(berechtigungEigenesKWaendern)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(6).Cells(0).Value = "Datenbank Kennwort setzen"
        grdBesoldung.Rows(6).Cells(1).Value = bool2deutsch(berechtigungDatenbankKW)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(7).Cells(0).Value = "Benutzerverwaltung"
        ' Some rows combine a user permission with a global or option flag through And, so they
        ' read "Erlaubt" only when both are True; for example, option_eakte False makes both
        ' electronic-file rows "Verboten" whatever the user's permissions are.
        grdBesoldung.Rows(7).Cells(1).Value = bool2deutsch(berechtigungBV And glob_BV)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(8).Cells(0).Value = "el. Akte speichern"
        grdBesoldung.Rows(8).Cells(1).Value = bool2deutsch(option_eakte And berechtigungEakteSpeichern)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(9).Cells(0).Value = "el. Akten ansehen"
        grdBesoldung.Rows(9).Cells(1).Value = bool2deutsch(option_eakte And berechtigungEakteSehen)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(10).Cells(0).Value = "Gutachten erstellen"
        grdBesoldung.Rows(10).Cells(1).Value = bool2deutsch(berechtigungGuta And option_gutachten)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(11).Cells(0).Value = "indiv. Richttafeln erstellen"
        grdBesoldung.Rows(11).Cells(1).Value = bool2deutsch(berechtigungRichttafeln)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(12).Cells(0).Value = "Bestandshochrechnung"
        grdBesoldung.Rows(12).Cells(1).Value = bool2deutsch(berechtigungBestandsEntwicklung And glob_bestandsHochrechnung)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(13).Cells(0).Value = "gesamter Bestand berechnen"
        grdBesoldung.Rows(13).Cells(1).Value = bool2deutsch(berechtigungBestandBerechnen)

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(14).Cells(0).Value = "gesamter Mandant berechnen"
        grdBesoldung.Rows(14).Cells(1).Value = bool2deutsch(berechtigungMandantBerechnen)

    End Sub

    Private Sub fetchFiles()
        grdBesoldung.Columns(0).HeaderText = "Datei"
        grdBesoldung.Columns(1).HeaderText = "Version/Datum"

        grdBesoldung.Columns(0).Width = 100
        grdBesoldung.Columns(1).Width = 200

        grdBesoldung.Rows.Clear()

        ' Only file names are passed on, not full paths, and only the top level of the current
        ' working directory is listed.
        For Each fileP As String In My.Computer.FileSystem.GetFiles(My.Computer.FileSystem.CurrentDirectory)
            Dim fi As New System.IO.FileInfo(fileP)
            addFile(fi.Name)

        Next

    End Sub
    Private Sub addFile(ByVal path As String)
        Dim fobj As LateBinding.FileData
        Try
            ' A file for which getFileData returns Nothing gets no row, and any exception is
            ' swallowed, so a file that cannot be read is simply left out of the list.
            fobj = LateBinding.getFileData(path, "")
            If Not fobj Is Nothing Then
                grdBesoldung.Rows.Add()
                ' Rows.Count - 1 addresses the row just appended; the second cell reads as version
                ' followed by the date in parentheses.
                grdBesoldung.Rows(grdBesoldung.Rows.Count - 1).Cells(0).Value = fobj.name
                grdBesoldung.Rows(grdBesoldung.Rows.Count - 1).Cells(1).Value = fobj.version & " (" & CStr(fobj.datum) & ")"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub fetchLizKomponenten()
        Dim lk As String = lizenzierteKomponenten

        ' Each line of the licence text becomes one grid row, split at colons: for a line
        ' "Gutachten: Ja", the first cell gets the trimmed text before the first colon,
        ' "Gutachten", and the second gets the untrimmed text between the first and any second
        ' colon, " Ja".
        Dim komponenten() As String = lk.Split(vbNewLine)

        Dim erg As String
        Dim i As Integer

        grdBesoldung.Columns(0).HeaderText = "Bausteine"
        grdBesoldung.Columns(1).HeaderText = "Vorhanden"

        grdBesoldung.Columns(0).Width = 180
        grdBesoldung.Columns(1).Width = 80

        grdBesoldung.Rows.Clear()
        For i = 0 To komponenten.Length - 1
            grdBesoldung.Rows.Add()
            grdBesoldung.Rows(i).Cells(0).Value = komponenten(i).Split(":")(0).Trim
            erg = komponenten(i).Split(":")(1)
            grdBesoldung.Rows(i).Cells(1).Value = erg
        Next
    End Sub

    Private Sub fetchBesoldungenBL()

        Dim akBl As String = ""
        Dim new_i, i As Integer
        Dim myDataTable As DataTable

        new_i = 1

        grdBesoldung.Columns(0).HeaderText = "Anpassungen"
        grdBesoldung.Columns(1).HeaderText = "Bundesland"
        ' The third column "zum" is created here only if it does not already exist, so repeated
        ' calls reuse it instead of adding another one.
        If grdBesoldung.Columns.Count < 3 Then
            grdBesoldung.Columns.Add("Reserve", "zum")
        Else
            grdBesoldung.Columns(2).HeaderText = "zum"
        End If

        grdBesoldung.Columns(0).Width = 75
        grdBesoldung.Columns(1).Width = 110
        grdBesoldung.Columns(2).Width = 77

        grdBesoldung.Rows.Clear()

        'Bundesanpassungen auslesen!
        Dim Mult As New clsMultiDS("Select * from AnpassungenBund order by zum desc", "AnpassungenBund", hpr5SystemConn, False)
        myDataTable = Mult.DataTable("AnpassungenBund")

        grdBesoldung.Rows.Add()
        grdBesoldung.Rows(0).Cells(1).Value = "Bund"
        ' The federal row counts 3 plus one per row of AnpassungenBund, capped at 8: 2 rows show
        ' 5, and 7 rows would give 10 and show "8".
        If 3 + myDataTable.Rows.Count > 8 Then
            grdBesoldung.Rows(0).Cells(0).Value = "8"
        Else
            grdBesoldung.Rows(0).Cells(0).Value = 3 + myDataTable.Rows.Count
        End If
        ' Because the query sorts by zum descending, row 0 holds the latest federal date; an empty
        ' table would make this line fail.
        grdBesoldung.Rows(0).Cells(2).Value = Format(myDataTable.Rows(0)("zum"), "dd.MM.yyyy")

        Mult = New clsMultiDS("Select bundesland,zum from AnpassungenLand order by Bundesland,zum desc", "AnpassungenLand",
                             hpr5SystemConn, False)
        myDataTable = Mult.DataTable("AnpassungenLand")
        Dim row As DataRow
        i = 0
        ' The state query is sorted by Bundesland and then by date descending, so all rows of one
        ' state are adjacent and the first row of each state carries its latest date. akBl holds
        ' the state currently being counted, and row.Item(0) is the bundesland column because it
        ' is selected first.
        For Each row In myDataTable.Rows
            ' Rows whose bundesland is null or "Bund" are skipped.
            If row.Item("bundesland") IsNot System.DBNull.Value Then
                If row.Item("bundesland") <> "Bund" Then
                    If row.Item(0) <> akBl Then
                        new_i = grdBesoldung.Rows.Add()
                        grdBesoldung.Rows(new_i).Cells(2).Value = Format(row.Item("zum"), "dd.MM.yyyy")
                        grdBesoldung.Rows(new_i).Cells(1).Value = row.Item("bundesland")
                        ' A state starts at "4" and every further row of the same state adds 1,
                        ' capped at 8: a state with three rows shows 4, then 5, then 6.
                        grdBesoldung.Rows(new_i).Cells(0).Value = "4"
                        akBl = row.Item(0)
                    Else
                        grdBesoldung.Rows(new_i).Cells(0).Value = grdBesoldung.Rows(new_i).Cells(0).Value + 1
                        If grdBesoldung.Rows(new_i).Cells(0).Value > 8 Then
                            grdBesoldung.Rows(new_i).Cells(0).Value = "8"
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub btnAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub lst1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst1.Click
        ' Only the adjustment view uses the third column, so it is dropped before any view is
        ' rebuilt; fetchBesoldungenBL adds it again when needed.
        If grdBesoldung.Columns.Count > 2 Then
            grdBesoldung.Columns.Remove("Reserve")
        End If
        ' The case numbers must stay in the same order as the entries of lst1, because the
        ' selected index alone decides which view is loaded.
        Select Case sender.SelectedIndex
            Case 0
                fetchBesoldungenBL()
            Case 1
                fetchLizKomponenten()
            Case 2
                fetchDatabases()
            Case 3
                fetchBerechtigung()
            Case 4
                fetchPathes()
            Case 5
                fetchFiles()
        End Select
    End Sub

    Private Sub grdBesoldung_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdBesoldung.KeyDown
    End Sub

    Private Sub cmdDBCheck_Click(sender As Object, e As EventArgs) Handles cmdDBCheck.Click
        Dim appDataSpecial As String
        Dim message As String
        Try
            ' The VirtualStore path is built by replacing "Documents" in the user's documents
            ' path, so a documents folder under a user profile maps to that profile's
            ' AppData\Local\VirtualStore path for the program folder.
            appDataSpecial = My.Computer.FileSystem.SpecialDirectories.MyDocuments.Replace("Documents", "AppData\Local\VirtualStore\Program Files (x86)\QUALELIO\HPR 6")
            If My.Computer.FileSystem.DirectoryExists(appDataSpecial) Then
                Dim User As String
                Dim file As String
                Dim strToDelete As New List(Of String)
                message = "Es existieren Schattenkopien folgender Dateien: " & vbNewLine
                ' Only files inside the immediate subfolders of that path are collected; files
                ' lying directly in it, and anything deeper than one level, are not listed.
                For Each User In My.Computer.FileSystem.GetDirectories(appDataSpecial) 'für User
                    For Each file In My.Computer.FileSystem.GetFiles(User)
                        message &= file & vbNewLine
                        strToDelete.Add(file)
                    Next
                Next
                message &= "Sollen diese gelöscht werden?"
                ' If the folder exists but holds no such files, the databases are reported as
                ' fine; if it does not exist at all, no message is shown.
                If strToDelete.Count <> 0 Then
                    ' After a Yes, every collected file is deleted. Any error in the whole check,
                    ' including a failed deletion, ends it and shows only the exception message.
                    If MsgBox(message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        For Each str_file As String In strToDelete
                            My.Computer.FileSystem.DeleteFile(str_file)
                        Next
                    End If
                Else
                    MsgBox("Datenbanken sind in Ordnung!")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
