Imports System.Globalization
Imports System.Threading
Imports HPR6

''' <summary>
''' Was HPR6 außer Haus holt oder startet: die Aktualisierungsprüfung über den Server aus der Einstellung
''' updateRootPath, die Zusatzprogramme aus dem Programmordner (Platzhalter stubs/Zusatzprogramme) und die
''' Benutzereinstellungen, die über einen Neustart kommen.
''' </summary>
Public Class AktualisierungTests

    <Fact>
    Public Sub Update_findet_nur_hoehere_Version_auf_dem_eingestellten_Server()
        ' Wie nach frmNew: die Versionen werden unter de-DE verglichen.
        Dim alteKultur As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "hpr6upd_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(ordner)
        Dim eigene As System.Version = HPR6.My.MyProject.Application.Info.Version
        Try
            HPR6.My.Settings("updateRootPath") = New Uri(ordner).AbsoluteUri & "/"
            For Each fall In {(New System.Version(eigene.Major, eigene.Minor, eigene.Build + 1, eigene.Revision), True), (eigene, False)}
                File.WriteAllText(Path.Combine(ordner, "update.xml"),
                    "<update xmlns=""http://tempuri.org/update.xsd""><versions><version><name>fr</name><id>" & fall.Item1.ToString &
                    "</id><description>x</description></version></versions></update>")
                Assert.Equal(fall.Item2, modUpdate.checkUpdate().result(modUpdate.OnlineUpdate.FULL_UPDATE))
            Next
        Finally
            HPR6.My.Settings.Reload()
            Directory.Delete(ordner, True)
            Thread.CurrentThread.CurrentCulture = alteKultur
        End Try
    End Sub

    <Fact>
    Public Sub Gespeicherte_Vorgabe_liest_sich_nach_Neustart_als_sie_selbst()
        ' Erster Start: ohne user.config dieses Prozesses (Mono: <Firma>/<Programm>_<Nachweis>_<Hash>/user.config)
        ' gilt die Vorgabe, ungesetzt.
        Dim daten As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        For Each firma As String In Directory.GetDirectories(daten)
            For Each programm As String In Directory.GetDirectories(firma, "HPR.Tests_*")
                File.Delete(Path.Combine(programm, "user.config"))
            Next
        Next
        HPR6.My.Settings.Reload()
        Assert.Equal("Ansicht1", HPR6.My.Settings.Ansicht)
        HPR6.My.Settings.Save()
        HPR6.My.Settings.Reload()
        Assert.Equal("Ansicht1", HPR6.My.Settings.Ansicht)
    End Sub

    <Fact>
    Public Sub Kostenzuordnung_startet_mit_Lizenz_Bestand_und_Jahresabschluss()
        Dim alt = (GlobalVars.applicationPath, GlobalVars.DATA_MDB)
        GlobalVars.applicationPath = DatenbankTests.hpr6Ausgabe()
        GlobalVars.DATA_MDB = "/tmp/bestand.hpr"
        ' Fehlte das Programm, hielte eine Meldung den Test an.
        Assert.True(File.Exists(Path.Combine(GlobalVars.applicationPath, "HPRKostenzuordnung.exe")))
        frmBestandFunc.showKostenzuordnung()

        ' Der Platzhalter zeigt seine Befehlszeile, bis er geschlossen wird; hier wird sie aus /proc gelesen.
        Dim befehl As String = Nothing, pid As Integer
        Dim bis As Date = Now.AddSeconds(20)
        Do Until befehl IsNot Nothing OrElse Now > bis
            Thread.Sleep(200)
            For Each eintrag In New DirectoryInfo("/proc").GetDirectories()
                Try
                    Dim zeile As String = File.ReadAllText(Path.Combine(eintrag.FullName, "cmdline")).Replace(ChrW(0), " ")
                    If zeile.Contains("HPRKostenzuordnung.exe ") Then befehl = zeile : pid = CInt(eintrag.Name)
                Catch ex As Exception
                End Try
            Next
        Loop
        GlobalVars.applicationPath = alt.Item1
        GlobalVars.DATA_MDB = alt.Item2
        Assert.NotNull(befehl)
        Process.GetProcessById(pid).Kill()
        Assert.EndsWith("HPRKostenzuordnung.exe licence=" & General.licenceString & ";DATA_MDB=/tmp/bestand.hpr;Open=JahresAbschluss ", befehl)
    End Sub

End Class
