''' <summary>
''' Subclasses of _allgBundesland for individual states, each supplying that state's constants and
''' rules. Every constructor sets index, calls initParent with the reference date, then fills the
''' BAZ constants and the minimum-pension record mb; d1 to d6 are set in the constructor or, in BrBu
''' and Bremen, inside initMindestversorung. Overrides give per-state answers: whether an amount is
''' scaled, the fire-service retirement age from birth date or career path, and the deduction age on
''' incapacity. BaW's minimum-pension choice reads privStichtag after initParent, while MeckPom and
''' NDS read systemTabellen.rgBesTab and so rely on the table loaded before construction.
''' </summary>
Public Class BaW : Inherits _allgBundesland
    '*****************************************************************
    ' neu bei 6.1 : ab Stichtag 20170720 Gehaltstabellen Gültig
    '*****************************************************************
    Private Const faktorBW As Single = 0.984
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        ' Matches this class's position in the PrConst.bundesLand dispatch of init, where entry 1
        ' builds BaW; the other classes here follow the same numbering up to NDS at 9.
        index = 1
        ' Called before the state-specific settings, so those settings take precedence over
        ' anything it assigns to the same fields.
        Call initParent(stichtag)
        privANTfAlter = 60
        Call initBAZ()
        Call initMindestversorung()

        ' CDate reads these strings with the current culture's date format, so the day.month.year
        ' literals here and in the other classes depend on a culture that reads them that way.
        d1 = CDate("28.11.2007")
        d2 = CDate("28.11.2007")
        d3 = CDate("19.10.2009")
        d4 = CDate("19.10.2009")
        d5 = CDate("11.03.2011")
        d6 = CDate("24.02.2012")
    End Sub
    Friend Sub initMindestversorung()
        ' Bands are checked newest first. The first two tests are strict, so a reference date of
        ' exactly 01.12.2022 still gets 0.5975 and 31.08.2020 gets 0.614, while the oldest
        ' boundary is inclusive: 11.03.2011 itself already uses 0.614.
        If privStichtag > DateSerial(2022, 12, 1) Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(7)
            mb.faktor = 0.57
            mb.betrag = 0
            mb.label = "Mindestversorgung gemäß § 27 LBeamtVGBW Abs.4 beachtet"

        ElseIf privStichtag > DateSerial(2020, 8, 31) Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(6)
            mb.faktor = 0.5975
            mb.betrag = 0
            mb.label = "Mindestversorgung gemäß § 102 LBeamtVGBW Abs.14 beachtet"

        ElseIf privStichtag >= DateSerial(2011, 3, 11) Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(5)
            mb.faktor = 0.614
            mb.betrag = 0
            mb.label = "Mindestversorgung gemäß § 102 LBeamtVGBW Abs.13 beachtet"

        Else
            ' Only the oldest band adds a fixed amount, 30.68, on top of the factor.
            mb.besoldungsgruppe = PrConst.Tab_BSG(4)
            mb.faktor = 0.65
            mb.betrag = 30.68
            mb.label = "Mindestversorgung gemäß § 102 LBeamtVGBW Abs.4 beachtet"

        End If

    End Sub
    Private Sub initBAZ()
        ' steigerungBAZ and maxWertBAZ are the same in every class here; basisWert8BAZ is 33.48345
        ' here and in Bremen, Hamburg, Hessen and NDS, and 35 in Bayern, Berlin, BrBu and MeckPom.
        basisWert8BAZ = 33.48345
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75

    End Sub
    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** siehe Seite 51 se
        If bTab.datum > CDate("28.11.2007") Then
            Return betrag * faktorBW
        Else
            Return betrag
        End If
    End Function
   
    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
        Dim jahr As Integer
        ' IsDate guards CDate, which throws on text it cannot parse; an unusable birth date yields
        ' 0, and laufbahn is not used. Example: born 1960 falls in the second band and gives 61.
        If IsDate(gebdat) = False Then Return 0
        jahr = CDate(gebdat).Year
        If jahr <= 1957 Then
            Return 60
        ElseIf jahr <= 1966 Then
            Return 61
        Else
            Return 62
        End If

    End Function
    '*****************************************
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        ' Before 2014 gives 63, 2014 to 2022 gives 64, 2023 onward gives 65; for example 2022
        ' still returns 64.
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
Public Class Bayern : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 2
        Call initParent(stichtag)
        Call initBAZ()
        Call initMindestversorung()

        d1 = CDate("27.12.2007")
        d2 = CDate("27.07.2009")
        d3 = CDate("27.07.2009")
        d4 = CDate("05.04.2012")
        d5 = CDate("05.04.2012")
        d6 = CDate("15.07.2013")

    End Sub

    Friend Sub initMindestversorung()
        ' Unlike BaW, this record does not depend on the reference date.
        mb.besoldungsgruppe = PrConst.Tab_BSG(3)
        mb.faktor = 0.665
        mb.betrag = 0
        mb.label = "Mindestversorgung gemäß Art. 26 BayBG beachtet"
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 35
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75

    End Sub
    Friend Overrides Function getFamZuComboBoxItems(bTab As systemTabellen.BesTab) As String()
        ' Keyed on the year of the table's zum date; from 2023 the list is 14 fixed entries, Stufe
        ' L then Stufe V, each with location classes 1 to 7, and earlier tables fall back to the
        ' base class list.
        If bTab.zum.Year >= 2023 Then
            Dim items(13) As String
            items(0) = "Stufe L Ortskl. 1"
            items(1) = "Stufe L Ortskl. 2"
            items(2) = "Stufe L Ortskl. 3"
            items(3) = "Stufe L Ortskl. 4"
            items(4) = "Stufe L Ortskl. 5"
            items(5) = "Stufe L Ortskl. 6"
            items(6) = "Stufe L Ortskl. 7"
            items(7) = "Stufe V Ortskl. 1"
            items(8) = "Stufe V Ortskl. 2"
            items(9) = "Stufe V Ortskl. 3"
            items(10) = "Stufe V Ortskl. 4"
            items(11) = "Stufe V Ortskl. 5"
            items(12) = "Stufe V Ortskl. 6"
            items(13) = "Stufe V Ortskl. 7"
            Return items
        Else
            Return MyBase.getFamZuComboBoxItems(bTab)
        End If
    End Function
    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** siehe Seite 51 se
        '*** diese Paragraphen wurden von der Bayr. Höchstgericht gekippt. 
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function
    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer

        If IsDate(gebdat) = False Then Return 0
        ' Same scheme as BaW with earlier cut-offs: up to 1954 gives 60, 1955 to 1961 gives 61,
        ' later years 62; an unparsable birth date has already returned 0.
        Select Case CDate(gebdat).Year
            Case Is <= 1954 : Return 60
            Case Is <= 1961 : Return 61
            Case Else : Return 62
        End Select
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
Public Class Berlin : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 3
        Call initParent(stichtag)
        Call initBAZ()
        Call initMindestversorung()

        d1 = CDate("08.07.2010")
        d2 = CDate("08.07.2010")
        d3 = CDate("01.08.2012")
        d4 = CDate("01.08.2013")
        d5 = CDate("22.07.2014")
        d6 = CDate("22.07.2014")

    End Sub

    Friend Sub initMindestversorung()
        mb.besoldungsgruppe = PrConst.Tab_BSG(4)
        mb.faktor = 0.65
        mb.betrag = 30.68
        mb.label = "Mindestversorgung gemäß § 14 BeamtVG Abs.4 beachtet"
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 35
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75
    End Sub
    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function
    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
        ' Only the career path decides here; the birth date is passed in but not used.
        Return AltersgrenzeFeuerwehr.AGFberlin(laufbahn)
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        ' Returns 63 for every year, unlike the year bands of the other classes.
        Return 63
    End Function
    '*****************************************
    Friend Overrides Function getRentenEintrittsDatumEcht(ByVal gebDat As Date, ByVal isFWB As Boolean, ByVal n45Dj As Boolean) As Date
        Dim dj As Single
        Dim mon As Single
        Dim d As Date
        ' The age is fixed at 65 years and mon stays 0, so the month step below is skipped; isFWB
        ' and n45Dj do not change the result.
        dj = 65 '------------------------- da kein Faktor mehr
        mon = 0

        d = DateAdd(DateInterval.Year, dj, gebDat)
        If mon > 0 Then
            d = DateAdd(DateInterval.Month, mon, d)
        End If
        '*** es mußmindestens 1 Monate gearbeitet werden
        If gebDat.Day <> 1 Then
            d = DateAdd(DateInterval.Month, 1, d)
            d = DateSerial(d.Year, d.Month, 1)
        End If
        Return d

    End Function
    Friend Overrides Function getRentenEintrittsDatumGerundet(ByVal gebDat As Date) As Integer
        Dim jahr As Integer

        jahr = gebDat.Year

        ' Returns 65 for every birth date, the same age used in getRentenEintrittsDatumEcht.
        Return 65
    End Function

End Class
Public Class BrBu : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 4
        Call initParent(stichtag)
        Call initBAZ()

        ' d1 to d6 are assigned inside initMindestversorung, so this call must stay in the
        ' constructor for them to be set.
        Call initMindestversorung()
    End Sub

    Friend Sub initMindestversorung()
        mb.besoldungsgruppe = PrConst.Tab_BSG(5)
        mb.faktor = 0.658
        mb.betrag = 0
        mb.label = "Mindestversorgung gemäß § 25 Abs 4. BbgBeamtVG beachtet"

        ' The same six dates as Bremen.
        d1 = CDate("01.01.2008")
        d2 = CDate("01.08.2008")
        d3 = CDate("11.02.2009")
        d4 = CDate("24.11.2010")
        d5 = CDate("24.11.2010")
        d6 = CDate("24.11.2010")
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 35
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75

    End Sub

    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function
  
    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer

        '*** es gibt ein eigens Gesetz Brandenburg   
        Select Case laufbahn
            Case PrConst.Tab_LBS(0)
                Return 0 'uneingeschränkt
            Case PrConst.Tab_LBS(1) ' Mpnzlschule gehobener Dienst
                Return 62
            Case PrConst.Tab_LBS(2) ' Mpnzlschule höherer Dienst
                Return 62
            Case PrConst.Tab_LBS(3)
                Return 64
            Case PrConst.Tab_LBS(4)
                Return 65
            Case PrConst.Tab_LBS(5)
                Return 62
            Case PrConst.Tab_LBS(6)
                Return 64
        End Select
        Return 0
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        ' The boundary is 2015 here, so 2014 still gives 63; 2015 to 2022 gives 64 and 2023 onward
        ' gives 65.
        If jahr < 2015 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
Public Class Bremen : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 5
        Call initParent(stichtag)
        Call initBAZ()
        Call initMindestversorung()

    End Sub

    Friend Sub initMindestversorung()
        ' Same group, factor and fixed amount as Berlin and Hamburg; only the label differs.
        mb.besoldungsgruppe = PrConst.Tab_BSG(4)
        mb.faktor = 0.65
        mb.betrag = 30.68
        mb.label = "Mindestversorgung gemäß § 16 Abs. 3 BremBeamtVG beachtet"

        ' Set here rather than in the constructor, so they depend on initMindestversorung being
        ' called.
        d1 = CDate("01.01.2008")
        d2 = CDate("01.08.2008")
        d3 = CDate("11.02.2009")
        d4 = CDate("24.11.2010")
        d5 = CDate("24.11.2010")
        d6 = CDate("24.11.2010")
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 33.48345
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75
    End Sub

    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
        ' Fixed 60 for any career path and birth date, even an unparsable one, as in Hamburg and
        ' NDS.
        Return 60
    End Function
    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
Public Class Hamburg : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 6
        Call initParent(stichtag)
        Call initBAZ()
        Call initMindestversorung()

        d1 = CDate("11.07.2007")
        d2 = CDate("16.06.2009")
        d3 = CDate("16.06.2009")
        d4 = CDate("26.01.2010")
        d5 = CDate("23.05.2011")
        d6 = CDate("03.09.2013")
    End Sub

    Friend Sub initMindestversorung()
        mb.besoldungsgruppe = PrConst.Tab_BSG(4)
        mb.faktor = 0.65
        mb.betrag = 30.68
        mb.label = "Mindestversorgung gemäß § 16 Abs. 3 BeamtVGHA beachtet"
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 33.48345
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75

    End Sub

    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
        Return 60

    End Function
    ''' <summary>
    ''' Returns the amount unchanged, as in every class here except BaW.
    ''' </summary>
    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
