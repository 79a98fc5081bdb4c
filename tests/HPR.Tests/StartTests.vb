Imports System.Threading
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Der Start, wie My.Application ihn macht: die Standardinstanz von FrmBestand anlegen und zeigen. Er läuft aus dem Ausgabeordner
''' von HPR6 (Daten) mit dem Registrierungsschlüssel der Installation, ohne Lizenzschlüssel, also als Demo.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_zeigt_Mandanten_und_Personen_des_Beispielbestands()
        Dim mandanten, personen As List(Of String)
        imHauptfenster(
            Sub(frm)
                mandanten = frm.lstMandanten.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList
                personen = frm.lstPersonen.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList
            End Sub)

        Assert.Equal({"Beispiel GmbH"}, mandanten)
        Assert.Equal({"Muster, Max", "Beispiel, Erika"}, personen)
    End Sub

    ''' <summary>
    ''' Startet FrmBestand wie beim ersten Start und führt aktion aus, sobald die Listen gefüllt sind.
    ''' Mit meldungenBestaetigen schließt ein Zeitgeber jedes Meldungsfenster, wie ein Anwender mit OK, sonst hielte es an;
    ''' die Texte der Meldungen sind das Ergebnis.
    ''' </summary>
    Friend Shared Function imHauptfenster(ByVal aktion As Action(Of FrmBestand), Optional ByVal meldungenBestaetigen As Boolean = False) As List(Of String)
        Dim ausgabe As String = DatenbankTests.hpr6Ausgabe()
        ' Der Programmdatenordner wird beim ersten Start aus dem Ausgabeordner angelegt; ein Rest früherer Läufe fällt weg,
        ' auch die Verbindungen im Pool, die die alte Datei noch offen halten.
        Mono.Data.Sqlite.SqliteConnection.ClearAllPools()
        Dim programmDaten As String = Path.Combine(New DirectoryInfo(FileIO.SpecialDirectories.AllUsersApplicationData).Parent.FullName, "6.5")
        If Directory.Exists(programmDaten) Then Directory.Delete(programmDaten, True)
        ' Einstellungen und Verbindungen wie beim ersten Start (andere Tests öffnen Kopien der Datenbanken).
        HPR6.My.Settings.Reset()
        GlobalVars.DATA_MDB = ""
        GlobalVars.hpr5Conn = Nothing
        GlobalVars.hprhnConn = Nothing
        GlobalVars.hpr5db2Conn = Nothing
        systemTabellen.hpr5SystemConn = Nothing
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Qualelio Information GmbH\Pensionsrückstellung\Application").Close()

        Dim fehler As Exception = Nothing
        Dim texte As New List(Of String)
        ' Ein Meldungsfenster hielte den Start an: er läuft deshalb in einem eigenen Thread mit Zeitgrenze.
        Dim start As New Thread(
            Sub()
                Try
                    Environment.CurrentDirectory = ausgabe
                    Dim frm As FrmBestand = HPR6.My.MyProject.Forms.FrmBestand
                    Dim meldungen As New Windows.Forms.Timer With {.Interval = 200, .Enabled = meldungenBestaetigen}
                    AddHandler meldungen.Tick,
                        Sub()
                            For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                                If f.GetType.Name = "MessageBoxForm" Then texte.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f)))
                                f.Close()
                            Next
                        End Sub
                    frm.Show()
                    ' Die Listen füllt der Start nach dem Laden, über die Nachrichtenschleife.
                    Dim bis As Date = Now.AddMinutes(1)
                    Do
                        Application.DoEvents()
                        Thread.Sleep(50)
                    Loop Until frm.lstPersonen.Items.Count > 0 OrElse Now > bis
                    aktion(frm)
                    meldungen.Dispose()
                    frm.Dispose()
                Catch ex As Exception
                    fehler = ex
                End Try
            End Sub)
        start.IsBackground = True
        start.SetApartmentState(ApartmentState.STA)
        start.Start()

        Assert.True(start.Join(TimeSpan.FromMinutes(5)), "Der Start bleibt stehen (Meldungsfenster?)")
        Mono.Data.Sqlite.SqliteConnection.ClearAllPools()
        Assert.Null(fehler)
        Return texte
    End Function

End Class
