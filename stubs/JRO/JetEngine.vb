' Platzhalter für JRO.JetEngine (Jet Replication Objects, Interop.JRO.dll): nur CompactDatabase,
' das HPR6 (frmBestandFunc.komprimieren) aufruft. Eine Access-Datei ist hier eine SQLite-Datei
' gleichen Namens (stubs/Jet); das Komprimieren geht an SQLite "VACUUM INTO" über Mono.Data.Sqlite.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace JRO
    Public Class JetEngine

        ''' <summary>
        ''' Schreibt die Datenbank aus SourceConnection komprimiert in die Datei aus
        ''' Destconnection. Die Zieldatei darf noch nicht bestehen.
        ''' </summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Using conn As New SqliteConnection("Data Source=" & datei(SourceConnection) & ";FailIfMissing=True")
                conn.Open()
                Using cmd As New SqliteCommand("VACUUM INTO @ziel", conn)
                    cmd.Parameters.AddWithValue("@ziel", datei(Destconnection))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Private Shared Function datei(ByVal verbindung As String) As String
            Dim csb As New DbConnectionStringBuilder With {.ConnectionString = verbindung}
            Return CStr(csb("Data Source")).Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

    End Class
End Namespace
