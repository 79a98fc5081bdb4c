' Declares Friend fields of the vmb module that any code in the assembly can read and write.
' Because they are module members, each field exists once per process and keeps its value between
' calls until it is reassigned. Only buf_Bemerk is given a value here. The others start at their
' type defaults: False, zero, Nothing for strings and the StringBuilder, and #1/1/0001# for dates.
' Any code that reads a field before another routine has set it therefore sees that default, not a
' value left from a real calculation.
Partial Module vmb
    Friend buf_rentenleistung As Boolean
    Friend buf_arrendynproz As String
    Friend buf_gebdat As Date
    Friend buf_sd_versregel As String
    Friend buf_anrbeg As String
    Friend buf_sd_dv As String
    Friend buf_eintritt As String
    Friend buf_EndeAmtszeit As String
    ''' <summary>
    ''' Initialised at declaration, so unlike the other strings here it does not start as Nothing.
    ''' </summary>
    Friend buf_Bemerk As String = ""
    Friend buf_AltersrenteJn As Boolean
    Friend buf_InvrenteJn As Boolean
    Friend buf_irhrentejn As Boolean
    Friend buf_hblrentejn As Boolean
    Friend buf_SterbegeldJn As Boolean
    Friend buf_ArSterbegeldJn As Boolean
    Friend buf_IrSterbegeldJn As Boolean
    ''' <summary>
    ''' Until it is assigned, it holds #1/1/0001#, which compares earlier than any real date.
    ''' </summary>
    Friend buf_RentenEinDat As Date
    Friend buf_Altersrente_ab As Integer
    Friend buf_arbasiswert As Single
    Friend buf_arhbasiswert As Single
    Friend buf_irbasiswert As Single
    Friend buf_irhbasiswert As Single
    Friend buf_hrbasiswert As Single
    Friend buf_hrGrundwert As Single
    Friend buf_sgbasiswert As Single
    Friend buf_ArSgBasiswert As Single
    Friend buf_IrSgBasiswert As Single
    ''' <summary>
    ''' Stored as text, unlike buf_gebdat, so it must be converted before it can be used in date
    ''' arithmetic or comparisons.
    ''' </summary>
    Friend buf_EhegatteGebDat As String
    Friend buf_ar_nur_als_aktiver As Boolean
    Friend buf_arhrentejn As Boolean
    Friend buf_Invrente_bis As Integer
    Friend buf_atzRenteAb As Date
    Friend buf_rente45Dienstjahre As Integer
    Friend buf_VwWert As Single
    ''' <summary>
    ''' Declared as Double while the neighbouring amounts are Single, so a factor computed in Double
    ''' keeps its full precision here.
    ''' </summary>
    Friend buf_kuerzungsfaktor As Double
    Friend buf_kuerzErrechnen As Boolean
    Friend buf_svjahre As Single
    Friend buf_sd_abgdat As String
    Friend buf_FBegGrundlage As String
    Friend buf_sd_status As String
    Friend buf_sd_fehler As String
    Friend buf_geschlecht As Integer
    Friend buf_besold_aus_laufbahn As Boolean
    Friend buf_besoldungsgruppe As String
    Friend buf_FBegAlter As Integer
    Friend buf_arstartwert As Single
    Friend buf_arhWertArtIsEUR As Boolean
    Friend buf_arhstartwert As Single
    Friend buf_irWertArtIsEUR As Boolean
    Friend buf_irstartwert As Single
    Friend buf_irhWertArtIsEUR As Boolean
    Friend buf_irhstartwert As Single
    Friend buf_HrWertArtIsEUR As Boolean
    Friend buf_hrstartwert As Single
    Friend buf_StgWertArtIsEUR As Boolean
    Friend buf_sgstartwert As Single
    Friend buf_ArStgWertArtIsEUR As Boolean
    Friend buf_IrSgstartwert As Single
    Friend buf_IrStgWertArtIsEUR As Boolean
    Friend buf_ArSgstartwert As Single
    Friend buf_ArhWertArt As String
    Friend buf_IrWertArt As String
    Friend buf_IrhWertArt As String
    Friend buf_HrWertArt As String
    Friend buf_StgWertArt As String
    Friend buf_ArStgWertArt As String
    Friend buf_IrStgWertArt As String
    Friend buf_familienzuschlag As String
    Friend buf_laufbahn As String
    Friend buf_zulage As String
    Friend isFWB As Boolean
    Friend buf_Gehalt As Single
    Friend buf_Beteiligungsfaktor As Single
    Friend rgRentenEinWgIR As Boolean

    Friend lab_zinsATZ As Single
    Friend buf_bilmonnum As Integer

    Friend lab_BE_KTZ As Single 'kapitaltztafel.NID 1986
    Friend lab_BE_kfaktor1 As Single 'kürzungsfaktor 1 (=0,1)
    Friend lab_BE_jgehalt As Single 'Jahresgehalt
    Friend lab_BE_x0 As Double 'Eintrittsalter
    Friend lab_BE_altxm As Double 'Prozentzahl für F15- F10/F16 (=0,5)
    ''' <summary>
    ''' As a Long, this keeps only whole numbers: assigning 1234.5 rounds to even and gives 1234,
    ''' while 1235.5 gives 1236.
    ''' </summary>
    Friend lab_BE_gesamt As Long 'Summe Barwert
    Friend lab_BE_gesamt2 As Long 'Summe Barwert
    ''' <summary>
    ''' An Integer stops at 2,147,483,647, and converting a larger sum into it raises an
    ''' OverflowException.
    ''' </summary>
    Friend lab_BE_kopraemie As Integer 'Summe Beitrag
    Friend lab_BE_bw65 As Long
    Friend lab_BE_bw652 As Long
    Friend buf_sd_zusdat As String

    Friend buf_BV_abg_aus_bv As Boolean
    Friend bufjubiAb As String
    Friend labTWJub As Long
    Friend labTWJubFJ As Long
    Friend labModRtProjektionsEnde As Boolean
    Friend bufATZAufstockungsBetrag As Single
    Friend bufATZBerArt As String
    Friend bufATZBeginnArbeitsPhase As Date
    Friend bufATZBeginnFreistellungsPhase As Date
    Friend bufATZBruttoTz As Single
    Friend bufATZEinmalAufwand As Single
    Friend bufATZSVBeitraege As Single
    Friend bufATZVertragsDatum As Date
    Friend bufATZZusatzBeitragGRV As Single
    Friend bufATZJN As Boolean

    ''' <summary>
    ''' Long holds only whole amounts, so any fractional part of the present value is rounded away
    ''' when assigned.
    ''' </summary>
    Friend lab_ATZBarwert As Long 'Barwert der Altersteilzeit
    Friend lab_ATZBarwertFJ As Long
    Friend lab_ATZErfRckStd As Long 'Erfüllungsrückstellung
    Friend lab_ATZAufstck As Long 'Aufstockungsbetrag
    Friend lab_ATZEinmalAufw As Long 'Einmalaufwand für Zielgutschrift
    Friend labBwfE As Integer
    Friend labBwfL As Integer


    Friend buf_mid As Long '19.09.09
    Friend lab_Unverfallbar As String
    Friend lab_Unverfallbargrund As String
    Friend xm As Double
    Friend xmg As Integer
    Friend glob_DD As Double
    Friend useFluktuation As Boolean
    Friend rgProjektspezifisch As String       '........ für ZFX: Differenzmethode oder nachberechnen der EP-Prozentzahl
    ''' <summary>
    ''' Single keeps about seven significant digits, so a value like 55200 is stored exactly.
    ''' </summary>
    Friend labGRVBBG As Single '................... z.B. 55200,00000 '17.02.2023
    ''' <summary>
    ''' A value like 35.35 cannot be held exactly in a Single and is stored as about 35.349998, so
    ''' comparisons with exact decimals can fail.
    ''' </summary>
    Friend labGRVRentenwert As Single '................... z.B. 35,35 '28.07.2023
    Friend labGRVGD As Single '17.02.2023
    Friend labGRVBt As Single '17.02.2023
    Friend labZFx As Single '17.02.2023
    Friend labEPx As Single '17.02.2023
    Friend labMindesVersorgung As String '17.02.2023

    Friend labEhAktKZ As Single
    ''' <summary>
    ''' Not created here, so it is Nothing until something assigns a new StringBuilder, and calling
    ''' Append before then throws a NullReferenceException.
    ''' </summary>
    Friend labGRVMeldung As System.Text.StringBuilder

    Friend rg45DienstJahre As Boolean
    Friend rg45DienstJahreNeu As String
    ''' <summary>
    ''' Declared as a Double, while labGehaltsTrendStart below is an Integer, so the start value
    ''' holds whole numbers only.
    ''' </summary>
    Friend labGehaltsTrendFaktor65 As Double
    Friend labPrognose65 As Double '22.02.2023
    Friend labGehaltsTrendStart As Integer '19.09.2023
End Module
