Imports System.Runtime.InteropServices
'*****************************************************
''' <summary>
''' Mehrtabellen-DataSet über einer clsConn: jede Tabelle wird mit ihrem eigenen SQL gelesen und
''' über DataAdapter und CommandBuilder des Providers (providerFactory) zurückgeschrieben.
''' Ein zweites Add mit demselben Tabellennamen ersetzt die Tabelle.
''' </summary>
<ComVisibleAttribute(False)> _
Public Class clsMultiDS

    Private privDS As New Data.DataSet
    Private privConn As clsConn
    Private privSQL As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private privTableName As String

    Public Sub New()
    End Sub

    ''' <param name="isSP">das SQL ist der Name einer Stored Procedure</param>
    ''' <param name="pArr">Parameterliste; alle Aufrufer geben Nothing, sie wird nicht ausgewertet</param>
    ''' <param name="leaveOpen">die Verbindung bleibt nach dem Lesen offen</param>
    Public Sub New(ByVal sql As String, ByVal tableName As String, ByVal conn As clsConn,
                   Optional ByVal isSP As Boolean = False, Optional ByVal pArr As Object = Nothing,
                   Optional ByVal leaveOpen As Boolean = False)
        setFromTo(sql, tableName, conn, isSP, pArr, leaveOpen)
    End Sub

    Public Sub setFromTo(ByVal sql As String, ByVal tableName As String, ByVal conn As clsConn,
                         Optional ByVal isSP As Boolean = False, Optional ByVal pArr As Object = Nothing,
                         Optional ByVal leaveOpen As Boolean = False)
        privConn = conn
        Add(sql, tableName, isSP, pArr, leaveOpen)
    End Sub

    ''' <summary>
    ''' Liest das Ergebnis von sql als Tabelle tableName ein.
    ''' </summary>
    Public Sub Add(ByVal sql As String, ByVal tableName As String,
                   Optional ByVal isSP As Boolean = False, Optional ByVal pArr As Object = Nothing,
                   Optional ByVal leaveOpen As Boolean = False)
        privTableName = tableName
        DeleteTable(tableName)
        Dim da As Common.DbDataAdapter = providerFactory.GetDataAdapter(privConn.Provider)
        da.SelectCommand = getCommand(sql, isSP)
        Try
            da.Fill(privDS, tableName)
            privSQL(tableName) = sql
            If Not isSP Then setDefaults(privDS.Tables(tableName))
        Finally
            closeUnless(leaveOpen)
        End Try
    End Sub

    ''' <summary>
    ''' Neue Zeilen (NewRow) tragen die Vorgabewerte, die die Datenbank für die gleichnamigen Spalten der
    ''' Tabelle angibt (Access: Ja/Nein ist Nein), wie sie ein INSERT ohne diese Spalten bekäme.
    ''' </summary>
    Private Sub setDefaults(ByVal dt As Data.DataTable)
        For Each s As DataRow In DirectCast(privConn.Conn, Common.DbConnection).GetSchema("Columns", {Nothing, Nothing, dt.TableName, Nothing}).Rows
            Dim col As DataColumn = dt.Columns(CStr(s("COLUMN_NAME")))
            If col Is Nothing OrElse IsDBNull(s("COLUMN_DEFAULT")) Then Continue For
            ' Access und SQL Server geben den Ausdruck, z.B. 0, ((0)), '%' oder ('%')
            Dim v As String = CStr(s("COLUMN_DEFAULT")).Trim("("c, ")"c)
            If v.StartsWith("'") Then v = v.Substring(1, v.Length - 2).Replace("''", "'")
            col.DefaultValue = If(col.DataType Is GetType(Boolean), CBool(v), CObj(v))
        Next
    End Sub

    Public Function DataTable(ByVal tableName As String) As Data.DataTable
        Return privDS.Tables(tableName)
    End Function

    Public Function get_DataTable(ByVal tableName As String) As Data.DataTable
        Return privDS.Tables(tableName)
    End Function

    Public Function getDataTable(ByVal tableName As String) As Data.DataTable
        Return privDS.Tables(tableName)
    End Function

    ''' <summary>
    ''' Das Schema der Tabelle (eine Zeile je Spalte mit ColumnName, ColumnSize, DataType, ...),
    ''' mit ColumnName als Schlüssel für Rows.Find.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal tableName As String, Optional ByVal leaveOpen As Boolean = False) As Data.DataTable
        Get
            Try
                Using rd As IDataReader = getCommand(privSQL(tableName)).ExecuteReader(CommandBehavior.SchemaOnly)
                    Dim schema As Data.DataTable = rd.GetSchemaTable()
                    schema.PrimaryKey = New DataColumn() {schema.Columns("ColumnName")}
                    Return schema
                End Using
            Finally
                closeUnless(leaveOpen)
            End Try
        End Get
    End Property

    Public ReadOnly Property Tables() As DataTableCollection
        Get
            Return privDS.Tables
        End Get
    End Property

    Public ReadOnly Property DataSet() As Data.DataSet
        Get
            Return privDS
        End Get
    End Property

    Public ReadOnly Property Conn() As clsConn
        Get
            Return privConn
        End Get
    End Property

    ''' <summary>
    ''' Name der zuletzt gelesenen Tabelle.
    ''' </summary>
    Public ReadOnly Property tableName() As String
        Get
            Return privTableName
        End Get
    End Property

    Public Sub DeleteTable(ByVal tableName As String)
        If privDS.Tables.Contains(tableName) Then privDS.Tables.Remove(tableName)
        privSQL.Remove(tableName)
    End Sub

    ''' <summary>
    ''' Schreibt die geänderten, neuen und gelöschten Zeilen der Tabelle über den CommandBuilder
    ''' in die Datenbank und gibt die Anzahl der geschriebenen Zeilen zurück. Bei einem SELECT über
    ''' mehrere Tabellen (JOIN) schreibt updateJoin die geänderten Spalten in ihre Tabellen.
    ''' </summary>
    Public Function Update(ByVal tableName As String) As Integer
        Dim da As Common.DbDataAdapter = providerFactory.GetDataAdapter(privConn.Provider)
        da.SelectCommand = getCommand(privSQL(tableName))
        Try
            Dim schema As Data.DataTable
            Using rd As IDataReader = da.SelectCommand.ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
                schema = rd.GetSchemaTable()
            End Using
            If schema.Rows.Cast(Of DataRow).Select(Function(s) s("BaseTableName").ToString).Where(Function(t) t <> "").Distinct(StringComparer.OrdinalIgnoreCase).Count > 1 Then
                Return updateJoin(privDS.Tables(tableName), da.SelectCommand, schema)
            End If
            Dim cb As Common.DbCommandBuilder = providerFactory.GetCommandBuilder(privConn.Provider)
            cb.DataAdapter = da
            Return da.Update(privDS.Tables(tableName))
        Finally
            closeUnless(False)
        End Try
    End Function

    ''' <summary>
    ''' Die geänderten Zeilen eines SELECT über mehrere Tabellen: jede geänderte Spalte wird in ihre
    ''' Tabelle geschrieben, dort in die Zeile mit deren Schlüssel. Das SELECT wird dazu noch einmal
    ''' mit den Schlüsseln der Tabellen vorne (KeyInfo nennt auch die, die es nicht liest) gelesen;
    ''' eine geänderte Zeile gehört zu einer gelesenen Zeile mit ihren ursprünglichen Werten.
    ''' </summary>
    Private Function updateJoin(ByVal dt As Data.DataTable, ByVal sel As IDbCommand, ByVal schema As Data.DataTable) As Integer
        If dt.Select("", "", DataViewRowState.Added Or DataViewRowState.Deleted).Length > 0 Then Throw New NotSupportedException("Zeilen eines SELECT über mehrere Tabellen können nur geändert werden.")
        Dim zeilenText = Function(werte As IEnumerable(Of Object)) String.Join(ChrW(0), werte.Select(Function(v) If(IsDBNull(v), "", v.GetType.Name & ":" & Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))))
        Dim basis = Function(i As Integer) schema.Rows(i)("BaseTableName").ToString
        Dim schluessel As List(Of DataRow) = schema.Rows.Cast(Of DataRow).Where(Function(s) True.Equals(s("IsKey")) AndAlso s("BaseTableName").ToString <> "").ToList
        Dim gelesen As New Dictionary(Of String, Queue(Of Object()))
        Dim mitSchluesseln As IDbCommand = getCommand(Text.RegularExpressions.Regex.Replace(sel.CommandText, "^\s*SELECT\s+(DISTINCT\s+|TOP\s+\d+\s+)?",
            "$0" & String.Join("", schluessel.Select(Function(s) "[" & s("BaseTableName").ToString & "].[" & s("BaseColumnName").ToString & "], ")), Text.RegularExpressions.RegexOptions.IgnoreCase))
        Using rd As IDataReader = mitSchluesseln.ExecuteReader()
            While rd.Read()
                Dim werte(schluessel.Count + dt.Columns.Count - 1) As Object
                rd.GetValues(werte)
                Dim k As String = zeilenText(werte.Skip(schluessel.Count))
                If Not gelesen.ContainsKey(k) Then gelesen(k) = New Queue(Of Object())
                gelesen(k).Enqueue(werte)
            End While
        End Using
        Dim anzahl As Integer = 0
        For Each dr As DataRow In dt.Select("", "", DataViewRowState.ModifiedCurrent)
            Dim werte As Object() = gelesen(zeilenText(dt.Columns.Cast(Of DataColumn).Select(Function(c) dr(c, DataRowVersion.Original)))).Dequeue()
            Dim geaendert As List(Of DataColumn) = dt.Columns.Cast(Of DataColumn).Where(Function(c) Not dr(c, DataRowVersion.Original).Equals(dr(c)) AndAlso basis(c.Ordinal) <> "").ToList
            For Each tabelle As String In geaendert.Select(Function(c) basis(c.Ordinal)).Distinct(StringComparer.OrdinalIgnoreCase)
                Dim cmd As IDbCommand = getCommand("")
                Dim setzen As New List(Of String)
                For Each c As DataColumn In geaendert.Where(Function(x) String.Equals(basis(x.Ordinal), tabelle, StringComparison.OrdinalIgnoreCase))
                    setzen.Add("[" & schema.Rows(c.Ordinal)("BaseColumnName").ToString & "]=" & addParameter(cmd, dr(c)))
                Next
                Dim wo As New List(Of String)
                For i As Integer = 0 To schluessel.Count - 1
                    If String.Equals(schluessel(i)("BaseTableName").ToString, tabelle, StringComparison.OrdinalIgnoreCase) Then
                        wo.Add("[" & schluessel(i)("BaseColumnName").ToString & "]=" & addParameter(cmd, werte(i)))
                    End If
                Next
                If wo.Count = 0 Then Throw New NotSupportedException("Die Tabelle " & tabelle & " hat keinen Schlüssel.")
                cmd.CommandText = "UPDATE [" & tabelle & "] SET " & String.Join(", ", setzen) & " WHERE " & String.Join(" AND ", wo)
                cmd.ExecuteNonQuery()
            Next
            dr.AcceptChanges()
            anzahl += 1
        Next
        Return anzahl
    End Function

    ''' <summary>
    ''' Die nächste Id für die Tabelle: bei Access aus der Tabelle Sequences, beim SQL Server aus
    ''' der Prozedur x_nextval.
    ''' </summary>
    Public Function GetNextSequence(ByVal tName As String, Optional ByVal leaveOpen As Boolean = False) As Long
        If privConn.server = serverTyp.ACCESS Then Return GetNextSeqAccess(tName, leaveOpen)
        Return privConn.GetNextSeq(tName, leaveOpen)
    End Function

    ''' <summary>
    ''' Sequences hält je Tabelle die zuletzt vergebene Id (lastid). Fehlt die Zeile, z.B. nach
    ''' "Delete from Sequences", beginnt die Folge hinter der größten Id der Tabelle.
    ''' </summary>
    Public Function GetNextSeqAccess(ByVal tName As String, Optional ByVal leaveOpen As Boolean = False) As Long
        Dim cmd As IDbCommand = getCommand("SELECT lastid FROM Sequences WHERE tabelle=?")
        addParameter(cmd, tName)
        Try
            Dim last As Object = cmd.ExecuteScalar()
            Dim nextId As Long
            If last Is Nothing OrElse IsDBNull(last) Then
                Dim maxId As Object = getCommand("SELECT MAX(id) FROM [" & tName & "]").ExecuteScalar()
                nextId = If(IsDBNull(maxId), 0, CLng(maxId)) + 1
            Else
                nextId = CLng(last) + 1
            End If
            cmd.Parameters.Clear()
            If last Is Nothing Then
                cmd.CommandText = "INSERT INTO Sequences (lastid, tabelle) VALUES (?, ?)"
            Else
                cmd.CommandText = "UPDATE Sequences SET lastid=? WHERE tabelle=?"
            End If
            addParameter(cmd, nextId)
            addParameter(cmd, tName)
            cmd.ExecuteNonQuery()
            Return nextId
        Finally
            closeUnless(leaveOpen)
        End Try
    End Function

    ''' <summary>
    ''' SQL Server 2008: die neuen Zeilen der Tabelle in einem INSERT mit mehreren VALUES-Zeilen.
    ''' Werte gleich nullDate oder nullInt werden als NULL geschrieben.
    ''' </summary>
    Public Sub SQLSERVERsaveMultipleInsert(ByVal dt As Data.DataTable, ByVal acceptChanges As Boolean,
                                           ByVal nullDate As Date, ByVal nullInt As Integer)
        Dim rows As DataRow() = dt.Select("", "", DataViewRowState.Added)
        Dim cols As String = String.Join(",", dt.Columns.Cast(Of DataColumn).Select(Function(c) "[" & c.ColumnName & "]"))
        ' Der SQL Server nimmt höchstens 1000 Zeilen und 2100 Parameter je Anweisung.
        Dim perBatch As Integer = Math.Max(1, Math.Min(1000, 2000 \ Math.Max(1, dt.Columns.Count)))
        Try
            For start As Integer = 0 To rows.Length - 1 Step perBatch
                Dim cmd As IDbCommand = getCommand("")
                Dim values As New List(Of String)
                For Each dr As DataRow In rows.Skip(start).Take(perBatch)
                    Dim names As New List(Of String)
                    For Each v As Object In dr.ItemArray
                        If (TypeOf v Is Date AndAlso v = nullDate) OrElse (TypeOf v Is Integer AndAlso v = nullInt) Then v = DBNull.Value
                        names.Add(addParameter(cmd, v))
                    Next
                    values.Add("(" & String.Join(",", names) & ")")
                Next
                cmd.CommandText = "INSERT INTO [" & dt.TableName & "] (" & cols & ") VALUES " & String.Join(",", values)
                cmd.ExecuteNonQuery()
            Next
            If acceptChanges Then dt.AcceptChanges()
        Finally
            closeUnless(False)
        End Try
    End Sub

    ''' <summary>
    ''' Ein Befehl auf der Verbindung der clsConn; die Verbindung wird dabei geöffnet.
    ''' </summary>
    Private Function getCommand(ByVal sql As String, Optional ByVal isSP As Boolean = False) As IDbCommand
        Dim cmd As IDbCommand = providerFactory.GetCommand(privConn.Provider, sql, privConn.Conn)
        If isSP Then cmd.CommandType = CommandType.StoredProcedure
        If cmd.Connection.State = ConnectionState.Closed Then cmd.Connection.Open()
        Return cmd
    End Function

    ''' <summary>
    ''' Hängt einen Parameter an und gibt seinen Platzhalter zurück (OleDb: ?, SQL Server: @pN).
    ''' </summary>
    Private Function addParameter(ByVal cmd As IDbCommand, ByVal value As Object) As String
        Dim p As IDbDataParameter = cmd.CreateParameter()
        p.ParameterName = "@p" & cmd.Parameters.Count
        p.Value = value
        cmd.Parameters.Add(p)
        Return If(privConn.Provider = providerFactory.AdoNetProvider.SQLClient, p.ParameterName, "?")
    End Function

    Private Sub closeUnless(ByVal leaveOpen As Boolean)
        If Not leaveOpen AndAlso privConn.Conn.State = ConnectionState.Open Then privConn.Conn.Close()
    End Sub

End Class
