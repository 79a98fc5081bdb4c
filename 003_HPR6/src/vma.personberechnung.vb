' Prepares one person's buffered benefit data for a valuation and writes the results into a table
' with one row per age. vektoren_angleichen keeps the 117-entry yearly rows buf_vek/buf_vdat
' (indices 0 to 7, one per benefit type) consistent, using build_grundvek to generate a default
' row from the commitment date and the birth year. The plausi functions check the buffered person
' fields and leave a message in buf_sd_fehler on the first failure, and the init routines derive
' the has flags and hasVorsorgeBerechnung from the global switches and the person's status.
' schreibePersTW fills or reuses one DataRow per age and hands each to tw2Datarow, which reads
' hasBeih, hasATZ and hasJubi, so those flags need to be set before rows are written. All routines
' share module-level buffers rather than passing data through parameters.
Partial Module vma

    Private Sub vektoren_angleichen()

        Dim x As Integer

        ' Row 0 is rebuilt when old-age pension or the anniversary switch is on and the row either
        ' has no first date or has no entry above zero among its 117 values.
        If buf_AltersrenteJn = True Or glob_Jubilaeum = True Then
            If Trim(buf_vdat(0, 0)) = "" Then
                build_grundvek(0)
            Else
                ' hvekok turns 1 at the first positive entry; if it stays 0, the row has dates but
                ' no weight and is regenerated.
                Dim hvekok As Single = 0
                For x = 0 To 116
                    If buf_vek(0, x) > 0 Then
                        hvekok = 1
                        Exit For
                    End If
                Next
                If hvekok = 0 Then
                    build_grundvek(0)
                End If
            End If
        End If
        ' For rows 1 to 7, a default row is generated only when that benefit is valued in EUR and
        ' has no first date yet; benefits not valued in EUR are filled by copying in the loop
        ' below instead.
        If buf_arhrentejn = True Then
            If buf_arhWertArtIsEUR = True Then
                If Trim(buf_vdat(1, 0)) = "" Then
                    build_grundvek(1)
                End If
            End If
        End If
        If buf_InvrenteJn = True Then
            If buf_irWertArtIsEUR = True Then
                If Trim(buf_vdat(2, 0)) = "" Then
                    build_grundvek(2)
                End If
            End If
        End If
        If buf_irhrentejn = True Then
            If buf_irhWertArtIsEUR = True Then
                If Trim(buf_vdat(3, 0)) = "" Then
                    build_grundvek(3)
                End If
            End If
        End If
        If buf_hblrentejn = True Then
            If buf_HrWertArtIsEUR = True Then
                If Trim(buf_vdat(4, 0)) = "" Then
                    build_grundvek(4)
                End If
            End If
        End If
        If buf_SterbegeldJn = True Then
            If buf_StgWertArtIsEUR = True Then
                If Trim(buf_vdat(5, 0)) = "" Then
                    build_grundvek(5)
                End If
            End If
        End If
        If buf_ArSterbegeldJn = True Then
            If buf_ArStgWertArtIsEUR = True Then
                If Trim(buf_vdat(6, 0)) = "" Then
                    build_grundvek(6)
                End If
            End If
        End If
        If buf_IrSterbegeldJn = True Then
            If buf_IrStgWertArtIsEUR = True Then
                If Trim(buf_vdat(7, 0)) = "" Then
                    build_grundvek(7)
                End If
            End If
        End If
        ' Row 0 is cleared before it is copied within the same iteration, so a cleared row 0
        ' passes zeros and empty dates on to every row copied from it.
        For x = 0 To 116
            ' Row 0 survives without old-age pension only when the anniversary switch is on and
            ' the person is "Aktive(r)" or "Beamte auf Zeit".
            If buf_AltersrenteJn = False And ((glob_Jubilaeum = True And (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit")) = False) Then
                buf_vek(0, x) = 0
                buf_vdat(0, x) = ""
            End If
            If buf_arhrentejn = True Then
                If buf_arhWertArtIsEUR = False Then
                    buf_vek(1, x) = buf_vek(0, x)
                    buf_vdat(1, x) = buf_vdat(0, x)
                End If
            End If
            If buf_InvrenteJn = True Then
                If buf_irWertArtIsEUR = False Then
                    buf_vek(2, x) = buf_vek(0, x)
                    buf_vdat(2, x) = buf_vdat(0, x)
                End If
            End If
            If buf_irhrentejn = True Then
                If buf_irhWertArtIsEUR = False Then
                    ' Row 3 copies row 2, not row 0; row 2 was already written earlier in this
                    ' iteration, so a row 2 copied from row 0 carries through to row 3.
                    buf_vek(3, x) = buf_vek(2, x)
                    buf_vdat(3, x) = buf_vdat(2, x)
                End If
            End If
            If buf_hblrentejn = True Then
                If buf_HrWertArtIsEUR = False Then
                    buf_vek(4, x) = buf_vek(0, x)
                    buf_vdat(4, x) = buf_vdat(0, x)
                End If
            End If
            If buf_SterbegeldJn = True Then
                If buf_StgWertArtIsEUR = False Then
                    buf_vek(5, x) = buf_vek(0, x)
                    buf_vdat(5, x) = buf_vdat(0, x)
                End If
            End If
            ' Under Beamtenversorgung rows 6 and 7 are never copied here and keep their existing
            ' contents.
            If Not isBeamtenVersorgung Then
                If buf_ArSterbegeldJn = True Then
                    If buf_ArStgWertArtIsEUR = False Then
                        buf_vek(6, x) = buf_vek(0, x)
                        buf_vdat(6, x) = buf_vdat(0, x)
                    End If
                End If
                If buf_IrSterbegeldJn = True Then
                    If buf_IrStgWertArtIsEUR = False Then
                        buf_vek(7, x) = buf_vek(0, x)
                        buf_vdat(7, x) = buf_vdat(0, x)
                    End If
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Builds row idx for 117 years starting at the birth year, using the first six characters of
    ''' the commitment date as day and month. When that day does not exist in the year, for example
    ''' 29.02. in a non-leap year, 28.02. is used. Weights are 100 from the entry year on and 0
    ''' before it. Example: born 1960, entry 15.05.1985, commitment 01.07.1990: x=24 gives
    ''' 01.07.1984, before entry in another year, so 0; x=25 gives 01.07.1985, so 100. Nothing is
    ''' written if the commitment date is invalid.
    ''' </summary>
    Private Sub build_grundvek(ByVal idx As Integer)

        Dim x As Integer

        If IsDate(buf_sd_zusdat) Then
            Dim dabtemp As Date = buf_eintritt
            For x = 0 To 116
                buf_vdat(idx, x) = Left(buf_sd_zusdat, 6) & Format(Year(buf_gebdat) + x, "0000")
                If Not IsDate(buf_vdat(idx, x)) Then
                    buf_vdat(idx, x) = "28.02." & Format(Year(buf_gebdat) + x, "0000")
                End If
                ' A date before entry but in the entry year still gets 100; with commitment date
                ' 01.03. and entry 15.05.1985, 01.03.1985 gets 100.
                If buf_vdat(idx, x) < dabtemp Then
                    If Year(buf_vdat(idx, x)) = Year(dabtemp) Then
                        buf_vek(idx, x) = 100
                    Else
                        buf_vek(idx, x) = 0
                    End If
                Else
                    buf_vek(idx, x) = 100
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the first of crediting start, entry and commitment date that is present, converting
    ''' that string to Date; the commitment date is used only if it is a valid date, and Nothing is
    ''' returned when none applies.
    ''' </summary>
    Friend Function fn_anrbeg(ByVal anrbeg As String, ByVal eintritt As String, ByVal zusdat As String) As Date
        If anrbeg.Trim.Length > 0 Then
            fn_anrbeg = anrbeg
        ElseIf eintritt.Trim.Length > 0 Then
            fn_anrbeg = eintritt
        ElseIf IsDate(zusdat) Then
            fn_anrbeg = zusdat
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns False at the first failed check with buf_sd_fehler set, and True only after all
    ''' checks pass.
    ''' </summary>
    Private Function plausi_bufvars_Vorsorge(drErg As DataRow, drErg2 As DataRow) As Boolean

        plausi_bufvars_Vorsorge = False

        If buf_sd_dv = "ehem. Aktive(r)" Then
            If Not IsDate(buf_sd_abgdat) Then
                buf_sd_fehler = "Austrittsdatum ist ungültig."
                Exit Function
            ElseIf DateDiff("d", buf_sd_abgdat, buf_eintritt) > 0 Then
                buf_sd_fehler = "Abgangsdatum darf nicht kleiner als Firmeneintritt sein!"
                Exit Function
            End If
        End If
        ' For active, former active and temporary civil servants, entry and commitment dates must
        ' be valid dates. Under Beamtenversorgung, the crediting start year must be at least birth
        ' year plus 12: born 1970, 1981 fails and 1982 passes.
        If buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "ehem. Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit" Then
            If Not IsDate(buf_eintritt) Then
                buf_sd_fehler = "Zugangsdatum ist ungültig."
                Exit Function
            ElseIf Not IsDate(buf_sd_zusdat) Then
                buf_sd_fehler = "Zusagedatum ist ungültig."
                Exit Function
            ElseIf Not IsDate(buf_eintritt) Then
                buf_sd_fehler = "Eintrittsdatum fehlt/ist ungültig."
                Exit Function
            Else
                If isBeamtenVersorgung Then
                    If IsDate(buf_anrbeg) Then
                        If CDate(buf_anrbeg).Year < buf_gebdat.Year + 12 Then
                            buf_sd_fehler = "Anrechnungsbeginn ungültig."
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If
        If buf_AltersrenteJn = True Then
            If buf_InvrenteJn = True Then
                ' A disability pension end of 0 skips this check; otherwise it must equal the
                ' old-age pension start.
                If buf_Invrente_bis <> 0 Then
                    If buf_Altersrente_ab <> buf_Invrente_bis Then
                        buf_sd_fehler = "Altersrente ab und Invalidenrente bis müssen übereinstimmen."
                        Exit Function
                    End If
                End If
            End If
        End If

        plausi_bufvars_Vorsorge = True

    End Function

    ''' <summary>
    ''' Returns the ATZ check's result only when hasATZ is set; without ATZ, or if the check throws,
    ''' it returns True.
    ''' </summary>
    Private Function plausi_bufvars_ATZ() As Boolean
        Try
            If hasATZ Then Return ATZ.plausiATZ()
        Catch ex As Exception
            'kann keine Nachricht anzeigen: falsche Reihenfolge durch Aufruf in print_kopfdaten
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Sets hasVorsorgeBerechnung. The first matching branch wins: ATZ-only or anniversary-only
    ''' runs give False, then Beamtenversorgung gives True, then CSC PUC valuation of a non-active
    ''' person gives False. After that, pensioners and survivors give True, and everyone else gives
    ''' True only if any of the eight benefit flags is set.
    ''' </summary>
    Private Sub initHasVorsorge()

        If isInterimATZ Then hasVorsorgeBerechnung = False
        If glob_NurAtz Or glob_NurJubi Then
            hasVorsorgeBerechnung = False
        ElseIf buf_sd_versregel = "Beamtenversorgung" Then
            hasVorsorgeBerechnung = True
        ElseIf (rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage) AndAlso buf_sd_dv <> "Aktive(r)" Then
            hasVorsorgeBerechnung = False
        Else
            Select Case buf_sd_dv
                Case "Rentner(in)"
                    hasVorsorgeBerechnung = True
                Case "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)"
                    ' For survivors under BRIVOFENVersion, the surviving dependant pension flag is
                    ' switched on as a side effect.
                    If BRIVOFENVersion Then buf_hblrentejn = True
                    hasVorsorgeBerechnung = True
                Case Else
                    hasVorsorgeBerechnung = buf_AltersrenteJn Or buf_InvrenteJn Or buf_hblrentejn Or buf_SterbegeldJn Or buf_arhrentejn Or buf_irhrentejn Or buf_ArSterbegeldJn Or buf_IrSterbegeldJn
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Sets hasBeih, which is False for CSC PUC valuation of non-active persons and otherwise
    ''' requires both the global switch and the person's flag; the function's own return value is
    ''' not assigned.
    ''' </summary>
    Private Function initHasBeih() As Boolean

        If (rgPUCBewertung = PUC.CSCEintritt Or rgPUCBewertung = PUC.CSCZusage) AndAlso buf_sd_dv <> "Aktive(r)" Then

            hasBeih = False
        Else

            hasBeih = glob_beih And buf_bhlf_versjn

        End If

    End Function

    ''' <summary>
    ''' Sets hasATZ only when the global ATZ switch and the person's ATZ flag are on and neither CSC
    ''' PUC method is used; the return value stays False.
    ''' </summary>
    Private Function initHasATZ() As Boolean

        initHasATZ = False

        If glob_atz AndAlso bufATZJN AndAlso rgPUCBewertung <> PUC.CSCEintritt AndAlso rgPUCBewertung <> PUC.CSCZusage Then

            hasATZ = True
        Else
            hasATZ = False

        End If

    End Function
    ''' <summary>
    ''' Sets hasJubi from the global anniversary switch for "Aktive(r)" and "Beamte auf Zeit",
    ''' otherwise False; the return value stays False.
    ''' </summary>
    Private Function initHasJubi() As Boolean

        initHasJubi = False

        Select Case buf_sd_dv
            Case "Aktive(r)", "Beamte auf Zeit"
                hasJubi = glob_Jubilaeum
            Case Else
                hasJubi = False
        End Select

    End Function

    ''' <summary>
    ''' Writes one age row from column i of buf_tw. Buffer rows map to columns: 1 twg, 2 bwg, 3 bwa,
    ''' 4 bwah, 5 bwi, 6 bwih, 7 bwh, 8 bwsg, 9 to 11 allowance, 12 to 15 ATZ, 16 twj, 18 twg2, 19
    ''' bwg2. With On Error Resume Next, a failing assignment, such as one to a column the table
    ''' lacks, is skipped and the remaining ones still run.
    ''' </summary>
    Private Sub tw2Datarow(ByVal dr As DataRow, buf_tw(,) As Double, i As Integer)

        On Error Resume Next

        Select Case buf_sd_dv
            Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                ' With old-age start 65, ages up to 64 are marked isanw True and ages from 65 on
                ' False.
                If buf_Altersrente_ab <= i Then dr("isanw") = False Else dr("isanw") = True
            Case Else
                dr("isanw") = False
        End Select

        ' An error status blanks every result column the active switches provide, so no partial
        ' figures remain from an earlier run.
        If buf_sd_status = "Fehler" Then
            dr("Rechenzins2") = DBNull.Value
            dr("twg2") = DBNull.Value
            dr("bwg2") = DBNull.Value
            dr("twg") = DBNull.Value
            dr("bwg") = DBNull.Value
            dr("bwa") = DBNull.Value
            If Not isBeamtenVersorgung Then
                dr("bwah") = DBNull.Value
                dr("bwih") = DBNull.Value
            End If
            dr("bwi") = DBNull.Value
            dr("bwh") = DBNull.Value
            dr("bwsg") = DBNull.Value
            If glob_beih Then
                dr("bht") = DBNull.Value
                dr("bhv") = DBNull.Value
                dr("bhh") = DBNull.Value
            End If
            If glob_atz Then
                dr("atz") = DBNull.Value
                dr("atzerfrckstd") = DBNull.Value
                dr("atzaufstck") = DBNull.Value
                dr("atzeinmalaufw") = DBNull.Value
            End If
            If glob_Jubilaeum Then dr("twj") = DBNull.Value
            dr("bwg2") = DBNull.Value
            dr("twg2") = DBNull.Value

        Else

            If Not (glob_NurAtz Or glob_NurJubi) Then
                ' twg is written with CLng, so zero stays 0, while the other values go through
                ' ClngOrNull and zero becomes DBNull.
                dr("twg") = CLng(buf_tw(1, i))
                dr("bwg") = ClngOrNull(buf_tw(2, i))
                dr("bwa") = ClngOrNull(buf_tw(3, i))
                dr("bwi") = ClngOrNull(buf_tw(5, i))
                dr("bwh") = ClngOrNull(buf_tw(7, i))
                dr("bwsg") = ClngOrNull(buf_tw(8, i))
                If Not isBeamtenVersorgung Then
                    dr("bwah") = ClngOrNull(buf_tw(4, i))
                    dr("bwih") = ClngOrNull(buf_tw(6, i))
                End If
            End If

            If hasBeih Then
                dr("bht") = ClngOrNull(buf_tw(9, i))
                dr("bhv") = ClngOrNull(buf_tw(10, i))
                dr("bhh") = ClngOrNull(buf_tw(11, i))
            Else
                If glob_beih Then
                    dr("bht") = DBNull.Value
                    dr("bhv") = DBNull.Value
                    dr("bhh") = DBNull.Value
                End If
            End If
            If hasATZ Then
                dr("atz") = ClngOrNull(buf_tw(12, i))
                dr("atzerfrckstd") = ClngOrNull(buf_tw(13, i))
                dr("atzaufstck") = ClngOrNull(buf_tw(14, i))
                dr("atzeinmalaufw") = ClngOrNull(buf_tw(15, i))
            Else
                If glob_atz Then
                    dr("atz") = DBNull.Value
                    dr("atzerfrckstd") = DBNull.Value
                    dr("atzaufstck") = DBNull.Value
                    dr("atzeinmalaufw") = DBNull.Value
                End If
            End If

            If hasJubi Then
                dr("twj") = ClngOrNull(buf_tw(16, i))
            Else
                dr("twj") = DBNull.Value
            End If


            ' The second interest rate is taken per age from zins7Vektor when it has an entry for
            ' i, otherwise buf_Zins2. It is used only when buf_Zins2 is numeric; otherwise the
            ' rate and both dependent values are blanked.
            If glob_7jahreZins Then

                If IsNumeric(buf_Zins2) Then
                    If zins7Vektor.ContainsKey(i) Then
                        dr("Rechenzins2") = zins7Vektor(i)
                    Else
                        dr("Rechenzins2") = buf_Zins2
                    End If

                    dr("bwg2") = ClngOrNull(buf_tw(19, i))
                    dr("twg2") = ClngOrNull(buf_tw(18, i))
                Else
                    dr("Rechenzins2") = DBNull.Value
                    dr("bwg2") = DBNull.Value
                    dr("twg2") = DBNull.Value
                End If
            End If

            ' Rechenzins is first set to DBNull and filled only when exactly one dtZinsvektor row
            ' matches the year of the row's Stichtag. The Stichtag must also not be before
            ' rgBerechnungsStichTag, and for "Waise" the age must not exceed endWaisen.
            If glob_zinsvektor Then
                dr("Rechenzins") = DBNull.Value
                If Not (buf_sd_dv = "Waise" And i > endWaisen) Then
                    If Not isRechtEStG And useZinsvektor Then
                        If CDate(dr("Stichtag")) >= rgBerechnungsStichTag Then
                            Dim dv As DataView = dtZinsvektor.DefaultView
                            ' The filter stays on the table's DefaultView after this call.
                            dv.RowFilter = "Jahr=" & CDate(dr("Stichtag")).Year
                            If dv.Count = 1 Then
                                dr("Rechenzins") = dv(0)("wert")
                            End If
                        End If
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Zero maps to DBNull; other values are rounded by CLng, which rounds halves to even, so 2.5
    ''' gives 2 and 3.5 gives 4.
    ''' </summary>
    Private Function ClngOrNull(value As Double) As Object
        If value = 0 Then Return DBNull.Value
        Return CLng(value)
    End Function


    ''' <summary>
    ''' Unless interim ATZ applies, marks the row as ATZ, switches off allowance and the pension
    ''' benefit flags, and sets the pension rule to "Dynamik".
    ''' </summary>
    Private Sub ATZOhneVorsorge(ByRef dr As DataRow)
        If Not isInterimATZ Then
            dr("ATZJN") = True
            buf_bhlf_versjn = False
            buf_AltersrenteJn = False
            buf_arhrentejn = False
            buf_InvrenteJn = False
            buf_irhrentejn = False
            buf_hblrentejn = False
            buf_SterbegeldJn = False
            buf_ar_nur_als_aktiver = False
            buf_sd_versregel = "Dynamik"
        End If
    End Sub
    ''' <summary>
    ''' Sets the buffers for a run without pension provision: the rule becomes "Dynamik", the
    ''' financing start is recalculated and all 117 entries of buf_ktab are set to -1. The old rule
    ''' is kept only to choose where the commitment date comes from.
    ''' </summary>
    Private Sub jubiOhneVorsorge(ByRef drPerson As DataRow, drMandant As DataRow)
        Dim versregelAlt As String = buf_sd_versregel
        buf_sd_versregel = "Dynamik"
        buf_FBegGrundlage = getFBegGrundlage(drPerson, drMandant)
        buf_FBegAlter = CInt(rgFBeginn)
        buf_kuerzungsfaktor = 0
        buf_kuerzErrechnen = True
        For x As Integer = 0 To 116
            buf_ktab(x) = -1
        Next

        If glob_NurAtz Then
            ' This runs before the benefit flags are cleared below, so vektoren_angleichen still
            ' sees the flags as they were.
            vektoren_angleichen()
        End If
        buf_eintritt = drPerson("DatumErstZugang") & ""
        bufjubiAb = drPerson("JubiStart") & ""   'seit 19.06.2019

        ' Under Beamtenversorgung a missing commitment date falls back to the first entry date;
        ' otherwise DBNull concatenated with "" yields an empty string.
        If versregelAlt = "Beamtenversorgung" Then
            If Not IsDBNull(drPerson("DatumZusage")) Then
                buf_sd_zusdat = drPerson("DatumZusage")
            Else
                buf_sd_zusdat = drPerson("DatumErstZugang")
            End If
        Else
            buf_sd_zusdat = drPerson("DatumZusage") & ""
        End If

        If Not isInterimATZ Then
            buf_bhlf_versjn = False
            buf_AltersrenteJn = False
            buf_arhrentejn = False
            buf_InvrenteJn = False
            buf_irhrentejn = False
            buf_hblrentejn = False
            buf_SterbegeldJn = False
            buf_ArSterbegeldJn = False
            buf_IrSterbegeldJn = False
        End If

    End Sub
    ''' <summary>
    ''' Writes ages 0 to 115 into dtTW. An empty table gets 116 new rows. Otherwise row i is reused,
    ''' and a new row is appended when i equals the current row count. Rows beyond index 115 are
    ''' left untouched.
    ''' </summary>
    Private Sub schreibePersTW(dtTW As DataTable, persId As Long, buf_tw(,) As Double, xo As Integer)
        Dim dr As DataRow

        If dtTW.Rows.Count = 0 Then
            For i = 0 To 115
                dr = dtTW.NewRow
                dr("PersId") = persId
                dr("AlterAmST") = i
                dr("stichtag") = buf_tws(i)
                If buf_tw IsNot Nothing Then dr("dezalter") = buf_tw(0, i)
                tw2Datarow(dr, buf_tw, i)
                dtTW.Rows.Add(dr)
            Next
        Else
            For i = 0 To 115
                If i = dtTW.Rows.Count Then
                    dr = dtTW.NewRow
                    dtTW.Rows.Add(dr)
                Else
                    dr = dtTW.Rows(i)
                End If
                dr("PersId") = persId
                dr("AlterAmST") = i
                dr("stichtag") = buf_tws(i)
                If buf_tw IsNot Nothing Then dr("dezalter") = buf_tw(0, i)
                ' pfaktor is cleared only on reused rows; new rows start without a value anyway.
                If glob_prognose Then dr("pfaktor") = DBNull.Value
                tw2Datarow(dr, buf_tw, i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Ends a calculation: closes open resources and replaces d, a, qx and QY with fresh instances.
    ''' It then drops the ATZ tables, resets the valuation method and forces a garbage collection.
    ''' </summary>
    Friend Sub closeBerechnung()
        If TORLALINVersion Then
            closeDIHKberechnung()
        End If
        closeFLuk()
        closeMe()
        berechenePersonOnScreen = False
        d = New DD : a = New aa : qx = New WW : QY = New WW
        ATZ.bwl = Nothing
        ATZ.bwe = Nothing
        rechengrundlagen.resetBewertungsverfahren()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Priority: present-value method gives "Zusage", EStG gives zhEStG. Otherwise the default is
    ''' replaced by the client's finbeg when not null, and that in turn by the person's FinBeg when
    ''' it is neither null nor empty, so the person's setting wins.
    ''' </summary>
    Private Function getFBegGrundlage(drPerson As DataRow, drMandant As DataRow) As String

        If isBarwertVerfahren Then
            getFBegGrundlage = "Zusage"
        ElseIf isRechtEStG Then
            getFBegGrundlage = zhEStG
        Else
            getFBegGrundlage = rgFBeginnGrundlage
            If drMandant("finbeg") IsNot DBNull.Value Then getFBegGrundlage = drMandant("finbeg")
            If drPerson IsNot Nothing Then
                If (Not IsDBNull(drPerson("FinBeg"))) AndAlso (Not "" & drPerson("FinBeg") = "") Then getFBegGrundlage = drPerson("FinBeg")
            End If
        End If

    End Function




End Module
