Imports System.Reflection
Imports System.Windows.Forms
Imports HPR6
Imports UglyToad.PdfPig

''' <summary>
''' Das Gutachten eines Mandanten als PDF, wie „Gutachten erstellen“ es je Mandant für die elektronische Akte macht
''' (gutachten.archiviereEakteUndDrucke über ReportViewer.exportToPdf).
''' </summary>
Public Class GutachtenTests

    <Fact>
    Public Sub Gutachten_mit_FastReport_liest_den_Standardbestand_des_Programms()
        Dim ordner As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "hprgu" & Guid.NewGuid.ToString("N"))).FullName
        Dim pdf As String = Path.Combine(ordner, "guta.pdf")
        Dim meldungen = StartTests.imHauptfenster(
            Sub(frm)
                ' Die Vorlage nennt den Programmdatenordner von HPR6; der Testprozess hat seinen eigenen.
                Dim programm As Assembly = GetType(FrmBestand).Assembly
                Dim hpr6Daten As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    programm.GetCustomAttribute(Of AssemblyCompanyAttribute).Company, programm.GetCustomAttribute(Of AssemblyProductAttribute).Product, "6.5")
                Dim vorlage As String = Path.Combine(ordner, "Gutachten.frx")
                File.WriteAllText(vorlage, File.ReadAllText(Path.Combine(General.getProgramData(), "Reports", "Gutachten.frx")).Replace(hpr6Daten, General.getProgramData()))
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO PersErg (PersId, ErgStichtag, ErgTeilwertVorsorge, ErgBarwertVorsorge) VALUES (1, '2024-12-31 00:00:00', 41234.5, 52345.5)")
                HPR6.My.Settings.fr = True
                Try
                    Dim rv As New ReportViewer(HPR6.My.Application.Info.Version.ToString, "1.0.4", "1.0.9", GlobalVars.hpr5Conn.GetConnStr, GlobalVars.hpr5Conn)
                    rv.setGutachten(vorlage)
                    rv.exportToPdf(vorlage, "Mandant", 1, "Gutachten", pdf)
                    rv.dispose()
                Finally
                    HPR6.My.Settings.fr = False
                End Try
            End Sub, True)

        Using doc = PdfDocument.Open(pdf)
            Assert.Equal("Gutachten 1 Beispiel GmbH Musterweg 1 10115 Berlin PersNr Name Gruppe Stichtag Teilwert Barwert " &
                         "1002 Beispiel, Erika Rentner(in) 1001 Muster, Max Aktive(r) 31.12.2024 41234,5 52345,5",
                         String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text)))))
        End Using
        Assert.Empty(meldungen)
        Directory.Delete(ordner, True)
    End Sub

    ''' <summary>
    ''' Gutachten erstellen mit einer Vorlage, die es nicht gibt (el. Akte, FastReport): eine Fehlermeldung, nach Abbrechen
    ''' ist Schluss (sonst rief sich der Ablauf nach jeder Meldung mit denselben Werten wieder auf; ab der dritten Meldung
    ''' nimmt der Test ihm die Vorlage, damit er endet).
    ''' </summary>
    <Fact>
    Public Sub Gutachten_mit_fehlender_Vorlage_meldet_den_Fehler_einmal()
        Dim meldungen = StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.option_eakte = True
                HPR6.My.Settings.fr = True
                sysparFNC.setSysPar("GutaReport", Path.Combine(Path.GetTempPath(), "fehlt.frx"))
                Dim gesehen As New List(Of Form)
                Dim zaehler As New Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
                AddHandler zaehler.Tick,
                    Sub()
                        gesehen.AddRange(Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso Not gesehen.Contains(f)).ToList)
                        If gesehen.Count >= 3 Then sysparFNC.setSysPar("GutaReport", "")
                    End Sub
                Try
                    gutachten.archiviereEakteUndDrucke(1, "1", "", "Gutachten", True, Now, False)
                Finally
                    zaehler.Dispose()
                    HPR6.My.Settings.fr = False
                    GlobalVars.option_eakte = False
                End Try
            End Sub, True)

        Assert.Single(meldungen)
    End Sub

    ''' <summary>
    ''' Die Inhaltsangabe, nach der der Berichtsdialog archiviert (frmCrystalRp.btnArchive_Click): nach OK liest der Aufrufer
    ''' ok und den Text, und das Fenster darunter ist wieder bedienbar (unter Mono ließ Hide es gesperrt).
    ''' </summary>
    <Fact>
    Public Sub Inhaltsangabe_OK_gibt_das_Fenster_darunter_frei()
        StartTests.imHauptfenster(
            Sub(frm)
                Dim fInhalt As New frmInhalt
                AddHandler fInhalt.Shown,
                    Sub()
                        fInhalt.txtInhaltEAkte.Text = "Jahresbericht"
                        DirectCast(fInhalt.Controls("btnOk"), Windows.Forms.Button).PerformClick()
                    End Sub
                fInhalt.ShowDialog()
                Assert.Equal({"True", "Jahresbericht", "True"}, {CStr(fInhalt.ok), fInhalt.txtInhaltEAkte.Text, CStr(frm.Enabled)})
                fInhalt.Dispose()
            End Sub)
    End Sub

    ''' <summary>
    ''' Mandant › Drucken, Druckvorschau, Archivieren mit neuer Inhaltsangabe (hinter der Lizenzprüfung: option_eakte): die
    ''' Akte hat den Eintrag, und die Inhaltsangabe ist freigegeben (sonst gab Mono sie erst beim Beenden im Finalizer frei).
    ''' </summary>
    <Fact>
    Public Sub Archivieren_gibt_die_Inhaltsangabe_frei()
        Dim archiv As String = Path.Combine(Path.GetTempPath(), "hprar" & Guid.NewGuid.ToString("N"))
        Dim fInhalt As frmInhalt = Nothing
        Dim zeilen As Integer = archiviere(Sub(frm) BerechnungTests.klicke(frm, "toolDrucken"), archiv, fInhalt).Rows.Count

        Assert.Equal(1, zeilen)
        Assert.True(fInhalt.IsDisposed)
        Directory.Delete(archiv, True)
    End Sub

    ''' <summary>
    ''' Person › Person drucken, Druckvorschau, Archivieren: der Personenbericht mit der Person kommt in die Akte ihres
    ''' Mandanten, die PDF in dessen Archivordner (fill_report verwarf für die Kategorie Person den Mandanten, den das
    ''' Archivieren danach lesen wollte, und bekam dort die Person des Dialogs nicht).
    ''' </summary>
    <Fact>
    Public Sub Archivieren_legt_den_Personenbericht_beim_Mandanten_ab()
        Dim archiv As String = Path.Combine(Path.GetTempPath(), "hprar" & Guid.NewGuid.ToString("N"))
        Dim akte As DataTable = archiviere(
            Sub(frm)
                ' die erste Person gewählt wie mit einem Klick in der Personenliste
                frm.lstPersonen.Items(0).Selected = True
                GetType(FrmBestand).GetMethod("showPerson", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing)
                BerechnungTests.klicke(frm, "mnuPersonDrucken")
            End Sub, archiv, Nothing)

        Assert.Equal({"1"}, akte.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("mid"))))
        Using doc = PdfDocument.Open(CStr(akte.Rows(0)("Pfad")) & CStr(akte.Rows(0)("Datei")))
            Assert.Contains("1001 Muster, Max", String.Join(" ", doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text)))))
        End Using
        Directory.Delete(archiv, True)
    End Sub

    ''' <summary>
    ''' Zwei Mandanten gewählt (LetzteMandanten „1;2“), Mandant › Drucken, Druckvorschau: der Bericht steht im Dialog,
    ''' ohne Fehlermeldung (die Vorschau wandelte die Liste der Mandanten in eine Zahl und brach ab).
    ''' </summary>
    <Fact>
    Public Sub Druckvorschau_mit_mehreren_Mandanten()
        Dim bericht As Object = Nothing
        Dim meldungen As New List(Of String)
        StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO Mandant (id, Mitglied, MandantName) VALUES (2, '2', 'Zweite GmbH')")
                HPR6.My.Settings.LetzteMandanten = "1;2"
                Dim geklickt As Boolean = False
                Dim bediener As New Windows.Forms.Timer With {.Interval = 300, .Enabled = True}
                AddHandler bediener.Tick,
                    Sub()
                        Dim offen = Application.OpenForms.Cast(Of Form).ToList
                        Dim meldung = offen.FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
                        Dim rp = offen.OfType(Of frmCrystalRp).FirstOrDefault
                        If meldung IsNot Nothing Then
                            meldungen.Add(CStr(meldung.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(meldung)))
                            meldung.Close()
                        ElseIf rp IsNot Nothing AndAlso Not geklickt Then
                            geklickt = True
                            rp.BeginInvoke(New Action(
                                Sub()
                                    DirectCast(rp.Controls.Find("cmdVorschau", True)(0), Button).PerformClick()
                                    bericht = DirectCast(rp.Controls.Find("rptViewer", True)(0), CrystalDecisions.Windows.Forms.CrystalReportViewer).ReportSource
                                    rp.Close()
                                End Sub))
                        End If
                    End Sub
                BerechnungTests.klicke(frm, "toolDrucken")
                bediener.Dispose()
            End Sub)

        Assert.Empty(meldungen)
        Assert.NotNull(bericht)
    End Sub

    ''' <summary>
    ''' Öffnet den Berichtsdialog mit oeffnen (hinter der Lizenzprüfung: option_eakte), Druckvorschau, Archivieren mit
    ''' der Inhaltsangabe „Stammdaten“, OK; gibt die Einträge der Akte mit dieser Inhaltsangabe zurück.
    ''' </summary>
    Private Shared Function archiviere(oeffnen As Action(Of FrmBestand), archiv As String, ByRef fInhalt As frmInhalt) As DataTable
        Dim inhaltsangabe As frmInhalt = Nothing
        Dim akte As DataTable = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.option_eakte = True
                Produkt.bausteinBerechtigung("")
                Eakte.archiveWurzel = archiv
                Dim schritt As Integer = 0
                Dim bediener As New Windows.Forms.Timer With {.Interval = 300, .Enabled = True}
                AddHandler bediener.Tick,
                    Sub()
                        Dim offen = Application.OpenForms.Cast(Of Form).ToList
                        Dim inhalt = offen.OfType(Of frmInhalt).FirstOrDefault(Function(f) f.Visible)
                        Dim rp = offen.OfType(Of frmCrystalRp).FirstOrDefault
                        If inhalt IsNot Nothing Then
                            inhaltsangabe = inhalt
                            inhalt.txtInhaltEAkte.Text = "Stammdaten"
                            DirectCast(inhalt.Controls("btnOk"), Button).PerformClick()
                        ElseIf rp IsNot Nothing Then
                            schritt += 1
                            Select Case schritt
                                Case 1 : DirectCast(rp.Controls.Find("cmdVorschau", True)(0), Button).PerformClick()
                                Case 2 : rp.BeginInvoke(New Action(AddressOf DirectCast(rp.Controls.Find("cmdArchive", True)(0), Button).PerformClick))
                                Case Else : If inhaltsangabe IsNot Nothing Then rp.Close()
                            End Select
                        End If
                    End Sub
                oeffnen(frm)
                bediener.Dispose()
                akte = New clsMultiDS("SELECT * FROM elAkte WHERE Inhalt='Stammdaten'", "t", GlobalVars.hpr5Conn, False, Nothing, True).DataTable("t")
                GlobalVars.option_eakte = False
            End Sub)
        fInhalt = inhaltsangabe
        Return akte
    End Function

End Class
