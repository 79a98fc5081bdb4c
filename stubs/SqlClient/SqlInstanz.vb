' Ersatz für Microsoft SQL Server (System.Data.SqlClient) über SQLite: die Instanz auf diesem
' Rechner. Jeder Servername einer Verbindungszeichenfolge meint sie. Ihr Ordner steht in der
' Einstellung SQLServerOrdner (appSettings der .config des Programms), sonst ist es
' <Programmdaten aller Benutzer>/SQLServer. Jede Datenbank ist dort eine SQLite-Datei <Name>.mdf mit
' ihren Dateinamen (sysfiles), Benutzern (sysusers, dbo = Eigentümer), Rollenmitgliedern
' (sysmembers) und gespeicherten Prozeduren (sysprocedures); master.mdf hält dazu die Anmeldungen
' mit Kennwort-Hash und Serverrollen (syslogins). Beim ersten Zugriff wird die Instanz eingerichtet,
' mit der Windows-Anmeldung dessen, der sie einrichtet, als sysadmin.
Imports System.Configuration
Imports System.IO
Imports System.Data.OleDb
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' Checks a connection's login against the rows of master, maps that login to a user of the
    ''' opened database, and carries out the administrative statements, checking the caller's server
    ''' or database role before anything is changed. Work on the database a connection has open goes
    ''' through conn.Sqlite. Master and other databases are opened briefly and without pooling
    ''' through the lesen and schreiben overloads that take a file path. Every path lookup passes
    ''' through ordner(), so the folder and master.mdf exist before any other file is touched.
    ''' Catalog views are built as DataTables from the .mdf files in the folder.
    ''' </summary>
    Friend Module SqlInstanz

        Friend Const Version As String = "11.00.7001"
        Private ReadOnly systemTabellen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"sysfiles", "sysusers", "sysmembers", "sysprocedures", "syslogins"}
        Private ReadOnly serverRollen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"sysadmin", "dbcreator"}
        Private ReadOnly datenbankRollen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"db_owner", "db_datawriter", "db_datareader"}

        Friend Function ordner() As String
            Dim o As String = ConfigurationManager.AppSettings("SQLServerOrdner")
            If String.IsNullOrEmpty(o) Then o = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SQLServer")
            If Not File.Exists(Path.Combine(o, "master.mdf")) Then
                Directory.CreateDirectory(o)
                anlegen(o, "master", windowsAnmeldung())
            End If
            Return o
        End Function

        Private Function master() As String
            Return Path.Combine(ordner(), "master.mdf")
        End Function

        Private Function windowsAnmeldung() As String
            Return Environment.UserDomainName & "\" & Environment.UserName
        End Function

        ''' <summary>
        ''' Die Datei der Datenbank (Groß- und Kleinschreibung gleich); Nothing, wenn es sie nicht gibt.
        ''' </summary>
        Friend Function datei(ByVal name As String) As String
            Return Directory.GetFiles(ordner(), "*.mdf").FirstOrDefault(Function(f) String.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Legt die Datei einer neuen Datenbank an (wie aus der Vorlage model); master erhält die
        ''' Anmeldungen.
        ''' </summary>
        Private Sub anlegen(ByVal o As String, ByVal name As String, ByVal eigentuemer As String)
            Dim sql As String = "CREATE TABLE sysfiles (fileid INTEGER PRIMARY KEY, name VARCHAR(128), filename VARCHAR(260));" &
                "INSERT INTO sysfiles VALUES (1, @name, @datei), (2, @name || '_log', @log);" &
                "CREATE TABLE sysusers (name VARCHAR(128) PRIMARY KEY COLLATE NOCASE, loginname VARCHAR(128) COLLATE NOCASE);" &
                "INSERT INTO sysusers VALUES ('dbo', @dbo);" &
                "CREATE TABLE sysmembers (rolename VARCHAR(128) COLLATE NOCASE, membername VARCHAR(128) COLLATE NOCASE);" &
                "CREATE TABLE sysprocedures (name VARCHAR(128) PRIMARY KEY COLLATE NOCASE, definition TEXT);"
            If name = "master" Then sql &= "CREATE TABLE syslogins (name VARCHAR(128) PRIMARY KEY COLLATE NOCASE, password VARCHAR(64)," &
                " sysadmin INT NOT NULL DEFAULT 0, dbcreator INT NOT NULL DEFAULT 0); INSERT INTO syslogins (name, sysadmin) VALUES (@dbo, 1);"
            Dim d As String = Path.Combine(o, name & ".mdf")
            schreiben(d, sql, "@name", name, "@datei", d, "@log", Path.Combine(o, name & "_log.ldf"), "@dbo", eigentuemer)
        End Sub

        ''' <summary>
        ''' Liest bzw. schreibt mit einer Anweisung; werte sind Paare aus Parametername und Wert.
        ''' Eine Datei wird dafür ohne Verbindungspool geöffnet.
        ''' </summary>
        Friend Function lesen(ByVal cn As SqliteConnection, ByVal sql As String, ParamArray werte() As Object) As DataTable
            Using cmd As SqliteCommand = befehl(cn, sql, werte), rd As SqliteDataReader = cmd.ExecuteReader()
                Dim dt As New DataTable
                dt.Load(rd)
                Return dt
            End Using
        End Function

        Private Function lesen(ByVal datei As String, ByVal sql As String, ParamArray werte() As Object) As DataTable
            Using cn As SqliteConnection = oeffnen(datei)
                Return lesen(cn, sql, werte)
            End Using
        End Function

        Private Function schreiben(ByVal cn As SqliteConnection, ByVal sql As String, ParamArray werte() As Object) As Integer
            Using cmd As SqliteCommand = befehl(cn, sql, werte)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function schreiben(ByVal datei As String, ByVal sql As String, ParamArray werte() As Object) As Integer
            Using cn As SqliteConnection = oeffnen(datei)
                Return schreiben(cn, sql, werte)
            End Using
        End Function

        Private Function oeffnen(ByVal datei As String) As SqliteConnection
            Dim cn As New SqliteConnection("Data Source=" & datei & ";Pooling=False")
            cn.Open()
            Return cn
        End Function

        Private Function befehl(ByVal cn As SqliteConnection, ByVal sql As String, ByVal werte() As Object) As SqliteCommand
            Dim cmd As New SqliteCommand(sql, cn)
            For i As Integer = 0 To werte.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(werte(i)), werte(i + 1))
            Next
            Return cmd
        End Function

        Private Function streuwert(ByVal kennwort As String) As String
            Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
                Return BitConverter.ToString(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(kennwort))).Replace("-", "")
            End Using
        End Function

        Private Sub pruefen(ByVal erlaubt As Boolean)
            If Not erlaubt Then Throw New SqlException("Der Benutzer hat nicht die Berechtigung zum Ausführen dieser Aktion.")
        End Sub

        Private Function sysadmin(ByVal conn As SqlConnection) As Boolean
            Return 1.Equals(istServerrolle(conn.Anmeldung, "sysadmin"))
        End Function

        Private Function dbcreator(ByVal conn As SqlConnection) As Boolean
            Return sysadmin(conn) OrElse 1.Equals(istServerrolle(conn.Anmeldung, "dbcreator"))
        End Function

        Private Function dbOwner(ByVal conn As SqlConnection) As Boolean
            Return 1.Equals(istRolle(conn, "db_owner", conn.Benutzer))
        End Function

        Friend Function eigenschaft(ByVal name As String) As Object
            Select Case name.ToLowerInvariant
                Case "productversion" : Return "11.0.7001.0"
                Case "productlevel" : Return "SP4"
                Case "edition" : Return "Express Edition"
                ' Only these three SERVERPROPERTY names give a value; every other name, such as
                ' MachineName, gives NULL here, while SQL Server answers many more.
                Case Else : Return DBNull.Value
            End Select
        End Function

        ''' <summary>
        ''' Prüft die Anmeldung der Verbindung (Windows-Anmeldung bei Integrated Security, sonst
        ''' User Id und Kennwort) und gibt ihren Namen zurück.
        ''' </summary>
        Friend Function anmelden(ByVal conn As SqlConnection) As String
            ' Any non-empty value other than false counts as Windows sign-in here, so Integrated
            ' Security=no does too, whereas SqlClient treats no like false.
            Dim integriert As Boolean = conn.getKey("Integrated Security") <> "" AndAlso Not conn.getKey("Integrated Security").Equals("false", StringComparison.OrdinalIgnoreCase)
            ' Only the key User Id is read here, not SqlClient's synonyms for it such as UID.
            Dim name As String = If(integriert, windowsAnmeldung(), conn.getKey("User Id"))
            Dim kennwort As String = conn.getKey("Password")
            If kennwort = "" Then kennwort = conn.getKey("pwd")
            Dim dt As DataTable = lesen(master(), "SELECT name, password FROM syslogins WHERE name = @n", "@n", name)
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("password")) <> integriert OrElse
               (Not integriert AndAlso CStr(dt.Rows(0)("password")) <> streuwert(kennwort)) Then
                Throw New SqlException("Fehler bei der Anmeldung für den Benutzer '" & name & "'.")
            End If
            Return CStr(dt.Rows(0)("name"))
        End Function

        ''' <summary>
        ''' Der Benutzer der Anmeldung in der geöffneten Datenbank: dbo für sysadmin, guest in master.
        ''' </summary>
        Friend Function benutzer(ByVal conn As SqlConnection) As String
            If sysadmin(conn) Then Return "dbo"
            Dim dt As DataTable = lesen(conn.Sqlite, "SELECT name FROM sysusers WHERE loginname = @l", "@l", conn.Anmeldung)
            If dt.Rows.Count > 0 Then Return CStr(dt.Rows(0)(0))
            If conn.Database.Equals("master", StringComparison.OrdinalIgnoreCase) Then Return "guest"
            Throw New SqlException("Die von der Anmeldung angeforderte Datenbank """ & conn.Database & """ kann nicht geöffnet werden. Fehler bei der Anmeldung für den Benutzer '" & conn.Anmeldung & "'.")
        End Function

        ''' <summary>IS_SRVROLEMEMBER: 1 oder 0; NULL, wenn Rolle oder Anmeldung nicht gültig sind.</summary>
        Friend Function istServerrolle(ByVal anmeldung As String, ByVal rolle As String) As Object
            ' Only sysadmin and dbcreator are known here; other fixed server roles of SQL Server,
            ' such as securityadmin, give NULL instead of 1 or 0.
            If Not serverRollen.Contains(rolle) Then Return DBNull.Value
            Dim dt As DataTable = lesen(master(), "SELECT [" & rolle & "] FROM syslogins WHERE name = @n", "@n", anmeldung)
            If dt.Rows.Count = 0 Then Return DBNull.Value
            Return CInt(dt.Rows(0)(0))
        End Function

        ''' <summary>IS_ROLEMEMBER: 1 oder 0; NULL, wenn Rolle oder Benutzer nicht gültig sind.</summary>
        Friend Function istRolle(ByVal conn As SqlConnection, ByVal rolle As String, ByVal name As String) As Object
            ' Besides public, only the three roles in datenbankRollen count here; other fixed
            ' database roles of SQL Server, such as db_ddladmin, give NULL.
            If Not datenbankRollen.Contains(rolle) AndAlso Not rolle.Equals("public", StringComparison.OrdinalIgnoreCase) Then Return DBNull.Value
            If lesen(conn.Sqlite, "SELECT 1 FROM sysusers WHERE name = @u", "@u", name).Rows.Count = 0 Then Return DBNull.Value
            If rolle.Equals("public", StringComparison.OrdinalIgnoreCase) OrElse
               (name.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso rolle.Equals("db_owner", StringComparison.OrdinalIgnoreCase)) Then Return 1
            Return If(lesen(conn.Sqlite, "SELECT 1 FROM sysmembers WHERE rolename = @r AND membername = @u", "@r", rolle, "@u", name).Rows.Count > 0, 1, 0)
        End Function

        Friend Sub datenbankAnlegen(ByVal conn As SqlConnection, ByVal name As String)
            pruefen(dbcreator(conn))
            If datei(name) IsNot Nothing Then Throw New SqlException("Die Datenbank '" & name & "' ist bereits vorhanden. Wählen Sie einen anderen Datenbanknamen.")
            If name = "" OrElse name.IndexOfAny(Path.GetInvalidFileNameChars().Concat({"\"c, ":"c}).ToArray) >= 0 Then Throw New SqlException("Ungültiger Datenbankname '" & name & "'.")
            anlegen(ordner(), name, conn.Anmeldung)
        End Sub

        Private Function vorhanden(ByVal name As String) As String
            Dim d As String = datei(name)
            If d Is Nothing Then Throw New SqlException("Die Datenbank '" & name & "' ist nicht vorhanden.")
            Return d
        End Function

        Private Sub nichtInGebrauch(ByVal conn As SqlConnection, ByVal name As String)
            If name.Equals(conn.Database, StringComparison.OrdinalIgnoreCase) Then Throw New SqlException("Die Datenbank '" & name & "' wird zurzeit verwendet.")
            ' geschlossene Verbindungen im Pool halten die Datei nicht mehr
            SqliteConnection.ClearAllPools()
        End Sub

        Friend Sub datenbankLoeschen(ByVal conn As SqlConnection, ByVal name As String)
            Dim d As String = vorhanden(name)
            If name.Equals("master", StringComparison.OrdinalIgnoreCase) Then Throw New SqlException("Systemdatenbanken können nicht gelöscht werden.")
            pruefen(sysadmin(conn) OrElse CStr(lesen(d, "SELECT loginname FROM sysusers WHERE name = 'dbo'").Rows(0)(0)) = conn.Anmeldung)
            nichtInGebrauch(conn, name)
            File.Delete(d)
        End Sub

        ''' <summary>BACKUP DATABASE ... TO DISK: die Sicherung ist eine Kopie der Datenbankdatei.</summary>
        Friend Sub sichern(ByVal conn As SqlConnection, ByVal name As String, ByVal ziel As String)
            Dim d As String = vorhanden(name)
            pruefen(sysadmin(conn) OrElse (name.Equals(conn.Database, StringComparison.OrdinalIgnoreCase) AndAlso dbOwner(conn)))
            ' An existing backup file is replaced here, while BACKUP TO DISK in SQL Server appends
            ' to an existing media set unless told to initialize it.
            If File.Exists(ziel) Then File.Delete(ziel)
            schreiben(d, "VACUUM INTO @ziel", "@ziel", ziel)
        End Sub

        ''' <summary>RESTORE FILELISTONLY: die Dateien der gesicherten Datenbank.</summary>
        Friend Function dateiliste(ByVal sicherung As String) As DataTable
            If Not File.Exists(sicherung) Then Throw New SqlException("Das Sicherungsmedium '" & sicherung & "' kann nicht geöffnet werden.")
            Return lesen(sicherung, "SELECT name AS LogicalName, filename AS PhysicalName, CASE fileid WHEN 1 THEN 'D' ELSE 'L' END AS Type, fileid AS FileId FROM sysfiles ORDER BY fileid")
        End Function

        ''' <summary>
        ''' RESTORE DATABASE: die Sicherung wird zur Datei der Datenbank im Serverordner; eine
        ''' vorhandene Datenbank nur mit REPLACE.
        ''' </summary>
        Friend Sub wiederherstellen(ByVal conn As SqlConnection, ByVal name As String, ByVal sicherung As String, ByVal ersetzen As Boolean)
            dateiliste(sicherung)
            pruefen(dbcreator(conn))
            Dim d As String = datei(name)
            If d IsNot Nothing AndAlso Not ersetzen Then Throw New SqlException("Die Datenbank '" & name & "' ist bereits vorhanden; zum Überschreiben ist WITH REPLACE nötig.")
            nichtInGebrauch(conn, name)
            If d Is Nothing Then d = Path.Combine(ordner(), name & ".mdf")
            File.Copy(sicherung, d, True)
            schreiben(d, "UPDATE sysfiles SET filename = CASE fileid WHEN 1 THEN @datei ELSE @log END", "@datei", d, "@log", Path.Combine(ordner(), name & "_log.ldf"))
        End Sub

        ''' <summary>DBCC SHRINKDATABASE: SQLite gibt den freien Platz der Datei mit VACUUM zurück.</summary>
        Friend Sub verkleinern(ByVal conn As SqlConnection, ByVal name As String)
            Dim d As String = vorhanden(name)
            If name.Equals(conn.Database, StringComparison.OrdinalIgnoreCase) Then
                pruefen(dbOwner(conn))
                schreiben(conn.Sqlite, "VACUUM")
            Else
                ' Shrinking a database other than the open one needs sysadmin here; SQL Server
                ' also lets the db_owner of that database do it.
                pruefen(sysadmin(conn))
                schreiben(d, "VACUUM")
            End If
        End Sub

        ''' <summary>CREATE LOGIN: mit Kennwort, oder ohne (FROM WINDOWS).</summary>
        Friend Sub anmeldungAnlegen(ByVal conn As SqlConnection, ByVal name As String, ByVal kennwort As String)
            pruefen(sysadmin(conn))
            If lesen(master(), "SELECT 1 FROM syslogins WHERE name = @n", "@n", name).Rows.Count > 0 Then Throw New SqlException("Der Serverprinzipal '" & name & "' ist bereits vorhanden.")
            schreiben(master(), "INSERT INTO syslogins (name, password) VALUES (@n, @p)", "@n", name, "@p", If(kennwort Is Nothing, CObj(DBNull.Value), streuwert(kennwort)))
        End Sub

        ''' <summary>ALTER LOGIN ... WITH PASSWORD: mit dem alten Kennwort oder als sysadmin.</summary>
        Friend Sub kennwortAendern(ByVal conn As SqlConnection, ByVal name As String, ByVal neu As String, ByVal alt As String)
            Dim dt As DataTable = lesen(master(), "SELECT password FROM syslogins WHERE name = @n", "@n", name)
            If dt.Rows.Count = 0 OrElse Not If(alt Is Nothing, sysadmin(conn), Not IsDBNull(dt.Rows(0)(0)) AndAlso CStr(dt.Rows(0)(0)) = streuwert(alt)) Then
                Throw New SqlException("Das Kennwort der Anmeldung '" & name & "' kann nicht geändert werden: sie ist nicht vorhanden, das alte Kennwort ist falsch oder die Berechtigung fehlt.")
            End If
            schreiben(master(), "UPDATE syslogins SET password = @p WHERE name = @n", "@p", streuwert(neu), "@n", name)
        End Sub

        ''' <summary>CREATE USER ... FOR LOGIN: ein Benutzer der geöffneten Datenbank.</summary>
        Friend Sub benutzerAnlegen(ByVal conn As SqlConnection, ByVal name As String, ByVal anmeldung As String)
            pruefen(dbOwner(conn))
            If lesen(master(), "SELECT 1 FROM syslogins WHERE name = @n", "@n", anmeldung).Rows.Count = 0 Then Throw New SqlException("'" & anmeldung & "' ist keine gültige Anmeldung.")
            If lesen(conn.Sqlite, "SELECT 1 FROM sysusers WHERE name = @n OR loginname = @l", "@n", name, "@l", anmeldung).Rows.Count > 0 Then Throw New SqlException("Der Benutzer '" & name & "' ist in der aktuellen Datenbank bereits vorhanden.")
            schreiben(conn.Sqlite, "INSERT INTO sysusers VALUES (@n, @l)", "@n", name, "@l", anmeldung)
        End Sub

        ''' <summary>sp_addsrvrolemember / sp_dropsrvrolemember</summary>
        Friend Sub serverrolle(ByVal conn As SqlConnection, ByVal anmeldung As String, ByVal rolle As String, ByVal dazu As Boolean)
            pruefen(sysadmin(conn))
            If Not serverRollen.Contains(rolle) Then Throw New SqlException("'" & rolle & "' ist keine gültige Rolle.")
            If schreiben(master(), "UPDATE syslogins SET [" & rolle & "] = @w WHERE name = @n", "@w", If(dazu, 1, 0), "@n", anmeldung) = 0 Then Throw New SqlException("'" & anmeldung & "' ist keine gültige Anmeldung.")
        End Sub

        ''' <summary>sp_addrolemember / sp_droprolemember</summary>
        Friend Sub datenbankrolle(ByVal conn As SqlConnection, ByVal rolle As String, ByVal mitglied As String, ByVal dazu As Boolean)
            pruefen(dbOwner(conn))
            If Not datenbankRollen.Contains(rolle) Then Throw New SqlException("'" & rolle & "' ist keine gültige Rolle.")
            If lesen(conn.Sqlite, "SELECT 1 FROM sysusers WHERE name = @u", "@u", mitglied).Rows.Count = 0 Then Throw New SqlException("Der Benutzer '" & mitglied & "' ist in dieser Datenbank nicht vorhanden.")
            schreiben(conn.Sqlite, "DELETE FROM sysmembers WHERE rolename = @r AND membername = @u" & If(dazu, "; INSERT INTO sysmembers VALUES (@r, @u)", ""), "@r", rolle, "@u", mitglied)
        End Sub

        ''' <summary>sp_helpuser: eine Zeile je Benutzer und Rolle.</summary>
        Friend Function helpuser(ByVal conn As SqlConnection) As DataTable
            ' DefDBName is always master, and SID is the login name cast to bytes, not the default
            ' database and security identifier SQL Server reports.
            Return lesen(conn.Sqlite, "SELECT u.name AS UserName, COALESCE(m.rolename, CASE u.name WHEN 'dbo' THEN 'db_owner' ELSE 'public' END) AS RoleName," &
                         " u.loginname AS LoginName, 'master' AS DefDBName, u.name AS DefSchemaName, u.rowid AS UserID, CAST(u.loginname AS BLOB) AS SID" &
                         " FROM sysusers u LEFT JOIN sysmembers m ON m.membername = u.name ORDER BY u.name, m.rolename")
        End Function

        ''' <summary>CREATE PROCEDURE: der Text wird in der geöffneten Datenbank gespeichert.</summary>
        Friend Sub prozedurAnlegen(ByVal conn As SqlConnection, ByVal name As String, ByVal definition As String)
            pruefen(dbOwner(conn))
            If lesen(conn.Sqlite, "SELECT 1 FROM sysprocedures WHERE name = @n", "@n", name).Rows.Count > 0 Then Throw New SqlException("In der Datenbank ist bereits ein Objekt mit dem Namen '" & name & "' vorhanden.")
            schreiben(conn.Sqlite, "INSERT INTO sysprocedures VALUES (@n, @d)", "@n", name, "@d", definition)
        End Sub

        ''' <summary>sys.databases / sysdatabases</summary>
        Friend Function datenbanken() As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("name")
            dt.Columns.Add("database_id", GetType(Integer))
            dt.Columns.Add("dbid", GetType(Integer))
            dt.Columns.Add("filename")
            Dim namen As List(Of String) = Directory.GetFiles(ordner(), "*.mdf").Select(Function(f) Path.GetFileNameWithoutExtension(f)).
                Where(Function(n) n <> "master").OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase).ToList
            namen.Insert(0, "master")
            For i As Integer = 0 To namen.Count - 1
                ' 2 bis 4 sind tempdb, model und msdb, die es hier nicht gibt
                Dim id As Integer = If(i = 0, 1, i + 4)
                dt.Rows.Add(namen(i), id, id, Path.Combine(ordner(), namen(i) & ".mdf"))
            Next
            Return dt
        End Function

        ''' <summary>sys.master_files: Daten- und Protokolldatei jeder Datenbank.</summary>
        Friend Function dateien() As DataTable
            Dim dt As New DataTable
            For Each c As String In {"database_id", "file_id", "type_desc", "name", "physical_name"}
                dt.Columns.Add(c, If(c.EndsWith("id"), GetType(Integer), GetType(String)))
            Next
            For Each db As DataRow In datenbanken().Rows
                dt.Rows.Add(db("database_id"), 1, "ROWS", db("name"), db("filename"))
                ' The log file is only reported: anlegen creates no _log.ldf, so this
                ' physical_name points at no file on disk, unlike the log files SQL Server lists.
                dt.Rows.Add(db("database_id"), 2, "LOG", db("name") & "_log", Path.Combine(ordner(), db("name") & "_log.ldf"))
            Next
            Return dt
        End Function

        ''' <summary>syslogins (ohne Kennwörter)</summary>
        Friend Function anmeldungen() As DataTable
            Return lesen(master(), "SELECT name, name AS loginname, sysadmin, dbcreator, CASE WHEN password IS NULL THEN 1 ELSE 0 END AS isntname FROM syslogins")
        End Function

        ''' <summary>[db].INFORMATION_SCHEMA.TABLES: die Tabellen der Datenbank ohne die des Systems.</summary>
        Friend Function tabellen(ByVal db As String) As DataTable
            Dim dt As New DataTable
            For Each c As String In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"}
                dt.Columns.Add(c)
            Next
            Using cn As SqliteConnection = oeffnen(vorhanden(db))
                For Each t As String In JetSql.tableNames(cn).Where(Function(n) Not systemTabellen.Contains(n))
                    dt.Rows.Add(db, "dbo", t, "BASE TABLE")
                Next
            End Using
            Return dt
        End Function

    End Module

End Namespace
