''' <summary>
''' Specialises _allgBundesland with index BundeslandIndex.Thueringen. The constructor runs
''' initParent with the stichtag, then sets the BAZ constants, the minimum pension parameters and
''' the dates d1 to d6. The overrides give fire-service retirement ages by laufbahn and, from 2016
''' on, also by birth year. They also give the incapacity deduction age by year, return amounts
''' unchanged and turn off the minimum pension for part-time.
''' </summary>
Public Class Th
    Inherits _allgBundesland

    Public Sub New(stichtag As Date)
        MyBase.New()
        index = BundeslandIndex.Thueringen
        initParent(stichtag)
        initBAZ()
        initMindestversorung()

        d1 = "01.01.2008"
        d2 = "30.06.2008"
        d3 = "01.03.2009"
        d4 = "01.03.2010"
        d5 = "30.09.2011"
        d6 = "30.09.2011"
    End Sub


    Friend Sub initMindestversorung()
        ' Tables dated up to 01.01.2016 use Tab_BSG(4) with factor 0.65. Later tables use
        ' Tab_BSG(6) with factor 0.5915, plus a mindestBetrag looked up by the table id.
        If systemTabellen.rgBesTab.datum <= CDate("01.01.2016") Then
            mb.besoldungsgruppe = PrConst.Tab_BSG(4)
            mb.faktor = 0.65
            mb.betrag = 31
            mb.label = "Mindestversorgung gemäß § 21 Abs. 4 ThürBeamtVG beachtet"
        Else
            mb.besoldungsgruppe = PrConst.Tab_BSG(6)
            mb.faktor = 0.5915
            mb.betrag = 31
            mb.label = "Mindestversorgung gemäß § 21 Abs. 4 ThürBeamtVG beachtet"
            mb.mindestBetrag = getGehaltFMindestbetrag(systemTabellen.rgBesTab.id)
        End If
    End Sub
    Private Sub initBAZ()
        basisWert8BAZ = 33.48345
        steigerungBAZ = 1.91333
        maxWertBAZ = 71.75
    End Sub

    Friend Overrides Function handleEinbauFaktoren(betrag As Single, bTab As systemTabellen.BesTab) As Single
        ' Returns betrag as passed, whatever bTab holds.
        Return betrag
    End Function

    Friend Overrides Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer
        ' The year comes from the Stichtag in rechengrundlagen, not from the constructor's
        ' stichtag.
        Dim grundDatum As Date = CDate(rechengrundlagen.getRGa("Stichtag", PrConst.defStichtag))
        If grundDatum.Year < 2016 Then
            Select Case laufbahn
                Case PrConst.Tab_LBS(0) : Return 0
                Case PrConst.Tab_LBS(1) : Return 60
                Case PrConst.Tab_LBS(2) : Return 60

                Case PrConst.Tab_LBS(3) : Return 62
                Case PrConst.Tab_LBS(4) : Return 64
                Case PrConst.Tab_LBS(5) : Return 60
                Case PrConst.Tab_LBS(6) : Return 62
            End Select
            ' Any laufbahn without a case returns 0, including Tab_LBS(7) before 2016.
            Return 0
        End If
        ' gebdat must convert with CDate, or the call throws.
        Return getEndalterFWB(CDate(gebdat).Year, laufbahn)
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(jahr As Integer) As Integer
        ' The thresholds are exclusive. 2013 gives 63, 2014 to 2022 give 64, and 2023 on gives 65.
        If jahr < 2014 Then Return 63
        If jahr < 2023 Then Return 64
        Return 65
    End Function
    Public Overrides Function mindestVersorgungFuerTeilzeitBeachten() As Boolean
        Return False
    End Function

    Private Function getEndalterFWB(gebJahr As Integer, laufbahn As String) As Integer
        Select Case laufbahn
            Case PrConst.Tab_LBS(1), PrConst.Tab_LBS(2), PrConst.Tab_LBS(5) : Return 60

            Case PrConst.Tab_LBS(4)
                ' For example, births in 1956 give 61, in 1957 give 62 and in 1960 give 63.
                If gebJahr < 1953 Then Return 60
                If gebJahr < 1957 Then Return 61
                If gebJahr < 1960 Then Return 62
                Return 63

            Case PrConst.Tab_LBS(3), PrConst.Tab_LBS(6), PrConst.Tab_LBS(7)
                If gebJahr < 1955 Then Return 60
                If gebJahr < 1961 Then Return 61
                Return 62
        End Select
        ' Tab_LBS(0) and unknown laufbahn values give 0.
        Return 0
    End Function
End Class
