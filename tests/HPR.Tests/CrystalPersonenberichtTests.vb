Imports System.Reflection
Imports Mono.Data.Sqlite
Imports UglyToad.PdfPig

''' <summary>
''' Der Druckdialog von CrystalReportsViewer (001), wie HPR6 ihn aus dem Menü Drucken öffnet
''' (ReportViewer.click), und ein Personenbericht, nachdem im Dialog die Kategorie Person gewählt wurde.
''' </summary>
Public Class CrystalPersonenberichtTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder with a fresh GUID in its name;
    ''' CreateDirectory returns the DirectoryInfo, and its FullName is kept.
    ''' </summary>
    Private ReadOnly ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "hprcp" & Guid.NewGuid.ToString("N"))).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releases pooled SQLite connections, which can keep the copied database file open and
        ' make the recursive delete below fail.
        SqliteConnection.ClearAllPools()
        Directory.Delete(ordner, True)
    End Sub

    <Fact>
    Public Sub Vektoren_mit_der_Person_nach_Wechsel_von_Bestand_zu_Person()
        Dim bestand = Path.Combine(ordner, "bestand.hpr")
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), bestand)
        ' Adds two vector rows for person 1, years 2024 and 2025 with 500 and 510; the final
        ' assertion expects exactly these two rows, formatted as 500,00 and 510,00.
        Using con As New SqliteConnection("Data Source=" & bestand), cmd = con.CreateCommand
            con.Open()
            cmd.CommandText = "INSERT INTO PersVek (PersId, VektorArt, Jahr, Wert) VALUES (1, 'Ar', 2024, 500), (1, 'Ar', 2025, 510)"
            cmd.ExecuteNonQuery()
        End Using
        Dim crv As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CrystalReportsViewer.dll"))
        Dim version As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.HPRVersion"), "6.5", "1.0.4", "1.0.9")
        ' Typed as Object, so setKategorie, setMandant, Show and the other calls are bound late,
        ' at run time, against the viewer form.
        Dim frm As Object = Activator.CreateInstance(crv.GetType("CrystalReportsViewer.frmCrystalReportsViewer"),
                                                     version, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & bestand, "JET", bestand, "", "admin", "")
        Dim kultur = Threading.Thread.CurrentThread.CurrentCulture
        ' The thread culture is switched to German before the export so that amounts carry a
        ' decimal comma; the Finally block restores the saved culture even if the export throws.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' Drucken > Bestand mit dem gewählten Mandanten und der gewählten Person; der Bericht 605 über GutaReport
            frm.setKategorie("Bestand")
            frm.setMandant("1")
            frm.setPerson("1")
            frm.setGutachten(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Reports", "HPR605.rpt"))
            frm.Show()
            ' im Dialog die Kategorie Person, die die Vorschau übernimmt (kategorie = cmbKategorie.Text)
            frm.setKategorie("Person")
            ' toPDF is a non-public instance method reached by reflection. It is given the output
            ' path without an extension, and the document is then opened as bericht.pdf.
            crv.GetType("CrystalReportsViewer.frmCrystalReportsViewer").GetMethod("toPDF", BindingFlags.Instance Or BindingFlags.NonPublic).
                Invoke(frm, {"Gutachten", Path.Combine(ordner, "bericht"), "1"})
        Finally
            frm.Dispose()
            Threading.Thread.CurrentThread.CurrentCulture = kultur
        End Try

        Using doc = PdfDocument.Open(Path.Combine(ordner, "bericht.pdf"))
            Assert.Equal("Gutachten Mandant: 1 Beispiel GmbH PersNr Name Jahr AR ARH IR IRH HR SG 1001 Muster, Max 2024 500,00 1001 Muster, Max 2025 510,00",
                         String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text)))))
        End Using
    End Sub

End Class
