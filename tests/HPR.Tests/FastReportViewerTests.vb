Imports FastReportViewer
Imports UglyToad.PdfPig

''' <summary>
''' Berichtskatalog und Export von FastReportViewer (002), so wie HPR6 sie aufruft.
''' </summary>
Public Class FastReportViewerTests
    Implements IDisposable

    Private ReadOnly ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "hprfr" & Guid.NewGuid.ToString("N"))).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(ordner, True)
    End Sub

    ''' <summary>
    ''' Schreibt eine kleine .frx-Vorlage: ReportInfo, Parameter, eine Verbindung mit Tabelle und eine
    ''' Seite mit Titel und einem DataBand über Person.
    ''' </summary>
    Private Function frx(datei As String, name As String, beschreibung As String) As String
        Dim pfad = Path.Combine(ordner, datei)
        ' Escape covers the XML special characters. The CRLFs become character references because
        ' literal line breaks in an attribute value would be normalized to spaces, and the catalog
        ' reads type, category and keywords from separate description lines.
        Dim desc = System.Security.SecurityElement.Escape(beschreibung).Replace(vbCrLf, "&#13;&#10;")
        ' The first description line gives the report type, and ReportInfo Name and Version feed
        ' the catalog entry. The DataBand prints Person.Name and Person.Ort, the columns the PDF
        ' test fills.
        File.WriteAllText(pfad,
            "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
            "<Report ReportInfo.Name=""" & name & """ ReportInfo.Version=""2.1"" ReportInfo.Description=""" & desc & """>" &
            "<Dictionary><MsAccessDataConnection Name=""Daten"" ConnectionString="""">" &
            "<TableDataSource Name=""Person"" Alias=""Person"" SelectCommand=""SELECT P.Name FROM [Person] P WHERE P.ID=@pid""><CommandParameter Name=""pid"" /></TableDataSource>" &
            "</MsAccessDataConnection><Parameter Name=""Headline"" /><Parameter Name=""ID"" /></Dictionary>" &
            "<ReportPage Name=""Page1""><ReportTitleBand Name=""Titel""><TextObject Name=""T1"" Top=""0"" Text=""[Headline] Nr. [ID]"" /></ReportTitleBand>" &
            "<DataBand Name=""Daten1"" DataSource=""Person""><TextObject Name=""T2"" Left=""0"" Text=""[Person.Name]"" /><TextObject Name=""T3"" Left=""200"" Text=""[Person.Ort]"" /></DataBand>" &
            "</ReportPage></Report>")
        Return pfad
    End Function

    <Fact>
    Public Sub Katalog_aus_den_ReportInfo_der_Vorlagen()
        frx("HPR611.frx", "Beihilfe Übersicht", "Person" & vbCrLf & "Beihilfe" & vbCrLf & "Suchworte: bh, beihilfe")
        frx("HPR612.frx", "Bestandsliste", "Bestand")
        frx("Deckblatt1.frx", "Deckblatt", "Bestand")

        ' An empty search term lists every HPR template; the result is indexed by the
        ' ReportVerwaltung type constants.
        Dim katalog = ReportVerwaltung.loadReports(ordner, "")

        ' Ein Personenbericht steht auch unter Mandant und Bestand; nur HPR*.frx zählen.
        Assert.Equal({"611", "612"}, katalog(ReportVerwaltung.BESTAND).Select(Function(r) r.Number))
        ' The number is the file name after "HPR", e.g. HPR611.frx gives "611"; Deckblatt1.frx is
        ' absent from the Bestand list although its type is Bestand.
        Assert.Equal({"611"}, katalog(ReportVerwaltung.MANDANT).Select(Function(r) r.Number))
        Dim rp = katalog(ReportVerwaltung.PERSON).Single
        ' ToString joins the number and the ReportInfo name with " | ".
        Assert.Equal("611 | Beihilfe Übersicht", rp.ToString)
        Assert.Equal("2.1", rp.Version)
        ' Category is the second description line, and Keywords is the text after "Suchworte: " in
        ' the third.
        Assert.Equal("Beihilfe", rp.Category)
        Assert.Equal("bh, beihilfe", rp.Keywords)
        ' Index 1 of the Bestand list is 612, whose single description line "Bestand" becomes its
        ' type.
        Assert.Equal("Bestand", katalog(ReportVerwaltung.BESTAND)(1).Type)

        ' Suche über Suchworte
        Assert.Equal({"611"}, ReportVerwaltung.loadReports(ordner, "bh")(ReportVerwaltung.BESTAND).Select(Function(r) r.Number))
    End Sub

    <Fact>
    Public Sub Katalog_liest_eine_Vorlage_erst_nach_Aenderung_neu()
        Dim pfad = frx("HPR650.frx", "Alt", "Bestand")
        Dim zeit = File.GetLastWriteTimeUtc(pfad)
        ' With True, getReports may reuse what it read before, so the name it returns depends on
        ' the file's last write time.
        Assert.Equal("Alt", ReportVerwaltung.getReports(ordner, "H", True).Single.Name)

        frx("HPR650.frx", "Neu", "Bestand")
        ' Restoring the old write time makes the rewritten file look unchanged, so the cached call
        ' still yields "Alt", while False rereads and sees "Neu".
        File.SetLastWriteTimeUtc(pfad, zeit)
        Assert.Equal("Alt", ReportVerwaltung.getReports(ordner, "H", True).Single.Name)
        Assert.Equal("Neu", ReportVerwaltung.getReports(ordner, "H", False).Single.Name)

        frx("HPR650.frx", "Neuer", "Bestand")
        ' A write time one minute later counts as a change, and even the cached call rereads and
        ' returns "Neuer".
        File.SetLastWriteTimeUtc(pfad, zeit.AddMinutes(1))
        Assert.Equal("Neuer", ReportVerwaltung.getReports(ordner, "H", True).Single.Name)
    End Sub

    <Fact>
    Public Sub Katalogeintrag_uebersteht_den_Cache()
        ' The number 605 comes from the file path passed to the constructor.
        Dim rp As New ReportElement(frx("HPR605.frx", "Vektoren", "Person"))
        rp.Name = "Vektoren"
        rp.Category = "Versorgung"
        rp.Keywords = "vektor"
        rp.Visibility = False

        Dim kopie As New ReportElement()
        kopie.DeserializeData(rp.SerializeData())

        ' Serializing the copy must give the same data again, so every serialized field survives
        ' DeserializeData.
        Assert.Equal(rp.SerializeData(), kopie.SerializeData())
        Assert.Equal("605", kopie.Number)
        Assert.False(kopie.Visibility)
        Assert.True(General.DateTimeEquals(rp.LastChangeTimeUTC.Value, kopie.LastChangeTimeUTC.Value))
    End Sub

    ''' <summary>
    ''' Archivieren in die elektronische Akte (Eakte.eaNeueDatei) mit einer Datei, die schon unter dem Archivordner liegt:
    ''' sie bleibt, wo sie ist, und der Akteneintrag nennt sie (nicht einen neuen Namen, unter dem es keine Datei gibt).
    ''' </summary>
    <Fact>
    Public Sub Akteneintrag_einer_Datei_im_Archiv_nennt_die_Datei()
        ' The trailing separator lets the file path be built by plain concatenation, matching how
        ' the check joins the Pfad and Datei columns.
        Dim archiv As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "hprea" & Guid.NewGuid.ToString("N").Substring(0, 8))).FullName & Path.DirectorySeparatorChar
        Dim datei As String = archiv & "brief.pdf"
        File.WriteAllText(datei, "Brief")
        Dim akte As DataTable = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                ' The fr setting is on only around the ReportViewer and archiving calls and is
                ' reset in Finally, so later tests start with it off.
                HPR6.My.Settings.fr = True
                Try
                    Dim rv As New HPR6.ReportViewer(HPR6.My.Application.Info.Version.ToString, "1.0.4", "1.0.9", HPR6.GlobalVars.hpr5Conn.GetConnStr, HPR6.GlobalVars.hpr5Conn)
                    ' Pointing the archive root at the file's own folder makes the file already
                    ' lie under the archive.
                    Eakte.archiveWurzel = archiv
                    Eakte.eaNeueDatei("1", 1, "Brief", datei, Now)
                    rv.dispose()
                Finally
                    HPR6.My.Settings.fr = False
                End Try
                akte = New HPR6.clsMultiDS("SELECT * FROM elAkte WHERE Inhalt='Brief'", "t", HPR6.GlobalVars.hpr5Conn, False, Nothing, True).DataTable("t")
            End Sub, True)

        ' Pfad plus Datei of the new row must name an existing file, which here is the brief.pdf
        ' the test wrote.
        Assert.True(File.Exists(CStr(akte.Rows(0)("Pfad")) & CStr(akte.Rows(0)("Datei"))))
        Directory.Delete(archiv, True)
    End Sub

    <Fact>
    Public Sub Bericht_mit_Parametern_und_Daten_als_PDF()
        Dim personen As New DataSet
        ' The table is named Person like the template's TableDataSource, and it carries Ort
        ' although the SelectCommand selects only Name.
        Dim tbl = personen.Tables.Add("Person")
        tbl.Columns.Add("Name")
        tbl.Columns.Add("Ort")
        tbl.Rows.Add("Müller", "Köln")
        tbl.Rows.Add("Schmidt", "Bonn")
        Dim pdf = Path.Combine(ordner, "HPR611.pdf")

        Dim fr As New FRViewer
        fr.loadReport(frx("HPR611.frx", "Gutachten", "Mandant"))
        fr.changeConnection(personen)
        fr.setParam("Headline", "Gutachten 2024")
        fr.setParam("ID", 7)
        fr.showReport()
        fr.exportReportToPDF(pdf)

        Using doc = PdfDocument.Open(pdf)
            Dim text = String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))))
            ' The title "[Headline] Nr. [ID]" yields "Gutachten 2024 Nr. 7", then the DataBand
            ' prints Name and Ort for each of the two rows, all words joined by single spaces.
            Assert.Equal("Gutachten 2024 Nr. 7 Müller Köln Schmidt Bonn", text)
        End Using
    End Sub

    ''' <summary>
    ''' Bericht 619 (Teilwertentwicklung Beihilfe) über HPR6s DS619: ein Fehler bei einer Person (hier ohne Geburtsdatum) wird
    ''' gemeldet, die Summen der übrigen Personen bleiben.
    ''' </summary>
    <Fact>
    Public Sub Teilwertentwicklung_Beihilfe_meldet_den_Fehler_bei_einer_Person()
        Dim summe As Object = Nothing
        ' imHauptfenster returns the messages raised while the action ran; exactly one is
        ' expected.
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                ' Person 3 is inserted without a birth date, the case that must fail on its own.
                HPR6.GlobalVars.hpr5Conn.CallSQL("INSERT INTO Person (id, MID, PersNr, Name, personengruppe) VALUES (3, 1, '1003', 'Ohne, Datum', 'Aktive(r)')")
                HPR6.GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersErg (PersId, ErgStichtag, ErgRenteAb, berechnungsvariante) VALUES (1, '2024-12-31 00:00:00', '65', ''), (3, '2024-12-31 00:00:00', '65', '')")
                ' Person 1 contributes bhv 1000 and person 3 contributes bhv 4000.
                HPR6.GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersTW (persid, stichtag, bhv, bhh) VALUES (1, '2025-12-31 00:00:00', 1000, 0), (3, '2025-12-31 00:00:00', 4000, 0)")
                summe = New HPR6.DSToFRX.DS619().loadData(1, -1, -1, 0, Nothing).Tables(0).Rows(0)("aktive")
            End Sub, True)

        Assert.StartsWith("Fehler bei Person 3: ", Assert.Single(meldungen))
        ' The sum is 1000, not 5000: only person 1 counts, and the failed person 3 is dropped
        ' while the run goes on.
        Assert.Equal(1000.0, CDbl(summe))
    End Sub

End Class
