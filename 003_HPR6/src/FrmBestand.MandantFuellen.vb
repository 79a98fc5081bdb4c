' Fills the Mandant detail panel of the form, writes edited person data back to the loaded person
' dataset, and passes the aid amounts to the aid panel. fillPnlMandant blanks the panel when the
' id is empty and otherwise loads one Mandant row by numeric id. Stored values appear as they are;
' missing ones are filled from rechengrundlagen and wrapped in parentheses. The evaluation
' procedure is set on rechengrundlagen before any default is read and reset in Finally, and the
' shared hpr5Conn is closed there too. personSaveChanges returns an empty string on success or an
' error text, and fetchBeihilfe reads its inputs from the form's person controls.
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private WithEvents cmbMandantBewertungsverfahren As System.Windows.Forms.ComboBox
    Private WithEvents cmbMandantFinBeg As System.Windows.Forms.ComboBox
    Private WithEvents cmbMandantZins As System.Windows.Forms.ComboBox
    Private WithEvents txtMandantRenteAb As System.Windows.Forms.TextBox
    Private WithEvents txt_mp_OrgEinh As System.Windows.Forms.TextBox
    Private WithEvents lblMandantBearbeitenHeader As System.Windows.Forms.Label
    Private WithEvents txtMandantHinweis As System.Windows.Forms.TextBox
    Private WithEvents txt_mp_Strasse As System.Windows.Forms.TextBox
    Private WithEvents txt_mp_Ort As System.Windows.Forms.TextBox
    Private WithEvents txt_mp_Plz As System.Windows.Forms.TextBox
    Private WithEvents lblMandantHinweis As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds "Verfahren: " followed by the procedure name; fillPnlMandant strips that prefix again
    ''' to tell rechengrundlagen which procedure to use.
    ''' </summary>
    Private WithEvents strBewertung As System.Windows.Forms.ToolStripLabel

    ''' <summary>
    ''' An empty id opens a new Mandant, "-2" loads without switching to the Mandant tab, and a
    ''' numeric id loads that row. The result is always True; errors are shown in message boxes and
    ''' are not returned.
    ''' </summary>
    Private Function fillPnlMandant(ByVal id As String) As Boolean
        '1. Pnl Mandant (für Details im tabMandant)
        Dim oRow As DataRow = Nothing
        Dim cache As New cache
        Dim mandantNrStr As String
        Dim mZinsGrundlage As String

        ' Static, so it keeps its value between calls on this form instance. It becomes False only
        ' after the schema lengths were applied, so the schema query runs once; if that block
        ' throws earlier, the next call tries again.
        Static flag As Boolean = True

        Try
            Dim altVerf As Boolean
            Try
                ' True when automation is on and either this is not a capture client, or it is one
                ' whose AUTOVersion system parameter equals the automation text. And/Or do not
                ' short-circuit, so getSysPar is always called. Example: automation on and not a
                ' capture client gives True, which hides the address, hint, group and archive
                ' controls.
                altVerf = (GlobalVars.glob_BerechnungsAutomatisierung And GlobalVars.glob_ErfassungsClient And sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung") Or (GlobalVars.glob_BerechnungsAutomatisierung And Not GlobalVars.glob_ErfassungsClient)

                txt_mp_Ort.Visible = Not altVerf
                txt_mp_Plz.Visible = Not altVerf
                lblPlzOrt.Visible = Not altVerf
                txt_mp_Strasse.Visible = Not altVerf
                lblStrasse.Visible = Not altVerf
                txt_mp_Gutachten.Visible = Not altVerf
                txtMandantHinweis.Visible = Not altVerf
                lblMandantHinweis.Visible = Not altVerf
                cmbMandantVersorgungsart.Visible = Not altVerf
                cmbMandantPersonengruppe.Visible = Not altVerf
                Label187.Visible = Not altVerf
                chkMandantArchiviert.Visible = Not altVerf
            Catch ex As Exception
            End Try

            Try
                ' A numeric id above -1 takes the procedure of that Mandant from the cache. "-2",
                ' an empty or non-numeric id, or any exception falls back to the global template.
                ' Example: "" fails IsNumeric, and "-2" is numeric but not above -1, so both show
                ' the global procedure.
                If IsNumeric(id) Then
                    If id > -1 Then
                        strBewertung.Text = "Verfahren: " & cache.getAktVorlageMandant(id)
                    Else
                        strBewertung.Text = "Verfahren: " & HPRSettings.getAktVorlage()
                    End If
                Else
                    strBewertung.Text = "Verfahren: " & HPRSettings.getAktVorlage()
                End If
            Catch ex As Exception
                strBewertung.Text = "Verfahren: " & HPRSettings.getAktVorlage()
            End Try

            Try
                ' Every getSettetRG/getDrRGa call below depends on this procedure being set; the
                ' Finally block resets it.
                rechengrundlagen.setBewertungsverfahren(strBewertung.Text.Replace("Verfahren: ", ""))
            Catch ex As Exception
                MsgBox("Fehler in Zeile 5361: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            End Try

            show_msg("", Nothing, True, MsgBoxStyle.Exclamation)
            Try
                If flag Then
                    ' The condition 1=2 returns no rows but does return the table schema, so the
                    ' column widths can be read and used as MaxLength without loading data.
                    Dim mdsMandant = New clsMultiDS("select * from Mandant where 1=2", "Mandant", hpr5Conn, False, Nothing, True)
                    Dim dtMandant = mdsMandant.get_DataTable("Mandant")
                    txt_mp_Mitglied.MaxLength = GetFieldLengthFromSchema(dtMandant, mdsMandant, "Mitglied", True)
                    txt_mp_OrgEinh.MaxLength = GetFieldLengthFromSchema(dtMandant, mdsMandant, "Orgeinheit", True)
                    txt_mp_Name.MaxLength = GetFieldLengthFromSchema(dtMandant, mdsMandant, "Mandantname", True)
                    txt_mp_Plz.MaxLength = GetFieldLengthFromSchema(dtMandant, mdsMandant, "MandantPlz", True)
                    txt_mp_Ort.MaxLength = GetFieldLengthFromSchema(dtMandant, mdsMandant, "MandantOrt", True)
                    txt_mp_Strasse.MaxLength = GetFieldLengthFromSchema(dtMandant, mdsMandant, "MandantStrasse", True)
                    ' Gutachten is capped at two characters here instead of taking its width from
                    ' the schema.
                    txt_mp_Gutachten.MaxLength = 2
                    flag = False
                    mdsMandant = Nothing
                End If
            Catch ex As Exception
            End Try
            Cursor = Cursors.WaitCursor

            Try
                ' The flag is raised only around the programmatic tab switch and lowered straight
                ' after it, whether or not the switch threw.
                alllowTabControlDeselect = True

                ' Die TabPage EAkte immer verschwinden lassen. Die Daten sind neu zu laden
                If option_eakte And grdEakte.Visible Then
                    grdEakte.Visible = False
                End If

                ' "-2" leaves the current tab selected.
                If id <> "-2" Then
                    tabControl1.SelectTab(tabMandant)
                End If


            Catch ex As Exception
                MsgBox("Fehler in Zeile 5409: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            End Try
            alllowTabControlDeselect = False

            ' Lets the form process pending messages, such as repainting after the tab switch,
            ' before the fields are filled.
            Application.DoEvents()
            Try
                ' An empty id means a new Mandant: every field is cleared, and default values are
                ' shown in parentheses.
                If id.Length = 0 Then
                    'Neuer Mandant
                    For Each oControl As Control In Panel5.Controls
                        Try
                            ' Resets each control in Panel5 to the hint label's colour, so no
                            ' colouring from a previously shown Mandant remains.
                            oControl.ForeColor = lblMandantHinweis.ForeColor
                        Catch ex As Exception

                        End Try
                    Next
                    lblMandantBearbeitenHeader.Text = beschriftungMandant & " hinzufügen"
                    txt_mp_MandantId.Text = ""

                    txt_mp_Mitglied.Text = ""
                    txt_mp_OrgEinh.Text = ""
                    txt_mp_Name.Text = ""
                    txt_mp_Plz.Text = ""
                    txt_mp_Ort.Text = ""
                    txt_mp_Strasse.Text = ""
                    cmb_mp_BilMon.Text = ""

                    chkMandantArchiviert.Checked = False

                    ' Text in parentheses marks a value from rechengrundlagen rather than one
                    ' stored for this Mandant. Example: with no other setting, HrWert shows "(60)"
                    ' using 60 as the fallback argument.
                    If glob_beamt Then
                        cmb_mp_BundesLand.Text = "(" & korrigiereSachsen(rechengrundlagen.getDrRGa("BundesLand", "Bund")) & ")"
                        txtMandantHRWert.Text = "(" & rechengrundlagen.getSettetRG("HrWert", 60) & ")"
                        txtMandantAnrechGesRenteProz.Text = "(" & rechengrundlagen.getSettetRG("AnrSVProzent", 100) & ")"
                    End If

                    txt_mp_Gutachten.Text = ""

                    txtMandantRenteAb.Text = "(" & rechengrundlagen.getSettetRG("RenteAb", 65) & ")"
                    txtMandantWaisenEA.Text = "(" & rechengrundlagen.getSettetRG("WaisenEndAlter", 27) & ")"
                    mZinsGrundlage = rechengrundlagen.getSettetRG("ZinsGrundlage", "EStG")
                    ' Under the EStG basis the combo stays empty and the rate fields show the
                    ' fixed texts "(6)" and "(5,5)". Any other basis is shown in parentheses
                    ' together with its rates and payment count from rechengrundlagen.
                    If mZinsGrundlage = "EStG" Then
                        cmbMandantZins.Text = ""

                        txtMandantZinsVers.Text = "(6)"
                        txtMandantZinsBH.Text = "(5,5)"
                        txtMandantZinsATZ.Text = "(5,5)"
                        txtMandantAnzRen.Text = ""
                    Else
                        cmbMandantZins.Text = "(" & mZinsGrundlage & ")"
                        txtMandantZinsVers.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsVers", "6") & ")"

                        txtMandantZinsBH.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsBH", "5,5") & ")"

                        txtMandantZinsATZ.Text = "(" & rechengrundlagen.getSettetRG("RechnungsZinsATZ", "5,5") & ")"
                        txtMandantAnzRen.Text = "(" & rechengrundlagen.getSettetRG("AnzZahlungen", 13) & ")"
                    End If

                    txtMandantHinweis.Text = ""
                    cmbMandantFinBeg.Text = ""
                    cmbMandantBewertungsverfahren.Text = ""

                    txt_mp_Mitglied.Focus()

                    pnlMandantEdit.Enabled = True
                Else
                    ' bestehenden Mandant bearbeiten
                    Try
                        Dim strSql As String
                        ' CLng throws on non-numeric text, and that case ends in the inner Catch
                        ' with a message box.
                        strSql = "select * from Mandant where id = " & CLng(id)

                        Dim mdsMandant = New clsMultiDS(strSql, "Mandant", hpr5Conn, False, Nothing, True)
                        Dim dtMandant = mdsMandant.get_DataTable("Mandant")
                        ' Only exactly one matching row fills the panel. Otherwise oRow stays
                        ' Nothing, the fields keep their earlier contents, FinBeg is cleared and
                        ' the grid header gets Nothing.
                        If dtMandant.Rows.Count = 1 Then
                            oRow = dtMandant.Rows(0)
                            ' The edit panel is enabled only if handle_sperre returns True for
                            ' this row id.
                            pnlMandantEdit.Enabled = handle_sperre(oRow("id"), -1)
                            txt_mp_Mitglied.Text = oRow("Mitglied").ToString
                            txt_mp_MandantId.Text = oRow("Id").ToString


                            ' Concatenating "" turns a DBNull column into an empty string instead
                            ' of throwing.
                            txt_mp_OrgEinh.Text = oRow("Orgeinheit") & ""
                            txt_mp_Name.Text = oRow("Mandantname") & ""
                            txt_mp_Plz.Text = oRow("MandantPlz") & ""
                            txt_mp_Ort.Text = oRow("MandantOrt") & ""
                            txt_mp_Strasse.Text = oRow("MandantStrasse") & ""
                            ' Assigned without a null check, so a DBNull here throws and skips the
                            ' rest of this row into the inner Catch.
                            chkMandantArchiviert.Checked = oRow("archiviert")
                            mVersArt = oRow("versorgungsart") & ""
                            mPersGruppe = oRow("personengruppe") & ""
                            cmbMandantVersorgungsart.Text = mVersArt
                            cmbMandantPersonengruppe.Text = mPersGruppe

                            txt_mp_Gutachten.Text = oRow("textnr") & ""

                            ' Example: Mitglied "1001" with name "Muster" gives the header "… 1001
                            ' [Muster] bearbeiten"; without a name only "1001" is shown.
                            mandantNrStr = txt_mp_Mitglied.Text
                            If txt_mp_Name.TextLength > 0 Then
                                mandantNrStr &= " [" & txt_mp_Name.Text & "]"
                            End If
                            lblMandantBearbeitenHeader.Text = beschriftungMandant & " " & mandantNrStr & " bearbeiten"

                            If glob_beamt Then
                                ' For civil-servant data each stored value is shown plain, and a
                                ' null column falls back to the rechengrundlagen default in
                                ' parentheses.
                                If Not IsDBNull(oRow("Bundesland")) Then
                                    cmb_mp_BundesLand.Text = korrigiereSachsen(oRow("Bundesland"))
                                Else
                                    cmb_mp_BundesLand.Text = "(" & korrigiereSachsen(rechengrundlagen.getDrRGa("BundesLand", "Bund")) & ")"
                                End If
                                If Not IsDBNull(oRow("AnrSVProzent")) Then
                                    txtMandantAnrechGesRenteProz.Text = oRow("AnrSVProzent").ToString
                                Else
                                    txtMandantAnrechGesRenteProz.Text = "(" & rechengrundlagen.getSettetRG("AnrSVProzent", 100) & ")"
                                End If
                                If Not IsDBNull(oRow("HrWert")) Then
                                    txtMandantHRWert.Text = oRow("HrWert").ToString
                                Else
                                    txtMandantHRWert.Text = "(" & rechengrundlagen.getSettetRG("HrWert", 60) & ")"
                                End If

                            End If

                            ' A failure here is swallowed so the remaining fields still load.
                            Try
                                cmbMandantBewertungsverfahren.Text = oRow("bewertungsverfahren") & ""
                            Catch ex As Exception
                            End Try


                            If Not IsDBNull(oRow("RenteAb")) Then
                                txtMandantRenteAb.Text = oRow("RenteAb").ToString
                            Else
                                txtMandantRenteAb.Text = "(" & rechengrundlagen.getSettetRG("RenteAb", 65) & ")"
                            End If
                            If Not IsDBNull(oRow("WaisenEndAlter")) Then
                                txtMandantWaisenEA.Text = oRow("WaisenEndAlter").ToString
                            Else
                                txtMandantWaisenEA.Text = "(" & rechengrundlagen.getSettetRG("WaisenEndAlter", 27) & ")"
                            End If
                            ' A stored "EStG" or "EStG Zinssätze" is shown as "EStG Zinssätze"
                            ' with the fixed rates. Any other stored basis shows its own stored
                            ' rates. An empty basis shows "(Rechengrundlagen)" with the defaults.
                            If ("" & oRow("ZinsGrundLage")) <> "" Then
                                If oRow("ZinsGrundLage") = "EStG" Or oRow("ZinsGrundLage") = "EStG Zinssätze" Then
                                    cmbMandantZins.Text = "EStG Zinssätze"
                                    txtMandantZinsVers.Text = "(6)"
                                    txtMandantZinsBH.Text = "(5,5)"
                                    txtMandantZinsATZ.Text = "(5,5)"
                                Else
                                    cmbMandantZins.Text = oRow("ZinsGrundLage").ToString
                                    txtMandantZinsVers.Text = oRow("RechnungsZins").ToString
                                    txtMandantZinsBH.Text = oRow("RechnungsZinsBH").ToString
                                    txtMandantZinsATZ.Text = oRow("RechnungsZinsATZ").ToString
                                End If
                            Else
                                mZinsGrundlage = rechengrundlagen.getSettetRG("ZinsGrundlage", "EStG")
                                cmbMandantZins.Text = "(Rechengrundlagen)"
                                If mZinsGrundlage = "EStG" Then
                                    txtMandantZinsVers.Text = "(6)"
                                    txtMandantZinsBH.Text = "(5,5)"
                                    txtMandantZinsATZ.Text = "(5,5)"
                                    txtMandantAnzRen.Text = ""
                                Else
                                    ' An empty setting falls back to the fixed text, so the field
                                    ' never shows just "()".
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

                            ' The rate fields are editable only when the Mandant has its own
                            ' non-EStG basis. Example: "(Rechengrundlagen)" starts with "(", so
                            ' all three are disabled. Otherwise ATZ follows glob_atz, BH follows
                            ' glob_beih, and Vers is enabled unless only ATZ or only anniversary
                            ' data is active.
                            If (cmbMandantZins.Text = "EStG Zinssätze") Or cmbMandantZins.Text.StartsWith("(") Then
                                txtMandantZinsATZ.Enabled = False
                                txtMandantZinsBH.Enabled = False
                                txtMandantZinsVers.Enabled = False
                            Else
                                txtMandantZinsATZ.Enabled = glob_atz
                                txtMandantZinsBH.Enabled = glob_beih
                                txtMandantZinsVers.Enabled = Not glob_NurAtz And Not glob_NurJubi
                            End If
                            If Not IsDBNull(oRow("AnzZahlungen")) Then
                                txtMandantAnzRen.Text = oRow("AnzZahlungen").ToString
                            Else
                                txtMandantAnzRen.Text = "(" & rechengrundlagen.getSettetRG("AnzZahlungen", 13) & ")"
                            End If

                            txtMandantHinweis.Text = oRow("hinweis") & ""

                            ' Prefixing "0" turns a null BilMon into "0" and keeps a value
                            ' numeric. Example: 3 becomes "03", which is above 0 and shows
                            ' monText(3). Null gives "0", so the default month from
                            ' rechengrundlagen is shown in parentheses, as month text if it is
                            ' numeric and raw otherwise.
                            If "0" & oRow("BilMon") > 0 Then
                                cmb_mp_BilMon.Text = monText(CInt(oRow("BilMon")))
                            Else
                                Dim bilMonRGStr = rechengrundlagen.getSettetRG("BilMon", 12)
                                If IsNumeric(bilMonRGStr) Then
                                    cmb_mp_BilMon.Text = "(" & monText(bilMonRGStr) & ")"
                                Else
                                    cmb_mp_BilMon.Text = "(" & bilMonRGStr.ToString & ")"
                                End If

                            End If
                        End If


                        ' FinBeg is set apart from the row block so that it is cleared when no
                        ' single row was found.
                        If oRow Is Nothing Then
                            cmbMandantFinBeg.Text = ""
                        Else
                            cmbMandantFinBeg.Text = oRow("finbeg") & ""
                        End If
                    Catch ex As Exception
                        MsgBox("Fehler in Zeile 3572: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                    End Try

                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 5137: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            End Try
            Try
                ' Cached data is looked up only when the Mandant tab is really active, which may
                ' not be the case after an id of "-2".
                If tabControl1.SelectedTab.Name = tabMandant.Name Then
                    lookForCachingDaten()
                End If
            Catch ex As Exception
            End Try
            Try
                ' Permissions are applied after every field is filled; failures are ignored.
                setBerechtigungen()
            Catch ex As Exception
            End Try
            Try
                ' oRow is Nothing for a new Mandant or a failed load, and the grid header is built
                ' from it either way.
                frmBestandFunc.grdErgebnis_head(oRow, grdErgebnis)
            Catch ex As Exception
                MsgBox("Fehler in Zeile 5689: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            End Try

        Catch ex As Exception
            MsgBox("Fehler in Zeile 5646: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
        Finally
            ' Runs after errors too, so the connection is closed, the procedure reset and the
            ' cursor restored on every path.
            If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
            rechengrundlagen.resetBewertungsverfahren()

            Cursor = Cursors.Default

        End Try
        Return True

    End Function


    Private Sub ctxMandantNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxMandantNeu.Click
        ' An empty id puts fillPnlMandant into new-Mandant mode.
        fillPnlMandant("")
    End Sub
    ''' <summary>
    ''' Works on the person dataset mdsPersonen, which must already hold exactly one Person row.
    ''' Returns "" on success, or the error text, which the error paths also show in a message box.
    ''' </summary>
    Private Function personSaveChanges() As String
        Dim oRow As DataRow
        Dim dt As DataTable
        Try
            dt = mdsPersonen.get_DataTable("Person")
        Catch ex As Exception
            MsgBox("Fehler bei Suchen nach Person " & txtPersonId.Text & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return "Fehler bei Suchen nach Person"
        End Try
        ' More or fewer than one Person row stops the save before any data is copied.
        If dt.Rows.Count > 1 Then
            MsgBox("Fehler: Es wurden mehrere Personen mit der Nummer " & txtPersonId.Text & "gefunden", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return "Fehler: Es wurden mehrere Personen mit der Nummer " & txtPersonId.Text & "gefunden"
        ElseIf dt.Rows.Count = 0 Then
            MsgBox("Fehler: Es wurde keine Person mit der Nummer " & txtPersonId.Text & "gefunden", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
            Return "Es wurde keine Person mit der Nummer " & txtPersonId.Text & "gefunden"
        End If

        Try
            oRow = dt.Rows(0)

            ' Copies the form values into the person row and into the first PersDyn row. A
            ' non-empty result stops the save before the update.
            Dim strMsg As String = personToDataRow(oRow, mdsPersonen.get_DataTable("PersDyn").Rows(0))


            ' ATZ data is saved before strMsg is checked, so it can be written even when the
            ' person row is then not updated.
            If glob_atz Then
                If Not saveATZ(oRow) Then
                    Return "Person konnte nicht gespeichert werden. Es gab Probleme beim Speichern der ATZ-Daten!"
                End If
            End If


            If strMsg.Length > 0 Then
                Return strMsg
            End If

            ' The change date is set just before Update so it is stored together with the edit.
            oRow("AendDatum") = Now
            mdsPersonen.Update("Person")

        Catch ex As Exception
            ' Error number 5 is split by exception type: an OleDb exception is reported as a
            ' possibly reused person number, and any other type as possibly missing write rights.
            ' All other errors return their message.
            If Err.Number = 5 Then
                'Data already inserted
                If TypeOf ex Is OleDb.OleDbException Then
                    Return "Person konnte nicht gespeichert werden. Möglicherweise wurde die Personennummer für diesen Mandant schon verwendet."

                Else
                    Return "Person konnte nicht gespeichert werden. Möglicherweise haben Sie keine Schreibrechte." & vbNewLine & ex.Message
                End If
            Else
                Return "Person konnte nicht gespeichert werden: " & ex.Message
            End If
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Gathers gender and the person's own aid amounts and passes them to fillPnlPersonBeih with a
    ''' new cache.
    ''' </summary>
    Private Sub fetchBeihilfe()


        Dim geschlecht As String
        Dim BeihilfeTarif As String
        Dim BeihilfeVStr, BeihilfePStr As String
        Dim RGKollektion As New Collection


        ' Any error makes execution continue with the next statement, so a failing step does not
        ' stop the sub.
        On Error Resume Next

        ' Returns without doing anything when aid is off, doNothing is set, the gender combo
        ' cannot be selected, no pension start age is buffered, or no gender is chosen.
        If Not (glob_beih) Then Return
        If doNothing Then Return
        If Not cmbGeschlecht.CanSelect Then Return
        If buf_Altersrente_ab = 0 Then Return
        geschlecht = cmbGeschlecht.Text

        If geschlecht = "" Then Return


        BeihilfeTarif = rechengrundlagen.getDrRGa("BeihTarif", "Beispieltarif")

        ' Text starting with "(" is a displayed default, so an empty string is passed to mean no
        ' own amount; the same holds for the P amount.
        If txtBeihilfeVBetrag.Text.StartsWith("(") Then
            BeihilfeVStr = ""
        Else
            BeihilfeVStr = txtBeihilfeVBetrag.Text
        End If

        If txtBeihilfePBetrag.Text.StartsWith("(") Then
            BeihilfePStr = ""
        Else
            BeihilfePStr = txtBeihilfePBetrag.Text
        End If
        fillPnlPersonBeih(geschlecht, BeihilfeVStr, BeihilfePStr, New cache)

    End Sub


End Class
