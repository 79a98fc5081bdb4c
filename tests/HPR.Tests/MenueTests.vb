Imports System.Reflection
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Menüs des Hauptfensters, wie der Code sie liest: der Druckcode (ReportViewer.addToKategorie*) geht die Einträge
''' von mnuDrucken als Menüpunkte durch und hängt die Berichte unter den Punkt mit dem Namen der Kategorie,
''' disableMenustrip und ScreenWait lassen den obersten Punkt "mnuHilfe" frei, hideVariante blendet mit
''' menUebertragung die Übertragung aus, und jub.openContextMenuGrdErgebnis nimmt Eintrag i + 2 des Kontextmenüs
''' von grdErgebnis für Spalte i.
''' </summary>
Public Class MenueTests

    <Fact>
    Public Sub Menues_stehen_wo_der_Code_sie_sucht()
        Dim vorher As FrmBestand = frmBestandFunc.globFrmBestand
        Using frm As New FrmBestand()
            Dim kategorien As List(Of ToolStripItem) = frm.mnuDrucken.DropDownItems.Cast(Of ToolStripItem).ToList
            Assert.All(kategorien, Sub(eintrag) Assert.IsType(Of ToolStripMenuItem)(eintrag))
            Assert.Equal({"Bestand", "Mandant", "Person"}, kategorien.Select(Function(eintrag) eintrag.Text))

            Assert.Same(frm.MenuStrip1, frm.mnuHilfe.Owner)
            Assert.Equal("mnuHilfe", frm.mnuHilfe.Name)
            Assert.Same(frm.mnuHilfe, frm.mnuInfo.OwnerItem)
            For Each eintrag As ToolStripMenuItem In {frm.menSend, frm.menReceive, frm.menStartAutomation, frm.menParameter, frm.menBenutzerverwaltung, frm.menStatistics}
                Assert.Same(frm.menUebertragung, eintrag.OwnerItem)
            Next
        End Using
        frmBestandFunc.globFrmBestand = vorher
    End Sub

    <Fact>
    Public Sub Spaltenmenue_des_Ergebnisrasters_schaltet_jede_Spalte()
        Dim vorher As FrmBestand = frmBestandFunc.globFrmBestand
        Using frm As New FrmBestand()
            Dim grd As DataGridView = GetType(FrmBestand).GetProperty("grdErgebnis", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
            frmBestandFunc.ergebnis_HeadPaint({}, grd)
            jub.openContextMenuGrdErgebnis(grd.ContextMenuStrip, grd)
            For i As Integer = 0 To grd.ColumnCount - 1
                Dim eintrag As ToolStripMenuItem = grd.ContextMenuStrip.Items(i + 2)
                Assert.Equal(grd.Columns(i).HeaderText, eintrag.Text)
                Assert.Equal(grd.Columns(i).Visible, eintrag.Checked)
            Next
        End Using
        frmBestandFunc.globFrmBestand = vorher
    End Sub

    ''' <summary>
    ''' Das Menü Mandant gibt „Berechnung: zur Liste“ beim Öffnen den Stand der Infoliste (listenstatus), wie die Menüs
    ''' Bestand und Person: frei nach Mandant berechnen, gesperrt nach einer Personensuche.
    ''' </summary>
    <Fact>
    Public Sub Mandantmenue_gibt_zur_Liste_den_Stand_der_Infoliste()
        Dim vorher As FrmBestand = frmBestandFunc.globFrmBestand
        Using frm As New FrmBestand()
            Dim zurListe As ToolStripItem = frm.mnuMandant.DropDownItems("mnuMandantBerechnZurListe")
            For Each stand As String In {"mandantberechnen", "personsuchen"}
                frm.listenstatus = stand
                frm.mnuMandant.ShowDropDown()
                Assert.Equal(stand = "mandantberechnen", zurListe.Enabled)
                frm.mnuMandant.HideDropDown()
            Next
        End Using
        frmBestandFunc.globFrmBestand = vorher
    End Sub

End Class
