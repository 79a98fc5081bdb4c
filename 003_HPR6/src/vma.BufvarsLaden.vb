' Loads one person's data row, together with an optional dynamics row, part-time rows and a table
' of yearly vectors, into the module's shared buf_* and glob_* state, and checks it for the later
' pension calculation. ladeBufvarsPerson runs its checks in a fixed order: master data,
' pension-start age, then the provision block, prognosis, partial retirement (ATZ) and allowance
' (Beihilfe), and finally the ages and interest rate. On each failed check it sets buf_sd_status
' to "Fehler", puts a reason in buf_sd_fehler and returns False. Helpers such as fill_basiswerte,
' vektoren_angleichen and ladeBufVarsATZ read and write the same shared variables, so the order of
' these calls matters.
Partial Module vma

    ''' <summary>
    ''' Returns True when every check passes. It writes back into the caller's rows: ATZJN in
    ''' drPerson for groups other than active staff, and ArWert in drDyn. drDyn may be Nothing, and
    ''' every branch that reads it checks for that first. rgBerechnungsStichTag is passed ByVal, so
    ''' the change made in simulation mode stays inside this call.
    ''' </summary>
    Friend Function ladeBufvarsPerson(ByRef drPerson As DataRow, drDyn As DataRow, drsTZ As DataRow(), dtVek As DataTable, leaveOpen As Boolean, rgBerechnungsStichTag As Date, Cache As cache) As Boolean
        Dim auto As String
        Dim buf_zinsvorsorge As Single
        Dim coll As Collection = Nothing
        Dim drVek As DataRow
        Dim errstr = ""
        ' Clears the error fields first, so a status left over from the previous person cannot
        ' leak into this result.
        buf_sd_fehler = ""
        buf_sd_status = ""
        Dim j, k As Integer
        Dim jahr_eintritt As Integer

        Try
            ' errstr always names the current step. The outer Catch puts it in front of the
            ' exception text, so set it before each new step.
            errstr = "Fehler beim Holen Mandantendaten:"

            buf_mid = drPerson("MID")
            bufPersId = drPerson("id")

            errstr = "Fehler beim Holen Personendaten 1"
            buf_sd_dv = drPerson("Personengruppe") & ""
            buf_sd_versregel = drPerson("Versorgungsart") & ""
            ' bufEhemAktSchonRatierlich is assigned only outside Beamtenversorgung; for that kind
            ' of pension it keeps whatever value it already had. A true Altersgeld flag forces
            ' True, otherwise the global default rgEhemAktSchonRatierlich applies.
            If buf_sd_versregel <> "Beamtenversorgung" Then
                If Not drPerson("Altersgeld") Is DBNull.Value AndAlso drPerson("Altersgeld") Then
                    bufEhemAktSchonRatierlich = True
                Else : bufEhemAktSchonRatierlich = rgEhemAktSchonRatierlich
                End If
            End If
            If buf_sd_dv = "" Then
                buf_sd_fehler = "Personengruppe nicht angegeben"
                buf_sd_status = "Fehler"
                Return False
            End If

            If buf_sd_versregel = "" Then
                buf_sd_fehler = "Versorgungsart nicht angegeben"
                buf_sd_status = "Fehler"
                Return False
            End If

            ' Stops early on a missing birth date, because the date arithmetic below would throw
            ' on DBNull.
            If drPerson("GebDat") Is DBNull.Value Then
                buf_sd_fehler = "Geburtsdatum fehlt"
                buf_sd_status = "Fehler"
                Return False
            End If
            buf_gebdat = drPerson("GebDat")
            ' In simulation mode the key date comes from simulation.checkStichtag and the
            ' plausibility checks on the birth date are skipped. Every later use of
            ' rgBerechnungsStichTag in this call sees the replaced date.
            If isSimulationBWTab Then
                rgBerechnungsStichTag = simulation.checkStichtag(drPerson)
            Else
                If buf_gebdat > rgBerechnungsStichTag Then
                    buf_sd_fehler = "Geburtsdatum nicht korrekt"
                    buf_sd_status = "Fehler"
                    Return False
                End If
                If buf_gebdat.Year < 1900 Then
                    buf_sd_fehler = "Geburtsdatum nicht korrekt"
                    buf_sd_status = "Fehler"
                    Return False
                End If
            End If
            ' jahr_eintritt holds the birth year, not an entry year. It is the base year for the
            ' vector columns below.
            jahr_eintritt = Year(buf_gebdat)

            buf_eintritt = drPerson("DatumErstZugang") & ""
            ' Active and former active people must be at least 13 years old at first entry.
            ' Example: born 1980-05-01 with entry 1993-04-30 gives a thirteenth birthday of
            ' 1993-05-01, which is after the entry, so the row is rejected.
            If IsDate(buf_eintritt) Then
                Select Case buf_sd_dv
                    Case "Aktive(r)", "ehem. Aktive(r)"
                        If DateAdd(DateInterval.Year, 13, buf_gebdat) > CDate(buf_eintritt) Then
                            buf_sd_fehler = "Geburtsdatum oder Eintritt nicht korrekt"
                            buf_sd_status = "Fehler"
                            Return False
                        End If

                End Select
            End If

            ' Beamtenversorgung nur bei aktiv oder BaZ
            If buf_sd_versregel = "Beamtenversorgung" AndAlso (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit") Then
                ' The start date for crediting service is only kept for Beamtenversorgung with an
                ' active, former active or fixed-term group. It falls back to DatumErstZugang when
                ' DatumAnrBeg is empty; every other case gets "".
                If (drPerson("DatumAnrBeg") & "") <> "" Then
                    buf_anrbeg = drPerson("DatumAnrBeg")
                Else : buf_anrbeg = drPerson("DatumErstZugang")
                End If
            Else
                buf_anrbeg = ""
            End If
            ' The commitment date falls back to the first entry date only for Beamtenversorgung.
            ' For other pension kinds it may stay "", and the provision block later rejects an
            ' empty date for active groups.
            If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
                If buf_sd_versregel = "Beamtenversorgung" Then
                    If Not IsDBNull(drPerson("DatumZusage")) Then
                        buf_sd_zusdat = drPerson("DatumZusage")
                    Else : buf_sd_zusdat = drPerson("DatumErstZugang")
                    End If
                Else : buf_sd_zusdat = drPerson("DatumZusage") & ""
                End If
            Else
                buf_sd_zusdat = ""
            End If

            ' The codes 0 for "männlich" and 1 for "weiblich" are used again when choosing
            ' allowance tariffs further down. Any other value, including an empty one, ends the
            ' load.
            Select Case drPerson("Geschlecht") & ""
                Case "männlich"
                    buf_geschlecht = 0
                Case "weiblich"
                    buf_geschlecht = 1
                Case Else
                    buf_sd_fehler = "Geschlecht nicht angegeben"
                    buf_sd_status = "Fehler"
                    Return False
            End Select

            ' Beamtenversorgung is accepted only when glob_beamt is set.
            If buf_sd_versregel = "Beamtenversorgung" Then
                isBeamtenVersorgung = True
                If Not glob_beamt Then
                    buf_sd_fehler = "Beamtenversorgung nicht möglich"
                    buf_sd_status = "Fehler"
                    Return False
                End If
            Else
                isBeamtenVersorgung = False
            End If

            ' "Gehaltsabhängig" is counted as dynamic too.
            If buf_sd_versregel = "Dynamik" Or buf_sd_versregel = "Gehaltsabhängig" Then
                isDynamik = True
            Else : isDynamik = False
            End If

            If buf_sd_versregel = "Kapitalzusage" Then
                isKapital = True
            Else : isKapital = False
            End If

            errstr = "Fehler beim Holen Personendaten 2"
            ' A failed state lookup only shows a message box and loading goes on. This inner Try
            ' keeps the failure away from the outer Catch.
            Try
                If isBeamtenVersorgung Then
                    Call Cache.getBundesland(drPerson("MID"), rgBerechnungsStichTag)
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Holen des Bundeslands", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try

            errstr = "Fehler beim Holen Personendaten 3"
            ' Sets a fixed default of 99 for every person.
            buf_rente45Dienstjahre = 99
            ' Family allowance, career path and allowance type are only read for
            ' Beamtenversorgung. Both fire-brigade values of Zulage set isFWB.
            If isBeamtenVersorgung Then
                buf_familienzuschlag = drPerson("Familienzuschlag") & ""
                buf_laufbahn = drPerson("Laufbahn") & ""
                buf_zulage = drPerson("Zulage") & ""
                If buf_zulage = "Feuerwehrzulage" Or buf_zulage = "Feuerwehrbeamter ohne Feuerwehrzulage" Then
                    isFWB = True
                Else : isFWB = False
                End If

            Else
                isFWB = False
                buf_familienzuschlag = ""
                buf_laufbahn = ""
                buf_zulage = ""
            End If

            buf_isAltersgeld = False

            errstr = "Fehler beim Holen Personendaten 4"
            Select Case buf_sd_dv
                Case ""
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Personengruppe fehlt"
                    Return False
                Case "Aktive(r)", "Beamte auf Zeit", "ehem. Aktive(r)"

                    ' fn_buf_ktab runs before getRenteAbmitAnhebung because buf_ktab is handed to
                    ' that call.
                    errstr = "Fehler Ermittlung Teilzeitdaten"
                    fn_buf_ktab(drPerson("Versorgungsart") & "", drPerson, drsTZ, buf_gebdat)
                    errstr = "Fehler bei Ermittlung Renteneintritt"

                    buf_Altersrente_ab = getRenteAbmitAnhebung(drPerson("RenteAb") & "", drPerson("MID") & "", drPerson("gebdat"), drPerson("Personengruppe") & "", drPerson("zulage") & "", drPerson("DatumErstZugang") & "", drPerson("laufbahn") & "", buf_ktab, drPerson("KuerzErrechnen"), Cache, isBeamtenVersorgung)
                    ' An age above 115 is rejected here, before the Altersgeld flag is read.
                    If buf_Altersrente_ab > 115 Then
                        buf_sd_status = "Fehler"
                        buf_sd_fehler = "Renteneintrittsalter falsch"
                        Return False
                    End If
                    ' ------------ Altersgeld-Regelung -----------------
                    If Not drPerson("AltersGeld") Is DBNull.Value Then
                        buf_isAltersgeld = drPerson("AltersGeld")
                    End If

                ' For orphans the start age is the difference of calendar years minus 2, clamped
                ' at 0. Example: key year 2024 and birth year 2015 give 7; birth year 2023 gives
                ' -1, which becomes 0.
                Case "Waise"
                    buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                    If buf_Altersrente_ab < 0 Then
                        buf_Altersrente_ab = 0
                    End If

                Case "Invalide", "Waise (lebensl. Zahlung)"
                    ' Putting "0" in front turns DBNull into "0" and leaves numbers readable: "65"
                    ' becomes "065", which compares as 65. A text that is not a number makes the
                    ' comparison throw, and the outer Catch reports it.
                    If "0" & drPerson("RenteAb") > 0 Then
                        buf_Altersrente_ab = CInt(drPerson("RenteAb"))
                    ElseIf isBeamtenVersorgung Then
                        buf_Altersrente_ab = getRenteAbmitAnhebung("", buf_mid, buf_gebdat, drPerson("personengruppe") & "", "", drPerson("DatumErstZugang") & "", "", Nothing, drPerson("KuerzErrechnen"), Cache, isBeamtenVersorgung)
                    Else : buf_Altersrente_ab = getRenteAbmitAnhebung("", buf_mid, buf_gebdat, drPerson("personengruppe") & "", "", drPerson("DatumErstZugang") & "", "", Nothing, drPerson("KuerzErrechnen"), Cache, isBeamtenVersorgung)
                    End If
                Case Else
                    ' For other groups the RenteAb column is used only when glob_beamt is off and
                    ' it holds a number greater than 0. Otherwise the start age uses the same year
                    ' difference minus 2 as for orphans.
                    If glob_beamt Then
                        buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                    Else
                        If Not IsNumeric(drPerson("RenteAb") & "") Then
                            buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                        Else
                            If "0" & drPerson("RenteAb") > 0 Then
                                buf_Altersrente_ab = CInt(drPerson("RenteAb"))
                            Else : buf_Altersrente_ab = rgBerechnungsStichTag.Year - buf_gebdat.Year - 2
                            End If
                        End If

                    End If
            End Select
            ' Final range check for every group: the start age must lie between 0 and 115.
            If buf_Altersrente_ab < 0 Or buf_Altersrente_ab > 115 Then
                buf_sd_status = "Fehler"
                buf_sd_fehler = "Rente ab nicht korrekt"
                Return False

            End If


            errstr = ""
            ' And binds tighter than Or, so this reads (glob_Jubilaeum And glob_NurAtz) Or
            ' glob_NurJubi.
            If glob_Jubilaeum And glob_NurAtz Or glob_NurJubi Then
                Call jubiOhneVorsorge(drPerson, Cache.getMandantRow(buf_mid))
            End If
            If glob_NurAtz Then
                Call ATZOhneVorsorge(drPerson)
            End If

            ' In ATZ-only mode the whole provision block below is skipped, and the provision and
            ' allowance flags are switched off.
            If glob_NurAtz Then
                initHasATZ()
                initHasJubi()
                hasVorsorgeBerechnung = False
                hasBeih = False
            Else
                errstr = "Fehler beim Holen Personendaten 5"
                ' From here on, "Versorgungsempfänger" is handled under the name "Rentner(in)", so
                ' later comparisons must use the new value.
                If buf_sd_dv = "Versorgungsempfänger" Then
                    buf_sd_dv = "Rentner(in)"
                End If

                ' The financing start age falls back to rgFBeginn when FinBeg is not numeric.
                ' Either value must lie between 0 and 70.
                If IsNumeric(drPerson("FinBeg")) Then
                    buf_FBegAlter = drPerson("FinBeg")
                Else : buf_FBegAlter = rgFBeginn
                End If
                If buf_FBegAlter < 0 Or buf_FBegAlter > 70 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Alter Finanzierungsbeginn nicht korrekt"
                    Return False
                End If


                errstr = "Fehler beim Holen Personendaten 6"

                ' The end age for orphans is rgEndRentner for lifelong payment. For "Waise" it is
                ' RenteBis, or the client value from the cache when RenteBis is empty or 0, and it
                ' must lie between 0 and 115. All other groups get 0.
                If buf_sd_dv = "Waise (lebensl. Zahlung)" Then
                    endWaisen = rgEndRentner
                ElseIf buf_sd_dv = "Waise" Then
                    If "0" & drPerson("RenteBis") = 0 Then
                        endWaisen = Cache.getWRenteBis(buf_mid)
                    Else : endWaisen = drPerson("RenteBis")
                    End If
                    If endWaisen < 0 Or endWaisen > 115 Then
                        buf_sd_status = "Fehler"
                        buf_sd_fehler = "Waisenendalter nicht korrekt"
                        Return False
                    End If
                Else : endWaisen = 0
                End If

                errstr = "Fehler beim Holen Personendaten 7"

                ' With glob_beamt set, the statutory pension credit percentage comes from the
                ' person or the client and must lie between 0 and 100. AbgangAusBv is read without
                ' a DBNull check.
                If glob_beamt Then
                    If drPerson("AnrSVProzent") IsNot DBNull.Value Then
                        anrSVProzent = drPerson("AnrSVProzent")
                    Else : anrSVProzent = Cache.getAnrSVProzent(buf_mid)
                    End If

                    If anrSVProzent < 0 Or anrSVProzent > 100 Then
                        buf_sd_status = "Fehler"
                        buf_sd_fehler = "Anrechnung GRV nicht korrekt"
                        Return False
                    End If
                    buf_BV_abg_aus_bv = drPerson("AbgangAusBv")
                Else : buf_BV_abg_aus_bv = False
                End If

                If buf_sd_versregel = "Beamtenversorgung" Then
                    If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Or buf_sd_dv = "ehem. Aktive(r)" Then
                        buf_besold_aus_laufbahn = drPerson("RgfGehaltErrechnen") & ""
                    Else
                        buf_besold_aus_laufbahn = False
                    End If
                Else : buf_besold_aus_laufbahn = False
                End If

                buf_EndeAmtszeit = drPerson("endeAmtszeit") & ""

                ' Resets the next-year values, so a value from the previous person is not carried
                ' over.
                lab_tw_folgejahr = 0
                lab_tw_bhfolgejahr = 0
                errstr = "Fehler Ermittlung Rentendynamik"

                ' The pension increase rate is kept as a string so that the "-" marker can be
                ' recognised.
                buf_arrendynproz = "0"

                If buf_sd_versregel = "Beamtenversorgung" Or buf_sd_versregel = "Kapitalzusage" Then
                    buf_arrendynproz = "0"
                ElseIf Not drDyn Is Nothing Then
                    If Not IsDBNull(drDyn("ArRenDynProz")) Then
                        buf_arrendynproz = drDyn("ArRenDynProz")
                    Else : buf_arrendynproz = rgRentenTrend
                    End If
                End If

                ' A rate of 0 is only kept for Kapitalzusage and Dynamik. Example:
                ' Beamtenversorgung first gets "0" above, then fails the test here and ends up
                ' with rgRentenTrend. A "-" always becomes "0".
                If buf_arrendynproz = "-" Then
                    buf_arrendynproz = "0"
                ElseIf CDbl(buf_arrendynproz) = 0 AndAlso (Not buf_sd_versregel = "Kapitalzusage" And Not buf_sd_versregel = "Dynamik") Then
                    buf_arrendynproz = rgRentenTrend
                End If

                ' Without a dynamics row, every benefit flag is off and the value VwWert is 0.
                If drDyn Is Nothing Then
                    buf_AltersrenteJn = False
                    buf_arhrentejn = False
                    buf_InvrenteJn = False
                    buf_irhrentejn = False
                    buf_hblrentejn = False
                    buf_SterbegeldJn = False
                    buf_ar_nur_als_aktiver = False
                    buf_VwWert = 0
                Else
                    errstr = ""
                    buf_AltersrenteJn = drDyn("ArJN")
                    ' For Beamtenversorgung the two survivor benefits derived from the old-age and
                    ' invalidity pensions are always switched off.
                    If isBeamtenVersorgung Then
                        buf_arhrentejn = False
                        buf_InvrenteJn = drDyn("IrJN")
                        buf_irhrentejn = False
                        buf_hblrentejn = drDyn("HrJN")
                        buf_SterbegeldJn = drDyn("StgJN")
                    Else
                        buf_arhrentejn = drDyn("ArhJN")
                        buf_InvrenteJn = drDyn("IrJN")
                        buf_irhrentejn = drDyn("IrhJN")
                        buf_hblrentejn = drDyn("HrJN")
                        buf_SterbegeldJn = drDyn("StgJN")
                    End If
                    buf_ArSterbegeldJn = False
                    buf_IrSterbegeldJn = False
                    ' Separate death-benefit flags are only read for Dynamik with active or former
                    ' active people. The code reads them only when ArStgJN is not DBNull.
                    If buf_sd_versregel = "Dynamik" Then
                        Select Case buf_sd_dv
                            Case "Aktive(r)", "ehem. Aktive(r)"
                                If Not drDyn("ArStgJN") Is DBNull.Value Then
                                    buf_ArSterbegeldJn = drDyn("ArStgJN")
                                    buf_IrSterbegeldJn = drDyn("IrStgJN")
                                End If
                        End Select
                    End If
                    If isBeamtenVersorgung Then
                        buf_ar_nur_als_aktiver = False
                    Else : buf_ar_nur_als_aktiver = drDyn("ArNurAktiver")
                    End If

                    buf_VwWert = 0
                    ' VwWert is only taken over outside the present-value method, for Dynamik or
                    ' Kapitalzusage with active or former active people, when vwJN is true and
                    ' vwWert is not DBNull. Otherwise it stays 0.
                    If Not isBarwertVerfahren Then
                        Select Case buf_sd_versregel
                            Case "Dynamik", "Kapitalzusage"
                                Select Case buf_sd_dv
                                    Case "Aktive(r)", "ehem. Aktive(r)"
                                        If drDyn("vwJN") = False Or drDyn("vwWert") Is DBNull.Value Then
                                        Else : buf_VwWert = drDyn("vwWert")
                                        End If
                                End Select

                        End Select
                    End If
                End If
                If isBeamtenVersorgung Then
                    buf_svjahre = "0" & drPerson("AnrSVJahre")
                Else : buf_svjahre = 0
                End If

                ' Payments per year: Kapitalzusage always gets 1, otherwise AnzZahlungen when it
                ' is above 0, otherwise the client default. The result must lie between 0 and 20.
                If buf_sd_versregel = "Kapitalzusage" Then
                    buf_anz_renten = 1
                ElseIf "0" & drPerson("AnzZahlungen") > 0 Then
                    buf_anz_renten = drPerson("AnzZahlungen")
                Else : buf_anz_renten = Cache.getAnzahlRenten(buf_mid)
                End If
                If buf_anz_renten < 0 Or buf_anz_renten > 20 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Anzahl Zahlungen p. a. nicht korrekt"
                    Return False

                End If

                errstr = "Fehler beim Holen Personendaten 9"
                ' The balance-sheet month may be stored as a number or as a month name. Example:
                ' "3" gives 3; a text equal to monText(k) gives k; anything else leaves 0, and
                ' that fails the range check of 1 to 12.
                auto = Cache.getBilMon(drPerson("MID"))
                If IsNumeric(auto) Then
                    buf_bilmonnum = CInt(auto)
                Else
                    buf_bilmonnum = 0
                    For k = 1 To 12
                        If auto = monText(k) Then
                            buf_bilmonnum = k
                            Exit For
                        End If
                    Next k
                End If
                If buf_bilmonnum < 1 Or buf_bilmonnum > 12 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Bilanzmonat nicht korrekt"
                    Return False

                End If
                If buf_sd_versregel <> "Beamtenversorgung" Then
                    buf_EhegatteGebDat = drPerson("GebDatPartner") & ""
                Else : buf_EhegatteGebDat = ""
                End If

                If buf_sd_versregel = "Kapitalzusage" Then
                    buf_rentenleistung = False
                Else : buf_rentenleistung = True
                End If

                buf_besoldungsgruppe = drPerson("Besoldungsgruppe") & ""

                ' The invalidity pension is cut at the old-age start only when IrAbgekuerzt is
                ' set. Beamtenversorgung and a missing dynamics row give 0.
                If buf_sd_versregel = "Beamtenversorgung" OrElse drDyn Is Nothing Then
                    buf_Invrente_bis = 0
                ElseIf drDyn("IrAbgekuerzt") Then
                    buf_Invrente_bis = buf_Altersrente_ab
                Else : buf_Invrente_bis = 0
                End If

                If buf_sd_dv = "ehem. Aktive(r)" Then
                    buf_sd_abgdat = drPerson("DatumAbgang") & ""
                Else : buf_sd_abgdat = ""
                End If

                ' The "0" prefix turns an empty salary input into "0" instead of DBNull.
                buf_Gehalt = "0" & drPerson("RgfGehaltEingabe")
                buf_FBegGrundlage = getFBegGrundlage(drPerson, Cache.getMandantRow(buf_mid))

                errstr = "Fehler beim Holen Personendaten 10"
                buf_isBeamterAufZeit = False
                buf_isBeamterAufZeit = False
                buf_Wahldatum = Nothing
                ' A person counts as Beamter auf Zeit only for Beamtenversorgung with
                ' rgAmtszeitBeachten on and the flag set. A missing or invalid Wahldatum falls
                ' back to the first-entry string buf_eintritt.
                If isBeamtenVersorgung Then
                    If rgAmtszeitBeachten Then
                        If Not drPerson("BeamteraufZeit") Is DBNull.Value AndAlso drPerson("BeamteraufZeit") Then
                            buf_isBeamterAufZeit = True
                            If Not IsDate(drPerson("Wahldatum")) Then
                                buf_Wahldatum = buf_eintritt
                            Else : buf_Wahldatum = drPerson("Wahldatum")
                            End If
                        End If
                    End If
                End If
                ' Clears all 8 vector rows and the 117 year columns (0 to 116), so values from the
                ' previous person cannot stay in the columns this person does not fill.
                For k = 0 To 116
                    For j = 0 To 7
                        buf_vek(j, k) = 0
                        buf_vdat(j, k) = ""
                    Next j
                Next k
                errstr = "Fehler beim Holen Personendaten 11"

                ' hasJubi and hasVorsorgeBerechnung are read right after these two calls.
                initHasVorsorge()
                initHasJubi()
                If hasJubi Then
                    bufjubiAb = drPerson("JubiStart") & ""
                Else : bufjubiAb = ""
                End If
                If hasVorsorgeBerechnung Then
                    ' fill_basiswerte reports its own failures through buf_sd_status, so that
                    ' status is checked at once, before the vectors are loaded.
                    Call fill_basiswerte(drDyn, buf_mid, True, Cache)
                    If buf_sd_status = "Fehler" Then
                        Return False
                    End If
                    If buf_sd_versregel <> "Beamtenversorgung" Then
                        Select Case buf_sd_dv
                            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                                ' The commitment date is required here because missing vector
                                ' dates are built from its month and day.
                                If buf_sd_zusdat.Length <= 0 Then
                                    buf_sd_fehler = "Zusagedatum nicht vorhanden."
                                    buf_sd_status = "Fehler"
                                    Return False
                                End If
                                If Not dtVek Is Nothing Then
                                    ' Clearing the RowFilter makes every row of the table visible
                                    ' in the view before the loop.
                                    dtVek.DefaultView.RowFilter = ""
                                    For k = 0 To dtVek.DefaultView.Count - 1
                                        With dtVek.DefaultView(k).Row
                                            ' VektorArt picks the row of buf_vek and buf_vdat: Ar
                                            ' 0, Arh 1, Ir 2, Irh 3, Hr 4, Sg 5, ArSg 6, IrSg 7.
                                            ' Except for Ar, a vector is only loaded when its
                                            ' matching ...IsEUR flag is true.
                                            Select Case .Item("VektorArt")
                                                Case "Ar"
                                                    errstr = "Der Vektor Altersrente muss neu berechnet werden:"
                                                    ' The column is Jahr minus the birth year and must
                                                    ' lie between 0 and 115; years outside that range
                                                    ' are ignored. Example: born 1970, Jahr 2025 gives
                                                    ' column 55.
                                                    If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                        buf_vek(0, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                        If IsDBNull(.Item("Datum")) Then
                                                            ' Without a stored date, the date is the commitment
                                                            ' day in that year. Example: commitment 2001-03-15
                                                            ' and Jahr 2025 give 2025-03-15. DateSerial moves a
                                                            ' 29 February into 1 March in years that are not
                                                            ' leap years.
                                                            buf_vdat(0, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                        Else
                                                            buf_vdat(0, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                        End If
                                                    End If
                                                Case "Arh"
                                                    errstr = "Der Vektor Hinterbliebenenrente aus Altersrente muss neu berechnet werden:"
                                                    If buf_arhWertArtIsEUR Then
                                                        If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                            buf_vek(1, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                            If IsDBNull(.Item("Datum")) Then
                                                                buf_vdat(1, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                            Else
                                                                buf_vdat(1, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                            End If
                                                        End If

                                                    End If
                                                Case "Ir"
                                                    errstr = "Der Vektor Invalidenrente muss neu berechnet werden:"
                                                    If buf_irWertArtIsEUR Then
                                                        If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                            buf_vek(2, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                            If IsDBNull(.Item("Datum")) Then
                                                                buf_vdat(2, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                            Else
                                                                buf_vdat(2, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                            End If
                                                        End If
                                                    End If
                                                Case "Irh"
                                                    errstr = "Der Vektor Hinterbliebenenrente aus Invalidenrente muss neu berechnet werden:"
                                                    If buf_irhWertArtIsEUR Then
                                                        If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                            buf_vek(3, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                            If IsDBNull(.Item("Datum")) Then
                                                                buf_vdat(3, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                            Else
                                                                buf_vdat(3, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                            End If
                                                        End If
                                                    End If
                                                Case "Hr"
                                                    errstr = "Der Vektor Hinterbliebenenrente muss neu berechnet werden:"
                                                    If buf_HrWertArtIsEUR Then
                                                        If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                            buf_vek(4, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                            If IsDBNull(.Item("Datum")) Then
                                                                buf_vdat(4, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                            Else
                                                                buf_vdat(4, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                            End If
                                                        End If
                                                    End If
                                                Case "Sg"
                                                    errstr = "Der Vektor Hinterbliebenenrente aus Invalidenrente muss neu berechnet werden:"
                                                    If buf_StgWertArtIsEUR Then
                                                        If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                            buf_vek(5, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                            If IsDBNull(.Item("Datum")) Then
                                                                buf_vdat(5, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                            Else
                                                                buf_vdat(5, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                            End If
                                                        End If
                                                    End If

                                                Case "ArSg"
                                                    If buf_ArStgWertArtIsEUR Then
                                                        If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                            buf_vek(6, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                            If IsDBNull(.Item("Datum")) Then
                                                                buf_vdat(6, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                            Else
                                                                buf_vdat(6, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                            End If
                                                        End If
                                                    End If

                                                Case "IrSg"
                                                    If buf_IrStgWertArtIsEUR Then
                                                        If .Item("Jahr") - jahr_eintritt < 116 And .Item("Jahr") - jahr_eintritt >= 0 Then
                                                            buf_vek(7, .Item("Jahr") - jahr_eintritt) = "0" & .Item("Wert")
                                                            If IsDBNull(.Item("Datum")) Then
                                                                buf_vdat(7, .Item("Jahr") - jahr_eintritt) = DateSerial(.Item("Jahr"), CDate(buf_sd_zusdat).Month, CDate(buf_sd_zusdat).Day)
                                                            Else
                                                                buf_vdat(7, .Item("Jahr") - jahr_eintritt) = CDate(.Item("Datum"))
                                                            End If
                                                        End If
                                                    End If

                                            End Select

                                        End With
                                    Next

                                End If
                        End Select
                    End If

                    errstr = ""
                    If buf_sd_versregel <> "Kapitalzusage" Then
                        ' A survivor pension given in percent may not be more than 100;
                        ' Kapitalzusage is not checked.
                        If buf_HrWertArt = "%" Then
                            If buf_hrstartwert > 100 Then
                                buf_sd_status = "Fehler"
                                buf_sd_fehler = "HBL Versorgungssatz"
                                Return False

                            End If
                        End If
                    End If

                    ' A base value of 0 is an error only when the salary is to be derived from the
                    ' career path.
                    If buf_arbasiswert = 0 And hasVorsorgeBerechnung Then
                        If buf_besold_aus_laufbahn Then
                            If isEntwUmgebung Then Stop
                            buf_sd_status = "Fehler"
                            buf_sd_fehler = "Laufbahndaten nicht vollständig"
                            Return False
                        End If
                    End If
                Else
                    ' When there is no provision calculation, the vectors of active and fixed-term
                    ' people are still matched when the anniversary calculation is on.
                    If glob_Jubilaeum Then
                        If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
                            Call vektoren_angleichen()
                        End If
                    End If
                End If
                ' AndAlso binds tighter than OrElse. The base value is therefore written back into
                ' the caller's dynamics row when the start value is 0, or for active, former
                ' active or fixed-term people under Beamtenversorgung.
                If buf_arstartwert = 0 OrElse (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit") _
                    AndAlso buf_sd_versregel = "Beamtenversorgung" Then
                    If Not drDyn Is Nothing Then
                        drDyn("ArWert") = buf_arbasiswert
                    End If
                End If

                ' vektoren_aktualisieren runs only after the vectors and base values above have
                ' been loaded.
                If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
                    Call vektoren_aktualisieren()
                End If

            End If
            ' ------------ Altersgeld-Regelung -----------------
            If buf_sd_versregel = "Dynamik" Then
                ' bufIsAltersgeld is a different variable from buf_isAltersgeld set earlier. It is
                ' true only for Dynamik with the AltersGeld flag set.
                If Not drPerson("AltersGeld") Is DBNull.Value AndAlso drPerson("AltersGeld") Then
                    bufIsAltersgeld = True
                Else : bufIsAltersgeld = False
                End If

            Else : bufIsAltersgeld = False
            End If

            ' The prognosis flags depend on whether prognose.rgDVPrognose holds any rows. When
            ' glob_prognose is on but the person is neither Beamtenversorgung nor Altersgeld, the
            ' flags keep their previous values.
            If glob_prognose Then
                If buf_sd_versregel = "Beamtenversorgung" Or bufIsAltersgeld Then
                    prognose.rgDVPrognose.Sort = "gueltig"
                    If prognose.rgDVPrognose.Count = 0 Then
                        bufPrognosePension = False
                        bufPrognoseBeiATZ = False
                        bufPrognoseBeiJubi = False
                    Else
                        bufPrognosePension = True
                        bufPrognoseBeiATZ = True
                        bufPrognoseBeiJubi = False
                    End If
                End If
            Else
                bufPrognosePension = False
                bufPrognoseBeiATZ = False
                bufPrognoseBeiJubi = False
            End If

            If glob_atz Then

                errstr = "Ermittlung ATZ Daten"

                ' For groups other than active and fixed-term, ATZJN is set to False in the
                ' caller's row, so the check below skips ATZ for them.
                Select Case drPerson("personengruppe") & ""
                    Case "Aktive(r)", "Beamte auf Zeit"
                    Case Else
                        drPerson("ATZJN") = False
                End Select


                ' ATZ data is only loaded when a valid start of the work phase exists. If loading
                ' fails, the person is treated as having no ATZ in combined ATZ-only and
                ' anniversary mode; otherwise the load ends with an error.
                If drPerson("ATZJN") Then
                    Try
                        If Not IsDate(drPerson("BeginnArbeitsphase") & "") Then
                            bufATZJN = False
                        Else
                            Call ladeBufVarsATZ(drPerson)
                        End If
                    Catch ex As Exception
                        If glob_NurAtz = True And glob_Jubilaeum Then
                            bufATZJN = False
                        Else
                            buf_sd_status = "Fehler"
                            buf_sd_fehler = "Altersteilzeit: Werte nicht gültig "
                            Return False
                        End If
                    End Try

                Else : bufATZJN = False
                End If


                ' initHasATZ runs only after bufATZJN has been set for this person.
                initHasATZ()

            Else
                bufATZJN = False
                hasATZ = False
            End If

            If glob_beih Then

                errstr = "Ermittlung Beihilfe Daten"

                buf_bhlf_versjn = drPerson("BeihilfeVJN")
                buf_bhlf_epjn = drPerson("BeihilfePJN")

                initHasBeih()

                ' Former active people lose both allowance flags. Orphans and widow(er)s lose the
                ' partner flag.
                If hasBeih Then
                    Select Case buf_sd_dv
                        Case "ehem. Aktive(r)"
                            buf_bhlf_versjn = False
                            buf_bhlf_epjn = False
                        Case "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)"
                            buf_bhlf_epjn = False
                    End Select

                    ' In the alternative mode, the tariffs come from FrmBestand.getBhtAlternativ,
                    ' and only the insured tariff can be overridden by a positive BeihilfeVBetrag.
                    If sysparFNC.getSysPar("BeihAlternativ", "False") Then

                        If "0" & drPerson("BeihilfeVBetrag") > 0 Then
                            buf_bhlf_tarif_Vers = drPerson("BeihilfeVBetrag")
                            buf_bhlf_tarif_EP = FrmBestand.getBhtAlternativ("Partner")
                        Else
                            buf_bhlf_tarif_Vers = FrmBestand.getBhtAlternativ("Versicherter")
                            buf_bhlf_tarif_EP = FrmBestand.getBhtAlternativ("Partner")
                        End If

                    Else
                        Select Case buf_sd_dv
                            ' For orphans, the tariff is the explicit amount or, depending on
                            ' buf_geschlecht, WaM for 0 and WaW for 1. The partner tariff and
                            ' partner flag are then cleared.
                            Case "Waise", "Waise (lebensl. Zahlung)"
                                If "0" & drPerson("BeihilfeVBetrag") > 0 Then
                                    buf_bhlf_tarif_Vers = drPerson("BeihilfeVBetrag")
                                ElseIf buf_geschlecht = 0 Then
                                    buf_bhlf_tarif_Vers = bufBT.WaM
                                Else
                                    buf_bhlf_tarif_Vers = bufBT.WaW
                                End If
                                buf_bhlf_tarif_EP = 0
                                buf_bhlf_epjn = False
                            ' For invalids, the partner's default tariff uses the opposite sex's
                            ' value. Example: an insured man gets IrM, and his partner gets IrW.
                            Case "Invalide"
                                If "0" & drPerson("BeihilfeVBetrag") > 0 Then
                                    buf_bhlf_tarif_Vers = drPerson("BeihilfeVBetrag")
                                ElseIf buf_geschlecht = 0 Then
                                    buf_bhlf_tarif_Vers = bufBT.IrM
                                Else
                                    buf_bhlf_tarif_Vers = bufBT.IrW
                                End If
                                If "0" & drPerson("BeihilfePBetrag") > 0 Then
                                    buf_bhlf_tarif_EP = drPerson("BeihilfePBetrag")
                                ElseIf buf_geschlecht = 0 Then
                                    buf_bhlf_tarif_EP = bufBT.IrW
                                Else
                                    buf_bhlf_tarif_EP = bufBT.IrM
                                End If
                            Case Else
                                ' bufBT is filled for the pension start age and sex, so the later
                                ' reads of bufBT fields in the other branches must come after this
                                ' fill. A positive explicit amount then overrides the insured
                                ' tariff, and the partner tariff is only kept while the partner
                                ' flag is on.
                                If Not Cache.fillBeihilfeWerteBuffer(rgBeihTarifTabelle, buf_Altersrente_ab, buf_geschlecht, bufBT) Then
                                    buf_sd_status = "Fehler"
                                    buf_sd_fehler = "Beihilfewerte nicht gefunden."
                                    Return False
                                End If

                                If "0" & drPerson("BeihilfeVBetrag") > 0 Then
                                    buf_bhlf_tarif_Vers = drPerson("BeihilfeVBetrag")

                                End If
                                If buf_bhlf_epjn Then
                                    If "0" & drPerson("BeihilfePBetrag") > 0 Then
                                        buf_bhlf_tarif_EP = drPerson("BeihilfePBetrag")

                                    End If
                                Else : buf_bhlf_tarif_EP = 0
                                End If

                        End Select
                        ' The trend percentages are stored as fractions. Example: an
                        ' rgGehaltsTrend of 2.5 gives 0.025. The non-alternative branch is the
                        ' only one that sets these values.
                        If rgGhBeih Then
                            glob_GH_Beihilfe = rgGehaltsTrend / 100
                            glob_dynamik_Beihilfe = rgRentenTrend / 100
                        Else
                            glob_dynamik_Beihilfe = 0
                            glob_GH_Beihilfe = 0
                        End If
                    End If
                Else
                    buf_bhlf_versjn = False
                    buf_bhlf_epjn = False
                    buf_bhlf_tarif_Vers = 0
                    buf_bhlf_tarif_EP = 0
                    glob_dynamik_Beihilfe = 0
                    glob_GH_Beihilfe = 0
                End If

            Else
                hasBeih = False
                buf_bhlf_versjn = False
                buf_bhlf_epjn = False
                buf_bhlf_tarif_Vers = 0
                buf_bhlf_tarif_EP = 0
                glob_dynamik_Beihilfe = 0
                glob_GH_Beihilfe = 0
            End If

            errstr = "Vektoren angleichen"

            ' Vectors are matched again for active, former active and fixed-term people unless the
            ' run is ATZ-only.
            If Not glob_NurAtz Then
                If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
                    Call vektoren_angleichen()

                End If
            End If
            errstr = "Ermittlung Beteiligung"

            ' The participation factor must lie between 0 and 1; for example, 0.5 passes and 1.2
            ' fails. A missing or non-numeric value gives -1.
            If IsNumeric(drPerson("Beteiligung") & "") Then
                buf_Beteiligungsfaktor = drPerson("Beteiligung")
                If buf_Beteiligungsfaktor < 0 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Beteiligungsfaktor ist negativ."
                    Return False
                ElseIf buf_Beteiligungsfaktor > 1.0 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Beteiligungsfaktor ist über 100%."
                    Return False
                End If
            Else : buf_Beteiligungsfaktor = -1
            End If
            errstr = ""
            If buf_sd_dv <> "Waise" And buf_sd_dv <> "Waise (lebensl. Zahlung)" Then

                ' The value passed to maximum is the same one checked below; whenever that value
                ' is below 12, the function returns with an error before xm is used.
                xm = maximum(12, minimum2(rgEndRentner, f_Alter(buf_gebdat, rgBerechnungsStichTag, "O")))

                If minimum2(rgEndRentner, f_Alter(buf_gebdat, rgBerechnungsStichTag, "O")) < 12 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Mindestalter für Berechnung noch nicht erreicht"
                    Return False
                End If
            Else
                ' Orphans skip the minimum of 12 and the cap at rgEndRentner. A negative value
                ' raises error 22101, which the outer Catch reports with an empty errstr.
                xm = f_Alter(buf_gebdat, rgBerechnungsStichTag, "O")
                If xm < 0 Then
                    Err.Raise(22101)
                End If

            End If

            xmg = GZ(xm)
            ' glob_DD is the difference between xm and GZ(xm).
            glob_DD = xm - xmg

            If hasVorsorgeBerechnung Then
                Dim gefunden As Boolean = False
                ' When ZinsVorsorge is DBNull, -1 together with gefunden = False is passed to the
                ' cache instead. The rate is then read from the collection it returns under the
                ' key "zins".
                If Not IsDBNull(drPerson("ZinsVorsorge")) Then
                    buf_zinsvorsorge = drPerson("ZinsVorsorge")
                    gefunden = True
                Else
                    gefunden = False
                    buf_zinsvorsorge = -1
                End If

                coll = Cache.getVorsorgeZinsFuss(buf_mid, buf_zinsvorsorge, buf_sd_versregel, gefunden)
                buf_VorsorgeZinsFuss = coll("zins")
            Else
                buf_VorsorgeZinsFuss = 0
            End If

            Try
                ' Any failure while reading the salary column leaves 0 instead of ending the load.
                If TORLALINVersion Then
                    buf_TORLALIN_Akt_Gehalt = "0" & drPerson("gehalt")
                Else
                    buf_TORLALIN_Akt_Gehalt = 0
                End If
            Catch ex As Exception
                buf_TORLALIN_Akt_Gehalt = 0
            End Try

            ' For active and former active people without an old-age pension, any benefit given in
            ' "%" is rejected, reported with the message that the old-age pension data is missing.
            Select Case buf_sd_dv
                Case "Aktive(r)", "ehem. Aktive(r)"
                    If buf_AltersrenteJn = False Then
                        If buf_InvrenteJn And buf_IrWertArt = "%" Then
                            buf_sd_status = "Fehler"
                            buf_sd_fehler = "Angabe zur Altersrente fehlt"
                            Return False
                        ElseIf buf_irhrentejn And buf_IrhWertArt = "%" Then
                            buf_sd_status = "Fehler"
                            buf_sd_fehler = "Angabe zur Altersrente fehlt"
                            Return False
                        ElseIf buf_hblrentejn And buf_HrWertArt = "%" Then
                            buf_sd_status = "Fehler"
                            buf_sd_fehler = "Angabe zur Altersrente fehlt"
                            Return False
                        ElseIf buf_SterbegeldJn And buf_StgWertArt = "%" Then
                            buf_sd_status = "Fehler"
                            buf_sd_fehler = "Angabe zur Altersrente fehlt"
                            Return False
                        ElseIf buf_arhrentejn And buf_ArhWertArt = "%" Then
                            buf_sd_status = "Fehler"
                            buf_sd_fehler = "Angabe zur Altersrente fehlt"
                            Return False
                        End If
                    End If
            End Select


        Catch ex As Exception
            ' Any exception in the steps above ends up here. It is reported with the last errstr,
            ' the exception message and the stack trace.
            buf_sd_status = "Fehler"
            buf_sd_fehler = errstr & vbCrLf & ex.Message & vbCrLf & ex.StackTrace
            Return False
        End Try

        ' The function reaches True only after every check above has passed.
        Return True

    End Function

End Module
