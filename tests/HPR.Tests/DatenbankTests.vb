Imports HPR6

''' <summary>
''' Die Datenbanken, die der Build aus 003_HPR6/src/Daten/*.sql nach bin/Debug/Daten macht: Bestandsvorlage,
''' Systemtabellen und Richttafeln, gelesen über den Jet-Ersatz so, wie HPR6 sie beim Start öffnet.
''' Jeder Test arbeitet auf einer Kopie in einem eigenen Ordner.
''' </summary>
Public Class DatenbankTests
    Implements IDisposable

    ''' <summary>
    ''' A unique temp folder for each test instance holds the copied databases.
    ''' </summary>
    Private ReadOnly ordner As String = Path.Combine(Path.GetTempPath(), "hpr6db_" & Guid.NewGuid.ToString("N"))

    ''' <summary>Der Ausgabeordner von HPR6 (HPR6.exe und Daten) in diesem Arbeitsbaum.</summary>
    Friend Shared Function hpr6Ausgabe() As String
        Dim ordner As String = AppContext.BaseDirectory
        ' The search walks up parent folders from the test output directory until it finds
        ' HPR6.sln, so the test binaries must lie inside that working tree.
        Do Until File.Exists(Path.Combine(ordner, "HPR6.sln"))
            ordner = Path.GetDirectoryName(ordner.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Path.Combine(ordner, "003_HPR6", "src", "bin", "Debug")
    End Function

    Public Sub New()
        Dim daten As String = Path.Combine(hpr6Ausgabe(), "Daten")
        Directory.CreateDirectory(ordner)
        ' Every file in Daten is copied, so tests can change the databases (such as deleting the
        ' Release row) without touching the build output.
        For Each datei As String In Directory.GetFiles(daten)
            File.Copy(datei, Path.Combine(ordner, Path.GetFileName(datei)))
        Next
        PrConst.init()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(ordner, True)
    End Sub

    Private Function datei(name As String) As String
        Return Path.Combine(ordner, name)
    End Function

    Private Function spalten(conn As clsConn) As String
        ' WHERE 1=2 loads only the columns, never rows.
        Dim ds As New clsMultiDS("SELECT * FROM Person WHERE 1=2", "Person", conn, False, Nothing, True)
        For Each tabelle As String In New String() {"PersDyn", "PersErg", "PersErg2", "PersTW", "Mandant", "Prognose", "RechengrundlagenAllgemein"}
            ds.Add("SELECT * FROM " & tabelle & " WHERE 1=2", tabelle, False, Nothing, True)
        Next
        ' The result has the form "Table:col1,col2;…" in a fixed table order, so comparing it
        ' before and after checkDatabases detects any added, removed or renamed column.
        Return String.Join(";", New String() {"Person", "PersDyn", "PersErg", "PersErg2", "PersTW", "Mandant", "Prognose", "RechengrundlagenAllgemein"}.
                           Select(Function(t) t & ":" & String.Join(",", ds.DataTable(t).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))))
    End Function

    <Theory>
    <InlineData("bestand.hpr")>
    <InlineData("HPR6.accdb")>
    Public Sub BestandIstGueltigeHPR6Datenbank(name As String)
        Dim ergebnis As Collection = HPRDB.isHPR6ValidDB(datei(name))

        ' A valid database returns ret 0 together with an empty message.
        Assert.Equal(0, CInt(ergebnis("ret")))
        Assert.Equal("", CStr(ergebnis("message")))
    End Sub

    <Fact>
    Public Sub DateiOhneSysparIstKeineHPR6Datenbank()
        Dim ergebnis As Collection = HPRDB.isHPR6ValidDB(datei("hpr5db2.accdb"))

        ' hpr5db2.accdb returns ret 2.
        Assert.Equal(2, CInt(ergebnis("ret")))
    End Sub

    <Fact>
    Public Sub CheckDatabasesFindetNichtsZuAktualisieren()
        ' checkDatabases reads these globals, so they must point to the copies before it is
        ' called.
        GlobalVars.DATA_MDB = datei("bestand.hpr")
        GlobalVars.DATA_MDB_RTN = datei("hprhn.accdb")
        GlobalVars.hpr5Conn = HPRDB.getAccessConn(GlobalVars.DATA_MDB)
        Dim vorher As String = spalten(GlobalVars.hpr5Conn)

        Assert.True(StartModul.checkDatabases(GlobalVars.hpr5Conn, -1))

        Assert.Equal(vorher, spalten(GlobalVars.hpr5Conn))
        Dim ds As New clsMultiDS("Select * from syspar where Code='Release'", "syspar", GlobalVars.hpr5Conn, False, Nothing, True)
        ' After the check the Release row still holds 158.
        Assert.Equal("158", CStr(ds.DataTable("syspar").Rows(0)("Wert")))
    End Sub

    ''' <summary>
    ''' checkDatabases auf einer Datei ohne Release-Zeile in syspar (hier hpr5system.mdb, wie sie Wiederherstellen mit der
    ''' Vorgabe hpr*.mdb wählen ließe) gibt False, ohne dass ein Aktualisierungsschritt läuft oder meldet. Fehlt die Zeile
    ''' beim Hochsetzen des Release, legt updateSysparRelease sie an.
    ''' </summary>
    <Fact>
    Public Sub CheckDatabasesLehntDateiOhneReleaseZeileAb()
        ' gueltig starts as True, so the assertion fails if the callback never runs.
        Dim gueltig As Boolean = True
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm) gueltig = StartModul.checkDatabases(HPRDB.getAccessConn(datei("hpr5system.mdb")), -1), True)

        Assert.False(gueltig)
        Assert.Empty(meldungen)

        GlobalVars.hpr5Conn = HPRDB.getAccessConn(datei("bestand.hpr"))
        GlobalVars.hpr5Conn.CallSQL("DELETE FROM syspar WHERE Code='Release'")
        ' updateSysparRelease is private and shared, so it is called through reflection with the
        ' release 158 and the connection; because the row was just deleted, the assert shows that
        ' the method inserts it.
        GetType(StartModul).GetMethod("updateSysparRelease", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {158, GlobalVars.hpr5Conn})
        Assert.Equal("158", CStr(GlobalVars.hpr5Conn.CallSQL("SELECT Wert FROM syspar WHERE Code='Release'", True)))
    End Sub

    <Fact>
    Public Sub BeispielpersonLiestSichMitIhrenLeistungen()
        Dim conn As clsConn = HPRDB.getAccessConn(datei("bestand.hpr"))

        Dim ds As New clsMultiDS("SELECT * FROM Person WHERE PersNr='1001'", "Person", conn, False, Nothing, True)
        Dim person As DataRow = ds.DataTable("Person").Rows(0)
        ' The PersDyn rows are selected by the person's id, which was read from the first query.
        ds.Add("SELECT * FROM PersDyn WHERE PersId=" & CStr(person("id")), "PersDyn", False, Nothing, True)
        Dim leistung As DataRow = ds.DataTable("PersDyn").Rows(0)

        Assert.Equal(New Date(1970, 3, 15), CDate(person("GebDat")))
        Assert.Equal("männlich", CStr(person("Geschlecht")))
        Assert.Equal(1, ds.DataTable("PersDyn").Rows.Count)
        Assert.True(CBool(leistung("ArJN")))
        Assert.Equal(500.0, CDbl(leistung("ArWert")))
        Assert.Equal("%", CStr(leistung("HrWertArt")))
    End Sub

    <Fact>
    Public Sub AlterVorlagennameLiestDieRechengrundlagenDesHPR6Verfahrens()
        ' deckblatt und die Berechnungsautomatisierung reichen den Namen der Vorlage weiter, auch HPR5-Namen wie "BilMoG".
        Dim alterBestand As Integer = sqlServer.SQLBestand
        ' The shared SQLBestand and the chosen valuation method are restored in Finally, so later
        ' tests see the original state even when an assert fails.
        sqlServer.SQLBestand = -1
        Try
            rechengrundlagen.rgInit(HPRDB.getAccessConn(datei("bestand.hpr")))
            rechengrundlagen.setBewertungsverfahren("BilMoG")

            Assert.Equal("HGB Anwartschaftsbarwertverfahren", rechengrundlagen.getBewertungsverfahren())
            ' CStr(1.9) formats with the current culture, matching the string that getSettetRG
            ' returns.
            Assert.Equal(CStr(1.9), rechengrundlagen.getSettetRG("RechnungsZinsVers", "6"))
        Finally
            rechengrundlagen.resetBewertungsverfahren()
            sqlServer.SQLBestand = alterBestand
        End Try
    End Sub

    <Fact>
    Public Sub RechengroessenDerRentenversicherungNachOstUndWest()
        systemTabellen.hpr5SystemConn = HPRDB.getAccessConn(datei("hpr5system.mdb"))

        ' The two states return different ceilings for the same year, 90600 and 89400.
        Assert.Equal(90600.0F, systemTabellen.getBBG(2024, "Bayern"))
        Assert.Equal(89400.0F, systemTabellen.getBBG(2024, "Sachsen"))
        ' ein Jahr ohne Zeile nimmt das letzte fruehere
        Assert.Equal(96600.0F, systemTabellen.getBBG(2030, "Hessen"))
        Assert.Equal(39.32F, systemTabellen.getRentenwert(New Date(2024, 12, 31), "Hessen"))
        Assert.Equal(37.6F, systemTabellen.getRentenwert(New Date(2024, 6, 30), "Thüringen"))
    End Sub

    <Fact>
    Public Sub GenerationentafelnReichenBisZumProjektionsende()
        GlobalVars.hprhnConn = HPRDB.getAccessConn(datei("hprhn.accdb"))

        ' The two generation tables report different last birth years, 2050 and 2015.
        Assert.Equal(2050, heub2018G.getMaxGebJahr())
        Assert.Equal(2015, heub2005G.getMaxGebJahr())
        Dim ds As New clsMultiDS("Select * from 2018W2050", "2018W2050", GlobalVars.hprhnConn, False, Nothing, True)
        ' The 2018W2050 table holds 96 rows.
        Assert.Equal(96, ds.DataTable("2018W2050").Rows.Count)
    End Sub
End Class
