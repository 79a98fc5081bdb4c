''' <summary>
''' Keeps a cached Collection of the names in the Richttafeln table, each stored under the key "i"
''' plus the name. The four names in the Select Case and any name containing a space are left out.
''' getIndivRichttafeln builds the cache on first use, and the two subs then edit it, so it must be
''' called before either of them.
''' </summary>
Module indivRichttafeln
    Private irt As Collection = Nothing
    Private irtVollstaendig As Boolean = False
    Friend Function getIndivRichttafeln() As Collection
        Try
            ' Once marked complete, the cache is returned as is. After an exception the flag stays
            ' False, so the next call rebuilds it. Without hpr5db2Conn, the empty collection is
            ' still marked complete.
            If irt Is Nothing OrElse Not irtVollstaendig Then
                irt = New Collection
                If hpr5db2Conn IsNot Nothing Then
                    Dim rtD As clsMultiDS = New clsMultiDS("Select * from Richttafeln order by Name", "Richttafeln", hpr5db2Conn, False, Nothing, False)
                    Dim dt As DataTable = rtD.DataTable("Richttafeln")
                    For Each row As DataRow In dt.Rows
                        Dim s1 As String = row("Name") & ""
                        If s1.ToString.Length > 0 Then
                            Select Case s1.ToLower
                                Case "heubeck2005g"
                                Case "heubeck1998"
                                Case "demorichttafel"
                                Case "heubeck2018g"
                                Case Else
                                    ' Collection keys compare without regard to case, so of names
                                    ' that differ only in case, only the first in name order is
                                    ' kept.
                                    If s1.IndexOf(" ") = -1 AndAlso Not irt.Contains("i" + s1) Then irt.Add(s1, "i" + s1)
                            End Select
                        End If

                    Next

                End If
                irtVollstaendig = True
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 30: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
        Return irt
    End Function
    ''' <summary>
    ''' Finds the name by exact, case-sensitive text and removes it by its key. An unknown name
    ''' leaves the collection unchanged.
    ''' </summary>
    Friend Sub deleteRTfromList(ByVal rtName As String)
        Dim e As IEnumerator = irt.GetEnumerator
        While e.MoveNext
            If e.Current.ToString = rtName Then
                irt.Remove("i" + e.Current.ToString)
                Exit Sub
            End If
        End While
    End Sub
    ''' <summary>
    ''' The comparison ignores case, so a name already present in any case is not added again.
    ''' </summary>
    Friend Sub addRTtoList(ByVal rtName As String)
        Dim e As IEnumerator = irt.GetEnumerator
        While e.MoveNext
            If String.Compare(e.Current.ToString, rtName, True) = 0 Then
                Exit Sub
            End If
        End While
        irt.Add(rtName, "i" + rtName)
    End Sub
End Module
