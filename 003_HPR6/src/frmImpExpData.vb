Public Class frmImpExpData
    Private table As String
    Private column As String
    ''' <summary>
    ''' Maps each accepted table name to its SQL alias; any other table name makes keys(table) throw
    ''' a KeyNotFoundException on load.
    ''' </summary>
    Private keys As New Dictionary(Of String, String)

    Sub New(ByVal table As String, ByVal column As String)
        InitializeComponent()
        ' Trimmed so the exact comparisons with "Mandant" and "Person" in the load handler match.
        Me.table = table.Trim
        Me.column = column.Trim
        keys.Add("Mandant", "M")
        keys.Add("Person", "P")
        keys.Add("PersDyn", "PD")
        keys.Add("PersErg", "P1")
        keys.Add("PersErg2", "P2")
        keys.Add("PersTZ", "TZ")
        keys.Add("PersVek", "VEK")
        keys.Add("PersJub", "JUB")

    End Sub

    ''' <summary>
    ''' Brackets an identifier and doubles any closing bracket, so "a]b" becomes "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteName(ByVal name As String) As String
        Return "[" & name.Replace("]", "]]") & "]"
    End Function

    Private Sub frmImpExpData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim daten As clsMultiDS = Nothing
        Dim select_string As String = ""

        If table = "Mandant" Then
            ' If the requested column is already one of the two fixed columns, it is not selected
            ' a second time, so no column name repeats.
            If column = "Mitglied" Then
                select_string = keys(table) & ".Mitglied as Mitglied, " & keys(table) & ".MandantName as Name "
            ElseIf column = "MandantName" Then
                select_string = keys(table) & ".Mitglied as Mitglied, " & keys(table) & ".MandantName as Name "
            Else
                select_string = keys(table) & ".Mitglied as Mitglied, " & keys(table) & ".MandantName as Name, " & keys(table) & "." & QuoteName(column) & " as " & QuoteName(column) & " "
            End If
            ' TOP 100 keeps this a preview; the alias from keys qualifies every selected column.
            daten = New clsMultiDS("SELECT TOP 100 " & select_string & " FROM Mandant " & keys(table), table, GlobalVars.hpr5Conn, False, Nothing, False)
        ElseIf table = "Person" Then
            If column = "PersNr" Then
                select_string = keys(table) & ".PersNr as PersNr, " & keys(table) & ".Name as Name "
            ElseIf column = "Name" Then
                select_string = keys(table) & ".PersNr as PersNr, " & keys(table) & ".Name as Name "
            Else
                select_string = keys(table) & ".PersNr as PersNr, " & keys(table) & ".Name as Name, " & keys(table) & "." & QuoteName(column) & " as " & QuoteName(column) & " "
            End If
            daten = New clsMultiDS("SELECT TOP 100 " & select_string & " FROM Person " & keys(table), table, GlobalVars.hpr5Conn, False, Nothing, False)
        Else
            ' Tables other than Mandant and Person are joined to Person through PersId, so each
            ' row also shows PersNr and Name.
            select_string = "P.PersNr as PersNr, P.Name as Name, " & keys(table) & "." & QuoteName(column) & " as " & QuoteName(column) & " "
            daten = New clsMultiDS("SELECT TOP 100 " & select_string & " FROM " & table & " " & keys(table) & " INNER JOIN Person P ON " & keys(table) & ".PersId=P.Id", table, GlobalVars.hpr5Conn, False, Nothing, False)
        End If

        If daten IsNot Nothing Then
            ' The grid binds to the result table named after the source table.
            grdImpExpData.DataSource = daten.get_DataTable(table)
        End If


    End Sub


End Class
