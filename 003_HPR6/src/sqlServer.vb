' Manages the SQL Server side of the application: it reads the licence from the registry, creates
' and seeds new databases, upgrades their schema, lists, backs up, restores and drops them, and
' adds logins. doNewDatabase drives the main path: a login dialog, an existence check against
' master, CREATE DATABASE, polling until the new database answers, running the GO-separated script
' file, then checkSQLDatabase. Seeding reads rows from the defaults file named in
' My.Settings.defaultNewSQLDB through copyTable and copyBeihilfe. Several routines share
' GlobalVars.hpr5Conn, so the parameterless checkSQLDatabase, backup, restore and drop all act on
' whatever connection was stored there last.
Imports System.Data.SqlClient
Imports System.IO

Module sqlServer
  Private Const productIDHPR As String = "PR50"
  Private Const productIDHPR55 As String = "PR55"
  ''' <summary>
  ''' getRegValue picks the registry hive by comparing the subkey against these exact strings, so
  ''' any new lookup path must also be added there.
  ''' </summary>
  Private Const currentUserSubKey As String = "Software\Qualelio Information GmbH\Pensionsrückstellung V.5\Application"
  Private Const allUserSubKey As String = ".DEFAULT\Software\Qualelio Information GmbH\Pensionsrückstellung V.5\Application"
  Friend SQLBestand As Integer
  Friend SQLBestandName As String

  ''' <summary>
  ''' True only for a licence whose product ID is the PR55 value, whose trimmed text is longer than
  ''' 18 characters and whose property flag 21 is set. For any other product ID the If block is
  ''' skipped and the function returns the Boolean default, False.
  ''' </summary>
  Friend Function hasGlobSQLServer() As Boolean
    Dim licString As String
    Dim curLizenz As New lizenz

    licString = licenceString.Trim
    curLizenz.extract_lizinfo(licString)
    If curLizenz.ProductID = productIDHPR55 Then
      ' AndAlso stops before PropertiesAsBool is called when the string is 18 characters or
      ' shorter.
      If licString.Trim.Length > 18 AndAlso curLizenz.PropertiesAsBool(21) = True Then
        Return True
      Else
        Return False
      End If
    End If
  End Function

  ''' <summary>
  ''' Looks up the licence in three places in turn: the current user's key, then the .DEFAULT user's
  ''' key, then a machine-wide key under a different path. It takes the first value that is neither
  ''' Nothing nor empty. When all three are empty, the last lookup's result is returned.
  ''' </summary>
  Private Property licenceString() As String
    Get
      Dim RegLic As String

      RegLic = getRegValue(currentUserSubKey, "Licence")
      If RegLic Is Nothing OrElse RegLic = "" Then
        RegLic = getRegValue(allUserSubKey, "Licence")
        If RegLic Is Nothing OrElse RegLic = "" Then
          RegLic = getRegValue("Software\Qualelio Information GmbH\Pensionsrückstellung\Application", "Licence")
        End If
      End If

      Return RegLic
    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  ''' <summary>
  ''' Returns "" when the subkey matches none of the three known paths, when the key does not exist,
  ''' or when reading throws. In the last case the user is also shown a message. A missing value
  ''' under an existing key becomes "" through CStr(Nothing).
  ''' </summary>
  Private Function getRegValue(subKey As String, key As String) As String
    Dim goodkey As Microsoft.Win32.RegistryKey
    Dim result As String = ""

    Try
      If subKey = currentUserSubKey Then
        ' Each key is opened with write access although it is only read here.
        goodkey = My.Computer.Registry.CurrentUser.OpenSubKey(subKey, True)
      ElseIf subKey = allUserSubKey Then
        goodkey = My.Computer.Registry.Users.OpenSubKey(subKey, True)
      ElseIf subKey = "Software\Qualelio Information GmbH\Pensionsrückstellung\Application" Then
        goodkey = My.Computer.Registry.LocalMachine.OpenSubKey(subKey, True)
      Else
        Return ""
      End If
      If goodkey Is Nothing Then Return ""
      result = CStr(goodkey.GetValue(key))
      goodkey.Close()
    Catch exp As Exception
      MsgBox("Der Eintrag " & key & " kann nicht aus der Windows Registry gelesen werden", MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
    End Try
    Return result

  End Function

  ''' <summary>
  ''' Escapes text for a single-quoted SQL literal by doubling quotes, so O'Neil becomes O''Neil.
  ''' Nothing and DBNull both become "".
  ''' </summary>
  Private Function sqlText(value As Object) As String
    If value Is Nothing OrElse IsDBNull(value) Then Return ""
    Return CStr(value).Replace("'", "''")
  End Function

  ''' <summary>
  ''' Escapes text for a [bracketed] SQL identifier by doubling closing brackets, so a]b becomes
  ''' a]]b. Nothing and DBNull both become "".
  ''' </summary>
  Private Function sqlName(value As Object) As String
    If value Is Nothing OrElse IsDBNull(value) Then Return ""
    Return CStr(value).Replace("]", "]]")
  End Function

  ''' <summary>
  ''' Prefers bestand.hpr directly in the program-data folder. Otherwise it returns the path under
  ''' the Daten subfolder without checking that this file exists.
  ''' </summary>
  Friend Function getDefaultSQLServerDef() As String
    Dim absFn, relFn As String

    relFn = "bestand.hpr"
    absFn = General.getProgramData & Path.DirectorySeparatorChar
    If File.Exists(absFn & relFn) Then Return absFn & relFn
    Return General.getProgramData & "\Daten\bestand.hpr"
  End Function

  ''' <summary>
  ''' Returns the connection to the new, fully set-up database, or Nothing on any failure or cancel.
  ''' The failure has already been shown to the user by then.
  ''' </summary>
  Friend Function doNewDatabase(server As String, db As String, authMode As String, userId As String) As clsConn

    Dim result As Integer
    Dim callResult As Object
    Dim newConnStr As String
    Dim dtDB As DataTable
    Dim mdlDB As clsMultiDS
    Dim frmLogin1 As New frmLogin
    Dim checkLogin As New frmLogin
    Dim checkConn As clsConn
    Dim newConn As clsConn
    Dim login As clsLogin
    Dim liConn As clsConn

    Try
      If Not File.Exists(General.getProgramData() & "\HPRSQLServer.sql") Then
        MsgBox("Die Datendefinition 'HPRSQLServer.sql' ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Return Nothing
      End If
      ' An empty setting is filled in and kept, so later calls to copyTable and copyBeihilfe read
      ' the same defaults file.
      If My.Settings.defaultNewSQLDB = "" Then My.Settings.defaultNewSQLDB = getDefaultSQLServerDef()
      If Not File.Exists(My.Settings.defaultNewSQLDB) Then
        MsgBox("Der Bestand für die Vorgaben '" & My.Settings.defaultNewSQLDB & "' ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Return Nothing
      End If

      checkLogin.init("", db, authMode, userId, "Anlegen")
      checkLogin.ShowDialog()
      If checkLogin.cancelAction = True Then
        Return Nothing
      Else
        checkConn = checkLogin.getConn
        If checkConn Is Nothing Then Return Nothing
      End If
    Catch exp As Exception
      MsgBox("Fehler in Zeile 42: " & exp.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
      Return Nothing
    End Try
    Try
      ' Reuses the credentials from the dialog but targets master, because the new database does
      ' not exist yet and CREATE DATABASE must run from another catalog.
      login = New clsLogin(checkConn.userid, checkConn.pw, checkConn.source, "master", checkConn.Provider, checkLogin.getAuthMode, False, False)
      liConn = login.GetConn
      liConn.Provider = checkConn.Provider
      liConn.SetConn(login.GetConnStr)
      ' The name is escaped as a literal, so a name such as O'Neil is compared correctly.
      mdlDB = New clsMultiDS("SELECT [name] FROM sysdatabases where name='" & sqlText(checkConn.db) & "'", "sysdatabases", liConn, False, Nothing, False)
      dtDB = mdlDB.DataTable("sysdatabases")
      If dtDB.Rows.Count > 0 Then
        MsgBox("Datenbank schon vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Return Nothing
      End If
    Catch ex As Exception
      MsgBox("Fehler beim Connect: " & ex.Message)
      Return Nothing
    End Try

    frmBestandFunc.globFrmBestand.ScreenWait(True, "Erstelle Datenbank")

    callResult = liConn.CallSQL(String.Concat("CREATE DATABASE [", sqlName(checkConn.db), "]"), True, False)
    ' Failures are detected by the runtime type name of the object CallSQL returns, not by an
    ' exception being thrown.
    If TypeName(callResult) = "SqlException" Then
      MsgBox("Fehler beim Anlegen der Datenbank: " & callResult.message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
      frmBestandFunc.globFrmBestand.ScreenWait(False, "")
      Return Nothing
    End If

    result = 0
    frmBestandFunc.globFrmBestand.ScreenWait(True, "Warte auf Datenbank")

    ' Polls the new database every 100 ms until a query through checkConn succeeds. result counts
    ' the attempts, so the check gives up after about 100 tries, roughly 10 seconds plus query
    ' time.
    Do
      result += 1
      PrAllg.NativeMethods.Sleep(100)
      Try
        mdlDB = Nothing
        mdlDB = New clsMultiDS("SELECT SERVERPROPERTY('productversion') as productversion", "X", checkConn, False, Nothing, False)
      Catch ex As Exception
        ' Only the 100th failed attempt shows the exception and leaves the loop. Earlier failures
        ' are swallowed so the loop can retry.
        If result = 100 Then
          MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
          Exit Do
        End If
      End Try
    Loop While mdlDB Is Nothing
    If result = 100 Then
      MsgBox("unbekannter Fehler", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
      frmBestandFunc.globFrmBestand.ScreenWait(False, "")
      Return Nothing
    End If
    frmBestandFunc.globFrmBestand.ScreenWait(True, "Tabellen werden erstellt")

    Dim sqlSB As New System.Text.StringBuilder

    ' The script is split into batches at lines that contain only GO, ignoring case and
    ' surrounding spaces. Each batch runs on its own, and the GO line itself is never sent. Lines
    ' after the last GO are never executed, so the script's final batch must also end with a GO
    ' line.
    Using sr As New StreamReader(General.getProgramData() & "\HPRSQLServer.sql", System.Text.Encoding.Default)
      Dim Line As String
      Do While sr.EndOfStream = False
        Line = sr.ReadLine
        If Line.ToUpper.Trim = "GO" Then
          callResult = checkConn.CallSQL(sqlSB.ToString, True, True)
          If TypeName(callResult) = "SqlException" Then
            MsgBox("Fehler beim Einrichten der Datenbank: " & callResult.message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            frmBestandFunc.globFrmBestand.ScreenWait(False, "")
            Return Nothing
          End If
          sqlSB = New System.Text.StringBuilder
        Else
          sqlSB.AppendLine(Line)
        End If
      Loop
    End Using
    frmBestandFunc.globFrmBestand.ScreenWait(True, "Tabellen werden gefüllt")

    Try
      ' Seeding runs only after every script batch has succeeded, because it expects the tables
      ' the script creates.
      checkSQLDatabase(checkConn)
    Catch exp As Exception
      MsgBox("Fehler in Zeile 115: " & exp.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
      Return Nothing
    Finally
      frmBestandFunc.globFrmBestand.ScreenWait(False, "")
    End Try
    Return checkConn
  End Function

  ''' <summary>
  ''' Fills an empty database with its default content and applies schema upgrades. The four base
  ''' tables are copied only when their row count is 0, so running it again on a seeded database
  ''' does not duplicate them.
  ''' </summary>
  Friend Sub checkSQLDatabase(locConn As clsConn)
    Try

      If locConn.CallSQL("Select count(*) from fldinfo", True, True) = 0 Then copyTable("fldinfo", locConn)
      If locConn.CallSQL("Select count(*) from listviewproperties", True, True) = 0 Then copyTable("listviewproperties", locConn)
      If locConn.CallSQL("Select count(*) from rgvorlagen", True, True) = 0 Then copyTable("rgvorlagen", locConn)
      If locConn.CallSQL("Select count(*) from syspar", True, True) = 0 Then copyTable("syspar", locConn)

      ' prüfung der defaultDBs
      StartModul.checkDatabases(locConn, 124)

      ' Must be set before the parameterless overload below, which works only through
      ' GlobalVars.hpr5Conn. The global connection therefore remains pointed at locConn after this
      ' sub returns.
      GlobalVars.hpr5Conn = locConn
      checkSQLDatabase()
      ' Benefit tariffs are copied only when that feature flag is on and bhtarif is still empty.
      If GlobalVars.glob_beih AndAlso locConn.CallSQL("Select count(*) from bhtarif", True, True) = 0 Then copyBeihilfe(locConn)

      Try
        ' Unlike the tables above, these two are copied without a row-count check whenever their
        ' flags are set. Errors from them are swallowed, so a failure here never reaches the outer
        ' message.
        If GlobalVars.glob_Jubilaeum Then copyTable("PersjubAllgemein", locConn)
        If GlobalVars.glob_prognose Then copyTable("Prognose", locConn)
      Catch ex As Exception

      End Try


    Catch exp As Exception
      MsgBox("Fehler in Zeile 285: " & exp.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
    Finally
      ' Runs on success and on failure, so the caller gets the connection back closed.
      If locConn.isClosed = False Then locConn.CloseConn()
    End Try

  End Sub

  ''' <summary>
  ''' Schema upgrades for an existing database through GlobalVars.hpr5Conn. WHERE 1=2 returns only
  ''' the column layout, never rows, so the checks are cheap.
  ''' </summary>
  Friend Sub checkSQLDatabase()
    Dim dt As DataTable
    Dim X As New clsMultiDS("Select * from elakte WHERE 1=2", "Elakte", GlobalVars.hpr5Conn, False, Nothing, False)

    dt = X.DataTable("elakte")
    If dt.Columns.Contains("SQLBestand") = False Then
      GlobalVars.hpr5Conn.CallSQL("ALTER TABLE elAKTE add SQLBestand bigint", True, False)
    End If

    ' Runs on every call, unconditionally, and sets the column to varchar(100) whatever its
    ' current size.
    GlobalVars.hpr5Conn.CallSQL("alter table Mandant Alter Column MandantName [varchar](100)", True, True)
    Try
      ' Uses the failure of a zero-row select as the test for a missing DBInfo table. Any other
      ' error here would also lead into the create branch.
      X.Add("SELECT * FROM DBInfo WHERE 1=2", "DBINFO", False, Nothing, False)
    Catch ex As Exception
      Dim sql As String
      sql = "CREATE TABLE [dbo].[DBInfo](" &
            "[id] [bigint] IDENTITY(1,1) NOT NULL," &
            "[Code] [varchar](100) NULL," &
            "[Wert] [varchar](100) NULL," &
            "CONSTRAINT [PK_DBInfo] PRIMARY KEY CLUSTERED ([id] Asc" &
                ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " &
              "ON [PRIMARY]"
      GlobalVars.hpr5Conn.CallSQL(sql, True, False)

      ' The unique index on Code means each Code can appear only once in DBInfo.
      sql = "CREATE UNIQUE NONCLUSTERED INDEX [IX_DBInfo] ON [dbo].[DBInfo]" &
            "([Code] Asc)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, IGNORE_DUP_KEY = OFF, DROP_EXISTING = OFF, " &
                             "ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
      GlobalVars.hpr5Conn.CallSQL(sql, True, False)
    End Try


  End Sub

  ''' <summary>
  ''' Appends every row of tableName from the defaults file to the same table on locConn. Values are
  ''' matched by column caption, so columns present only in the source are dropped silently by the
  ''' per-cell Catch. It returns True on every path, including errors, so callers cannot tell from
  ''' the result whether anything was copied.
  ''' </summary>
  Friend Function copyTable(tableName As String, locConn As clsConn) As Boolean
    Try
      Dim row As DataRow, newRow As DataRow
      Dim col As DataColumn
      Dim dt, dtAccess As DataTable
      Dim sqlConn As clsConn
      ' The source is the defaults file from My.Settings.defaultNewSQLDB, opened with the provider
      ' obtained for "hpr.mdb".
      Dim sqllogin As New clsLogin("admin", HPRDB.hppw(), "", My.Settings.defaultNewSQLDB, HPRDB.getProvider("hpr.mdb"), "", False, False)
      Dim sqlDS, accAdapter As clsMultiDS

      sqlConn = sqllogin.GetConn
      sqlConn.Provider = HPRDB.getProvider("hpr.mdb")
      sqlConn.SetConn(sqllogin.GetConnStr)

      Try
        accAdapter = New clsMultiDS("Select * from " & tableName, tableName, sqlConn, False, Nothing, False)
      Catch exp As Exception
        MsgBox("Tabelle für " & tableName & " nicht verfügbar", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        ' A table missing from the defaults file is reported and skipped, not treated as an error.
        Return True
      End Try

      ' Despite their names, dtAccess holds the target SQL table and dt holds the source rows.
      sqlDS = New clsMultiDS("Select * from " & tableName, tableName, locConn, False, Nothing, False)

      dt = accAdapter.DataTable(tableName)
      dtAccess = sqlDS.DataTable(tableName)

      For Each row In dt.Rows
        newRow = dtAccess.NewRow
        For Each col In dt.Columns
          Try
            newRow(col.Caption) = row(col.Caption)
          Catch ex As Exception

          End Try
        Next
        dtAccess.Rows.Add(newRow)
      Next

      ' All appended rows are written in one update at the end. Any exception before this point
      ' aborts the whole table and shows only the exception message.
      sqlDS.Update(tableName)
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Copies each benefit tariff, then its value rows. Each tariff is saved on its own before its
  ''' values are copied, because the values must point at the id the target database assigns.
  ''' </summary>
  Private Sub copyBeihilfe(connSQL As clsConn)
    Dim sqlConn As clsConn
    Dim sqllogin As New clsLogin("admin", HPRDB.hppw(), "", My.Settings.defaultNewSQLDB, HPRDB.getProvider("hpr.mdb"), "", False, False)
    Dim sqlDS, accAdapter As clsMultiDS
    Dim dt As DataTable
    Dim dtAccess As DataTable
    Dim row As DataRow
    Dim newRow As DataRow
    Dim dtWert As DataTable

    sqlConn = sqllogin.GetConn
    sqlConn.Provider = HPRDB.getProvider("hpr.mdb")
    sqlConn.SetConn(sqllogin.GetConnStr)

    accAdapter = New clsMultiDS("Select * from bhtarif", "bhtarif", sqlConn, False, Nothing, False)
    sqlDS = New clsMultiDS("Select * from bhtarif", "bhtarif", connSQL, False, Nothing, False)

    dt = accAdapter.DataTable("bhtarif")
    dtAccess = sqlDS.DataTable("bhtarif")

    For Each row In dt.Rows
      newRow = dtAccess.NewRow
      ' Copying ItemArray by position requires both bhtarif tables to have the same columns in the
      ' same order.
      newRow.ItemArray = row.ItemArray
      dtAccess.Rows.Add(newRow)
      sqlDS.Update("bhtarif")

      ' Values are selected from the source with the source tariff id. For example, source id 7
      ' selects the bhtwerte rows with bhtid=7.
      dtWert = New clsMultiDS("Select * from bhtwerte WHERE bhtid=" & row!id, "bhtWerte", sqlConn, False, Nothing, False).DataTable("bhtWerte")
      ' The tariff is handed over by name, not by id, because the target id is only known after
      ' the row has been saved.
      copyBeihilfeWerte(connSQL, sqlConn, newRow!Name, dtWert)
    Next
  End Sub

  ''' <summary>
  ''' Finds the target tariff id by name, copies all rows of dtWert into bhtWerte, and repoints them
  ''' at that id. For example, rows with bhtid 7 in the source become bhtId 3 when the tariff named
  ''' there received id 3 in the target.
  ''' </summary>
  Private Sub copyBeihilfeWerte(connSQL As clsConn, connAccess As clsConn, bhName As String, dtWert As DataTable)
    Dim dtAccess As DataTable
    Dim col As DataColumn
    Dim newRow, row As DataRow
    Dim mds As clsMultiDS
    Dim bhID As Integer

    mds = New clsMultiDS("Select id from bhtarif WHERE name='" & sqlText(bhName) & "'", "bhttarif", connSQL, False, Nothing, False)
    dtAccess = mds.DataTable("bhttarif")
    ' If several tariffs share the name, the first one returned is used. If none matches, Rows(0)
    ' throws.
    bhID = dtAccess.Rows(0)!id
    mds.Add("Select * from bhtWerte", "bhtWerte", False, Nothing, False)
    dtAccess = mds.DataTable("bhtWerte")

    For Each row In dtWert.Rows
      newRow = dtAccess.NewRow
      ' Iterates the target's columns, so every target column must also exist in the source rows,
      ' or the indexer throws.
      For Each col In dtAccess.Columns
        newRow(col.Caption) = row(col.Caption)
      Next
      ' Replaces the source's tariff id that the column loop copied with the id in the target
      ' database.
      newRow!bhtId = bhID
      dtAccess.Rows.Add(newRow)
    Next

    mds.Update("bhtWerte")

  End Sub

  ''' <summary>
  ''' Lists the user databases the connection can see that contain a table named Person. The four
  ''' system databases are skipped. Any general failure yields an empty list, and the connection is
  ''' closed in every case.
  ''' </summary>
  Friend Function GetDatabaseList(conn As clsConn) As List(Of String)
    Try
      Dim dt As DataTable
      Dim result As New List(Of String)
      Dim ds As New clsMultiDS("SELECT name FROM sys.databases ORDER BY name ASC", "databases", conn, False, Nothing, True)
      Dim db As String

      dt = ds.DataTable("databases")

      For Each row As DataRow In dt.Rows
        db = QUALELIO.Utils.Converter.ToString(row("name"), "").Trim
        If Array.IndexOf(New String() {"tempdb", "master", "model", "msdb"}, db) > -1 Then Continue For

        ' Counts Person tables through the database's own INFORMATION_SCHEMA, so one query per
        ' database is needed.
        Dim tableCount As Object = conn.CallSQL(String.Format("SELECT COUNT(TABLE_NAME) FROM [{0}].INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'Person'", sqlName(db)), True, False)
        ' A database that cannot be queried, for example because the login lacks access, is
        ' skipped instead of ending the scan.
        If TypeOf tableCount Is Exception Then Continue For
        If QUALELIO.Utils.Converter.ToInteger(tableCount, 0) = 1 Then result.Add(db)
      Next

      Return result
    Catch exp As Exception
      MessageBox.Show("Fehler bei der Ermittlung der HPR-Datenbanken: " & exp.Message, "HPR - SQL-Server", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return New List(Of String)
    Finally
      If conn.isClosed = False Then conn.CloseConn()
    End Try
  End Function

  ''' <summary>
  ''' Restores a backup file over dbName and returns the result of CallSQL, or the caught exception.
  ''' On both paths the original connection string is put back on GlobalVars.hpr5Conn.
  ''' </summary>
  Friend Function restoreMSSQLDB(bakupfile As String, dbName As String)
    Dim result = Nothing
    Dim resultEx As Exception
    Dim dt, dt1 As DataTable
    Dim connStr As String = GlobalVars.hpr5Conn.ConnStr
    Dim command As String

    Try
      If GlobalVars.hpr5Conn.isClosed = False Then GlobalVars.hpr5Conn.CloseConn()
      ' Closes and collects first so that no pooled connection still holds the database open
      ' during the restore.
      GC.Collect()
      ' Lists the logical and physical files inside the backup. The MOVE clauses below expect
      ' exactly two entries, data and log.
      dt = New clsMultiDS("RESTORE FILELISTONLY FROM DISK = '" & sqlText(bakupfile) & "' WITH FILE = 1", "X", GlobalVars.hpr5Conn, False, Nothing, False).DataTable("x")

      ' Looks up where the currently connected database, hpr5Conn.db, keeps its data and log
      ' files. The restored files are placed at those same paths.
      command = "SELECT db.name AS DBName," &
                "(select mf.Physical_Name FROM sys.master_files mf where mf.type_desc = 'ROWS' and db.database_id = mf.database_id ) as DataFile," &
                "(select mf.Physical_Name FROM sys.master_files mf where mf.type_desc = 'LOG' and db.database_id = mf.database_id ) as LogFile " &
                "FROM sys.databases db WHERE db.name='" & sqlText(GlobalVars.hpr5Conn.db) & "'"
      dt1 = New clsMultiDS(command, "X", GlobalVars.hpr5Conn, False, Nothing, False).DataTable("X")

      killConnections(dbName, GlobalVars.hpr5Conn.Conn)

      ' Switches the catalog to master, since a database cannot be restored while connected to it.
      ' This only works if the connection string contains exactly "Initial Catalog=" followed by
      ' dbName. Otherwise the string is left unchanged.
      GlobalVars.hpr5Conn.SetConn(connStr.Replace("Initial Catalog=" & dbName, "Initial Catalog=master"))

      command = "RESTORE DATABASE [" & sqlName(dbName) & "]  FROM DISK = N'" & sqlText(bakupfile) & "' WITH  FILE = 1,"
      ' Backups can list the log file first. If entry 0's physical name ends in .mdf, it is the
      ' data file and entry 1 is the log; otherwise the two are swapped.
      If dt.Rows(0).Item("Physicalname").ToString.EndsWith(".mdf") Then
        command += " MOVE N'" & sqlText(dt.Rows(0).Item("LogicalName")) & "' TO N'" & sqlText(dt1.Rows(0).Item("datafile")) & "'," &
                                 "MOVE N'" & sqlText(dt.Rows(1).Item("LogicalName")) & "' TO N'" & sqlText(dt1.Rows(0).Item("logfile")) & "'"
      Else
        command += " MOVE N'" & sqlText(dt.Rows(1).Item("LogicalName")) & "' TO N'" & sqlText(dt1.Rows(0).Item("datafile")) & "'," &
                                 "MOVE N'" & sqlText(dt.Rows(0).Item("LogicalName")) & "' TO N'" & sqlText(dt1.Rows(0).Item("logfile")) & "'"
      End If
      ' REPLACE lets the restore overwrite an existing database of that name. STATS = 5 reports
      ' progress every 5 percent.
      command += ", NOUNLOAD, REPLACE, STATS = 5"
      result = GlobalVars.hpr5Conn.CallSQL(command, True, False)

    Catch ex As Exception
      resultEx = ex
      GlobalVars.hpr5Conn.SetConn(connStr)
      Return resultEx
    End Try
    GlobalVars.hpr5Conn.SetConn(connStr)
    Return result
  End Function

  ''' <summary>
  ''' Drops dbname after a Yes/No confirmation. Any non-Nothing result from CallSQL is treated as an
  ''' error and shown through its late-bound message property.
  ''' </summary>
  Friend Function dropDatabase(dbname As String)
    Dim result As Object
    Dim resultEx As Exception

    If MsgBox("Möchten Sie den Bestand " & dbname & " wirklich löschen?", MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then Return Nothing
    Try
      result = GlobalVars.hpr5Conn.CallSQL("DROP DATABASE [" & sqlName(dbname) & "]", True, False)
      If result IsNot Nothing Then
        MsgBox(result.message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Return result
      Else
        MsgBox("Bestand " & dbname & " wurde gelöscht", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Return Nothing
      End If
    Catch ex As Exception
      resultEx = ex
      Return resultEx
    End Try
  End Function

  ''' <summary>
  ''' Opens the given SqlConnection, switches it to master with USE and closes it again. Failures
  ''' are only shown in a message box.
  ''' </summary>
  Private Sub killConnections(DBname As String, myConn As SqlClient.SqlConnection)
    Dim commandText As String = "USE [master]"
    Dim cmd As New SqlCommand(commandText, myConn)

    Try
      myConn.Open()
      cmd.ExecuteNonQuery()
    Catch exp As Exception
      System.Windows.Forms.MessageBox.Show("Database Kill Connection Failure: " & vbCr & vbCr & exp.ToString)
    Finally
      If myConn.State = ConnectionState.Open Then myConn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Repeats the account dialog until it names a user or login not yet in the database and both
  ''' password fields match. It then creates the server login if needed and a database user with a
  ''' default schema of the same name. Cancelling the dialog returns False.
  ''' </summary>
  Friend Function addUser(hpr5SQLConn As clsConn) As Boolean
    Try
      Dim newUserLogin = New frmLogin
      Dim result As Object
      Dim msDS As clsMultiDS
      Dim dt As DataTable
      Dim row As DataRow

      Do
        newUserLogin.init(hpr5SQLConn.source, hpr5SQLConn.db, "", "", "Account")
        newUserLogin.ShowDialog()
        If newUserLogin.cancelAction = True Then
          Return False
        End If
        ' The True argument is passed only for this query, which runs the stored procedure
        ' sp_helpuser.
        msDS = New clsMultiDS("sp_helpuser", "sp_helpuser", hpr5SQLConn, True, Nothing, False)

        dt = msDS.DataTable("sp_helpuser")
        For Each row In dt.Rows
          If row("UserName") & "" = newUserLogin.txtUser.Text Or row("LoginName") & "" = newUserLogin.txtUser.Text Then
            MsgBox("Benutzer schon vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            ' A duplicate name skips the password check and jumps to the end of the loop body, so
            ' the dialog is shown again.
            GoTo retry01
          End If
        Next

        If newUserLogin.txtKennwort2.Text = newUserLogin.txtPWD.Text Then
          Exit Do
        Else
          MsgBox("Kennwort und Wiederholen stimmen nicht überein", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End If
retry01:
      Loop

      msDS = New clsMultiDS("SELECT name FROM master.sys.syslogins WHERE name='" & sqlText(newUserLogin.txtUser.Text) & "'", "syslogins", hpr5SQLConn, False, Nothing, False)
      dt = msDS.DataTable("syslogins")
      If dt.Rows.Count = 0 Then
        If newUserLogin.txtUser.Text.IndexOf("\") = -1 Then
          result = hpr5SQLConn.CallSQL("CREATE LOGIN [" & sqlName(newUserLogin.txtUser.Text) & "] WITH PASSWORD='" & sqlText(newUserLogin.txtPWD.Text) & "'", True, False)
        Else
          result = hpr5SQLConn.CallSQL("CREATE LOGIN [" & sqlName(newUserLogin.txtUser.Text) & "] FROM WINDOWS", True, False)
        End If
        If TypeOf result Is Exception Then
          MsgBox("Fehler beim Anlegen des Benutzers: " & DirectCast(result, Exception).Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
          Return False
        End If
      End If

      result = hpr5SQLConn.CallSQL("CREATE USER [" & sqlName(newUserLogin.txtUser.Text) & "] FOR LOGIN [" & sqlName(newUserLogin.txtUser.Text) & "] WITH DEFAULT_SCHEMA=[" & sqlName(newUserLogin.txtUser.Text) & "] ", True, False)
      If TypeOf result Is Exception Then
        MsgBox("Fehler beim Anlegen des Benutzers: " & DirectCast(result, Exception).Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Return False
      End If
      Return True
    Catch ex As Exception
      MsgBox("Fehler in Zeile 463: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Writes a full backup of the current database to a file the user picks. WITH FORMAT starts new
  ''' backup media, so an existing file at that path is overwritten. The path is resolved on the
  ''' database server machine.
  ''' </summary>
  Friend Function backupSQLDB() As Boolean
    Dim dlgSaveFile As New SaveFileDialog
    Dim sqlCMD As String
    Dim result As Exception

    dlgSaveFile.CheckPathExists = True
    dlgSaveFile.DefaultExt = ".bak"
    dlgSaveFile.Filter = ".bak|.bak"
    dlgSaveFile.Title = "Verzeichnis und Name der Bakupdatei"
    If My.Settings.SQLNetDrive.Length > 0 Then dlgSaveFile.InitialDirectory = My.Settings.SQLNetDrive
    dlgSaveFile.ShowDialog()

    ' A cancelled dialog leaves FileName empty, so nothing is backed up.
    If dlgSaveFile.FileName = "" Then Return False

    ' Stores the chosen folder as the starting folder for the next backup.
    My.Settings.SQLNetDrive = IO.Path.GetDirectoryName(dlgSaveFile.FileName)

    sqlCMD = "BACKUP DATABASE [" & sqlName(GlobalVars.hpr5Conn.db) & "] TO DISK = '" & sqlText(dlgSaveFile.FileName) & "' WITH FORMAT, MEDIANAME = '" & sqlText(dlgSaveFile.FileName) & "', NAME = 'Full Backup of " & sqlText(GlobalVars.hpr5Conn.db) & "';"

    Try
      dlgSaveFile = Nothing
      result = GlobalVars.hpr5Conn.CallSQL(sqlCMD, True, False)
      ' As in dropDatabase, any returned object is treated as the error.
      If result IsNot Nothing Then
        MsgBox(result.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Return False
      Else
        MsgBox("Sichern der Datenbank " & GlobalVars.hpr5Conn.db & " beendet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
      End If
      Return True
    Catch ex As Exception
      MsgBox("Fehler beim Komprimieren: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Builds a connection straight from a connection string, without a dialog. Returns Nothing after
  ''' a message if that fails.
  ''' </summary>
  Friend Function getSQLConn(connStr As String) As clsConn
    Dim login As New clsLogin(connStr)
    Try
      Dim liConn As clsConn = login.GetConn
      liConn.SetConn(login.GetConnStr)
      Return liConn
    Catch exp As Exception
      MsgBox("Fehler in Zeile 61: " & exp.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
      Return Nothing
    End Try
  End Function

  Friend Function getSQLConn(serverName As String, db As String, authMode As String, userId As String) As clsConn
    Dim login As New frmLogin
    Dim result As clsConn = Nothing

    Try
      login.init(serverName, db, authMode, userId, "Anmelden")

      ' With authentication mode "W" (in either case) the login runs directly with empty
      ' credentials and no dialog. Every other mode shows the dialog, which the user may cancel.
      If authMode.ToUpper = "W" Then
        login.do_login("", "", serverName, db, "Anmelden", authMode, False, False)
      Else
        login.ShowDialog()

        If login.cancelAction = True Then
          Return Nothing
        End If
      End If
      ' result stays Nothing unless the login reports success. Exceptions are shown and also give
      ' Nothing.
      If login.getLoginSuccess Then result = login.getConn
      login.Close()
      login = Nothing
    Catch exp As Exception
      MsgBox("Fehler in Zeile 19410:" & exp.Message & vbCrLf & exp.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
    End Try
    Return result

  End Function

End Module
