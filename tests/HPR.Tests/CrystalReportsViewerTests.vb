Imports System.Reflection
Imports Mono.Data.Sqlite
Imports UglyToad.PdfPig

' Die Berichtsbibliotheken speichern ihre My.Settings in dieselbe user.config des Testprozesses;
' gleichzeitiges Speichern aus parallelen Testklassen zerstört sie.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' CrystalReportsViewer (001), so wie HPR6 es über spätes Binden aufruft (ReportViewer.vb): der
''' Berichtskatalog aus den Vorlagen und der Export eines Berichts als PDF ohne Formular.
''' </summary>
Public Class CrystalReportsViewerTests
    Implements IDisposable

    ''' <summary>
    ''' Loaded once per test instance from the test output folder; every call into the viewer goes
    ''' through this assembly by type and member name.
    ''' </summary>
    Private ReadOnly crv As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CrystalReportsViewer.dll"))
    Private ReadOnly ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "hprcr" & Guid.NewGuid.ToString("N"))).FullName
    ''' <summary>
    ''' Paths of templates that were written by rpt or copied in. Dispose deletes them, including
    ''' those outside ordner in the viewer's program-data Reports folder.
    ''' </summary>
    Private ReadOnly vorlagen As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Templates are deleted before the folder. A path recorded twice, as when rpt rewrites the
        ' same file, causes no error because File.Delete does not throw for a missing file.
        For Each f In vorlagen
            File.Delete(f)
        Next
        Directory.Delete(ordner, True)
    End Sub

    Private Function aufrufen(klasse As String, methode As String, ParamArray args As Object()) As Object
        ' Calls a Shared method, since the target is Nothing. GetMethod by name alone finds only
        ' public members and throws if the name is overloaded.
        Return crv.GetType(klasse).GetMethod(methode).Invoke(Nothing, args)
    End Function

    ''' <summary>
    ''' Schreibt eine Vorlage in der Form, die der Stand-in der Crystal-Laufzeit liest.
    ''' </summary>
    Private Function rpt(pfad As String, titel As String, kategorie As String, Optional inhalt As String = "") As String
        ' ReportTitle becomes the catalog name, ReportSubject the version and KeywordsInReport the
        ' category. titel and kategorie are inserted without escaping, so they must not contain
        ' double quotes.
        File.WriteAllText(pfad, "<Report><SummaryInfo ReportTitle=""" & titel & """ ReportSubject=""2.0"" KeywordsInReport=""" & kategorie & """ />" & inhalt & "</Report>")
        vorlagen.Add(pfad)
        Return pfad
    End Function

    ''' <summary>
    ''' Ein Meldungsfenster hielte die Bibliothek an: arbeit läuft in einem eigenen Thread, dessen Zeitgeber jede Meldung liest
    ''' und schließt. Die Texte der Meldungen sind das Ergebnis.
    ''' </summary>
    Private Shared Function mitMeldungen(arbeit As Action, zeitgrenze As String) As List(Of String)
        ' Both variables are written on the worker thread and read here only after Join has
        ' returned, so the two threads never use them at the same time.
        Dim meldungen As New List(Of String)
        Dim fehler As Exception = Nothing
        Dim ablauf As New Threading.Thread(
            Sub()
                Try
                    ' A Windows Forms timer ticks on its creating thread whenever that thread
                    ' pumps messages. A modal message box runs its own message loop on this
                    ' thread, so the timer keeps firing while arbeit is blocked by the box.
                    Using zeit As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
                        AddHandler zeit.Tick,
                            Sub()
                                ' Matches forms by type name only; the message text is read from
                                ' the non-public field msgbox_text before the form is closed.
                                For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
                                    meldungen.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                    ' Closing the form ends the modal loop, so the blocked call
                                    ' inside arbeit returns and the work carries on; each later
                                    ' message is collected the same way.
                                    f.Close()
                                Next
                            End Sub
                        arbeit()
                    End Using
                Catch ex As Exception
                    ' An exception on this thread would never reach the test; it is kept here and
                    ' checked with Assert.Null after Join.
                    fehler = ex
                End Try
            End Sub)
        ' As a background thread, it does not keep the test process alive if Join times out and
        ' the work is left hanging.
        ablauf.IsBackground = True
        ' Culture is set per thread, so the German formatting of amounts and dates has to be set
        ' on the worker itself.
        ablauf.CurrentCulture = New Globalization.CultureInfo("de-DE")
        ' Windows Forms needs a single-threaded apartment, and the apartment state must be set
        ' before Start.
        ablauf.SetApartmentState(Threading.ApartmentState.STA)
        ablauf.Start()
        ' Waits at most two minutes. zeitgrenze is the failure message when the work does not
        ' finish, for instance because a message box was not recognised.
        Assert.True(ablauf.Join(TimeSpan.FromMinutes(2)), zeitgrenze)
        Assert.Null(fehler)
        Return meldungen
    End Function

    <Fact>
    Public Sub Katalog_aus_der_Zusammenfassung_der_Vorlagen()
        ' Four templates are written; Deckblatt.rpt does not match the HPR*.rpt pattern and stays
        ' out of every list.
        rpt(Path.Combine(ordner, "HPR912.rpt"), "Bestandsliste", "Bestand")
        rpt(Path.Combine(ordner, "HPR911.rpt"), "Vektoren", "Person")
        rpt(Path.Combine(ordner, "HPR913.rpt"), "Mandantenübersicht", "Mandant")
        rpt(Path.Combine(ordner, "Deckblatt.rpt"), "Deckblatt", "Bestand")

        Dim katalog As Object = aufrufen("CrystalReportsViewer.ReportVerwaltung", "loadReports", ordner, "")

        ' Ein Personenbericht steht auch unter Mandant und Bestand; nur HPR*.rpt zählen.
        Assert.Equal({"911 | Vektoren", "912 | Bestandsliste", "913 | Mandantenübersicht"}, CType(katalog("Bestand"), IEnumerable(Of Object)).Select(Function(r) r.ToString))
        ' Categories nest. 911 (Person) is listed under Person, Mandant and Bestand, 913 (Mandant)
        ' under Mandant and Bestand, and 912 (Bestand) only under Bestand. Each list is ordered by
        ' number, not by the order the files were written.
        Assert.Equal({"911", "913"}, CType(katalog("Mandant"), IEnumerable(Of Object)).Select(Function(r) CStr(r.Number)))
        Dim vek As Object = CType(katalog("Person"), IEnumerable(Of Object)).Single
        ' The version is taken from ReportSubject, which rpt always writes as 2.0.
        Assert.Equal("2.0", vek.Version)
        Assert.True(vek.Visibility)
    End Sub

    <Fact>
    Public Sub Katalog_liest_eine_Vorlage_erst_nach_Aenderung_neu()
        Dim pfad = rpt(Path.Combine(ordner, "HPR955.rpt"), "Alt", "Bestand")
        ' The original write time is kept so that a later step can make a changed file look
        ' unchanged.
        Dim zeit = File.GetLastWriteTimeUtc(pfad)
        ' useCache True may answer from the cache; False reads the template file again.
        Dim titel = Function(useCache As Boolean) CStr(CType(aufrufen("CrystalReportsViewer.ReportVerwaltung", "getReports", ordner, "HPR", useCache), IEnumerable(Of Object)).Single.Name)
        Assert.Equal("Alt", titel(True))

        rpt(pfad, "Neu", "Bestand")
        ' The content changed but the write time was restored. The cached read still returns Alt
        ' while the uncached read sees Neu, so the cache is refreshed only when the write time
        ' moves.
        File.SetLastWriteTimeUtc(pfad, zeit)
        Assert.Equal("Alt", titel(True))
        Assert.Equal("Neu", titel(False))

        rpt(pfad, "Neuer", "Bestand")
        ' A write time one minute later makes even the cached read pick up the new title.
        File.SetLastWriteTimeUtc(pfad, zeit.AddMinutes(1))
        Assert.Equal("Neuer", titel(True))
    End Sub

    <Fact>
    Public Sub Laufzeitpruefung_ueber_die_oeffentliche_Methode()
        ' wie HPR6.ReportViewer.hasCurrentCRVersion: die erste öffentliche Methode des Namens
        Dim pruefung = crv.GetType("CrystalReportsViewer.General").GetMethods().First(Function(m) m.Name = "hasCurrentVersionCR")
        ' Invoked as a parameterless Shared method. Taking the first method with that name avoids
        ' the ambiguity error that GetMethod would raise for an overloaded name.
        Assert.True(CBool(pruefung.Invoke(Nothing, Nothing)))
    End Sub

    <Fact>
    Public Sub Bericht_mit_Parametern_und_Daten_ohne_Formular_als_PDF()
        Dim db = Path.Combine(ordner, "bestand.hpr")
        Using con As New SqliteConnection("Data Source=" & db)
            con.Open()
            Using cmd = con.CreateCommand
                ' Builds a minimal database: the label for Mandant in syspar, two Mandanten, and
                ' three persons, of which id 3 belongs to Mandant 2.
                cmd.CommandText =
                    "CREATE TABLE syspar (id INTEGER PRIMARY KEY, Code VARCHAR(255), Wert VARCHAR(255));" &
                    "INSERT INTO syspar (Code, Wert) VALUES ('BeschriftungMandant', 'Kunde');" &
                    "CREATE TABLE Mandant (id INTEGER PRIMARY KEY, Mitglied VARCHAR(50), MandantName VARCHAR(255), textnr INT, SQLBestand INT);" &
                    "INSERT INTO Mandant VALUES (1, '100', 'Stadtwerke', 0, 0), (2, '200', 'Zweckverband', 0, 0);" &
                    "CREATE TABLE Person (id INTEGER PRIMARY KEY, MID INT, PersNr VARCHAR(50), Name VARCHAR(255));" &
                    "INSERT INTO Person VALUES (1, 1, 'P1', 'Zimmer'), (2, 1, 'P2', 'Becker'), (3, 2, 'P3', 'Fremd');"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' getProgramData is non-public and static. The template goes into the Reports folder under
        ' that path, outside ordner, which is why rpt records it for Dispose.
        Dim berichte = Path.Combine(CStr(crv.GetType("CrystalReportsViewer.General").GetMethod("getProgramData", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)), "Reports")
        Directory.CreateDirectory(berichte)
        ' The file name varies with the clock: Ticks Mod 100000 of 42 gives HPR942.rpt, and of
        ' 12345 gives HPR912345.rpt. The template links Person.mid to Mandant.id, sorts by
        ' Person.Name and fills two parameters.
        Dim vorlage = rpt(Path.Combine(berichte, "HPR9" & Now.Ticks Mod 100000 & ".rpt"), "Pensionsübersicht", "Mandant",
            "<Connection ServerName=""bestand.hpr"" />" &
            "<Table Name=""Mandant""><Field Name=""id"" /><Field Name=""MandantName"" /></Table>" &
            "<Table Name=""Person""><Field Name=""Name"" /><Field Name=""PersNr"" /></Table>" &
            "<Link Source=""{Mandant.id}"" Destination=""{Person.mid}"" />" &
            "<Parameter Name=""ReportTitle"" /><Parameter Name=""lblMandant"" />" &
            "<Sort Field=""{Person.Name}"" />" &
            "<Section Name=""Kopf""><Text Name=""Titel"">{?ReportTitle}</Text></Section>" &
            "<Section Name=""Mandant""><Text Name=""M"">{?lblMandant}: {Mandant.MandantName}</Text></Section>" &
            "<Section Name=""Details"" Table=""Person""><Field Name=""Nr"" Source=""{Person.PersNr}"" /><Field Name=""Name"" Source=""{Person.Name}"" /></Section>")
        Dim pdf = Path.Combine(ordner, "bericht.pdf")

        ' wie HPR6.ReportViewer: HPRVersion und Formular über den Namen, dann exportToPdf
        Dim version As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.HPRVersion"), "6.5", "1.0.4", "1.0.9")
        Dim frm As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.frmCrystalReportsViewer"),
                                                     version, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db, "JET", db, "", "admin", "")
        ' The arguments are the template, the category, Mandant id 1, the title that fills
        ' ReportTitle, and the output file; no form is shown.
        frm.exportToPDF(vorlage, "Mandant", 1, "Pensionsübersicht", pdf)

        Using doc = PdfDocument.Open(pdf)
            Dim text = String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))))
            ' Only persons of Mandant 1 appear, with P2 before P1 because of the sort on Name. The
            ' syspar label Kunde fills lblMandant, and person 3 of Mandant 2 is left out through
            ' the link.
            Assert.Equal("Pensionsübersicht Kunde: Stadtwerke P2 Becker P1 Zimmer", text)
        End Using
    End Sub

    <Fact>
    Public Sub Technische_Rentner_des_Mandanten_mit_Feuerwehrzulage()
        Dim db = Path.Combine(ordner, "bestand.hpr")
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), db)
        Using con As New SqliteConnection("Data Source=" & db), cmd = con.CreateCommand
            con.Open()
            ' Bund; Stichtag 31.12.2024. Ein Feuerwehrbeamter von 1964 bei Mandant 1, ein Aktiver von 1955 bei Mandant 2.
            cmd.CommandText =
                "INSERT INTO Mandant (id, Mitglied, MandantName) VALUES (2, '200', 'Zweckverband');" &
                "INSERT INTO Person (id, MID, PersNr, Name, gebdat, zulage, personengruppe) VALUES (3, 1, '1003', 'Brand, Paul', '1964-01-01 00:00:00', 'Feuerwehrzulage', 'Aktive(r)'), (4, 2, '2001', 'Fremd, Otto', '1955-01-01 00:00:00', '', 'Aktive(r)');" &
                "WITH RECURSIVE j(n) AS (SELECT 0 UNION ALL SELECT n + 1 FROM j WHERE n < 5) " &
                "INSERT INTO PersTW (PersId, Stichtag, twg, bwg) SELECT p.id, date('2024-12-31', '+' || n || ' years') || ' 00:00:00', 1000 + n, 2000 + n FROM j, Person p WHERE p.id IN (3, 4)"
            ' The recursive CTE yields n from 0 to 5, so persons 3 and 4 each get six PersTW rows
            ' dated 31.12.2024 plus n years, with twg 1000+n and bwg 2000+n. The expected row
            ' 31.12.2026 with 1.002,00 and 2.002,00 is the one for n = 2.
            cmd.ExecuteNonQuery()
        End Using
        Dim berichte = Path.Combine(CStr(crv.GetType("CrystalReportsViewer.General").GetMethod("getProgramData", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)), "Reports")
        Directory.CreateDirectory(berichte)
        Dim vorlage = Path.Combine(berichte, "HPR699.rpt")
        ' Overwrites any earlier copy of HPR699.rpt in the shared Reports folder.
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Reports", "HPR699.rpt"), vorlage, True)
        Dim pdf = Path.Combine(ordner, "bericht.pdf")

        Dim version As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.HPRVersion"), "6.5", "1.0.4", "1.0.9")
        Dim frm As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.frmCrystalReportsViewer"),
                                                     version, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db, "JET", db, "", "admin", "")
        Dim kultur = Threading.Thread.CurrentThread.CurrentCulture
        ' The export runs under German culture, which is restored in Finally; the expected amounts
        ' use a decimal comma and a point for thousands.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            frm.exportToPDF(vorlage, "Mandant", 1, "Technische Rentner zu Versorgungsempfängern", pdf)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = kultur
        End Try

        ' Nur Personen des Mandanten 1; der Feuerwehrbeamte von 1964 geht mit 62 in den Ruhestand (01.01.2026).
        Using doc = PdfDocument.Open(pdf)
            Dim text = String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))))
            ' Person 4 of Mandant 2 is missing from the output; person 3 appears only with its
            ' 2026 row.
            Assert.Equal("Technische Rentner zu Versorgungsempfängern Stichtag 31.12.2024 PersNr Name Mandant Stichtag Teilwert Barwert Sterbewahrscheinlichkeit 1003 Brand, Paul Beispiel GmbH 31.12.2026 1.002,00 2.002,00", text)
        End Using
    End Sub

    <Fact>
    Public Sub Teilwertentwicklung_Beihilfe_meldet_den_Fehler_bei_einer_Person()
        Dim db = Path.Combine(ordner, "bestand.hpr")
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), db)
        Using con As New SqliteConnection("Data Source=" & db), cmd = con.CreateCommand
            con.Open()
            ' Stichtag 31.12.2024; die dritte Person des Mandanten 1 hat ein Ergebnis, aber kein Geburtsdatum.
            cmd.CommandText =
                "INSERT INTO Person (id, MID, PersNr, Name, personengruppe) VALUES (3, 1, '1003', 'Ohne, Datum', 'Aktive(r)');" &
                "INSERT INTO PersErg (PersId, ErgStichtag, ErgRenteAb, berechnungsvariante) VALUES (1, '2024-12-31 00:00:00', '65', ''), (2, '2024-12-31 00:00:00', '65', ''), (3, '2024-12-31 00:00:00', '65', '');" &
                "INSERT INTO PersTW (persid, stichtag, bhv, bhh) VALUES (1, '2025-12-31 00:00:00', 1000, 0), (2, '2025-12-31 00:00:00', 2000, 0), (3, '2025-12-31 00:00:00', 4000, 0)"
            ' Person 3 has a result row and a PersTW row like the others but no birth date. Its
            ' bhv is 4000, against 1000 and 2000 for persons 1 and 2.
            cmd.ExecuteNonQuery()
        End Using
        Dim berichte = Path.Combine(CStr(crv.GetType("CrystalReportsViewer.General").GetMethod("getProgramData", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)), "Reports")
        Directory.CreateDirectory(berichte)
        Dim vorlage = Path.Combine(berichte, "HPR618.rpt")
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Reports", "HPR618.rpt"), vorlage, True)
        ' Recorded so that Dispose removes this copy from the shared Reports folder.
        vorlagen.Add(vorlage)
        Dim pdf = Path.Combine(ordner, "bericht.pdf")

        ' The export is expected to raise a message box, so it runs on the worker thread of
        ' mitMeldungen, which collects the message and closes the box.
        Dim meldungen As List(Of String) = mitMeldungen(
            Sub()
                Dim version As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.HPRVersion"), "6.5", "1.0.4", "1.0.9")
                Dim frm As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.frmCrystalReportsViewer"),
                                                             version, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db, "JET", db, "", "admin", "")
                frm.exportToPDF(vorlage, "Mandant", 1, "Teilwertentwicklung Beihilfe je Mandant", pdf)
            End Sub, "Der Export bleibt stehen")

        ' Die Person ohne Geburtsdatum fehlt in den Summen; das wird gemeldet, die übrigen zählen.
        Assert.StartsWith("Fehler bei Person 3: ", Assert.Single(meldungen))
        Using doc = PdfDocument.Open(pdf)
            Dim text = String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))))
            ' The sums hold 1.000,00 and 2.000,00 with a count of 1,00 each; the 4000 of person 3
            ' appears nowhere.
            Assert.Equal("Teilwertentwicklung Beihilfe je Mandant Jahr Mandant Aktive Anzahl Rentner Anzahl Unverfallbar Witwen 2025 Beispiel GmbH 1.000,00 1,00 2.000,00 1,00", text)
        End Using
    End Sub

    <Fact>
    Public Sub Anonymisierte_Vorschau_zeigt_nach_Fehler_keine_Personendaten()
        Dim db = Path.Combine(ordner, "bestand.hpr")
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), db)
        Dim berichte = Path.Combine(CStr(crv.GetType("CrystalReportsViewer.General").GetMethod("getProgramData", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)), "Reports")
        Directory.CreateDirectory(berichte)
        ' Nummer und Name stehen über die Formel {@Person} in einem Textobjekt; deren Ersetzung bricht hier ab (die Absatzelemente ändern sich während der Aufzählung).
        Dim vorlage = rpt(Path.Combine(berichte, "HPR9" & Now.Ticks Mod 100000 & ".rpt"), "Personen anonym", "Mandant",
            "<Connection ServerName=""bestand.hpr"" />" &
            "<Table Name=""Mandant""><Field Name=""id"" /><Field Name=""MandantName"" /></Table>" &
            "<Table Name=""Person""><Field Name=""PersNr"" /><Field Name=""Name"" /><Field Name=""mid"" /></Table>" &
            "<Link Source=""{Mandant.id}"" Destination=""{Person.mid}"" />" &
            "<Formula Name=""Person"">{Person.PersNr} {Person.Name}</Formula>" &
            "<Section Name=""Details"" Table=""Person""><Text Name=""Person1"">{@Person}</Text></Section>")
        ' MySettings.Default is the viewer's settings object, reached by reflection. Its
        ' Anonymisierung value is saved here and restored in the outer Finally.
        Dim einstellungen As Object = crv.GetType("CrystalReportsViewer.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim anonym As Boolean = einstellungen.Anonymisierung

        ' Drucken > Mandant mit gesetzter Anonymisierung, dann Vorschau.
        Dim vorschau As String = Nothing
        Dim meldungen As List(Of String) = mitMeldungen(
            Sub()
                Try
                    einstellungen.Anonymisierung = True
                    Dim version As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.HPRVersion"), "6.5", "1.0.4", "1.0.9")
                    ' Typed as Form so that Show and Controls bind at compile time; the viewer's
                    ' own setters are reached through CObj late binding.
                    Dim frm As Windows.Forms.Form = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.frmCrystalReportsViewer"),
                                                                             version, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db, "JET", db, "", "admin", "")
                    Try
                        CObj(frm).setKategorie("Mandant")
                        CObj(frm).setMandant("1")
                        ' A report entry built directly from the template path rather than taken
                        ' from the catalog, then named and handed to the form.
                        Dim bericht As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.ReportElement"), vorlage, "")
                        bericht.Name = "Personen anonym"
                        CObj(frm).setReport(bericht)
                        CObj(frm).setAnonymisierung(True, True)
                        frm.Show()
                        CType(frm.Controls.Find("cmdVorschau", True).Single, Windows.Forms.Button).PerformClick()
                        ' The preview text is read from the first child control of the control
                        ' named crv.
                        vorschau = frm.Controls.Find("crv", True).Single.Controls(0).Text
                    Finally
                        ' Disposed in Finally so the form is released even when the preview
                        ' throws; the outer Finally still restores the setting.
                        frm.Dispose()
                    End Try
                Finally
                    einstellungen.Anonymisierung = anonym
                End Try
            End Sub, "Die Vorschau bleibt stehen")

        ' Der Bericht erscheint nicht teilweise anonymisiert; der Fehler wird gemeldet.
        Assert.DoesNotContain("Muster", vorschau)
        Assert.Equal("", vorschau)
        ' Exactly one message is shown, and it carries the prefix for an error while opening the
        ' report.
        Assert.StartsWith("Fehler beim Öffnen des Reports: ", Assert.Single(meldungen))
    End Sub

End Class
