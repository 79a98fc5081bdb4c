' Stand-in für den Jet/ACE-OLE-DB-Provider (System.Data.OleDb) über SQLite: der Befehl übersetzt
' das Access-SQL (JetSql) und führt es mit Mono.Data.Sqlite aus; bei einer Excel-Verbindung liest
' er das Blatt über NPOI (JetExcel).
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class OleDbCommand
        Inherits DbCommand

        Private conn As OleDbConnection
        Private params As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String)
            Me.CommandText = commandText
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Me.CommandText = commandText
            conn = connection
        End Sub

        Public Overrides Property CommandText As String
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both
        Protected Overrides Property DbTransaction As DbTransaction

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return conn
            End Get
            Set(value As DbConnection)
                conn = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return params
            End Get
        End Property

        ''' <summary>
        ''' Cancel does nothing in this stub, while System.Data.OleDb tries to cancel the running
        ''' command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepare does nothing here, while System.Data.OleDb throws InvalidOperationException when
        ''' the connection is not set or not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        ''' <summary>
        ''' Der SQLite-Befehl zum übersetzten SQL; Nothing, wenn SQLite für die Anweisung nichts zu
        ''' tun hat. Die Parameter werden wie bei OLE DB der Reihe nach gebunden.
        ''' </summary>
        Private Function sqliteCommand() As SqliteCommand
            If conn Is Nothing OrElse conn.State <> ConnectionState.Open Then Throw New InvalidOperationException("Die Verbindung ist nicht geöffnet.")
            If CommandType = CommandType.StoredProcedure Then Throw New OleDbException("Gespeicherte Prozeduren gibt es in einer Access-Datenbank nicht: " & CommandText, Nothing)
            Dim sql As String = JetSql.translate(CommandText)
            If sql Is Nothing Then Return Nothing
            Dim cmd As New SqliteCommand(sql, conn.Sqlite)
            cmd.CommandTimeout = CommandTimeout
            For Each p As OleDbParameter In params
                cmd.Parameters.Add(New SqliteParameter() With {.Value = JetSql.toSqlite(p.Value)})
            Next
            Return cmd
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Try
                If conn IsNot Nothing AndAlso conn.Excel IsNot Nothing Then Return conn.Excel.selectSheet(CommandText).CreateDataReader()
                Dim cmd As SqliteCommand = sqliteCommand()
                If cmd Is Nothing Then Return New DataTable().CreateDataReader()
                ' CloseConnection is removed from the behavior, so closing the reader leaves the
                ' OleDbConnection open, unlike System.Data.OleDb, where that flag closes the
                ' connection together with the reader.
                Return cmd.ExecuteReader(behavior And Not CommandBehavior.CloseConnection)
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Try
                Dim cmd As SqliteCommand = sqliteCommand()
                If cmd Is Nothing Then Return 0
                Return cmd.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using rd As DbDataReader = ExecuteDbDataReader(CommandBehavior.Default)
                If rd.Read() AndAlso rd.FieldCount > 0 Then Return rd.GetValue(0)
            End Using
            Return Nothing
        End Function

    End Class

End Namespace
