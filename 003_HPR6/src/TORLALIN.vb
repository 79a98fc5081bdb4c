''' <summary>
''' Adds salary-linked building-block amounts to per-age projection arrays for old-age, invalidity
''' and survivor benefits, and only for persons who have rows in bausteineTORLALIN. For each person,
''' initPersonTORLALIN must run first: it loads or refilters the block rows, sets isNVO, computes
''' akt_rentenfaktor and clears the trend vector and bausteineAG. For each year index,
''' addiereBausteineAR accumulates old-age amounts and stores the employer contribution in
''' bausteineAG. addiereBausteineIR later reads that contribution together with the old-age array
''' kept by prepareTORLALINAr, and addiereBausteineHR takes a fixed share of the kept invalidity
''' array. getHochrechnungMDS separately totals stored per-person values by year, and the last two
''' routines apply the life-expectancy factor.
''' </summary>
Module TORLALIN
#Region "Declarations"

    ''' <summary>
    ''' Cached view of planning rows plus the rows of the newest non-planning, non-monthly date;
    ''' initPersonTORLALIN refilters it per person, and setting it to Nothing forces a reload.
    ''' </summary>
    Friend dvBausteine As DataView = Nothing
    ''' <summary>
    ''' Newest datum read in initPersonTORLALIN; stays 0 if the table has no matching rows and is
    ''' then used as the year for the current factor's age.
    ''' </summary>
    Private maxJahr As Integer = 0
    Friend dvRentenfaktor As DataView = Nothing
    Friend torlalinPersid As Long = -1
    Friend bufAnhebungLebenserwartung As Single = 1.1
    ''' <summary>
    ''' Share of the invalidity value that addiereBausteineHR copies into the survivor array, e.g.
    ''' 1000 becomes 550.
    ''' </summary>
    Friend bufHRWertNvo As Single = 0.55
    Friend glob_BBG As Single
    Friend glob_TORLALIN_EntgeltTrend As Single
    Friend glob_TORLALIN_BBGTrend As Single
    ''' <summary>
    ''' Factor at age maxJahr minus birth year; non-planning salary blocks are divided by it in
    ''' addiereBausteineAR.
    ''' </summary>
    Friend akt_rentenfaktor As Single
    ''' <summary>
    ''' These three arrays are set only through the prepare routines while isNVO is true;
    ''' showHochrechnung needs all three.
    ''' </summary>
    Private rxiAR() As Double
    Private rxiIR() As Double
    Private rxiHR() As Double
    ''' <summary>
    ''' Reallocated with 116 slots at the first eligible year and then filled with the projected
    ''' annual salary per index.
    ''' </summary>
    Friend torlalinGehaltHochr() As Single
    ''' <summary>
    ''' Monthly salary; it is multiplied by 12 for annual values, and a value of 0 makes all three
    ''' addiere routines return their input unchanged.
    ''' </summary>
    Friend buf_TORLALIN_Akt_Gehalt As Single
    Friend isNVO As Boolean
    ''' <summary>
    ''' Count of trend years for the current person; any addiere call with an index not past
    ''' alterZumStichtag resets it to 0, but only addiereBausteineAR increments it.
    ''' </summary>
    Private erhoehungen As Integer
    Private isPlanung As Boolean
    ''' <summary>
    ''' Built lazily on the first addiereBausteineAR call per person; initPersonTORLALIN and
    ''' closeDIHKberechnung clear it.
    ''' </summary>
    Private ghTrendVektor() As Decimal
    ''' <summary>
    ''' Employer contribution per index, written by addiereBausteineAR and read by
    ''' addiereBausteineIR, so AR must run for an index before IR does.
    ''' </summary>
    Private bausteineAG() As Single
#End Region
    ''' <summary>
    ''' Returns silently unless all three arrays were stored, and passes the salary as an annual
    ''' amount (monthly times 12).
    ''' </summary>
    Friend Sub showHochrechnung()
        If rxiAR Is Nothing Then Return
        If rxiHR Is Nothing Then Return
        If rxiIR Is Nothing Then Return
        Dim frmTORLALINHochr As New frmTORLALINAnwartschaftEntwicklung(rxiAR, rxiIR, rxiHR, torlalinGehaltHochr, buf_TORLALIN_Akt_Gehalt * 12, vmb.buf_vdat, vmb.rgBerechnungsStichTag, vmb.buf_gebdat)
        frmTORLALINHochr.Show()

    End Sub
    ''' <summary>
    ''' Keeps the caller's array reference, so later changes the caller makes to that array are seen
    ''' here and by the other routines.
    ''' </summary>
    Friend Sub prepareTORLALINAr(ByVal rxi() As Double)
        If isNVO = False Then Return
        rxiAR = rxi
    End Sub
    Friend Sub prepareTORLALINIr(ByVal rxi() As Double)
        If isNVO = False Then Return
        rxiIR = rxi
    End Sub
    Friend Sub prepareTORLALINHr(ByVal rxi() As Double)
        If isNVO = False Then Return
        rxiHR = rxi
    End Sub
    Friend Function getDIHKrxiAr() As Double
        ' Reads the value one index past getEndAktiv; this needs prepareTORLALINAr to have stored
        ' an array first.
        Return rxiAR(vmb.getEndAktiv() + 1)
    End Function
    Friend Function getDIHKrxiHr() As Double
        Return rxiHR(vmb.getEndAktiv() + 1)
    End Function
    ''' <summary>
    ''' Works on one index i per call, and eligible calls are expected in increasing order because
    ''' erhoehungen counts them. Amounts are added cumulatively into rxi.
    ''' </summary>
    Friend Function addiereBausteineAR(ByVal rxi() As Double, ByVal alterZumStichtag As Integer, ByVal i As Integer, ByVal jahr As Integer) As Double()
        Try

            If buf_TORLALIN_Akt_Gehalt = 0 Then Return rxi
            If vmb.buf_sd_dv = "ehem. Aktive(r)" Then Return rxi
            ' Indices up to the reference age reset the trend counter, so the next eligible index
            ' starts counting again at 1.
            If i < alterZumStichtag + 1 Then erhoehungen = 0 : Return rxi
            If i > vmb.buf_Altersrente_ab Then Return rxi
            If CDate(vmb.buf_eintritt).Year >= jahr + 1 Then Return rxi
            ' After this increment the first eligible index sees 1, so salary and BBG are already
            ' raised by one year of trend there.
            erhoehungen += 1 'ist also 0 im ersten Jahr
            If erhoehungen = 1 Then
                ReDim torlalinGehaltHochr(115)
            End If

            Dim tmpAge As Integer = jahr - vmb.buf_gebdat.Year
            Dim tmpFaktor As Single = getRentenFaktor(tmpAge)
            ' The BBG compounds yearly, e.g. 90000 with a 2 percent trend and erhoehungen 3 gives
            ' 90000 * 1.02^3, about 95508.72.
            Dim tmpBBG As Single = glob_BBG * (1 + glob_TORLALIN_BBGTrend / 100) ^ erhoehungen
            Dim dr As DataRow
            Dim bb As Single, bz As Single
            Dim tmpHochrechnung As Single
            Dim a As Single
            Dim z As Single
            ' Each row overwrites bz, bb and the salary, so with several rows the last matching
            ' row wins.
            For counter As Integer = 0 To dvBausteine.Count - 1  'Annahme nur eine Zeile pro Person
                dr = dvBausteine(counter).Row
                If CBool(dr("isentgelt")) = True Then
                    If CBool(dr("isplanung")) = True Then
                        ' Planning blocks count at 12 percent, while other blocks are divided by
                        ' the current factor so that they can be rescaled by the age factor below.
                        bz = dr("baustein") * 0.12
                    Else
                        bz = dr("baustein") / akt_rentenfaktor
                    End If
                End If
                If CBool(dr("isag")) = True Then
                    ' Annual projected salary, rounded to 2 places; without any isag row it stays
                    ' 0 for this call.
                    tmpHochrechnung = General.runden(buf_TORLALIN_Akt_Gehalt * 12 * (1 + glob_TORLALIN_EntgeltTrend / 100) ^ erhoehungen, 2)

                    If tmpHochrechnung > tmpBBG Then
                        ' Here 3 percent applies up to the BBG and 13 percent above it, e.g.
                        ' salary 100000 and BBG 90000 give 1300 + 2700 = 4000.
                        bb = ((tmpHochrechnung - tmpBBG) * 0.13 + tmpBBG * 0.03)
                    Else
                        bb = tmpHochrechnung * 0.03

                    End If
                    torlalinGehaltHochr(i) = tmpHochrechnung

                End If

            Next
            ' Half of bz, capped so that a * 100 never exceeds 1 percent of salary, e.g. salary
            ' 100000 caps a at 10, so bz 30 gives 10 instead of 15.
            a = bz / 2
            If a * 100 > tmpHochrechnung * 0.01 Then a = (tmpHochrechnung * 0.01) / 100

            ' Stored before the age factor is applied, because addiereBausteineIR expects the
            ' unscaled contribution.
            bausteineAG(i) = bb
            ' Only bb is divided by 100 after the factor, e.g. 4000 with factor 5 gives 200. The
            ' three parts are rounded separately, summed and rounded again.
            bb = bb * tmpFaktor / 100
            a = a * tmpFaktor
            bz = bz * tmpFaktor
            bb = General.runden(bb, 2)
            a = General.runden(a, 2)
            bz = General.runden(bz, 2)
            z = General.runden(bb + a + bz, 2)
            ' Scaled by the number of pensions; addiereBausteineIR divides the old-age value by
            ' the same count.
            z *= vmb.buf_anz_renten

            ' Hochrechnung mit Trend über die vollen Jahre
            If ghTrendVektor Is Nothing Then ghTrendVektor = Bilmog.gehaltsTrendVektor(If(isPlanung = True, CInt(vmb.f_Alter(vmb.buf_gebdat, vmb.buf_sd_zusdat, "G")), CInt(vmb.xm)), vmb.buf_Altersrente_ab)
            z = z * System.Convert.ToSingle(ghTrendVektor(i))

            ' Adding to every later index through 114 makes each year's increment carry into all
            ' following years, and index 115 is never touched.
            For counter As Integer = i To 114
                rxi(counter) += z
            Next
        Catch ex As Exception
            ' On error the message is shown and rxi is returned with whatever was already added.
            MsgBox("Fehler in Zeile 27: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Return rxi
    End Function
    ''' <summary>
    ''' Must run before any addiere call for the person, because it sets isNVO, the factor,
    ''' bausteineAG and the cleared trend vector.
    ''' </summary>
    Friend Sub initPersonTORLALIN(ByVal persid As Long, ByRef drPerson As DataRow, ByRef drPersDyn As DataRow, ByVal cache As cache)
        torlalinPersid = persid
        ghTrendVektor = Nothing
        If dvBausteine Is Nothing Then
            ' Rows sorted newest first, so the first row gives maxJahr.
            Dim mdsBausteine As clsMultiDS = New clsMultiDS("select (datum) from bausteineTORLALIN where isPlanung=false AND ismon=false order by datum desc", "bausteineTORLALIN", GlobalVars.hpr5Conn)
            Dim dt As DataTable = mdsBausteine.DataTable("bausteineTORLALIN")
            If dt.Rows.Count > 0 Then maxJahr = dt.Rows(0)(0)
            mdsBausteine = New clsMultiDS("Select * from bausteineTORLALIN where isPlanung=true OR datum='" & maxJahr & "'", "bausteineTORLALIN", GlobalVars.hpr5Conn)
            dvBausteine = mdsBausteine.DataTable("bausteineTORLALIN").DefaultView
        Else
            ' Clears the previous person's filter before applying the new one.
            dvBausteine.RowFilter = ""
        End If
        dvBausteine.RowFilter = "persid=" & persid
        ' A person counts as building-block (NVO) only if at least one row matches the persid.
        If dvBausteine.Count = 0 Then isNVO = False Else isNVO = True
        If isNVO = True Then
            akt_rentenfaktor = getRentenFaktor(maxJahr - vmb.buf_gebdat.Year)
            ReDim bausteineAG(115)
            If vmb.buf_sd_dv = "Aktive(r)" Or vmb.buf_sd_dv = "ehem. Aktive(r)" Then
                ' Only active and former active persons get base values; they are copied into the
                ' buffers before a planning case zeroes them.
                Dim drBase As Collection = bssTORLALIN.bausteine2Anwartschaft(persid, drPerson, drPersDyn, cache)
                vmb.buf_arbasiswert = drPersDyn("arwert")   'sind auf 0 gesetzt
                vmb.buf_irbasiswert = drPersDyn("irwert")
                vmb.buf_hrbasiswert = drPersDyn("hrwert")
                ' For planning persons the arr, irr and hr base values are zeroed both in the row
                ' and in the buffers.
                If CBool(drBase("isPlanung")) = True Then
                    isPlanung = True
                    drPersDyn("arwert") = 0
                    drPersDyn("irwert") = 0
                    drPersDyn("hrwert") = 0
                    vmb.buf_arbasiswert = 0
                    vmb.buf_irbasiswert = 0
                    vmb.buf_hrbasiswert = 0
                Else
                    isPlanung = False
                    Dim tmpBem As String = drPerson("Bemerkungen") & ""
                    Try
                        ' Text from the first "Erworben" onwards is replaced with the newly
                        ' formatted amount, and if the word is missing a new line is appended.
                        ' Errors while building the text are ignored.
                        If tmpBem.IndexOf("Erworben") = -1 Then
                            tmpBem += vbNewLine & "Erworben: " & Format(drBase("erworben"), "0.00") & " EUR"
                        Else
                            tmpBem = tmpBem.Substring(0, tmpBem.IndexOf("Erworben")) & "Erworben: " & Format(drBase("erworben"), "0.00") & " EUR"
                        End If
                    Catch ex As Exception

                    End Try
                    ' Collapses doubled line breaks, e.g. when the remarks already ended with a
                    ' line break before the appended line.
                    tmpBem = tmpBem.Replace(vbNewLine & vbNewLine, vbNewLine)
                    drPerson("Bemerkungen") = tmpBem
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Clears the cached views, the block data and the trend vector, so the next init or factor
    ''' lookup reloads them.
    ''' </summary>
    Friend Sub closeDIHKberechnung()
        dvBausteine = Nothing
        dvRentenfaktor = Nothing
        bssTORLALIN.mdsBausteine = Nothing
        ghTrendVektor = Nothing
    End Sub
    ''' <summary>
    ''' Loads the factor table once, filters it to one age and returns the first factor; a missing
    ''' age or an error gives 0. The view stays filtered afterwards.
    ''' </summary>
    Friend Function getRentenFaktor(ByVal alter As Integer) As Single
        Try
            If dvRentenfaktor Is Nothing Then
                Dim mdsRentenFaktor As clsMultiDS = New clsMultiDS("Select * from verrentungsfaktoren", "verrentungsfaktoren", GlobalVars.hpr5Conn)
                dvRentenfaktor = mdsRentenFaktor.DataTable("verrentungsfaktoren").DefaultView
            End If
            dvRentenfaktor.RowFilter = "age=" & alter
            If dvRentenfaktor.Count = 0 Then Return 0
            Return dvRentenfaktor(0)("faktor")
        Catch ex As Exception
            MsgBox("Fehler in Zeile 317: " & ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Unlike addiereBausteineAR, this runs for former active persons too, and it overwrites rather
    ''' than adds.
    ''' </summary>
    Friend Function addiereBausteineIR(ByVal rxi() As Double, ByVal alterZumStichtag As Integer, ByVal i As Integer, ByVal jahr As Integer, ByVal Cache As cache) As Double()
        Try
            If buf_TORLALIN_Akt_Gehalt = 0 Then Return rxi
            If i < alterZumStichtag + 1 Then erhoehungen = 0 : Return rxi
            If i > vmb.buf_Altersrente_ab Then Return rxi
            If CDate(vmb.buf_eintritt).Year >= jahr + 1 Then Return rxi
            Dim eintrJahr As Integer
            ' A zusdat after the end of 2003 supplies the year, e.g. 2010-05-01 gives 2010;
            ' otherwise the entry year is used.
            If CDate(vmb.buf_sd_zusdat) > DateSerial(2003, 12, 31) Then eintrJahr = CDate(vmb.buf_sd_zusdat).Year Else eintrJahr = CDate(vmb.buf_eintritt).Year
            Dim tmpAge As Integer = jahr - vmb.buf_gebdat.Year
            Dim tmpIrWert As Single
            If rxiAR Is Nothing = False Then
                ' The value is computed per pension from the stored old-age value and the employer
                ' contribution for this index, then scaled back by the pension count.
                tmpIrWert = bssTORLALIN.getIrWert(vmb.buf_gebdat, RentenEintritt.getRenteAbmitAnhebung("G", "", vmb.buf_gebdat, vmb.buf_sd_dv, "", "", "", Nothing, False, Cache, False), eintrJahr, rxiAR(i) / vmb.buf_anz_renten, bausteineAG(i), jahr, tmpAge, False)
                tmpIrWert *= vmb.buf_anz_renten

                ' Sets every index from i through 114 to the same value. Without a stored old-age
                ' array, rxi stays unchanged.
                For counter = i To 114
                    rxi(counter) = tmpIrWert
                Next
            End If
            Return rxi
        Catch ex As Exception
            MsgBox("Fehler in Zeile 157: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Return rxi
    End Function
    Friend Function addiereBausteineHR(ByVal rxi() As Double, ByVal alterZumStichtag As Integer, ByVal i As Integer, ByVal DIHKhrWert As Single, ByVal jahr As Integer) As Double()
        Try
            If buf_TORLALIN_Akt_Gehalt = 0 Then Return rxi
            If i < alterZumStichtag + 1 Then erhoehungen = 0 : Return rxi
            If i > vmb.buf_Altersrente_ab Then Return rxi
            If CDate(vmb.buf_eintritt).Year >= jahr + 1 Then Return rxi
            If rxiIR Is Nothing = False Then
                For counter = i To 114
                    ' Each index from i through 114 gets the share of the invalidity value at i,
                    ' so this needs prepareTORLALINIr to have run.
                    rxi(counter) = rxiIR(i) * bufHRWertNvo
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 220: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
        Return rxi
    End Function
    ''' <summary>
    ''' Builds one result row per year, or per year and client when jeMandant is true, from stored
    ''' values dated 1 to 20 years after each person's result date. A mid of -1 selects all clients.
    ''' </summary>
    Friend Function getHochrechnungMDS(ByVal mid As Long, ByVal jeMandant As Boolean) As DataSet
        Dim mds As New dsTORLALIN

        ' Every summed value is raised by this percentage, e.g. 2 turns 1000 into 1020.
        Dim tw As Single = rechengrundlagen.getDrRGa("RUFaktor", PrConst.defProjektSpez())
        Dim dtHochr As DataTable = mds.Tables(0)
        Dim dtTw As DataTable
        Dim dr As DataRow
        Dim f() As DataRow
        Dim rgSelect() As DataRow
        Dim drResult As DataRow
        Dim dvErg As DataView
        Dim rgStichtag As Date
        Dim rgRenteAbm As Date
        Dim mandantennummer As Long
        Dim msg As clsMultiDS
        If mid = -1 Then
            msg = New clsMultiDS("Select persnr,id,personengruppe,gebdat,renteab,mid  from person", "person", GlobalVars.hpr5Conn)
            msg.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw where persid in (select id from person)", "perstw")
            msg.Add("Select persid,ergstichtag, ergrenteab,ergRichttafel from perserg where persid in (select id from person)", "perserg")
            msg.Add("Select * from mandant", "mandant")
        Else
            msg = New clsMultiDS("Select id,personengruppe,gebdat,renteab,mid from person where mid=" & mid, "person", GlobalVars.hpr5Conn)
            msg.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw where persid in (select id from person where mid=" & mid & ")", "perstw")
            msg.Add("Select persid,ergstichtag,ergrenteab,ergRichttafel  from perserg where persid in (select id from person where mid=" & mid & ")", "perserg")
            msg.Add("Select * from mandant where id=" & mid, "mandant")
        End If
        dtTw = msg.DataTable("perstw")
        dvErg = msg.DataTable("perserg").DefaultView
        For Each drMandant As DataRow In msg.DataTable("mandant").Rows
            Dim drMand As dsTORLALIN.MandantRow = mds.Mandant.NewMandantRow
            drMand.id = drMandant("id")
            drMand.mandantName = drMandant("MandantName")
            drMand.mitglied = drMandant("mitglied")
            drMand.orgEinheit = "" & drMandant("orgEinheit")
            mds.Mandant.Rows.Add(drMand)
        Next
        For Each drPers As DataRow In msg.DataTable("person").Rows
            Try
                rgSelect = dtTw.Select("persid=" & drPers("id"))
                dvErg.RowFilter = "persid=" & drPers("id")
                ' Persons without a result row are skipped.
                If dvErg.Count = 0 Then Continue For
                rgRenteAbm = RentenEintritt.getRentenEintrittsDatum(CSng(dvErg.Item(0)("ErgRenteAb")), CDate(drPers("gebdat")))
                rgStichtag = dvErg.Item(0)("ergstichtag")

                For Each dr In rgSelect
                    ' Only dates strictly after the result date and before the same date 21 years
                    ' later are counted.
                    If dr("stichtag") > rgStichtag AndAlso dr("stichtag") < DateAdd(DateInterval.Year, 21, rgStichtag) Then
                        mandantennummer = drPers("mid")
                        If jeMandant = True Then
                            f = dtHochr.Select("Jahr=" & CDate(dr("stichtag")).Year & " AND mid=" & mandantennummer)
                        Else
                            ' Without jeMandant all clients share a year row, and mid ends up as
                            ' the last contributing person's client.
                            f = dtHochr.Select("Jahr=" & CDate(dr("stichtag")).Year)
                        End If
                        If f.Length = 0 Then
                            drResult = dtHochr.NewRow
                            dtHochr.Rows.Add(drResult)
                            drResult("jahr") = CDate(dr("stichtag")).Year
                            drResult("2005G") = 0
                            drResult("1998") = 0
                            drResult("2018G") = 0
                        Else
                            drResult = f(0)
                        End If
                        drResult("mid") = mandantennummer
                        ' A flag stays 1 once any contributing person uses that table.
                        If dvErg.Item(0)("ergRichttafel") & "" = "Heubeck2005G" Then drResult("2005G") = 1
                        If dvErg.Item(0)("ergRichttafel") & "" = "Heubeck1998" Then drResult("1998") = 1
                        If dvErg.Item(0)("ergRichttafel") & "" = "Heubeck2018G" Then drResult("2018G") = 1
                        Select Case drPers("personengruppe").ToString
                            Case "Aktive(r)", "Beamte auf Zeit"
                                If dr("stichtag") < rgRenteAbm Then
                                    ' Prefixing "0" turns empty or null values into 0 and leaves
                                    ' numbers intact, e.g. "123.5" becomes "0123.5", which is
                                    ' 123.5. Rows with both values 0 are skipped.
                                    If CSng("0" & dr("twg")) = 0 Then
                                        If CSng("0" & dr("bwg")) = 0 Then
                                            Continue For
                                        Else
                                            drResult("aktive") = CSng("0" & drResult("aktive")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                        End If

                                    Else
                                        ' For active persons before retirement, twg takes priority
                                        ' over bwg.
                                        drResult("aktive") = CSng("0" & drResult("aktive")) + CSng("0" & dr("twg")) * (1 + tw / 100)
                                    End If
                                    drResult("anzaktive") = CSng("0" & drResult("anzaktive")) + 1
                                Else
                                    drResult("rentner") = CSng("0" & drResult("rentner")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                    drResult("anzrentner") = CSng("0" & drResult("anzrentner")) + 1
                                End If
                            Case "ehem. Aktive(r)"
                                If dr("stichtag") < rgRenteAbm Then
                                    drResult("unverfallbar") = CSng("0" & drResult("unverfallbar")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                    drResult("anzunverfallbar") = CSng("0" & drResult("anzunverfallbar")) + 1
                                Else
                                    drResult("rentner") = CSng("0" & drResult("rentner")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                    drResult("anzrentner") = CSng("0" & drResult("anzrentner")) + 1
                                End If
                            Case "Rentner(in)", "Versorgungsempfänger"
                                drResult("rentner") = CSng("0" & drResult("rentner")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                drResult("anzrentner") = CSng("0" & drResult("anzrentner")) + 1
                            Case "Witwe(r)"
                                drResult("witwen") = CSng("0" & drResult("witwen")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                drResult("anzwitwen") = CSng("0" & drResult("anzwitwen")) + 1
                            Case "Invalide"
                                drResult("rentner") = CSng("0" & drResult("rentner")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                drResult("anzrentner") = CSng("0" & drResult("anzrentner")) + 1
                            Case "Waise", "Waise (lebensl. Zahlung)"
                                drResult("rentner") = CSng("0" & drResult("rentner")) + CSng("0" & dr("bwg")) * (1 + tw / 100)
                                drResult("anzrentner") = CSng("0" & drResult("anzrentner")) + 1
                        End Select

                    End If
                Next
            Catch ex As Exception

            End Try
        Next

        Return mds
    End Function
    Friend Sub schreibeTORLALINLebenserwartung(ByRef dtTw As DataTable)
        For Each dr As DataRow In dtTw.Rows
            ' Empty or null bwg becomes "0" and so counts as not positive, which gives those rows
            ' a null pfaktor.
            If "0" & dr("bwg") > 0 Then
                dr("pfaktor") = bufAnhebungLebenserwartung
            Else
                dr("pfaktor") = DBNull.Value
            End If
        Next
    End Sub
    Friend Function handleTORLALINLebenserwartung(ByVal buf_tw(,) As Double) As Double(,)
        ' Without the TORLALIN version the array is returned unchanged.
        If PrConst.TORLALINVersion = False Then Return buf_tw
        ' Scales rows 1 to 8 and columns 1 to 115 in place, so the caller's array changes too, and
        ' index 0 is left as it was.
        For j = 1 To 115
            For i = 1 To 8
                buf_tw(i, j) = buf_tw(i, j) * bufAnhebungLebenserwartung
            Next
        Next

        Return buf_tw
    End Function
End Module
