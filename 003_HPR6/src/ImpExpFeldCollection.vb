''' <summary>
''' Keeps rows of text values, one dictionary per row that maps each field to its value, plus shared
''' lookups that find a field by number, by "Tabelle.Name" text or by table. Callers call newRow,
''' then addItem for each value of that row, then newRow again. A filled row enters the list only
''' when the next newRow runs. The getItem, getFields and has overloads then read a row by index
''' through those lookups, which keep the first field object registered for each key.
''' </summary>
Public Class ImpExpFeldCollection
    Dim listOfDictsWithFieldsAsKeys As List(Of Dictionary(Of ImpExpFeld, String))
    Dim tmp As Dictionary(Of ImpExpFeld, String)
    Dim dictWithColumnsAsKeys As Dictionary(Of String, ImpExpFeld)
    Dim dictWithNumberAsKeys As Dictionary(Of Integer, ImpExpFeld)
    Dim fieldsSortedByTables As Dictionary(Of String, List(Of ImpExpFeld))
    Dim includedForeignFields As Dictionary(Of String, List(Of Dictionary(Of ImpExpFeld, String)))

    Public Sub New()
        tmp = Nothing
        listOfDictsWithFieldsAsKeys = New List(Of Dictionary(Of ImpExpFeld, String))
        dictWithColumnsAsKeys = New Dictionary(Of String, ImpExpFeld)
        dictWithNumberAsKeys = New Dictionary(Of Integer, ImpExpFeld)
        fieldsSortedByTables = New Dictionary(Of String, List(Of ImpExpFeld))
        includedForeignFields = New Dictionary(Of String, List(Of Dictionary(Of ImpExpFeld, String)))
    End Sub

    ''' <summary>
    ''' The first call only opens a row; each later call appends the filled row and opens another.
    ''' The calls newRow, add, newRow, add, newRow give length 2. Without the last newRow the second
    ''' row stays in tmp, and length counts only completed rows, so it gives 1.
    ''' </summary>
    Public Sub newRow()
        If tmp Is Nothing Then
            tmp = New Dictionary(Of ImpExpFeld, String)
        Else
            listOfDictsWithFieldsAsKeys.Add(tmp)
            tmp = New Dictionary(Of ImpExpFeld, String)
        End If
    End Sub

    ''' <summary>
    ''' Needs a prior newRow, since tmp starts as Nothing. Fields compare by number, so a repeated
    ''' number is not added twice to its table's list and does not replace the row's first value.
    ''' The column key joins table and name with a dot, e.g. "A" and "B" give "A.B".
    ''' </summary>
    Public Sub addItem(feld As ImpExpFeld, value As String, excluded As List(Of Integer))
        If Not dictWithColumnsAsKeys.ContainsKey(feld.Tabelle & "." & feld.Name) Then
            dictWithColumnsAsKeys.Add(feld.Tabelle & "." & feld.Name, feld)
        End If
        If Not dictWithNumberAsKeys.ContainsKey(feld.Nummer) Then
            dictWithNumberAsKeys.Add(feld.Nummer, feld)
        End If
        If Not fieldsSortedByTables.ContainsKey(feld.Tabelle) Then
            Dim list = New List(Of ImpExpFeld)
            list.Add(feld)
            fieldsSortedByTables.Add(feld.Tabelle, list)
        ElseIf Not fieldsSortedByTables(feld.Tabelle).Contains(feld) Then
            fieldsSortedByTables(feld.Tabelle).Add(feld)
        End If
        If Not tmp.ContainsKey(feld) Then
            tmp.Add(feld, value)
        End If
    End Sub

    Public Function length() As Integer
        Return listOfDictsWithFieldsAsKeys.Count
    End Function

    Public Function getItem(row As Integer, number As Integer) As String
        Return listOfDictsWithFieldsAsKeys(row).Item(dictWithNumberAsKeys(number))
    End Function

    Public Function getItem(row As Integer, column As String) As String
        Return listOfDictsWithFieldsAsKeys(row).Item(dictWithColumnsAsKeys(column))
    End Function

    Public Function getItem(row As Integer, field As ImpExpFeld) As String
        Return listOfDictsWithFieldsAsKeys(row).Item(field)
    End Function

    ''' <summary>
    ''' Pairs every registered field of the table with its value in the given row. An unknown table,
    ''' or a field missing from that row, makes a dictionary lookup throw.
    ''' </summary>
    Public Function getFields(row As Integer, table As String) As Dictionary(Of ImpExpFeld, String)
        Dim result = New Dictionary(Of ImpExpFeld, String)
        For Each field As ImpExpFeld In fieldsSortedByTables(table).ToArray()
            result.Add(field, getItem(row, field))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Groups the row's values by table, skipping the tables Person and Mandant and every field
    ''' whose number is in excluded. A table appears only if at least one of its fields remains.
    ''' </summary>
    Public Function getForeignFields(row As Integer, excluded As List(Of Integer)) As Dictionary(Of String, Dictionary(Of ImpExpFeld, String))
        Dim result = New Dictionary(Of String, Dictionary(Of ImpExpFeld, String))
        For Each tabelle As String In fieldsSortedByTables.Keys
            If tabelle = "Person" Or tabelle = "Mandant" Then
                Continue For
            End If
            For Each field As ImpExpFeld In fieldsSortedByTables(tabelle)
                If Not excluded.Contains(field.Nummer) Then
                    If result.ContainsKey(tabelle) Then
                        If Not result(tabelle).ContainsKey(field) Then
                            result(tabelle).Add(field, listOfDictsWithFieldsAsKeys(row).Item(field))
                        End If
                    Else
                        Dim newEntry As Dictionary(Of ImpExpFeld, String) = New Dictionary(Of ImpExpFeld, String)
                        newEntry.Add(field, listOfDictsWithFieldsAsKeys(row).Item(field))
                        result.Add(tabelle, newEntry)
                    End If
                End If
            Next
        Next
        Return result
    End Function

    Public Function getFields(row As Integer) As ImpExpFeld()
        Return listOfDictsWithFieldsAsKeys(row).Keys.ToArray()
    End Function

    Public Function getField(number As Integer) As ImpExpFeld
        Return dictWithNumberAsKeys(number)
    End Function

    Public Function getField(column As String) As ImpExpFeld
        Return dictWithColumnsAsKeys(column)
    End Function

    ''' <summary>
    ''' Prefixing "" turns a Nothing value into an empty string before Trim, so Nothing and blank
    ''' values give False. An unknown number gives False before the row is indexed, but a known
    ''' number whose field is absent from that row throws.
    ''' </summary>
    Public Function has(row As Integer, number As Integer) As Boolean
        Return dictWithNumberAsKeys.ContainsKey(number) AndAlso Not ("" & listOfDictsWithFieldsAsKeys(row).Item(dictWithNumberAsKeys(number))).Trim() = ""
    End Function

    Public Function has(row As Integer, column As String) As Boolean
        Return dictWithColumnsAsKeys.ContainsKey(column) AndAlso Not ("" & listOfDictsWithFieldsAsKeys(row).Item(dictWithColumnsAsKeys(column))).Trim() = ""
    End Function

    ''' <summary>
    ''' Checks the row itself, so a field absent from the row gives False instead of throwing.
    ''' </summary>
    Public Function has(row As Integer, field As ImpExpFeld) As Boolean
        Return listOfDictsWithFieldsAsKeys(row).ContainsKey(field) AndAlso Not ("" & listOfDictsWithFieldsAsKeys(row).Item(field)).Trim() = ""
    End Function
End Class
