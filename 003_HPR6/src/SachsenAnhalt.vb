''' <summary>
''' Supplies the SachsenAnhalt settings for the shared _allgBundesland calculations, set up in the
''' constructor like the other states. The minimum pension uses Tab_BSG(4) at 65 % plus 30.68
''' without loading mindestBetrag. basisWert8BAZ is 35 instead of the 33.48345 used by NRW, RP, SH
''' and Saar, and the disability age is 63 for every year.
''' </summary>
Public Class SachsenAnhalt
    Inherits _allgBundesland

    Sub New(ByVal stichtag As Date)
        index = 15
        Me.initParent(stichtag)
        initBAZ()
        initMindestversorung()
        d1 = "01.01.2008" 'Überleitungstabelle A6-A9
        d2 = "18.11.2009" 'Überleitungstabelle A
        d3 = "18.12.2009" 'Überleitungstabelle B
        d4 = "13.10.2011" 'Überleitungstabelle C
        d5 = "13.10.2011" 'Überleitungstabelle A1
        d6 = "04.07.2013" 'A3
    End Sub

    Friend Sub initMindestversorung()
        mb.besoldungsgruppe = PrConst.Tab_BSG(4) : mb.faktor = 0.65 : mb.betrag = 30.68 : mb.label = "Mindestversorgung gemäß § 14 BeamtVG Abs. 4 beachtet"
    End Sub

    Private Sub initBAZ()
        Me.basisWert8BAZ = 35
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
        Return 63
    End Function
End Class
