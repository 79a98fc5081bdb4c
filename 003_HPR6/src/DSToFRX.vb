' Builds the DataSets that the report viewer's loaders hand to their reports. loadAll registers
' ten DSLoader subclasses. Each subclass passes a key string to its base constructor and overrides
' loadData(mid, pid, bid, anzahlTW, pb). The loaders read tables from hpr5Conn through clsMultiDS,
' then copy, pivot or total those rows into typed datasets. Some work inline, while others call
' the module's private helpers for vector tables, calculation parameters and death probabilities.
' Many steps set RowFilter on a table's DefaultView, which is one shared view per table, so every
' use sets its filter again right before it reads.
Imports FastReportViewer
Imports HPR6.BestandsEntwicklung
Imports HPR6.General
Imports HPR6.RentenEintritt

Module DSToFRX

    ''' <summary>
    ''' Adds one instance of every loader class in this module to the viewer. A new DSLoader
    ''' subclass reaches the viewer only if a line for it is added here.
    ''' </summary>
    Public Sub loadAll(viewer As ReportViewer)
        viewer.addDS(New DS605())
        viewer.addDS(New DS605e())
        viewer.addDS(New DS608())
        viewer.addDS(New DS619())
        viewer.addDS(New DS650())
        viewer.addDS(New DS676())
        viewer.addDS(New DS683())
        viewer.addDS(New DS684())
        viewer.addDS(New DS697())
        viewer.addDS(New DS699())
    End Sub

    ''' <summary>
    ''' Looks up a person's death probability for the age held in PersErg. It first reads birth date
    ''' and sex from Person and the table name and age from PersErg. From these it builds a table
    ''' name and reads column fldqsa from that table on hprhnConn. It returns 0 when either source
    ''' row is missing and also when any step throws, so callers cannot tell "no data" apart from a
    ''' real value of 0.
    ''' </summary>
    Private Function getSterbeWahrscheinlichkeit(id As Integer) As Double

        Try

            Dim mds As New clsMultiDS("SELECT GebDat, Geschlecht FROM Person WHERE ID=" & id, "Person", hpr5Conn, False)
            mds.Add("SELECT ErgRichttafel, ErgAlterStichtag FROM PersErg WHERE PersId=" & id, "PersErg")

            ' Both tables must have a row, because the code below reads Rows(0) of each without
            ' further checks.
            If mds.DataTable("Person").Rows.Count = 0 Or mds.DataTable("PersErg").Rows.Count = 0 Then Return 0

            Dim gebdat As Date = mds.DataTable("Person").Rows(0)("GebDat")
            Dim geschlecht As String = "" & mds.DataTable("Person").Rows(0)("Geschlecht")
            Dim richttafel As String = "" & mds.DataTable("PersErg").Rows(0)("ErgRichttafel")
            ' The value is first turned into a string, so a null age becomes "" and the conversion
            ' to Integer throws. The Catch block then returns 0.
            Dim alterStichtag As Integer = "" & mds.DataTable("PersErg").Rows(0)("ErgAlterStichtag")

            ' Only "männlich", compared in lower case, maps to "M"; every other value, including
            ' an empty one, maps to "W".
            Select Case geschlecht.ToLower
                Case "männlich"
                    geschlecht = "M"
                Case Else
                    geschlecht = "W"
            End Select

            ' The two recognised table names are shortened to "2018" and "2005". Any other value
            ' passes through unchanged and becomes the start of the table name.
            Select Case richttafel
                Case "Heubeck2018G"
                    richttafel = "2018"
                Case "Heubeck2005G"
                    richttafel = "2005"
                Case Else
            End Select

            ' The table name joins the short table name, the sex letter and the birth year. For
            ' example, a man born 1960 with the 2018 table gives "2018M1960".
            Dim tableName As String = richttafel & geschlecht & gebdat.Year
            mds = Nothing
            ' This second query runs against hprhnConn, not hpr5Conn, and selects the row whose
            ' flds column equals the age read from PersErg.
            mds = New clsMultiDS("SELECT * FROM " & tableName & " WHERE flds=" & alterStichtag, tableName, hprhnConn, False)

            ' If no row matches the age, Rows(0) throws and the Catch block returns 0. Otherwise
            ' the stored value is converted to Double on return.
            Return mds.DataTable(tableName).Rows(0)("fldqsa")

        Catch ex As Exception

            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Builds a dsVektoren with one Person row per person and one Vektoren row per person and year.
    ''' The query fetches each vector kind and its matching PersTW value in a single pass. Every
    ''' year row goes through addRow with mitBW True, so a year is kept only if at least one of its
    ''' six BW values is non-zero.
    ''' </summary>
    Private Function fillDSVektorenMitBW(pb As ToolStripProgressBar, Optional mid As Integer = -1, Optional pid As Integer = -1, Optional bid As Integer = -1) As dsVektoren

        Dim sSQL As String = ""
        ' Each filter replaces the previous one, so pid outranks mid and mid outranks bid. For
        ' example, mid=3 and pid=7 give " WHERE p.id=7". A bid of 0 or -1 adds no filter.
        If bid <> -1 And bid <> 0 Then
            sSQL = " WHERE m.SQLBestand=" & bid
        End If
        If mid <> -1 Then
            sSQL = " WHERE p.mid=" & mid
        End If
        If pid <> -1 Then
            sSQL = " WHERE p.id=" & pid
        End If

        ' PersVek holds one row per person, year and vector kind. GROUP BY collapses these into
        ' one row per person and year. Correlated subqueries then pick each kind's Wert, and the
        ' PersTW value whose Stichtag falls in that calendar year. The RIGHT JOIN keeps persons
        ' with no PersVek rows, and those rows come back with a null jahr.
        Dim mainSQL As String = "SELECT " &
        "p.id as PId, " &
        "p.PersNr as PNummer, " &
        "p.Name as PName, " &
        "m.Mitglied as MNummer, " &
        "m.MandantName as MName, " &
        "e.ErgRichttafel as richttafel, " &
        "vek.jahr as jahr," &
        "(SELECT a.Wert FROM PersVek a WHERE a.VektorArt='ar' AND a.PersId=vek.PersId AND a.jahr=vek.Jahr) as ar," &
        "(SELECT tw.bwa FROM PersTW tw WHERE tw.PersId=vek.PersId AND year(tw.Stichtag)=vek.jahr) as bwa," &
        "(SELECT ah.Wert FROM PersVek ah WHERE ah.VektorArt='arh' AND ah.PersId=vek.PersId AND ah.jahr=vek.Jahr) as arh," &
        "(SELECT tw.bwah FROM PersTW tw WHERE tw.PersId=vek.PersId AND year(tw.Stichtag)=vek.jahr) as bwah," &
        "(SELECT i.Wert FROM PersVek i WHERE i.VektorArt='ir' AND i.PersId=vek.PersId AND i.jahr=vek.Jahr) as ir," &
        "(SELECT tw.bwi FROM PersTW tw WHERE tw.PersId=vek.PersId AND year(tw.Stichtag)=vek.jahr) as bwi," &
        "(SELECT ih.Wert FROM PersVek ih WHERE ih.VektorArt='irh' AND ih.PersId=vek.PersId AND ih.jahr=vek.Jahr) as irh," &
        "(SELECT tw.bwih FROM PersTW tw WHERE tw.PersId=vek.PersId AND year(tw.Stichtag)=vek.jahr) as bwih," &
        "(SELECT hr.Wert FROM PersVek hr WHERE hr.VektorArt='hr' AND hr.PersId=vek.PersId AND hr.jahr=vek.Jahr) as hr," &
        "(SELECT tw.bwh FROM PersTW tw WHERE tw.PersId=vek.PersId AND year(tw.Stichtag)=vek.jahr) as bwh," &
        "(SELECT sg.Wert FROM PersVek sg WHERE sg.VektorArt='sg' AND sg.PersId=vek.PersId AND sg.jahr=vek.Jahr) as sg," &
        "(SELECT tw.bwsg FROM PersTW tw WHERE tw.PersId=vek.PersId AND year(tw.Stichtag)=vek.jahr) as bwsg " &
        "FROM " &
        "((((PersVek vek RIGHT JOIN Person p ON p.ID=vek.PersId)) INNER JOIN Mandant m ON p.MID=M.Id) INNER JOIN PersErg e ON p.ID=e.PersId)" &
        sSQL & " GROUP BY p.Id, p.PersNr, p.Name, m.Mitglied, m.MandantName, e.ErgRichttafel, vek.jahr, vek.PersId ORDER BY vek.PersId, vek.jahr"

        Dim dsVek As New dsVektoren
        Dim mdsVek As New clsMultiDS(mainSQL, "PersVek", hpr5Conn, False)
        ' The bar's range is set to the number of result rows.
        pb.Maximum = mdsVek.DataTable("PersVek").Rows.Count
        pb.Value = 0

        ' The loop opens a new Person row whenever PId changes. This relies on the ORDER BY
        ' keeping each person's rows together.
        Dim currPersId As Integer = 0
        Dim pRow As dsVektoren.PersonRow = dsVek.Person.NewPersonRow

        For Each rVek As DataRow In mdsVek.DataTable("PersVek").Rows

            ' When PId changes, a new Person row is filled from the first row of that person and
            ' added at once. The year rows that follow are linked to it through currPersId.
            If currPersId <> rVek("PId") Then
                currPersId = rVek("PId")
                pRow = dsVek.Person.NewPersonRow
                pRow.ID = rVek("PId")
                pRow.PName = rVek("PName")
                pRow.PNummer = rVek("PNummer")
                pRow.MName = rVek("MName")
                pRow.MNummer = rVek("MNummer")
                pRow.Richttafel = rVek("Richttafel")
                dsVek.Person.Rows.Add(pRow)
            End If

            ' currJahr is declared inside the loop, so it is 0 for every row. The check further
            ' down therefore drops only rows whose year reads as 0, such as the null-year row of a
            ' person without vectors.
            Dim currJahr As Integer = 0
            Dim vekRow As dsVektoren.VektorenRow = dsVek.Vektoren.NewVektorenRow
            vekRow.PersId = currPersId
            ' Prefixing 0 turns a null into "0", which converts to 0. A real value such as 2023
            ' becomes "02023", which still converts to 2023.
            vekRow.Jahr = (0 & rVek("jahr"))
            '----------------------------------------------------------------------------
            vekRow.VektorAR = (0 & rVek("ar"))
            vekRow.VektorARH = (0 & rVek("arh"))
            vekRow.VektorIR = (0 & rVek("ir"))
            vekRow.VektorIRH = (0 & rVek("irh"))
            vekRow.VektorHR = (0 & rVek("hr"))
            vekRow.VektorSG = (0 & rVek("sg"))
            '----------------------------------------------------------------------------
            vekRow.BWAR = (0 & rVek("bwa"))
            vekRow.BWARH = (0 & rVek("bwah"))
            vekRow.BWIR = (0 & rVek("bwi"))
            vekRow.BWIRH = (0 & rVek("bwih"))
            vekRow.BWHR = (0 & rVek("bwh"))
            vekRow.BWSG = (0 & rVek("bwsg"))
            '---------------------------------------------------------------------------
            If currJahr <> vekRow.Jahr Then
                currJahr = vekRow.Jahr
                addRow(True, vekRow, dsVek)
            End If
        Next

        Return dsVek
    End Function

    ''' <summary>
    ''' Builds the same dsVektoren as the BW variant, but in two steps. It loads persons first, and
    ''' then a pivoted vector table that it filters per person in memory. When mitBW is set, BW
    ''' values are taken from the first PersTW row dated in the vector year. Persons come out
    ''' ordered by Mitglied, then by name or PersNr, and the progress bar advances once per person.
    ''' </summary>
    Private Function fillDSVektoren(mitBW As Boolean, pb As ToolStripProgressBar, Optional mid As Integer = -1, Optional pid As Integer = -1, Optional bid As Integer = -1) As dsVektoren

        Dim sSQL As String = ""
        ' The same filter rules apply as in the BW variant: pid outranks mid, and mid outranks
        ' bid, while a bid of 0 or -1 is ignored. Only a pid also narrows the vector query through
        ' sqlAdd. For a mid or bid filter, every person's vectors are loaded and then matched per
        ' person below.
        If bid <> -1 And bid <> 0 Then
            sSQL = " WHERE m.SQLBestand=" & bid
        End If

        If mid <> -1 Then
            sSQL = " WHERE p.mid=" & mid
        End If
        Dim sqlAdd As String = ""
        If pid <> -1 Then
            sSQL = " WHERE p.id=" & pid
            sqlAdd = " WHERE persId=" & pid
        End If

        Dim dsVek As New dsVektoren

        ' System parameter PersSort set to "N" sorts persons within a client by PersNr. Any other
        ' value, including the default "", sorts them by name.
        Dim persSort As String = sysparFNC.getSysPar("PersSort", "")
        Dim sortField As String = "p.Name"
        If persSort = "N" Then
            sortField = "p.PersNr"
        End If

        Dim mdsVek As clsMultiDS

        mdsVek = New clsMultiDS("SELECT p.id as PId, p.PersNr as PNummer, p.Name as PName, m.Mitglied as MNummer, m.MandantName as MName, e.ErgRichttafel as richttafel FROM (Person p INNER JOIN Mandant m On p.MID=m.id) INNER JOIN PersErg e ON p.ID=e.PersId" & sSQL & " ORDER BY m.Mitglied, " & sortField, "Person", hpr5Conn, False)
        ' The vector query starts from the distinct (persid, Jahr) pairs and left-joins PersVek
        ' once per kind, adding the Ar, Arh, Ir, Irh, Hr and Sg columns in turn. A missing kind
        ' yields null. Two rows of the same kind for one pair would multiply that pair's rows,
        ' which the year check further down collapses.
        Dim vekSQL As String = "select i5.*, sg.wert as Sg from (select i4.*, hr.wert as Hr from (select i3.*, irh.wert as Irh from (select i2.*, ir.wert as Ir from (select i1.*, arh.wert as Arh from " &
                   "(select l.*, ar.wert as Ar from (select distinct persid,Jahr from persvek " & sqlAdd & ") as l left outer join " &
                   "persvek as ar on (ar.persid = l.persid and ar.jahr = l.jahr and ar.vektorart = 'Ar') ) i1 left outer join " &
                   "persvek as arh on (arh.persid = i1.persid and arh.jahr = i1.jahr and arh.vektorart = 'Arh') ) i2 left outer join" &
                   " persvek as ir on (ir.persid = i2.persid and ir.jahr = i2.jahr and ir.vektorart = 'Ir') ) i3 left outer join " &
                   "persvek as irh on (irh.persid = i3.persid and irh.jahr = i3.jahr and irh.vektorart = 'Irh') ) as i4 left outer join" &
                   " persvek as hr on ( hr.persid = i4.persid and hr.jahr = i4.jahr and hr.vektorart = 'Hr') ) as i5 left outer join" &
                   " persvek as sg on ( sg.persid = i5.persid and sg.jahr = i5.jahr and sg.vektorart = 'Sg') ORDER BY i5.persid, i5.Jahr"
        mdsVek.Add(vekSQL, "Vektoren", False)

        ' All PersTW rows are loaded at once and filtered per person and year below.
        If mitBW Then mdsVek.Add("SELECT * FROM PersTW", "PersTW", False)
        pb.Maximum = mdsVek.DataTable("Person").Rows.Count
        pb.Value = 0
        For Each rGrund As DataRow In mdsVek.DataTable("Person").Rows
            Dim pRow As dsVektoren.PersonRow = dsVek.Person.NewPersonRow
            pRow.ID = rGrund("PId")
            pRow.PName = rGrund("PName")
            pRow.PNummer = rGrund("PNummer")
            pRow.MName = rGrund("MName")
            pRow.MNummer = rGrund("MNummer")
            pRow.Richttafel = rGrund("Richttafel")
            dsVek.Person.Rows.Add(pRow)
            ' The table's DefaultView is reused for every person, so its filter must be set again
            ' before each person is read.
            Dim rdv As DataView = mdsVek.DataTable("Vektoren").DefaultView
            rdv.RowFilter = "PersId=" & pRow.ID
            ' currYear is reset for each person, so the first year of every person with a non-zero
            ' Jahr is always added.
            Dim currYear As Integer = 0
            For Each rView As DataRowView In rdv
                Dim vekRow As dsVektoren.VektorenRow = dsVek.Vektoren.NewVektorenRow
                vekRow.PersId = pRow.ID
                vekRow.Jahr = (0 & rView("Jahr"))
                '----------------------------------------------------------------------------
                vekRow.VektorAR = 0 & rView.Item("Ar")
                vekRow.VektorARH = 0 & rView.Item("Arh")
                vekRow.VektorIR = 0 & rView.Item("Ir")
                vekRow.VektorIRH = 0 & rView.Item("Irh")
                vekRow.VektorHR = 0 & rView.Item("Hr")
                vekRow.VektorSG = 0 & rView.Item("Sg")
                '----------------------------------------------------------------------------
                If mitBW Then
                    Dim rdv1 As DataView = mdsVek.DataTable("PersTW").DefaultView
                    ' The filter keeps Stichtag values from January 1 to December 31 of the vector
                    ' year, with each date literal written month first between # signs.
                    rdv1.RowFilter = "PersId=" & pRow.ID & " AND Stichtag >= #1.1." & rView("Jahr") & "# and Stichtag <= #12.31." & rView("Jahr") & "#"
                    ' If several PersTW rows fall in that year, only the first in view order is
                    ' used. If none does, the BW fields are left unset.
                    If rdv1.Count <> 0 Then
                        vekRow.BWAR = (0 & rdv1(0).Item("bwa"))
                        vekRow.BWARH = (0 & rdv1(0).Item("bwah"))
                        vekRow.BWIR = (0 & rdv1(0).Item("bwi"))
                        vekRow.BWIRH = (0 & rdv1(0).Item("bwih"))
                        vekRow.BWHR = (0 & rdv1(0).Item("bwh"))
                        vekRow.BWSG = (0 & rdv1(0).Item("bwsg"))
                    End If
                End If
                ' Duplicate rows for the same year follow each other because of the ORDER BY, so
                ' only the first one is kept. For example, years 2020, 2020, 2021 give two rows,
                ' 2020 and 2021.
                If currYear <> vekRow.Jahr Then
                    currYear = vekRow.Jahr
                    addRow(mitBW, vekRow, dsVek)
                End If
            Next
            pb.Value += 1
            ' DoEvents lets the form handle pending messages, such as repainting the progress bar,
            ' during a long loop on the UI thread.
            Application.DoEvents()
        Next

        Return dsVek

    End Function

    ''' <summary>
    ''' Copies one vector kind from a PersVek-shaped table into the matching column of rVek. For
    ''' example, type "arh" fills "VektorARH". The row is left as it was when no PersVek row matches
    ''' person, year and kind.
    ''' </summary>
    Private Sub fillData(ByRef rVek As dsVektoren.VektorenRow, type As String, dtVek As DataTable)

        Dim rView As DataView = dtVek.DefaultView
        ' The filter compares VektorArt to type exactly as given, while the target column name is
        ' upper-cased.
        rView.RowFilter = "PersId=" & rVek.PersId & " AND Jahr=" & rVek.Jahr & " AND VektorArt='" & type & "'"

        If rView.Count <> 0 Then
            rVek.Item("Vektor" & type.ToUpper) = rView.Item(0)("Wert")
        End If

    End Sub

    ''' <summary>
    ''' Adds rVek to the Vektoren table. With mitBW set, it adds the row only if at least one of the
    ''' six BW values is non-zero. Without mitBW, it adds every row.
    ''' </summary>
    Private Sub addRow(mitBW As Boolean, rVek As dsVektoren.VektorenRow, dsVektoren As dsVektoren)

        If mitBW Then
            ' Each value is turned into text with "0" in front and then compared with 0 as a
            ' number. For example, BWAR 0 and BWIR 1500 give "00" and "01500", so the row is added
            ' because of BWIR.
            If (0 & CStr(rVek.BWAR)) <> 0 Or (0 & CStr(rVek.BWARH)) <> 0 Or (0 & CStr(rVek.BWIR)) <> 0 Or (0 & CStr(rVek.BWIRH)) <> 0 Or (0 & CStr(rVek.BWHR)) <> 0 Or (0 & CStr(rVek.BWSG)) <> 0 Then
                dsVektoren.Vektoren.Rows.Add(rVek)
            End If
        Else
            dsVektoren.Vektoren.Rows.Add(rVek)
        End If

    End Sub

    ''' <summary>
    ''' Builds dsRechengrundlagen, the calculation parameters for a report. It fills one Global row
    ''' from the Rechengrundlagen rows for the active procedure and from RechengrundlagenAllgemein.
    ''' It then adds the selected clients (Mandant) with their persons and per-person PersDyn
    ''' values, and finally the zinsVektor rows. Temporary tables are deleted after use so that the
    ''' same table names can be loaded again inside the loops.
    ''' </summary>
    Private Function fillRechengrundlagen(mid As Long, pid As Long, bid As Long, pb As ToolStripProgressBar) As dsRechengrundlagen


        ' The procedure name comes from system parameter aktVorlage60, with "EStG
        ' Teilwertverfahren" as the default. Single quotes in it are doubled before it goes into
        ' the SQL text.
        Dim bv As String = sysparFNC.getSysPar("aktVorlage60", "EStG Teilwertverfahren")

        Dim mds As New clsMultiDS("SELECT * FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", hpr5Conn, False)
        mds.Add("SELECT * FROM Rechengrundlagen WHERE Bewertungsverfahren='" & bv.Replace("'", "''") & "'", "Rechengrundlagen")
        Dim dsRechengrundlagen As New dsRechengrundlagen

        Dim rGlobalA As DataTable = mds.DataTable("RechengrundlagenAllgemein")
        Dim rGlobal As DataTable = mds.DataTable("Rechengrundlagen")

        ' A single Global row collects values from both tables. If a table has several rows, the
        ' later rows overwrite the earlier ones, and if a table is empty, its fields stay unset.
        Dim rowGlobal As dsRechengrundlagen.GlobalRow = dsRechengrundlagen._Global.NewGlobalRow

        For Each rRg As DataRow In rGlobal.Rows
            ' The Global ID is fixed at 1, and each Mandant row copies it from the first Global
            ' row as Glid.
            rowGlobal.ID = 1
            rowGlobal.Bewertungsverfahren = getValue("Bewertungsverfahren", rRg)
            rowGlobal.Bewertungsverfahren_ATZ = getValue("ATZVariante", rRg)
            rowGlobal.Jubiläumsrückstellung = getValue("VarianteJubi", rRg)
            rowGlobal.Zins_Pensionsrückstellung = getValue("RechnungsZinsVers", rRg)
            rowGlobal.Zins_Vergleichsberechnung_7_Jahre = getValue("RechnungsZins2", rRg)
            rowGlobal.Zins_Beihilfe = getValue("RechnungsZinsBH", rRg)
            rowGlobal.Zins_Altersteilzeit = getValue("RechnungsZinsATZ", rRg)
            rowGlobal.Finanzierungsbeginn = getValue("FBegGrundlage", rRg) & " " & getValue("FBeginn", rRg)
            rowGlobal.ratierlich = getValue("JubiRatierlich", rRg)
            rowGlobal.Zins_Jubiläumsrückstellung = getValue("RechnungsZinsJubi", rRg)
            rowGlobal.Rentendynamik = getValue("Rententrend", rRg)
            rowGlobal.Gehaltstrend = getValue("Gehaltstrend", rRg)

            rowGlobal.Gehaltstrend_beeinflusst_Jubiläumszusagen = getValue("ghTrendJubi", rRg)
            rowGlobal.Gehaltstrend_beeinflusst_Altersteilzeit = getValue("ghTrendATZ", rRg)
            rowGlobal.Höchstalter_Fluktuation = getValue("flEndAlter", rRg)
            rowGlobal.Beihilfe = getValue("flukBeih", rRg)
            rowGlobal.Jubiläumszusagen = getValue("flukJubi", rRg)
            rowGlobal.Fluktuation = getValue("FluktuationVariante", rRg)

            rowGlobal.Fluktualtionswahrscheinlichkeit = getValue("flWert", rRg)

            rowGlobal.Beihilfe_muss_erdient_werden = getValue("mntelBeih", rRg)
            rowGlobal.Kürzung_der_Versorgungszusage = getValue("mntelVerfahren", rRg)

            ' ratierlich was already set from JubiRatierlich above; this later assignment from the
            ' ratierlich column is the value that remains.
            rowGlobal.ratierlich = getValue("ratierlich", rRg)

        Next

        For Each rRgA As DataRow In rGlobalA.Rows


            rowGlobal.Genauigkeit_Alter = getValue("Altersgenauigkeit", rRgA)
            rowGlobal._Anrechnungs_ges__Rente = getValue("AnrSVProzent", rRgA)
            rowGlobal._Anspruchsgewichung_1_Jahr = getValue("AnspGewErstJ", rRgA)
            rowGlobal._Anzahl_Zahlungen_p_a_ = getValue("AnzZahlungen", rRgA)
            rowGlobal.Einmalaufwand_nach_Freistellung = getValue("ATZAbfindung", rRgA)
            rowGlobal.Beihilfetarif = getValue("BeihTarif", rRgA)
            rowGlobal.Besoldungstabelle = getValue("besTab", rRgA)
            rowGlobal.Bilanzmonat = getValue("BilMon", rRgA)
            rowGlobal.Bundesland = getValue("Bundesland", rRgA)
            ' Only the exact text "True" selects "Anrechnungsbeginn"; any other value, including
            ' an empty one, selects "Eintrittsdatum".
            If getValue("DomiAnr", rRgA) = "True" Then
                rowGlobal.Dominianz_Finanzierungsbeginn = "Anrechnungsbeginn"
            Else
                rowGlobal.Dominianz_Finanzierungsbeginn = "Eintrittsdatum"
            End If
            rowGlobal._Ermittlung_ges__rente = getValue("ErmittlungGRV", rRgA)
            rowGlobal.Gehaltstrend_und_Rententrend_beeinflussen_die_Beihilfe = getValue("ghTrendBeih", rRgA)
            rowGlobal.Gehaltstrend_wird_bei_ehemalig_Aktiven_fortentwickelt = getValue("ghTrendEhAktive", rRgA)
            rowGlobal._Hinterbl_Versorgungssatz = getValue("HrWert", rRgA)
            rowGlobal.Mindestversorgung_beachten = getValue("MindestVersbeachten", rRgA)
            ' Rentendynamik was set from Rententrend in the first loop; this assignment from
            ' RDynZeitpunkt replaces it whenever RechengrundlagenAllgemein has a row.
            rowGlobal.Rentendynamik = getValue("RDynZeitpunkt", rRgA)
            rowGlobal.Aktivenendalter = getValue("RenteAb", rRgA)
            rowGlobal.Endalter_Feuerwehrbeamter = getValue("RenteAbFWB", rRgA)
            rowGlobal._Anhebung_abschlagsfreies_Ruhestandseintrittsalter_wg__Dienstunfähigkeit = getValue("RentenEinIR", rRgA)
            rowGlobal.Richttafeln = getValue("Richttafel", rRgA)
            rowGlobal.Rentenumlagefaktor = getValue("RUFaktor", rRgA)
            rowGlobal.Berechnungsstichtag = getValue("Stichtag", rRgA)
            rowGlobal.Maximalanrechnung_GRV = getValue("SVAnrechEUR", rRgA)
            rowGlobal.Waisenendalter = getValue("WaisenEndAlter", rRgA)
            rowGlobal._45_ruhegehaltsfähige_DJ_beachten = getValue("rente45DJ", rRgA)
            rowGlobal.Amtszeitregelung_Beamter_auf_Zeit_beachten = getValue("Amtszeitregelung", rRgA)
            rowGlobal.Altersverschiebung = getValue("Verteilung", rRgA)
            rowGlobal.Gehaltstrend_beeinflusst_Kapitalzusage = getValue("ghTrendKap", rRgA)


        Next

        ' The Global row is added only after both loops, so it is added once even when both source
        ' tables are empty.
        dsRechengrundlagen._Global.Rows.Add(rowGlobal)

        ' These two tables are no longer needed. The later Add calls then load their own tables
        ' into the same clsMultiDS.
        mds.DeleteTable("Rechengrundlagen")
        mds.DeleteTable("RechengrundlagenAllgemein")

        Dim sPersonSQL As String = ""

        ' For a single person, mid is replaced by that person's MID, so the Mandant query below
        ' returns only that person's client. sPersonSQL then narrows each client's person query to
        ' the one id.
        If Not pid = 0 And Not pid = -1 Then
            sPersonSQL = " AND id=" & pid

            mds.Add("SELECT MID FROM Person WHERE Id=" & pid, "Person")
            If mds.DataTable("Person").Rows.Count <> 0 Then mid = mds.DataTable("Person").Rows(0)("MID")
            mds.DeleteTable("Person")

        End If

        Dim sMandantSQL As String = ""
        ' When both bid and mid are given, they combine with AND. When only mid is given, it
        ' filters by Id alone. When neither is given, every client is loaded.
        If Not bid = 0 And Not bid = -1 Then
            sMandantSQL = " WHERE SQLBestand=" & bid
            If Not mid = 0 And Not mid = -1 Then
                sMandantSQL = sMandantSQL & " AND Id=" & mid
            End If

        ElseIf Not mid = 0 And Not mid = -1 Then
            sMandantSQL = sMandantSQL & " WHERE Id=" & mid
        End If

        mds.Add("SELECT * FROM Mandant" & sMandantSQL, "Mandant")

        Dim rMandanten As DataTable = mds.DataTable("Mandant")
        pb.Value = 0
        ' The bar maximum is one more than the number of clients, and the loop advances it once
        ' per client.
        pb.Maximum = rMandanten.Rows.Count + 1

        For Each rM As DataRow In rMandanten.Rows

            Dim rowMandant As dsRechengrundlagen.MandantRow = dsRechengrundlagen.Mandant.NewMandantRow
            rowMandant.Glid = dsRechengrundlagen._Global.Rows(0).Item("ID")
            rowMandant.ID = rM("ID")

            rowMandant.MandantMitglied = getValue("Mitglied", rM)
            rowMandant.MandantName = getValue("MandantName", rM)
            rowMandant.Bilanzmonat = getValue("BilMon", rM)
            rowMandant.Gutachten_Textnummer = getValue("textnr", rM)
            rowMandant.Bundesland = getValue("Bundesland", rM)
            rowMandant.Aktivenendalter = getValue("RenteAb", rM)
            rowMandant.Waisenendalter = getValue("WaisenEndAlter", rM)
            rowMandant.Zins_bei_HGB = getValue("ZinsGrundlage", rM)
            rowMandant.Zins_Versorgung = getValue("RechnungsZins", rM)
            rowMandant._Anrechnung_ges__Rente = getValue("AnrSVProzent", rM)
            rowMandant._Anzahl_Zahlungen_p_a_ = getValue("AnzZahlungen", rM)
            rowMandant._Hinterbl_Versorgungssatz = getValue("HrWert", rM)
            rowMandant.Zins_ATZ = getValue("RechnungsZinsATZ", rM)
            rowMandant.Zins_Beihilfe = getValue("RechnungsZinsBH", rM)
            rowMandant.Finanzierungsbeginn_HGB = getValue("finbeg", rM)
            rowMandant.Bewertungsverfahren = getValue("bewertungsverfahren", rM)

            dsRechengrundlagen.Mandant.Rows.Add(rowMandant)

            pb.Value += 1
            ' The Person table is loaded again for each client and deleted at the end of the loop,
            ' so the name "Person" is free for the next client.
            mds.Add("SELECT * FROM Person WHERE MID=" & rM("ID") & sPersonSQL, "Person")

            For Each rP As DataRow In mds.DataTable("Person").Rows
                Dim rowPerson As dsRechengrundlagen.PersonRow = dsRechengrundlagen.Person.NewPersonRow()
                rowPerson.ID = rP("ID")
                rowPerson.MID = rM("ID")
                rowPerson.PersonNr = getValue("PersNr", rP)
                rowPerson.PersonName = getValue("Name", rP)
                rowPerson._Zins_Vers_ = getValue("ZinsVorsorge", rP)
                rowPerson._Anzahl_Zahlung_p_a_ = getValue("AnzZahlungen", rP)
                rowPerson.Aktivenendalter = getValue("RenteAb", rP)
                rowPerson.Anrechnungsjahre_GRV = getValue("AnrSVJahre", rP)
                rowPerson._Anrechnungsjahre_GRV_in__ = getValue("AnrSVProzent", rP)
                rowPerson.Beteiligungsfaktor = getValue("Beteiligung", rP)
                rowPerson.Finanzierungsbeginn = getValue("FinBeg", rP)
                rowPerson.Geburtsdatum_Partner = getValue("GebDatPartner", rP)
                rowPerson.Zins_ATZ = getValue("ZinsATZ", rP)
                rowPerson.Anzahl_Zahlungen_ATZ = getValue("atzAnzZahlungen", rP)

                ' Each person's PersDyn row is loaded, read and deleted again at once. When
                ' PersDyn has no row, the two dynamic fields stay unset.
                mds.Add("SELECT ArRenDynProz, HrWert FROM PersDyn WHERE PersId=" & rP("Id"), "PersDyn")
                If mds.DataTable("PersDyn").Rows.Count <> 0 Then
                    With mds.DataTable("PersDyn")
                        rowPerson._Hinterbl_Versorgungssatz = getValue("HrWert", .Rows(0))
                        rowPerson._Rentendynamik_in__ = getValue("ArRenDynProz", .Rows(0))
                    End With
                End If
                mds.DeleteTable("PersDyn")

                dsRechengrundlagen.Person.Rows.Add(rowPerson)

            Next

            mds.DeleteTable("Person")

        Next
        mds.DeleteTable("Mandant")

        ' zinsVektor is read inside its own Try block. If the table is missing or cannot be read,
        ' the Flexizins table stays empty and the rest of the dataset is still returned.
        Try


            mds.Add("SELECT * FROM zinsVektor", "zinsVektor")
            For Each rowZinsVek As DataRow In mds.DataTable("zinsVektor").Rows

                Dim rowZV As dsRechengrundlagen.FlexizinsRow = dsRechengrundlagen.Flexizins.NewFlexizinsRow
                rowZV.ID = getValue("ID", rowZinsVek)
                rowZV.Jahr = getValue("jahr", rowZinsVek)
                ' The two interest values go through getDblValue, so a null or blank entry becomes
                ' 0.
                rowZV.Zins = getDblValue("wert", rowZinsVek)
                rowZV.Zins2 = getDblValue("wert2", rowZinsVek)
                dsRechengrundlagen.Flexizins.Rows.Add(rowZV)
            Next

            mds.DeleteTable("zinsVektor")

        Catch ex As Exception
            'Sicherstellen, dass man in alten Daten rechnen kann.
        End Try
        Return dsRechengrundlagen

    End Function

    ''' <summary>
    ''' Returns the trimmed text of a column, or "" when the value is DBNull or only whitespace.
    ''' </summary>
    Private Function getValue(name As String, row As DataRow) As String

        If Not row(name) Is System.DBNull.Value Then
            If Not row(name).ToString.Trim = "" Then
                Return row(name).ToString.Trim
            End If
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Same checks as getValue, but the trimmed text is converted to Double on return. Null or
    ''' blank gives 0, and text that is not a number throws.
    ''' </summary>
    Private Function getDblValue(name As String, row As DataRow) As Double

        If Not row(name) Is System.DBNull.Value Then
            If Not row(name).ToString.Trim = "" Then
                Return row(name).ToString.Trim
            End If
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Loader registered under key "605". It returns fillDSVektoren without BW values.
    ''' </summary>
    Public Class DS605
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("605")

        End Sub

        ''' <summary>
        ''' The Long filters are narrowed to Integer, and anzahlTW is not used by this report.
        ''' </summary>
        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Return fillDSVektoren(False, pb, CInt(mid), CInt(pid), CInt(bid))

        End Function


    End Class

    ''' <summary>
    ''' Loader registered under key "605e". It returns the single-query vector table, keeping only
    ''' years that have BW values.
    ''' </summary>
    Public Class DS605e
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("605e")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Return fillDSVektorenMitBW(pb, CInt(mid), CInt(pid), CInt(bid))

        End Function


    End Class

    ''' <summary>
    ''' Loader registered under key "608". It totals PersTW values per client and year over the
    ''' coming anzahlTW years, split by person group.
    ''' </summary>
    Public Class DS608
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("608")

        End Sub

        ''' <summary>
        ''' Passes mid as text, with per-client totals (jeMandant) and useBarwerte False. Because of
        ''' useBarwerte False, the calculation variant decides which value is summed for candidates.
        ''' pid and bid are not used.
        ''' </summary>
        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Dim ds As DataSet = Nothing
            ds = getTeilwertEntwicklungMDS(CStr(mid), True, False, anzahlTW)

            Return ds

        End Function

        ''' <summary>
        ''' Produces dsTORLALIN, whose first table holds one row per year (and per client when
        ''' jeMandant is set). Each row carries sums and head counts per person group, plus flags
        ''' for the tables in use. The method then copies the client rows and the Prognose rows
        ''' across. Errors are shown in a message box, and the connection is closed in Finally
        ''' whether or not an error occurred.
        ''' </summary>
        Private Function getTeilwertEntwicklungMDS(ByVal mid As String, ByVal jeMandant As Boolean, ByVal useBarwerte As Boolean, anzahlTW As Integer) As DataSet

            Dim ds As New dsTORLALIN

            Dim anzahlTwErmtteln As Integer = anzahlTW

            Dim rowDIHKTW As DataRow
            Dim rowMandant As DataRow
            Dim rowPerson As DataRow
            Dim rowTW As DataRow

            Dim rowsTW As DataRow()
            Dim rowsDIHKTW As DataRow()

            Dim dtDS As DataTable
            Dim dtMandant As DataTable

            Dim gjValue As Integer
            Dim personengruppe As String
            Dim richttafel As String

            ' The projection starts at the configured Stichtag and ends anzahlTW years later. For
            ' example, 31.12.2023 with 10 years gives an end of 31.12.2033, which is excluded.
            Dim datum As Date = rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag)

            Dim endeStichtag As Date = DateAdd(DateInterval.Year, anzahlTwErmtteln, datum)

            Dim mid1 As Long

            Try

                dtDS = ds.Tables(0)

                Dim cds As clsMultiDS
                ' "-1" loads all persons and clients. Otherwise mid may list several ids separated
                ' by ";", which become a comma list for IN, so "3;5" becomes "3,5".
                If mid = "-1" Then
                    cds = New clsMultiDS("Select persnr,id,personengruppe,versorgungsart,gebdat,renteab,mid from person", "person", hpr5Conn, False, , True)
                    cds.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw", "perstw", False, , True)
                    cds.Add("Select persid,ergstichtag, ergrenteab,ergRichttafel,berechnungsvariante,ErgAlterStichtag from perserg", "perserg", False, , True)
                    cds.Add("Select * from persdyn", "persdyn", False, , True)
                    cds.Add("Select * from mandant", "mandant")
                Else
                    mid = mid.Replace(";", ",")
                    cds = New clsMultiDS("Select id,persnr,personengruppe,versorgungsart,gebdat,renteab,mid from person where mid in (" & mid & ")", "person", hpr5Conn, False, , True)
                    cds.Add("Select id,persid,bwg,twg,stichtag,alteramst from perstw where persid in (select id from person where mid in (" & mid & "))", "perstw", False, , True)
                    cds.Add("Select persid,ergstichtag,ergrenteab,ergRichttafel,berechnungsvariante,ErgAlterStichtag from perserg where persid in (select id from person where mid in (" & mid & "))", "perserg", False, , True)
                    cds.Add("Select * from persdyn where persid in (select id from person where mid in (" & mid & "))", "persdyn", False, , True)
                    cds.Add("Select * from mandant where id in (" & mid & ")", "mandant")

                End If

                ' These views are shared and get a new filter for each person below.
                Dim dvDyn As DataView = cds.DataTable("persdyn").DefaultView
                Dim dtTW As DataTable = cds.DataTable("perstw")
                Dim dvErg As DataView = cds.DataTable("perserg").DefaultView

                Dim rowTWSingle As DataRow

                For Each row1 As DataRow In cds.DataTable("person").Rows
                    rowPerson = row1

                    Try


                        dvErg.RowFilter = "persid=" & rowPerson("id")
                        ' A person is skipped when there is no PersErg row or when ergstichtag is
                        ' null.
                        If dvErg.Count = 0 Then
                            Continue For
                        End If

                        If IsDBNull(dvErg(0)("ergstichtag")) Then
                            Continue For
                        End If
                        Dim dtePersErgRenteab As DateTime
                        ' Without ErgRenteAb, the retirement date falls back to ergstichtag, so
                        ' every later Stichtag counts as on or after retirement.
                        If dvErg(0).Item("ErgRenteAb") Is DBNull.Value Then
                            dtePersErgRenteab = dvErg(0)("ergstichtag")
                        Else
                            dtePersErgRenteab = RentenEintritt.getRentenEintrittsDatum(dvErg(0).Item("ErgRenteAb"), rowPerson("gebdat"))
                        End If

                        ' gjValue is the age at the report Stichtag: the PersErg age plus the
                        ' number of year boundaries between ergstichtag and datum. For example,
                        ' age 50 with ergstichtag 31.12.2022 and datum 31.12.2023 gives 51.
                        gjValue = CInt("0" & dvErg(0)("ErgAlterStichtag")) + DateDiff(DateInterval.Year, dvErg(0)("ergstichtag"), datum)

                        ' Despite its name, richttafel holds berechnungsvariante here. The value
                        ' "Teilwertverfahren" selects twg instead of bwg for candidates.
                        richttafel = dvErg(0).Item("berechnungsvariante") & ""

                        ' Pre-filters by age, allowing one year on each side. For example, gjValue
                        ' 51 with anzahlTW 10 keeps alteramst 50 to 61; the exact date window is
                        ' checked next.
                        rowsTW = dtTW.Select("persid=" & rowPerson("id") & " AND alteramst >=" & (gjValue - 1) & " AND alteramst <" & (gjValue + anzahlTW + 1))

                        For Each rowTWSingle In rowsTW

                            If rowTWSingle("stichtag") >= datum AndAlso rowTWSingle("stichtag") < endeStichtag Then

                                mid1 = rowPerson("mid")

                                ' With jeMandant set, totals are kept per year and client;
                                ' otherwise they are kept per year only.
                                If jeMandant Then
                                    rowsDIHKTW = dtDS.Select("Jahr=" & CDate(rowTWSingle("stichtag")).Year & " AND mid=" & mid1)
                                Else
                                    rowsDIHKTW = dtDS.Select("Jahr=" & CDate(rowTWSingle("stichtag")).Year)
                                End If

                                ' A new year row starts with all three table flags at 0. The count
                                ' and sum columns stay empty until the "0"-prefixed additions
                                ' below treat them as 0.
                                If rowsDIHKTW.Length = 0 Then
                                    rowDIHKTW = dtDS.NewRow
                                    dtDS.Rows.Add(rowDIHKTW)
                                    rowDIHKTW.Item("jahr") = CDate(rowTWSingle("stichtag")).Year()
                                    rowDIHKTW("2005G") = 0
                                    rowDIHKTW("1998") = 0
                                    rowDIHKTW("2018G") = 0

                                Else
                                    rowDIHKTW = rowsDIHKTW(0)
                                End If

                                ' mid is overwritten by each contributing person. With jeMandant
                                ' set, that is always the client the row was selected for.
                                rowDIHKTW.Item("mid") = mid1

                                ' The flag for the person's table is set to 1 and never reset, so
                                ' a year row shows every table used by any contributing person.
                                If dvErg(0)("ergRichttafel") & "" = "Heubeck2018G" Then
                                    rowDIHKTW("2018G") = 1
                                ElseIf dvErg(0)("ergRichttafel") & "" = "Heubeck2005G" Then
                                    rowDIHKTW("2005G") = 1
                                ElseIf dvErg(0)("ergRichttafel") & "" = "Heubeck1998" Then
                                    rowDIHKTW("1998") = 1
                                End If

                                ' The person group picks the bucket. A group not listed here adds
                                ' nothing to any total, even though the year row and its flags
                                ' have already been created.
                                Select Case rowPerson.Item("personengruppe").ToString
                                    Case "Aktive(r)", "Beamte auf Zeit"
                                        If rowTWSingle.Item("Stichtag") < dtePersErgRenteab Then
                                            If useBarwerte Or richttafel <> "Teilwertverfahren" Then
                                                ' A zero value skips the whole TW row, so it adds
                                                ' neither to the sum nor to the count.
                                                If ("0" & rowTWSingle("bwg")) = 0 Then
                                                    Continue For
                                                End If
                                                ' CDbl("0" & ...) reads a still empty total as 0 on
                                                ' the first addition.
                                                rowDIHKTW("aktive") = CDbl("0" & rowDIHKTW("aktive")) + ("0" & rowTWSingle("bwg"))
                                            Else
                                                If ("0" & rowTWSingle("twg")) = 0 Then
                                                    Continue For
                                                End If
                                                rowDIHKTW("aktive") = CDbl("0" & rowDIHKTW("aktive")) + ("0" & rowTWSingle("twg"))
                                            End If

                                            ' Head counts are kept as Single and increase by one
                                            ' per TW row, so a person is counted once in each year
                                            ' they appear.
                                            rowDIHKTW("anzaktive") = CSng("0" & rowDIHKTW("anzaktive")) + 1

                                        Else
                                            ' Column names such as "rentnerNEu" and "rentnerNeu"
                                            ' differ only in case; DataRow lookup falls back to a
                                            ' case-insensitive match, so both refer to the same
                                            ' column.
                                            rowDIHKTW("rentnerNeu") = CDbl("0" & rowDIHKTW("rentnerNEu")) + ("0" & rowTWSingle("bwg"))

                                            rowDIHKTW("anzrentnerNEu") = CSng("0" & rowDIHKTW("anzrentnerNEu")) + 1

                                        End If

                                    ' Former active members before retirement add to
                                    ' "unverfallbar" without the zero-value skip. On or after the
                                    ' retirement date they add bwg to the new-pensioner bucket.
                                    Case "ehem. Aktive(r)"
                                        If rowTWSingle.Item("Stichtag") < dtePersErgRenteab Then
                                            If useBarwerte Or Not richttafel = "Teilwertverfahren" Then
                                                rowDIHKTW("unverfallbar") = CDbl("0" & rowDIHKTW("unverfallbar")) + ("0" & rowTWSingle("bwg"))
                                            Else
                                                rowDIHKTW("unverfallbar") = CDbl("0" & rowDIHKTW("unverfallbar")) + ("0" & rowTWSingle("twg"))
                                            End If

                                            rowDIHKTW("anzunverfallbar") = CSng("0" & rowDIHKTW("anzunverfallbar")) + 1

                                        Else
                                            rowDIHKTW("rentnerNEu") = CDbl("0" & rowDIHKTW("rentnerNEu")) + ("0" & rowTWSingle("bwg"))
                                            rowDIHKTW("anzrentnerNEu") = CSng("0" & rowDIHKTW("anzrentnerNEu")) + 1

                                        End If

                                    ' Pensioners, widows and orphans always add bwg, whatever the
                                    ' calculation variant.
                                    Case "Rentner(in)", "Versorgungsempfänger"
                                        rowDIHKTW("rentner") = CDbl("0" & rowDIHKTW("rentner")) + ("0" & rowTWSingle("bwg"))
                                        rowDIHKTW("anzrentner") = CSng("0" & rowDIHKTW("anzrentner")) + 1

                                    Case "Witwe(r)"

                                        rowDIHKTW("witwen") = CDbl("0" & rowDIHKTW("witwen")) + ("0" & rowTWSingle("bwg"))
                                        rowDIHKTW("anzwitwen") = CSng("0" & rowDIHKTW("anzwitwen")) + 1

                                    Case "Invalide"
                                        ' Only for versorgungsart "Dynamik" with exactly one
                                        ' PersDyn row whose arjn is true does the retirement date
                                        ' split the values between IR and rentner. In every other
                                        ' case the value goes to IR.
                                        If rowPerson.Item("versorgungsart") = "Dynamik" Then

                                            dvDyn.RowFilter = "persid=" & rowPerson("id")
                                            If dvDyn.Count = 1 Then
                                                If CBool(dvDyn(0)("arjn")) = True Then
                                                    If rowTWSingle.Item("Stichtag") < dtePersErgRenteab Then
                                                        rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + ("0" & rowTWSingle("bwg"))
                                                        rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                                    Else
                                                        rowDIHKTW("rentner") = CDbl("0" & rowDIHKTW("rentner")) + ("0" & rowTWSingle("bwg"))
                                                        rowDIHKTW("anzrentner") = CSng("0" & rowDIHKTW("anzrentner")) + 1
                                                    End If
                                                Else
                                                    rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + ("0" & rowTWSingle("bwg"))
                                                    rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                                End If
                                            Else
                                                rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + ("0" & rowTWSingle("bwg"))
                                                rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                            End If
                                        Else
                                            rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + ("0" & rowTWSingle("bwg"))
                                            rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                        End If

                                    Case "Waise", "Waise (lebensl. Zahlung)"
                                        rowDIHKTW("WA") = CDbl("0" & rowDIHKTW("WA")) + ("0" & rowTWSingle("bwg"))
                                        rowDIHKTW("anzwa") = CSng("0" & rowDIHKTW("anzwa")) + 1

                                End Select

                            End If

                        Next


                    Catch ex3 As Exception
                        ' Exit For ends the whole person loop after the first failing person. The
                        ' years collected so far are kept, and the client and forecast rows are
                        ' still copied.
                        MsgBox(ex3.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                        Exit For
                    End Try

                Next

                Dim mrow As DataRow
                Dim rowDS As DataRow
                Dim col As DataColumn

                'mandant
                dtMandant = cds.DataTable("mandant")
                ' Client rows are copied column by column using the target's captions, so every
                ' target column must exist in the source Mandant table.
                For Each mrow In dtMandant.Rows
                    rowMandant = ds.Tables("mandant").NewRow
                    For Each col In ds.Tables("mandant").Columns
                        rowMandant(col.Caption) = mrow(col.Caption)
                    Next
                    ds.Tables("mandant").Rows.Add(rowMandant)
                Next

                'prognose
                If sqlServer.SQLBestand > -1 Then
                    cds.Add("Select * from Prognose WHERE SQLBestand=" & sqlServer.SQLBestand, "Prognose", False, , True)
                Else
                    cds.Add("Select * from Prognose", "Prognose", False, , True)
                End If


                dtMandant = cds.DataTable("prognose")
                For Each mrow In dtMandant.Rows
                    rowMandant = ds.Tables("prognose").NewRow
                    For Each col In ds.Tables("prognose").Columns
                        If dtMandant.Columns.Contains(col.Caption) Then
                            rowMandant(col.Caption) = mrow(col.Caption)
                        End If
                    Next
                    ds.Tables("prognose").Rows.Add(rowMandant)
                Next

            Catch ex2 As Exception
                MsgBox("Fehler in Zeile 1590: " & ex2.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Finally
                ' Runs after success and after a caught error alike, so the connection is closed
                ' whenever it was left open.
                If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
            End Try


            Return ds

        End Function


    End Class

    ''' <summary>
    ''' Loader registered under key "619". It builds the same per-year, per-group totals as DS608,
    ''' but from the bht, bhv and bhh values of PersTW.
    ''' </summary>
    Public Class DS619
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("619")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Dim ds As DataSet = Nothing
            ds = getTeilwertEntwicklungBeihMDS(mid, True)

            Return ds

        End Function

        ''' <summary>
        ''' Unlike DS608, this method takes a single client id. It uses no anzahlTW end date: a TW
        ''' row counts if its Stichtag lies after the person's ergstichtag and it passes the bhv/bhh
        ''' test. Errors for one person are shown and the next person follows, while outer errors
        ''' end the run. The connection is closed in Finally.
        ''' </summary>
        Private Function getTeilwertEntwicklungBeihMDS(ByVal mid As Long, ByVal jeMandant As Boolean) As DataSet

            Dim ds As New dsTORLALIN

            Dim rowDIHKTW As DataRow
            Dim rowMandant As DataRow
            Dim rowPerson As DataRow
            Dim rowTW As DataRow

            Dim rowsTW As DataRow()
            Dim rowsDIHKTW As DataRow()

            Dim dtTW As DataTable
            Dim dtDS As DataTable
            Dim dtMandant As DataTable

            Dim gjValue As Integer
            Dim personengruppe As String
            Dim richttafel As String


            Dim mid1 As Long

            Try

                dtDS = ds.Tables(0)

                Dim cds As clsMultiDS
                ' -1 loads every person and client; any other value restricts all five queries to
                ' that one client.
                If mid = -1 Then

                    cds = New clsMultiDS("Select persnr,id,personengruppe,gebdat,renteab,mid,versorgungsart from person", "person", hpr5Conn, False, , True)
                    cds.Add("Select id,persid,bht,bhv,bhh,stichtag,alteramst from perstw", "perstw", False, , True)
                    cds.Add("Select persid,ergstichtag, ergrenteab,ergRichttafel,berechnungsvariante from perserg", "perserg", False, , True)
                    cds.Add("Select * from persdyn", "persdyn", False, , True)
                    cds.Add("Select * from mandant", "mandant")

                Else

                    cds = New clsMultiDS("Select id,personengruppe,gebdat,renteab,mid,versorgungsart from person where mid=" & mid, "person", hpr5Conn, False, , True)
                    cds.Add("Select id,persid,bht,bhv,bhh,stichtag,alteramst from perstw where persid in (select id from person where mid=" & mid & ")", "perstw", False, , True)
                    cds.Add("Select persid,ergstichtag,ergrenteab,ergRichttafel,berechnungsvariante from perserg where persid in (select id from person where mid=" & mid & ")", "perserg", False, , True)
                    cds.Add("Select * from persdyn where persid in (select id from person where mid=" & mid & ")", "persdyn", False, , True)
                    cds.Add("Select * from mandant where id=" & mid, "mandant")

                End If

                Dim dvDyn As DataView = cds.DataTable("persdyn").DefaultView


                Dim dvErg As DataView = cds.DataTable("perserg").DefaultView
                ' Holds all loaded PersTW rows, which are selected per person below.
                Dim dtTWWitwe As DataTable = cds.DataTable("perstw")
                Dim dtePersErgVerrentenung As DateTime

                For Each row1 As DataRow In cds.DataTable("person").Rows
                    rowPerson = row1

                    ' An error in one person is shown and skips only that person's remaining
                    ' rows. The loop then goes on with the next person.
                    Try


                        rowsTW = dtTWWitwe.Select("persid=" & rowPerson.Item("id"))

                        dvErg.RowFilter = "persid=" & rowPerson("id")
                        If dvErg.Count = 0 Then
                            Continue For
                        End If

                        If IsDBNull(dvErg(0)("ergstichtag")) Then
                            Continue For
                        End If

                        ' Without ErgRenteAb, the birth date serves as the retirement date, so
                        ' every Stichtag compares as after retirement.
                        If dvErg(0).Item("ErgRenteAb") Is DBNull.Value Then
                            dtePersErgVerrentenung = rowPerson("gebdat")
                        Else
                            dtePersErgVerrentenung = RentenEintritt.getRentenEintrittsDatum(dvErg(0).Item("ErgRenteAb"), rowPerson("gebdat"))
                        End If

                        Dim stichtagTW As Date = CDate(dvErg(0)("ergstichtag"))

                        For Each rowTWSingle As DataRow In rowsTW

                            ' Only TW rows strictly after the PersErg Stichtag and passing the
                            ' bhv/bhh test create or update a year row.
                            If rowTWSingle("stichtag") > stichtagTW AndAlso ("0" & (rowTWSingle.Item("bhv") + "0") & rowTWSingle.Item("bhh")) > 0 Then

                                mid1 = rowPerson("mid")

                                If jeMandant Then
                                    rowsDIHKTW = dtDS.Select("Jahr=" & CDate(rowTWSingle("stichtag")).Year & " AND mid=" & mid1)
                                Else
                                    rowsDIHKTW = dtDS.Select("Jahr=" & CDate(rowTWSingle("stichtag")).Year)
                                End If

                                ' A new year row starts with all three table flags at 0, as in
                                ' DS608.
                                If rowsDIHKTW.Length = 0 Then
                                    rowDIHKTW = dtDS.NewRow
                                    dtDS.Rows.Add(rowDIHKTW)
                                    rowDIHKTW.Item("jahr") = CDate(rowTWSingle("stichtag")).Year
                                    rowDIHKTW("2005G") = 0
                                    rowDIHKTW("1998") = 0
                                    rowDIHKTW("2018G") = 0
                                Else
                                    rowDIHKTW = rowsDIHKTW(0)
                                End If

                                rowDIHKTW.Item("mid") = mid1

                                ' Each matching table sets its own flag, and flags set by earlier
                                ' persons stay at 1.
                                If dvErg(0)("ergRichttafel") & "" = "Heubeck2005G" Then
                                    rowDIHKTW("2005G") = 1
                                End If

                                If dvErg(0)("ergRichttafel") & "" = "Heubeck1998" Then
                                    rowDIHKTW("1998") = 1
                                End If

                                If dvErg(0)("ergRichttafel") & "" = "Heubeck2018G" Then
                                    rowDIHKTW("2018G") = 1
                                End If

                                personengruppe = rowPerson.Item("personengruppe").ToString

                                Select Case personengruppe
                                    Case "Aktive(r)", "Beamte auf Zeit"
                                        If rowTWSingle.Item("Stichtag") < dtePersErgVerrentenung Then
                                            'TW Anwärter
                                            If dvErg(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                                rowDIHKTW("aktive") = CDbl("0" & rowDIHKTW("aktive")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                            Else
                                                rowDIHKTW("aktive") = CDbl("0" & rowDIHKTW("aktive")) + CSng("0" & rowTWSingle.Item("bht"))
                                            End If
                                            rowDIHKTW("anzaktive") = CSng("0" & rowDIHKTW("anzaktive")) + 1
                                        Else
                                            'TW Rentner
                                            If dvErg(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                                rowDIHKTW("rentnerNEu") = CDbl("0" & rowDIHKTW("rentnerNEu")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                            Else
                                                rowDIHKTW("rentnerNEu") = CDbl("0" & rowDIHKTW("rentnerNEu")) + CSng("0" & rowTWSingle.Item("bht"))
                                            End If
                                            rowDIHKTW("anzrentnerNEu") = CSng("0" & rowDIHKTW("anzrentnerNEu")) + 1
                                        End If

                                    Case "ehem. Aktive(r)"

                                        If rowTWSingle.Item("Stichtag") < dtePersErgVerrentenung Then
                                            'TW Anwärter
                                            If dvErg(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                                rowDIHKTW("unverfallbar") = CDbl("0" & rowDIHKTW("unverfallbar")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                            Else
                                                rowDIHKTW("unverfallbar") = CDbl("0" & rowDIHKTW("unverfallbar")) + CSng("0" & rowTWSingle.Item("bht"))
                                            End If

                                            rowDIHKTW("anzunverfallbar") = CSng("0" & rowDIHKTW("anzunverfallbar")) + 1
                                        Else
                                            If dvErg(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                                rowDIHKTW("rentnerNEu") = CDbl("0" & rowDIHKTW("rentnerNEu")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                            Else
                                                rowDIHKTW("rentnerNEu") = CDbl("0" & rowDIHKTW("rentnerNEu")) + CSng("0" & rowTWSingle.Item("bht"))
                                            End If
                                            rowDIHKTW("anzrentnerNEu") = CSng("0" & rowDIHKTW("anzrentnerNEu")) + 1
                                        End If

                                    ' Pensioners follow the same variant rule without a date
                                    ' split, and each TW row adds one to the count.
                                    Case "Rentner(in)", "Versorgungsempfänger"
                                        If dvErg(0)("berechnungsvariante") <> "Teilwertverfahren" Then

                                            rowDIHKTW("rentner") = CDbl("0" & rowDIHKTW("rentner")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                        Else
                                            rowDIHKTW("rentner") = CDbl("0" & rowDIHKTW("rentner")) + CSng("0" & rowTWSingle.Item("bht"))
                                        End If
                                        rowDIHKTW("anzrentner") = CSng("0" & rowDIHKTW("anzrentner")) + 1

                                    Case "Witwe(r)"
                                        If dvErg(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                            ' For widows, bhh is added without the "0" prefix, so
                                            ' it is checked for DBNull first. A null bhh leaves
                                            ' only bhv.
                                            If Not rowTWSingle("bhh") Is DBNull.Value Then
                                                rowDIHKTW("witwen") = CDbl("0" & rowDIHKTW("witwen")) + CSng("0" & rowTWSingle.Item("bhv")) + rowTWSingle.Item("bhh")
                                            Else
                                                rowDIHKTW("witwen") = CDbl("0" & rowDIHKTW("witwen")) + CSng("0" & rowTWSingle.Item("bhv"))
                                            End If
                                        Else
                                            rowDIHKTW("witwen") = CDbl("0" & rowDIHKTW("witwen")) + CSng("0" & rowTWSingle.Item("bht"))
                                        End If
                                        rowDIHKTW("anzwitwen") = CSng("0" & rowDIHKTW("anzwitwen")) + 1

                                    Case "Invalide"
                                        If ("" & rowPerson.Item("versorgungsart")) = "Dynamik" Then

                                            dvDyn.RowFilter = "persid=" & rowPerson("id")
                                            If dvDyn.Count = 1 Then
                                                If CBool(dvDyn(0)("arjn")) = True Then
                                                    If rowTWSingle.Item("Stichtag") < dtePersErgVerrentenung Then
                                                        ' For invalids the variant is not checked. A bht of
                                                        ' 0 means bhv plus bhh is summed; otherwise bht is
                                                        ' used.
                                                        If CSng("0" & rowTWSingle.Item("bht")) = 0 Then
                                                            rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                                        Else
                                                            rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bht"))
                                                        End If
                                                        rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                                    Else
                                                        If CSng("0" & rowTWSingle.Item("bht")) = 0 Then
                                                            rowDIHKTW("rentner") = CDbl("0" & rowDIHKTW("rentner")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                                        Else
                                                            rowDIHKTW("rentner") = CDbl("0" & rowDIHKTW("rentner")) + CSng("0" & rowTWSingle.Item("bht"))
                                                        End If
                                                        rowDIHKTW("anzrentner") = CSng("0" & rowDIHKTW("anzrentner")) + 1
                                                    End If
                                                Else
                                                    If CSng("0" & rowTWSingle.Item("bht")) = 0 Then
                                                        rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                                    Else
                                                        rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bht"))
                                                    End If
                                                    rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                                End If
                                            Else
                                                If CSng("0" & rowTWSingle.Item("bht")) = 0 Then
                                                    rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                                Else
                                                    rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bht"))
                                                End If
                                                rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                            End If
                                        Else
                                            If CSng("0" & rowTWSingle.Item("bht")) = 0 Then
                                                rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                            Else
                                                rowDIHKTW("IR") = CDbl("0" & rowDIHKTW("IR")) + CSng("0" & rowTWSingle.Item("bht"))
                                            End If
                                            rowDIHKTW("anzIR") = CSng("0" & rowDIHKTW("anzIR")) + 1
                                        End If

                                    ' Orphans use the same variant rule as widows, with a null bhh
                                    ' counted as 0.
                                    Case "Waise", "Waise (lebensl. Zahlung)"
                                        If dvErg(0)("berechnungsvariante") <> "Teilwertverfahren" Then
                                            If Not rowTWSingle("bhh") Is DBNull.Value Then
                                                rowDIHKTW("WA") = CDbl("0" & rowDIHKTW("WA")) + CSng("0" & rowTWSingle.Item("bhv")) + CSng("0" & rowTWSingle.Item("bhh"))
                                            Else
                                                rowDIHKTW("WA") = CDbl("0" & rowDIHKTW("WA")) + CSng("0" & rowTWSingle.Item("bhv")) + 0
                                            End If
                                        Else
                                            rowDIHKTW("WA") = CDbl("0" & rowDIHKTW("WA")) + CSng("0" & rowTWSingle.Item("bht"))
                                        End If
                                        rowDIHKTW("anzwa") = CSng("0" & rowDIHKTW("anzwa")) + 1
                                End Select

                            End If

                        Next


                    Catch ex3 As Exception
                        MsgBox("Fehler bei Person " & rowPerson("id").ToString & ": " & ex3.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    End Try

                Next

                Dim mrow As DataRow
                Dim col As DataColumn

                ' Client rows are copied by column caption, as in DS608. This loader copies no
                ' Prognose rows.
                dtMandant = cds.DataTable("mandant")
                For Each mrow In dtMandant.Rows
                    rowMandant = ds.Tables("mandant").NewRow
                    For Each col In ds.Tables("mandant").Columns
                        rowMandant(col.Caption) = mrow(col.Caption)
                    Next
                    ds.Tables("mandant").Rows.Add(rowMandant)
                Next

            Catch ex2 As Exception
                MsgBox("Fehler in Zeile 1821: " & ex2.Message, MsgBoxStyle.Information, "")
            Finally
                ' Closes the connection after success and after a caught error alike.
                If Not hpr5Conn.isClosed Then hpr5Conn.CloseConn()
            End Try


            Return ds

        End Function


    End Class

    ''' <summary>
    ''' Loader registered under key "650". It writes one summary person row per client, holding sums
    ''' of the PersErg values and a count of the persons who have a PersErg row.
    ''' </summary>
    Public Class DS650
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("650")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Dim mds As clsMultiDS

            Dim ds As New dsPrintServer
            Dim sSQL_M As String = ""
            Dim sSQL_P As String = ""

            ' mid filters both clients and persons, while bid filters only the client query. With
            ' bid alone, all persons are loaded, but only those of a loaded client are read below.
            If mid <> -1 Then
                sSQL_M = " WHERE ID=" & mid
                sSQL_P = " WHERE MID=" & mid
            End If

            If bid <> -1 And bid <> 0 Then
                If sSQL_M <> "" Then
                    sSQL_M = sSQL_M & " AND SQLBestand=" & bid
                Else
                    sSQL_M = " WHERE SQLBestand=" & bid
                End If
            End If

            mds = New clsMultiDS("SELECT id, mandantname, mitglied FROM Mandant" & sSQL_M, "Mandant", hpr5Conn, False)
            mds.Add("SELECT id, mid, personengruppe FROM Person" & sSQL_P, "Person")
            ' PersErg is loaded for every person, and each person's row is then found by view
            ' filter.
            mds.Add("SELECT PersId, ErgUnverfallbar, ErgTeilwertVorsorge, ErgTeilwertBeihilfe, ErgBarwertVorsorge, ErgBarwertATZ, ErgBarwertBeihilfe, ErgTeilwertJub, ErgRichttafel, berechnungsvariante, ErgStichtag, modifiziert, ErgIsEStG, ErgDegrMntel,ErgBilMoGRatierlich FROM PersErg", "PersErg")

            pb.Maximum = mds.DataTable("Mandant").Rows.Count
            pb.Value = 0

            For Each rM As DataRow In mds.DataTable("Mandant").Rows

                Dim rMandant As dsPrintServer.MandantRow = ds.Mandant.NewMandantRow
                rMandant.id = rM("id")
                rMandant.mandantname = rM("mandantname")
                rMandant.mitglied = rM("mitglied")
                ds.Mandant.Rows.Add(rMandant)

                ' A single person row per client serves as the running total; the sums start at 0
                ' and anzahl counts up.
                Dim rPerson As dsPrintServer.personRow = ds.person.NewpersonRow

                rPerson.mid = rM("id")

                rPerson.ErgTeilwertVorsorge = 0
                rPerson.ErgTeilwertBeihilfe = 0
                rPerson.ErgBarwertVorsorge = 0
                rPerson.ErgBarwertATZ = 0
                rPerson.ErgBarwertBeihilfe = 0
                rPerson.ErgTeilwertJub = 0
                rPerson.anzahl = 0

                Dim persDV As DataView = mds.DataTable("Person").DefaultView

                persDV.RowFilter = "mid=" & rPerson.mid
                For Each personRow As DataRowView In persDV
                    Dim ergDV As DataView = mds.DataTable("PersErg").DefaultView
                    ergDV.RowFilter = "PersId=" & personRow("id")

                    ' personengruppe is set for every person, including those without PersErg. The
                    ' value kept is the group of the last person in view order.
                    rPerson.personengruppe = personRow("personengruppe")

                    ' A non-zero Count counts as True, so only persons with a PersErg row
                    ' contribute.
                    If ergDV.Count Then

                        Dim ergRow As DataRowView = ergDV(0)

                        ' The text fields and the four flags are overwritten by each person, so
                        ' they end up holding the last contributing person's values.
                        rPerson.ErgUnverfallbar = "" & ergRow.Item("ErgUnverfallbar")
                        ' "0" & value turns a null into 0 before the addition. For example, values
                        ' 1200 and null add 1200 and then 0.
                        rPerson.ErgTeilwertVorsorge += 0 & ergRow.Item("ErgTeilwertVorsorge")
                        rPerson.ErgTeilwertBeihilfe += 0 & ergRow.Item("ErgTeilwertBeihilfe")
                        rPerson.ErgBarwertVorsorge += 0 & ergRow.Item("ErgBarwertVorsorge")
                        rPerson.ErgBarwertATZ += 0 & ergRow.Item("ErgBarwertATZ")
                        rPerson.ErgBarwertBeihilfe += 0 & ergRow.Item("ErgBarwertBeihilfe")
                        rPerson.ErgTeilwertJub += 0 & ergRow.Item("ErgTeilwertJub")
                        rPerson.ErgRichttafel = "" & ergRow.Item("ErgRichttafel")
                        rPerson.berechnungsvariante = "" & ergRow.Item("berechnungsvariante")
                        rPerson.ErgStichtag = "" & ergRow.Item("ErgStichtag")

                        ' A null or missing flag is stored as False.
                        If ergRow.Item("modifiziert") Is Nothing OrElse ergRow.Item("modifiziert") Is DBNull.Value Then
                            rPerson.modifiziert = False
                        Else
                            rPerson.modifiziert = ergRow.Item("modifiziert")
                        End If

                        If ergRow.Item("ErgIsEStG") Is Nothing OrElse ergRow.Item("ErgIsEStG") Is DBNull.Value Then
                            rPerson.ErgIsEStG = False
                        Else
                            rPerson.ErgIsEStG = ergRow.Item("ErgIsEStG")
                        End If

                        If ergRow.Item("ErgDegrMntel") Is Nothing OrElse ergRow.Item("ErgDegrMntel") Is DBNull.Value Then
                            rPerson.ErgDegrMntel = False
                        Else
                            rPerson.ErgDegrMntel = ergRow.Item("ErgDegrMntel")
                        End If

                        If ergRow.Item("ErgBilMoGRatierlich") Is Nothing OrElse ergRow.Item("ErgBilMoGRatierlich") Is DBNull.Value Then
                            rPerson.ErgBilMoGRatierlich = False
                        Else
                            rPerson.ErgBilMoGRatierlich = ergRow.Item("ErgBilMoGRatierlich")
                        End If


                        ' Every group other than "Aktive(r)" and "ehem. Aktive(r)" is shown as
                        ' "Versorgungsempfänger".
                        If rPerson.personengruppe <> "Aktive(r)" And rPerson.personengruppe <> "ehem. Aktive(r)" Then
                            rPerson.isanw = "Versorgungsempfänger"
                        Else
                            rPerson.isanw = rPerson.personengruppe
                        End If

                        rPerson.anzahl += 1

                    End If
                Next

                ' The row is added even when no person contributed; its sums and anzahl then stay
                ' 0.
                ds.person.Rows.Add(rPerson)

                pb.Value += 1

            Next

            ' The dataset is also written as XML to "dsPrintServer.xml" in the current working
            ' directory, replacing any earlier file of that name.
            ds.WriteXml("dsPrintServer.xml")

            Return ds

        End Function


    End Class

    ''' <summary>
    ''' Loader registered under key "676". It lists, per person, the PersTW rows from the PersErg
    ''' Stichtag for anzahlTW years. Up to 13 columns are filled according to the headers configured
    ''' in the grdErg system parameters.
    ''' </summary>
    Public Class DS676
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("676")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Dim ds As New dsTW

            Dim mds As clsMultiDS

            Dim sSQL_M As String = ""
            Dim sSQL_P As String = ""

            ' mid filters both clients and persons, while bid filters only clients, as in DS650.
            If mid <> -1 Then
                sSQL_M = " WHERE ID=" & mid
                sSQL_P = " WHERE MID=" & mid
            End If

            If bid <> -1 And bid <> 0 Then
                If sSQL_M <> "" Then
                    sSQL_M = sSQL_M & " AND SQLBestand=" & bid
                Else
                    sSQL_M = " WHERE SQLBestand=" & bid
                End If
            End If

            mds = New clsMultiDS("SELECT ID, Mitglied, MandantName, OrgEinheit FROM Mandant" & sSQL_M, "Mandant", hpr5Conn, False)
            mds.Add("SELECT ID, MID, Name, PersNr FROM Person" & sSQL_P, "Person")
            ' PersErg and all PersTW rows are loaded without a filter and matched per person
            ' through view filters.
            mds.Add("SELECT PersId, ErgStichtag, ErgRichttafel FROM PersErg", "PersErg")
            mds.Add("SELECT * FROM PersTW", "PersTW")

            For Each mRow As DataRow In mds.DataTable("Mandant").Rows

                Dim rMandant As dsTW.MandantRow = ds.Mandant.NewMandantRow
                rMandant.ID = mRow("ID")
                rMandant.Mitglied = "" & mRow("Mitglied")
                rMandant.MandantName = "" & mRow("MandantName")
                rMandant.OrgEinheit = "" & mRow("OrgEinheit")
                ds.Mandant.Rows.Add(rMandant)

            Next

            For Each mandantRow As dsTW.MandantRow In ds.Mandant.Rows

                Dim personDV As DataView = mds.DataTable("Person").DefaultView
                personDV.RowFilter = "MID=" & mandantRow.ID

                ' The progress bar restarts for each client and moves only for persons that have a
                ' PersErg row.
                pb.Maximum = personDV.Count
                pb.Value = 0

                For Each personRow As DataRowView In personDV
                    Dim rPerson As dsTW.PersonRow = ds.Person.NewPersonRow

                    rPerson.ID = personRow("ID")
                    rPerson.PersNr = personRow("PersNr")
                    rPerson.MID = personRow("MID")
                    rPerson.Name = personRow("Name")

                    Dim ergDv As DataView = mds.DataTable("PersErg").DefaultView
                    ergDv.RowFilter = "PersId=" & rPerson.ID

                    ' Persons without a PersErg row are not added and get no TW rows.
                    If ergDv.Count Then
                        rPerson.Richttafel = ergDv(0)("ErgRichttafel")
                        Dim indexErg As Integer = 1
                        Dim counter As Integer = 1

                        ' Reads grdErg1, grdErg2 and so on until a parameter is empty. Each entry
                        ' ending in "true" (in any case) contributes the text before its first
                        ' comma as the next header. For example, "Teilwert, True" gives header
                        ' "Teilwert".
                        While True
                            Dim s As String = sysparFNC.getSysPar("grdErg" & indexErg, "")

                            If s = "" Then
                                Exit While
                            Else
                                If s.ToLower.EndsWith("true") Then
                                    rPerson("Header" & counter) = s.Split(",")(0).Trim
                                    counter += 1
                                    ' The loop stops at 13 headers, matching the Header1 to
                                    ' Header13 and Spalte1 to Spalte13 columns.
                                    If counter > 13 Then
                                        Exit While
                                    End If
                                End If
                            End If

                            indexErg += 1
                        End While

                        ' The same header list is read again for every person, so a change to the
                        ' parameters during a run shows up from the next person on.
                        ds.Person.Rows.Add(rPerson)


                        Dim stichtag As Date = ergDv(0)("ErgStichtag")
                        Dim twDV As DataView = mds.DataTable("PersTW").DefaultView
                        ' The window runs from ergStichtag up to, but not including, the same day
                        ' anzahlTW years later, with each date literal written month/day/year. For
                        ' example, 31.12.2023 with 5 years ends before 31.12.2028.
                        twDV.RowFilter = "PersId=" & rPerson.ID & " AND Stichtag >= #" & stichtag.Month & "/" & stichtag.Day & "/" & stichtag.Year & "# AND Stichtag < #" & stichtag.Month & "/" & stichtag.Day & "/" & (stichtag.Year + anzahlTW) & "#"


                        For Each tRow As DataRowView In twDV
                            Dim rTW As dsTW.TWRow = ds.TW.NewTWRow

                            rTW.PersId = rPerson.ID
                            rTW.Stichtag = tRow("Stichtag")

                            ' Spalte i takes the PersTW column named by Header i. Blank headers
                            ' and header texts not listed below leave the column empty.
                            For i As Integer = 1 To 13

                                Dim s As String = rPerson.Item("Header" & i)
                                If s.Trim = "" Then
                                    Continue For
                                End If

                                Select Case s.Trim.ToLower

                                    Case "alter"
                                        rTW.Item("Spalte" & i) = tRow("AlterAmST")

                                    Case "teilwert"
                                        rTW.Item("Spalte" & i) = tRow("twg")

                                    Case "barwert"
                                        rTW.Item("Spalte" & i) = tRow("bwg")

                                    Case "bw ar"
                                        rTW.Item("Spalte" & i) = tRow("bwa")

                                    Case "bwarh"
                                        rTW.Item("Spalte" & i) = tRow("bwah")

                                    Case "bw ir"
                                        rTW.Item("Spalte" & i) = tRow("bwi")

                                    Case "bw irh"
                                        rTW.Item("Spalte" & i) = tRow("bwih")

                                    Case "bw hr"
                                        rTW.Item("Spalte" & i) = tRow("bwh")

                                    Case "bw stg"
                                        rTW.Item("Spalte" & i) = tRow("bwsg")

                                    Case "teilw beih"
                                        rTW.Item("Spalte" & i) = tRow("bht")

                                    Case "bw beihvers"
                                        rTW.Item("Spalte" & i) = tRow("bhv")

                                    Case "bw beihep"
                                        rTW.Item("Spalte" & i) = tRow("bhh")

                                    Case "bw atz"
                                        rTW.Item("Spalte" & i) = tRow("atz")

                                    Case "atz er"
                                        rTW.Item("Spalte" & i) = tRow("atzerfrckstd")

                                    Case "atz auf"
                                        rTW.Item("Spalte" & i) = tRow("atzaufstck")

                                    Case "atz ea"
                                        rTW.Item("Spalte" & i) = tRow("atzeinmalaufw")

                                    Case "tw jub"
                                        rTW.Item("Spalte" & i) = tRow("twj")

                                    ' This header reads twj, the same column as "tw jub".
                                    Case "prognoseerhöhung ges."
                                        rTW.Item("Spalte" & i) = tRow("twj")

                                    Case "rechenzins"
                                        rTW.Item("Spalte" & i) = tRow("pfaktor")

                                    Case "teilwert 7h"
                                        rTW.Item("Spalte" & i) = tRow("twg2")

                                    Case "barwert 7j"
                                        rTW.Item("Spalte" & i) = tRow("bwg2")

                                End Select

                            Next

                            ds.TW.Rows.Add(rTW)
                        Next
                        pb.Value += 1

                    End If

                Next

            Next

            Return ds

        End Function

    End Class

    ''' <summary>
    ''' Loader registered under key "697". It returns the calculation parameters from
    ''' fillRechengrundlagen for the given client, person and bid.
    ''' </summary>
    Public Class DS697
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("697")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Return fillRechengrundlagen(mid, pid, bid, pb)

        End Function

    End Class

    ''' <summary>
    ''' Loader registered under key "699". For each client and each of the anzahlTW + 1 yearly
    ''' Stichtage, it lists the persons that TechnRentnerZuVersEmpfaenger returns. Each person is
    ''' listed once, with PersTW values and a death probability.
    ''' </summary>
    Public Class DS699
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("699")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Dim ds As New dsTechnRentnerZuVersEmpfänger
            Dim anzahlTwErmtteln As Integer = anzahlTW

            Dim mds As clsMultiDS
            Dim sSQL_M As String = ""
            Dim sSQL_P As String = ""

            If mid <> -1 Then
                sSQL_M = " WHERE ID=" & mid
                sSQL_P = " WHERE MID=" & mid
            End If

            If bid <> -1 And bid <> 0 Then
                If sSQL_M <> "" Then
                    sSQL_M = sSQL_M & " AND SQLBestand=" & bid
                Else
                    sSQL_M = " WHERE SQLBestand=" & bid
                End If
            End If


            ' mid filters persons and clients, bid filters only clients, and PersTw is loaded
            ' unfiltered.
            mds = New clsMultiDS("SELECT * FROM Person" & sSQL_P, "Person", hpr5Conn, False)
            mds.Add("SELECT * FROM Mandant" & sSQL_M, "Mandant")
            mds.Add("SELECT * FROM PersTw", "PersTw")
            mds.Add("SELECT Stichtag FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein")

            Dim pDV As DataView = mds.DataTable("Person").DefaultView
            Dim mDV As DataView = mds.DataTable("Mandant").DefaultView
            Dim twDV As DataView = mds.DataTable("PersTw").DefaultView
            ' The start date is the first column of the first RechengrundlagenAllgemein row, so
            ' that table must have at least one row.
            Dim datum As Date = mds.DataTable("RechengrundlagenAllgemein").Rows(0)(0)

            For Each mRow As DataRowView In mDV
                ' Table 1 gets one row holding the start date for each client.
                Dim rTV As DataRow = ds.Tables(1).NewRow
                rTV(0) = datum
                ds.Tables(1).Rows.Add(rTV)


                pb.Maximum = anzahlTwErmtteln + 1
                pb.Value = 0

                ' The loop runs from 0 to anzahlTwErmtteln inclusive, so 10 gives 11 Stichtage:
                ' the start date and the ten anniversaries after it.
                For i As Integer = 0 To anzahlTwErmtteln

                    Dim aktStichtag As Date = datum.AddYears(i)
                    Dim liste As List(Of Integer) = TechnRentnerZuVersEmpfaenger.technRentnerToVersEmpfaenger(aktStichtag, mRow("id"))
                    For Each id As Integer In liste
                        Dim schonMitten As Boolean = False
                        ' Table 0 is searched in full before each add, so a person returned in
                        ' several years keeps only the first year's row.
                        For Each row As DataRow In ds.Tables(0).Rows
                            If row.Item("ID") = id Then
                                schonMitten = True
                                Exit For
                            End If
                        Next


                        If Not schonMitten Then

                            Dim rVE As DataRow = ds.Tables(0).NewRow

                            pDV.RowFilter = "ID=" & id
                            ' The TW row must carry exactly aktStichtag, and the first matching
                            ' row supplies twg and bwg.
                            twDV.RowFilter = "PersId=" & id & " AND Stichtag='" & aktStichtag & "'"

                            rVE("ID") = id
                            rVE("PersNr") = pDV(0)("PersNr")
                            rVE("Name") = pDV(0)("Name")
                            rVE("MandantName") = mRow("MandantName")
                            rVE("Teilwert") = twDV(0)("twg")
                            rVE("Barwert") = twDV(0)("bwg")
                            rVE("Stichtag") = aktStichtag
                            ' A death probability of 0 can also mean the lookup failed, because
                            ' getSterbeWahrscheinlichkeit returns 0 on any error.
                            rVE("Sterbewahrscheinlichkeit") = getSterbeWahrscheinlichkeit(id)
                            ds.Tables(0).Rows.Add(rVE)
                        End If

                    Next

                    pb.Value += 1
                Next

            Next


            Return ds

        End Function

    End Class

    ''' <summary>
    ''' Loader registered under key "683". It turns table 0 of BestandsEntwicklung.calculate into
    ''' dsBestandsEntwicklung: ages above 15 only, sorted by age, together with a Params row holding
    ''' the Stichtag year.
    ''' </summary>
    Public Class DS683
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("683")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Dim mds As New clsMultiDS("SELECT Stichtag, Richttafel FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", hpr5Conn, False)
            Dim richttafel As String = "" & mds.DataTable("RechengrundlagenAllgemein").Rows(0)("Richttafel")
            ' The date is first made into text and then converted to Date, so a null Stichtag
            ' fails here.
            Dim stichtag As Date = "" & mds.DataTable("RechengrundlagenAllgemein").Rows(0)("Stichtag")
            Dim jahr As Integer = stichtag.Year

            ' init runs before calculate, with the same table name read from
            ' RechengrundlagenAllgemein.
            BestandsEntwicklung.init(richttafel)
            Dim dsTemp As DataSet = BestandsEntwicklung.calculate(jahr, richttafel, CInt(mid), 30)
            Dim dv As DataView = dsTemp.Tables(0).DefaultView
            ' The view sorts by Alter in ascending order and keeps only rows whose Alter is
            ' greater than 15.
            dv.Sort = "Alter ASC"
            dv.RowFilter = "Alter>15"

            Dim ds As New dsBestandsEntwicklung

            Dim paramsRow As dsBestandsEntwicklung.ParamsRow = ds.Params.NewParamsRow
            paramsRow.Stichjahr = jahr

            ds.Params.AddParamsRow(paramsRow)

            For Each rowView As DataRowView In dv

                Dim row As dsBestandsEntwicklung.BestandsEntwicklungRow = ds._BestandsEntwicklung.NewBestandsEntwicklungRow
                ' Copies every column except the last one by position, so the target table's first
                ' columns must follow the source order.
                For i As Integer = 0 To dsTemp.Tables(0).Columns.Count - 2
                    row(i) = rowView(i)
                Next

                ds._BestandsEntwicklung.AddBestandsEntwicklungRow(row)

            Next
            ' The result is also written as XML to "data.xml" in the current working directory,
            ' replacing any earlier file.
            ds.WriteXml("data.xml")

            Return ds

        End Function

    End Class

    ''' <summary>
    ''' Loader registered under key "684". It is the same as DS683 but reads table 1 of the
    ''' calculation, and it passes every value through General.runden with 0 before storing it.
    ''' </summary>
    Public Class DS684
        Inherits FastReportViewer.DSLoader

        Public Sub New()
            MyBase.New("684")

        End Sub

        Public Overrides Function loadData(mid As Long, pid As Long, bid As Long, anzahlTW As Integer, pb As ToolStripProgressBar) As DataSet

            Dim mds As New clsMultiDS("SELECT Stichtag, Richttafel FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", hpr5Conn, False)
            Dim richttafel As String = "" & mds.DataTable("RechengrundlagenAllgemein").Rows(0)("Richttafel")
            Dim stichtag As Date = "" & mds.DataTable("RechengrundlagenAllgemein").Rows(0)("Stichtag")

            Dim jahr As Integer = stichtag.Year

            BestandsEntwicklung.init(richttafel)
            Dim dsTemp As DataSet = BestandsEntwicklung.calculate(jahr, richttafel, CInt(mid), 30)
            Dim dv As DataView = dsTemp.Tables(1).DefaultView
            dv.Sort = "Alter ASC"
            dv.RowFilter = "Alter>15"

            Dim ds As dsBestandsEntwicklung
            ds = New dsBestandsEntwicklung

            Dim paramRow As dsBestandsEntwicklung.ParamsRow = ds.Params.NewParamsRow
            paramRow.Stichjahr = jahr
            ds.Params.AddParamsRow(paramRow)

            For Each rowView As DataRowView In dv

                Dim row As dsBestandsEntwicklung.BestandsEntwicklungRow = ds._BestandsEntwicklung.NewBestandsEntwicklungRow
                For i As Integer = 0 To dsTemp.Tables(1).Columns.Count - 2
                    ' Each value is converted to Single first, so a null or non-numeric value
                    ' throws here.
                    row(i) = General.runden(CSng(rowView(i)), 0)
                Next

                ds._BestandsEntwicklung.AddBestandsEntwicklungRow(row)

            Next


            ' Writes to the same "data.xml" as DS683, so whichever of the two loaders runs last
            ' leaves its data in the file.
            ds.WriteXml("data.xml")

            Return ds

        End Function


    End Class


End Module
