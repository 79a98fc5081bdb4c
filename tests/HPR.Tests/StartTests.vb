Imports System.Threading
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Der Start, wie My.Application ihn macht: die Standardinstanz von FrmBestand anlegen und zeigen. Er läuft aus dem Ausgabeordner
''' von HPR6 (Daten) mit dem Registrierungsschlüssel der Installation, ohne Lizenzschlüssel, also als Demo.
''' </summary>
Public Class StartTests

    Friend Shared Sub wieBeimErstenStart()
        ' Der Programmdatenordner wird beim ersten Start aus dem Ausgabeordner angelegt; ein Rest früherer Läufe fällt weg.
        Dim programmDaten As String = Path.Combine(New DirectoryInfo(FileIO.SpecialDirectories.AllUsersApplicationData).Parent.FullName, "6.5")
        ' Verbindungen eines früheren Starts im Pool hielten die gelöschten Dateien.
        Mono.Data.Sqlite.SqliteConnection.ClearAllPools()
        If Directory.Exists(programmDaten) Then Directory.Delete(programmDaten, True)
        ' Einstellungen und Verbindungen wie beim ersten Start (andere Tests öffnen Kopien der Datenbanken).
        HPR6.My.Settings.Reset()
        GlobalVars.DATA_MDB = ""
        GlobalVars.hpr5Conn = Nothing
        GlobalVars.hprhnConn = Nothing
        GlobalVars.hpr5db2Conn = Nothing
        systemTabellen.hpr5SystemConn = Nothing
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Qualelio Information GmbH\Pensionsrückstellung\Application").Close()
    End Sub

    <Fact>
    Public Sub Start_zeigt_Mandanten_und_Personen_des_Beispielbestands()
        Dim ausgabe As String = DatenbankTests.hpr6Ausgabe()
        wieBeimErstenStart()

        Dim mandanten, personen As List(Of String)
        Dim fehler As Exception = Nothing
        ' Ein Meldungsfenster hielte den Start an: er läuft deshalb in einem eigenen Thread mit Zeitgrenze.
        Dim start As New Thread(
            Sub()
                Try
                    Environment.CurrentDirectory = ausgabe
                    Dim frm As FrmBestand = HPR6.My.MyProject.Forms.FrmBestand
                    frm.Show()
                    ' Die Listen füllt der Start nach dem Laden, über die Nachrichtenschleife.
                    Dim bis As Date = Now.AddMinutes(1)
                    Do
                        Application.DoEvents()
                        Thread.Sleep(50)
                    Loop Until frm.lstPersonen.Items.Count > 0 OrElse Now > bis
                    mandanten = frm.lstMandanten.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList
                    personen = frm.lstPersonen.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList
                    frm.Dispose()
                Catch ex As Exception
                    fehler = ex
                End Try
            End Sub)
        start.IsBackground = True
        start.SetApartmentState(ApartmentState.STA)
        start.Start()

        Assert.True(start.Join(TimeSpan.FromMinutes(3)), "Der Start bleibt stehen (Meldungsfenster?)")
        Assert.Null(fehler)
        Assert.Equal({"Beispiel GmbH"}, mandanten)
        Assert.Equal({"Muster, Max", "Beispiel, Erika"}, personen)
    End Sub

End Class
