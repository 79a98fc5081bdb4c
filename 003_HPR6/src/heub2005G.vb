''' <summary>
''' Loads 2005 G table rows per sex and birth year from hprhnConn into the shared array heubtab2005,
''' and finds the last birth year available. lade_heubecktafeln2005 caps the year at
''' rgRTEndeProjektion and skips pairs already recorded in geladeneJahre2005G. Otherwise it fetches
''' the rows through get_heubtabelle2005G and copies them in at an offset from 1887. The caller must
''' allocate heubtab2005 and set rgRTEndeProjektion before loading.
''' </summary>
Module heub2005G
    Friend maxGebJahrHPRHN As Integer = 2015
    Friend startJahr As Integer = 1887

    Dim geladeneJahre2005G As New Collection
    Friend heubtab2005(,,,) As Double = New Double(0, 0, 0, 0) {}

    Friend Sub lade_heubecktafeln2005(ByVal gebJahr As Integer, geschlecht As Integer)
        Dim i, j, gebJ As Integer

        '''Testen, ob Daten bereits geladen wurden
        If gebJahr <= rgRTEndeProjektion Then
            gebJ = gebJahr
        Else
            gebJ = rgRTEndeProjektion
        End If

        ' The key joins year and sex code, e.g. "J19601" for a woman born 1960. Only the key is
        ' ever checked.
        If geladeneJahre2005G.Contains("J" & CStr(gebJ) & CStr(geschlecht)) Then
            Exit Sub
        End If

        Dim heubTab As Double(,) = get_heubtabelle2005G(geschlecht, gebJ)
        For j = 0 To 95
            For i = 0 To 6
                heubtab2005(geschlecht, gebJ - 1887, j, i) = heubTab(j, i)
            Next
        Next
        geladeneJahre2005G.Add("", "J" & CStr(gebJ) & CStr(geschlecht))
    End Sub

    Private Function get_heubtabelle2005G(ByVal geschlecht As Integer, ByVal gebJahr As Integer) As Double(,)


        Dim tabelle(95, 6) As Double
        Dim dr As DataRow
        Dim dt As DataTable
        Dim gruppe, i As Integer

        Dim myDS As clsMultiDS
        Dim tabname As String

        If geschlecht = 0 Then
            ' Table names are the sex letter plus the birth year, e.g. M1960 or W1960.
            tabname = "M" & gebJahr
        Else
            tabname = "W" & gebJahr
        End If

        myDS = New clsMultiDS("Select * from " & tabname, tabname, hprhnConn, False, Nothing, True)
        dt = myDS.get_DataTable(tabname)

        '''Tabelle mit 0 füllen
        For gruppe = 0 To 95
            For i = 0 To 6
                tabelle(gruppe, i) = 0
            Next
        Next

        For Each dr In dt.Rows
            ' flds holds the age, and subtracting 20 maps ages 20 to 115 onto rows 0 to 95. Ages
            ' missing from the table keep the zero fill.
            gruppe = dr("flds") - 20
            tabelle(gruppe, 0) = dr("fldqsgr")
            tabelle(gruppe, 1) = dr("fldqsi")
            tabelle(gruppe, 2) = dr("fldqsa")
            tabelle(gruppe, 3) = dr("fldis")
            tabelle(gruppe, 4) = dr("fldhs")
            tabelle(gruppe, 5) = dr("fldSs")
            tabelle(gruppe, 6) = dr("fldqsw")
        Next

        Return (tabelle)

    End Function

    Friend Function getMaxGebJahr() As Integer
        Dim i As Integer
        Try
            ' A 'Projektion' value in SysPar is returned directly. Without a row, or on any error,
            ' the table search below runs instead.
            Dim myDS As clsMultiDS = New clsMultiDS("select top 1 wert from SysPar WHERE Code='Projektion'", "SysPar", hprhnConn, False, Nothing, False)
            Dim dt As DataTable = myDS.get_DataTable("SysPar")
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                Return dr("Wert")
            End If
        Catch ex As Exception
            'does not matter
        End Try

        Try
            i = 2010
            Dim myDS As clsMultiDS
            ' Tables from M2010 upward are opened until one throws. i rises only after a
            ' successful open, so i - 1 is the last year opened, or 2009 if M2010 already fails.
            Do
                myDS = New clsMultiDS("select top 1 flds from M" & i.ToString, "M" & i.ToString, hprhnConn, False, Nothing, True)
                i = i + 1
            Loop While i <= 9999
        Catch ex As Exception
            '' does not matter
        Finally
            ' This Finally covers only the search, so the connection is closed here only when the
            ' SysPar lookup gave no row or failed.
            If Not hprhnConn.isClosed Then
                hprhnConn.CloseConn()
            End If
        End Try

        Return i - 1

    End Function

End Module
