' Edits one person's partial-retirement (Altersteilzeit) values held in a DataRow and writes them
' back only after validation. init stores the row, the default retirement date and the mandant id,
' and locks editing when there is no save permission. It then calls atzLoad, which fills the
' method combo and copies the row into the text boxes; the interest rate is looked up through the
' passed cache. On Load the contents of three panels are cached in daten. On closing, any
' difference from that cache triggers saveATZ, and the close is cancelled if a field fails
' validation.
Option Explicit On 

Friend Class frmATZ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only after saveATZ has written every field, and reset to False at the end of a
    ''' successful fillPnlAtz, so callers can read it to tell whether the row was changed.
    ''' </summary>
    Friend isDirty As Boolean = False
    Private drPerson As System.Data.DataRow

    ''' <summary>
    ''' Cache of the three panels' control contents, filled in Load and compared in FormClosing.
    ''' Because it is taken when the form loads, init should already have filled the controls, or
    ''' every stored value would count as a change.
    ''' </summary>
    Private daten As Collection
    ''' <summary>
    ''' Default retirement date shown in parentheses whenever the row has no own ATZRentenEintritt.
    ''' </summary>
    Private rentenEintrittPerson As Date
    Private mandantID As Int64

    'updated 4.7
    Private Sub frmATZ_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Or evaluates all three comparisons. A save is attempted only if at least one panel
        ' differs from its cached contents.
        If PrAllg.isDatenCacheChanged(pnlATZArt, daten) Or PrAllg.isDatenCacheChanged(pnlATZBetrag, daten) Or PrAllg.isDatenCacheChanged(pnlATZDatum, daten) Then
            If Not saveATZ(drPerson) Then
                'Abbruch, wenn nicht alle Eingaben korrekt waren
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

    'updated 4.7
    Friend Function saveATZ(ByVal drPerson As DataRow) As Boolean
        ' Checks the fields one after another and writes each valid one into drPerson at once. The
        ' first invalid field shows a message, usually gets focus, and makes the function return
        ' False, but fields written before it stay changed in the row. Any exception also returns
        ' False, without a message.
        Try
            'ATZ-Berechnungsgrundlage speichern
            Select Case cmbATZArt.Text
                ' Display texts map to stored codes, and fillPnlAtz maps them back. A legacy "I"
                ' is shown as "IDW mit Abfindungscharakter" and so is saved as "IAbf". Both
                ' versicherungsmathematisch texts are saved as "V".
                Case "(Rechengrundlagen)"
                    drPerson.Item("ATZBerArt") = "RG"
                Case "EStG Pauschalwertverfahren"
                    drPerson.Item("ATZBerArt") = "P"
                Case "Versicherungsmathematisch", "EStG versicherungsmathematisch"
                    drPerson.Item("ATZBerArt") = "V"
                Case "IDW mit Abfindungscharakter"
                    drPerson.Item("ATZBerArt") = "IAbf"
                Case "IDW mit Entlohungscharakter"
                    drPerson.Item("ATZBerArt") = "IEntl"
                Case "Doppik Rheinland-Pfalz"
                    drPerson.Item("ATZBerArt") = "DRP"
                ' An unknown or empty method shows a message, unless glob_NurAtz and
                ' glob_Jubilaeum are both set. It does not return False, so ATZBerArt keeps its
                ' previous value and the remaining fields are still checked and saved.
                Case Else
                    If Not (glob_NurAtz And glob_Jubilaeum) Then
                        If Me.cmbATZArt.Text.Length = 0 Then
                            MsgBox("Fehler in ATZ: Berechnungsvariante wurde nicht angegeben.", MsgBoxStyle.Information)
                        Else
                            MsgBox("Fehler in ATZ: Berechnungsvariante '" & Me.cmbATZArt.Text & "' ist nicht gültig.", MsgBoxStyle.Information)
                        End If
                    End If
            End Select

            ' The euro sign is removed both for the numeric check and for the stored value. A
            ' blank box is accepted and passed to screenToDb as it is.
            If (Me.txtAufstockungsBetrag.Text.Trim.Length = 0) Or _
              (IsNumeric(Me.txtAufstockungsBetrag.Text.Replace("€", ""))) Then
                drPerson.Item("AufstockungsBetrag") = screenToDb(txtAufstockungsBetrag.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtAufstockungsBetrag.Focus()
                Return False
            End If
            ' Date fields accept either blank text or anything IsDate parses; the same pattern
            ' repeats for the other dates below.
            If (Me.txtBeginnArbeitsPhase.Text.Trim.Length = 0) Or _
               (IsDate(Me.txtBeginnArbeitsPhase.Text)) Then
                drPerson.Item("BeginnArbeitsphase") = screenToDb(Me.txtBeginnArbeitsPhase.Text)
            Else
                MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtBeginnArbeitsPhase.Focus()
                Return False
            End If
            If (Me.txtBeginnFreistellungsPhase.Text.Trim.Length = 0) Or _
               (IsDate(Me.txtBeginnFreistellungsPhase.Text)) Then
                drPerson.Item("BeginnFreistellungsPhase") = screenToDb(Me.txtBeginnFreistellungsPhase.Text)
            Else
                MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtBeginnFreistellungsPhase.Focus()
                Return False
            End If
            If (Me.txtBruttoTz.Text.Trim.Length = 0) Or _
               (IsNumeric(Me.txtBruttoTz.Text.Replace("€", ""))) Then
                drPerson.Item("BruttoTeilzeitGehalt") = screenToDb(Me.txtBruttoTz.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtBruttoTz.Focus()
                Return False
            End If
            If (Me.txtEinmalAufwand.Text.Trim.Length = 0) Or _
               (IsNumeric(Me.txtEinmalAufwand.Text.Replace("€", ""))) Then
                drPerson.Item("EinmalAufwand") = screenToDb(Me.txtEinmalAufwand.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtEinmalAufwand.Focus()
                Return False
            End If
            If (Me.txtSVBeitraege.Text.Trim.Length = 0) Or _
                (IsNumeric(Me.txtSVBeitraege.Text.Replace("€", ""))) Then
                drPerson.Item("SVBeitraege") = screenToDb(Me.txtSVBeitraege.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtSVBeitraege.Focus()
                Return False
            End If
            If (Me.txtVertragsDatum.Text.Trim.Length = 0) Or (IsDate(Me.txtVertragsDatum.Text)) Then
                drPerson.Item("VertragsDatum") = screenToDb(Me.txtVertragsDatum.Text)
            Else
                MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtVertragsDatum.Focus()
                Return False
            End If

            If (Me.txtZusatzBeitragGRV.Text.Trim.Length = 0) Or _
               (IsNumeric(Me.txtZusatzBeitragGRV.Text.Replace("€", ""))) Then
                drPerson.Item("ZusatzbeitragGRV") = screenToDb(Me.txtZusatzBeitragGRV.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtZusatzBeitragGRV.Focus()
                Return False
            End If

            ' The number of payments must be numeric and between 12 and 14 inclusive, so 11 or 15
            ' is rejected and, unlike the other fields, a blank box fails too. OrElse keeps CDbl
            ' from running on non-numeric text.
            If Not IsNumeric(Me.txtAnzZahlungen.Text) OrElse CDbl(Me.txtAnzZahlungen.Text) < 12 OrElse CDbl(Me.txtAnzZahlungen.Text) > 14 Then
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Me.txtAnzZahlungen.Focus()
                Return False

            Else
                drPerson.Item("atzAnzZahlungen") = screenToDb(txtAnzZahlungen.Text)
            End If

            ' Text starting with "(" is the displayed default from rentenEintrittPerson. Both it
            ' and an empty box store DBNull, so the next load shows the default again.
            If (Me.txtRentenEintritt.Text.StartsWith("(") = False _
                AndAlso txtRentenEintritt.Text <> "") Then
                If txtRentenEintritt.Text <> "" Then
                    If Not IsDate(Me.txtRentenEintritt.Text) Then
                        MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Return False
                    Else
                        ' The date is stored as the text typed, after IsDate has accepted it.
                        drPerson.Item("ATZRentenEintritt") = Me.txtRentenEintritt.Text
                    End If
                End If
            Else
                drPerson.Item("ATZRentenEintritt") = System.DBNull.Value
            End If

            ' A non-numeric rate shows a message. The function returns False and leaves the
            ' stored ZinsATZ unchanged.
            If (Me.txtZinsFuss.Text.StartsWith("(") = False) AndAlso Me.txtZinsFuss.Text.Trim <> "" Then
                If IsNumeric(Me.txtZinsFuss.Text) = False Then
                    MsgBox("Zahl erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Me.txtZinsFuss.Focus()
                    Return False
                Else
                    drPerson.Item("ZinsATZ") = Me.txtZinsFuss.Text
                End If
            Else
                ' A parenthesised rate came from the cache lookup rather than from the person, so
                ' DBNull is stored. fillPnlAtz then passes -1 and looks the rate up again next
                ' time.
                drPerson.Item("ZinsATZ") = System.DBNull.Value
            End If

            ' Reached only when every field above has passed.
            isDirty = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' updated 4.7
    Private Sub frmATZ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "HPR Pensionsrückstellung Altersteilzeit"

        'Daten-Collection instanzieren und die einzelnen Panels und deren Textbox-/Combobox etc. -Inhalte pro Panel in einer eigenen Collection speichern 
        daten = New Collection
        ' Each panel's contents are cached in daten for the change check in FormClosing.
        cacheDaten(pnlATZArt, daten)
        cacheDaten(pnlATZBetrag, daten)
        cacheDaten(pnlATZDatum, daten)
    End Sub

    ''' <summary>
    ''' The combo must be filled before fillPnlAtz sets its Text from the stored code.
    ''' </summary>
    Friend Sub atzLoad(ByVal cmbATZ As ComboBox, ByVal cache As cache)
        ATZ.fillCmbAtz(cmbATZ, True)
        fillPnlAtz(cache)
    End Sub

    'updated 4.7
    Friend Sub init(ByVal dr As System.Data.DataRow, ByVal rentenEintrittsAlter As Date, ByVal mid As Int64, ByVal cache As cache)
        ' drPerson, rentenEintrittPerson and mandantID must all be set before atzLoad, because
        ' fillPnlAtz reads all three.
        drPerson = dr
        rentenEintrittPerson = rentenEintrittsAlter

        ' Without save permission, OK, clear and the method panel are disabled, and frmATZ_KeyDown
        ' also suppresses typing.
        If Not (berechtigungSpeichern) Then
            Me.btnAlleEingabenLoeschen.Enabled = False
            Me.btnAtzOk.Enabled = False
            pnlATZArt.Enabled = False
        End If
        mandantID = mid
        setzeFarben(Me)
        atzLoad(Me.cmbATZArt, cache)
    End Sub

    'updated 4.7
    Private Sub fillPnlAtz(ByVal cache As cache)

        Try
            ' A null method shows "(Rechengrundlagen)", which saveATZ stores as "RG".
            If IsDBNull(drPerson.Item("ATZBerArt")) Then
                Me.cmbATZArt.Text = "(Rechengrundlagen)"
            Else
                Select Case drPerson.Item("ATZBerArt")
                    Case "P"
                        Me.cmbATZArt.Text = "EStG Pauschalwertverfahren"
                    Case "I", "IAbf"
                        Me.cmbATZArt.Text = "IDW mit Abfindungscharakter"
                    Case "IEntl"
                        Me.cmbATZArt.Text = "IDW mit Entlohungscharakter"
                    Case "V"
                        Me.cmbATZArt.Text = "Versicherungsmathematisch"
                    Case "DRP"
                        Me.cmbATZArt.Text = "Doppik Rheinland-Pfalz"
                    Case "RG"
                        Me.cmbATZArt.Text = "(Rechengrundlagen)"
                    ' An unrecognised code is shown as the Pauschalwert method, so a later save
                    ' writes "P" over it.
                    Case Else
                        Me.cmbATZArt.Text = "EStG Pauschalwertverfahren"
                End Select
            End If

            ' The default date is shown first in parentheses and replaced below by the row's own
            ' date if it has one.
            Me.txtRentenEintritt.Text = "(" & CStr(rentenEintrittPerson) & ")"

            If Not IsDBNull(drPerson.Item("ATZRentenEintritt")) Then
                Me.txtRentenEintritt.Text = CStr(drPerson.Item("ATZRentenEintritt"))
            End If

            ' Parentheses are stripped before parsing. A year before 1995, such as an unset
            ' Date.MinValue, clears the box. Unparsable text makes CDate throw, and the catch then
            ' skips every field after this one.
            If CDate(Me.txtRentenEintritt.Text.Replace("(", "").Replace(")", "")).Year < 1995 Then
                Me.txtRentenEintritt.Text = ""
            End If

            'Zahlen formatieren
            Me.txtAufstockungsBetrag.Text = numToText(drPerson.Item("AufstockungsBetrag"), "JJ2N", 1)
            ' Concatenating with "" turns a DBNull column into an empty box.
            Me.txtBeginnArbeitsPhase.Text = drPerson.Item("BeginnArbeitsphase") & ""
            Me.txtBeginnFreistellungsPhase.Text = drPerson.Item("BeginnFreistellungsPhase") & ""
            Me.txtBruttoTz.Text = numToText(drPerson.Item("BruttoTeilzeitGehalt"), "JJ2N", 1)
            Me.txtEinmalAufwand.Text = numToText(drPerson.Item("EinmalAufwand"), "JJ2N", 1)
            Me.txtSVBeitraege.Text = numToText(drPerson.Item("SVBeitraege"), "JJ2N", 1)
            Me.txtVertragsDatum.Text = (drPerson.Item("VertragsDatum") & "")
            Me.txtZusatzBeitragGRV.Text = numToText(drPerson.Item("ZusatzbeitragGRV"), "JJ2N", 1)

            Dim zinsATZ As Single
            Dim ht As Collection

            ' -1 tells the cache lookup that the person has no own rate.
            If Not IsDBNull(drPerson.Item("ZinsATZ")) Then
                zinsATZ = CSng(drPerson.Item("ZinsATZ"))
            Else
                zinsATZ = -1
            End If

            ' setBewertungsverfahren is set just before the rate lookup. resetBewertungsverfahren
            ' runs after the Try block, so it runs even when reading fails.
            setBewertungsverfahren(mandantID, cache)
            ht = cache.getJahresZinsFussOhneBerechnung(mandantID, Vart.ATZ, zinsATZ, Date.MinValue)
            ' Only a rate whose herkunft is "Pe" is shown plain, so saveATZ stores it. Any other
            ' source is wrapped in parentheses and saved as DBNull.
            If ht.Item("herkunft") = "Pe" Then
                Me.txtZinsFuss.Text = CStr(ht.Item("zins"))
            Else
                Me.txtZinsFuss.Text = "(" & ht.Item("zins") & ")"
            End If
            Me.txtZinsHerkunft.Text = ht.Item("herkunft")

            ' A missing, non-numeric or zero payment count shows 12, the lowest value saveATZ
            ' accepts.
            If Not IsNumeric(drPerson.Item("atzAnzZahlungen") & "") Then
                Me.txtAnzZahlungen.Text = "12"

            ElseIf drPerson.Item("atzAnzZahlungen") = 0 Then
                Me.txtAnzZahlungen.Text = "12"
            Else
                Me.txtAnzZahlungen.Text = numToText(drPerson.Item("atzAnzZahlungen"), "JJ2N", 1)
            End If

            ' Clearing the flag last means a read that fails part-way leaves isDirty as it was.
            isDirty = False
        Catch ex As Exception
            MsgBox("Fehler beim Lesen der Daten" & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        resetBewertungsverfahren()
    End Sub

    'updated 4.7
    Private Sub frmATZ_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Datenfreigabe
        drPerson = Nothing
        ' The row reference and the cache are released once the form has closed.
        daten = Nothing
    End Sub


    'updated 4.7
    Private Sub btnAtzOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAtzOk.Click
        Me.Close()
    End Sub

    'updated 4.7
    Private Sub btnAtzAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAtzAbbrechen.Click
        ' The cache is dropped before Close raises FormClosing, where it is passed to
        ' isDatenCacheChanged.
        daten = Nothing
        Me.Close()
    End Sub

    'updated 4.7
    Private Sub txtVertragsDatum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVertragsDatum.Validating
        normalize_date(sender)
    End Sub

    'updated 4.7
    Private Sub txtRentenBeginn_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        normalize_date(sender)
    End Sub
    'updated 4.7
    Private Sub txtBeginnFreistellungsPhase_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBeginnFreistellungsPhase.Validating
        normalize_date(sender)
    End Sub
    'updated 4.7
    Private Sub txtBeginnArbeitsPhase_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBeginnArbeitsPhase.Validating
        normalize_date(sender)
    End Sub


    'updated 4.7
    Private Sub btnAlleEingabenLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlleEingabenLoeschen.Click
        ' The method combo and the interest rate are left unchanged. The retirement date goes back
        ' to the parenthesised default, which saves as DBNull, and the payment count goes back to
        ' 12.
        Me.txtAufstockungsBetrag.Text = ""
        Me.txtBeginnArbeitsPhase.Text = ""
        Me.txtBeginnFreistellungsPhase.Text = ""
        Me.txtBruttoTz.Text = ""
        Me.txtEinmalAufwand.Text = ""
        Me.txtSVBeitraege.Text = ""
        Me.txtVertragsDatum.Text = ""
        Me.txtZusatzBeitragGRV.Text = ""
        Me.txtRentenEintritt.Text = "(" & CStr(rentenEintrittPerson) & ")"
        Me.txtAnzZahlungen.Text = "12"

    End Sub

    'updated 4.7
    Private Sub optATZBerPau_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    'updated 4.7
    Private Sub txtRentenEintritt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtRentenEintritt.KeyUp
        ' Typing into the parenthesised default removes the parentheses, so the text becomes the
        ' person's own date and saveATZ stores it.
        If txtRentenEintritt.Text.StartsWith("(") Then
            txtRentenEintritt.Text = txtRentenEintritt.Text.Replace("(", "").Replace(")", "")
        End If
    End Sub

    'updated 4.7
    Private Sub txtRentenEintritt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRentenEintritt.Validating
        ' The parenthesised default is left as it is and only an own date is normalised.
        If sender.text.ToString.StartsWith("(") = False Then
            normalize_date(sender)
        End If
    End Sub

    Private Sub cmbATZArt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbATZArt.SelectedIndexChanged
        ' The label text follows the selected method, with "Brutto-Teilzeitgehalt" for every
        ' method not named here.
        Select Case Me.cmbATZArt.Text
            Case "EStG Pauschalwertverfahren"
                Me.labatzswitch.Text = "Altersteilzeitaufwand"
            Case "Doppik Rheinland-Pfalz"
                Me.labatzswitch.Text = "Erfüllungsrückstand"
            Case Else
                Me.labatzswitch.Text = "Brutto-Teilzeitgehalt"
        End Select
    End Sub

    Private Sub frmATZ_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Enter is sent on as Tab, so it moves focus to the next control.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            SendKeys.SendWait(vbTab)
        End If
    End Sub

    Private Sub frmATZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Without save permission every key press is suppressed at form level.
        If Not berechtigungSpeichern Then
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Chr(22), Chr(3) and Chr(24) are the Ctrl+V, Ctrl+C and Ctrl+X characters. Only typed
    ''' characters are filtered, so pasted text is checked later by IsDate in saveATZ.
    ''' </summary>
    Private Sub ATZDateKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBeginnFreistellungsPhase.KeyPress, txtBeginnArbeitsPhase.KeyPress, txtVertragsDatum.KeyPress, txtRentenEintritt.KeyPress
        'erlaubte Zeichen: 0-9, Punkt, backspace, strg-v, strg-x, strg-c
        If ("1234567890." & Microsoft.VisualBasic.vbBack & Chr(22).ToString & Chr(3).ToString & Chr(24).ToString) _
                               .IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by the numeric boxes, so the payment count and the interest rate accept the same
    ''' characters as the amounts.
    ''' </summary>
    Private Sub ATZDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAnzZahlungen.KeyPress, txtAufstockungsBetrag.KeyPress, txtEinmalAufwand.KeyPress, txtSVBeitraege.KeyPress, txtZinsFuss.KeyPress, txtBruttoTz.KeyPress, txtZusatzBeitragGRV.KeyPress
        'erlaubte Zeichen: 0-9, Komma, Punkt, backspace, strg-v, strg-x, strg-c
        If ("1234567890" & ",." & Microsoft.VisualBasic.vbBack & Chr(22).ToString & Chr(3).ToString & Chr(24).ToString) _
                               .IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        'sicher stellen, dass es nicht mehr als ein Komma gibt
        If (e.KeyChar = ",") AndAlso (CType(sender, TextBox).Text.IndexOf(",") > -1) Then
            e.Handled = True
        End If
    End Sub


End Class
