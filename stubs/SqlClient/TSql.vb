' Ersatz für Microsoft SQL Server (System.Data.SqlClient) über SQLite: führt das T-SQL aus, das
' HPR sendet. Anweisungen an den Server (Datenbanken anlegen, löschen, sichern, wiederherstellen,
' verkleinern; Anmeldungen, Benutzer, Rollen; USE) gehen an SqlInstanz. Die Systemsichten
' (sys.databases/sysdatabases, sys.master_files, syslogins, [db].INFORMATION_SCHEMA.TABLES) werden
' für die Anweisung als temporäre Tabellen gefüllt. Übrige Anweisungen gehen an den Jet-Ersatz,
' nachdem die T-SQL-Eigenheiten übersetzt sind: dbo., N'..', @Parameter nach Namen, SERVERPROPERTY,
' SUSER_NAME(), CURRENT_USER, IS_SRVROLEMEMBER, IS_ROLEMEMBER, @@ROWCOUNT, Text für Datumsspalten
' (der Server wandelt '31.12.2025' selbst in ein Datum) und in CREATE/ALTER die Typen in [ ],
' (max), smallmoney, IDENTITY, CLUSTERED, WITH (...), ON [PRIMARY] und UNIQUE (NULL gleich NULL). Gespeicherte Prozeduren
' (CREATE PROCEDURE) stehen in der Tabelle sysprocedures der Datenbank und laufen Anweisung für
' Anweisung mit ihren Parametern als Variablen (SELECT @v = ..., SET @v = ...).
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' Runs SqlCommand text against SQLite instead of sending it to a server. ausfuehren splits the
    ''' batch with teilen. Each statement goes either to SqlInstanz through anServer, or through
    ''' umschreiben and then datumsLiterale and ddl. The resulting SQL runs through an OleDbCommand,
    ''' or directly on the SQLite connection for CREATE. Named and positional parameters are
    ''' collected in werte and bound again as ? placeholders in token order.
    ''' </summary>
    Friend Module TSql

        Private Const Optionen As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Private ReadOnly vergleiche As New HashSet(Of String) From {"=", "<>", "<", ">", "<=", ">="}
        Private ReadOnly funktionen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "SERVERPROPERTY", "SUSER_NAME", "SUSER_SNAME", "IS_SRVROLEMEMBER", "IS_ROLEMEMBER"}
        Private ReadOnly datumsFormate As String() = {"d.M.yyyy", "d.M.yyyy H:m", "d.M.yyyy H:m:s", "yyyy-M-d", "yyyy-M-d H:m:s", "yyyy-M-dTH:m:s", "yyyyMMdd"}

        ''' <summary>
        ''' Führt Text oder Prozedur des Befehls aus. Bei mehreren Anweisungen (durch ; getrennt)
        ''' liefert der Leser das erste Ergebnis mit Spalten.
        ''' </summary>
        Friend Function ausfuehren(ByVal cmd As SqlCommand, ByVal behavior As CommandBehavior) As DbDataReader
            Dim conn As SqlConnection = cmd.Verbindung
            If cmd.CommandType = CommandType.StoredProcedure Then Return prozedur(conn, cmd)
            Dim werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To cmd.Parameters.Count - 1
                Dim p As DbParameter = cmd.Parameters(i)
                werte("#" & i) = p.Value
                If p.ParameterName <> "" Then werte(p.ParameterName.Trim.TrimStart("@"c)) = p.Value
            Next
            Dim anweisungen As List(Of String) = teilen(cmd.CommandText)
            If anweisungen.Count = 1 Then Return anweisung(conn, anweisungen(0), werte, behavior)
            ' With several statements the reader holds only the first result that has columns, and
            ' behavior is not passed on. SqlClient's reader, by contrast, offers every result set
            ' through NextResult and honors the CommandBehavior.
            Return ergebnis(conn, anweisungen, werte, False).CreateDataReader()
        End Function

        ''' <summary>
        ''' Die Anweisungen eines Stapels, ohne Kommentarzeilen; CREATE PROCEDURE bleibt ganz.
        ''' </summary>
        Private Function teilen(ByVal sql As String) As List(Of String)
            sql = String.Join(vbLf, sql.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None).Where(Function(z) Not z.TrimStart.StartsWith("--")))
            Dim teile As New List(Of String)
            If passt(sql, "CREATE\s+PROC").Success Then
                teile.Add(sql)
            Else
                Dim sb As New Text.StringBuilder
                For Each t As String In JetSql.tokenize(sql)
                    If t = ";" Then
                        teile.Add(sb.ToString)
                        sb.Clear()
                    Else
                        sb.Append(t)
                    End If
                Next
                teile.Add(sb.ToString)
            End If
            Return teile.Where(Function(s) s.Trim <> "").ToList
        End Function

        ''' <summary>
        ''' Führt die Anweisungen nacheinander aus und gibt das erste Ergebnis mit Spalten zurück.
        ''' Mit variablen ist SELECT/SET @v = ... eine Zuweisung (Rumpf einer Prozedur).
        ''' </summary>
        Private Function ergebnis(ByVal conn As SqlConnection, ByVal anweisungen As List(Of String), ByVal werte As Dictionary(Of String, Object), ByVal variablen As Boolean) As DataTable
            Dim dt As DataTable = Nothing
            For Each a As String In anweisungen
                If passt(a, "SET\s+NOCOUNT\b").Success Then Continue For
                Dim zuweisung As Match = passt(a, "(?:SELECT|SET)\s+@(?<v>\w+)\s*=\s*(?<a>.*)$")
                If variablen AndAlso zuweisung.Success Then
                    Using rd As DbDataReader = anweisung(conn, "SELECT " & zuweisung.Groups("a").Value, werte, CommandBehavior.Default)
                        If rd.Read() Then werte(zuweisung.Groups("v").Value) = rd.GetValue(0)
                    End Using
                Else
                    Using rd As DbDataReader = anweisung(conn, a, werte, CommandBehavior.Default)
                        If dt Is Nothing AndAlso rd.FieldCount > 0 Then
                            dt = New DataTable
                            dt.Load(rd)
                        End If
                    End Using
                End If
            Next
            Return If(dt, New DataTable)
        End Function

        Private Function passt(ByVal sql As String, ByVal muster As String) As Match
            Return Regex.Match(sql, "^\s*" & muster, Optionen)
        End Function

        ''' <summary>Muster eines Namens (bar oder in [ ]) bzw. eines Textes ('..' oder N'..').</summary>
        Private Function namensMuster(ByVal g As String) As String
            Return "(?<" & g & ">\[(?:[^\]]|\]\])*\]|[\w$#@]+)"
        End Function

        Private Function textMuster(ByVal g As String) As String
            Return "N?'(?<" & g & ">(?:[^']|'')*)'"
        End Function

        Private Function wert(ByVal m As Match, ByVal g As String) As String
            Dim v As String = m.Groups(g).Value
            If v.StartsWith("[") Then Return ohneKlammern(v)
            Return v.Replace("''", "'")
        End Function

        Private Function ohneKlammern(ByVal name As String) As String
            If name.StartsWith("[") AndAlso name.EndsWith("]") Then Return name.Substring(1, name.Length - 2).Replace("]]", "]")
            Return name
        End Function

        Private Function anweisung(ByVal conn As SqlConnection, ByVal sql As String, ByVal werte As Dictionary(Of String, Object), ByVal behavior As CommandBehavior) As DbDataReader
            Dim server As DataTable = anServer(conn, sql)
            If server IsNot Nothing Then Return server.CreateDataReader()
            Dim liste As New List(Of Object)
            Dim text As String = umschreiben(conn, sql, werte, liste)
            ' CREATE ist nach ddl() schon SQL für SQLite
            If passt(text, "CREATE\b").Success Then Return New SqliteCommand(text, conn.Sqlite).ExecuteReader(behavior)
            Dim cmd As New OleDbCommand(text, conn)
            For Each v As Object In liste
                ' bit hält 1 für wahr
                cmd.Parameters.Add(New OleDbParameter() With {.Value = If(TypeOf v Is Boolean, If(CBool(v), 1, 0), v)})
            Next
            Return cmd.ExecuteReader(behavior)
        End Function

        ''' <summary>
        ''' Führt eine Anweisung an den Server aus und gibt ihr Ergebnis zurück (leer, wenn sie
        ''' keines hat); Nothing, wenn die Anweisung nicht an den Server geht.
        ''' </summary>
        Private Function anServer(ByVal conn As SqlConnection, ByVal sql As String) As DataTable
            Dim leer As New DataTable
            Dim m As Match = passt(sql, "CREATE\s+DATABASE\s+" & namensMuster("db"))
            If m.Success Then SqlInstanz.datenbankAnlegen(conn, wert(m, "db")) : Return leer
            m = passt(sql, "DROP\s+DATABASE\s+" & namensMuster("db"))
            If m.Success Then SqlInstanz.datenbankLoeschen(conn, wert(m, "db")) : Return leer
            m = passt(sql, "BACKUP\s+DATABASE\s+" & namensMuster("db") & "\s+TO\s+DISK\s*=\s*" & textMuster("f"))
            If m.Success Then SqlInstanz.sichern(conn, wert(m, "db"), wert(m, "f")) : Return leer
            m = passt(sql, "RESTORE\s+FILELISTONLY\s+FROM\s+DISK\s*=\s*" & textMuster("f"))
            If m.Success Then Return SqlInstanz.dateiliste(wert(m, "f"))
            m = passt(sql, "RESTORE\s+DATABASE\s+" & namensMuster("db") & "\s+FROM\s+DISK\s*=\s*" & textMuster("f") & "(?<r>.*)")
            If m.Success Then SqlInstanz.wiederherstellen(conn, wert(m, "db"), wert(m, "f"), Regex.IsMatch(m.Groups("r").Value, "\bREPLACE\b", Optionen)) : Return leer
            m = passt(sql, "DBCC\s+SHRINKDATABASE\s*\(\s*(?:" & textMuster("t") & "|" & namensMuster("db") & ")")
            If m.Success Then SqlInstanz.verkleinern(conn, If(m.Groups("t").Success, wert(m, "t"), wert(m, "db"))) : Return leer
            m = passt(sql, "USE\s+" & namensMuster("db"))
            If m.Success Then conn.ChangeDatabase(wert(m, "db")) : Return leer
            m = passt(sql, "CREATE\s+LOGIN\s+" & namensMuster("l") & "\s+(?:FROM\s+WINDOWS|WITH\s+PASSWORD\s*=\s*" & textMuster("p") & ")")
            If m.Success Then SqlInstanz.anmeldungAnlegen(conn, wert(m, "l"), If(m.Groups("p").Success, wert(m, "p"), Nothing)) : Return leer
            m = passt(sql, "ALTER\s+LOGIN\s+" & namensMuster("l") & "\s+WITH\s+PASSWORD\s*=\s*" & textMuster("p") & "(?:\s*,?\s*OLD_PASSWORD\s*=\s*" & textMuster("o") & ")?")
            If m.Success Then SqlInstanz.kennwortAendern(conn, wert(m, "l"), wert(m, "p"), If(m.Groups("o").Success, wert(m, "o"), Nothing)) : Return leer
            m = passt(sql, "CREATE\s+USER\s+" & namensMuster("u") & "\s+(?:FOR|FROM)\s+LOGIN\s+" & namensMuster("l"))
            If m.Success Then SqlInstanz.benutzerAnlegen(conn, wert(m, "u"), wert(m, "l")) : Return leer
            m = passt(sql, "CREATE\s+PROC(?:EDURE)?\s+(?:" & namensMuster("s") & "\s*\.\s*)?" & namensMuster("p"))
            If m.Success Then SqlInstanz.prozedurAnlegen(conn, wert(m, "p"), sql) : Return leer
            Return Nothing
        End Function

        ''' <summary>
        ''' Das SQL für den Jet-Ersatz; liste erhält die Parameterwerte in der Reihenfolge ihrer
        ''' Platzhalter ?.
        ''' </summary>
        Private Function umschreiben(ByVal conn As SqlConnection, ByVal sql As String, ByVal werte As Dictionary(Of String, Object), ByVal liste As List(Of Object)) As String
            Dim toks As List(Of String) = JetSql.tokenize(sql)
            Dim aus As New List(Of String)
            Dim naechster As Integer = 0
            Dim i As Integer = 0
            While i < toks.Count
                Dim t As String = toks(i)
                Dim folgt As String = If(i + 1 < toks.Count, toks(i + 1), "")
                If t = "@" AndAlso folgt = "@" Then
                    ' @@ROWCOUNT
                    aus.Add("changes()")
                    i += 3
                    Continue While
                ElseIf t = "@" AndAlso folgt <> "" AndAlso Char.IsLetter(folgt(0)) Then
                    If Not werte.ContainsKey(folgt) Then Throw New SqlException("Die skalare Variable ""@" & folgt & """ muss deklariert werden.")
                    liste.Add(werte(folgt))
                    aus.Add("?")
                    i += 2
                    Continue While
                ElseIf t = "?" Then
                    liste.Add(werte("#" & naechster))
                    naechster += 1
                ElseIf (t = "N" OrElse t = "n") AndAlso folgt.StartsWith("'") Then
                    i += 1
                    Continue While
                ElseIf istName(t) Then
                    Dim teile As New List(Of String) From {t}
                    Dim j As Integer = i + 1
                    While j + 1 < toks.Count AndAlso toks(j) = "."
                        If toks(j + 1) = "." Then
                            teile.Add("")
                            j += 1
                        ElseIf istName(toks(j + 1)) Then
                            teile.Add(toks(j + 1))
                            j += 2
                        Else
                            Exit While
                        End If
                    End While
                    Dim ersatz As String = katalogName(conn, teile)
                    If ersatz Is Nothing Then
                        j = i
                        ersatz = funktion(conn, toks, j)
                    End If
                    If ersatz IsNot Nothing Then
                        aus.Add(ersatz)
                        i = j
                        Continue While
                    End If
                End If
                aus.Add(t)
                i += 1
            End While
            Return ddl(datumsLiterale(conn.Sqlite, aus))
        End Function

        Private Function istName(ByVal t As String) As Boolean
            Return t.StartsWith("[") OrElse Char.IsLetter(t(0)) OrElse t(0) = "_"c
        End Function

        ''' <summary>
        ''' Eine Systemsicht als gefüllte temporäre Tabelle, ein Name mit dbo. ohne das Schema;
        ''' Nothing bei jedem anderen Namen.
        ''' </summary>
        Private Function katalogName(ByVal conn As SqlConnection, ByVal teile As List(Of String)) As String
            Dim n As List(Of String) = teile.Select(AddressOf ohneKlammern).ToList
            Dim objekt As String = n(n.Count - 1).ToLowerInvariant
            Dim schema As String = If(n.Count > 1, n(n.Count - 2).ToLowerInvariant, "")
            Dim db As String = If(n.Count > 2 AndAlso n(n.Count - 3) <> "", n(n.Count - 3), conn.Database)
            Dim dt As DataTable
            If objekt = "tables" AndAlso schema = "information_schema" Then
                dt = SqlInstanz.tabellen(db)
            ElseIf (objekt = "databases" AndAlso schema = "sys") OrElse objekt = "sysdatabases" Then
                dt = SqlInstanz.datenbanken()
            ElseIf objekt = "master_files" AndAlso schema = "sys" Then
                dt = SqlInstanz.dateien()
            ElseIf objekt = "syslogins" Then
                dt = SqlInstanz.anmeldungen()
            ElseIf schema = "dbo" Then
                Return teile(teile.Count - 1)
            Else
                Return Nothing
            End If
            Dim tabelle As String = "[katalog_" & objekt & "]"
            Using cmd As New SqliteCommand("DROP TABLE IF EXISTS temp." & tabelle & "; CREATE TEMP TABLE " & tabelle & " (" &
                                           String.Join(",", dt.Columns.Cast(Of DataColumn).Select(Function(c) "[" & c.ColumnName & "]")) & ")", conn.Sqlite)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO temp." & tabelle & " VALUES (" & String.Join(",", dt.Columns.Cast(Of DataColumn).Select(Function(c) "@p" & c.Ordinal)) & ")"
                For Each r As DataRow In dt.Rows
                    cmd.Parameters.Clear()
                    For Each c As DataColumn In dt.Columns
                        cmd.Parameters.AddWithValue("@p" & c.Ordinal, r(c))
                    Next
                    cmd.ExecuteNonQuery()
                Next
            End Using
            Return "temp." & tabelle
        End Function

        ''' <summary>
        ''' Eine Funktion des Servers an Stelle i als Literal (i steht danach hinter ihr); Nothing,
        ''' wenn dort keine steht. Ihre Argumente sind Textliterale.
        ''' </summary>
        Private Function funktion(ByVal conn As SqlConnection, ByVal toks As List(Of String), ByRef i As Integer) As String
            If toks(i).Equals("CURRENT_USER", StringComparison.OrdinalIgnoreCase) Then
                i += 1
                Return literal(conn.Benutzer)
            End If
            If Not funktionen.Contains(toks(i)) Then Return Nothing
            Dim j As Integer = i + 1
            While j < toks.Count AndAlso Char.IsWhiteSpace(toks(j)(0))
                j += 1
            End While
            If j >= toks.Count OrElse toks(j) <> "(" Then Return Nothing
            Dim args As New List(Of String)
            While j < toks.Count AndAlso toks(j) <> ")"
                If toks(j).StartsWith("'") Then args.Add(toks(j).Substring(1, toks(j).Length - 2).Replace("''", "'"))
                j += 1
            End While
            Dim f As String = toks(i).ToUpperInvariant
            i = j + 1
            Select Case f
                Case "SERVERPROPERTY"
                    Return literal(SqlInstanz.eigenschaft(args(0)))
                Case "SUSER_NAME", "SUSER_SNAME"
                    Return literal(conn.Anmeldung)
                Case "IS_SRVROLEMEMBER"
                    Return literal(SqlInstanz.istServerrolle(If(args.Count > 1, args(1), conn.Anmeldung), args(0)))
                Case Else
                    Return literal(SqlInstanz.istRolle(conn, args(0), If(args.Count > 1, args(1), conn.Benutzer)))
            End Select
        End Function

        Private Function literal(ByVal v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return "NULL"
            If TypeOf v Is String Then Return "'" & CStr(v).Replace("'", "''") & "'"
            Return CStr(v)
        End Function

        ''' <summary>
        ''' Ein Textliteral, das ein Datum ist, so wie Datumsspalten es halten; sonst Nothing.
        ''' </summary>
        Private Function datumsText(ByVal t As String) As String
            Dim d As Date
            ' Only the fixed formats in datumsFormate, read with the invariant culture, count as
            ' dates. SQL Server reads date strings according to the session's language and
            ' DATEFORMAT settings.
            If t.Length > 2 AndAlso t.StartsWith("'") AndAlso Date.TryParseExact(t.Substring(1, t.Length - 2).Trim, datumsFormate, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                Return "'" & JetSql.dateText(d) & "'"
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Der SQL Server wandelt Text, der mit einer Datumsspalte verglichen oder ihr zugewiesen
        ''' wird, in ein Datum: solche Literale werden als Datumstext geschrieben (Vergleich mit
        ''' einer Spalte, SET Spalte = '..', INSERT (Spalten) VALUES (..)).
        ''' </summary>
        Private Function datumsLiterale(ByVal cn As SqliteConnection, ByVal toks As List(Of String)) As String
            If Not toks.Any(Function(t) datumsText(t) IsNot Nothing) Then Return String.Concat(toks)
            Dim tabellen As List(Of String) = JetSql.tableNames(cn)
            Dim spalten As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each t As String In toks.Select(AddressOf ohneKlammern).Distinct(StringComparer.OrdinalIgnoreCase)
                If tabellen.Contains(t, StringComparer.OrdinalIgnoreCase) Then
                    Using c As New SqliteCommand("PRAGMA table_info([" & t & "])", cn), rd As SqliteDataReader = c.ExecuteReader()
                        While rd.Read()
                            If rd("type").ToString.ToUpperInvariant.Contains("DATE") Then spalten.Add(rd("name").ToString)
                        End While
                    End Using
                End If
            Next
            Dim w As List(Of Integer) = Enumerable.Range(0, toks.Count).Where(Function(k) Not Char.IsWhiteSpace(toks(k)(0))).ToList
            ' INSERT: Spalte jedes Wertes in VALUES (..)
            Dim spalteVon As New Dictionary(Of Integer, String)
            If toks(w(0)).Equals("INSERT", StringComparison.OrdinalIgnoreCase) Then
                Dim namen As New List(Of String)
                Dim tiefe As Integer = 0, pos As Integer = 0, inWerten As Boolean = False
                For Each k As Integer In w
                    Dim t As String = toks(k)
                    If t = "(" Then
                        tiefe += 1
                        pos = 0
                    ElseIf t = ")" Then
                        tiefe -= 1
                    ElseIf t = "," AndAlso tiefe = 1 Then
                        pos += 1
                    ElseIf t.Equals("VALUES", StringComparison.OrdinalIgnoreCase) Then
                        inWerten = True
                    ElseIf tiefe = 1 AndAlso Not inWerten Then
                        namen.Add(ohneKlammern(t))
                    ElseIf tiefe = 1 AndAlso pos < namen.Count Then
                        spalteVon(k) = namen(pos)
                    End If
                Next
            End If
            For x As Integer = 0 To w.Count - 1
                Dim d As String = datumsText(toks(w(x)))
                If d Is Nothing Then Continue For
                ' A date text is rewritten only when it stands beside a comparison operator next
                ' to a date column, or as an INSERT value for one. In other positions, such as
                ' BETWEEN, IN or function arguments, it stays plain text, whereas SQL Server
                ' converts it there too.
                If (spalteVon.ContainsKey(w(x)) AndAlso spalten.Contains(spalteVon(w(x)))) OrElse
                   (x >= 2 AndAlso vergleiche.Contains(toks(w(x - 1))) AndAlso spalten.Contains(ohneKlammern(toks(w(x - 2))))) OrElse
                   (x + 2 < w.Count AndAlso vergleiche.Contains(toks(w(x + 1))) AndAlso spalten.Contains(ohneKlammern(toks(w(x + 2))))) Then
                    toks(w(x)) = d
                End If
            Next
            Return String.Concat(toks)
        End Function

        ''' <summary>
        ''' CREATE und ALTER: was SQLite vom T-SQL nicht kennt. Eine IDENTITY-Spalte wird INTEGER PRIMARY
        ''' KEY AUTOINCREMENT (Werte vergibt SQLite wie der Server sie, der CommandBuilder lässt sie aus)
        ''' und ersetzt den Primärschlüssel der Tabelle.
        ''' </summary>
        Private Function ddl(ByVal sql As String) As String
            If Not passt(sql, "(CREATE|ALTER)\b").Success Then Return sql
            sql = Regex.Replace(sql, "\[(bigint|int|smallint|tinyint|bit|real|float|money|smallmoney|decimal|numeric|datetime|smalldatetime|date|char|nchar|varchar|nvarchar|text|ntext|image|uniqueidentifier|varbinary)\]", "$1", Optionen)
            sql = Regex.Replace(sql, "\(\s*max\s*\)", "", Optionen)
            sql = Regex.Replace(sql, "\bsmallmoney\b", "money", Optionen)
            sql = Regex.Replace(sql, "\b(NON)?CLUSTERED\b", "", Optionen)
            sql = Regex.Replace(sql, "\bWITH\s*\([^()]*\)", "", Optionen)
            sql = Regex.Replace(sql, "\b(TEXTIMAGE_)?ON\s+\[PRIMARY\]", "", Optionen)
            Dim m As Match = Regex.Match(sql, "(?<s>[\[\w\]]+)\s+\w+\s+IDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?(?<r>[^,)]*)", Optionen)
            If m.Success Then
                ' The seed and increment of IDENTITY(seed, increment) are dropped, so numbering
                ' follows SQLite's AUTOINCREMENT from 1 in steps of 1. SQL Server starts at the
                ' seed and steps by the increment.
                sql = sql.Substring(0, m.Index) & m.Groups("s").Value & " INTEGER PRIMARY KEY AUTOINCREMENT" & Regex.Replace(m.Groups("r").Value, "\bPRIMARY\s+KEY\b", "", Optionen) & sql.Substring(m.Index + m.Length)
                sql = Regex.Replace(sql, ",\s*CONSTRAINT\s+[\[\w\]]+\s+PRIMARY\s+KEY\s*\([^()]*\)", "", Optionen)
            End If
            ' UNIQUE: beim Server gleicht NULL dem NULL, SQLite hält NULLs für verschieden. Auslöser weisen daher
            ' eine Zeile ab, deren Spalten (mit IS verglichen, NULL IS NULL) eine andere Zeile schon hat.
            Dim tabelle As String = passt(sql, "CREATE\s+(?:TABLE|UNIQUE\s+INDEX\s+\S+\s+ON)\s+(?<t>[\[\w\]]+)").Groups("t").Value
            For Each u As Match In Regex.Matches(If(tabelle = "", "", sql), "(?:CONSTRAINT|UNIQUE\s+INDEX)\s+(?<n>[\[\w\]]+)\s+(?:UNIQUE|ON\s+[\[\w\]]+)\s*\((?<s>[^()]*)\)", Optionen)
                Dim n As String = ohneKlammern(u.Groups("n").Value)
                Dim wann As String = " ON " & tabelle & " WHEN (SELECT count(*) FROM " & tabelle & " WHERE " & String.Join(" AND ", Regex.Matches(u.Groups("s").Value, "(\[[^\]]*\]|\w+)(\s*\b(?:ASC|DESC)\b)?", Optionen).Cast(Of Match).Select(Function(c) c.Groups(1).Value & " IS NEW." & c.Groups(1).Value)) & ") > 1 BEGIN SELECT RAISE(ABORT, 'UNIQUE constraint failed: " & n & "'); END"
                sql &= "; CREATE TRIGGER [" & n & "_ins] AFTER INSERT" & wann & "; CREATE TRIGGER [" & n & "_upd] AFTER UPDATE" & wann
            Next
            Return sql
        End Function

        ''' <summary>
        ''' Gespeicherte Prozeduren: die des Servers (sp_...) und die der Datenbank
        ''' (sysprocedures). Ausgabeparameter erhalten den Wert ihrer Variablen.
        ''' </summary>
        Private Function prozedur(ByVal conn As SqlConnection, ByVal cmd As SqlCommand) As DbDataReader
            Dim name As String = ohneKlammern(cmd.CommandText.Split("."c).Last.Trim)
            Dim p As New Dictionary(Of String, DbParameter)(StringComparer.OrdinalIgnoreCase)
            For Each par As DbParameter In cmd.Parameters
                p(par.ParameterName.Trim.TrimStart("@"c)) = par
            Next
            Dim arg As Func(Of String, String) = Function(n) If(p.ContainsKey(n), CStr(p(n).Value), "")
            Dim dazu As Boolean = name.StartsWith("sp_add", StringComparison.OrdinalIgnoreCase)
            ' Only sp_helpuser and the four role-member procedures are built in. Any other name,
            ' sp_ or not, is looked up in sysprocedures and throws when it is not stored there,
            ' while SQL Server itself provides many more system procedures.
            Select Case name.ToLowerInvariant
                Case "sp_helpuser"
                    Return SqlInstanz.helpuser(conn).CreateDataReader()
                Case "sp_addsrvrolemember", "sp_dropsrvrolemember"
                    SqlInstanz.serverrolle(conn, arg("loginame"), arg("rolename"), dazu)
                    Return New DataTable().CreateDataReader()
                Case "sp_addrolemember", "sp_droprolemember"
                    SqlInstanz.datenbankrolle(conn, arg("rolename"), arg("membername"), dazu)
                    Return New DataTable().CreateDataReader()
            End Select

            Dim def As DataTable = SqlInstanz.lesen(conn.Sqlite, "SELECT definition FROM sysprocedures WHERE name = @n", "@n", name)
            If def.Rows.Count = 0 Then Throw New SqlException("Die gespeicherte Prozedur '" & name & "' wurde nicht gefunden.")
            Dim m As Match = passt(CStr(def.Rows(0)(0)), "CREATE\s+PROC(?:EDURE)?\s+\S+(?<kopf>.*?)\bAS\b(?<rumpf>.*)$")
            Dim werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each pm As Match In Regex.Matches(m.Groups("kopf").Value, "@(?<n>\w+)\s+[\w\[\]]+(?:\s*\([^)]*\))?(?:\s*=\s*(?<v>'(?:[^']|'')*'|[-\w.]+))?", Optionen)
                Dim n As String = pm.Groups("n").Value
                If p.ContainsKey(n) Then
                    werte(n) = If(p(n).Value, DBNull.Value)
                ElseIf pm.Groups("v").Success Then
                    Dim v As String = pm.Groups("v").Value
                    ' Numeric defaults in the procedure header become Double whatever the declared
                    ' parameter type, where SQL Server converts a default to the parameter's own
                    ' type.
                    werte(n) = If(v.StartsWith("'"), CObj(v.Substring(1, v.Length - 2).Replace("''", "'")), If(v.Equals("NULL", StringComparison.OrdinalIgnoreCase), DBNull.Value, CObj(Double.Parse(v, CultureInfo.InvariantCulture))))
                Else
                    Throw New SqlException("Die Prozedur '" & name & "' erwartet den Parameter '@" & n & "', der nicht angegeben wurde.")
                End If
            Next
            Dim rumpf As String = m.Groups("rumpf").Value
            Dim b As Match = passt(rumpf, "BEGIN\b(?<r>.*)\bEND\s*;?\s*$")
            If b.Success Then rumpf = b.Groups("r").Value
            Dim dt As DataTable = ergebnis(conn, teilen(rumpf), werte, True)
            ' Only Output and InputOutput parameters get values back. A ReturnValue parameter is
            ' left unchanged, whereas SQL Server fills it with the procedure's RETURN value.
            For Each par As DbParameter In p.Values
                If par.Direction = ParameterDirection.Output OrElse par.Direction = ParameterDirection.InputOutput Then par.Value = werte(par.ParameterName.Trim.TrimStart("@"c))
            Next
            Return dt.CreateDataReader()
        End Function

    End Module

End Namespace
