Imports System.Reflection
Imports HPR6

''' <summary>
''' Teile, die das Hauptfenster aus anderen Dateien bezieht: die Aktualisierungsprüfung liest
''' update.xml in die Klassen Version und Message (modUpdate), und LateBinding lädt den
''' CrystalReportsViewer so, wie ReportViewer es tut; dazu das Ziehen aus der Personenliste und die Freigabe eines Dialogs des
''' Hauptfensters nach dem Schließen, die E-Akte (Scannen und Archivieren, Seite löschen, Ansicht der gescannten Seite, neues Dokument nach Abbrechen, Datei öffnen) und die Personensuche in der Infoliste.
''' </summary>
Public Class HauptfensterTests

    Private Const privat As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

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

    ''' <summary>
    ''' Der Zeiger verlässt die Personenliste ohne gedrückte Taste: das beginnt kein Ziehen, das unter Mono bis zum nächsten
    ''' Klick bliebe und ihn schluckte. Ein Ziehen beginnt, wenn der Anwender eine Person mit gedrückter Taste zieht (ItemDrag).
    ''' </summary>
    <Fact>
    Public Sub Verlassen_der_Personenliste_beginnt_kein_Ziehen()
        Dim verlassen As New Threading.Thread(
            Sub()
                Using frm As New FrmBestand
                    ' Ziehen kann nur eine angelegte Liste.
                    If frm.lstPersonen.Handle <> IntPtr.Zero Then
                        GetType(Windows.Forms.Control).GetMethod("OnMouseLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.lstPersonen, {EventArgs.Empty})
                    End If
                End Using
            End Sub)
        verlassen.IsBackground = True
        verlassen.SetApartmentState(Threading.ApartmentState.STA)
        verlassen.Start()
        Assert.True(verlassen.Join(TimeSpan.FromSeconds(10)), "Das Verlassen der Liste beginnt ein Ziehen")
    End Sub

    ''' <summary>
    ''' Bestand › Ermittlung Zinsanteil Variante Vorjahr: nach dem Schließen ist der Dialog freigegeben. Sonst baut ihn unter
    ''' Mono der Finalizer-Thread ab, beim Beenden (GC.Collect im FormClosing) neben dem Schließen des Hauptfensters.
    ''' </summary>
    <Fact>
    Public Sub Zinsanteil_Dialog_ist_nach_dem_Schliessen_freigegeben()
        Dim dialog As Windows.Forms.Form = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                Dim schliessen As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
                AddHandler schliessen.Tick,
                    Sub()
                        For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.OfType(Of frmZinsausweis).ToList
                            dialog = f
                            f.Close()
                        Next
                    End Sub
                GetType(FrmBestand).GetMethod("mnuBerechnungZA_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
                schliessen.Dispose()
            End Sub)
        Assert.NotNull(dialog)
        Assert.True(dialog.IsDisposed)
    End Sub

    ''' <summary>
    ''' Mandant › E-Akte hinter der Lizenzprüfung (option_eakte, wie eine Lizenz mit el. Akte es setzt), Archivordner archiv.
    ''' Jeder Test ist ein neuer Programmstart: die E-Akte bindet Scanner und Felder neu an dieses Fenster.
    ''' </summary>
    Friend Shared Sub eakteOeffnen(frm As FrmBestand, archiv As String)
        For Each feld As String In {"dynamicDotNetTwain", "lblSeiten"}
            GetType(Eakte).GetField(feld, BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, Nothing)
        Next
        GlobalVars.option_eakte = True
        Produkt.bausteinBerechtigung("")
        frm.lstMandanten.Items(0).Selected = True
        GetType(FrmBestand).GetMethod("setBerechtigungen", privat).Invoke(frm, Nothing)
        Eakte.archiveWurzel = archiv
        BerechnungTests.klicke(frm, "mnuMandantEAkte")
    End Sub

    ''' <summary>E-Akte: eine Seite scannen und speichern: die Seite kommt als PDF in den Archivordner und als Zeile in elAkte.</summary>
    <Fact>
    Public Sub Eine_gescannte_Seite_wird_archiviert()
        Dim archiv As String = Path.Combine(Path.GetTempPath(), "hprea" & Guid.NewGuid.ToString("N"))
        Dim zeilen As DataTable = Nothing
        Dim meldung As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                eakteOeffnen(frm, archiv)
                BerechnungTests.klicke(frm, "tlEakteScannen")
                FensterSeitenTests.feld(frm, "txtEakteInhalt").Text = "Eine Seite"
                BerechnungTests.klicke(frm, "tlEakteSave")
                meldung = frm.StatusStripMeldung.Text
                zeilen = New clsMultiDS("SELECT Pfad, Datei FROM elAkte WHERE Inhalt='Eine Seite'", "t", GlobalVars.hpr5Conn, False, Nothing, True).DataTable("t")
                GlobalVars.option_eakte = False
            End Sub, True)

        Assert.Equal("elektronische Akte wurde gespeichert.", meldung)
        Assert.Equal(1, zeilen.Rows.Count)
        Assert.True(File.Exists((zeilen.Rows(0)("Pfad") & zeilen.Rows(0)("Datei")).Replace("\", "/")))
        Directory.Delete(archiv, True)
    End Sub

    ''' <summary>E-Akte: drei Seiten scannen, zur zweiten blättern, „Seite löschen“: zwei Seiten bleiben, die zweite wird gezeigt.</summary>
    <Fact>
    Public Sub Seite_loeschen_nimmt_die_gezeigte_Seite_heraus()
        Dim frei As Boolean
        Dim seite As String = "", seiten As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                eakteOeffnen(frm, Path.GetTempPath())
                For i As Integer = 1 To 3
                    BerechnungTests.klicke(frm, "tlEakteScannen")
                Next
                BerechnungTests.klicke(frm, "tlEakteNext")
                frei = CType(GetType(FrmBestand).GetProperty("tlEakteSeiteLoeschen", privat).GetValue(frm), Windows.Forms.ToolStripButton).Enabled
                BerechnungTests.klicke(frm, "tlEakteSeiteLoeschen")
                seite = frm.tbxCurrentImageIndex.Text
                seiten = frm.tbxTotalImageNum.Text
                GlobalVars.option_eakte = False
            End Sub)

        Assert.True(frei)
        Assert.Equal({"2", "2"}, {seite, seiten})
    End Sub

    ''' <summary>E-Akte: scannen, Abbrechen, scannen: der zweite Scan beginnt ein neues Dokument.</summary>
    <Fact>
    Public Sub Scan_nach_Abbrechen_beginnt_ein_neues_Dokument()
        Dim seiten As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                eakteOeffnen(frm, Path.GetTempPath())
                BerechnungTests.klicke(frm, "tlEakteScannen")
                BerechnungTests.klicke(frm, "tlEakteAbbrechen")
                BerechnungTests.klicke(frm, "tlEakteScannen")
                seiten = frm.tbxTotalImageNum.Text
                GlobalVars.option_eakte = False
            End Sub)

        Assert.Equal("1", seiten)
    End Sub

    ''' <summary>E-Akte: nach dem Scannen liegt die Ansicht der Seite unter den Feldern Datum, Inhalt und Datei und nimmt die freie Fläche der Seite ein.</summary>
    <Fact>
    Public Sub Gescannte_Seite_wird_unter_den_Feldern_gross_gezeigt()
        Dim ansicht As Drawing.Rectangle
        Dim flaeche As Drawing.Size
        Dim felderUnten As Integer
        StartTests.imHauptfenster(
            Sub(frm)
                eakteOeffnen(frm, Path.GetTempPath())
                BerechnungTests.klicke(frm, "tlEakteScannen")
                Dim scanner As Windows.Forms.Control = Eakte.getTwain()
                ansicht = scanner.Bounds
                flaeche = scanner.Parent.ClientSize
                felderUnten = FensterSeitenTests.feld(frm, "txtEakteDatei").Bottom
                GlobalVars.option_eakte = False
            End Sub)

        Assert.InRange(ansicht.Top, felderUnten, flaeche.Height \ 4)
        Assert.InRange(ansicht.Bottom, flaeche.Height * 3 \ 4, flaeche.Height)
        Assert.InRange(ansicht.Width, flaeche.Width \ 2, flaeche.Width)
    End Sub

    ''' <summary>
    ''' E-Akte › Datei öffnen, im Dialog den Pfad einer PDF eingeben und öffnen: keine Meldung, der Ordner der Datei ist für
    ''' den nächsten Dialog gemerkt, und der Inhalt lässt sich eingeben.
    ''' </summary>
    <Fact>
    Public Sub Datei_oeffnen_merkt_den_Ordner_der_Datei()
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "hprea" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(ordner)
        File.WriteAllText(Path.Combine(ordner, "brief.pdf"), "%PDF-1.4")
        Dim meldungen As New List(Of String)
        Dim gemerkt As String = ""
        Dim inhaltFrei As Boolean
        StartTests.imHauptfenster(
            Sub(frm)
                eakteOeffnen(frm, Path.GetTempPath())
                Dim anwender As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                AddHandler anwender.Tick,
                    Sub()
                        For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToList
                            If f.GetType.Name = "MessageBoxForm" Then
                                meldungen.Add(CStr(f.GetType.GetField("msgbox_text", privat).GetValue(f)))
                                f.Close()
                            Else
                                f.ActiveControl.Text = Path.Combine(ordner, "brief.pdf")
                                f.AcceptButton.PerformClick()
                            End If
                        Next
                    End Sub
                HPR6.My.Settings.initialDirEakte = Path.GetTempPath()
                BerechnungTests.klicke(frm, "tlEakteOpenFile")
                anwender.Dispose()
                gemerkt = HPR6.My.Settings.initialDirEakte
                inhaltFrei = FensterSeitenTests.feld(frm, "txtEakteInhalt").Enabled
                GlobalVars.option_eakte = False
            End Sub)

        Assert.Empty(meldungen)
        Assert.Equal(ordner, gemerkt)
        Assert.True(inhaltFrei)
        Directory.Delete(ordner, True)
    End Sub

    ''' <summary>Person › Suchen „Muster“, dann Person › „Suche: zur Liste“: die Infoliste zeigt den Treffer.</summary>
    <Fact>
    Public Sub Personensuche_fuehrt_zur_Liste_mit_dem_Treffer()
        Dim freigegeben As Boolean
        Dim seite As String = ""
        Dim treffer As List(Of String) = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                BerechnungTests.klicke(frm, "mnuPersonSuchen")
                FensterSeitenTests.feld(frm, "txtSuchenPerson").Text = "Muster"
                BerechnungTests.klicke(frm, "cmdSuchenPerson")
                BerechnungTests.klicke(frm, "mnuPerson")
                freigegeben = CType(GetType(FrmBestand).GetProperty("mnuPersonSuchenZurListe", privat).GetValue(frm), Windows.Forms.ToolStripMenuItem).Enabled
                BerechnungTests.klicke(frm, "mnuPersonSuchenZurListe")
                seite = frm.tabControl1.SelectedTab.Name
                treffer = frm.lstInfo.Items.Cast(Of Windows.Forms.ListViewItem).Select(Function(i) i.SubItems("Namen").Text).ToList
            End Sub, True)

        Assert.True(freigegeben)
        Assert.Equal("tabPageInfo", seite)
        Assert.Equal({"Muster, Max"}, treffer)
    End Sub

End Class
