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

End Class
