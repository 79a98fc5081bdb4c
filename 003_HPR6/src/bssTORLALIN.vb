' Turns rows of a delimited personnel file, already split into string arrays, into Person,
' PersDyn, Mandant and persvek rows of a pension-provision dataset. The testGueltig functions
' check a row's layout. A getData function parses the row into the module-level record
' bestandTORLALIN, and the matching putData function reads that record, so getData must run for a
' row before its putData. Yearly amounts are stored as rows of the separate bausteineTORLALIN
' table in mdsBausteine, which openBausteineMDS must open first. addBaustein accumulates those
' rows, and getSummBausteine and bausteine2Anwartschaft turn their totals into Ar, Ir and Hr
' values.
Imports HPR6
Imports System.Windows.Forms

Module bssTORLALIN

    ''' <summary>
    ''' Fallback "data from year" for yearly-amount rows that have no column 6; getDataTORLALIN
    ''' treats a year below 2000, including an unset Date, as missing.
    ''' </summary>
    Friend bssDIHKdatenAusJahr As Date
    ''' <summary>
    ''' Record of the row currently being imported; every getData call replaces it, and the putData
    ''' functions and addBaustein (through typ) read it.
    ''' </summary>
    Private bestandTORLALIN As bssTORLALINBestand
    ''' <summary>
    ''' Column positions in the Bestand row layout; getDataTORLALINBestand reads the same positions
    ''' 15 to 17 directly, and both mandant lookups take the org unit from position 16.
    ''' </summary>
    Friend Enum TORLALINIndex
        mnr = 15
        orgeinheit = 16
        mandantName = 17
    End Enum


    ''' <summary>
    ''' Parsed values of one input row; dates that come from the file are mostly kept as text until
    ''' they are written to the database.
    ''' </summary>
    Private Class bssTORLALINBestand
        Friend titel As String = ""
        Friend name As String = ""
        Friend vorname As String = ""
        ''' <summary>
        ''' Raw gender text as read; the geschlecht property normalises it on read.
        ''' </summary>
        Dim privgeschlecht As String = ""
        Friend dienstart As String = ""
        Friend gebdat As Date
        ''' <summary>
        ''' Kept as text and converted by screenToDb when written to DatumErstZugang.
        ''' </summary>
        Friend eintrittsDatum As String
        Friend zusageDat As String = ""
        Dim privPersonenGruppe As String = ""
        Dim privAustrittDat As String = ""
        Friend vertragsArt As String = ""
        Friend vertragsKTO As String = ""

        ''' <summary>
        ''' anspruchJahr holds the yearly amount of a row, anspruchEntgelt the salary of a
        ''' two-column row.
        ''' </summary>
        Friend anspruchMatching As Single = 0
        Friend anspruchAGBeitrag As Single = 0
        Friend anspruchEntgelt As Single = 0
        Friend anspruchJahr As Single = 0
        ''' <summary>
        ''' Personnel number; -1 means not yet read from a row.
        ''' </summary>
        Friend persNr As Long = -1
        Friend mnr As String = ""
        Friend mandantName As String = ""
        Friend orgEinheit As String = ""

        ''' <summary>
        ''' When this is non-empty after processing, the putData functions log it for the row and
        ''' return "F".
        ''' </summary>
        Friend fehlerText As String = ""
        Dim privRentenEintrittDat As String = ""
        Friend renteAb As String = ""
        Friend datenAusJahr As Date
        ''' <summary>
        ''' Year as text; addBaustein uses it as the datum key of a bausteineTORLALIN row.
        ''' </summary>
        Friend abrechnung As String
        ''' <summary>
        ''' At most one of these three flags is set, because getDataTORLALIN derives them from
        ''' different prefixes of the same contract-type text.
        ''' </summary>
        Friend isAG As Boolean = False
        Friend isMatching As Boolean = False
        Friend isEntgelt As Boolean = False
        ''' <summary>
        ''' Row kind: "jahr", "gehalt" or "AVO"; it selects the putData path and the isMon value
        ''' that addBaustein writes.
        ''' </summary>
        Friend typ As String
        Friend prozenzSatz As Single
        Friend anzRenten As Single
        Friend rgfDienstzeit As Date

        ''' <summary>
        ''' DateDiff with a Year interval counts calendar-year boundaries, so renteAb becomes
        ''' gebdat.Year minus dat.Year as text; gebdat must be set first, and text that is not a
        ''' date leaves renteAb unchanged.
        ''' </summary>
        Friend Sub rentenEintrittDat(ByVal dat As String)
            If IsDate(dat) Then
                renteAb = DateDiff(DateInterval.Year, CDate(dat), gebdat)
            End If
        End Sub
        ''' <summary>
        ''' On read, maps the stored group case-insensitively to the display label, e.g. "RENTNER"
        ''' to "Rentner(in)"; values that are already labels, or unknown values, come back
        ''' unchanged.
        ''' </summary>
        Friend Property personenGruppe() As String
            Get
                Dim tlu As String = privPersonenGruppe.ToLower
                If tlu = "Aktiv".ToLower Then Return "Aktive(r)"
                If tlu = "Rentner".ToLower Then Return "Rentner(in)"
                If tlu = "Witwe".ToLower Then Return "Witwe(r)"
                If tlu = "unverfallbare Anwartschaft".ToLower Then Return "ehem. Aktive(r)"
                If tlu = "Waise".ToLower Then Return "Waise"
                If tlu = "Berufsunfähig".ToLower OrElse tlu = "Invalide".ToLower Then Return "Invalide"
                If tlu = "Waise lebenslang".ToLower Then Return "Waise (lebensl. Zahlung)"

                Return privPersonenGruppe
            End Get
            Set(ByVal value As String)
                privPersonenGruppe = value
            End Set
        End Property
        ''' <summary>
        ''' Accepts "m", "männlich" or "1" and "w", "weiblich" or "2" in any case; anything else
        ''' reads as an empty string.
        ''' </summary>
        Friend Property geschlecht() As String
            Get
                Select Case privgeschlecht.ToLower
                    Case "m", "männlich", "1"
                        Return "männlich"
                    Case "w", "weiblich", "2"
                        Return "weiblich"
                    Case Else
                        Return ""
                End Select
            End Get
            Set(ByVal value As String)
                privgeschlecht = value
            End Set
        End Property
        ''' <summary>
        ''' An empty or Nothing value reads as DBNull, so it can be assigned straight to a nullable
        ''' date column; any other text goes through CDate and throws if it is not a date.
        ''' </summary>
        Friend Property austrittDat() As Object
            Get
                If privAustrittDat = "" Then Return DBNull.Value
                Return CDate(privAustrittDat)
            End Get
            Set(ByVal value As Object)
                privAustrittDat = CStr(value)
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Loaded by initTORLALIN from the system parameters; 0 means the parameter is missing.
    ''' </summary>
    Private BBG As Single
    ''' <summary>
    ''' Created by initTORLALIN and passed by putDataTORLALIN to bausteine2Anwartschaft for the
    ''' retirement-date lookup.
    ''' </summary>
    Private cache As cache
    ''' <summary>
    ''' Dataset over the bausteineTORLALIN table, assigned by openBausteineMDS; addBaustein and
    ''' getSummBausteine need it to be open.
    ''' </summary>
    Friend mdsBausteine As clsMultiDS

    ''' <summary>
    ''' Prepares an import run; it returns False after telling the user when the BBG parameter is
    ''' missing or zero, and True otherwise.
    ''' </summary>
    Friend Function initTORLALIN() As Boolean

        cache = New cache

        BBG = sysparFNC.getSysPar("BBG", 0)
        If BBG = 0 Then
            MsgBox("Bitte geben sie noch den BBG ein", MsgBoxStyle.Information, "NORRERIO Pensionsrückstellung")
            Return False
        End If
        Return True
    End Function
#Region "neu"
#Region "DIHKneu"
    ''' <summary>
    ''' Builds a 116-entry vector indexed by age, filled only from XArB to renteAB and left at 0
    ''' elsewhere. It starts at 35 and rises by 2 after each of the first 15 ages, then by 1, capped
    ''' at 75. Example with XArB 25, renteAB 65 and alter92 50: pn(25)=35, pn(40)=65, pn(50)=75, and
    ''' the ages after that stay at 75.
    ''' </summary>
    Friend Function getTORLALINVektorAlt(ByVal XArB As Double, ByVal renteAB As Int32, ByVal alter92 As Int32) As Single()
        Dim pn(115) As Single
        Dim im As Int32
        Dim xr As Single = 35
        im = 0
        ' The loop start XArB is a Double converted to Int32, so it is rounded, not truncated.
        For ix As Int32 = XArB To renteAB
            pn(ix) = xr
            im = im + 1
            ' At the age reached in 1992 the next step is only +1, even inside the first 15 steps.
            If ix = alter92 Then
                xr = xr + 1
            ElseIf im < 16 Then
                xr = xr + 2
            Else
                xr = xr + 1
            End If
            If xr > 75 Then xr = 75
        Next
        Return pn

    End Function

    ''' <summary>
    ''' Builds a 116-entry vector indexed by age from XArB to renteAB. A base x starts at 18.75 and
    ''' grows by 1.875 per step until it reaches 75. Before age 60 it gets a bonus of 2/3 of the
    ''' years left to 60 times 1.875, and every value is at least 35. Example with XArB 30:
    ''' pn(30)=18.75+20*1.875=56.25, pn(31)=56.875, and pn(60)=75.
    ''' </summary>
    Friend Function getTORLALINVektor(ByVal XArB As Double, ByVal renteAB As Int32) As Single()
        Dim fak As Double
        Dim faki, x As Single
        Dim i As Double
        Dim pn(115) As Single
        xmg = GZ(xm)

        fak = xm - xmg
        i = XArB
        x = 18.75

        For k = 0 To 75
            pn(k) = 0
        Next
        ' The base x depends on the number of steps since XArB, not on the age itself, so a later
        ' start gives a lower curve.
        For ix As Int32 = i To renteAB
            pn(ix) = x
            faki = 60 - ix
            If faki > 0 Then pn(ix) = pn(ix) + ((2 * faki / 3) * 1.875)
            ' Floor of 35 for each age in the range.
            If pn(ix) < 35 Then pn(ix) = 35
            If x < 75 Then x = x + 1.875
        Next
        ' Ages after retirement up to 75 keep the value of the retirement age; entries above 75
        ' stay 0.
        For ix = renteAB + 1 To 75
            pn(ix) = pn(renteAB)
        Next
        Return pn
    End Function
    ''' <summary>
    ''' löscht den Vektor für die angegebene person
    ''' </summary>
    Private Sub deleteVektor(ByVal persId As Int64, ByVal mds As clsMultiDS)

        ' Deleting through the DefaultView works because its default row-state filter hides
        ' deleted rows, so the count shrinks until all of the person's persvek rows are gone.
        Dim t As DataTable
        Dim v As DataView
        t = mds.get_DataTable("persvek")
        v = t.DefaultView
        v.RowFilter = "persid=" & persId
        While v.Count > 0
            v.Delete(0)
        End While


    End Sub

    ''' <summary>
    ''' legt den Vektor zur Person an
    ''' </summary>
    Private Sub saveTORLALINVektor(ByVal pn() As Single, ByVal persId As Int64, ByVal jahr As Int32, ByVal eintritt As Date, ByVal gebDat As Date, ByVal zusageDat As Date, ByVal renteab As Int32, ByVal mds As clsMultiDS)
        Dim rowK As DataRow
        Dim tb As DataTable
        Dim v As DataView, j As Int32
        ' Years are counted from the birth year, so index i of pn is the age in year eJahr + i.
        Dim eJahr As Int32 = gebDat.Year
        tb = mds.get_DataTable("persvek")
        v = tb.DefaultView
        v.RowFilter = "persid=" & persId

        ' Removes the person's existing persvek rows first, so saving again replaces the vector
        ' instead of adding a duplicate set.
        While v.Count > 0
            v.Delete(0)

        End While
        ' Writes ages 0 to 114 with three rows per year, Ar, Ir and Hr, that carry the same value.
        ' Example: born 1970 with a commitment on 15.04.1995 gives, for i = 30, jahr 2000, datum
        ' 15.04.2000 and wert pn(30).
        For i = 0 To 114
            jahr = eJahr + i

            rowK = tb.NewRow
            rowK.Item("persid") = persId
            rowK("vektorart") = "Ar"
            rowK.Item("jahr") = jahr
            rowK.Item("wert") = pn(i)
            ' DateSerial rolls an impossible day forward, so a commitment on 29 February becomes 1
            ' March in years that are not leap years.
            rowK.Item("datum") = DateSerial(jahr, zusageDat.Month, zusageDat.Day)
            tb.Rows.Add(rowK)
            ' auch Ir und Hr belegen
            rowK = tb.NewRow
            rowK.Item("persid") = persId
            rowK("vektorart") = "Ir"
            rowK.Item("jahr") = jahr
            rowK.Item("wert") = pn(i)

            rowK("datum") = DateSerial(jahr, zusageDat.Month, zusageDat.Day)
            tb.Rows.Add(rowK)
            ' auch Ir und Hr belegen
            rowK = tb.NewRow
            rowK.Item("persid") = persId
            rowK("vektorart") = "Hr"
            rowK.Item("jahr") = jahr
            rowK.Item("wert") = pn(i)

            rowK("datum") = DateSerial(jahr, zusageDat.Month, zusageDat.Day)
            tb.Rows.Add(rowK)

            If i <= renteab AndAlso j > 0 Then j -= 1
        Next


    End Sub

#End Region
#End Region

#Region "TORLALIN Bestand"

    ''' <summary>
    ''' sucht nach dem übergebenen Mandant, wird nicht gefunden, wird der übergebene Mandant angelegt
    ''' </summary>
    ''' <returns>String betandName</returns>
    Friend Function bssMnrTORLALINBestand(ByVal varr() As String, ByRef mds As clsMultiDS) As String
        ''achtung diese Datei kann nicht gegen andere Bestände gefahren werden
        Dim bsname As String = varr(TORLALINIndex.mnr)

        ' Any error during lookup, insert or update jumps to l0, and the function then returns an
        ' empty string instead of the mandant number.
        On Error GoTo l0

        ' notMandantExists is keyed by the name, so each mandant is looked up or created at most
        ' once while that collection is kept; the stored value tells whether the mandant was newly
        ' created (False) or found (True).
        If Not notMandantExists.Contains(bsname) Then

            Dim tb As DataTable = mds.get_DataTable("Mandant")
            Dim v As DataView = tb.DefaultView
            Dim result As Boolean

            ' An empty Mandant table means the mandant must be created, and the filter step is
            ' skipped.
            If tb.Rows.Count = 0 Then
                result = False
            Else
                ' Single quotes are doubled for the filter expression, e.g. O'Neil becomes
                ' 'O''Neil'.
                v.RowFilter = "Mitglied = '" & bsname.Replace("'", "''") & "'"
                If v.Count = 0 Then
                    result = False
                Else
                    result = True
                End If
                ' Clears the filter on the shared DefaultView so that other readers of the Mandant
                ' table see all rows again.
                v.RowFilter = ""
            End If
            If Not result Then
                Dim dr As DataRow = tb.NewRow
                With dr
                    .Item("MandantName") = bsname
                    .Item("Mitglied") = bsname
                    .Item("MandantPLZ") = DBNull.Value
                    .Item("MandantStrasse") = DBNull.Value
                    .Item("MandantOrt") = DBNull.Value
                    .Item("BilMon") = DBNull.Value
                    .Item("Orgeinheit") = varr(TORLALINIndex.orgeinheit)

                End With

                ' Cuts fields to 50 characters (15 for the postcode) before the insert; a DBNull
                ' field becomes "" through the & "" and is not changed.
                If CStr(dr("MandantName") & "").ToString.Length > 50 Then
                    dr("MandantName") = dr("MandantName").ToString.Substring(0, 50)
                End If
                If CStr(dr("Mitglied") & "").ToString.Length > 50 Then
                    dr("Mitglied") = dr("Mitglied").ToString.Substring(0, 50)
                End If
                If CStr(dr("MandantPLZ") & "").ToString.Length > 15 Then
                    dr("MandantPLZ") = dr("MandantPLZ").ToString.Substring(0, 15)
                End If
                If CStr(dr("MandantStrasse") & "").ToString.Length > 50 Then
                    dr("MandantStrasse") = dr("MandantStrasse").ToString.Substring(0, 50)
                End If
                If CStr(dr("MandantOrt") & "").ToString.Length > 50 Then
                    dr("MandantOrt") = dr("MandantOrt").ToString.Substring(0, 50)
                End If
                If CStr(dr("Orgeinheit") & "").ToString.Length > 50 Then
                    dr("Orgeinheit") = dr("Orgeinheit").ToString.Substring(0, 50)
                End If


                tb.Rows.Add(dr)
                ' Writes the new mandant to the database at once, before the next row is
                ' processed.
                mds.Update("Mandant")
                notMandantExists.Add(False, bsname)
            Else
                notMandantExists.Add(True, bsname)
            End If
        End If
        ' On success the mandant number itself is returned as the mandant name.
        Return bsname
l0:
        Return ""
    End Function
    ''' <summary>
    ''' Parses a 19-column Bestand row by fixed positions into a new record. Any conversion error,
    ''' such as a birth date that is not a date, is logged with the row number and makes the
    ''' function return False.
    ''' </summary>
    Friend Function getDataTORLALINBestand(ByVal varr() As String, ByVal zeile As Int32) As Boolean

        bestandTORLALIN = New bssTORLALINBestand
        Try
            bestandTORLALIN.typ = "jahr"

            With bestandTORLALIN
                .name = CStr(varr(0))
                .vorname = CStr(varr(1))
                .titel = CStr(varr(2))
                ' The raw text is stored, so codes such as "m" or "2" are normalised only when
                ' geschlecht is read.
                .geschlecht = CStr(varr(3))
                .dienstart = CStr(varr(4))
                .gebdat = CDate(varr(5))
                .eintrittsDatum = CStr(varr(6))
                .zusageDat = CStr(varr(7))
                .austrittDat = CStr(varr(8))
                ' Must come after gebdat, because the retirement entry value is derived from the
                ' birth year.
                .rentenEintrittDat(CStr(varr(9)))
                .vertragsArt = CStr(varr(10))
                .vertragsKTO = CStr(varr(11))
                ' The "0" prefix makes an empty column count as 0, e.g. "" and "250" give 0 + 250.
                .anspruchJahr = CSng("0" & varr(12)) + CSng("0" & varr(13))
                .persNr = CLng(varr(14))
                .mnr = CStr(varr(15))
                .orgEinheit = CStr(varr(16))
                .mandantName = CStr(varr(17))
                .personenGruppe = CStr(varr(18))
                ' Fixed billing year; it becomes the datum key of the amount that
                ' putDataTORLALINBestand stores.
                .abrechnung = "2009"
            End With
            Return True
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Chooses the row layout by column count: 2 columns are a salary row (persNr, salary), 21
    ''' columns an AVO row, and any other count a yearly-amount row. That last row is read only when
    ''' column 4 or 5 is numeric; otherwise the record stays empty and the function still returns
    ''' True.
    ''' </summary>
    Friend Function getDataTORLALIN(ByVal varr() As String, ByVal zeile As Int32) As Boolean
        bestandTORLALIN = New bssTORLALINBestand
        If varr.Length = 2 Then
            bestandTORLALIN.anspruchEntgelt = CSng(varr(1))
            bestandTORLALIN.persNr = CLng(varr(0))
            bestandTORLALIN.typ = "gehalt"
            Return True
        End If

        If varr.Length = 21 Then
            Try

                With bestandTORLALIN
                    .name = CStr(varr(19))
                    .vorname = CStr(varr(20))
                    .persNr = CLng(varr(0))
                    ' "Herr" gives 1 and anything else gives 2; both are then read back through
                    ' geschlecht as "männlich" or "weiblich".
                    If varr(2) = "Herr" Then
                        .geschlecht = 1
                    Else
                        .geschlecht = 2
                    End If
                    .mandantName = CStr(varr(1))
                    .gebdat = CDate(varr(3))

                    ' AVO rows use a fixed retirement age of 65, stored as text.
                    .renteAb = CInt(65)

                    If IsDate("" & varr(8)) Then
                        .eintrittsDatum = varr(8)
                    Else
                        .eintrittsDatum = Nothing
                    End If
                    ' Columns 9, 10 and 12 all feed anspruchJahr, and a later numeric column
                    ' overwrites an earlier one, e.g. 100, empty and 150 give 150.
                    If IsNumeric("" & varr(9)) Then
                        .anspruchJahr = CSng(varr(9))
                    End If
                    If IsNumeric("" & varr(10)) Then
                        .anspruchJahr = CSng(varr(10))
                    End If
                    If IsNumeric("" & varr(11)) Then
                        .prozenzSatz = CSng(varr(11))
                    End If
                    If IsNumeric("" & varr(12)) Then
                        .anspruchJahr = CSng(varr(12))
                    End If
                    If IsDate("" & varr(13)) Then
                        .austrittDat = varr(13)
                    Else
                        .austrittDat = Nothing
                    End If
                    ' Without a date, rgfDienstzeit is the default Date in year 1, so in
                    ' putDataDIHKavo its year minus the birth year is not positive and no vector
                    ' is built.
                    If IsDate("" & varr(16)) Then
                        .rgfDienstzeit = CDate(varr(16))
                    Else
                        .rgfDienstzeit = Nothing
                    End If
                    Dim tlu As String = "" & varr(14)
                    tlu = tlu.Trim

                    ' Unknown codes leave personenGruppe empty, so no group branch in
                    ' putDataDIHKavo matches.
                    Select Case tlu
                        Case "A"
                            .personenGruppe = "Aktive(r)"
                        Case "uA"
                            .personenGruppe = "ehem. Aktive(r)"
                        Case "R"
                            .personenGruppe = "Rentner(in)"
                        Case "W"
                            .personenGruppe = "Witwe(r)"
                        Case "WA"
                            .personenGruppe = "Waise"
                    End Select

                    ' A commitment date earlier than the entry date is raised to the entry date,
                    ' and a missing commitment date takes the entry date.
                    If IsDate("" & varr(17)) Then
                        .zusageDat = varr(17)
                        If CDate(.zusageDat) < CDate(.eintrittsDatum) Then
                            .zusageDat = .eintrittsDatum
                        End If
                    Else
                        .zusageDat = .eintrittsDatum
                    End If
                    ' The column count field is always converted; text that is not a number throws
                    ' and is reported through the catch.
                    bestandTORLALIN.anzRenten = CSng(varr(18))
                    .typ = "AVO"
                End With
                Return True
            Catch ex As Exception
                schreibe_fehler(zeile, ex.Message)
                Return False
            End Try
        Else
            Try
                Dim spalte4Numerisch As Integer
                Dim spalte5Numerisch As Integer
                ' The length checks keep short rows from indexing past the end; either numeric
                ' column is enough for the row to be read.
                If varr.Length > 4 AndAlso IsNumeric(varr(4)) Then
                    spalte4Numerisch = 1
                Else
                    spalte4Numerisch = 0
                End If
                If varr.Length > 5 AndAlso IsNumeric(varr(5)) Then
                    spalte5Numerisch = 1
                Else
                    spalte5Numerisch = 0
                End If
                If (spalte4Numerisch Or spalte5Numerisch) <> 0 Then

                    With bestandTORLALIN
                        .name = CStr(varr(1))
                        .vorname = CStr(varr(2))
                        ' Column 6 can be a full date or just a year number, e.g. 2012 becomes
                        ' 01.01.2012.
                        If varr.Length > 6 Then
                            If IsDate(varr(6)) Then
                                .datenAusJahr = CDate(varr(6))
                            Else
                                .datenAusJahr = DateSerial(CInt(varr(6)), 1, 1)
                            End If
                        Else
                            ' Without column 6 the module-level fallback year is used; a year
                            ' below 2000 is treated as not set, and the row fails.
                            If bssDIHKdatenAusJahr.Year < 2000 Then
                                schreibe_fehler(zeile, "'Daten aus Jahr' fehlt")
                                Return False
                            Else
                                .datenAusJahr = bssDIHKdatenAusJahr
                            End If
                        End If
                        .anspruchJahr = CSng("0" & varr(5))
                        .persNr = CLng(varr(0))
                        ' The year of the data becomes the billing key, e.g. "2012", so the
                        ' amounts of each year are summed separately by addBaustein.
                        .abrechnung = CStr(.datenAusJahr.Year)

                        ' Case-insensitive prefixes of the contract type choose the amount kind,
                        ' e.g. "AG-Beitrag" sets isAG and "Matching" sets isMatching.
                        If varr(4).ToLower.StartsWith("ag") Then
                            .isAG = True
                        End If
                        If varr(4).ToLower.StartsWith("match") Then
                            .isMatching = True
                        End If
                        If varr(4).ToLower.StartsWith("entgelt") Then
                            .isEntgelt = True
                        End If

                        .vertragsArt = CStr(varr(4))
                        .vertragsKTO = CStr(varr(3))
                        .typ = "jahr"
                    End With
                End If

                Return True
            Catch ex As Exception
                schreibe_fehler(zeile, ex.Message)
                Return False
            End Try
        End If

    End Function

    ''' <summary>
    ''' Writes the current record into the dataset. Salary and AVO records are handed to their own
    ''' functions. A yearly record needs exactly one Person with that PersNr in any mandant, plus a
    ''' PersDyn row, and its amount is turned into an age-weighted Baustein. The function returns
    ''' "U" on success and "F" on errors, which are logged for the row.
    ''' </summary>
    Friend Function putDataTORLALIN(ByRef mds As clsMultiDS, ByVal zeile As Int32) As String
        Dim alter As Int32
        Dim baustein As Single
        Dim bemerkungen As String
        Dim bausteine As Collection
        Dim drPersDyn, drPerson As DataRow

        Dim t As DataTable = mds.get_DataTable("Person")
        Dim tdp As DataTable = mds.get_DataTable("PersDyn")
        Dim vPerson As DataView = t.DefaultView
        Dim vdp As DataView = tdp.DefaultView
        Dim vm As DataView = mds.get_DataTable("Mandant").DefaultView
        bausteine = Nothing
        Dim persid As Long
        Dim rf As Single

        Try
            If bestandTORLALIN.typ = "gehalt" Then
                Return putDataTORLALINGehalt(mds, zeile)
            End If
            If bestandTORLALIN.typ = "AVO" Then
                Return putDataDIHKavo(mds, zeile)
            End If

            ' PersNr is matched across all mandants, so a personnel number that occurs in two
            ' mandants fails as a duplicate.
            vPerson.RowFilter = " PersNr = '" & bestandTORLALIN.persNr & "'"
            If vPerson.Count = 0 Then
                schreibe_fehler(zeile, "Person nicht im Bestand: '" & bestandTORLALIN.persNr & "'")
                Return "F"
            End If
            If vPerson.Count > 1 Then
                schreibe_fehler(zeile, "PersNr = '" & bestandTORLALIN.persNr & "' mehrfach im Bestand")
                Return "F"
            End If
            drPerson = vPerson(0).Row
            persid = CLng(drPerson("id"))

            vdp.RowFilter = "persid=" & persid
            If vdp.Count = 0 Then
                Return False
            End If
            drPersDyn = vdp(0).Row

            Select Case drPerson("personengruppe")
                Case "Aktive(r)", "ehem. Aktive(r)"
                    ' Age is the difference of calendar years, e.g. data from 2012 and born 1970
                    ' give 42.
                    alter = bestandTORLALIN.datenAusJahr.Year - CDate(drPerson("gebdat")).Year
                    rf = TORLALIN.getRentenFaktor(alter)
                    ' A factor of 0 would turn every amount into a zero Baustein, so the row is
                    ' rejected instead.
                    If rf = 0 Then
                        schreibe_fehler(zeile, "Rentenfaktor für Alter " & alter & " ist 0")
                        Return "F"
                    End If
                    ' The yearly amount times the age factor in percent, rounded to cents, e.g.
                    ' 1200 with a factor of 3.5 gives 42.00.
                    baustein = General.runden(bestandTORLALIN.anspruchJahr * rf / 100, 2)
                    addBaustein(persid, bestandTORLALIN.abrechnung, baustein, bestandTORLALIN.isAG, bestandTORLALIN.isMatching, bestandTORLALIN.isEntgelt)
                    ' Recomputes the totals and writes ArWert, and for active people IrWert and
                    ' HrWert, from all stored Bausteine of the person.
                    bausteine = bausteine2Anwartschaft(persid, drPerson, drPersDyn, cache)
                ' Invalids, pensioners and orphans get no new Baustein; only their remarks are
                ' updated below.
                Case "Invalide"

                Case "Rentner(in)", "Versorgungsempfänger", "Waise", "Waise (lebensl. Zahlung)"

            End Select

            bemerkungen = CStr(drPerson("Bemerkungen") & "")
            ' The contract line is appended only if its account number is not in the remarks yet,
            ' so importing again does not repeat it.
            If bemerkungen.IndexOf(bestandTORLALIN.vertragsKTO) = -1 Then
                bemerkungen = bemerkungen & bestandTORLALIN.vertragsArt & " " & bestandTORLALIN.vertragsKTO & vbCrLf
            End If
            Try
                If bausteine IsNot Nothing Then
                    ' An existing "Erworben" entry is replaced by cutting the remarks at its first
                    ' occurrence, so any text after it is dropped; errors here are ignored.
                    If bemerkungen.IndexOf("Erworben") = -1 Then
                        bemerkungen = bemerkungen & vbCrLf & "Erworben: " & Format(bausteine("erworben"), "0.00") & "EUR"
                    Else
                        bemerkungen = bemerkungen.Substring(0, bemerkungen.IndexOf("Erworben")) & "Erworben: " & Format(bausteine("erworben"), "0.00") & "EUR"
                    End If
                End If
            Catch ex As Exception
            End Try
            ' Removes the blank lines that the appends above can create.
            bemerkungen = bemerkungen.Replace(vbCrLf & vbCrLf, vbCrLf)
            drPerson("Bemerkungen") = bemerkungen

            If bestandTORLALIN.fehlerText <> "" Then
                schreibe_fehler(zeile, bestandTORLALIN.fehlerText)
                Return "F"
            End If
            Return "U"
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try
    End Function

    ''' <summary>
    ''' Adds a Baustein to the person's row for the given year and kind and returns the new total of
    ''' that row; a zero amount changes nothing and returns 0.
    ''' </summary>
    Private Function addBaustein(ByVal persid As Int64, ByVal datum As String, ByVal baustein As Single, ByVal isAG As Boolean, ByVal isMatching As Boolean, ByVal isEntgelt As Boolean) As Single
        If baustein = 0 Then Return 0

        Dim row As DataRow
        Dim t As DataTable = mdsBausteine.get_DataTable("bausteineTORLALIN")
        Dim v As DataView = t.DefaultView
        v.RowFilter = ""
        ' The three flags are mutually exclusive in the records built here, so at most one of
        ' these filters takes effect.
        If isAG Then
            v.RowFilter = "isag=true AND persid=" & persid & " AND datum='" & datum & "'"
        End If
        If isMatching Then
            v.RowFilter = "ismatching=true AND persid=" & persid & " AND datum='" & datum & "'"
        End If
        If isEntgelt Then
            v.RowFilter = "isentgelt=true AND persid=" & persid & " AND datum='" & datum & "'"
        End If


        ' A row already loaded from the database (Unchanged) is deleted and replaced by a new one,
        ' so the first amount of a year in a run replaces the stored value. Rows added in the same
        ' run accumulate: two AG rows for 2012 with 40 and 20 give 60, and importing the file
        ' again gives 60 again instead of 120.
        If v.Count = 0 Then
            row = t.NewRow
            t.Rows.Add(row)
        Else
            row = v(0).Row
            If row.RowState = DataRowState.Unchanged Then
                row.Delete()
                row = t.NewRow
                t.Rows.Add(row)
            End If
        End If
        row("persid") = persid
        row("datum") = datum
        ' A new row's DBNull becomes "0" through the prefix, so its first amount starts from 0.
        row("baustein") = CSng("0" & row("baustein")) + baustein
        ' Only "jahr" records count as yearly; getSummBausteine reads only rows with isMon false.
        If bestandTORLALIN.typ = "jahr" Then
            row("ismon") = False
        Else
            row("ismon") = True
        End If
        row("isag") = isAG
        row("isMatching") = isMatching
        row("isEntgelt") = isEntgelt
        ' Clears the filter on the shared DefaultView for later readers.
        v.RowFilter = ""

        Return row("baustein")

    End Function

    ''' <summary>
    ''' Sums the person's yearly Bausteine into a collection. gesamt adds 12% to years up to 2010,
    ''' erworben is the plain sum, and aktjahr and jahresBausteinAG are the latest AG year and its
    ''' amount. Example: AG 2010 = 100 and AG 2011 = 120 give gesamt 232, erworben 220, aktjahr 2011
    ''' and jahresBausteinAG 120. With no rows the values are 0, 0, -1, 0 and False.
    ''' </summary>
    Friend Function getSummBausteine(ByVal persid As Int64) As Collection
        Dim summ As Single = 0
        Dim result As New Collection
        Dim erstj, wert, fak As Single
        Dim isplanung As Boolean
        Dim jm, akt, lastj As Int32
        Dim erworben As Single = 0
        erstj = 0
        akt = -1
        jm = 0
        wert = 0
        fak = 0
        Dim i As Int32 = 0
        erworben = 0
        lastj = -1
        Dim t As DataTable = mdsBausteine.get_DataTable("bausteineTORLALIN")
        Dim v As DataView = t.DefaultView
        v.RowFilter = "isMon=false AND persid=" & persid
        For i = 0 To v.Count - 1
            ' isPlanung in the result is the value of the last row read.
            isplanung = CBool(v(i)("isplanung"))
            erworben = erworben + CSng(v(i)("baustein"))
            ' datum is a text column, so the year text is converted to a number here.
            lastj = CInt(v(i)("datum"))
            If lastj > 2010 Then
                fak = 1.0
            Else

                ' Aufschlag 12% bis 2010 auf multiplizieren
                fak = 1.12
            End If
            summ = summ + (CSng(v(i)("baustein")) * fak)
            ' Strictly greater, so within the latest AG year only the first row's amount is kept.
            If v(i)("datum") > akt AndAlso CBool(v(i)("isag")) Then
                akt = lastj
                erstj = v(i)("baustein")
            End If
        Next
        v.RowFilter = ""
        result.Add(summ, "gesamt")
        result.Add(erstj, "jahresBausteinAG")
        result.Add(akt, "aktjahr")
        result.Add(erworben, "erworben")
        result.Add(isplanung, "isPlanung")
        Return result
    End Function

    ''' <summary>
    ''' Inserts or updates a person from a Bestand record within its mandant, returning "N" for new,
    ''' "U" for updated and "F" on errors. The record's yearly amount is stored as a Baustein first,
    ''' so the totals read later include it. PersDyn values are then set by person group; groups not
    ''' listed leave the PersDyn values as they were.
    ''' </summary>
    Friend Function putDataTORLALINBestand(ByRef mds As clsMultiDS, ByVal zeile As Int32) As String

        Dim drPerson As DataRow
        Dim drPersDyn As DataRow

        Dim t As DataTable = mds.get_DataTable("Person")
        Dim tdp As DataTable = mds.get_DataTable("PersDyn")
        Dim vPerson As DataView = t.DefaultView
        Dim vdp As DataView = tdp.DefaultView
        Dim vm As DataView = mds.get_DataTable("Mandant").DefaultView

        Dim bausteine As Collection
        Dim mandantId, persid As Long
        Dim persArt As String

        Dim result As String = ""
        ' Survivor share: HrWert is written as 55 percent of the pension.
        Dim HR_PS As Single = 0.55
        Try

            mandantId = sucheMandantId(bestandTORLALIN.mnr)
            vPerson.RowFilter = "MID = '" & mandantId & "' AND PersNr = '" & bestandTORLALIN.persNr & "'"
            If vPerson.Count = 0 Then
                drPerson = t.NewRow
                t.Rows.Add(drPerson)
                ' The new row gets its id from the dataset's sequence, and the same id links the
                ' PersDyn row and the Bausteine.
                persid = mds.GetNextSequence("Person", True)
                drPerson("id") = persid
                result = "N"
            Else
                drPerson = vPerson(0).Row
                persid = drPerson("id")
                result = "U"
            End If
            ' All three flags are false, and typ "jahr" stores the row as yearly under the billing
            ' year "2009".
            addBaustein(persid, bestandTORLALIN.abrechnung, bestandTORLALIN.anspruchJahr, False, False, False)
            drPerson("PersNr") = bestandTORLALIN.persNr
            drPerson("MID") = mandantId
            drPerson("DatumAnrBeg") = DBNull.Value
            drPerson("Fehlertext") = DBNull.Value
            drPerson("Gebdat") = bestandTORLALIN.gebdat
            drPerson("Geschlecht") = bestandTORLALIN.geschlecht
            drPerson("Name") = Trim(bestandTORLALIN.titel & " " & bestandTORLALIN.name)
            drPerson("Versorgungsart") = "Dynamik"
            drPerson("Personengruppe") = bestandTORLALIN.personenGruppe
            drPerson("DatumZusage") = screenToDb(bestandTORLALIN.zusageDat)
            drPerson("DatumErstZugang") = screenToDb(bestandTORLALIN.eintrittsDatum)
            drPerson("DatumAbgang") = bestandTORLALIN.austrittDat
            If CStr(drPerson("Bemerkungen") & "").ToString.IndexOf(bestandTORLALIN.vertragsKTO) = -1 Then
                drPerson("Bemerkungen") = drPerson("Bemerkungen") & bestandTORLALIN.vertragsArt & " " & bestandTORLALIN.vertragsKTO & vbCrLf
            End If
            ' RenteAb is written only when the stored text parses as a date.
            If IsDate(bestandTORLALIN.renteAb) Then
                drPerson("RenteAb") = bestandTORLALIN.renteAb
            End If
            vdp.RowFilter = "persid=" & persid
            ' A missing PersDyn row is created, so each person has exactly one after this step.
            If vdp.Count = 0 Then
                drPersDyn = tdp.NewRow
                tdp.Rows.Add(drPersDyn)

            Else
                drPersDyn = vdp(0).Row
            End If



            drPersDyn("persid") = persid

            bausteine = getSummBausteine(persid)

            persArt = bestandTORLALIN.personenGruppe
            Select Case persArt
                Case "Aktive(r)", "ehem. Aktive(r)"
                    drPersDyn("ArJN") = True
                    drPersDyn("IrJN") = True
                    drPersDyn("IrhJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArhJN") = False
                    drPersDyn("IrAbgekuerzt") = False
                    ' Active and former active people get their whole summed Bausteine as the
                    ' old-age value, with 100% invalidity and 55% survivor benefit.
                    drPersDyn("ArWert") = bausteine("gesamt")
                    drPersDyn("ArRenDynProz") = 0
                    drPersDyn("ArhWert") = 0
                    drPersDyn("ArhWert") = 0
                    drPersDyn("ArhRenDynProz") = 0
                    drPersDyn("IrWert") = 100
                    drPersDyn("IrWertArt") = "%"
                    drPersDyn("IrRenDynProz") = 0
                    drPersDyn("IrhWert") = 0
                    drPersDyn("IrhRenDynProz") = 0
                    drPersDyn("HrWert") = HR_PS * 100
                    drPersDyn("HrWertArt") = "%"
                    drPersDyn("HrRenDynProz") = 0
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"
                    drPersDyn("StgRenDynProz") = 0
                Case "Rentner(in)", "Versorgungsempfänger"
                    fillRentenEintrittRentner(drPerson)
                    drPersDyn("ArJN") = True
                    drPersDyn("ArWert") = bausteine("gesamt")
                    drPersDyn("IrJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = HR_PS * 100
                    drPersDyn("HrWertArt") = "%"
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"

                ' Widow(er)s and orphans with lifelong payment get the summed amount as a fixed
                ' survivor pension in EUR.
                Case "Witwe(r)", "Waise (lebensl. Zahlung)"
                    drPersDyn("ArJN") = True
                    drPersDyn("IrJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = bausteine("gesamt")
                    drPersDyn("HrWertArt") = "EUR"
                Case "Waise"
                    drPersDyn("ArJN") = True
                    drPersDyn("IrJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = bausteine("gesamt")
                    drPersDyn("HrWertArt") = "EUR"
                    ' Orphans also get their end-of-pension date cleared.
                    drPerson("RenteBis") = DBNull.Value
                Case "Invalide"
                    drPersDyn("ArJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrJN") = True
                    drPersDyn("IrWert") = bausteine("gesamt")
                    drPersDyn("IrWertArt") = "EUR"
                    drPersDyn("HrJN") = True
                    drPersDyn("HrWert") = HR_PS * 100
                    drPersDyn("HrWertArt") = "%"
                    drPersDyn("StgJN") = False
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"

            End Select
            If bestandTORLALIN.fehlerText <> "" Then
                schreibe_fehler(zeile, bestandTORLALIN.fehlerText)
                Return "F"
            End If

            Return result
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try
    End Function
#End Region
#Region "TORLALINGehalt"
    ''' <summary>
    ''' Only checks that column 5 holds a date; the Boolean result converts to the text "True" or
    ''' "False".
    ''' </summary>
    Friend Function testGueltigBestandTORLALIN(ByVal varr() As String, ByVal zeile As Int32) As String

        If Not IsDate(varr(5)) Then
            schreibe_fehler(zeile, "Geburtsdatum fehlt")

            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Follows the layout detection of getDataTORLALIN. Two columns must both be numeric, a
    ''' 21-column row needs a numeric column 18, and any other row a numeric column 5. An index
    ''' error on a short row is caught and the row counts as invalid.
    ''' </summary>
    Friend Function testGueltigTORLALIN(ByVal varr() As String, ByVal zeile As Int32) As String
        Try

            If varr.Length = 2 Then
                If IsNumeric(varr(0)) And IsNumeric(varr(1)) Then

                    Return True
                Else
                    Return False

                End If
            End If
            If varr.Length = 21 Then
                If IsNumeric(varr(18)) Then Return True
            End If
            If IsNumeric(varr(5)) Then Return True

        Catch ex As Exception
        End Try
        schreibe_fehler(zeile, "ungültige Zeile")
        Return False
    End Function

    ''' <summary>
    ''' Projects the earned amount arwert forward. For each year after datenAusJahr up to startJahr
    ''' + 9 it adds bausteinAG times the age factor in percent, rounded to cents, and it stops after
    ''' the year before retirement. Example: datenAusJahr 2012 and startJahr 2008 add the years 2013
    ''' to 2017 at ages alter+1 to alter+5. When startJahr + 9 is not after datenAusJahr, arwert is
    ''' returned unchanged.
    ''' </summary>
    Friend Function getIrWert(ByVal gebdat As Date, ByVal renteneintrittsalter As Int32, ByVal startJahr As Int32, ByVal arwert As Single, ByVal bausteinAG As Single, ByVal datenAusJahr As Integer, ByVal alter As Integer, Optional ByVal chek As Boolean = False) As Single
        Dim bistro As Single
        Dim i As Int32
        Dim jendePlan As Int32
        Dim wertAlleJahre As Single = arwert
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("Startwert: " & wertAlleJahre)
        ' Last planned year: the year of the month before retirement, e.g. retirement on
        ' 01.01.2035 gives 2034.
        jendePlan = DateAdd(DateInterval.Month, -1, RentenEintritt.getRentenEintrittsDatum(renteneintrittsalter, gebdat)).Year
        For i = datenAusJahr + 1 To startJahr + 9
            alter += 1
            bistro = General.runden(bausteinAG * TORLALIN.getRentenFaktor(alter) / 100, 2)
            sb.AppendLine(" " & i & "   " & bistro)
            wertAlleJahre += bistro
            ' The year jendePlan is still added before the loop ends.
            If i = jendePlan Then
                Exit For
            End If

        Next

        ' With chek set, the step-by-step calculation is shown in a message box for checking.
        If chek Then
            sb.AppendLine(" = " & General.runden(wertAlleJahre, 2))
            MsgBox(sb.ToString)
        End If
        Return wertAlleJahre

    End Function


#End Region


    ''' <summary>
    ''' Opens the Bausteine table and creates it if loading fails. When the isAG column is missing,
    ''' the column is added, the 2010 rows are deleted and the table is loaded again. Errors are
    ''' skipped through Resume Next, so the function returns True even if a step failed.
    ''' </summary>
    Friend Function openBausteineMDS(ByVal hpr5Conn As clsConn) As Boolean
        On Error Resume Next
        Err.Clear()
        mdsBausteine = New clsMultiDS("select * from bausteineTORLALIN", "bausteineTORLALIN", hpr5Conn, False, Nothing, False)
        If Err.Number <> 0 Then
            hpr5Conn.CallSQL("Create Table bausteineTORLALIN (id counter primary key not null,persid long, datum varchar(10),baustein single,isMon bit)", True, False)
            mdsBausteine = New clsMultiDS("select * from bausteineTORLALIN", "bausteineTORLALIN", hpr5Conn, False, Nothing, False)

        End If
        Dim t As DataTable = mdsBausteine.get_DataTable("bausteineTORLALIN")
        If Not t.Columns.Contains("isAG") Then
            hpr5Conn.CallSQL("alter table bausteineTORLALIN add isAG bit", True, False)
            hpr5Conn.CallSQL("delete from bausteineTORLALIN where datum='2010'", True, False)
            mdsBausteine = New clsMultiDS("select * from bausteineTORLALIN", "bausteineTORLALIN", hpr5Conn, False, Nothing, False)

        End If
        Return True
    End Function

    ''' <summary>
    ''' Inserts or updates a person from an AVO record and returns "N", "U" or "F". Here persid
    ''' holds the mandant id from the lookup, and dPs holds the person id. For active people with a
    ''' service start date, it also builds and saves the age vector in persvek.
    ''' </summary>
    Private Function putDataDIHKavo(ByRef mds As clsMultiDS, ByVal zeile As Int32) As String
        Dim WertAR As Single
        Dim drPerson As DataRow
        Dim drPersDyn As DataRow
        Dim j, voip As Int32

        Dim t As DataTable = mds.get_DataTable("Person")
        Dim tdp As DataTable = mds.get_DataTable("PersDyn")
        Dim vPerson As DataView = t.DefaultView
        Dim vdp As DataView = tdp.DefaultView
        Dim vm As DataView = mds.get_DataTable("Mandant").DefaultView
        Dim dPs, persid As Long
        Dim ag_pk_ps As Single()
        Dim dyn As Single()

        Dim result As String = ""
        Try
            persid = sucheMandantId(bestandTORLALIN.mandantName)


            vPerson.RowFilter = "MID = '" & persid & "' AND PersNr = '" & bestandTORLALIN.persNr & "'"

            If vPerson.Count = 0 Then
                drPerson = t.NewRow
                t.Rows.Add(drPerson)
                dPs = mds.GetNextSequence("Person", True)
                drPerson("id") = dPs
                result = "N"
            Else
                drPerson = vPerson(0).Row
                dPs = drPerson("id")
                result = "U"
            End If

            drPerson("PersNr") = bestandTORLALIN.persNr
            drPerson("MID") = persid
            drPerson("DatumAnrBeg") = DBNull.Value
            drPerson("Fehlertext") = DBNull.Value
            drPerson("Gebdat") = bestandTORLALIN.gebdat
            WertAR = 0.55
            drPerson("Geschlecht") = bestandTORLALIN.geschlecht
            drPerson("Name") = Trim(bestandTORLALIN.titel & " " & bestandTORLALIN.name)
            drPerson("Versorgungsart") = "Dynamik"
            drPerson("Personengruppe") = bestandTORLALIN.personenGruppe
            drPerson("DatumZusage") = screenToDb(bestandTORLALIN.zusageDat)
            drPerson("DatumErstZugang") = screenToDb(bestandTORLALIN.eintrittsDatum)
            drPerson("DatumAbgang") = bestandTORLALIN.austrittDat
            ' Survivors get RenteAb cleared; other groups get the fixed 65 from getDataTORLALIN
            ' when it is numeric.
            Select Case bestandTORLALIN.personenGruppe
                Case "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)"
                    drPerson("RenteAb") = DBNull.Value

                Case Else
                    If IsNumeric(bestandTORLALIN.renteAb) Then drPerson("RenteAb") = bestandTORLALIN.renteAb
            End Select


            vdp.RowFilter = "persid=" & dPs
            If vdp.Count = 0 Then
                drPersDyn = tdp.NewRow
                tdp.Rows.Add(drPersDyn)

            Else
                drPersDyn = vdp(0).Row
            End If

            drPersDyn("persid") = dPs

            Select Case bestandTORLALIN.personenGruppe
                Case "Aktive(r)", "ehem. Aktive(r)"
                    drPersDyn("ArJN") = True
                    drPersDyn("IrJN") = True
                    drPersDyn("IrhJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArhJN") = False
                    drPersDyn("IrAbgekuerzt") = False

                    ' The yearly amount times 13, e.g. 100 gives 1300.
                    drPersDyn("ArWert") = bestandTORLALIN.anspruchJahr * 13
                    drPersDyn("ArRenDynProz") = 0
                    drPersDyn("ArhWert") = 0
                    drPersDyn("ArhWert") = 0
                    drPersDyn("ArhRenDynProz") = 0
                    drPersDyn("IrWert") = 100
                    drPersDyn("IrWertArt") = "%"
                    drPersDyn("IrRenDynProz") = 0
                    drPersDyn("IrhWert") = 0
                    drPersDyn("IrhRenDynProz") = 0
                    drPersDyn("HrWert") = WertAR * 100
                    drPersDyn("HrWertArt") = "%"
                    drPersDyn("HrRenDynProz") = 0
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"
                    drPersDyn("StgRenDynProz") = 0

                    ' The retirement age for the vector comes from RenteAb, with 65 as the
                    ' default.
                    If IsNumeric("" & drPerson("RenteAb")) Then
                        voip = CInt(drPerson("RenteAb"))
                    Else
                        voip = 65
                    End If
                    ' Only "Aktive(r)" get a vector; former active people have their persvek rows
                    ' removed.
                    If bestandTORLALIN.personenGruppe = "Aktive(r)" Then
                        If DateAndTime.Year(bestandTORLALIN.rgfDienstzeit) - DateAndTime.Year(bestandTORLALIN.gebdat) > 0 Then

                            j = vmb.F_AlterVT(bestandTORLALIN.gebdat, bestandTORLALIN.rgfDienstzeit)

                            drPerson("DatumAnrBeg") = bestandTORLALIN.rgfDienstzeit
                            ' Commitments after 1992 use the new vector alone. Older ones take,
                            ' age by age, the larger of the new vector and the old one, whose 1992
                            ' age is 1992 minus the birth year, e.g. 42 for someone born in 1950.
                            If IsDate(bestandTORLALIN.zusageDat) AndAlso CDate(bestandTORLALIN.zusageDat).Year > 1992 Then
                                dyn = getTORLALINVektor(j, voip)
                            Else
                                dyn = getTORLALINVektor(j, voip)
                                ag_pk_ps = getTORLALINVektorAlt(j, voip, 1992 - CInt(DateAndTime.Year(bestandTORLALIN.gebdat)))
                                For i = 0 To 115
                                    If ag_pk_ps(i) > dyn(i) Then dyn(i) = ag_pk_ps(i)
                                Next
                            End If

                            ' CDate on DatumErstZugang and DatumZusage throws when either is
                            ' empty, and the row is then reported as failed through the catch.
                            saveTORLALINVektor(dyn, CLng(drPersDyn("persid")), CDate(drPerson("gebdat")).Year + voip, CDate(drPerson("DatumErstZugang")), CDate(drPerson("gebdat")), CDate(drPerson("DatumZusage")), voip, mds)
                        End If
                    Else
                        deleteVektor(drPersDyn("persid"), mds)
                    End If
                Case "Rentner(in)", "Versorgungsempfänger"
                    fillRentenEintrittRentner(drPerson)

                    drPersDyn("ArJN") = True
                    drPersDyn("ArWert") = bestandTORLALIN.anspruchJahr
                    drPersDyn("IrJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = WertAR * 100
                    drPersDyn("HrWertArt") = "%"
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"
                Case "Witwe(r)", "Waise (lebensl. Zahlung)"
                    drPersDyn("ArJN") = True
                    drPersDyn("IrJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = bestandTORLALIN.anspruchJahr
                    drPersDyn("HrWertArt") = "EUR"
                Case "Waise"
                    drPersDyn("ArJN") = True
                    drPersDyn("IrJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = bestandTORLALIN.anspruchJahr
                    drPersDyn("HrWertArt") = "EUR"
                    drPerson("RenteBis") = DBNull.Value
                Case "Invalide"
                    drPersDyn("ArJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrJN") = True
                    drPersDyn("IrWert") = bestandTORLALIN.anspruchJahr
                    drPersDyn("IrWertArt") = "EUR"
                    drPersDyn("HrJN") = True
                    drPersDyn("HrWert") = WertAR * 100
                    drPersDyn("HrWertArt") = "%"
                    drPersDyn("StgJN") = False
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"

            End Select

            If bestandTORLALIN.fehlerText <> "" Then
                schreibe_fehler(zeile, bestandTORLALIN.fehlerText)
                Return "F"
            End If
            Return result
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try
    End Function

    ''' <summary>
    ''' Sets the salary of the first Person whose PersNr matches, across all mandants; an unknown
    ''' number is logged and returns "F".
    ''' </summary>
    Private Function putDataTORLALINGehalt(ByRef mds As clsMultiDS, ByVal zeile As Int32) As String
        Dim drPerson As DataRow

        Dim t As DataTable = mds.get_DataTable("Person")
        Dim v As DataView = t.DefaultView

        Dim result As String = ""
        Try
            v.RowFilter = "  PersNr = '" & bestandTORLALIN.persNr & "'"

            If v.Count = 0 Then
                schreibe_fehler(zeile, "Mitarbeiter " & bestandTORLALIN.persNr & " nicht im Bestand")
                Return "F"
            Else
                drPerson = v(0).Row
                drPerson("gehalt") = bestandTORLALIN.anspruchEntgelt
                Return "U"
            End If

        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try
    End Function

    ''' <summary>
    ''' Works like bssMnrTORLALINBestand but only for 21-column AVO rows, with the mandant name
    ''' taken from column 1; rows of any other length return "X" without a lookup.
    ''' </summary>
    Friend Function bssMnrTORLALIN(ByVal varr() As String, ByRef mds As clsMultiDS) As String
        ''achtung diese Datei kann nicht gegen andere Bestände gefahren werden
        On Error GoTo l0

        If varr.Length <> 21 Then Return "X"
        Dim bsname As String = varr(1)

        If Not notMandantExists.Contains(bsname) Then

            Dim tb As DataTable = mds.get_DataTable("Mandant")
            Dim v As DataView = tb.DefaultView
            Dim result As Boolean

            If tb.Rows.Count = 0 Then
                result = False
            Else
                v.RowFilter = "Mitglied = '" & bsname.Replace("'", "''") & "'"
                If v.Count = 0 Then
                    result = False
                Else
                    result = True
                End If
                v.RowFilter = ""
            End If
            If Not result Then
                Dim dr As DataRow = tb.NewRow
                With dr
                    .Item("MandantName") = bsname
                    .Item("Mitglied") = bsname
                    .Item("MandantPLZ") = DBNull.Value
                    .Item("MandantStrasse") = DBNull.Value
                    .Item("MandantOrt") = DBNull.Value
                    .Item("BilMon") = DBNull.Value
                    ' The org unit is read from the Bestand position 16 of the AVO row.
                    .Item("Orgeinheit") = varr(TORLALINIndex.orgeinheit)

                End With

                If CStr(dr("MandantName") & "").ToString.Length > 50 Then
                    dr("MandantName") = dr("MandantName").ToString.Substring(0, 50)
                End If
                If CStr(dr("Mitglied") & "").ToString.Length > 50 Then
                    dr("Mitglied") = dr("Mitglied").ToString.Substring(0, 50)
                End If
                If CStr(dr("MandantPLZ") & "").ToString.Length > 15 Then
                    dr("MandantPLZ") = dr("MandantPLZ").ToString.Substring(0, 15)
                End If
                If CStr(dr("MandantStrasse") & "").ToString.Length > 50 Then
                    dr("MandantStrasse") = dr("MandantStrasse").ToString.Substring(0, 50)
                End If
                If CStr(dr("MandantOrt") & "").ToString.Length > 50 Then
                    dr("MandantOrt") = dr("MandantOrt").ToString.Substring(0, 50)
                End If
                If CStr(dr("Orgeinheit") & "").ToString.Length > 50 Then
                    dr("Orgeinheit") = dr("Orgeinheit").ToString.Substring(0, 50)
                End If

                tb.Rows.Add(dr)
                mds.Update("Mandant")
                notMandantExists.Add(False, bsname)
            Else
                notMandantExists.Add(True, bsname)
            End If
        End If
        Return bsname
l0:
        Return ""
    End Function
    ''' <summary>
    ''' Writes the summed Bausteine into PersDyn and returns the totals; only for active people with
    ''' at least one AG year are IrWert and HrWert derived as EUR amounts.
    ''' </summary>
    Friend Function bausteine2Anwartschaft(ByVal persId As Int64, ByRef drPerson As DataRow, ByRef drPersDyn As DataRow, renteCache As cache) As Collection
        Dim bausteine As Collection = getSummBausteine(persId)
        Dim alterImAusJahr As Int32

        drPersDyn("arwert") = bausteine("gesamt")
        ' Age in the latest AG year, e.g. 2011 minus birth year 1975 gives 36.
        If drPerson("personengruppe") = "Aktive(r)" And bausteine("aktjahr") > -1 Then
            alterImAusJahr = bausteine("aktjahr") - CDate(drPerson("gebdat")).Year

            Dim rf As Single = TORLALIN.getRentenFaktor(alterImAusJahr)
            ' monatliche anw. vom jahresbaustein ableiten

            Dim jbLogisch As Single = bausteine("jahresBausteinAG") * 100 / rf
            ' The AG amount times 100 divided by the factor reverses the factor used in
            ' putDataTORLALIN. When that year is the entry year, the partial year is scaled to
            ' twelve months: entry on 15.04 gives m = 13 - 4 - 0.5 = 8.5, so the value is
            ' multiplied by 12/8.5.
            If bausteine("aktjahr") = CDate(drPerson("DatumErstZugang")).Year Then
                Dim m As Single = 13 - CDate(drPerson("DatumErstZugang")).Month
                If CDate(drPerson("DatumErstZugang")).Day > 10 Then
                    m = m - 0.5
                End If
                jbLogisch = jbLogisch / m * 12
            End If
            drPersDyn("IrWertArt") = "EUR"
            Dim jahr As Int32
            ' Commitments after 2003 count from the commitment year, older ones from the entry
            ' year; getIrWert projects up to nine years after that start.
            If CDate(drPerson("DatumZusage")) > DateSerial(2003, 12, 31) Then
                jahr = CDate(drPerson("DatumZusage")).Year
            Else
                jahr = CDate(drPerson("DatumErstZugang")).Year

            End If
            drPersDyn("IrWert") = getIrWert(CDate(drPerson("gebdat")), RentenEintritt.getRenteAbmitAnhebung("G", "", drPerson("gebdat"), drPerson("personengruppe") & "", "", "", "", Nothing, False, renteCache, False), jahr, bausteine("erworben"), jbLogisch, bausteine("aktjahr"), alterImAusJahr, False)
            ' The survivor value is 55% of the invalidity value, e.g. 1000 EUR gives 550 EUR.
            drPersDyn("hrwert") = drPersDyn("IrWert") * 0.55
            drPersDyn("hrwertart") = "EUR"
        End If
        Return bausteine
    End Function

End Module
