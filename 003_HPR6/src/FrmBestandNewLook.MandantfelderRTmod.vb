' Event handlers for one part of the person-maintenance form. A menu action gathers building-block
' sums for the current person, turns the employer's yearly block into a full-year end value, and
' passes it to bssTORLALIN.getIrWert. Validating handlers trim the entry boxes. TextChanged
' handlers send the client-level fields to mandantTextColor, and a menu item switches to the RTmod
' tab, whose fields fillPnlRTmod loads from system parameters.
Option Explicit On
Imports System.IO
Imports System.Math
Imports System.Drawing.Printing
Imports System.Threading.Thread
Imports System.Runtime.InteropServices

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form


#Region " Member Variables"



#End Region

    Private Sub mnuTORLALINCheckIR_Click(sender As System.Object, e As System.EventArgs) Handles mnuTORLALINCheckIR.Click
        Dim alterImAktJahr As Single
        Dim ruhestandsRestlaufzeit As Single
        Dim werte As Collection
        Dim endBaustein As Single
        Dim anpassungsfaktor As Single
        Dim zusageJahr As Integer

        ' Any exception, such as CDate failing on an empty or malformed date box, is caught and
        ' only reported in a message box, so the calculation stops partway without a retry.
        Try
            vmb.rgRenteAb = getDrRGa("RenteAb", 65) 'alterGrenze = 65
            bssTORLALIN.openBausteineMDS(hpr5Conn)
            ' werte is keyed by name; the code reads "aktjahr", "jahresBausteinAG" and "erworben"
            ' from it.
            werte = bssTORLALIN.getSummBausteine(txtPersonId.Text)

            ' Only the exact group text "Aktive(r)" runs the calculation; for any other group the
            ' handler does nothing beyond loading the sums.
            If cmbPersonenGruppe.Text = "Aktive(r)" Then
                alterImAktJahr = werte("aktjahr") - CDate(txtGebDat.Text).Year
                anpassungsfaktor = TORLALIN.getRentenFaktor(alterImAktJahr)
                ' A zero factor would divide by zero, so the block is then only scaled by 100.
                ' Example: a block of 500 with factor 2.5 gives 500*100/2.5 = 20000.
                If anpassungsfaktor <> 0 Then
                    endBaustein = werte("jahresBausteinAG") * 100 / anpassungsfaktor
                Else
                    endBaustein = werte("jahresBausteinAG") * 100
                End If


                ' In the year of first entry the block covers only part of the year and is scaled
                ' up to twelve months. Months left = 13 - entry month, minus half a month if entry
                ' falls after the 10th. Example: entry on 15 April gives 9 - 0.5 = 8.5, so 1700
                ' becomes 1700/8.5*12 = 2400. A December entry still leaves at least 0.5, so the
                ' divisor is never zero.
                If werte("aktjahr") = CDate(txtDatumErstZugang.Text).Year Then
                    ruhestandsRestlaufzeit = 13 - CDate(txtDatumErstZugang.Text).Month
                    If CDate(txtDatumErstZugang.Text).Day > 10 Then
                        ruhestandsRestlaufzeit = ruhestandsRestlaufzeit - 0.5
                    End If
                    endBaustein = (endBaustein / ruhestandsRestlaufzeit) * 12
                End If

                ' Commitments dated after 31.12.2003 use their own year. Earlier ones fall back to
                ' the year of first entry.
                If CDate(txtDatumZusage.Text) > DateSerial(2003, 12, 31) Then
                    zusageJahr = CDate(txtDatumZusage.Text).Year
                Else
                    zusageJahr = CDate(txtDatumErstZugang.Text).Year
                End If


                ' When the sums report an aktjahr of -1, zusageJahr is passed in place of the
                ' current year. Both branches otherwise pass the same retirement age, obtained
                ' with a fresh cache.
                If werte("aktjahr") = -1 Then
                    bssTORLALIN.getIrWert(CDate(txtGebDat.Text),
                                      rentenEintritt.getRenteAbmitAnhebung("G", "", txtGebDat.Text, cmbPersonenGruppe.Text, "", "", "", Nothing, False, New cache(), False),
                                      zusageJahr, werte("erworben"), endBaustein, zusageJahr, alterImAktJahr, True)
                Else
                    bssTORLALIN.getIrWert(CDate(txtGebDat.Text),
                                  rentenEintritt.getRenteAbmitAnhebung("G", "", txtGebDat.Text, cmbPersonenGruppe.Text, "", "", "", Nothing, False, New cache(), False),
                                  zusageJahr, werte("erworben"), endBaustein, werte("aktjahr"), alterImAktJahr, True)
                End If

            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 17944: " & ex.Message, vbInformation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Private Sub txtRgBerech_STG_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtRgBerech_STG.TextChanged
        handleVTAlter()
    End Sub

    Private Sub mnuMandant_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuMandant.DropDownOpening
        setMnuInfolist()
    End Sub

    Private Sub Combo_RT_TextChanged(sender As System.Object, e As System.EventArgs) Handles Combo_RT.TextChanged
        handleTXTAltersverschiebung()
    End Sub

    Private Sub cmdReportsVersioning_Click(sender As System.Object, e As System.EventArgs) Handles cmdReportsVersioning.Click
        saveReportVersioning(crx_lib & "\reports")
    End Sub

    Private Sub cmbLaufbahn_DropDown(sender As System.Object, e As System.EventArgs)
        checkBesoldung()
    End Sub

    ''' <summary>
    ''' The same trim runs for the listed value boxes. The sender must be a TextBox, or DirectCast
    ''' throws, and e is never cancelled, so validation never blocks focus from leaving.
    ''' </summary>
    Private Sub txtArWert_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtStgWert.Validating, txtIrWert.Validating, txtIrhWert.Validating, txtHrWert.Validating, txtArWert.Validating, txtArhWert.Validating
        Dim box As TextBox
        box = DirectCast(sender, TextBox)
        box.Text = Trim(box.Text)
    End Sub

    ''' <summary>
    ''' This is the same trim-on-validate behaviour as txtArWert_Validating, wired to a second group
    ''' of boxes.
    ''' </summary>
    Private Sub txtVwWert_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRenteBis.Validating, txtRgfGehaltEingabe.Validating, txtBezStgWert.Validating, txtBezIrWert.Validating,
                            txtBezHrWert.Validating, txtBezArWert.Validating, txtVwWert.Validating, txtArRenDynProz.Validating, txtAnzZahlungen.Validating,
                          txtBeihilfePBetrag.Validating, txtBeihilfeVBetrag.Validating, txtPersonZinsFuss.Validating
        Dim box As TextBox
        box = DirectCast(sender, TextBox)
        box.Text = Trim(box.Text)
    End Sub

    Private Sub cmbMandantBewertungsverfahren_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbMandantBewertungsverfahren.TextChanged
        mandantTextColor(cmbMandantBewertungsverfahren)
    End Sub

    ''' <summary>
    ''' This handler is attached to TextChanged despite its name, so it fires on every edit of the
    ''' combo's text.
    ''' </summary>
    Private Sub cmb_mp_BilMon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_mp_BilMon.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantZinsVers_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantZinsVers.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantZinsBH_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantZinsBH.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantZinsATZ_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantZinsATZ.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantRenteAb_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantRenteAb.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantWaisenEA_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantWaisenEA.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantAnzRen_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantAnzRen.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub cmb_mp_BundesLand_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmb_mp_BundesLand.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantAnrechGesRenteProz_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantAnrechGesRenteProz.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txtMandantHRWert_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMandantHRWert.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub txt_mp_Gutachten_TextChanged(sender As System.Object, e As System.EventArgs) Handles txt_mp_Gutachten.TextChanged
        mandantTextColor(sender)
    End Sub

    Private Sub cmbMandantFinBeg_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbMandantFinBeg.TextChanged
        mandantTextColor(sender)
    End Sub

    ''' <summary>
    ''' Leaving the person tab with unsaved changes sets showRGinterim and personIsDirty. This
    ''' happens only when the user may save.
    ''' </summary>
    Private Sub mnuRTmod_Click(sender As System.Object, e As System.EventArgs) Handles mnuRTmod.Click
        If tbcRG.SelectedTab Is tabPersonenDaten Then
            If berechtigungSpeichern Then
                If isPersonChanged() Then
                    showRGinterim = True
                    personIsDirty = True
                End If
            End If
        End If
        ' The flag is True only during the SelectTab call. Code that checks it during this switch
        ' sees True, and later tab changes see False again.
        alllowTabControlDeselect = True
        tbcRG.SelectTab(tabRTMod)
        alllowTabControlDeselect = False

    End Sub

    ''' <summary>
    ''' Every field is overwritten from the system parameters on each call. The factor fields
    ''' default to "1", yx and the age shift default to "0", and the projection end defaults to
    ''' empty.
    ''' </summary>
    Private Sub fillPnlRTmod()

        txtRTmodqxaa.Text = getSysPar("RTmodqxaa", "1")
        txtRTmodix.Text = getSysPar("RTmodIX", "1")
        txtRTmodsx.Text = getSysPar("RTmodsx", "1")
        txtRTmodqxi.Text = getSysPar("RTmodqxi", "1")
        txtRtModhx.Text = getSysPar("RTmodhx", "1")
        txtRtModqxr.Text = getSysPar("RTmodqxr", "1")
        txtRtModqxw.Text = getSysPar("RTmodqxw", "1")
        txtRtModyx.Text = getSysPar("RTmodyx", "0")
        txtRTAltersverschiebung.Text = getSysPar("altersverschiebung", "0")
        txtModRtProjektionEnde.Text = getSysPar("RTEndeProjektion", "")

    End Sub

End Class
