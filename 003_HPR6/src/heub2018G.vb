''' <summary>
''' Loads 2018 G rows per sex and birth year from hprhnConn into the shared heubtab2018, with eight
''' columns per age, and records loaded pairs in geladeneJahre2018G. Birth years are capped at
''' rgRTEndeProjektion and stored at an offset from startJahr, never below index 0. The caller must
''' therefore allocate the array and set that global before loading. The module also compares the
''' table version in SysPar and finds the last birth year available.
''' </summary>
Module heub2018G
    Friend maxGebJahrHPRHN As Integer = 2050
    Friend startJahr As Integer = 1900

    Dim geladeneJahre2018G As New Collection
    Friend heubtab2018(,,,) As Double = New Double(0, 0, 0, 0) {}
    Friend hprhnVersion As String = ""

    Friend Sub lade_heubecktafeln2018(ByVal gebJahr As Integer, geschlecht As Integer)
        Dim i, j, gebJ As Integer

        '''Testen, ob Daten bereits geladen wurden
        If gebJahr <= rgRTEndeProjektion Then
            gebJ = gebJahr
        Else
            gebJ = rgRTEndeProjektion
        End If

        ' The key is the capped year plus the sex code, so every birth year past the cap shares
        ' one entry and one load.
        If geladeneJahre2018G.Contains("J" & CStr(gebJ) & CStr(geschlecht)) Then
            Exit Sub
        End If

        Dim heubTab As Double(,) = get_heubtabelle2018G(geschlecht, gebJ)
        For j = 0 To 95
            For i = 0 To 7
                heubtab2018(geschlecht, Math.Max(gebJ - startJahr, 0), j, i) = heubTab(j, i)
            Next
        Next
        geladeneJahre2018G.Add("", "J" & CStr(gebJ) & CStr(geschlecht))
    End Sub

    Private Function get_heubtabelle2018G(ByVal geschlecht As Integer, ByVal gebJahr As Integer) As Double(,)
        Dim tabelle(95, 7) As Double
        Dim dr As DataRow
        Dim dt As DataTable
        Dim gruppe, i As Integer

        If gebJahr < 1900 Then
            ' Only the table name is raised to 1900 here. The cache key keeps the year passed
            ' in, and the loader stores such years at index 0.
            gebJahr = 1900
        End If

        Dim myDS As clsMultiDS
        Dim tabname As String

        If geschlecht = 0 Then
            ' Names look like 2018M1960 or 2018W1960.
            tabname = "2018M" & gebJahr
        Else
            tabname = "2018W" & gebJahr
        End If

        myDS = New clsMultiDS("Select * from " & tabname, tabname, hprhnConn, False, Nothing, True)
        dt = myDS.get_DataTable(tabname)

        '''Tabelle mit 0 füllen
        For gruppe = 0 To 95
            For i = 0 To 7
                tabelle(gruppe, i) = 0
            Next
        Next

        For Each dr In dt.Rows
            gruppe = dr("flds") - 20
            ' Prefixing "0" turns a NULL field into "0" and keeps numbers readable: "0" & 0.0123
            ' gives "00.0123", which converts back to 0.0123. Column 0 takes fldqsr, or fldqsg
            ' when fldqsr is zero or NULL.
            If "0" & dr("fldqsr") = 0 Then
                tabelle(gruppe, 0) = "0" & dr("fldqsg")
            Else
                tabelle(gruppe, 0) = "0" & dr("fldqsr")
            End If
            tabelle(gruppe, 1) = "0" & dr("fldqsi")
            tabelle(gruppe, 2) = "0" & dr("fldqsa")
            tabelle(gruppe, 3) = "0" & dr("fldis")
            tabelle(gruppe, 4) = "0" & dr("fldhs")
            tabelle(gruppe, 5) = "0" & dr("fldSs")
            tabelle(gruppe, 6) = "0" & dr("fldqsw")
            ' Column 7 takes fldqsg first and falls back to fldqsr. Heubeck uses this column for
            ' the first type from age 95 on.
            If "0" & dr("fldqsg") = 0 Then
                tabelle(gruppe, 7) = "0" & dr("fldqsr")
            Else
                tabelle(gruppe, 7) = "0" & dr("fldqsg")
            End If
        Next

        Return (tabelle)

    End Function

    Friend Function checkAktual() As Boolean
        Try
            hprhnVersion = ""
            ' The value read is kept in hprhnVersion, which stays empty if there is no row or the
            ' query fails. A mismatch or an error only shows a message box, and the caller carries
            ' on.
            Dim myDS As clsMultiDS = New clsMultiDS("select top 1 wert from SysPar WHERE Code='Version'", "SysPar", hprhnConn, False, Nothing, False)
            Dim dt As DataTable = myDS.get_DataTable("SysPar")
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                hprhnVersion = dr("Wert") & ""
                If hprhnVersion <> "295" Then
                    MsgBox("Die Richttafeln 2018 G sind nicht auf dem aktuellen Stand", vbExclamation, "HPR Pensionsrückstellung")
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Prüfen der Richttafeln. " & ex.Message, vbCritical, "HPR Pensionsrückstellung")
        End Try
    End Function

    Friend Function getMaxGebJahr() As Integer
        Dim i As Integer
        Try
            ' A 'Projektion2018' value in SysPar is returned directly. Otherwise tables from
            ' 2018M2050 upward are probed the same way, so the result is 2049 if 2018M2050 fails
            ' at once.
            Dim myDS As clsMultiDS = New clsMultiDS("select top 1 wert from SysPar WHERE Code='Projektion2018'", "SysPar", hprhnConn, False, Nothing, False)
            Dim dt As DataTable = myDS.get_DataTable("SysPar")
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                Return dr("Wert")
            End If
        Catch ex As Exception
            'does not matter
        End Try

        Try
            i = 2050
            Dim myDS As clsMultiDS
            Do
                myDS = New clsMultiDS("select top 1 flds from 2018M" & i.ToString, "2018M" & i.ToString, hprhnConn, False, Nothing, True)
                i = i + 1
            Loop While i <= 9999
        Catch ex As Exception
            '' does not matter
        Finally
            ' Like the 2005 module, this closes the connection only on the probing path, not after
            ' a successful SysPar read.
            If Not hprhnConn.isClosed Then
                hprhnConn.CloseConn()
            End If
        End Try

        Return i - 1

    End Function

End Module
