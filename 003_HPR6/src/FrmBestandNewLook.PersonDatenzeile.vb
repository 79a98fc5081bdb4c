' Copies the contents of the person-editing form into two DataRow objects: dr receives the
' person's master data, and drDyn receives the benefit and dynamics settings linked by the same
' person id. The single function reads text boxes, combo boxes and check boxes and passes most
' values through PrAllg.screenToDb. The supply type (Beamtenversorgung or not) and the person
' group decide which controls feed which columns. Global flags (glob_NurAtz, glob_NurJubi,
' glob_beih, vma.isInterimATZ, PrConst.VDWBVersion) switch whole blocks on or off, and an attached
' ATZ form, when present, then writes its own part into dr. Exceptions inside the main Try come
' back as German message text, while an empty string means success.
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both rows are only filled, never replaced, so ByRef changes nothing for the caller's
    ''' references. The caller must supply rows whose tables contain every column named below. An
    ''' exception from writing a column ends the transfer, except where an inner handler catches it,
    ''' and values written before the failing column stay in the rows.
    ''' </summary>
    Friend Function personToDataRow(ByRef dr As DataRow, ByRef drDyn As DataRow) As String
        ' gibt einen fehlertext zurück, ""=kein Fehler
        ' Übertragen der Absicht nach datatable
        Dim myPersId As Long = CLng(txtPersonId.Text)
        Try

            txtPersonNummer.Focus()

            ' nicht übertragen werden die werte aus dem formular, die nicht programmooled feld sind sondern eben aus drDyn kommen
            dr("AendDatum") = lblAendDatum.Text
            ' Datum is stamped with the current local time on each transfer, unlike AendDatum,
            ' which is copied from the label.
            dr("Datum") = Now
            dr("Status") = lblStatus.Text
            dr("fehlertext") = lblFehlertext.Text
            'vollständiger fehlertext war manchmal zu lang, da wahnsinnig viele meldungen. hier also auf die ersten 100 zeichen beschneiden, langer text steht ja eh im fehlerordner
            If lblFehlertext.Text.Length > 100 Then
                dr("Fehlertext") = CType(lblFehlertext.Text, String).Substring(0, 99)
            Else
                dr("Fehlertext") = lblFehlertext.Text
            End If

            ' The status was just copied from lblStatus, so an empty label text results in the
            ' default Neu; the & "" also turns a DBNull into an empty string before the
            ' comparison.
            If dr("Status") & "" = "" Then
                dr("Status") = "Neu"
            End If

            ' jetzt kommen die einzelnen daten, die vom fenster an die tab gehen und auch in die richtige spalte:

            ' ID nach einer anderen methode behandeln, wird hier eh nicht immer mitgeholt:
            '--------------------------------
            dr("id") = myPersId
            '-------------------------------

            'aenddatum aenderungvon datum status abgang_ fehlertext nicht pers, dyn
            'personId PersonMID PersonNummer PersonName PersGebDat Geschlecht PersGebDatPartner PersonZusatzInfo1 PersonZusatzInfo2 DatumErstZugang DatumAnrBeg DatumZusage DatumAbgang JubiStart isGGF VersArt PersonenGruppe JahresVBezug KuerzErrechnen KuerzFaktor BemerkungenPers beginnrente unverfallbar 

            dr("MID") = txtPersonMID.Text
            ' Most form values pass through PrAllg.screenToDb before being stored; MID above and
            ' Beteiligung further down are stored as raw text.
            dr("PersNr") = PrAllg.screenToDb(txtPersonNummer.Text)
            dr("Name") = PrAllg.screenToDb(txtPersonName.Text)
            dr("GebDat") = PrAllg.screenToDb(txtGebDat.Text)
            dr("Geschlecht") = PrAllg.screenToDb(cmbGeschlecht.Text)
            dr("GebDatPartner") = PrAllg.screenToDb(txtGebDatPartner.Text)
            dr("ZusatzInfo1") = PrAllg.screenToDb(txtPersonZusatzInfo1.Text)
            dr("ZusatzInfo2") = PrAllg.screenToDb(txtPersonZusatzInfo2.Text)
            dr("DatumErstZugang") = PrAllg.screenToDb(txtDatumErstZugang.Text)
            dr("DatumAnrBeg") = PrAllg.screenToDb(txtDatumAnrBeg.Text)
            dr("DatumZusage") = PrAllg.screenToDb(txtDatumZusage.Text)
            dr("DatumAbgang") = PrAllg.screenToDb(txtDatumAbgang.Text)
            dr("JubiStart") = PrAllg.screenToDb(txtJubiStart.Text)
            ' Check box states are turned into the strings "True"/"False" with CStr so they can go
            ' through the same screenToDb conversion as the text fields.
            dr("GGF") = PrAllg.screenToDb(CStr(chkGGF.Checked))


            ' In the ATZ-only and jubilee-only modes, supply type and group are fixed to Dynamik
            ' and Aktive(r) in the row, whatever the combo boxes show. The branches further down
            ' still read cmbVersorgungsart and cmbPersonenGruppe directly, not these stored
            ' values.
            If GlobalVars.glob_NurAtz Or GlobalVars.glob_NurJubi Then
                dr("Versorgungsart") = "Dynamik"
                dr("Personengruppe") = "Aktive(r)"
            Else
                dr("Versorgungsart") = PrAllg.screenToDb(cmbVersorgungsart.Text)
                dr("Personengruppe") = PrAllg.screenToDb(cmbPersonenGruppe.Text)
            End If
            dr("Bemerkungen") = PrAllg.screenToDb(txtBemerkungen.Text)
            dr("KuerzErrechnen") = PrAllg.screenToDb(CStr(optKuerzErrechnen.Checked))
            dr("Kuerzfaktor") = PrAllg.screenToDb(txtKuerzfaktor.Text)

            ' drDyn is linked to the person by the same id that was written into dr("id").
            drDyn("PersId") = myPersId

            ' For civil-servant supply, the civil-servant fields go to dr. The dynamics settings
            ' in drDyn are reset first, and the benefit switches and amounts are then filled per
            ' person group.
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                dr("EndeAmtszeit") = PrAllg.screenToDb(txtEndeAmtszeit.Text)
                dr("AbgangAusBv") = PrAllg.screenToDb(CStr(chkAbgangAusBv.Checked))
                dr("Familienzuschlag") = PrAllg.screenToDb(cmbFamilienZuschlag.Text)
                dr("Laufbahn") = PrAllg.screenToDb(cmbLaufbahn.Text)
                dr("Besoldungsgruppe") = PrAllg.screenToDb(cmbBesoldungsGruppe.Text)
                dr("Zulage") = PrAllg.screenToDb(cmbZulage.Text)
                dr("RgfGehaltErrechnen") = PrAllg.screenToDb(CStr(optRgfGehaltErrechnen.Checked))
                ' A salary entry of exactly "0" is stored as DBNull; any other text, including
                ' "0,00" or an empty box, goes through screenToDb.
                If txtRgfGehaltEingabe.Text = "0" Then
                    dr("RgfGehaltEingabe") = System.DBNull.Value
                Else
                    dr("RgfGehaltEingabe") = PrAllg.screenToDb(txtRgfGehaltEingabe.Text)
                End If


                ' Resets the dynamics of all six benefit kinds (Ar, Arh, Ir, Irh, Hr, Stg) to no
                ' dynamic and no limit, with null amounts, waiting times and percentages. The
                ' RenDynProz columns can still be overwritten further down when txtArRenDynProz is
                ' visible.
                drDyn("ArAnwDynArt") = "Keine"
                drDyn("ArAnwDynBetrag") = System.DBNull.Value
                drDyn("ArBegrArt") = "Keine Begrenzung"
                drDyn("ArBegrWert") = System.DBNull.Value
                drDyn("ArWartezeit") = System.DBNull.Value
                drDyn("ArDynWartezeit") = System.DBNull.Value
                drDyn("ArRenDynProz") = System.DBNull.Value
                drDyn("ArhAnwDynArt") = "Keine"
                drDyn("ArhAnwDynBetrag") = System.DBNull.Value
                drDyn("ArhBegrArt") = "Keine Begrenzung"
                drDyn("ArhBegrWert") = System.DBNull.Value
                drDyn("ArhWartezeit") = System.DBNull.Value
                drDyn("ArhDynWartezeit") = System.DBNull.Value
                drDyn("ArhRenDynProz") = System.DBNull.Value
                drDyn("IrAnwDynArt") = "Keine"
                drDyn("IrAnwDynBetrag") = System.DBNull.Value
                drDyn("IrBegrArt") = "Keine Begrenzung"
                drDyn("IrBegrWert") = System.DBNull.Value
                drDyn("IrWartezeit") = System.DBNull.Value
                drDyn("IrDynWartezeit") = System.DBNull.Value
                drDyn("IrRenDynProz") = System.DBNull.Value
                drDyn("IrhAnwDynArt") = "Keine"
                drDyn("IrhAnwDynBetrag") = System.DBNull.Value
                drDyn("IrhBegrArt") = "Keine Begrenzung"
                drDyn("IrhBegrWert") = System.DBNull.Value
                drDyn("IrhWartezeit") = System.DBNull.Value
                drDyn("IrhDynWartezeit") = System.DBNull.Value
                drDyn("IrhRenDynProz") = System.DBNull.Value

                drDyn("HrAnwDynArt") = "Keine"
                drDyn("HrAnwDynBetrag") = System.DBNull.Value
                drDyn("HrBegrArt") = "Keine Begrenzung"
                drDyn("HrBegrWert") = System.DBNull.Value
                drDyn("HrWartezeit") = System.DBNull.Value
                drDyn("HrDynWartezeit") = System.DBNull.Value
                drDyn("HrRenDynProz") = System.DBNull.Value
                drDyn("StgAnwDynArt") = "Keine"
                drDyn("StgAnwDynBetrag") = System.DBNull.Value
                drDyn("StgBegrArt") = "Keine Begrenzung"
                drDyn("StgBegrWert") = System.DBNull.Value
                drDyn("StgWartezeit") = System.DBNull.Value
                drDyn("StgDynWartezeit") = System.DBNull.Value
                drDyn("StgRenDynProz") = System.DBNull.Value

                ' Civil servants never get the active-only restriction; the other branch takes it
                ' from chkNurAktiver.
                drDyn("ArNurAktiver") = False

                'BeamtenVersorgung
                Select Case cmbPersonenGruppe.Text
                    ' For active and fixed-term civil servants, Ar is the entered salary when
                    ' calculation is switched off, otherwise the calculated value from
                    ' txtRechnerisch. Ir is 100 % and Stg 200 %. Hr comes from txtHrWertBeamte
                    ' unless its text starts with "(", which the code treats as no entry and
                    ' stores as DBNull.
                    Case "Aktive(r)", "Beamte auf Zeit"

                        drDyn("ArJN") = True
                        '.Net-Bugbeseitigung aus beamtenversorgungberechnen2007 übernommen; Darum nicht die Dyn prüfen
                        If optRgfGehaltNichtErrechnen.Checked Then
                            drDyn("ArWert") = PrAllg.screenToDb(txtRgfGehaltEingabe.Text)
                        Else
                            drDyn("ArWert") = PrAllg.screenToDb(txtRechnerisch.Text)
                        End If
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = System.DBNull.Value

                        drDyn("IrJN") = True
                        drDyn("IrWert") = "100"
                        drDyn("IrWertArt") = "%"
                        drDyn("IrAbgekuerzt") = False

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = System.DBNull.Value

                        drDyn("HrJN") = True
                        If txtHrWertBeamte.Text.StartsWith("(") Then drDyn("HrWert") = System.DBNull.Value Else drDyn("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        drDyn("HrWertArt") = "%"

                        drDyn("StgJN") = True
                        drDyn("StgWert") = 200
                        drDyn("StgWertArt") = "%"

                    ' Former active civil servants receive exactly the same values as the case
                    ' above.
                    Case "ehem. Aktive(r)"
                        drDyn("ArJN") = True
                        If optRgfGehaltNichtErrechnen.Checked Then
                            drDyn("ArWert") = PrAllg.screenToDb(txtRgfGehaltEingabe.Text)
                        Else
                            drDyn("ArWert") = PrAllg.screenToDb(txtRechnerisch.Text)
                        End If
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = System.DBNull.Value

                        drDyn("IrJN") = True
                        drDyn("IrWert") = "100"
                        drDyn("IrWertArt") = "%"
                        drDyn("IrAbgekuerzt") = False

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = System.DBNull.Value

                        drDyn("HrJN") = True
                        If txtHrWertBeamte.Text.StartsWith("(") Then drDyn("HrWert") = System.DBNull.Value Else drDyn("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        drDyn("HrWertArt") = "%"

                        drDyn("StgJN") = True
                        drDyn("StgWert") = 200
                        drDyn("StgWertArt") = "%"

                    ' Invalids get no Ar benefit; Ir holds the amount from txtBezArWert in EUR,
                    ' while Hr and Stg follow the same rules as for active civil servants.
                    Case "Invalide"
                        drDyn("ArJN") = False
                        drDyn("ArWert") = System.DBNull.Value
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = True
                        drDyn("IrWert") = PrAllg.screenToDb(txtBezArWert.Text)
                        drDyn("IrWertArt") = "EUR"
                        drDyn("IrAbgekuerzt") = False

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = System.DBNull.Value

                        drDyn("HrJN") = True
                        If txtHrWertBeamte.Text.StartsWith("(") Then drDyn("HrWert") = System.DBNull.Value Else drDyn("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        drDyn("HrWertArt") = "%"

                        drDyn("StgJN") = True
                        drDyn("StgWert") = 200
                        drDyn("StgWertArt") = "%"

                    ' Pensioners and benefit recipients carry their current amount in Ar; Ir is
                    ' switched off, and Hr and Stg are handled as for active civil servants.
                    Case "Rentner(in)", "Versorgungsempfänger"
                        drDyn("ArJN") = True
                        drDyn("ArWert") = PrAllg.screenToDb(txtBezArWert.Text)
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = False
                        drDyn("IrWert") = System.DBNull.Value
                        drDyn("IrWertArt") = System.DBNull.Value
                        drDyn("IrAbgekuerzt") = False

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = System.DBNull.Value

                        drDyn("HrJN") = True
                        If txtHrWertBeamte.Text.StartsWith("(") Then drDyn("HrWert") = System.DBNull.Value Else drDyn("HrWert") = PrAllg.screenToDb(txtHrWertBeamte.Text)
                        drDyn("HrWertArt") = "%"

                        drDyn("StgJN") = True
                        drDyn("StgWert") = 200
                        drDyn("StgWertArt") = "%"

                    Case "Witwe(r)"
                        drDyn("ArJN") = False
                        drDyn("ArWert") = System.DBNull.Value
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = False
                        drDyn("IrWert") = System.DBNull.Value
                        drDyn("IrWertArt") = System.DBNull.Value
                        drDyn("IrAbgekuerzt") = False

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = System.DBNull.Value

                        drDyn("HrJN") = True
                        ' Prefixing "0" turns an empty box into "0" and, e.g., "850" into "0850".
                        ' This value bypasses screenToDb, unlike the lifelong-payment orphan case
                        ' below.
                        drDyn("HrWert") = "0" & txtBezHrWert.Text
                        drDyn("HrWertArt") = "EUR"

                        ' Widows get no Stg benefit but keep the value type from cmbStgWertArt,
                        ' whereas both orphan cases store DBNull there.
                        drDyn("StgJN") = False
                        drDyn("StgWert") = System.DBNull.Value
                        drDyn("StgWertArt") = cmbStgWertArt.Text

                    Case "Waise"
                        drDyn("ArJN") = False
                        drDyn("ArWert") = System.DBNull.Value
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = cmbArhWertArt.Text
                        drDyn("IrJN") = False
                        drDyn("IrWert") = System.DBNull.Value
                        drDyn("IrWertArt") = System.DBNull.Value
                        drDyn("IrAbgekuerzt") = False
                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = System.DBNull.Value

                        drDyn("HrJN") = True
                        drDyn("HrWert") = "0" & txtBezHrWert.Text
                        drDyn("HrWertArt") = "EUR"

                        drDyn("StgJN") = False
                        drDyn("StgWert") = System.DBNull.Value
                        drDyn("StgWertArt") = System.DBNull.Value

                    ' Same as Waise, except that HrWert and ArhWertArt go through screenToDb
                    ' instead of being stored with the "0" prefix or as raw text.
                    Case "Waise (lebensl. Zahlung)"
                        drDyn("ArJN") = False
                        drDyn("ArWert") = System.DBNull.Value
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = PrAllg.screenToDb(cmbArhWertArt.Text)
                        drDyn("IrJN") = False
                        drDyn("IrWert") = System.DBNull.Value
                        drDyn("IrWertArt") = System.DBNull.Value
                        drDyn("IrAbgekuerzt") = False
                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = System.DBNull.Value

                        drDyn("HrJN") = True
                        drDyn("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn("HrWertArt") = "EUR"

                        drDyn("StgJN") = False
                        drDyn("StgWert") = System.DBNull.Value
                        drDyn("StgWertArt") = System.DBNull.Value

                End Select
                ' Altersgeld is always false under civil-servant supply; the other branch copies
                ' chkisAltersgeld.
                dr("altersgeld") = False

            Else
                ' For other supply types the switches and amounts come from the check boxes, text
                ' fields and combos of the benefit panel, chosen per group. As above, unlisted
                ' groups leave these drDyn columns untouched.
                drDyn("ArNurAktiver") = chkNurAktiver.Checked
                'nur Atz hat ja keine Bezüge
                'Bezüge durchlaufen
                Select Case cmbPersonenGruppe.Text
                    ' Active members copy every switch and value as entered. ArhJN and IrhJN both
                    ' follow chkAbwHBL, and only this case and the former-active case write vwJN
                    ' and vwWert.
                    Case "Aktive(r)"
                        drDyn("ArJN") = chkArJN.Checked
                        drDyn("ArWert") = PrAllg.screenToDb(txtArWert.Text)
                        drDyn("ArhJN") = chkAbwHBL.Checked
                        drDyn("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = chkIrJN.Checked
                        drDyn("IrWert") = PrAllg.screenToDb(txtIrWert.Text)
                        drDyn("IrWertArt") = cmbIrWertArt.Text
                        ' Here IrAbgekuerzt passes through CStr and screenToDb, while the
                        ' former-active case stores the Boolean directly.
                        drDyn("IrAbgekuerzt") = PrAllg.screenToDb(CStr(chkIrAbgekuerzt.Checked))

                        drDyn("IrhJN") = chkAbwHBL.Checked
                        drDyn("IrhWert") = PrAllg.screenToDb(txtIrhWert.Text)
                        drDyn("IrhWertArt") = cmbIrhWertArt.Text

                        drDyn("HrJN") = chkHrJN.Checked
                        drDyn("HrWert") = PrAllg.screenToDb(txtHrWert.Text)
                        drDyn("HrWertArt") = cmbHrWertArt.Text

                        drDyn("StgJN") = chkStgJN.Checked
                        drDyn("StgWert") = PrAllg.screenToDb(txtStgWert.Text)
                        drDyn("StgWertArt") = cmbStgWertArt.Text


                        drDyn("vwJN") = chkVwJN.Checked
                        drDyn("vwWert") = PrAllg.screenToDb(txtVwWert.Text)

                    Case "ehem. Aktive(r)"
                        drDyn("ArJN") = chkArJN.Checked
                        drDyn("ArWert") = PrAllg.screenToDb(txtArWert.Text)
                        drDyn("ArhJN") = chkAbwHBL.Checked
                        drDyn("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = chkIrJN.Checked
                        drDyn("IrWert") = PrAllg.screenToDb(txtIrWert.Text)
                        drDyn("IrWertArt") = cmbIrWertArt.Text
                        drDyn("IrAbgekuerzt") = chkIrAbgekuerzt.Checked

                        drDyn("IrhJN") = chkAbwHBL.Checked
                        drDyn("IrhWert") = PrAllg.screenToDb(txtIrhWert.Text)
                        drDyn("IrhWertArt") = cmbIrhWertArt.Text

                        drDyn("HrJN") = chkHrJN.Checked
                        drDyn("HrWert") = PrAllg.screenToDb(txtHrWert.Text)
                        drDyn("HrWertArt") = cmbHrWertArt.Text

                        drDyn("StgJN") = chkStgJN.Checked
                        drDyn("StgWert") = PrAllg.screenToDb(txtStgWert.Text)
                        drDyn("StgWertArt") = cmbStgWertArt.Text

                        drDyn("vwJN") = chkVwJN.Checked
                        drDyn("vwWert") = PrAllg.screenToDb(txtVwWert.Text)


                    ' Recipients read the Bez controls. ArhJN, IrAbgekuerzt and StgJN are set only
                    ' when their check box is also visible, so a hidden but checked box stores
                    ' False.
                    Case "Rentner(in)", "Versorgungsempfänger"
                        drDyn("ArJN") = True
                        drDyn("ArWert") = PrAllg.screenToDb(txtBezArWert.Text)
                        'Abweichende höherer Bezug nur anzeigen, wenn sachbearbeiter HBL hat 
                        drDyn("ArhJN") = chkAbwHBL.Checked And chkAbwHBL.Visible
                        drDyn("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = False
                        drDyn("IrWert") = System.DBNull.Value
                        drDyn("IrWertArt") = cmbIrWertArt.Text
                        drDyn("IrAbgekuerzt") = chkIrAbgekuerzt.Checked And chkIrAbgekuerzt.Visible

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = cmbIrhWertArt.Text

                        drDyn("HrJN") = chkBezHrJN.Checked
                        drDyn("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn("HrWertArt") = cmbBezHrWertArt.Text

                        drDyn("StgJN") = chkBezStgJN.Checked And chkBezStgJN.Visible
                        drDyn("StgWert") = PrAllg.screenToDb(txtBezStgWert.Text)
                        drDyn("StgWertArt") = cmbBezStgWertArt.Text


                    ' For widows only Hr is active, always in EUR. ArhWert and IrWert are still
                    ' copied from their boxes even though their switches are stored as False.
                    Case "Witwe(r)"

                        drDyn("ArJN") = False
                        drDyn("ArWert") = System.DBNull.Value
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = PrAllg.screenToDb(txtArhWert.Text)
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = False
                        drDyn("IrWert") = PrAllg.screenToDb(txtIrWert.Text)
                        drDyn("IrWertArt") = cmbIrWertArt.Text
                        drDyn("IrAbgekuerzt") = chkIrAbgekuerzt.Checked

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = cmbIrhWertArt.Text


                        'Witwe hat nur volle Hinterbliebenenrente oder Abfindung - der Quatsch mit 2 Checkboxen muss raus 
                        drDyn("HrJN") = True
                        drDyn("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn("HrWertArt") = "EUR"

                        drDyn("StgJN") = False
                        drDyn("StgWert") = System.DBNull.Value
                        drDyn("StgWertArt") = cmbStgWertArt.Text

                    ' For orphans only Hr is active, in EUR from txtBezHrWert; unlike the widow
                    ' case, ArhWert and IrWert are stored as DBNull.
                    Case "Waise"
                        drDyn("ArJN") = False
                        drDyn("ArWert") = System.DBNull.Value
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = False
                        drDyn("IrWert") = System.DBNull.Value
                        drDyn("IrWertArt") = cmbIrWertArt.Text
                        drDyn("IrAbgekuerzt") = chkIrAbgekuerzt.Checked

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = cmbIrhWertArt.Text

                        'Waise hat nur volle Hinterbliebenenrente - kein Abfindung 
                        '--- auch da muss IrJN,IrhJN,HrJN raus, also gleich so wie beim atz von 9. Mai
                        drDyn("HrJN") = True
                        drDyn("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn("HrWertArt") = "EUR"

                        drDyn("StgJN") = False
                        drDyn("StgWert") = System.DBNull.Value
                        drDyn("StgWertArt") = cmbStgWertArt.Text

                    Case "Waise (lebensl. Zahlung)"
                        drDyn("ArJN") = False
                        drDyn("ArWert") = System.DBNull.Value
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = False
                        drDyn("IrWert") = System.DBNull.Value
                        drDyn("IrWertArt") = cmbIrWertArt.Text
                        drDyn("IrAbgekuerzt") = chkIrAbgekuerzt.Checked

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = cmbIrhWertArt.Text

                        ' da Wert in der Waise (lebensl. Zahlung) stets betragsmäßig und abfindungsmäßig abhängig wird
                        ' und Renten-Waisen ihre Werte ganz ohne Umweg einfach so abgegeben bekommen
                        drDyn("HrJN") = True
                        drDyn("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn("HrWertArt") = "EUR"


                        drDyn("StgJN") = False
                        drDyn("StgWert") = System.DBNull.Value
                        drDyn("StgWertArt") = cmbStgWertArt.Text

                    ' For invalids ArJN follows chkBezRenteAb, Ir is always stored in EUR, and
                    ' IrAbgekuerzt mirrors the ArJN value just written: a checked chkBezRenteAb
                    ' gives True, an unchecked one gives False.
                    Case "Invalide"
                        drDyn("ArJN") = chkBezRenteAb.Checked
                        drDyn("ArWert") = PrAllg.screenToDb(txtBezArWert.Text)
                        drDyn("ArhJN") = False
                        drDyn("ArhWert") = System.DBNull.Value
                        drDyn("ArhWertArt") = cmbArhWertArt.Text

                        drDyn("IrJN") = chkBezIrJN.Checked
                        ' Speichere Betrag dann in DB als EUR ab
                        drDyn("IrWert") = PrAllg.screenToDb(txtBezIrWert.Text)
                        drDyn("IrWertArt") = "EUR"

                        If drDyn("ArJN") = True Then
                            drDyn("IrAbgekuerzt") = True
                        Else
                            drDyn("IrAbgekuerzt") = False
                        End If

                        drDyn("IrhJN") = False
                        drDyn("IrhWert") = System.DBNull.Value
                        drDyn("IrhWertArt") = cmbIrhWertArt.Text

                        drDyn("HrJN") = chkBezHrJN.Checked
                        drDyn("HrWert") = PrAllg.screenToDb(txtBezHrWert.Text)
                        drDyn("HrWertArt") = cmbBezHrWertArt.Text

                        drDyn("StgJN") = chkBezStgJN.Checked
                        drDyn("StgWert") = PrAllg.screenToDb(txtBezStgWert.Text)
                        drDyn("StgWertArt") = cmbBezStgWertArt.Text


                End Select
                dr("altersgeld") = chkisAltersgeld.Checked
            End If

            ' BeamterAufZeit can be True only under civil-servant supply with group Aktive(r) or
            ' ehem. Aktive(r); the group Beamte auf Zeit falls into Case Else here and is stored
            ' as False.
            If cmbVersorgungsart.Text = "Beamtenversorgung" Then
                Select Case cmbPersonenGruppe.Text
                    Case "Aktive(r)", "ehem. Aktive(r)"

                        dr("BeamterAufZeit") = chkIsBeamterAufZeit.Checked
                        ' If screenToDb throws for the election-date text, the column is set to
                        ' DBNull instead of ending the transfer.
                        Try
                            dr("Wahldatum") = PrAllg.screenToDb(txtBAZWahl.Text)
                        Catch ex As Exception
                            dr("Wahldatum") = System.DBNull.Value
                        End Try
                    Case Else
                        dr("BeamterAufZeit") = False
                End Select

            Else
                dr("BeamterAufZeit") = False
            End If
            ' Any exception in this block is discarded, so the deviating Stg fields never make the
            ' transfer fail; values written before the exception stay in drDyn.
            Try
                If gbBezuegeAbw.Visible Then
                    ' The "0" prefix stores an empty box as "0"; both the Ar and the Ir switch
                    ' follow the single chkAbwStg.
                    drDyn("ArStg") = "0" & txtArStg.Text
                    drDyn("IrStg") = "0" & txtIrStg.Text
                    drDyn("ArStgJN") = chkAbwStg.Checked
                    drDyn("IrStgJN") = chkAbwStg.Checked
                    drDyn("ArStgWertArt") = cmbArStgWertArt.Text
                    drDyn("IrStgWertArt") = cmbIrStgWertArt.Text
                Else
                    drDyn("ArStgJN") = False
                    drDyn("IrStgJN") = False
                End If
            Catch ex As Exception
                'keine Anpassung an HPR6 geplant
            End Try

            'Aeltere Loesung
            If GlobalVars.glob_beih Then
                dr("BeihilfeVJN") = chkBeihilfeVBetrag.Checked And chkBeihilfeVBetrag.Visible
                If Not txtBeihilfeVBetrag.Text.StartsWith("(") Then dr("BeihilfeVBetrag") = PrAllg.screenToDb(txtBeihilfeVBetrag.Text) Else dr("BeihilfeVBetrag") = System.DBNull.Value

                dr("BeihilfePJN") = chkBeihilfePBetrag.Checked And chkBeihilfePBetrag.Visible
                If Not txtBeihilfePBetrag.Text.StartsWith("(") Then dr("BeihilfePBetrag") = PrAllg.screenToDb(txtBeihilfePBetrag.Text) Else dr("BeihilfePBetrag") = System.DBNull.Value
            End If


            ' In interim ATZ mode ATZJN is not written and keeps its previous value. In ATZ-only
            ' mode it is forced to True; otherwise it needs chkATZ both checked and visible.
            If vma.isInterimATZ Then
                'ATZ-ATZ hat Pr0ozentsaetze in Rentenysteen und gibt keine echte ATZ-ID ab
            ElseIf GlobalVars.glob_NurAtz Then
                dr("ATZJN") = True
            Else
                dr("ATZJN") = chkATZ.Checked And chkATZ.Visible
            End If

            ' An AnzZahlungen text starting with "(" leaves the column unchanged, whereas
            ' ZinsVorsorge is set to DBNull in that case.
            If Not txtAnzZahlungen.Text.StartsWith("(") Then dr("AnzZahlungen") = PrAllg.screenToDb(txtAnzZahlungen.Text)
            If Not txtPersonZinsFuss.Text.StartsWith("(") Then dr("ZinsVorsorge") = PrAllg.screenToDb(txtPersonZinsFuss.Text) Else dr("ZinsVorsorge") = System.DBNull.Value

            'Beim SB Invalide in DE Versorgungsart Dynamik enthält Invaliden renteab 
            'da bei Invaliden bei uns die renteab der Renter Eingabefeld ist
            If cmbPersonenGruppe.Text = "Invalide" And cmbVersorgungsart.Text = "Dynamik" Then
                If Not txtBezRenteAb.Text.StartsWith("(") Then dr("RenteAb") = PrAllg.screenToDb(txtBezRenteAb.Text) Else dr("RenteAb") = "0"
            Else
                'Fehlerbehandlung: In der Regel wird auf dem Bestand ohne Merker für einen Dynamik-Erhöhungsvorgang 3000 für die Renteab
                'gespeichert (Aufruf der Berechnungen aus dem Bestand und nicht aus einem frisch erzeugten Erhöhungsvorgang heraus). Das
                'hängt damit zusammen, dass der Wert gemerert wird, wenn/solange ein Erhöhungsvorgang bearbeitet wird. Da die renteAb
                'aber auch in der Datenbank abgelegt wird, kann es Fälle geben, wo nicht Microsoft.VisualBasics.Leer (3000), sondern falsche
                'Werte (evtl. 00:00:00) in der Renteab stehen (da ohne Dyn meist invisible , Wert aber trotzdem gespeichert wurde - 
                'erst wir haben sie sichtbar gemacht). Um einen Fehler in der PersonToData zu vermeiden, wird sonst 0 gespeichert
                If Not txtRenteAb.Text.StartsWith("(") AndAlso txtRenteAb.Visible = True Then
                    dr("RenteAb") = PrAllg.screenToDb(txtRenteAb.Text)
                Else
                    dr("RenteAb") = "0"
                End If
            End If

            ' These two values are written only when present; a text starting with "(" leaves the
            ' previous column content in place.
            If Not txtAnrSVJahre.Text.StartsWith("(") Then dr("AnrSVJahre") = PrAllg.screenToDb(txtAnrSVJahre.Text)
            If Not txtAnrSVProzent.Text.StartsWith("(") Then dr("AnrSVProzent") = PrAllg.screenToDb(txtAnrSVProzent.Text)


            ' One entered percentage is copied to the RenDynProz of all six benefit kinds,
            ' overriding the DBNull values set in the civil-servant branch. When the box is hidden
            ' or shows "(", the earlier values remain.
            If txtArRenDynProz.Visible AndAlso Not txtArRenDynProz.Text.StartsWith("(") Then
                drDyn("ArRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                drDyn("ArhRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                drDyn("IrRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                drDyn("IrhRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                drDyn("HrRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)
                drDyn("StgRenDynProz") = PrAllg.screenToDb(txtArRenDynProz.Text)

            End If


            ' RenteBis and FinBeg follow the same rule: a text starting with "(" leaves the column
            ' unchanged.
            If Not txtRenteBis.Text.StartsWith("(") Then dr("RenteBis") = PrAllg.screenToDb(txtRenteBis.Text) 'RenteBis
            If Not cmbFinanzierungsBeginn.Text.StartsWith("(") Then dr("FinBeg") = PrAllg.screenToDb(cmbFinanzierungsBeginn.Text) 'FinBeg

            ' Blank or whitespace-only text stores DBNull; otherwise the text is stored untrimmed
            ' and without screenToDb.
            If txtBeteiligungsfaktor.Text.Trim.Length = 0 Then
                dr("Beteiligung") = System.DBNull.Value
            Else
                dr("Beteiligung") = txtBeteiligungsfaktor.Text
            End If

            ' The ATZ subform receives dr only after all person fields have been set here, so
            ' anything it writes comes after these values.
            If Not Me.lofFrmATZ Is Nothing Then

                lofFrmATZ.saveATZ(dr)
            End If

            ' Any exception here is passed on to the outer handler, so the call returns error
            ' text instead of success.
            If PrConst.VDWBVersion Then
                Try
                    If Me.txtTORROMEXDatVO.Text = "" Then
                        dr("VODAT") = System.DBNull.Value
                    Else
                        dr("VODAT") = Me.txtTORROMEXDatVO.Text
                    End If
                    dr("Nachtrag1") = Me.txtTORROMEXNach1.Text
                    dr("Nachtrag2") = Me.txtTORROMEXNach2.Text
                    dr("Nachtrag3") = Me.txtTORROMEXNach3.Text
                    If Me.txtTORROMEXDatBeginnRente.Text = "" Then
                        dr("BeginnRente") = System.DBNull.Value
                    Else
                        dr("BeginnRente") = Me.txtTORROMEXDatBeginnRente.Text
                    End If
                    If Me.txtTORROMEXUnverfallbar.Text = "" Then
                        dr("unverfallbar") = System.DBNull.Value
                    Else
                        dr("unverfallbar") = Me.txtTORROMEXUnverfallbar.Text
                    End If
                Catch ex As Exception
                    Throw
                End Try


            End If


        Catch ex As Exception
            ' Every exception raised inside the outer Try ends here. The caller gets the German
            ' prefix, a line break and the exception message, and columns already written stay
            ' changed.
            Return "Fehler beim Speichern der Person: " & vbCrLf & ex.Message
        End Try
        ' An empty string signals that all values were transferred.
        Return ""
    End Function

End Class
