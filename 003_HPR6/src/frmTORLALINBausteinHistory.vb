' Shows gehalt in a text box and lists every bausteineTORLALIN row for persId in ListView1,
' ordered by datum. Each item shows the date, the baustein value and a type label. Option Strict
' Off lets database fields act as Booleans and strings without explicit casts.
Option Strict Off
Option Explicit On

Imports System.Text

Friend Class frmTORLALINBausteinHistory
    Friend persId As Long
    Friend gehalt As Single
    Private Sub frmTORLALINBausteinHistory_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim myRow As DataRow
        Dim myDataTable As DataTable
        Dim frmTORLALINBausteinHistory As frmTORLALINBausteinHistory = Nothing
        Dim sql As String
        Dim myListViewItem As ListViewItem = Nothing
        Dim sb As New System.Text.StringBuilder
        Dim subItem As ListViewItem.ListViewSubItem
        txtGehalt.Text = gehalt
        sql = "Select * from bausteineTORLALIN where persid=" & persId & " order by datum"
        Dim myMultiDs As New clsMultiDS(sql, "bausteineTORLALIN", hpr5Conn, False, Nothing, False)
        myDataTable = myMultiDs.DataTable("bausteineTORLALIN")

        For Each myRow In myDataTable.Rows
            myListViewItem = New ListViewItem(myRow("datum").ToString())
            subItem = New ListViewItem.ListViewSubItem
            myListViewItem.SubItems.Add(subItem)
            subItem.Text = myRow("baustein")
            Me.ListView1.Items.Add(myListViewItem)
            subItem = New ListViewItem.ListViewSubItem
            myListViewItem.SubItems.Add(subItem)
            ' The checks run in order and each one overwrites the label. A row flagged both isag
            ' and isentgelt shows Entgelt, and a row with no flag set keeps an empty label.
            If myRow("isag") Then subItem.Text = "AG"
            ' If reading ismatching or isentgelt throws, for example on a null value, the error is
            ' swallowed and the label set so far stays.
            Try
                If myRow("ismatching") Then subItem.Text = "Matching"
                If myRow("isentgelt") Then subItem.Text = "Entgelt"
            Catch ex As Exception

            End Try

            sb = New System.Text.StringBuilder
        Next myRow
    End Sub
End Class
