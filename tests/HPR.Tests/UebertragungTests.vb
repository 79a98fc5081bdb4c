Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Übertragung über den Berechnungs-Webdienst (Stand-in stubs/Webdienst auf einem freien Port, Zustand in eigener Datei):
''' Benutzerverwaltung über UserApi; Senden, Empfangen und Zurücksenden über BerechnungsAutomatisierung zwischen zwei
''' Kopien des Beispielbestands, als Erfassungs-Client (Merkmal 17) und als Berechnungs-Automatisierung (Merkmal 3), die
''' Merkmale gesetzt, wie die Lizenzprüfung sie setzt; die Statistik über StatisticsApi.
''' </summary>
<Collection("GlobalVars")>
Public Class UebertragungTests
    Implements IDisposable

    Private ReadOnly ordner As String = Path.Combine(Path.GetTempPath(), "hpr6api_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly dienst As Process
    Private ReadOnly url As String
    Private ReadOnly berechnungsSchluessel As String
    Private ReadOnly lbl As New ToolStripLabel
    Private ReadOnly erfassung, berechnung As clsConn

    Public Sub New()
        PrConst.init()
        Directory.CreateDirectory(ordner)
        Dim ausgabe As String = DatenbankTests.hpr6Ausgabe()
        For Each kopie As String In {"erfassung.hpr", "berechnung.hpr"}
            File.Copy(Path.Combine(ausgabe, "Daten", "bestand.hpr"), Path.Combine(ordner, kopie))
        Next
        erfassung = HPRDB.getAccessConn(Path.Combine(ordner, "erfassung.hpr"))
        berechnung = HPRDB.getAccessConn(Path.Combine(ordner, "berechnung.hpr"))
        Dim frei As New TcpListener(IPAddress.Loopback, 0)
        frei.Start()
        Dim port As Integer = DirectCast(frei.LocalEndpoint, IPEndPoint).Port
        frei.Stop()
        url = "http://localhost:" & port
        Dim exe As String = Path.GetFullPath(Path.Combine(ausgabe, "..", "..", "..", "..", "stubs", "Webdienst", "bin", "Debug", "Webdienst.exe"))
        dienst = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port & " """ & Path.Combine(ordner, "dienst.json") & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Die erste Zeile nennt, sobald er hört, den Schlüssel des Berechnungsbenutzers, den er beim ersten Start anlegt.
        berechnungsSchluessel = dienst.StandardOutput.ReadLine().Split(" "c).Last()
        ' LateBinding sucht Newtonsoft.Json.dll im aktuellen Ordner, dem Programmordner.
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dienst.Kill()
        dienst.WaitForExit()
        GlobalVars.glob_ErfassungsClient = False
        GlobalVars.glob_BerechnungsAutomatisierung = False
        GlobalVars.hpr5Conn = Nothing
        Directory.Delete(ordner, True)
    End Sub

    ''' <summary>Nimmt den Bestand (Access) als Hauptverbindung und meldet ihn mit dem Schlüssel am Dienst an.</summary>
    Private Sub anmelden(bestand As clsConn, schluessel As String)
        sqlServer.SQLBestand = -1   ' ein Access-Bestand, wie FrmBestand ihn öffnet
        GlobalVars.hpr5Conn = bestand
        sysparFNC.initSysPar("-1")
        sysparFNC.setSysPar("url_to_api", url)
        sysparFNC.setSysPar("api_token", schluessel)
        GlobalVars.glob_BerechnungsAutomatisierung = bestand Is berechnung
        GlobalVars.glob_ErfassungsClient = bestand Is erfassung
    End Sub

    Private Function werte(sql As String) As String()
        Dim ds As New clsMultiDS(sql, "t", GlobalVars.hpr5Conn, False, Nothing, True)
        Return ds.DataTable("t").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray
    End Function

    <Fact>
    Public Sub Benutzer_anlegen_aendern_finden_neu_verschluesseln_und_loeschen()
        anmelden(berechnung, berechnungsSchluessel)
        Dim api As New UserApi(url)
        Dim kunde As New UserApi.User With {.username = "Kunde", .email = "kunde@example.org", .license = "", .type = "user"}

        Assert.Equal("Benutzer 'Kunde' wurde angelegt!", api.insertUser(Nothing, lbl, kunde))
        kunde.email = "neu@example.org"
        Assert.Equal("Benutzer 'Kunde' wurde gespeichert!", api.updateUser(Nothing, lbl, kunde))
        Dim schluessel As String = api.getTokenByUserName(Nothing, lbl, "Kunde")
        Assert.Equal("Kunde", api.getUsernameByToken(Nothing, lbl, schluessel))
        Dim gelesen As UserApi.User = api.getUser(Nothing, lbl, schluessel)
        Assert.Equal({"user", "1", "neu@example.org"}, {gelesen.type, gelesen.license, gelesen.email})

        ' Ein Erfassungsbenutzer bekommt die Benutzerliste nicht (Fehlerobjekt) und keinen fremden Schlüssel.
        sysparFNC.setSysPar("api_token", schluessel)
        Assert.Empty(api.getUsers(Nothing, lbl))
        Assert.Equal("Keine Berechtigung!", lbl.Text)
        lbl.Text = ""
        Assert.Equal("", api.getTokenByUserName(Nothing, lbl, "Berechnung"))
        Assert.Equal("Keine Berechtigung!", lbl.Text)

        sysparFNC.setSysPar("api_token", berechnungsSchluessel)
        Dim neu As String = api.regenerateToken(Nothing, lbl, schluessel)
        Assert.Null(api.getUser(Nothing, lbl, schluessel))
        Assert.Equal("Kunde", api.getUser(Nothing, lbl, neu).username)
        Assert.Equal("Benutzer 'Kunde' wurde gelöscht!", api.deleteUser(Nothing, lbl, kunde))
        Assert.Equal({"Berechnung"}, api.getUsers(Nothing, lbl).Select(Function(u) u.username))
    End Sub

    <Fact>
    Public Sub Personen_senden_berechnet_zurueck_empfangen_mit_Statistik()
        Dim pb As New ToolStripProgressBar
        anmelden(berechnung, berechnungsSchluessel)
        Dim benutzer As New UserApi(url)
        benutzer.insertUser(Nothing, lbl, New UserApi.User With {.username = "Kunde", .email = "", .license = "", .type = "user"})
        Dim kundenSchluessel As String = benutzer.getTokenByUserName(Nothing, lbl, "Kunde")

        ' Erfassung: die beiden Personen des Beispielmandanten senden
        anmelden(erfassung, kundenSchluessel)
        BerechnungsAutomatisierung.sendInputData(pb, Nothing, lbl)
        Assert.StartsWith("Es wurden 2 Datensätze hochgeladen", lbl.Text)
        Assert.Equal({"0", "0"}, werte("SELECT apiStatus FROM Person WHERE lastSent IS NOT NULL"))

        ' Berechnung: empfangen (ersetzt den eigenen Bestand), als berechnet kennzeichnen, Ergebnisse zurücksenden
        anmelden(berechnung, berechnungsSchluessel)
        BerechnungsAutomatisierung.insertInputData(pb, Nothing, lbl)
        Assert.Equal({"Kunde - 1|Kunde|1001|1", "Kunde - 1|Kunde|1002|1"},
                     werte("SELECT Mitglied, MandantName, PersNr, apiStatus FROM Person INNER JOIN Mandant ON Mandant.id=Person.mid ORDER BY PersNr"))
        GlobalVars.hpr5Conn.CallSQL("UPDATE Person SET Status='OK'")
        GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersErg (PersId, ErgTeilwertVorsorge) SELECT id, 1234.5 FROM Person")
        BerechnungsAutomatisierung.sendOutputData(pb, Nothing, lbl)
        Assert.StartsWith("Es wurden 2 Datensätze hochgeladen", lbl.Text)

        ' Erfassung: Ergebnisse empfangen
        anmelden(erfassung, kundenSchluessel)
        BerechnungsAutomatisierung.insertOutputData(pb, Nothing, lbl)
        Assert.Equal({"1001|OK|2|1234.5", "1002|OK|2|1234.5"},
                     werte("SELECT PersNr, Status, apiStatus, ErgTeilwertVorsorge FROM Person INNER JOIN PersErg ON PersErg.PersId=Person.id ORDER BY PersNr"))

        ' Statistik des Kunden: beide Personen mit Eingang, Ergebnis und Abholung
        Dim statistik As List(Of StatisticsApi.Statistics) = New StatisticsApi(url).getStatistics(Nothing, lbl)
        Assert.Equal({"Kunde|1|1001|OK", "Kunde|1|1002|OK"}, statistik.Select(Function(s) String.Join("|", s.username, s.member, s.person_number, s.person_state)).OrderBy(Function(s) s))
        Assert.All(statistik, Sub(s) Assert.NotEqual(Date.MinValue, s.deleted_date))
    End Sub

    ''' <summary>
    ''' Statistik-Fenster: es zeigt die Einträge der Personen eines Mitglieds, auf der Berechnungsseite unter dem Mitglied
    ''' „Benutzer - Mitglied“, das der Empfang anlegt, aber nicht bei einem anderen Mitglied, dessen Nummer nur auf dieselbe endet.
    ''' </summary>
    <Fact>
    Public Sub Statistik_zeigt_nur_Eintraege_des_eigenen_Mitglieds()
        Dim pb As New ToolStripProgressBar
        anmelden(berechnung, berechnungsSchluessel)
        Dim benutzer As New UserApi(url)
        benutzer.insertUser(Nothing, lbl, New UserApi.User With {.username = "Kunde", .email = "", .license = "", .type = "user"})
        Dim kundenSchluessel As String = benutzer.getTokenByUserName(Nothing, lbl, "Kunde")
        anmelden(erfassung, kundenSchluessel)
        BerechnungsAutomatisierung.sendInputData(pb, Nothing, lbl)
        Assert.Equal(2, statistikZeilen())

        anmelden(berechnung, berechnungsSchluessel)
        BerechnungsAutomatisierung.insertInputData(pb, Nothing, lbl)
        Assert.Equal(2, statistikZeilen())

        ' Erfassung: dieselben Personalnummern unter Mitglied 11; die Einträge gehören zu Mitglied 1.
        anmelden(erfassung, kundenSchluessel)
        GlobalVars.hpr5Conn.CallSQL("UPDATE Mandant SET Mitglied='11'")
        Assert.Equal(0, statistikZeilen())
    End Sub

    Private Function statistikZeilen() As Integer
        Using frm As New frmStatistics()
            frm.Show()
            Return frm.grdStatistics.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
        End Using
    End Function

    ''' <summary>
    ''' Automatisierung › In den Hintergrund, dann „HPR öffnen“ im Menü des Symbols im Infobereich: der Dialog endet, ohne das
    ''' Hauptfenster gesperrt zu lassen (unter Mono ließ Hide es gesperrt), und beide Fenster kommen bedienbar zurück.
    ''' </summary>
    <Fact>
    Public Sub Hintergrund_und_HPR_oeffnen_lassen_beide_Fenster_bedienbar()
        StartTests.imHauptfenster(
            Sub(frm)
                Dim dlg As New frmUebertragung(frmUebertragung.Modus.Automatic)
                AddHandler dlg.Shown,
                    Sub()
                        dlg.cmdIntoBackground.Enabled = True   ' wie nach „Prozess Starten“
                        dlg.cmdIntoBackground.PerformClick()
                    End Sub
                dlg.ShowDialog()
                dlg.menOpenHPR.PerformClick()
                Application.DoEvents()
                Assert.Equal({True, True, True}, {frm.Enabled, frm.Visible, dlg.Visible})
                ' wieder in den Hintergrund, nun aus dem offenen, nicht modalen Dialog
                dlg.cmdIntoBackground.PerformClick()
                Assert.Equal({False, False}, {frm.Visible, dlg.Visible})
                dlg.Dispose()
            End Sub)
    End Sub

End Class
