' Computes the pension-provision results for one person and writes them into the caller's result
' tables. The person's data is first loaded into module-level buffer variables and checked, and an
' error sends control to the error write. The present-value array rt is then built step by step:
' Vorsorge, then Beihilfe, then ATZ, then jubilee, and each step marks itself in berechnung while
' it runs. The buffered values and labels then fill one reused row of dtErg (dr0) and one of
' dtErg2 (drErg2), the Teilwert rows in dtTw and an optional forecast, and for active civil
' servants the benefit vectors go into dtVek. Every error ends at the label ergebnisSchreiben,
' which writes status and error text to the person row and leaves the method.
Imports System.Math
Imports HPR6.PrConst
Imports HPR6.PrAllg
Imports HPR6.PrDB
Imports HPR6.GlobalVars
Partial Friend Module vma

#Region "berechne Person"
    ''' <summary>
    ''' dtErg and dtErg2 each hold exactly one row, which is reused for every person, and dtVek rows
    ''' are reused in order. Nearly all inputs and outputs besides these tables pass through
    ''' module-level buf_, lab_ and rg variables that initRechengrundlagen and ladeBufvarsPerson
    ''' fill first, so this method must not run concurrently for two persons.
    ''' </summary>
    Friend Sub berechnePerson(dr As DataRow, drDyn As DataRow,
                              dtVek As DataTable, ByVal dtErg As DataTable, dtTw As DataTable,
                              drsTZ() As DataRow, drsJub() As DataRow, dtErgZinsen As DataTable, dtErg2 As DataTable,
                              personAmScreen As Boolean, Cache As cache)

        Dim i As Integer
        ' Rows 0 to 19 hold the different kinds of present value and columns 0 to 116 the year
        ' positions. initBerechnungPerson replaces the array, and each calculation step returns a
        ' new array that is assigned back to rt.
        Dim rt(19, 116) As Double   'enthält Barwerte aktive

        Dim drZins As Collection = Nothing
        ' The current dtErg result row. It stays Nothing if an error happens before the row is
        ' prepared, so the error write checks it before use.
        Dim dr0 As DataRow = Nothing
        ' The current dtErg2 result row. Some of its columns are kept across calculations, as the
        ' clearing loop shows.
        Dim drErg2 As DataRow = Nothing

        Dim proz As Single
        ' Beihilfe interest rate in percent. It is set only when Beihilfe is calculated and is
        ' later written to ErgZinsBeihilfe.
        Dim GVal As Single
        ' Salary trend for ATZ as a fraction, for example 0.025 for 2.5 percent. It stays 0 unless
        ' rgGehaltTrendATZ selects a trend, and the result part reads it again to set ATZMitGD.
        Dim bufEntgelttrend As Double

        '08.07.2021
        Dim sergebnis As String = ""
        Dim persid As Long
        Dim mid As Long
        Dim trend As Single

        ' Loading and all calculation steps share this Try. An exception is recorded as an error,
        ' and the method then still runs fluctuation and liquidity before reaching the label. A
        ' GoTo skips both.
        Try
            '25.03.2021
            initRechengrundlagen(dr)

#Disable Warning BC42016 ' Implizite Konvertierung von "Double" in "String".
            ' Stamps the person row with the time of this calculation.
            dr.Item("Datum") = Now
