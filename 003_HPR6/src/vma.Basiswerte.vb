' Derives yearly date vectors and base amounts for up to eight benefit kinds (vector indices 0 to
' 7) and keeps them in the module's shared buf_ fields. fill_basiswerte reads start values and
' value kinds from one data row, then has evtl_update_indiv_kz turn each value kind into an EUR
' flag, then calls get_basiswert once per enabled benefit. get_basiswert reads those flags and the
' other start values, so the start values and flags must be in place before it runs.
' vektoren_aktualisieren fills the matching rows of buf_vdat through ergaenze_vekdatum.
' getBundesland resolves the federal state and initialises _modBundesland with it as a side
' effect.
Imports HPR6
Imports System.Data.SqlClient

Partial Module vma
    Private Sub vektoren_aktualisieren()
        ' Row 0 is also filled when the global anniversary flag is set for an active person or a
        ' temporary civil servant, even if they draw no old-age pension.
        If buf_AltersrenteJn = True _
            OrElse (GlobalVars.glob_Jubilaeum AndAlso (buf_sd_dv = "Aktive(r)" Or buf_sd_dv = "Beamte auf Zeit")) Then
            ergaenze_vekdatum(0)
        End If
        If buf_arhrentejn Then ergaenze_vekdatum(1)
        If buf_InvrenteJn Then ergaenze_vekdatum(2)
        If buf_irhrentejn Then ergaenze_vekdatum(3)
        If buf_hblrentejn Then ergaenze_vekdatum(4)
        If buf_SterbegeldJn Then ergaenze_vekdatum(5)
        If buf_ArSterbegeldJn Then ergaenze_vekdatum(6)
        If buf_IrSterbegeldJn Then ergaenze_vekdatum(7)
    End Sub

    ''' <summary>
    ''' Fills one row of buf_vdat with one date per column, a year apart, built from the dates
    ''' already in that row. The strings are expected as "dd.mm.yyyy", because the first six
    ''' characters are reused as day and month.
    ''' </summary>
    Private Sub ergaenze_vekdatum(tabidx As Integer)
        Dim idx As Integer
        Dim startidx As Integer
        Dim zs As Integer
        Dim ve As Integer

        ' If no column holds a date, idx ends one past UBound, and the guard below skips the row.
        For idx = 0 To UBound(buf_vdat, 2)
            If IsDate(buf_vdat(tabidx, idx)) Then
                startidx = idx
                Exit For
            End If
        Next idx

        ' Only a first date found before column 116 triggers filling. A first date at column 116
        ' or later leaves the row untouched.
        If idx < 116 Then
            'rückwärtssuchen
            For zs = startidx To 1 Step -1
                ' Backward fill keeps the day and month and subtracts one year per column.
                ' Example: column 3 holds "29.02.2024", so column 2 gets "29.02.2023", which is
                ' not a valid date and is replaced by "28.02.2023". Column 1 then becomes
                ' "28.02.2022".
                buf_vdat(tabidx, zs - 1) = Left(buf_vdat(tabidx, zs), 6) & Format(Year(buf_vdat(tabidx, zs)) - 1, "0000")
                If IsDate(buf_vdat(tabidx, zs - 1)) = False Then buf_vdat(tabidx, zs - 1) = "28.02." & Format(Year(buf_vdat(tabidx, zs)) - 1, "0000")
            Next
            'vorwärtssuchen
            For idx = 116 To 0 Step -1
                ' Looks for the last date at or below column 116. It always finds one, because
                ' startidx is below 116.
                If IsDate(buf_vdat(tabidx, idx)) Then
                    ve = idx
                    Exit For
                End If
            Next idx
            ' Forward fill overwrites every column after ve up to UBound with the previous year
            ' plus one, using the same 28.02 fallback.
            For zs = ve To UBound(buf_vdat, 2) - 1
                buf_vdat(tabidx, zs + 1) = Left(buf_vdat(tabidx, zs), 6) & Format(Year(buf_vdat(tabidx, zs)) + 1, "0000")
                If IsDate(buf_vdat(tabidx, zs + 1)) = False Then buf_vdat(tabidx, zs + 1) = "28.02." & Format(Year(buf_vdat(tabidx, zs)) + 1, "0000")
            Next
        End If
    End Sub

    ''' <summary>
    ''' With no row, the start and base values are reset to zero, but the EUR flags keep whatever
    ''' values they had before. mid is used only to look up a surviving-dependant value from the
    ''' cache.
    ''' </summary>
    Private Sub fill_basiswerte(ByVal drDyn As DataRow, ByVal mid As Long, leaveOpen As Boolean, cache As cache)
        If drDyn Is Nothing Then
            buf_arstartwert = 0
            buf_arhstartwert = 0
            buf_irstartwert = 0
            buf_irhstartwert = 0
            buf_sgstartwert = 0
            buf_hrstartwert = 0
            buf_arbasiswert = 0
            buf_ArSgBasiswert = 0
            buf_IrSgBasiswert = 0
        Else
            ' Active, former active and temporary civil servants under Beamtenversorgung get a
            ' start value of 0 here. This sends them into get_basiswert below.
            If (buf_sd_dv <> "Aktive(r)" AndAlso buf_sd_dv <> "ehem. Aktive(r)" AndAlso buf_sd_dv <> "Beamte auf Zeit") _
                OrElse Not buf_sd_versregel = "Beamtenversorgung" Then
                ' Prefixing "0" turns a DBNull or empty column into "0", and leaves the number
                ' unchanged once converted.
                buf_arstartwert = "0" & drDyn("ArWert")
            Else
                buf_arstartwert = 0
            End If
            If isBeamtenVersorgung Then
                buf_arhstartwert = 0
                buf_irhstartwert = 0
            Else
                buf_arhstartwert = "0" & drDyn("ArhWert")
                buf_irhstartwert = "0" & drDyn("IrhWert")
            End If

            buf_irstartwert = "0" & drDyn("IrWert")
            buf_sgstartwert = 0 & drDyn("StgWert")
            If isBeamtenVersorgung Then
                buf_ArhWertArt = ""
                buf_IrWertArt = drDyn("IrWertArt") & ""
                buf_IrhWertArt = ""
                buf_HrWertArt = drDyn("HrWertArt") & ""
                buf_StgWertArt = drDyn("StgWertArt") & ""
            Else
                buf_ArhWertArt = drDyn("ArhWertArt") & ""
                buf_IrWertArt = drDyn("IrWertArt") & ""
                buf_IrhWertArt = drDyn("IrhWertArt") & ""
                buf_HrWertArt = drDyn("HrWertArt") & ""
                buf_StgWertArt = drDyn("StgWertArt") & ""
            End If

            ' Any exception here leaves buf_hrGrundwert unchanged.
            Try
                If isBeamtenVersorgung Then
                    If drDyn("HrWert") Is System.DBNull.Value Then
                        ' Under Beamtenversorgung an empty HrWert column is replaced by the value
                        ' from rechengrundlagen.getSettetRG.
                        buf_hrGrundwert = CStr(0) & rechengrundlagen.getSettetRG("HrWert", "60")
                    Else
                        buf_hrGrundwert = 0 & drDyn("HrWert")
                    End If
                Else
                    buf_hrGrundwert = 0 & drDyn("HrWert")
                End If
            Catch ex As Exception

            End Try

            ' The Catch swallows a missing column. Fields assigned before the failing line keep
            ' their new values, and the rest keep their old ones.
            Try 'falls die Spalten nicht vorhanden sind
                If isBeamtenVersorgung Then
                    buf_ArStgWertArt = ""
                    buf_IrStgWertArt = ""
                    buf_ArSgstartwert = 0
                    buf_IrSgstartwert = 0
                Else
                    buf_ArStgWertArt = drDyn("ArStgWertArt") & ""
                    buf_IrStgWertArt = drDyn("IrStgWertArt") & ""
                    buf_ArSgstartwert = "0" & drDyn("ArStg") & ""
                    buf_IrSgstartwert = "0" & drDyn("IrStg") & ""
                End If
            Catch ex As Exception

            End Try

            ' Must run before the get_basiswert calls below, which read the EUR flags it sets.
            evtl_update_indiv_kz()
        End If

        ' buf_HrWertArtIsEUR was refreshed just above only when a row exists. Without a row, its
        ' earlier value decides the branch.
        If buf_sd_versregel = "Beamtenversorgung" Then
            If buf_HrWertArtIsEUR = True Then
                If drDyn Is Nothing Then
                    buf_hrstartwert = 0
                Else
                    buf_hrstartwert = 0 & drDyn("HrWert")
                End If
            Else

                ' The string is compared numerically. A null column gives "0", which is not
                ' greater than 0, so the value falls back to the cache lookup for mid.
                If Not drDyn Is Nothing AndAlso CStr("0") & drDyn("HrWert") > 0 Then
                    buf_hrstartwert = 0 & drDyn("HrWert")
                Else
                    buf_hrstartwert = cache.getHrWert(mid)
                End If
            End If
        Else
            If drDyn Is Nothing Then
                buf_hrstartwert = 0
            Else
                buf_hrstartwert = 0 & drDyn("HrWert")
            End If
        End If

        'Altersrente 
        'vektorart 0
        If buf_AltersrenteJn Then
            ' Civil servants under Beamtenversorgung, and anyone with a zero start value, go
            ' through get_basiswert. For the latter it returns buf_arstartwert, which is 0 again.
            ' Everyone else keeps the row's start value.
            If _
                buf_arstartwert = 0 Or ((buf_sd_dv = "Aktive(r)" _
                          Or buf_sd_dv = "ehem. Aktive(r)" _
                          Or buf_sd_dv = "Beamte auf Zeit") AndAlso buf_sd_versregel = "Beamtenversorgung") Then
                buf_arbasiswert = get_basiswert(buf_sd_versregel, 0, False, 0, 0, leaveOpen)
            Else
                buf_arbasiswert = buf_arstartwert
            End If
        Else
            buf_arbasiswert = 0
        End If
        'Altershinterbliebenenrente 
        'vektorart 1
        If buf_arhrentejn Then
            ' The Boolean EUR flag is passed into the String parameter indiv and turned back with
            ' CBool inside get_basiswert.
            buf_arhbasiswert = get_basiswert(buf_sd_versregel, 1, buf_arhWertArtIsEUR, buf_arhstartwert, buf_ArhWertArt, leaveOpen)
        Else
            buf_arhbasiswert = 0
        End If

        'Invalidenrente 
        'vektorart 2
        If buf_InvrenteJn Then
            buf_irbasiswert = get_basiswert(buf_sd_versregel, 2, buf_irWertArtIsEUR, buf_irstartwert, buf_IrWertArt, leaveOpen)
        Else
            ' The flag is set only after the zero base value is stored. So this pass still yields
            ' 0, and only later readers of buf_InvrenteJn see True.
            If buf_sd_dv = "Invalide" Then buf_InvrenteJn = True 'u.a. Fix für inkonsistente Datenbankinhalte (Kein Invaliditätstag angegeben, aber Status "Invalide")
            buf_irbasiswert = 0
        End If

        'Invaliditätshinterbliebenenrente 
        'vektorart 3
        If buf_irhrentejn Then
            buf_irhbasiswert = get_basiswert(buf_sd_versregel, 3, buf_irhWertArtIsEUR, buf_irhstartwert, buf_IrhWertArt, leaveOpen)
        Else
            buf_irhbasiswert = 0
        End If

        'Hinterbliebenenrente 
        'vektorart 4
        If buf_hblrentejn Then
            buf_hrbasiswert = get_basiswert(buf_sd_versregel, 4, buf_HrWertArtIsEUR, buf_hrstartwert, buf_HrWertArt, leaveOpen)
        Else
            buf_hrbasiswert = 0
        End If

        'Sterbegeld
        'vektorart 5
        If buf_SterbegeldJn Then
            buf_sgbasiswert = get_basiswert(buf_sd_versregel, 5, buf_StgWertArtIsEUR, buf_sgstartwert, buf_StgWertArt, leaveOpen)
        Else
            buf_sgbasiswert = 0
        End If
        If buf_ArSterbegeldJn Then
            ' Both special death-benefit variants use vector kind 5 with their own start values
            ' and flags.
            buf_ArSgBasiswert = get_basiswert(buf_sd_versregel, 5, buf_ArStgWertArtIsEUR, buf_ArSgstartwert, buf_ArStgWertArt, leaveOpen)
        Else
            buf_ArSgBasiswert = 0
        End If

        If buf_IrSterbegeldJn Then
            buf_IrSgBasiswert = get_basiswert(buf_sd_versregel, 5, buf_IrStgWertArtIsEUR, buf_IrSgstartwert, buf_IrStgWertArt, leaveOpen)
        Else
            buf_IrSgBasiswert = 0
        End If

    End Sub

    ''' <summary>
    ''' Computes one benefit's base amount as a Single. It is either a full amount or a percentage
    ''' (betrag) of another amount, depending on status, vector kind and value kind.
    ''' </summary>
    Private Function get_basiswert(ByVal versregel As String,
                                   ByVal vektorart As Integer,
                                   ByVal indiv As String,
                                   ByVal betrag As String,
                                   ByVal art As String,
                                   ByVal leaveOpen As Boolean) As Single

        get_basiswert = 0

        ' Any runtime error, for example a non-numeric betrag, ends at Exitpoint and yields 0.
        On Error GoTo Exitpoint
        If (buf_sd_dv = "Aktive(r)" _
            Or buf_sd_dv = "ehem. Aktive(r)" _
            Or buf_sd_dv = "Beamte auf Zeit") _
            AndAlso versregel = "Beamtenversorgung" Then

            ' Kind 0 gets the full fn_g_a amount, and kinds 1 to 5 get betrag percent of it.
            ' Example: fn_g_a returns 3000 and betrag is "55", so 3000 * 55 / 100 = 1650. Any
            ' other kind returns 0.
            Select Case vektorart
                Case 0
                    get_basiswert = fn_g_a("Beamtenversorgung", buf_besold_aus_laufbahn, leaveOpen)
                Case 1
                    get_basiswert = fn_g_a("Beamtenversorgung", buf_besold_aus_laufbahn, leaveOpen) * betrag / 100
                Case 2
                    get_basiswert = fn_g_a("Beamtenversorgung", buf_besold_aus_laufbahn, leaveOpen) * betrag / 100
                Case 3
                    get_basiswert = fn_g_a("Beamtenversorgung", buf_besold_aus_laufbahn, leaveOpen) * betrag / 100
                Case 4
                    get_basiswert = fn_g_a("Beamtenversorgung", buf_besold_aus_laufbahn, leaveOpen) * betrag / 100
                Case 5
                    get_basiswert = fn_g_a("Beamtenversorgung", buf_besold_aus_laufbahn, leaveOpen) * betrag / 100
            End Select
            Exit Function
        End If

        If vektorart = 0 Then
            get_basiswert = buf_arstartwert
        Else
            ' When indiv is True, betrag is already an amount and is returned unchanged.
            If CBool(indiv) Then
                get_basiswert = betrag
            Else
                Select Case vektorart
                    Case 3
                        If buf_irWertArtIsEUR Then
                            get_basiswert = buf_irstartwert * betrag / 100 'invaliditätshinterbliebrente	
                        Else
                            ' Here the invalidity value is a percentage of the old-age value.
                            ' Example: old-age 2000, invalidity 60, betrag 50 gives 2000 * 60 /
                            ' 100 * 50 / 100 = 600.
                            get_basiswert = buf_arstartwert * buf_irstartwert / 100 * betrag / 100 'invaliditätshinterbliebrente	
                        End If

                    Case 4, 5
                        If art = "EUR" Then
                            get_basiswert = betrag
                        Else
                            If buf_sd_dv = "Rentner(in)" _
                                Or buf_sd_dv = "Witwe(r)" _
                                Or buf_sd_dv = "Waise" _
                                Or buf_sd_dv = "Waise (lebensl. Zahlung)" _
                                Or buf_sd_dv = "Versorgungsempfänger" _
                                Or buf_sd_dv = "Invalide" Then
                                ' For people already drawing benefits, the dependants' share is
                                ' taken from the old-age value if they have an old-age pension,
                                ' otherwise from the invalidity value.
                                If buf_AltersrenteJn Then
                                    'Altersrente
                                    get_basiswert = buf_arstartwert * betrag / 100 'hinterbliebrente
                                Else
                                    'Invalidenrente
                                    get_basiswert = buf_irstartwert * betrag / 100 'hinterbliebrente
                                End If
                            Else
                                get_basiswert = buf_arstartwert * betrag / 100 'hinterbliebrente
                            End If
                        End If
                    ' Vector kinds 1 and 2 land here, as a percentage of the old-age start value
                    ' unless the kind is "EUR".
                    Case Else
                        If art = "EUR" Then
                            get_basiswert = betrag
                        Else
                            get_basiswert = buf_arstartwert * betrag / 100 'Sterbegeld
                        End If

                End Select
            End If
        End If
        Exit Function

