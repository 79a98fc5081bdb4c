Imports System.IO
Imports System.Text

''' <summary>
''' Keeps one pension-scheme document per person and key in PersonAttachments and wires labels as
''' drop targets for it.
''' </summary>
Module Upload
    ''' <summary>
    ''' Maps each label key to the function that returns the current PersId when called, so the
    ''' shared handlers read the person at event time.
    ''' </summary>
    Dim dict As New Dictionary(Of String, Func(Of Long))
    ''' <summary>
    ''' Any exception, including a nonzero code from CallSQL, is only written to the console and
    ''' never rethrown.
    ''' </summary>
    Public Sub initField(conn As clsConn, dt As DataTable)
        Try
            Dim errcode As Object
            Dim errnum As Integer
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                ' Access needs AUTOINCREMENT where SQL Server needs IDENTITY; in both, deleting a
                ' person cascades to their attachments.
                Dim stmt = "CREATE TABLE PersonAttachments([ID] AUTOINCREMENT CONSTRAINT PK_history PRIMARY KEY,[persId] INTEGER NOT NULL,[key] TEXT,[data] LongText,FOREIGN KEY (persId) REFERENCES Person(id) on delete cascade )"
                errcode = hpr5Conn.CallSQL(stmt)
            Else
                Dim stmt = "CREATE TABLE [dbo].[PersonAttachments]([ID] BIGINT IDENTITY(1,1) PRIMARY KEY,[persId] BIGINT NOT NULL,[key] TEXT,[data] LongText,FOREIGN KEY (persId) REFERENCES Person(id) on delete cascade )"
                errcode = hpr5Conn.CallSQL(stmt)
            End If
            ' A nonzero result is turned into an exception so it takes the same console path as a
            ' thrown error.
            errnum = CInt(errcode)
            If errnum <> 0 Then
                Throw New Exception(errcode.ToString)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
    Public Sub checkData()

    End Sub
    ''' <summary>
    ''' Funktion, die anhand der PersId die hochgeladenen Daten aus der Tabelle PersonAttachments lesen und als Dictionary<string,string> zurückgibt
    ''' </summary>
    ''' <param name="id">Auszuwertende PersId</param>
    ''' <returns>Dictionary mit Key = key in PersonAttachments und Data = data in PersonAttachments</returns>
    Public Function getDataOfPerson(id As Long) As Dictionary(Of String, String)
        ' On any error the rows read so far are returned, so the result may be empty or partial; a
        ' second row with the same key makes Add throw and stops reading.
        Dim erg As New Dictionary(Of String, String)
        Try
            Dim ds As New clsMultiDS($"SELECT [key], [data] FROM PersonAttachments WHERE [persId]={id}", "PersonAttachments", hpr5Conn)
            For Each row As DataRow In ds.DataTable("PersonAttachments").Rows
                erg.Add(row("key"), row("data"))
            Next
        Catch ex As Exception

        End Try
        Return erg
    End Function
    ''' <summary>
    ''' Funktion, die zählt, wie viele Datensätze in der Tabelle PersonAttachments existieren, die mit PersId und key übereinstimmen. Liegt ein Fehler vor, wird -1 zurückgegeben.
    ''' </summary>
    ''' <param name="id">Abzufragende PersId</param>
    ''' <param name="key">Abzufragende key</param>
    ''' <returns>Anzahl der Datensätze die übereinstimmen. Bei Fehler wird Wert -1 zurückgegeben.</returns>
    Public Function countData(id As Long, key As String) As Long
        Dim erg As Long
        Try
            ' Quotes in key are doubled so it stays one SQL string literal; id is a Long and goes
            ' in as a plain number.
            erg = hpr5Conn.CallSQL($"SELECT count(id) FROM PersonAttachments WHERE [key]='{Replace(key, "'", "''")}' and [persId]={id}", True)
        Catch ex As Exception
            erg = -1
        End Try
        Return erg
    End Function
    ''' <summary>
    ''' Funktion, die aus der Datei unter path die Infos encoded, decoded und anhand der PersId und Schlüssel
    ''' Wenn bereits ein Datensatz mit PersId & key existiert, wird dieser upgedated, 
    ''' ansonsten ein neuer Datensatz angelegt.
    ''' </summary>
    ''' <param name="id">ID der Person, für die die Daten hochgeladen werden sollen.</param>
    ''' <param name="key">DB-Feld, in dem die Infos abgespeichert werden sollen.</param>
    ''' <param name="path">Absoluter Pfad auf die zu speichernde Datei</param>
    Private Sub insertData(id As Long, key As String, path As String)
        Try
            ' A count of -1 means the count failed; it is handled like 0 and leads to an INSERT.
            Dim count = countData(id, key)
            Dim ByteInfos = My.Computer.FileSystem.ReadAllBytes(path)
            ' The binary file content is stored as Base64 text.
            Dim strDecoded = Convert.ToBase64String(ByteInfos)
            If count = -1 Or count = 0 Then
                ' Click reads this value back with FromBase64String.
                Dim stmt As String = "INSERT INTO PersonAttachments([persId], [key], [data]) VALUES(" & id & ", '" & Replace(key, "'", "''") & "', '" & Replace(strDecoded, "'", "''") & "')"
                Dim errcode = hpr5Conn.CallSQL(stmt)
                Console.WriteLine(errcode)
            Else
                ' Updates every row with this persId and key, not only one.
                Dim stmt = $"UPDATE PersonAttachments SET [data]='{Replace(strDecoded, "'", "''")}' WHERE [persId]={id} AND [key]='{Replace(key, "'", "''")}'"
                Dim errcode = hpr5Conn.CallSQL(stmt)
                Console.WriteLine(errcode)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Funktion, die Drag&Drop für eine label hinzufügt.
    ''' Dabei wird die Tag Info des Labels auf den dbfield gesetzt. In dieser Form werden die hochgeladenen Informationen in der DB gepeichert.
    ''' Der Inhalt des Labels soll beim Aufruf der Form entweder Info enthalten wurde PDF hochgeladen wurde oder Info an den Anwender doppel geklickt,
    ''' um den Inhalt anzusehen, wenn hochgeladene Infos vorhanden ist. Um das Ermitteln der Daten der Person, die nach Erstellung der Form geladen wird zu ermöglichen
    ''' wird eine Function angegeben, die zur Laufzeit die PersId zurück gibt. Bei Neuanlage eines Dialogs , oder öffnen vorhandener Person
    ''' soll die Ermittlung angepasst werden.
    ''' </summary>
    ''' <param name="lbl">Label, das als Droparea gesetzt werden soll</param>
    ''' <param name="key">DB-Feld, anhand dessen die hochgeladenen Datei in den DB abgespeichert wird.</param>
    ''' <param name="func">Funktion, die zur Laufzeit die PersId ermittelt</param>
    Public Sub addDragDrop(lbl As Label, key As String, func As Func(Of Long))
        lbl.Tag = key
        lbl.AllowDrop = True
        ' Dictionary.Add throws if the same key is registered twice.
        dict.Add(key, func)
        Dim id = dict(key).Invoke
        ' The click handler is attached here if a record exists at setup; DragDrop attaches it
        ' after a later upload.
        If countData(id, key) <> 0 And countData(id, key) <> -1 Then
            lbl.Text = "Die Versorgungsordnung ist vorhanden."
            AddHandler lbl.Click, AddressOf Click
        End If
        AddHandler lbl.DragEnter, AddressOf DragEnter
        AddHandler lbl.DragDrop, AddressOf DragDrop
    End Sub

    Private Sub Click(sender As Object, e As EventArgs)
        ' The sender must be a Label whose Tag was registered by addDragDrop, or the cast or
        ' dictionary lookup throws.
        Dim key = CStr(CType(sender, Label).Tag)
        Dim id = dict(key).Invoke
        Dim attachments = getDataOfPerson(id)
        If attachments.ContainsKey(key) Then
            Dim tmp = attachments(key)
            Dim data = Convert.FromBase64String(tmp)
            Dim filename As String

            ' GetTempFileName creates its own empty file, which is removed again; the .pdf suffix
            ' gives a new path so the shell opens it with the PDF handler.
            Dim tmpName = My.Computer.FileSystem.GetTempFileName
            My.Computer.FileSystem.DeleteFile(tmpName)
            filename = tmpName & ".pdf"
            My.Computer.FileSystem.WriteAllBytes(filename, data, True)
            Process.Start(filename)
        End If
    End Sub
    ''' <summary>
    ''' DragDrop Action soll aktiviert werden.
    ''' </summary>
    ''' <param name="sender">Label (entweder textbox oder label), das aktiviert werden soll.</param>
    ''' <param name="e">Infos wie pointer location</param>
    Private Sub DragEnter(sender As Object, e As DragEventArgs)
        ' Without the Copy effect the drop is refused and DragDrop never fires.
        If e.Data.GetDataPresent("FileDrop") Then e.Effect = DragDropEffects.Copy
    End Sub
    Private Sub DragDrop(sender As Object, e As DragEventArgs)
        Dim key = CStr(CType(sender, Label).Tag)
        Dim id = dict(key).Invoke
        If e.Data.GetDataPresent("FileDrop") Then
            ' Only the first of several dropped files is stored.
            insertData(id, key, e.Data.GetData("FileDrop")(0))
            If getDataOfPerson(id).ContainsKey(key) Then
                Dim lbl = CType(sender, Label)
                lbl.Text = "Die Versorgungsordnung ist vorhanden."
                RemoveHandler lbl.Click, AddressOf Click
                AddHandler lbl.Click, AddressOf Click
            End If
        End If
    End Sub
End Module
