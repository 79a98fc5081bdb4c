''' <summary>
''' Settings stored in the stock database itself (table DBInfo: Code, Wert), used for SQL Server
''' stocks: the colours of the options and the data set (SQLBestand) opened last.
''' </summary>
Friend Module DBInfo
    Private mds As clsMultiDS

    ''' <summary>
    ''' Reads the table DBInfo of the stock behind conn.
    ''' </summary>
    Friend Sub init(ByVal conn As clsConn)
        mds = New clsMultiDS("Select * from DBInfo", "DBInfo", conn, False, Nothing, False)
    End Sub

    Friend Sub closeDBInfo()
        mds = Nothing
    End Sub

    ''' <summary>
    ''' Stored value of code; defaultWert when there is none or DBInfo is not open.
    ''' </summary>
    Friend Function getDBInfo(ByVal code As String, ByVal defaultWert As Object) As Object
        If mds Is Nothing Then Return defaultWert
        For Each dr As DataRow In mds.DataTable("DBInfo").Rows
            If dr.RowState <> DataRowState.Deleted AndAlso String.Equals("" & dr("Code"), code, StringComparison.OrdinalIgnoreCase) Then
                If IsDBNull(dr("Wert")) Then Return defaultWert
                Return dr("Wert")
            End If
        Next
        Return defaultWert
    End Function

    ''' <summary>
    ''' Stores wert under code, adding the row when it is missing. Nothing happens while DBInfo is
    ''' not open.
    ''' </summary>
    Friend Sub setDBInfo(ByVal code As String, ByVal wert As String)
        If mds Is Nothing Then Exit Sub
        Dim dt As DataTable = mds.DataTable("DBInfo")
        Dim zeile As DataRow = Nothing
        For Each dr As DataRow In dt.Rows
            If dr.RowState <> DataRowState.Deleted AndAlso String.Equals("" & dr("Code"), code, StringComparison.OrdinalIgnoreCase) Then zeile = dr
        Next
        If zeile Is Nothing Then
            zeile = dt.NewRow
            zeile("Code") = code
            dt.Rows.Add(zeile)
        End If
        zeile("Wert") = wert
        mds.Update("DBInfo")
    End Sub

    Friend Function getSQLBestand() As Long
        Dim wert As Object = getDBInfo("SQLBestand", -1)
        If IsNumeric(wert) Then Return CLng(wert)
        Return -1
    End Function

    Friend Sub saveSQLBestand(ByVal sqlBestand As Long)
        setDBInfo("SQLBestand", CStr(sqlBestand))
    End Sub
End Module
