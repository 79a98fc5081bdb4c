''' <summary>
''' Supplies the Sachsen settings for the shared _allgBundesland calculations, set up in the
''' constructor like the other states. The minimum pension uses Tab_BSG(4) at 66.47 % with no fixed
''' amount, and initMindestversorung does not load mindestBetrag. basisWert8BAZ is the highest of
''' the states here. The disability age is 63 before 2014, 64 up to 2022 and 65 from 2023.
''' </summary>
Public Class Sachsen

    Inherits _allgBundesland
    Sub New(ByVal stichtag As Date)
        index = 13
        Me.initParent(stichtag)
        initBAZ()
        initMindestversorung()
        d1 = "01.01.2008" 'Überleitungstabelle A6-A9
        d2 = "04.02.2008" 'Überleitungstabelle B
        d3 = "10.07.2009" 'Überleitungstabelle A
        d4 = "10.07.2009" 'Überleitungstabelle C
        d5 = "17.07.2011" 'Überleitungstabelle A1
        d6 = "17.07.2011" 'A3
    End Sub

    Friend Sub initMindestversorung()
        mb.besoldungsgruppe = PrConst.Tab_BSG(4) : mb.faktor = 0.6647 : mb.betrag = 0 : mb.label = "Mindestversorgung gemäß § 15 Abs. 3SächsBG beachtet"
    End Sub

    Private Sub initBAZ()
        Me.basisWert8BAZ = 35.39333
        Me.steigerungBAZ = 1.91333
        Me.maxWertBAZ = 71.75
    End Sub

    Friend Overrides Function handleEinbauFaktoren(ByVal betrag As Single, ByVal bTab As BesTab) As Single
        Return betrag
    End Function
    Friend Overrides Function getRenteAbFeuerwehr(laufbahn As String, gebdat As String) As Integer
        Return 60
    End Function
    Friend Overrides Function getAbschlagsAlterDienstunfähigkeit(jahr As Integer) As Integer
        If jahr < 2014 Then
            Return 63
        ElseIf jahr < 2023 Then
            Return 64
        Else
            Return 65
        End If
    End Function
End Class
