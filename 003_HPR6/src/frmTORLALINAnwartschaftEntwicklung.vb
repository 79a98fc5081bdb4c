''' <summary>
''' Fills grid grd1 in the constructor, one row per projection year, from the three rxi arrays, the
''' salary array and shared values in vmb. Any exception ends filling without notice and keeps the
''' rows already added.
''' </summary>
Friend Class frmTORLALINAnwartschaftEntwicklung
    Private Sub frmTORLALINBausteinHochrechnung_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    End Sub
    Public Sub New(ByVal rxiAR() As Double, ByVal rxiIR() As Double, ByVal rxiHR() As Double, ByVal gehalt() As Single, ByVal aktGehalt As Single, ByVal buf_vdat(,) As String, ByVal Bstichtag As Date, ByVal gebdat As Date)

        InitializeComponent()
        Try

            Dim row As DataGridViewRow
            ' Indexes 0 to 115 are read from every array and from vmb.buf_tws, so each must hold
            ' at least 116 entries.
            For i As Integer = 0 To 115
                ' A row is added only when the rxiAR value is positive and its buf_tws year is not
                ' earlier than the key date's year.
                If rxiAR(i) > 0 AndAlso Bstichtag.Year <= vmb.buf_tws(i).Year Then
                    row = grd1.Rows(grd1.Rows.Add())
                    row.Cells(0).Value = vmb.f_Alter(gebdat, CStr(DateSerial(vmb.buf_tws(i).Year, 12, 31)), "O")
                    row.Cells(1).Value = vmb.buf_tws(i)
                    ' A zero salary repeats the last nonzero one. For salaries 3000, 0, 3200 the
                    ' grid shows 3000, 3000, 3200.
                    If gehalt(i) = 0 Then
                        row.Cells(2).Value = aktGehalt
                    Else
                        row.Cells(2).Value = gehalt(i)
                        aktGehalt = gehalt(i)
                    End If

                    ' Each amount is split evenly over vmb.buf_anz_renten and rounded to two
                    ' places, e.g. 1200 over 12 gives 100.
                    row.Cells(3).Value = General.runden(CSng(rxiAR(i) / vmb.buf_anz_renten), 2)
                    row.Cells(4).Value = General.runden(CSng(rxiIR(i) / vmb.buf_anz_renten), 2)
                    row.Cells(5).Value = General.runden(CSng(rxiHR(i) / vmb.buf_anz_renten), 2)
                End If

            Next i
        Catch myErr As Exception
        End Try

    End Sub

End Class
