' Ersatz für Microsoft SQL Server (System.Data.SqlClient) über SQLite: DataAdapter und
' CommandBuilder. Sie sind die des Jet-Ersatzes (stubs/Jet): Namen in [ ] wie beim SQL Server,
' UPDATE und DELETE finden die Zeile über ihren Schlüssel.

Namespace Global.System.Data.SqlClient

    Friend NotInheritable Class SqlDataAdapter
        Inherits OleDb.OleDbDataAdapter
    End Class

    Friend NotInheritable Class SqlCommandBuilder
        Inherits OleDb.OleDbCommandBuilder
    End Class

End Namespace
