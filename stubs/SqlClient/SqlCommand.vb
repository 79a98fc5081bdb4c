' Ersatz für Microsoft SQL Server (System.Data.SqlClient) über SQLite: der Befehl. Eigenschaften,
' Parameter und ExecuteScalar sind die des Jet-Ersatzes (stubs/Jet); Text und gespeicherte
' Prozeduren führt TSql aus. Parameter werden nach ihrem Namen gebunden (@name), vom
' CommandBuilder erzeugte Platzhalter ? der Reihe nach.
Imports System.Data.Common
Imports System.Data.OleDb

Namespace Global.System.Data.SqlClient

    Friend NotInheritable Class SqlCommand
        Inherits OleDbCommand

        Private conn As SqlConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As SqlConnection)
            MyBase.New(commandText)
            conn = connection
        End Sub

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return conn
            End Get
            Set(value As DbConnection)
                conn = DirectCast(value, SqlConnection)
            End Set
        End Property

        Friend ReadOnly Property Verbindung As SqlConnection
            Get
                If conn Is Nothing OrElse conn.State <> ConnectionState.Open Then Throw New InvalidOperationException("Der Befehl erfordert eine geöffnete Verbindung.")
                Return conn
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqlParameter()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Try
                Return TSql.ausfuehren(Me, behavior)
            Catch ex As OleDbException
                Throw New SqlException(ex.Message, ex)
            Catch ex As Mono.Data.Sqlite.SqliteException
                Throw New SqlException(ex.Message, ex)
            End Try
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using rd As DbDataReader = ExecuteDbDataReader(CommandBehavior.Default)
                Return rd.RecordsAffected
            End Using
        End Function

    End Class

End Namespace
