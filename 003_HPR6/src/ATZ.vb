''' <summary>
''' Computes an ATZ provision value for each row date in vmb.buf_tws from person data that
''' ladeBufVarsATZ loads into shared buffers and plausiATZ checks. doATZ (discounted, written into
''' rows 12 to 15 of buf_tw) and doATZGehalt (undiscounted, one value per age) classify each row
''' date as Vor, Pre, A, F or R and hand phase-specific amounts to ermittle_atz or
''' ermittle_atzgehalt. Those switch on the method code: DRP counts months linearly, P looks up
''' percentages in bwl/bwe, V and the IDW codes discount with GetRechenZinsSatzATZ rates. fill_bwfak
''' must run before any P calculation.
''' </summary>
Friend Module ATZ

    ''' <summary>
    ''' Percentage factors for the running-payment part of the P method, read as bwl(rounded years
    ''' to pension, rounded total ATZ years); Nothing until fill_bwfak runs.
    ''' </summary>
    Friend bwl As Integer(,)
    ''' <summary>
    ''' Percentage factors for the one-off amount in the P method, indexed like bwl but with rows 0
    ''' to 15.
    ''' </summary>
    Friend bwe As Integer(,)

    ''' <summary>
    ''' Overwritten by every GetRechenZinsSatzATZ call, so it holds the source of the last rate
    ''' fetched by a V or IDW calculation.
    ''' </summary>
    Public lab_ATZzinsHerkunft As String

    ''' <summary>
    ''' Method codes held in bufATZBerArt and matched by the Select Case blocks below; ermittle_atz
    ''' and ermittle_atzgehalt also accept "I" alongside atzIAbfindung.
    ''' </summary>
    Friend Const atzDRP As String = "DRP"
    Friend Const atzP As String = "P"
    Friend Const atzV As String = "V"
    Friend Const atzIAbfindung As String = "IAbf"
    Friend Const atzIEntlohnung As String = "IEntl"
    ''' <summary>
    ''' ladeBufVarsATZ replaces this code, like an empty ATZBerArt, with rgATZBerechnung.
    ''' </summary>
    Friend Const atzRG As String = "RG"

    ''' <summary>
    ''' Added to the combo box by fillCmbAtz only when mitRg is True.
    ''' </summary>
    Friend Const ATZrechengrundlagen As String = "(Rechengrundlagen)"

    ''' <summary>
    ''' Display texts listed by fillCmbAtz; their order in the box follows its Add calls, not the
    ''' order declared here.
    ''' </summary>
    Friend Const ATZpauschalwertverfahren As String = "EStG Pauschalwertverfahren"
    Friend Const ATZversicherungsmathematisch As String = "Versicherungsmathematisch"

    Friend Const versicherungsmathematischALT As String = "EStG versicherungsmathematisch"
    Friend Const IDWAbfindung As String = "IDW mit Abfindungscharakter"
    Friend Const IDWEntlohnung As String = "IDW mit Entlohungscharakter"
    Friend Const doppikRP As String = "Doppik Rheinland-Pfalz"

    ''' <summary>
    ''' Last table factors looked up in the P branch. Both are reset at the start of doATZ and
    ''' doATZGehalt and on every P call, so they stay 0 for other methods; doATZ copies them to
    ''' vmb.labBwfL/labBwfE at the calculation-date column.
    ''' </summary>
    Private bwf_l As Integer
    Private bwf_e As Integer

    ''' <summary>
    ''' ReDim allocates zero-filled arrays, so any cell not assigned below reads 0. Calling it again
    ''' rebuilds identical tables; it must have run before the P branch indexes bwl or bwe.
    ''' </summary>
    Friend Sub fill_bwfak()

        ReDim bwl(0 To 10, 0 To 10)
        ReDim bwe(0 To 15, 0 To 10)
        bwl.Initialize()
        bwe.Initialize()

        ' Rows 0 and 1 are flat across columns 2 to 10. Columns 0 and 1 of bwl are never set, so a
        ' total ATZ span that rounds to 0 or 1 year yields a factor of 0.
        bwl(0, 2) = 99
        bwl(0, 3) = 99
        bwl(0, 4) = 99
        bwl(0, 5) = 99
        bwl(0, 6) = 99
        bwl(0, 7) = 99
        bwl(0, 8) = 99
        bwl(0, 9) = 99
        bwl(0, 10) = 99

        bwl(1, 2) = 96
        bwl(1, 3) = 96
        bwl(1, 4) = 96
        bwl(1, 5) = 96
        bwl(1, 6) = 96
        bwl(1, 7) = 96
        bwl(1, 8) = 96
        bwl(1, 9) = 96
        bwl(1, 10) = 96

        ' From row 2 on, each row starts at the column equal to its row number; cells left of that
        ' diagonal stay 0, e.g. bwl(5,3) reads 0.
        bwl(2, 2) = 85
        bwl(2, 3) = 88
        bwl(2, 4) = 93
        bwl(2, 5) = 93
        bwl(2, 6) = 93
        bwl(2, 7) = 93
        bwl(2, 8) = 93
        bwl(2, 9) = 93
        bwl(2, 10) = 93

        bwl(3, 3) = 79
        bwl(3, 4) = 81
        bwl(3, 5) = 86
        bwl(3, 6) = 90
        bwl(3, 7) = 90
        bwl(3, 8) = 90
        bwl(3, 9) = 90
        bwl(3, 10) = 90

        bwl(4, 4) = 75
        bwl(4, 5) = 76
        bwl(4, 6) = 80
        bwl(4, 7) = 83
        bwl(4, 8) = 87
        bwl(4, 9) = 87
        bwl(4, 10) = 87

        bwl(5, 5) = 70
        bwl(5, 6) = 72
        bwl(5, 7) = 75
        bwl(5, 8) = 78
        bwl(5, 9) = 81
        bwl(5, 10) = 84

        bwl(6, 6) = 67
        bwl(6, 7) = 68
        bwl(6, 8) = 71
        bwl(6, 9) = 74
        bwl(6, 10) = 76

        bwl(7, 7) = 64
        bwl(7, 8) = 65
        bwl(7, 9) = 68
        bwl(7, 10) = 70

        bwl(8, 8) = 61
        bwl(8, 9) = 62
        bwl(8, 10) = 64

        bwl(9, 9) = 59
        bwl(9, 10) = 59

        bwl(10, 10) = 57

        '--------------------------------------------------------------------------------
        'und jetzt für die Einmal-Zahlung

        For i As Integer = 2 To 10
            ' Fills rows 0 to 2 for columns 2 to 10 with constants; the two assignments straight
            ' after the loop overwrite bwe(2,2) and bwe(2,3), so they must stay after it.
            bwe(0, i) = 99
            bwe(1, i) = 93
            bwe(2, i) = 87
        Next

        bwe(2, 2) = 79
        bwe(2, 3) = 83
        ' Rows 3 to 7 are set from column 2; rows 8 to 15 begin at column row minus 5 (row 8 at 3,
        ' row 9 at 4, and so on), leaving earlier cells at 0.
        bwe(3, 2) = 68
        bwe(3, 3) = 72
        bwe(3, 4) = 75
        bwe(3, 5) = 78
        bwe(3, 6) = 81
        bwe(3, 7) = 81
        bwe(3, 8) = 81
        bwe(3, 9) = 81
        bwe(3, 10) = 81
        bwe(4, 2) = 60
        bwe(4, 3) = 63
        bwe(4, 4) = 66
        bwe(4, 5) = 69
        bwe(4, 6) = 71
        bwe(4, 7) = 74
        bwe(4, 8) = 76
        bwe(4, 9) = 76
        bwe(4, 10) = 76
        bwe(5, 2) = 53
        bwe(5, 3) = 56
        bwe(5, 4) = 59
        bwe(5, 5) = 61
        bwe(5, 6) = 63
        bwe(5, 7) = 65
        bwe(5, 8) = 67
        bwe(5, 9) = 69
        bwe(5, 10) = 71
        bwe(6, 2) = 48
        bwe(6, 3) = 50
        bwe(6, 4) = 53
        bwe(6, 5) = 55
        bwe(6, 6) = 57
        bwe(6, 7) = 59
        bwe(6, 8) = 61
        bwe(6, 9) = 62
        bwe(6, 10) = 63
        bwe(7, 2) = 44
        bwe(7, 3) = 46
        bwe(7, 4) = 48
        bwe(7, 5) = 50
        bwe(7, 6) = 52
        bwe(7, 7) = 53
        bwe(7, 8) = 55
        bwe(7, 9) = 57
        bwe(7, 10) = 58
        bwe(8, 3) = 42
        bwe(8, 4) = 44
        bwe(8, 5) = 46
        bwe(8, 6) = 47
        bwe(8, 7) = 49
        bwe(8, 8) = 50
        bwe(8, 9) = 52
        bwe(8, 10) = 53
        bwe(9, 4) = 40
        bwe(9, 5) = 42
        bwe(9, 6) = 43
        bwe(9, 7) = 45
        bwe(9, 8) = 46
        bwe(9, 9) = 48
        bwe(9, 10) = 49
        bwe(10, 5) = 39
        bwe(10, 6) = 40
        bwe(10, 7) = 42
        bwe(10, 8) = 43
        bwe(10, 9) = 44
        bwe(10, 10) = 45
        bwe(11, 6) = 37
        bwe(11, 7) = 39
        bwe(11, 8) = 40
        bwe(11, 9) = 41
        bwe(11, 10) = 42
        bwe(12, 7) = 36
        bwe(12, 8) = 37
        bwe(12, 9) = 38
        bwe(12, 10) = 39
        bwe(13, 8) = 35
        bwe(13, 9) = 36
        bwe(13, 10) = 36
        bwe(14, 9) = 33
        bwe(14, 10) = 34
        ' The only set cell of row 15, so for the one-off part a 15-year remainder is non-zero
        ' only when the total span rounds to 10 years.
        bwe(15, 10) = 32

    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and returns at the first failure with its message in
    ''' vmb.buf_sd_fehler; vmb.buf_sd_status is not touched. A year before 1980 is treated as
    ''' missing, which catches both Date.MinValue and the 1900 placeholder set by ladeBufVarsATZ.
    ''' </summary>
    Friend Function plausiATZ() As Boolean
        Dim r As Boolean = False

        If (bufATZBeginnArbeitsPhase.Year < 1980) Then
            vmb.buf_sd_fehler = "Beginn Arbeitsphase fehlt."
            Return False
        End If

        If (bufATZBeginnFreistellungsPhase.Year < 1980) Then
            vmb.buf_sd_fehler = "Beginn Freistellungsphase fehlt."
            Return False
        End If

        ' Comparisons are strict, so equal work and release start dates, or a release start on the
        ' pension date, pass.
        If bufATZBeginnArbeitsPhase > bufATZBeginnFreistellungsPhase Then
            vmb.buf_sd_fehler = "Arbeitsphase muss vor Freistellungsphase liegen."
            Return False
        End If

        If buf_atzRenteAb < bufATZBeginnFreistellungsPhase Then
            vmb.buf_sd_fehler = "Freistellungsphase muss vor dem Endalter liegen."
            Return False
        End If

        ' Only the IDW codes need a contract date; for them ladeBufVarsATZ stores Date.MinValue
        ' when the field is not a date, which fails here.
        Select Case bufATZBerArt

            Case atzIAbfindung, atzIEntlohnung

                If bufATZVertragsDatum.Year < 1980 Then
                    vmb.buf_sd_fehler = "Vertragsdatum fehlt"
                    Return False
                End If

        End Select

        r = True

        Return r
    End Function

    ''' <summary>
    ''' Returns an array indexed 0 to 116 by age; entries below alter and index 116 stay 0. Uses the
    ''' same phase rules and argument mapping as doATZ, but ermittle_atzgehalt gives undiscounted
    ''' amounts with no trend scaling.
    ''' </summary>
    Friend Function doATZGehalt(ByVal atzGehaltstrendZinsSatz As Double, ByVal alter As Integer) As Double()
        Dim i, j As Integer
        j = 0
        Dim atztmp() As Double
        Dim phase As String
        Dim stichtag, beg_rente As Date

        ReDim atztmp(116)

        Try
            beg_rente = vmb.buf_atzRenteAb
            ' Cleared so that runs without a P calculation leave both factors at 0.
            bwf_l = 0
            bwf_e = 0
            For i = alter To 115
                stichtag = vmb.buf_tws(i)

                atztmp(i) = 0
                ' A row stays Vor while its date precedes the contract date; otherwise the first
                ' boundary not yet reached decides. Example: work from 2020-01-01, release from
                ' 2022-01-01, pension 2024-01-01; a row dated 2023-06-30 is F, one dated
                ' 2024-01-01 is R.
                phase = "Vor"
                If stichtag >= vmb.bufATZVertragsDatum Then
                    If stichtag < vmb.bufATZBeginnArbeitsPhase Then
                        phase = "Pre"
                    ElseIf stichtag < vmb.bufATZBeginnFreistellungsPhase Then
                        phase = "A"
                    ElseIf stichtag < beg_rente Then
                        phase = "F"
                    Else
                        phase = "R"
                    End If
                End If
                ' Rows outside Pre, A and F keep the 0 set above.
                Select Case phase
                    Case "vor"
                    Case "Pre"
                        ' In the pre-phase only DRP and the two IDW codes yield a value; P and V
                        ' rows remain 0. DRP passes the top-up sum both as betrag_vm and as
                        ' aufstockungBetrag, while the IDW codes pass 0 for the latter.
                        Select Case vmb.bufATZBerArt
                            Case atzDRP
                                atztmp(i) = ermittle_atzgehalt(i, phase, vmb.buf_gebdat, stichtag, vmb.bufATZBeginnArbeitsPhase, _
                                                     vmb.bufATZBeginnFreistellungsPhase, beg_rente, _
                                                     vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV, _
                                                     vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege, _
                                                     vmb.bufATZEinmalAufwand, vmb.bufATZBerArt, vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV, atzGehaltstrendZinsSatz)
                            Case atzIAbfindung, atzIEntlohnung
                                atztmp(i) = ermittle_atzgehalt(i, phase, vmb.buf_gebdat, stichtag, vmb.bufATZBeginnArbeitsPhase, _
                                            vmb.bufATZBeginnFreistellungsPhase, beg_rente, _
                                            vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV, _
                                            vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege, _
                                            vmb.bufATZEinmalAufwand, vmb.bufATZBerArt, 0, atzGehaltstrendZinsSatz)
                        End Select

                    ' P folds every monthly component into betrag_vm and passes betrag_fm as 0;
                    ' DRP passes 0 as betrag_vm and supplies the top-up separately; other codes
                    ' split top-up (betrag_vm) from part-time gross plus social contributions
                    ' (betrag_fm).
                    Case "A", "F"
                        Select Case vmb.bufATZBerArt
                            Case atzP
                                atztmp(i) = ermittle_atzgehalt(i, phase, vmb.buf_gebdat, stichtag, vmb.bufATZBeginnArbeitsPhase, _
                                                  vmb.bufATZBeginnFreistellungsPhase, beg_rente, _
                                                  vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege + vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV, _
                                                  0, vmb.bufATZEinmalAufwand, vmb.bufATZBerArt, 0, atzGehaltstrendZinsSatz)

                                ' The P branch sets status Fehler when the span exceeds 10 years;
                                ' the loop then stops, so later ages stay 0. ToUpper makes a
                                ' lower-case "ok" count as OK.
                                Select Case vmb.buf_sd_status.ToUpper
                                    Case "OK", ""
                                    Case Else
                                        Exit For
                                End Select

                            Case atzDRP
                                atztmp(i) = ermittle_atzgehalt(i, phase, vmb.buf_gebdat, stichtag, vmb.bufATZBeginnArbeitsPhase, _
                                          vmb.bufATZBeginnFreistellungsPhase, beg_rente, _
                                          0, vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege, _
                                          vmb.bufATZEinmalAufwand, vmb.bufATZBerArt, _
                                          vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV, atzGehaltstrendZinsSatz)
                            Case Else
                                atztmp(i) = ermittle_atzgehalt(i, phase, vmb.buf_gebdat, stichtag, vmb.bufATZBeginnArbeitsPhase, _
                                          vmb.bufATZBeginnFreistellungsPhase, beg_rente, _
                                          vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV, _
                                          vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege, _
                                          vmb.bufATZEinmalAufwand, vmb.bufATZBerArt, 0, atzGehaltstrendZinsSatz)
                        End Select

                    Case "R"

                End Select

            Next
        Catch ex As Exception
            ' An existing Fehler gets the exception text appended, OK or empty is replaced by
            ' Fehler, and any other status is left as is; the partly filled array is still
            ' returned.
            Select Case vmb.buf_sd_status
                Case "Fehler"
                    vmb.buf_sd_status = "Fehler"
                    vmb.buf_sd_fehler = vmb.buf_sd_fehler & ex.Message
                Case "OK", ""
                    vmb.buf_sd_status = "Fehler"
                    vmb.buf_sd_fehler = ex.Message
            End Select
        End Try

        doATZGehalt = atztmp
    End Function

    ''' <summary>
    ''' Fills rows 12 to 15 of buf_tw for columns 0 to 115, so the array needs at least 16 rows and
    ''' 116 columns. ermittle_atz writes into the same array and returns it, so reassigning buf_tw
    ''' keeps the same reference. Afterwards the calculation-date column feeds the vmb label fields.
    ''' </summary>
    Friend Function doATZ(ByVal atzGehaltstrendZinsSatz As Double, ByVal zinsPerson As Single, _
                          ByVal buf_tw As Double(,), ByVal cache As cache) As Double(,)
        Dim i, j As Integer
        j = 0
        Dim phase As String
        Dim stichtag, beg_rente As Date

        Try
            beg_rente = vmb.buf_atzRenteAb
            bwf_l = 0
            bwf_e = 0
            For i = 0 To 115
                stichtag = vmb.buf_tws(i)

                ' Only row 12 is cleared here; rows 13 to 15 are written only when ermittle_atz
                ' runs for this column.
                buf_tw(12, i) = 0
                'VorAltersteilzeitphase
                phase = "Vor"
                If stichtag >= vmb.bufATZVertragsDatum Then
                    If stichtag < vmb.bufATZBeginnArbeitsPhase Then
                        phase = "Pre"
                    ElseIf stichtag < vmb.bufATZBeginnFreistellungsPhase Then
                        phase = "A"
                    ElseIf stichtag < beg_rente Then
                        phase = "F"
                    Else
                        phase = "R"
                    End If
                End If
                ' Vor and R columns get no ermittle_atz call and keep row 12 at 0.
                Select Case phase
                    Case "vor"
                    Case "Pre"
                        Select Case vmb.bufATZBerArt
                            Case atzDRP

                                buf_tw = ermittle_atz(i, phase, vmb.buf_gebdat, stichtag,
                                                      vmb.bufATZBeginnArbeitsPhase, vmb.bufATZBeginnFreistellungsPhase, beg_rente,
                                                      vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV,
                                                      vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege,
                                                      vmb.bufATZEinmalAufwand, vmb.bufATZBerArt,
                                                      vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV,
                                                      atzGehaltstrendZinsSatz, zinsPerson, buf_tw, cache:=cache)
                            Case atzIAbfindung, atzIEntlohnung
                                buf_tw = ermittle_atz(i, phase, vmb.buf_gebdat, stichtag,
                                                      vmb.bufATZBeginnArbeitsPhase, vmb.bufATZBeginnFreistellungsPhase, beg_rente,
                                                      vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV,
                                                      vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege,
                                                      vmb.bufATZEinmalAufwand, vmb.bufATZBerArt,
                                                      0,
                                                      atzGehaltstrendZinsSatz, zinsPerson, buf_tw, cache:=cache)
                        End Select

                    Case "A", "F"
                        Select Case vmb.bufATZBerArt
                            Case atzP
                                buf_tw = ermittle_atz(i, phase, vmb.buf_gebdat, stichtag,
                                                      vmb.bufATZBeginnArbeitsPhase, vmb.bufATZBeginnFreistellungsPhase, beg_rente,
                                                      vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege + vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV,
                                                      0, vmb.bufATZEinmalAufwand, vmb.bufATZBerArt,
                                                      0,
                                                       atzGehaltstrendZinsSatz, zinsPerson, buf_tw, cache:=cache)

                                ' A P span over 10 years ends the loop here, so the later columns
                                ' and the OK status below are skipped.
                                Select Case vmb.buf_sd_status.ToUpper
                                    Case "OK", ""
                                    Case Else
                                        Exit For
                                End Select

                            Case atzDRP
                                buf_tw = ermittle_atz(i, phase, vmb.buf_gebdat, stichtag,
                                                      vmb.bufATZBeginnArbeitsPhase, vmb.bufATZBeginnFreistellungsPhase, beg_rente,
                                                      0,
                                                      vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege,
                                                      vmb.bufATZEinmalAufwand, vmb.bufATZBerArt, vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV,
                                                      atzGehaltstrendZinsSatz, zinsPerson, buf_tw, cache:=cache)
                            Case Else
                                buf_tw = ermittle_atz(i, phase, vmb.buf_gebdat, stichtag,
                                                      vmb.bufATZBeginnArbeitsPhase, vmb.bufATZBeginnFreistellungsPhase, beg_rente,
                                                      vmb.bufATZAufstockungsBetrag + vmb.bufATZZusatzBeitragGRV,
                                                      vmb.bufATZBruttoTz + vmb.bufATZSVBeitraege,
                                                      vmb.bufATZEinmalAufwand, vmb.bufATZBerArt,
                                                      0,
                                                      atzGehaltstrendZinsSatz, zinsPerson, buf_tw, cache:=cache)
                        End Select

                    Case "R"

                End Select

                ' An exact Date equality: the labels are filled only when rgBerechnungsStichTag
                ' equals one of the buf_tws dates. A negative value still gets copied after the
                ' status is set to Fehler.
                If vmb.buf_tws(i) = vmb.rgBerechnungsStichTag Then
                    vmb.lab_ATZBarwert = buf_tw(12, i)

                    If vmb.lab_ATZBarwert < 0 Then
                        vmb.buf_sd_status = "Fehler"
                        vmb.buf_sd_fehler = "Rückstellung ATZ negativ"
                    End If

                    ' j points to the following column, whose row 12 becomes lab_ATZBarwertFJ
                    ' after the loop; a match at column 115 gives j = 116, which the guard below
                    ' skips.
                    j = i + 1
                    vmb.lab_ATZErfRckStd = buf_tw(13, i)
                    vmb.lab_ATZAufstck = buf_tw(14, i)
                    vmb.lab_ATZEinmalAufw = buf_tw(15, i)

                    vmb.labBwfL = bwf_l
                    vmb.labBwfE = bwf_e
                End If
            Next

            If j < 116 Then
                vmb.lab_ATZBarwertFJ = buf_tw(12, j)
            End If

            ' Empty becomes OK only when the loop completes; a Fehler set by the P branch or by a
            ' negative result is kept.
            If vmb.buf_sd_status = "" Then
                vmb.buf_sd_status = "OK"
            End If

        Catch ex As Exception
            Select Case vmb.buf_sd_status
                Case "Fehler"
                    vmb.buf_sd_status = "Fehler"
                    vmb.buf_sd_fehler = vmb.buf_sd_fehler & ex.Message
                Case "OK", ""
                    vmb.buf_sd_status = "Fehler"
                    vmb.buf_sd_fehler = ex.Message
            End Select
        End Try

        doATZ = buf_tw
    End Function
    ''' <summary>
    ''' Counts whole 30-day months by the European 30/360 rule, truncating by integer division.
    ''' Example: Jan 31 to Mar 1 gives 2*30 + 1 - 30 = 31 days, so 1 month. Negative spans clamp to
    ''' 0, and fallart "U" always yields 0.
    ''' </summary>
    Private Function get_mondiff(ByVal vondatum As Date, ByVal bisdatum As Date, Optional ByVal fallart As String = "") As Long

        Dim monat As Long = 0

        monat = tage360(vondatum, bisdatum) \ 30

        If (monat < 0) Then
            monat = 0
        ElseIf (fallart = "U") Then
            monat = 0
        End If

        get_mondiff = monat

    End Function
    ''' <summary>
    ''' Calendar days scaled to months as days / 365 * 12 and passed to runden with 1; negative
    ''' results clamp to 0. Example: 365 days give 12.0, 182 days about 5.98 before runden.
    ''' </summary>
    Private Function get_mondiff_exakt(ByVal vondatum As Date, ByVal bisdatum As Date) As Single
        Dim r As Single

        r = runden(DateDiff(DateInterval.Day, vondatum, bisdatum) / 365 * 12, 1)

        If r < 0 Then
            r = 0
        End If

        get_mondiff_exakt = r
    End Function
    ''' <summary>
    ''' Always uses the European variant of Days360.
    ''' </summary>
    Private Function tage360(ByVal vondatum As Date, ByVal bisdatum As Date) As Long

        tage360 = Days360(vondatum, bisdatum, True)
    End Function

    ''' <summary>
    ''' Counts each month as 30 days. Example for Jan 15 to Mar 31: European gives 2*30 + 30 - 15 =
    ''' 75, the US branch gives 76.
    ''' </summary>
    Public Function Days360(ByVal startDate As DateTime, ByVal endDate As DateTime, Optional ByVal euMethod As Boolean = True) As Long

        ' Month difference from year and month only; days are handled separately below.
        Dim numMonths As Integer = (endDate.Year - startDate.Year) * 12 + (endDate.Month - startDate.Month)

        If euMethod Then
            ' Both day numbers are capped at 30, so the 31st counts like the 30th.
            Days360 = CLng(numMonths * 30 + Math.Min(30, endDate.Day) - Math.Min(30, startDate.Day))
        Else

            Dim newEndDay As Integer
            Dim newStartDay As Integer

            newStartDay = startDate.Day
            ' A start on the last day of its month, including Feb 28 or 29, counts as day 30.
            If startDate.Day >= Date.DaysInMonth(startDate.Year, startDate.Month) Then
                newStartDay = 30
            Else
                newStartDay = startDate.Day
            End If

            newEndDay = endDate.Day
            If endDate.Day >= Date.DaysInMonth(endDate.Year, endDate.Month) Then
                newEndDay = 30
            Else
                newEndDay = endDate.Day
            End If

            'New US method: increment the months total by 1 if day ends after day 29 of month AND the
            '               first day is NOT on day ending after day 29 of a month
            If endDate.Day >= Date.DaysInMonth(endDate.Year, endDate.Month) And newStartDay < 30 Then
                ' For Jan 15 to Mar 31 this gives 3 months and end day 1: 90 + 1 - 15 = 76.
                newEndDay = 1
                numMonths = numMonths + 1
            End If

            Days360 = CLng(numMonths * 30 + newEndDay - newStartDay)

        End If

    End Function

    ''' <summary>
    ''' Computes column i only: turns the phase dates into month counts, derives the elapsed work
    ''' share aphase and month count brutto_pkt, then per method code sets the total and its
    ''' breakdown in rows 12 to 15, scaling them by the salary trend for columns dated in a later
    ''' year than the calculation date.
    ''' </summary>
    Private Function ermittle_atz(ByVal i As Integer, ByVal phase As String, _
                          ByVal gebdat As Date, ByVal stichtag As Date, _
                          ByVal beg_aphase As Date, ByVal beg_fphase As Date, ByVal beg_rente As Date, _
                          ByVal betrag_vm As Double, ByVal betrag_fm As Double, _
                          ByVal einmalbetrag As Double, ByVal mode_pau_vm As String, _
                          ByVal aufstockungBetrag As Double, _
                          ByVal gehaltsTrendZinsSatz As Double, ByVal zinsFussPerson As Single, _
                          ByVal buf_tw As Double(,), ByVal cache As cache) As Double(,)

        Dim differenz_monate As Integer
        Dim arbeitsphasem As Decimal
        Dim freistellungsphasem As Decimal
        Dim ueberbrueckungsm As Integer
        Dim mondiffpension As Integer 'Monate vom Stichtag bis zum Rentenbeginn
        Dim end_aphase As Date

        Dim aphase As Single
        Dim brutto_pkt As Integer
        Dim brutto_monat As Single
        Dim einmal_wert As Long
        Dim arbeitsm As Long
        Dim arbeitsm_neu As Long
        Dim aufstock_f As Single
        Dim rueckstellung As Long

        Dim diffbetrag_fa As Single
        Dim diffbetrag_fa1 As Single

        Dim spdiff As Integer
        Dim servsolang As Integer
        Dim restmonate As Integer

        Dim zielalt As Integer
        Dim baua As Integer
        Dim baufs As Integer
        Dim alter_aphase As Integer

        Dim jahreszins As Double
        Dim zins_monat As Double
        Dim zins_netto As Double
        Dim zins_netto_monat As Double

        Dim barwert_f As Double
        Dim barwert_fa As Double

        Dim gj As Integer
        Dim tws As Double

        ' Set before any Exit Function, so the early exits for other phases and for P spans over
        ' 10 years still return the array.
        ermittle_atz = buf_tw

        differenz_monate = CInt(get_mondiff(beg_aphase, beg_rente))
        arbeitsphasem = get_mondiff(beg_aphase, beg_fphase)
        freistellungsphasem = get_mondiff(beg_fphase, beg_rente)
        ueberbrueckungsm = CInt(differenz_monate - (arbeitsphasem + freistellungsphasem))   ' positives ergibt Ueberbrueckungsphase

        ' Truncation in get_mondiff can make the two phase counts fall short of the total; the gap
        ' is split equally. Example: Jan 15, Feb 14, Mar 15 give 0 and 1 against a total of 2, so
        ' 0.5 and 1.5, kept exact as Decimal.
        If ueberbrueckungsm <> 0 Then
            arbeitsphasem = arbeitsphasem + ueberbrueckungsm / 2
            freistellungsphasem = freistellungsphasem + ueberbrueckungsm / 2
        End If

        ' Months still to run from this column's date to pension start; 0 once pension start is
        ' reached.
        mondiffpension = CInt(get_mondiff(stichtag, beg_rente))

        end_aphase = DateAdd(DateInterval.Day, -1, beg_rente)

        Select Case phase
            Case "A"
                ' Share of the work phase already elapsed. Example: 24 work months, 24 release
                ' months, 36 months left gives (48 - 36) / 24 = 0.5. A work phase of 0 months
                ' makes this Decimal division throw, which doATZ's Catch records.
                aphase = CSng((arbeitsphasem + freistellungsphasem - mondiffpension) / arbeitsphasem)
                brutto_pkt = CInt(freistellungsphasem)

            Case "F"
                ' In the release phase the whole work phase counts, and brutto_pkt becomes the
                ' remaining months.
                aphase = 1
                brutto_pkt = mondiffpension

            ' aphase and brutto_pkt stay 0 here, so every term multiplied by them drops out.
            Case "Pre" 'in der Altersteilzeit/Abfindung vor der Brückung

            Case Else
                ' Vor and R clear all four rows and leave before the trend scaling.
                buf_tw(12, i) = 0
                buf_tw(13, i) = 0
                buf_tw(14, i) = 0
                buf_tw(15, i) = 0
                Exit Function
        End Select

        If brutto_monat < 0 Then
            brutto_monat = 0
        End If
        If einmal_wert < 0 Then
            einmal_wert = 0
        End If

        Select Case mode_pau_vm

            ' DRP multiplies month counts by monthly amounts without any discounting.
            Case atzDRP

                Select Case phase
                    Case "A"
                        ' Months worked so far times betrag_fm, e.g. 6.0 months at 2000 give 12000
                        ' after CLng.
                        diffbetrag_fa = get_mondiff_exakt(beg_aphase, stichtag)
                        arbeitsm = CLng(diffbetrag_fa * betrag_fm)

                        'Aufstockung
                        diffbetrag_fa1 = get_mondiff_exakt(stichtag, beg_rente)
                        ' Top-up for the months still left to pension start.
                        aufstock_f = CSng(diffbetrag_fa1 * aufstockungBetrag)

                    Case "Pre"
                        arbeitsm = 0 'nur in Brückung

                        'Aufstockung
                        diffbetrag_fa1 = get_mondiff_exakt(beg_aphase, beg_rente)
                        aufstock_f = CSng(diffbetrag_fa1 * aufstockungBetrag)

                    Case "F"
                        ' Counting starts the day after the column date.
                        diffbetrag_fa = get_mondiff_exakt(DateAdd(DateInterval.Day, 1, stichtag), beg_rente)
                        arbeitsm = CLng(diffbetrag_fa * betrag_fm)

                        'Aufstockung
                        diffbetrag_fa1 = diffbetrag_fa
                        aufstock_f = CSng(diffbetrag_fa1 * aufstockungBetrag)

                    Case Else
                        aufstock_f = 0
                        arbeitsm = 0

                End Select

                buf_tw(13, i) = arbeitsm
                buf_tw(14, i) = aufstock_f
                buf_tw(15, i) = 0
                ' CLng rounds the sum to a whole amount before it lands in row 12.
                rueckstellung = CLng(aufstock_f + arbeitsm)

            Case atzP  'Ermittlung nach Pauschalwertverfahren
                ' CInt rounds halves to even: 30 months give 2.5, so 2; 42 months give 3.5, so 4.
                ' Over 10 years the function exits with status Fehler and row 12 keeps the 0
                ' written by doATZ.
                spdiff = CInt((arbeitsphasem + freistellungsphasem) / 12)
                If spdiff > 10 Then
                    vmb.buf_sd_status = "Fehler"
                    vmb.buf_sd_fehler = "ATZ Pauschalwertverfahren darf nicht mehr als 10 Jahre betragen"
                    Exit Function
                End If

                ' Years still to run, rounded the same way; this is the row index into bwl and
                ' bwe.
                servsolang = CInt(mondiffpension / 12)
                ' Example: 24 release months, monthly sum 3000 and aphase 0.5 give 36000.
                brutto_monat = CSng(brutto_pkt * (betrag_vm + betrag_fm) * aphase)

                ' Once pension start is reached the one-off amount is dropped unless
                ' vma.rgATZAbfindungInRente is set.
                If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                    einmal_wert = 0
                Else
                    einmal_wert = CLng(einmalbetrag * aphase)
                End If

                bwf_l = 0
                bwf_e = 0

                ' The bounds keep each lookup inside its table; out of range the factor stays 0,
                ' and bwe allows up to 15 remaining years where bwl allows 10.
                If spdiff >= 0 AndAlso spdiff <= 10 AndAlso servsolang >= 0 AndAlso servsolang <= 10 Then
                    bwf_l = bwl(servsolang, spdiff)
                End If

                If spdiff >= 0 AndAlso spdiff <= 10 AndAlso servsolang >= 0 AndAlso servsolang <= 15 Then
                    bwf_e = bwe(servsolang, spdiff)
                End If

                ' Table values are percentages. Example: servsolang 3, spdiff 4, brutto_monat
                ' 36000 and einmal_wert 10000 give 36000*81/100 + 10000*75/100 = 36660.
                rueckstellung = CLng(brutto_monat * bwf_l / 100 + einmal_wert * bwf_e / 100)
                buf_tw(13, i) = 0
                buf_tw(14, i) = 0
                ' Only the one-off share is broken out; rows 13 and 14 stay 0.
                buf_tw(15, i) = einmal_wert * bwf_e / 100

            Case atzV
                ' Under 12 months all rates are 0, so the PV calls below reduce to plain sums:
                ' with rate 0, PV returns periods times payment plus the future value.
                If mondiffpension < 12 Then 'Ablauf kleiner als 1 Jahr
                    jahreszins = 0
                    zins_monat = 0
                    zins_netto = 0
                    zins_netto_monat = 0
                Else
                    jahreszins = GetRechenZinsSatzATZ("J", zinsFussPerson, cache)
                    zins_monat = GetRechenZinsSatzATZ("M", zinsFussPerson, cache)
                    ' Interest net of salary trend. Example: 3% and 2% give 1.03 / 1.02 - 1 =
                    ' about 0.0098, and monthly about 0.000813.
                    zins_netto = (1 + jahreszins) / (1 + gehaltsTrendZinsSatz) - 1
                    zins_netto_monat = (1 + zins_netto) ^ (1 / 12) - 1
                    ' Stored as a percentage, e.g. 0.03 becomes 3.
                    vmb.lab_zinsATZ = CSng(jahreszins * 100)
                End If

                ' Integer ages at the column date, pension start and release start, used as
                ' arguments to the factor functions.
                zielalt = CInt(vmb.F_AlterVT(gebdat, stichtag))
                baua = CInt(vmb.F_AlterVT(gebdat, beg_rente))
                baufs = CInt(vmb.F_AlterVT(gebdat, beg_fphase))

                If phase = "A" Then
                    ' Work phase: top-up over brutto_pkt release months from release-start age,
                    ' scaled by aphase and by the F_Dxa ratio between release-start age and
                    ' current age.
                    arbeitsm_neu = CLng(betrag_vm * 12 * aphase * f_bwfatz(baufs, baua, zins_netto, brutto_pkt) * vmb.F_Dxa(baufs, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                    einmal_wert = CLng(einmalbetrag * aphase * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                    ' Months until release start, used below to discount the release-phase value
                    ' back to this column.
                    restmonate = CInt(get_mondiff(stichtag, beg_fphase))
                Else
                    ' Release phase: factor from the current age over the remaining months,
                    ' without aphase.
                    arbeitsm_neu = CLng(betrag_vm * 12 * f_bwfatz(zielalt, baua, zins_netto, mondiffpension))
                    If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                        einmal_wert = 0
                    Else
                        einmal_wert = CLng(einmalbetrag * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                    End If
                    restmonate = CInt(get_mondiff(stichtag, beg_rente))
                End If

                ' Annuity due of betrag_fm * aphase per month over brutto_pkt months; the negative
                ' payment gives a positive result.
                barwert_f = PV(zins_netto_monat, brutto_pkt, betrag_fm * aphase * -1, 0, DueDate.BegOfPeriod)
                If phase = "F" Then
                    barwert_fa = barwert_f
                Else
                    ' With no payments this is barwert_f / (1 + rate) ^ restmonate, moving the
                    ' value from release start to the column date.
                    barwert_fa = PV(zins_netto_monat, restmonate, 0, barwert_f * -1, DueDate.BegOfPeriod)
                End If

                arbeitsm = CLng(barwert_fa)
                ' Row 13 gets the discounted release value, row 14 the top-up and row 15 the
                ' one-off amount.
                rueckstellung = arbeitsm_neu + arbeitsm + einmal_wert
                buf_tw(13, i) = arbeitsm
                buf_tw(14, i) = arbeitsm_neu
                buf_tw(15, i) = einmal_wert

            ' Differs from V in the Pre phase, in using the full remaining months for the top-up
            ' in A without aphase, and in never scaling the one-off amount by aphase.
            Case atzIAbfindung, "I"
                If mondiffpension < 12 Then
                    jahreszins = 0
                    zins_monat = 0
                    zins_netto = 0
                    zins_netto_monat = 0
                Else
                    jahreszins = GetRechenZinsSatzATZ("J", zinsFussPerson, cache)
                    zins_monat = GetRechenZinsSatzATZ("M", zinsFussPerson, cache)
                    zins_netto = (1 + jahreszins) / (1 + gehaltsTrendZinsSatz) - 1
                    zins_netto_monat = (1 + zins_netto) ^ (1 / 12) - 1
                    vmb.lab_zinsATZ = CSng(jahreszins * 100)
                End If

                zielalt = CInt(vmb.F_AlterVT(gebdat, stichtag))
                baua = CInt(vmb.F_AlterVT(gebdat, beg_rente))
                baufs = CInt(vmb.F_AlterVT(gebdat, beg_fphase))

                Select Case phase
                    Case "Pre"
                        alter_aphase = CInt(vmb.F_AlterVT(gebdat, beg_aphase))
                        ' Top-up over the whole ATZ span from the age at work start; e.g. 23.5 +
                        ' 24.5 months become 48 through CInt. brutto_pkt and restmonate stay 0 in
                        ' Pre, so both PV calls give 0 and row 13 is 0.
                        arbeitsm_neu = CLng(betrag_vm * 12 * f_bwfatz(alter_aphase, baua, zins_netto, CInt(arbeitsphasem + freistellungsphasem)) * vmb.F_Dxa(alter_aphase, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                        einmal_wert = CLng(einmalbetrag * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                    Case "A"
                        arbeitsm_neu = CLng(betrag_vm * 12 * f_bwfatz(zielalt, baua, zins_netto, mondiffpension))
                        einmal_wert = CLng(einmalbetrag * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                        restmonate = CInt(get_mondiff(stichtag, beg_fphase))
                    Case Else
                        arbeitsm_neu = CLng(betrag_vm * 12 * f_bwfatz(zielalt, baua, zins_netto, mondiffpension))
                        If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                            einmal_wert = 0
                        Else
                            einmal_wert = CLng(einmalbetrag * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                        End If
                        restmonate = CInt(get_mondiff(stichtag, beg_rente))
                End Select

                barwert_f = PV(zins_netto_monat, brutto_pkt, betrag_fm * aphase * -1, 0, DueDate.BegOfPeriod)
                If phase = "F" Then
                    barwert_fa = barwert_f
                Else
                    barwert_fa = PV(zins_netto_monat, restmonate, 0, barwert_f * -1, DueDate.BegOfPeriod)
                End If

                arbeitsm = CLng(barwert_fa)
                rueckstellung = arbeitsm_neu + arbeitsm + einmal_wert
                buf_tw(13, i) = arbeitsm
                buf_tw(14, i) = arbeitsm_neu
                buf_tw(15, i) = einmal_wert

            ' Like IAbf, except that Pre carries no top-up and the work phase scales the top-up by
            ' aphase over release months from release-start age, as V does.
            Case atzIEntlohnung
                If mondiffpension < 12 Then
                    jahreszins = 0
                    zins_monat = 0
                    zins_netto = 0
                    zins_netto_monat = 0
                Else
                    jahreszins = GetRechenZinsSatzATZ("J", zinsFussPerson, cache)
                    zins_monat = GetRechenZinsSatzATZ("M", zinsFussPerson, cache)
                    zins_netto = (1 + jahreszins) / (1 + gehaltsTrendZinsSatz) - 1
                    zins_netto_monat = (1 + zins_netto) ^ (1 / 12) - 1
                    vmb.lab_zinsATZ = CSng(jahreszins * 100)
                End If

                zielalt = CInt(vmb.F_AlterVT(gebdat, stichtag))
                baua = CInt(vmb.F_AlterVT(gebdat, beg_rente))
                baufs = CInt(vmb.F_AlterVT(gebdat, beg_fphase))

                Select Case phase
                    Case "Pre"
                        alter_aphase = CInt(vmb.F_AlterVT(gebdat, beg_aphase))
                        arbeitsm_neu = 0
                        einmal_wert = CLng(einmalbetrag * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                    Case "A"
                        arbeitsm_neu = CLng(betrag_vm * 12 * aphase * f_bwfatz(baufs, baua, zins_netto, brutto_pkt) * vmb.F_Dxa(baufs, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                        einmal_wert = CLng(einmalbetrag * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                        restmonate = CInt(get_mondiff(stichtag, beg_fphase))
                    Case Else
                        arbeitsm_neu = CLng(betrag_vm * 12 * f_bwfatz(zielalt, baua, zins_netto, mondiffpension))
                        If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                            einmal_wert = 0
                        Else
                            einmal_wert = CLng(einmalbetrag * vmb.F_Dxa(baua, zins_netto, baua) / vmb.F_Dxa(zielalt, zins_netto, baua))
                        End If
                        restmonate = CInt(get_mondiff(stichtag, beg_rente))
                End Select

                barwert_f = PV(zins_netto_monat, brutto_pkt, betrag_fm * aphase * -1, 0, DueDate.BegOfPeriod)
                If phase = "F" Then
                    barwert_fa = barwert_f
                Else
                    barwert_fa = PV(zins_netto_monat, restmonate, 0, barwert_f * -1, DueDate.BegOfPeriod)
                End If

                arbeitsm = CLng(barwert_fa)
                rueckstellung = arbeitsm_neu + arbeitsm + einmal_wert
                buf_tw(13, i) = arbeitsm
                buf_tw(14, i) = arbeitsm_neu
                buf_tw(15, i) = einmal_wert

        End Select

        ' Total written after the method switch; an unmatched method code leaves it at 0.
        buf_tw(12, i) = rueckstellung

        ' Whole calendar years only. Example: trend 0.02 and a column two years later multiply
        ' rows 12 to 15 by 1.0404; same or earlier years stay unscaled.
        gj = vmb.buf_tws(i).Year - vmb.rgBerechnungsStichTag.Year
        If gj > 0 Then
            tws = (1 + gehaltsTrendZinsSatz) ^ gj
            buf_tw(12, i) = buf_tw(12, i) * tws
            buf_tw(13, i) = buf_tw(13, i) * tws
            buf_tw(14, i) = buf_tw(14, i) * tws
            buf_tw(15, i) = buf_tw(15, i) * tws
        End If

    End Function

    ''' <summary>
    ''' Mirrors ermittle_atz's month logic and method branches but returns one amount without
    ''' discounting, trend scaling or writes to buf_tw. V and IDW use betrag_vm * 12 and betrag_fm *
    ''' aphase directly; P still updates bwf_l and bwf_e.
    ''' </summary>
    Friend Function ermittle_atzgehalt(ByVal i As Integer, ByVal phase As String, _
                          ByVal gebdat As Date, ByVal stichtag As Date, _
                          ByVal beg_aphase As Date, ByVal beg_fphase As Date, ByVal beg_rente As Date, _
                          ByVal betrag_vm As Double, ByVal betrag_fm As Double, _
                          ByVal einmalbetrag As Double, ByVal mode_pau_vm As String, _
                          ByVal aufstockungBetrag As Double, _
                          ByVal gehaltsTrendZinsSatz As Double) As Double

        Dim differenz_monate As Integer
        Dim arbeitsphasem As Decimal
        Dim freistellungsphasem As Decimal
        Dim ueberbrueckungsm As Integer
        Dim mondiffpension As Integer 'Monate vom Stichtag bis zum Rentenbeginn
        Dim end_aphase As Date

        Dim aphase As Single
        Dim brutto_pkt As Integer
        Dim brutto_monat As Single
        Dim einmal_wert As Long
        Dim arbeitsm As Long
        Dim arbeitsm_neu As Long
        Dim aufstock_f As Single
        Dim rueckstellung As Long

        Dim diffbetrag_fa As Single
        Dim diffbetrag_fa1 As Single

        Dim spdiff As Integer
        Dim servsolang As Integer
        Dim restmonate As Integer

        Dim zielalt As Integer
        Dim baua As Integer
        Dim baufs As Integer
        Dim alter_aphase As Integer

        Dim barwert_f As Double
        Dim barwert_fa As Double

        differenz_monate = CInt(get_mondiff(beg_aphase, beg_rente))
        arbeitsphasem = get_mondiff(beg_aphase, beg_fphase)
        freistellungsphasem = get_mondiff(beg_fphase, beg_rente)
        ueberbrueckungsm = CInt(differenz_monate - (arbeitsphasem + freistellungsphasem))   ' positives ergibt Ueberbrueckungsphase

        If ueberbrueckungsm <> 0 Then
            arbeitsphasem = arbeitsphasem + ueberbrueckungsm / 2
            freistellungsphasem = freistellungsphasem + ueberbrueckungsm / 2
        End If

        mondiffpension = CInt(get_mondiff(stichtag, beg_rente))

        end_aphase = DateAdd(DateInterval.Day, -1, beg_rente)

        Select Case phase
            Case "A"
                aphase = CSng((arbeitsphasem + freistellungsphasem - mondiffpension) / arbeitsphasem)
                brutto_pkt = CInt(freistellungsphasem)

            Case "F"
                aphase = 1
                brutto_pkt = mondiffpension

            Case "Pre" 'in der Altersteilzeit/Abfindung vor der Brückung

            Case Else
                ' Leaving here returns the Double default of 0; the P span check returns 0 the
                ' same way.
                Exit Function
        End Select

        If brutto_monat < 0 Then
            brutto_monat = 0
        End If
        If einmal_wert < 0 Then
            einmal_wert = 0
        End If

        Select Case mode_pau_vm

            Case atzDRP

                Select Case phase
                    Case "A"
                        diffbetrag_fa = get_mondiff_exakt(beg_aphase, stichtag)
                        arbeitsm = CLng(diffbetrag_fa * betrag_fm)

                        'Aufstockung
                        diffbetrag_fa1 = get_mondiff_exakt(stichtag, beg_rente)
                        aufstock_f = CSng(diffbetrag_fa1 * aufstockungBetrag)

                    Case "Pre"
                        arbeitsm = 0 'nur in Brückung

                        'Aufstockung
                        diffbetrag_fa1 = get_mondiff_exakt(beg_aphase, beg_rente)
                        aufstock_f = CSng(diffbetrag_fa1 * aufstockungBetrag)

                    Case "F"
                        diffbetrag_fa = get_mondiff_exakt(DateAdd(DateInterval.Day, 1, stichtag), beg_rente)
                        arbeitsm = CLng(diffbetrag_fa * betrag_fm)

                        'Aufstockung
                        diffbetrag_fa1 = diffbetrag_fa
                        aufstock_f = CSng(diffbetrag_fa1 * aufstockungBetrag)

                    Case Else
                        aufstock_f = 0
                        arbeitsm = 0

                End Select

                rueckstellung = CLng(aufstock_f + arbeitsm)

            Case atzP  'Ermittlung nach Pauschalwertverfahren
                spdiff = CInt((arbeitsphasem + freistellungsphasem) / 12)
                If spdiff > 10 Then
                    vmb.buf_sd_status = "Fehler"
                    vmb.buf_sd_fehler = "ATZ Pauschalwertverfahren darf nicht mehr als 10 Jahre betragen"
                    Exit Function
                End If

                servsolang = CInt(mondiffpension / 12)
                brutto_monat = CSng(brutto_pkt * (betrag_vm + betrag_fm) * aphase)

                If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                    einmal_wert = 0
                Else
                    einmal_wert = CLng(einmalbetrag * aphase)
                End If

                bwf_l = 0
                bwf_e = 0

                If spdiff >= 0 AndAlso spdiff <= 10 AndAlso servsolang >= 0 AndAlso servsolang <= 10 Then
                    bwf_l = bwl(servsolang, spdiff)
                End If

                If spdiff >= 0 AndAlso spdiff <= 10 AndAlso servsolang >= 0 AndAlso servsolang <= 15 Then
                    bwf_e = bwe(servsolang, spdiff)
                End If

                rueckstellung = CLng(brutto_monat * bwf_l / 100 + einmal_wert * bwf_e / 100)

            Case atzV
                zielalt = CInt(vmb.F_AlterVT(gebdat, stichtag))
                baua = CInt(vmb.F_AlterVT(gebdat, beg_rente))
                baufs = CInt(vmb.F_AlterVT(gebdat, beg_fphase))

                If phase = "A" Then
                    arbeitsm_neu = CLng(betrag_vm * 12 * aphase)
                    einmal_wert = CLng(einmalbetrag * aphase)
                    restmonate = CInt(get_mondiff(stichtag, beg_fphase))
                Else
                    arbeitsm_neu = CLng(betrag_vm * 12)
                    If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                        einmal_wert = 0
                    Else
                        einmal_wert = CLng(einmalbetrag)
                    End If
                    restmonate = CInt(get_mondiff(stichtag, beg_rente))
                End If

                ' Counted only in the release phase, where it is one month of betrag_fm since
                ' aphase is 1; Pre and A contribute 0.
                barwert_f = betrag_fm * aphase
                If phase = "F" Then
                    barwert_fa = barwert_f
                Else
                    barwert_fa = 0
                End If

                arbeitsm = CLng(barwert_fa)
                rueckstellung = arbeitsm_neu + arbeitsm + einmal_wert

            Case atzIAbfindung, "I"
                zielalt = CInt(vmb.F_AlterVT(gebdat, stichtag))
                baua = CInt(vmb.F_AlterVT(gebdat, beg_rente))
                baufs = CInt(vmb.F_AlterVT(gebdat, beg_fphase))

                Select Case phase
                    Case "Pre"
                        alter_aphase = CInt(vmb.F_AlterVT(gebdat, beg_aphase))
                        arbeitsm_neu = CLng(betrag_vm * 12)
                        einmal_wert = CLng(einmalbetrag)
                    Case "A"
                        arbeitsm_neu = CLng(betrag_vm * 12)
                        einmal_wert = CLng(einmalbetrag)
                        restmonate = CInt(get_mondiff(stichtag, beg_fphase))
                    Case Else
                        arbeitsm_neu = CLng(betrag_vm * 12)
                        If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                            einmal_wert = 0
                        Else
                            einmal_wert = CLng(einmalbetrag)
                        End If
                        restmonate = CInt(get_mondiff(stichtag, beg_rente))
                End Select

                barwert_f = betrag_fm * aphase
                If phase = "F" Then
                    barwert_fa = barwert_f
                Else
                    barwert_fa = 0
                End If

                arbeitsm = CLng(barwert_fa)
                rueckstellung = arbeitsm_neu + arbeitsm + einmal_wert

            Case atzIEntlohnung
                zielalt = CInt(vmb.F_AlterVT(gebdat, stichtag))
                baua = CInt(vmb.F_AlterVT(gebdat, beg_rente))
                baufs = CInt(vmb.F_AlterVT(gebdat, beg_fphase))

                Select Case phase
                    Case "Pre"
                        alter_aphase = CInt(vmb.F_AlterVT(gebdat, beg_aphase))
                        arbeitsm_neu = 0
                        einmal_wert = CLng(einmalbetrag)
                    Case "A"
                        arbeitsm_neu = CLng(betrag_vm * 12 * aphase)
                        einmal_wert = CLng(einmalbetrag)
                        restmonate = CInt(get_mondiff(stichtag, beg_fphase))
                    Case Else
                        arbeitsm_neu = CLng(betrag_vm * 12)
                        If (mondiffpension = 0) And (vma.rgATZAbfindungInRente = False) Then
                            einmal_wert = 0
                        Else
                            einmal_wert = CLng(einmalbetrag)
                        End If
                        restmonate = CInt(get_mondiff(stichtag, beg_rente))
                End Select

                barwert_f = betrag_fm * aphase
                If phase = "F" Then
                    barwert_fa = barwert_f
                Else
                    barwert_fa = 0
                End If

                arbeitsm = CLng(barwert_fa)
                rueckstellung = arbeitsm_neu + arbeitsm + einmal_wert

        End Select

        Return rueckstellung

    End Function


    ''' <summary>
    ''' Interpolates the F_atzaxza12 factor between whole end ages when monzahl is not a whole
    ''' number of years from vonalter to bisalter. The rate arrives as Single, so a Double argument
    ''' is narrowed.
    ''' </summary>
    Private Function f_bwfatz(ByVal vonalter As Integer, ByVal bisalter As Integer, ByVal zins As Single, ByVal monzahl As Integer) As Double

        Dim diff As Integer
        Dim barwertfaktor As Double
        Dim bw1, bw2 As Double
        Dim diffm As Integer

        ' Months beyond (positive) or short of (negative) the whole-year span.
        diff = monzahl - ((bisalter - vonalter) * 12)
        Select Case diff
            Case 0
                barwertfaktor = vmb.F_atzaxza12(vonalter, zins, bisalter, 12)   '12 gilt für alle
            Case Is > 0
                diffm = diff
                bw1 = vmb.F_atzaxza12(vonalter, zins, bisalter, 12)
                bw2 = vmb.F_atzaxza12(vonalter, zins, bisalter + 1, 12)
                ' Example: ages 60 to 63 with 40 months give diff 4, so bw1 at 63, bw2 at 64 and
                ' the result bw1 + 4/12 * (bw2 - bw1).
                barwertfaktor = bw1 + (diffm / 12 * (bw2 - bw1))
            Case Is < 0
                diffm = diff + 12
                bw1 = vmb.F_atzaxza12(vonalter, zins, bisalter - 1, 12)
                bw2 = vmb.F_atzaxza12(vonalter, zins, bisalter, 12)
                ' Example: ages 60 to 63 with 30 months give diff -6, so diffm 6, bw1 at 62, bw2
                ' at 63 and the midpoint between them.
                barwertfaktor = bw1 + (diffm / 12 * (bw2 - bw1))
        End Select

        f_bwfatz = barwertfaktor

    End Function
    ''' <summary>
    ''' Returns the cache's yearly rate as a fraction for "J", and any other code gets the
    ''' equivalent monthly rate. Example: 3 gives 0.03, or about 0.002466 monthly.
    ''' </summary>
    Private Function GetRechenZinsSatzATZ(ByVal jahrodermonat As String, ByVal zinsPerson As Single, ByVal cache As cache) As Single
        'jahrodermonat = "J" oder "M"
        Dim coll As Collection

        ' Fetched on every call, so a "J" and an "M" request query the cache twice and each
        ' overwrites lab_ATZzinsHerkunft.
        coll = cache.getJahresZinsFuss(vmb.buf_mid, Vart.ATZ, zinsPerson, Nothing)
        'herkunft
        lab_ATZzinsHerkunft = coll("herkunft")

        Select Case jahrodermonat
            Case "J"
                GetRechenZinsSatzATZ = ((coll("zins") / 100))


            Case Else
                'Monat
                GetRechenZinsSatzATZ = (1 + (coll("zins") / 100)) ^ (1 / 12) - 1

        End Select


    End Function

    ''' <summary>
    ''' Rebuilds the list from scratch; a Nothing combo box is ignored.
    ''' </summary>
    Friend Sub fillCmbAtz(ByVal cmbATZ As System.Windows.Forms.ComboBox, ByVal mitRg As Boolean)

        If (cmbATZ Is Nothing) Then
            Exit Sub
        End If

        cmbATZ.Items.Clear()

        cmbATZ.Items.Add(doppikRP)
        cmbATZ.Items.Add(ATZpauschalwertverfahren)
        cmbATZ.Items.Add(ATZversicherungsmathematisch)
        cmbATZ.Items.Add(IDWAbfindung)
        cmbATZ.Items.Add(IDWEntlohnung)
        If mitRg Then
            cmbATZ.Items.Add(ATZrechengrundlagen)
        End If
    End Sub
    ''' <summary>
    ''' Loads the ATZ buffers from a person row. buf_Altersrente_ab and buf_gebdat are read as they
    ''' stand, so they need loading first when ATZRentenEintritt is empty.
    ''' </summary>
    Friend Function ladeBufVarsATZ(ByVal drperson As DataRow) As Single

        ' Concatenating with "" turns DBNull into an empty string before the code comparison.
        bufATZBerArt = "" & drperson.Item("ATZBerArt")
        If bufATZBerArt = atzRG Or bufATZBerArt = "" Then bufATZBerArt = rgATZBerechnung
        bufATZBeginnArbeitsPhase = drperson.Item("BeginnArbeitsphase")
        bufATZBeginnFreistellungsPhase = drperson.Item("BeginnFreistellungsPhase")
        Dim monatsfaktor As Single

        ' Spreads a different yearly payment count onto monthly amounts: 13 payments give 13/12,
        ' about 1.083. Non-numeric or 0 counts use 1.
        If Not IsNumeric(drperson.Item("atzAnzZahlungen") & "") Then
            monatsfaktor = 1
        Else
            If drperson.Item("atzAnzZahlungen") = 0 Then
                monatsfaktor = 1
            Else
                monatsfaktor = drperson.Item("atzAnzZahlungen") / 12
            End If
        End If

        ' The "0" prefix lets an empty or DBNull field parse as 0, while "1500" becomes "01500",
        ' still 1500. EinmalAufwand is not scaled by monatsfaktor.
        bufATZBruttoTz = CSng("0" & drperson.Item("BruttoTeilzeitGehalt")) * monatsfaktor
        bufATZSVBeitraege = CSng("0" & drperson.Item("SVBeitraege")) * monatsfaktor
        bufATZAufstockungsBetrag = CSng("0" & drperson.Item("AufstockungsBetrag")) * monatsfaktor
        bufATZZusatzBeitragGRV = CSng("0" & drperson.Item("ZusatzbeitragGRV")) * monatsfaktor
        bufATZEinmalAufwand = CSng("0" & drperson.Item("EinmalAufwand"))

        Dim atzRueckerstattungsBetrag As Single
        Select Case bufATZBerArt

            ' A missing date becomes Date.MinValue, which plausiATZ rejects as a missing contract
            ' date.
            Case atzIAbfindung, atzIEntlohnung
                If IsDate(drperson.Item("VertragsDatum")) Then
                    bufATZVertragsDatum = drperson.Item("VertragsDatum")
                Else
                    bufATZVertragsDatum = Date.MinValue
                End If
            Case "I", "IDW"
                bufATZVertragsDatum = drperson.Item("VertragsDatum")
            ' Other codes default to 1900, before the 1980 limit, but plausiATZ checks the
            ' contract date only for the IDW codes.
            Case Else
                If IsDate(drperson.Item("VertragsDatum")) Then
                    bufATZVertragsDatum = drperson.Item("VertragsDatum")
                Else
                    bufATZVertragsDatum = CDate("01.01.1900")
                End If
        End Select

        bufATZJN = True

        ' A stored pension date takes precedence; otherwise RentenEintritt.getRentenEintrittsDatum
        ' derives it.
        If Not IsDBNull(drperson.Item("ATZRentenEintritt")) Then
            buf_atzRenteAb = drperson.Item("ATZRentenEintritt")
        Else
            buf_atzRenteAb = RentenEintritt.getRentenEintrittsDatum(buf_Altersrente_ab, buf_gebdat)
        End If


        ladeBufVarsATZ = atzRueckerstattungsBetrag

    End Function

End Module