Exitpoint:
        get_basiswert = 0
        Exit Function

    End Function

    ''' <summary>
    ''' Sets each enabled benefit's EUR flag from its value-kind text. Flags of disabled main
    ''' benefits keep their old values. The two special death-benefit flags are first reset to
    ''' False, so they are never stale.
    ''' </summary>
    Private Sub evtl_update_indiv_kz()
        If buf_arhrentejn Then
            If buf_ArhWertArt = "EUR" Then
                buf_arhWertArtIsEUR = True
            Else
                buf_arhWertArtIsEUR = False
            End If
        End If

        If buf_InvrenteJn Then
            If buf_IrWertArt = "EUR" Then
                buf_irWertArtIsEUR = True
            Else
                buf_irWertArtIsEUR = False
            End If
        End If

        If buf_irhrentejn Then
            If buf_IrhWertArt = "EUR" Then
                buf_irhWertArtIsEUR = True
            Else
                buf_irhWertArtIsEUR = False
            End If
        End If

        If buf_hblrentejn Then
            If buf_HrWertArt = "EUR" Then
                buf_HrWertArtIsEUR = True
            Else
                buf_HrWertArtIsEUR = False
            End If
        End If

        If buf_SterbegeldJn Then
            If buf_StgWertArt = "EUR" Then
                buf_StgWertArtIsEUR = True
            Else
                buf_StgWertArtIsEUR = False
            End If
        End If

        buf_ArStgWertArtIsEUR = False
        If buf_ArSterbegeldJn Then
            If buf_ArStgWertArt = "EUR" Then
                buf_ArStgWertArtIsEUR = True
            End If
        End If

        buf_IrStgWertArtIsEUR = False
        If buf_IrSterbegeldJn Then
            If buf_IrStgWertArt = "EUR" Then
                buf_IrStgWertArtIsEUR = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes Bundesland from the first row of the "mandant" table. The rechengrundlagen value is
    ''' used when there is no dataset, no table, no rows or an empty field.
    ''' </summary>
    Friend Function getBundesland(ByVal mdsPersonen As clsMultiDS, ByVal stichtag As Date) As String
        If mdsPersonen Is Nothing Then
            getBundesland = rechengrundlagen.getDrRGa("BundesLand", "Bund") & ""
        ElseIf mdsPersonen.DataTable("mandant") Is Nothing OrElse mdsPersonen.DataTable("mandant").Rows.Count = 0 Then
            getBundesland = rechengrundlagen.getDrRGa("BundesLand", "Bund") & ""
        Else
            Dim drx As DataRow = mdsPersonen.DataTable("mandant").Rows(0)

            If "" & drx("Bundesland") = "" Then
                getBundesland = rechengrundlagen.getDrRGa("BundesLand", "Bund") & ""
            Else
                getBundesland = drx("Bundesland")
            End If
        End If

        ' The result passes through HPRSettings.korrigiereSachsen, and _modBundesland is
        ' initialised with it for stichtag on every call.
        getBundesland = HPRSettings.korrigiereSachsen(getBundesland)
        _modBundesland.init(getBundesland, stichtag)
    End Function

End Module
