' Ersatz für Microsoft SQL Server (System.Data.SqlClient) über SQLite: der Fehler, den Verbindung
' und Befehl für jeden Fehler des Servers werfen (der Code erkennt ihn an TypeName "SqlException").
Imports System.Data.Common

Namespace Global.System.Data.SqlClient

    <Serializable>
    Friend NotInheritable Class SqlException
        Inherits DbException

        Friend Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
