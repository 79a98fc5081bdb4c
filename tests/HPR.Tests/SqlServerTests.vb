Imports HPR6

''' <summary>
''' SQL-Server-Bestände über den Ersatz des SQL Servers (stubs/SqlClient): Anmeldung mit der Windows-Anmeldung
''' dessen, der die Instanz eingerichtet hat (sysadmin), wie frmLogin sie baut. Jeder Test legt seine eigene
''' Datenbank an und löscht sie wieder.
''' </summary>
Public Class SqlServerTests
    Implements IDisposable

    Private ReadOnly db As String = "HPRTest_" & Guid.NewGuid.ToString("N").Substring(0, 8)
    Private ReadOnly master As clsConn = verbindung("master")
    Private ReadOnly conn As clsConn

    Public Sub New()
        PrConst.init()
        Assert.Null(master.CallSQL("CREATE DATABASE [" & db & "]", True))
        conn = verbindung(db)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        master.CallSQL("DROP DATABASE [" & db & "]", True)
    End Sub

    Private Function verbindung(name As String, Optional user As String = "", Optional pwd As String = "") As clsConn
        Dim login As New clsLogin(user, pwd, "localhost", name, providerFactory.AdoNetProvider.SQLClient, If(user = "", "W", "S"))
        Dim c As clsConn = login.GetConn
        c.Provider = providerFactory.AdoNetProvider.SQLClient
        c.SetConn(login.GetConnStr)
        Return c
    End Function

    ''' <summary>Die Datendefinition in Stapeln, wie doNewDatabase sie bis zu jeder Zeile GO sendet.</summary>
    Private Sub datendefinition()
        Dim sb As New Text.StringBuilder
        For Each zeile As String In File.ReadAllLines(Path.Combine(DatenbankTests.hpr6Ausgabe(), "HPRSQLServer.sql"))
            If zeile.Trim.ToUpper = "GO" Then
                Assert.Null(conn.CallSQL(sb.ToString, True, True))
                sb.Clear()
            Else
                sb.AppendLine(zeile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Datendefinition und DBInfo (checkSQLDatabase), ein Bestand mit Stichtag (das INSERT aus frmSQLBestand.FIXBestand:
    ''' der Server macht aus dem Text ein Datum), der zuletzt geöffnete Bestand in DBInfo, Personennummern aus x_nextval,
    ''' die Datenbank in der Liste der HPR-Datenbanken, bis sie gelöscht ist.
    ''' </summary>
    <Fact>
    Public Sub NeueDatenbank_Bestand_Personennummern_Loeschen()
        Assert.NotEqual(serverTyp.ACCESS, conn.server)
        datendefinition()
        GlobalVars.hpr5Conn = conn
        sqlServer.checkSQLDatabase()

        conn.CallSQL("INSERT INTO SQLBestand (Bestand,stichtag,stichtagText)VALUES('unbenannt','31.12.2025','31.12.2025')", True, False)
        Assert.Equal(#12/31/2025#, conn.CallSQL("SELECT stichtag FROM SQLBestand WHERE bestand='unbenannt' AND Stichtagtext='31.12.2025'", True))
        DBInfo.init(conn)
        DBInfo.saveSQLBestand(1)
        DBInfo.saveSQLBestand(1)
        DBInfo.init(conn)
        Assert.Equal(1L, DBInfo.getSQLBestand())
        Dim ds As New clsMultiDS("SELECT * FROM Person WHERE 1=2", "Person", conn)
        Assert.Equal(1L, ds.GetNextSequence("Person"))
        Assert.Equal(2L, ds.GetNextSequence("Person"))

        Assert.Contains(db, sqlServer.GetDatabaseList(master))
        Assert.Null(master.CallSQL("DROP DATABASE [" & db & "]", True))
        Assert.DoesNotContain(db, sqlServer.GetDatabaseList(master))
    End Sub

    ''' <summary>Ein 64-Bit-Prozess (ohne Jet 4.0, FrmBestand_Load) meldet sich wie frmLogin am SQL Server an.</summary>
    <Fact>
    Public Sub Anmeldung_im_64_Bit_Prozess()
        Dim vorher As Boolean = PrConst.is64Bit
        PrConst.is64Bit = True
        Try
            Assert.Equal(1L, verbindung(db).CallSQL("select 1", True))
        Finally
            PrConst.is64Bit = vorher
        End Try
    End Sub

    ''' <summary>BACKUP wie backupSQLDB, eine Zeile ändern, restoreMSSQLDB bringt sie zurück.</summary>
    <Fact>
    Public Sub Sichern_Aendern_Wiederherstellen()
        Dim datei As String = Path.Combine(Path.GetTempPath(), db & ".bak")
        conn.CallSQL("CREATE TABLE Mandant (id int IDENTITY(1,1) NOT NULL PRIMARY KEY, MandantName varchar(255))", True)
        conn.CallSQL("INSERT INTO Mandant (MandantName) VALUES ('vorher')", True)
        Assert.Null(conn.CallSQL("BACKUP DATABASE [" & db & "] TO DISK = '" & datei & "' WITH FORMAT, MEDIANAME = '" & datei & "', NAME = 'Full Backup of " & db & "';", True))
        conn.CallSQL("UPDATE Mandant SET MandantName='nachher'", True)

        GlobalVars.hpr5Conn = conn
        Assert.Null(sqlServer.restoreMSSQLDB(datei, db))
        Assert.Equal("vorher", conn.CallSQL("SELECT MandantName FROM Mandant", True))
        File.Delete(datei)
    End Sub

    ''' <summary>
    ''' Neuer Benutzer wie addUser, Datenbankrolle wie saveBVSqlServer, Anmeldung mit seinem Kennwort, Kennwortwechsel
    ''' wie saveKennwortVerwaltung (mit falschem altem Kennwort abgelehnt).
    ''' </summary>
    <Fact>
    Public Sub Benutzer_Rolle_Anmeldung_Kennwort()
        Dim name As String = "U" & db
        Assert.Null(conn.CallSQL("CREATE LOGIN [" & name & "] WITH PASSWORD='alt'", True))
        Assert.Null(conn.CallSQL("CREATE USER [" & name & "] FOR LOGIN [" & name & "] WITH DEFAULT_SCHEMA=[" & name & "] ", True))
        Dim spParam(1, 3) As Object
        spParam(0, 0) = "@membername" : spParam(0, 1) = name : spParam(0, 2) = SqlDbType.VarChar
        spParam(1, 0) = "@rolename " : spParam(1, 1) = "db_datareader" : spParam(1, 2) = SqlDbType.VarChar
        Assert.Null(conn.CallSP("sp_addrolemember", spParam))
        Assert.Equal(1L, conn.CallSQL("select IS_ROLEMEMBER ('db_datareader','" & name & "')", True))
        Assert.Equal(0L, conn.CallSQL("select IS_ROLEMEMBER ('db_owner','" & name & "')", True))
        Dim hilfe As DataTable = New clsMultiDS("sp_helpuser", "sp_helpuser", conn, True).DataTable("sp_helpuser")
        Assert.Contains(hilfe.Rows.Cast(Of DataRow), Function(r) CStr(r("UserName")) = name AndAlso CStr(r("RoleName")) = "db_datareader")

        Dim benutzer As clsConn = verbindung(db, name, "alt")
        Assert.Equal(name, benutzer.CallSQL("select suser_name()", True))
        Assert.Equal("SqlException", TypeName(verbindung(db, name, "falsch").CallSQL("select 1", True)))
        Assert.Equal("SqlException", TypeName(benutzer.CallSQL("ALTER LOGIN [" & name & "] WITH  PASSWORD = 'neu' OLD_PASSWORD = 'falsch';", True)))
        Assert.Null(benutzer.CallSQL("ALTER LOGIN [" & name & "] WITH  PASSWORD = 'neu' OLD_PASSWORD = 'alt';", True))
        Assert.Equal(1L, verbindung(db, name, "neu").CallSQL("select 1", True))
    End Sub

    ''' <summary>
    ''' Ohne geladene Syspar schreibt setSysPar im Bestand ohne Namen (SQLBestand -1) dessen Zeile (SQLBestand NULL);
    ''' die gleichnamige Zeile eines benannten Bestands bleibt.
    ''' </summary>
    <Fact>
    Public Sub Syspar_im_Bestand_ohne_Namen_laesst_benannten_Bestand()
        datendefinition()
        conn.CallSQL("INSERT INTO syspar (Code, Wert, SQLBestand) VALUES ('Stichtag', '31.12.2024', 1)", True)
        Dim geladen As DataTable = sysparFNC.dtSysPar
        Try
            GlobalVars.hpr5Conn = conn
            sqlServer.SQLBestand = -1
            sysparFNC.dtSysPar = Nothing
            sysparFNC.setSysPar("Stichtag", "31.12.2025")
        Finally
            sysparFNC.dtSysPar = geladen
        End Try
        Assert.Equal("31.12.2024", conn.CallSQL("SELECT Wert FROM syspar WHERE Code='Stichtag' AND SQLBestand=1", True))
        Assert.Equal("31.12.2025", conn.CallSQL("SELECT Wert FROM syspar WHERE Code='Stichtag' AND SQLBestand IS NULL", True))
    End Sub

    ''' <summary>
    ''' Neue Datenbank: im Bestand ohne Namen (SQLBestand NULL) weist der Server die Nummer eines anderen Mandanten
    ''' ab (mandantSaveChanges meldet sie als vergeben, nichts wird geschrieben); zwei benannte Bestände dürfen dieselbe
    ''' Nummer haben.
    ''' </summary>
    <Fact>
    Public Sub Mandantennummer_im_Bestand_ohne_Namen_nur_einmal()
        datendefinition()
        GlobalVars.hpr5Conn = conn
        conn.CallSQL("INSERT INTO Mandant (Mitglied, MandantName) VALUES ('1', 'Erster')", True)
        conn.CallSQL("INSERT INTO Mandant (Mitglied, MandantName) VALUES ('2', 'Zweiter')", True)
        Assert.Null(conn.CallSQL("INSERT INTO Mandant (Mitglied, MandantName, SQLBestand) VALUES ('1', 'A', 1)", True))
        Assert.Null(conn.CallSQL("INSERT INTO Mandant (Mitglied, MandantName, SQLBestand) VALUES ('1', 'B', 2)", True))

        Dim meldung As Object
        ' nach Datenbank anlegen ist der Bestand ohne Namen offen
        sqlServer.SQLBestand = -1
        Using frm As New FrmBestand
            frm.Controls.Find("txt_mp_MandantId", True)(0).Text = CStr(conn.CallSQL("SELECT id FROM Mandant WHERE Mitglied='2'", True))
            frm.Controls.Find("txt_mp_Mitglied", True)(0).Text = "1"
            frm.Controls.Find("txt_mp_Name", True)(0).Text = "Zweiter"
            meldung = GetType(FrmBestand).GetMethod("mandantSaveChanges", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, Nothing)
        End Using
        Assert.Equal("Mandantennummer bereits vergeben", meldung)
        Assert.Equal(1L, conn.CallSQL("SELECT count(*) FROM Mandant WHERE Mitglied='1' AND SQLBestand IS NULL", True))
    End Sub

    ''' <summary>
    ''' Neue Datenbank ohne benannten Bestand (SQLBestand -1): SQL-Server › Daten aus Access übernehmen (alle) aus einer
    ''' Kopie des Beispielbestands; der Mandant gehört zum Bestand ohne Namen (SQLBestand NULL) und steht in der Liste.
    ''' </summary>
    <Fact>
    Public Sub Uebernahme_aus_Access_in_den_Bestand_ohne_Namen()
        datendefinition()
        Dim quelle As String = Path.Combine(Path.GetTempPath(), db & ".hpr")
        File.Copy(Path.Combine(DatenbankTests.hpr6Ausgabe(), "Daten", "bestand.hpr"), quelle)
        Dim mandanten As New List(Of String)
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                ' hinter der Lizenz: der Schalter, den die Lizenzprüfung setzt
                GlobalVars.glob_SQLSERVER = True
                Try
                    GlobalVars.hpr5Conn = conn
                    sqlServer.SQLBestand = -1
                    CType(frm.MenuStrip1.Items("mnuSQLServer"), Windows.Forms.ToolStripMenuItem).DropDownItems("mnuSQLDatenAusACC").PerformClick()
                    frm.txtImpRGDatei.Text = quelle
                    frm.optAll.Checked = True
                    frm.chkImpBestand.Checked = True
                    frm.cmdImport.PerformClick()
                    mandanten = frm.lstMandanten.Items.Cast(Of Windows.Forms.ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList
                Finally
                    GlobalVars.glob_SQLSERVER = False
                End Try
            End Sub, True)
        File.Delete(quelle)
        Assert.StartsWith("Datenübernahme beendet", meldungen.Last)
        Assert.Equal({"Beispiel GmbH"}, mandanten)
        Assert.Equal(1L, conn.CallSQL("SELECT count(*) FROM Mandant WHERE SQLBestand IS NULL", True))
    End Sub

End Class
