''' <summary>
''' Retirement ages of firefighters (Feuerwehrbeamte) by career track.
''' </summary>
Friend Module AltersgrenzeFeuerwehr
    ''' <summary>
    ''' Berlin: 60 for the einfacher and mittlerer Dienst (also with office allowance A09), 61 for
    ''' the gehobener Dienst (also with allowance A13), 63 for the höherer Dienst; 0 for any other
    ''' track, "nicht einzuordnen" included.
    ''' </summary>
    Friend Function AGFberlin(ByVal laufbahn As String) As Integer
        Select Case laufbahn
            Case PrConst.Tab_LBS(1), PrConst.Tab_LBS(2), PrConst.Tab_LBS(5)
                Return 60
            Case PrConst.Tab_LBS(3), PrConst.Tab_LBS(6)
                Return 61
            Case PrConst.Tab_LBS(4)
                Return 63
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Age limit of the state rule set (clsbundesland) for the track. Where the state gives none
    ''' (0), the general retirement age of the state for the birth date applies, or 65 without a
    ''' state or birth date. renteAbPerson only serves when it is an age (over 20).
    ''' </summary>
    Friend Function getRenteAbFeuerwehr(ByVal renteAbPerson As String, ByVal laufbahn As String, ByVal gebdat As String) As Integer
        Dim alter As Integer = 0
        If _modBundesland.clsbundesland IsNot Nothing Then alter = _modBundesland.clsbundesland.getRenteAbFeuerwehr(laufbahn, gebdat)
        If alter > 0 Then Return alter
        If IsNumeric(renteAbPerson) AndAlso CDbl(renteAbPerson) > 20 Then Return CInt(renteAbPerson)
        If _modBundesland.clsbundesland IsNot Nothing AndAlso IsDate(gebdat) Then
            Return _modBundesland.clsbundesland.getRentenEintrittsDatumGerundet(CDate(gebdat))
        End If
        Return 65
    End Function
End Module
