' Fills the info list view with persons for one of four levels: all non-archived clients
' (optionally limited by SQLBestand), the selected or given clients, the selected rows of the
' person list, or every row of that list. Database levels read Person rows through clsMultiDS, and
' list levels read ListViewItems; both feed each entry to addInfoListItem. The list is sorted by
' its first column only after loading. Both fillPnlInfo and the Berechnen button reset the shared
' field letzteBerechnetePerson to 0 before work starts.
Partial Class FrmBestand
    Inherits Form

    ''' <summary>
    ''' ebene picks the data source. mandant is read only at the "Mandant" level, where an empty
    ''' value means the clients currently selected.
    ''' </summary>
    Friend Sub fillPnlInfo(ByVal ebene As String, Optional ByVal mandant As String = "")
        Dim row As DataRow
        Dim dTable As DataTable
        Dim mandanten As String
        Dim msDS As clsMultiDS
        Dim sql As String
        Dim Name As String
        Dim PersNr As String
        Dim Status As String
        Dim SQLBest As String

        lstInfo.Items.Clear()

        ' Lets the cleared list repaint before the possibly slow load below.
        Application.DoEvents()

        infoEbene = ebene

        Me.Cursor = Cursors.WaitCursor
        Try

            createGrdInfo(lstInfo)
            ' Removing the sorter keeps the ListView from re-sorting on every added item; a new
            ' comparer is attached after loading.
            lstInfo.ListViewItemSorter = Nothing
            btnInfoFortsetzen.Enabled = False
            If glob_standard Then
                btnInfoOk.Enabled = False
            End If
            ' Same reset as toolBerechnen_Click does before a new calculation.
            letzteBerechnetePerson = 0


            Select Case ebene
                Case "Bestand"
                    Try
                        show_msg("Daten werden gelesen.")
                        Application.DoEvents()
                        ' A SQLBestand of -1 or lower means no stock filter, so every non-archived
                        ' client is used.
                        If SQLBestand > -1 Then
                            SQLBest = "SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & " and archiviert=0"
                        Else
                            SQLBest = "SELECT id FROM Mandant WHERE archiviert=0"
                        End If
                        ' Ordering by length before PersNr makes numeric strings sort numerically
                        ' within a client, e.g. "9" before "10".
                        sql = "Select id,MID,Name,Status,PersNr from Person WHERE mid in(" & SQLBest & ") order by mid,len(persnr),PersNr"
                        msDS = New clsMultiDS(sql, "Person", hpr5Conn)
                        dTable = msDS.DataTable("Person")
                        lstInfo.View = View.Details

                        For Each row In dTable.Rows
                            ' Yields to the UI once, when the tenth item has been added, so the
                            ' first entries show early.
                            If lstInfo.Items.Count = 10 Then
                                Application.DoEvents()
                            End If
                            ' Rows without a client id are skipped, since CLng cannot convert
                            ' DBNull.
                            If row("MID") IsNot DBNull.Value Then
                                addInfoListItem(CLng(row("MID")), row("PersNr") & "", row("Name") & "", row("Status") & "", row("id"))
                            End If
                        Next
                        show_msg("")
                    Catch ex As Exception
                        MsgBox("Fehler in Zeile 13789-1: " + ex.Message + vbNewLine + ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Finally
                        ' Runs whether or not the read failed, so the shared connection is not
                        ' left open.
                        If Not hpr5Conn.isClosed Then
                            hpr5Conn.CloseConn()
                        End If
                    End Try

                Case "Mandant"
                    Try
                        show_msg("Daten werden gelesen")
                        Application.DoEvents()
                        If mandant = "" Then        ' Alle selektierten Mandanten
                            mandanten = getSelektierteMAndanten()
                        Else
                            ' A given value is treated as a comma-separated list of Mitglied
                            ' values and translated to client ids.
                            mandanten = getNummernFromMitglieder(mandant)
                        End If

                        sql = "select PersNr,Name,Status,Id,mid from Person where MID in (" & mandanten & ") order by mid,len(persnr),PersNr"
                        msDS = New clsMultiDS(sql, "Person", hpr5Conn, False, Nothing, True)
                        dTable = msDS.DataTable("Person")
                        lstInfo.View = View.Details
                        For Each row In dTable.Rows
                            If row("MID") IsNot DBNull.Value Then
                                addInfoListItem(CLng(row("MID")), row("PersNr") & "", row("Name") & "", row("Status") & "", row("id"))
                            End If
                        Next
                        show_msg("")
                    Catch ex As Exception
                        MsgBox("Fehler in Zeile 13789-2: " + ex.Message + vbNewLine + ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Finally
                        If Not hpr5Conn.isClosed Then
                            hpr5Conn.CloseConn()
                        End If
                    End Try

                Case "Person"
                    For Each itm As ListViewItem In lstPersonen.SelectedItems
                        Status = ""
                        If itm.SubItems("Status") IsNot Nothing Then
                            If Not IsDBNull(itm.SubItems("Status").Text) Then
                                Status = itm.SubItems("Status").Text
                            End If
                        End If
                        ' List-based levels pass -1 instead of a client id, plus colPID2MID, and
                        ' use the item Tag as the person id.
                        addInfoListItem(-1, itm.SubItems(0).Text, itm.SubItems("Name").Text, Status, itm.Tag, colPID2MID)
                    Next

                Case "lstviewPersonen"
                    ' Unlike the "Person" level, this takes every row, and each missing sub-item
                    ' becomes an empty string.
                    For Each itm As ListViewItem In lstPersonen.Items
                        If itm.SubItems("Status") Is Nothing Then
                            Status = ""
                        Else
                            Status = itm.SubItems("Status").Text & ""
                        End If
                        If itm.SubItems("Name") Is Nothing Then
                            Name = ""
                        Else
                            Name = itm.SubItems("Name").Text & ""
                        End If
                        If itm.SubItems(0) Is Nothing Then
                            PersNr = ""
                        Else
                            PersNr = itm.SubItems(0).Text & ""
                        End If
                        addInfoListItem(-1, PersNr, Name, Status, itm.Tag, colPID2MID)
                    Next
            End Select


            ' Sortieren 
            lstInfo.ListViewItemSorter = New ListViewComparer(0, SortOrder.Ascending, lstInfo, "Person")
            ' Sorts once, ascending on column 0, after all items are in.
            lstInfo.Sort()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13830: " + ex.Message + vbNewLine + ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns a comma-separated id list for use inside an SQL IN clause, built from Mitglied
    ''' values.
    ''' </summary>
    Private Function getNummernFromMitglieder(ByVal mandanten As String) As String
        Dim msDS As clsMultiDS
        Dim arr() As String = mandanten.Split(",")
        For k As Integer = 0 To arr.Length - 1
            ' Doubles single quotes so each value stays one SQL string literal, e.g. "A,B'C"
            ' becomes 'A', 'B''C'. Parts are not trimmed, so "A, B" yields ' B'.
            arr(k) = arr(k).Replace("'", "''")
        Next
        Dim str As String = "'" & Join(arr, "', '") & "'"

        msDS = New clsMultiDS("SELECT id FROM Mandant WHERE Mitglied in (" & str & ")", "Mandant", hpr5Conn)
        getNummernFromMitglieder = ""
        For Each d As DataRow In msDS.DataTable("Mandant").Rows
            ' Builds "1, 2, " from ids 1 and 2.
            getNummernFromMitglieder &= d("id") & ", "
        Next
        getNummernFromMitglieder = getNummernFromMitglieder & ")"
        ' Appending ")" and removing ", )" strips the trailing separator: "1, 2, )" becomes "1,
        ' 2".
        getNummernFromMitglieder = getNummernFromMitglieder.Replace(", )", "")
        ' With no matching client the text is just ")", so "NULL" is returned and IN (NULL)
        ' matches no person.
        If getNummernFromMitglieder = ")" Then getNummernFromMitglieder = "NULL"


    End Function

    Private Sub toolBerechnen_Click(sender As Object, e As EventArgs) Handles toolBerechnen.Click
        ' Resetting to 0 makes berechnen start over, not continue from the last computed person.
        letzteBerechnetePerson = 0 ' neue Berechnung 
        Try
            berechnen("")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 13210: " + ex.Message + vbNewLine + ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Sub

End Class
