Imports System.Globalization
Imports System.Threading
Imports HPR6

''' <summary>
''' Rules of PrAllg and PrConst that the screens, imports and calculations rest on. The program
''' works with German number and date formats, so the tests run under de-DE.
''' </summary>
Public Class PrAllgTests
    Implements IDisposable

    Private ReadOnly alteKultur As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = alteKultur
    End Sub

    <Fact>
    Public Sub BetragAusDerMaskeKommtAlsZahlInDieDatenbankUndZurueck()
        ' FrmBestand/frmATZ: numToText fills the field, screenToDb writes it back to a number column.
        Dim dt As New DataTable("Person")
        dt.Columns.Add("AufstockungsBetrag", GetType(Double))
        Dim dr As DataRow = dt.NewRow
        Dim text As String = PrAllg.numToText(1234.5, "JJ2J", 1)
        Assert.Equal("1.234,50", text)
        dr("AufstockungsBetrag") = PrAllg.screenToDb(text)
        Assert.Equal(1234.5, CDbl(dr("AufstockungsBetrag")))
        dr("AufstockungsBetrag") = PrAllg.screenToDb("   ")
        Assert.True(IsDBNull(dr("AufstockungsBetrag")))
        ' Wahrheitswerte gehen unverändert, Texte gekürzt in die Zeile
        Assert.Equal(True, PrAllg.screenToDb(True))
        Assert.Equal("Bayern", PrAllg.screenToDb(" Bayern "))
        Assert.True(IsDBNull(PrAllg.screenToDb(Nothing)))
    End Sub

    <Fact>
    Public Sub NumToTextFormate()
        Assert.Equal("1.500", PrAllg.numToText(1500, "JN2J", 1))
        Assert.Equal("1.500,5", PrAllg.numToText(1500.5, "JN2J", 1))
        Assert.Equal("12.346", PrAllg.numToText("12345,6", "JN", 1))
        Assert.Equal("", PrAllg.numToText(0, "JJ2N", 1))
        Assert.Equal("0,00", PrAllg.numToText(0, "JJ2J", 1))
        Assert.Equal("", PrAllg.numToText(DBNull.Value, "JJ2J", 1))
    End Sub

    <Fact>
    Public Sub IsDatumPrueftDieEingabe()
        ' An empty leaving date is allowed (FrmBestand, frmBestandFunc).
        Assert.True(PrAllg.isDatum(""))
        Assert.True(PrAllg.isDatum("15.03.1960"))
        Assert.False(PrAllg.isDatum("31.02.2020"))
        Assert.False(PrAllg.isDatum("01.01.1899"))
        Assert.False(PrAllg.isDatum(Date.MinValue))
        Assert.True(PrAllg.isDatum(New Date(2023, 12, 31)))
    End Sub

    <Fact>
    Public Sub BundeslaenderPassenZuDenRegelklassen()
        ' _modBundesland picks the rule class by these names; the classes report their index.
        Assert.Equal(18, PrConst.bundesLand.Length)
        Assert.Equal("Bund", PrConst.bundesLand(0))
        Assert.Equal("Sachsen", PrConst.bundesLand(13))
        Assert.Equal("", PrConst.bundesLand(14))
        Assert.Equal("Thüringen", PrConst.bundesLand(BundeslandIndex.Thueringen))
        Assert.Contains("Sachsen", PrConst.bundesLandOst)
        Assert.DoesNotContain("Bayern", PrConst.bundesLandOst)
    End Sub

    <Fact>
    Public Sub BesoldungsgruppenSindDieSpaltenDerBesoldungstabellen()
        ' systemTabellen.getBsgA reads the column named by the grade; bssBestand.BSG checks 1 to 31.
        Assert.Equal(31, UBound(PrConst.Tab_BSG))
        Assert.Equal("A04", PrConst.Tab_BSG(4))
        Assert.Equal("B01", PrConst.Tab_BSG(17))
        Assert.Equal("C04", PrConst.Tab_BSG(31))
    End Sub

    <Fact>
    Public Sub FeuerwehrAltersgrenzeBerlinNachLaufbahn()
        Assert.Equal(60, AltersgrenzeFeuerwehr.AGFberlin(PrConst.Tab_LBS(2)))
        Assert.Equal(61, AltersgrenzeFeuerwehr.AGFberlin(PrConst.Tab_LBS(6)))
        Assert.Equal(63, AltersgrenzeFeuerwehr.AGFberlin(PrConst.Tab_LBS(4)))
        Assert.Equal(0, AltersgrenzeFeuerwehr.AGFberlin(PrConst.Tab_LBS(0)))
    End Sub

