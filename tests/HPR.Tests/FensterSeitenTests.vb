Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Die Seiten des Hauptfensters, wie der Code sie liest: Felder stehen in den Rahmen, die der Code zeigt, versteckt und
''' vergleicht; die Universal- und die Beamtenschnittstelle suchen ihre Felder über den Namen in ihren Rahmen; Raster haben
''' die Spalten, die der Code über Namen und Nummern liest.
''' </summary>
<Collection("GlobalVars")>
Public Class FensterSeitenTests

    Friend Shared Function feld(ByVal frm As FrmBestand, ByVal name As String) As Control
        Return frm.Controls.Find(name, True).Single()
    End Function

    <Fact>
    Public Sub Personenfelder_stehen_in_den_Rahmen_die_der_Code_zeigt_und_vergleicht()
        Using frm As New FrmBestand
            ' isPersonChanged vergleicht je Rahmen; buildPnlVersorgung, buildPnlDienstVerhältnis und die Reiter zeigen sie.
            Dim rahmen As New Dictionary(Of String, String()) From {
                {"grpPersonenDaten", {"txtPersonNummer", "txtPersonName", "txtGebDat", "cmbGeschlecht"}},
                {"grpVersorgungsart", {"cmbVersorgungsart", "cmbPersonenGruppe", "chkisAltersgeld", "pnlBAZ"}},
                {"grpDienstverhältnis", {"txtDatumErstZugang", "txtDatumZusage", "txtDatumAnrBeg", "txtDatumAbgang", "txtEndeAmtszeit"}},
                {"grpVersorgungsLeistungen", {"chkArJN", "txtArWert", "chkIrJN", "txtIrWert", "chkHrJN", "txtHrWert", "chkStgJN", "txtStgWert"}},
                {"tabAbweichungen", {"txtRenteAb", "txtRenteBis", "txtAnzZahlungen", "txtPersonZinsFuss", "cmbFinanzierungsBeginn", "txtGebDatPartner"}},
                {"tabAbwZusagen", {"chkAbwHBL", "txtArhWert", "txtIrhWert", "chkAbwStg", "txtArStg", "txtIrStg"}},
                {"tabTeilzeit", {"optKuerzErrechnen", "optKuerzNichtErrechnen", "txtKuerzfaktor", "grdKuerzungsFaktor"}}}
            For Each r In rahmen
                For Each name As String In r.Value
                    Dim c As Control = feld(frm, name)
                    Do Until c.Parent.Name = r.Key OrElse TypeOf c.Parent Is TabPage
                        c = c.Parent
                    Loop
                    Assert.Equal(r.Key & ":" & name, c.Parent.Name & ":" & name)
                Next
            Next
            ' Start legt das Ende der Amtszeit auf das Austrittsdatum; beide tragen eine Beschriftung.
            Assert.Equal(feld(frm, "txtDatumAbgang").Location, feld(frm, "txtEndeAmtszeit").Location)
            Assert.Equal("Zusagedatum", feld(frm, "lblDatumZusage").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Raster_haben_die_Spalten_die_der_Code_liest()
        Using frm As New FrmBestand
            Dim benutzer As DataGridView = feld(frm, "grdBVAccess")
            Assert.Equal({"ID", "Benutzername", "Kennwort", "Verwalten", "Rechnen", "Admin"}, benutzer.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
            Assert.IsType(Of DataGridViewCheckBoxColumn)(benutzer.Columns("Admin"))
            ' fillBhtAlternativ schreibt Cells(0) bis Cells(3) in die Zeilen, die es selbst anlegt.
            For Each name As String In {"grdBeihAlternativVers", "grdBeihAlternativAng"}
                Dim grd As DataGridView = feld(frm, name)
                Assert.Equal(4, grd.ColumnCount)
                Assert.False(grd.AllowUserToAddRows)
            Next
            Dim prognose As DataGridView = feld(frm, "dgrPrognose")
            Assert.Contains(CObj("%"), DirectCast(prognose.Columns("cProgArt"), DataGridViewComboBoxColumn).Items.Cast(Of Object))
            Assert.Contains(CObj("Dynamik"), DirectCast(prognose.Columns("cProgVersorgungsart"), DataGridViewComboBoxColumn).Items.Cast(Of Object))
        End Using
    End Sub

    ''' <summary>Ein neues Hauptfenster über einer Kopie des Beispielbestands und der Systemtabellen.</summary>
    Private Shared Sub mitBestand(ByVal aktion As Action(Of FrmBestand, String))
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "hpr6seiten_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(ordner)
        For Each datei As String In Directory.GetFiles(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten"))
            File.Copy(datei, Path.Combine(ordner, Path.GetFileName(datei)))
        Next
        Dim vorher As clsConn = GlobalVars.hpr5Conn
        Dim system As clsConn = systemTabellen.hpr5SystemConn
        Dim datenOrdner As String = GlobalVars.data_lib
        Dim fenster As FrmBestand = frmBestandFunc.globFrmBestand
        Try
            PrConst.init()
            GlobalVars.hpr5Conn = HPRDB.getAccessConn(Path.Combine(ordner, "bestand.hpr"))
            systemTabellen.hpr5SystemConn = HPRDB.getAccessConn(Path.Combine(ordner, "hpr5system.mdb"))
            GlobalVars.data_lib = ordner
            Using frm As New FrmBestand
                aktion(frm, ordner)
            End Using
        Finally
            GlobalVars.hpr5Conn = vorher
            systemTabellen.hpr5SystemConn = system
            GlobalVars.data_lib = datenOrdner
            frmBestandFunc.globFrmBestand = fenster
            Mono.Data.Sqlite.SqliteConnection.ClearAllPools()
            Directory.Delete(ordner, True)
        End Try
    End Sub

    <Fact>
    Public Sub Universalschnittstelle_findet_ihre_Felder()
        mitBestand(
            Sub(frm, ordner)
                ' wie in einem neuen Programmlauf holt ImpExp.init die Steuerelemente aus diesem Hauptfenster
                GetType(ImpExp).GetProperty("toolSave", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, Nothing)
                ImpExp.init("Zusatzinformation1", "Zusatzinformation2")
                Dim felder As DataGridView = feld(frm, "grdIEFelder")
                Assert.True(felder.RowCount > 10)
                Assert.Equal(ordner, feld(frm, "txtLogDatei").Text)
                DirectCast(feld(frm, "chkIEAlle"), CheckBox).Checked = True
                Assert.All(felder.Rows.Cast(Of DataGridViewRow).Where(Function(z) z.Visible), Sub(z) Assert.True(CBool(z.Cells(0).Value)))
            End Sub)
    End Sub

    <Fact>
    Public Sub Beamtenschnittstelle_findet_ihre_Felder()
        mitBestand(
            Sub(frm, ordner)
                BSS.fetchControls()
                BSS.fillPnlBSS()
                Assert.Equal(Year(Now) - 1, CInt(DirectCast(feld(frm, "txtBSSDatenAusJahr"), NumericUpDown).Value))
                Assert.Contains(CObj("Beamtenrecht"), DirectCast(feld(frm, "cmbUmsetzungslogik"), ComboBox).Items.Cast(Of Object))
            End Sub)
    End Sub

    ''' <summary>
    ''' Kapitalzusage im Aufbau ohne die leere Spalte nach „Wertart Sterbegeld“: Beteiligungsfaktor, Bundesland und
    ''' Rechenzins stehen eine Spalte weiter links, wie getDataKapitalzusage sie liest; der Hinweis dahinter ist kein Rechenzins.
    ''' </summary>
    <Fact>
    Public Sub Kapitalzusage_ohne_Leerspalte_mit_Hinweis_ist_gueltig()
        bssKapitalzusage.initKapitalzusage()
        Dim zeile As String() = Enumerable.Repeat("", 50).ToArray
        zeile(0) = "4711" : zeile(7) = "1" : zeile(8) = "1970-01-01" : zeile(9) = "M" : zeile(15) = "A" : zeile(16) = "2000-01-01" : zeile(19) = "1000"
        zeile(45) = "1" : zeile(46) = "Bayern" : zeile(47) = "3" : zeile(48) = "Umzug geplant"
        Assert.Equal("True", bssKapitalzusage.testGueltigKapitalzusage(zeile, 0))
    End Sub

    ''' <summary>
    ''' Ein Feuerwehrbeamter mit Vorverlegung um 5 Jahre: der Anrechnungsbeginn liest sich bei jedem Lesen gleich.
    ''' </summary>
    <Fact>
    Public Sub Anrechnungsbeginn_des_Feuerwehrbeamten_bleibt_beim_zweiten_Lesen()
        Dim vorher As Integer = BSS.vgFeu_zurech
        Try
            BSS.vgFeu_zurech = 5
            Dim item As New bssBestand
            item.zulageBeamtenrecht = "F"
            item.anrBeginn = "01.01.2000"
            Assert.Equal("01.01.1995", item.anrBeginn)
            Assert.Equal("01.01.1995", item.anrBeginn)
        Finally
            BSS.vgFeu_zurech = vorher
        End Try
    End Sub

    ''' <summary>
    ''' Eine neue Person nach dem Vektor eines Beamten: das Raster aus buildGrid (eine Zeile) wird geleert.
    ''' </summary>
    <Fact>
    Public Sub Beamtenvektor_wird_fuer_neue_Person_geleert()
        Using frm As New FrmBestand
            Dim grd As DataGridView = feld(frm, "grdVektoren")
            frmBestandFunc.buildGrid("01.01.1970", grd)
            grd.Rows(0).Cells(5).Value = "3,5"
            frmBestandFunc.clearBeamtenVektorOnScreen(grd)
            Assert.Equal("", grd.Rows(0).Cells(5).Value)
        End Using
    End Sub

    ''' <summary>
    ''' Ein neuer Mandant, dessen Zeile einen ungültigen Wert hat (Altersrente ab 200), zählt als Fehler und liegt nicht halb
    ''' gefüllt in der Mandantentabelle, die der Import am Ende speichert.
    ''' </summary>
    <Fact>
    Public Sub Fehlerhafter_neuer_Mandant_kommt_nicht_in_die_Tabelle()
        mitBestand(
            Sub(frm, ordner)
                Dim vorher As String = BSS.vgArab
                Try
                    BSS.vgArab = "G"
                    Dim mds As New clsMultiDS("Select * from Mandant", "Mandant", GlobalVars.hpr5Conn)
                    BSS.bssItem = New bssBestand
                    BSS.bssItem.mnr("99999", "J")
                    BSS.bssItem.renteAb("200", "")
                    Assert.Equal("F", bssMandant.putDataMandant(mds, 0))
                    Assert.Empty(mds.DataTable("Mandant").Select("Mitglied = '99999'"))
                Finally
                    BSS.vgArab = vorher
                End Try
            End Sub)
    End Sub

    Private Const alle As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ''' <summary>Setzt ein Feld des Moduls BSS, wie der Import es für die gelesene Zeile hält; gibt den alten Wert zurück.</summary>
    Private Shared Function bssFeld(ByVal name As String, ByVal wert As Object) As Object
        Dim f As Reflection.FieldInfo = GetType(BSS).GetField(name, alle)
        bssFeld = f.GetValue(Nothing)
        f.SetValue(Nothing, wert)
    End Function

    ''' <summary>Ruft eine Funktion des Moduls BSS für die Zeile zeile.</summary>
    Private Shared Function bssRufe(ByVal name As String, ByVal zeile As Integer) As Object
        Return GetType(BSS).GetMethod(name, alle).Invoke(Nothing, {zeile})
    End Function

    ''' <summary>
    ''' Beamtenschnittstelle, Besoldungsgruppe V073 mit Gehalt (Spalte 23 in Cent): das Gehalt kommt aus dem Angestelltentarif,
    ''' die Person wird nicht als Beamter A 07 eingestuft.
    ''' </summary>
    <Fact>
    Public Sub Besoldungsgruppe_V073_nimmt_das_Gehalt_aus_dem_Angestelltentarif()
        Dim zeile As String() = Enumerable.Repeat("", 51).ToArray
        zeile(20) = "V073" : zeile(23) = "250000"
        Dim logik As String = BSS.umsetzungslogik
        Dim varr As Object = bssFeld("varr", zeile)
        Try
            BSS.umsetzungslogik = "Welser"
            Assert.True(CBool(bssRufe("get_laufbahndaten", 0)))
            Assert.Equal("0 X", bssFeld("laufbahn", 0) & " " & CStr(bssFeld("besoldungsgruppe", "")))
            ' die nächste Zeile, FEST G.D, liest kein Gehalt und übernimmt nicht das der vorigen
            zeile(20) = "FEST G.D"
            Assert.True(CBool(bssRufe("get_laufbahndaten", 0)))
            Assert.Equal(0!, CSng(bssFeld("gehalt", 0!)))
        Finally
            BSS.umsetzungslogik = logik
            bssFeld("varr", varr)
        End Try
    End Sub

    ''' <summary>
    ''' Altersteilzeit mit einem Beginn der Freistellungsphase, den es nicht gibt (31.02.2021): die Zeile bleibt ohne ATZ-Daten,
    ''' und das Protokoll sagt es.
    ''' </summary>
    <Fact>
    Public Sub Ungueltiges_ATZ_Datum_steht_im_Protokoll()
        Dim zeile As String() = Enumerable.Repeat("", 51).ToArray
        zeile(34) = "01.01.2020" : zeile(35) = "01.01.2020" : zeile(36) = "31.02.2021" : zeile(37) = "150000"
        Dim logik As String = BSS.umsetzungslogik
        Dim varr As Object = bssFeld("varr", zeile)
        Dim protokoll As Object = bssFeld("fehlertab", New Text.StringBuilder)
        Try
            BSS.umsetzungslogik = "Welser"
            BSS.get_atzdaten(0)
            Assert.False(BSS.atzVorhanden)
            Assert.Contains("Fehler in ATZ Daten", bssFeld("fehlertab", protokoll).ToString)
        Finally
            BSS.umsetzungslogik = logik
            bssFeld("varr", varr)
            bssFeld("fehlertab", protokoll)
        End Try
    End Sub

    ''' <summary>
    ''' TalvoNia, Feuerwehrbeamter, dessen Datum kein Datum ist (31.02.2021): der Anrechnungsbeginn bricht den Import nicht ab,
    ''' die Zeile bleibt beim Fehler des Zugangsdatums.
    ''' </summary>
    <Fact>
    Public Sub TalvoNia_Feuerwehrbeamter_mit_ungueltigem_Datum_bricht_nicht_ab()
        GetType(bssTALVONIA).GetMethod("fill_dbdefinitions", alle).Invoke(Nothing, Nothing)
        Dim basis As New DataTable
        basis.Columns.Add(bssTALVONIA.dFeldName(0, 15))
        basis.Rows.Add("31.02.2021")
        Dim logik As String = BSS.umsetzungslogik
        Dim zurech As Integer = BSS.vgFeu_zurech
        Dim tabellen As Object = bssFeld("dtExcel", New DataTable() {basis})
        Dim feuerwehr As Object = bssFeld("feubea", True)
        Try
            BSS.umsetzungslogik = "TalvoNia"
            BSS.vgFeu_zurech = 5
            Assert.True(CBool(bssRufe("get_anrbeg", 0)))
        Finally
            BSS.umsetzungslogik = logik
            BSS.vgFeu_zurech = zurech
            bssFeld("dtExcel", tabellen)
            bssFeld("feubea", feuerwehr)
        End Try
    End Sub

    ''' <summary>
    ''' EliQa-Zeile mit Kapital (M5_LW) ohne Zusagedatum: die vier Sichten werden angelegt, mit dem Eintrittsdatum als
    ''' Zusagedatum.
    ''' </summary>
    <Fact>
    Public Sub EliQa_ohne_Zusagedatum_nimmt_das_Eintrittsdatum()
        mitBestand(
            Sub(frm, ordner)
                Assert.True(bssBRIVOFEN.checkBRIVOFENMandanten())
                bssBRIVOFEN.getDataBRIVOFEN({"ID_INTERN", "ID_INTERN_FIRMA_ZU", "Kontakt", "GEB_KONT", "GEB_PART", "GES_KON", "ST_VORSORGE", "DEI_VERT", "DAU_VERT",
                                             "HB_ZIN_BILMOG", "IFRS_ZIN", "LW_SUM_MA_M", "LW_SUM_AG_M", "LW_AKT_ERD_AG_M", "AR_ZUG", "AR_ERD", "M5_LW", "M5_BW_ER",
                                             "HV_M5", "FA_ZU_3_KAPITAL", "PA_ZUG_3_KAPITAL", "ZU_DAT_3_KAP"}, 0)
                bssBRIVOFEN.getDataBRIVOFEN({"4711", "1", "Muster, Max", "1960-05-01", "", "männlich", "Aktive(r)", "1990-04-01", "",
                                             "5", "", "", "", "", "", "", "5000", "",
                                             "100", "65", "65", ""}, 1)
                Dim mds As New clsMultiDS("Select * from Person", "Person", GlobalVars.hpr5Conn)
                mds.Add("Select * from PersDyn", "PersDyn", False, Nothing, True)
                mds.Add("Select * from Mandant", "Mandant", False, Nothing, True)
                Assert.Equal("", bssBRIVOFEN.putDataBRIVOFEN(mds, 1))
                Dim personen As DataRow() = mds.DataTable("Person").Select("ZusatzInfo1 = '4711'")
                Assert.Equal(4, personen.Length)
                Assert.All(personen, Sub(p) Assert.Equal(#4/1/1990#, CDate(p("DatumZusage"))))
            End Sub)
    End Sub

    ''' <summary>Ein Klick auf die Person in der Personenliste.</summary>
    Private Shared Sub waehlePerson(ByVal frm As FrmBestand, ByVal nr As String)
        frm.lstPersonen.SelectedItems.Clear()
        frm.lstPersonen.Items.Cast(Of ListViewItem).First(Function(i) i.Text = nr).Selected = True
        GetType(Control).GetMethod("OnMouseClick", alle).Invoke(frm.lstPersonen, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    ''' <summary>Führt aktion aus; ein Zeitgeber beantwortet die n-te Rückfrage mit antworten(n), danach mit der letzten. Ergebnis: ihre Texte.</summary>
    Private Shared Function fragen(ByVal aktion As Action, ByVal ParamArray antworten() As DialogResult) As List(Of String)
        Dim texte As New List(Of String)
        Dim zeitgeber As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler zeitgeber.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.GetType.Name = "MessageBoxForm").ToList
                    texte.Add(CStr(f.GetType.GetField("msgbox_text", alle).GetValue(f)))
                    f.DialogResult = antworten(Math.Min(texte.Count, antworten.Length) - 1)
                Next
            End Sub
        aktion()
        zeitgeber.Dispose()
        Return texte
    End Function

    ''' <summary>
    ''' Rechengrundlagen, Beihilfetarife (mit dem Knopf der Seite gespeichert) und Personen ansehen, ohne etwas einzugeben:
    ''' keine Rückfrage beim Verlassen, auch nicht bei Programm › Beenden (Mono prüft dabei jedes Feld, auch das verborgene
    ''' Rentnerendalter).
    ''' </summary>
    <Fact>
    Public Sub Seiten_ohne_Eingabe_fragen_beim_Verlassen_nicht()
        Dim texte As List(Of String) = Nothing
        Dim beendet As Boolean
        StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.glob_beih = True
                Try
                    GetType(FrmBestand).GetMethod("buildStartBerechtigungen", alle).Invoke(frm, Nothing)
                    texte = fragen(
                        Sub()
                            BerechnungTests.klicke(frm, "mnuRechenGrundLagen")
                            BerechnungTests.klicke(frm, "mnuBeihilfe")
                            BerechnungTests.klicke(frm, "btnBhtSave")
                            waehlePerson(frm, "1001")
                            waehlePerson(frm, "1002")
                            BerechnungTests.klicke(frm, "mnuRechenGrundLagen")
                            frm.mnuProgrammBeenden.PerformClick()
                        End Sub, DialogResult.Cancel)
                    beendet = frmBestandFunc.globFrmBestand Is Nothing
                Finally
                    GlobalVars.glob_beih = False
                End Try
            End Sub)
        Assert.Empty(texte)
        Assert.True(beendet)
    End Sub

    ''' <summary>
    ''' Ein Beihilfetarif, dessen erste Zeile das Alter 63 hat: die Seite (ab Alter 60) zeigt jeden Satz beim Alter seiner
    ''' Zeile, und ihr Knopf speichert ihn dort wieder.
    ''' </summary>
    <Fact>
    Public Sub Beihilfetarif_ab_63_bleibt_beim_Alter_seiner_Saetze()
        Dim gespeichert As DataTable = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & GlobalVars.DATA_MDB), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand
                    cn.Open()
                    cmd.CommandText = "INSERT INTO BhTarif (id, Name, WaM, WaW, IrM, IrW) VALUES (1, 'Beispieltarif', 0, 0, 0, 0);" &
                        "INSERT INTO BhtWerte (BhtId, RentenEintrittsAlter, tarif_m, tarif_w) VALUES (1, 63, 630, 631), (1, 64, 640, 641), (1, 65, 650, 651), (1, 66, 660, 661), (1, 67, 670, 671)"
                    cmd.ExecuteNonQuery()
                End Using
                GlobalVars.glob_beih = True
                Try
                    GetType(FrmBestand).GetMethod("buildStartBerechtigungen", alle).Invoke(frm, Nothing)
                    BerechnungTests.klicke(frm, "mnuBeihilfe")
                    BerechnungTests.klicke(frm, "btnBhtSave")
                Finally
                    GlobalVars.glob_beih = False
                End Try
                gespeichert = New clsMultiDS("SELECT RentenEintrittsAlter, tarif_m FROM BhtWerte WHERE BhtId=1 AND tarif_m>0 ORDER BY RentenEintrittsAlter", "t", GlobalVars.hpr5Conn, False, Nothing, True).DataTable("t")
            End Sub, True)
        Assert.Equal({"63:630", "64:640", "65:650", "66:660", "67:670"}, gespeichert.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDbl(r(1))))
    End Sub

    ''' <summary>
    ''' Eine geänderte Rechengrundlage fragt beim Klick auf eine Person einmal (der Klick fragt, der Seitenwechsel danach nicht
    ''' noch einmal) und Ja speichert sie; ebenso fragt das Öffnen eines Bestands nach einer Berechnung einmal nach der Person.
    ''' </summary>
    <Fact>
    Public Sub Geaenderte_Seite_fragt_einmal_und_Ja_speichert()
        Dim texte As List(Of String) = Nothing
        Dim bestand As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                bestand = GlobalVars.DATA_MDB
                texte = fragen(
                    Sub()
                        BerechnungTests.klicke(frm, "mnuRechenGrundLagen")
                        feld(frm, "Berech_WaiEnd").Text = "26"
                        waehlePerson(frm, "1001")
                        BerechnungTests.klicke(frm, "mnuPersonBerechnen")
                        GetType(FrmBestand).GetMethod("changeDb", alle).Invoke(frm, {bestand})
                    End Sub, DialogResult.Yes, DialogResult.No)
            End Sub)
        Assert.Equal({"Wollen Sie die Änderungen an den Rechengrundlagen speichern?", "Wollen Sie die Änderungen an der Person 'Muster, Max' speichern?"}, texte)
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & bestand), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand
            cn.Open()
            cmd.CommandText = "SELECT WaisenEndAlter FROM RechengrundlagenAllgemein"
            Assert.Equal(26, CInt(cmd.ExecuteScalar()))
        End Using
    End Sub

    ''' <summary>
    ''' Nur das Programm wechselt die Seite. Wer die Universalschnittstelle verlässt, behält ihre Datei (auch nach dem Beenden);
    ''' wer die Beamtenschnittstelle verlässt, schließt sie (ihre Eingaben stehen in den Einstellungen).
    ''' </summary>
    <Fact>
    Public Sub Seitenwechsel_nur_durch_das_Programm_Schnittstellen_beim_Verlassen()
        Dim verweigert As Boolean
        Dim anrechnung As String = ""
        Dim datei As String = Path.Combine(Path.GetTempPath(), "uni.txt")
        StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.glob_standard = False
                ' wie in einem neuen Programmlauf holen ImpExp und BSS die Steuerelemente aus diesem Hauptfenster
                GetType(ImpExp).GetProperty("toolSave", alle).SetValue(Nothing, Nothing)
                GetType(BSS).GetField("txtimppfad", alle).SetValue(Nothing, Nothing)
                Try
                    GetType(FrmBestand).GetMethod("buildStartBerechtigungen", alle).Invoke(frm, Nothing)
                    ' der Eintrag blieb seit dem Start mit der Standardedition gesperrt: sein Handler
                    GetType(FrmBestand).GetMethod("mnuUniversalschnittstelleToolStripMenuItem_Click", alle).Invoke(frm, {Nothing, EventArgs.Empty})
                    feld(frm, "txtTextDatei").Text = datei
                    frm.tabControl1.SelectedTab = frm.tabPageInfo
                    verweigert = frm.tabControl1.SelectedTab.Name = "TabPageImpExp"
                    BerechnungTests.klicke(frm, "mnuBSS")
                    feld(frm, "txtfeu_svanr").Text = "7"
                    BerechnungTests.klicke(frm, "mnuRechenGrundLagen")
                    anrechnung = HPR6.My.Settings.BSSAnrGRV
                    frm.mnuProgrammBeenden.PerformClick()
                Finally
                    GlobalVars.glob_standard = True
                    GetType(BSS).GetField("txtimppfad", alle).SetValue(Nothing, Nothing)
                End Try
            End Sub, True)
        HPR6.My.Settings.Reload()
        Assert.True(verweigert)
        Assert.Equal("7", anrechnung)
        Assert.Equal(datei, HPR6.My.Settings.fileUni)
    End Sub

    ''' <summary>
    ''' Auf der Universalschnittstelle und der E-Akte trifft ein Klick in die Menüleiste das Menü, darunter die Symbolleiste
    ''' der Seite, unter der die Listen mit ihren Kopfzeilen beginnen; wer die Seite verlässt, hat die Hauptsymbolleiste wieder.
    ''' </summary>
    <Fact>
    Public Sub Seiten_mit_eigener_Symbolleiste_lassen_die_Menueleiste_frei()
        Dim treffer As New List(Of String)
        StartTests.imHauptfenster(
            Sub(frm)
                Dim menue As Control = feld(frm, "MenuStrip1")
                Dim klick As Action =
                    Sub()
                        Dim leiste As Control = frm.GetChildAtPoint(New Drawing.Point(150, menue.Bottom + 5))
                        Dim listen As Drawing.Rectangle = frm.RectangleToClient(frm.lstMandanten.RectangleToScreen(frm.lstMandanten.ClientRectangle))
                        treffer.Add(frm.GetChildAtPoint(New Drawing.Point(150, menue.Height \ 2)).Name & " " & leiste.Name & " " & (listen.Top >= leiste.Bottom))
                    End Sub
                GetType(ImpExp).GetProperty("toolSave", alle).SetValue(Nothing, Nothing)
                ' beide Einträge sind in der Demo gesperrt: ihre Handler, wie nach der Sperre
                GetType(FrmBestand).GetMethod("mnuUniversalschnittstelleToolStripMenuItem_Click", alle).Invoke(frm, {Nothing, EventArgs.Empty})
                klick()
                GetType(FrmBestand).GetMethod("mnuElAkte_Click", alle).Invoke(frm, {Nothing, EventArgs.Empty})
                klick()
                BerechnungTests.klicke(frm, "mnuRechenGrundLagen")
                klick()
            End Sub)
        Assert.Equal({"MenuStrip1 toolBarImpExp True", "MenuStrip1 toolBarEakte True", "MenuStrip1 ToolStrip1 True"}, treffer)
    End Sub

    ''' <summary>
    ''' Von den Optionen zu den Einstellungen: ohne Eingabe keine Rückfrage, mit einem geänderten Feld der Optionen die Rückfrage.
    ''' </summary>
    <Fact>
    Public Sub Optionen_fragen_auf_dem_Weg_zu_den_Einstellungen_nur_nach_Eingabe()
        Dim texte As List(Of String) = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                texte = fragen(
                    Sub()
                        BerechnungTests.klicke(frm, "mnuOptionen")
                        BerechnungTests.klicke(frm, "mnuEinstellungen")
                        BerechnungTests.klicke(frm, "mnuOptionen")
                        feld(frm, "txtOptionenAnzJahre").Text = "7"
                        BerechnungTests.klicke(frm, "mnuEinstellungen")
                    End Sub, DialogResult.No)
            End Sub)
        Assert.Equal({"Wollen Sie die Änderungen an den Optionen speichern?"}, texte)
    End Sub

    ''' <summary>
    ''' Personenliste und E-Akte sortieren ihre Datumsspalte nach dem Datum (Datentyp aus ListViewProperties): ein Klick auf
    ''' den Kopf sortiert, ein zweiter kehrt um; die E-Akte öffnet nach der gemerkten Spalte sortiert.
    ''' </summary>
    <Fact>
    Public Sub Datumsspalten_sortieren_nach_dem_Datum()
        Dim reihen As New List(Of String)
        StartTests.imHauptfenster(
            Sub(frm)
                Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & GlobalVars.DATA_MDB), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand
                    cn.Open()
                    cmd.CommandText = "UPDATE Person SET Datum = @datum WHERE PersNr = @nr; INSERT INTO ElAkte (mid, Inhalt, Datum) VALUES (@mid, @nr, @datum)"
                    For Each z As String() In {({"1001", "2025-03-20 10:00:00"}), ({"1002", "2026-12-15 09:24:43"}), ({"1003", "2026-02-01 08:00:00"})}
                        cmd.Parameters.Clear()
                        cmd.Parameters.AddWithValue("@datum", z(1))
                        cmd.Parameters.AddWithValue("@nr", z(0))
                        cmd.Parameters.AddWithValue("@mid", CInt(frm.lstMandanten.SelectedItems(0).Tag))
                        cmd.ExecuteNonQuery()
                    Next
                End Using
                Dim liste = Sub(lst As ListView, spalte As Integer) reihen.Add(String.Join(" ", lst.Items.Cast(Of ListViewItem).Select(Function(i) Left(i.SubItems(spalte).Text, 10))))
                Dim klick = Sub(lst As ListView, spalte As Integer)
                                GetType(ListView).GetMethod("OnColumnClick", alle).Invoke(lst, {New ColumnClickEventArgs(spalte)})
                                liste(lst, spalte)
                            End Sub
                GetType(FrmBestand).GetMethod("personenFillLstVw", alle).Invoke(frm, {False, "", False, False})
                Dim datum As Integer = frm.lstPersonen.Columns("Datum").Index
                klick(frm.lstPersonen, datum)
                klick(frm.lstPersonen, datum)
                ' in der Demo gesperrt: der Handler, wie nach der Sperre
                GetType(FrmBestand).GetMethod("mnuElAkte_Click", alle).Invoke(frm, {Nothing, EventArgs.Empty})
                Dim eakte As ListView = feld(frm, "grdEakte")
                liste(eakte, 0)
                klick(eakte, 0)
                klick(eakte, 0)
            End Sub)
        Assert.Equal({"20.03.2025 15.12.2026", "15.12.2026 20.03.2025",
                      "20.03.2025 01.02.2026 15.12.2026", "15.12.2026 01.02.2026 20.03.2025", "20.03.2025 01.02.2026 15.12.2026"}, reihen)
    End Sub

End Class
