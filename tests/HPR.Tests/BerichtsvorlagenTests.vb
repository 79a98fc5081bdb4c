Imports System.Reflection
Imports HPR6
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports UglyToad.PdfPig

''' <summary>
''' Die Berichtsvorlagen, die HPR6 ausliefert (bin/Debug/Reports), mit dem Beispielbestand und eigenen
''' Ergebnissen: so gedruckt, wie HPR6 die beiden Berichtsbibliotheken aufruft, und der Lader des
''' Vektorberichts 605.
''' </summary>
Public Class BerichtsvorlagenTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance works in its own temporary folder named with a fresh GUID, so the
    ''' database copy and the PDF never clash between tests; Dispose removes the whole folder.
    ''' </summary>
    Private ReadOnly ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "hprrp" & Guid.NewGuid.ToString("N"))).FullName
    Private ReadOnly bestand As String = Path.Combine(ordner, "bestand.hpr")
    Private ReadOnly pdf As String = Path.Combine(ordner, "bericht.pdf")
    ''' <summary>
    ''' The caller's culture is captured here, before the constructor switches to de-DE, so Dispose
    ''' can restore it.
    ''' </summary>
    Private ReadOnly kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' German formatting is what turns the seeded amounts and dates into 98.765,25 and
        ' 31.12.2024 in the PDFs, which the expected strings rely on.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        ' The tests work on a copy of the shipped sample database, so their inserts never touch
        ' the delivered file.
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), bestand)
        ' Person 1 is seeded as an active member whose Teilwert 41234.5 is below the Barwert
        ' 52345.5, and person 2 as a pensioner with both values 98765.25. The vector rows are Ar
        ' 500 and Ir 450 for 2024, and only Ar 510 for 2025.
        ausfuehren("INSERT INTO PersErg (PersId, ErgStichtag, ErgRichttafel, ErgTeilwertVorsorge, ErgBarwertVorsorge) VALUES " &
                   "(1, '2024-12-31 00:00:00', 'Demorichttafel', 41234.5, 52345.5), (2, '2024-12-31 00:00:00', 'Demorichttafel', 98765.25, 98765.25);" &
                   "INSERT INTO PersVek (PersId, VektorArt, Jahr, Wert) VALUES (1, 'Ar', 2024, 500), (1, 'Ir', 2024, 450), (1, 'Ar', 2025, 510);")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = kultur
        ' Pooled SQLite connections can keep the database file open; clearing them lets the folder
        ' be deleted.
        SqliteConnection.ClearAllPools()
        Directory.Delete(ordner, True)
    End Sub

    ''' <summary>
    ''' A new connection is used for each batch, so the inserted rows are in the file before a
    ''' report library opens it.
    ''' </summary>
    Private Sub ausfuehren(sql As String)
        Using con As New SqliteConnection("Data Source=" & bestand)
            con.Open()
            Using cmd = con.CreateCommand
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Function vorlage(datei As String) As String
        Return Path.Combine(DatenbankTests.hpr6Ausgabe(), "Reports", datei)
    End Function

    ''' <summary>
    ''' The words of all pages are joined with single spaces, so assertions compare the word
    ''' sequence and not positions on the page.
    ''' </summary>
    Private Function pdfText() As String
        Using doc = PdfDocument.Open(pdf)
            Return String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))))
        End Using
    End Function

    <Fact>
    Public Sub Ergebnisliste_aus_der_Crystal_Vorlage_als_Gutachten_des_Mandanten()
        ' wie HPR6.ReportViewer über spätes Binden; der Bericht des Gutachtens (syspar GutaReport) ist die Ergebnisliste
        Dim crv As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CrystalReportsViewer.dll"))
        Dim version As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.HPRVersion"), "6.5", "1.0.4", "1.0.9")
        Dim frm As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.frmCrystalReportsViewer"),
                                                     version, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & bestand, "JET", bestand, "", "admin", "")
        frm.setGutachten(vorlage("HPR603.rpt"))
        ' Category Mandant with id 1 limits the export to client 1; the PDF goes to the per-test
        ' path that pdfText reads.
        frm.exportToPDF(vorlage("HPR603.rpt"), "Mandant", 1, "Gutachten", pdf)

        ' Erika (1002) comes before Max (1001) in the expected text, so the row order follows the
        ' template, not PersNr. The thousands separators come from the de-DE culture.
        Assert.Equal("Gutachten Mandant: 1 Beispiel GmbH PersNr Name Personengruppe Stichtag Teilwert Barwert " &
                     "1002 Beispiel, Erika Rentner(in) 31.12.2024 98.765,25 98.765,25 1001 Muster, Max Aktive(r) 31.12.2024 41.234,50 52.345,50", pdfText())
    End Sub

    ''' <summary>
    ''' Unlike the Crystal output, the amounts here appear without thousands separators, and only
    ''' one person is listed.
    ''' </summary>
    <Fact>
    Public Sub Ergebnisliste_aus_der_FastReport_Vorlage_ueber_ihre_Verbindung()
        ' wie 002 sie lädt: Verbindung des Bestandes, Kategorie und ID als Berichtsparameter
        Dim fr As New FastReportViewer.FRViewer
        fr.loadReport(vorlage("HPR603.frx"))
        ' This replaces the template's stored connection with one to this test's database copy.
        fr.changeConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & bestand)
        fr.setParam("headline", "Ergebnis")
        fr.setParam("kategorie", "Person")
        ' Together with kategorie Person, id 2 selects only Erika.
        fr.setParam("id", 2)
        fr.setParam("mandant", "Kunde")
        fr.showReport()
        fr.exportReportToPDF(pdf)

        Assert.Equal("Ergebnis Kunde PersNr Name Gruppe Stichtag Teilwert Barwert Beispiel GmbH 1002 Beispiel, Erika Rentner(in) 31.12.2024 98765,25 98765,25", pdfText())
    End Sub

    <Fact>
    Public Sub Vektoren_des_Laders_605_je_Person_und_Jahr()
        ' These calls run without a main window, so the global connection is pointed at the copy
        ' and the system parameters are loaded by hand first.
        PrConst.init()
        GlobalVars.hpr5Conn = HPRDB.getAccessConn(bestand)
        sysparFNC.initSysPar(-1)

        ' The progress bar is a throwaway instance that belongs to no form.
        Dim ds As DataSet = New DSToFRX.DS605().load("605", 1, -1, -1, 5, New ToolStripProgressBar)

        Assert.Equal({"1002 Beispiel, Erika", "1001 Muster, Max"}, ds.Tables("Person").Rows.Cast(Of DataRow).Select(Function(r) r("PNummer") & " " & r("PName")))
        ' The Ar and Ir values of one year are merged into one row per person and year. 2025 has
        ' no Ir row, so VektorIR shows 0 there.
        Assert.Equal({"1 2024 500 450", "1 2025 510 0"}, ds.Tables("Vektoren").Rows.Cast(Of DataRow).Select(Function(r) r("PersId") & " " & r("Jahr") & " " & r("VektorAR") & " " & r("VektorIR")))
    End Sub

    ''' <summary>
    ''' Die gespeicherte Liste der Crystal-Vorlagen beim nächsten Start (ReportDesc): die Demolizenz hat kein Modul
    ''' Beihilfe, also bleibt 611 verborgen, ebenso 609, das die Liste nie zeigt.
    ''' </summary>
    <Fact>
    Public Sub Gespeicherte_Vorlagenliste_nach_Modul_und_Vorlage_sichtbar()
        Dim sichtbar As New Dictionary(Of String, Boolean)
        StartTests.imHauptfenster(
            Sub(frm)
                ' Entries are separated by ";" and fields by "|". Every entry carries True flags,
                ' so a hidden template results from the module and template rules, not from the
                ' stored text.
                HPR6.My.Settings.ReportsDesc = "HPR601.rpt|Übersicht|True|Bestand||True|;HPR609.rpt|Teilwertentwicklung getrennt|True|Bestand||True|;HPR611.rpt|Beihilfe|True|Bestand||True|;"
                ' Clearing the cached collection makes getColReports build it again from the
                ' settings just written. Clearing it again afterwards keeps this list away from
                ' later code.
                ReportDesc.colReports = Nothing
                For Each desc As ReportDesc.reportsDesc In ReportDesc.getColReports()
                    sichtbar(desc.fileName) = desc.visible
                Next
                ReportDesc.colReports = Nothing
            End Sub, True)

        Assert.Equal({True, False, False}, {sichtbar("HPR601.rpt"), sichtbar("HPR609.rpt"), sichtbar("HPR611.rpt")})
    End Sub

    ''' <summary>
    ''' Teilwertentwicklung Beihilfe (frmCrystalRp, Berichte 618/619): ein Betrag 0 steht in PersTW leer; er zählt als 0,
    ''' die Person bleibt in den Summen.
    ''' </summary>
    <Fact>
    Public Sub Teilwertentwicklung_Beihilfe_mit_leerem_Betrag()
        Dim zeilen As List(Of String) = Nothing
        Dim meldungen = StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersErg (PersId, ErgStichtag, berechnungsvariante) VALUES (1, '2024-12-31 00:00:00', 'Barwertverfahren')")
                ' Here bhh is NULL for 2025, which is the empty amount under test.
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersTW (persid, stichtag, bhv, bhh) VALUES (1, '2025-12-31 00:00:00', 1000, NULL)")
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersTW (persid, stichtag, bhv, bhh) VALUES (1, '2026-12-31 00:00:00', 1000, 500)")
                Using rp As New frmCrystalRp
                    Dim ds As DataSet = GetType(frmCrystalRp).GetMethod("getTeilwertEntwicklungBeihMDS", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(rp, {-1L, False})
                    zeilen = ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("jahr").ToString & " " & r("rentnerNeu").ToString).ToList
                End Using
            End Sub, True)

        ' The expected values are 1000 + empty (counted as 0) = 1000 for 2025, and 1000 + 500 =
        ' 1500 for 2026.
        Assert.Equal({"2025 1000", "2026 1500"}, zeilen)
        Assert.Empty(meldungen)
    End Sub

    <Fact>
    Public Sub Vektoren_der_Crystal_Vorlage_605e_mit_Personal_und_Mandantennummer()
        ' frmCrystalRp.fill_report füllt HPR605E.rpt mit fillDSVektoren des Mandanten
        PrConst.init()
        GlobalVars.hpr5Conn = HPRDB.getAccessConn(bestand)
        sysparFNC.initSysPar(-1)

        Using rp As New frmCrystalRp
            Dim ds As DataSet = GetType(frmCrystalRp).GetMethod("fillDSVektoren", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(rp, {1, -1})

            ' OrderBy makes the assertion independent of the loader's row order; both people carry
            ' client number 1.
            Assert.Equal({"1001 Muster, Max 1", "1002 Beispiel, Erika 1"}, ds.Tables("Person").Rows.Cast(Of DataRow).Select(Function(r) r("PNummer") & " " & r("PName") & " " & r("MNummer")).OrderBy(Function(t) t))
        End Using
    End Sub

    ''' <summary>
    ''' Teilwertentwicklung (frmCrystalRp, Berichte 608/609) des Beispielbestandes mit zwei weiteren Rentnern: die Barwerte
    ''' eines Jahres summieren sich über 16,7 Millionen genau.
    ''' </summary>
    <Fact>
    Public Sub Teilwertentwicklung_summiert_Barwerte_in_Millionen_genau()
        Dim rentner As Double
        Dim meldungen = StartTests.imHauptfenster(
            Sub(frm)
                ' Persons 3 and 4 are added to client 1 as pensioners born in 1955.
                For Each p In {"3, 1, '1003', 'Beispiel, Otto'", "4, 1, '1004', 'Beispiel, Paul'"}
                    GlobalVars.hpr5Conn.CallSQL("INSERT INTO Person (id, MID, PersNr, Name, GebDat, Versorgungsart, Personengruppe) VALUES (" & p & ", '1955-01-01 00:00:00', 'Dynamik', 'Rentner(in)')")
                Next
                ' Each string is "persid, bwg": 9000001 + 8000000 + 1000000 = 18000001. A
                ' single-precision float holds integers exactly only up to 16,777,216, so that sum
                ' would be rounded.
                For Each p In {"2, 9000001", "3, 8000000", "4, 1000000"}
                    ' Split keeps only the person id for the PersErg row; the age is 69 at the
                    ' 2024 Stichtag and 70 in the 2025 PersTW row.
                    GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersErg (PersId, ErgStichtag, ErgAlterStichtag) VALUES (" & p.Split(","c)(0) & ", '2024-12-31 00:00:00', 69)")
                    GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersTW (persid, bwg, stichtag, alteramst) VALUES (" & p & ", '2025-12-31 00:00:00', 70)")
                Next
                Using rp As New frmCrystalRp
                    Dim ds As DataSet = GetType(frmCrystalRp).GetMethod("getTeilwertEntwicklungMDS", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(rp, {"-1", False, False})
                    ' Single requires exactly one 2025 row and throws otherwise.
                    rentner = CDbl(ds.Tables(0).Rows.Cast(Of DataRow).Single(Function(r) CInt(r("jahr")) = 2025)("rentner"))
                End Using
            End Sub, True)

        Assert.Empty(meldungen)
        ' The odd last digit in 18000001 would be lost if any step summed in single precision.
        Assert.Equal(18000001.0, rentner)
    End Sub

End Class
