''' <summary>
''' Converts the rows of three per-person tables, PersTZ, PersJub and PersVek, to and from one
''' bracketed text value each. The field numbers 160, 227 and 230 decide which process/update pair
''' acts; any other number returns "" or changes nothing. getDB must run first to point the three
''' views at one person. The process functions then serialize that person's rows, the update subs
''' replace them with the parsed text, and save writes the pending changes of all three tables.
''' getList hands out the three numbers, in the form getForeignFields of ImpExpFeldCollection takes
''' as its excluded list.
''' </summary>
Public Class ImpExpProcessor
    Private excluded As List(Of Integer)
    Private mds As clsMultiDS
    Private dvTZ As DataView
    Private dvJub As DataView
    Private dvVek As DataView
    Private Const TZ_NUMMER As Integer = 160
    Private Const JUB_NUMMER As Integer = 227
    Private Const VEK_NUMMER As Integer = 230
    Private persId As Integer

    Public Sub New()
        excluded = New List(Of Integer)
        excluded.Add(TZ_NUMMER)
        excluded.Add(JUB_NUMMER)
        excluded.Add(VEK_NUMMER)
        ' These names are the keys later passed to mds.DataTable and mds.Update.
        mds = New clsMultiDS("SELECT * FROM PersTZ", "PersTZ", hpr5Conn, False, Nothing, False)
        mds.Add("SELECT * FROM PersJub", "PersJub", False, Nothing, False)
        mds.Add("SELECT * FROM PersVek ORDER BY PersId, VektorArt, Jahr", "PersVek", False, Nothing, False)
    End Sub

    ''' <summary>
    ''' Each view is its table's DefaultView, so the PersId filter changes that shared view. Rows
    ''' added later with the same PersId appear in it and deleted rows drop out, which the update
    ''' subs rely on. The views stay Nothing until this runs. The vector view is also sorted by art
    ''' and year.
    ''' </summary>
    Public Sub getDB(persId As Integer)
        Me.persId = persId
        dvTZ = mds.DataTable("PersTZ").DefaultView
        dvTZ.RowFilter = "PersId=" & persId
        dvTZ.AllowDelete = True
        dvTZ.AllowNew = True

        dvJub = mds.DataTable("PersJub").DefaultView
        dvJub.RowFilter = "PersId=" & persId
        dvJub.AllowDelete = True
        dvJub.AllowNew = True

        dvVek = mds.DataTable("PersVek").DefaultView
        dvVek.RowFilter = "PersId=" & persId
        dvVek.Sort = "PersId, VektorArt, Jahr"
        dvVek.AllowNew = True
        dvVek.AllowDelete = True
    End Sub

    ''' <summary>
    ''' Returns the list itself, so changes made by the caller alter this instance's list.
    ''' </summary>
    Public Function getList() As List(Of Integer)
        Return excluded
    End Function


    ''' <summary>
    ''' Writes each row as (Jahr|Faktor) in view order, e.g. rows 2020/1 and 2021/2 give
    ''' "(2020|1)(2021|2)". A person without rows gives "".
    ''' </summary>
    Public Function processTZ(nummer As Integer) As String
        Dim result = ""
        If (nummer = TZ_NUMMER) Then
            For Each drv As DataRowView In dvTZ
                result = result & "(" & drv("Jahr") & "|" & drv("Faktor") & ")"
            Next
        End If
        Return result
    End Function


    Public Sub updateTZ(nummer As Integer, value As String)
        If (nummer = TZ_NUMMER) Then
            ' Rows are copied out first because each Delete removes the row from the filtered
            ' view, which would shift the indexes of a loop over the view.
            Dim list = New List(Of DataRow)
            For i As Integer = 0 To dvTZ.Count - 1
                list.Add(dvTZ(i).Row)
            Next
            For Each dr As DataRow In list
                dr.Delete()
            Next
            ' A blank value leaves the person with no rows. Otherwise the outer parentheses are
            ' cut off and the rest is split on ")(". For example "(2020|1)(2021|2)" becomes
            ' "2020|1)(2021|2" and then "2020|1" and "2021|2".
            If Not value.Trim() = "" Then
                Dim input = value.Substring(1, value.Length - 2)
                Dim split = input.Split(New String() {")("}, StringSplitOptions.None)
                Dim foundData = False
                For Each x As String In split
                    x = x.Replace(")", "").Replace("(", "")
                    Dim values = x.Split("|"c)
                    Dim jahr As String = returnVal(values, 0)
                    Dim faktor As String = returnVal(values, 1)
                    ' Parts without a year are skipped; a missing or empty Faktor is stored as 0
                    ' through dbl.
                    If Not jahr.Trim() = "" Then
                        Dim drNew As DataRow = mds.DataTable("PersTZ").Rows.Add()
                        drNew.Item("PersId") = persId
                        drNew.Item("Jahr") = jahr
                        drNew.Item("Faktor") = dbl(faktor)
                        foundData = True
                    End If
                Next
            End If
        End If
    End Sub

    Public Function processJub(nummer As Integer) As String
        Dim result = ""
        If (nummer = JUB_NUMMER) Then
            For Each drv As DataRowView In dvJub
                result = result & "(" & drv("Jahr") & "" & "|" & drv("Betrag") & "" & "|" & drv("Zins") & "" & "|" & drv("Urlaub") & "" & ")"
            Next
        End If
        Return result
    End Function

    Public Sub updateJub(nummer As Integer, value As String)
        If (nummer = JUB_NUMMER) Then
            Dim list = New List(Of DataRow)
            For i As Integer = 0 To dvJub.Count - 1
                list.Add(dvJub(i).Row)
            Next
            For Each dr As DataRow In list
                dr.Delete()
            Next
            If Not value.Trim() = "" Then
                Dim input = value.Substring(1, value.Length - 2)
                Dim split = input.Split(New String() {")("}, StringSplitOptions.None)
                For Each x As String In split
                    x = x.Replace(")", "").Replace("(", "")
                    Dim values = x.Split("|"c)
                    Dim jahr As String = returnVal(values, 0)
                    Dim betrag As String = returnVal(values, 1)
                    Dim zins As String = returnVal(values, 2)
                    Dim urlaub As String = returnVal(values, 3)
                    If Not jahr.Trim() = "" Then
                        Dim drNew As DataRow = mds.DataTable("PersJub").Rows.Add()
                        drNew.Item("PersId") = persId
                        drNew.Item("Jahr") = jahr
                        ' Empty Betrag and Urlaub become 0, while an empty Zins becomes DBNull, so
                        ' only Zins keeps empty apart from zero.
                        drNew.Item("Betrag") = dbl(betrag)
                        drNew.Item("Zins") = dbnullDef(zins)
                        drNew.Item("Urlaub") = dbl(urlaub)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one [VektorArt||rows] block per art, with rows in the (Jahr|Wert|Datum) form. Because
    ''' the view is sorted by art and year, art A with rows 2020/1/x and 2021/2/y gives
    ''' "[A||(2020|1|x)(2021|2|y)]".
    ''' </summary>
    Public Function processVek(nummer As Integer) As String
        Dim result = ""
        If (nummer = VEK_NUMMER) Then
            Dim flat = New Dictionary(Of String, List(Of String))
            For Each drv As DataRowView In dvVek
                If Not flat.ContainsKey(CStr(drv("VektorArt"))) Then
                    flat.Add(CStr(drv("VektorArt")), New List(Of String))
                End If
                Dim row As String = CStr("(" & drv("Jahr") & "|" & drv("Wert") & "|" & drv("Datum") & ")")
                flat(CStr(drv("VektorArt"))).Add(row)
            Next
            For Each vektor As String In flat.Keys
                result = result & "[" & vektor & "||"
                For Each row As String In flat(vektor)
                    result = result & row
                Next
                result = result & "]"
            Next
        End If
        Return result
    End Function

    Public Sub updateVek(nummer As Integer, value As String)
        If (nummer = VEK_NUMMER) Then
            Dim list = New List(Of DataRow)
            For i As Integer = 0 To dvVek.Count - 1
                list.Add(dvVek(i).Row)
            Next
            For Each dr As DataRow In list
                dr.Delete()
            Next
            If Not value.Trim() = "" Then
                ' The outer brackets are cut and the rest is split on "][", then each block is
                ' split once on its first "||". For example "[A||(2020|1|x)][B||]" yields art A
                ' with row "2020|1|x". B has no rows and is skipped, as is any block without "||".
                Dim input = value.Substring(1, value.Length - 2)
                Dim split = input.Split(New String() {"]["}, StringSplitOptions.None)
                Dim writeVektor As Dictionary(Of String, List(Of String())) = New Dictionary(Of String, List(Of String()))
                For Each x As String In split
                    Dim internalSplits = x.Split(New String() {"||"}, 2, StringSplitOptions.None)
                    If internalSplits.Length > 1 Then
                        Dim vektorArt As String = internalSplits(0).Trim()
                        Dim internalData As String = internalSplits(1).Trim()
                        If Not internalData = "" Then
                            Dim trimmedData As String = internalData.Substring(1, internalData.Length - 2)
                            Dim rows = trimmedData.Split(New String() {")("}, StringSplitOptions.None)
                            Dim writeToDict As List(Of String()) = New List(Of String())
                            For Each r As String In rows
                                writeToDict.Add(r.Split("|"c))
                            Next
                            ' Each art may occur only once; a repeated art makes Dictionary.Add
                            ' throw.
                            writeVektor.Add(vektorArt, writeToDict)
                        End If
                    End If
                Next
                ' Rows are written only after every block is parsed, so malformed brackets or a
                ' repeated art throw before any new row is added, though the old rows are already
                ' deleted.
                For Each vektorArt As String In writeVektor.Keys
                    For Each data As String() In writeVektor(vektorArt)
                        Dim drNew As DataRow = mds.DataTable("PersVek").Rows.Add()
                        drNew.Item("PersId") = persId
                        drNew.Item("VektorArt") = vektorArt
                        ' Each row needs at least three parts, or indexing throws. Values are
                        ' assigned as text and converted by the column type; an empty Wert is
                        ' stored as DBNull.
                        drNew.Item("Jahr") = data(0).Trim()
                        drNew.Item("Wert") = dbnullDef(data(1))
                        drNew.Item("Datum") = data(2).Trim()
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes each table's pending changes to mds.Update in this order. Until this runs, the
    ''' deletions and new rows exist only in the DataTables.
    ''' </summary>
    Public Sub save()
        mds.Update("PersTZ")
        mds.Update("PersJub")
        mds.Update("PersVek")
    End Sub

    ''' <summary>
    ''' Gives the trimmed part, or "" when the split produced fewer parts. For example "2020" split
    ''' on | has no index 1, so Faktor reads as "".
    ''' </summary>
    Private Function returnVal(values() As String, index As Integer) As String
        If values.Length > index Then
            Return (values(index) & "").Trim()
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Blank text becomes DBNull so the column stays empty; other text goes through CDbl, which
    ''' throws on text that is not a number.
    ''' </summary>
    Private Function dbnullDef(item As String) As Object
        If item.Trim() = "" Then
            Return DBNull.Value
        Else
            Return CDbl(item.Trim())
        End If
    End Function

    ''' <summary>
    ''' Blank text becomes 0.0 here, not DBNull as in dbnullDef.
    ''' </summary>
    Private Function dbl(item As String) As Double
        If item.Trim() = "" Then
            Return 0.0
        Else
            Return CDbl(item)
        End If
    End Function
End Class
