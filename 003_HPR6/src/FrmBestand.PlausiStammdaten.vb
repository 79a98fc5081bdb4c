' Checks the entries of the FrmBestand form before it saves, calculates or builds a vector.
' plausi_stammdaten works through its checks in a fixed order and stops at the first one that
' fails. It passes the message and the offending control to show_msg, so the user sees one problem
' at a time. The aktion string chooses which block of checks runs, and kategorie adds field
' requirements while a benefit is active. Global switches such as glob_Jubilaeum, glob_beih and
' VDWBVersion turn further blocks on or off. Some checks also write to the form, unticking hidden
' checkboxes and normalising text, so a call changes control state even when validation fails.
Imports HPR6.DB_Functions

Imports System.Data.SqlClient


Partial Friend Class FrmBestand
    Inherits Form

    ''' <summary>
    ''' Returns early at the first failing check. aktion picks the block in the Select further down
    ''' ("speichern", "Berechnen" or "Vektor"); any other value runs only the shared checks.
    ''' kategorie is read only inside the benefit block, so the default empty string matches none of
    ''' its cases.
    ''' </summary>
    Private Function plausi_stammdaten(ByVal aktion As String, Optional ByVal kategorie As String = "") As Boolean

        ' Stays False on every exit except the end of the outer Try, so both Exit Try and a caught
        ' exception produce False.
        Dim blnret As Boolean = False

        Try

            ' A salary must be typed in only when the compute option is shown and not chosen;
            ' while that option is hidden, no salary is demanded here.
            If optRgfGehaltErrechnen.Visible = True Then
                If optRgfGehaltErrechnen.Checked = False Then
                    If txtRgfGehaltEingabe.TextLength = 0 Then
                        ' Negating the show_msg result keeps it zero or non-zero, so this Return
                        ' yields the truth value of show_msg's own result converted to Boolean.
                        ' Paths that call show_msg and then Return False do not depend on that
                        ' result.
                        Return -show_msg("Bitte geben Sie ein Gehalt ein.", txtRgfGehaltEingabe)
                    End If
                End If
            End If

            ' Unlike the later date checks, an empty birth date is rejected here explicitly,
            ' whatever isDatum returns for empty text.
            If isDatum(txtGebDat.Text) = False Or txtGebDat.TextLength = 0 Then
                Return -show_msg("Das Geburtsdatum fehlt/ist ungültig.", txtGebDat)
            End If

            ' The participation factor is optional; an entry must be numeric and lie within 0 to 1
            ' inclusive, so 1 passes and 2 is rejected.
            If txtBeteiligungsfaktor.TextLength > 0 Then
                If IsNumeric(txtBeteiligungsfaktor.Text) = False Then
                    Return -show_msg("Beteiligungsfaktor muss eine Zahl zwischen 0 und 1 sein.", txtBeteiligungsfaktor)
                End If

                ' CDbl runs only after IsNumeric accepted the text, and both bounds themselves are
                ' allowed.
                If CDbl(txtBeteiligungsfaktor.Text) < 0 Or CDbl(txtBeteiligungsfaktor.Text) > 1 Then
                    Return -show_msg("Beteiligungsfaktor muss eine Zahl zwischen 0 und 1 sein.", txtBeteiligungsfaktor)
                End If
            End If

            ' 22.01.2020
            ' hier ist nun wohl bei Jubiläum vorzugehen
            ' also Daten aus grdJubi zu lesen der anderen Klasse zur Pürfung zu übergeben
            ' die Plausi kann dann auch mehrmals gerechnet werden obwohl nur in eine Zeile getippt wurde,
            ' bei der Neueingabe aller Jubiläumsdaten wird neuer Code erforderlich

            If glob_Jubilaeum And grdJubi.Rows.Count > 0 Then
                ' Rows whose first cell is not Nothing are examined; text in either of their first
                ' two cells makes the entry date mandatory for the anniversary provision.
                For Each z As DataGridViewRow In grdJubi.Rows
                    If Not z.Cells(0).Value Is Nothing Then
                        ' AndAlso keeps ToString from being called on a second cell whose value is
                        ' Nothing.
                        If z.Cells(0).Value.ToString.Length > 0 OrElse (z.Cells(1).Value IsNot Nothing AndAlso z.Cells(1).Value.ToString.Length > 0) Then
                            If txtDatumErstZugang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Eintrittsdatum für die " &
                                                "Jubiläumsrückstellung an.", txtDatumErstZugang)
                                Return False
                            End If
                        End If
                    End If
                Next
            End If

            ' Category-specific requirements apply only while at least one benefit checkbox is
            ' ticked and the entry date field is shown.
            If chkArJN.Checked = True OrElse chkAbwHBL.Checked = True Or
                chkIrJN.Checked = True Or chkHrJN.Checked = True Or chkStgJN.Checked = True Then
                If txtDatumErstZugang.Visible = True Then
                    ' The -AK cases (and B-AZ) need the entry date, and for the D and K prefixes
                    ' also the commitment date; the -EAK cases additionally need the exit date.
                    ' Cases with empty bodies, and any unlisted value such as the default empty
                    ' string, add no requirement.
                    Select Case kategorie
                        Case "B-AK", "B-AZ"
                            If txtDatumErstZugang.TextLength = 0 Then
                                show_msg("Bitte geben Sie den 'Eintritt 1.Dienstherr' an.",
                                      txtDatumErstZugang)
                                Return False
                            End If
                        Case "B-EAK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                show_msg("Bitte geben Sie den 'Eintritt 1.Dienstherr' an.",
                                      txtDatumErstZugang)
                                Return False
                            End If
                            If txtDatumAbgang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Austrittsdatum an.",
                                      txtDatumAbgang)
                                Return False
                            End If
                        ' Categories listed without a body pass this block without any extra
                        ' requirement.
                        Case "B-RE"

                        Case "B-IN"

                        Case "B-WI"

                        Case "B-WA"

                        Case "B-WB"


                        Case "D-AK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Eintrittsdatum an.",
                                  txtDatumErstZugang)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Zusagedatum an.",
                                      txtDatumZusage)
                                Return False
                            End If
                        Case "D-EAK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Eintrittsdatum an.",
                                  txtDatumErstZugang)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Zusagedatum an.",
                                      txtDatumZusage)
                                Return False
                            End If
                            If txtDatumAbgang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Austrittsdatum an.",
                                      txtDatumAbgang)
                                Return False
                            End If

                        Case "D-RE"

                        Case "D-WI"

                        Case "D-WA"

                        Case "D-WB"

                        Case "D-IN"

                        Case "K-AK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Eintrittsdatum an.",
                                  txtDatumErstZugang)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Zusagedatum an.",
                                      txtDatumZusage)
                                Return False
                            End If
                        Case "K-EAK"
                            If txtDatumErstZugang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Eintrittsdatum an.",
                                  txtDatumErstZugang)
                                Return False
                            End If
                            If txtDatumZusage.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Zusagedatum an.",
                                      txtDatumZusage)
                                Return False
                            End If
                            If txtDatumAbgang.TextLength = 0 Then
                                show_msg("Bitte geben Sie das Austrittsdatum an.",
                                      txtDatumAbgang)
                                Return False
                            End If

                        Case "K-RE"

                        Case "K-WI"

                        Case "K-WA"

                        Case "K-WB"

                        ' Categories named after a single benefit require that benefit's base
                        ' amount field to be filled. Only emptiness is tested here; numeric
                        ' content is checked further down.
                        Case "Ar"
                            If txtArWert.TextLength = 0 Then
                                Return -show_msg("Der Sockelbetrag fehlt.", txtArWert)
                            End If
                        Case "Arh"
                            If txtArhWert.TextLength = 0 Then
                                Return -show_msg("Der Sockelbetrag fehlt.", txtArhWert)
                            End If
                        Case "Ir"
                            If txtIrWert.TextLength = 0 Then
                                Return -show_msg("Der Sockelbetrag fehlt.", txtIrWert)
                            End If
                        Case "Irh"
                            If txtIrhWert.TextLength = 0 Then
                                Return -show_msg("Der Sockelbetrag fehlt.", txtIrhWert)
                            End If
                        Case "Hr"
                            If txtHrWert.TextLength = 0 Then
                                Return -show_msg("Der Sockelbetrag fehlt.", txtHrWert)
                            End If
                        Case "Sg"
                            If txtStgWert.TextLength = 0 Then
                                Return -show_msg("Der Sockelbetrag fehlt.", txtStgWert)
                            End If
                    End Select
                End If
            End If

            ' jub checks the anniversary grid only while the anniversary tab is part of the tab
            ' control, so a removed tab skips these checks even with glob_Jubilaeum set.
            If glob_Jubilaeum Then
                If tbcErweiterungen.TabPages.Contains(tabJubi) Then
                    If jub.plausiJubiDatenFromGrid(grdJubi) = False Then
                        Return False
                    End If
                End If
            End If

            'Plausi Stammdaten
            Select Case aktion
                ' Saving and calculating share the checks below. Only saving also needs a name or
                ' a personnel number, and either one alone is enough.
                Case "speichern", "Berechnen"
                    If aktion = "speichern" Then
                        If txtPersonName.TextLength = 0 And txtPersonNummer.TextLength = 0 Then
                            Return -show_msg("Bitte geben Sie einen Namen oder eine Personennummer an.", txtPersonName)
                        End If
                    End If

                    ' Hidden Beihilfe options are unticked before the spouse rule is tested, so a
                    ' box ticked while visible and later hidden cannot block the action. This
                    ' changes the form even if a later check fails.
                    If isBeihilfePVisible() = False Then
                        chkBeihilfePBetrag.Checked = False
                    End If
                    If isBeihilfeVVisible() = False Then
                        chkBeihilfeVBetrag.Checked = False
                    End If
                    ' Spouse Beihilfe without Beihilfe for the insured person is rejected; the
                    ' message points at the name field.
                    If (chkBeihilfePBetrag.Checked = True And chkBeihilfeVBetrag.Checked = False) Then
                        Return -show_msg("Beihilfe für den Ehepartner kann nicht ohne Beihilfe für den Versicherten " &
                                "gerechnet werden.", txtPersonName)
                    End If
                    ' Each ticked benefit needs an amount. chkAbwHBL requires both survivor
                    ' amounts, the one tied to the old-age pension and the one tied to the
                    ' disability pension.
                    If grpVersorgungsLeistungen.Visible = True Then
                        If chkArJN.Checked = True And txtArWert.TextLength = 0 Then
                            Return -show_msg("Bitte geben Sie einen Wert für die Altersrente an.", txtArWert)
                        End If
                        If chkAbwHBL.Checked = True And txtArhWert.TextLength = 0 Then
                            Return -show_msg("Bitte geben Sie einen Wert für die Hinterbliebenenrente zur" &
                                 " Altersrente an.", txtArhWert)
                        End If

                        If chkIrJN.Checked = True And txtIrWert.TextLength = 0 Then
                            Return -show_msg("Bitte geben Sie einen Wert für die Invalidenrente an.", txtIrWert)
                        End If

                        If chkAbwHBL.Checked = True And txtIrhWert.TextLength = 0 Then
                            Return -show_msg("Bitte geben Sie einen Wert für die Hinterbliebenenrente zur" &
                                 " Invalidenrente an.", txtIrhWert)
                        End If
                        If chkHrJN.Checked = True And txtHrWert.TextLength = 0 Then
                            Return -show_msg("Bitte geben Sie einen Wert für die Hinterbliebenenrente an.", txtHrWert)
                        End If
                        If chkStgJN.Checked = True And txtStgWert.TextLength = 0 Then
                            Return -show_msg("Bitte geben Sie einen Wert für das Sterbegeld an.", txtStgWert)
                        End If

                        ' chkAbwHBL is tied to an active disability pension, so ticking it without
                        ' chkIrJN fails here, before the old-age checks run.
                        If chkAbwHBL.Checked = True And chkIrJN.Checked = False Then
                            Dim msg As String = "Sie haben 'abweichende Hinterbliebenenrente' aktiv." & vbNewLine & _
                                "Damit dies funktioniert, müssen Sie die Invalidenrente auf aktiv setzen."
                            Return -show_msg(msg, txtIrWert)
                        End If

                        ' When the old-age pension is off or has no amount, no benefit that refers
                        ' to it may be given as a percentage. For example, an active disability
                        ' pension with cmbIrWertArt set to "%" is rejected, while the same entry
                        ' with "EUR" passes.
                        If chkArJN.Checked = False Or txtArWert.TextLength = 0 Then
                            If chkAbwHBL.Checked = True Then
                                Return -show_msg("Für die Hinterbliebenenrente einer Altersrente muß die" &
                                        " Altersrente aktiv sein.", txtArWert)
                            End If

                            If chkIrJN.Checked = True And cmbIrWertArt.Text = "%" Then
                                Return -show_msg("Die Invalidenrente bezieht sich auf die Altersrente, daher muß die" &
                                        " Altersrente aktiv sein.", txtArWert)
                            End If

                            If chkAbwHBL.Checked = True And cmbIrhWertArt.Text = "%" Then
                                Return -show_msg("Die Hinterbliebenenrente der Invalidenrente bezieht sich auf " &
                                        "die Altersrente, daher muß die" &
                                        " Altersrente aktiv sein.", txtArWert)
                            End If

                            ' A hidden survivor checkbox is unticked so it cannot trigger the
                            ' percentage rule, and chkStgJN below is handled the same way. This
                            ' happens only inside the branch for an inactive or empty old-age
                            ' pension.
                            If chkHrJN.Visible = False Then chkHrJN.Checked = False
                            If chkHrJN.Checked = True And cmbHrWertArt.Text = "%" Then
                                Return -show_msg("Die Hinterbliebenenrente bezieht sich auf die Altersrente," &
                                    " daher muß die" &
                                        " Altersrente aktiv sein.", txtArWert)
                            End If

                            If chkStgJN.Visible = False Then chkStgJN.Checked = False
                            If chkStgJN.Checked = True And cmbStgWertArt.Text = "%" Then
                                Return -show_msg("Das Sterbegeld bezieht sich auf die Altersrente," &
                                    " daher muß die" &
                                        " Altersrente aktiv sein.", txtArWert)
                            End If
                        End If
                    End If

                    ' Group and provision type are mandatory only while their combos are visible.
                    If cmbPersonenGruppe.Visible = True Then
                        If cmbPersonenGruppe.Text.Length = 0 Then
                            Return -show_msg("Bitte geben Sie eine Personengruppe an.", cmbPersonenGruppe)
                        End If
                    End If
                    If cmbVersorgungsart.Visible = True Then
                        If cmbVersorgungsart.Text.Length = 0 Then
                            Return -show_msg("Bitte geben Sie eine Versorgungsart an.", cmbVersorgungsart)
                        End If
                    End If
                    ' Exit Try leaves the outer Try without reaching blnret = True, so the method
                    ' returns False after the message.
                    If txtEndeAmtszeit.Visible = True Then
                        If Not IsDate(txtEndeAmtszeit.Text) Then                 '07.03.2014
                            show_msg("Bitte geben Sie das Ende der Amtszeit an.", txtEndeAmtszeit)
                            Exit Try
                        End If
                    End If


                    ' The entry date ordering checks run for Beamtenversorgung or for any active
                    ' benefit, and only while the entry date field is visible.
                    If cmbVersorgungsart.Text = "Beamtenversorgung" Or
                        chkAbwHBL.Checked = True Or
                        chkArJN.Checked = True Or
                        chkIrJN.Checked = True Or
                        chkHrJN.Checked = True Or
                        chkStgJN.Checked = True Then

                        If txtDatumErstZugang.Visible = True Then
                            If Not IsDate(txtDatumErstZugang.Text) Then
                                show_msg("Bitte geben Sie ein Eintrittsdatum an.",
                                  txtDatumErstZugang)
                                Exit Try
                            End If

                            ' DateDiff counts days from the entry date to the birth date, so a
                            ' positive count means the birth date is later. An entry in 1990 with
                            ' a birth in 2000 gives a positive count and is rejected.
                            If DateDiff("d", txtDatumErstZugang.Text, txtGebDat.Text) > 0 Then
                                show_msg("Firmeneintritt kann nicht vor Geburtsdatum liegen.", txtDatumErstZugang)
                                Exit Try
                            End If

                            If txtDatumAbgang.Visible = True Then
                                If IsDate(txtDatumAbgang.Text) Then
                                    ' The same ordering test for the exit date, run only when a
                                    ' valid exit date is present. A positive count from exit to
                                    ' entry means the exit lies before the entry.
                                    If DateDiff("d", txtDatumAbgang.Text, txtDatumErstZugang.Text) > 0 Then
                                        show_msg("Austrittsdatum kann nicht vor Firmeneintritt liegen.",
                                        txtDatumAbgang)
                                        Exit Try
                                    End If
                                End If
                            End If

                            ' The pension-start field is upper-cased, and a lone "G" (after
                            ' trimming) is cleared. Any exception in this step is swallowed, so it
                            ' cannot make validation fail.
                            Try
                                txtRenteAb.Text = txtRenteAb.Text.ToUpper
                                If txtRenteAb.Text.ToUpper.Trim = "G" Then
                                    txtRenteAb.Text = ""
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                ' Building a vector needs valid entry and commitment dates and a non-zero
                ' vmb.buf_Altersrente_ab, which is reported against the pension-start field. That
                ' field is then upper-cased.
                Case "Vektor"
                    If Not isDatum(txtDatumErstZugang.Text) Or txtDatumErstZugang.TextLength = 0 Then
                        Return -show_msg("Das Eintrittsdatum fehlt/ist ungültig.", txtDatumErstZugang)
                    End If

                    If Not isDatum(txtDatumZusage.Text) Or txtDatumZusage.TextLength = 0 Then
                        Return -show_msg("Das Zusagedatum fehlt/ist ungültig.", txtDatumZusage)
                    End If

                    If vmb.buf_Altersrente_ab = 0 Then
                        Return -show_msg("Das Feld Rente ab ist ungültig.", txtRenteAb)
                    End If

                    txtRenteAb.Text = txtRenteAb.Text.ToUpper
            End Select

            ' Only these two exact strings are accepted; any other text, including an empty combo,
            ' fails.
            Select Case cmbGeschlecht.Text
                Case "männlich", "weiblich"
                Case Else
                    Return -show_msg("Der Eintrag 'Geschlecht' ist ungültig.", cmbGeschlecht)
            End Select


            ' These date checks rely on isDatum alone without a length test, so whether an empty
            ' field passes depends on isDatum. They run for every action.
            If Not isDatum(txtGebDat.Text) Then
                Return -show_msg("Das Geburtsdatum ist ungültig.", txtGebDat)
            End If

            If Not isDatum(txtDatumErstZugang.Text) Then
                ' Focus is set here before show_msg is called, and show_msg also receives the
                ' control.
                txtDatumErstZugang.Focus()
                Return -show_msg("Datum ist ungültig.", txtDatumErstZugang)
            End If

            If Not isDatum(txtDatumAbgang.Text) Then
                txtDatumAbgang.Focus()
                Return -show_msg("Datum ist ungültig.", txtDatumAbgang)
            End If

            If Not isDatum(txtDatumAnrBeg.Text) Then
                txtDatumAnrBeg.Focus()
                Return -show_msg("Datum ist ungültig.", txtDatumAnrBeg)
            End If
            If Not isDatum(txtDatumZusage.Text) Then
                txtDatumZusage.Focus()
                Return -show_msg("Datum ist ungültig.", txtDatumZusage)
            End If

            ' CanFocus is True only for a visible and enabled group, so a hidden or disabled
            ' salary group skips these checks.
            If grpBezuegeBeamte.CanFocus Then
                ' Prefixing "0" lets an empty field pass as "0" and a plain number such as 250
                ' pass as "0250". A leading minus becomes "0-250" and fails, so negative values
                ' are rejected by every check of this kind.
                If Not IsNumeric("0" & txtRgfGehaltEingabe.Text) Then
                    txtRgfGehaltEingabe.Focus()
                    Return -show_msg("Zahlwert ist ungültig.", txtRgfGehaltEingabe)
                End If

                If Not IsNumeric("0" & txtRechnerisch.Text) Then
                    txtRechnerisch.Focus()
                    Return -show_msg("Zahlwert ist ungültig.", txtRechnerisch)
                End If
            End If

            If grpBezuege.Visible Then
                If txtBezRenteAb.Visible = True Then
                    ' Text that starts with "(" is skipped instead of being checked as a number;
                    ' several fields below use the same exemption.
                    If txtBezRenteAb.Text.StartsWith("(") = False Then
                        If Not IsNumeric("0" & txtBezRenteAb.Text) Then
                            txtBezRenteAb.Focus()
                            Return -show_msg("Zahlwert ist ungültig.", txtBezRenteAb)
                        End If
                    End If
                End If

                If txtBezArWert.Visible = True Then
                    If Not IsNumeric("0" & txtBezArWert.Text) Then
                        txtBezArWert.Focus()
                        Return -show_msg("Zahlwert ist ungültig.", txtBezArWert)
                    End If
                End If

                If txtBezIrWert.Visible = True Then
                    If Not IsNumeric("0" & txtBezIrWert.Text) Then
                        txtBezIrWert.Focus()
                        Return -show_msg("Zahlwert ist ungültig.", txtBezIrWert)
                    End If
                End If

                If txtBezHrWert.Visible = True Then
                    If Not IsNumeric("0" & txtBezHrWert.Text) Then
                        txtBezHrWert.Focus()
                        Return -show_msg("Zahlwert ist ungültig.", txtBezHrWert)
                    End If
                End If

                If txtBezStgWert.Visible = True Then
                    If Not IsNumeric("0" & txtBezStgWert.Text) Then
                        Return -show_msg("Zahlwert ist ungültig.", txtBezStgWert)
                    End If
                End If
            End If

            ' The deviation fields are checked only while their tab can take focus.
            If tabAbweichungen.CanFocus Then
                If Not isDatum(txtGebDatPartner.Text) Then
                    Return -show_msg("Datum ist ungültig.", txtGebDatPartner)
                End If

                If txtAnzZahlungen.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtAnzZahlungen.Text) Then
                        Return -show_msg("Zahlwert ist ungültig.", txtAnzZahlungen)
                    End If
                End If

                ' The interest rate may be negative: every minus sign is removed before the "0"
                ' prefix test, so -2 becomes 2, then 02, and passes.
                If txtPersonZinsFuss.Text.StartsWith("(") = False Then
                    Dim tmpZfuss As String = txtPersonZinsFuss.Text.Trim
                    If tmpZfuss.StartsWith("-") Then tmpZfuss = tmpZfuss.Replace("-", "")
                    If Not IsNumeric("0" & tmpZfuss) Then
                        Return -show_msg("Zahlwert ist ungültig.", txtPersonZinsFuss)
                    End If
                End If

                ' enabled richtig setzen
                ' tritt bei Weiterbildung mehrfach auf

                If txtHrWertBeamte.Enabled = True AndAlso txtHrWertBeamte.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtHrWertBeamte.Text) Then
                        Return -show_msg("Zahlwert ist ungültig.", txtHrWertBeamte)
                    End If
                End If

                ' The pension-start field is judged by vmb.buf_Altersrente_ab rather than by its
                ' text; zero fails unless the text starts with "(".
                If txtRenteAb.Text.StartsWith("(") = False Then
                    If vmb.buf_Altersrente_ab = 0 Then
                        Return -show_msg("Zahlwert ist ungültig.", txtRenteAb)
                    End If
                End If

                ' This field has no "(" exemption, so bracketed text fails here.
                If Not IsNumeric("0" & txtAnrSVJahre.Text) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtAnrSVJahre)
                End If

                If txtAnrSVProzent.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtAnrSVProzent.Text) Then
                        Return -show_msg("Zahlwert ist ungültig.", txtAnrSVProzent)
                    End If
                End If

                If txtArRenDynProz.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtArRenDynProz.Text) Then
                        Return -show_msg("Zahlwert ist ungültig.", txtArRenDynProz)
                    End If
                End If

                If txtRenteBis.Text.StartsWith("(") = False Then
                    If Not IsNumeric("0" & txtRenteBis.Text) Then
                        Return -show_msg("Zahlwert ist ungültig.", txtRenteBis)
                    End If
                End If
            End If

            ' Beihilfe amounts may be bracketed: the parentheses are stripped before the test, so
            ' (120) is checked as 0120.
            If glob_beih Then
                If Not IsNumeric("0" & txtBeihilfeVBetrag.Text.Replace("(", "").Replace(")", "")) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtBeihilfeVBetrag)
                End If

                If Not IsNumeric("0" & txtBeihilfePBetrag.Text.Replace("(", "").Replace(")", "")) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtBeihilfePBetrag)
                End If
            End If

            ' When the group can take focus, the benefit amounts get the same prefix test. Empty
            ' amounts pass here, because filled-in values were enforced above only for ticked
            ' benefits on save or calculate.
            If grpVersorgungsLeistungen.CanFocus Then
                If Not IsNumeric("0" & txtHrWert.Text) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtHrWert)
                End If

                If Not IsNumeric("0" & txtArhWert.Text) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtArhWert)
                End If

                If Not IsNumeric("0" & txtArWert.Text) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtArWert)
                End If

                If Not IsNumeric("0" & txtIrWert.Text) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtIrWert)
                End If

                If Not IsNumeric("0" & txtIrhWert.Text) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtIrhWert)
                End If

                If Not IsNumeric("0" & txtStgWert.Text) Then
                    Return -show_msg("Zahlwert ist ungültig.", txtStgWert)
                End If


                ' Each unit combo accepts "%" or "EUR" in any letter case. An EUR entry is
                ' rewritten in upper case, and any other text fails.
                Select Case cmbArhWertArt.Text.ToUpper
                    Case "%"

                    Case "EUR"
                        cmbArhWertArt.Text = "EUR"
                    Case Else
                        Return -show_msg("Eingabe ist ungültig.", cmbArhWertArt)
                End Select
                Select Case cmbArWertArt.Text.ToUpper
                    Case "%"

                    Case "EUR"
                        cmbArWertArt.Text = "EUR"
                    Case Else
                        Return -show_msg("Eingabe ist ungültig.", cmbArWertArt)
                End Select
                Select Case cmbIrWertArt.Text.ToUpper
                    Case "%"

                    Case "EUR"
                        cmbIrWertArt.Text = "EUR"
                    Case Else
                        Return -show_msg("Eingabe ist ungültig.", cmbIrWertArt)
                End Select
                Select Case cmbIrhWertArt.Text.ToUpper
                    Case "%"

                    Case "EUR"
                        cmbIrhWertArt.Text = "EUR"
                    Case Else
                        Return -show_msg("Eingabe ist ungültig.", cmbIrhWertArt)
                End Select
                Select Case cmbHrWertArt.Text.ToUpper
                    Case "%"

                    Case "EUR"
                        cmbHrWertArt.Text = "EUR"
                    Case Else
                        Return -show_msg("Eingabe ist ungültig.", cmbHrWertArt)
                End Select
                ' The death-benefit units for the old-age and disability pensions are checked only
                ' while the deviating death benefit option is both enabled and ticked.
                If chkAbwStg.Enabled = True And chkAbwStg.Checked = True Then
                    Select Case cmbArStgWertArt.Text.ToUpper
                        Case "%"

                        Case "EUR"
                            cmbArStgWertArt.Text = "EUR"
                        Case Else
                            cmbArStgWertArt.Focus()
                            Return -show_msg("Eingabe ist ungültig.", cmbArStgWertArt)
                    End Select
                    Select Case cmbIrStgWertArt.Text.ToUpper
                        Case "%"

                        Case "EUR"
                            cmbIrStgWertArt.Text = "EUR"
                        Case Else
                            cmbIrStgWertArt.Focus()
                            Return -show_msg("Eingabe ist ungültig.", cmbIrStgWertArt)
                    End Select
                End If
            End If

            ' For active or former active persons with Dynamik provision and the asset option
            ' ticked, the asset value must be numeric and not negative; zero is allowed.
            If (cmbPersonenGruppe.Text = "Aktive(r)" Or
                cmbPersonenGruppe.Text = "ehem. Aktive(r)") AndAlso
                cmbVersorgungsart.Text = "Dynamik" Then
                If chkVwJN.Checked = True Then
                    If Not IsNumeric(txtVwWert.Text) Then
                        Return -show_msg("Vermögenswert in EUR fehlt.", txtVwWert)
                    End If
                    If CDbl(txtVwWert.Text) < 0 Then
                        Return -show_msg("Vermögenswert negativ.", txtVwWert)
                    End If
                End If
            End If

            ' The VDWB fields are all optional. Each one that is not blank after trimming must be
            ' a date, or a number for the survivor pension.
            If VDWBVersion Then

                ' An exception inside this inner Try is swallowed and validation goes on to
                ' success, while the Return statements inside it still leave the method.
                Try

                    If txtVDWDatVO.Text.Trim <> "" Then
                        If Not IsDate(txtVDWDatVO.Text) Then
                            Return -show_msg("Datum Vers.Ordnung falsch", txtVDWDatVO)
                        End If
                    End If

                    If txtVDWDatBeginnRente.Text.Trim <> "" Then
                        If Not IsDate(txtVDWDatBeginnRente.Text) Then
                            Return -show_msg("Datum Rentenbeginn falsch", txtVDWDatBeginnRente)
                        End If
                    End If

                    If txtVDWUnverfallbar.Text.Trim <> "" Then
                        If Not IsDate(txtVDWUnverfallbar.Text) Then
                            Return -show_msg("Datum unverfallbar falsch", txtVDWUnverfallbar)
                        End If
                    End If

                    If txtVDWWRente.Text.Trim <> "" Then
                        If Not IsNumeric(txtVDWWRente.Text) Then
                            Return -show_msg("Hinterbliebenrente falsch", txtVDWWRente)
                        End If
                    End If

                Catch ex As Exception

                End Try

            End If

            ' Reached only when no check has returned early or left the Try.
            blnret = True
        Catch ex As Exception

            ' Any unexpected exception is shown with a fixed text followed by its message, and the
            ' method returns False.
            MsgBox("Fehler in Zeile 10850: " & ex.Message,
                    MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        Return blnret

    End Function

End Class
