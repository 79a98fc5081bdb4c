''' <summary>
''' Projects how a portfolio of persons and their pensions runs off over future years, by age and
''' calendar year, under a chosen mortality table. calculate resets two module-level grids, one for
''' head counts and one for pension amounts. For each selected person it calls addierePerson and
''' addiereRenten, which walk the person's age forward year by year, add the surviving weight to the
''' grid, then multiply it by one minus the age's mortality probability. Those probabilities come
''' from ladeRichttafel, which loads them from the database into the gebJahr collection on first
''' use; that cache outlives each calculate call. init sets the birth-year cap used in
''' generation-table names and cache keys (default 2015), and calculate copies both grids into
''' DataTables with age labels and a totals row.
''' </summary>
Module BestandsEntwicklung

    ''' <summary>
    ''' Head-count grid: the row index is 115 minus the age, column 0 holds the age label and
    ''' columns 1..anzJahre+1 the projection years. Cells are strings, seeded with "0,00" and summed
    ''' through VB's implicit string-to-number conversion.
    ''' </summary>
    Private table(,) As String
    ''' <summary>
    ''' Pension-amount grid with the same row and column layout as table.
    ''' </summary>
    Private tableRenten(,) As Double
    ''' <summary>
    ''' Mortality cache. Generation tables store one Single array indexed by age under
    ''' "&lt;sex&gt;&lt;birth year&gt;&lt;table name&gt;" (with a "2018" prefix for Heubeck2018G).
    ''' Other tables store one value per age under a sex letter, a table code and the age, plus an
    ''' empty-string marker under the table name meaning "already loaded".
    ''' </summary>
    Private gebJahr As New Collection
    ''' <summary>
    ''' Latest birth year that has its own generation table; anyone born later uses this year's
    ''' table.
    ''' </summary>
    Private maxGebJahrHPRHN As Integer = 2015

    ''' <summary>
    ''' Unknown names leave the cap unchanged. Cache keys contain the capped year, so switching the
    ''' cap leads to different keys rather than clearing old entries.
    ''' </summary>
    Friend Sub init(ByVal richttafel As String)
        Select Case richttafel
            Case "Heubeck2018G"
                maxGebJahrHPRHN = 2050
            Case "Heubeck2005G"
                maxGebJahrHPRHN = 2015
        End Select
    End Sub

    ''' <summary>
    ''' Returns at once when the cache already holds the entry, so the database is read only once
    ''' per sex, capped birth year and table. The name is matched case-insensitively, but keys use
    ''' it as passed, which is how addierePerson builds its lookups.
    ''' </summary>
    Friend Sub ladeRichttafel(ByVal gebDat As Date, ByVal geschlecht As String, ByVal richttafel As String)
        Dim qx(0 To 115) As Single
        Dim drow As DataRow
        Dim gebJ As Integer

        Select Case richttafel.ToLower
            Case "Heubeck2018G".ToLower
                ' Example: with the cap at 2050, a person born 2060 is read from table 2018M2050
                ' (or 2018W2050).
                If Year(gebDat) > maxGebJahrHPRHN Then
                    gebJ = maxGebJahrHPRHN
                Else
                    gebJ = gebDat.Year
                End If
                Dim Richt As String
                If geschlecht = "männlich" Then
                    Richt = "2018M" & gebJ
                Else
                    Richt = "2018W" & gebJ
                End If
                If gebJahr.Contains(Richt & richttafel) Then Exit Sub
                Dim tb As New clsMultiDS("Select fldqsg,fldqsr,flds from " & Richt & " order by flds", Richt, hprhnConn, False, Nothing, True)
                For Each drow In tb.DataTable(Richt).Rows
                    ' Below age 75 the fldqsg column is used, from 75 on fldqsr. Ages the table
                    ' does not return stay 0 in qx, so no mortality is applied at those ages.
                    If drow("flds") < 75 Then
                        qx(drow("flds")) = drow("fldqsg")
                    Else
                        qx(drow("flds")) = drow("fldqsr")
                    End If
                Next
                ' qx is a fresh local array on every call, so each cache entry owns its own array.
                gebJahr.Add(qx, Richt & richttafel)
            Case "Heubeck2005G".ToLower
                If Year(gebDat) > maxGebJahrHPRHN Then
                    gebJ = maxGebJahrHPRHN
                Else
                    gebJ = gebDat.Year
                End If
                Dim Richt As String
                If geschlecht = "männlich" Then
                    Richt = "M" & gebJ
                Else
                    Richt = "W" & gebJ
                End If
                If gebJahr.Contains(Richt & richttafel) Then Exit Sub
                ' This table has one probability column, fldqsgr, for all ages.
                Dim tb As New clsMultiDS("Select fldqsgr,flds from " & Richt & " order by flds", Richt, hprhnConn, False, Nothing, True)
                For Each drow In tb.DataTable(Richt).Rows
                    qx(drow("flds")) = drow("fldqsgr")
                Next
                gebJahr.Add(qx, Richt & richttafel)
            Case "Heubeck1998".ToLower
                If gebJahr.Contains("Heubeck1998") Then Exit Sub
                ' Period table: one row per Jahr value, which addierePerson looks up as the age.
                ' qyg is stored for women and qxg for men, independent of birth year.
                Dim tb As New clsMultiDS("Select Jahr,qyg,qxg from Heubeck1998", "Heubeck1998", hprhnConn, False, Nothing, True)
                For Each drow In tb.DataTable("Heubeck1998").Rows
                    ' Collection.Add throws on a duplicate key, so Jahr must be unique in the
                    ' table.
                    gebJahr.Add(drow("qyg"), "W1998" & drow("Jahr"))
                    gebJahr.Add(drow("qxg"), "M1998" & drow("Jahr"))
                Next
                ' The marker is added only after every row, so its presence means the whole table
                ' is cached.
                gebJahr.Add("", "Heubeck1998")
            Case "Demosterbetafel".ToLower, "Demorichttafel".ToLower
                ' Both spellings share one marker and the key prefixes MDR/WDR.
                If gebJahr.Contains("DemoRichttafel") Then Exit Sub
                Dim tb As New clsMultiDS("Select Jahr,qyg,qxg from DemoRichttafel", "DemoRichttafel", hprhnConn, False, Nothing, True)
                For Each drow In tb.DataTable("DemoRichttafel").Rows
                    gebJahr.Add(drow("qyg"), "WDR" & drow("Jahr"))
                    gebJahr.Add(drow("qxg"), "MDR" & drow("Jahr"))
                Next
                gebJahr.Add("", "DemoRichttafel")
            Case Else
                If gebJahr.Contains(richttafel) Then Exit Sub
                ' Any other name is read as a table of the same Jahr/qyg/qxg layout from
                ' hpr5db2Conn; its keys are prefixed with sex and table name.
                Dim tb As New clsMultiDS("Select Jahr,qyg,qxg from " & richttafel, richttafel, hpr5db2Conn, False, Nothing, True)
                For Each drow In tb.DataTable(richttafel).Rows
                    gebJahr.Add(drow("qyg"), "W" & richttafel & drow("Jahr"))
                    gebJahr.Add(drow("qxg"), "M" & richttafel & drow("Jahr"))
                Next
                gebJahr.Add("", richttafel)
        End Select
    End Sub

    ''' <summary>
    ''' mid = -1 takes every person, otherwise only rows with that mid. Returns Nothing when the
    ''' license check fails; after any other exception it shows the message and still returns the
    ''' DataSet, holding whatever was filled (persons table first, pensions second).
    ''' </summary>
    Public Function calculate(ByVal stichJahr As Integer, ByVal richttafel As String, Optional ByVal mid As Integer = -1, Optional ByVal anzJahre As Integer = 30) As DataSet
        Dim tmpTable As New DataTable
        Dim tmpTableRenten As New DataTable
        Dim p As Integer
        Dim Geschl As String
        Dim GebDat As Date
        Dim drow As DataRow
        Dim outDs As DataSet
        Dim dttable As DataTable
        ' Multiplies every mortality probability; at 1 the tables are applied as loaded.
        Dim fact As Single = 1

        ' Rows 0..115 cover ages 115 down to 0. Columns 0..anzJahre+1 hold the age label and then
        ' the years stichJahr..stichJahr+anzJahre.
        ReDim table(115, anzJahre + 1)
        ReDim tableRenten(115, anzJahre + 1)
        Try
            ' The form stays disabled during the run; the Finally below re-enables it even after
            ' an early Return Nothing.
            frmBestandFunc.globFrmBestand.Enabled = False
            Try
                Cursor.Current = Cursors.WaitCursor

                ' Only these three tables are license-checked; any other name passes.
                Select Case richttafel
                    Case "Heubeck2018G"
                        If Not globRT2018G Then
                            show_msg("Ihre Lizenz reicht für Heubeck2018 G nicht aus.", Nothing, True, MsgBoxStyle.Exclamation)
                            Return Nothing
                        End If
                    Case "Heubeck2005G"
                        If Not globRT2005G Then
                            show_msg("Ihre Lizenz reicht für Heubeck2005 G nicht aus.", Nothing, True, MsgBoxStyle.Exclamation)
                            Return Nothing
                        End If
                    Case "Heubeck1998"
                        If Not globRT98Tafel Then
                            show_msg("Ihre Lizenz reicht für Heubeck 1998 nicht aus.", Nothing, True, MsgBoxStyle.Exclamation)
                            Return Nothing
                        End If
                End Select


                For p = 1 To anzJahre
                    For a As Integer = 0 To 115
                        table(a, p) = "0,00"
                        tableRenten(a, p) = 0
                    Next
                Next

                Dim tb As New clsMultiDS("Select id,mid,GebDat,Geschlecht from Person", "Person", hpr5Conn, False, Nothing, True)
                dttable = tb.DataTable("Person")
                ' PersErg is loaded into the same container; its default view is refiltered for
                ' each person below.
                tb.Add("SELECT PersId, ErgRgfGehalt, ErgAnzZahlungen FROM PersErg", "PersErg", False, Nothing, False)
                Dim dtViewRenten As DataView = tb.DataTable("PersErg").DefaultView

                p = 1
                If fact = 0 Then
                    show_msg("Bei einem Korr. Faktor von -100% ist die Sterbewahrscheinlichkeit genau 0. Deshalb darf der Korr.Faktor nicht kleiner werden.", Nothing, True, MsgBoxStyle.Exclamation)
                    Return Nothing
                End If
                For Each drow In dttable.Rows
                    If mid = -1 OrElse drow("mid") = mid Then
                        ' Concatenating with "" turns a DBNull birth date into an empty string,
                        ' which fails IsDate, so that person is skipped.
                        If IsDate("" & drow("GebDat")) Then
                            dtViewRenten.RowFilter = "PersId=" & drow("id")
                            Dim xx As Double = 0
                            ' A nonzero Count counts as True and only the first matching row is
                            ' used. Example: 1,200 × 12 payments = 14,400 per year.
                            If dtViewRenten.Count Then
                                xx = CDbl(dtViewRenten.Item(0).Item("ErgRgfGehalt") * dtViewRenten.Item(0).Item("ErgAnzZahlungen"))
                            End If
                            GebDat = drow("GebDat")
                            Geschl = drow("Geschlecht")
                            ' Weight 1 makes table cells expected survivor counts. With
                            ' zugangsalter 0, every age from the current one on is counted.
                            addierePerson(GebDat, Geschl, richttafel, stichJahr, fact, 0, 1, anzJahre)
                            addiereRenten(GebDat, Geschl, richttafel, stichJahr, fact, 0, xx, anzJahre)
                        End If
                    End If
                Next

                For a As Integer = 0 To 115
                    ' Example: row 55 is labelled age 60.
                    table(a, 0) = 115 - a
                    tableRenten(a, 0) = 115 - a
                Next

                tmpTableRenten.Columns.Clear()
                tmpTableRenten.Columns.Add("Alter", System.Type.GetType("System.Int32"))
                tmpTable.Columns.Clear()
                tmpTable.Columns.Add("Alter", System.Type.GetType("System.Int32"))
                ' Creates anzJahre+1 year columns, e.g. stichJahr 2024 and anzJahre 30 give
                ' Jahr2024..Jahr2054, matching array columns 1..31.
                For p = stichJahr To anzJahre + stichJahr
                    tmpTable.Columns.Add("Jahr" & p)
                    tmpTableRenten.Columns.Add("Jahr" & p)
                Next

                ' Rows 0..115 hold ages, row 116 stays empty as a spacer and row 117 takes the
                ' totals.
                For ai As Integer = 0 To 117
                    tmpTable.Rows.Add()
                    tmpTableRenten.Rows.Add()
                Next

                For p = 0 To anzJahre + 1
                    For a As Integer = 0 To 115
                        ' Every cell of both grids, including the label column, passes through
                        ' runden with argument 2.
                        table(a, p) = runden(table(a, p), 2)
                        tableRenten(a, p) = runden(tableRenten(a, p), 2)
                    Next
                Next

                For p = 0 To anzJahre + 1
                    For a As Integer = 0 To 115
                        ' Negative values are shown as "0,00".
                        If table(a, p) < 0 Then
                            tmpTable.Rows(a).Item(p) = "0,00"
                        Else
                            tmpTable.Rows(a).Item(p) = table(a, p)
                        End If
                        If tableRenten(a, p) < 0 Then
                            tmpTableRenten.Rows(a).Item(p) = "0,00"
                        Else
                            tmpTableRenten.Rows(a).Item(p) = tableRenten(a, p)
                        End If
                    Next
                Next

                ' The totals add the rounded array values over all 116 ages; column 0 gets no
                ' total.
                For p = 1 To anzJahre + 1
                    Dim tsum As Single = 0
                    For a As Integer = 115 To 0 Step -1
                        tsum += table(a, p)
                    Next
                    tmpTable.Rows(117).Item(p) = runden(tsum, 2)

                    tsum = 0
                    For a As Integer = 115 To 0 Step -1
                        tsum += tableRenten(a, p)
                    Next
                    tmpTableRenten.Rows(117).Item(p) = runden(tsum, 2)
                Next

            Catch ex As Exception
                show_msg(ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            Finally
                ' Both mortality-table connections are closed whether the run succeeded, failed or
                ' returned early.
                If Not hprhnConn.isClosed Then hprhnConn.CloseConn()
                If Not hpr5db2Conn.isClosed Then hpr5db2Conn.CloseConn()
                Cursor.Current = Cursors.Default
                frmBestandFunc.globFrmBestand.Enabled = True
            End Try
        Catch ex As Exception
            ' Reached only by exceptions thrown from the inner Catch or Finally, since the inner
            ' Catch handles everything in its Try.
            MsgBox("Fehler in Zeile 362: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        ' Runs after either Catch, so callers get a DataSet even when the calculation stopped
        ' partway.
        outDs = New DataSet
        outDs.Tables.Add(tmpTable)
        outDs.Tables.Add(tmpTableRenten)

        Return outDs
    End Function


    ''' <summary>
    ''' Starts at the age reached in StichJahr, with column 1 for StichJahr. Each step adds the
    ''' current weight, then multiplies it by 1 − q(age) × korrFaktor, so column p holds the
    ''' survival probability from StichJahr to StichJahr+p−1. Stops at age 115 or after anzJahre+1
    ''' columns. Example: born 1964, StichJahr 2024 gives age 60: row 55, column 1 gets 1, and with
    ''' q(60) = 0.01, row 54, column 2 gets 0.99.
    ''' </summary>
    Private Sub addierePerson(ByVal gebDat As DateTime, ByVal geschlecht As String, ByVal richttafel As String, ByVal StichJahr As Integer, ByVal korrFaktor As Single, ByVal zugangsalter As Integer, ByVal wert As Single, ByVal anzJahre As Integer)
        ladeRichttafel(gebDat, geschlecht, richttafel)
        Dim p As Integer
        Dim a As Integer = StichJahr - gebDat.Year
        p = 1
        For a = a To 115
            If p > anzJahre + 1 Then Exit For
            ' p advances even for ages below zugangsalter, so columns stay tied to calendar years.
            If a >= zugangsalter Then
                table(115 - a, p) += wert
                Dim gebJ As Integer
                Select Case richttafel.ToLower
                    Case "Heubeck2018G".ToLower
                        gebJ = gebDat.Year
                        ' The cap must match the one ladeRichttafel applied, or the key would not
                        ' be found.
                        If gebJ > maxGebJahrHPRHN Then
                            gebJ = maxGebJahrHPRHN
                        End If
                        Try
                            ' The key takes M for "männlich" and W otherwise, as ladeRichttafel
                            ' does. If the lookup throws, wert is
                            ' carried into the next year unchanged. Example: 1 × (1 − 0.02 × 1) =
                            ' 0.98.
                            wert *= (1 - gebJahr("2018" & IIf(geschlecht = "männlich", "M", "W") & gebJ & richttafel)(a) * korrFaktor)
                        Catch ex As Exception
                        End Try
                    Case "Heubeck2005G".ToLower
                        gebJ = gebDat.Year
                        If gebJ > maxGebJahrHPRHN Then
                            gebJ = maxGebJahrHPRHN
                        End If
                        Try
                            ' As in the 2018 branch, a failed lookup leaves wert unchanged.
                            wert *= (1 - gebJahr(IIf(geschlecht = "männlich", "M", "W") & gebJ & richttafel)(a) * korrFaktor)
                        Catch ex As Exception
                        End Try
                    Case "Heubeck1998".ToLower
                        If geschlecht = "männlich" Then
                            ' Period-table lookups use the age only and sit outside any Try, so a
                            ' missing age key raises an exception that ends calculate through its
                            ' Catch.
                            wert *= (1 - gebJahr("M1998" & a) * korrFaktor)
                        Else
                            wert *= (1 - gebJahr("W1998" & a) * korrFaktor)
                        End If
                    Case "Demosterbetafel".ToLower, "Demorichttafel".ToLower
                        If geschlecht = "männlich" Then
                            wert *= (1 - gebJahr("MDR" & a) * korrFaktor)
                        Else
                            wert *= (1 - gebJahr("WDR" & a) * korrFaktor)
                        End If
                    Case Else
                        If geschlecht = "männlich" Then
                            wert *= (1 - gebJahr("M" & richttafel & a) * korrFaktor)
                        Else
                            wert *= (1 - gebJahr("W" & richttafel & a) * korrFaktor)
                        End If
                End Select
            End If
            p = 1 + p
        Next

    End Sub

    ''' <summary>
    ''' Runs the same yearly survival walk as addierePerson, but starts from the annual pension and
    ''' adds into tableRenten. Each cell therefore holds the expected pension paid to survivors in
    ''' that year; the Double pension is narrowed to the Single parameter.
    ''' </summary>
    Private Sub addiereRenten(ByVal gebDat As DateTime, ByVal geschlecht As String, ByVal richttafel As String, ByVal StichJahr As Integer, ByVal korrFaktor As Single, ByVal zugangsalter As Integer, ByVal wert As Single, ByVal anzJahre As Integer)
        ladeRichttafel(gebDat, geschlecht, richttafel)
        Dim p As Integer
        Dim a As Integer = StichJahr - gebDat.Year
        p = 1
        For a = a To 115
            If p > anzJahre + 1 Then Exit For
            If a >= zugangsalter Then
                ' Example: 14,400 in column 1; with q = 0.01 the next year's column gets 14,256.
                tableRenten(115 - a, p) += wert
                Dim gebJ As Integer
                Select Case richttafel.ToLower
                    Case "Heubeck2018G".ToLower
                        gebJ = gebDat.Year
                        If gebJ > maxGebJahrHPRHN Then
                            gebJ = maxGebJahrHPRHN
                        End If
                        Try
                            wert *= (1 - gebJahr("2018" & IIf(geschlecht = "männlich", "M", "W") & gebJ & richttafel)(a) * korrFaktor)
                        Catch ex As Exception
                        End Try
                    Case "Heubeck2005G".ToLower
                        gebJ = gebDat.Year
                        If gebJ > maxGebJahrHPRHN Then
                            gebJ = maxGebJahrHPRHN
                        End If
                        Try
                            wert *= (1 - gebJahr(IIf(geschlecht = "männlich", "M", "W") & gebJ & richttafel)(a) * korrFaktor)
                        Catch ex As Exception
                        End Try
                    Case "Heubeck1998".ToLower
                        If geschlecht = "männlich" Then
                            wert *= (1 - gebJahr("M1998" & a) * korrFaktor)
                        Else
                            wert *= (1 - gebJahr("W1998" & a) * korrFaktor)
                        End If
                    Case "Demosterbetafel".ToLower, "Demorichttafel".ToLower
                        If geschlecht = "männlich" Then
                            wert *= (1 - gebJahr("MDR" & a) * korrFaktor)
                        Else
                            wert *= (1 - gebJahr("WDR" & a) * korrFaktor)
                        End If
                    Case Else
                        If geschlecht = "männlich" Then
                            wert *= (1 - gebJahr("M" & richttafel & a) * korrFaktor)
                        Else
                            wert *= (1 - gebJahr("W" & richttafel & a) * korrFaktor)
                        End If
                End Select
            End If
            p = 1 + p
        Next

    End Sub

 End Module
