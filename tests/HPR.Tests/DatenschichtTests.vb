Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Die Datenschicht unter Jobs des Hauptfensters (Start wie StartTests): den Verbindungspool, wenn eine offen liegen gebliebene Verbindung eingesammelt ist, und Massen-Änderungen, deren SELECT über
''' Person und PersDyn geht.
''' </summary>
Public Class DatenschichtTests
    Implements IDisposable

    Private ReadOnly ordner As String = Path.Combine(Path.GetTempPath(), "hpr6ds_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(ordner)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Mono.Data.Sqlite.SqliteConnection.ClearAllPools()
        Directory.Delete(ordner, True)
    End Sub

    ''' <summary>Eine data2.mdb von HPR 4 mit einer Tafel in den Spalten von Muster (Jahr … qz, id).</summary>
    Private Function data2() As String
        Dim datei As String = Path.Combine(ordner, "data2.mdb")
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & datei), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand()
            cn.Open()
            Dim werte As String = "qxaa, ix, qxi, qxg, qxr, yx, hx, qxw, qyaa, iy, qyi, qyg, qyr, xy, hy, qyw, qz"
            cmd.CommandText = "CREATE TABLE Tafel4 (Jahr INT, " & werte.Replace(",", " DOUBLE,") & " DOUBLE, id INTEGER PRIMARY KEY);" &
                "WITH RECURSIVE a(x) AS (SELECT 0 UNION ALL SELECT x + 1 FROM a WHERE x < 120) " &
                "INSERT INTO Tafel4 (Jahr, qxg, qyg) SELECT x, x / 1000.0, x / 2000.0 FROM a"
            cmd.ExecuteNonQuery()
        End Using
        Return datei
    End Function

    ''' <summary>
    ''' Eine Verbindung, die offen liegen bleibt (wie die Schemaverbindung des Richttafel-Imports), sammelt der GC ein;
    ''' das nächste Öffnen derselben Datei bekommt aus dem Pool keine schon geschlossene Datei-Verbindung (sonst
    ''' Absturz in sqlite3_create_function oder „Library used incorrectly“).
    ''' </summary>
    <Fact>
    Public Sub Liegengelassene_Verbindung_verdirbt_den_Pool_nicht()
        PrConst.init()
        Dim datei As String = data2()
        For i As Integer = 1 To 3
            liegenlassen(datei)
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Dim ds As New clsMultiDS("SELECT count(*) FROM Tafel4", "Tafel4", HPRDB.getAccessConn(datei), False, Nothing, False)
            Assert.Equal(121, CInt(ds.DataTable("Tafel4").Rows(0)(0)))
        Next
    End Sub

    Private Shared Sub liegenlassen(ByVal datei As String)
        Dim ds As New clsMultiDS("SELECT * FROM Tafel4", "Tafel4", HPRDB.getAccessConn(datei), False, Nothing, True)
    End Sub

    ''' <summary>
    ''' Bestand › Massen-Änderungen mit der Bedingung Personengruppe gleich Aktive(r): ArWert „+10“ (PersDyn) und
    ''' Bemerkungen (Person) in einem Lauf; das SELECT geht über Person INNER JOIN PersDyn, jede Spalte wird in ihre
    ''' Tabelle geschrieben, nur bei der aktiven Person. Die Edition über Standard setzt stufe wie die Lizenz.
    ''' </summary>
    <Fact>
    Public Sub Massenaenderung_schreibt_Leistungsfeld_und_Personenfeld_der_Aktiven()
        Dim meldung As String = ""
        Dim werte As New List(Of String)
        Try
            StartTests.imHauptfenster(
                Sub(frm)
                    GlobalVars.stufe = "Professional"
                    Dim menue As ToolStripMenuItem = DirectCast(frm.MainMenuStrip.Items("mnuBestand"), ToolStripMenuItem)
                    menue.ShowDropDown()
                    menue.DropDownItems("menBestandMassenAenderungen").PerformClick()
                    menue.HideDropDown()
                    Dim f As frmMassenAenderungen = Application.OpenForms.OfType(Of frmMassenAenderungen).First
                    f.grdConditions.Rows.Add("Personengruppe", "gleich", "Aktive(r)")
                    f.grdValues.Rows.Add("ArWert", "+10")
                    f.grdValues.Rows.Add("Bemerkungen", "geändert")
                    ' Die Rückfrage beantwortet ein Zeitgeber mit Ja.
                    Dim ja As New Timer With {.Interval = 200, .Enabled = True}
                    AddHandler ja.Tick,
                        Sub()
                            For Each m As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.GetType.Name = "MessageBoxForm").ToList
                                m.DialogResult = DialogResult.Yes
                            Next
                        End Sub
                    f.cmdAusfuehren.PerformClick()
                    ja.Dispose()
                    meldung = f.lblSuccess.Text
                    f.Close()
                    For Each sql As String In {"SELECT ArWert FROM PersDyn WHERE PersId=1", "SELECT ArWert FROM PersDyn WHERE PersId=2",
                                               "SELECT Bemerkungen FROM Person WHERE id=1", "SELECT Bemerkungen FROM Person WHERE id=2"}
                        werte.Add("" & GlobalVars.hpr5Conn.CallSQL(sql, True).ToString)
                    Next
                End Sub)
        Finally
            GlobalVars.stufe = "Standard"
        End Try

        Assert.Equal("1 Datensätze wurden erfolgreich geändert", meldung)
        Assert.Equal({"510", "800", "geändert", ""}, werte)
    End Sub

    ''' <summary>
    ''' Massen-Änderungen bieten die Felder, die FldInfo ausschließt, auch bei Person nicht an (id, MID, AendDatum).
    ''' </summary>
    <Fact>
    Public Sub Massenaenderung_bietet_ausgeschlossene_Personenfelder_nicht_an()
        Dim felder As New List(Of String)
        StartTests.imHauptfenster(
            Sub(frm)
                Dim f As New frmMassenAenderungen("")
                f.Show()
                felder.AddRange(f.colField.Items.Cast(Of Object).Select(Function(x) x.ToString))
                f.Close()
            End Sub)

        Assert.Contains("Bemerkungen", felder)
        Assert.Contains("ArWert", felder)
        Assert.DoesNotContain("MID", felder)
        Assert.DoesNotContain("AendDatum", felder)
    End Sub

    ''' <summary>
    ''' Bestand › Renten dynamisieren um 10 %: die Rente des Versorgungsempfängers der Beamtenversorgung steigt und er ist
    ''' geändert; die Hinterbliebenenrente der Witwe mit Versorgungsart Dynamik bleibt.
    ''' </summary>
    <Fact>
    Public Sub Rentendynamisierung_erhoeht_nur_Renten_der_Beamtenversorgung()
        Dim werte As New List(Of String)
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.hpr5Conn.CallSQL("UPDATE Person SET Versorgungsart='Beamtenversorgung', Personengruppe='Versorgungsempfänger' WHERE id=1")
                GlobalVars.hpr5Conn.CallSQL("UPDATE Person SET Personengruppe='Witwe(r)' WHERE id=2")
                Using f As New frmRentenDynamisierung
                    f.Show()
                    f.txtDynamik.Text = "10"
                    f.cmdStart.PerformClick()
                End Using
                For Each sql As String In {"SELECT ArWert FROM PersDyn WHERE PersId=1", "SELECT HrWert FROM PersDyn WHERE PersId=2",
                                           "SELECT Status FROM Person WHERE id=1", "SELECT Status FROM Person WHERE id=2"}
                    werte.Add("" & GlobalVars.hpr5Conn.CallSQL(sql, True).ToString)
                Next
            End Sub, True)

        Assert.Empty(meldungen)
        Assert.Equal({"550", "60", "Geändert", ""}, werte)
    End Sub

    ''' <summary>
    ''' Die Historie einer Person (Speichern archiviert, Zurückrollen spielt den Stand wieder ein): Werte mit Komma, der
    ''' Name „Muster, Max“ und eine Rente von 1234,5 (de-DE), kommen ganz zurück und stehen so in der Anzeige der Unterschiede.
    ''' </summary>
    <Fact>
    Public Sub Historie_rollt_Werte_mit_Komma_ganz_zurueck()
        Dim werte As New List(Of String)
        Dim unterschiede As Dictionary(Of String, String) = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                GlobalVars.hpr5Conn.CallSQL("UPDATE PersDyn SET ArWert=1234.5 WHERE PersId=1")
                Historie.archivierePersonendaten(1)
                GlobalVars.hpr5Conn.CallSQL("UPDATE PersDyn SET ArWert=99 WHERE PersId=1")
                GlobalVars.hpr5Conn.CallSQL("UPDATE Person SET Name='Neu, Name' WHERE id=1")
                unterschiede = Historie.unterschiedeAnzeigen(1)(1)
                Historie.zurueckrollen(1, 1)
                For Each sql As String In {"SELECT Name FROM Person WHERE id=1", "SELECT ArWert FROM PersDyn WHERE PersId=1"}
                    werte.Add(CStr(GlobalVars.hpr5Conn.CallSQL(sql, True)))
                Next
            End Sub)

        Assert.Equal("Muster, Max", unterschiede("Person.Name"))
        Assert.Equal("1234,5", unterschiede("PersDyn.ArWert"))
        Assert.Equal({"Muster, Max", "1234,5"}, werte)
    End Sub
End Class
