' Stand-in für den Jet/ACE-OLE-DB-Provider (System.Data.OleDb) über SQLite: übersetzt das
' Access-SQL, das HPR sendet, dort wo SQLite anders ist, und stellt die Access-Funktionen bereit,
' die es benutzt (Year, Month, Day, Right, Len).
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module JetSql


        ''' <summary>
        ''' Access-Spaltentypen, die SQLite bzw. Mono.Data.Sqlite nicht kennt. COUNTER und
        ''' AUTOINCREMENT werden INTEGER, damit die Spalte mit PRIMARY KEY fortlaufend gezählt wird.
        ''' Ja/Nein ist in Access nie Null: Vorgabe Nein, ein geschriebenes Null wird Nein.
        ''' </summary>
        Private ReadOnly columnTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"SINGLE", "REAL"}, {"SMALLDATETIME", "DATETIME"}, {"COUNTER", "INTEGER"}, {"AUTOINCREMENT", "INTEGER"},
            {"BIT", yesNo}, {"YESNO", yesNo}, {"LOGICAL", yesNo}}

        Private Const yesNo As String = "BIT NOT NULL ON CONFLICT REPLACE DEFAULT 0"

        Private ReadOnly keywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "IN", "EXISTS", "FROM", "JOIN", "AND", "OR", "NOT", "WHERE", "ON", "AS", "UNION", "ALL", "ANY", "SOME", "SELECT"}

        Private ReadOnly comparisons As New HashSet(Of String) From {"=", "<>", "<", ">", "<=", ">="}

        Private registered As Boolean

        ''' <summary>
        ''' Das SQL für SQLite, oder Nothing, wenn SQLite nichts zu tun hat (ALTER COLUMN: SQLite
        ''' prüft keine Spaltenlängen und Typen).
        ''' </summary>
        Friend Function translate(ByVal sql As String) As String
            ' UPDATE t a INNER JOIN t2 b ON … SET a.x = … (Access) heißt in SQLite UPDATE t AS a SET x = … FROM t2 AS b WHERE …
            Dim upd As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(sql, "^\s*UPDATE\s+(\w+)\s+(\w+)\s+INNER\s+JOIN\s+(\w+)\s+(\w+)\s+ON\s+(.+?)\s+SET\s+(.+)$",
                Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
            If upd.Success Then sql = "UPDATE " & upd.Groups(1).Value & " AS " & upd.Groups(2).Value & " SET " &
                Text.RegularExpressions.Regex.Replace(upd.Groups(6).Value, "(^|,)\s*" & upd.Groups(2).Value & "\.", "$1") &
                " FROM " & upd.Groups(3).Value & " AS " & upd.Groups(4).Value & " WHERE " & upd.Groups(5).Value
            Dim toks As List(Of String) = tokenize(sql)
            Dim words As List(Of String) = toks.Where(Function(t) Char.IsLetter(t(0))).Select(Function(t) t.ToUpperInvariant).ToList
            If words.Count = 0 Then Return sql
            Dim isDDL As Boolean = words(0) = "CREATE" OrElse words(0) = "ALTER"
            If words(0) = "ALTER" AndAlso words.Skip(1).Contains("ALTER") Then Return Nothing

            Dim sb As New Text.StringBuilder
            Dim prefix As String = ""
            Dim limit As String = Nothing
            Dim depth As Integer = 0
            Dim concat As New Dictionary(Of Integer, Boolean)
            Dim lastWord As String = ""
            Dim prevTok As String = ""
            Dim wrapped As New Stack(Of Boolean)
            Dim column As String = ""
            Dim outerNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim orderBy As Boolean = False
            Dim i As Integer = 0
            While i < toks.Count
                Dim t As String = toks(i)
                Dim u As String = t.ToUpperInvariant
                Dim nextIdx As Integer = i + 1
                While nextIdx < toks.Count AndAlso Char.IsWhiteSpace(toks(nextIdx)(0))
                    nextIdx += 1
                End While
                Dim nextTok As String = If(nextIdx < toks.Count, toks(nextIdx), "")
                ' Typ der Spalte, deren Definition gerade übersetzt wird
                If t = "," Then column = ""
                If depth = 0 AndAlso Char.IsLetter(t(0)) AndAlso Not orderBy Then outerNames.Add(t)
                If depth = 0 AndAlso u = "BY" AndAlso lastWord = "ORDER" Then orderBy = True
                Select Case True
                    Case orderBy AndAlso depth = 0 AndAlso nextTok = "." AndAlso nextIdx = i + 1 AndAlso Char.IsLetter(t(0)) AndAlso Not outerNames.Contains(t)
                        ' ORDER BY l.persid mit l aus einer abgeleiteten Tabelle: Access findet die
                        ' Spalte, SQLite kennt außen nur die Namen der äußeren Abfrage; die Spalte
                        ' steht dort in der Ergebnisliste.
                        i = nextIdx + 1
                        Continue While
                    Case t = "("
                        depth += 1
                        concat(depth) = False
                        ' count(SELECT ...): eine Unterabfrage als Argument braucht in SQLite eigene Klammern
                        Dim wrap As Boolean = nextTok.ToUpperInvariant = "SELECT" AndAlso prevTok.Length > 0 AndAlso Char.IsLetter(prevTok(0)) AndAlso Not keywords.Contains(prevTok)
                        wrapped.Push(wrap)
                        If wrap Then t = "(("
                    Case t = ")"
                        depth -= 1
                        If wrapped.Count > 0 AndAlso wrapped.Pop() Then t = "))"
                    Case u = "ON" AndAlso words(0) = "DROP"
                        ' DROP INDEX i ON t: in SQLite gehört der Index-Name der ganzen Datei
                        Exit While
                    Case u = "ALTER" AndAlso words(0) <> "ALTER"
                        ' eine Spalte namens alter (BhtWerte)
                        t = "[" & t & "]"
                    Case u = "TOP" AndAlso depth = 0 AndAlso (lastWord = "SELECT" OrElse lastWord = "DISTINCT") AndAlso IsNumeric(nextTok)
                        ' SELECT TOP n ... wird ... LIMIT n
                        limit = nextTok
                        i = nextIdx + 1
                        Continue While
                    Case u = "INTO" AndAlso depth = 0 AndAlso words(0) = "SELECT"
                        ' SELECT ... INTO t FROM ... wird CREATE TABLE t AS SELECT ... FROM ...
                        prefix = "CREATE TABLE " & bracketName(nextTok) & " AS "
                        i = nextIdx + 1
                        Continue While
                    Case u = "TRUE" OrElse u = "FALSE"
                        ' Access speichert Ja als -1
                        t = If(u = "TRUE", "-1", "0")
                    Case u = "AND" OrElse u = "OR" OrElse u = "WHERE" OrElse u = "ON" OrElse t = ","
                        concat(depth) = False
                    Case t = "&"
                        t = "||"
                        concat(depth) = True
                    Case (t = "=" OrElse t = "<>") AndAlso nextTok.ToUpperInvariant = "TRUE" AndAlso words(0) <> "UPDATE"
                        ' Ja/Nein-Felder halten bei Access nur -1 und 0: "= True" heißt "<> 0", so
                        ' dass auch mit 1 gespeicherte Ja-Werte passen
                        sb.Append(If(t = "=", "<>0", "=0"))
                        i = nextIdx + 1
                        Continue While
                    Case t = "<" OrElse t = ">" OrElse t = "=" OrElse t = "<=" OrElse t = ">=" OrElse t = "<>"
                        ' Access vergleicht einen mit & gebildeten Text mit einer Zahl als Zahl,
                        ' SQLite nach Typen (Zahl vor Text); die Zahl wird als Text gleicher Länge
                        ' verglichen.
                        If concat.ContainsKey(depth) AndAlso concat(depth) AndAlso nextTok.Length > 0 AndAlso nextTok.All(Function(c) Char.IsDigit(c)) Then
                            sb.Append(t).Append("'").Append(nextTok).Append("'")
                            i = nextIdx + 1
                            Continue While
                        End If
                    Case t = "@" AndAlso nextIdx = i + 1 AndAlso nextTok.Length > 0 AndAlso Char.IsLetter(nextTok(0))
                        ' benannte Parameter bindet OLE DB nach der Reihenfolge
                        t = "?"
                        i = nextIdx
                    Case t(0) = """"c
                        t = "'" & t.Substring(1, t.Length - 2).Replace("""""", """").Replace("'", "''") & "'"
                    Case t(0) = "#"c
                        t = "'" & dateText(jetDate(t.Trim("#"c))) & "'"
                    Case Char.IsDigit(t(0)) AndAlso Not t.All(Function(c) Char.IsDigit(c))
                        ' Tabellennamen wie 2_TrendM
                        t = "[" & t & "]"
                    Case u = "RIGHT" AndAlso nextTok = "("
                        ' RIGHT ist in SQLite ein Schlüsselwort (RIGHT JOIN)
                        t = "jet_right"
                    Case isDDL AndAlso columnTypes.ContainsKey(t)
                        t = columnTypes(t)
                        column = t
                    Case column = yesNo AndAlso u = "NOT" AndAlso nextTok.ToUpperInvariant = "NULL"
                        ' ein zweites NOT NULL nähme dem Ja/Nein-Feld das Ersetzen von Null
                        i = nextIdx + 1
                        Continue While
                    Case column = "INTEGER" AndAlso u = "KEY"
                        ' AutoNumber: der CommandBuilder lässt die Spalte aus dem INSERT wie bei OLE DB
                        t &= " AUTOINCREMENT"
                End Select
                ' Access vergleicht Text ohne Rücksicht auf Groß- und Kleinschreibung
                If (t(0) = "'"c OrElse t = "?") AndAlso comparisons.Contains(prevTok) Then t &= " COLLATE NOCASE"
                If Char.IsLetter(t(0)) Then lastWord = u
                If Not Char.IsWhiteSpace(t(0)) Then prevTok = toks(i)
                sb.Append(t)
                i += 1
            End While
            Dim result As String = prefix & sb.ToString.TrimEnd().TrimEnd(";"c)
            If limit IsNot Nothing Then result &= " LIMIT " & limit
            Return result
        End Function

        ''' <summary>
        ''' Zerlegt das SQL in Wörter, Zahlen, Zeichenketten ('..' und ".."), [Namen], #Datum#,
        ''' Leerraum und Operatoren.
        ''' </summary>
        Friend Function tokenize(ByVal sql As String) As List(Of String)
            Dim toks As New List(Of String)
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim j As Integer = i + 1
                If c = "'"c OrElse c = """"c Then
                    While j < sql.Length
                        If sql(j) = c Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = c Then j += 1 Else Exit While
                        End If
                        j += 1
                    End While
                    j += 1
                ElseIf c = "["c OrElse c = "#"c Then
                    j = sql.IndexOf(If(c = "["c, "]"c, "#"c), i + 1) + 1
                    If j = 0 Then j = sql.Length
                ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c Then
                    While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                        j += 1
                    End While
                ElseIf Char.IsWhiteSpace(c) Then
                    While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
                        j += 1
                    End While
                ElseIf (c = "<"c OrElse c = ">"c) AndAlso j < sql.Length AndAlso (sql(j) = "="c OrElse sql(j) = ">"c) Then
                    j += 1
                End If
                j = Math.Min(j, sql.Length)
                toks.Add(sql.Substring(i, j - i))
                i = j
            End While
            Return toks
        End Function

        Private Function bracketName(ByVal name As String) As String
            Return If(name.StartsWith("["), name, "[" & name & "]")
        End Function

        ''' <summary>
        ''' Ein Access-Datumsliteral: Monat/Tag/Jahr, wenn das ein gültiges Datum ist, sonst
        ''' Tag/Monat/Jahr; auch Jahr-Monat-Tag; mit oder ohne Uhrzeit.
        ''' </summary>
        Friend Function jetDate(ByVal s As String) As Date
            Dim parts As String() = s.Trim().Split(New Char() {" "c}, 2)
            Dim d As String() = parts(0).Split("/"c, "-"c, "."c)
            Dim y, m, t As Integer
            If d(0).Length = 4 Then
                y = CInt(d(0)) : m = CInt(d(1)) : t = CInt(d(2))
            Else
                m = CInt(d(0)) : t = CInt(d(1)) : y = CInt(d(2))
                If m > 12 Then
                    Dim tmp As Integer = m : m = t : t = tmp
                End If
                If y < 100 Then y += If(y < 30, 2000, 1900)
            End If
            Dim result As New Date(y, m, t)
            If parts.Length > 1 Then result = result.Add(Date.Parse(parts(1), CultureInfo.InvariantCulture).TimeOfDay)
            Return result
        End Function

        ''' <summary>
        ''' Ein Datum als Text, wie es in den SQLite-Dateien steht (so schreibt auch Mono.Data.Sqlite):
        ''' yyyy-MM-dd HH:mm:ss. Gleiche Zeitpunkte sind gleicher Text, und Text ordnet wie Datum.
        ''' </summary>
        Friend Function dateText(ByVal d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Ein Parameterwert so, wie Access ihn speichert: Ja/Nein als -1/0, Datum als Text
        ''' (dateText), Währung und Single als Double.
        ''' </summary>
        Friend Function toSqlite(ByVal value As Object) As Object
            If TypeOf value Is Boolean Then Return If(CBool(value), -1, 0)
            If TypeOf value Is Date Then Return dateText(CDate(value))
            If TypeOf value Is Decimal OrElse TypeOf value Is Single Then Return Convert.ToDouble(CDec(value))
            If value Is Nothing Then Return DBNull.Value
            Return value
        End Function

        Friend Function tableNames(ByVal cn As SqliteConnection) As List(Of String)
            Dim names As New List(Of String)
            Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite_%' ORDER BY name", cn), rd As SqliteDataReader = cmd.ExecuteReader()
                While rd.Read()
                    names.Add(rd.GetString(0))
                End While
            End Using
            Return names
        End Function

        Friend Sub registerFunctions()
            If registered Then Return
            For Each f As Type In {GetType(JetYear), GetType(JetMonth), GetType(JetDay), GetType(JetRight), GetType(JetLen)}
                SqliteFunction.RegisterFunction(f)
            Next
            registered = True
        End Sub

        Friend Function toDate(ByVal v As Object) As Date
            If TypeOf v Is String Then Return Date.Parse(CStr(v), CultureInfo.InvariantCulture)
            Return CDate(v)
        End Function

    End Module

    ''' <summary>
    ''' Eine Access-Funktion in SQLite: NULL ergibt NULL.
    ''' </summary>
    Friend MustInherit Class JetFunction
        Inherits SqliteFunction
        Protected MustOverride Function jet(ByVal args() As Object) As Object
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Return jet(args)
        End Function
    End Class

    <SqliteFunction(Name:="year", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear
        Inherits JetFunction
        Protected Overrides Function jet(ByVal args() As Object) As Object
            Return toDate(args(0)).Year
        End Function
    End Class

    <SqliteFunction(Name:="month", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMonth
        Inherits JetFunction
        Protected Overrides Function jet(ByVal args() As Object) As Object
            Return toDate(args(0)).Month
        End Function
    End Class

    <SqliteFunction(Name:="day", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetDay
        Inherits JetFunction
        Protected Overrides Function jet(ByVal args() As Object) As Object
            Return toDate(args(0)).Day
        End Function
    End Class

    <SqliteFunction(Name:="jet_right", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetRight
        Inherits JetFunction
        Protected Overrides Function jet(ByVal args() As Object) As Object
            Return Strings.Right(CStr(args(0)), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="len", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetLen
        Inherits JetFunction
        Protected Overrides Function jet(ByVal args() As Object) As Object
            Return Len(CStr(args(0)))
        End Function
    End Class

End Namespace