#Enable Warning BC42016 ' Implizite Konvertierung von "Double" in "String".
            persid = dr.Item("id")
            mid = dr.Item("mid")

            ' Loads the person, the dynamics row, the part-time rows and the existing vectors into
            ' the buffer variables as of the valuation date. A False result skips straight to the
            ' error write.
            Dim good As Boolean = ladeBufvarsPerson(dr, drDyn, drsTZ, dtVek, True, rgBerechnungsStichTag, Cache)
            If good = False Then
                GoTo ergebnisSchreiben
            End If
            ' The license check for civil-servant pensions is skipped in ATZ-only mode, because
            ' then no pension is calculated.
            If glob_NurAtz = False AndAlso buf_sd_versregel = "Beamtenversorgung" AndAlso glob_beamt = False Then
                buf_sd_status = "Fehler"
                buf_sd_fehler = "Ihre Lizenz reicht nicht aus, um eine Beamtenversorgung zu berechnen."
                GoTo ergebnisSchreiben
            End If

            ' Active, former active, fixed-term civil servants, invalids and orphans with lifelong
            ' payment need no check. Every other status is treated as a benefit recipient, whose
            ' start of benefits must not lie after the valuation date.
            Select Case buf_sd_dv
                Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit", "Invalide", "Waise (lebensl. Zahlung)"
                    'alles normal
                Case Else
                    ' Example: born 1960 with a retirement age that yields an entry date in 2026,
                    ' valued at 31.12.2024. The entry date is after the valuation date, so the
                    ' person is rejected.
                    If getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat) > rgBerechnungsStichTag Then
                        buf_sd_status = "Fehler"
                        If buf_sd_versregel = "Beamtenversorgung" Then
                            buf_sd_fehler = "Das Pensionsalter liegt nach dem Berechnungsstichtag." & vbCrLf &
                                    "Ein Versorgungsempfänger muss ein Pensionsalter vor dem Berechnungsstichtag besitzen"
                        Else
                            buf_sd_fehler = "Der Renteneintritt liegt nach dem Berechnungsstichtag." & vbCrLf &
                                    "Ein Bezieher einer Leistung muss einen Renteneintritt vor dem Berechnungsstichtag besitzen"
                        End If
                        GoTo ergebnisSchreiben
                    End If
            End Select

            ' Without the TORLALIN variant the flag is reset explicitly. Otherwise it would keep
            ' the value left over from the previous person.
            If TORLALINVersion Then initPersonTORLALIN(persid, dr, drDyn, Cache) Else TORLALIN.isNVO = False

            ' The result table holds one row. It is created on first use and otherwise emptied to
            ' DBNull, so no field of the previous person survives unless it is written again
            ' below.
            If dtErg.Rows.Count = 0 Then
                dr0 = dtErg.NewRow
                dtErg.Rows.Add(dr0)
            Else
                dr0 = dtErg.Rows(0)
                For i = 0 To dr0.ItemArray.Length - 1
                    dr0.Item(i) = DBNull.Value
                Next
            End If

            '14.02.2024
            dr0.Item("PersId") = persid


            ' Same reuse as for dtErg, except that the listed columns are not cleared. They hold
            ' stored present and partial values per mortality table and a recorded valuation date,
            ' which build up over separate runs on the same date (see the Heubeck2005G/2018G block
            ' further down).
            If dtErg2.Rows.Count = 0 Then
                drErg2 = dtErg2.NewRow
                dtErg2.Rows.Add(drErg2)
            Else
                drErg2 = dtErg2.Rows(0)
                For i = 0 To drErg2.ItemArray.Length - 1
                    Select Case dtErg2.Columns(i).Caption
                        Case "erg2018", "erg2005", "ergStichtag18", "ergBH2005", "ergBH2018", "ergATZ2005", "ergATZ2018", "ergJUB2005", "ergJUB2018", "ergVGL2018", "ergVGL2005",
                             "ergBH2005BW", "erg2005BW", "erg2018BW", "ergBH2018BW"
                            '18.02.2023, 19.04.2024 barwerte
                        Case Else
                            drErg2.Item(i) = DBNull.Value
                    End Select
                Next
            End If
            '14.02.2024
            drErg2.Item("PersId") = persid


            '12.02.2025
            sergebnis = "Daten zur Person"

            ' Builds the base present-value array for this person. A Nothing result means no
            ' usable base, and the person ends as an error without a separate text.
            rt = initBerechnungPerson(DATA_MDB_RT, rt)
            If rt Is Nothing Then
                buf_sd_status = "Fehler"
                GoTo ergebnisSchreiben
            End If

            '02.02.2024
            If berechenePersonOnScreen Then frmBestandFunc.globFrmBestand.ScreenWait(True, "Berechne Person")
            ' The Vorsorge plausibility check runs before any computation and can write into both
            ' result rows.
            If hasVorsorgeBerechnung Then
                If plausi_bufvars_Vorsorge(dr0, drErg2) = False Then
                    sergebnis = "Plausi Vorsorgeberechnung"
                    buf_sd_status = "Fehler"
                    GoTo ergebnisSchreiben
                End If

            End If

            '2023 'Vorsorge ***************************************************************************
            If hasVorsorgeBerechnung Then
                ' Vorsorge step. It fills rt for the main rate and optionally for a second rate
                ' and a per-year rate vector.
                sergebnis = "Vorsorgeberechnung"

                ' berechnung tells the called routines which component is being calculated. It is
                ' reset to baustein.NIX after each step.
                berechnung = baustein.rente  'Args/STack-> Msg1
                Dim sVorsorge As Stack = Nothing
                Dim x As Integer = 0

                Dim zins As Single

                'wenn isRechtEstg, haben Dienstjubi und AFP (ATZ), BH nicht ihren eigenen Zinsvektor
                'Akt. VArt --> zins.
                'sonst: AFP, Dienstjubi --> Individueller zins

                If glob_zinsvektor Then
                    ' Per-year rates are collected first and applied only after the main rate has
                    ' been computed, so the main computation cannot overwrite them.
                    Try
                        'Lesen der zusätzlichen Felder in der Rechentabelle aus BuchwertHerkunft
                        If isRechtEStG = False And useZinsvektor Then
                            Dim drZinsen As DataRow
                            sVorsorge = New Stack
                            ' The vector is rebuilt for each person. An entry x holds the second
                            ' rate of the year at position x.
                            zins7Vektor.Clear()

                            ' Each row of dtZinsvektor gives a calendar year together with up to
                            ' two rates in percent. Rows without a year or without a numeric rate
                            ' are skipped for that rate.
                            For Each drZinsen In dtZinsvektor.Rows
                                If IsNumeric(drZinsen("wert") & "") AndAlso IsDBNull(drZinsen("jahr")) = False Then
                                    Dim t_rt(,) As Double   'enthält Barwerte
                                    zins = drZinsen("wert") / 100
                                    ' rt.Clone gives get_BW its own copy of the Double values, so
                                    ' computing at this year's rate leaves the working array
                                    ' untouched.
                                    t_rt = vmb.get_BW(DATA_MDB_RT, zins, rt.Clone, Cache)
                                    ' The search starts one position before the person's age in
                                    ' that year and stops at the first position whose Teilwert
                                    ' date falls in the year. Example: year 2030 and birth year
                                    ' 1970 start at x = 59.
                                    For x = drZinsen("jahr") - buf_gebdat.Year - 1 To 115
                                        If drZinsen("jahr") = buf_tws(x).Year Then
                                            ' Each entry has the form "position;row;value". For
                                            ' the found position, rows 1 to 8 of the array
                                            ' computed at this year's rate are stored, rounded to
                                            ' whole numbers by CLng, for example "59;3;12345".
                                            sVorsorge.Push(CStr(x) & ";1;" & CLng(t_rt(1, x)))
                                            sVorsorge.Push(CStr(x) & ";2;" & CLng(t_rt(2, x)))
                                            sVorsorge.Push(CStr(x) & ";3;" & CLng(t_rt(3, x)))
                                            sVorsorge.Push(CStr(x) & ";4;" & CLng(t_rt(4, x)))
                                            sVorsorge.Push(CStr(x) & ";5;" & CLng(t_rt(5, x)))
                                            sVorsorge.Push(CStr(x) & ";6;" & CLng(t_rt(6, x)))
                                            sVorsorge.Push(CStr(x) & ";7;" & CLng(t_rt(7, x)))
                                            sVorsorge.Push(CStr(x) & ";8;" & CLng(t_rt(8, x)))
                                            'Das Jahr wurde gefunden: Schleife verlassen
                                            Exit For
                                        End If
                                    Next
                                End If

                                ' The second rate of the row is handled the same way, but only
                                ' rows 1 and 2 are taken, and they are stored as rows 18 and 19.
                                If IsNumeric(drZinsen("wert2") & "") AndAlso IsDBNull(drZinsen("jahr")) = False Then
                                    Dim t_rt(,) As Double   'enthält Barwerte
                                    zins = drZinsen("wert2") / 100  'in Prozent
                                    t_rt = vmb.get_BW(DATA_MDB_RT, zins, rt.Clone, Cache)   'konkrete Tafel wählen
                                    For x = drZinsen("jahr") - buf_gebdat.Year - 1 To 115
                                        If drZinsen("jahr") = buf_tws(x).Year Then
                                            '2023 Signal an Liquiplaner, breaken 8-)
                                            zins7Vektor.Add(x, drZinsen("wert2"))
                                            sVorsorge.Push(CStr(x) & ";18;" & CLng(t_rt(1, x)))
                                            sVorsorge.Push(CStr(x) & ";19;" & CLng(t_rt(2, x)))
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        ' On any error the collected per-year values are dropped, so rt keeps only
                        ' the values at the main rate and the optional second rate.
                        If sVorsorge IsNot Nothing Then sVorsorge.Clear()
                        zins7Vektor.Clear()
                    End Try
                End If

                ' Optional second rate (seven-year rate). Rows 1 and 2 computed at that rate go
                ' into rows 18 and 19 of every year position, for example 1.8 percent gives 0.018.
                If IsNumeric(buf_Zins2) Then
                    '7-Jahreszinsfuß (18,19)
                    Dim t_rt(,) As Double   'enthält Barwerte
                    t_rt = vmb.get_BW(DATA_MDB_RT, CDbl(buf_Zins2) / 100, rt.Clone, Cache)
                    For i = 0 To 115
                        rt(18, i) = t_rt(1, i) '7-Jahreszins: warten,beziehen
                        rt(19, i) = t_rt(2, i) '7-Jahreszins: wartequote
                    Next
                    ' The label values are copied right after the get_BW call at the second rate
                    ' and before the call at the main Vorsorge rate. They feed twg2 and bwg2 in
                    ' dtErg2.
                    lab_BE_gesamt2 = lab_BE_gesamt
                    lab_BE_bw652 = lab_BE_bw65
                End If
                '29.05.2023
                rt = vmb.get_BW(DATA_MDB_RT, buf_VorsorgeZinsFuss / 100, rt, Cache)

                '2023 Signal an Liquiplaner, breaken 8-)
                If glob_zinsvektor Then
                    ' Reached after rt has been computed at buf_VorsorgeZinsFuss. Only now are the
                    ' collected per-year values written into it, so they replace the main-rate
                    ' values of their cells.
                    If isRechtEStG = False And useZinsvektor Then
                        Dim Zeile As String
                        Dim aZeile() As String

                        Dim obj As Object
                        For Each obj In sVorsorge
                            Zeile = obj.ToString
                            ' Field 1 is the row, field 0 the year position and field 2 the value.
                            ' VB converts the strings to the index and Double types implicitly.
                            aZeile = Zeile.Split(";")
                            'jahrNummer, ArtVerfahren, Wert
                            rt(aZeile(1), aZeile(0)) = aZeile(2)
                        Next

                    End If
                End If '>>
                ' The stack is released. The per-year rates stay available in zins7Vektor.
                sVorsorge = Nothing
                ' When the mortality table is modified, negative present values are removed from
                ' the finished array.
                If modRT.isRtModified Then rt = modRT.negativeBWraus(rt)

                berechnung = baustein.NIX
            End If

            'einheitlich immer mit Rentenbeginn rechnen
            glob_z = buf_Altersrente_ab

            'Beihilfe
            If hasBeih Then
                ' Beihilfe step. It works on the original values and not on the
                ' fluctuation-adjusted ones.
                sergebnis = "Beihilfeberechnung"
                berechnung = baustein.beihilfe
                If useFluktuation Then switchToOrig()

                If IsDBNull(dr.Item("ZinsVorsorge")) = False Then
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "Single".
                    ' The person's own rate, if present, goes to the rate lookup. A null column is
                    ' passed as -1.
                    proz = dr.Item("ZinsVorsorge")
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "Single".
                Else
                    proz = -1
                End If

                ' A tariff of 0 for the insured, or for the spouse when spouse Beihilfe is on,
                ' would give no benefit, so the person is rejected.
                If beihilfe.buf_bhlf_tarif_Vers = 0 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Beihilfetarif 0 Euro"
                    GoTo ergebnisSchreiben
                ElseIf beihilfe.buf_bhlf_epjn AndAlso beihilfe.buf_bhlf_tarif_EP = 0 Then
                    buf_sd_status = "Fehler"
                    buf_sd_fehler = "Beihilfetarif EP 0 Euro"
                    GoTo ergebnisSchreiben
                End If

                ' Looks up the Beihilfe rate row for this client and the Beihilfe component.
                drZins = Cache.getJahresZinsFuss(buf_mid, Vart.BH, proz, Date.MinValue)
                'zweite PK-Grundlage kann ignoriert werden

                GVal = CSng(drZins.Item("zins"))
                ' The rate goes in as a fraction, for example 3.2 percent gives 0.032.
                rt = get_beihilfe((GVal / 100), rt)
                berechnung = baustein.NIX
            End If '>>
            'ATZ
            If hasATZ Then
                If useFluktuation Then switchToOrig()
                ' ATZ step. Its plausibility check runs first, and a failure ends the person as an
                ' error.
                sergebnis = "Plausi ATZ"
                If plausi_bufvars_ATZ() = False Then
                    buf_sd_status = "Fehler"
                    GoTo ergebnisSchreiben
                End If
                sergebnis = "ATZ"

                Dim atZinsFuss As Single
                If rgGehaltTrendATZ Then
                    ' The P and DRP methods never use a salary trend. V and the IDW variants use
                    ' rgGehaltsTrend as a fraction, for example 2.5 gives 0.025. Any other code
                    ' keeps the initial 0.
                    Select Case bufATZBerArt
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "Double".
                        Case "P" : bufEntgelttrend = 0
                        Case "V" : bufEntgelttrend = rgGehaltsTrend / 100
                        Case "DRP" : bufEntgelttrend = 0
                        Case "IAbf", "IEntl", "I" : bufEntgelttrend = rgGehaltsTrend / 100
                        Case Else 'aktuell gibt es nichts anderes
                    End Select
                Else
                    bufEntgelttrend = 0
                End If

                'direkt am 10.01.2018 Laufzeitversion 1 Zinsfuss
                'persanbindung 30.09.2021
                berechnung = baustein.ATZ

                ' The person's own ATZ rate, if present, goes to doATZ. A null column is passed as
                ' -1.
                If IsDBNull(dr.Item("ZinsATZ")) = False Then
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "Single".
                    atZinsFuss = dr.Item("ZinsATZ")
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "Single".
                Else
                    atZinsFuss = -1
                End If
                rt = doATZ(bufEntgelttrend, atZinsFuss, rt, Cache)
                berechnung = baustein.NIX
            End If

            Try
                ' Removes this person's earlier rows from the rate table before the jubilee step
                ' writes new ones. Each Delete drops the row from the filtered view, so Delete(0)
                ' repeats until the view is empty.
                If IsNothing(dtErgZinsen) = False Then
                    Dim dv As DataView = dtErgZinsen.DefaultView
                    dv.RowFilter = "persid=" & persid
                    While dv.Count > 0
                        dv.Delete(0)
                    End While
                    ' The filter is reset because DefaultView is shared with other users of the
                    ' table.
                    dv.RowFilter = ""
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 1175: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try

            'Jubi
            If hasJubi Then
                ' Jubilee step. It chooses the jubilee rows to use according to rgJubiAllg.
                sergebnis = "Jubiläumsrückstellung"
                Dim drsJubi() As DataRow = Nothing
                If useFluktuation Then switchToOrig()
                berechnung = baustein.jubi
                ' "N" uses only the person's own rows and skips the step when there are none. "V"
                ' prefers the person's own rows and falls back to the general table. "I" always
                ' uses the general table. Select("1=1") returns every row.
                Select Case rgJubiAllg
                    Case "N" 'selbsteingegeben
                        If Not drsJub Is Nothing Then
                            If drsJub.Length > 0 Then
                                drsJubi = drsJub
                            End If
                        End If
                    Case "V" 'berechnet TAB+11% (NRW-Tafel)
                        If Not drsJub Is Nothing Then
                            If drsJub.Length > 0 Then
                                drsJubi = drsJub
                            Else
                                drsJubi = bufDtJubiAllg.Select("1=1")
                            End If
                        Else
                            drsJubi = bufDtJubiAllg.Select("1=1")
                        End If
                    Case "I" 'allg. Tafel
                        drsJubi = bufDtJubiAllg.Select("1=1")
                    Case Else
                        Stop
                End Select
                If drsJubi IsNot Nothing Then
                    ' get_Jubi fills rt, writes rate rows for this person into dtErgZinsen and can
                    ' set an error status, which is checked right after.
                    rt = jub.get_Jubi(drsJubi, dtErgZinsen, rt, Cache, mid)
                    If buf_sd_status = "Fehler" Then
                        GoTo ergebnisSchreiben
                    End If
                End If
                berechnung = baustein.NIX
            End If

            '14.04.2022 für die KFB-Tabelle
            If lab_BE_altxm = 0 Then lab_BE_altxm = runden(xm, 2)

        Catch ex As Exception
            If berechenePersonOnScreen Then MsgBox("Fehler in Zeile 1290: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            buf_sd_status = "Fehler"
            ' The error text combines the stage name from sergebnis with the message, for example
            ' "Beihilfeberechnung: <message>".
            buf_sd_fehler = sergebnis & ": " & getErrorMsg(Err)
        End Try

        ' Fluctuation and liquidity also run after an exception caught above, because only GoTo
        ' jumps past them.
        If useFluktuation Then
            rt = handleFluktationLinear(rt)
        End If
        Try
            If glob_liquiditaet Then
                ' Liquidity is computed from the person id alone. A failure here becomes the
                ' person's error.
                modLiquidität.berechneLiquidität(CInt(persid))
            End If
        Catch ex As Exception
            buf_sd_status = "Fehler"
            buf_sd_fehler = "Liquidität: " & ex.Message
        End Try

' Single error exit. Every GoTo and every unhandled step error ends here with buf_sd_status =
' "Fehler", while a successful run passes through to the field writes below.
ergebnisSchreiben:
        '11.02.2019 
        dr.Item("Status") = buf_sd_status
        If buf_sd_status = "Fehler" Then
            If buf_sd_fehler.Length > 100 Then
                ' The error text is shortened to fit the Fehlertext column. Shorter texts are
                ' stored unchanged.
                dr.Item("Fehlertext") = buf_sd_fehler.Substring(0, 99)
            Else
                dr.Item("Fehlertext") = buf_sd_fehler
            End If
            If berechenePersonOnScreen Then
                show_msg(buf_sd_fehler, Nothing, True, MsgBoxStyle.Exclamation)
            End If

            ' dr0 is Nothing if the error happened before the result row was prepared.
            If Not dr0 Is Nothing Then dr0.Item("ErgStichtag") = rgBerechnungsStichTag

            '15.01.2020
            Dim dr1 As DataRow
            ' Even for an error, every Teilwert row is refreshed from the current rt before the
            ' method returns.
            For Each dr1 In dtTw.Rows
                tw2Datarow(dr1, rt, i)
            Next
            Exit Sub

        End If

        ' Success path. An empty error text replaces the one from an earlier calculation.
        dr.Item("Fehlertext") = ""

        If Not dr0 Is Nothing Then
            '18.03.2015
            '1. 100% Gehalt bei Altersrentnern                              
            Try
                ' For civil servants the retirement start is written only for persons not yet
                ' receiving benefits. For recipients the column keeps the DBNull from the clearing
                ' loop.
                If glob_beamt Then
                    Select Case buf_sd_dv
                        Case "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)", "Versorgungsempfänger", "Rentner(in)"
                        Case Else : dr0.Item("ErgRenteAb") = buf_Altersrente_ab
                    End Select
                Else
                    '15.12.2016
                    If buf_Altersrente_ab = 0 Then 'inaktive
                        dr0.Item("ErgRenteAb") = DBNull.Value
                    Else
                        dr0.Item("ErgRenteAb") = buf_Altersrente_ab
                    End If
                End If
            Catch ex As Exception
            End Try

            dr0.Item("ErgStichtag") = rgBerechnungsStichTag
            dr0.Item("ErgRichttafel") = rgRichtTafel
            If isTeilwertVerfahren Then
                ' The balance-sheet month is written only for Teilwert methods, as a month name.
                dr0.Item("ErgBilanzmonat") = monText(buf_bilmonnum)
            Else
                dr0.Item("ErgBilanzmonat") = DBNull.Value
            End If
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
            dr0.Item("ErgJahresgehalt") = lab_BE_jgehalt
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
            dr0.Item("ErgDynZeitpunkt") = rgRenDynZeitPunkt
            dr0.Item("ErgAnspGewErstJ") = rgAnspGewErstJ
            ' The reduction factor applies only to active and former active civil servants.
            If isBeamtenVersorgung And (buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Aktive(r)") Then
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
                dr0.Item("ErgKuerzfaktor") = lab_BE_kfaktor1
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
            Else
                dr0.Item("ErgKuerzfaktor") = DBNull.Value
            End If
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
            dr0.Item("ErgAlterStichtag") = lab_BE_altxm
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
            '02.04.2021
            dr0.Item("ErgRgfGehalt") = buf_arbasiswert
            dr0.Item("ErgAnzZahlungen") = buf_anz_renten

            '16.02.2024
            Try
                If opt_vtalter Then
                    drErg2.Item("ergAlterVT") = True
                Else
                    drErg2.Item("ergAlterVT") = False
                End If
            Catch ex As Exception
            End Try

            '2023 bereits im DT enthalten??
            Try
                dr0.Item("ErgVersorgungssatz") = DBNull.Value
                If isBeamtenVersorgung Then
                    If buf_sd_dv = "Aktive(r)" Or
                        buf_sd_dv = "ehem. Aktive(r)" Or
                        buf_sd_dv = "Beamte auf Zeit" Then

                        ' Takes the vector value of the Ar row (row 0) at the retirement position.
                        ' The "0" prefix turns an empty value into 0, and the result is rounded to
                        ' 2 places.
                        dr0.Item("ErgVersorgungssatz") = runden("0" & buf_vek(0, buf_Altersrente_ab), 2)


                    End If
                End If
                'nicht nur Beamtenversorgung
                '15.03.2023
                drErg2.Item("VersionGerechnet") = bufHPRVersion

            Catch ex As Exception
            End Try

            '13.02.2024
            drErg2.Item("ehemAktKZ") = DBNull.Value

            ' The end of payments is written only for orphans. For former actives the ehemAktKZ
            ' label goes to dtErg2 instead.
            dr0.Item("ErgRenteBis") = DBNull.Value
            Select Case buf_sd_dv
                Case "ehem. Aktive(r)"
                    Try
                        drErg2.Item("ehemAktKZ") = labEhAktKZ
                    Catch ex As Exception
                    End Try

                Case "Waise", "Waise (lebensl. Zahlung)"
                    dr0.Item("ErgRenteBis") = endWaisen
            End Select

            ' The civil-servant start value and the statutory-pension crediting fields are written
            ' only for civil-servant pensions.
            If isBeamtenVersorgung Then
                dr0.Item("ErgHrWertBeamte") = buf_hrstartwert
            Else
                dr0.Item("ErgHrWertBeamte") = DBNull.Value
            End If

            If isBeamtenVersorgung Then
                dr0.Item("ErgAnrSVJahre") = Round(bufkGRVJahre, 2)
                ' The crediting method and percentage are stored only from 5 credited years.
                ' Example: 4.5 years gives null, 5.0 gives both values.
                If bufkGRVJahre >= 5 Then
                    dr0.Item("ErgAnrGRVVerfahren") = rgErmittlungGRV
                    dr0.Item("ErgAnrSVProzent") = anrSVProzent
                Else
                    dr0.Item("ErgAnrGRVVerfahren") = DBNull.Value
                    dr0.Item("ErgAnrSVProzent") = DBNull.Value
                End If
            Else
                dr0.Item("ErgAnrSVJahre") = DBNull.Value
                dr0.Item("ErgAnrGRVVerfahren") = DBNull.Value
                dr0.Item("ErgAnrSVProzent") = DBNull.Value
            End If
            dr0.Item("ErgUnverfallbar") = lab_Unverfallbar

            ' An empty reason text is stored as null.
            If lab_Unverfallbargrund = "" Then
                dr0.Item("ErgUnverfallbarGrund") = DBNull.Value
            Else
                dr0.Item("ErgUnverfallbarGrund") = lab_Unverfallbargrund
            End If

            ' An age of 0 at the start of financing means no value and is stored as null.
            If lab_BE_x0 = 0 Then
                dr0.Item("ErgAlterFinBeg") = DBNull.Value
            Else
                dr0.Item("ErgAlterFinBeg") = runden(lab_BE_x0, 2)
            End If
            dr0.Item("ErgFinBeg") = buf_FBegGrundlage

            '18.10.2021 Schreiben am Fluktuationsende: Barwert
            'handleFluktuation um 1 nach hinten versetzen
            dr0.Item("ErgBarwertVorsorge") = handleLineareFluktuation(lab_BE_bw65, True, 0)
            Select Case buf_sd_dv
                ' The cost premium exists only for persons still earning benefits: active, former
                ' active and fixed-term civil servants.
                Case "ehem. Aktive(r)", "Aktive(r)", "Beamte auf Zeit"
                    dr0.Item("ErgKoPraemieVorsorge") = handleLineareFluktuation(lab_BE_kopraemie, True, 0)
                Case Else
                    dr0.Item("ErgKoPraemieVorsorge") = DBNull.Value
            End Select
            dr0.Item("ErgTeilwertVorsorge") = handleLineareFluktuation(lab_BE_gesamt, True, 0)
            dr0.Item("ErgTeilwertVorsorgeFJ") = handleLineareFluktuation(lab_tw_folgejahr, True, 1)

            Try
                ' A part-time factor of 0 means none applies and is stored as null.
                If lab_BE_KTZ = 0 Then
                    dr0.Item("ErgTZfaktor") = DBNull.Value
                Else
                    dr0.Item("ErgTZfaktor") = lab_BE_KTZ
                End If

                If buf_sd_versregel <> "Beamtenversorgung" And (buf_sd_dv = "Aktive(r)" Or
                                                              buf_sd_dv = "ehem. Aktive(r)") Then
                    dr0.Item("ErgArNurAktiver") = buf_ar_nur_als_aktiver
                Else
                    dr0.Item("ErgArNurAktiver") = DBNull.Value
                End If

            Catch ex As Exception
            End Try

            '29.04.2020
            Try
                ' A second-rate present value of 0 means no second rate was computed, and both
                ' second-rate amounts become null.
                If glob_7jahreZins Then
                    If lab_BE_bw652 = 0 Then
                        drErg2.Item("twg2") = DBNull.Value
                        drErg2.Item("bwg2") = DBNull.Value
                    Else
                        drErg2.Item("twg2") = handleLineareFluktuation(lab_BE_gesamt2, True, 0)
                        drErg2.Item("bwg2") = handleLineareFluktuation(lab_BE_bw652, True, 0)
                    End If

                    If buf_Zins2 = "" Then
                        drErg2.Item("ErgZins2") = DBNull.Value
                    Else
                        ' Stores the second rate with two decimals, for example 1.8 becomes 1,80
                        ' or 1.80 depending on the culture's decimal separator.
                        drErg2.Item("ErgZins2") = Format(CSng(buf_Zins2), "#.00")
                    End If
                End If
            Catch ex As Exception
            End Try

            dr0.Item("ErgZinsVorsorge") = buf_VorsorgeZinsFuss
            dr0.Item("ErgZinsGrundlage") = ergZinsGrundlage


            '2023
            '16.02.2024
            Try
                ' Only a positive value marks the value as present.
                If buf_VwWert > 0 Then
                    drErg2.Item("ergVwJN") = True
                    drErg2.Item("ergVwWert") = buf_VwWert
                Else
                    drErg2.Item("ergVwJN") = False
                    drErg2.Item("ergVwWert") = DBNull.Value
                End If
            Catch ex As Exception
            End Try

            '17.02.2024
            Try
                If (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)") And isBeamtenVersorgung Then
                    ' Values of 99 or more count as no 45-year rule, anything lower as an active
                    ' rule.
                    If buf_rente45Dienstjahre < 99 Then
                        drErg2.Item("rente45DJ") = True
                    Else
                        drErg2.Item("rente45DJ") = False
                    End If
                Else
                    drErg2.Item("rente45DJ") = DBNull.Value
                End If
            Catch ex As Exception
            End Try

            ' The Beihilfe fields are filled only when Beihilfe is calculated and the insured is
            ' covered. Otherwise they are set to null explicitly, so nothing from a previous
            ' person remains.
            If hasBeih Then
                If beihilfe.buf_bhlf_versjn Then
                    ' Beihilfe amounts use fluctuation only if rgFlukBeih allows it.
                    ' Following-year values are shifted by one year, as for Vorsorge.
                    dr0.Item("ErgBarwertBeihilfe") = handleLineareFluktuation(beihilfe.lab_Bh_BW_gesamt, rgFlukBeih, 0)
                    dr0.Item("ErgTeilwertBeihilfe") = handleLineareFluktuation(beihilfe.lab_Bh_TW, rgFlukBeih, 0)
                    dr0.Item("ErgTeilwertBeihilfeFJ") = handleLineareFluktuation(beihilfe.lab_tw_bhfolgejahr, rgFlukBeih, 1)
                    Select Case buf_sd_dv
                        Case "ehem. Aktive(r)", "Aktive(r)", "Freistellungsjahr", "ruhender Altersgeldempfänger", "Beamte auf Zeit"
                            dr0.Item("ErgKoPraemieBeihilfe") = handleLineareFluktuation(beihilfe.lab_Bh_Ko, rgFlukBeih, 0)
                        Case Else
                            dr0.Item("ErgKoPraemieBeihilfe") = DBNull.Value
                    End Select

                    dr0.Item("ErgBeihilfeVBetrag") = beihilfe.buf_bhlf_tarif_Vers
                    ' The tariff source, in order: the person's own amount, the alternative system
                    ' setting, the general tariff stored as null, and otherwise the tariff table
                    ' name. The "0" prefix makes a null amount compare as 0.
                    If "0" & dr.Item("BeihilfeVBetrag") > 0 Then
                        dr0.Item("ErgBeihilfeVHerkunft") = "Individuell"
                    ElseIf getSysPar("BeihAlternativ", False) Then
                        dr0.Item("ErgBeihilfeVHerkunft") = "Alternativ"
                    ElseIf bufBT.isAllgemein Then
                        dr0.Item("ErgBeihilfeVHerkunft") = DBNull.Value
                    Else
                        dr0.Item("ErgBeihilfeVHerkunft") = rgBeihTarifTabelle
                    End If
                    dr0.Item("ErgZinsBeihilfe") = GVal

                    '07.09.2023
                    Try
                        dr0.Item("beihMitGD") = beihilfe.rgGhBeih
                    Catch ex As Exception
                    End Try

                    '02.01.2024
                    dr0.Item("mntelBH") = rgMntelBeih
                Else
                    dr0.Item("ErgBarwertBeihilfe") = DBNull.Value
                    dr0.Item("ErgTeilwertBeihilfe") = DBNull.Value
                    dr0.Item("ErgTeilwertBeihilfeFJ") = DBNull.Value
                    dr0.Item("ErgKoPraemieBeihilfe") = DBNull.Value
                    dr0.Item("ErgBeihilfeVBetrag") = DBNull.Value
                    dr0.Item("ErgBeihilfeVHerkunft") = DBNull.Value
                    dr0.Item("ErgZinsBeihilfe") = DBNull.Value

                    '07.09.2023
                    Try
                        dr0.Item("beihMitGD") = DBNull.Value
                    Catch ex As Exception
                    End Try

                    '02.01.2024
                    dr0.Item("mntelBH") = DBNull.Value
                End If
                ' The spouse tariff source follows the same order, without the alternative
                ' setting.
                If beihilfe.buf_bhlf_epjn Then
                    If "0" & dr.Item("BeihilfePBetrag") > 0 Then
                        dr0.Item("ErgBeihilfePHerkunft") = "Individuell"
                    ElseIf bufBT.isAllgemein Then
                        dr0.Item("ErgBeihilfePHerkunft") = DBNull.Value
                    Else
                        dr0.Item("ErgBeihilfePHerkunft") = rgBeihTarifTabelle
                    End If
                    dr0.Item("ErgBeihilfePBetrag") = beihilfe.buf_bhlf_tarif_EP
                Else
                    dr0.Item("ErgBeihilfePBetrag") = DBNull.Value
                    dr0.Item("ErgBeihilfePHerkunft") = DBNull.Value
                End If

                '28.05.2019
                If useFluktuation Then
                    drErg2.Item("ergFlukBeih") = rgFlukBeih
                Else
                    drErg2.Item("ergFlukBeih") = False
                End If
            Else
                dr0.Item("ErgBarwertBeihilfe") = DBNull.Value
                dr0.Item("ErgTeilwertBeihilfe") = DBNull.Value
                dr0.Item("ErgTeilwertBeihilfeFJ") = DBNull.Value
                dr0.Item("ErgKoPraemieBeihilfe") = DBNull.Value
                dr0.Item("ErgBeihilfeVBetrag") = DBNull.Value
                dr0.Item("ErgBeihilfeVHerkunft") = DBNull.Value
                dr0.Item("ErgZinsBeihilfe") = DBNull.Value
                '07.09.2023
                dr0.Item("beihMitGD") = DBNull.Value
                '02.01.2024
                dr0.Item("mntelBH") = DBNull.Value
                dr0.Item("ErgBeihilfePBetrag") = DBNull.Value
                dr0.Item("ErgBeihilfePHerkunft") = DBNull.Value
            End If

            '17.02.2024 11:40
            Try
                ' Each statutory-pension figure is stored only when positive, otherwise as null.
                If labGRVBBG > 0 Then
                    drErg2.Item("ergGRVBBG") = labGRVBBG
                Else
                    drErg2.Item("ergGRVBBG") = DBNull.Value
                End If
                If labGRVGD > 0 Then
                    drErg2.Item("ergGRVGD") = labGRVGD
                Else
                    drErg2.Item("ergGRVGD") = DBNull.Value
                End If
                If labGRVRentenwert > 0 Then
                    drErg2.Item("ergGRVRentenwert") = labGRVRentenwert
                Else
                    drErg2.Item("ergGRVRentenwert") = DBNull.Value
                End If
            Catch ex As Exception
            End Try

            '12.12.2023
            Try
                If isBeamtenVersorgung Then
                    drErg2.Item("mindesVersorgung") = screenToDb(labMindesVersorgung)
                Else
                    drErg2.Item("mindesVersorgung") = DBNull.Value
                End If

            Catch ex As Exception
            End Try

            Try
                ' ATZ results are written only when ATZ is licensed and the person has ATZ.
                ' Otherwise every ATZ field is set to null.
                If glob_atz AndAlso bufATZJN Then
                    Select Case bufATZBerArt
                        ' The stored rate depends on the method: DRP shows 0 and P shows a fixed
                        ' 5.5. The other methods show the rate the calculation used.
                        Case "DRP" : dr0.Item("ErgZinsATZ") = 0
                        Case "P" : dr0.Item("ErgZinsATZ") = 5.5
                        Case Else : dr0.Item("ErgZinsATZ") = lab_zinsATZ
                    End Select
                    dr0.Item("ErgBarwertATZ") = lab_ATZBarwert
                    dr0.Item("ErgBarwertATZFJ") = lab_ATZBarwertFJ
                    dr0.Item("ErgATZRentenEintritt") = buf_atzRenteAb
                    dr0.Item("ErgBarwertATZErfRckStd") = lab_ATZErfRckStd
                    dr0.Item("ErgBarwertATZAufStck") = lab_ATZAufstck
                    dr0.Item("ErgBarwertATZEinmalAufw") = lab_ATZEinmalAufw


                    '11.02.2024 17:15
                    drErg2.Item("ergAtzAnzZahlungen") = dr.Item("atzAnzZahlungen")


                    ' Present-value factors of 0 mean none were computed and are stored as null.
                    If labBwfE = 0 Then
                        drErg2.Item("ergAtzBwf_E") = DBNull.Value
                    Else
                        drErg2.Item("ergAtzBwf_E") = labBwfE
                    End If
                    If labBwfL = 0 Then
                        drErg2.Item("ergAtzBwf_L") = DBNull.Value
                    Else
                        drErg2.Item("ergAtzBwf_L") = labBwfL
                    End If

                    Select Case bufATZBerArt
                        Case "IAbf" : dr0.Item("ErgATZBerArt") = "IDW (Abfindungscharakter)"
                        Case "IEntl" : dr0.Item("ErgATZBerArt") = "IDW (Entlohnungscharakter)"
                        Case "V" : dr0.Item("ErgATZBerArt") = "Versicherungsmathematisch"
                        Case "P" : dr0.Item("ErgATZBerArt") = "EStG Pauschalwertverfahren"
                        Case "DRP" : dr0.Item("ErgATZBerArt") = "Doppik Rheinland-Pfalz"
                        Case Else : dr0.Item("ErgATZBerArt") = bufATZBerArt
                    End Select

                    '14.08.2018
                    Try
                        ' Appending "0" keeps the comparison numeric even for a zero trend.
                        ' Example: 0.025 becomes "0.0250", which is positive and gives True, while
                        ' 0 becomes "00", which gives False.
                        If (bufEntgelttrend & "0") > 0 Then
                            dr0.Item("ATZMitGD") = True
                        Else
                            dr0.Item("ATZMitGD") = False
                        End If
                    Catch ex As Exception
                    End Try
                    dr0.Item("ATZAbfindungInRente") = rgATZAbfindungInRente
                Else
                    dr0.Item("ErgATZBerArt") = DBNull.Value
                    dr0.Item("ErgBarwertATZFJ") = DBNull.Value
                    dr0.Item("ErgBarwertATZ") = DBNull.Value
                    dr0.Item("ErgATZRentenEintritt") = DBNull.Value
                    dr0.Item("ErgBarwertATZErfRckStd") = DBNull.Value
                    dr0.Item("ErgBarwertATZAufStck") = DBNull.Value
                    dr0.Item("ErgBarwertATZEinmalAufw") = DBNull.Value
                    dr0.Item("ErgATZBerArt") = DBNull.Value
                    dr0.Item("ErgZinsATZ") = DBNull.Value
                    Try
                        dr0.Item("ATZMitGD") = DBNull.Value
                    Catch ex As Exception
                    End Try

                    '11.02.2024 17:15
                    drErg2.Item("ergAtzBwf_L") = DBNull.Value
                    drErg2.Item("ergAtzBwf_E") = DBNull.Value
                End If

                Try
                    If labGehaltsTrendFaktor65 = 0 Then
                        drErg2.Item("GehaltsTrendFaktor") = DBNull.Value
                    Else
                        drErg2.Item("GehaltsTrendFaktor") = labGehaltsTrendFaktor65
                    End If

                    If labGehaltsTrendStart = 0 Then
                        drErg2.Item("GehaltsTrendStart") = DBNull.Value
                    Else
                        drErg2.Item("GehaltsTrendStart") = labGehaltsTrendStart
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' Only a zero forecast factor is cleared here. A nonzero value stays in the
                    ' column as it is.
                    If labPrognose65 = 0 Then
                        drErg2.Item("PrognoseFaktor65") = DBNull.Value
                    End If
                Catch ex As Exception
                End Try

                If useFluktuation Then
                    drErg2.Item("ergFlukPension") = rgFlukPension
                Else
                    drErg2.Item("ergFlukPension") = False
                End If

                ' Stores the modification parameters of the mortality table. The table counts as
                ' modified if it was changed, if the age is shifted or if a projection end is set.
                If glob_RTModify Then
                    drErg2.Item("RTmodqxaa") = modRT.rgRTmodqxaa
                    drErg2.Item("RTmodIX") = modRT.rgRTmodIX
                    drErg2.Item("RTmodqxi") = modRT.rgRTmodqxi
                    drErg2.Item("RTmodqxr") = modRT.rgRTmodqxr
                    drErg2.Item("RTmodqxw") = modRT.rgRTmodqxw
                    drErg2.Item("RTmodsx") = modRT.rgRTmodsx
                    drErg2.Item("RTmodhx") = modRT.rgRTmodhx
                    drErg2.Item("RTmodyx") = modRT.rgRTmodyx

                    '13.01.2022 neue Formel
                    drErg2.Item("RTanzJahrTrend") = Projektion.anzJahrKurzTrend
                    drErg2.Item("RTProjektionsEnde") = modRT.rgRTEndeProjektion

                    drErg2.Item("ProjektionsEnde") = labModRtProjektionsEnde

                    If isRtModified() Or rgAltersVerschiebung <> 0 Or labModRtProjektionsEnde Then
                        drErg2.Item("RTisModified") = True
                    Else
                        drErg2.Item("RTisModified") = False
                    End If
                Else
                    drErg2.Item("RTisModified") = False
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 1446: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            End Try

            '11.08.2023 :20
            Try
                If glob_Jubilaeum Then
                    ' Jubilee amounts use fluctuation only if rgFlukJubi allows it. FJ again uses
                    ' the one-year shift.
                    dr0.Item("ErgTeilwertJub") = handleLineareFluktuation(labTWJub, rgFlukJubi, 0)
                    dr0.Item("ErgTeilwertJubFJ") = handleLineareFluktuation(labTWJubFJ, rgFlukJubi, 1)
                    dr0.Item("jubiRatierlich") = rgJubiRatierlich

                    '17.02.2024
                    drErg2.Item("ergJubiStart") = screenToDb(bufjubiAb)
                    ' Under EStG the jubilee rate is the fixed text 5,5 and the method name gets
                    ' the prefix "EStG ".
                    If isRechtEStG Then
                        dr0.Item("ErgZinsJub") = "5,5"
                        dr0.Item("ErgJubBerArt") = "EStG " & rgJubiVariante
                    Else
                        dr0.Item("ErgJubBerArt") = rgJubiVariante
                        dr0.Item("ErgZinsJub") = DBNull.Value
                        ' ErgZinsJub holds the one rate shared by all rows of the view and becomes
                        ' null as soon as one row differs. The "0" prefix makes a null first rate
                        ' compare as 0. The view covers only the rows of this person.
                        If dtErgZinsen IsNot Nothing Then
                            ' Reads the rate rows that the jubilee step has just written for this
                            ' person.
                            Dim dv As New DataView(dtErgZinsen, "persid=" & persid, "", DataViewRowState.CurrentRows)
                            If dv.Count > 0 Then
                                dr0.Item("ErgZinsJub") = dv.Item(0).Item("zins")
                            Else
                                dr0.Item("ErgZinsJub") = DBNull.Value
                            End If
                            For i = 0 To dv.Count - 1
                                If dv.Item(i).Item("zins") <> "0" & dr0.Item("ErgZinsJub") Then
                                    dr0.Item("ErgZinsJub") = DBNull.Value
                                End If
                            Next
                        Else
                            dr0.Item("ErgZinsJub") = DBNull.Value
                        End If
                    End If
                    dr0.Item("jubiMitGD") = rgGhJubi
                    If useFluktuation Then
                        drErg2.Item("ergFlukJubi") = rgFlukJubi
                    Else
                        drErg2.Item("ergFlukJubi") = False
                    End If
                End If
            Catch ex As Exception

            End Try

            '14.08.2018
            trend = rgRentenTrend
            If (drDyn IsNot Nothing AndAlso drDyn.Item("ArRenDynProz") IsNot DBNull.Value) And buf_sd_versregel <> "Beamtenversorgung" Then
                trend = "0" & drDyn.Item("ArRenDynProz")
            End If

            '16.1.2017 RT Kapital ist Trend 0
            If buf_sd_versregel = "Kapitalzusage" Then
                trend = 0
            End If
            dr0.Item("modifiziert") = DBNull.Value
            ' The method name sets the variant text, the EStG flag, the pro-rata flag and the
            ' reported trends. In all HGB and IFRS cases a positive personal dynamics percentage
            ' sets the reported pension trend to 0. Example: ArRenDynProz 1 reports 1 under EStG
            ' and 0 under HGB.
            Select Case getBewertungsverfahren()
                Case "EStG Teilwertverfahren"
                    dr0.Item("Berechnungsvariante") = "Teilwertverfahren"
                    drErg2.Item("Rententrend") = trend
                    drErg2.Item("Gehaltstrend") = rgGehaltsTrend
                    dr0.Item("ErgBilMoGRatierlich") = False
                    dr0.Item("ErgIsEStG") = True
                Case "HGB Anwartschaftsbarwertverfahren", "HGB Anwartschaftsbarwertverfahren (PUC)", "IFRS (IAS 19) Anwartschaftsbarwertverfahren"
                    dr0.Item("Berechnungsvariante") = ""
                    drErg2.Item("Rententrend") = trend
                    If drDyn IsNot Nothing AndAlso "0" & drDyn.Item("ArRenDynProz") > 0 Then drErg2.Item("Rententrend") = 0

                    '07.03.2019
                    If rgPUCBewertung = PUC.keine Then
                        dr0.Item("ErgBilMoGRatierlich") = False
                    Else
                        dr0.Item("ErgBilMoGRatierlich") = True
                    End If

                    ' For former actives the salary trend is reported only if rgGhEhAktive
                    ' applies, otherwise 0.
                    If buf_sd_dv = "ehem. Aktive(r)" Then
                        If rgGhEhAktive Then
                            drErg2.Item("Gehaltstrend") = rgGehaltsTrend
                        Else
                            drErg2.Item("Gehaltstrend") = 0
                        End If
                    Else
                        drErg2.Item("Gehaltstrend") = rgGehaltsTrend
                    End If

                    dr0.Item("ErgIsEStG") = False
                Case "HGB Teilwertverfahren"
                    dr0.Item("Berechnungsvariante") = "Teilwertverfahren"
                    drErg2.Item("Rententrend") = trend
                    If drDyn IsNot Nothing AndAlso "0" & drDyn.Item("ArRenDynProz") > 0 Then drErg2.Item("Rententrend") = 0

                    If buf_sd_dv = "ehem. Aktive(r)" Then
                        If rgGhEhAktive Then
                            drErg2.Item("Gehaltstrend") = rgGehaltsTrend
                        Else
                            drErg2.Item("Gehaltstrend") = 0
                        End If
                    Else
                        drErg2.Item("Gehaltstrend") = rgGehaltsTrend
                    End If

                    '07.03.2019
                    dr0.Item("ErgBilMoGRatierlich") = False

                    dr0.Item("ErgIsEStG") = False
                Case "HGB modifiziertes Teilwertverfahren nach Engbroks"
                    dr0.Item("modifiziert") = 1
                    dr0.Item("Berechnungsvariante") = "Teilwertverfahren"
                    drErg2.Item("Rententrend") = trend
                    If drDyn IsNot Nothing AndAlso "0" & drDyn.Item("ArRenDynProz") > 0 Then drErg2.Item("Rententrend") = 0

                    If buf_sd_dv = "ehem. Aktive(r)" Then
                        If rgGhEhAktive Then
                            drErg2.Item("Gehaltstrend") = rgGehaltsTrend
                        Else
                            drErg2.Item("Gehaltstrend") = 0
                        End If
                    Else
                        drErg2.Item("Gehaltstrend") = rgGehaltsTrend
                    End If

                    '07.03.2019
                    dr0.Item("ErgBilMoGRatierlich") = False

                    dr0.Item("ErgIsEStG") = False
            End Select

            If rgDegressiv Then
                dr0.Item("ErgDegrMntel") = True
            Else
                dr0.Item("ErgDegrMntel") = False
            End If

            Try
                ' Teilwert methods have no m/n reduction text. For the other methods the text
                ' follows the PUC setting.
                Select Case getBewertungsverfahren()
                    Case "EStG Teilwertverfahren", "HGB Teilwertverfahren", "HGB modifiziertes Teilwertverfahren nach Engbroks"
                        drErg2.Item("ergMNTELText") = DBNull.Value
                    Case Else
                        Select Case rgPUCBewertung
                            Case PUC.CSCZusage
                                drErg2.Item("ergMNTELText") = "Dienstzeitaufwand (CSC) ab Zusagedatum"
                            Case PUC.CSCEintritt
                                drErg2.Item("ergMNTELText") = "Dienstzeitaufwand (CSC)"
                            Case PUC.degressivAbZusage
                                drErg2.Item("ergMNTELText") = "Kürzung nach degressivem m/n-tel Verfahren ab Zusagedatum (PUC)"
                            Case PUC.degressiv
                                drErg2.Item("ergMNTELText") = "Kürzung nach degressivem m/n-tel Verfahren ab Eintritt (PUC)"
                            Case PUC.TORLALIN
                                drErg2.Item("ergMNTELText") = "Kürzung nach degressivem m/n-tel Verfahren"
                            Case PUC.m_n_telAbZusage
                                drErg2.Item("ergMNTELText") = "Kürzung nach m/n-tel Verfahren ab Zusagedatum"
                            Case PUC.m_n_tel
                                drErg2.Item("ergMNTELText") = "Kürzung nach m/n-tel Verfahren ab Eintritt"
                            Case PUC.progressiv
                                drErg2.Item("ergMNTELText") = "Kürzung nach m/n-tel Verfahren ab Eintritt (progressiv)"
                            Case PUC.keine
                                drErg2.Item("ergMNTELText") = "Keine m/n-telung: Vorhandener Vektor wird verwendet"
                            Case PUC.keinAberProgressiv
                                drErg2.Item("ergMNTELText") = "Keine m/n-telung: Vorhandener Vektor wird progressiv verwendet"
                        End Select
                End Select
            Catch ex As Exception
            End Try
            dr0.Item("trendMitDynamik") = False


            '05.09.2024: Dies hier galt lineare;quad überprüft und neu geschrieben
            dr0.Item("ergFluktuation") = useFluktuation

            ' Fluctuation parameters are stored only for linear fluctuation. The starting age is
            ' written as 20.
            If useFluktuation Then
                If useLinearFluktuation Then
                    dr0.Item("ergFluktAbweichung") = rgFlukWert
                    dr0.Item("ergFlukEndalter") = rgFlukEndalter
                    dr0.Item("ergFlukBegAlter") = 20
                Else
                    dr0.Item("ergFluktAbweichung") = DBNull.Value
                    dr0.Item("ergFlukEndalter") = DBNull.Value
                    dr0.Item("ergFlukBegAlter") = DBNull.Value
                End If
            Else
                dr0.Item("ergFluktAbweichung") = DBNull.Value
                dr0.Item("ergFlukEndalter") = DBNull.Value
                dr0.Item("ergFlukBegAlter") = DBNull.Value
            End If

            dr0.Item("ghTrendKap") = rgGhKap
            dr0.EndEdit()

        End If

        '11.30.2023 fluktuation is handled inside
        '25.11.2019
        schreibePersTW(dtTw, persid, rt, 0)

        Dim prognoseText As String = ""

        'Pensions-Prognose
        Try
            If glob_prognose Then
                '17.01.2022
                prognoseText = doPrognose(dtTw, dr0, drErg2)
                dr0.Item("ergPrognoseText") = screenToDb(prognoseText)

                If glob_beih Then
                    doPrognoseBeihilfe(dtTw, dr0)
                    '13.04.2023
                    drErg2.Item("ergPrognoseTextBeih") = screenToDb(prognoseText)
                End If
            End If
            '28.03.2022
            If TORLALINVersion Then
                TORLALIN.schreibeTORLALINLebenserwartung(dtTw)
            End If

        Catch ex As Exception
            If berechenePersonOnScreen Then
                MsgBox("Fehler in Zeile 1480: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Else
                ' In batch mode a forecast error marks the person and goes to the error exit,
                ' which refreshes dtTw again. On screen only a message appears and the method
                ' continues.
                dr.Item("Status") = "Fehler"
                dr.Item("Fehlertext") = ex.Message
                buf_sd_status = "Fehler"
                buf_sd_fehler = ex.Message
                GoTo ergebnisSchreiben
            End If
        End Try

        Try
            If glob_prognose Then
                'Formular dazu anlegen
                Try
                    ' An empty forecast text sets all forecast flags to False.
                    If prognoseText.Length > 0 Then
                        '07.06.2020
                        dr0.Item("ErgBundesland") = rgBesTab.bundesLand & " " & rgBesTab.info
                        dr0.Item("mitPrognose") = bufPrognosePension
                        dr0.Item("ATZPrognose") = bufPrognoseBeiATZ
                        dr0.Item("JubiPrognose") = bufPrognoseBeiJubi
                    Else
                        dr0.Item("ErgBundesland") = rgBesTab.bundesLand & " " & rgBesTab.info
                        dr0.Item("mitPrognose") = False
                        dr0.Item("ATZPrognose") = False
                        dr0.Item("JubiPrognose") = False
                    End If
                    If drPrognoseBeihilfe IsNot Nothing Then
                        drErg2.Item("beihPrognose") = (drPrognoseBeihilfe.Length > 0)
                    End If

                    '06.04.2023

                    '20.01.2024
                    dr0.Item("mitPrognoseAbFJ") = DBNull.Value
                    dr0.Item("ATZPrognoseAbFJ") = DBNull.Value
                    dr0.Item("JubiPrognoseAbFJ") = DBNull.Value
                Catch ex As Exception
                    'neue Person
                    repairERGPrognose(dr0)
                End Try

            Else
                Try
                    'wird nicht gebraucht, de facto aus Datenbank gestrichen, nur für ältere Versionen
                    If isBeamtenVersorgung Then
                        dr0.Item("ErgBundesland") = rgBesTab.bundesLand & " " & rgBesTab.info
                    Else
                        dr0.Item("ErgBundesland") = DBNull.Value
                    End If
                    dr0.Item("mitPrognose") = False
                    dr0.Item("ATZPrognose") = False
                    dr0.Item("JubiPrognose") = False

                    dr0.Item("mitPrognoseAbFJ") = DBNull.Value
                    dr0.Item("ATZPrognoseAbFJ") = DBNull.Value
                    dr0.Item("JubiPrognoseAbFJ") = DBNull.Value

                    drErg2.Item("beihPrognose") = DBNull.Value
                Catch ex As Exception
                End Try

            End If

            ' Only Teilwert runs with distribution enabled keep separate results per mortality
            ' table.
            If isTeilwertVerfahren And rgVerteilung Then
                'wenn true, Status schwer feststellbar
                '18.02.2023 wenn bereits eine Berechnung durchgeführt wurde
                If ("0" & drErg2.Item("erg2005") > 0 Or "0" & drErg2.Item("erg2018") > 0) And drErg2.Item("ergStichtag18") Is DBNull.Value Then drErg2.Item("ergStichtag18") = CDate("31.12.2018")

                '14.07.2018
                If DateDiff(DateInterval.Day, CDate("20.07.2018"), rgBerechnungsStichTag) > 0 And DateDiff(DateInterval.Day, CDate("20.07.2020"), rgBerechnungsStichTag) < 0 Then
                    If drErg2.Item("ergStichtag18") Is DBNull.Value Then drErg2.Item("ergStichtag18") = rgBerechnungsStichTag
                    ' Results are stored only when the recorded date equals the current valuation
                    ' date. Because the clearing loop keeps these columns, a run with Heubeck2005G
                    ' and a later run with Heubeck2018G on the same date fill both sets.
                    If drErg2.Item("ergStichtag18") = rgBerechnungsStichTag Then
                        Select Case rgRichtTafel
                            Case "Heubeck2005G"
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
                                If isTeilwertVerfahren Then
                                    drErg2.Item("erg2005") = dr0.Item("ErgTeilwertVorsorge")
                                    If LANNERENVersion Then
                                        drErg2.Item("erg2005BW") = dr0.Item("ErgBarwertVorsorge")
                                        drErg2.Item("ergBH2005BW") = dr0.Item("ErgBarwertBeihilfe")
                                    End If
                                    If glob_beih Then drErg2.Item("ergBH2005") = dr0.Item("ErgTeilwertBeihilfe")
                                Else
                                    drErg2.Item("erg2005") = dr0.Item("ErgBarwertVorsorge")
                                    If glob_beih Then drErg2.Item("ergBH2005") = dr0.Item("ErgBarwertBeihilfe")
                                End If
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
                                ' The ATZ present value is kept per table only when positive and
                                ' not calculated by the DRP method.
                                If glob_atz And (dr0.Item("ErgATZBerArt") & "") <> "Doppik Rheinland-Pfalz" And lab_ATZBarwert > 0 Then
                                    drErg2.Item("ergATZ2005") = lab_ATZBarwert
                                Else
                                    drErg2.Item("ergATZ2005") = DBNull.Value
                                End If
                                If glob_Jubilaeum And "0" & dr0.Item("ErgTeilwertJub") > 0 Then
                                    drErg2.Item("ergJUB2005") = dr0.Item("ErgTeilwertJub")
                                Else
                                    drErg2.Item("ergJUB2005") = DBNull.Value
                                End If
                            Case "Heubeck2018G"
#Disable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
                                If isTeilwertVerfahren Then
                                    drErg2.Item("erg2018") = dr0.Item("ErgTeilwertVorsorge")
                                    If glob_beih Then drErg2.Item("ergBH2018") = dr0.Item("ErgTeilwertBeihilfe")
                                    If LANNERENVersion Then
                                        drErg2.Item("erg2018BW") = dr0.Item("ErgBarwertVorsorge")
                                        drErg2.Item("ergBH2018BW") = dr0.Item("ErgBarwertBeihilfe")

                                    End If
                                Else
                                    drErg2.Item("erg2018") = dr0.Item("ErgBarwertVorsorge")
                                    If glob_beih Then drErg2.Item("ergBH2018") = dr0.Item("ErgBarwertBeihilfe")
                                End If
#Enable Warning BC42016 ' Implizite Konvertierung von "Object" in "String".
                                If glob_atz And (dr0.Item("ErgATZBerArt") & "") <> "Doppik Rheinland-Pfalz" And lab_ATZBarwert > 0 Then
                                    drErg2.Item("ergATZ2018") = lab_ATZBarwert
                                Else
                                    drErg2.Item("ergATZ2018") = DBNull.Value
                                End If

                                If glob_Jubilaeum And "0" & dr0.Item("ErgTeilwertJub") > 0 Then
                                    drErg2.Item("ergJUB2018") = dr0.Item("ErgTeilwertJub")
                                Else
                                    drErg2.Item("ergJUB2018") = DBNull.Value
                                End If
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            If berechenePersonOnScreen Then
                MsgBox("Fehler in Zeile 1428: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Else
                dr.Item("Status") = "Fehler"
                dr.Item("Fehlertext") = ex.Message
                buf_sd_status = "Fehler"
                GoTo ergebnisSchreiben
            End If
        End Try


        Try
            ' An age shift of 0 is stored as null.
            If glob_AltersVerschiebung Or glob_RTModify Then '15.11.2023
                If rgAltersVerschiebung = 0 Then
                    drErg2.Item("altersVerschiebung") = DBNull.Value
                Else
                    drErg2.Item("altersVerschiebung") = rgAltersVerschiebung
                End If
            End If
        Catch ex As Exception
        End Try

        ' The election date is stored only for fixed-term civil servants.
        If BeamtenVektor.buf_isBeamterAufZeit Then
            drErg2.Item("ergWahldatum") = BeamtenVektor.buf_Wahldatum
        Else
            drErg2.Item("ergWahldatum") = DBNull.Value
        End If

        Try
            ' Records whether a former active's benefit amounts were already pro-rated or had to
            ' be reduced during the calculation.
            If buf_sd_dv = "ehem. Aktive(r)" Then
                If bufEhemAktSchonRatierlich Then
                    drErg2.Item("ehemAktSchonRatierlich") = "Rentenhöhe bei ehem. Aktiven wurde bereits m/n-tel gekürzt"
                Else
                    drErg2.Item("ehemAktSchonRatierlich") = "Rentenhöhe bei ehem. Aktiven entsprechen den vollen Zusagenhöhen. HPR hat zur Berechnung " & _
                                                            "die Bezüge ratierlich gekürzt"
                End If
            End If
        Catch ex As Exception

        End Try


        ' i now counts the vector rows written. Its earlier use as a loop counter has ended.
        i = 0

        'Vektoren
        If buf_sd_versregel = "Beamtenversorgung" AndAlso (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or
                                                        buf_sd_dv = "Beamte auf Zeit") Then

            ' The vectors are written only for active, former active and fixed-term civil
            ' servants. Rows Ar, Ir, Hr and Sg are written for positions up to one past the
            ' retirement position, and only where the value is positive.
            For x As Integer = 0 To 115
                For y As Integer = 0 To 5
                    If y = 0 Or y = 2 Or y = 4 Or y = 5 Then
                        If x <= buf_Altersrente_ab + 1 AndAlso buf_vek(y, x) > 0 Then 'mit zwei Punkten
                            '16.03.2013
                            '28.04.2021
                            If i < dtVek.Rows.Count Then
                                ' A row already marked as deleted is restored and reused.
                                If dtVek.Rows(i).RowState = DataRowState.Deleted Then
                                    dtVek.Rows(i).RejectChanges()
                                    ' The dr parameter is reassigned here, so from this point dr
                                    ' refers to a vector row and not to the person row.
                                    dr = dtVek.Rows(i)
                                Else
                                    dr = dtVek.Rows(i)
                                End If
                            Else
                                dr = dtVek.NewRow
                                dtVek.Rows.Add(dr)
                            End If
                            i += 1

                            dr.Item("PersId") = persid
                            Select Case y
                                Case 0 : dr.Item("Vektorart") = "Ar"
                                Case 1 : dr.Item("Vektorart") = "Arh"
                                Case 2 : dr.Item("Vektorart") = "Ir"
                                Case 3 : dr.Item("Vektorart") = "Irh"
                                Case 4 : dr.Item("Vektorart") = "Hr"
                                Case 5 : dr.Item("Vektorart") = "Sg"
                                Case 6 : dr.Item("Vektorart") = "ArSg"
                                Case 7 : dr.Item("Vektorart") = "IrSg"
                            End Select
                            ' Year and date are both taken from row 0 of the date table at the
                            ' same position.
                            dr.Item("Jahr") = Year(buf_vdat(0, x))
                            dr.Item("Wert") = buf_vek(y, x)
                            dr.Item("Datum") = buf_vdat(0, x)
                        End If
                    End If
                Next
            Next
            'Die restlichen Vektordatensätze löschen
            While i < dtVek.Rows.Count
                ' Leftover rows are deleted. A row added in this session leaves the collection
                ' when deleted, so i stays on the same index. Other rows remain marked as deleted,
                ' so i moves past them.
                Dim wasAdded As Boolean = (dtVek.Rows(i).RowState = DataRowState.Added)
                dtVek.Rows(i).Delete()
                If Not wasAdded Then i += 1
            End While
        End If


    End Sub
#End Region


End Module
