' Keeps the Mandant edit panel of the inventory form in step with the database and with the user's
' unsaved edits. The cacheDaten overloads store a container's control values in one of two caches,
' chosen by the active tab. The ask methods check for changes and offer a Yes/No/Cancel save
' prompt before the caller moves on. refreshPnlMandant reloads the Mandant list, reselects the
' remembered entry and refills its persons. fillPnlMandant loads one Mandant row, or blank
' defaults for a new one, into the panel. Values shown in parentheses are defaults taken from the
' calculation bases rather than values stored on the Mandant, and the interest fields decide
' whether they can be edited from that convention.
Imports System.Drawing.Text
Imports DynamicDotNetTwain
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports HPR6.ProgressExtensionClass

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Caches the controls of a Panel; the TabPage and GroupBox overloads below do the same, so a
    ''' change to the cache selection rule has to be made in all three.
    ''' </summary>
    Private Sub cacheDaten(ByVal pnl As Panel)

        ' Any exception is swallowed (for example a NullReferenceException when no tab is
        ' selected), so caching never interrupts the user.
        Try
            ' Without save permission nothing is cached.
            If HPRSettings.berechtigungSpeichern Then
                Select Case tbcRG.SelectedTab.Name
                    ' The Mandant and PersonenDaten tabs share datenCacheMP; every other tab
                    ' writes into datenCache2.
                    Case tabMandant.Name, tabPersonenDaten.Name
                        PrAllg.cacheDaten(pnl, datenCacheMP)
                    Case Else
                        PrAllg.cacheDaten(pnl, datenCache2)
                End Select

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same tab-based cache choice as the Panel overload, for a whole TabPage.
    ''' </summary>
    Private Sub cacheDaten(ByVal pnl As TabPage)

        Try
            If HPRSettings.berechtigungSpeichern Then
                Select Case tbcRG.SelectedTab.Name
                    Case tabMandant.Name, tabPersonenDaten.Name
                        PrAllg.cacheDaten(pnl, datenCacheMP)
                    Case Else
                        PrAllg.cacheDaten(pnl, datenCache2)
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same tab-based cache choice as the Panel overload, for a GroupBox.
    ''' </summary>
    Private Sub cacheDaten(ByVal pnl As GroupBox)

        Try
            If HPRSettings.berechtigungSpeichern Then
                Select Case tbcRG.SelectedTab.Name
                    Case tabMandant.Name, tabPersonenDaten.Name
                        PrAllg.cacheDaten(pnl, datenCacheMP)
                    Case Else
                        PrAllg.cacheDaten(pnl, datenCache2)
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks whether edits to the current Mandant should be saved. A failed save becomes Cancel, so
    ''' the caller stays on the Mandant.
    ''' </summary>
    Private Function askMandantSavingOrCancel() As MsgBoxResult

        ' prüfen ob Sichern des aktuellen Mandanten-Datensatzes erforderlich
        If (txt_mp_Name.TextLength > 0 Or txt_mp_Mitglied.TextLength > 0) AndAlso FormHelper.isDatenCacheChanged(pnlMandantEdit) Then

            ' The prompt names the Mandant by its name when one is entered, otherwise by its
            ' member number.
            Dim msg1 As String
            If txt_mp_Name.TextLength > 0 Then
                msg1 = "Wollen Sie die Änderungen am Mandanten '" & txt_mp_Name.Text & "' speichern?"
            Else
                msg1 = "Wollen Sie die Änderungen am Mandanten '" & txt_mp_Mitglied.Text & "' speichern?"
            End If

            ' OkCancel (1) plus AbortRetryIgnore (2) adds up to 3, the YesNoCancel value, so the
            ' user sees Yes, No and Cancel buttons with the question icon.
            askMandantSavingOrCancel = MsgBox(msg1, CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle), "HPR Pensionsrückstellung")
            Select Case askMandantSavingOrCancel
                Case MsgBoxResult.Yes
                    ' sichern

                    If Not saveMandant() Then
                        Return MsgBoxResult.Cancel
                    End If
            End Select
        End If

        ' When nothing was changed or both identifying fields are empty, no prompt is shown and
        ' the function-name variable keeps its default of 0, which equals none of Yes, No or
        ' Cancel.
        Return askMandantSavingOrCancel

    End Function
    ''' <summary>
    ''' Asks whether edits to the current person should be saved. No means the caller can go on
    ''' without saving and Cancel means it should stay.
    ''' </summary>
    Private Function askPersonSavingOrCancel() As MsgBoxResult
        ' prüfen ob Sichern der akuellen Person erforderlich
        If Not toolSave.Enabled Then
            ' With the save button disabled the user cannot save anyway, so No lets the caller go
            ' on.
            Return MsgBoxResult.No
        End If

        ' In interim display mode person edits are never offered for saving.
        If showRGinterim Then
            Return MsgBoxResult.No
        End If

        If isPersonChanged() Then
            Dim msg1 As String
            ' The name is trimmed before checking, so a name of only spaces falls back to the
            ' person number in the prompt.
            If txtPersonName.Text.Trim.Length > 0 Then
                msg1 = "Wollen Sie die Änderungen an der Person '" & txtPersonName.Text & "' speichern?"
            Else
                msg1 = "Wollen Sie die Änderungen an der Person '" & txtPersonNummer.Text & "' speichern?"
            End If

            askPersonSavingOrCancel = MsgBox(msg1, CType(MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, MsgBoxStyle), "HPR Pensionsrückstellung")
            Select Case askPersonSavingOrCancel
                Case MsgBoxResult.Yes
                    ' sichern
                    txtPersonName.Focus()
                    ' Focus moves away, the grid edit ends and pending messages are pumped, so a
                    ' value still being typed into a field or the reduction-factor grid is
                    ' committed before savePerson reads it.
                    grdKuerzungsFaktor.EndEdit()
                    Application.DoEvents()

                    ' A failed save is returned as Cancel, a successful one as Yes.
                    If savePerson() = False Then
                        Return MsgBoxResult.Cancel
                    End If
            End Select

            Return askPersonSavingOrCancel
        Else
            Return MsgBoxResult.No
        End If
    End Function

    ''' <summary>
    ''' Reloads the Mandant list and reselects one entry. An explicit selectId wins; otherwise the
    ''' single selected item is kept. The chosen id is stored in My.Settings.LetzteMandanten.
    ''' </summary>
    Friend Sub refreshPnlMandant(ByVal selectId As Long)

        Dim letzterMandant As Integer

        ' CInt throws an OverflowException for a selectId beyond Integer range.
        If selectId > -1 Then
            letzterMandant = CInt(selectId)
            My.Settings.LetzteMandanten = CStr(letzterMandant)
        Else
            ' With no selection or a multi-selection, -1 is used and the choice is not written to
            ' the settings.
            If lstMandanten.SelectedItems.Count = 1 Then
                letzterMandant = CInt(lstMandanten.SelectedItems(0).Tag)
                My.Settings.LetzteMandanten = CStr(letzterMandant)
            Else
                letzterMandant = -1
            End If

        End If

        ' The list is rebuilt before reselecting, so selection is restored by comparing tags, not
        ' by keeping item references.
        frmBestandFunc.mandantenFillLstVw()
        If lstMandanten.Items.Count = 0 Then
            ' "-2" is non-empty, so fillPnlMandant takes its load branch but skips switching to
            ' the Mandant tab.
            fillPnlMandant("-2")


        End If


        For Each itm As ListViewItem In lstMandanten.Items
            ' The Tag is an Object, so this is a late-bound comparison with the integer id; only
            ' the first match is selected.
            If itm.Tag = letzterMandant Then

                itm.Selected = True
                ' The persons list is filled only when a matching Mandant was found and selected.
                personenFillLstVw(False, "", False, False)
                Exit For
            End If
        Next

        ' Keeps the restored selection visible even when the list does not have focus.
        lstMandanten.HideSelection = False

    End Sub

    ''' <summary>
    ''' Fills the Mandant panel. An empty id prepares a new Mandant with inherited defaults, and any
    ''' other id loads that Mandant row. The result is always True, because every exception is
    ''' caught inside.
    ''' </summary>
    Private Function fillPnlMandant(ByVal id As String) As Boolean

        Dim rst As DataRow = Nothing

        ' Static local, so the schema-based field lengths are read only once for each form
        ' instance.
        Static init As Boolean = True

        Dim cache As New cache

        Try

            Try
                ' Check, ob es eine Mandanten.Id oder eine Pensionskassen.Id ist
                ' Wird bei einer neuen Pensionskasse übergeben

                If IsNumeric(id) AndAlso CDbl(id) > -1 Then
                    ' id wurde aus einer Pensionskasse übergeben
                    strBewertung.Text = cache.getAktVorlageMandant(CLng(id))
                Else
                    ' Empty, non-numeric or negative ids, such as "" for a new Mandant or "-2",
                    ' use the global template. A failed lookup falls back to it as well.
                    strBewertung.Text = HPRSettings.getAktVorlage()
                End If
            Catch ex As Exception
                strBewertung.Text = HPRSettings.getAktVorlage()
            End Try

            ' The evaluation method is switched for the duration of this fill and set back by
            ' resetBewertungsverfahren in the Finally block.
            Try
                ' Laden der Default-Rechengrundlagen
                rechengrundlagen.setBewertungsverfahren(strBewertung.Text)
            Catch ex As Exception
                MsgBox("Fehler in Zeile 5361: " & ex.Message & vbCrLf & ex.StackTrace, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "HPR Pensionsrückstellung")
            End Try

            ' Kasten für den Startknopf des Assistenten ausblenden
            PrAllg.show_msg("", Nothing, True, MsgBoxStyle.Exclamation)

            Try
                If init Then
                    ' The condition 1=2 returns no rows, only the table schema, which is all
                    ' GetFieldLengthFromSchema needs.
                    Dim ds As New clsMultiDS("select * from Mandant where 1=2", "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)
                    Dim dt As System.Data.DataTable = ds.DataTable("Mandant")
                    txt_mp_Mitglied.MaxLength = General.GetFieldLengthFromSchema(dt, ds, "Mitglied", True)
                    txt_mp_OrgEinh.MaxLength = General.GetFieldLengthFromSchema(dt, ds, "Orgeinheit", True)
                    txt_mp_Name.MaxLength = General.GetFieldLengthFromSchema(dt, ds, "Mandantname", True)
                    txt_mp_Plz.MaxLength = General.GetFieldLengthFromSchema(dt, ds, "MandantPlz", True)
                    txt_mp_Ort.MaxLength = General.GetFieldLengthFromSchema(dt, ds, "MandantOrt", True)
                    txt_mp_Strasse.MaxLength = General.GetFieldLengthFromSchema(dt, ds, "MandantStrasse", True)

                    ' The report-text field is limited to two characters regardless of the schema.
                    txt_mp_Gutachten.MaxLength = 2
                    ' init is cleared only after every length is set, so a failure above leaves it
                    ' True and the schema is read again on the next call.
                    init = False
                    ds = Nothing
                End If

            Catch ex As Exception
            End Try

            ' The cursor is set back to the default in the Finally block on every path.
            Me.Cursor = Cursors.WaitCursor

            Try

                ' The flag is raised only around this tab switch and lowered right after it, so
                ' the switch made here is allowed while other deselects are not affected.
                alllowTabControlDeselect = True
                If GlobalVars.option_eakte And grdEakte.Visible Then
                    grdEakte.Visible = False
                End If
                ' For "-2" the current tab stays selected.
                If id <> "-2" Then tbcRG.SelectTab(Me.tabMandant)
            Catch ex As Exception
                MsgBox("Fehler in Zeile 5409: " & ex.Message & vbCrLf & ex.StackTrace, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "HPR Pensionsrückstellung")

            End Try
            alllowTabControlDeselect = False
            ' Pumps pending messages so the tab switch is painted before the panel is filled.
            Application.DoEvents()

            Try
                ' An empty id prepares the panel for a new Mandant.
                If id.Length = 0 Then

                    ' Schriftfarben auf einheitliche Farbe
                    For Each ctl As Control In Panel5.Controls
                        ' Each control gets its own Try, so one control that rejects the colour
                        ' does not stop the rest.
                        Try
                            ctl.ForeColor = lblMandantHinweis.ForeColor
                        Catch ex As Exception

                        End Try
                    Next

                    lblMandantBearbeitenHeader.Text = PrAllg.beschriftungMandant & " hinzufügen"
                    txt_mp_MandantId.Text = ""
                    txt_mp_Mitglied.Text = ""
                    txt_mp_OrgEinh.Text = ""
                    txt_mp_Name.Text = ""
                    txt_mp_Plz.Text = ""
                    txt_mp_Ort.Text = ""
                    txt_mp_Strasse.Text = ""
                    cmb_mp_BilMon.Text = ""
                    chkMandantArchiviert.Checked = False

                    ' The civil-servant fields are filled only when that module is active;
                    ' otherwise they keep their previous text.
                    If GlobalVars.glob_beamt Then
                        Me.cmb_mp_BundesLand.Text = "(" & HPRSettings.korrigiereSachsen(rechengrundlagen.getDrRGa("BundesLand", "Bund")) & ")"
                        txtMandantHRWert.Text = "(" & rechengrundlagen.getSettetRG("HrWert", 60) & ")"
                        txtMandantAnrechGesRenteProz.Text = "(" & rechengrundlagen.getSettetRG("AnrSVProzent", 100) & ")"
                    End If

                    txt_mp_Gutachten.Text = ""
                    txtMandantRenteAb.Text = "(" & rechengrundlagen.getSettetRG("RenteAb", 65) & ")"
                    txtMandantWaisenEA.Text = "(" & rechengrundlagen.getSettetRG("WaisenEndAlter", 27) & ")"

                    ' The template's interest basis decides between the fixed EStG rates and the
                    ' template's own rates. The German comma decimal "5,5" is kept as display
                    ' text.
                    Dim zinsgrundlage As String = rechengrundlagen.getSettetRG("ZinsGrundlage", "EStG")

                    If zinsgrundlage = "EStG" Then
                        cmbMandantZins.Text = ""
                        txtMandantZinsVers.Text = "(6)"
                        txtMandantZinsBH.Text = "(5,5)"
                        txtMandantZinsATZ.Text = "(5,5)"
                        txtMandantAnzRen.Text = ""
                    Else
                        cmbMandantZins.Text = "(" & zinsgrundlage & ")"
                        txtMandantZinsVers.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsVers", "6") & ")"
                        txtMandantZinsBH.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsBH", "5,5") & ")"
                        txtMandantZinsATZ.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsATZ", "5,5") & ")"
                        txtMandantAnzRen.Text = "(" & rechengrundlagen.getSettetRG("AnzZahlungen", 13) & ")" 'Jahresfaktors
                    End If

                    txtMandantHinweis.Text = ""
                    cmbMandantFinBeg.Text = ""
                    cmbMandantBewertungsverfahren.Text = ""


                    ' Focus goes to the member number first, the field used to name a Mandant when
                    ' no name is entered.
                    txt_mp_Mitglied.Focus()
                    pnlMandantEdit.Enabled = True

                Else ' Läd die Daten des akt. Mandanten

                    Try
                        ' CLng turns the id into a number, so a non-numeric id throws and is
                        ' reported by the catch below.
                        Dim sql As String = "select * from Mandant where id = " & CLng(id).ToString()
                        Dim ds As New clsMultiDS(sql, "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)
                        Dim dt As System.Data.DataTable = ds.DataTable("Mandant")
                        ' Only exactly one matching row fills the panel; otherwise the fields keep
                        ' their previous text and rst stays Nothing.
                        If dt.Rows.Count = 1 Then
                            rst = dt.Rows(0)
                            ' handle_sperre decides from the Mandant id whether the panel can be
                            ' edited.
                            pnlMandantEdit.Enabled = handle_sperre(CLng(rst("id")), -1)

                            txt_mp_Mitglied.Text = rst("Mitglied").ToString

                            txt_mp_MandantId.Text = rst("Id").ToString

                            ' Concatenating with "" turns a DBNull column into an empty string
                            ' instead of throwing.
                            txt_mp_OrgEinh.Text = rst("Orgeinheit") & ""
                            txt_mp_Name.Text = rst("Mandantname") & ""
                            txt_mp_Plz.Text = rst("MandantPlz") & ""
                            txt_mp_Ort.Text = rst("MandantOrt") & ""
                            txt_mp_Strasse.Text = rst("MandantStrasse") & ""
                            chkMandantArchiviert.Checked = CType(rst("archiviert"), Boolean)

                            ' The loaded care type and person group are also kept in mVersArt and
                            ' mPersGruppe, outside the controls.
                            mVersArt = rst("versorgungsart") & ""
                            mPersGruppe = rst("personengruppe") & ""
                            cmbMandantVersorgungsart.Text = mVersArt
                            cmbMandantPersonengruppe.Text = mPersGruppe

                            txt_mp_Gutachten.Text = rst("textnr") & ""

                            Dim tmp As String
                            tmp = txt_mp_Mitglied.Text
                            If txt_mp_Name.TextLength > 0 Then
                                tmp &= " [" & txt_mp_Name.Text & "]"
                            End If
                            ' Example: Mitglied "100" with name "Nord" gives the header "<label>
                            ' 100 [Nord] bearbeiten"; without a name the brackets are left out.
                            lblMandantBearbeitenHeader.Text = PrAllg.beschriftungMandant & " " & tmp & " bearbeiten"

                            If GlobalVars.glob_beamt Then

                                ' Each civil-servant value comes from the row when set, otherwise
                                ' the template default is shown in parentheses.
                                If Not IsDBNull(rst("Bundesland")) Then
                                    Me.cmb_mp_BundesLand.Text = HPRSettings.korrigiereSachsen(rst("Bundesland"))
                                Else
                                    Me.cmb_mp_BundesLand.Text = "(" & HPRSettings.korrigiereSachsen(rechengrundlagen.getDrRGa("BundesLand", "Bund")) & ")"
                                End If
                                If Not IsDBNull(rst("AnrSVProzent")) Then
                                    Me.txtMandantAnrechGesRenteProz.Text = rst("AnrSVProzent").ToString
                                Else
                                    Me.txtMandantAnrechGesRenteProz.Text = "(" & rechengrundlagen.getSettetRG("AnrSVProzent", 100) & ")"
                                End If
                                If Not IsDBNull(rst("HrWert")) Then
                                    Me.txtMandantHRWert.Text = rst("HrWert").ToString
                                Else
                                    Me.txtMandantHRWert.Text = "(" & rechengrundlagen.getSettetRG("HrWert", 60) & ")"
                                End If

                            End If

                            ' Has its own Try, so a missing or unreadable evaluation-method column
                            ' leaves the rest of the load unaffected.
                            Try
                                cmbMandantBewertungsverfahren.Text = rst("bewertungsverfahren") & ""
                            Catch ex As Exception

                            End Try


                            If Not IsDBNull(rst("RenteAb")) Then
                                txtMandantRenteAb.Text = rst("RenteAb").ToString
                            Else
                                txtMandantRenteAb.Text = "(" & rechengrundlagen.getSettetRG("RenteAb", 65) & ")"
                            End If

                            If Not IsDBNull(rst("WaisenEndAlter")) Then
                                txtMandantWaisenEA.Text = rst("WaisenEndAlter").ToString
                            Else
                                txtMandantWaisenEA.Text = "(" & rechengrundlagen.getSettetRG("WaisenEndAlter", 27) & ")"
                            End If

                            ' "" & turns DBNull into "", so a null interest basis takes the
                            ' template branch below.
                            If "" & rst("ZinsGrundLage") <> "" Then


                                ' Both spellings of the EStG basis are shown as "EStG Zinssätze"
                                ' with the fixed rates 6 / 5,5 / 5,5.
                                If rst("ZinsGrundLage") = "EStG" Or rst("ZinsGrundLage") = "EStG Zinssätze" Then
                                    cmbMandantZins.Text = "EStG Zinssätze"
                                    txtMandantZinsVers.Text = "(6)"
                                    txtMandantZinsBH.Text = "(5,5)"
                                    txtMandantZinsATZ.Text = "(5,5)"
                                Else
                                    cmbMandantZins.Text = rst("ZinsGrundLage").ToString
                                    txtMandantZinsVers.Text = rst("RechnungsZins").ToString
                                    txtMandantZinsBH.Text = rst("RechnungsZinsBH").ToString
                                    txtMandantZinsATZ.Text = rst("RechnungsZinsATZ").ToString
                                End If

                            Else

                                Dim zinsgrundlage As String = rechengrundlagen.getSettetRG("ZinsGrundlage", "EStG")
                                ' The combo shows "(Rechengrundlagen)", which starts with "(", so
                                ' the rate fields are disabled further down.
                                cmbMandantZins.Text = "(Rechengrundlagen)"
                                If zinsgrundlage = "EStG" Then
                                    txtMandantZinsVers.Text = "(6)"
                                    txtMandantZinsBH.Text = "(5,5)"
                                    txtMandantZinsATZ.Text = "(5,5)"
                                    txtMandantAnzRen.Text = ""
                                Else
                                    ' An empty template rate falls back to the fixed default, so
                                    ' the field never shows just "()".
                                    If rechengrundlagen.getSettetRG("RechnungsZinsVers", "6") = "" Then
                                        txtMandantZinsVers.Text = "(6)"
                                    Else
                                        txtMandantZinsVers.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsVers", "6") & ")"
                                    End If
                                    If rechengrundlagen.getSettetRG("RechnungsZinsBH", "5,5") = "" Then
                                        txtMandantZinsBH.Text = "(5,5)"
                                    Else
                                        txtMandantZinsBH.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsBH", "5,5") & ")"
                                    End If
                                    If rechengrundlagen.getSettetRG("RechnungsZinsATZ", "5,5") = "" Then
                                        txtMandantZinsATZ.Text = "(5,5)"
                                    Else
                                        txtMandantZinsATZ.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsATZ", "5,5") & ")"
                                    End If
                                End If
                            End If


                            ' Rates are editable only for a custom interest basis; EStG and
                            ' inherited values in parentheses stay read-only.
                            If cmbMandantZins.Text = "EStG Zinssätze" Or cmbMandantZins.Text.StartsWith("(") Then
                                txtMandantZinsATZ.Enabled = False
                                txtMandantZinsBH.Enabled = False
                                txtMandantZinsVers.Enabled = False
                            Else
                                ' With a custom basis, each rate field is enabled only when its
                                ' module is licensed. The pension rate is disabled in ATZ-only and
                                ' anniversary-only installations.
                                txtMandantZinsATZ.Enabled = GlobalVars.glob_atz
                                txtMandantZinsBH.Enabled = GlobalVars.glob_beih
                                txtMandantZinsVers.Enabled = Not GlobalVars.glob_NurAtz And Not GlobalVars.glob_NurJubi
                            End If
                            If Not IsDBNull(rst("AnzZahlungen")) Then
                                txtMandantAnzRen.Text = rst("AnzZahlungen").ToString
                            Else
                                txtMandantAnzRen.Text = "(" & rechengrundlagen.getSettetRG("AnzZahlungen", 13) & ")" 'Jahresfaktors
                            End If

                            txtMandantHinweis.Text = rst("hinweis") & ""

                            ' Prefixing "0" turns DBNull into "0". The string is then compared as
                            ' a number: BilMon 12 gives "012", which is 12 > 0 and shows that
                            ' month's text, while null gives "0" and takes the template default.
                            If "0" & rst("BilMon") > 0 Then
                                cmb_mp_BilMon.Text = PrConst.monText(rst("BilMon"))
                            Else
                                ' A numeric template value is shown as a month name and any other
                                ' text as it is, both in parentheses.
                                Dim valTmp As String = rechengrundlagen.getSettetRG("BilMon", 12)
                                If IsNumeric(valTmp) Then
                                    cmb_mp_BilMon.Text = "(" & PrConst.monText(CInt(valTmp)) & ")"
                                Else
                                    cmb_mp_BilMon.Text = "(" & valTmp.ToString & ")"
                                End If

                            End If

                        End If

                        ' rst is Nothing when the row was not found or for a new Mandant, so the
                        ' financing start is cleared.
                        If rst IsNot Nothing Then
                            cmbMandantFinBeg.Text = rst("finbeg") & ""
                        Else
                            cmbMandantFinBeg.Text = ""

                        End If
                    Catch ex As Exception
                        MsgBox("Fehler in Zeile 3572: " & ex.Message & vbCrLf & ex.StackTrace, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "HPR Pensionsrückstellung")

                    End Try

                End If

            Catch ex As Exception

                MsgBox("Fehler in Zeile 5137: " & ex.Message & vbCrLf & ex.StackTrace, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "HPR Pensionsrückstellung")

            End Try
            '-----------------------------------
            ' Caching der Mandantendaten
            '-----------------------------------

            Try

                ' Change tracking starts only when the Mandant tab is actually showing, which is
                ' not the case after a "-2" call made from another tab.
                If tbcRG.SelectedTab.Name = tabMandant.Name Then
                    lookForCachingDaten()
                End If

            Catch ex As Exception

            End Try

            Try

                ' Permissions are applied after filling, so they can override the Enabled states
                ' set above.
                setBerechtigungen()

            Catch ex As Exception

            End Try

            Try
                ' Both result grids get their headers from the same row, which may be Nothing.
                frmBestandFunc.grdErgebnis_head(rst, grdErgebnis)
                frmBestandFunc.grdErgebnis_head(rst, grdErgebnisKurz)

            Catch ex As Exception
                MsgBox("Fehler in Zeile 5689: " & ex.Message & vbCrLf & ex.StackTrace, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "HPR Pensionsrückstellung")
            End Try

        Catch ex As Exception
            MsgBox("Fehler in Zeile 5646: " & ex.Message & vbCrLf & ex.StackTrace, CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "HPR Pensionsrückstellung")
        Finally
            ' The shared connection is closed whatever happened above, and the evaluation method
            ' is reset to undo the switch made at the start.
            If Not GlobalVars.hpr5Conn.isClosed Then GlobalVars.hpr5Conn.CloseConn()
            rechengrundlagen.resetBewertungsverfahren()
            Me.Cursor = Cursors.Default
        End Try

        ' Always True: every exception is caught and reported inside.
        Return True
    End Function
    ''' <summary>
    ''' Opens an empty Mandant panel with inherited defaults for creating a new Mandant.
    ''' </summary>
    Private Sub ctxMandantNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantNeu.Click

        fillPnlMandant("")
    End Sub

End Class
