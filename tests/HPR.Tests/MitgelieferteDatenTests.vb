Imports System.Reflection
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Die mitgelieferten Daten, wie die Aufgaben des Programms sie lesen: Spalten der Personenliste, Felder der
''' Universalschnittstelle, Sichern und Import der individuellen Richttafeln, Import eines Bestands von HPR 4
''' und des Beamtenrechts. Start wie StartTests, Meldungsfenster werden bestätigt.
''' </summary>
Public Class MitgelieferteDatenTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder under the temp directory, since xUnit builds a new instance of
    ''' the class per test; the GUID in "N" form keeps parallel or repeated runs from colliding.
    ''' </summary>
    Private ReadOnly ordner As String = Path.Combine(Path.GetTempPath(), "hpr6md_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(ordner)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deleting recursively also removes every export, workbook and SQLite file a test wrote
        ' into the folder.
        Directory.Delete(ordner, True)
    End Sub

    <Fact>
    Public Sub Personenliste_zeigt_jede_angebotene_Spalte_ohne_Meldung()
        Dim angeboten, gezeigt As List(Of String)
        ' The lambda runs against the started main window, and the returned list is what the
        ' assertion below expects to stay empty when no message window appeared.
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                Dim spalten As ToolStripMenuItem = frm.lstPersonen.ContextMenuStrip.Items("ctxPersonSpalten")
                ' Only items with Available set count as offered, so columns the menu hides are
                ' neither toggled nor expected.
                angeboten = spalten.DropDownItems.Cast(Of ToolStripItem).Where(Function(i) i.Available).Select(Function(i) i.Name).ToList
                ' Rechtsklick › Spalten: jede Spalte ab- und wieder anwählen
                For Each name As String In angeboten
                    ' Two clicks switch each column off and back on, so the list ends as it began;
                    ' a message window raised by either click would show up in meldungen.
                    spalten.DropDownItems(name).PerformClick()
                    spalten.DropDownItems(name).PerformClick()
                Next
                gezeigt = frm.lstPersonen.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Name).ToList
            End Sub, True)
        Assert.Empty(meldungen)
        ' Superset takes the expected superset first: every column name now in the list must be a
        ' name the menu offers, which only holds while menu item names and column names match.
        Assert.Superset(New HashSet(Of String)(angeboten), New HashSet(Of String)(gezeigt))
    End Sub

    ''' <summary>Wie ein Klick auf einen Knopf einer Seite.</summary>
    Private Shared Sub klicke(ByVal ctl As Object)
        ' Calls the non-public OnClick of the control's runtime type directly, so its Click
        ' handlers run without a visible, focused button as PerformClick would need.
        ctl.GetType.GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>Bestand › Import/Export › Universalschnittstelle: exportiert mit den gewählten Feldern in datei.</summary>
    Private Shared Sub exportiere(ByVal frm As FrmBestand, ByVal datei As String, ByVal ParamArray felder As String())
        ' die Demolizenz sperrt den Eintrag beim Start, eine Lizenz über der Standardedition (glob_standard aus) nicht
        GlobalVars.glob_standard = False
        ' wie in einem neuen Programmlauf holt ImpExp.init die Steuerelemente aus diesem Hauptfenster
        GetType(ImpExp).GetProperty("toolSave", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        ' Invoking the menu handler opens the Universalschnittstelle page and fills grdIEFelder,
        ' which the loop below depends on.
        GetType(FrmBestand).GetMethod("mnuUniversalschnittstelleToolStripMenuItem_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, {Nothing, EventArgs.Empty})
        For Each z As DataGridViewRow In DirectCast(FensterSeitenTests.feld(frm, "grdIEFelder"), DataGridView).Rows
            ' Grid cells are read by position: 3 holds the table, 2 the field name and 0 the tick
            ' box; only requested fields of Person or PersDyn get ticked, and other rows keep
            ' whatever state they had.
            If {"Person", "PersDyn"}.Contains(CStr(z.Cells(3).Value)) AndAlso felder.Contains(CStr(z.Cells(2).Value)) Then z.Cells(0).Value = True
        Next
        FensterSeitenTests.feld(frm, "txtTextDatei").Text = datei
        ' The export writes to the path just placed in txtTextDatei, which the tests then rewrite
        ' or import from the same box.
        klicke(FensterSeitenTests.feld(frm, "btnIEExport"))
    End Sub

    <Fact>
    Public Sub Universalschnittstelle_liest_ihren_Export_mit_Versorgungsart_und_Personengruppe()
        Dim datei As String = Path.Combine(ordner, "prexp.txt")
        Dim gelesen As New List(Of String)
        Try
            StartTests.imHauptfenster(
                Sub(frm)
                    exportiere(frm, datei, "Versorgungsart", "Personengruppe")
                    ' Blanking both columns for every person means any value found after the
                    ' import can only have come from the exported file.
                    GlobalVars.hpr5Conn.CallSQL("UPDATE Person SET Versorgungsart='', Personengruppe=''", True, False)
                    klicke(FensterSeitenTests.feld(frm, "btnIEImport"))
                    For Each id As Integer In {1, 2}
                        ' The Access & operator joins the two fields with a slash, so person 1
                        ' yields a single string such as "Dynamik/Aktive(r)".
                        gelesen.Add(CStr(GlobalVars.hpr5Conn.CallSQL("SELECT Versorgungsart & '/' & Personengruppe FROM Person WHERE id=" & id, True, False)))
                    Next
                End Sub, True)
        Finally
            ' exportiere switched glob_standard off; setting it back in Finally keeps a failed
            ' assertion from leaving it off for later tests in the same process.
            GlobalVars.glob_standard = True
        End Try
        Assert.Equal({"Dynamik/Aktive(r)", "Dynamik/Rentner(in)"}, gelesen)
    End Sub

    <Fact>
    Public Sub Universalschnittstelle_legt_jede_Person_in_ihren_neuen_Mandanten()
        Dim datei As String = Path.Combine(ordner, "prexp.txt")
        Dim gelesen As New List(Of String)
        Try
            StartTests.imHauptfenster(
                Sub(frm)
                    exportiere(frm, datei, "Versorgungsart", "Personengruppe", "GebDat", "ArWert")
                    ' Mitglied der zwei Personen: ein neuer Mandant N1; die erste Person noch einmal für einen neuen Mandanten N2
                    Dim zeilen As List(Of String) = File.ReadAllLines(datei, Text.Encoding.Default).ToList
                    ' The second line of the export file is the tab-separated header; the index of
                    ' "Mitglied" there selects the cell that neu overwrites.
                    Dim spalte As Integer = Array.IndexOf(zeilen(1).Split(CChar(vbTab)), "Mitglied")
                    ' neu copies a data line and replaces only the value at that column index,
                    ' leaving every other field as exported.
                    Dim neu = Function(z As String, mitglied As String) String.Join(vbTab, z.Split(CChar(vbTab)).Select(Function(w, i) If(i = spalte, mitglied, w)))
                    ' Data lines start right after the "[Data]" marker line.
                    Dim daten As Integer = zeilen.IndexOf("[Data]") + 1
                    ' The extra line repeats the first person with Mitglied N2, so the import must
                    ' create that person a second time under a new mandant.
                    zeilen.Add(neu(zeilen(daten), "N2"))
                    zeilen(daten) = neu(zeilen(daten), "N1")
                    zeilen(daten + 1) = neu(zeilen(daten + 1), "N1")
                    ' Writing with Encoding.Default matches how the file was read, so umlauts in
                    ' other fields survive the round trip.
                    File.WriteAllLines(datei, zeilen, Text.Encoding.Default)
                    ' Both boxes are needed: N1 and N2 do not exist yet, and neither do the
                    ' persons inside them.
                    DirectCast(FensterSeitenTests.feld(frm, "chkIEMandantenAnlegen"), CheckBox).Checked = True
                    DirectCast(FensterSeitenTests.feld(frm, "chkIEPersonenAnlegen"), CheckBox).Checked = True
                    klicke(FensterSeitenTests.feld(frm, "btnIEImport"))
                    For Each mitglied As String In {"N1", "N2"}
                        ' The LEFT JOIN keeps persons without a PersDyn row; count(*) counts
                        ' joined rows while count(d.id) counts only matches. With two persons in
                        ' N1, each having one PersDyn row, the result is "2/2"; the single copy in
                        ' N2 gives "1/1".
                        gelesen.Add(CStr(GlobalVars.hpr5Conn.CallSQL("SELECT count(*) & '/' & count(d.id) FROM (Person p INNER JOIN Mandant m ON p.MID = m.id) LEFT JOIN PersDyn d ON d.PersId = p.id WHERE m.Mitglied='" & mitglied & "'", True, False)))
                    Next
                End Sub, True)
        Finally
            GlobalVars.glob_standard = True
        End Try
        Assert.Equal({"2/2", "1/1"}, gelesen)
    End Sub

    <Fact>
    Public Sub Universalschnittstelle_legt_PersNr_23_in_Mandant_1_und_PersNr_3_in_Mandant_12_an()
        Dim datei As String = Path.Combine(ordner, "prexp.txt")
        Dim angelegt As Integer
        Try
            StartTests.imHauptfenster(
                Sub(frm)
                    ' Mandant 12 must exist beforehand because this test only ticks person
                    ' creation, not mandant creation.
                    GlobalVars.hpr5Conn.CallSQL("INSERT INTO Mandant (id, Mitglied, MandantName) VALUES (12, '12', 'Zwölf')", True, False)
                    exportiere(frm, datei, "Versorgungsart", "Personengruppe")
                    ' die erste Person als neue PersNr 23 in Mandant 1 und als neue PersNr 3 in Mandant 12
                    Dim zeilen As List(Of String) = File.ReadAllLines(datei, Text.Encoding.Default).ToList
                    Dim kopf As String() = zeilen(1).Split(CChar(vbTab))
                    ' Unlike the previous test, columns are matched by header name, so both
                    ' Mitglied and PersNr are replaced wherever they stand.
                    Dim neu = Function(z As String, mitglied As String, persNr As String) String.Join(vbTab, z.Split(CChar(vbTab)).Select(Function(w, i) If(kopf(i) = "Mitglied", mitglied, If(kopf(i) = "PersNr", persNr, w))))
                    Dim daten As Integer = zeilen.IndexOf("[Data]") + 1
                    ' Take(daten) keeps every line up to and including "[Data]"; all exported
                    ' persons are dropped and replaced by two copies of the first one, for example
                    ' Mitglied 1 with PersNr 23 and Mitglied 12 with PersNr 3.
                    zeilen = zeilen.Take(daten).Concat({neu(zeilen(daten), "1", "23"), neu(zeilen(daten), "12", "3")}).ToList
                    File.WriteAllLines(datei, zeilen, Text.Encoding.Default)
                    DirectCast(FensterSeitenTests.feld(frm, "chkIEPersonenAnlegen"), CheckBox).Checked = True
                    klicke(FensterSeitenTests.feld(frm, "btnIEImport"))
                    ' A count of 2 shows both copies landed under the requested mandant id with
                    ' the requested personnel number.
                    angelegt = CInt(GlobalVars.hpr5Conn.CallSQL("SELECT count(*) FROM Person WHERE (MID=1 AND PersNr='23') OR (MID=12 AND PersNr='3')", True, False))
                End Sub, True)
        Finally
            GlobalVars.glob_standard = True
        End Try
        Assert.Equal(2, angelegt)
    End Sub

    <Fact>
    Public Sub Eigenes_Schema_exportiert_jeden_Wert_unter_seinem_Kopf()
        Dim datei As String = Path.Combine(ordner, "eigen.txt")
        ' The expected header shows the naming the export must use: a field without an alias is
        ' written as table.field ("Person.PersNr"), while one with an alias is written under that
        ' alias ("Nachname").
        Dim erwartet As New List(Of String) From {"Person.PersNr;Nachname"}
        StartTests.imHauptfenster(
            Sub(frm)
                ' Import/Export › Neu: ein Schema mit PersNr und Name, der Name mit Alias
                Dim schema As New ImpExpSchema With {.Name = "Eigen", .Separator = ";", .Pfad = datei, .Log = "", .SQLAbfrage = ""}
                schema.Felder.Add(New ImpExpFeld("PersNr", "PersNr", "Person", "", 1) With {.DefaultValue = "", .AliasName = ""})
                schema.Felder.Add(New ImpExpFeld("Name", "Name", "Person", "", 2) With {.DefaultValue = "", .AliasName = "Nachname"})
                ' Exportieren: Arbeit und Abschluss des Hintergrundprozesses nacheinander in diesem Thread
                Using f As New frmImpExp
                    Dim proc As New ExpProcess(schema, f)
                    Dim arbeit As New System.ComponentModel.DoWorkEventArgs(Nothing)
                    ' export and finish are the worker's DoWork and RunWorkerCompleted handlers;
                    ' calling them in turn on this thread makes the file complete before it is
                    ' read.
                    GetType(ExpProcess).GetMethod("export", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(proc, {proc, arbeit})
                    ' arbeit.Result is passed on so finish sees whatever export stored as its
                    ' result.
                    GetType(ExpProcess).GetMethod("finish", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(proc, {proc, New System.ComponentModel.RunWorkerCompletedEventArgs(arbeit.Result, Nothing, False)})
                End Using
                ' The expected lines are built in the row order of this query, which the
                ' comparison assumes the export follows too.
                For Each dr As DataRow In New clsMultiDS("SELECT PersNr, Name FROM Person", "Person", GlobalVars.hpr5Conn, False, Nothing, False).DataTable("Person").Rows
                    erwartet.Add(dr("PersNr") & ";" & dr("Name"))
                Next
            End Sub, True)
        Assert.Equal(erwartet, File.ReadAllLines(datei))
    End Sub

    <Fact>
    Public Sub Eigenes_Schema_behaelt_beim_Speichern_die_Felder_die_die_Suche_ausblendet()
        Dim gespeichert As New List(Of String)
        StartTests.imHauptfenster(
            Sub(frm)
                Dim schema As New ImpExpSchema With {.Name = "Eigen", .Separator = ";", .Pfad = "", .Log = "", .SQLAbfrage = "", .LoeschLogik = ""}
                ' Only four of the fields loadFields offers are stored in the schema, and the
                ' assertion expects them in exactly this order.
                For Each feld As ImpExpFeld In ImportExport.loadFields().Where(Function(f) {"Mitglied", "MandantName", "PersNr", "Name"}.Contains(f.Name))
                    schema.Felder.Add(feld)
                Next
                ImportExport.insertOrUpdateSchema(schema)
                ' Import/Export › Neu: das Schema wählen, nach „Geschlecht“ suchen, das Feld ankreuzen und speichern
                Using f As New frmImpExp
                    ' Showing the form runs its load logic, which is what normally fills the
                    ' schema combo box.
                    f.Show()
                    ' ohne Compiler für die Schemen im Programmdatenordner (vbnc) füllt reset die Liste nicht: die gespeicherten wie dort
                    If f.cmbImpExpSchema.Items.Count = 0 Then f.cmbImpExpSchema.Items.AddRange(ImportExport.getSchemas().ToArray)
                    ' Single throws if no schema or several schemas are named "Eigen", which keeps
                    ' the test tied to exactly the one it stored.
                    f.cmbImpExpSchema.SelectedItem = f.cmbImpExpSchema.Items.Cast(Of ImpExpSchema).Single(Function(s) s.Name = "Eigen")
                    ' The search text leaves only matching rows visible, so the four stored fields
                    ' are hidden when saving; the test checks that saving keeps them anyway.
                    f.txtImpExpFieldsSuche.Text = "Geschlecht"
                    f.grdImpExpFields.Rows.Cast(Of DataGridViewRow).Single(Function(z) CStr(z.Cells(f.colImportExportName.Name).Value) = "Geschlecht").Cells(f.colImportExportSelected.Name).Value = True
                    f.cmdImpExpSchemaSpeichern.PerformClick()
                End Using
                ' Reading the schema back from storage instead of the form shows what the save
                ' actually wrote.
                gespeichert = ImportExport.getSchemas().Single(Function(s) s.Name = "Eigen").Felder.Select(Function(f) f.Name).ToList
            End Sub, True)
        ' The hidden fields keep their places, and the newly ticked Geschlecht is added after
        ' them.
        Assert.Equal({"Mitglied", "MandantName", "PersNr", "Name", "Geschlecht"}, gespeichert)
    End Sub

    ''' <summary>Arbeit und Abschluss eines Hintergrundprozesses nacheinander in diesem Thread.</summary>
    Private Shared Sub arbeite(ByVal proc As System.ComponentModel.BackgroundWorker, ByVal arbeit As String)
        Dim e As New System.ComponentModel.DoWorkEventArgs(Nothing)
        ' The work method is looked up by name, because the export and import workers use
        ' different names (export and import) while both share finish.
        proc.GetType.GetMethod(arbeit, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(proc, {proc, e})
        proc.GetType.GetMethod("finish", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(proc, {proc, New System.ComponentModel.RunWorkerCompletedEventArgs(e.Result, Nothing, False)})
    End Sub

    <Fact>
    Public Sub Eigenes_Schema_liest_seinen_Excel_Export()
        ' The file name ends in .xlsx, which is the workbook case this test's name refers to.
        Dim datei As String = Path.Combine(ordner, "eigen.xlsx")
        Dim vorher, nachher As New List(Of String)
        StartTests.imHauptfenster(
            Sub(frm)
                Dim schema As New ImpExpSchema With {.Name = "Eigen", .Separator = ";", .Pfad = datei, .Log = "", .SQLAbfrage = ""}
                schema.Felder.Add(New ImpExpFeld("Mitglied", "Mitglied", "Mandant", "", 1) With {.DefaultValue = "", .AliasName = ""})
                schema.Felder.Add(New ImpExpFeld("PersNr", "PersNr", "Person", "", 2) With {.DefaultValue = "", .AliasName = ""})
                schema.Felder.Add(New ImpExpFeld("Name", "Name", "Person", "", 3) With {.DefaultValue = "", .AliasName = ""})
                ' Appending "" turns a DBNull name into an empty string, so lists taken before and
                ' after the round trip can be compared without nulls; ORDER BY id keeps both lists
                ' aligned.
                Dim namen = Function() New clsMultiDS("SELECT Name FROM Person ORDER BY id", "Person", GlobalVars.hpr5Conn, False, Nothing, False).DataTable("Person").Rows.Cast(Of DataRow).Select(Function(dr) CStr(dr("Name") & "")).ToList
                vorher = namen()
                ' Export in die Mappe, Namen leeren, die Mappe wieder importieren
                Using f As New frmImpExp
                    f.txtImpExpTime.Text = "0"
                    arbeite(New ExpProcess(schema, f), "export")
                    ' Emptying every name means the later list can only match if the import
                    ' restored each name from the workbook.
                    GlobalVars.hpr5Conn.CallSQL("UPDATE Person SET Name=''", True, False)
                    arbeite(New ImpProcess(schema, f), "import")
                End Using
                nachher = namen()
            End Sub, True)
        ' Equal lists show that each person, in id order, got back exactly the name it exported.
        Assert.Equal(vorher, nachher)
    End Sub

    <Fact>
    Public Sub Vektor_mit_leerem_Wert_kommt_aus_dem_Import_wie_exportiert()
        Dim gelesen As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                ' Two vector rows for person 1: 2019 with a NULL Wert, which is the case under
                ' test, and 2020 with the value 2.
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersVek (PersId, VektorArt, Jahr, Wert, Datum) VALUES (1, 'Ar', 2019, NULL, #2019-01-01#)", True, False)
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersVek (PersId, VektorArt, Jahr, Wert, Datum) VALUES (1, 'Ar', 2020, 2, #2020-01-01#)", True, False)
                ' Feld 230 (Vektoren) wie im Export geschrieben und im Import wieder gelesen
                Dim processor As New ImpExpProcessor
                processor.getDB(1)
                ' processVek produces field 230 as the export would write it, and updateVek feeds
                ' that same value back in the way the import reads it.
                processor.updateVek(230, processor.processVek(230))
                processor.save()
                ' count(*) counts both rows and count(Wert) only non-null ones, so "2/1" means
                ' both years survived and one of them still has no value instead of being turned
                ' into a number.
                gelesen = CStr(GlobalVars.hpr5Conn.CallSQL("SELECT count(*) & '/' & count(Wert) FROM PersVek WHERE PersId=1 AND (Wert IS NULL OR Wert=2)", True, False))
            End Sub, True)
        Assert.Equal("2/1", gelesen)
    End Sub

    <Fact>
    Public Sub Richttafeln_sichern_schreibt_die_Richttafeldatenbank()
        Dim sicherung As String = Path.Combine(ordner, "HPR5db2_sicherung.mdb")
        StartTests.imHauptfenster(
            Sub(frm)
                ' wie backupRichttafel nach dem Dateidialog
                Assert.True(CBool(GetType(frmBestandFunc).GetMethod("komprimieren", BindingFlags.Static Or BindingFlags.NonPublic).
                    Invoke(Nothing, {sicherung, GlobalVars.DATA_MDB_RT})))
            End Sub, True)
        ' die Prüfung der Wiederherstellung: eine lesbare Tabelle Richttafeln
        Dim conn As clsConn = HPRDB.getAccessConn(sicherung)
        ' The copy must still hold a readable Richttafeln table, the same check a restore would
        ' make.
        Assert.NotNull(New clsMultiDS("Select * from Richttafeln", "Richttafeln", conn, False, Nothing, False).DataTable("Richttafeln"))
        ' The asserted 121 rows in Muster match the count the HPR 4 import test expects per table.
        Assert.Equal(121, CInt(conn.CallSQL("SELECT count(*) FROM Muster", True)))
    End Sub

    <Fact>
    Public Sub Import_von_HPR4_Richttafeln_gibt_jeder_Tafel_eine_Zeile_je_Alter()
        ' eine data2.mdb von HPR 4: Muster und zwei Tafeln in dessen Spalten, eine Zeile je Alter
        Dim data2 As String = Path.Combine(ordner, "data2.mdb")
        ' The .mdb name is only a file name; the content is SQLite, which is why the shipped
        ' hpr5db2.accdb can be attached below.
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & data2)
            conn.Open()
            Using cmd As IDbCommand = conn.CreateCommand
                ' Muster and TafelA are copied from the shipped Muster table; TafelA then gets
                ' qxaa = Jahr / 1000.0, so a row with Jahr 50 carries 0.05 and each row is
                ' recognisable after the import. TafelB copies TafelA.
                cmd.CommandText = "ATTACH '" & Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "hpr5db2.accdb") & "' AS q;
                    CREATE TABLE Muster AS SELECT * FROM q.Muster; CREATE TABLE TafelA AS SELECT * FROM q.Muster;
                    UPDATE TafelA SET qxaa = Jahr / 1000.0; CREATE TABLE TafelB AS SELECT * FROM TafelA;"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim zeilen As New List(Of String)
        StartTests.imHauptfenster(
            Sub(frm)
                ' wie System › Richttafeln › Import nach dem Dateidialog
                GlobalVars.glob_break = False
                ' glob_break is held False only around the import call and set True again right
                ' after, both here and in the HPR 4 bestand tests.
                Konvert.importV4Richttafeln(data2)
                GlobalVars.glob_break = True
                For Each tafel As String In {"TafelA", "TafelB"}
                    ' Each row whose qxaa still equals Jahr / 1000.0 adds one to the sum, so
                    ' "121/121" means every row arrived and kept its value.
                    zeilen.Add(CStr(GlobalVars.hpr5db2Conn.CallSQL("SELECT count(*) & '/' & sum(qxaa = Jahr / 1000.0) FROM " & tafel, True, False)))
                Next
            End Sub, True)
        ' Both tables must arrive complete, not only the first one.
        Assert.Equal({"121/121", "121/121"}, zeilen)
    End Sub

    ''' <summary>Eine Access-Datei (SQLite) mit den Tabellen aus sql.</summary>
    Private Shared Sub legeDateiAn(ByVal datei As String, ByVal sql As String)
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & datei)
            conn.Open()
            Using cmd As IDbCommand = conn.CreateCommand
                ' The whole script, several statements separated by semicolons, goes into a single
                ' command, and the callers rely on every statement running.
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Import_von_HPR4_Bestand_ohne_Release_uebernimmt_die_Mandanten_und_meldet_eine_fremde_Datei_als_Fehler()
        Dim data1 As String = Path.Combine(ordner, "data1.mdb")
        Dim fremd As String = Path.Combine(ordner, "fremd.mdb")
        ' eine data1.mdb von HPR 4 mit einem Mandanten, Syspar ohne Zeile Release
        legeDateiAn(data1, "CREATE TABLE Syspar (Code TEXT, Wert TEXT); INSERT INTO Syspar VALUES ('Aktend', '65');
            CREATE TABLE Mandant (MandantName TEXT, Mitglied TEXT, MandantPLZ TEXT, ""MandantStraße"" TEXT, MandantOrt TEXT, BilMon INT, Orgeinheit TEXT, textnr INT);
            INSERT INTO Mandant VALUES ('Stadt', '4711', '12345', 'Markt 1', 'Ort', 12, '', 0);
            CREATE TABLE bestand (Mitglied TEXT, PersNr TEXT, fm TEXT, vn TEXT);
            CREATE TABLE Bhtarif (name TEXT, lfdnr INT); CREATE TABLE BhtWerte (lfdnr INT, ""alter"" INT, tarif_m REAL, tarif_w REAL);")
        ' eine Datenbank ohne die Tabellen von HPR 4
        legeDateiAn(fremd, "CREATE TABLE Kunden (Name TEXT);")
        Dim ergebnisse As New List(Of String)
        Dim mandanten As Integer
        StartTests.imHauptfenster(
            Sub(frm)
                ' wie Datei › Import HPR 4 nach dem Dateidialog, in einen leeren Bestand
                For Each datei As String In {data1, fremd}
                    ' Emptying Mandant before each file means the count below reflects only what
                    ' the import of data1 created.
                    GlobalVars.hpr5Conn.CallSQL("Delete from Mandant", True, False)
                    GlobalVars.glob_break = False
                    ' The import returns a status string, which the assertion expects to be "OK"
                    ' for data1 and "Fehler" for the foreign file.
                    ergebnisse.Add(Konvert.importV4toV5(datei))
                    GlobalVars.glob_break = True
                    If datei = data1 Then mandanten = CInt(GlobalVars.hpr5Conn.CallSQL("SELECT count(*) FROM Mandant WHERE Mitglied='4711'", True, False))
                Next
            End Sub, True)
        Assert.Equal({"OK", "Fehler"}, ergebnisse)
        Assert.Equal(1, mandanten)
    End Sub

    ''' <summary>
    ''' Eine data1.mdb von HPR 4 mit dem Mandanten 4711, den Zeilen syspar in Syspar und den Personen (Mitglied, PersNr, fm,
    ''' VersregelText, zpj) in bestand; die übrigen Spalten von bestand leer, die Ja/Nein-Felder Nein.
    ''' </summary>
    Private Shared Sub legeHPR4BestandAn(ByVal datei As String, ByVal syspar As String, ByVal personen As String)
        ' These columns are INT DEFAULT 0, so every inserted person has them set to 0 unless the
        ' insert names them.
        Dim janein As String() = {"Rentenzahlung", "AltersrenteJN", "ArAlsAktiver", "ArHrenteJN", "ArHIndiv", "InvrenteJN", "IrIndiv", "IrHrenteJN",
            "IrHIndiv", "HblrenteJN", "hrIndiv", "SterbegeldJN", "SgIndiv", "Beih_v_jn", "Beih_h_jn", "abg_aus_bv", "BesoldAusLaufbahn", "Unverfallbar"}
        ' These columns are created without a type and stay NULL for every inserted person.
        Dim uebrige As String() = {"vn", "AltersrenteAb", "Anspruchsgrundlage", "ArDynBetrag", "ArDynProz", "ArHProzent", "ArHStartWert", "ArRenDynProz",
            "ArStartDat", "ArStartWert", "ArhDynBetrag", "ArhDynProz", "ArhStartDat", "BW65", "Beaanw", "BhtKoPraemie", "BhtTW", "BhtWert_h", "BhtWert_v",
            "BilMonat", "FBegGrundlage", "Fam", "GebDat", "Gehalt", "Gesamt", "Geschl", "HrDynBetrag", "HrDynProz", "HrProzent", "HrStartDat", "HrStartWert",
            "InvRenteBis", "IrDynBetrag", "IrDynProz", "IrHProzent", "IrHStartWert", "IrProzent", "IrStartDat", "IrStartWert", "IrhDynBetrag", "IrhDynProz",
            "IrhStartDat", "KFaktor1", "Kind1Gebdat", "Kind1Prozent", "Kind2Gebdat", "Kind2Prozent", "Kind3Gebdat", "Kind3Prozent", "Kind4Gebdat",
            "Kind4Prozent", "KoPrämie", "RT", "Rechendat", "SgDynBetrag", "SgDynProz", "SgProzent", "SgStartDat", "SgStartWert", "Status", "Stichtag",
            "Unverfallbargrund", "VersPLZ", "Wait", "Wartezeit", "Zins", "ZinsGrundlage", "Zugang", "altxm", "ausdat", "bsg", "ehegattegebdat", "fehler",
            "jgehalt", "kuerzfak", "lbs", "rgfdzbegin", "sv", "text", "versOrt", "versStraße", "x0", "zulage"}
        ' syspar is appended inside the VALUES list, so callers pass either an empty string or a
        ' string starting with a comma, such as ", ('AnzRenImmer', '0')".
        legeDateiAn(datei, "CREATE TABLE Syspar (Code TEXT, Wert TEXT); INSERT INTO Syspar VALUES ('Aktend', '65')" & syspar & ";
            CREATE TABLE Mandant (MandantName TEXT, Mitglied TEXT, MandantPLZ TEXT, ""MandantStraße"" TEXT, MandantOrt TEXT, BilMon INT, Orgeinheit TEXT, textnr INT);
            INSERT INTO Mandant VALUES ('Stadt', '4711', '12345', 'Markt 1', 'Ort', 12, '', 0);
            CREATE TABLE bestand (Mitglied TEXT, PersNr TEXT, fm TEXT, VersregelText TEXT, zpj REAL, " &
                String.Join(", ", janein.Select(Function(c) """" & c & """ INT DEFAULT 0").Concat(uebrige.Select(Function(c) """" & c & """"))) & ");
            INSERT INTO bestand (Mitglied, PersNr, fm, VersregelText, zpj, Rentenzahlung) SELECT *, 1 FROM (VALUES " & personen & ");
            CREATE TABLE teilwerte (Mitglied TEXT, persnr TEXT, stichtag TEXT); CREATE TABLE kuerz (Mitglied TEXT, persnr TEXT, Jahr INT);
            CREATE TABLE vektoren (Mitglied TEXT, persnr TEXT, ""Alter"" INT);
            CREATE TABLE Bhtarif (name TEXT, lfdnr INT); CREATE TABLE BhtWerte (lfdnr INT, ""alter"" INT, tarif_m REAL, tarif_w REAL);")
    End Sub

    ''' <summary>Datei › Import HPR 4 nach dem Dateidialog, in einen leeren Bestand; danach „PersNr Name AnzZahlungen“ jeder Person.</summary>
    Private Shared Function importiereHPR4Bestand(ByVal data1 As String, ByRef ergebnis As String) As List(Of String)
        Dim personen As New List(Of String)
        ' The result goes through the local e because a lambda may not use a ByRef parameter such
        ' as ergebnis; it is copied out after the window has finished.
        Dim e As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.hpr5Conn.CallSQL("Delete from Mandant", True, False)
                GlobalVars.glob_break = False
                e = Konvert.importV4toV5(data1)
                GlobalVars.glob_break = True
                For Each dr As DataRow In New clsMultiDS("SELECT PersNr, Name, AnzZahlungen FROM Person ORDER BY id", "Person", GlobalVars.hpr5Conn, False, Nothing, False).DataTable("Person").Rows
                    ' Concatenating with & turns a NULL AnzZahlungen into an empty string, so such
                    ' a person appears as "1 Beamter " with a trailing space.
                    personen.Add(dr("PersNr") & " " & dr("Name") & " " & dr("AnzZahlungen"))
                Next
            End Sub, True)
        ergebnis = e
        Return personen
    End Function

    <Fact>
    Public Sub Import_von_HPR4_Bestand_uebernimmt_Beamten_ohne_Anzahl_Zahlungen()
        Dim data1 As String = Path.Combine(ordner, "data1.mdb")
        ' Anzahl Zahlungen nicht immer aus den Rechengrundlagen; der Beamte hat keine eigene
        legeHPR4BestandAn(data1, ", ('AnzRenImmer', '0')", "('4711', '1', 'Beamter', 'Beamtenversorgung', NULL), ('4711', '2', 'Angestellte', 'Dynamik', 12)")
        Dim ergebnis As String = ""
        Dim personen As List(Of String) = importiereHPR4Bestand(data1, ergebnis)
        Assert.Equal("OK", ergebnis)
        ' The 12 from zpj reappears as AnzZahlungen for person 2, whereas the Beamter is imported
        ' with no value at all instead of being rejected.
        Assert.Equal({"1 Beamter ", "2 Angestellte 12"}, personen)
    End Sub

    <Fact>
    Public Sub Import_von_HPR4_Bestand_uebernimmt_die_Personen_nach_einer_doppelten_Personalnummer()
        Dim data1 As String = Path.Combine(ordner, "data1.mdb")
        ' die zweite Person hat die Personalnummer der ersten und lässt sich nicht speichern
        legeHPR4BestandAn(data1, "", "('4711', '1', 'A', 'Dynamik', 12), ('4711', '1', 'B', 'Dynamik', 12), ('4711', '2', 'C', 'Dynamik', 12)")
        Dim ergebnis As String = ""
        Dim personen As List(Of String) = importiereHPR4Bestand(data1, ergebnis)
        Assert.Equal("OK", ergebnis)
        ' B is missing, yet C after it is still imported and the result stays "OK", so one failing
        ' person does not stop the rest.
        Assert.Equal({"1 A 12", "2 C 12"}, personen)
    End Sub

    <Fact>
    Public Sub Beamtenrecht_speichert_Jubilaeumsdaten_und_kurzes_Wahldatum()
        Dim datei As String = Path.Combine(ordner, "beamte.csv")
        ' eine Zeile, die Felder nach Spaltennamen des Beamtenrechts
        Dim werte As New Dictionary(Of String, String) From {{"mnr", "B1"}, {"mname", "Amt"}, {"persnr", "1"}, {"gebdat", "01.01.1980"},
            {"geschlecht", "männlich"}, {"pname", "Muster"}, {"anspruchsart", "RAG"}, {"eintrittsdatum", "01.01.2005"},
            {"rgf", "300000"}, {"anzzahlungen", "12"}, {"hblFaktor", "60"}, {"Jubi", "(25|50000)"}, {"Wahldatum", "01.2.2020"}}
        Dim wahldatum As Object = Nothing
        Dim jubilaeen As Integer
        Dim ergebnis As String = ""
        Try
            StartTests.imHauptfenster(
                Sub(frm)
                    ' die Demolizenz schaltet die Jubiläumsrückstellung beim Start ab
                    GlobalVars.glob_Jubilaeum = True
                    ' die Personendaten lesen die Vorgaben der Seite Bestandsschnittstelle, wie beim Import über sie; wie in einem
                    ' neuen Programmlauf holt BSS die Steuerelemente aus diesem Hauptfenster
                    GetType(BSS).GetField("txtimppfad", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
                    ' Opening the Bestandsschnittstelle page creates the controls whose texts are
                    ' set as defaults below.
                    GetType(FrmBestand).GetMethod("mnuBSS_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, {Nothing, EventArgs.Empty})
                    For Each vorgabe In New Dictionary(Of String, String) From {{"txtfeu_svanr", "0"}, {"txtfeu_zurech", "0"}, {"cmbSonstarab", "65"}, {"cmbBSSAnzZahlungenPA", "12"}, {"cmbBSSHBLFaktor", "60"}}
                        FensterSeitenTests.feld(frm, vorgabe.Key).Text = vorgabe.Value
                    Next
                    ' fillVorgaben copies the control texts just set into BSS, where the person
                    ' import reads them.
                    GetType(BSS).GetMethod("fillVorgaben", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)
                    ' WorkerReportsProgress is set because a BackgroundWorker throws on
                    ' ReportProgress otherwise; doAction is run directly on this thread, not
                    ' through RunWorkerAsync.
                    Dim import As New ImpExpBeamtenrecht(New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}) With {.Pfad = datei}
                    ' The header is taken from import.Columns, so the file always matches what the
                    ' import expects; columns without a value in werte get an empty cell.
                    File.WriteAllLines(datei, {String.Join(";", import.Columns.Select(Function(c) c.ColumnName)),
                                               String.Join(";", import.Columns.Select(Function(c) If(werte.ContainsKey(c.ColumnName), werte(c.ColumnName), "")))},
                                       Text.Encoding.Default)
                    import.doAction(Nothing, New System.ComponentModel.DoWorkEventArgs(Nothing))
                    ergebnis = import.Ergebnis
                    ' The new person is looked up by Mitglied B1 and PersNr 1, as given in the
                    ' file.
                    Dim pid As Object = GlobalVars.hpr5Conn.CallSQL("SELECT p.id FROM Person p INNER JOIN Mandant m ON p.MID = m.id WHERE m.Mitglied='B1' AND p.PersNr='1'", True, False)
                    wahldatum = GlobalVars.hpr5Conn.CallSQL("SELECT Wahldatum FROM Person WHERE id=" & CStr(pid), True, False)
                    ' The test expects exactly one PersJub row with Jahr 25 and Betrag 500,
                    ' produced from the Jubi cell.
                    jubilaeen = CInt(GlobalVars.hpr5Conn.CallSQL("SELECT count(*) FROM PersJub WHERE PersId=" & CStr(pid) & " AND Jahr=25 AND Betrag=500", True, False))
                End Sub, True)
        Finally
            GlobalVars.glob_Jubilaeum = False
            ' txtimppfad is reset again so later tests fetch the BSS controls from their own main
            ' window and not from this one.
            GetType(BSS).GetField("txtimppfad", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        End Try
        Assert.True(ergebnis.Contains("Zeile 1 erfolgreich importiert!"), ergebnis)
        ' IsDate guards against DBNull or text, so a missing value fails the comparison instead of
        ' throwing; #2/1/2020# is the 1st of February.
        Assert.Equal(#2/1/2020#, If(IsDate(wahldatum), CDate(wahldatum), Nothing))
        Assert.Equal(1, jubilaeen)
    End Sub

    <Fact>
    Public Sub Import_von_HPR4_Richttafeln_meldet_eine_Tafel_mit_anderen_Spalten_als_Fehler()
        ' eine data2.mdb von HPR 4, deren Tafel eine Spalte mehr hat als Muster
        Dim data2 As String = Path.Combine(ordner, "data2.mdb")
        ' TafelC has every Muster column plus Zusatz, so its columns do not match the pattern
        ' table.
        legeDateiAn(data2, "ATTACH '" & Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "hpr5db2.accdb") & "' AS q;
            CREATE TABLE Muster AS SELECT * FROM q.Muster; CREATE TABLE TafelC AS SELECT *, 0 AS Zusatz FROM q.Muster;")
        Dim meldung As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                ' wie System › Richttafeln › Import nach dem Dateidialog
                GlobalVars.glob_break = False
                Konvert.importV4Richttafeln(data2)
                GlobalVars.glob_break = True
                ' The error is read from the status bar text of the main window, not from a
                ' returned value.
                meldung = frm.StatusStripMeldung.Text
            End Sub, True)
        Assert.StartsWith("Fehler beim Importieren der Richttafeln", meldung)
    End Sub

End Class