Public Class Hessen : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 7
        Call initParent(stichtag)
        Call initBAZ()
        Call initMindestversorung()

        d1 = CDate("08.10.2007")
        d2 = CDate("29.06.2009")
        d3 = CDate("29.06.2009")
        d4 = CDate("18.10.2011")
        d5 = CDate("18.10.2011")
        d6 = CDate("20.11.2013")

    End Sub

    Friend Sub initMindestversorung()
        ' Group 6 at 0.62 with no fixed amount, the same values MeckPom uses for tables up to
        ' mid-2016.
        mb.besoldungsgruppe = PrConst.Tab_BSG(6)
        mb.faktor = 0.62
        mb.betrag = 0
        mb.label = "Mindestversorgung gemäß § 14 Abs. 4 HBeamtVG beachtet"
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 33.48345
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75

    End Sub

    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function
    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
        Dim jahr As Integer
        If IsDate(gebdat) = False Then Return 0
        jahr = CDate(gebdat).Year
        ' Up to 1952 gives 60, 1953 to 1961 gives 61, later years 62; MeckPom uses the same
        ' cut-offs.
        Select Case jahr
            Case Is <= 1952 : Return 60
            Case Is <= 1961 : Return 61
            Case Else : Return 62
        End Select
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
Public Class MeckPom : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 8
        Call initParent(stichtag)
        Call initBAZ()
        Call initMindestversorung()

        d1 = CDate("01.01.2008")
        d2 = CDate("01.08.2008")
        d3 = CDate("26.06.2009")
        d4 = CDate("26.06.2009")
        d5 = CDate("30.12.2011")
        d6 = CDate("25.11.2013")
    End Sub
    Friend Sub initMindestversorung()
        ' Keyed on the loaded table's date, not privStichtag, so init must have loaded
        ' systemTabellen.rgBesTab before constructing this class. The test is inclusive: a table
        ' dated 01.07.2016 still gets group 6 at 0.62, a later one group 4 at 0.65 plus 30.68.
        If systemTabellen.rgBesTab.datum <= CDate("01.07.2016") Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(6)
            mb.faktor = 0.62
            mb.betrag = 0
            mb.label = "Mindestversorgung gemäß § 14 Abs. 4 LBeamtVG M-V beachtet"
        Else
            mb.besoldungsgruppe = PrConst.Tab_BSG(4)
            mb.faktor = 0.65
            mb.betrag = 30.68
            mb.label = "Mindestversorgung gemäß § 14 Abs. 4 LBeamtVG M-V beachtet"
            ' Only this branch fills mindestBetrag, looked up by the current table's id.
            mb.mindestBetrag = getGehaltFMindestbetrag(systemTabellen.rgBesTab.id)
        End If
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 35
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75

    End Sub

    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function

    Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
        If IsDate(gebdat) = False Then Return 0
        Select Case CDate(gebdat).Year
            Case Is <= 1952 : Return 60
            Case Is <= 1961 : Return 61
            Case Else : Return 62
        End Select
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
Public Class NDS : Inherits _allgBundesland
    '***************************************************************************************
    Public Sub New(ByVal stichtag As Date)
        index = 9
        Call initParent(stichtag)
        Call initBAZ()
        Call initMindestversorung()

        d1 = CDate("15.12.2006")
        d2 = CDate("26.05.2009")
        d3 = CDate("26.05.2009")
        d4 = CDate("07.06.2011")
        d5 = CDate("07.06.2011")
        d6 = CDate("11.06.2013")
    End Sub
    Friend Sub initMindestversorung()
        ' Also keyed on the table date and strict: a table dated after 28.02.2019 uses group 5,
        ' one dated on or before it group 4; factor, fixed amount and label are the same in both.
        If systemTabellen.rgBesTab.datum > DateSerial(2019, 2, 28) Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(5)
            mb.faktor = 0.65
            mb.betrag = 30.68
            mb.label = "Mindestversorgung gemäß § 16 Abs. 3 NBeamtVG beachtet"
        Else

            mb.besoldungsgruppe = PrConst.Tab_BSG(4)
            mb.faktor = 0.65
            mb.betrag = 30.68
            mb.label = "Mindestversorgung gemäß § 16 Abs. 3 NBeamtVG beachtet"
        End If
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 33.48345
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75
    End Sub

	Friend Overrides Function getRenteAbFeuerwehr(ByVal laufbahn As String, ByVal gebdat As String) As Integer
		Return 60
	End Function
    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As systemTabellen.BesTab) As Single
        '*** es gibt keine Kürzung der Kindererziehungszeiten
        Return betrag
    End Function
    
    ''' <summary>
    ''' Same year bands as BaW, Bayern, Bremen, Hamburg, Hessen and MeckPom; BrBu starts the 64 band
    ''' a year later, and Berlin always returns 63.
    ''' </summary>
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(ByVal jahr As Integer) As Integer
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
