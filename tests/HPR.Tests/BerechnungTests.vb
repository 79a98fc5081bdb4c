Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Die Berechnung, wie ein Anwender sie im Hauptfenster auslöst: Person, Bestand mit Infoliste und der Fernlauf
''' (BERECHNE|Bestand), auf dem Beispielbestand eines ersten Starts (Demolizenz). Bestand und Fernlauf stehen hinter der
''' Editionsprüfung; die Tests setzen glob_standard, wie es eine Lizenz über der Standardedition tut.
''' </summary>
Public Class BerechnungTests

    Private Const alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Ein Steuerelement oder Feld des Hauptfensters, auch ein privates.</summary>
    Private Shared Function teil(frm As FrmBestand, name As String) As Object
        Dim p As PropertyInfo = GetType(FrmBestand).GetProperty(name, alle)
        Return If(p IsNot Nothing, p.GetValue(frm), GetType(FrmBestand).GetField(name, alle).GetValue(frm))
    End Function

    Friend Shared Sub klicke(frm As FrmBestand, name As String)
        Dim ctl As Object = teil(frm, name)
        ' wie ein Klick, auch wenn die Seite mit dem Knopf gerade nicht sichtbar ist
        ctl.GetType.GetMethod("OnClick", alle).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>Wählt die Person in der Personenliste, wie ein Klick darauf.</summary>
    Private Shared Sub waehle(frm As FrmBestand, name As String)
        frm.lstPersonen.SelectedItems.Clear()
        frm.lstPersonen.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = name).Selected = True
        GetType(FrmBestand).GetMethod("showPerson", alle).Invoke(frm, Nothing)
    End Sub

    Private Shared Function lies(sql As String) As DataTable
        Return New clsMultiDS(sql, "t", GlobalVars.hpr5Conn, False, Nothing, True).DataTable("t")
    End Function

    ''' <summary>SQL auf dem Bestand, den das Programm geöffnet hat, an ihm vorbei (SQLite).</summary>
    Private Shared Sub aendere(sql As String)
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & GlobalVars.DATA_MDB), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand
            cn.Open()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Startet FrmBestand wie beim ersten Start (StartTests) und führt die Schritte auf seinem Thread aus. Meldungsfenster
    ''' schließt ein Zeitgeber, wie ein Anwender mit OK; ihre Texte sind das Ergebnis.
    ''' </summary>
    Private Shared Function imHauptfenster(schritte As Action(Of FrmBestand)) As List(Of String)
        Try
            Return StartTests.imHauptfenster(schritte, True)
        Finally
            GlobalVars.glob_standard = True
        End Try
    End Function

    <Fact>
    Public Sub Person_berechnen_zeigt_Teilwert_und_Barwert()
        Dim aktiv, rentner As DataRow
        Dim twg As List(Of Double) = Nothing
        Dim zeilen As Integer
        Dim kompakt As String = ""
        Dim teilwert As String = ""
        Dim meldungen As List(Of String) = imHauptfenster(
            Sub(frm)
                waehle(frm, "Muster, Max")
                klicke(frm, "mnuPersonBerechnen")
                aktiv = frm.mdsPersonen.DataTable("PersErg").Rows(0)
                twg = frm.mdsPersonen.DataTable("PersTW").Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r("twg"))).Select(Function(r) CDbl(r("twg"))).ToList
                zeilen = CType(teil(frm, "grdErgebnis"), DataGridView).RowCount
                kompakt = CType(teil(frm, "lblRechenergebnis"), Label).Text
                teilwert = "Teilwert: " & Format(CDbl(aktiv("ErgTeilwertVorsorge")), "#,###.##")
                waehle(frm, "Beispiel, Erika")
                klicke(frm, "mnuPersonBerechnen")
                rentner = frm.mdsPersonen.DataTable("PersErg").Rows(0)
            End Sub)

        Assert.Empty(meldungen)
        Assert.True(CDbl(aktiv("ErgTeilwertVorsorge")) > 0)
        Assert.True(CDbl(aktiv("ErgBarwertVorsorge")) > CDbl(aktiv("ErgTeilwertVorsorge")))
        ' Der Teilwert steigt Jahr um Jahr bis zur Altersrente mit 65 (Geburtsjahr 1970).
        Dim bis65 As List(Of Double) = twg.Take(twg.IndexOf(twg.Max) + 1).SkipWhile(Function(w) w = 0).ToList
        Assert.True(bis65.Count > 20 AndAlso bis65.Zip(bis65.Skip(1), Function(a, b) b > a).All(Function(x) x))
        Assert.Equal(116, zeilen)
        Assert.Contains(teilwert, kompakt)
        ' Wer die Rente schon bezieht, hat den Barwert als Teilwert.
        Assert.True(CDbl(rentner("ErgBarwertVorsorge")) > 0)
        Assert.Equal(CDbl(rentner("ErgBarwertVorsorge")), CDbl(rentner("ErgTeilwertVorsorge")))
    End Sub

    ''' <summary>
    ''' Bestand berechnen über die Infoliste: eine Person ohne Geburtsdatum bekommt den Fehlertext, die anderen werden
    ''' berechnet; ein abgebrochener Lauf lässt sich fortsetzen, „Nächster Fehler“ springt auf sie, „zur Liste“ führt von der
    ''' Person zurück. Die doppelte Rente gibt im Lauf des Mandanten den doppelten Barwert.
    ''' </summary>
    <Fact>
    Public Sub Bestand_berechnen_mit_Fehler_Abbruch_und_doppelter_Rente()
        Dim erst, dann As DataTable
        Dim status As List(Of String) = Nothing
        Dim fortsetzbar As Boolean
        Dim gewaehlt As String = ""
        Dim zurListe As Boolean
        Dim meldungen As List(Of String) = imHauptfenster(
            Sub(frm)
                aendere("CREATE TEMP TABLE p AS SELECT * FROM Person WHERE PersNr='1001';" &
                        "UPDATE p SET id=NULL, PersNr='999', Name='Ohne, Geburtsdatum', GebDat=NULL; INSERT INTO Person SELECT * FROM p;" &
                        "CREATE TEMP TABLE d AS SELECT * FROM PersDyn WHERE PersId=(SELECT id FROM Person WHERE PersNr='1001');" &
                        "UPDATE d SET id=NULL, PersId=(SELECT id FROM Person WHERE PersNr='999'); INSERT INTO PersDyn SELECT * FROM d")
                GlobalVars.glob_standard = False
                ' Abbrechen, sobald der Lauf beginnt (Startzeit in lblDauer): er endet vor der ersten Person.
                Dim dauer As Label = CType(teil(frm, "lblDauer"), Label)
                Dim abbruch As EventHandler =
                    Sub()
                        If Not dauer.Text.StartsWith("Start") Then Exit Sub
                        RemoveHandler dauer.TextChanged, abbruch
                        klicke(frm, "btnInfoAbbrechen")
                    End Sub
                AddHandler dauer.TextChanged, abbruch
                frm.mnuBestandBerechnen.PerformClick()
                fortsetzbar = CType(teil(frm, "btnInfoFortsetzen"), Button).Enabled
                klicke(frm, "btnInfoFortsetzen")
                status = frm.lstInfo.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems("Status").Text).ToList
                frm.btnInfoNaechsterFehler.PerformClick()
                gewaehlt = frm.lstInfo.Items.Cast(Of ListViewItem).First(Function(i) i.Selected).SubItems("Nummer").Text
                erst = lies("SELECT p.PersNr, p.Status, p.Fehlertext, e.ErgTeilwertVorsorge, e.ErgBarwertVorsorge FROM Person p LEFT JOIN PersErg e ON e.PersId=p.id ORDER BY p.PersNr")
                aendere("UPDATE PersDyn SET ArWert=2*ArWert, IrWert=2*IrWert")
                ' diesmal als Lauf des gewählten Mandanten (die Rechte der Edition, wie der Start sie mit der Lizenz setzt)
                Produkt.bausteinBerechtigung("")
                GetType(FrmBestand).GetMethod("setBerechtigungen", alle).Invoke(frm, Nothing)
                frm.lstMandanten.Items(0).Selected = True
                frm.mnuMandantBerechnen.PerformClick()
                dann = lies("SELECT p.PersNr, e.ErgBarwertVorsorge FROM Person p LEFT JOIN PersErg e ON e.PersId=p.id ORDER BY p.PersNr")
                ' Von der Person „zur Liste“ zurück (das Öffnen des Menüs Bestand schaltet den Eintrag frei).
                waehle(frm, "Muster, Max")
                GetType(FrmBestand).GetMethod("setMnuInfolist", alle).Invoke(frm, Nothing)
                klicke(frm, "mnuBestandBerechnenZurListe")
                zurListe = frm.tabControl1.SelectedTab Is frm.tabPageInfo
            End Sub)

        Assert.DoesNotContain(meldungen, Function(m) m.Contains("Fehler"))
        Assert.True(fortsetzbar)
        Assert.True(zurListe)
        Assert.Equal(3, status.Count)
        Assert.StartsWith("Fehler", status(0))
        Assert.Equal("999", gewaehlt)
        Dim zeile = Function(t As DataTable, nr As String) t.Rows.Cast(Of DataRow).First(Function(r) CStr(r("PersNr")) = nr)
        Assert.Equal("Fehler", CStr(zeile(erst, "999")("Status")))
        Assert.Contains("Geburtsdatum", CStr(zeile(erst, "999")("Fehlertext")))
        For Each nr As String In {"1001", "1002"}
            Assert.True(CDbl(zeile(erst, nr)("ErgTeilwertVorsorge")) > 0, nr)
            Assert.InRange(CDbl(zeile(dann, nr)("ErgBarwertVorsorge")) - 2 * CDbl(zeile(erst, nr)("ErgBarwertVorsorge")), -2.0, 2.0)
        Next
        Assert.Equal(CDbl(zeile(erst, "1002")("ErgBarwertVorsorge")), CDbl(zeile(erst, "1002")("ErgTeilwertVorsorge")))
    End Sub

    ''' <summary>
    ''' Der Fernlauf HPR6.exe "BERECHNE|Bestand" (FrmBestand_Load, remoteBerechnen): hinter der Editionsprüfung berechnet er den
    ''' Bestand ohne Meldungsfenster samt Zuführungen; als eigener Prozess mit der Demolizenz endet er ohne Ausnahme.
    ''' </summary>
    <Fact>
    Public Sub Fernlauf_berechnet_den_Bestand_und_endet_sauber()
        Dim erg As DataTable = Nothing
        Dim meldungen As List(Of String) = imHauptfenster(
            Sub(frm)
                GlobalVars.glob_standard = False
                PrAllg.isRemote = True
                Try
                    GetType(FrmBestand).GetMethod("remoteBerechnen", alle).Invoke(frm, Nothing)
                Finally
                    PrAllg.isRemote = False
                End Try
                erg = lies("SELECT p.Status, e.ErgTeilwertVorsorge, (SELECT count(*) FROM PersTW t WHERE t.persid=p.id AND t.zufTw<>0) AS zuf " &
                           "FROM Person p JOIN PersErg e ON e.PersId=p.id")
            End Sub)
        Assert.Empty(meldungen)
        Assert.Equal(2, erg.Rows.Count)
        For Each r As DataRow In erg.Rows
            Assert.Equal("OK", CStr(r("Status")))
            Assert.True(CDbl(r("ErgTeilwertVorsorge")) > 0 AndAlso CInt(r("zuf")) > 0)
        Next

        Dim bestand As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".hpr")
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), bestand)
        Try
            Dim start As New ProcessStartInfo("mono", "HPR6.exe ""BERECHNE|" & bestand & """") With {
                .WorkingDirectory = DatenbankTests.hpr6Ausgabe(), .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            ' Der Fernlauf merkt sich den Bestand in seinen Einstellungen: die liegen in einem eigenen Ordner, nicht beim Anwender.
            start.EnvironmentVariables("XDG_DATA_HOME") = bestand & ".einstellungen"
            Using p As Process = Process.Start(start)
                Dim ausgabe As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
                p.StandardOutput.ReadToEndAsync()
                Assert.True(p.WaitForExit(120000), "Der Fernlauf endet nicht")
                Assert.Equal(0, p.ExitCode)
                Assert.DoesNotContain("Unhandled", ausgabe.Result)
            End Using
        Finally
            File.Delete(bestand)
            If Directory.Exists(bestand & ".einstellungen") Then Directory.Delete(bestand & ".einstellungen", True)
        End Try
    End Sub

    ''' <summary>
    ''' Ein Beamter wird zweimal berechnet, ohne zu speichern, das zweite Mal mit Ruhestand ab 62 statt 67: von seinen
    ''' Vektorzeilen bleiben nur die der zweiten Rechnung, bis ein Jahr nach dem Ruhestand (Geburtsjahr 1970).
    ''' </summary>
    <Fact>
    Public Sub Beamter_zweimal_berechnet_behaelt_keine_alten_Vektorzeilen()
        Dim vorher, nachher As Integer
        Dim spaetestes As Integer
        Dim meldungen As List(Of String) = imHauptfenster(
            Sub(frm)
                aendere("UPDATE Person SET Versorgungsart='Beamtenversorgung', Laufbahn='höherer Dienst', Besoldungsgruppe='A13'," &
                        " Familienzuschlag='verheiratet', RgfGehaltErrechnen=-1, DatumErstZugang='1987-08-01', RenteAb=67 WHERE PersNr='1001';" &
                        "DELETE FROM PersVek WHERE PersId=(SELECT id FROM Person WHERE PersNr='1001')")
                GlobalVars.glob_beamt = True
                Try
                    rechengrundlagen.rgInit(Nothing)
                    Produkt.bausteinBerechtigung("")
                    _modBundesland.init(rechengrundlagen.getDrRGa("BundesLand", "Bund"), rechengrundlagen.getDrRGa("Stichtag", CStr(PrConst.defStichtag)))
                    waehle(frm, "Muster, Max")
                    klicke(frm, "mnuPersonBerechnen")
                    Dim vek As DataTable = frm.mdsPersonen.DataTable("PersVek")
                    vorher = vek.Select("", "", DataViewRowState.CurrentRows).Length
                    CType(teil(frm, "txtRenteAb"), TextBox).Text = "62"
                    klicke(frm, "mnuPersonBerechnen")
                    Dim zeilen As DataRow() = vek.Select("", "", DataViewRowState.CurrentRows)
                    nachher = zeilen.Length
                    spaetestes = zeilen.Max(Function(r) CInt(r("Jahr")))
                Finally
                    GlobalVars.glob_beamt = False
                End Try
            End Sub)

        Assert.Empty(meldungen)
        Assert.True(nachher > 0 AndAlso nachher < vorher, vorher & " / " & nachher)
        Assert.InRange(spaetestes, 2032, 2033)
    End Sub

    ''' <summary>
    ''' Die Bausteine auf demselben Kern, hinter ihrer Lizenz (die Flags, die die Prüfung setzte, und was der Start mit ihnen
    ''' einrichtet): ein Beamter nach der Platzhalter-Besoldung des Bundes mit 45 Dienstjahren, Altersteilzeit, Jubiläum,
    ''' Beihilfe, wahrscheinliche Verpflichtungen und der Vergleichszins (HGB) in einem Bestandslauf, danach die
    ''' Bestandsentwicklung der Berichte 683/684.
    ''' </summary>
    <Fact>
    Public Sub Bausteine_hinter_der_Lizenz_rechnen()
        Dim erg As DataTable = Nothing
        Dim koepfe, renten As DataTable
        Dim meldungen As List(Of String) = imHauptfenster(
            Sub(frm)
                aendere("UPDATE RechengrundlagenAllgemein SET rente45DJneu='E', BeihTarif='Tarif'; UPDATE Mandant SET RenteAb='67', bewertungsverfahren='HGB Teilwertverfahren';" &
                        "UPDATE Rechengrundlagen SET RechnungsZins2='1,7' WHERE Bewertungsverfahren='HGB Teilwertverfahren';" &
                        "INSERT INTO BhTarif (Name) VALUES ('Tarif'); INSERT INTO BhtWerte (BhtId, RentenEintrittsAlter, tarif_m, tarif_w) VALUES (1, 65, 2000, 2200);" &
                        "UPDATE Person SET BeihilfeVJN=-1, BeihilfePJN=-1;" &
                        "UPDATE Person SET ATZJN=-1, BeginnArbeitsphase='2024-01-01', BeginnFreistellungsPhase='2027-01-01', ATZRentenEintritt='2030-01-01'," &
                        " BruttoTeilzeitGehalt=2000, SVBeitraege=400, AufstockungsBetrag=400 WHERE PersNr='1001';" &
                        "INSERT INTO PersJub (PersId, Jahr, Betrag) VALUES (1, 35, 2000);" &
                        "CREATE TEMP TABLE p AS SELECT * FROM Person WHERE PersNr='1001'; UPDATE p SET id=NULL, PersNr='2001', Name='Beamter, Bernd'," &
                        " Versorgungsart='Beamtenversorgung', Laufbahn='höherer Dienst', Besoldungsgruppe='A13', Familienzuschlag='verheiratet'," &
                        " RgfGehaltErrechnen=-1, DatumErstZugang='1987-08-01', RenteAb=NULL, ATZJN=0; INSERT INTO Person SELECT * FROM p;" &
                        "CREATE TEMP TABLE d AS SELECT * FROM PersDyn WHERE PersId=1; UPDATE d SET id=NULL, PersId=(SELECT id FROM Person WHERE PersNr='2001');" &
                        "INSERT INTO PersDyn SELECT * FROM d")
                GlobalVars.glob_standard = False
                GlobalVars.glob_beamt = True
                GlobalVars.glob_atz = True
                GlobalVars.glob_Jubilaeum = True
                GlobalVars.glob_beih = True
                GlobalVars.glob_liquiditaet = True
                GlobalVars.glob_7jahreZins = True
                Try
                    rechengrundlagen.rgInit(Nothing)
                    Produkt.bausteinBerechtigung("")
                    _modBundesland.init(rechengrundlagen.getDrRGa("BundesLand", "Bund"), rechengrundlagen.getDrRGa("Stichtag", CStr(PrConst.defStichtag)))
                    _45Dienstjahre.init45Dienstjahre()
                    frm.mnuBestandBerechnen.PerformClick()
                    erg = lies("SELECT p.PersNr, p.Status, e.*, e2.ErgZins2, (SELECT max(twg2) FROM PersTW t WHERE t.persid=p.id) AS twg2," &
                               " (SELECT count(*) FROM PersLiq l WHERE l.PersId=p.id) AS liq FROM Person p JOIN PersErg e ON e.PersId=p.id JOIN PersErg2 e2 ON e2.persid=p.id")
                    koepfe = New DS683().loadData(1, -1, -1, 0, Nothing).Tables("BestandsEntwicklung")
                    renten = New DS684().loadData(1, -1, -1, 0, Nothing).Tables("BestandsEntwicklung")
                Finally
                    GlobalVars.glob_beamt = False
                    GlobalVars.glob_atz = False
                    GlobalVars.glob_Jubilaeum = False
                    GlobalVars.glob_beih = False
                    GlobalVars.glob_liquiditaet = False
                    GlobalVars.glob_7jahreZins = False
                End Try
            End Sub)

        Assert.Empty(meldungen)
        Dim zeile = Function(nr As String) erg.Rows.Cast(Of DataRow).First(Function(r) CStr(r("PersNr")) = nr)
        For Each r As DataRow In erg.Rows
            Assert.Equal("OK", CStr(r("Status")))
            Assert.True(CDbl(r("ErgTeilwertVorsorge")) > 0 AndAlso CDbl(r("ErgTeilwertBeihilfe")) > 0 AndAlso CInt(r("liq")) > 0, CStr(r("PersNr")))
            Assert.Equal("1,70", CStr(r("ErgZins2")))
            Assert.True(CDbl(r("twg2")) > 0)
        Next
        ' A13 4200 und Familienzuschlag 150 aus der Platzhaltertabelle; 45 Dienstjahre mit 63 Jahren: Ruhestand mit 65 statt 67.
        Assert.Equal(4350.0, CDbl(zeile("2001")("ErgRgfGehalt")))
        Assert.Equal("65", CStr(zeile("2001")("ErgRenteAb")))
        Assert.True(CDbl(zeile("1001")("ErgBarwertATZ")) > 0 AndAlso CDbl(zeile("1001")("ErgTeilwertJub")) > 0)
        ' Bestandsentwicklung: Max und der Beamte, 54 im Stichjahr, leben im Jahr darauf mit 55 noch mit je einer
        ' Wahrscheinlichkeit unter 1.
        Dim leben As Double = CDbl(koepfe.Rows.Cast(Of DataRow).First(Function(r) CInt(r("Alter")) = 55)(2))
        Assert.InRange(leben, 1.9, 1.9999)
        Assert.True(renten.Rows.Cast(Of DataRow).Sum(Function(r) CDbl(r(1))) > 0)
    End Sub

    ''' <summary>
    ''' Eine Lizenz nur für Jubiläen (glob_NurJubi): ein Beamter ohne Zusagedatum bekommt sein Jubiläum ab dem ersten
    ''' Diensteintritt berechnet, im Bestandslauf ohne Fehler.
    ''' </summary>
    <Fact>
    Public Sub Nur_Jubilaeum_Beamter_ohne_Zusagedatum()
        Dim erg As DataTable = Nothing
        Dim meldungen As List(Of String) = imHauptfenster(
            Sub(frm)
                aendere("CREATE TEMP TABLE p AS SELECT * FROM Person WHERE PersNr='1001'; UPDATE p SET id=NULL, PersNr='2001', Name='Beamter, Bernd'," &
                        " Versorgungsart='Beamtenversorgung', Laufbahn='höherer Dienst', Besoldungsgruppe='A13', Familienzuschlag='verheiratet'," &
                        " DatumZusage=NULL, DatumErstZugang='1987-08-01', RenteAb=NULL; INSERT INTO Person SELECT * FROM p;" &
                        "INSERT INTO PersJub (PersId, Jahr, Betrag) SELECT id, 40, 2000 FROM Person WHERE PersNr='2001';" &
                        "CREATE TEMP TABLE d AS SELECT * FROM PersDyn WHERE PersId=1; UPDATE d SET id=NULL, PersId=(SELECT id FROM Person WHERE PersNr='2001');" &
                        "INSERT INTO PersDyn SELECT * FROM d")
                GlobalVars.glob_standard = False
                GlobalVars.glob_beamt = True
                GlobalVars.glob_Jubilaeum = True
                GlobalVars.glob_NurJubi = True
                Try
                    rechengrundlagen.rgInit(Nothing)
                    Produkt.bausteinBerechtigung("")
                    _modBundesland.init(rechengrundlagen.getDrRGa("BundesLand", "Bund"), rechengrundlagen.getDrRGa("Stichtag", CStr(PrConst.defStichtag)))
                    frm.mnuBestandBerechnen.PerformClick()
                    erg = lies("SELECT p.Status, p.Fehlertext, e.ErgTeilwertJub FROM Person p JOIN PersErg e ON e.PersId=p.id WHERE p.PersNr='2001'")
                Finally
                    GlobalVars.glob_beamt = False
                    GlobalVars.glob_Jubilaeum = False
                    GlobalVars.glob_NurJubi = False
                End Try
            End Sub)

        Assert.Empty(meldungen)
        Assert.Equal("OK", CStr(erg.Rows(0)("Status")))
        Assert.True(CDbl(erg.Rows(0)("ErgTeilwertJub")) > 0)
    End Sub

    ''' <summary>
    ''' Ein Bestand, dem die allgemeinen Rechengrundlagen fehlen, wird neu aufgebaut (buildStartScreen): der Fehler beim Laden
    ''' der Rechengrundlagen wird gemeldet, statt mit den zuvor geladenen Werten still weiterzuarbeiten.
    ''' </summary>
    <Fact>
    Public Sub Rechengrundlagen_die_nicht_laden_werden_gemeldet()
        Dim meldungen As List(Of String) = imHauptfenster(
            Sub(frm)
                aendere("DROP TABLE RechengrundlagenAllgemein")
                frm.buildStartScreen()
            End Sub)

        Assert.Contains(meldungen, Function(m) m.StartsWith("Fehler während des Öffnens der Rechengrundlagen"))
    End Sub

    ''' <summary>
    ''' Person › Altersrente „…“ (frmVektor), „Steigerung (Prozent)“ 2 %, Berechnen: jede sichtbare Spalte des Vektors ist
    ''' so breit wie ihr Jahr (Monos DataGridView passt die im Code gefüllten Spalten nicht selbst an).
    ''' </summary>
    <Fact>
    Public Sub Leistungsvektor_zeigt_Jahre_und_Werte_lesbar()
        Dim zuSchmal As List(Of String) = Nothing
        Dim sichtbar As Integer
        StartTests.imHauptfenster(
            Sub(frm)
                waehle(frm, "Muster, Max")
                Dim bediener As New Windows.Forms.Timer With {.Interval = 300, .Enabled = True}
                AddHandler bediener.Tick,
                    Sub()
                        Dim vek As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is frmVektor)
                        If vek Is Nothing Then Return
                        bediener.Stop()
                        DirectCast(vek, frmVektor).cmbDynArt.Text = "Steigerung (Prozent)"
                        vek.Controls.Find("txtDynBetrag", True)(0).Text = "2"
                        DirectCast(vek.Controls.Find("cmdBerechnen", True)(0), Button).PerformClick()
                        Dim grid = DirectCast(vek.Controls.Find("vekGrid", True)(0), DataGridView)
                        Dim spalten = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList
                        sichtbar = spalten.Count
                        zuSchmal = spalten.Where(Function(c) c.Width < TextRenderer.MeasureText(CStr(grid.Rows(0).Cells(c.Index).Value), grid.Font).Width).
                            Select(Function(c) CStr(grid.Rows(0).Cells(c.Index).Value)).ToList
                        vek.Close()
                    End Sub
                klicke(frm, "btnAltersRente")
                bediener.Dispose()
            End Sub)

        Assert.True(sichtbar > 40)
        Assert.Empty(zuSchmal)
    End Sub

    ''' <summary>
    ''' Die Mindestversorgung in Rheinland-Pfalz nach dem Datum der Besoldungstabelle: bis 01.11.2024 aus A 4 mit 65 %, ab
    ''' 2017 mit dem Betrag der Tabelle (bsgABundesland.mindestversorgung), danach aus A 5 mit 60,6 %.
    ''' </summary>
    <Fact>
    Public Sub Mindestversorgung_Rheinland_Pfalz_nach_Datum_der_Besoldungstabelle()
        Dim regeln As New List(Of String)
        imHauptfenster(
            Sub(frm)
                systemTabellen.hpr5SystemConn.CallSQL("INSERT INTO BsgABundesland (secid, Bundesland, mindestversorgung) VALUES (9001, 'Rheinland-Pfalz', 2500)")
                Dim tabelle As systemTabellen.BesTab = systemTabellen.rgBesTab
                Try
                    For Each datum As Date In {#1/1/2016#, #1/1/2018#, #1/1/2025#}
                        systemTabellen.rgBesTab = New systemTabellen.BesTab With {.id = 9001, .datum = datum, .bundesLand = "Rheinland-Pfalz"}
                        Dim land As New RP(datum)
                        regeln.Add(land.mb.besoldungsgruppe & " " & land.mb.faktor.ToString(Globalization.CultureInfo.InvariantCulture) & " " & land.mb.mindestBetrag)
                    Next
                Finally
                    systemTabellen.rgBesTab = tabelle
                End Try
            End Sub)

        Assert.Equal({"A04 0.65 0", "A04 0.65 2500", "A05 0.606 0"}, regeln)
    End Sub

End Class
