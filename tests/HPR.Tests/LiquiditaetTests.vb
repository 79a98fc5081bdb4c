Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Wahrscheinliche Verpflichtungen (Seite Liquidität) und die F1-Hilfe im Hauptfenster, auf dem Beispielbestand eines ersten
''' Starts. Die Liquidität steht hinter der Lizenzprüfung: der Test setzt, was eine Lizenz mit diesem Baustein und den
''' Richttafeln 2018 G setzt.
''' </summary>
Public Class LiquiditaetTests

    Private Const alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>Wählt die Person und klickt Person › Berechnen; Ergebnis: die Seite Liquidität je Alter (AR, IR, HR, Jubiläum).</summary>
    Private Shared Function berechne(frm As FrmBestand, name As String) As Dictionary(Of Integer, Double())
        frm.lstPersonen.SelectedItems.Clear()
        frm.lstPersonen.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = name).Selected = True
        GetType(FrmBestand).GetMethod("showPerson", alle).Invoke(frm, Nothing)
        Dim menue As Object = GetType(FrmBestand).GetProperty("mnuPersonBerechnen", alle).GetValue(frm)
        menue.GetType.GetMethod("OnClick", alle).Invoke(menue, {EventArgs.Empty})
        Dim zahl = Function(c As DataGridViewCell) If("" & c.Value = "", 0, Double.Parse(c.Value, NumberStyles.Number))
        Return frm.grdLiquiditaet.Rows.Cast(Of DataGridViewRow).ToDictionary(
            Function(r) CInt(Double.Parse(r.Cells(1).Value)), Function(r) {zahl(r.Cells(3)), zahl(r.Cells(4)), zahl(r.Cells(5)), zahl(r.Cells(6))})
    End Function

    ''' <summary>
    ''' Max (AR und IR 500 im Monat, Rente mit 65, Stichtag 2024 mit 54 Jahren) bekommt nach 65 die Altersrente mal der
    ''' Wahrscheinlichkeit, sie zu erleben, davor die Invalidenrente nur gewichtet, das Jubiläum (35 Jahre 2030) mal der
    ''' Überlebenswahrscheinlichkeit. Vorher lief dieselbe Sitzung mit der Demorichttafel: der Wechsel der Tafel gilt.
    ''' </summary>
    <Fact>
    Public Sub Liquiditaet_gewichtet_Zahlungen_mit_den_Wahrscheinlichkeiten_der_Richttafel()
        Dim liq As Dictionary(Of Integer, Double()) = Nothing
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & GlobalVars.DATA_MDB), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand
                    cn.Open()
                    cmd.CommandText = "INSERT INTO PersJub (PersId, Jahr, Betrag) VALUES (1, 35, 2000)"
                    cmd.ExecuteNonQuery()
                End Using
                GlobalVars.glob_liquiditaet = True
                GlobalVars.glob_Jubilaeum = True
                Try
                    berechne(frm, "Muster, Max")
                    GlobalVars.isDemoLizenz = False
                    GlobalVars.globRT2018G = True
                    PrConst.defaultRichttafel = "Heubeck2018G"
                    liq = berechne(frm, "Muster, Max")
                Finally
                    GlobalVars.glob_liquiditaet = False
                    GlobalVars.glob_Jubilaeum = False
                    GlobalVars.isDemoLizenz = True
                    GlobalVars.globRT2018G = False
                    PrConst.defaultRichttafel = "Demorichttafel"
                End Try
            End Sub, True)

        Assert.DoesNotContain(meldungen, Function(m) m.Contains("Fehler"))
        Assert.InRange(liq(65)(0), 0.8 * 6000, 0.95 * 6000)
        Assert.True(liq(67)(0) < liq(66)(0) AndAlso liq(66)(0) < liq(65)(0))
        Assert.Equal(0, liq(64)(0))
        ' Invalidisierung 0,2 % im Jahr (Platzhaltertafel): je Jahr kommen etwa 12 hinzu, ab 65 keine Invalidenrente.
        Assert.InRange(liq(56)(1), 10, 14)
        Assert.InRange(liq(64)(1), 80, 120)
        Assert.Equal(0, liq(65)(1))
        Assert.InRange(liq(61)(3), 0.9 * 2000, 2000)
    End Sub

    ''' <summary>
    ''' Hilfe › Suchen in der Hilfe und F1 in einem Steuerelement des Hauptfensters öffnen den Hilfebetrachter
    ''' (MONO_HELP_VIEWER) mit der Hilfedatei im Programmdatenordner; die Installationsprüfung findet sie.
    ''' </summary>
    <Fact>
    Public Sub Suchen_in_der_Hilfe_und_F1_oeffnen_die_Hilfedatei()
        Dim datei As String = ""
        Dim pruefung As String = Nothing
        Dim aufrufe As New List(Of String)
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", "xchm")
        StartTests.imHauptfenster(
            Sub(frm)
                datei = Path.Combine(General.getProgramData(), "HPR 6.chm")
                pruefung = modInstallationCheck.checkContextHelp()
                ' F1 kommt als Tastennachricht an das Steuerelement mit dem Fokus (hier die Personenliste)
                Dim f1 As New Windows.Forms.Message With {.HWnd = frm.lstPersonen.Handle, .Msg = &H100, .WParam = CType(Keys.F1, IntPtr)}
                For Each hilfe As Action In {Sub() frm.SuchenInDerHilfeToolStripMenuItem.PerformClick(),
                                            Sub() GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.lstPersonen, {f1})}
                    Dim vorher As Integer() = Process.GetProcessesByName("xchm").Select(Function(p) p.Id).ToArray
                    Dim aufruf As String = ""
                    hilfe()
                    Dim bis As Date = Now.AddSeconds(20)
                    Do Until aufruf <> "" OrElse Now > bis
                        Threading.Thread.Sleep(200)
                        For Each p As Process In Process.GetProcessesByName("xchm").Where(Function(x) Not vorher.Contains(x.Id))
                            aufruf = File.ReadAllText("/proc/" & p.Id & "/cmdline").Replace(vbNullChar, " ")
                            p.Kill()
                        Next
                    Loop
                    aufrufe.Add(aufruf)
                Next
            End Sub)

        Assert.Equal(2, aufrufe.Count)
        Assert.All(aufrufe, Sub(a) Assert.Contains(datei, a))
        Assert.Equal("ITSF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(datei), 0, 4))
        Assert.Equal("", pruefung)
    End Sub

End Class
