Imports System.Reflection

''' <summary>
''' Teile, die das Hauptfenster aus anderen Dateien bezieht: die Aktualisierungsprüfung liest
''' update.xml in die Klassen Version und Message (modUpdate), und LateBinding lädt Klassen und
''' ruft Methoden einer Bibliothek mit einzeln übergebenen Argumenten auf (ReportViewer).
''' Braucht im Testprojekt eine Referenz auf HPR6.
''' </summary>
Public Class HauptfensterTests

    Private Shared ReadOnly hpr6 As Assembly = GetType(HPR6.GlobalVars).Assembly
    Private Const statisch As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static

    Private Shared Function aufruf(ByVal modul As String, ByVal methode As String, ByVal ParamArray args() As Object) As Object
        Return hpr6.GetType("HPR6." & modul).GetMethod(methode, statisch).Invoke(Nothing, args)
    End Function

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
            Dim reports As HPR6.Version = CType(aufruf("modUpdate", "getVersion", HPR6.UpdateName.reports, url), HPR6.Version)
            Assert.Equal("42", reports.id)
            Assert.Equal("Neue Berichte", reports.description)

            Dim nachricht As HPR6.Message = CType(aufruf("modUpdate", "getMessage", HPR6.UpdateName.fr, url), HPR6.Message)
            Assert.Equal("Hinweis", nachricht.title)
            Assert.Equal("https://example.org/info", nachricht.link)

            ' Ein Schlüssel ohne Eintrag gibt Nothing.
            Assert.Null(aufruf("modUpdate", "getVersion", HPR6.UpdateName.hnDB, url))
        Finally
            File.Delete(datei)
        End Try
    End Sub

    <Fact>
    Public Sub LateBinding_nimmt_einzelne_Argumente_fuer_Konstruktor_und_Methode()
        Dim lb As New HPR6.LateBinding("FastReportViewer.dll")
        Dim version As Object = lb.LoadClass("FastReportViewer.HPRVersion", "6.5.0", "1.0.4", "1.0.9")
        Assert.NotNull(version)
        Assert.Equal("1.0.4", lb.LoadMethod("FastReportViewer.HPRVersion", version, "getKern"))
    End Sub

End Class
