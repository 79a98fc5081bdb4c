''' <summary>
''' Supplies the SH settings for the shared _allgBundesland calculations. The constructor sets index
''' and calls initParent, then sets the BAZ values, mb and the table dates d1 to d6. The minimum
''' pension uses Tab_BSG(4) at 65 % plus 30.68 and loads mindestBetrag from the current table. The
''' disability age is 63 before 2014, 64 up to 2022 and 65 from 2023.
''' </summary>
Public Class SH
    Inherits _allgBundesland

    Public Sub New(ByVal stichtag As Date)
        index = 16
        Me.initParent(stichtag)
        initBAZ()
        initMindestversorung()
        d1 = "09.02.2007" 'Überleitungstabelle A6-A9
        d2 = "14.05.2009" 'Überleitungstabelle B
        d3 = "14.05.2009" 'Überleitungstabelle A
        d4 = "27.05.2011" 'Überleitungstabelle C
        d5 = "27.05.2011" 'Überleitungstabelle A
        d6 = "13.06.2013" 'A3
    End Sub

    Friend Sub initMindestversorung()
        mb.besoldungsgruppe = PrConst.Tab_BSG(4) : mb.faktor = 0.65 : mb.betrag = 30.68 : mb.label = "Mindestversorgung gemäß § 16 Abs. 3 SHBeamtVG beachtet"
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
