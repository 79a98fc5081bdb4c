' Moves ATZ data for one person between a DataRow and the form, and handles the related form
' tasks. fillPnlATZ writes the row's values into text boxes and the variant combo box, and saveATZ
' validates them and writes them back. Both rely on one convention: a value shown in parentheses
' is a default that is not stored for the person, so saving writes DBNull for it. The other
' members cache panel contents into a collection picked by the active tab, and ask whether unsaved
' client or person changes should be saved. They also reload the client list while keeping the
' selection, and decide whether calculation automation applies.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private WithEvents txtATZHerkunft As TextBox
    Private WithEvents txtZinsFuss As TextBox
    Private WithEvents txtRentenEintritt As TextBox
    Private WithEvents txtBeginnFreistellungsPhase As TextBox
    Private WithEvents txtBeginnArbeitsPhase As TextBox
    Private WithEvents txtVertragsDatum As TextBox
    Private WithEvents txtATZAnzZahlungen As TextBox
    Private WithEvents txtAufstockungsBetrag As TextBox
    Private WithEvents txtEinmalAufwand As TextBox
    Private WithEvents txtZusatzBeitragGRV As TextBox
    Private WithEvents txtSVBeitraege As TextBox
    Private WithEvents txtBruttoTz As TextBox

    ''' <summary>
    ''' Fills the ATZ controls from drPerson. rentenEintrittsAlter is only the fallback retirement
    ''' date, and mid and cache are used only to look up the interest rate.
    ''' </summary>
    Private Sub fillPnlATZ(drPerson As DataRow, rentenEintrittsAlter As Date, mid As Long, cache As cache)
        Dim d As Collection

        ' One new collection collects the contents of both ATZ panels through PrAllg.cacheDaten.
        ' It is a local and is not kept after the method ends.
        d = New Collection
        PrAllg.cacheDaten(pnlATZBetrag, d)
        PrAllg.cacheDaten(pnlATZDatum, d)

        General.initHelp(HelpProvider1)

        ATZ.fillCmbAtz(cmbATZArt, True)

        Try
            ' **** BerArt ***
            If IsDBNull(drPerson("ATZBerArt")) Then
                cmbATZArt.Text = "(Rechengrundlagen)"
            Else
                Select Case drPerson("ATZBerArt")
                    Case "P"
                        cmbATZArt.Text = "EStG Pauschalwertverfahren"
                    Case "I", "IAbf"
                        cmbATZArt.Text = "IDW mit Abfindungscharakter"
                    Case "IEntl"
                        cmbATZArt.Text = "IDW mit Entlohungscharakter"
                    Case "V"
                        cmbATZArt.Text = "Versicherungsmathematisch"
                    Case "DRP"
                        cmbATZArt.Text = "Doppik Rheinland-Pfalz"
                    Case "RG"
                        cmbATZArt.Text = "(Rechengrundlagen)"
                    Case Else
                        cmbATZArt.Text = "EStG Pauschalwertverfahren"
                End Select
            End If

            ' Renteneintritt
            txtRentenEintritt.Text = "(" & rentenEintrittsAlter & ")"
            If IsDBNull(drPerson("ATZRentenEintritt")) = False Then
                txtRentenEintritt.Text = drPerson("ATZRentenEintritt")
            End If
            ' The parentheses are stripped before CDate. A year before 1995 blanks the box, e.g. a
            ' fallback of 01.01.0001 gives year 1, so the box ends up empty. Text that is not a
            ' date throws, and the catch then skips every field below.
            If CDate(txtRentenEintritt.Text.Replace("(", "").Replace(")", "")).Year < 1995 Then
                txtRentenEintritt.Text = ""
            End If

            ' Amounts go through PrAllg.numToText. Dates are concatenated with "" so that a DBNull
            ' shows as an empty box.
            txtAufstockungsBetrag.Text = PrAllg.numToText(drPerson("AufstockungsBetrag"), "JJ2N", 1)
            txtBeginnArbeitsPhase.Text = drPerson("BeginnArbeitsphase") & ""
            txtBeginnFreistellungsPhase.Text = drPerson("BeginnFreistellungsPhase") & ""
            txtBruttoTz.Text = PrAllg.numToText(drPerson("BruttoTeilzeitGehalt"), "JJ2N", 1)
            txtEinmalAufwand.Text = PrAllg.numToText(drPerson("EinmalAufwand"), "JJ2N", 1)
            txtSVBeitraege.Text = PrAllg.numToText(drPerson("SVBeitraege"), "JJ2N", 1)
            txtVertragsDatum.Text = drPerson("VertragsDatum") & ""
            txtZusatzBeitragGRV.Text = PrAllg.numToText(drPerson("ZusatzbeitragGRV"), "JJ2N", 1)

            ' When no rate is stored for the person, -1 is passed to the cache lookup in its
            ' place. The returned collection supplies the keys "zins" and "herkunft".
            Dim zinsfuss As Single
            If IsDBNull(drPerson("ZinsATZ")) = False Then
                zinsfuss = drPerson("ZinsATZ")
            Else
                zinsfuss = -1
            End If
            Dim d_zinsfuss As Collection
            d_zinsfuss = cache.getJahresZinsFussOhneBerechnung(mid, Vart.ATZ, zinsfuss, Date.MinValue)

            ' Only the origin "Pe" shows the rate without parentheses. Every other origin is
            ' bracketed, so saveATZ writes DBNull to ZinsATZ instead of storing the delivered
            ' rate.
            If d_zinsfuss("herkunft") = "Pe" Then
                'personenspezifischer Zinssatz wird angezeigt
                txtZinsFuss.Text = d_zinsfuss("zins")
            Else
                'wenn kein personenspezifischer Zinssatz verwendet wird, wird der gelieferte Zins
                'zwischen Klammern angezeigt
                txtZinsFuss.Text = "(" & d_zinsfuss("zins") & ")"
            End If

            txtATZHerkunft.Text = d_zinsfuss("herkunft")


            ' A missing, non-numeric or zero count shows 12, the lowest value saveATZ accepts.
            If IsNumeric(drPerson("atzAnzZahlungen") & "") = False Then
                txtATZAnzZahlungen.Text = "12"
            ElseIf drPerson("atzAnzZahlungen") = 0 Then
                txtATZAnzZahlungen.Text = "12"
            Else
                txtATZAnzZahlungen.Text = PrAllg.numToText(drPerson("atzAnzZahlungen"), "JJ2N", 1)
            End If
        Catch e As Exception
            ' The message ends the fill, and boxes after the failing statement keep whatever they
            ' held before.
            MsgBox("Fehler beim Lesen der Daten" & e.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try


    End Sub

    ''' <summary>
    ''' Writes the ATZ boxes back into drPerson in a fixed order. At the first invalid field it
    ''' shows a message, focuses that box and returns False. Fields earlier in the order are already
    ''' written to the row by then, so a False result can leave the row partly updated.
    ''' </summary>
    Private Function saveATZ(drPerson As DataRow) As Boolean
        Try
            ' **** BerArt ***
            Select Case cmbATZArt.Text
                Case "(Rechengrundlagen)"
                    drPerson("ATZBerArt") = "RG"
                Case "EStG Pauschalwertverfahren"
                    drPerson("ATZBerArt") = "P"
                ' Both texts are stored as "V".
                Case "Versicherungsmathematisch", "EStG versicherungsmathematisch" ' ab 4.7.0 'EStG versicherungsmathematisch'
                    drPerson("ATZBerArt") = "V"
                Case "IDW mit Abfindungscharakter"
                    drPerson("ATZBerArt") = "IAbf"
                Case "IDW mit Entlohungscharakter"
                    drPerson("ATZBerArt") = "IEntl"
                Case "Doppik Rheinland-Pfalz"
                    drPerson("ATZBerArt") = "DRP"
                ' An empty or unknown variant only shows a message, and none at all when
                ' glob_NurAtz and glob_Jubilaeum are both set. ATZBerArt is left unchanged and the
                ' save goes on.
                Case Else
                    If Not (glob_NurAtz And glob_Jubilaeum) Then
                        If cmbATZArt.Text.Length = 0 Then
                            MsgBox("Fehler in ATZ: Berechnungsvariante wurde nicht angegeben.", vbInformation)
                        Else
                            MsgBox("Fehler in ATZ: Berechnungsvariante '" & cmbATZArt.Text & "' ist nicht gültig.", vbInformation)
                        End If
                    End If
            End Select

            ' ---------
            ' geänderte Felder
            ' ---------
            If txtAufstockungsBetrag.Text.Trim.Length = 0 Or _
                  IsNumeric(txtAufstockungsBetrag.Text.Replace("€", "")) = True Then
                ' The amount boxes accept either empty text or text that is numeric once "€" is
                ' removed. The same stripped text is handed to PrAllg.screenToDb, so an empty box
                ' is passed on too.
                drPerson("AufstockungsBetrag") = PrAllg.screenToDb(txtAufstockungsBetrag.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtAufstockungsBetrag.Focus()
                Return False
            End If

            ' The date boxes follow the same pattern, accepting either empty text or text that
            ' passes IsDate.
            If txtBeginnArbeitsPhase.Text.Trim.Length = 0 Or _
                  IsDate(txtBeginnArbeitsPhase.Text) = True Then
                drPerson("BeginnArbeitsphase") = PrAllg.screenToDb(txtBeginnArbeitsPhase.Text)
            Else
                MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtBeginnArbeitsPhase.Focus()
                Return False
            End If

            If txtBeginnFreistellungsPhase.Text.Trim.Length = 0 Or _
                  IsDate(txtBeginnFreistellungsPhase.Text) = True Then
                drPerson("BeginnFreistellungsPhase") = PrAllg.screenToDb(txtBeginnFreistellungsPhase.Text)
            Else
                MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtBeginnFreistellungsPhase.Focus()
                Return False
            End If

            If txtBruttoTz.Text.Trim.Length = 0 Or _
                  IsNumeric(txtBruttoTz.Text.Replace("€", "")) = True Then
                drPerson("BruttoTeilzeitGehalt") = PrAllg.screenToDb(txtBruttoTz.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtBruttoTz.Focus()
                Return False
            End If

            If txtEinmalAufwand.Text.Trim.Length = 0 Or _
                  IsNumeric(txtEinmalAufwand.Text.Replace("€", "")) = True Then
                drPerson("EinmalAufwand") = PrAllg.screenToDb(txtEinmalAufwand.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtEinmalAufwand.Focus()
                Return False
            End If

            If txtSVBeitraege.Text.Trim.Length = 0 Or _
                  IsNumeric(txtSVBeitraege.Text.Replace("€", "")) = True Then
                drPerson("SVBeitraege") = PrAllg.screenToDb(txtSVBeitraege.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtSVBeitraege.Focus()
                Return False
            End If


            If txtVertragsDatum.Text.Trim.Length = 0 Or _
                  IsDate(txtVertragsDatum.Text) = True Then
                drPerson("VertragsDatum") = PrAllg.screenToDb(txtVertragsDatum.Text)
            Else
                MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtVertragsDatum.Focus()
                Return False
            End If

            If txtZusatzBeitragGRV.Text.Trim.Length = 0 Or _
                  IsNumeric(txtZusatzBeitragGRV.Text.Replace("€", "")) = True Then
                drPerson("ZusatzbeitragGRV") = PrAllg.screenToDb(txtZusatzBeitragGRV.Text.Replace("€", ""))
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtZusatzBeitragGRV.Focus()
                Return False
            End If

            ' The count must be numeric and between 12 and 14 inclusive. For example "13" is
            ' stored, while "11" and "15" are rejected.
            If IsNumeric(txtATZAnzZahlungen.Text) Then
                If CDbl(txtATZAnzZahlungen.Text) < 12 Or CDbl(txtATZAnzZahlungen.Text) > 14 Then
                    MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    txtATZAnzZahlungen.Focus()
                    Return False
                End If
                drPerson("atzAnzZahlungen") = PrAllg.screenToDb(txtATZAnzZahlungen.Text)
            Else
                MsgBox("Ungültiger Zahlenwert.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                txtATZAnzZahlungen.Focus()
                Return False
            End If

            ' Bracketed or empty text means the fallback date, so DBNull is stored. Other text
            ' must be a date and is stored as typed.
            If Not txtRentenEintritt.Text.StartsWith("(") AndAlso txtRentenEintritt.Text <> "" Then
                If txtRentenEintritt.Text <> "" AndAlso IsDate(txtRentenEintritt.Text) = False Then
                    MsgBox("ungültiges Datum.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                    Return False
                End If
                drPerson("ATZRentenEintritt") = txtRentenEintritt.Text
            Else
                drPerson("ATZRentenEintritt") = DBNull.Value
            End If

            ' The rate follows the same bracket rule as the retirement date. Trim makes a box
            ' holding only spaces count as empty, which stores DBNull.
            If Not txtZinsFuss.Text.StartsWith("(") AndAlso txtZinsFuss.Text.Trim <> "" Then
                ' A non-numeric rate shows a message. ZinsATZ keeps its old value and the
                ' save returns False.
                If IsNumeric(txtZinsFuss.Text) = False Then
                    MsgBox("Zahl erwartet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    txtZinsFuss.Focus()
                    Return False
                Else
                    drPerson("ZinsATZ") = txtZinsFuss.Text
                End If
            Else
                drPerson("ZinsATZ") = DBNull.Value
            End If

            Return True
        Catch e As Exception
            MsgBox("Fehler beim Speichern der Daten: " & e.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        ' Any exception during saving ends here after its message is shown.
        Return False
    End Function

    ''' <summary>
    ''' Caches a panel only when HPRSettings.berechtigungSpeichern is set. The client and person
    ''' tabs use datenCacheMP, and every other tab uses datenCache2. Any exception is ignored
    ''' without a message.
    ''' </summary>
    Private Sub cacheDaten(pnl As Panel)
        Dim d As Collection
        Try
            If HPRSettings.berechtigungSpeichern Then
                Select Case tabControl1.SelectedTab.Name
                    Case tabMandant.Name, tabPerson.Name
                        d = datenCacheMP
                    Case Else
                        d = datenCache2
                End Select

                PrAllg.cacheDaten(pnl, d)
            End If
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the logic of the Panel overload for HPRGroupBox, so the two must be changed
    ''' together.
    ''' </summary>
    Private Sub cacheDaten(pnl As HPRGroupBox)
        Dim d As Collection
        Try
            If HPRSettings.berechtigungSpeichern Then
                Select Case tabControl1.SelectedTab.Name
                    Case tabMandant.Name, tabPerson.Name
                        d = datenCacheMP
                    Case Else
                        d = datenCache2
                End Select

                PrAllg.cacheDaten(pnl, d)
            End If
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks only when a client name or member number has been entered and isDatenCacheChanged
    ''' reports changes in pnlMandantEdit. When no question is asked, the result stays the enum's
    ''' default value of 0, which is neither Yes, No nor Cancel.
    ''' </summary>
    Private Function askMandantSavingOrCancel() As MsgBoxResult
        Dim msg As String

        If txt_mp_Name.TextLength > 0 Or txt_mp_Mitglied.TextLength > 0 Then
            If isDatenCacheChanged(pnlMandantEdit) Then
                ' The name is preferred in the question, and the member number is used only when
                ' the name box is empty.
                If txt_mp_Name.TextLength > 0 Then
                    msg = "Wollen Sie die Änderungen am Mandanten '" & txt_mp_Name.Text & "' speichern?"
                Else
                    msg = "Wollen Sie die Änderungen am Mandanten '" & txt_mp_Mitglied.Text & "' speichern?"
                End If
                askMandantSavingOrCancel = MsgBox(msg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
                If askMandantSavingOrCancel = MsgBoxResult.Yes Then
                    ' A failed saveMandant turns the user's Yes into Cancel.
                    If saveMandant() = False Then
                        Return MsgBoxResult.Cancel
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns No without asking when saving is disabled in the toolbar, when showRGinterim is set
    ''' or when nothing has changed. Otherwise it returns the user's answer, adjusted by the save
    ''' result.
    ''' </summary>
    Private Function askPersonSavingOrCancel() As MsgBoxResult
        Dim msg As String
        If toolSave.Enabled = False Then
            Return MsgBoxResult.No
        End If
        If showRGinterim Then
            Return MsgBoxResult.No
        End If
        If isPersonChanged() Then
            If txtPersonName.Text.Trim.Length > 0 Then
                msg = "Wollen Sie die Änderungen an der Person '" & txtPersonName.Text & "' speichern?"
            Else
                msg = "Wollen Sie die Änderungen an der Person '" & txtPersonNummer.Text & "' speichern?"
            End If
            askPersonSavingOrCancel = MsgBox(msg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung")
            If askPersonSavingOrCancel = MsgBoxResult.Yes Then
                ' Moving the focus and calling EndEdit commit pending edits in the text box and
                ' the grid. DoEvents lets the resulting events run before savePerson reads the
                ' values.
                txtPersonName.Focus()
                grdKuerzungsFaktor.EndEdit()
                Application.DoEvents()
                ' A failed save is returned as Cancel, a successful one as Yes.
                If savePerson() = False Then
                    Return MsgBoxResult.Cancel
                End If
            End If
        Else
            Return MsgBoxResult.No
        End If

    End Function

    ''' <summary>
    ''' Picks the client to reselect: a selectId above -1 comes first, then a single selected list
    ''' item, otherwise -1. A chosen id is also saved in LetzteMandanten.
    ''' </summary>
    Friend Sub refreshPnlMandant(selectId As Long)
        Dim MID As Integer
        If selectId > -1 Then
            ' CInt throws an OverflowException for ids outside the Integer range.
            MID = CInt(selectId)
            My.Settings.LetzteMandanten = MID
        ElseIf lstMandanten.SelectedItems.Count = 1 Then
            MID = lstMandanten.SelectedItems(0).Tag
            My.Settings.LetzteMandanten = MID
        Else
            MID = -1
        End If


        ' The list is reloaded before the loop, so the id is matched against the fresh items.
        Call frmBestandFunc.mandantenFillLstVw()

        ' With no clients at all, fillPnlMandant receives "-2".
        If lstMandanten.Items.Count = 0 Then
            fillPnlMandant("-2")
        End If

        Dim lvi As ListViewItem
        ' The first item whose Tag equals MID is selected and its person list is filled. When MID
        ' is -1, nothing is selected unless some item carries the tag -1.
        For Each lvi In lstMandanten.Items
            If lvi.Tag = MID Then
                lvi.Selected = True
                personenFillLstVw(False, "", False, False)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when glob_BerechnungsAutomatisierung is set and either this is not an entry client or
    ''' the system parameter AUTOVersion equals "Berechnungs-Automatisierung". No return type is
    ''' declared, so the result is an Object holding a Boolean.
    ''' </summary>
    Private Function isBerechnungsAutomatisierung()
        If glob_BerechnungsAutomatisierung Then
            If glob_ErfassungsClient Then
                If sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung" Then
                    Return True
                End If
            Else
                Return True
            End If
        End If
        Return False
    End Function

End Class
