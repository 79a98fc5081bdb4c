''' <summary>
''' Scales an amount by a fixed factor chosen from the state held in a BesTab and from its date. The
''' amount is left unchanged for any other state or for an earlier date.
''' </summary>
Module Einbaufaktoren

    Friend Const faktorBW As Single = 0.984
    Friend Const faktorBund2009 As Single = 0.9951
    Friend Const faktorBund2011 As Single = 0.9905
    Friend Const faktorBund2015 As Single = 0.9901
    ''' <summary>
    ''' Unlike its neighbours this factor is not a constant. handleEinbauFaktoren multiplies by it
    ''' in the first case, so it must be assigned before that call, since its default of 0 would
    ''' zero the amount.
    ''' </summary>
    Friend faktorBund As Single
    Friend Const faktorNRWbisA8 As Single = 0.99518
    Friend Const faktorNRWabA9 As Single = 0.99349

    Friend Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single

        Dim bundesland As String = bTab.bundesLand
        ' Positions 0, 1 and 10 in PrConst.bundesLand select the three handled cases; any other
        ' value falls through with betrag unchanged.
        Const bl As Integer = 0, bw As Integer = 1, nrw As Integer = 10

        Select Case bundesland
            Case PrConst.bundesLand(bl)
                If bTab.datum >= "01.07.2009" Then
                    betrag *= faktorBund
                End If
            Case PrConst.bundesLand(bw)
                If bTab.datum > "28.11.2007" Then
                    betrag *= faktorBW
                End If
            Case PrConst.bundesLand(nrw)
                If (bTab.datum > "31.12.2016") Then
                    Select Case vmb.buf_besoldungsgruppe
                        ' A05 and A06 get no factor. For example, 1000 becomes 995.18 for A07 or
                        ' A08, and 993.49 for any other group.
                        Case "A05", "A06"
                        Case "A07", "A08"
                            betrag *= faktorNRWbisA8
                        Case Else
                            betrag *= faktorNRWabA9
                    End Select
                End If
        End Select
        handleEinbauFaktoren = betrag
    End Function

End Module
