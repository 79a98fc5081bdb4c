''' <summary>
''' Overrides export, import and validate only to return Ergebnis. Its real work is the shared
''' putJubi2Table, which replaces a person's rows in a jubilee DataTable with rows parsed from a
''' text of bracketed entries.
''' </summary>
Public Class ImpExpJubilaeum
    Inherits ImpExpBasis

    Public Sub New(ByVal worker As System.ComponentModel.BackgroundWorker)
        MyBase.New(worker, Nothing)
    End Sub
    Protected Overrides Function doExport() As String
        Return Ergebnis
    End Function

    Protected Overrides Function doImport() As String
        Return Ergebnis
    End Function

    Public Overrides Function validate() As String
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Expects entries like "(10|50000|3)(25|100000)". Removing "(" and splitting on ")" gives
    ''' "10|50000|3", "25|100000" and a trailing empty part. Betrag is divided by 100, so 50000
    ''' becomes 500. Returns an empty string on success and the exception message otherwise.
    ''' </summary>
    Public Shared Function putJubi2Table(ByVal dtJub As DataTable, ByVal jubiDaten As String, ByVal persId As Long) As String
        Dim aryJubiItem As String()
        Dim dr As DataRow


        Dim dv As DataView = dtJub.DefaultView
        Dim jubiStr As String = jubiDaten.Replace("(", "")
        Dim aryJubiLine As String() = jubiStr.Split(CType(")", Char))
        Try
            Dim i As Integer
            ' Deleting through the view takes each row out of the filtered view, so the loop ends
            ' once the person has no rows left. The RowFilter stays set on the table's DefaultView
            ' afterwards.
            dv.RowFilter = "persid=" & persId
            Do While dv.Count > 0
                dv.Delete(0)
            Loop

            For i = 0 To aryJubiLine.Length - 1
                If aryJubiLine(i) <> "" AndAlso aryJubiLine(i).Length > 1 Then
                    Dim addThisItem As Boolean = True
                    aryJubiItem = aryJubiLine(i).Split(CType("|", Char))

                    ' Needs numeric Jahr and Betrag, both greater than 0; other entries are
                    ' skipped.
                    If aryJubiItem.Length > 1 AndAlso (IsNumeric(aryJubiItem(0)) And IsNumeric(aryJubiItem(1))) Then
                        If Single.Parse(aryJubiItem(0)) > 0 And Single.Parse(aryJubiItem(1)) > 0 Then
                            ' If the exit date is known and the entry date plus Jahr years falls
                            ' after it, the entry is skipped and a hint with the exit date is
                            ' stored.
                            If IsDate(BSS.bssItem.austrittsDat) AndAlso DateAdd(DateInterval.Year, CInt(aryJubiItem(0)), CDate(BSS.bssItem.eintrittDat)) > BSS.bssItem.austrittsDat Then
                                addThisItem = False
                                BSS.bssItem.hinweis = "Austrittsdatum bekannt: " & BSS.bssItem.austrittsDat.ToString
                            End If
                            If addThisItem Then
                                dr = dtJub.NewRow
                                dr("PersId") = persId
                                dr("Jahr") = aryJubiItem(0)
                                dr("Betrag") = CDbl(aryJubiItem(1)) / 100
                                dr("zins") = DBNull.Value
                                ' zins and Urlaub are optional third and fourth parts; when
                                ' missing or not numeric they stay DBNull.
                                If aryJubiItem.Length > 2 AndAlso IsNumeric(aryJubiItem(2)) Then dr("zins") = aryJubiItem(2)
                                dr("Urlaub") = DBNull.Value
                                If aryJubiItem.Length > 3 AndAlso IsNumeric(aryJubiItem(3)) Then dr("Urlaub") = aryJubiItem(3)
                                dtJub.Rows.Add(dr)
                            End If
                        End If
                    End If
                End If
            Next
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
