Imports System.Drawing
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Mandanten und Personen bearbeiten: im Hauptfenster (Start wie StartTests, Meldungsfenster werden
''' bestätigt) und auf einer Kopie des Beispielbestands, so wie der Bestand nach Kopieren, Speichern,
''' Aktualisieren und Übernahme aussieht.
''' </summary>
Public Class BestandBearbeitenTests
    Implements IDisposable

    Private ReadOnly ordner As String = Path.Combine(Path.GetTempPath(), "hpr6bb_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly bestand As String = Path.Combine(ordner, "bestand.hpr")

    Public Sub New()
        Directory.CreateDirectory(ordner)
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), bestand)
        PrConst.init()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(ordner, True)
    End Sub

    Private Shared Function anzahl(ByVal conn As clsConn, ByVal sql As String) As Integer
        Return CInt(conn.CallSQL(sql, True))
    End Function

    ''' <summary>Ein Zeitgeber, der jedes Meldungsfenster mit Ja beantwortet, wie ein Anwender.</summary>
    Private Shared Function jaAufFragen() As Timer
        Dim ja As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler ja.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.GetType.Name = "MessageBoxForm").ToList
                    f.DialogResult = DialogResult.Yes
                Next
            End Sub
        Return ja
    End Function

    ''' <summary>
    ''' Rechtsklick auf die Personenliste, bevor Personen ausgeschnitten oder kopiert wurden; das
    ''' Verfahren des Mandanten wählt seine Rechengrundlagen, ohne eine Zeile nach der Beschriftung
    ''' anzulegen.
    ''' </summary>
    <Fact>
    Public Sub Personenliste_Kontextmenue_und_Rechengrundlagen_des_Mandanten()
        StartTests.imHauptfenster(
            Sub(frm)
                Dim menue As ContextMenuStrip = frm.lstPersonen.ContextMenuStrip
                menue.Show(frm.lstPersonen, New Point(5, 5))
                Assert.False(menue.Items("ctxPersonPersonenEinfügen").Enabled)
                menue.Close()

                Assert.Empty(rechengrundlagen.dtRG.Select("Bewertungsverfahren LIKE 'Verfahren:%'"))
                Assert.Equal(6, rechengrundlagen.dtRG.Rows.Count)
            End Sub, True)
    End Sub

    <Fact>
    Public Sub Mandant_kopieren_nimmt_Personen_mit_ihren_Leistungen_mit()
        StartTests.imHauptfenster(
            Sub(frm)
                DirectCast(frm.MainMenuStrip.Items("mnuMandant"), ToolStripMenuItem).DropDownItems("mnuMandantKopieren").PerformClick()

                Dim conn As clsConn = GlobalVars.hpr5Conn
                Dim kopie As Integer = anzahl(conn, "SELECT id FROM Mandant WHERE Mitglied='1 (Kopie)'")
                Assert.Equal(2, anzahl(conn, "SELECT count(*) FROM Person WHERE MID=" & kopie))
                Assert.Equal(2, anzahl(conn, "SELECT count(*) FROM PersDyn WHERE PersId IN (SELECT id FROM Person WHERE MID=" & kopie & ") AND ArJN<>0"))
                Assert.Equal(4, anzahl(conn, "SELECT count(*) FROM PersDyn"))
            End Sub, True)
    End Sub

    ''' <summary>
    ''' Die Kopie bekommt ihre eigene Nummer; wird sie zu der des ersten Mandanten geändert, weist der Bestand das
    ''' Speichern ab, und nichts wird geschrieben.
    ''' </summary>
    <Fact>
    Public Sub Nummer_eines_anderen_Mandanten_wird_nicht_gespeichert()
        StartTests.imHauptfenster(
            Sub(frm)
                DirectCast(frm.MainMenuStrip.Items("mnuMandant"), ToolStripMenuItem).DropDownItems("mnuMandantKopieren").PerformClick()
                frm.Controls.Find("txt_mp_Mitglied", True)(0).Text = "1"
                BerechnungTests.klicke(frm, "btnMandantBearbeitenOk")

                Assert.Equal("Mandantennummer bereits vergeben", frm.StatusStripMeldung.Text)
                Assert.Equal(1, anzahl(GlobalVars.hpr5Conn, "SELECT count(*) FROM Mandant WHERE Mitglied='1'"))
                Assert.Equal(1, anzahl(GlobalVars.hpr5Conn, "SELECT count(*) FROM Mandant WHERE Mitglied='1 (Kopie)'"))
            End Sub, True)
    End Sub

    ''' <summary>
    ''' Beide Personen des ersten Mandanten werden in seine Kopie verschoben, die ihre Nummern schon hat; der
    ''' Anwender lässt die Nummern ändern (Ja), und jede bekommt eine eigene neue Nummer.
    ''' </summary>
    <Fact>
    Public Sub Verschobene_Personen_bekommen_verschiedene_neue_Nummern()
        StartTests.imHauptfenster(
            Sub(frm)
                Dim ja As Timer = jaAufFragen()
                DirectCast(frm.MainMenuStrip.Items("mnuMandant"), ToolStripMenuItem).DropDownItems("mnuMandantKopieren").PerformClick()
                Dim conn As clsConn = GlobalVars.hpr5Conn
                Dim kopie As Integer = anzahl(conn, "SELECT id FROM Mandant WHERE Mitglied='1 (Kopie)'")
                frm.lstMandanten.SelectedItems.Clear()
                frm.lstMandanten.Items.Cast(Of ListViewItem).First(Function(i) CInt(i.Tag) = kopie).Selected = True

                Dim alle As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                GetType(FrmBestand).GetField("selectedPersonen", alle).SetValue(frm, "1;2")
                GetType(FrmBestand).GetField("selectedPersonen4move", alle).SetValue(frm, True)
                GetType(FrmBestand).GetMethod("personenEinfügen", alle).Invoke(frm, Nothing)
                ja.Dispose()

                Assert.Equal(4, anzahl(conn, "SELECT count(*) FROM Person WHERE MID=" & kopie))
                Assert.Equal(4, anzahl(conn, "SELECT count(DISTINCT PersNr) FROM Person WHERE MID=" & kopie))
            End Sub)
    End Sub

    ''' <summary>
    ''' Bekommt eine Person die Nummer der anderen und wird die Frage nach dem Speichern mit Ja beantwortet,
    ''' scheitert das Speichern; die Frage gibt dann Abbrechen zurück, so dass der Aufrufer die Eingabe nicht verwirft.
    ''' </summary>
    <Fact>
    Public Sub Gescheitertes_Speichern_der_Person_gibt_Abbrechen()
        Dim antwort As MsgBoxResult
        StartTests.imHauptfenster(
            Sub(frm)
                Dim ja As Timer = jaAufFragen()
                Dim alle As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                frm.lstPersonen.SelectedItems.Clear()
                frm.lstPersonen.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = "Muster, Max").Selected = True
                GetType(FrmBestand).GetMethod("showPerson", alle).Invoke(frm, Nothing)
                frm.Controls.Find("txtPersonNummer", True)(0).Text = "1002"
                antwort = CType(GetType(FrmBestand).GetMethod("askPersonSavingOrCancel", alle).Invoke(frm, Nothing), MsgBoxResult)
                ja.Dispose()
            End Sub)

        Assert.Equal(MsgBoxResult.Cancel, antwort)
    End Sub

    ''' <summary>
    ''' Die geänderte Nummer des Mandanten, den der Start zeigt, steht nach dem Speichern gleich in der Mandantenliste.
    ''' </summary>
    <Fact>
    Public Sub Geaenderte_Nummer_steht_gleich_in_der_Mandantenliste()
        StartTests.imHauptfenster(
            Sub(frm)
                frm.Controls.Find("txt_mp_Mitglied", True)(0).Text = "3"
                BerechnungTests.klicke(frm, "btnMandantBearbeitenOk")
                Assert.Equal(1, anzahl(GlobalVars.hpr5Conn, "SELECT count(*) FROM Mandant WHERE Mitglied='3'"))
                Assert.Equal({"3"}, frm.lstMandanten.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            End Sub, True)
    End Sub

    ''' <summary>
    ''' Eine neu gespeicherte Person, deren Ja/Nein-Felder die Maske nicht setzt, und eine Spalte,
    ''' die die Aktualisierung einem alten Bestand hinzufügt, lesen sich als Nein.
    ''' </summary>
    <Fact>
    Public Sub JaNein_Felder_sind_nach_Speichern_und_Aktualisieren_Nein()
        Dim conn As clsConn = HPRDB.getAccessConn(bestand)
        Dim ds As New clsMultiDS("SELECT * FROM Person WHERE id=3", "Person", conn, False, Nothing, True)
        Dim neu As DataRow = ds.DataTable("Person").NewRow
        neu("id") = 3
        neu("MID") = 1
        neu("PersNr") = "1003"
        neu("Name") = "Neu, Anna"
        ds.DataTable("Person").Rows.Add(neu)
        ds.Update("Person")

        conn.CallSQL("ALTER TABLE Person DROP COLUMN altersgeld", True)
        Dim alt As New clsMultiDS("SELECT * FROM Person WHERE 1=2", "Person", conn, False, Nothing, True)
        StartModul.convertDBto129(conn, alt.DataTable("Person"))

        ds.Add("SELECT * FROM Person WHERE id=3", "Person", False, Nothing, True)
        Dim person As DataRow = ds.DataTable("Person").Rows(0)
        Assert.False(CBool(person("AbgangAusBv")))
        Assert.False(CBool(person("BeihilfeVJN")))
        Assert.False(CBool(person("altersgeld")))
        Assert.Equal(0, anzahl(conn, "SELECT count(*) FROM Person WHERE altersgeld IS NULL"))
    End Sub

    ''' <summary>
    ''' Die Übernahme eines anderen Bestands (impRG.importBestand) löscht nur die Mandanten; ihre
    ''' Personen und deren Daten gehen mit.
    ''' </summary>
    <Fact>
    Public Sub Mandant_loeschen_loescht_Personen_und_ihre_Daten()
        Dim conn As clsConn = HPRDB.getAccessConn(bestand)

        conn.CallSQL("DELETE FROM Mandant ", True)

        Assert.Equal(0, anzahl(conn, "SELECT count(*) FROM Person"))
        Assert.Equal(0, anzahl(conn, "SELECT count(*) FROM PersDyn"))
    End Sub

    ''' <summary>
    ''' Jubiläumsdaten der Person aus dem Raster: eine leere Zeile vor der gültigen, und nach einer Berechnung (die das Raster
    ''' schon übernimmt) werden Zeilen entfernt; gespeichert wird genau, was das Raster hält.
    ''' </summary>
    <Fact>
    Public Sub Jubilaeumsdaten_werden_gespeichert_wie_das_Raster_sie_hat()
        Dim conn As clsConn = HPRDB.getAccessConn(bestand)
        conn.CallSQL("INSERT INTO PersJub (PersId, Jahr, Betrag) VALUES (1, 2025, 500)", True)
        conn.CallSQL("INSERT INTO PersJub (PersId, Jahr, Betrag) VALUES (1, 2030, 800)", True)
        Dim ds As New clsMultiDS("SELECT * FROM PersJub WHERE PersId=1", "PersJub", conn, False, Nothing, True)
        Using grd As New DataGridView With {.ColumnCount = 4}
            grd.Rows.Add("", "", "", "")
            grd.Rows.Add("2035", "", "1000", "")
            frmBestandFunc.persJubToDataRow(ds.DataTable("PersJub"), 1, grd)
            ds.Update("PersJub")
            Assert.Equal(1, anzahl(conn, "SELECT count(*) FROM PersJub"))
            Assert.Equal(2035, anzahl(conn, "SELECT Jahr FROM PersJub"))

            grd.Rows.Clear()
            grd.Rows.Add("2035", "", "1000", "")
            grd.Rows.Add("2040", "", "1500", "")
            grd.Rows.Add("2045", "", "2000", "")
            frmBestandFunc.persJubToDataRow(ds.DataTable("PersJub"), 1, grd)
            grd.Rows.RemoveAt(2)
            grd.Rows.RemoveAt(0)
            frmBestandFunc.persJubToDataRow(ds.DataTable("PersJub"), 1, grd)
            ds.Update("PersJub")
        End Using
        Assert.Equal(1, anzahl(conn, "SELECT count(*) FROM PersJub"))
        Assert.Equal(2040, anzahl(conn, "SELECT Jahr FROM PersJub"))
    End Sub

    ''' <summary>
    ''' Der Vektor Sterbegeld nach Renteneintritt, wie das Fenster ihn rechnet und in die Dynamik der Person
    ''' zurückschreibt, behält die gespeicherte Wartezeit der Dynamik.
    ''' </summary>
    <Fact>
    Public Sub Sterbegeld_nach_Renteneintritt_behaelt_seine_Wartezeit_der_Dynamik()
        Dim wartezeit As Object = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                Dim ds As New clsMultiDS("SELECT * FROM PersDyn WHERE PersId=1", "PersDyn", GlobalVars.hpr5Conn, False, Nothing, True)
                ds.Add("SELECT * FROM PersVek WHERE PersId=1", "PersVek", False, Nothing, True)
                Dim dyn As DataRow = ds.DataTable("PersDyn").Rows(0)
                dyn("ArStgAnwDynArt") = "Individuell"
                dyn("ArStgDynWartezeit") = 2
                Dim tabelle As Object = ds.DataTable("PersDyn")
                Using vek As New frmVektor
                    vek.BerechneVektor(ds.DataTable("PersVek"), 1, tabelle, "ArSg", "01.04.1995", "100", #4/1/1995#, 65, #3/15/1970#, "Dynamik", "Aktive(r)", Nothing)
                End Using
                wartezeit = dyn("ArStgDynWartezeit")
            End Sub, True)
        Assert.Equal("2", wartezeit.ToString)
    End Sub

End Class
