' Copies the person entry form into two DataRows before a save: dr receives the person's master
' data, and drDyn receives the per-benefit settings, linked to dr by the same person id.
' personToDataRow reads the form's text boxes, combo boxes and check boxes, passes most values
' through PrAllg.screenToDb, and picks columns by the pension type in cmbVersorgungsart and the
' person group in cmbPersonenGruppe. For "Beamtenversorgung" the benefit settings are mostly fixed
' per group; for other pension types they come from the detailed dynamics controls. Global
' switches such as glob_NurAtz, glob_NurJubi, glob_beih and PrConst.VDWBVersion add or override
' columns. The caller gets an empty string on success or an error message, and in either case the
' rows are filled in place.
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic.DateAndTime
Imports HPR6.PRCONFIG

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills dr and drDyn in place from the current control values. It returns "" when every
    ''' assignment succeeds, otherwise a message built from the exception. An exception partway
    ''' through leaves the columns written before it in the rows, so a caller that gets error text
    ''' should not assume the rows are unchanged.
    ''' </summary>
    Friend Function personToDataRow(ByRef dr As DataRow, ByRef drDyn As DataRow) As String

        ' This conversion runs before the Try, so a person id text that CLng cannot convert raises
        ' its exception to the caller instead of coming back as error text.
        Dim lngPersId As Int64 = CLng(txtPersonId.Text)

        Try


            ' Moving focus away from the control being edited raises its Leave and validation
            ' events before any values are read, so handlers tied to those events run first.
            txtPersonNummer.Focus()

            dr.Item("AendDatum") = Me.lblAendDatum.Text
            ' Datum is stamped with the current time on every call, while AendDatum is copied
            ' unchanged from its label.
            dr.Item("Datum") = Now
            dr.Item("Status") = Me.lblStatus.Text
            dr.Item("fehlertext") = Me.lblFehlertext.Text
            ' A text over 100 characters is cut to its first 99. For example, a 120-character
            ' message keeps characters 0 to 98, while one of exactly 100 characters is stored
            ' whole.
            If lblFehlertext.Text.Length > 100 Then
                dr.Item("Fehlertext") = Me.lblFehlertext.Text.Substring(0, 99)
            Else
                dr.Item("Fehlertext") = Me.lblFehlertext.Text
            End If

            ' The & "" turns a null status into an empty string as well, so a blank label and a
            ' DBNull both end up as "Neu".
            If dr.Item("Status") & "" = "" Then
                dr.Item("Status") = "Neu"
            End If

            ' The same id is written to drDyn's PersId further down, and that shared value is the
            ' only link this method creates between the two rows.
            dr.Item("id") = lngPersId
            dr.Item("MID") = Me.txtPersonMID.Text
            ' From here on most values go through PrAllg.screenToDb. The status, MID, error text
            ' and the fixed literals are stored as raw text or constants.
            dr.Item("PersNr") = PrAllg.screenToDb(Me.txtPersonNummer.Text)
            dr.Item("Name") = PrAllg.screenToDb(Me.txtPersonName.Text)
            dr.Item("GebDat") = PrAllg.screenToDb(Me.txtGebDat.Text)
            dr.Item("Geschlecht") = PrAllg.screenToDb(Me.cmbGeschlecht.Text)

            dr.Item("GebDatPartner") = PrAllg.screenToDb(txtGebDatPartner.Text)
            dr.Item("ZusatzInfo1") = PrAllg.screenToDb(txtPersonZusatzInfo1.Text)
            dr.Item("ZusatzInfo2") = PrAllg.screenToDb(txtPersonZusatzInfo2.Text)

            dr.Item("DatumErstZugang") = PrAllg.screenToDb(txtDatumErstZugang.Text)
            dr.Item("DatumAnrBeg") = PrAllg.screenToDb(txtDatumAnrBeg.Text)
            dr.Item("DatumZusage") = PrAllg.screenToDb(txtDatumZusage.Text)
            dr.Item("DatumAbgang") = PrAllg.screenToDb(txtDatumAbgang.Text)
            dr.Item("JubiStart") = PrAllg.screenToDb(txtJubiStart.Text)

            ' In the ATZ-only or jubilee-only mode, the pension type and person group are forced
            ' to fixed values instead of being read from the combo boxes. The later branches still
            ' test cmbVersorgungsart.Text and cmbPersonenGruppe.Text directly, not these stored
            ' values.
            If glob_NurAtz Or glob_NurJubi Then
                dr.Item("Versorgungsart") = "Dynamik"
                dr.Item("Personengruppe") = "Aktive(r)"
            Else
                dr.Item("Versorgungsart") = PrAllg.screenToDb(cmbVersorgungsart.Text)
                dr.Item("Personengruppe") = PrAllg.screenToDb(cmbPersonenGruppe.Text)
            End If

            dr.Item("Bemerkungen") = PrAllg.screenToDb(txtBemerkungen.Text)
            dr.Item("KuerzErrechnen") = PrAllg.screenToDb(optKuerzErrechnen.Checked)
            dr.Item("Kuerzfaktor") = PrAllg.screenToDb(txtKuerzfaktor.Text)

            drDyn.Item("PersId") = lngPersId

            ' For civil-servant pensions, the benefit columns in drDyn are set to defaults and
            ' fixed per-group values. For every other pension type they are taken from the
            ' dynamics controls in the Else branch.
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                dr.Item("EndeAmtszeit") = PrAllg.screenToDb(txtEndeAmtszeit.Text)
                dr.Item("AbgangAusBv") = PrAllg.screenToDb(chkAbgangAusBv.Checked)
                dr.Item("Familienzuschlag") = PrAllg.screenToDb(cmbFamilienZuschlag.Text)
                dr.Item("Laufbahn") = PrAllg.screenToDb(cmbLaufbahn.Text)
                dr.Item("Besoldungsgruppe") = PrAllg.screenToDb(cmbBesoldungsGruppe.Text)
                dr.Item("Zulage") = PrAllg.screenToDb(cmbZulage.Text)
                dr.Item("RgfGehaltErrechnen") = PrAllg.screenToDb(optRgfGehaltErrechnen.Checked)

                ' A salary entry of exactly "0" is stored as null rather than zero. Any other
                ' text, including an empty one, goes through screenToDb.
                If txtRgfGehaltEingabe.Text = "0" Then
                    dr.Item("RgfGehaltEingabe") = DBNull.Value
                Else
                    dr.Item("RgfGehaltEingabe") = PrAllg.screenToDb(txtRgfGehaltEingabe.Text)
                End If
                ' Each of the six benefit prefixes (Ar, Arh, Ir, Irh, Hr, Stg) gets dynamics type
                ' "Keine", limit type "Keine Begrenzung", and nulls for amount, limit value, both
                ' waiting times and pension rate. Only the RenDynProz columns may be refilled
                ' later, from txtArRenDynProz.
                drDyn.Item("ArAnwDynArt") = "Keine"
                drDyn.Item("ArAnwDynBetrag") = DBNull.Value
                drDyn.Item("ArBegrArt") = "Keine Begrenzung"
                drDyn.Item("ArBegrWert") = DBNull.Value
                drDyn.Item("ArWartezeit") = DBNull.Value
                drDyn.Item("ArDynWartezeit") = DBNull.Value
                drDyn.Item("ArRenDynProz") = DBNull.Value
                drDyn.Item("ArhAnwDynArt") = "Keine"
                drDyn.Item("ArhAnwDynBetrag") = DBNull.Value
                drDyn.Item("ArhBegrArt") = "Keine Begrenzung"
                drDyn.Item("ArhBegrWert") = DBNull.Value
                drDyn.Item("ArhWartezeit") = DBNull.Value
                drDyn.Item("ArhDynWartezeit") = DBNull.Value
                drDyn.Item("ArhRenDynProz") = DBNull.Value
                drDyn.Item("IrAnwDynArt") = "Keine"
                drDyn.Item("IrAnwDynBetrag") = DBNull.Value
                drDyn.Item("IrBegrArt") = "Keine Begrenzung"
                drDyn.Item("IrBegrWert") = DBNull.Value
                drDyn.Item("IrWartezeit") = DBNull.Value
                drDyn.Item("IrDynWartezeit") = DBNull.Value
                drDyn.Item("IrRenDynProz") = DBNull.Value
                drDyn.Item("IrhAnwDynArt") = "Keine"
                drDyn.Item("IrhAnwDynBetrag") = DBNull.Value
                drDyn.Item("IrhBegrArt") = "Keine Begrenzung"
                drDyn.Item("IrhBegrWert") = DBNull.Value
                drDyn.Item("IrhWartezeit") = DBNull.Value
                drDyn.Item("IrhDynWartezeit") = DBNull.Value
                drDyn.Item("IrhRenDynProz") = DBNull.Value
                drDyn.Item("HrAnwDynArt") = "Keine"
                drDyn.Item("HrAnwDynBetrag") = DBNull.Value
                drDyn.Item("HrBegrArt") = "Keine Begrenzung"
                drDyn.Item("HrBegrWert") = DBNull.Value
                drDyn.Item("HrWartezeit") = DBNull.Value
                drDyn.Item("HrDynWartezeit") = DBNull.Value
                drDyn.Item("HrRenDynProz") = DBNull.Value
                drDyn.Item("StgAnwDynArt") = "Keine"
                drDyn.Item("StgAnwDynBetrag") = DBNull.Value
                drDyn.Item("StgBegrArt") = "Keine Begrenzung"
                drDyn.Item("StgBegrWert") = DBNull.Value
                drDyn.Item("StgWartezeit") = DBNull.Value
                drDyn.Item("StgDynWartezeit") = DBNull.Value
                drDyn.Item("StgRenDynProz") = DBNull.Value


                ' The civil-servant branch never restricts Ar to active members. The other branch
                ' takes this flag from chkNurAktiver.
                drDyn.Item("ArNurAktiver") = False

                ' A group text that matches none of the cases leaves the JN, Wert and WertArt
                ' columns of drDyn at whatever they held before the call.
                Select Case cmbPersonenGruppe.Text
                    ' For active members and fixed-term officials, the Ar value comes from the
                    ' typed salary when "not computed" is selected, otherwise from the computed
                    ' field txtRechnerisch. Ir is fixed at 100 % and Stg at 200 %.
                    Case "Aktive(r)", "Beamte auf Zeit"
                        drDyn.Item("ArJN") = True
                        If optRgfGehaltNichtErrechnen.Checked = True Then
                            drDyn.Item("ArWert") = PrAllg.screenToDb(txtRgfGehaltEingabe.Text)
                        Else
                            drDyn.Item("ArWert") = PrAllg.screenToDb(txtRechnerisch.Text)
                        End If

                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = DBNull.Value
                        drDyn.Item("IrJN") = True
                        drDyn.Item("IrWert") = "100"
                        drDyn.Item("IrWertArt") = "%"
                        drDyn.Item("IrAbgekuerzt") = False
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = DBNull.Value
                        drDyn.Item("HrJN") = True
                        ' A text that starts with "(" is treated as having no entered value and
                        ' stored as null. The same convention decides most of the optional fields
                        ' further down.
                        If txtHrWertBeamte.Text.StartsWith("(") Then
                            drDyn.Item("HrWert") = DBNull.Value
                        Else
                            drDyn.Item("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        End If
                        drDyn.Item("HrWertArt") = "%"
                        drDyn.Item("StgJN") = True
                        drDyn.Item("StgWert") = 200
                        drDyn.Item("StgWertArt") = "%"

                    ' This case writes the same values as the active case above, so a change to
                    ' one of them usually belongs in both.
                    Case "ehem. Aktive(r)"
                        drDyn.Item("ArJN") = True
                        If optRgfGehaltNichtErrechnen.Checked = True Then
                            drDyn.Item("ArWert") = PrAllg.screenToDb(txtRgfGehaltEingabe.Text)
                        Else
                            drDyn.Item("ArWert") = PrAllg.screenToDb(txtRechnerisch.Text)
                        End If

                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = DBNull.Value
                        drDyn.Item("IrJN") = True
                        drDyn.Item("IrWert") = "100"
                        drDyn.Item("IrWertArt") = "%"
                        drDyn.Item("IrAbgekuerzt") = False
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = DBNull.Value
                        drDyn.Item("HrJN") = True
                        If txtHrWertBeamte.Text.StartsWith("(") Then
                            drDyn.Item("HrWert") = DBNull.Value
                        Else
                            drDyn.Item("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        End If
                        drDyn.Item("HrWertArt") = "%"
                        drDyn.Item("StgJN") = True
                        drDyn.Item("StgWert") = 200
                        drDyn.Item("StgWertArt") = "%"

                    ' For invalids, Ar is off and Ir is on, with its amount taken from
                    ' txtBezArWert and stored in EUR rather than as a percentage.
                    Case "Invalide"
                        drDyn.Item("ArJN") = False
                        drDyn.Item("ArWert") = DBNull.Value
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = Me.cmbArhWertArt.Text

                        drDyn.Item("IrJN") = True
                        drDyn.Item("IrWert") = PrAllg.screenToDb(Me.txtBezArWert.Text)
                        drDyn.Item("IrWertArt") = "EUR"
                        drDyn.Item("IrAbgekuerzt") = False

                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = DBNull.Value

                        drDyn.Item("HrJN") = True
                        If txtHrWertBeamte.Text.StartsWith("(") Then
                            drDyn.Item("HrWert") = DBNull.Value
                        Else
                            drDyn.Item("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        End If
                        drDyn.Item("HrWertArt") = "%"

                        drDyn.Item("StgJN") = True
                        drDyn.Item("StgWert") = 200
                        drDyn.Item("StgWertArt") = "%"

                    ' For pensioners and benefit recipients, Ar is on with the amount from
                    ' txtBezArWert, and Ir and Irh are off.
                    Case "Rentner(in)", "Versorgungsempfänger"
                        drDyn.Item("ArJN") = True
                        drDyn.Item("ArWert") = PrAllg.screenToDb(txtBezArWert.Text)
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = DBNull.Value
                        drDyn.Item("IrWertArt") = DBNull.Value
                        drDyn.Item("IrAbgekuerzt") = False
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = DBNull.Value
                        drDyn.Item("HrJN") = True
                        If txtHrWertBeamte.Text.StartsWith("(") Then
                            drDyn.Item("HrWert") = DBNull.Value
                        Else
                            drDyn.Item("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        End If
                        drDyn.Item("HrWertArt") = "%"
                        drDyn.Item("StgJN") = True
                        drDyn.Item("StgWert") = 200
                        drDyn.Item("StgWertArt") = "%"
                    ' For survivors, only Hr is on, as a EUR amount. The Stg flag is off, but its
                    ' value type is still copied from cmbStgWertArt.
                    Case "Witwe(r)"
                        drDyn.Item("ArJN") = False
                        drDyn.Item("ArWert") = DBNull.Value
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = DBNull.Value
                        drDyn.Item("IrWertArt") = DBNull.Value
                        drDyn.Item("IrAbgekuerzt") = False
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = DBNull.Value
                        drDyn.Item("HrJN") = True
                        ' Prefixing "0" keeps an empty box from producing an empty string. For
                        ' example, "" is stored as "0" and "150" as "0150"; the text is not passed
                        ' through screenToDb.
                        drDyn.Item("HrWert") = "0" & txtBezHrWert.Text
                        drDyn.Item("HrWertArt") = "EUR"
                        drDyn.Item("StgJN") = False
                        drDyn.Item("StgWert") = DBNull.Value
                        drDyn.Item("StgWertArt") = cmbStgWertArt.Text

                    ' Same as the survivor case, except that StgWertArt is stored as null instead
                    ' of the combo text.
                    Case "Waise"
                        drDyn.Item("ArJN") = False
                        drDyn.Item("ArWert") = DBNull.Value
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = DBNull.Value
                        drDyn.Item("IrWertArt") = DBNull.Value
                        drDyn.Item("IrAbgekuerzt") = False
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = DBNull.Value
                        drDyn.Item("HrJN") = True
                        drDyn.Item("HrWert") = "0" & txtBezHrWert.Text
                        drDyn.Item("HrWertArt") = "EUR"
                        drDyn.Item("StgJN") = False
                        drDyn.Item("StgWert") = DBNull.Value
                        drDyn.Item("StgWertArt") = DBNull.Value

                    ' Unlike the two cases above, the Hr amount goes through screenToDb without
                    ' the "0" prefix, and ArhWertArt is converted as well.
                    Case "Waise (lebensl. Zahlung)"
                        drDyn.Item("ArJN") = False
                        drDyn.Item("ArWert") = DBNull.Value
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = PrAllg.screenToDb(cmbArhWertArt.Text)

                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = DBNull.Value
                        drDyn.Item("IrWertArt") = DBNull.Value
                        drDyn.Item("IrAbgekuerzt") = False
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = DBNull.Value

                        drDyn.Item("HrJN") = True
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn.Item("HrWertArt") = "EUR"
                        drDyn.Item("StgJN") = False
                        drDyn.Item("StgWert") = DBNull.Value
                        drDyn.Item("StgWertArt") = DBNull.Value


                End Select
                ' The Altersgeld flag is always false for civil-servant pensions, whatever
                ' chkisAltersgeld shows.
                dr.Item("altersgeld") = False
            Else
                ' For all other pension types, every benefit flag and value is read from the
                ' dynamics controls. Only the two active groups also write the vw columns.
                drDyn.Item("ArNurAktiver") = chkNurAktiver.Checked
                Select Case cmbPersonenGruppe.Text
                    Case "Aktive(r)"
                        drDyn.Item("ArJN") = chkArJN.Checked
                        drDyn.Item("ArWert") = PrAllg.screenToDb(txtArWert.Text)
                        drDyn.Item("ArhJN") = chkAbwHBL.Checked
                        drDyn.Item("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = chkIrJN.Checked
                        drDyn.Item("IrWert") = PrAllg.screenToDb(txtIrWert.Text)
                        drDyn.Item("IrWertArt") = cmbIrWertArt.Text
                        ' Here IrAbgekuerzt passes through screenToDb, while the ehem. Aktive(r)
                        ' case below stores chkIrAbgekuerzt.Checked directly.
                        drDyn.Item("IrAbgekuerzt") = PrAllg.screenToDb(chkIrAbgekuerzt.Checked)
                        drDyn.Item("IrhJN") = chkAbwHBL.Checked
                        drDyn.Item("IrhWert") = PrAllg.screenToDb(txtIrhWert.Text)
                        drDyn.Item("IrhWertArt") = cmbIrhWertArt.Text
                        drDyn.Item("HrJN") = chkHrJN.Checked
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtHrWert.Text)
                        drDyn.Item("HrWertArt") = cmbHrWertArt.Text
                        drDyn.Item("StgJN") = chkStgJN.Checked
                        drDyn.Item("StgWert") = PrAllg.screenToDb(txtStgWert.Text)
                        drDyn.Item("StgWertArt") = cmbStgWertArt.Text

                        drDyn.Item("vwJN") = chkVwJN.Checked
                        drDyn.Item("vwWert") = PrAllg.screenToDb(txtVwWert.Text)


                    Case "ehem. Aktive(r)"
                        drDyn.Item("ArJN") = chkArJN.Checked
                        drDyn.Item("ArWert") = PrAllg.screenToDb(txtArWert.Text)
                        drDyn.Item("ArhJN") = chkAbwHBL.Checked
                        drDyn.Item("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = chkIrJN.Checked
                        drDyn.Item("IrWert") = PrAllg.screenToDb(txtIrWert.Text)
                        drDyn.Item("IrWertArt") = cmbIrWertArt.Text
                        drDyn.Item("IrAbgekuerzt") = chkIrAbgekuerzt.Checked
                        drDyn.Item("IrhJN") = chkAbwHBL.Checked
                        drDyn.Item("IrhWert") = PrAllg.screenToDb(txtIrhWert.Text)
                        drDyn.Item("IrhWertArt") = cmbIrhWertArt.Text
                        drDyn.Item("HrJN") = chkHrJN.Checked
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtHrWert.Text)
                        drDyn.Item("HrWertArt") = cmbHrWertArt.Text
                        drDyn.Item("StgJN") = chkStgJN.Checked
                        drDyn.Item("StgWert") = PrAllg.screenToDb(txtStgWert.Text)
                        drDyn.Item("StgWertArt") = cmbStgWertArt.Text
                        drDyn.Item("vwJN") = chkVwJN.Checked
                        drDyn.Item("vwWert") = PrAllg.screenToDb(txtVwWert.Text)

                    ' For pensioners, several flags count only while their checkbox is enabled or
                    ' visible, so a ticked but hidden or disabled box is stored as False. The Hr
                    ' and Stg values come from the Bez controls instead of the active-member
                    ' boxes.
                    Case "Rentner(in)", "Versorgungsempfänger"
                        drDyn.Item("ArJN") = True
                        drDyn.Item("ArWert") = PrAllg.screenToDb(txtBezArWert.Text)
                        drDyn.Item("ArhJN") = chkAbwHBL.Checked And chkAbwHBL.Enabled
                        drDyn.Item("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = DBNull.Value
                        drDyn.Item("IrWertArt") = cmbIrWertArt.Text
                        drDyn.Item("IrAbgekuerzt") = chkIrAbgekuerzt.Checked And chkIrAbgekuerzt.Visible
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = cmbIrhWertArt.Text
                        drDyn.Item("HrJN") = chkBezHrJN.Checked
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn.Item("HrWertArt") = cmbBezHrWertArt.Text
                        drDyn.Item("StgJN") = chkBezStgJN.Checked And chkBezStgJN.Visible
                        drDyn.Item("StgWert") = PrAllg.screenToDb(txtBezStgWert.Text)
                        drDyn.Item("StgWertArt") = cmbBezStgWertArt.Text
                    ' Here the Arh and Ir values are still copied from their text boxes even
                    ' though their flags are written False.
                    Case "Witwe(r)"
                        drDyn.Item("ArJN") = False
                        drDyn.Item("ArWert") = DBNull.Value
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = PrAllg.screenToDb(txtIrWert.Text)
                        drDyn.Item("IrWertArt") = cmbIrWertArt.Text
                        drDyn.Item("IrAbgekuerzt") = chkIrAbgekuerzt.Checked
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = cmbIrhWertArt.Text


                        drDyn.Item("HrJN") = True
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn.Item("HrWertArt") = "EUR"
                        drDyn.Item("StgJN") = False
                        drDyn.Item("StgWert") = DBNull.Value
                        drDyn.Item("StgWertArt") = cmbStgWertArt.Text

                    Case "Waise"
                        drDyn.Item("ArJN") = False
                        drDyn.Item("ArWert") = DBNull.Value
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text
                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = DBNull.Value
                        drDyn.Item("IrWertArt") = cmbIrWertArt.Text
                        drDyn.Item("IrAbgekuerzt") = chkIrAbgekuerzt.Checked
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = cmbIrhWertArt.Text
                        drDyn.Item("HrJN") = True
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn.Item("HrWertArt") = "EUR"
                        drDyn.Item("StgJN") = False
                        drDyn.Item("StgWert") = DBNull.Value
                        drDyn.Item("StgWertArt") = cmbStgWertArt.Text


                    Case "Waise (lebensl. Zahlung)"
                        drDyn.Item("ArJN") = False
                        drDyn.Item("ArWert") = DBNull.Value
                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text


                        drDyn.Item("IrJN") = False
                        drDyn.Item("IrWert") = DBNull.Value
                        drDyn.Item("IrWertArt") = cmbIrWertArt.Text
                        drDyn.Item("IrAbgekuerzt") = chkIrAbgekuerzt.Checked
                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = cmbIrhWertArt.Text
                        drDyn.Item("HrJN") = True
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn.Item("HrWertArt") = "EUR"
                        drDyn.Item("StgJN") = False
                        drDyn.Item("StgWert") = DBNull.Value
                        drDyn.Item("StgWertArt") = cmbStgWertArt.Text

                    ' For invalids, whether Ar applies follows chkBezRenteAb, and the Ir amount is
                    ' always stored in EUR.
                    Case "Invalide"

                        drDyn.Item("ArJN") = chkBezRenteAb.Checked
                        drDyn.Item("ArWert") = PrAllg.screenToDb(txtBezArWert.Text)

                        drDyn.Item("ArhJN") = False
                        drDyn.Item("ArhWert") = DBNull.Value
                        drDyn.Item("ArhWertArt") = cmbArhWertArt.Text

                        drDyn.Item("IrJN") = chkBezIrJN.Checked
                        drDyn.Item("IrWert") = PrAllg.screenToDb(txtBezIrWert.Text)
                        drDyn.Item("IrWertArt") = "EUR"
                        ' IrAbgekuerzt mirrors the ArJN value written just above. For example,
                        ' with chkBezRenteAb ticked ArJN is True, so IrAbgekuerzt becomes True;
                        ' with it unticked both are False.
                        If drDyn.Item("ArJN") = True Then
                            drDyn.Item("IrAbgekuerzt") = True
                        Else
                            drDyn.Item("IrAbgekuerzt") = False
                        End If

                        drDyn.Item("IrhJN") = False
                        drDyn.Item("IrhWert") = DBNull.Value
                        drDyn.Item("IrhWertArt") = cmbIrhWertArt.Text

                        drDyn.Item("HrJN") = chkBezHrJN.Checked
                        drDyn.Item("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn.Item("HrWertArt") = cmbBezHrWertArt.Text

                        drDyn.Item("StgJN") = chkBezStgJN.Checked
                        drDyn.Item("StgWert") = PrAllg.screenToDb(txtBezStgWert.Text)
                        drDyn.Item("StgWertArt") = cmbBezStgWertArt.Text
                End Select
                ' Outside civil-servant pensions, the Altersgeld flag comes straight from its
                ' checkbox.
                dr.Item("altersgeld") = chkisAltersgeld.Checked
            End If


            ' BeamterAufZeit can only be True for active or former active members with a
            ' civil-servant pension. Every other combination stores False.
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                Select Case cmbPersonenGruppe.Text
                    Case "Aktive(r)", "ehem. Aktive(r)"
                        dr.Item("BeamterAufZeit") = chkIsBeamterAufZeit.Checked
                        ' This inner Try means an election date that fails to convert is stored as
                        ' null instead of aborting the whole save.
                        Try
                            dr.Item("Wahldatum") = PrAllg.screenToDb(txtBAZWahl.Text)
                        Catch ex As Exception
                            dr.Item("Wahldatum") = DBNull.Value
                        End Try
                    Case Else
                        dr.Item("BeamterAufZeit") = False
                End Select
            Else
                dr.Item("BeamterAufZeit") = False
            End If


            ' Any exception in this block is caught and ignored, so the save continues and the
            ' columns already written here keep their new values.
            Try
                ' The separate Stg override values are written only while both checkboxes are
                ' enabled. Otherwise only the two flags are cleared, and the value and type
                ' columns keep their earlier contents.
                If chkAbwHBL.Enabled And chkAbwStg.Enabled Then

                    ' As with the survivor Hr amount, the "0" prefix turns an empty box into "0".
                    ' For example, "12" becomes "012".
                    drDyn.Item("ArStg") = "0" & txtArStg.Text
                    drDyn.Item("IrStg") = "0" & txtIrStg.Text
                    drDyn.Item("ArStgJN") = chkAbwStg.Checked
                    drDyn.Item("IrStgJN") = chkAbwStg.Checked
                    drDyn.Item("ArStgWertArt") = cmbArStgWertArt.Text
                    drDyn.Item("IrStgWertArt") = cmbIrStgWertArt.Text

                Else
                    drDyn.Item("ArStgJN") = False
                    drDyn.Item("IrStgJN") = False
                End If
            Catch ex As Exception

            End Try

            ' The allowance columns are touched only when glob_beih is set. Each flag is True only
            ' when its checkbox is ticked and the matching visibility property is set.
            If glob_beih = True Then
                dr.Item("BeihilfeVJN") = chkBeihilfeVBetrag.Checked And Me.isBeihilfeVVisible
                If txtBeihilfeVBetrag.Text.StartsWith("(") = False Then
                    dr.Item("BeihilfeVBetrag") = PrAllg.screenToDb(txtBeihilfeVBetrag.Text)
                Else
                    dr.Item("BeihilfeVBetrag") = DBNull.Value
                End If
                dr.Item("BeihilfePJN") = chkBeihilfePBetrag.Checked And Me.isBeihilfePVisible
                If txtBeihilfePBetrag.Text.StartsWith("(") = False Then
                    dr.Item("BeihilfePBetrag") = PrAllg.screenToDb(txtBeihilfePBetrag.Text)
                Else
                    dr.Item("BeihilfePBetrag") = DBNull.Value
                End If
            End If

            ' In the interim ATZ mode, ATZJN is left exactly as it was in the row.
            If vma.isInterimATZ Then

            Else
                If glob_NurAtz Then
                    dr.Item("ATZJN") = True
                Else
                    ' ATZ is stored only when chkATZ is ticked and the type code from
                    ' getVersorgungsArt for the current pension type and group ends with "-AK".
                    dr.Item("ATZJN") = chkATZ.Checked And getVersorgungsArt(cmbVersorgungsart.Text, cmbPersonenGruppe.Text).EndsWith("-AK")
                End If
            End If

            ' A placeholder "(" leaves the row's previous AnzZahlungen value in place, unlike
            ' ZinsVorsorge below, which is reset to null.
            If txtAnzZahlungen.Text.StartsWith("(") = False Then
                dr.Item("AnzZahlungen") = PrAllg.screenToDb(txtAnzZahlungen.Text)
            End If

            If txtPersonZinsFuss.Text.StartsWith("(") = False Then
                dr.Item("ZinsVorsorge") = PrAllg.screenToDb(txtPersonZinsFuss.Text)
            Else
                dr.Item("ZinsVorsorge") = DBNull.Value
            End If


            ' Invalids with the "Dynamik" pension type take the pension start from the Bez box.
            ' Everyone else uses txtRenteAb. In both paths a placeholder, and for txtRenteAb also
            ' a disabled box, stores "0".
            If (cmbPersonenGruppe.Text = "Invalide" And cmbVersorgungsart.Text = "Dynamik") Then
                If txtBezRenteAb.Text.StartsWith("(") = False Then
                    dr.Item("RenteAb") = PrAllg.screenToDb(txtBezRenteAb.Text)
                Else
                    dr.Item("RenteAb") = "0"
                End If

            Else
                If txtRenteAb.Text.StartsWith("(") = False Then
                    If txtRenteAb.Enabled = True Then
                        dr.Item("RenteAb") = PrAllg.screenToDb(txtRenteAb.Text)
                    Else
                        dr.Item("RenteAb") = "0"
                    End If
                Else
                    dr.Item("RenteAb") = "0"
                End If

            End If


            ' Both SV fields keep their previous row values when their text starts with "(".
            If txtAnrSVJahre.Text.StartsWith("(") = False Then
                dr.Item("AnrSVJahre") = PrAllg.screenToDb(txtAnrSVJahre.Text)
            End If
            If txtAnrSVProzent.Text.StartsWith("(") = False Then
                dr.Item("AnrSVProzent") = PrAllg.screenToDb(txtAnrSVProzent.Text)
            End If

            ' One entered rate is copied to all six RenDynProz columns, replacing the nulls set in
            ' the civil-servant branch. If the box is disabled or holds a placeholder, those
            ' columns keep what was set earlier in the call or already held.
            If txtArRenDynProz.Enabled Then
                If txtArRenDynProz.Text.StartsWith("(") = False Then
                    drDyn.Item("ArRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                    drDyn.Item("ArhRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                    drDyn.Item("IrRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                    drDyn.Item("IrhRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                    drDyn.Item("HrRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                    drDyn.Item("StgRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                End If

            End If


            ' RenteBis and FinBeg, like AnzZahlungen, are left unchanged when their text starts
            ' with "(".
            If txtRenteBis.Text.StartsWith("(") = False Then
                dr.Item("RenteBis") = PrAllg.screenToDb(txtRenteBis.Text)
            End If

            If cmbFinanzierungsBeginn.Text.StartsWith("(") = False Then
                dr.Item("FinBeg") = PrAllg.screenToDb(cmbFinanzierungsBeginn.Text)
            End If

            ' A blank or whitespace-only factor is stored as null. Any other text is stored
            ' exactly as typed, without screenToDb.
            If txtBeteiligungsfaktor.Text.Trim.Length = 0 Then
                dr.Item("Beteiligung") = DBNull.Value
            Else
                dr.Item("Beteiligung") = txtBeteiligungsfaktor.Text
            End If


            If PrConst.VDWBVersion Then

                ' Errors here are passed on to the outer handler, so the call returns error text
                ' instead of success.
                Try
                    ' The VDWB fields are stored as raw text, with an empty box turned into null.
                    ' Unlike the trimmed check above, a box holding only spaces is stored as text.
                    If txtVDWDatVO.Text = "" Then
                        dr.Item("VODAT") = DBNull.Value

                    Else
                        dr.Item("VODAT") = txtVDWDatVO.Text
                    End If


                    dr.Item("Nachtrag1") = txtVDWNach1.Text
                    dr.Item("Nachtrag2") = txtVDWNach2.Text
                    dr.Item("Nachtrag3") = txtVDWNach3.Text

                    If txtVDWDatBeginnRente.Text = "" Then
                        dr.Item("BeginnRente") = DBNull.Value

                    Else
                        dr.Item("BeginnRente") = txtVDWDatBeginnRente.Text


                    End If
                    If txtVDWUnverfallbar.Text = "" Then
                        dr.Item("unverfallbar") = DBNull.Value
                    Else
                        dr.Item("unverfallbar") = txtVDWUnverfallbar.Text
                    End If
                Catch ex As Exception
                    Throw
                End Try

            End If


            ' An empty string signals success to the caller.
            Return ""
        Catch ex As Exception
            ' Any exception inside the outer Try, including those rethrown from the VDWB block,
            ' ends up here as user-facing text. The rows keep every column written before the
            ' failure.
            Return "Fehler beim Speichern der Person: " & vbCrLf & ex.Message
        End Try


    End Function



End Class
