' Computes a reduction factor for a pension, offsetting it against an estimated statutory social
' insurance pension, using one of two methods chosen by the global setting rgErmittlungGRV. The
' newer method builds a monthly statutory pension from the salary's ratio to average earnings
' (GD), earnings points and an access factor for retiring before the regular age. It then caps
' that pension, makes it yearly and compares it with the pension. The older method needs SV_BMG
' and SV_Kurz, which get_SVDaten loads once per process flag. It looks up a stepped coefficient
' from the salary-to-ceiling ratio and reduces it further for early retirement.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module kuerzSV

    ''' <summary>
    ''' Set only by get_SVDaten from element 1 of the table returned by systemTabellen.getSV. It
    ''' stays zero until that read succeeds, and fn_KurzSVR_alt divides GH by it.
    ''' </summary>
    Private SV_BMG As Single 'Beitragsbemessungsgrenze zur Rentenversicherung
    ''' <summary>
    ''' Set by get_SVDaten from element 0 of the same table. fn_KurzSVR_alt uses it as a multiplier
    ''' on the stepped coefficient.
    ''' </summary>
    Private SV_Kurz As Single
    ''' <summary>
    ''' Set to True after the first read on the old path whether or not get_SVDaten succeeded, so a
    ''' failed read is not retried. It is Friend so code outside this module can reset it.
    ''' </summary>
    Friend glob_VM_DatenGelesen As Boolean

    ''' <summary>
    ''' Only the exact text of the newer method in rgErmittlungGRV selects fn_KurzSVR_neu. Any other
    ''' value, including an empty one, falls to the old method. DD is used only by the old path;
    ''' rentenEintrittIst, isIR, ruhegehalt and cache are used only by the new path.
    ''' </summary>
    Friend Function fn_KurzSVR(GH As Double, DD As Double, rentenEintrittIst As Integer, isIR As Boolean, ruhegehalt As Double, cache As cache) As Double
        Select Case rgErmittlungGRV
            Case "ab  2007:BMF IV B 2 - S 2176/07/0003"
                Return fn_KurzSVR_neu(GH, rentenEintrittIst, isIR, ruhegehalt, cache)
            Case Else
                If glob_VM_DatenGelesen = False Then
                    'wenn der Stichtag sehr weit in der Vergangenheit liegt, wird get_SVDaten False rückmelden
                    Call get_SVDaten(rgBerechnungsStichTag, True)
                    glob_VM_DatenGelesen = True
                End If
                Return fn_KurzSVR_alt(GH, DD)
        End Select
    End Function
    ''' <summary>
    ''' The result is the share of Ruhegehalt that remains. Example: Ruhegehalt 30000, ARente 6000,
    ''' kurzA 10000 gives KV 26000 and (30000 - 26000) / 30000 = 0.1333.
    ''' </summary>
    Friend Function fn_KurzSVR_neu(GH As Double, rentenEintrittIst As Integer, isIR As Boolean, Ruhegehalt As Double, Cache As cache) As Double
        ' A zero salary returns 0 before any table lookups are made.
        If GH = 0 Then Return 0
        Dim Kurz As Double

        'accordingly to the notes of BMF to the decree / see IV B 2 - S 2176/07/0003, 16.10.2020 in appendix 1
        'Gesamtrente = Rente + Vorteil? (alt: netto = bruto - bruto * kuerzSV)
        Dim gesamtRente As Double

        ' The regular retirement age comes from getRenteAbmitAnhebung. The resulting monthly
        ' pension is scaled by the percentage in anrSVProzent, so a value of 50 halves it.
        gesamtRente = getMonatsrente(vmb.buf_gebdat, CInt(vmb.buf_svjahre), GH, getRenteAbmitAnhebung("G", "", vmb.buf_gebdat, vmb.buf_sd_dv, vmb.buf_zulage, rentenEintrittIst, vmb.buf_laufbahn, vmb.buf_ktab, vmb.buf_kuerzErrechnen, Cache, True), rentenEintrittIst, isIR) * texttonum(anrSVProzent, 1) / 100
        Dim MRente = gesamtRente

        'AnrechnungsRente
        If MRente > rgSvAnrechEUR Then MRente = rgSvAnrechEUR
        ' The monthly amount is capped at rgSvAnrechEUR before being multiplied by 12, so the
        ' yearly figure never exceeds twelve times that cap.
        Dim ARente = MRente * 12

        ' This is the amount subtracted when forming KV: buf_arbasiswert times the fixed factor
        ' 0.7175 times buf_anz_renten.
        Dim kurzA = buf_arbasiswert * 0.7175 * buf_anz_renten
        Dim KV = Ruhegehalt + ARente - kurzA
        If KV > 0 Then
            Kurz = (Ruhegehalt - KV) / Ruhegehalt
        Else
            ' When the pension plus the offset does not exceed kurzA, the factor is 1.
            Return 1
        End If
        Return Kurz
    End Function
    ''' <summary>
    ''' The age is taken from vmb.buf_gebdat, while gebDatum only reaches getZugangsfaktor. Fewer
    ''' than five social insurance years give no pension.
    ''' </summary>
    Private Function getMonatsrente(gebDatum As Date, anzahlSVJahre As Integer, jahresGehalt As Double,
                            regelAltersgrenze As Double, rentenEintrittIst As Integer, isIR As Boolean) As Double
        'solange der Mitarbeiter noch keine 5 Jahre in SV war, gibt es keine Rente :-)
        If anzahlSVJahre < 5 Then Return 0
        Dim EP As Double
        Dim Bt As Double
        Dim Bgrenze As Double
        Dim GD As Double
        Dim Rwert As Single
        Dim AlterVoll As Double
        Dim ggd As Double
        Dim X0 As Double
        Dim Gehalt As Double

        'Alter vt0 des Mitarbeiters ermitteln:
        Dim AlterVT As Double = DateDiff("yyyy", vmb.buf_gebdat, vmb.rgBerechnungsStichTag)
        ' DateDiff with "yyyy" above counts calendar-year boundaries, not completed years. Someone
        ' born on the last day of a year and valued the next day therefore gets 1.
        Dim regelrentenalter = regelAltersgrenze
        ' AlterVoll combines the current age with the regular age through PrAllg.minimum2 and
        ' becomes the age bound t in getBt.
        AlterVoll = PrAllg.minimum2(AlterVT, regelrentenalter)

        'Beitragsbemessungsgrenze zur Rentenversicherung
        Bgrenze = systemTabellen.getBBG(rgBerechnungsStichTag.Year, _modBundesland.clsbundesland.name)
        'sollte das mittere Arbeitnehermittel bei 50% der BBG sein, setzt die Rentenversichrung den Wert immer auf die Mitte
        GD = systemTabellen.getGD(rgBerechnungsStichTag.Year, _modBundesland.clsbundesland.name)
        Gehalt = jahresGehalt

        'wenn GD 0 ist, wird dieses Gehalt nicht beerücksichtgt. 
        If GD = 0 Then Return 0
        ggd = Gehalt / GD
        ' Example: a salary equal to GD gives ggd 1.0 and so X0 20.
        X0 = getX0(ggd)
        'Summe aller Beiträge bis AV dif
        Bt = getBt(Gehalt, Bgrenze, AlterVoll, X0)
        'Rent.WErt für Stichtag verwenden
        Rwert = systemTabellen.getRentenwert(rgBerechnungsStichTag, _modBundesland.clsbundesland.name)

        ' rentenEintrittIst is passed as x, but getEP_Vt0x counts years from buf_svjahre instead.
        EP = getEP(rentenEintrittIst, X0, Gehalt, GD, Bgrenze, Bt, AlterVT)
        ' Monthly pension = earnings points × pension value at the valuation date × access factor.
        Return EP * Rwert * getZugangsfaktor(gebDatum, rentenEintrittIst, regelAltersgrenze, isIR)
    End Function
    ''' <summary>
    ''' Works like getMonatsrente, except the caller supplies BBG, GD and x0, and getBt receives the
    ''' target retirement age as t. Nothing in this module calls it.
    ''' </summary>
    Friend Function getMon(Stichtag As Date, BBG As Single, GH As Single, GD As Single, x0 As Integer, x As Integer,
                    t2003 As Integer, rentenEinAlterIST As Integer, rentenEinAlterSOLL As Integer,
                    gebdat As Date, isIR As Boolean) As Single

        Dim EP As Double
        Dim Bt As Single
        Dim t0 As Single
        Dim Rhoehe As Double
        Dim Rwert As Single

        'Gemäß: Der Bundesminister für Arb. u. Soz. v. 21. Januar 2009
        'Bestimmung der Monatsrente aus dem Rentenanspruch (§ 85 SGB VI)
        'und der Rückstellung nach § 36 EStG, § 6a EStG
        'Detail-Beechnungsbeispiel
        'BMAS, IVb3 b3 Begleitschreiben zur Richtlinie v. 16.10.2020

        'allgemeine rentenrechtliche Zugangsvoraussetzung, dass der
        'Beschäftigte bei Eintritt des Versorgungsfalls mindestens 5 Jahre
        'in der gesetzlichen Rentenversicherung versichert ist; sie erfolgt
        'also hier nach der verrenteten Dienstzeit bis zum vorgezogenen
        'Eintritt des Versorgungsfalls (s. Teil 2 des Berechnungsbeispiels)

        t0 = DateDiff("yyyy", vmb.buf_gebdat, Stichtag)

        'In EP sind die Rentenanwartschaften/Entgeltpunkte enthalten
        Bt = getBt(GH, BBG, rentenEinAlterSOLL, x0) 'Vorteilsgewichtung
        EP = getEP(rentenEinAlterIST, x0, GH, GD, BBG, Bt, t0)

        Rwert = systemTabellen.getRentenwert(rgBerechnungsStichTag, _modBundesland.clsbundesland.name) 'Rentenwert
        Rhoehe = EP * Rwert 'Monatsrente auf Basis des Rentenwertes

        getMon = Rhoehe * getZugangsfaktor(gebdat, rentenEinAlterIST, rentenEinAlterSOLL, isIR)
    End Function
    ''' <summary>
    ''' Cases are tested in order and the first match wins. So ggd 1.2 gives 21, any value up to 0.4
    ''' (including negatives) gives 18, and anything above 1.7 gives 24.
    ''' </summary>
    Private Function getX0(ggd As Double) As Integer

        Select Case ggd
            Case <= 0.4
                getX0 = 18
            Case <= 0.7
                getX0 = 19
            Case <= 1.1
                getX0 = 20
            Case <= 1.3
                getX0 = 21
            Case <= 1.5
                getX0 = 22
            Case <= 1.7
                getX0 = 23
            Case Else
                getX0 = 24
        End Select
    End Function
    ''' <summary>
    ''' Returns a weight above 1 only for salaries over 90% of BBG. Example: BBG 100000, salary
    ''' 100000, t 65, x0 20, svJahreAnteil 40 gives 1 + (10000 / 90000) × (25 / 45) = 1.0617. The t
    ''' &gt; x0 test keeps the divisor positive.
    ''' </summary>
    Private Function getBt(gehalt As Double, BBG As Double, t As Integer, x0 As Integer) As Double
        'SvJahreAnteil bestimmt den Vorteiligeren Rahmen für das Alter ausgehend von 2003
        Dim svJahreAnteil As Integer = F_AlterVT(vmb.buf_gebdat, New Date(2003, 1, 1))

        If gehalt > BBG * 0.9 And t > x0 Then
            getBt = 1 + ((minimum2(gehalt, BBG) - 0.9 * BBG) / (0.9 * BBG)) * (maximum(t - maximum(x0, svJahreAnteil), 0) / (t - x0))
        Else
            getBt = 1
        End If
    End Function 'fn_Bt

    ''' <summary>
    ''' The total is the sum of two parts, and getEP_Zt0x always contributes 0.
    ''' </summary>
    Private Function getEP(x As Double, x0 As Double, gehalt As Double, GD As Double, BBG As Double, Bt As Double, t0 As Integer) As Double
        Dim EP_Vt0x As Double
        Dim EP_Zt0x As Double

        EP_Vt0x = getEP_Vt0x(x, t0, x0, gehalt, GD, BBG, Bt)
        EP_Zt0x = getEP_Zt0x(x, t0, gehalt, GD, BBG)
        getEP = EP_Vt0x + EP_Zt0x

    End Function 'fn_EP

    Private Function getEP_Vt0x(x As Double, t0 As Double, x0 As Double, G As Double, GD As Double, BBG As Double, Bt As Double) As Double
        ' Years come from buf_svjahre, floored at 0, and the salary is capped at 0.9 × BBG.
        ' Example: 30 years with G = GD, Bt = 1 and a large BBG gives 30 × (0.0831 + 0.7748) =
        ' 25.737.
        getEP_Vt0x = maximum(buf_svjahre, 0) * (0.0831 + 0.7748 * minimum2(0.9 * BBG, G) / GD * Bt)
    End Function


    Private Function getEP_Zt0x(x As Double, t0 As Double, G As Double, GD As Double, BBG As Double) As Double
        ' Always 0, so EP consists only of getEP_Vt0x.
        getEP_Zt0x = 0
    End Function

    ''' <summary>
    ''' Each year of retiring before the target age costs 3.6 percent. Example: target 67 and actual
    ''' 63 give 14.4, so the factor is 0.856. Retiring after the target makes Kurz negative and the
    ''' factor above 1. Target ages other than 65, 66 or 67 have no cap.
    ''' </summary>
    Private Function getZugangsfaktor(gebDat As Date, rentenEintrittIst As Integer, rentenEintrittSoll As Integer, isIR As Boolean) As Double
        Dim Kurz As Single

        Kurz = (rentenEintrittSoll - rentenEintrittIst) * 3.6
        If isIR Then
            'Industrierente bestimmt auf 65. Jahr
            'es wird eine fixe Kürzung vorgenommen
            'nicht mehr als 3 Jahre
            If Kurz > 10.8 Then Kurz = 10.8
        Else
            ' For target age 65, the cap depends on three birth-date thresholds: 18 for the
            ' earliest births, then 14.4 and 10.8, and 7.2 for later births.
            Select Case rentenEintrittSoll
                Case 65
                    If gebDat < CDate("30.05.46") Then
                        If Kurz > 18 Then Kurz = 18
                    ElseIf gebDat < CDate("30.05.47") Then
                        If Kurz > 14.4 Then Kurz = 14.4
                    ElseIf gebDat < CDate("30.05.48") Then
                        If Kurz > 10.8 Then Kurz = 10.8
                    Else
                        If Kurz > 7.2 Then Kurz = 7.2
                    End If
                Case 66
                    If Kurz > 10.8 Then Kurz = 10.8
                Case 67
                    If Kurz > 14.4 Then Kurz = 14.4
            End Select
        End If

        getZugangsfaktor = 1 - Kurz / 100


    End Function

    ''' <summary>
    ''' On any exception it shows a message and returns False, leaving SV_BMG and SV_Kurz unchanged.
    ''' leaveOpen is passed straight to getSV.
    ''' </summary>
    Private Function get_SVDaten(NormDatum As Date, leaveOpen As Boolean) As Boolean


        'Angaben nach § 18 SGB 4 für Stichtag ermitteln
        Try
            Dim dummy(1) As Single
            dummy = systemTabellen.getSV(NormDatum, leaveOpen)
            SV_BMG = dummy(1)
            SV_Kurz = dummy(0)

            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 2272: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Returns a factor of at most 1. It is built from SV_BMG, SV_Kurz and buffered employee data,
    ''' then limited so the monthly cut stays within rgSvAnrechEUR.
    ''' </summary>
    Private Function fn_KurzSVR_alt(GH As Double, DD As Double) As Double
        Dim KuerzF As Double
        Dim GDKoeff As Double
        Dim JahresbegrenzungFaktorSV As Double
        Dim KoeffBegrenzung As Double
        Dim ZugangfaktorKoeffzient As Double
        Dim EKURZ As Double

        Dim GG2 As Double

        ' GG2 is the salary as a share of SV_BMG.
        GG2 = GH / SV_BMG

        'Rohfassung
        GDKoeff = 0

        ' Every If runs and later ones overwrite earlier ones, so the smallest threshold at or
        ' above GG2 decides. Example: GG2 0.855 passes 0.86 but not 0.85, giving 0.91. Each 0.01
        ' step lower in the ratio adds 0.0075, ending at 1.09 for all ratios up to 0.62.
        If GG2 > 0.99 Then GDKoeff = 0.805

        If (GG2 <= 0.99) Then GDKoeff = 0.8125

        If (GG2 <= 0.98) Then GDKoeff = 0.82

        If (GG2 <= 0.97) Then GDKoeff = 0.8275

        If (GG2 <= 0.96) Then GDKoeff = 0.835

        If (GG2 <= 0.95) Then GDKoeff = 0.8425

        If (GG2 <= 0.94) Then GDKoeff = 0.85

        If (GG2 <= 0.93) Then GDKoeff = 0.8575

        If (GG2 <= 0.92) Then GDKoeff = 0.865

        If (GG2 <= 0.91) Then GDKoeff = 0.8725

        If (GG2 <= 0.9) Then GDKoeff = 0.88

        If (GG2 <= 0.89) Then GDKoeff = 0.8875

        If (GG2 <= 0.88) Then GDKoeff = 0.895

        If (GG2 <= 0.87) Then GDKoeff = 0.9025

        If (GG2 <= 0.86) Then GDKoeff = 0.91

        If (GG2 <= 0.85) Then GDKoeff = 0.9175

        If (GG2 <= 0.84) Then GDKoeff = 0.925

        If (GG2 <= 0.83) Then GDKoeff = 0.9325

        If (GG2 <= 0.82) Then GDKoeff = 0.94

        If (GG2 <= 0.81) Then GDKoeff = 0.9475

        If (GG2 <= 0.8) Then GDKoeff = 0.955

        If (GG2 <= 0.79) Then GDKoeff = 0.9625

        If (GG2 <= 0.78) Then GDKoeff = 0.97

        If (GG2 <= 0.77) Then GDKoeff = 0.9775

        If (GG2 <= 0.76) Then GDKoeff = 0.985

        If (GG2 <= 0.75) Then GDKoeff = 0.9925

        If (GG2 <= 0.74) Then GDKoeff = 1

        If (GG2 <= 0.73) Then GDKoeff = 1.0075

        If (GG2 <= 0.72) Then GDKoeff = 1.015

        If (GG2 <= 0.71) Then GDKoeff = 1.0225

        If (GG2 <= 0.7) Then GDKoeff = 1.03

        If (GG2 <= 0.69) Then GDKoeff = 1.0375

        If (GG2 <= 0.68) Then GDKoeff = 1.045

        If (GG2 <= 0.67) Then GDKoeff = 1.0525

        If (GG2 <= 0.66) Then GDKoeff = 1.06

        If (GG2 <= 0.65) Then GDKoeff = 1.0675

        If (GG2 <= 0.64) Then GDKoeff = 1.075

        If (GG2 <= 0.63) Then GDKoeff = 1.0825

        If (GG2 <= 0.62) Then GDKoeff = 1.09

        GDKoeff = GDKoeff * SV_Kurz

        KuerzF = 0

        ' Applies for buf_geschlecht 0 when the end of active service is before 65. KuerzF depends
        ' on buf_sd_zusdat against a fixed cutoff and on the calendar year of the 65th birthday.
        ' The later Ifs win, so the earliest cutoff that still holds decides.
        If ((getEndAktiv() < 65) And buf_geschlecht = 0) Then
            If (DateDiff("d", buf_sd_zusdat, "31.12.1991") >= 0) Then
                KuerzF = 0.036
                If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2003") >= 0) Then KuerzF = 0.027
                If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2002") >= 0) Then KuerzF = 0.009
                If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2001") >= 0) Then KuerzF = 0
            Else
                KuerzF = 0.036
            End If
            ' Example: buf_Altersrente_ab 62 with KuerzF 0.036 gives 0.108, which scales GDKoeff
            ' by 0.892. Age 63 would give 0.072.
            KoeffBegrenzung = minimum2((65 - buf_Altersrente_ab) * KuerzF, 0.108)
            GDKoeff = GDKoeff * (1 - KoeffBegrenzung)
        End If

        ' Same reduction for buf_geschlecht 1, with finer steps by the year of the 65th birthday.
        If ((getEndAktiv() < 65) And buf_geschlecht = 1) Then
            KuerzF = 0.036
            If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2006") >= 0) Then KuerzF = 0.0324
            If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2005") >= 0) Then KuerzF = 0.0252
            If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2004") >= 0) Then KuerzF = 0.018
            If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2003") >= 0) Then KuerzF = 0.0108
            If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2002") >= 0) Then KuerzF = 0.0036
            If (DateDiff("yyyy", DateAdd("yyyy", 65, buf_gebdat), "31.12.2001") >= 0) Then KuerzF = 0
            KoeffBegrenzung = minimum2((65 - buf_Altersrente_ab) * KuerzF, 0.108)
            GDKoeff = GDKoeff * (1 - KoeffBegrenzung)
        End If


        ' The coefficient is scaled by the social insurance years and the percentage in
        ' anrSVProzent.
        JahresbegrenzungFaktorSV = GDKoeff * buf_svjahre * texttonum(anrSVProzent, 1) / 100
        ' For Beamtenversorgung, 71.75 minus that value is divided by buf_vek(0, getEndAktiv()),
        ' and a zero entry gives 0. The status message only warns, and the calculation continues.
        If (buf_sd_versregel = "Beamtenversorgung") Then
            'If falscher Status?
            If Not ((buf_sd_dv = "Aktive(r)") Or
            (buf_sd_dv = "ehem. Aktive(r)")) Then
                MsgBox("interner Fehler")
            End If
            If buf_vek(0, getEndAktiv()) = 0 Then
                GDKoeff = 0
            Else
                GDKoeff = (71.75 - JahresbegrenzungFaktorSV) / buf_vek(0, getEndAktiv())
            End If
        Else
            GDKoeff = JahresbegrenzungFaktorSV
        End If
        ZugangfaktorKoeffzient = GDKoeff
        'If ZugangfaktorKoeffzient > 1
        If (1 < ZugangfaktorKoeffzient) Then ZugangfaktorKoeffzient = 1

        ' EKURZ is the monthly cut. If it exceeds rgSvAnrechEUR, the coefficient is reset so the
        ' cut equals that cap. Example: GH 60000 and a cap of 500 give 1 - 6000 / 60000 = 0.9.
        EKURZ = (1 - ZugangfaktorKoeffzient) * GH / 12

        If EKURZ > rgSvAnrechEUR Then
            If GH = 0 Then
                ZugangfaktorKoeffzient = 0
            Else
                ZugangfaktorKoeffzient = 1 - rgSvAnrechEUR * 12 / GH
            End If
        End If

        fn_KurzSVR_alt = ZugangfaktorKoeffzient

    End Function
End Module
