Imports HPR6

''' <summary>
''' Teile, die das Hauptfenster aus anderen Dateien bezieht: die Aktualisierungsprüfung liest
''' update.xml in die Klassen Version und Message (modUpdate), und LateBinding lädt den
''' CrystalReportsViewer so, wie ReportViewer es tut.
''' </summary>
Public Class HauptfensterTests

    <Fact>
    Public Sub Updatedatei_liefert_Version_und_Nachricht_zum_Schluessel()
        Dim datei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString & "update.xml")
        File.WriteAllText(datei,
            "<update xmlns=""http://tempuri.org/update.xsd"">" &
            "<versions>" &
            "<version><name>fr</name><id>6.5.1</id><description>Programm</description></version>" &
            "<version><name>reports</name><id>42</id><description>Neue Berichte</description></version>" &
            "</versions>" &
            "<messages><message><name>fr</name><title>Hinweis</title><description>Text</description><link>https://example.org/info</link></message></messages>" &
            "</update>")
        Try
            Dim url As String = New Uri(datei).AbsoluteUri
            Dim reports As Version = modUpdate.getVersion(UpdateName.reports, url)
            Assert.Equal("42", reports.id)
            Assert.Equal("Neue Berichte", reports.description)

            Dim nachricht As Message = modUpdate.getMessage(UpdateName.fr, url)
            Assert.Equal("Hinweis", nachricht.title)
            Assert.Equal("https://example.org/info", nachricht.link)

            ' Ein Schlüssel ohne Eintrag gibt Nothing.
            Assert.Null(modUpdate.getVersion(UpdateName.hnDB, url))
        Finally
            File.Delete(datei)
        End Try
    End Sub

    <Fact>
    Public Sub LateBinding_nimmt_einzelne_Argumente_fuer_Konstruktor_und_Methode()
        ' HPR6 läuft aus seinem Programmordner; dort liegt CrystalReportsViewer.dll.
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        Dim lb As New LateBinding("CrystalReportsViewer.dll")
        Dim version As Object = lb.LoadClass("CrystalReportsViewer.HPRVersion", "6.5.0", "1.0.4", "1.0.9")
        Assert.NotNull(version)
        Assert.Equal("1.0.4", lb.LoadMethod("CrystalReportsViewer.HPRVersion", version, "getKern"))
    End Sub

End Class
