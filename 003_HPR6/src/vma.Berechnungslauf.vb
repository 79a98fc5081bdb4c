' Loads the settings for a chosen valuation method into module-level state before a calculation
' run. It first records the method and derives the present-value, partial-value and tax-law flags
' from it. It then reads stored calculation-basis values through getSettetRG and system parameters
' through getSysPar, covering trends, interest, anniversary, allowance, part-time, fluctuation and
' mortality tables. Database rows for the general anniversary data and the interest vector are
' read through clsMultiDS on hpr5Conn, and the table loaders and initVMBWhileStarting are called
' once the table and fluctuation mode are known. A static flag skips all of this when the same
' method is requested again after a successful run, and any failure returns False, most of them
' after a message box.
Imports System.Data.SqlClient
Imports System.Math


Partial Module vma
    ''' <summary>
    ''' Returns True once every rg/buf/glob setting for the method named in pvorlage has been
    ''' filled. Callers must treat False as "do not calculate", because the module state may then be
    ''' only partly updated.
    ''' </summary>
    Friend Function initBerechnungsLauf(ByVal pvorlage As String, ByVal cache As cache) As Boolean
        Dim stichTag As String
        Dim sql As String
        Try
            ' When the requested method equals the current one and the last initialisation
            ' succeeded, nothing is re-read and the previous run's settings stay in force.
            ' Everything below runs only on a change of method or after a failed initialisation.
            Static initOk As Boolean
            If getBewertungsverfahren() = pvorlage AndAlso initOk Then
                ' es soll mit dem aktuellen Verfahren gerechnet werden
                ' es soll auch das gleiche Verfahren wie in der letzen Berechnung verwendet werden
                ' !!!!!!!!!!!!!!!!!!!!!!!!! 
                ' überlegen, ob wir die Paramter noch mal neu einlesen müssen
                ' wenn wir wissen, welche Parameter nur Startup-Parameter sind
                ' bisher lesen wir nix neu, was ok ist, weil wir davon ausgehen, daß die GrundlageDialog Parameter leer sind
                ' wenn Parameter update möglich wird, und bspw. die Rententrendierungfür A-Versorgungsbezüge neu eingelesen werden kann
                ' dann können wir die Prüfung nicht einsetzen.
                Return True
            End If
            ' es soll mit einem anderen Verfahren gerechnet werden
            ' neues Verfahren setzen
            initOk = False
            ' The method must be stored before the Select blocks below, because they read it back
            ' through getBewertungsverfahren rather than using pvorlage directly.
            setBewertungsverfahren(pvorlage)

            ' Only the three present-value names count as Barwert. Every other string, including
            ' an unknown one, falls into the partial-value branch, so the two flags are always
            ' opposite.
            Select Case getBewertungsverfahren()
                Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                    isBarwertVerfahren = True
                    isTeilwertVerfahren = False
                Case Else
                    isBarwertVerfahren = False
                    isTeilwertVerfahren = True
            End Select

            ' The HGB and IFRS names read their interest, fluctuation and second rate from the
            ' stored basis. Any other name, such as the EStG method, is treated as tax law, with a
            ' fixed rate of 6, no fluctuation and no second rate.
            Select Case getBewertungsverfahren()
                Case "HGB Anwartschaftsbarwertverfahren", "HGB Teilwertverfahren",
                     "HGB modifiziertes Teilwertverfahren nach Engbroks", "HGB Anwartschaftsbarwertverfahren (PUC)", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                    ' A conversion error while assigning a stored value to its typed field is
                    ' caught here. Because initOk was already reset, the next call retries the
                    ' full initialisation.
                    Try
                        isRechtEStG = False

                        rgRentenTrend = getSettetRG("Rententrend", "0")
                        rgGehaltsTrend = getSettetRG("Gehaltstrend", "0")

                        rgGhJubi = getSettetRG("ghTrendJubi", "False")
                        rgGhKap = getSettetRG("ghTrendKap", "False")
                        rgGhEhAktive = getSettetRG("ghTrendEhAktive", "True")
                        rgGehaltTrendATZ = getSettetRG("ghTrendATZ", "False")
                        rgGhBeih = getSettetRG("ghTrendBeih", "False")
                        rgGhTechnRentner = getSettetRG("ghTrendTechnRentner", "False")


                        rgZinsVersorgung = getSettetRG("RechnungsZinsVers", "6")

                        rgMitFluktuation = getSettetRG("FluktuationVariante", "Keine")
                        ' With the seven-year rate option the second rate is kept as the raw
                        ' stored string. It may be empty if it was never saved; without the option
                        ' it is always empty.
                        If glob_7jahreZins Then
                            buf_Zins2 = getSettetRG("RechnungsZins2", "")
                            '   einige Module für Kleingruppenbewertung benötigen anstelle des Zinses1 einen Sammelzins.
                            ' deswegen müssen wir hier ggf. rgzins anpassen
                        Else
                            buf_Zins2 = ""
                        End If

                    Catch ex As Exception
                        MsgBox("Fehler in den Rechengrundlagen. Bitte speichern Sie die Rechengrundlagen neu", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, msgHead)
                        Return False
                    End Try
                Case Else
                    isRechtEStG = True

                    rgRentenTrend = getSettetRG("Rententrend", "0")
                    rgGehaltsTrend = getSettetRG("Gehaltstrend", "0")

                    rgGhJubi = getSettetRG("ghTrendJubi", "False")
                    rgGhKap = getSettetRG("ghTrendKap", "False")
                    rgGhEhAktive = getSettetRG("ghTrendEhAktive", "True")
                    rgGehaltTrendATZ = getSettetRG("ghTrendATZ", "False")
                    rgGhBeih = getSettetRG("ghTrendBeih", "False")
                    rgGhTechnRentner = getSettetRG("ghTrendTechnRentner", "False")

                    rgMitFluktuation = "Keine"
                    rgZinsVersorgung = 6
                    buf_Zins2 = ""
            End Select


            ' Present-value methods always use the proportional first-year entitlement. Only
            ' partial-value methods honour the stored AnspGewErstJ choice.
            If isBarwertVerfahren Then rgAnspGewErstJ = "anteilig" Else rgAnspGewErstJ = getSettetRG("AnspGewErstJ", "anteilig")

            ' The stored part-time text is mapped to a short code. A text matching none of the
            ' cases leaves rgATZBerechnung at whatever value a previous run left there.
            If glob_atz Then
                Dim zwAtz As String = getSettetRG("ATZVariante", "EStG Pauschalwertverfahren")
                Select Case zwAtz
                    Case "EStG Pauschalwertverfahren"
                        rgATZBerechnung = "P"
                    Case "Versicherungsmathematisch", "EStG versicherungsmathematisch"
                        rgATZBerechnung = "V"
                    Case "Doppik Rheinland-Pfalz"
                        rgATZBerechnung = "DRP"
                    Case "IDW mit Entlohungscharakter"
                        rgATZBerechnung = "IEntl"
                    Case "IDW mit Abfindungscharakter", "IDW"
                        rgATZBerechnung = "IAbf"
                End Select
            End If

            If glob_beih Then

                rgBeihTarifTabelle = getSettetRG("BeihTarif", "")

                ' The tariff table is resolved together with the two allowance system switches. A
                ' Nothing result aborts the run before any anniversary or PUC settings are read.
                bufBT = getBeihilfeTarif(-1, rgBeihTarifTabelle, getSysPar("BeihAllgemein", CStr(False)),
                                         getSysPar("BeihAlternativ", CStr(False)))
                If bufBT Is Nothing Then
                    MsgBox("Beihilfetarif nicht vorhanden", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, msgHead)
                    Return False
                End If

                If (rgPUCBewertung = PUC.CSCEintritt) Or (rgPUCBewertung = PUC.CSCZusage) Then
                    ' ggf PucBewertung der Beihilfe unterschiedlich
                    rgMntelBeih = True
                End If
            End If

            If glob_Jubilaeum Then
                ' Anwendung des Zinses
                rgJubiVariante = getSettetRG("VarianteJubi", "Teilwertverfahren")

                rgJubiAllg = getSysPar("JubiAllg", "N")

                ' Any value other than "N" loads the general anniversary table sorted by Jahr.
                ' When SQLBestand is -1 or lower, the rows of all stocks are taken.
                If rgJubiAllg <> "N" Then

                    If SQLBestand > -1 Then
                        ' alles i.O.
                        sql = "SELECT * FROM PersjubAllgemein WHERE SQLBestand=" & SQLBestand & " ORDER BY Jahr"
                    Else
                        ' alles i.O.
                        sql = "SELECT * FROM PersjubAllgemein ORDER BY Jahr"
                    End If

                    Dim clm As New clsMultiDS(sql, "PersjubAllgemein", hpr5Conn)

                    bufDtJubiAllg = clm.DataTable("PersjubAllgemein")

                End If
                'rejubi muss sein
                If (((rgJubiVariante = "Teilwertverfahren") Or (rgJubiVariante = "Versicherungsmathematisch")) And
                   (getBewertungsverfahren() = "HGB Teilwertverfahren")) Then
                    rgJubiRatierlich = getSettetRG("JubiRatierlich", "False")
                Else
                    rgJubiRatierlich = False
                End If
                If isRechtEStG Then rgJubiRatierlich = False
            End If
            rgDominanzAnrechnung = getSettetRG("DomiAnr", "False")
            If isBarwertVerfahren Then
                ' Any stored value other than the literal "False" counts as switched on. The
                ' m/n-tel variant then decides the PUC mode.
                If getSettetRG("bilmogRatierlich", "False") <> "False" Then


                    ' m/n-tel wird auf einmal verrechnet
                    Dim verfahren As String
                    verfahren = getSettetRG("mntelVerfahren", "")
                    ' Older stored bases have no mntelVerfahren entry. For them the
                    ' degressivesmntel flag decides, and a missing flag defaults to "True", which
                    ' gives PUC.degressiv.
                    If verfahren = "" Then
                        ' Sonderfall: Alt Daten ohne mntelVerfahren
                        If getSettetRG("degressivesmntel", "True") = "True" Then
                            rgPUCBewertung = PUC.degressiv
                        Else
                            rgPUCBewertung = PUC.m_n_tel
                        End If
                    Else
                        Select Case verfahren
                            Case "Kürzung nach m/n-tel ab Zusage"
                                rgPUCBewertung = PUC.m_n_telAbZusage
                            Case "degressives m/n-tel TORLALIN"
                                rgPUCBewertung = PUC.TORLALIN
                            Case "progressives m/n-tel", "progressives m/n-tel ab Eintritt"
                                rgPUCBewertung = PUC.progressiv
                            Case "Kürzung nach degressivem m/n-tel ab Zusage"
                                rgPUCBewertung = PUC.degressivAbZusage
                            Case "Keine m/n-tel Kürzung (progressiv)"
                                rgPUCBewertung = PUC.keinAberProgressiv
                            Case "Dienstzeitaufwand (CSC) ab Eintritt"
                                rgPUCBewertung = PUC.CSCEintritt
                            Case "Dienstzeitaufwand (CSC) ab Zusage"
                                rgPUCBewertung = PUC.CSCZusage
                            ' An unrecognised variant text stops the run, so a new menu text needs
                            ' a matching case here.
                            Case Else
                                MsgBox("Fehler: unbekanntes m/n-tel Verfahren")
                                Return False
                        End Select
                    End If

                Else
                    rgPUCBewertung = PUC.keine
                End If
                ' For present-value methods the allowance m/n-tel flag is read from the stored
                ' basis, with glob_beih as its default.
                rgMntelBeih = getSettetRG("mntelBeih", glob_beih)
            Else
                rgPUCBewertung = PUC.keine
                rgMntelBeih = False
                rgDegressiv = False
            End If
            ' rgDegressiv is derived from the PUC mode for every method. For example, PUC.TORLALIN
            ' gives True, while partial-value methods, which are always on PUC.keine, give False.
            Select Case rgPUCBewertung
                Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage, PUC.CSCEintritt, PUC.CSCZusage
                    rgDegressiv = True
                Case Else
                    rgDegressiv = False
            End Select

            stichTag = getSettetRG("Stichtag", defStichtag)

            ' A missing or non-date stored value falls back to defStichtag, so the CDate below
            ' only ever receives that fallback or a string IsDate accepted.
            If Not IsDate(stichTag) Then
                stichTag = defStichtag
            End If

            rgBerechnungsStichTag = CDate(stichTag)


            ' The vector is only wanted outside tax law and with the zinsKurveAnwenden switch.
            ' useZinsvektor becomes True only if at least one row comes back.
            If glob_zinsvektor Then
                useZinsvektor = False

                If (Not isRechtEStG) AndAlso getSysPar("zinsKurveAnwenden", False) Then
                    If SQLBestand > -1 Then
                        ' der Vektor wird nur gebraucht, wenn Rechnungszins bei BilMog nicht konstant ist
                        sql = "SELECT jahr,wert,wert2 FROM zinsVektor WHERE Jahr >" & rgBerechnungsStichTag.Year & " AND jahr <" & rgBerechnungsStichTag.Year + 11 & " AND SQLBestand=" & SQLBestand & " ORDER BY jahr"
                    Else
                        sql = "SELECT jahr,wert,wert2 FROM zinsVektor WHERE Jahr >" & rgBerechnungsStichTag.Year & " AND jahr <" & rgBerechnungsStichTag.Year + 11 & " ORDER BY jahr"
                    End If

                    Dim clm As New clsMultiDS(sql, "zinsvektor", hpr5Conn)

                    dtZinsvektor = clm.DataTable("zinsvektor")
                    If dtZinsvektor.Rows.Count > 0 Then useZinsvektor = True
                Else

                    dtZinsvektor = Nothing

                End If
            End If


            ' Richttafeln
            rgRenDynZeitPunkt = getSettetRG("RDynZeitpunkt", "gleichmäßig")
            ' A demo licence always uses the demo table, whatever is stored.
            If isDemoLizenz Then
                ' serverseitig aktueller Betrieb (remote oder lokal) auf DemoDB : Übergib Demorichttafel
                rgRichtTafel = "Demorichttafel"
            Else
                rgRichtTafel = getSettetRG("Richttafel", defaultRichttafel)
                ' andererseits: Achtung  Rechengrundlagen enthalten eventuell Datensätze vom Typ Demorichttafel
                'wird der persistierte Datensatz eines normalen Kunden nicht richtig zurückgeholt
                If rgRichtTafel = "Demorichttafel" Then
                    rgRichtTafel = defaultRichttafel
                End If
            End If

            ' 115 is the default end age. Only the "DAV 2004 R" case changes it, to 120, before it
            ' is passed to initVMBWhileStarting.
            rgEndRentner = 115
            Select Case rgRichtTafel
                Case "Heubeck2018G"
                    ' The licence flags are checked only when not running remotely. A missing
                    ' licence ends the run with False.
                    If Not isRemote Then
                        If globRT2018G = False Then
                            MsgBox("Sie haben keine Lizenz für die Nutzung Richttafeln 2018 G von Klaus Heubeck!", MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If
                ' This case calls no loader in this Select; the 2005 G and 2018 G arrays are only
                ' sized further down.
                Case "Heubeck2005G"
                    If Not isRemote Then
                        If globRT2005G = False Then
                            MsgBox("Sie haben keine Lizenz für die Nutzung Richttafeln 2005 G von Klaus Heubeck!", MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If

                Case "Heubeck1998"
                    If Not isRemote Then
                        If globRT98Tafel = False Then
                            MsgBox("Sie haben keine Lizenz für die Nutzung der Richttafel 1998 von Klaus Heubeck!", MsgBoxStyle.Exclamation)
                            Return False
                        End If
                    End If

                    ' auch die Demotafel muss spätestens hier geladen sein
                    lade_heubecktafeln1998("Heubeck1998")

                Case "Demorichttafel"
                    lade_heubecktafeln1998("Demorichttafel")

                Case "DAV 2004 R"
                    rgEndRentner = 120
                    ladeDAV2004()
                ' Any table name not listed is handed to lade_othertafeln unchanged.
                Case Else
                    lade_othertafeln(rgRichtTafel)


            End Select

            ' This needs the end age and the fluctuation mode, so it must stay after the table
            ' selection above and the fluctuation read earlier.
            initVMBWhileStarting(rgEndRentner, rgMitFluktuation)

            rgRenteAb = getSettetRG("RenteAb", 65)

            rgAltersGenauigkeit = getSettetRG("AltersGenauigkeit", "vt")

            If glob_beamt Then
                Try
                    rgSvAnrechEUR = getSettetRG("SVAnrechEUR", 9999)

                    rgMindestVersorgungBeachten = getSettetRG("MindestVersbeachten", True)
                    rgErmittlungGRV = getSettetRG("ErmittlungGRV", "bis 2007:BMF IV A 6 - S 2176-1/03")

                Catch ex As Exception
                    MsgBox("Fehler in den Rechengrundlagen, bitte speichern Sie die Rechengrundlagen neu", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, msgHead)
                    Return False
                End Try

                rgAmtszeitBeachten = getSettetRG("Amtszeitregelung", "True")
            End If


            ' Tax law and present-value methods fix the start basis. Only partial-value methods
            ' read it and the start value from the stored basis.
            If isRechtEStG Then
                rgFBeginnGrundlage = zhEStG
            Else
                If isBarwertVerfahren Then
                    rgFBeginnGrundlage = "Zusage"
                Else
                    rgFBeginnGrundlage = getSettetRG("FBegGrundlage", zhEStG)
                    ' The leading "0" turns an empty stored value into "0"; a stored "3" becomes
                    ' "03".
                    rgFBeginn = "0" & getSettetRG("FBeginn", "0")
                End If
            End If

            If rgAltersGenauigkeit = "vt" Then opt_vtalter = True Else opt_vtalter = False

            rgEhemAktSchonRatierlich = getSettetRG("ratierlich", False)

            ' The flag is reset here so that the person data is marked as not yet read for the new
            ' settings.
            glob_VM_DatenGelesen = False


            If TORLALINVersion Then

                Try

                    glob_BBG = getSettetRG("BBG", 0)

                    ' Prefixing "0" lets an empty setting convert to 0 instead of throwing; any
                    ' conversion error is caught below.
                    glob_TORLALIN_EntgeltTrend = CSng("0" & getSettetRG("EntgeltTrend", 0))

                    glob_TORLALIN_BBGTrend = CSng("0" & getSettetRG("BBGTrend", 0))

                    ' Stored as a percentage: the default 55 becomes 0.55, and the default
                    ' RUFaktor of 10 gives the factor 1.10 on the next line.
                    bufHRWertNvo = CSng(CDbl(getSettetRG("HrWert", 55)) / 100)
                    bufAnhebungLebenserwartung = 1 + CDbl(getSettetRG("RUFaktor", 10)) / 100

                Catch ex As Exception
                    MsgBox("Fehler in den TORLALIN-Rechengrundlagen. Bitte speichern Sie die Rechengrundlagen neu", 49, msgHead)
                    Return False
                End Try

            End If


            ' A value matching none of the three cases leaves useLinearFluktuation,
            ' rgFlukEndalter, rgFlukWert and vektorFluktutation as the previous run left them.
            Select Case rgMitFluktuation
                Case "Keine"
                    useLinearFluktuation = False
                    rgFlukEndalter = 0
                    rgFlukWert = 0

                    vektorFluktutation = Nothing
                Case "nach Heubeck"
                    ' loadFluktuation reports its own result, so a False here returns without a
                    ' further message.
                    If Not loadFluktuation() Then
                        Return False
                    End If
                    vektorFluktutation = Nothing
                    useLinearFluktuation = False
                Case "Linear"
                    useLinearFluktuation = True

                    Try

                        rgFlukEndalter = getSettetRG("flEndAlter", "40")
                        rgFlukWert = getSettetRG("flWert", "5")
                        ' The linear vector is built from the end age and rate, which default to
                        ' 40 and 5 when absent.
                        buildFlukVektor(rgFlukEndalter, rgFlukWert)


                    Catch ex As Exception
                        MsgBox("Fehler in den Rechengrundlagen bei den Fluktuationsangaben. Bitte speichern Sie die Rechengrundlagen neu", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, msgHead)
                        Return False
                    End Try

            End Select

            rgATZAbfindungInRente = getSettetRG("ATZAbfindung", False)

            ' invalwert follows the PUC mode for present-value methods. Degressive modes give
            ' "DEG", the CSC modes "CSC", progressive modes an empty string and PUC.keine
            ' "Stichtag"; partial-value methods always get an empty string.
            If isBarwertVerfahren Then
                Select Case rgPUCBewertung
                    Case PUC.degressiv, PUC.TORLALIN, PUC.degressivAbZusage
                        invalwert = "DEG"
                    Case PUC.progressiv, PUC.keinAberProgressiv
                        invalwert = ""
                    Case PUC.CSCEintritt, PUC.CSCZusage
                        invalwert = "CSC"
                    Case Else
                        invalwert = "Stichtag"
                End Select
            Else
                invalwert = ""
            End If
            ' Without fluctuation all three fluctuation flags are off. Otherwise pensions are off
            ' only for runs that are part-time-only or anniversary-only, and allowance and
            ' anniversary follow their stored flags when their module is active.
            If rgMitFluktuation = "Keine" Then
                rgFlukPension = False
                rgFlukBeih = False
                rgFlukJubi = False
            Else
                If (glob_NurAtz Or glob_NurJubi) Then
                    rgFlukPension = False
                Else
                    rgFlukPension = True
                End If

                If glob_beih Then
                    rgFlukBeih = getSettetRG("flukBeih", "True")
                Else
                    rgFlukBeih = False
                End If

                If glob_Jubilaeum Then
                    rgFlukJubi = getSettetRG("flukJubi", "True")
                Else
                    rgFlukJubi = False
                End If
            End If

            ' The age shift is reset on every init. It is set only outside the EStG partial-value
            ' method, for the 2005 G or 2018 G tables with glob_AltersVerschiebung, when the
            ' system value is numeric and non-zero: "2" gives 2, while "abc" or "0" keep 0.
            rgAltersVerschiebung = 0

            If (getBewertungsverfahren() <> "EStG Teilwertverfahren") Then
                If ((rgRichtTafel = "Heubeck2005G") Or (rgRichtTafel = "Heubeck2018G")) And glob_AltersVerschiebung Then
                    Dim zlAltVer As String = getSysPar("altersVerschiebung", "0")
                    If IsNumeric(zlAltVer) Then
                        If CDbl(zlAltVer) <> 0 Then rgAltersVerschiebung = CInt(zlAltVer)
                    End If
                End If
            End If

            ' All table modifiers start neutral (factor 1, yx offset 0) and are only overwritten
            ' in the RTModify branch below, so switching tables never carries old modifiers over.
            rgRTmodqxaa = 1
            rgRTmodIX = 1
            rgRTmodqxi = 1
            rgRTmodqxr = 1
            rgRTmodqxw = 1
            rgRTmodsx = 1
            rgRTmodhx = 1
            rgRTmodyx = 0

            Select Case rgRichtTafel
                Case "Heubeck2005G"
                    ' A length of 1 means the array has not yet been dimensioned. Its second bound
                    ' grows with heub2005G.maxGebJahrHPRHN, and the 2018 case does the same with
                    ' its own bounds.
                    If heubtab2005.Length = 1 Then
                        ReDim heubtab2005(2, heub2005G.maxGebJahrHPRHN - 1887, 97, 7)
                    End If
                    rgRTEndeProjektion = heub2005G.maxGebJahrHPRHN
                    rgRTStartJahr = heub2005G.startJahr
                Case "Heubeck2018G"
                    rgRTEndeProjektion = heub2018G.maxGebJahrHPRHN
                    rgRTStartJahr = heub2018G.startJahr
                    If heubtab2018.Length = 1 Then
                        ReDim heubtab2018(2, heub2018G.maxGebJahrHPRHN - 1900, 97, 8)
                    End If
            End Select

            If (getBewertungsverfahren() <> "EStG Teilwertverfahren") Then
                If ((rgRichtTafel = "Heubeck2005G") Or (rgRichtTafel = "Heubeck2018G")) And glob_RTModify Then
                    rgRTmodqxaa = getSysPar("RTmodqxaa", "1")
                    rgRTmodIX = getSysPar("RTmodIX", "1")
                    rgRTmodsx = getSysPar("RTmodsx", "1")
                    rgRTmodhx = getSysPar("RTmodhx", "1")

                    rgRTmodqxr = getSysPar("RTmodqxr", "1")
                    rgRTmodqxw = getSysPar("RTmodqxw", "1")
                    rgRTmodqxi = getSysPar("RTmodqxi", "1")
                    rgRTmodyx = getSysPar("RTmodyx", "0")

                    ' ggf überschreiben
                    If CDbl("0" & getSysPar("RTEndeProjektion", rgRTEndeProjektion)) > 0 Then
                        rgRTEndeProjektion = CInt("0" & getSysPar("RTEndeProjektion", rgRTEndeProjektion))
                    End If

                    ' An override below the table's start year cannot be used, so the run stops
                    ' and points to the system menu.
                    If rgRTEndeProjektion < rgRTStartJahr Then
                        MsgBox("Geburtsjahr Projektionsende kann nicht kleiner als " & rgRTStartJahr &
                               " sein. Korrigieren Sie es im Menüpunkt System>Modifikation biometrischer Wahrscheinlichkeiten", 49, msgHead)
                        Return False
                    End If
                End If
            End If

            ' Renten werden in Ihrer vollen Höhe ab 65 gezahlt
            rgRentenEinWgIR = getSettetRG("RentenEinIR", False)

            ' The part-time factor table is filled only when the part-time module is active.
            If glob_atz Then
                Try
                    ' Errors here are shown and the run ends with False.
                    fill_bwfak()
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 825 : " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, msgHead)
                    Return False
                End Try
            End If

            rgVerteilung = getSettetRG("Verteilung", "True")
            ' initOk is set only here at the very end. Every earlier Return False leaves it False,
            ' so the shortcut at the top is used only after a complete initialisation.
            initOk = True
            Return True

        Catch ex As Exception
            ' Any exception not caught by an inner handler ends up here. It is shown with its
            ' stack trace and the run returns False with initOk still False.
            show_msg("Fehler beim Initialisieren der Berechnung: " & ex.Message & vbNewLine & ex.StackTrace,
                     MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            Return False
        End Try
    End Function
End Module
