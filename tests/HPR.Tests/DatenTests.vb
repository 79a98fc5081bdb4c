Imports FastReportViewer
Imports NPOI.HSSF.UserModel

''' <summary>
''' Datenschicht: ein Bestand (Access-Datei, hier SQLite hinter dem Jet-Ersatz) über
''' clsLogin/clsConn/clsMultiDS, das Access-SQL, das HPR sendet, und Excel-Blätter hinter einer
''' Jet-Verbindung. Jeder Test legt seine Dateien in einem eigenen Ordner an.
''' </summary>
Public Class DatenTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own GUID-named temp folder, and xUnit builds a new instance for every
    ''' test, so two tests never share a database or workbook.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "hpr-daten-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete runs after each test and removes everything the test wrote there,
        ' including the zero-byte database and the .xls file.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Wie das Programm eine Datenbank öffnet: clsLogin baut die Jet-Zeichenfolge, clsConn die
    ''' Verbindung.
    ''' </summary>
    Private Function openConn(ByVal file As String) As clsConn
        ' The login is built for the JET provider and the given file, and supplies the connection
        ' string that SetConn uses below; the provider is set on the connection again before
        ' SetConn.
        Dim login As New clsLogin("admin", "", "", file, providerFactory.AdoNetProvider.JET, "", False, False)
        Dim conn As clsConn = login.GetConn
        conn.Provider = providerFactory.AdoNetProvider.JET
        conn.SetConn(login.GetConnStr)
        Return conn
    End Function

    Private Function newDb(ParamArray sql As String()) As clsConn
        ' The name is fixed, so every newDb call in one instance uses the same bestand.hpr.
        Dim file As String = Path.Combine(dir, "bestand.hpr")
        ' An empty file must exist before opening, because Jet does not create a missing database
        ' (see the test of fehlt.mdb); the statements then build the schema inside it.
        IO.File.WriteAllBytes(file, New Byte() {})
        Dim conn As clsConn = openConn(file)
        For Each s As String In sql
            ' Statements run in the order given, so each CREATE TABLE must come before the INSERTs
            ' into that table.
            exec(conn, s)
        Next
        Return conn
    End Function

    Private Sub exec(ByVal conn As clsConn, ByVal sql As String)
        Dim cmd As IDbCommand = conn.Conn.CreateCommand()
        cmd.CommandText = sql
        ' The connection is opened only for this one statement and closed in Finally even when
        ' ExecuteNonQuery throws; the exception still reaches the caller, which the SQL-error test
        ' relies on.
        conn.Conn.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            conn.Conn.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Bestand_lesen_aendern_speichern_und_wieder_lesen()
        ' PersonAttachments references Person with ON DELETE CASCADE, which the delete at the end
        ' of this test depends on; Sequences starts empty.
        Dim conn As clsConn = newDb(
            "CREATE TABLE Person (id LONG PRIMARY KEY, MID LONG, PersNr VARCHAR(20), Name VARCHAR(50), GebDat DATETIME, Aktiv BIT, Gehalt SINGLE)",
            "CREATE TABLE Sequences (tabelle VARCHAR(50) PRIMARY KEY, lastid LONG)",
            "INSERT INTO Person VALUES (1, 1, '7', 'Meier', #05/01/1960#, True, 1234.5)",
            "CREATE TABLE PersonAttachments([ID] AUTOINCREMENT CONSTRAINT PK_history PRIMARY KEY,[persId] INTEGER NOT NULL,[key] TEXT,[data] LongText,FOREIGN KEY (persId) REFERENCES Person(id) on delete cascade )")

        Dim mds As New clsMultiDS("Select * from Person", "Person", conn, False, Nothing, False)
        Dim dt As DataTable = mds.DataTable("Person")
        ' The literal #05/01/1960# is read month first, which gives 1 May 1960.
        Assert.Equal(New Date(1960, 5, 1), dt.Rows(0)("GebDat"))
        Assert.True(CBool(dt.Rows(0)("Aktiv")))
        dt.Rows(0)("Name") = "Müller"
        Dim neu As DataRow = dt.NewRow
        ' Sequences is empty and the largest id is 1, so the next value is 2, as checked after
        ' re-reading.
        neu("id") = mds.GetNextSequence("Person", True)
        neu("MID") = 1 : neu("PersNr") = "8" : neu("Name") = "Neu" : neu("GebDat") = #3/4/1970# : neu("Aktiv") = False : neu("Gehalt") = 100.25
        dt.Rows.Add(neu)
        ' The changed Meier row and the new row are written, so 2 rows are affected; the
        ' connection is closed again afterwards.
        Assert.Equal(2, mds.Update("Person"))
        Assert.True(conn.isClosed)
        ' The attachment for person 2 can only be inserted after Update has stored that row,
        ' because of the foreign key.
        exec(conn, "INSERT INTO PersonAttachments([persId], [key], [data]) VALUES(2, 'k', 'x')")

        ' A second clsMultiDS reads from the file, so the asserts check saved values rather than
        ' the in-memory table.
        Dim zurueck As DataTable = New clsMultiDS("Select * from Person order by id", "Person", conn).DataTable("Person")
        Assert.Equal({"Müller", "Neu"}, zurueck.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray)
        Assert.Equal(2L, CLng(zurueck.Rows(1)("id")))
        Assert.False(CBool(zurueck.Rows(1)("Aktiv")))
        Assert.Equal(New Date(1970, 3, 4), zurueck.Rows(1)("GebDat"))
        ' die Folge zählt weiter, auch ohne gespeicherte Zeile
        Assert.Equal(3L, mds.GetNextSequence("Person"))
        ' Ids 3 and 4 are handed out one after the other, although no row with id 3 was ever
        ' saved.
        Assert.Equal(4L, mds.GetNextSequence("Person"))
        ' Länge eines Textfelds aus dem Schema (GetFieldLengthFromSchema)
        Assert.Equal(50, CInt(mds("Person", False).Rows.Find("Name")("ColumnSize")))

        ' das Löschen einer Person nimmt ihre Anhänge mit (Upload.vb)
        dt.Rows(1).Delete()
        ' Row 1 is the person with id 2; deleting it affects 1 row, and the cascade removes the
        ' attachment inserted above, so the count is 0.
        Assert.Equal(1, mds.Update("Person"))
        Assert.Equal(0, New clsMultiDS("SELECT * FROM PersonAttachments", "PersonAttachments", conn).DataTable("PersonAttachments").Rows.Count)
        ' DeleteTable drops only the table held by mds; the database keeps the Müller row, so a
        ' fresh read returns 1 row.
        mds.DeleteTable("Person")
        Assert.Null(mds.DataTable("Person"))
        Assert.Equal(1, New clsMultiDS("Select * from Person", "Person", conn).DataTable("Person").Rows.Count)
    End Sub

    <Fact>
    Public Sub Naechste_Id_nach_geleerter_Sequences_folgt_der_groessten_Id()
        ' Konvert leert Sequences ("Delete from Sequences") und legt Personen mit eigenen Ids an
        Dim conn As clsConn = newDb(
            "CREATE TABLE Person (id LONG PRIMARY KEY, Name VARCHAR(50))",
            "CREATE TABLE Sequences (tabelle VARCHAR(50) PRIMARY KEY, lastid LONG)",
            "INSERT INTO Person VALUES (41, 'A')")
        Dim mds As New clsMultiDS("Select * from Person", "Person", conn)
        ' With Sequences empty and the largest id 41, the sequence continues at 42, then 43
        ' through GetNextSeqAccess, and 44 for the lowercase "person".
        Assert.Equal(42L, mds.GetNextSequence("Person"))
        Assert.Equal(43L, mds.GetNextSeqAccess("Person", False))
        ' Access vergleicht Text ohne Rücksicht auf die Schreibweise: dieselbe Folge
        Assert.Equal(44L, mds.GetNextSeqAccess("person", False))
    End Sub

    <Fact>
    Public Sub Access_SQL_des_Programms_laeuft_auf_dem_Ersatz()
        ' The dates show both orders: #12/31/2019# is month first, while #31/12/2020# has no month
        ' 31 and is read day first as 31 Dec 2020, which is checked below.
        Dim conn As clsConn = newDb(
            "create table 2_TrendM ( flds  integer PRIMARY KEY , fldqsa single, ab smalldatetime, vorhanden bit)",
            "INSERT INTO 2_TrendM (flds, fldqsa, ab, vorhanden) VALUES (60, 0.5, #12/31/2019#, True)",
            "INSERT INTO 2_TrendM (flds, fldqsa, ab, vorhanden) VALUES (61, 0.25, #31/12/2020#, True)",
            "INSERT INTO 2_TrendM (flds, fldqsa, ab, vorhanden) VALUES (62, 0.75, #01/01/2022#, False)",
            "INSERT INTO 2_TrendM (flds, fldqsa, ab, vorhanden) VALUES (63, 0.8, #06/30/2021#, 1)",
            "ALTER table 2_TrendM ADD fldqsgrPA Single")

        ' The table name starts with a digit but is used unquoted here and in every later query.
        Dim mds As New clsMultiDS("Select * from 2_TrendM order by flds", "2_TrendM", conn, False, Nothing, True)
        Dim dt As DataTable = mds.DataTable("2_TrendM")
        Assert.Equal(4, dt.Rows.Count)
        Assert.True(dt.Columns.Contains("fldqsgrPA"))
        Assert.Equal(New Date(2020, 12, 31), dt.Rows(1)("ab"))

        ' systemTabellen: Stichtag als Zahl gegen einen mit & gebildeten Text, TOP und vorhanden=-1
        mds.Add("SELECT top 1 flds FROM 2_TrendM WHERE year(ab) & right('00' & month(ab), 2) & right('00' & day(ab), 2) <=20201231 AND vorhanden=-1 order by ab desc;", "X")
        ' Worked out: row 60 gives 20191231 and row 61 gives 20201231, both ≤ 20201231 and marked
        ' yes; row 63 gives 20210630 and row 62 is marked no, so ordering by ab descending and
        ' taking the top 1 gives 61.
        Assert.Equal(61, CInt(mds.DataTable("X").Rows(0)("flds")))
        ' Ja ist bei Access -1; ein mit 1 gespeichertes Ja zählt auch
        mds.Add("Select flds from 2_TrendM where ab >= #1/1/2020# and vorhanden=true order by flds", "Y")
        ' From 2020 on, rows 61, 62 and 63 qualify by date; 62 is marked False and drops out,
        ' while 63 was stored with 1 and still matches true, which gives {61, 63}.
        Assert.Equal({61, 63}, mds.DataTable("Y").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("flds"))).ToArray)
        ' ALTER COLUMN ändert nur die Länge, SQLite prüft keine
        exec(conn, "alter table 2_TrendM alter column ab text(255)")
    End Sub

    <Fact>
    Public Sub Dateiname_SQL_Fehler_und_fehlende_Datei()
        Dim conn As clsConn = newDb("CREATE TABLE syspar (id COUNTER PRIMARY KEY, Code VARCHAR(50), Wert VARCHAR(50))")
        ' Updating a missing table throws, and the type is compared by name as OleDbException.
        Dim ex As Exception = Record.Exception(Sub() exec(conn, "UPDATE fehlt SET wert='' WHERE code='X'"))
        Assert.Equal("OleDbException", ex.GetType.Name)
        ' Windows-Dateinamen ohne Rücksicht auf die Schreibweise (Daten\hpr5System.mdb)
        Assert.Equal(0, New clsMultiDS("Select * from syspar", "syspar", openConn(Path.Combine(dir, "BESTAND.HPR"))).DataTable("syspar").Rows.Count)
        ' Jet legt keine Datenbank an
        Dim fehlt As clsConn = openConn(Path.Combine(dir, "fehlt.mdb"))
        ' The failure surfaces when the first query runs, and the next line confirms that no file
        ' was left behind.
        Assert.ThrowsAny(Of Exception)(Function() New clsMultiDS("Select * from syspar", "syspar", fehlt))
        Assert.False(IO.File.Exists(Path.Combine(dir, "fehlt.mdb")))
    End Sub

    <Fact>
    Public Sub Excel_Blatt_ueber_die_Jet_Verbindung_lesen()
        Dim file As String = Path.Combine(dir, "import.xls")
        Dim wb As New HSSFWorkbook()
        ' The sheet holds a header row and two data rows; the second data row has no third cell.
        Dim sh = wb.CreateSheet("Barwerte")
        Dim kopf = sh.CreateRow(0)
        kopf.CreateCell(0).SetCellValue("PersNr") : kopf.CreateCell(1).SetCellValue("Name") : kopf.CreateCell(2).SetCellValue("Wert")
        Dim z1 = sh.CreateRow(1)
        z1.CreateCell(0).SetCellValue(7) : z1.CreateCell(1).SetCellValue("Meier") : z1.CreateCell(2).SetCellValue(12.5)
        Dim z2 = sh.CreateRow(2)
        z2.CreateCell(0).SetCellValue(8) : z2.CreateCell(1).SetCellValue("Müller")
        Using fs As FileStream = IO.File.Create(file)
            wb.Write(fs)
        End Using

        ' wie BSS.getDataSetFromExcel: HDR=No, die Spalten heißen F1, F2, ...
        Dim conn As New clsConn
        conn.Provider = providerFactory.AdoNetProvider.JET
        ' With HDR=No the header row counts as data, which gives 3 rows and the columns F1, F2,
        ' F3; the cell that was never created reads as DBNull.
        conn.SetConn("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file & ";Extended Properties=""Excel 8.0;HDR=No;IMEX=0;""")
        Dim dt As DataTable = New clsMultiDS("select * from [Barwerte$]", "Barwerte", conn).DataTable("Barwerte")
        Assert.Equal(3, dt.Rows.Count)
        Assert.Equal("Meier", dt.Rows(1)("F2"))
        Assert.True(IsDBNull(dt.Rows(2)("F3")))

        ' mit Kopfzeile (ImportExport.connect ohne HDR): Spaltennamen aus der ersten Zeile
        conn.SetConn(String.Format("provider=Microsoft.Jet.OLEDB.4.0;Data Source='{0}';Extended Properties=Excel 8.0;IMEX=0;", file))
        ' Without HDR the first row supplies the column names, leaving 2 data rows; numeric cells
        ' come back as Double, so PersNr 8 reads as 8.0.
        dt = New clsMultiDS("select * FROM [Barwerte$]", "Barwerte", conn).DataTable("Barwerte")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal(12.5, dt.Rows(0)("Wert"))
        Assert.Equal(8.0, dt.Rows(1)("PersNr"))
        ' A sheet that does not exist makes the query throw.
        Assert.ThrowsAny(Of Exception)(Function() New clsMultiDS("select * from [Fehlt$]", "x", conn))
    End Sub

End Class
