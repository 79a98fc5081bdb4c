' Loads one person and its dependent tables from the database and copies their values into the
' person panel of the form, creating a blank person when the id is -1 or matches no row.
' fillPnlPerson builds one multi-table dataset keyed by table name, finds the Mandant (from the
' Person row or the selected list item) and loads its row. Settings missing on the person are then
' filled from the Mandant row or from calculation-basis defaults, and those are shown in
' parentheses. Along the way it sets shared buffer fields (buf_*, glob_z, the
' isDynamik/isKapital/isBeamtenVersorgung flags) and calls other fill routines for results,
' jubilee, ATZ, Beihilfe and vectors. reactOnChanges and doNothing keep change handlers quiet
' while controls are set. Finally blocks close connections, reset the Bewertungsverfahren and end
' the wait screen.
Imports System.Windows.Forms
Imports System.Drawing
Imports HPR6.PrAllg
Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False only when no Mandant row is found. Every other path returns True, including
    ''' runs where errors were caught and reported by message. Because id is ByVal, setting it to -1
    ''' or to a new sequence value changes only the local copy.
    ''' </summary>
    Private Function fillPnlPerson(ByVal id As Long) As Boolean
        Dim lngMID As Long
        Static ob_cache As cache = Nothing
        ' Static, so it is True only on the first call for this form instance; the field lengths
        ' from setMaxLengthPerson are applied once and then kept.
        Static isNewPerson As Boolean = True
        Dim tmpDataRow As Collection
        Dim tmpDataTable As DataTable
        Dim rowMandant As DataRow
        Dim rowPerson As DataRow = Nothing
        Dim rowPersonDyn As DataRow = Nothing

        ' A fresh cache for each call, passed to the valuation setup, the retirement-age
        ' calculation, the interest lookup and the jubilee, ATZ and Beihilfe fills, so they share
        ' lookups within this one load.
        Dim tmpCache As New cache
        Static isNewCache As Boolean = False

        berechenePersonOnScreen = True
        ' Keeps change handlers from reacting while controls are filled; it is set back to True
        ' only after the outer Try at the end of the function.
        reactOnChanges = False
        PrAllg.show_msg("", Nothing, True, MsgBoxStyle.Exclamation)

        ' Paired with ScreenWait(False) in the outermost Finally, so the wait screen ends on every
        ' exit, including the early Return False.
        ScreenWait(True, "")

        Try

            ' The reference date is used later for the orphan/widow age formula, the salary
            ' calculation and the default transition date in the distribution tab.
            rgBerechnungsStichTag = rechengrundlagen.getRGa("Stichtag", PrConst.defStichtag)

            Try

                ' The result of the lock check for this id decides whether the person tab can be
                ' edited.
                tabPerson.Enabled = handle_sperre(-1, id)

                Dim sql As String = "select * from Person where id = " & id

                Try

                    ' Liquidity state is reset before its table is reloaded for the new person.
                    If glob_liquiditaet Then
                        modLiquidität.reset()
                    End If

                    ' Each call replaces the whole dataset, so nothing from the previously shown
                    ' person is kept. The second argument of each Add is the key later used with
                    ' DataTable(...).
                    mdsPersonen = New clsMultiDS(sql, "Person", hpr5Conn, False, Nothing, True)

                    mdsPersonen.Add("Select * from PersDyn where PersId=" & id, "PersDyn", False, Nothing, True)

                    mdsPersonen.Add("Select * from PersVek where PersId=" & id & " order by VektorArt,Jahr", "PersVek", False, Nothing, True)

                    ' The ORDER BY on Jahr sets the row order of the reduction-factor grid filled
                    ' further down.
                    mdsPersonen.Add("Select * from PersTZ where PersId=" & id & " order by Jahr", "PersTZ", False, Nothing, True)

                    mdsPersonen.Add("Select * from PersTW where PersId=" & id & " order by Stichtag", "PersTW", False, Nothing, True)

                    mdsPersonen.Add("Select * from PersErg where PersId=" & id, "PersErg", False, Nothing, True)

                    mdsPersonen.Add("Select * from PersErg2 where PersId=" & id, "PersErg2", False, Nothing, True)

                    mdsPersonen.Add("Select * from PersJub where Persid = " & id & " order by jahr", "PersJub", False, Nothing, True)

                    mdsPersonen.Add("Select * from PersErgZinsen where Persid = " & id & " order by jahr", "PersErgZinsen", False, Nothing, True)

                    If glob_liquiditaet Then
                        mdsPersonen.Add("SELECT * from PersLiq where PersId=" & id & " order by AlterAmSt", "PersLiq", False, Nothing, False)
                    End If

                    ' If loading this optional table fails, the error is ignored and the rest of
                    ' the load goes on.
                    Try
                        If PrConst.EVTAVIKVersion Then
                            mdsPersonen.Add("Select * from PersAnrGRV where Persid = " & id, "PersAnrGRV", False, Nothing, True)
                        End If
                    Catch ex As Exception

                    End Try

                    ' An id that matches no stored person is treated like -1, so the new-person
                    ' path runs below.
                    If mdsPersonen.DataTable("Person").Rows.Count = 0 And id > -1 Then
                        id = -1
                    End If

                    ' Set back to False at the start of the second phase, after all controls have
                    ' been filled.
                    doNothing = True

                    If id > -1 Then
                        lngMID = mdsPersonen.DataTable("Person").Rows(0).Item("MID")
                    Else
                        ' If no Mandant is selected, lngMID stays 0 after the message. The Mandant
                        ' query then finds no row when no Mandant has id 0, and the function
                        ' returns False further down.
                        If lstMandanten.SelectedItems.Count = 0 Then
                            MsgBox("Bitte markieren Sie zuerst den Mandant unter dem die Person erstellt werden soll.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                        Else
                            lngMID = lstMandanten.SelectedItems(0).Tag
                        End If
                    End If

                    ' Sets the valuation method for this Mandant. It is undone by
                    ' resetBewertungsverfahren in the Finally blocks and again at the end.
                    rechengrundlagen.setBewertungsverfahren(lngMID, tmpCache)

                    ' 65 is the fallback when the setting has no value.
                    rgRenteAb = rechengrundlagen.getSettetRG("RenteAb", 65)

                    ' This query needs lngMID, so it can only be added after the Mandant has been
                    ' resolved. Its columns provide the defaults used later for payments per year,
                    ' HrWert, AnrSVProzent and the orphan end age.
                    mdsPersonen.Add("Select id,BilMon,RenteAb," & _
                                          "Bundesland,WaisenEndAlter,ZinsGrundLage,RechnungsZins,AnrSVProzent," & _
                                          "AnzZahlungen,HrWert,RechnungsZinsATZ,RechnungsZinsBH," & _
                                          "finBeg,bewertungsverfahren,mandantname from Mandant where Id=" & lngMID, "Mandant", False, Nothing, True)

                    ' When a search filter is active, the Mandant list selection is moved to this
                    ' person's Mandant. The loop stops at the first item whose Tag equals lngMID.
                    If searchFilter Then


                        lstMandanten.SelectedItems.Clear()

                        For Each lvi As ListViewItem In lstMandanten.Items

                            If lvi.Tag = lngMID Then

                                lvi.Selected = True

                                Exit For
                            End If

                        Next

                    End If

                    ' New-person path. The id comes from the dataset's Person sequence. The
                    ' ATZ-only or jubilee-only preset is applied first and is then overridden by
                    ' mVersArt/mPersGruppe when those are not blank.
                    If id = -1 Then

                        isPersonNew = True

                        id = mdsPersonen.GetNextSequence("Person", True)

                        txtPersonId.Text = id

                        txtPersonMID.Text = lngMID

                        If glob_NurAtz Or glob_NurJubi Then
                            cmbVersorgungsart.Text = "Dynamik"
                            cmbPersonenGruppe.Text = "Aktive(r)"
                        End If

                        If mVersArt.Trim <> "" Then

                            cmbVersorgungsart.Text = mVersArt

                            If mPersGruppe.Trim <> "" Then
                                cmbPersonenGruppe.Text = mPersGruppe
                            End If

                        End If

                        frmBestandFunc.clearBeamtenVektorOnScreen(grdVektoren)

                    Else

                        isPersonNew = False
                        txtPersonId.Text = id
                    End If


                Catch ex As Exception
                    ' Rethrows after the Finally below has closed the connection; the outer Catch
                    ' then shows the message with its stack trace.
                    Throw
                Finally
                    If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()

                End Try


                ' Makes sure a current Person row exists. When the table does not have exactly one
                ' row (for a new person it has none), a new row with this id is added, so the
                ' field reads below get DBNull instead of failing.
                tmpDataTable = mdsPersonen.DataTable("Person")

                If tmpDataTable.Rows.Count = 1 Then
                    rowPerson = tmpDataTable.Rows(0)
                Else
                    rowPerson = tmpDataTable.NewRow
                    rowPerson("id") = id

                    tmpDataTable.Rows.Add(rowPerson)
                End If

                ' Same rule for PersDyn, keyed by PersId.
                tmpDataTable = mdsPersonen.DataTable("PersDyn")

                If tmpDataTable.Rows.Count = 1 Then
                    rowPersonDyn = tmpDataTable.Rows(0)
                Else
                    rowPersonDyn = tmpDataTable.NewRow
                    rowPersonDyn("PersId") = id

                    tmpDataTable.Rows.Add(rowPersonDyn)
                End If

                ' For a new person the row has no MID yet, so the lngMID already written to the
                ' text box stays.
                If (rowPerson("MID") & "").ToString.Length > 0 Then
                    txtPersonMID.Text = rowPerson("MID") & ""
                End If

                If isNewPerson Then

                    setMaxLengthPerson(mdsPersonen.DataTable("Person"), mdsPersonen.DataTable("PersDyn"))
                    isNewPerson = False

                End If

                txtRechnerisch.Text = ""

                ' Stays True while the type and group combos are set, and is cleared just before
                ' buildPersonenDatenAnsicht builds the view.
                ansichtNicht = True


                ' When no Mandant row exists, the function returns False here. It first resets the
                ' Bewertungsverfahren and closes systemTabellen; the Finally blocks close the
                ' connection and end the wait screen. The steps after the outer Try are skipped, so
                ' reactOnChanges stays False and doNothing stays True.
                If mdsPersonen.DataTable("Mandant").Rows.Count = 0 Then
                    rechengrundlagen.resetBewertungsverfahren()
                    systemTabellen.closeConn()
                    Return False
                End If

                rowMandant = mdsPersonen.DataTable("Mandant").Rows(0)

                ' Without a valid birth date, the current date stands in. The age formula below
                ' then uses the current year as the birth year.
                If IsDate(rowPerson("GebDat") & "") Then
                    buf_gebdat = rowPerson("GebDat")
                Else
                    buf_gebdat = Now()
                End If

                If glob_beamt Then
                    getBundesland(mdsPersonen, rgBerechnungsStichTag)

                    checkBesoldung()

                End If

                ' The stored value "Gehaltsabhängig" is shown as "Dynamik". When the value is
                ' empty, Beamtenversorgung is preferred if the combo offers it, otherwise Dynamik,
                ' and the choice is written back to the row.
                If rowPerson("Versorgungsart") & "" <> "" Then

                    If rowPerson("Versorgungsart") = "Gehaltsabhängig" Then
                        cmbVersorgungsart.Text = "Dynamik"
                    Else
                        cmbVersorgungsart.Text = rowPerson("Versorgungsart")
                    End If


                Else
                    ob_cache = Nothing

                    txtPersonNummer.Focus()

                    If cmbVersorgungsart.Text = "" Then

                        If cmbVersorgungsart.Items.Contains("Beamtenversorgung") Then
                            cmbVersorgungsart.Text = "Beamtenversorgung"
                        Else
                            cmbVersorgungsart.Text = "Dynamik"
                        End If

                    End If

                    rowPerson("Versorgungsart") = cmbVersorgungsart.Text

                End If
                buf_sd_versregel = cmbVersorgungsart.Text

                isDynamik = False
                isKapital = False
                isBeamtenVersorgung = False

                ' At most one of the three flags is set; any other pension type leaves all three
                ' False.
                Select Case buf_sd_versregel
                    Case "Beamtenversorgung"
                        isBeamtenVersorgung = True
                    Case "Dynamik"
                        isDynamik = True
                    Case "Kapitalzusage"
                        isKapital = True
                End Select

                ' An empty group falls back to the first combo item, and that text is written back
                ' into the row.
                If rowPerson("Personengruppe") & "" <> "" Then

                    cmbPersonenGruppe.Text = rowPerson("Personengruppe")

                Else

                    If cmbPersonenGruppe.Text = "" Then
                        cmbPersonenGruppe.SelectedIndex = 0
                    End If

                    rowPerson("Personengruppe") = cmbPersonenGruppe.Text

                End If

                buf_sd_dv = cmbPersonenGruppe.Text

                ansichtNicht = False

                buildPersonenDatenAnsicht()

                txtPersonNummer.Text = rowPerson("PersNr") & ""

                txtPersonName.Text = rowPerson("Name") & ""

                txtGebDat.Text = rowPerson("GebDat") & ""


                ' A numeric gender is stored 1-based: value 2 selects index 1. buf_geschlecht is 1
                ' only for "weiblich"; everything else, including no selection, gives 0.
                If rowPerson("Geschlecht") & "" = "" Then
                    cmbGeschlecht.SelectedIndex = -1
                ElseIf IsNumeric(rowPerson("Geschlecht") & "") Then
                    cmbGeschlecht.SelectedIndex = rowPerson("Geschlecht") - 1
                Else
                    cmbGeschlecht.Text = rowPerson("Geschlecht")
                End If

                Select Case cmbGeschlecht.Text
                    Case "weiblich"
                        buf_geschlecht = 1
                    Case Else
                        buf_geschlecht = 0
                End Select


                txtGebDatPartner.Text = rowPerson("GebDatPartner") & ""
                txtPersonZusatzInfo1.Text = rowPerson("ZusatzInfo1") & ""
                txtPersonZusatzInfo2.Text = rowPerson("ZusatzInfo2") & ""


                isFWB = False

                ' Retirement age is resolved only for stored persons. A new person gets empty age
                ' fields instead.
                If Not isPersonNew Then


                    If isBeamtenVersorgung Then


                        ' Unlike gender, a numeric Zulage is used directly as a 0-based index.
                        ' Both fire-brigade variants set isFWB.
                        If rowPerson("Zulage") & "" = "" Then
                            cmbZulage.SelectedIndex = 0
                        ElseIf IsNumeric(rowPerson("Zulage") & "") Then
                            cmbZulage.SelectedIndex = rowPerson("Zulage")
                        Else
                            cmbZulage.Text = rowPerson("Zulage")
                        End If

                        buf_zulage = cmbZulage.Text

                        If buf_zulage = "Feuerwehrzulage" Or buf_zulage = "Feuerwehrbeamter ohne Feuerwehrzulage" Then
                            isFWB = True
                        Else
                            isFWB = False
                        End If


                        ' Compared as the string "True", so DBNull (which becomes "") gives False.
                        Dim readWert As Object = rowPerson("KuerzErrechnen") & ""

                        If readWert = "True" Then
                            buf_kuerzErrechnen = True
                        Else
                            buf_kuerzErrechnen = False
                        End If

                    Else
                        isFWB = False

                        buf_kuerzErrechnen = False
                        buf_zulage = ""

                    End If

                    ' A stored positive RenteAb wins and is shown without parentheses. Otherwise
                    ' the age is derived by person group and shown in parentheses to mark it as
                    ' calculated.
                    If CBool(IsNumeric(rowPerson("RenteAb") & "") & "") AndAlso (rowPerson("RenteAb") & "") > 0 Then

                        buf_Altersrente_ab = rowPerson("RenteAb")

                        txtRenteAb.Text = buf_Altersrente_ab
                        txtBezRenteAb.Text = buf_Altersrente_ab

                    Else

                        Select Case ("" & rowPerson("personengruppe")).ToString
                            Case "Aktive(r)", "Beamte auf Zeit", "ehem. Aktive(r)"

                                ' "0" & value makes DBNull read as "0" and 0 read as "00", so both
                                ' count as zero. fn_buf_ktab has to fill buf_ktab before
                                ' getRenteAbmitAnhebung uses it.
                                If IsNumeric("0" & rowPerson("RenteAb")) AndAlso ("0" & rowPerson("RenteAb")) = 0 Then
                                    fn_buf_ktab(rowPerson("Versorgungsart") & "", rowPerson, mdsPersonen.DataTable("PersTZ").Select("persid>-0"), txtGebDat.Text)


                                    buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung(rowPerson("RenteAb") & "",
                                                                                rowPerson("MID") & "",
                                                                                rowPerson("gebdat") & "", rowPerson("Personengruppe") & "", rowPerson("zulage") & "",
                                                                                rowPerson("DatumErstZugang") & "",
                                                                                rowPerson("laufbahn") & "", buf_ktab, CBool(rowPerson("KuerzErrechnen")), tmpCache, isBeamtenVersorgung)

                                    txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                    txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"

                                Else

                                    If Not IsNumeric(rowPerson("RenteAb")) Then


                                        buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung(rowPerson("RenteAb") & "",
                                                                                   rowPerson("MID") & "",
                                                                                   rowPerson("gebdat") & "", rowPerson("Personengruppe") & "", rowPerson("zulage") & "",
                                                                                   rowPerson("DatumErstZugang") & "",
                                                                                   rowPerson("laufbahn") & "", buf_ktab, CBool(rowPerson("KuerzErrechnen")), tmpCache, isBeamtenVersorgung)

                                    Else

                                        buf_Altersrente_ab = rowPerson("RenteAb")

                                    End If

                                    txtRenteAb.Text = rowPerson("RenteAb") & ""
                                    txtBezRenteAb.Text = rowPerson("RenteAb") & ""

                                End If

                                ' Both branches end here, so for these groups the text boxes
                                ' always show the resulting age in parentheses.
                                txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"

                            Case "Waise", "Witwe(r)"

                                ' Fallback age from years alone: reference date in 2024 and birth
                                ' in 1950 give 2024 - 1950 - 2 = 72.
                                buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2

                            Case "Invalide", "Waise (lebensl. Zahlung)"

                                ' The "0"-prefixed string is compared as a number, so a stored 63
                                ' reads as "063", which is greater than 0, and is used as is.
                                If "0" & rowPerson("RenteAb") > 0 Then
                                    buf_Altersrente_ab = rowPerson("RenteAb")
                                Else

                                    ' Without a stored age, the age is calculated with empty
                                    ' Zulage, first-entry date and Laufbahn and with
                                    ' KuerzErrechnen False.
                                    fn_buf_ktab(rowPerson("Versorgungsart") & "", rowPerson, mdsPersonen.DataTable("PersTZ").Select("persid>-0"), txtGebDat.Text)

                                    If isBeamtenVersorgung Then

                                        buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung("",
                                                                                   rowPerson("MID") & "",
                                                                                   rowPerson("gebdat") & "", rowPerson("personengruppe") & "", "", "", "", buf_ktab, False, tmpCache, isBeamtenVersorgung)

                                    Else

                                        buf_Altersrente_ab = RentenEintritt.getRenteAbmitAnhebung("",
                                                                                   rowPerson("MID") & "",
                                                                                   rowPerson("gebdat") & "", rowPerson("personengruppe") & "", "", "", "", buf_ktab, False, tmpCache, isBeamtenVersorgung)

                                    End If

                                End If


                                txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"

                            Case Else

                                ' Other groups use a stored positive value, or else the
                                ' year-difference formula, and their age fields are cleared.
                                If Not IsNumeric(rowPerson("RenteAb") & "") Then

                                    buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2

                                Else

                                    If "0" & rowPerson("RenteAb") > 0 Then
                                        buf_Altersrente_ab = rowPerson("RenteAb")
                                    Else
                                        buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                                    End If

                                End If

                                txtRenteAb.Text = ""
                                txtBezRenteAb.Text = ""

                        End Select
                    End If

                    ' Ages above 115 are reported and glob_z becomes 0; otherwise glob_z carries
                    ' the resolved age.
                    If buf_Altersrente_ab > 115 Then
                        MsgBox("Renteneintrittsalter falsch", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HPR Pensionsrückstellung")
                        glob_z = 0
                    Else
                        glob_z = buf_Altersrente_ab
                    End If

                Else

                    txtRenteAb.Text = ""
                    txtBezRenteAb.Text = ""

                End If

                lblStatus.Text = rowPerson("Status") & ""
                lblFehlertext.Text = (rowPerson("Fehlertext") & "").ToString.Replace(vbCrLf, " ")

                lblErgebnisDatum.Text = rowPerson("Datum") & ""

                txtDatumZusage.Text = rowPerson("DatumZusage") & ""

                txtDatumErstZugang.Text = rowPerson("DatumErstZugang") & ""

                ' Errors while filling the jubilee panel are ignored so the rest of the person
                ' still loads.
                If glob_Jubilaeum Then
                    Try
                        fillPnlJub(mdsPersonen.DataTable("PersJub"), tmpCache)
                    Catch ex As Exception

                    End Try
                End If

                If glob_atz Then
                    Try
                        Dim datRentenEintritt As Date

                        ' A retirement date is derived only when a birth date is present and the
                        ' age is positive. Otherwise the default Date (Nothing) is passed to the
                        ' ATZ fill.
                        If txtGebDat.Text <> "" AndAlso buf_Altersrente_ab > 0 Then
                            datRentenEintritt = RentenEintritt.getRentenEintrittsDatum(buf_Altersrente_ab, txtGebDat.Text)
                        Else
                            datRentenEintritt = Nothing
                        End If

                        fillPnlATZ(rowPerson, datRentenEintritt, lngMID, tmpCache)
                    Catch ex As Exception

                    End Try

                End If

                Dim datRentenEintritt2 As Date

                ' In ATZ-only mode the stored ATZ retirement date is preferred, and the detail
                ' fields in the Else branch are not filled.
                If glob_NurAtz Then

                    If Not IsDBNull(rowPerson("ATZRentenEintritt")) Then

                        datRentenEintritt2 = rowPerson("ATZRentenEintritt")

                    ElseIf txtGebDat.Text <> "" AndAlso buf_Altersrente_ab > 0 Then

                        datRentenEintritt2 = RentenEintritt.getRentenEintrittsDatum(buf_Altersrente_ab, txtGebDat.Text)

                    Else
                        datRentenEintritt2 = Nothing
                    End If

                Else

                    txtBeteiligungsfaktor.Text = rowPerson("Beteiligung") & ""

                    txtDatumAnrBeg.Text = rowPerson("DatumAnrBeg") & ""

                    txtDatumAbgang.Text = rowPerson("DatumAbgang") & ""

                    txtEndeAmtszeit.Text = rowPerson("EndeAmtszeit") & ""

                    chkAbgangAusBv.Checked = CBool(rowPerson("AbgangAusBv"))

                    txtBemerkungen.Text = rowPerson("Bemerkungen") & ""


                    ' The row status is set to "Geändert" on every load in this branch, after
                    ' lblStatus has already shown the stored status.
                    rowPerson("Status") = "Geändert"

                    ' Each option pair is set as exact opposites, so one button of the pair is
                    ' always checked.
                    optKuerzErrechnen.Checked = CBool(rowPerson("KuerzErrechnen"))
                    optKuerzNichtErrechnen.Checked = Not optKuerzErrechnen.Checked
                    txtKuerzfaktor.Text = rowPerson("Kuerzfaktor") & ""

                    optRgfGehaltErrechnen.Checked = CBool(rowPerson("RgfGehaltErrechnen"))
                    optRgfGehaltNichtErrechnen.Checked = Not optRgfGehaltErrechnen.Checked

                    ' The format code passed to numToText depends on whether the salary is
                    ' calculated or entered.
                    If optRgfGehaltErrechnen.Checked Then
                        txtRgfGehaltEingabe.Text = numToText("" & rowPerson("RgfGehaltEingabe"), "JJ2J", 1)
                    Else
                        txtRgfGehaltEingabe.Text = numToText("" & rowPerson("RgfGehaltEingabe"), "JN2J", 1)
                    End If

                    ' The items are rebuilt from the current Bundesland object before the
                    ' selection, so a stored numeric index refers to this list. Without a
                    ' Bundesland object the list stays empty.
                    cmbFamilienZuschlag.Items.Clear()

                    If (Not _modBundesland.clsbundesland Is Nothing) Then
                        cmbFamilienZuschlag.Items.AddRange(_modBundesland.clsbundesland.getFamZuComboBoxItems(systemTabellen.rgBesTab))
                    End If

                    ' A numeric Familienzuschlag or Laufbahn is a 0-based index. When empty,
                    ' Familienzuschlag gets no selection and Laufbahn selects the first item.
                    If rowPerson("Familienzuschlag") & "" = "" Then
                        cmbFamilienZuschlag.SelectedIndex = -1
                    ElseIf IsNumeric(rowPerson("Familienzuschlag") & "") Then
                        cmbFamilienZuschlag.SelectedIndex = rowPerson("Familienzuschlag")
                    Else
                        cmbFamilienZuschlag.Text = rowPerson("Familienzuschlag")
                    End If

                    If rowPerson("Laufbahn") & "" = "" Then
                        cmbLaufbahn.SelectedIndex = 0
                    ElseIf IsNumeric(rowPerson("Laufbahn") & "") Then
                        cmbLaufbahn.SelectedIndex = rowPerson("Laufbahn")
                    Else
                        cmbLaufbahn.Text = rowPerson("Laufbahn")
                    End If


                    If rowPerson("Besoldungsgruppe") & "" = "" Then

                        If cmbBesoldungsGruppe.Items.Count > 0 Then cmbBesoldungsGruppe.SelectedIndex = 0

                    Else
                        cmbBesoldungsGruppe.Text = rowPerson("Besoldungsgruppe")
                    End If

                    chkArJN.Checked = CBool(rowPersonDyn("ArJN"))

                    ' For an invalid civil servant, the disability amount (IrWert) is shown in the
                    ' benefit field; otherwise the retirement amount fills both fields.
                    If (rowPerson("Versorgungsart") & "") = "Beamtenversorgung" AndAlso (rowPerson("Personengruppe") & "") = "Invalide" Then
                        txtBezArWert.Text = numToText(rowPersonDyn("IrWert"), "JN2J", 1)
                    Else
                        txtArWert.Text = numToText(rowPersonDyn("ArWert"), "JN2J", 1)
                        txtBezArWert.Text = numToText(rowPersonDyn("ArWert"), "JN2J", 1)
                    End If

                    ' Deviating increase rates apply only to active and former active persons;
                    ' others get chkAbwStg cleared. Errors in this block are ignored.
                    Try
                        If rowPerson("Personengruppe") = "Aktive(r)" Or rowPerson("Personengruppe") = "ehem. Aktive(r)" Then

                            txtArStg.Text = numToText(rowPersonDyn("ArStg"), "JN2J", 1)
                            txtIrStg.Text = numToText(rowPersonDyn("IrStg"), "JN2J", 1)
                            If rowPersonDyn("ArStgJN") Is System.DBNull.Value Then
                                chkAbwStg.Checked = False
                            Else
                                chkAbwStg.Checked = CBool(rowPersonDyn("ArStgJN"))
                            End If

                            If rowPersonDyn("ArStgWertArt") & "" = "" Then
                                cmbArStgWertArt.SelectedIndex = 0
                                cmbIrStgWertArt.SelectedIndex = 0
                            Else
                                cmbArStgWertArt.Text = rowPersonDyn("ArStgWertArt") & ""
                                cmbIrStgWertArt.Text = rowPersonDyn("IrStgWertArt") & ""
                            End If


                        Else
                            chkAbwStg.Checked = False
                        End If
                    Catch ex As Exception
                    End Try
                    chkNurAktiver.Checked = CBool(rowPersonDyn("ArNurAktiver"))

                    ' Both value kinds are always reset to the first item and then to "EUR",
                    ' whatever is stored.
                    cmbArWertArt.SelectedIndex = 0
                    cmbArWertArt.Text = "EUR"
                    cmbVermoegensWert.SelectedIndex = 0
                    cmbVermoegensWert.Text = "EUR"

                    chkAbwHBL.Checked = CBool(rowPersonDyn("ArhJN"))

                    txtArhWert.Text = numToText(rowPersonDyn("ArhWert"), "JN2J", 1)

                    If rowPersonDyn("ArhWertArt") & "" = "" Then
                        cmbArhWertArt.SelectedIndex = 0
                    Else
                        cmbArhWertArt.Text = rowPersonDyn("ArhWertArt")
                    End If


                    chkIrJN.Checked = CBool(rowPersonDyn("IrJN"))
                    chkBezIrJN.Checked = CBool(rowPersonDyn("IrJN"))
                    txtIrWert.Text = numToText(rowPersonDyn("IrWert"), "JN2J", 1)
                    txtBezIrWert.Text = numToText(rowPersonDyn("IrWert"), "JN2J", 1)

                    If rowPersonDyn("IrWertArt") & "" = "" Then
                        cmbIrWertArt.SelectedIndex = 0
                    Else
                        cmbIrWertArt.Text = rowPersonDyn("IrWertArt")
                    End If

                    chkIrAbgekuerzt.Checked = CBool(rowPersonDyn("IrAbgekuerzt") & "")
                    chkBezRenteAb.Checked = CBool(rowPersonDyn("IrAbgekuerzt") & "")

                    txtIrhWert.Text = numToText(rowPersonDyn("IrhWert"), "JN2J", 1)

                    If rowPersonDyn("IrhWertArt") & "" = "" Then
                        cmbIrhWertArt.SelectedIndex = 0
                    Else
                        cmbIrhWertArt.Text = rowPersonDyn("IrhWertArt")
                    End If

                    chkHrJN.Checked = CBool(rowPersonDyn("HrJN"))
                    chkBezHrJN.Checked = CBool(rowPersonDyn("HrJN"))

                    txtHrWert.Text = numToText(rowPersonDyn("HrWert"), "JN2J", 1)
                    txtBezHrWert.Text = numToText(rowPersonDyn("HrWert"), "JN2J", 1)


                    If rowPersonDyn("HrWertArt") & "" = "" Then
                        cmbHrWertArt.SelectedIndex = 0
                    Else
                        cmbHrWertArt.Text = rowPersonDyn("HrWertArt")
                    End If

                    cmbBezHrWertArt.Text = cmbHrWertArt.Text

                    chkStgJN.Checked = CBool(rowPersonDyn("StgJN") & "")
                    chkVwJN.Checked = CBool(rowPersonDyn("VwJN") & "")
                    chkBezStgJN.Checked = CBool(rowPersonDyn("StgJN") & "")

                    txtVwWert.Text = rowPersonDyn("VwWert") & ""
                    txtStgWert.Text = numToText(rowPersonDyn("StgWert") & "", "JN2J", 1)
                    txtBezStgWert.Text = numToText(rowPersonDyn("StgWert") & "", "JN2J", 1)

                    If rowPersonDyn("StgWertArt") & "" = "" Then
                        cmbStgWertArt.SelectedIndex = 0
                    Else
                        cmbStgWertArt.Text = rowPersonDyn("StgWertArt")
                    End If

                    cmbBezStgWertArt.Text = cmbStgWertArt.Text

                    Try
                        chkATZ.Checked = CBool(rowPerson("ATZJN"))
                    Catch ex As Exception
                    End Try

                    ' Payments per year are chosen by precedence. Kapitalzusage shows "(1)". A
                    ' null or zero person value falls back to the Mandant. A null or "0" Mandant
                    ' value falls back to the setting, default 13. For example, person null and
                    ' Mandant 12 show "(12)".
                    If cmbVersorgungsart.Text = "Kapitalzusage" Then
                        txtAnzZahlungen.Text = "(1)"

                    ElseIf IsDBNull(rowPerson("AnzZahlungen")) Or "0" & rowPerson("AnzZahlungen") = 0 Then
                        If IsDBNull(rowMandant("AnzZahlungen")) Or rowMandant("AnzZahlungen") & "" = "0" Then
                            txtAnzZahlungen.Text = "(" & rechengrundlagen.getSettetRG("AnzZahlungen", 13) & ")"
                        Else
                            txtAnzZahlungen.Text = "(" & rowMandant("AnzZahlungen") & ")"
                        End If
                    Else
                        txtAnzZahlungen.Text = rowPerson("AnzZahlungen")
                    End If

                    ' A null interest rate is passed as -1 without calculation, and a stored -1
                    ' also turns calculation off. Any other stored rate is passed with calculation
                    ' on. The returned row supplies the origin text.
                    If IsDBNull(rowPerson("ZinsVorsorge")) Then
                        txtPersonZinsFuss.Text = ""
                        tmpDataRow = tmpCache.getVorsorgeZinsFussOhneBerechnung(lngMID, -1, cmbVersorgungsart.Text, False)
                    Else
                        txtPersonZinsFuss.Text = rowPerson("ZinsVorsorge")

                        Dim berechnenZins As Boolean = True

                        If CDbl(txtPersonZinsFuss.Text) = -1 Then berechnenZins = False

                        tmpDataRow = tmpCache.getVorsorgeZinsFussOhneBerechnung(lngMID, CSng(txtPersonZinsFuss.Text), cmbVersorgungsart.Text, berechnenZins)

                    End If

                    txtZinsHerkunft.Text = tmpDataRow("herkunft")

                    ' HrWert follows the same precedence: person, then Mandant in parentheses,
                    ' then the setting (default 60) only for civil-servant installations;
                    ' otherwise it stays blank.
                    If IsDBNull(rowPersonDyn("HrWert")) Then

                        If IsDBNull(rowMandant("HrWert")) Then
                            If glob_beamt Then
                                txtHrWertBeamte.Text = "(" & rechengrundlagen.getSettetRG("HrWert", 60) & ")"
                            Else
                                txtHrWertBeamte.Text = ""
                            End If

                        Else
                            txtHrWertBeamte.Text = "(" & rowMandant("HrWert") & ")"
                        End If

                    Else
                        txtHrWertBeamte.Text = rowPersonDyn("HrWert")
                    End If

                    txtAnrSVJahre.Text = rowPerson("AnrSVJahre") & ""

                    ' Same precedence for the social-insurance offset percentage, with a setting
                    ' default of 100.
                    If IsDBNull(rowPerson("AnrSVProzent")) Then
                        If IsDBNull(rowMandant("AnrSVProzent")) Then
                            txtAnrSVProzent.Text = "(" & rechengrundlagen.getSettetRG("AnrSVProzent", 100) & ")"
                        Else
                            txtAnrSVProzent.Text = "(" & rowMandant("AnrSVProzent") & ")"
                        End If
                    Else
                        txtAnrSVProzent.Text = rowPerson("AnrSVProzent")
                    End If

                    ' Kapitalzusage starts blank, so it too ends up showing the pension trend
                    ' setting in parentheses.
                    If Not rowPerson("versorgungsart") = "Kapitalzusage" Then
                        txtArRenDynProz.Text = rowPersonDyn("ArRenDynProz") & ""
                    Else
                        txtArRenDynProz.Text = ""
                    End If

                    If txtArRenDynProz.Text = "" Then
                        txtArRenDynProz.Text = "(" & rechengrundlagen.getSettetRG("Rententrend", "0") & ")"
                    End If

                    txtRenteBis.Text = rowPerson("RenteBis") & ""

                    ' An empty end age falls back to the Mandant's orphan end age, then to the
                    ' setting (default 0).
                    If txtRenteBis.Text.Trim = "" Then
                        If IsDBNull(rowMandant("WaisenEndAlter")) Then
                            txtRenteBis.Text = "(" & rechengrundlagen.getSettetRG("WaisenEndAlter", 0) & ")"
                        Else
                            txtRenteBis.Text = "(" & rowMandant("WaisenEndAlter") & ")"
                        End If

                    End If

                    If IsDBNull(rowPerson("FinBeg")) Then
                        cmbFinanzierungsBeginn.Text = ""
                    Else
                        cmbFinanzierungsBeginn.Text = rowPerson("FinBeg")
                    End If

                    Try
                        With grdKuerzungsFaktor

                            Try

                                .Rows.Clear()

                                Dim rowZeile As DataGridViewRow

                                ' One grid row per PersTZ row in year order. A row turns red when
                                ' its year lies before the first-entry year or, without an entry
                                ' date, before birth year + 12 (born 1980 marks years before
                                ' 1992).
                                For Each rowTZ As DataRow In mdsPersonen.DataTable("PersTZ").Rows
                                    rowZeile = .Rows(.Rows.Add)
                                    rowZeile.Cells(0).Value = "" & rowTZ("Jahr")
                                    rowZeile.Cells(1).Value = "" & rowTZ("Faktor")

                                    'hier checken ob vor dienstbeginn => fehler anzeigen
                                    If IsDate(txtDatumErstZugang.Text) Then
                                        If rowTZ("Jahr") < CDate(txtDatumErstZugang.Text).Year Then
                                            rowZeile.DefaultCellStyle.ForeColor = System.Drawing.Color.Red
                                        End If
                                    ElseIf (IsDate(txtGebDat.Text)) Then
                                        If rowTZ("Jahr") < CDate(txtGebDat.Text).Year + 12 Then
                                            rowZeile.DefaultCellStyle.ForeColor = System.Drawing.Color.Red
                                        End If
                                    End If

                                Next

                            Catch ex As Exception

                            End Try

                        End With
                    Catch ex As Exception

                    End Try

                    Try

                        ' Beihilfe errors are shown with the full exception text and do not stop
                        ' the load.
                        chkBeihilfeVBetrag.Checked = CBool(rowPerson("BeihilfeVJN"))
                        chkBeihilfePBetrag.Checked = CBool(rowPerson("BeihilfePJN"))

                        fillPnlPersonBeih("" & rowPerson("geschlecht"), "" & rowPerson("BeihilfeVBetrag"), "" & rowPerson("BeihilfePBetrag"), tmpCache)
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try


                    ' Resets the cursor and processes pending window messages so the form repaints
                    ' before the result grids are filled.
                    Cursor = Cursors.Default
                    System.Windows.Forms.Application.DoEvents()

                End If

                ' Without a stored change date, the current time is shown.
                If Not IsDBNull(rowPerson("AendDatum")) Then
                    lblAendDatum.Text = rowPerson("AendDatum")
                Else
                    lblAendDatum.Text = Now()
                End If

                Try

                    ' Errors while filling the result grids or the basis snapshot are reported by
                    ' show_msg, and the second phase still runs.
                    fill_grdErgebnis()
                    fill_grdErgebnisKompakt(False)

                    If glob_liquiditaet Then
                        fill_grdLiquiditaet()
                    End If

                    ' The same snapshot string is put into the text, the tooltip and the Tag of
                    ' the box.
                    Dim tx_RGSnapshot As String = frmBestandFunc.getRGString(mdsPersonen)

                    txtRechengrundlagen.Text = tx_RGSnapshot

                    ToolTip1.SetToolTip(txtRechengrundlagen, tx_RGSnapshot)

                    txtRechengrundlagen.Tag = tx_RGSnapshot

                Catch ex As Exception
                    show_msg("Fehler in Zeile 4777: " & ex.Message, Nothing, False, MsgBoxStyle.Exclamation)
                End Try

            Catch ex As Exception

                show_msg("Fehler in Zeile 4781: " & ex.Message & vbCrLf & ex.StackTrace, Nothing, True, MsgBoxStyle.Exclamation)

            End Try

            ' This phase runs even when the loading phase above caught an error. Clearing
            ' personIsDirty and doNothing turns change tracking back on.
            Try

                personIsDirty = False

                doNothing = False


                If Not glob_NurAtz And Not glob_NurJubi Then

                    If cmbVersorgungsart.Text = "Beamtenversorgung" AndAlso (cmbPersonenGruppe.Text = "Aktive(r)" Or cmbPersonenGruppe.Text = "ehem. Aktive(r)" Or cmbPersonenGruppe.Text = "Beamte auf Zeit") Then

                        ' txtRechnerisch was cleared earlier in this function, so the calculated
                        ' salary is computed here for active, former active and fixed-term civil
                        ' servants.
                        If Not IsNumeric(txtRechnerisch.Text) Then

                            If Not IsDate(rgBerechnungsStichTag) Then
                                rgBerechnungsStichTag = PrConst.defStichtag
                            End If

                            buf_besoldungsgruppe = cmbBesoldungsGruppe.Text

                            txtRechnerisch.Text = numToText(fn_g_a_b(cmbBesoldungsGruppe.Text, cmbFamilienZuschlag.Text, cmbLaufbahn.Text, cmbZulage.Text, rgBerechnungsStichTag, False, Nothing), "JJ2J", 1)


                            ' The label shows the Bundesland and info of the loaded pay table, or
                            ' "Kein Abo" when none is loaded.
                            If systemTabellen.rgBesTab Is Nothing Then
                                lblBesTab.Text = "Kein Abo"
                            Else
                                lblBesTab.Text = systemTabellen.rgBesTab.bundesLand & " " & systemTabellen.rgBesTab.info
                            End If

                        End If

                    Else

                        txtRechnerisch.Text = ""

                    End If

                End If

                Cursor = Cursors.Default

                If glob_beamt Then

                    ' Missing civil-servant flags read as unchecked.
                    If rowPerson("altersgeld") Is System.DBNull.Value Then
                        chkisAltersgeld.Checked = False
                    Else
                        chkisAltersgeld.Checked = CBool(rowPerson("altersgeld"))
                    End If

                    If rowPerson("BeamterAufZeit") Is System.DBNull.Value Then
                        chkIsBeamterAufZeit.Checked = False
                    Else
                        chkIsBeamterAufZeit.Checked = CBool(rowPerson("BeamterAufZeit"))
                    End If

                    Try
                        txtBAZWahl.Text = rowPerson("Wahldatum") & ""
                    Catch ex As Exception
                    End Try


                    ' Orphans skip the vector update. For others, an age outside 0..115 shows an
                    ' error text in place of the update, which also needs a valid birth date and a
                    ' PersTZ table.
                    If Not cmbPersonenGruppe.Text = "Waise" And Not cmbPersonenGruppe.Text = "Waise (lebensl. Zahlung)" Then

                        If buf_Altersrente_ab < 0 Or buf_Altersrente_ab > 115 Then
                            lblFehlertext.Text = "Renteneintrittsalter nicht korrekt"
                        ElseIf IsDate(txtGebDat.Text) And Not mdsPersonen.DataTable("PersTZ") Is Nothing Then
                            updateBeamtenVektorOnScreen()
                        End If
                    End If
                    handleBAZBeginn()
                Else
                    chkisAltersgeld.Checked = False
                    chkIsBeamterAufZeit.Checked = False
                    txtBAZWahl.Text = ""
                End If


                If PrConst.ZALTETIXVersion Then

                    Try

                        txtVDWDatVO.Text = rowPerson("VODAT") & ""
                        txtVDWNach1.Text = rowPerson("Nachtrag1") & ""
                        txtVDWNach2.Text = rowPerson("Nachtrag2") & ""
                        txtVDWNach3.Text = rowPerson("Nachtrag3") & ""
                        txtVDWUnverfallbar.Text = rowPerson("unverfallbar") & ""
                        txtVDWDatBeginnRente.Text = rowPerson("BeginnRente") & ""

                    Catch ex As Exception

                    End Try


                End If

                setBerechtigungen()


                ' Runs after setBerechtigungen, so for new persons in this version the Dynamik
                ' preset and the checked Ar/Ir boxes replace whatever was set earlier.
                If isPersonNew And PrConst.TORLALINVersion Then


                    cmbVersorgungsart.Text = "Dynamik"

                    chkArJN.Checked = True
                    chkIrJN.Checked = True

                End If

                If glob_JubilaeumAb Then
                    txtJubiStart.Text = rowPerson("JubiStart") & ""
                End If

                handleBAZ()

                ' Cached data is looked up only when the person tab is the selected tab.
                If tabControl1.SelectedTab.Name = tabPerson.Name Then

                    lookForCachingDaten()

                End If

                txtPersonNummer.Focus()
                txtPersonNummer.SelectionLength = 0

                ' The distribution tab is hidden first and added back only when PersErg2 has at
                ' least one of the three values.
                hideTab(tabVerteilung)

                Try
                    If mdsPersonen.DataTable("persErg2").Rows.Count > 0 Then

                        Dim dr As DataRow = mdsPersonen.DataTable("persErg2").Rows(0)

                        If Not dr("ergStichtag18") Is System.DBNull.Value Or Not dr("erg2018") Is System.DBNull.Value Or Not dr("erg2005") Is System.DBNull.Value Then

                            addTab(tabVerteilung)

                            ' A missing transition date is filled with 2018 and the reference
                            ' date's month and day, and written into the row. DateSerial rolls an
                            ' invalid day over: 29 February gives 1 March 2018.
                            If dr("ergStichtag18") Is System.DBNull.Value Then dr("ergStichtag18") = DateSerial(2018, rgBerechnungsStichTag.Month, rgBerechnungsStichTag.Day)

                            txtUbergangsJahr.Text = dr("ergStichtag18")


                            If Not ("" & dr("erg2005") = "") Then
                                txtTWUbergang.Text = numToText("" & dr("erg2005"), "JN", 1)
                            Else
                                txtTWUbergang.Text = ""
                            End If

                            If Not ("" & dr("erg2018") = "") Then
                                txtTWFolgejahr.Text = numToText("" & dr("erg2018"), "JN", 1)
                            Else
                                txtTWFolgejahr.Text = ""
                            End If
                        End If

                    End If

                Catch ex As Exception
                    ' Errors here are shown only in the development environment; otherwise they
                    ' are ignored.
                    If isEntwUmgebung Then
                        MsgBox(ex.Message)
                    End If
                End Try

                Try

                    ' The vector grid is built unless the type code returned for this pension type
                    ' and group starts with "B".
                    Dim vers_Art As String = frmBestandFunc.getVersorgungsArt(cmbVersorgungsart.Text, cmbPersonenGruppe.Text)

                    If Not vers_Art.StartsWith("B") Then

                        buildVektorGrid(txtDatumErstZugang.Text, txtGebDat.Text, buf_Altersrente_ab, mdsPersonen.DataTable("PersVek"), rowPersonDyn)

                    End If

                    rebuild_flowpanel()

                Catch ex As Exception

                    MsgBox(ex.Message)

                    Exit Try
                End Try

            Catch ex As Exception

                show_msg("Fehler in Zeile 4864: " & ex.Message & vbCrLf & ex.StackTrace, Nothing, True, MsgBoxStyle.Exclamation)

            Finally
                ' Also runs on the early Return False, so the connection, the valuation method and
                ' the system tables are released on every path through this Try.
                Cursor = Cursors.Default
                If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
                rechengrundlagen.resetBewertungsverfahren()
                systemTabellen.closeConn()

            End Try

        Catch ex As Exception

        Finally
            ' Ends the wait screen started at the top of the function.
            ScreenWait(False, "")
        End Try

        ' Resets the valuation method once more after the Finally blocks and then turns change
        ' handling back on before returning True.
        rechengrundlagen.resetBewertungsverfahren()

        reactOnChanges = True

        Return True

    End Function


End Class
