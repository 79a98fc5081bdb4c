' Stand-in für den Jet/ACE-OLE-DB-Provider (System.Data.OleDb) über SQLite: eine "Access-Datei"
' ist eine SQLite-Datei gleichen Namens (Mono.Data.Sqlite); eine Excel-Mappe (Extended
' Properties=Excel ...) wird über NPOI gelesen.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection
        Inherits DbConnection

        Private connStr As String = ""
        Friend Sqlite As SqliteConnection
        Friend Excel As JetExcel
        Private privState As ConnectionState = ConnectionState.Closed

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return connStr
            End Get
            Set(value As String)
                connStr = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' Wert eines Schlüssels der Jet-Verbindungszeichenfolge, ohne Anführungszeichen.
        ''' </summary>
        Friend Function getKey(ByVal key As String) As String
            Dim b As New DbConnectionStringBuilder()
            b.ConnectionString = connStr
            Dim v As Object = Nothing
            If b.TryGetValue(key, v) Then Return CStr(v).Trim("'"c, """"c, " "c)
            Return ""
        End Function

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return getKey("Data Source")
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return DataSource
            End Get
        End Property

        ''' <summary>Die Datei, die Open öffnet.</summary>
        Friend Overridable Function datei() As String
            Return DataSource
        End Function

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return privState
            End Get
        End Property

        Public Overrides Sub Open()
            Dim file As String = realPath(datei().Replace("\"c, IO.Path.DirectorySeparatorChar))
            Try
                If getKey("Extended Properties").StartsWith("Excel", StringComparison.OrdinalIgnoreCase) Then
                    Excel = New JetExcel(file, Not getKey("Extended Properties").ToUpper.Replace(" ", "").Contains("HDR=NO"))
                Else
                    ' Jet legt keine Datei an: eine fehlende Datenbank ist ein Fehler. Wie bei OLE DB
                    ' bleiben geschlossene Verbindungen im Pool (ReleaseObjectPool gibt sie frei).
                    JetSql.registerFunctions()
                    Sqlite = New SqliteConnection("Data Source=" & file & ";FailIfMissing=True;Pooling=True")
                    ' Bleibt die Verbindung offen liegen, legte der Finalizer der SqliteConnection ihr Handle
                    ' in den Pool, während der Finalizer des Handles die Datei schließt: das nächste Open
                    ' derselben Datei nähme das geschlossene Handle und stürzte in sqlite3_create_function
                    ' ab. Ohne ihn schließt allein der Finalizer des Handles die Datei.
                    GC.SuppressFinalize(Sqlite)
                    Sqlite.Open()
                    ' Access setzt die Beziehungen der Datei durch (ON DELETE CASCADE), SQLite nur auf Wunsch
                    Using cmd As New SqliteCommand("PRAGMA foreign_keys = ON", Sqlite)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            Catch ex As Exception
                Throw New OleDbException(ex.Message, ex)
            End Try
            privState = ConnectionState.Open
        End Sub

        ''' <summary>
        ''' Der Pfad mit der Schreibweise der Dateien auf der Platte: Windows-Pfade kümmern sich nicht
        ''' um Groß- und Kleinschreibung, und SQLite öffnet die Datei ohne MONO_IOMAP.
        ''' </summary>
        Private Shared ReadOnly realPaths As New Dictionary(Of String, String)

        Private Shared Function realPath(ByVal p As String) As String
            Dim full As String = IO.Path.GetFullPath(p)
            SyncLock realPaths
                If realPaths.ContainsKey(full) Then Return realPaths(full)
            End SyncLock
            Dim parent As String = IO.Path.GetDirectoryName(full)
            If parent Is Nothing Then Return full
            parent = realPath(parent)
            Dim name As String = IO.Path.GetFileName(full)
            If IO.Directory.Exists(parent) Then
                Dim entries As String() = IO.Directory.GetFileSystemEntries(parent)
                Dim hit As String = If(entries.FirstOrDefault(Function(e) IO.Path.GetFileName(e) = name),
                                       entries.FirstOrDefault(Function(e) String.Equals(IO.Path.GetFileName(e), name, StringComparison.OrdinalIgnoreCase)))
                If hit IsNot Nothing Then
                    SyncLock realPaths
                        realPaths(full) = hit
                    End SyncLock
                    Return hit
                End If
            End If
            Return IO.Path.Combine(parent, name)
        End Function

        Public Overrides Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
            Excel = Nothing
            privState = ConnectionState.Closed
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return Sqlite.BeginTransaction()
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        Public Shared Sub ReleaseObjectPool()
            SqliteConnection.ClearAllPools()
        End Sub

        ''' <summary>
        ''' Tables: TABLE_NAME/TABLE_TYPE der Tabellen (bei Excel die Blätter als "Name$");
        ''' Foreign_Keys: PK_TABLE_NAME, FK_TABLE_NAME, FK_NAME, DELETE_RULE.
        ''' restrictions(3) schränkt Tables auf den Typ ein.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim dt As New DataTable(schema.ToString)
            If schema = OleDbSchemaGuid.Tables Then
                dt.Columns.Add("TABLE_NAME")
                dt.Columns.Add("TABLE_TYPE")
                Dim names As IEnumerable(Of String)
                If Excel IsNot Nothing Then
                    names = Excel.sheetNames.Select(Function(n) If(n.Contains(" "), "'" & n & "$'", n & "$"))
                Else
                    names = JetSql.tableNames(Sqlite)
                End If
                For Each n As String In names
                    If restrictions Is Nothing OrElse restrictions.Length < 4 OrElse restrictions(3) Is Nothing OrElse CStr(restrictions(3)) = "TABLE" Then dt.Rows.Add(n, "TABLE")
                Next
            ElseIf schema = OleDbSchemaGuid.Foreign_Keys Then
                For Each c As String In {"PK_TABLE_NAME", "PK_COLUMN_NAME", "FK_TABLE_NAME", "FK_COLUMN_NAME", "FK_NAME", "DELETE_RULE"}
                    dt.Columns.Add(c)
                Next
                For Each t As String In JetSql.tableNames(Sqlite)
                    Using cmd As New SqliteCommand("PRAGMA foreign_key_list([" & t & "])", Sqlite), rd As SqliteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            dt.Rows.Add(rd("table"), rd("to"), t, rd("from"), "", rd("on_delete"))
                        End While
                    End Using
                Next
            End If
            Return dt
        End Function

        ''' <summary>
        ''' Columns: TABLE_NAME, COLUMN_NAME und COLUMN_DEFAULT (der Vorgabeausdruck, sonst Null)
        ''' der Spalten der Tabelle restrictionValues(2).
        ''' </summary>
        Public Overrides Function GetSchema(ByVal collectionName As String, ByVal restrictionValues As String()) As DataTable
            If Not String.Equals(collectionName, "Columns", StringComparison.OrdinalIgnoreCase) Then Return MyBase.GetSchema(collectionName, restrictionValues)
            Dim dt As New DataTable("Columns")
            For Each c As String In {"TABLE_NAME", "COLUMN_NAME", "COLUMN_DEFAULT"}
                dt.Columns.Add(c)
            Next
            ' Die Spalten einer Excel-Mappe haben keine Vorgaben
            If Excel IsNot Nothing Then Return dt
            Using cmd As New SqliteCommand("PRAGMA table_info([" & restrictionValues(2) & "])", Sqlite), rd As SqliteDataReader = cmd.ExecuteReader()
                While rd.Read()
                    dt.Rows.Add(restrictionValues(2), rd("name"), rd("dflt_value"))
                End While
            End Using
            Return dt
        End Function

    End Class

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = Guid.NewGuid()
        Public Shared ReadOnly Foreign_Keys As Guid = Guid.NewGuid()
    End Class

End Namespace