End Class

''' <summary>
''' The calculation reads its mortality tables through vmb.lade_heubecktafeln1998 (vma,
''' BerechnungsAutomatisierung). The test makes a small Access file (a
''' SQLite file for the Jet replacement) in the format of the Richttafel tables. It sets the
''' connection in GlobalVars, so it runs in the collection "GlobalVars", not beside other tests
''' that set them.
''' </summary>
<Collection("GlobalVars")>
Public Class RichttafelTests
    Implements IDisposable

    Private ReadOnly datei As String = Path.Combine(Path.GetTempPath(), "rt" & Guid.NewGuid.ToString("N") & ".accdb")

    Public Sub New()
        Using con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & datei)
            con.Open()
            Using cmd As Mono.Data.Sqlite.SqliteCommand = con.CreateCommand()
                cmd.CommandText = "CREATE TABLE Demorichttafel (Jahr INT, qxaa DOUBLE, ix DOUBLE, qxi DOUBLE, qxg DOUBLE, qxr DOUBLE, yx DOUBLE, hx DOUBLE, qxw DOUBLE, " &
                                  "qyaa DOUBLE, iy DOUBLE, qyi DOUBLE, qyg DOUBLE, qyr DOUBLE, xy DOUBLE, hy DOUBLE, qyw DOUBLE, qz DOUBLE, id INTEGER PRIMARY KEY);" &
                                  "INSERT INTO Demorichttafel (Jahr, qxaa, ix, qxi, qxg, qxr, yx, hx, qxw, qyaa, iy, qyi, qyg, qyr, xy, hy, qyw, qz) VALUES " &
                                  "(19, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 0)," &
                                  "(65, 0.011, 0.002, 0.022, 0.012, 0.012, 62, 0.8, 0.009, 0.007, 0.001, 0.014, 0.008, 0.008, 68, 0.6, 0.013, 0);"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        PrConst.init()
        GlobalVars.hprhnConn = HPRDB.getAccessConn(datei)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalVars.hprhnConn = Nothing
        File.Delete(datei)
    End Sub

    <Fact>
    Public Sub DemotafelLiegtNachAlterUndGeschlechtBereit()
        vmb.lade_heubecktafeln1998("Demorichttafel")
        ' row = age - 20; columns 0 qxg, 1 qxi, 2 qxaa, 3 ix, 4 hx, 5 yx, 6 qxw (vmb.fn_lade_sterbetafeln)
        Assert.Equal(0.012, vmb.demotab1998(0, 45, 0), 6)
        Assert.Equal(0.022, vmb.demotab1998(0, 45, 1), 6)
        Assert.Equal(0.011, vmb.demotab1998(0, 45, 2), 6)
        Assert.Equal(62.0, vmb.demotab1998(0, 45, 5), 6)
        Assert.Equal(0.008, vmb.demotab1998(1, 45, 0), 6)
        Assert.Equal(68.0, vmb.demotab1998(1, 45, 5), 6)
        ' ages below 20 are not read, later ages up to 120 have their place
        Assert.Equal(0.0, vmb.demotab1998(0, 0, 0), 6)
        Assert.Equal(100, UBound(vmb.demotab1998, 2))
    End Sub

End Class
