Public Module modLiquidität
    ''' <summary>
    ''' Type keys for the table builders. Lower-cased, they also form the prefixes of the vector
    ''' keys, so ladeVektoren's "Ar", "Ir" and "Hr" match them.
    ''' </summary>
    Private Const AR As String = "ar"
    Private Const IR As String = "ir"
    Private Const HR As String = "hr"
    Private Const IR_HR As String = "ir-hr"
    Private Const ATZ As String = "atz"
    Private Const JUB As String = "JUB"

    Private vektoren As Generic.Dictionary(Of String, Double)

    'Personenbezogene Basiswerte
    Public Class LiqJahr
        Public Property Stichtag As Date
        Public Property AlterAmSt As Double
        Public Property LiqAR As Double
        Public Property LiqIR As Double
        Public Property LiqHR As Double
        Public Property LiqJUB As Double
        Public Property LiqATZ As Double
    End Class

    'Ergebnis
    Public liqJahre(115) As LiqJahr

    'Ausgangswerte
    Private arBasis As Double
    Private rententrend As Double
    Private gehaltstrend As Double
    Private anzZahlungen As Double
    Private irBasis As Double
    Private hrBasis As Double

    Private irRelativ As Boolean
    Private hrRelativ As Boolean

    Private istInvalide As Boolean
    Private istHinterbliebene As Boolean
    Private istWaise As Boolean
    Private istRentner As Boolean

    Private waisenEndAlter As Double '25

    'Personenbezogen
    Private stichtagBasis As Date
    Private gebDat As Date
    Private geschlecht As String
    Private alterBasis As Double
    Private heubeckTafel As Heubeck
    Private rentenEintrittAlter As Double
    Private maxAnzJahre As Double
    Private altersGenauigkeit As String
    Private personengruppe As String
    Private versorgungsart As String
    Private tz_faktor As Single

    Private richttafel As String



    Private dvPrognose As DataView
    Private dvPerson As DataView
    Private dvPersJub As DataView 'Jubiläen-Spezifisch
    Private dvPersJubAllg As DataView 'Jubiläen-Allgemein
    Private modePersJub As String 'Welche Jubi-Tabelle (V aber leer=A, V=Spez, A=Allgemein, I=Inaktiv
    Private lstJubi As Generic.List(Of JubItem)
    Private id As Integer

    Private Class JubItem
        Property Jahr As Integer = 0
        Property Betrag As Double = 0
        Property Zins As Double = 0
        Property Urlaub As Double = 0

    End Class


    Private atzGehalt() As Double

    Private arBetrag As Double = 0

    Public Sub initDatabase()
        ' All four tables are loaded once; each person's rows are selected later through RowFilter
        ' on these views.
        Dim dsO As clsMultiDS = New clsMultiDS("SELECT pfaktor, dezalter, persid FROM PersTW where pfaktor is not null", "PersTW", hpr5Conn)
        dsO.Add("SELECT * FROM Person", "Person")
        dsO.Add("SELECT * FROM PersJub", "PersJub")
        dsO.Add("SELECT * FROM PersjubAllgemein", "PersjubAllgemein")
        dvPrognose = dsO.Datatable("PersTW").DefaultView
        dvPerson = dsO.Datatable("Person").DefaultView
        dvPersJub = dsO.Datatable("PersJub").DefaultView
        dvPersJubAllg = dsO.Datatable("PersjubAllgemein").DefaultView
    End Sub

    ''' <summary>
    ''' Lädt die Grundlegenden Daten um eine 'Liquiditätsberechnung durchzuführen
    ''' </summary>
    ''' <param name="id"></param>
    '19.09.2018


    Public Sub berechneLiquidität(id As Integer)
        ' Must be a new dictionary before ladeDaten, because ladeVektoren adds keys with Add and
        ' would fail on keys left from the previous person.
        vektoren = New Generic.Dictionary(Of String, Double)()

        ' ladeDaten sets geschlecht and gebDat, which ladeHeubeck needs, and rebuilds liqJahre,
        ' which berechneBasis writes into.
        Call ladeDaten(id)

        Call ladeHeubeck()

        Call berechneBasis()


    End Sub

    Public Sub berechneBasis()
        Try
            Dim basisAr(,) As Double
            Dim basisIr(,) As Double
            Dim basisHr(,) As Double
            Dim basisIrHr(,) As Double
            Dim basisJub(,) As Double

            Dim wkAr = buildGehaltsTabelle(AR)
            Dim wkIr = buildGehaltsTabelle(IR)
            Dim wkHr = buildGehaltsTabelle(HR)
            Dim wkIrHr = buildGehaltsTabelle(IR_HR)
            Dim wkJub = buildGehaltsTabelle(JUB)
            Dim wkAtz(,) As Double = Nothing
            Dim basisAtz(,) As Double = Nothing

            ' ATZ tables exist only when the person row has ATZJN set; otherwise wkAtz stays
            ' Nothing and the ATZ column is 0. initDatabase must have run, since dvPerson is read
            ' here.
            If dvPerson.Count <> 0 Then
                If dvPerson(0)("ATZJN") Then
                    wkAtz = buildGehaltsTabelle(ATZ)
                    basisAtz = buildWKTabelle(ATZ)
                End If
            End If

            basisAr = buildWKTabelle(AR)
            basisIr = buildWKTabelle(IR)
            basisHr = buildWKTabelle(HR)
            basisIrHr = buildWKTabelle(IR_HR)
            basisJub = buildWKTabelle(JUB)


            ' Columns are ages 0 to 115 and rows are paths within one benefit, such as the age at
            ' which invalidity or death occurs. Each year's value is the sum over all rows of
            ' amount times probability at that age. Both tables of a pair must give rows the same
            ' meaning, or the products mix different events.
            For i As Integer = 0 To 115
                Dim r1 As Double = 0
                Dim r2 As Double = 0
                Dim r3 As Double = 0
                Dim r4 As Double = 0
                Dim r5 As Double = 0
                For j As Integer = 0 To 115
                    r4 = r4 + wkJub(j, i) * basisJub(j, i)
                    If wkAtz Is Nothing Then
                        r5 = r5 + 0
                    Else
                        r5 = r5 + wkAtz(j, i) * basisAtz(j, i)
                    End If
                    r1 = r1 + wkAr(j, i) * basisAr(j, i)
                    r2 = r2 + wkIr(j, i) * basisIr(j, i)
                    ' The survivor column adds the direct survivor case and the
                    ' survivor-after-invalidity case.
                    r3 = r3 + wkHr(j, i) * basisHr(j, i) + wkIrHr(j, i) * basisIrHr(j, i)
                Next
                schreibeDatenInArray(i, r1, r2, r3, r4, r5)
            Next
        Catch ex As Exception
            ' The original exception is not passed on, so callers see only this message.
            Throw New Exception("Fehler beim Berechnen der Basis!")
        End Try

    End Sub

    Private Sub ladeHeubeck()
        Try
            heubeckTafel = New Heubeck(rgRichtTafel, geschlecht, gebDat.Year)
        Catch ex As Exception
            Throw New Exception("Fehler beim Laden der Heubeck-Tabellen!")
        End Try
    End Sub

    Public Sub ladeHeubeck(richttafel As String)
        Try
            heubeckTafel = New Heubeck(richttafel, geschlecht, gebDat.Year)
        Catch ex As Exception
            Throw New Exception("Fehler beim Laden der Heubeck-Tabellen!")
        End Try

    End Sub

    Private Sub ladeDaten(id As Integer)
        Try


            Dim bldr As String
            dvPrognose.RowFilter = "persId=" & id
            dvPerson.RowFilter = "id=" & id
            dvPersJub.RowFilter = "PersId=" & id
            modePersJub = sysparFNC.getSysPar("JubiAllg", "N")
            modLiquidität.id = id


            'WENN vmb.rg --> aufbau aus hpr5 
            'WENN buf_ --> Gehalt: sonst Daten aus Person Tabelle

            'vmb.rg = aus ra.Person
            rententrend = vmb.buf_arrendynproz
            gehaltstrend = vmb.rgGehaltsTrend
            anzZahlungen = vmb.buf_anz_renten


            'ERGEBNIS - gibt berechnten 100% wert, nicht endergebnisse !!!

            'vmb.buf_AltersrenteJn steht auch so in Einzeltabelle 
            'vmb.buf_arbasiswert steht Einzeltabelle 

            '===AR geht in ra.Prl bis MAXDATUM == ALLE ZAhlungen und Basiswert==
            'AR
            If vmb.buf_AltersrenteJn = True Then
                arBasis = vmb.buf_arbasiswert
            Else
                arBasis = 0
            End If

            'IR
            If vmb.buf_InvrenteJn = True Then
                irBasis = vmb.buf_irbasiswert
            Else
                irBasis = 0
            End If
            If vmb.buf_IrWertArt = "%" Then
                irRelativ = True
            Else
                irRelativ = False
            End If


            'HR
            If vmb.buf_hblrentejn = True Then
                hrBasis = vmb.buf_hrbasiswert
            Else
                hrBasis = 0
            End If
            If vmb.buf_HrWertArt = "%" Then
                hrRelativ = True
            Else
                hrRelativ = False
            End If

            stichtagBasis = vmb.rgBerechnungsStichTag

            gebDat = vmb.buf_gebdat
            If vmb.buf_geschlecht = "0" Then
                geschlecht = "männlich"
            Else
                geschlecht = "weiblich"
            End If

            altersGenauigkeit = vmb.rgAltersGenauigkeit

            personengruppe = vmb.buf_sd_dv

            versorgungsart = vmb.buf_sd_versregel

            ' A factor of 1 skips the part-time scaling in ladeVektoren.
            If vmb.buf_kuerzErrechnen Then
                tz_faktor = 1
            Else
                tz_faktor = vmb.buf_kuerzungsfaktor
            End If

            ' Only orphans stop early; every other group is paid up to the last table age, 115.
            If personengruppe = "Waise" Then
                '-> 115 (Jahre) außer in RaPerson wird Wert überschrieben
                waisenEndAlter = rechengrundlagen.getDrRGa("WaisenEndAlter", "25")
            Else
                waisenEndAlter = 115
            End If

            If altersGenauigkeit = "genau" Then
                alterBasis = vmb.f_Alter(gebDat, stichtagBasis, altersGenauigkeit)
            Else
                alterBasis = vmb.F_AlterVT(gebDat, stichtagBasis)
            End If
            ' Cuts the age to whole years at the comma, which only takes effect when the current
            ' culture writes a comma as decimal separator. The age loops convert alterBasis to
            ' Integer, which rounds any fraction that remains.
            bldr = alterBasis
            If bldr.Contains(",") Then
                alterBasis = bldr.Split(",")(0)
            End If


            '26.09.2018 - changed 
            rentenEintrittAlter = General.runden(vmb.f_Alter(gebDat,
                                                        RentenEintritt.getRentenEintrittsDatum(vmb.buf_Altersrente_ab, gebDat),
                                                        altersGenauigkeit), 0)


            ' Needs dvPersJub, modePersJub, id and stichtagBasis, all set above.
            lstJubi = getJubiRows()

            ' Needs alterBasis and the filtered dvPerson from above.
            initATZ()


            ' Gehalt laden/ Daten sammeln (Berechnung erfolgt noch nicht)

            'INPUT von Vektoren --> 04.03.2019

            'Datum, Art des Vektors, Wert (in %)

            'INPUT aus Vektoren Tabelle
            ladeVektoren(id, "Ar", True, personengruppe)
            ' Invalidity and survivor vectors are read only for amounts in EUR. Otherwise those
            ' lookups use the default 100 percent unless the part-time block adds entries.
            ladeVektoren(id, "Ir", vmb.buf_IrWertArt = "EUR", personengruppe)
            ladeVektoren(id, "Hr", vmb.buf_HrWertArt = "EUR", personengruppe)


            richttafel = vmb.rgRichtTafel

            ' Must come last, because it reads altersGenauigkeit, gebDat and stichtagBasis. It
            ' also replaces liqJahre, which getVektor reads while the tables are built.
            Call reset()

        Catch ex As Exception
            Throw New Exception("Fehler beim Laden der Daten!")
        End Try
    End Sub

    ''' <summary>
    ''' WRM
    ''' </summary>

    Public Sub ladeDaten(anzZahlungen As Double, arBasis As Double, irBasis As Double, irRelativ As Boolean,
                        hrBasis As Double, hrRelativ As Boolean, gebDat As Date, geschlecht As String, stichtag As Date,
                        personengruppe As String, versorgungsart As String,
                        rentenEintritt As Double, Optional waisenEndAlter As Double = 115, Optional gehaltstrend As Double = 0, Optional rententrend As Double = 0)
        Try

            Dim dsO As clsMultiDS
            ' Only the prognosis view is reloaded here; dvPerson and the anniversary views keep
            ' whatever initDatabase loaded. id is not set, so getPrognose filters with the
            ' module's current id.
            dsO = New clsMultiDS("SELECT pfaktor, dezalter, persid FROM PersTW where pfaktor<>null", "PersTW", hpr5Conn)
            dvPrognose = dsO.Datatable("PersTW").DefaultView

            modLiquidität.rententrend = rententrend
            modLiquidität.gehaltstrend = gehaltstrend
            modLiquidität.anzZahlungen = anzZahlungen
            modLiquidität.arBasis = arBasis
            modLiquidität.irBasis = irBasis
            modLiquidität.irRelativ = irRelativ
            modLiquidität.hrBasis = hrBasis
            modLiquidität.hrRelativ = hrRelativ

            modLiquidität.stichtagBasis = stichtag
            modLiquidität.gebDat = gebDat
            modLiquidität.geschlecht = geschlecht
            modLiquidität.altersGenauigkeit = "vt"
            modLiquidität.personengruppe = personengruppe
            modLiquidität.versorgungsart = versorgungsart
            modLiquidität.tz_faktor = 1
            modLiquidität.alterBasis = vmb.f_Alter(gebDat, modLiquidität.stichtagBasis, modLiquidität.altersGenauigkeit)
            modLiquidität.rentenEintrittAlter = rentenEintritt
            modLiquidität.waisenEndAlter = waisenEndAlter
            modLiquidität.richttafel = "Heubeck2018G"
            ' With an empty dictionary every vector lookup falls back to 100 percent.
            modLiquidität.vektoren = New Dictionary(Of String, Double)

            modLiquidität.reset()


        Catch ex As Exception
            Throw New Exception("Fehler beim Laden der Daten!")
        End Try


    End Sub

    '23.02.2019
    Private Sub ladeVektoren(id As Integer, art As String, enable As Boolean, personengruppe As String)
        Try
            Dim a = stichtagBasis.Day
            Dim m = stichtagBasis.Month
            Dim hasValues As Boolean = False
            If enable Then
                Dim sql = "SELECT Datum, Wert FROM PersVek WHERE PersId={0} and VektorArt='{1}' ORDER BY Jahr"
                Dim msVek As clsMultiDS = New clsMultiDS(String.Format(sql, id, art), "PersVek", hpr5Conn)
                For Each row As DataRow In msVek.Datatable("PersVek").rows
                    hasValues = True
                    ' Dictionary.Add throws on a key that already exists, and this surfaces as the
                    ' generic error, so vektoren must hold no keys of this type before the call.
                    ' The "0" prefix turns a null Wert into 0.
                    vektoren.Add(art.ToLower & "" & New Date(CDate("" & row("Datum")).Year, stichtagBasis.Month, stichtagBasis.Day), "0" & row("wert"))
                    a = CDate("" & row("Datum")).Day
                    m = CDate("" & row("Datum")).Month
                Next
            End If
            If enable And hasValues Then
                Dim letzt As Double = 0
                ' Fills every year from the birth year to birth year plus 115, on the day and
                ' month of the base date. A gap takes the value of the last earlier stored
                ' date, and years before the first stored date get 0, not 100. Example: rows of 80
                ' for 2020 and 90 for 2023 give 80 for 2020 to 2022, 90 from 2023 on, and 0 before
                ' 2020.
                For y As Integer = gebDat.Year To gebDat.Year + 115
                    Dim d As Date = New Date(y, stichtagBasis.Month, stichtagBasis.Day)
                    If Not vektoren.ContainsKey(art.ToLower() & "" & d) Then
                        vektoren.Add(art.ToLower() & "" & d, letzt)
                    Else
                        letzt = vektoren(art.ToLower() & "" & d)
                    End If
                Next


            End If
            '20.02.2019 TZ
            If personengruppe = "ehem. Aktive(r)" Or (versorgungsart = "Beamtenversorgung" And personengruppe = "Aktive(r)") Then
                Dim kAr = vmb.fn_K_TZ(20, vmb.glob_DD, vmb.buf_ktab, True, True)
                Dim i = 0
                For Each q In kAr


                    Dim d As Date = New Date(stichtagBasis.Year - alterBasis + i, stichtagBasis.Month, stichtagBasis.Day)
                    Dim e = q * 100
                    Dim key = art.ToLower() & "" & d
                    If e <> 0 Then
                        If vektoren.ContainsKey(key) Then
                            Dim alt = vektoren(key)
                            ' Scales a stored percentage by the factor. Example: a stored 80 and q
                            ' = 0.5 give e = 50 and a new value of 40. A zero factor leaves the
                            ' entry unchanged.
                            alt = (alt / 100) * e
                            vektoren(key) = alt
                        Else
                            vektoren.Add(key, e)
                        End If
                    End If
                    ' Applied after the factor above, so the two multiply. Without an entry,
                    ' tz_faktor times 100 is stored as a percentage, for example 0.75 becomes 75.
                    If tz_faktor <> 1 Then
                        If vektoren.ContainsKey(key) Then
                            Dim alt = vektoren(key)
                            vektoren(key) = alt * tz_faktor
                        Else
                            vektoren.Add(key, tz_faktor * 100)
                        End If
                    End If
                    i += 1
                Next
            End If
        Catch ex As Exception
            Throw New Exception("Fehler beim Laden der Vektoren!")
        End Try

    End Sub

#Region "Vektoren"

    'Liefert den Vektor abhängig vom gegebenen Typ, den Berechnungen sowie dem Alter.
    'Die Methode greift hab jetzt auf Dictionary zurück (Code: added 14.01.19)
    Private Function getVektor(typ As String, alter As Integer) As Double
        Try
            Dim date1 As String = liqJahre(alter).Stichtag

            ' Keys are the lower-case type followed by the year's Stichtag as text, joined by
            ' string concatenation just as in ladeVektoren. Both sides must turn dates into
            ' identical text under the current culture, otherwise every lookup misses and the
            ' default applies.
            If vektoren.ContainsKey(typ.ToLower() & date1) Then
                Return vektoren(typ.ToLower() & date1)
            End If
        Catch ex As Exception
            Throw New Exception("Fehler beim Abfragen der Vektoren!")
        End Try


        ' A missing key means 100 percent, so arVektor, irVektor and hrVektor return a factor of
        ' 1.0 and leave the amount unchanged.
        Return 100 'Defaultwert 100 Prozent, wenn Vektoren Tabelle leer.
    End Function

#End Region


    'Reset DT => Alle Strukturen neu erstellen

    'Ertellt die initiale Datenstruktur, hier: Ein Array, in dem die Personenbezogen Daten enthalten sind.
    Public Sub reset()
        Try
            Dim alter As Double
            If altersGenauigkeit = "genau" Then
                alter = vmb.f_Alter(gebDat, stichtagBasis, altersGenauigkeit)
            Else
                alter = vmb.F_AlterVT(gebDat, stichtagBasis)
            End If

            ReDim liqJahre(0 To 115)
            ' With a whole age such as 45, this fills entries 0 to 45 with Stichtag years from
            ' base year minus 45 up to the base year. The second loop then fills entries 46 to 115
            ' with base year plus 1 up to plus 70. Each entry keeps the base date's day and month,
            ' so a 29 February base date throws in non-leap years.
            For i As Double = alter - Math.Floor(alter) To alter
                Dim liq As LiqJahr = New LiqJahr()

                liq.AlterAmSt = i
                liq.Stichtag = New Date(stichtagBasis.Year - Math.Round(alter - i), stichtagBasis.Month, stichtagBasis.Day)
                liq.LiqAR = 0
                liq.LiqIR = 0
                liq.LiqHR = 0
                liqJahre(Math.Floor(i)) = liq 'Arrayvariablen beginnen bei 0
                maxAnzJahre = i
            Next

            Dim mo As Double = alter - Math.Floor(alter)
            Dim rx As Integer = 1
            ' rx shifts the later years by one only when the age has a fractional part.
            If mo = 0 Then
                rx = 0
            End If
            For i As Double = Math.Floor(alter) + 1 To 115
                Dim liq As LiqJahr = New LiqJahr()

                liq.AlterAmSt = i + mo
                liq.Stichtag = New Date(stichtagBasis.Year + Math.Floor(i - alter) + rx, stichtagBasis.Month, stichtagBasis.Day)
                liq.LiqAR = 0
                liq.LiqIR = 0
                liq.LiqHR = 0
                liqJahre(Math.Floor(i)) = liq
                maxAnzJahre = i + mo
            Next

        Catch ex As Exception
            Throw New Exception("Fehler beim Zurücksetzen der Daten!")
        End Try


    End Sub

    Private Sub löschePersLiq(id As Integer)
        Try
            hpr5Conn.CallSQL("DELETE FROM PersLiq WHERE PersId=" & id, False, False)
            hpr5Conn.CallSQL("DELETE FROM PersErgLiq WHERE PersId=" & id, False, False)
        Catch ex As Exception
            Throw New Exception("Fehler beim Löschen der Daten aus PersLiq!")
        End Try

    End Sub
    ''' <summary>
    ''' Befüllt die entsprechenden Spalten im DataGridView mit den Werten aus dem Berechnungs-Array.
    ''' </summary>
    '''

    Public Sub buildGrdLiquiditaetTemporary(grd As DataGridView)


        Dim jahr1, row1 As Integer
        grd.Rows.Clear()

        Dim datum As String = getDrRGa("Stichtag", PrConst.defStichtag)

        If IsDate(datum) Then
            row1 = Year(getDrRGa("Stichtag", PrConst.defStichtag))
        Else
            row1 = PrConst.defStichtag.Year
        End If


        For Each it As LiqJahr In liqJahre
            Dim row As DataGridViewRow = grd.Rows(grd.Rows.Add())
            Dim flag As Boolean = False
            ' Highlights the row of the configured Stichtag year and remembers its position for
            ' scrolling.
            If IsDate("" & it.Stichtag) AndAlso (row1 = Year(it.Stichtag)) Then
                jahr1 = row.Index
                flag = True
            End If

            row.Cells(0).Value = it.Stichtag.ToString("dd.MM.yyyy")

            row.Cells(1).Value = Format(it.AlterAmSt, "N")

            row.Cells(2).Value = numGRDergebnis(it.LiqAR + it.LiqIR + it.LiqHR + it.LiqJUB + it.LiqATZ)
            row.Cells(3).Value = numGRDergebnis(it.LiqAR)
            row.Cells(4).Value = numGRDergebnis(it.LiqIR)
            row.Cells(5).Value = numGRDergebnis(it.LiqHR)
            row.Cells(6).Value = numGRDergebnis(it.LiqJUB)
            row.Cells(7).Value = numGRDergebnis(it.LiqATZ)
            If flag Then
                row.DefaultCellStyle.ForeColor = My.Settings.FarbeHevorhebung
            Else
                row.DefaultCellStyle.ForeColor = Color.Black
            End If

        Next
        ' Sort and scroll errors are ignored so the filled grid stays usable.
        Try
            grd.Sort(grd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            grd.FirstDisplayedScrollingRowIndex = jahr1 'Aktuelles Jahr wird angezeigt
        Catch ex As Exception
        End Try

    End Sub

    Friend Sub speicherePersLiq(id As Integer, liqJahre() As LiqJahr)
        Try

            Dim m As Boolean = False
            For Each liq As LiqJahr In liqJahre
                ' A year above 1900 marks at least one filled entry, since entries never set keep
                ' the default date in year 1. Without such an entry nothing is deleted or written.
                If liq.Stichtag.Year > 1900 Then
                    m = True
                    Exit For
                End If
            Next
            If m Then
                ' The person's existing rows are removed first, so the tables hold only the
                ' current result.
                löschePersLiq(id)

                ' 1=2 loads only the column layout, giving empty tables to add the new rows to.
                Dim msLiq = New clsMultiDS("SELECT * FROM PersLiq WHERE 1=2", "PersLiq", hpr5Conn)
                msLiq.Add("SELECT * FROM PersErgLiq WHERE 1=2", "PersErgLiq")

                For Each liq As LiqJahr In liqJahre
                    Dim row As DataRow = msLiq.Datatable("PersLiq").NewRow
                    row("PersId") = id
                    row("Stichtag") = liq.Stichtag
                    row("AlterAmSt") = liq.AlterAmSt
                    row("LiqAR") = liq.LiqAR
                    row("LiqIR") = liq.LiqIR
                    row("LiqHR") = liq.LiqHR
                    row("LiqJUB") = liq.LiqJUB
                    row("LiqATZ") = liq.LiqATZ
                    msLiq.Datatable("PersLiq").rows.Add(row)

                    'Zusprätzlich: Ergebnis-Jahr speichern
                    If liq.Stichtag.Year = stichtagBasis.Year Then
                        row = msLiq.Datatable("PersErgLiq").NewRow
                        row("PersId") = id
                        row("Stichtag") = liq.Stichtag
                        row("AlterAmSt") = liq.AlterAmSt
                        row("LiqAR") = liq.LiqAR
                        row("LiqIR") = liq.LiqIR
                        row("LiqHR") = liq.LiqHR
                        row("LiqJUB") = liq.LiqJUB
                        row("LiqATZ") = liq.LiqATZ
                        msLiq.Datatable("PersErgLiq").rows.Add(row)
                    End If


                Next
                msLiq.Update("PersLiq")
                msLiq.Update("PersErgLiq")
                msLiq = Nothing
            End If

        Catch ex As Exception
            Throw New Exception("Fehler beim Speichern der Daten in PersLiq!")
        End Try
    End Sub

    ''' <summary>
    ''' Formatiert einen Wert analog zur Berechungstabelle des Personen-/Instituts-Berichts:
    ''' Tausendertrennzeichen und keine Nachkommastelle.
    ''' </summary>
    ''' <param name="o"></param>
    Private Function numGRDergebnis(o As Object) As String
        If o Is DBNull.Value Then Return ""
        Try
            ' CInt rounds to the nearest whole number, with halves going to even. "#,###" shows 0
            ' as an empty cell, and values outside the Integer range also show as empty. Example:
            ' 12734.5 gives 12734, shown with the culture's thousands separator.
            Return Format(CInt(o), "#,###")
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' basis 115 +5
    ''' Egal an welchen Alter, mit Rentenbeginn = 0 (in arby in H-source)
    ''' </summary>
    ''' <param name="alter"></param>
    ''' <param name="arWert"></param>
    ''' <param name="irWert"></param>
    ''' <param name="hrWert"></param>
    Private Sub schreibeDatenInArray(alter As Double, arWert As Double, irWert As Double, hrWert As Double, jubWert As Double, atzWert As Double) 'NEU: JUB und ATZ hinzugefügt
        Try
            For i As Integer = 0 To liqJahre.Length - 1
                ' This check only confirms that some entry has this whole age; the values go to
                ' index Floor(alter), which is the column age. Values are added to what is already
                ' there. When no entry matches or anything throws, the year's values are dropped
                ' without an error.
                If Math.Floor(liqJahre(i).AlterAmSt) = Math.Floor(alter) Then
                    liqJahre(Math.Floor(alter)).LiqAR += arWert
                    liqJahre(Math.Floor(alter)).LiqIR += irWert
                    liqJahre(Math.Floor(alter)).LiqHR += hrWert
                    liqJahre(Math.Floor(alter)).LiqJUB += jubWert
                    liqJahre(Math.Floor(alter)).LiqATZ += atzWert
                    Exit Sub
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    'Gehaltstabellen
    Public Function buildGehaltsTabelle(type As String) As Double(,)
        Dim gehaltTabelle(115, 115) As Double
        For i = 0 To 115
            For j = 0 To 115
                gehaltTabelle(i, j) = 0
            Next
        Next

        'Alle Gehälter werden bei Rentner auf das Alter bei Renteneintritt festgehalten
        'Alle Gehälter werden bei Aktive und Invalide am Stichtag "eingefroren"
        Select Case personengruppe

            Case "Rentner(in)", "Versorgungsempfänger"
                Select Case type
                    Case AR
                        For t As Integer = alterBasis To 115
                            ' Yearly amount per age, with the pension trend compounded from the
                            ' base age. Example: arBasis 1000, anzZahlungen 12, rententrend 2 and
                            ' t three years after alterBasis give 12000 × 1.02³ ≈ 12734.50, before
                            ' the prognosis and vector factors.
                            gehaltTabelle(0, t) = getPrognose(t, id, dvPrognose) * arVektor(t) * arJahr() * rTrend() ^ (t - alterBasis)

                        Next
                    Case HR
                        For s As Integer = alterBasis + 1 To 115
                            For u As Integer = 0 To (s - alterBasis - 1) 'Kein Gehalt zu Rentenzeit
                                gehaltTabelle(u, s) = getPrognose(s, id, dvPrognose) * hrVektor(s) * hrJahr() * rTrend() ^ (s - alterBasis)
                            Next
                        Next
                End Select


            Case "Waise"
                Select Case type
                    Case HR
                        ' Pays up to age waisenEndAlter - 1.
                        For q As Integer = alterBasis To waisenEndAlter - 1
                            gehaltTabelle(0, q) = getPrognose(q, id, dvPrognose) * hrVektor(q) * hrJahr() * rTrend() ^ (q - alterBasis)

                        Next
                End Select

            Case "Waise (lebensl. Zahlung)", "Witwe(r)"
                Select Case type

                    Case HR 'Hier identisch zu normalen Witwe(r), also kein Aufhören der Zahlung nach der Schul-/Berufsausbildung
                        For q As Integer = alterBasis To 115
                            gehaltTabelle(0, q) = getPrognose(q, id, dvPrognose) * hrVektor(q) * hrJahr() * rTrend() ^ (q - alterBasis)
                        Next
                End Select

            Case "Invalide"
                Select Case type

                    Case IR
                        For q As Integer = alterBasis To 115
                            gehaltTabelle(0, q) = getPrognose(q, id, dvPrognose) * irVektor(q) * irJahr() * rTrend() ^ (q - alterBasis)
                        Next

                    Case HR
                        ' Row i stands for death at age alterBasis + i + 1, the same row meaning
                        ' buildWKTabelle uses for HR (row ya - 1 - alterBasis). The amount is
                        ' fixed at that age and grows with the pension trend afterwards.
                        For i As Integer = 0 To (115 - (alterBasis + 1))
                            Dim gehalt As Double = 0
                            If i + (alterBasis + 1) > rentenEintrittAlter Then
                                gehalt = gTrend() ^ (rentenEintrittAlter - (alterBasis + 1)) * rTrend() ^ (i + (alterBasis + 1) - (rentenEintrittAlter + 1))
                            Else
                                gehalt = gTrend() ^ i
                            End If

                            For j As Integer = alterBasis + i + 1 To 115
                                gehaltTabelle(i, j) = getPrognose(alterBasis + i + 1, id, dvPrognose) * hrVektor(alterBasis + i + 1) * hrJahr() * gehalt * rTrend() ^ (j - (alterBasis + i + 1))
                            Next
                        Next
                    Case IR_HR
                        For q As Integer = 0 To (115 - (alterBasis + 1))
                            Dim gehalt As Double = 0
                            If q + (alterBasis + 1) > rentenEintrittAlter Then
                                gehalt = rTrend() ^ (rentenEintrittAlter - (alterBasis + 1)) * rTrend() ^ (q + (alterBasis + 1) - rentenEintrittAlter)
                            Else
                                gehalt = rTrend() ^ q
                            End If
                            For w As Integer = alterBasis + q + 1 To 115
                                gehaltTabelle(q, w) = getPrognose(alterBasis + q + 1, id, dvPrognose) * hrVektor(alterBasis + q + 1) * hrJahr() * gehalt * rTrend() ^ (w - (alterBasis + q + 1))
                            Next
                        Next
                End Select


            Case "Aktive(r)", "ehem. Aktive(r)"


                Select Case type
                    Case JUB
                        Dim k As Integer = alterBasis
                        ' One column per calendar year from the base year to the retirement year,
                        ' with k as the matching age. Example: base year 2024, alterBasis 40 and
                        ' rentenEintrittAlter 65 give the years 2024 to 2049 in columns 40 to 65.
                        For jubi As Integer = stichtagBasis.Year To stichtagBasis.Year + (rentenEintrittAlter - alterBasis)

                            gehaltTabelle(0, k) = arJahr(jubi)
                            k += 1
                        Next

                    Case ATZ
                        Dim k As Integer = alterBasis
                        For y As Integer = stichtagBasis.Year To stichtagBasis.Year + (115 - alterBasis)

                            ' Index k is the age, starting at alterBasis, so atzGehalt must hold
                            ' entries up to age 115.
                            gehaltTabelle(0, k) = atzGehalt(k)
                            k += 1
                        Next

                    Case AR
                        For u As Double = rentenEintrittAlter To 115
                            ' The salary trend applies up to retirement and the pension trend
                            ' afterwards. Example: alterBasis 40, retirement at 65 and u = 67 give
                            ' the factor gTrend^25 × rTrend^2.
                            gehaltTabelle(0, u) = getPrognose(u, id, dvPrognose) * arVektor(u) * arJahr() * gTrend() ^ (rentenEintrittAlter - alterBasis) * rTrend() ^ (u - rentenEintrittAlter)

                        Next

                    Case IR
                        ' Row q stands for invalidity at age alterBasis + q + 1. Only ages before
                        ' retirement are filled, so this table contributes nothing from
                        ' rentenEintrittAlter on.
                        For q As Integer = 0 To (115 - (alterBasis + 1))
                            Dim gehalt As Double = 0
                            If q + (alterBasis + 1) > rentenEintrittAlter Then
                                gehalt = gTrend() ^ (rentenEintrittAlter - (alterBasis + 1)) * rTrend() ^ (q + (alterBasis + 1) - rentenEintrittAlter)
                            Else
                                gehalt = gTrend() ^ q
                            End If
                            For w As Integer = (alterBasis + q + 1) To 115
                                If w < rentenEintrittAlter Then
                                    gehaltTabelle(q, w) = getPrognose(alterBasis + q + 1, id, dvPrognose) * irVektor(alterBasis + q + 1) * irJahr() * gehalt * rTrend() ^ (w - (alterBasis + q + 1))
                                End If
                            Next
                        Next

                    Case HR
                        For i As Integer = 0 To (115 - (alterBasis + 1))
                            Dim gehalt As Double = 0
                            If i + (alterBasis + 1) > rentenEintrittAlter Then
                                gehalt = gTrend() ^ (rentenEintrittAlter - (alterBasis + 1)) * rTrend() ^ (i + (alterBasis + 1) - (rentenEintrittAlter + 1))
                            Else
                                gehalt = gTrend() ^ i
                            End If

                            For j As Integer = alterBasis + i + 1 To 115
                                gehaltTabelle(i, j) = getPrognose(alterBasis + i + 1, id, dvPrognose) * hrVektor(alterBasis + i + 1) * hrJahr() * gehalt * rTrend() ^ (j - (alterBasis + i + 1))
                            Next
                        Next

                    Case IR_HR
                        For q As Integer = 0 To (115 - (alterBasis + 1))
                            Dim gehalt As Double = 0
                            If q + (alterBasis + 1) > rentenEintrittAlter Then
                                gehalt = gTrend() ^ (rentenEintrittAlter - (alterBasis + 1)) * rTrend() ^ (q + (alterBasis + 1) - rentenEintrittAlter)
                            Else
                                gehalt = gTrend() ^ q
                            End If
                            For w As Integer = alterBasis + q + 1 To 115
                                gehaltTabelle(q, w) = getPrognose(alterBasis + q + 1, id, dvPrognose) * hrVektor(alterBasis + q + 1) * hrJahr() * gehalt * rTrend() ^ (w - (alterBasis + q + 1))
                            Next
                        Next
                End Select
        End Select

        ' Both kinds of table are rounded cell by cell to 10 decimals before berechneBasis
        ' multiplies them.
        Return rundeTabelle(gehaltTabelle, 10)
    End Function
    'Liefert die Prognose für das gegebene Alter der Person basierend auf der ID. Ohne Wert wird 1 geliefert.
    Private Function getPrognose(alter As Integer, id As Integer, dv As DataView) As Double
        ' Overwrites the shared view's filter on every call, replacing the filter set in
        ' ladeDaten. Returns 1 when no row, several rows or an empty pfaktor match.
        dv.RowFilter = "PersId=" & id & " and Dezalter=" & alter

        If dv.Count() = 1 Then
            Dim val = "" & dv(0)("pfaktor")
            If val = "" Then
                Return 1
            Else
                Return val
            End If
        Else
            Return 1
        End If
    End Function

    'Arrays Wahrscheinlichkeitstabelle
    Public Function buildWKTabelle(type As String) As Double(,)
        Dim tafel As Heubeck
        Dim wTabelle(115, 115) As Double
        For i = 0 To 115
            For j = 0 To 115
                wTabelle(i, j) = 0
            Next
        Next
        tafel = New Heubeck(richttafel, geschlecht, gebDat.Year)

        'Aktive bzw. ehem. Aktive

        Select Case personengruppe

            Case "Rentner(in)", "Versorgungsempfänger"

                If type = AR Then
                    'Ab dem jeweiligen Renteneintrittsdatum muss hier auch überhaupt nichts neu berechnet werden,
                    'da das Alter ja deterministisch ist und nicht neu berechnet werden kann.

                    'Also: Soweit ich das nachvollziehen kann, ist dies die Berechnung für die Arbeitnehmerrente einer RENTNER(PERSON) aus der Tabelle AR.

                    Dim w As Double = 1
                    'Account für die Rentenerhalte MIT Todesfällen
                    For xa As Integer = alterBasis To 115
                        ' Column alterBasis holds 1, and each later age multiplies in the
                        ' pensioner survival. Example: a death rate of 0.01 at alterBasis + 1
                        ' gives 0.99 there.
                        wTabelle(0, xa) = w
                        w *= (1 - tafel.getData("RENT_STERB", xa + 1))
                    Next
                End If

                If type = HR Then

                    'Für alle nachfolgenden Alter wird eine Berechnung durchgeführt, solange der aktive ÜBERLEBT
                    For ya As Integer = alterBasis + 1 To 115
                        Dim w = tafel.getData("RENT_STERB", ya) * tafel.getData("TOD_VERH", ya)

                        Dim z As Double = tafel.getData("WITWE_TOD", ya)
                        For xb As Integer = 0 To 115 - alterBasis + 1
                            'Aktivenjahr + xb = y, Rentnerjahr = x
                            Dim tafel2 As Heubeck = New Heubeck(richttafel, geschlWitwe(), Math.Round(stichtagBasis.Year + (ya - alterBasis) - z))
                            w *= (1 - tafel2.getData("WITWE_STERB", z + (xb + 1)))
                            If ya + xb <= 115 Then
                                ' For pensioners the row is the number of years since the member's
                                ' death. The matching amount table fills rows 0 to s - alterBasis
                                ' - 1 at column s. The check keeps the column inside the table.
                                wTabelle(xb, ya + xb) = w
                            End If
                        Next
                    Next
                End If

            Case "Waise"

                If type = HR Then
                    For s As Integer = alterBasis To waisenEndAlter
                        wTabelle(0, s) = 1
                    Next
                End If

            Case "Waise (lebensl. Zahlung)"

                If type = HR Then
                    Dim w As Double = 1
                    For s As Integer = alterBasis To 115
                        wTabelle(0, s) = w
                        ' Switches from INV_STERB to RENT_STERB at age rentenEintrittAlter - 1.
                        If s < rentenEintrittAlter - 1 Then
                            w *= (1 - tafel.getData("INV_STERB", s + 1))
                        Else
                            w *= (1 - tafel.getData("RENT_STERB", s + 1))

                        End If
                    Next
                End If

            Case "Witwe(r)"

                If type = HR Then
                    'Hier identisch zu normalen Witwe(r), also kein Aufhören der Zahlung nach der Schul-/Berufsausbildung
                    Dim w As Double = 1
                    For s As Integer = alterBasis To 115
                        wTabelle(0, s) = w
                        w *= (1 - tafel.getData("WITWE_STERB", s + 1))
                    Next

                End If

            Case "Invalide"

                If type = IR Then
                    'Rentenbeginn-1 da angenommen wird, dass Invaliden noch im Rentenbeginnjahr selbst Aktivenjahre sind (das könnte man auch überprüfen, umsetzen). Im Rentnerjahr ist jedenfalls kein Abgang
                    'mehr in Invalidität möglich (Aktive gehen über diesen Weg zwar nur nach Renteneintritt, lt. Heubeck, aber hier gehen auch Invaliden, die vor Renteneintritt sind, in's Rentnerjahr ein)
                    Dim w As Double = 1
                    For s As Integer = alterBasis To 115
                        wTabelle(0, s) = w
                        If s <= rentenEintrittAlter Then
                            w *= (1 - tafel.getData("INV_STERB", s + 1))
                        Else
                            w *= (1 - tafel.getData("RENT_STERB", s + 1))
                        End If
                    Next
                End If

                If type = HR Then
                    'Für alle nachfolgenden Alter wird eine Berechnung durchgeführt, solange der aktive ÜBERLEBT
                    'Also solange der Aktive verstirbt, ist es egal was die INValidenwahrscheinlichkeiten sind, daher wird das nur auf 1 gesetzt
                    For ya As Integer = alterBasis + 1 To 115
                        Dim w As Double = 0
                        Dim annahmeAterTodes As Double = tafel.getData("WITWE_TOD", ya)
                        'Zahlung nur nach Rentenbeginn - da nach Renteneintritt geht es mit der NORMALEN Berechnung der Invalidenrente weiter

                        w = tafel.getData("RENT_STERB", ya) * tafel.getData("TOD_VERH", ya)
                        Dim c As Integer = 0
                        For xb As Integer = ya To 115
                            'Invalidenjahr + xb = y, Witwenjahr = x
                            Dim tafel2 As Heubeck = New Heubeck(richttafel, geschlWitwe(), Math.Round(stichtagBasis.Year + (ya - alterBasis) - annahmeAterTodes))

                            'Invalidensterbewahrscheinlichkeit wird bei der Berechnung der Witwe auf 1  gesetzt
                            w *= (1 - tafel2.getData("WITWE_STERB", annahmeAterTodes + c))

                            wTabelle(ya - 1 - alterBasis, xb) = w
                            c += 1
                        Next
                    Next
                End If
                ' Without an invalidity pension this table stays all zero, so the IR_HR part of
                ' the survivor column is 0.
                If type = IR_HR And Not irBasis = 0 Then
                    'Diese Invalidenwahrscheinlichkeit startet erst ab dem Renteneintritt und setzt das Natürliche Vorgehen der Aktiven-Wahrscheinlichkeiten fort!
                    For x As Integer = 1 To (rentenEintrittAlter - alterBasis)
                        Dim w = tafel.getData("AKT_INV", alterBasis + x)
                        wTabelle(x - 1, alterBasis + x) = w

                        For y As Integer = alterBasis + x + 1 To 115
                            w = wTabelle(x - 1, y - 1) * tafel.getData("INV_STERB", y - 1) * tafel.getData("TOD_VERH", y - 1)
                            wTabelle(x - 1, y) += w 'Korrektur: Die Invaliden müssen untereinander aufaddiert werden (damit alle Relevanten Fälle enthalten sind)
                            Dim annahmeAterTodes As Double = tafel.getData("WITWE_TOD", alterBasis + y)
                            For w_alt As Integer = alterBasis + y + 1 To 115
                                Dim tafel2 As Heubeck = New Heubeck(richttafel, geschlWitwe(), Math.Round(stichtagBasis.Year + (w_alt - alterBasis) - annahmeAterTodes))
                                w *= (1 - tafel2.getData("WITWE_STERB", annahmeAterTodes + x + 1))
                                If w_alt <= 115 Then
                                    wTabelle(x - 1, w_alt) += w 'Korrektur: Die Invaliden müssen untereinander aufaddiert werden (damit alle Relevanten Fälle enthalten sind)
                                End If

                            Next
                        Next
                    Next

                End If


            Case "Aktive(r)", "ehem. Aktive(r)"

                'Die Arbeitnehmerrente bietet sich für eine kurze Beschreibung der Probabilitäts-Tabelle gut an - wird also hiervon losgelöst erklärt.
                'Die Arbeitnehmerrente ist unabhängig von früheren, anderen Leistungen. 
                'Sie setzt JMNT, d. h. Actives ÜBERLEBENDES Mitarbeiter voraus. Sind Rentenansprüche noch anderweitig mit Überleben verknüpft - näht. bei Invalidenrente (und nur dort), so sind die Berechnungen ausgehend von dieser probabilistischen Grundform analog anzupassen. 

                If type = JUB Then
                    For i = 0 To 115 Step 1
                        wTabelle(0, i) = 1
                    Next
                    ' Ages below alterBasis keep 1, but the JUB amount table is 0 there, so they
                    ' add nothing.
                    For f As Integer = alterBasis + 1 To 115
                        wTabelle(0, f) = wTabelle(0, f - 1) * (1 - tafel.getData("AKT_STERB", f))
                    Next
                End If

                'Die Berechnung der Aktiven Wahrscheinlichkeiten erfolgt in logischer Abfolge wie folgt:

                If type = ATZ Then
                    For i = 0 To 115 Step 1
                        wTabelle(0, i) = 1
                    Next
                    For f As Integer = alterBasis + 1 To 115
                        wTabelle(0, f) = wTabelle(0, f - 1) * (1 - tafel.getData("AKT_STERB", f))
                        ' Active mortality applies up to age rentenEintrittAlter - 1, pensioner
                        ' mortality from rentenEintrittAlter on.
                        If f <= rentenEintrittAlter - 1 Then
                            wTabelle(0, f) = wTabelle(0, f - 1) * (1 - tafel.getData("AKT_STERB", f))
                        Else
                            wTabelle(0, f) = wTabelle(0, f - 1) * (1 - tafel.getData("RENT_STERB", f))
                        End If
                    Next
                End If


                If type = AR Then
                    'GRUNDFALL ALLER BERECHNUNGEN
                    'Die Personen scheidet entweder im ersten Jahr selbst schon in Rente
                    'ODER SIE BLEIBT BIS ENDALTER/RENTENEINTRITT AKTIV

                    Dim w As Double
                    ' In the first step, staying active means neither dying nor becoming invalid.
                    ' Example: death 0.002 and invalidity 0.003 give 0.995. Column alterBasis
                    ' itself stays 0.
                    If alterBasis + 1 <= rentenEintrittAlter Then
                        w = 1 - tafel.getData("AKT_STERB", alterBasis + 1) - tafel.getData("AKT_INV", alterBasis + 1)
                    Else
                        w = 1 - tafel.getData("RENT_STERB", alterBasis + 1)
                    End If

                    'Jetzt geht es darum die zu bewertende Person in die folgenden Jahre einzudifferenzieren: Die Berechnung führt immer nur 1 Schritt weiter.
                    For f As Integer = alterBasis + 1 To 115
                        wTabelle(0, f) = w
                        ' Active rates apply while the next age is at most rentenEintrittAlter -
                        ' 1; from then on only pensioner mortality applies.
                        If f + 1 <= rentenEintrittAlter - 1 Then
                            w -= (w * tafel.getData("AKT_STERB", f + 1) + w * tafel.getData("AKT_INV", f + 1))
                        Else
                            w -= w * tafel.getData("RENT_STERB", f + 1)
                        End If

                    Next
                End If

                If type = IR Then
                    'Für alle nachfolgenden Alter wird eine Berechnung durchgeführt, solange der aktive ÜBERLEBT
                    'Ganze neue möglichkeiten, da die neuen Aktiven auch alle Witwenwahrscheinlichkeiten enthalten müssen
                    'Hier wird wirklich AUCH die Invalidenwahrscheinlichkeit in die Tabelle eingetragen (Heubeck 2, 1-6)
                    For x As Integer = 1 To (rentenEintrittAlter - alterBasis)
                        ' Row x - 1 stands for invalidity at age alterBasis + x, and the path then
                        ' continues with invalid mortality up to age 115.
                        Dim w = tafel.getData("AKT_INV", alterBasis + x)
                        wTabelle(x - 1, alterBasis + x) = w

                        For y As Integer = alterBasis + x + 1 To 115 'auf dem selben Pfad wird hier weitergerechnet wie zuvor hingearbeitet wurde
                            wTabelle(x - 1, y) = wTabelle(x - 1, y - 1) * (1 - tafel.getData("INV_STERB", y))
                        Next
                    Next
                End If
                If type = HR Then

                    ' Row ya - 1 - alterBasis stands for the member's death at age ya, weighted by
                    ' the death rate times TOD_VERH. Each later column multiplies in the partner's
                    ' survival from a table of the opposite sex, with birth year equal to base
                    ' year + (ya - alterBasis) - WITWE_TOD. Example: base year 2024, alterBasis
                    ' 40, ya 50 and WITWE_TOD 47 give 1987.
                    For ya As Integer = alterBasis + 1 To 115

                        Dim w = 0.0
                        Dim annahmeAterTodes As Double = tafel.getData("WITWE_TOD", ya)


                        'Position im ERLEBENSfall (samt Invalidentodesrate) schon enthalten (parallel) neben aktiver Todesrate!!!
                        If ya <= rentenEintrittAlter - 1 Then
                            w = tafel.getData("AKT_STERB", ya) * tafel.getData("TOD_VERH", ya)
                        Else
                            w = tafel.getData("RENT_STERB", ya) * tafel.getData("TOD_VERH", ya)
                        End If

                        Dim c As Integer = 0

                        'Für alle nachfolgenden Alter wird eine Berechnung durchgeführt, solange der aktive ÜBERLEBT
                        For xb As Integer = ya To 115
                            ''Aktivenjahr + xb = y, Rentnerjahr = x
                            Dim tafel2 As Heubeck = New Heubeck(richttafel, geschlWitwe(), Math.Round(stichtagBasis.Year + (ya - alterBasis) - annahmeAterTodes))
                            w *= (1 - tafel2.getData("WITWE_STERB", annahmeAterTodes + c))
                            wTabelle(ya - 1 - alterBasis, xb) = w

                            c += 1
                        Next
                    Next
                End If

                'Es ist leicht zu sehen, wie die Invalidenrente den identischen Grundgedanken verfolgt wie die Arbeitnehmerrente. 
                'Der Arbeitnehmer kann sowohl während der aktiven Zeit als auch nach Pensionierung invalide werden, Die Begünstigungswahrscheinlichkeit geht dann in die Rentnerverlaufwahrscheinlichkeit über. 
                'Kommt es bei einem aktiven Mitarbeiter nicht zu einer Invalidität, so wird in der Mitte diese Bandes der lebenden (invaliden) MA bis Pensionierungszeitpunkt (rentenEintritt) in keiner Form aufgehört.

                If type = IR_HR And Not irBasis = 0 Then
                    'Diese Invalidenwahrscheinlichkeit startet erst ab dem Renteneintritt und setzt das Natürliche Vorgehen der Aktiven-Wahrscheinlichkeiten fort!
                    For x As Integer = 1 To (rentenEintrittAlter - alterBasis)
                        Dim w = tafel.getData("AKT_INV", alterBasis + x)
                        wTabelle(x - 1, alterBasis + x) = w

                        For y As Integer = alterBasis + x + 1 To 115
                            w = wTabelle(x - 1, y - 1) * tafel.getData("INV_STERB", y - 1) * tafel.getData("TOD_VERH", y - 1)
                            wTabelle(x - 1, y) += w 'Korrektur: Die Invaliden müssen untereinander aufaddiert werden (damit alle Relevanten Fälle enthalten sind)
                            Dim annahmeAterTodes As Double = tafel.getData("WITWE_TOD", alterBasis + y)
                            For w_alt As Integer = alterBasis + y + 1 To 115
                                Dim tafel2 As Heubeck = New Heubeck(richttafel, geschlWitwe(), Math.Round(stichtagBasis.Year + (w_alt - alterBasis) - annahmeAterTodes))
                                w *= (1 - tafel2.getData("WITWE_STERB", annahmeAterTodes + x + 1))
                                If w_alt <= 115 Then
                                    wTabelle(x - 1, w_alt) += w 'Korrektur: Die Invaliden müssen untereinander aufaddiert werden (damit alle Relevanten Fälle enthalten sind)
                                End If

                            Next
                        Next
                    Next

                End If
        End Select

        'Abschließende Rundung auf den vorgegebenen Dezimalwert.
        Return rundeTabelle(wTabelle, 10)
    End Function


    'Rundet eine Tabelle von Gehältern auf den voregebenen Dezimalwert.
    Private Function rundeTabelle(tabelle As Double(,), dezimal As Double) As Double(,)
        For b = 0 To 115
            For c = 0 To 115
                tabelle(b, c) = runden(tabelle(b, c), dezimal)
            Next
        Next

        Return tabelle
    End Function

    'Gibt das Geschlecht der Witwe anhand des Geschlechts der Hauptperson zurück.
    Private Function geschlWitwe() As String
        ' Any value other than "männlich", ignoring case, yields "männlich".
        If geschlecht.ToLower = "männlich" Then
            Return "weiblich"
        End If

        Return "männlich"
    End Function

