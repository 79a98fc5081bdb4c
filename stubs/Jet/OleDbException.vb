' Stand-in für den Jet/ACE-OLE-DB-Provider (System.Data.OleDb) über SQLite: der Fehler, den die
' Ersatzklassen für jeden Fehler von SQLite oder beim Lesen einer Excel-Mappe werfen.
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    <Serializable>
    Friend NotInheritable Class OleDbException
        Inherits DbException

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

End Namespace
