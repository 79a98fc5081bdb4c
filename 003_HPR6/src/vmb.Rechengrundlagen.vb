Partial Module vmb
    Friend rgEndRentner As Integer = 115 'bis zum absoluten Tod
    Friend opt_vtalter As Boolean
    Friend endWaisen As Integer
    Friend d As vmb.DD

    Friend buf_maxBekanntAB As Date
    ''' <summary>
    ''' Const, so it cannot be changed at run time.
    ''' </summary>
    Friend Const BeginAktiv As Integer = 12 ' Bis 12 J. Darstellung links vor aktivem Beginn
    ''' <summary>
    ''' Index range 0 to 116, i.e. 117 entries; buf_vek and buf_vdat add a first dimension 0 to 8.
    ''' </summary>
    Friend buf_ktab(116) As Double
    Friend buf_tws(116) As Date
    Friend buf_vek(8, 116) As Double
    Friend invalwert As String = ""         '2013-04-05 "funktionale kapitalabfindung": vorerst einfache Endlos-Lösung: Ersetzen der vergebenen ID verhindern.
    Friend buf_vdat(8, 116) As String
    Friend ly(200) As Double
    ''' <summary>
    ''' Declared with one element per dimension; holds a single value until ReDim'd to table size.
    ''' </summary>
    Friend heubtab1998(0, 0, 0) As Double
    Friend demotab1998(0, 0, 0) As Double
    Friend dav2004tab(0, 0) As Single
    ''' <summary>
    ''' Nothing until assigned with New; a VB Collection is indexed from 1, not 0.
    ''' </summary>
    Friend dav2004AVx As Collection
    Friend dav2004AVy As Collection
    Friend othertab(0, 0, 0) As Single
    Friend rgErmittlungGRV As String
    Friend glob_ptab_initial As Boolean
    Friend glob_z As Integer = 0 'kapital <- off
    Friend buf_berechnungsfehler As Boolean 'Berechnungsabbruch nach Meldung  '08.-09.Jänner 2006 Definierter Abbruch bei fehlerhaften Einzelperson-Rechnungen
    Friend glob_Indxy As Boolean
    Friend glob_Diff_x_y As Integer
    Friend qx As WW
    Friend QY As WW
    Friend a As aa
    Friend berechenePersonOnScreen As Boolean
    Friend rgDominanzAnrechnung As Boolean                 '..... keine Info in DB-Tabelle für das Deckblatt
    Friend rgBerechnungsStichTag As Date
    Friend anrSVProzent As Single
    Friend rgRichtTafel As String                     'tbl_tafeln.NID
    Friend rgRenteAb As String
    Friend rgAltersGenauigkeit As String
    Friend rgFBeginnGrundlage As String
    Friend rgFBeginn As Double
    Friend rgAnspGewErstJ As String
    Friend rgSvAnrechEUR As Single
    ''' <summary>
    ''' Starts True, unlike the Boolean fields left at their default False.
    ''' </summary>
    Friend bufPrognoseBeiATZ As Boolean = True '27.01.2022
    Friend bufPrognoseBeiJubi As Boolean = True '27.01.2022
    Friend bufEhemAktSchonRatierlich As Boolean
    Friend rgEhemAktSchonRatierlich As Boolean
    Friend rgMindestVersorgungBeachten As Boolean
    Friend rgJubiVariante As String
    Friend rgJubiRatierlich As Boolean
    Friend rgATZBerechnung As String
    Friend rgRenDynZeitPunkt As String
    Friend isRechtEStG As Boolean
    Friend isBeamtenVersorgung As Boolean
    Friend isDynamik As Boolean
    Friend isKapital As Boolean
    Friend rgGehaltsTrend As Single
    Friend rgRentenTrend As Single

    Friend rgPUCBewertung As PUC

    'Neu 05.04.25
    Friend rgDegressiv As Boolean
    Friend startDatDegressiv As Date
    'Neu 26.03.24: Es genügt die Frage: rgJubiAllg nach von oder bis und nicht: Meldung abbrechen: Falscher Tarif rgJubiAllg: bis
    Friend rgJubiAllg As String
    Friend privBuf_bundesLand As String           'Für Rentengruppe Physiotherapeuten Beginn: Dienstjahrregelungen und Bemessungsgrundlage 45/65

    Friend buf_anz_renten As Single

    Friend lab_tw_folgejahr As Long

End Module
