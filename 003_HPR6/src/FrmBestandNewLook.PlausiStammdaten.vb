' Validates the person and pension master data entered on the form before it is saved
' ("speichern"), calculated ("Berechnen") or sent as a "Vektor" request. The one function runs its
' rules in a fixed order: salary, birth date and participation factor; then jubilee rows; then
' fields required by the category; then rules for the given action; then format checks of dates
' and numbers in the visible or focusable groups; and last the optional VDWB fields. On the first
' rule that fails, it passes the message and the control at fault to PrAllg.show_msg and returns
' False. Some steps also change the form, such as clearing hidden checkboxes, upper-casing
' txtRenteAb and writing "EUR" into the unit combos. The flags glob_Jubilaeum, glob_beih and
' VDWBVersion and the value vmb.buf_Altersrente_ab decide which blocks run.
Imports System.Data.OleDb
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when every rule passes. aktion picks the action block: "speichern",
    ''' "Berechnen" or "Vektor"; any other value skips that block but still runs the later format
    ''' checks. kategorie picks the required-field rules for a category; its default "" matches no
    ''' Case, so no category check runs. Any exception raised inside ends in the outer Catch and
    ''' gives False.
    ''' </summary>
    Private Function plausi_stammdaten(ByVal aktion As String, Optional kategorie As String = "") As Boolean
        'zentrale Plausibilitätsprüfung  Stammdaten
        Dim row As DataGridViewRow
        Dim Antwort As Integer
        ' Stays False until the final assignment, which is reached only after no check has
        ' returned early.
        Dim retval As Boolean = False

        Try

            ' A salary is required only when the option is on screen and not selected. When it is
            ' hidden, or when it is checked, an empty txtRgfGehaltEingabe is accepted here.
            If optRgfGehaltErrechnen.Visible = True AndAlso optRgfGehaltErrechnen.Checked = False Then
                If txtRgfGehaltEingabe.TextLength = 0 Then
                    Antwort = PrAllg.show_msg("Bitte geben Sie ein Gehalt ein.",
                                              txtRgfGehaltEingabe, True, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            ' Or evaluates both operands, and the length test makes an empty birth date fail
            ' whatever PrAllg.isDatum returns for an empty string.
            If PrAllg.isDatum(txtGebDat.Text) = False Or txtGebDat.TextLength = 0 Then
                Antwort = PrAllg.show_msg("Das Geburtsdatum fehlt/ist ungültig.", txtGebDat, True, MsgBoxStyle.Exclamation)
                Return False
            End If

            ' The participation factor is optional, so an empty box skips both checks.
            If txtBeteiligungsfaktor.TextLength > 0 Then
                ' The IsNumeric test must come first, because CDbl in the range check below would
                ' throw on text such as "abc" and land in the outer Catch with a generic error
                ' instead of this message.
                If Not IsNumeric(txtBeteiligungsfaktor.Text) Then
                    PrAllg.show_msg("Beteiligungsfaktor muss eine Zahl zwischen 0 und 1 sein.", txtBeteiligungsfaktor, True,
                                    MsgBoxStyle.Exclamation)
                    Return False
                End If

                ' Both bounds are inclusive: "0" and "1" pass, while "2" or "-0.1" are rejected.
                If CDbl(txtBeteiligungsfaktor.Text) < 0 Or CDbl(txtBeteiligungsfaktor.Text) > 1 Then
                    PrAllg.show_msg("Beteiligungsfaktor muss eine Zahl zwischen 0 und 1 sein.", txtBeteiligungsfaktor, True,
                                    MsgBoxStyle.Exclamation)
                    Return False
                End If

            End If

            ' For jubilee provisions, an entry date becomes mandatory as soon as any grid row has
            ' content in its first or second cell.
            If glob_Jubilaeum Then
                If grdJubi.Rows.Count > 0 Then
                    ' Only rows whose first cell is not Nothing are examined. Within those, a
                    ' non-empty first cell or a non-empty second cell triggers the check, and the
                    ' first such row with no entry date ends the loop with False.
                    For Each row In grdJubi.Rows
                        If row.Cells(0).Value IsNot Nothing Then
                            If row.Cells(0).Value.ToString.Length > 0 OrElse
                               (row.Cells(1).Value IsNot Nothing AndAlso row.Cells(1).Value.ToString.Length > 0) Then
                                If txtDatumErstZugang.TextLength = 0 Then
                                    PrAllg.show_msg("Bitte geben Sie das Eintrittsdatum für die Jubiläumsrückstellung an.",
                                                    txtDatumErstZugang, True, MsgBoxStyle.Exclamation)
                                    Return False
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' The inline If gives 1 when chkArJN or chkAbwHBL is checked and 0 otherwise, and it
            ' is then Or'ed with the Boolean checkboxes, which VB turns into 0 or -1. Any non-zero
            ' result counts as True. With all five boxes unchecked: 0 Or 0 Or 0 Or 0 = 0, so the
            ' block is skipped. With only chkHrJN checked: 0 Or -1 = -1, so the block runs.
            If If(chkArJN.Checked = False And chkAbwHBL.Checked = False,
                                            0, 1) Or chkIrJN.Checked Or
                                            chkHrJN.Checked Or chkStgJN.Checked Then
                ' The category rules apply only while the entry-date box is visible; when it is
                ' hidden, no category is checked at all.
                If txtDatumErstZugang.Visible Then

                    ' The comparison is exact and case-sensitive. Values not listed here,
                    ' including the default "", pass without any check, just as the explicit "no
                    ' check" cases do.
                    Select Case kategorie
                        ' These two categories need only the entry date. The "-EAK" variants below
                        ' also require an exit date.
                        Case "B-AK", "B-AZ"
                            If txtDatumErstZugang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie den 'Eintritt 1.Dienstherr' an.", txtDatumErstZugang,
                                                True, MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "B-EAK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie den 'Eintritt 1.Dienstherr' an.", txtDatumErstZugang,
                                                True, MsgBoxStyle.Exclamation)
                                Return False
                            End If
                            If txtDatumAbgang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Austrittsdatum an.", txtDatumAbgang, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        ' The "-RE", "-IN", "-WI", "-WA" and "-WB" categories are listed only to
                        ' make it visible that they have no required fields.
                        Case "B-RE"
                            ' no check

                        Case "B-IN"
                            ' no check

                        Case "B-WI"
                            ' no check

                        Case "B-WA"
                            ' no check

                        Case "B-WB"
                            ' no check

                        Case "D-AK"
                            ' "D-AK" and "K-AK" require both an entry date and a promise date.
                            ' Only presence (TextLength) is tested here; whether the dates parse
                            ' is checked further down.
                            If txtDatumErstZugang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Eintrittsdatum an.", txtDatumErstZugang, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Zusagedatum an.", txtDatumZusage, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        ' Same as "D-AK", plus a required exit date.
                        Case "D-EAK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Eintrittsdatum an.", txtDatumErstZugang, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Zusagedatum an.", txtDatumZusage, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If
                            If txtDatumAbgang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Austrittsdatum an.", txtDatumAbgang, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "D-RE"
                            ' no check

                        Case "D-WI"
                            ' no check

                        Case "D-WA"
                            ' no check

                        Case "D-WB"
                            ' no check

                        Case "D-IN"
                            'no check

                        Case "K-AK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Eintrittsdatum an.", txtDatumErstZugang, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Zusagedatum an.", txtDatumZusage, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        ' Same as "K-AK", plus a required exit date.
                        Case "K-EAK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Eintrittsdatum an.", txtDatumErstZugang, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Zusagedatum an.", txtDatumZusage, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If
                            If txtDatumAbgang.TextLength = 0 Then
                                PrAllg.show_msg("Bitte geben Sie das Austrittsdatum an.", txtDatumAbgang, True,
                                                MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "K-RE"
                            ' no check

                        Case "K-WI"
                            ' no check

                        Case "K-WA"
                            ' no check

                        Case "K-WB"
                            ' no check

                        Case "Ar"
                            ' The short codes "Ar", "Arh", "Ir", "Irh", "Hr" and "Sg" each require
                            ' the base amount in their own value box. "Sg" is paired with
                            ' txtStgWert.
                            If txtArWert.TextLength = 0 Then
                                Antwort = PrAllg.show_msg("Der Sockelbetrag fehlt.", txtArWert, True,
                                                          MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "Arh"
                            If txtArhWert.TextLength = 0 Then
                                Antwort = PrAllg.show_msg("Der Sockelbetrag fehlt.", txtArhWert, True,
                                                          MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "Ir"
                            If txtIrWert.TextLength = 0 Then
                                Antwort = PrAllg.show_msg("Der Sockelbetrag fehlt.", txtIrWert, True,
                                                          MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "Irh"
                            If txtIrhWert.TextLength = 0 Then
                                Antwort = PrAllg.show_msg("Der Sockelbetrag fehlt.", txtIrhWert, True,
                                                          MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "Hr"
                            If txtHrWert.TextLength = 0 Then
                                Antwort = PrAllg.show_msg("Der Sockelbetrag fehlt.", txtHrWert, True,
                                                          MsgBoxStyle.Exclamation)
                                Return False
                            End If

                        Case "Sg"
                            If txtStgWert.TextLength = 0 Then
                                Antwort = PrAllg.show_msg("Der Sockelbetrag fehlt.", txtStgWert, True,
                                                          MsgBoxStyle.Exclamation)
                                Return False
                            End If

                    End Select

                End If
            End If


            ' The detailed jubilee-grid check is delegated to jub.plausiJubiDatenFromGrid, and
            ' only while the grid is visible. Its False ends validation at once, without a message
            ' from this function.
            If glob_Jubilaeum AndAlso grdJubi.Visible = True AndAlso
                          jub.plausiJubiDatenFromGrid(grdJubi) = False Then
                Return False
            End If

            Select Case aktion
                Case "speichern", "Berechnen"
                    ' A name or a personnel number is needed only for saving; a calculation runs
                    ' without either. And evaluates both sides, so the rule fails only when both
                    ' boxes are empty.
                    If aktion = "speichern" Then
                        If txtPersonName.TextLength = 0 And txtPersonNummer.TextLength = 0 Then
                            Antwort = PrAllg.show_msg("Bitte geben Sie einen Namen oder eine Personennummer an.",
                                                      txtPersonName, True, MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If

                    ' Hidden Beihilfe checkboxes are forced to unchecked so that a state left from
                    ' earlier cannot trip the rule below. This changes the form even if validation
                    ' later fails.
                    If chkBeihilfePBetrag.Visible = False Then
                        chkBeihilfePBetrag.Checked = False
                    End If
                    If chkBeihilfeVBetrag.Visible = False Then
                        chkBeihilfeVBetrag.Checked = False
                    End If

                    ' In VB the comparison "= False" binds tighter than And, so this reads:
                    ' partner benefit checked and insured benefit not checked.
                    If chkBeihilfePBetrag.Checked And chkBeihilfeVBetrag.Checked = False Then
                        Antwort = PrAllg.show_msg("Beihilfe für den Ehepartner kann nicht ohne Beihilfe für den " +
                                                  "Versicherten gerechnet werden.",
                                                  txtPersonName, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    ' While the benefit-dynamics group is visible, each checked benefit must have
                    ' an amount. chkAbwHBL controls two amounts, the survivor pension for old-age
                    ' (txtArhWert) and the one for invalidity (txtIrhWert).
                    If gbBezuegeDynamik.Visible Then
                        If chkArJN.Checked And
                           txtArWert.TextLength = 0 Then
                            Antwort = PrAllg.show_msg("Bitte geben Sie einen Wert für die Altersrente an.", txtArWert,
                                                      True, MsgBoxStyle.Exclamation)
                            Return False
                        End If

                        If chkAbwHBL.Checked And
                           txtArhWert.TextLength = 0 Then
                            Antwort = PrAllg.show_msg("Bitte geben Sie einen Wert für die Hinterbliebenenrente zur " +
                                                      "Altersrente an.", txtArhWert,
                                                      True, MsgBoxStyle.Exclamation)
                            Return False
                        End If

                        If chkIrJN.Checked And
                           txtIrWert.TextLength = 0 Then
                            Antwort = PrAllg.show_msg("Bitte geben Sie einen Wert für die Invalidenrente an.", txtIrWert,
                                                      True, MsgBoxStyle.Exclamation)
                            Return False
                        End If

                        If chkAbwHBL.Checked And
                           txtIrhWert.TextLength = 0 Then
                            Antwort = PrAllg.show_msg("Bitte geben Sie einen Wert für die Hinterbliebenenrente zur " +
                                                      "Invalidenrente an.", txtIrhWert,
                                                      True, MsgBoxStyle.Exclamation)
                            Return False
                        End If

                        If chkHrJN.Checked And
                           txtHrWert.TextLength = 0 Then
                            Antwort = PrAllg.show_msg("Bitte geben Sie einen Wert für die Hinterbliebenenrente an.",
                                                      txtHrWert, True, MsgBoxStyle.Exclamation)
                            Return False
                        End If

                        If chkStgJN.Checked And
                           txtStgWert.TextLength = 0 Then
                            Antwort = PrAllg.show_msg("Bitte geben Sie einen Wert für das Sterbegeld an.", txtStgWert,
                                                      True, MsgBoxStyle.Exclamation)
                            Return False
                        End If

                        ' A survivor pension for invalidity needs the invalidity pension itself to
                        ' be active.
                        If chkAbwHBL.Checked And
                                        chkIrJN.Checked = False Then
                            Antwort = PrAllg.show_msg(
                                "Bei einer Hinterbliebenenrente der Invalidenrente muß die Invalidenrente aktiv sein.",
                                txtIrWert, True,
                                MsgBoxStyle.Exclamation)
                            Return False
                        End If

                        ' Once past the checks above, a checked chkArJN always has an amount, so
                        ' in practice this branch runs when the old-age pension is unchecked. Then
                        ' every rule that ties another benefit to it fails. For example, chkIrJN
                        ' checked with cmbIrWertArt "%" and chkArJN unchecked gives the invalidity
                        ' message below.
                        If chkArJN.Checked = False Or txtArWert.TextLength = 0 Then
                            If chkAbwHBL.Checked Then
                                Antwort =
                                    PrAllg.show_msg(
                                        "Für die Hinterbliebenenrente einer Altersrente muß die Altersrente aktiv sein.",
                                        txtArWert,
                                        True,
                                        MsgBoxStyle.Exclamation)
                                Return False
                            End If

                            ' A "%" unit means the benefit is a percentage of the old-age pension.
                            ' The test is an exact string match, unlike the upper-cased unit
                            ' checks further down.
                            If chkIrJN.Checked And cmbIrWertArt.Text = "%" Then
                                Antwort =
                                    PrAllg.show_msg(
                                        "Die Invalidenrente bezieht sich auf die Altersrente, daher muß die Altersrente aktiv sein.",
                                        txtArWert,
                                        True,
                                        MsgBoxStyle.Exclamation)
                                Return False
                            End If

                            If chkAbwHBL.Checked And cmbIrhWertArt.Text = "%" Then
                                Antwort =
                                    PrAllg.show_msg(
                                        "Die Hinterbliebenenrente der Invalidenrente bezieht sich auf die Altersrente," +
                                        " daher muß die Altersrente aktiv sein.",
                                        txtArWert,
                                        True,
                                        MsgBoxStyle.Exclamation)
                                Return False
                            End If

                            ' The hidden Hr checkbox is cleared before its "%" rule is tested, so
                            ' a stale checked state on an invisible control cannot block saving.
                            ' The Stg checkbox is handled the same way below.
                            If chkHrJN.Visible = False Then
                                chkHrJN.Checked = False
                            End If
                            If chkHrJN.Checked And cmbHrWertArt.Text = "%" Then
                                Antwort =
                                    PrAllg.show_msg(
                                        "Die Hinterbliebenenrente bezieht sich auf die Altersrente, daher muß die" +
                                        " Altersrente aktiv sein.",
                                        txtArWert,
                                        True,
                                        MsgBoxStyle.Exclamation)
                                Return False
                            End If

                            If chkStgJN.Visible = False Then
                                chkStgJN.Checked = False
                            End If
                            If chkStgJN.Checked And cmbStgWertArt.Text = "%" Then
                                Antwort =
                                    PrAllg.show_msg(
                                        "Das Sterbegeld bezieht sich auf die Altersrente, daher muß die Altersrente aktiv sein.",
                                        txtArWert, True,
                                        MsgBoxStyle.Exclamation)
                                Return False
                            End If
                        End If

                    End If

                    ' Person group and pension type are required only when their combos are shown.
                    ' An empty Text fails even if the list has items.
                    If cmbPersonenGruppe.Visible AndAlso cmbPersonenGruppe.Text.Length = 0 Then
                        Antwort = PrAllg.show_msg("Bitte geben Sie eine Personengruppe an.", cmbPersonenGruppe, True,
                                                  MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    If cmbVersorgungsart.Visible AndAlso cmbVersorgungsart.Text.Length = 0 Then
                        Antwort = PrAllg.show_msg("Bitte geben Sie eine Versorgungsart an.", cmbVersorgungsart, True,
                                                  MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    ' IsDate returns False for an empty string, so a visible end-of-term box must
                    ' hold a parsable date.
                    If txtEndeAmtszeit.Visible AndAlso Not IsDate(txtEndeAmtszeit.Text) Then
                        PrAllg.show_msg("Bitte geben Sie das Ende der Amtszeit an.", txtEndeAmtszeit, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    ' When the pension type is "Beamtenversorgung", or any benefit checkbox is
                    ' set, a visible entry box must hold a real date that is not before the birth
                    ' date.
                    If cmbVersorgungsart.Text = "Beamtenversorgung" Or chkAbwHBL.Checked Or chkArJN.Checked Or
                       chkIrJN.Checked Or chkHrJN.Checked Or chkStgJN.Checked Then
                        If txtDatumErstZugang.Visible Then
                            If Not IsDate(txtDatumErstZugang.Text) Then
                                Antwort = PrAllg.show_msg("Bitte geben Sie ein Eintrittsdatum an.", txtDatumErstZugang,
                                                          True, MsgBoxStyle.Exclamation)
                                Return False
                            End If

                            ' DateDiff("d", entry, birth) is positive when the birth date lies
                            ' after the entry date. Entry 01.01.1990 with birth 01.01.2000 gives a
                            ' positive number and is rejected, while equal dates give 0 and pass.
                            ' The birth date has already passed the check at the top.
                            If DateDiff("d", txtDatumErstZugang.Text, txtGebDat.Text) > 0 Then
                                Antwort = PrAllg.show_msg("Firmeneintritt kann nicht vor Geburtsdatum liegen.",
                                                          txtDatumErstZugang, True,
                                                          MsgBoxStyle.Exclamation)
                                Return False
                            End If

                            ' The exit date is optional; it is compared only when visible and
                            ' parsable, and it may equal the entry date.
                            If txtDatumAbgang.Visible Then
                                If IsDate(txtDatumAbgang.Text) Then
                                    If DateDiff("d", txtDatumAbgang.Text, txtDatumErstZugang.Text) > 0 Then
                                        Antwort = PrAllg.show_msg("Austrittsdatum kann nicht vor Firmeneintritt liegen.",
                                                                  txtDatumAbgang, True,
                                                                  MsgBoxStyle.Exclamation)
                                        Return False
                                    End If
                                End If
                            End If

                            ' txtRenteAb is stored in upper case, and a lone "G" (any case,
                            ' surrounding spaces ignored) is cleared to empty. Any exception here
                            ' is ignored, so validation goes on.
                            Try
                                txtRenteAb.Text = txtRenteAb.Text.ToUpper
                                If txtRenteAb.Text.ToUpper.Trim = "G" Then txtRenteAb.Text = ""

                            Catch ex As Exception

                            End Try

                        End If
                    End If

                Case "Vektor" 'Frage von vmb ohne Beamtenoption
                    ' Unlike the save path, the Vektor path requires both the entry date and the
                    ' promise date, with no dependence on visibility or on the category.
                    If PrAllg.isDatum(txtDatumErstZugang.Text) = False Or txtDatumErstZugang.TextLength = 0 Then
                        Antwort = PrAllg.show_msg("Das Eintrittsdatum fehlt/ist ungültig.", txtDatumErstZugang, True,
                                                  MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    If PrAllg.isDatum(txtDatumZusage.Text) = False Or txtDatumZusage.TextLength = 0 Then
                        Antwort = PrAllg.show_msg("Das Zusagedatum fehlt/ist ungültig.", txtDatumZusage, True,
                                                  MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    ' The value tested is the one held in vmb.buf_Altersrente_ab, not the text of
                    ' txtRenteAb, although the message is attached to txtRenteAb.
                    If vmb.buf_Altersrente_ab = 0 Then
                        Antwort = PrAllg.show_msg("Das Feld Rente ab ist ungültig.", txtRenteAb, True,
                                                  MsgBoxStyle.Exclamation)
                        Return False
                    End If
                    txtRenteAb.Text = txtRenteAb.Text.ToUpper
            End Select

            ' Only the two exact strings are accepted; an empty combo, or a different spelling or
            ' case, is rejected.
            Select Case cmbGeschlecht.Text
                Case "männlich", "weiblich"
                Case Else
                    Antwort = PrAllg.show_msg("Der Eintrag 'Geschlecht' ist ungültig.", cmbGeschlecht, True,
                                              MsgBoxStyle.Exclamation)
                    Return False
            End Select

            ' This repeats the birth-date test for every action, after any normalising done above.
            If PrAllg.isDatum(txtGebDat.Text) = False Then
                Antwort = PrAllg.show_msg("Das Geburtsdatum ist ungültig.", txtGebDat, True,
                                          MsgBoxStyle.Exclamation)
                Return False
            End If

            ' These date checks rely on PrAllg.isDatum alone, with no length test, so whether an
            ' empty field passes depends on that function. Focus is set before the message is
            ' shown.
            If PrAllg.isDatum(txtDatumErstZugang.Text) = False Then
                txtDatumErstZugang.Focus()
                Antwort = PrAllg.show_msg("Datum ist ungültig.", txtDatumErstZugang, True, MsgBoxStyle.Exclamation)
                Return False
            End If

            If PrAllg.isDatum(txtDatumAbgang.Text) = False Then
                txtDatumAbgang.Focus()
                Antwort = PrAllg.show_msg("Datum ist ungültig.", txtDatumAbgang, True, MsgBoxStyle.Exclamation)
                Return False
            End If

            If PrAllg.isDatum(txtDatumAnrBeg.Text) = False Then
                txtDatumAnrBeg.Focus()
                Antwort = PrAllg.show_msg("Datum ist ungültig.", txtDatumAnrBeg, True, MsgBoxStyle.Exclamation)
                Return False
            End If

            If PrAllg.isDatum(txtDatumZusage.Text) = False Then
                txtDatumZusage.Focus()
                Antwort = PrAllg.show_msg("Datum ist ungültig.", txtDatumZusage, True, MsgBoxStyle.Exclamation)
                Return False
            End If

            ' CanFocus is False when the group or a parent is hidden or disabled, so these number
            ' checks apply only to an active civil-servant salary group.
            If gbBezuegeBeamten.CanFocus = True Then
                ' Putting "0" in front lets an empty box pass ("" becomes "0") while non-empty
                ' text must still form a number. "1500" becomes "01500" and passes, but "-5"
                ' becomes "0-5" and is rejected, so a leading minus sign is not accepted.
                If Not IsNumeric("0" & txtRgfGehaltEingabe.Text) Then
                    txtRgfGehaltEingabe.Focus()
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtRgfGehaltEingabe, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If Not IsNumeric("0" & txtRechnerisch.Text) Then
                    txtRechnerisch.Focus()
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtRechnerisch, True, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            Dim myStr As String

            If gbBezuege.Visible Then
                ' Text that starts with "(" skips the numeric test completely; any other text gets
                ' the same "0"-prefix test.
                If txtBezRenteAb.Visible AndAlso Not txtBezRenteAb.Text.StartsWith("(") AndAlso Not IsNumeric("0" & txtBezRenteAb.Text) Then
                    txtBezRenteAb.Focus()
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtBezRenteAb, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If txtBezArWert.Visible AndAlso Not IsNumeric("0" & txtBezArWert.Text) Then
                    txtBezArWert.Focus()
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtBezArWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If txtBezIrWert.Visible AndAlso Not IsNumeric("0" & txtBezIrWert.Text) Then
                    txtBezIrWert.Focus()
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtBezIrWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If txtBezHrWert.Visible AndAlso Not IsNumeric("0" & txtBezHrWert.Text) Then
                    txtBezHrWert.Focus()
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtBezHrWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If txtBezStgWert.Visible AndAlso Not IsNumeric("0" & txtBezStgWert.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtBezStgWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            ' The deviation panel is checked only while it can take focus, meaning visible and
            ' enabled along with its parents.
            If pnlAbweichungen.CanFocus Then
                If PrAllg.isDatum(txtGebDatPartner.Text) = False Then
                    Antwort = PrAllg.show_msg("Datum ist ungültig.", txtGebDatPartner, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                ' The number of payments also accepts text that starts with "("; otherwise it must
                ' be empty or numeric.
                If Not txtAnzZahlungen.Text.StartsWith("(") AndAlso Not IsNumeric("0" & txtAnzZahlungen.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtAnzZahlungen, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                ' The interest rate may be negative. When the trimmed text starts with "-", every
                ' "-" is removed from a copy before the numeric test, so "-1.5" is tested as
                ' "01.5" and passes. The box itself keeps its minus sign.
                If txtPersonZinsFuss.Text.StartsWith("(") = False Then
                    myStr = txtPersonZinsFuss.Text.Trim
                    If myStr.StartsWith("-") Then myStr = myStr.Replace("-", "")
                    If Not IsNumeric("0" & myStr) Then
                        Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtPersonZinsFuss, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If
                End If

                If txtHrWertBeamte.Visible AndAlso Not txtHrWertBeamte.Text.StartsWith("(") AndAlso
                   Not IsNumeric("0" & txtHrWertBeamte.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtHrWertBeamte, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                ' Here too the test reads vmb.buf_Altersrente_ab instead of parsing txtRenteAb; a
                ' text starting with "(" skips it.
                If Not txtRenteAb.Text.StartsWith("(") AndAlso vmb.buf_Altersrente_ab = 0 Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtRenteAb, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                ' Unlike its neighbours, this box has no "(" exemption, so it must be empty or
                ' numeric.
                If Not IsNumeric("0" & txtAnrSVJahre.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtAnrSVJahre, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If txtAnrSVProzent.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtAnrSVProzent.Text) Then
                        Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtAnrSVProzent, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If

                End If

                If txtArRenDynProz.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtArRenDynProz.Text) Then
                        Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtArRenDynProz, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If
                End If

                If txtRenteBis.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtRenteBis.Text) Then
                        Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtRenteBis, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If
                End If
            End If

            ' For Beihilfe amounts, every "(" and ")" is removed before the test, so "(1200)" is
            ' tested as "01200" and passes, and an empty box passes as "0".
            If glob_beih Then
                If Not IsNumeric("0" & txtBeihilfeVBetrag.Text.Replace("(", "").Replace(")", "")) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtBeihilfeVBetrag, True,
                                              MsgBoxStyle.Exclamation)
                    Return False
                End If

                If Not IsNumeric("0" & txtBeihilfePBetrag.Text.Replace("(", "").Replace(")", "")) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtBeihilfePBetrag, True,
                                              MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            ' The benefit amounts get only the format test here; whether they are present was
            ' handled per checkbox above.
            If gbBezuegeDynamik.CanFocus Then
                If Not IsNumeric("0" & txtHrWert.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtHrWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If Not IsNumeric("0" & txtArhWert.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtArhWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If Not IsNumeric("0" & txtArWert.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtArWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If Not IsNumeric("0" & txtIrWert.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtIrWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If Not IsNumeric("0" & txtIrhWert.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtIrhWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                If Not IsNumeric("0" & txtStgWert.Text) Then
                    Antwort = PrAllg.show_msg("Zahlwert ist ungültig.", txtStgWert, True, MsgBoxStyle.Exclamation)
                    Return False
                End If

                ' Units are compared in upper case: "%" stays as typed, "eur" or "Eur" is
                ' rewritten to "EUR", and anything else, including empty, is rejected. The same
                ' pattern repeats for each unit combo.
                Select Case cmbArhWertArt.Text.ToUpper
                    Case "%"
                    Case "EUR"
                        cmbArhWertArt.Text = "EUR"
                    Case Else
                        Antwort = PrAllg.show_msg("Eingabe ist ungültig.", cmbArhWertArt, True, MsgBoxStyle.Exclamation)
                        Return False
                End Select

                Select Case cmbArWertArt.Text.ToUpper
                    Case "%"
                    Case "EUR"
                        cmbArWertArt.Text = "EUR"
                    Case Else
                        Antwort = PrAllg.show_msg("Eingabe ist ungültig.", cmbArWertArt, True, MsgBoxStyle.Exclamation)
                        Return False
                End Select

                Select Case cmbIrWertArt.Text.ToUpper
                    Case "%"
                    Case "EUR"
                        cmbIrWertArt.Text = "EUR"
                    Case Else
                        Antwort = PrAllg.show_msg("Eingabe ist ungültig.", cmbIrWertArt, True, MsgBoxStyle.Exclamation)
                        Return False
                End Select

                Select Case cmbIrhWertArt.Text.ToUpper
                    Case "%"
                    Case "EUR"
                        cmbIrhWertArt.Text = "EUR"
                    Case Else
                        Antwort = PrAllg.show_msg("Eingabe ist ungültig.", cmbIrhWertArt, True, MsgBoxStyle.Exclamation)
                        Return False
                End Select

                Select Case cmbHrWertArt.Text.ToUpper
                    Case "%"
                    Case "EUR"
                        cmbHrWertArt.Text = "EUR"
                    Case Else
                        Antwort = PrAllg.show_msg("Eingabe ist ungültig.", cmbHrWertArt, True, MsgBoxStyle.Exclamation)
                        Return False
                End Select

                ' The two death-benefit unit combos are checked only when the deviation group is
                ' visible and its death-benefit option is checked. Here focus is moved to the
                ' combo before the message.
                If gbBezuegeAbw.Visible = True And chkAbwStg.Checked = True Then
                    Select Case cmbArStgWertArt.Text.ToUpper
                        Case "%"
                        Case "EUR"
                            cmbArStgWertArt.Text = "EUR"
                        Case Else
                            cmbArStgWertArt.Focus()
                            Antwort = PrAllg.show_msg("Eingabe ist ungültig.", cmbArStgWertArt, True,
                                                      MsgBoxStyle.Exclamation)
                            Return False
                    End Select

                    Select Case cmbIrStgWertArt.Text.ToUpper
                        Case "%"
                        Case "EUR"
                            cmbIrStgWertArt.Text = "EUR"
                        Case Else
                            cmbIrStgWertArt.Focus()
                            Antwort = PrAllg.show_msg("Eingabe ist ungültig.", cmbIrStgWertArt, True,
                                                      MsgBoxStyle.Exclamation)
                            Return False
                    End Select
                End If
            End If

            ' For these two person groups with pension type "Dynamik" and the asset option
            ' checked, the asset value is required. IsNumeric is used without the "0" prefix, so
            ' an empty box fails. Zero is allowed and negatives are rejected.
            If (cmbPersonenGruppe.Text = "Aktive(r)" Or cmbPersonenGruppe.Text = "ehem. Aktive(r)") AndAlso
                cmbVersorgungsart.Text = "Dynamik" Then
                If chkVwJN.Checked Then
                    If Not IsNumeric(txtVwWert.Text) Then
                        Antwort = PrAllg.show_msg("Vermögenswert in EUR fehlt.", txtVwWert, True, MsgBoxStyle.Exclamation)
                        Return False
                    Else
                        ' IsNumeric already passed, so CDbl here cannot fail on the format.
                        If CDbl(txtVwWert.Text) < 0 Then
                            Antwort = PrAllg.show_msg("Vermögenswert negativ.", txtVwWert, True, MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If
                End If
            End If

            ' The VDWB fields are optional: blank or whitespace-only text passes, and non-blank
            ' text must parse as a date or, for the survivor pension, as a number. An exception
            ' inside this block is ignored and does not stop validation.
            If VDWBVersion Then
                Try
                    If txtVDWDatVO.Text.Trim <> "" AndAlso Not IsDate(txtVDWDatVO.Text) Then
                        Antwort = PrAllg.show_msg("Datum Vers.Ordnung falsch", txtVDWDatVO, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    If txtVDWDatBeginnRente.Text.Trim <> "" AndAlso Not IsDate(txtVDWDatBeginnRente.Text) Then
                        Antwort = PrAllg.show_msg("Datum Rentenbeginn falsch", txtVDWDatBeginnRente, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    If txtVDWUnverfallbar.Text.Trim <> "" AndAlso Not IsDate(txtVDWUnverfallbar.Text) Then
                        Antwort = PrAllg.show_msg("Datum unverfallbar falsch", txtVDWUnverfallbar, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If

                    If txtVDWWRente.Text.Trim <> "" AndAlso Not IsNumeric(txtVDWWRente.Text) Then
                        Antwort = PrAllg.show_msg("Hinterbliebenrente falsch", txtVDWWRente, True, MsgBoxStyle.Exclamation)
                        Return False
                    End If

                Catch ex As Exception

                End Try

            End If

            ' Reached only when no earlier rule returned.
            retval = True

        Catch myerror As Exception
            ' Any exception in the checks above, for example from an implicit date conversion, is
            ' reported as an information box and counts as a failed validation.
            MsgBox("Fehler in Zeile 10850: " & myerror.Message, vbInformation, "HPR Pensionsrückstellung")
            Return False
        End Try

        Return retval
    End Function


End Class
