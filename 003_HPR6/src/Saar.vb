''' <summary>
''' Supplies the Saar settings for the shared _allgBundesland calculations, set up in the
''' constructor like the other states. The minimum pension is 65 % of Tab_BSG(4) plus 30.68, with
''' mindestBetrag loaded from the current table, and the disability age is 65 for every year.
''' </summary>
Public Class Saar
    Inherits _allgBundesland

    Public Sub New(ByVal stichtag As Date)
        index = 12
        Me.initParent(stichtag)
        initBAZ()
        initMindestversorung()
        d1 = "20.12.2007" 'Überleitungstabelle A6-A9
        d2 = "06.05.2009" 'Überleitungstabelle B
        d3 = "06.05.2009" 'Überleitungstabelle A
        d4 = "06.05.2009" 'Überleitungstabelle C
        d5 = "28.06.2012" 'Überleitungstabelle A1
        d6 = "18.07.2013" 'A3
    End Sub

    Friend Sub initMindestversorung()
        mb.besoldungsgruppe = PrConst.Tab_BSG(4) : mb.faktor = 0.65 : mb.betrag = 30.68 : mb.label = "Mindestversorgung gemäß § 14 Abs. 4 SBeamtVG beachtet"
        mb.mindestBetrag = getGehaltFMindestbetrag(rgBesTab.id)
    End Sub

    Private Sub initBAZ()
        Me.basisWert8BAZ = 33.48345
        Me.steigerungBAZ = 1.91333
        Me.maxWertBAZ = 71.75
    End Sub

    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As BesTab) As Single
        Return betrag
    End Function

    ''' <summary>
    ''' With a Stichtag before 2015 the result is always 60. Otherwise an unreadable birth date
    ''' gives 0, birth before 01.07.1955 gives 60, later but before 1962 gives 61, and anything else
    ''' gives 62; e.g. born 15.03.1958 gives 61.
    ''' </summary>
    Friend Overrides Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer
        Dim stich As Date = rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag)

        If stich.Year < 2015 Then Return 60
        If Not IsDate(gebdat) Then Return 0
        If CDate(gebdat) < "01.07.1955" Then
            Return 60
        ElseIf CDate(gebdat).Year < 1962 Then
            Return 61
        Else
            Return 62
        End If
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(jahr As Integer) As Integer
        Return 65
    End Function
End Class
