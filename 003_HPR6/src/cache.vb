''' <summary>
''' Caches valuation parameters for each client id (mid). Each value sits in its own Collection
''' under a key made of a prefix and the id. A getter first checks its collection; on a miss it
''' reads the client's single mandant row through getMandantRow, which is cached too. If that field
''' is empty it asks rechengrundlagen.getRG, then stores the result and returns it. The interest
''' getters check the shared vmb.isRechtEStG flag before the cache and return Collections with
''' "zins" and "herkunft" entries. The OhneBerechnung wrappers set that flag from the client's
''' template and swap in a temporary collection, so their results are not kept.
''' </summary>
Public Class cache
    ''' <summary>
    ''' No method here removes an entry, so once a key is stored, later calls for that client get
    ''' the same value.
    ''' </summary>
    Private colBilMon As New Collection
    Private colVorsorgeZins As New Collection
    Private colZinsgrundlage As New Collection
    ''' <summary>
    ''' Friend, and getJahresZinsFussOhneBerechnung replaces it temporarily; anything stored while
    ''' it is swapped out is lost when the previous collection is put back.
    ''' </summary>
    Friend colJahresZins As New Collection
    Private colVorlageMandant As New Collection
    Private colAnrechnungSVProzent As New Collection
    ''' <summary>
    ''' May be Nothing; getRenteAbMandant then builds a throwaway collection for the one call.
    ''' </summary>
    Friend colRenteAb As New Collection
    Private colAnzahlRenten As New Collection
    Private colWRenteBis As New Collection
    Private colHrWert As New Collection

    ''' <summary>
    ''' Keys are "m" or "w" plus the retirement age only. Later calls for the same age reuse the
    ''' first values found, whatever table or defBT they pass.
    ''' </summary>
    Private colBeihilfeWerte As New Collection
    Private colBundesland As New Collection

    ''' <summary>
    ''' Set as a side effect by the interest getters only on paths that compute a value. A cached
    ''' hit leaves it as the last computing call set it.
    ''' </summary>
    Friend ergZinsGrundlage As String

    ''' <summary>
    ''' Can hold Nothing for an id without a mandant row, so that id is not queried again.
    ''' </summary>
    Private colMandantRow As New Collection
    ''' <summary>
    ''' Empty means not yet loaded; getCachedAktVorlage queries again while getAktVorlage keeps
    ''' returning an empty string.
    ''' </summary>
    Private rgBewertungsverfahren As String = ""
    Private drMandant As DataRow

    ''' <summary>
    ''' Fills the global buffers buf_bhlf_tarif_Vers (insured person) and buf_bhlf_tarif_EP
    ''' (partner). It returns False only for an unknown sex value, after showing a message.
    ''' </summary>
    Friend Function fillBeihilfeWerteBuffer(beihilfeTabelle As String, Altersrente_ab As Single, geschlechtVers As String, defBT As beihilfeTarif) As Boolean
        ' With beihilfe switched off, both buffers are zeroed and nothing is cached.
        if not glob_beih then
            buf_bhlf_tarif_Vers = 0
            buf_bhlf_tarif_EP = 0
            return true
        End If

        Dim bt As beihilfeTarif
        dim row As datarow
        Dim tab as DataTable
        dim tarifmaennlich As Single
        dim tarifweiblich As Single

        if not colBeihilfeWerte.Contains("m" & Altersrente_ab) then

            ' A caller-supplied tariff replaces the lookup through beihilfe.getBeihilfeTarif.
            if defBT Is Nothing Then
                bt = beihilfe.getBeihilfeTarif(-1, beihilfeTabelle, sysparFNC.getSysPar("BeihAllgemein", False), sysparFNC.getSysPar("BeihAlternativ", False))
            Else
                bt = defBT
            End If

            ' These three outcomes return before anything is cached, so the tariff is fetched
            ' again on the next call. With isAlternativ, the insured gets IrM and the partner IrW
            ' whatever the sex, while isAllgemein gives IrM to both.
            If bt Is Nothing Then
                buf_bhlf_tarif_Vers = 0
                buf_bhlf_tarif_EP = 0
                Return True
            elseif bt.isAllgemein Then
                buf_bhlf_tarif_Vers = bt.IrM
                buf_bhlf_tarif_EP = bt.IrM
                Return True
            elseif bt.isAlternativ Then
                buf_bhlf_tarif_Vers = bt.IrM
                buf_bhlf_tarif_EP = bt.IrW
                Return True
            End If

            tab = bt.werte

            ' Walks the rows in table order, carrying forward the last positive male and female
            ' tariff. It stops at the first row whose age reaches Altersrente_ab once both are
            ' nonzero. Example, age 62 with rows (60, m 1.2, w 0), (63, m 0, w 1.1): row 60 sets m
            ' to 1.2; row 63 sets w to 1.1, and 63 ≥ 62 ends the loop. If no row qualifies, the
            ' last positive values, or 0, remain.
            For Each row In tab.Rows()
                ' Prepending "0" turns a DBNull or empty cell into a string that converts to zero,
                ' so the comparison does not fail on blank tariffs.
                If "0" & row("tarif_m") > 0 Then
                    tarifmaennlich = row("tarif_m")
                End If
                If "0" & row("tarif_w") > 0 Then
                    tarifweiblich = row("tarif_w")
                End If
                If "0" & row("RentenEintrittsAlter") >= Altersrente_ab And tarifmaennlich > 0 And tarifweiblich > 0 Then
                    Exit For
                End If
            Next

            ' The Contains check on the "m" key above is what keeps these Adds from hitting a
            ' duplicate key.
            colBeihilfeWerte.Add(tarifmaennlich, "m" & Altersrente_ab)
            colBeihilfeWerte.Add(tarifweiblich, "w" & Altersrente_ab)

        End If

        ' The insured person gets the tariff of their own sex and the partner the other one. For
        ' an unknown value the buffers keep whatever they held before.
        Select Case geschlechtVers.Trim.ToLower
            Case "m", "0", "männlich"
                buf_bhlf_tarif_Vers = colBeihilfeWerte("m" & Altersrente_ab)
                buf_bhlf_tarif_EP = colBeihilfeWerte("w" & Altersrente_ab)
            Case "w", "1", "weiblich"
                buf_bhlf_tarif_Vers = colBeihilfeWerte("w" & Altersrente_ab)
                buf_bhlf_tarif_EP = colBeihilfeWerte("m" & Altersrente_ab)
            Case else
                MsgBox("Fehler in Zeile 595: Geschlechtsmerkmal unbekannt:'" & geschlechtVers & "'", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                return false
        end select

        Return True
    End Function

    ''' <summary>
    ''' The EStG flag short-circuits without caching. Otherwise the client's own ZinsGrundLage wins
    ''' over getRG. The passed cache, not Me, is handed to getRG.
    ''' </summary>
    Friend Function getZinsGrundlage(mid As Long, cache As cache) As String

        If vmb.isRechtEStG Then
            Return "EStG"
        End If

        If Not colZinsgrundlage.Contains("i" & mid) Then
            Dim RechnungsZinsVers As Single = 0
            Dim ZinsGrundlage As String
            Dim rggrundlage As String
            Dim drMandant As DataRow

            drMandant = getMandantRow(mid)
            ' Needs mid to have a mandant row, because drMandant is indexed without a Nothing
            ' check.
            rggrundlage = drMandant("ZinsGrundLage") & ""

            If rggrundlage.Length > 0 Then
                ZinsGrundlage = rggrundlage
            Else
                ZinsGrundlage = rechengrundlagen.getRG("ZinsGrundlage", "EStG", mid, cache)
            End If

            colZinsgrundlage.Add(ZinsGrundlage, "i" & mid)

        End If

        Return colZinsgrundlage("i" & mid)
    End Function

    ''' <summary>
    ''' Computes the pension interest rate for mid outside the shared cache, with the EStG flag
    ''' taken from the client's template.
    ''' </summary>
    Friend Function getVorsorgeZinsFussOhneBerechnung(mid As Long, zinsPerson As Single, art As String, vonPerson As Boolean) As Collection
        Dim savedVorsorgeZins As Collection = colVorsorgeZins
        Try
            ' A fresh collection keeps this result out of the shared cache, and Finally puts
            ' the previous colVorsorgeZins back. The isRechtEStG flag set here stays set after return.
            colVorsorgeZins = New Collection()

            'Hier kein Fehler, da fussberechnung ausserhalb der MA-Logik ausgeführt wird
            If getAktVorlageMandant(mid).StartsWith("EStG") Then
                vmb.isRechtEStG = True
            Else
                vmb.isRechtEStG = False
            End If

            getVorsorgeZinsFussOhneBerechnung = getVorsorgeZinsFuss(mid, zinsPerson, art, vonPerson)


        Catch ex As Exception
            ' The message replaces the exception and the caller gets Nothing; Finally still
            ' restores the cache.
            MsgBox("Fehler in Zeile 2053: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return Nothing
        Finally
            colVorsorgeZins = savedVorsorgeZins
        End Try

    End Function

    ''' <summary>
    ''' Rechnungszins Versorgungsverpflichtung
    ''' </summary>
    ''' <param name="zinsPerson">Rückgabewert -1 wenn zins nicht von der Person da ist</param>
    Friend Function getVorsorgeZinsFuss(mid As Long, zinsPerson As Single, art As String, vonPerson As Boolean) As Collection

        Dim drMandant As DataRow
        Dim RechnungsZinsVers As Single = 0

        Dim rechnungsZinsVersStr As String = ""

        ' The collection built here is the one stored in colVorsorgeZins. Callers on the cached
        ' path get that same object, so changing it changes the cache.
        getVorsorgeZinsFuss = New Collection

        If vmb.isRechtEStG Then
            ergZinsGrundlage = "EStG"
            getVorsorgeZinsFuss.Add("6", "zins")
            getVorsorgeZinsFuss.Add("EStG", "herkunft")
            Return getVorsorgeZinsFuss
        End If

        If vonPerson Then
            ergZinsGrundlage = "individuell"
            ' Here "zins" holds a Single. Other paths store strings or the raw row value, so
            ' readers must convert.
            getVorsorgeZinsFuss.Add(zinsPerson, "zins")
            getVorsorgeZinsFuss.Add("Pe", "herkunft")
            Return getVorsorgeZinsFuss
        End If

        ' Reaching this lookup needs colVorsorgeZins to be a collection, and the OhneBerechnung
        ' wrapper puts the previous one back.
        If Not colVorsorgeZins.Contains("i" & mid) Then

            Try
                drMandant = getMandantRow(mid)

                ' A missing row skips straight to the getRG-based fallbacks below.
                If Not (drMandant Is Nothing) Then

                    ' Appending "" turns DBNull into an empty string. Any other value, empty
                    ' included, falls through to the fallbacks.
                    Select Case drMandant("ZinsGrundLage") & ""
                        Case "EStG Zinssätze", "EStG"
                            ergZinsGrundlage = "EStG"

                            getVorsorgeZinsFuss.Add("6", "zins")
                            getVorsorgeZinsFuss.Add("Ma", "herkunft")
                            colVorsorgeZins.Add(getVorsorgeZinsFuss, "i" & mid)
                            Exit Function
                        Case "individuell"
                            ergZinsGrundlage = "individuell"

                            getVorsorgeZinsFuss.Add(drMandant("RechnungsZins"), "zins")
                            getVorsorgeZinsFuss.Add("Ma", "herkunft")
                            colVorsorgeZins.Add(getVorsorgeZinsFuss, "i" & mid)
                            Exit Function
                    End Select

                End If

                If Not vmb.isRechtEStG Then
                    ' In automation mode the global rgZinsVersorgung is used as it stands, and
                    ' ergZinsGrundlage is not touched.
                    If isBerechnungsAutomatisierung() Then
                        getVorsorgeZinsFuss.Add(rgZinsVersorgung, "zins")
                        getVorsorgeZinsFuss.Add("Rg", "herkunft")
                        colVorsorgeZins.Add(getVorsorgeZinsFuss, "i" & mid)
                        Exit Function
                    End If

                    rechnungsZinsVersStr = rechengrundlagen.getRG("RechnungsZinsVers", "6", mid, Me)

                    ' A numeric answer such as "3,5" is stored as text and the interest basis
                    ' comes from getRG. Anything non-numeric falls back to "6" and EStG.
                    If IsNumeric(rechnungsZinsVersStr) Then

                        ergZinsGrundlage = rechengrundlagen.getRG("ZinsGrundlage", "EStG", mid, Me)

                        getVorsorgeZinsFuss.Add(rechnungsZinsVersStr, "zins")
                    Else
                        ergZinsGrundlage = "EStG"
                        getVorsorgeZinsFuss.Add("6", "zins")
                    End If

                    getVorsorgeZinsFuss.Add("Rg", "herkunft")
                    colVorsorgeZins.Add(getVorsorgeZinsFuss, "i" & mid)
                    Exit Function
                Else
                    getVorsorgeZinsFuss.Add("6", "zins")
                    getVorsorgeZinsFuss.Add("Rg", "herkunft")
                    ergZinsGrundlage = "EStG"
                    colVorsorgeZins.Add(getVorsorgeZinsFuss, "i" & mid)
                    Exit Function
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 2124: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Finally
            End Try
        End If

        ' On a cache hit the stored collection is returned and ergZinsGrundlage stays unchanged.
        Return colVorsorgeZins("i" & mid)

    End Function

    ''' <summary>
    ''' Stores the raw row value when its text is non-empty, otherwise the getRG answer with "100"
    ''' as the default argument.
    ''' </summary>
    Friend Function getAnrSVProzent(mid As Long) As String
        If Not colAnrechnungSVProzent.Contains("i" & mid) Then
            Dim drMandant As DataRow

            drMandant = getMandantRow(mid)

            If (drMandant("AnrSVProzent") & "").ToString.Length > 0 Then
                colAnrechnungSVProzent.Add(drMandant("AnrSVProzent"), "i" & mid)
            Else
                colAnrechnungSVProzent.Add(rechengrundlagen.getRG("AnrSVProzent", "100", mid, Me), "i" & mid)
            End If
        End If

        Return colAnrechnungSVProzent("i" & mid)
    End Function

    Friend Function getAnzahlRenten(mid As Long) As String
        If Not colAnzahlRenten.Contains("i" & mid) Then
            Dim az As String

            Dim drMandant As DataRow
            drMandant = getMandantRow(mid)

            az = drMandant("AnzZahlungen") & ""

            ' CDbl needs non-empty text to be numeric. "0" or a negative count falls back to getRG
            ' with "13".
            If az.Length > 0 AndAlso CDbl(az) > 0 Then
                colAnzahlRenten.Add(az, "i" & mid)
            Else
                colAnzahlRenten.Add(rechengrundlagen.getRG("AnzZahlungen", "13", mid, Me), "i" & mid)
            End If
        End If

        Return colAnzahlRenten("i" & mid)
    End Function

    ''' <summary>
    ''' Not memoised here: every call goes to getRG, and an empty answer is replaced by "Bund".
    ''' </summary>
    Friend Function getBundesland(mid As Long, stichtag As Date) As String
        getBundesland = rechengrundlagen.getRG("Bundesland", "Bund", mid, Me)

        If getBundesland = "" Then
            getBundesland = "Bund"
        End If
    End Function

    ''' <summary>
    ''' The collection holds either the row value or getRG's string, and the Return line converts it
    ''' to Double.
    ''' </summary>
    Friend Function getHrWert(mid As Long) As Double
        If Not colHrWert.Contains("i" & mid) Then
            Dim drMandant As DataRow

            drMandant = getMandantRow(mid)

            If (drMandant("HrWert") & "").ToString.Length > 0 Then
                colHrWert.Add(drMandant("HrWert"), "i" & mid)
            Else
                colHrWert.Add(rechengrundlagen.getRG("HrWert", "", mid, Me), "i" & mid)
            End If
        End If

        Return colHrWert("i" & mid)
    End Function

    Friend Function getBilMon(mid As Long) As String
        If Not colBilMon.Contains("i" & mid) Then
            Dim s As String

            Dim drMandant As DataRow
            drMandant = getMandantRow(mid)

            s = drMandant("BilMon") & ""

            ' As in getAnzahlRenten, only a positive month count from the row is kept; otherwise
            ' getRG is asked with "12".
            If s.Length > 0 AndAlso CDbl(s) > 0 Then
                colBilMon.Add(s, "i" & mid)
            Else
                colBilMon.Add(rechengrundlagen.getRG("BilMon", "12", mid, Me), "i" & mid)
            End If

        End If

        Return colBilMon("i" & mid)
    End Function

    Friend Function getWRenteBis(mid As Long) As String
        If Not colWRenteBis.Contains("i" & mid) Then
            Dim WaisenEndAlter As String

            WaisenEndAlter = (getMandantRow(mid)("WaisenEndAlter") & "").ToString.Trim

            ' After trimming, an empty value or "0" counts as unset and falls back to getRG with
            ' "27".
            If WaisenEndAlter.Length > 0 And WaisenEndAlter<>"0" Then
                colWRenteBis.Add(WaisenEndAlter, "i" & mid)
            Else
                colWRenteBis.Add(rechengrundlagen.getRG("WaisenEndAlter", "27", mid, Me), "i" & mid)
            End If

        End If

        Return colWRenteBis("i" & mid)
    End Function

    ''' <summary>
    ''' Gibt die Aktuell gewählte Vorlage zurück.
    ''' </summary>
    Friend Function getCachedAktVorlage() As String

        ' Loads the globally chosen template once and serves it from the field afterwards.
        If rgBewertungsverfahren.Length = 0 Then
            rgBewertungsverfahren = getAktVorlage()
        End If
        Return rgBewertungsverfahren

    End Function


    Friend Function getAktVorlageMandant(mid As Long) As String
        ' The prefix "x" sets these keys apart from the "i" keys of the other collections.
        If Not colVorlageMandant.Contains("x" & mid) Then
            Dim drMandant As DataRow
            drMandant = getMandantRow(mid)

            ' The repeated getMandantRow calls hit colMandantRow and do not query again.
            If Not getMandantRow(mid) Is Nothing Then
                Dim rgBewertungsverfahren As String = getMandantRow(mid)("bewertungsverfahren") & ""
                Dim res As String


                ' Known template names, and the empty string, pass through unchanged; any other
                ' name is translated by Hpr5Kompatibel.RGVorlage2HPR6Vorlage.
                Select Case rgBewertungsverfahren
                    Case "IFRS (IAS 19) Anwartschaftsbarwertverfahren",
                         "HGB Anwartschaftsbarwertverfahren (PUC)",
                         "HGB modifiziertes Teilwertverfahren nach Engbroks",
                         "HGB Anwartschaftsbarwertverfahren",
                         "EStG Teilwertverfahren", "HGB Teilwertverfahren",
                         ""

                        res = rgBewertungsverfahren
                    Case Else
                        res = Hpr5Kompatibel.RGVorlage2HPR6Vorlage(rgBewertungsverfahren)
                End Select

                ' Example: an empty bewertungsverfahren passes through as "", trims to blank, and
                ' the client gets the global template.
                If res.Trim <> "" Then
                    colVorlageMandant.Add(res, "x" & mid)
                Else
                    colVorlageMandant.Add(getCachedAktVorlage(), "x" & mid)
                End If
            Else
                colVorlageMandant.Add(getCachedAktVorlage(), "x" & mid)
            End If
        End If

        Return colVorlageMandant("x" & mid)

    End Function

    ''' <summary>
    ''' Loads and caches the client's mandant row; -1 returns Nothing without caching.
    ''' </summary>
    Friend Function getMandantRow(mid As Long) As DataRow
        If mid = -1 Then
            Return Nothing
        End If

        If Not colMandantRow.Contains("i" & mid) Then
            ' Only these columns exist on the cached row, so the getters can read no other field
            ' from it.
            Dim clsMS As New clsMultiDS("Select top 1 BilMon,RenteAb,Bundesland,WaisenEndAlter,ZinsGrundLage,RechnungsZins,AnrSVProzent,AnzZahlungen,HrWert,RechnungsZinsATZ,RechnungsZinsBH,finBeg,bewertungsverfahren from mandant where id=" & mid, "Mandant", hpr5Conn, False, Nothing, True)
            Dim tabMandant As DataTable = clsMS.DataTable("Mandant")

            ' Zero rows cache Nothing; "top 1" means there is never more than one row.
            If tabMandant.Rows.Count = 1 Then
                colMandantRow.Add(tabMandant.Rows(0), "i" & mid)
            Else
                colMandantRow.Add(Nothing, "i" & mid)
            End If
        End If

        Return colMandantRow("i" & mid)
    End Function

    ''' <summary>
    ''' mid arrives as text; non-numeric input returns 0 as the string "0" before any lookup.
    ''' </summary>
    Friend Function getRenteAbMandant(mid As String) As String
        Dim rgstr As String
        Dim closeCache As Boolean = False

        Const renteAb = "X"

        If Not IsNumeric(mid) Then
            Return 0
        End If

        ' When the field is Nothing, the value is computed in a temporary collection and the field
        ' is set back to Nothing before returning, so nothing is kept.
        If colRenteAb Is Nothing Then
            closeCache = True
            colRenteAb = New Collection
        End If

        If Not colRenteAb.Contains(renteAb & mid) Then
            Dim rgstr2 As String

            ' The row value wins if non-empty; otherwise getRG is asked with "65".
            rgstr2 = (getMandantRow(mid)("RenteAb") & "").ToString

            If rgstr2.Length > 0 Then
                colRenteAb.Add(rgstr2, renteAb & mid)
            Else
                colRenteAb.Add(rechengrundlagen.getRG("RenteAb", "65", mid, Me), renteAb & mid)
            End If
        End If

        If closeCache Then
            getRenteAbMandant = colRenteAb(renteAb & mid)
            colRenteAb = Nothing
            Return getRenteAbMandant
        Else
            Return colRenteAb(renteAb & mid)
        End If

    End Function
    ''' <summary>
    ''' Jahresernussfuss für die einzelnen Arten
    ''' </summary>
    Friend Function getJahresZinsFussOhneBerechnung(mid As Long, art As Vart, zinsPerson As Single, Optional jubiDat As Date = Nothing) As Collection
        Dim savedJahresZins As Collection = colJahresZins
        Try
            ' The template picks the EStG flag before the swap; getJahresZinsFuss reads that flag
            ' first.
            Dim rechnungsZinsLoc As String = getAktVorlageMandant(mid)

            If rechnungsZinsLoc.StartsWith("EStG") Then
                vmb.isRechtEStG = True
            Else
                vmb.isRechtEStG = False
            End If
            ' As with the pension rate, a fresh collection keeps the result out of the shared
            ' cache, and Finally puts the previous colJahresZins back.
            colJahresZins = New Collection()
            getJahresZinsFussOhneBerechnung = getJahresZinsFuss(mid, art, zinsPerson, jubiDat)
        Catch ex As Exception
            ' The caller gets Nothing after the message, and Finally restores colJahresZins.
            MsgBox("Fehler in Zeile 2681: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return Nothing
        Finally
            colJahresZins = savedJahresZins
        End Try
    End Function
    ''' <summary>
    ''' Annual interest rate for the ATZ, BH and jubi types. The EStG flag and a person rate bypass
    ''' the cache. After them, jubi always comes from getRG, while ATZ and BH depend on the client's
    ''' ZinsGrundLage.
    ''' </summary>
    Friend Function getJahresZinsFuss(mid As Long, art As Vart, zinsPerson As Single, Optional jubiDat As Date = Nothing) As Collection

        getJahresZinsFuss = New Collection

        ' Under EStG all three types get "5,5"; any other type shows a message and returns
        ' Nothing.
        If vmb.isRechtEStG Then

            Select Case art
                Case vart.ATZ
                    getJahresZinsFuss.Add("EStG", "herkunft")
                    getJahresZinsFuss.Add("5,5", "zins")
                    Return getJahresZinsFuss
                Case vart.BH
                    getJahresZinsFuss.Add("EStG", "herkunft")
                    getJahresZinsFuss.Add("5,5", "zins")
                    Return getJahresZinsFuss
                Case vart.jubi
                    getJahresZinsFuss.Add("EStG", "herkunft")
                    getJahresZinsFuss.Add("5,5", "zins")
                    Return getJahresZinsFuss
                Case else
                    MsgBox("Interner Fehler: " & art)
                    Return nothing
            End Select
        End If

        ' -1 means the person has no own rate, so any larger value is used directly with "Pe".
        If zinsPerson > -1 Then
            getJahresZinsFuss.Add("Pe", "herkunft")
            getJahresZinsFuss.Add(zinsPerson, "zins")
            Return getJahresZinsFuss
        End If

        ' The key joins the art enum's underlying number with mid, so each type is cached
        ' separately for each client.
        If Not colJahresZins.Contains("i" & art & mid) Then
            Dim drMandant As DataRow
            Dim rechnungsZins As Single
            Dim rechnungsZinsSingle As Single = 0
            Dim rechnungsZinsLong As String

            ' Jubilee rates ignore the mandant row; a non-numeric getRG answer is replaced by
            ' "5,5", converted to Single.
            If art = Vart.jubi Then
                rechnungsZinsLong = rechengrundlagen.getRG("RechnungsZinsJubi", "5,5", mid, Me)

                If IsNumeric(rechnungsZinsLong) Then
                    rechnungsZins = rechnungsZinsLong
                Else
                    rechnungsZins = "5,5"
                End If

                getJahresZinsFuss.Add("Rg", "herkunft")
                getJahresZinsFuss.Add(rechnungsZins, "zins")
                colJahresZins.Add(getJahresZinsFuss, "i" & art & mid)
                Return getJahresZinsFuss
            End If

            ' Needs a mandant row here, since drMandant is indexed without a Nothing check.
            drMandant = getMandantRow(mid)

            Select Case drMandant("ZinsGrundLage") & ""

                Case "individuell"
                    ergZinsGrundlage = "individuell"

                    Select Case art
                        Case vart.BH
                            ' The "0" prefix turns an empty or DBNull column into zero rather than
                            ' a conversion failure.
                            rechnungsZinsSingle = "0" & drMandant("RechnungsZinsBH")
                        Case vart.ATZ
                            rechnungsZinsSingle = "0" & drMandant("RechnungsZinsATZ")
                        Case Else
                            MsgBox("Interner Fehler: " & art)
                            return Nothing
                    End Select

                    getJahresZinsFuss.Add("Ma", "herkunft")
                    getJahresZinsFuss.Add(rechnungsZinsSingle, "zins")

                    colJahresZins.Add(getJahresZinsFuss, "i" & art & mid)

                Case "EStG", "EStG Zinssätze"
                    ergZinsGrundlage = "EStG"

                    Select Case art
                        Case vart.BH
                            rechnungsZinsSingle = "5,5"
                        Case vart.ATZ
                            rechnungsZinsSingle = "5,5"
                        Case Else
                            MsgBox("Interner Fehler: " & art)
                            return Nothing
                    End Select

                    getJahresZinsFuss.Add("Ma", "herkunft")
                    getJahresZinsFuss.Add(rechnungsZinsSingle, "zins")

                    colJahresZins.Add(getJahresZinsFuss, "i" & art & mid)

                Case Else
                    ' Without a client-level basis, the rates come from getSettetRG with "Rg" as
                    ' origin.
                    ergZinsGrundlage = rechengrundlagen.getSettetRG("ZinsGrundlage", "EStG")

                    Select Case art
                        Case vart.BH
                            rechnungsZinsLong = rechengrundlagen.getSettetRG("RechnungsZinsBH", "5,5")
                            rechnungsZins = rechnungsZinsLong
                        Case vart.ATZ
                            rechnungsZinsLong = rechengrundlagen.getSettetRG("RechnungsZinsATZ", "5,5")
                            rechnungsZins = rechnungsZinsLong

                        Case Else
                            MsgBox("Interner Fehler: " & art)
                            return Nothing
                    End Select

                    getJahresZinsFuss.Add("Rg", "herkunft")
                    getJahresZinsFuss.Add(rechnungsZins, "zins")

                    colJahresZins.Add(getJahresZinsFuss, "i" & art & mid)
            End Select

        End If

        ' Every branch that does not return early has stored its collection under this key, so the
        ' cached object is returned.
        Return colJahresZins("i" & art & mid)

    End Function

End Class