#Region "Vektorprozentsätze"

    Private Function arVektor(alter As Integer) As Double
        Return getVektor(AR, alter) / 100
    End Function

    Private Function irVektor(alter As Integer) As Double
        Return getVektor(IR, alter) / 100
    End Function

    Private Function hrVektor(alter As Integer) As Double
        Return getVektor(HR, alter) / 100
    End Function

#End Region

#Region "Vektorwerte"

    Private Function arJahr(Optional stichtag As Integer = -1) As Double
        If stichtag = -1 Then
            ' The yearly amount is the basis per payment times the number of payments. Given a
            ' year instead, it returns that year's anniversary amount.
            Return arBasis * anzZahlungen
        End If
        Return getJubilaeum(stichtag)
    End Function

    'Hier gibt es keine Option für JUB


    Private Function irJahr() As Double
        Return irBasis * anzZahlungen
    End Function

    Private Function hrJahr() As Double
        Return hrBasis * anzZahlungen
    End Function

    Private Function gTrend()
        ' Converts percent to a factor, for example gehaltstrend 2.5 gives 1.025.
        Return 1 + (gehaltstrend / 100)
    End Function

    Private Function rTrend()
        Return 1 + (rententrend / 100)
    End Function

#End Region

#Region "Jubiläum"
    ''' <summary>
    ''' aufgrund übermittelter ID Jubiläumdaten (Allg.Tab oder Pers-tab)einlesen
    ''' </summary>
    Private Function getJubiRows() As Generic.List(Of JubItem)
        ' "I" uses the general table. "V" uses the person's own rows and falls back to the general
        ' table when there are none. Any other value, including the default "N", uses the person's
        ' rows.
        If modePersJub = "I" Then
            Return dvToJub(dvPersJubAllg)
        Else
            dvPersJub.RowFilter = "PersId=" & id
            If modePersJub = "V" Then
                If dvPersJub.Count = 0 Then
                    Return dvToJub(dvPersJubAllg)
                End If
                Return dvToJub(dvPersJub)
            Else
                Return dvToJub(dvPersJub)
            End If
        End If
    End Function
    ''' <summary>
    ''' Extract array from dv where year > year of JubiStart
    ''' </summary>
    ''' <param name="rows"></param>
    Private Function dvToJub(rows As DataView) As Generic.List(Of JubItem)
        Dim jahrJubi As Integer = getYear() 'minus xy getrennt sonst 14er base
        Dim items As Generic.List(Of JubItem) = New Generic.List(Of JubItem)
        For Each row As DataRowView In rows
            Dim row_year As Integer = "0" & row("Jahr")
            ' Keeps only anniversaries beyond the service years at the base date, so one falling
            ' exactly in the base year is excluded. Without a start date getYear returns -1 and
            ' the list is empty.
            If jahrJubi <> -1 AndAlso jahrJubi < row_year Then
                Dim item As JubItem = New JubItem()
                item.Jahr = row_year
                item.Betrag = "0" & row("Betrag")
                item.Zins = "0" & row("Zins")
                item.Urlaub = "0" & row("Urlaub")
                items.Add(item)
            End If
        Next
        Return items
    End Function

    Private Function getYear(Optional jahr As Integer = -1) As Integer
        Dim aktJahr As Integer
        Dim buf As Integer
        If jahr = -1 Then
            aktJahr = stichtagBasis.Year
        Else
            aktJahr = jahr
        End If

        buf = 0
        ' The start year comes from the first non-empty field of these four, in this order. When
        ' all are empty the result is -1.
        If bufjubiAb <> "" Then
            buf = CDate(bufjubiAb).Year
        ElseIf buf_eintritt <> "" Then
            buf = CDate(buf_eintritt).Year
        ElseIf buf_sd_zusdat <> "" Then
            buf = CDate(buf_sd_zusdat).Year
        ElseIf buf_anrbeg <> "" Then
            buf = CDate(buf_anrbeg).Year
        End If
        If buf = 0 Then Return -1
        Return aktJahr - buf
    End Function

    Private Function getJubilaeum(stichtag As Integer) As Double

        ' Years of service in that calendar year. Example: a service start in 2000 and the year
        ' 2025 give 25, which pays the Betrag of the item with Jahr 25. The first matching item
        ' wins, and no match pays 0.
        Dim years As Integer = getYear(stichtag)
        If years = -1 Then Return 0
        For Each x As JubItem In lstJubi
            If x.Jahr = years Then
                Return x.Betrag
            End If
        Next
        Return 0
    End Function

    Private Sub initATZ()
        If dvPerson.Count <> 0 Then
            If dvPerson(0)("ATZJN") Then
                HPR6.ATZ.ladeBufVarsATZ(dvPerson(0).Row)

                ' atzGehalt is only replaced here, under the same ATZJN condition under which
                ' berechneBasis reads it.
                atzGehalt = HPR6.ATZ.doATZGehalt(0, alterBasis)
            End If

        End If
    End Sub

#End Region

End Module
