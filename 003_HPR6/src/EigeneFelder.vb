' Reads the whole felder table through clsMultiDS on GlobalVars.hpr5Conn and returns it as a
' DataTable.
Imports System.Data.Odbc

Module EigeneFelder

    Friend Function getEigeneFelder() As DataTable
        Dim mTab As New clsMultiDS("SELECT * FROM felder", "felder", GlobalVars.hpr5Conn, False, Nothing, False)
        Return mTab.DataTable("felder")
    End Function

End Module
