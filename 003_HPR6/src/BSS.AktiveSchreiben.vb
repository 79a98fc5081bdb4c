' Writes one imported person into the in-memory tables of mds (Person, PersDyn, PersTZ and
' PersJub), working from module-level import values such as pnr, mnr, umsetzungslogik and the Zins
' fields. put_data picks a variant-specific routine by umsetzungslogik, or falls back to
' putDataPerson. putDataPerson finds or creates the Person and PersDyn rows and calls
' fill_recordset. fill_recordset copies the shared fields, resets the dynamic flags, then branches
' to fill_aktive or fill_rentner. Last, putDataPerson replaces the part-time factors and returns
' "N", "U" or "F".
Imports HPR6.CustomFields.ValueType
Imports HPR6.GlobalVars
Imports HPR6.Matrix.Localization
Imports HPR6.CustomFields
Imports HPR6.Utils

Partial Module BSS

    ''' <summary>
    ''' Value of umsetzungslogik that fill_aktive treats as its own variant: Versorgungsart is
    ''' always bssDyn, and the PersDyn defaults are built from gehalt and IRJn.
    ''' </summary>
    Private Const bssSolveza As String = "Münster"
    Private Const bssSolveza2 As String = "Münster2"

    ''' <summary>
    ''' Read by fill_recordset, where "-1" or an empty string (including Nothing, via &amp; "")
    ''' stores DBNull in ZinsVorsorge or ZinsATZ instead of the value.
    ''' </summary>
    Private privRechenZinsPerson As Object
    Private privRechenZinsATZ As Object

    ''' <summary>
    ''' Returns "N" after creating a new Person row and "U" after updating an existing one. It
    ''' returns "F" when an error occurs before the part-time section. zeile is used only to log
    ''' errors against the import line.
    ''' </summary>
    Private Function putDataPerson(ByVal zeile As Integer) As String
        Dim rnr As Long
        Dim rowP, rowD, rowT As DataRow
        Dim drP(), drD() As DataRow
        Dim dt As DataTable = mds.DataTable("Person")
        Dim dtPersDyn As DataTable
        dtPersDyn = mds.DataTable("PersDyn")
        Dim dtPersTZ As DataTable
        Dim dtPersErg2 As DataTable
        Dim dvPersTZ As DataView
        Dim dvPersDyn As DataView = dtPersDyn.DefaultView
        drD = Nothing
        drP = Nothing

        dtPersErg2 = mds.DataTable("PersErg2")

        ' Any error from here on, including errors inside fill_recordset, is logged through
        ' schreibe_fehler and ends the function with "F".
        On Error GoTo exitErr

        Dim dbExists As Boolean
        Dim mid As Long = sucheMandantId(mnr)
        ' With bssDBisEmpty set, no lookup is made and every record is treated as new.
        If bssDBisEmpty = True Then
            dbExists = False
        Else
            ' The match is on client id and PersNr, and single quotes in pnr are doubled for the
            ' filter syntax. For example, pnr A'1 becomes 'A''1'. Only the first match is used.
            drP = dt.Select("MID = '" & CStr(mid) & "' AND PersNr = '" & Replace(pnr, "'", "''") & "'")
            If drP.Length = 0 Then
                dbExists = False
            Else
                rnr = drP(0)("id")
                dbExists = True
            End If
        End If
        Dim modus As String 'U oder N je nach Verarbeitungszweig.
        If Not dbExists Then
            'Schritte fuer Neuanlage
            rowP = dt.NewRow()
            modus = "N"
            ' The new id is taken before the row is added, and it also serves as the PersId of the
            ' dynamic, part-time and jubilee rows.
            rnr = mds.GetNextSequence("Person", True)
            rowP("id") = rnr
            rowP("MID") = mid

            dt.Rows.Add(rowP)

            rowD = dtPersDyn.NewRow
            ' PersId must be set before fill_recordset, because fill_aktive uses
            ' drPersDyn("PersId") to find and create jubilee rows.
            rowD("PersId") = rnr
            fill_recordset(rowP, rowD, mds.DataTable("PersJub"))

            ' An empty or blank personnel number is replaced by the value from jub.get_new_persnr for
            ' this client.
            If (rowP("PersNr") & "").ToString.Trim = "" Then
                rowP("PersNr") = jub.get_new_persnr(mid, True)
            End If
            dtPersDyn.Rows.Add(rowD)
        Else
            'Schritte fuer Update
            rowP = drP(0)

            ' rnr is numeric, so the filter needs no quotes.
            drD = dtPersDyn.Select("PersId=" & rnr)
            ' If an existing person has no PersDyn row, one is created, so fill_recordset always
            ' gets a row to write into.
            If drD.Length = 0 Then
                rowD = dtPersDyn.NewRow
                rowD("PersId") = rnr
                dtPersDyn.Rows.Add(rowD)
            Else
                rowD = drD(0)
            End If
            fill_recordset(rowP, rowD, mds.DataTable("PersJub"))
            modus = "U"
        End If
        ' The part-time flag and the import timestamps are set in both the new and the update
        ' branch.
        rowP("KuerzErrechnen") = tzvals_vorhanden
        rowP("AendDatum") = Now
        rowP("Status") = "Import"
        rowP("Datum") = Now


        'Loeschung der vorhandenen Eintraege fuer Teilzeitjahresfaktoren
        dtPersTZ = mds.DataTable("PersTZ")
        ' Existing part-time factors for this person are removed in both modes, even when no new
        ' part-time data follows, so the import replaces them rather than merging.
        dvPersTZ = dtPersTZ.DefaultView
        dvPersTZ.RowFilter = "PersId=" & rnr
        ' The loop runs backwards because each Delete drops the row from the filtered view, which
        ' shifts the indexes of later rows.
        For j As Integer = dvPersTZ.Count - 1 To 0 Step -1
            dvPersTZ(j).Delete()
        Next

        'Teilzeitdaten wenn vorhanden
        If tzvals_vorhanden Then
            ' From here on, errors, including those raised in evtenorDatenschreiben, go to
            ' exitErrTZ instead of exitErr. A failure there no longer returns "F".
            On Error GoTo exitErrTZ
            For j As Integer = 0 To UBound(tzjarr) - 1
                ' A factor of exactly 1 is not stored, so only years that deviate get a row. For
                ' example, tzjarr(j)=2020 with tzfarr(j)=0.5 adds Jahr 2020, Faktor 0.5.
                If tzfarr(j) <> 1 Then
                    rowT = dtPersTZ.NewRow
                    rowT("PersId") = rnr
                    rowT("Jahr") = tzjarr(j)
                    rowT("Faktor") = tzfarr(j)
                    dtPersTZ.Rows.Add(rowT)
                End If
            Next
        End If

        If umsetzungslogik = "Evtenor-1" Then
            ' Runs after the part-time rows exist and receives the same PersTZ table, under the
            ' exitErrTZ handler.
            evtenorDatenschreiben(rowP, dtPersTZ)
        End If

        putDataPerson = modus
        Exit Function
exitErr:
        schreibe_fehler(zeile, Err.Description)
        putDataPerson = "F"
        Exit Function
exitErrTZ:
        ' Error number 3022 resumes at the statement after the failing one, so the remaining years
        ' are still processed.
        Select Case Err.Number
            Case 3022
                'ignorieren, da es Doppeleinträge gibt, die ignoriert werden
                Resume Next
            Case Else
                schreibe_fehler(zeile, "Fehler bei Übernahme der Teilzeitinformationen: " & Err.Description)
                ' Other errors here are logged with a prefix but still return the mode, so the
                ' caller sees the person as written.
                putDataPerson = modus
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' Each Case hands the whole record to a variant routine and returns that routine's result.
    ''' Every other value of umsetzungslogik reaches putDataPerson through Case Else.
    ''' </summary>
    Private Function put_data(ByVal zeile As Integer, ByVal dtPersAnrGRV As DataTable) As String

        ' Client variants with their own routine get the data set and row number; only EVTAVIK
        ' also gets dtPersAnrGRV. Mimevex and Münster are not listed here. They go through
        ' putDataPerson and are handled inside fill_aktive.
        Select Case umsetzungslogik
            Case bssVektor
                put_data = bssVektoren.putDataVektoren(mds, zeile)
            Case bssMandantIL
                put_data = bssMandant.putDataMandant(mds, zeile)
            Case bssTORLALINBestand
                put_data = Global.HPR6.bssTORLALIN.putDataTORLALINBestand(mds, zeile)
            Case bssTORLALIN
                put_data = Global.HPR6.bssTORLALIN.putDataTORLALIN(mds, zeile)
            Case bssDyn
                put_data = bssDynamik.putDataDynamik(mds, zeile)
            Case bssEvtaVik
                put_data = Global.HPR6.bssEVTAVIK.putDataEVTAVIK(mds, zeile, dtPersAnrGRV)
            Case bssJubilaeumsRueckstellung
                put_data = bssJubi.putDataJubi(mds, zeile)
            Case bssAtzAngestellte
                put_data = bssATZ.putDataATZi(mds, zeile)
            Case bssBRIVOFENBerlin
                put_data = bssBRIVOFEN.putDataBRIVOFEN(mds, zeile)
            Case bssBEA
                put_data = bssBeamtenrecht.putDataBEA(mds, zeile)
            Case bssKapital
                put_data = bssKapitalzusage.putDataKapitalzusage(mds, zeile)
            Case bssVKD
                put_data = BssVKDa.putDataVKD(mds, zeile)
            Case Else
                put_data = putDataPerson(zeile)
        End Select
    End Function

    ''' <summary>
    ''' Copies the current import values into the Person row and resets the PersDyn row. It then
    ''' fills the active or the pensioner fields. Called from putDataPerson for both new and
    ''' existing rows.
    ''' </summary>
    Private Sub fill_recordset(ByVal drPerson As DataRow, ByVal drPersDyn As DataRow, ByVal dtJub As DataTable)
        drPerson("Persnr") = pnr
        drPerson("mid") = sucheMandantId(mnr)


        ' When gebdatum is not a valid date, the existing Gebdat of an updated person is kept.
        If IsDate(gebdatum) Then
            drPerson("Gebdat") = screenToDb(gebdatum)
        End If
        drPerson("Geschlecht") = geschlecht

        drPerson("Name") = pname
        drPerson("ZusatzInfo1") = screenToDb(pZinfo1)
        ' The two parts are joined with a space and trimmed. For example, "A" and "" give "A", not
        ' "A ".
        drPerson("ZusatzInfo2") = screenToDb((pZinfo2 & " " & pZinfo2e).Trim)

        If IsNumeric(zahlanz) Then
            drPerson("AnzZahlungen") = screenToDb(zahlanz)
        End If

        ' beih 0 clears both Beihilfe flags and 1 sets only the V flag. Any other value, such as 2
        ' or -1, sets both flags.
        If beih = 0 Then
            drPerson("BeihilfeVJN") = False
            drPerson("BeihilfePJN") = False
        ElseIf beih = 1 Then
            drPerson("BeihilfeVJN") = True
            drPerson("BeihilfePJN") = False
        Else
            drPerson("BeihilfeVJN") = True
            drPerson("BeihilfePJN") = True
        End If
        ' The amounts are written only when hasBeihilfeWerte is set; otherwise the stored amounts
        ' stay unchanged.
        If hasBeihilfeWerte Then
            drPerson("BeihilfeVBetrag") = screenToDb(beihV)
            drPerson("BeihilfePBetrag") = screenToDb(beihP)
        End If

        ' All dynamic flags and values are reset first, so an update does not keep old settings.
        ' fill_aktive and fill_rentner then switch on only what each variant needs.
        drPersDyn("ArJN") = False
        drPersDyn("ArhJN") = False
        drPersDyn("IrJN") = False
        drPersDyn("IrhJN") = False
        drPersDyn("HrJN") = False
        drPersDyn("StgJN") = False
        drPersDyn("ArRenDynProz") = 0
        drPersDyn("ArhRenDynProz") = 0
        drPersDyn("IrRenDynProz") = 0
        drPersDyn("IrhRenDynProz") = 0
        drPersDyn("StgRenDynProz") = 0
        drPersDyn("HrRenDynProz") = 0
        drPersDyn("IrAbgekuerzt") = False
        drPersDyn("ArWert") = 0
        drPersDyn("ArhWert") = 0
        drPersDyn("IrWert") = 0
        drPersDyn("IrhWert") = 0
        drPersDyn("HrWert") = 0
        drPersDyn("StgWert") = 0

        drPersDyn("arnuraktiver") = False

        If privRechenZinsPerson & "" <> "-1" And privRechenZinsPerson & "" <> "" Then
            drPerson("ZinsVorsorge") = privRechenZinsPerson
        Else
            drPerson("ZinsVorsorge") = DBNull.Value
        End If
        If privRechenZinsATZ & "" <> "-1" And privRechenZinsATZ & "" <> "" Then
            drPerson("ZinsATZ") = privRechenZinsATZ
        Else
            drPerson("ZinsATZ") = DBNull.Value
        End If


        ' anspruchsart below 3, or exactly 11, counts as active. For example, 2 and 11 go to
        ' fill_aktive, while 5 goes to fill_rentner.
        If anspruchsart < 3 Or anspruchsart = 11 Then
            'aktive
            Call BSS.fill_aktive(drPerson, drPersDyn, dtJub)
        Else
            Call BSS.fill_rentner(drPerson, drPersDyn)
        End If

        ' A factor of 0 is stored as DBNull, not as 0.
        If beteiligungsfaktor = 0 Then
            drPerson("Beteiligung") = DBNull.Value
        Else
            drPerson("Beteiligung") = beteiligungsfaktor
        End If
    End Sub

    ''' <summary>
    ''' Sets Versorgungsart and the group, dates, Beamten data and dynamic values for active
    ''' persons. It then writes or clears the ATZ fields and rebuilds the jubilee rows.
    ''' </summary>
    Private Sub fill_aktive(ByRef drPerson As DataRow, ByRef drPersDyn As DataRow, ByRef dtJub As DataTable)
        Dim drJub As DataRow
        Dim drsJub() As DataRow
        Dim j As Integer
        Dim ant As Integer
        Dim jub1args() As String

        ' In the ATZ variant, an existing non-empty Versorgungsart is kept. Every other listed
        ' case overwrites it.
        Select Case umsetzungslogik
            Case bssMimevex
                drPerson("Versorgungsart") = bssDyn
            Case bssSolveza
                drPerson("Versorgungsart") = bssDyn
            Case bssAtzAngestellte
                If drPerson("Versorgungsart") & "" = "" Then
                    drPerson("Versorgungsart") = bssDyn
                End If
                drPerson("Personengruppe") = "Aktive(r)"
            Case Else
                If glob_beamt Then
                    drPerson("Versorgungsart") = "Beamtenversorgung"
                Else
                    drPerson("Versorgungsart") = bssDyn
                End If
        End Select
        Call BSS.fillRentenEintrittAktive(drPerson)

        ' The ATZ variant skips this whole block, so its group, dates and PersDyn values are the
        ' ones set above or by fill_recordset.
        If umsetzungslogik = bssAtzAngestellte Then

        Else
            ' A non-blank ausdatum marks the person as a former active and stores the exit date.
            ' Otherwise the exit date is cleared.
            If Trim(ausdatum) <> "" Then
                drPerson("Personengruppe") = "ehem. Aktive(r)"
                drPerson("DatumAbgang") = screenToDb(ausdatum)
            Else
                drPerson("Personengruppe") = "Aktive(r)"
                drPerson("DatumAbgang") = DBNull.Value
            End If

            drPerson("AbgangAusBv") = False


            If drPerson("Versorgungsart") = "Beamtenversorgung" Then
                'wenn laufbahn (dpa) mitgekommen, laufbahn, besoldungsgruppe und familienzuschlag übertragen
                If laufbahn > 0 Then
                    drPerson("Laufbahn") = Tab_LBS(laufbahn)
                    drPerson("Besoldungsgruppe") = besoldungsgruppe
                    drPerson("Familienzuschlag") = familienzuschlag
                    drPerson("RgfGehaltErrechnen") = True
                    If tzulage Then
                        drPerson("Zulage") = "Technikerzulage"
                    ElseIf fzulage Then
                        drPerson("Zulage") = "Feuerwehrzulage"
                    ElseIf feubea Then
                        drPerson("Zulage") = "Feuerwehrbeamter ohne Feuerwehrzulage"
                    ElseIf zulageBSS.ToUpper.StartsWith("HVB1") Then
                        drPerson("Zulage") = "HVB bis 10.000 Einw."
                    ElseIf zulageBSS.ToUpper.StartsWith("HVB4") Then
                        drPerson("Zulage") = "HVB ab 400.000 Einw."
                    ElseIf zulageBSS.ToUpper = "RP" Then
                        drPerson("Zulage") = "Regionspräsident(in)"

                    Else
                        drPerson("Zulage") = "keine"
                    End If
                    drPerson("RgfGehaltEingabe") = 0
                Else
                    ' Without a career path, the salary is entered directly instead of calculated,
                    ' and Tab_LBS is still read with the given laufbahn value.
                    drPerson("RgfGehaltErrechnen") = False
                    drPerson("Laufbahn") = Tab_LBS(laufbahn)
                    drPerson("Besoldungsgruppe") = besoldungsgruppe
                    drPerson("Familienzuschlag") = "unbekannt"
                    drPerson("Zulage") = "keine"
                    ' gehalt goes through the culture's Currency format and back to Decimal before
                    ' it is stored.
                    drPerson("RgfGehaltEingabe") = CDec(Format(CDec(gehalt), "Currency"))
                End If
            End If

            drPerson("DatumErstZugang") = screenToDb(eindatum)
            drPerson("DatumZusage") = screenToDb(zusdatum)
            drPerson("DatumAnrBeg") = screenToDb(anrbeg)

            drPerson("AnrSVJahre") = svjahre
            ' The percentage is written only when anrFaktorVorhanden is set. Otherwise DBNull is
            ' stored.
            If anrFaktorVorhanden Then
                drPerson("AnrSVProzent") = anrfak
            Else
                drPerson("AnrSVProzent") = DBNull.Value
            End If
            drPerson("Kuerzfaktor") = kuerzfak


            'stagnation= 200%

            If drPerson("Versorgungsart") = "Beamtenversorgung" Then
                ' BeamterAufZeit is only ever set to True here. For other anspruchsart values, the
                ' stored flag stays as it was.
                If anspruchsart = 11 Then
                    drPerson("BeamterAufZeit") = True
                End If

                ' Beamten defaults: Ar on with no value, Ir at 100 %, Hr at hblanteil, and Stg at
                ' 200 %. Ah and Irh are off.
                drPersDyn("ArJN") = True
                drPersDyn("IrJN") = True
                drPersDyn("IrhJN") = False
                drPersDyn("HrJN") = True
                drPersDyn("StgJN") = True
                drPersDyn("ArhJN") = False
                drPersDyn("IrAbgekuerzt") = False

                drPersDyn("ArWert") = DBNull.Value
                drPersDyn("ArRenDynProz") = 0
                drPersDyn("ArhWert") = 0
                drPersDyn("ArhWert") = 0
                drPersDyn("ArhRenDynProz") = 0
                drPersDyn("IrWert") = 100
                drPersDyn("IrWertArt") = "%"
                drPersDyn("IrRenDynProz") = 0
                drPersDyn("IrhWert") = 0
                drPersDyn("IrhRenDynProz") = 0
                ' The value -1 means no share was supplied, so HrWert becomes DBNull.
                If hblanteil = -1 Then
                    drPersDyn("HrWert") = DBNull.Value
                Else
                    drPersDyn("HrWert") = hblanteil
                End If

                drPersDyn("HrWertArt") = "%"
                drPersDyn("HrRenDynProz") = 0

                drPersDyn("StgWert") = 200
                drPersDyn("StgWertArt") = "%"
                drPersDyn("StgRenDynProz") = 0
            Else

                Select Case umsetzungslogik
                    Case bssSolveza
                        drPersDyn("ArJN") = True
                        drPersDyn("IrJN") = IRJn
                        drPersDyn("IrhJN") = False
                        drPersDyn("HrJN") = False
                        drPersDyn("StgJN") = False
                        drPersDyn("ArhJN") = False
                        drPersDyn("IrAbgekuerzt") = False

                        ' In this variant, the Ar value is the salary itself, and Ir is switched
                        ' on or off by IRJn with 100 % or 0 %.
                        drPersDyn("ArWert") = gehalt
                        drPersDyn("ArRenDynProz") = 0
                        drPersDyn("ArhWert") = 0
                        drPersDyn("ArhWert") = 0
                        drPersDyn("ArhRenDynProz") = 0

                        If IRJn Then
                            drPersDyn("IrWert") = 100
                        Else
                            drPersDyn("IrWert") = 0
                        End If

                        drPersDyn("IrWertArt") = "%"
                        drPersDyn("IrRenDynProz") = 0
                        drPersDyn("IrhWert") = 0
                        drPersDyn("IrhRenDynProz") = 0


                        drPersDyn("HrWert") = 0

                        drPersDyn("HrWertArt") = "%"
                        drPersDyn("HrRenDynProz") = 0

                        drPersDyn("StgWert") = 0
                        drPersDyn("StgWertArt") = "%"
                        drPersDyn("StgRenDynProz") = 0
                    Case bssMimevex
                        ' Mimevex only turns all flags off. The values stay at the zeros written
                        ' by fill_recordset.
                        drPersDyn("ArJN") = False
                        drPersDyn("IrJN") = False
                        drPersDyn("IrhJN") = False
                        drPersDyn("HrJN") = False
                        drPersDyn("StgJN") = False
                        drPersDyn("ArhJN") = False
                    Case bssAtzAngestellte

                End Select

            End If

        End If

        ' With ATZ data, the contract and phase dates, amounts and ATZJN come from the import.
        ' VertragsDatum falls back to DBNull when atz_atzvdatum is not a date.
        If atzVorhanden Then
            drPerson("ATZBerArt") = berechnungsVariante

            If IsDate(atz_atzvdatum) Then
                drPerson("VertragsDatum") = screenToDb(atz_atzvdatum)
            Else
                drPerson("VertragsDatum") = DBNull.Value
            End If

            drPerson("BeginnArbeitsphase") = screenToDb(CStr(atz_atzadatum))
            drPerson("BeginnFreistellungsPhase") = screenToDb(CStr(atz_atzfdatum))
            drPerson("BruttoTeilzeitGehalt") = atz_atzgehalt
            drPerson("atzAnzZahlungen") = atzAnzZahlungen
            drPerson("SVBeitraege") = atz_atzsv
            drPerson("AufstockungsBetrag") = atz_atzaufstockung
            drPerson("ZusatzbeitragGRV") = atz_atzgrvzusatzbeitrag
            drPerson("EinmalAufwand") = atz_atzeinmal
            drPerson("ATZJN") = atzJn
            drPerson("ATZRentenEintritt") = screenToDb(atzRentenEintritt)

        Else
            ' Without ATZ data, the ATZ columns are cleared to DBNull and ATZJN is set False.
            ' atzAnzZahlungen and ATZRentenEintritt are not touched here.
            drPerson("ATZJN") = False
            drPerson("ATZBerArt") = DBNull.Value
            drPerson("VertragsDatum") = DBNull.Value
            drPerson("BeginnArbeitsphase") = DBNull.Value
            drPerson("BeginnFreistellungsPhase") = DBNull.Value
            drPerson("BruttoTeilzeitGehalt") = DBNull.Value
            drPerson("SVBeitraege") = DBNull.Value
            drPerson("AufstockungsBetrag") = DBNull.Value
            drPerson("ZusatzbeitragGRV") = DBNull.Value
            drPerson("EinmalAufwand") = DBNull.Value
        End If

        If glob_Jubilaeum Then

            ' All jubilee rows of this person are deleted before the new ones are added, so the
            ' import replaces them.
            drsJub = dtJub.Select("Persid=" & drPersDyn("PersId"))
            For j = 0 To drsJub.Length - 1
                If drsJub(j)("persid") = drPersDyn("PersId") Then
                    drsJub(j).Delete()
                End If
            Next

            If jubiDatenVorhanden Then

                For ant = 0 To jubiDatenArr.Length - 1
                    ' Empty entries are skipped. An entry of length 1 still adds a row, but with
                    ' only PersId set.
                    If jubiDatenArr(ant) <> "" Then
                        drJub = dtJub.NewRow

                        drJub("PersId") = drPersDyn("PersId")

                        If jubiDatenArr(ant).Length > 1 Then
                            ' Entries are split on "|" as Jahr|Betrag, with zins and Urlaub
                            ' optional. For example, "2030|150000" gives Jahr 2030 and Betrag
                            ' 1500, with zins and Urlaub set to DBNull.
                            jub1args = jubiDatenArr(ant).Split("|"c)
                            drJub("Jahr") = jub1args(0)
                            drJub("Betrag") = CDbl(jub1args(1)) / 100


                            If jub1args.Length > 2 Then
                                drJub("zins") = screenToDb(jub1args(2))
                            Else
                                drJub("zins") = DBNull.Value
                            End If

                            If jub1args.Length > 3 Then
                                drJub("Urlaub") = screenToDb(jub1args(3))
                            Else
                                drJub("Urlaub") = DBNull.Value
                            End If
                        End If


                        dtJub.Rows.Add(drJub)
                    End If
                Next
            End If

        End If
    End Sub
End Module
