''' <summary>
''' Copies calculation bases and, if chosen, the client and person stock from a source Access
''' database into the target database reached through hpr5Conn. doImportRG opens the source and runs
''' the selected steps in a fixed order: syspar codes and Zinsvektor, bhTarif/bhtWerte,
''' PersjubAllgemein, prognose, clients with persons and their dependent tables, elAkte, and
''' IESchemas. Each step reads the target through clsMultiDS tables and writes them back with
''' Update. When the shared SQLBestand is above -1, target deletes and reads are limited to that
''' stock and new rows are tagged with it. Source ids become target ids through Collections keyed
''' "i" plus the source id (clients, persons) or "x" plus the source id (tariffs), so clients must
''' exist in the target before persons, files and dependent rows can be mapped.
''' </summary>
Module impRG


    ''' <summary>
    ''' Returns False when the source file is missing or cannot be opened, when a stock import meets
    ''' a password, or when the RG, stock, elAkte or IESchemas step fails. A failure in the tariff,
    ''' jubilee or prognose step only shows a message and the run goes on. Each flag switches on one
    ''' step, and bestand also turns on the password check. Returns True otherwise, also when the
    ''' user chooses to keep the existing clients.
    ''' </summary>
    Friend Function doImportRG(ByVal quellMDB As String, ByVal chkBeih As Boolean, ByVal chkjubi As Boolean,
                               ByVal chkPrognose As Boolean, ByVal chkElAkte As Boolean, ByVal bestand As Boolean, ByVal chkRG As Boolean, ByVal chkUNI As Boolean) As Boolean
        Dim ConnAccess As clsConn = Nothing, colMandant As Collection = Nothing

        ' This check comes before any UI change, so an absent file leaves the progress bar and
        ' status text untouched.
        If Not IO.File.Exists(quellMDB) Then
            MsgBox("Der HPR Bestand ist nicht vorhanden", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return False
        End If

        Try

            ' From here on the Finally block hides the bar and sets the closing status text on
            ' every exit, early Returns included.
            frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Value = 0
            frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Visible = True

            Try
                ' The connection string is built from the source file and its provider. The
                ' provider property is then taken from "hpr.mdb" before SetConn applies that
                ' string. If any of this throws, the method returns, and Finally closes ConnAccess
                ' only if it was created and is still open.
                Dim myConnStr As New clsLogin("admin", HPRDB.hppw(), "", quellMDB, HPRDB.getProvider(quellMDB), "", False, False)
                ConnAccess = myConnStr.GetConn
                ConnAccess.Provider = HPRDB.getProvider("hpr.mdb")
                ConnAccess.SetConn(myConnStr.GetConnStr)
            Catch ex As Exception
                MsgBox("Fehler beim Öffnen '" & quellMDB & "'" & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Return False
            End Try

            ' This check runs before every other step. So a protected stock stops the whole run,
            ' and not even the syspar codes are copied.
            If bestand AndAlso
                ConnAccess.CallSQL("SELECT Count(*) from ktab WHERE kk<>''", True) > 0 Then
                MsgBox("Bestand wurde mit einem Kennwort geschützt. Bestandsdaten können nicht übernommen werden!", MsgBoxStyle.Information)
                Return False
            End If

            frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere Rechengrundlagen"

            ' The RG step copies syspar codes of typ RG. Zinsvektor is copied only when
            ' glob_zinsvektor is set, and importZinsVektor also returns at once unless
            ' glob_Jubilaeum is set.
            If chkRG Then
                Try
                    importSyspar(ConnAccess, "RG")
                    If glob_zinsvektor Then importZinsVektor(ConnAccess)
                Catch ex As Exception
                    MsgBox("Fehler beim Import der Rechengrundlagen!" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information)
                    Return False
                End Try
            End If

            ' Each of these three steps has its own Try, so an exception in one shows a message
            ' and the following steps still run.
            Try
                If chkBeih Then
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere Beihilfedaten"
                    importBeih(ConnAccess)
                    importSyspar(ConnAccess, "BEIH")
                End If
            Catch ex As Exception
                MsgBox("Beihilfetarife wurden nicht übernommen!" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
            Try
                If chkjubi Then
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere allgemeine Jubiläumsdaten"
                    importJubi(ConnAccess)
                    importSyspar(ConnAccess, "JUBI")
                End If
            Catch ex As Exception
                MsgBox("Allgemeine Jubiläumsdaten wurden nicht übernommen!" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try
            Try
                If chkPrognose Then
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere Prognoseangaben"
                    importPrognose(ConnAccess)
                    importSyspar(ConnAccess, "PROGNOSE")
                End If
            Catch ex As Exception
                MsgBox("Prognoseerhöhungen wurden nicht übernommen!" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End Try

            Try
                ' importBestand shows its own message before returning False. When the user
                ' cancels the delete prompt it returns True, so the run goes on to elAkte and
                ' IESchemas with the existing clients.
                If bestand Then
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere Mandanten und Personen"
                    If Not importBestand(ConnAccess) Then
                        Return False
                    End If
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Import des Bestandes!" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Return False
            End Try

            If chkElAkte Then
                Try
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere el.Akten"
                    ' colMandant is always Nothing here, so the client map is built from the
                    ' target clients as they are after the stock step. Every target client in
                    ' scope must have a source client with the same Mitglied.
                    If colMandant Is Nothing Then colMandant = fillColMandant(ConnAccess)
                    importEAkte(ConnAccess, colMandant)
                Catch ex As Exception
                    MsgBox("Fehler beim Import el.Akten!" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Return False
                End Try
            End If

            If chkUNI Then
                Try
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Importiere Universalschnittstelle"
                    importUNI(ConnAccess)
                Catch ex As Exception
                    MsgBox("Fehler beim Import Universalschnittstelle!" & vbCrLf & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Return False
                End Try
            End If

            Return True
        Catch ex As Exception
            MsgBox("Fehler in Zeile 40: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return False
        Finally
            ' Finally runs on every Return inside the outer Try, including those in the nested
            ' handlers.
            If ConnAccess IsNot Nothing AndAlso Not ConnAccess.isClosed Then ConnAccess.CloseConn()
            frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Visible = False
            frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Übernahme von Daten beendet"
        End Try
    End Function

    ''' <summary>
    ''' Copies every source IESchemas row into the target, keyed by schName. A target row with the
    ''' same name has its fields overwritten, otherwise a new row is added. Target schemas absent
    ''' from the source are kept. There is no SQLBestand scope, and all changes go back in one
    ''' Update at the end.
    ''' </summary>
    Private Sub importUNI(ByVal hpr5ConnAccess As clsConn)
        Dim rowAccess As DataRow, rowSql As DataRow
        Dim msdSql As New clsMultiDS("SELECT * FROM [IESchemas]", "IESchemas", hpr5Conn)
        Dim dtSql As DataTable = msdSql.DataTable("IESchemas")
        Dim dvSql As DataView = dtSql.DefaultView
        Dim msdAccess As New clsMultiDS("SELECT * FROM [IESchemas]", "IESchemas", hpr5ConnAccess)
        Dim dtAccess As DataTable = msdAccess.DataTable("IESchemas")

        For Each rowAccess In dtAccess.Rows
            ' The view also shows rows added earlier in this loop. So a schName that occurs twice
            ' in the source overwrites the row created for its first occurrence.
            dvSql.RowFilter = "schName='" & rowAccess("schName") & "'"
            If dvSql.Count = 0 Then
                rowSql = dtSql.NewRow
                dtSql.Rows.Add(rowSql)
            Else
                rowSql = dvSql(0).Row
            End If
            rowSql("schName") = rowAccess("schName")
            rowSql("schTextdatei") = rowAccess("schTextdatei")
            rowSql("schSQL") = rowAccess("schSQL")
            rowSql("schFields") = rowAccess("schFields")
            rowSql("schTrenn") = rowAccess("schTrenn")
            rowSql("schPersAnlegen") = rowAccess("schPersAnlegen")
        Next

        msdSql.Update("IESchemas")
    End Sub

    ''' <summary>
    ''' Copies elAkte rows from the source, translating each mid into a target client id. Target
    ''' rows are matched by Datei and Pfad, which updates a matching file and adds any other.
    ''' colMandant comes in from fillColMandant and is extended here for clients it lacks.
    ''' </summary>
    Private Sub importEAkte(ByVal hpr5ConnAccess As clsConn, ByVal colMandant As Collection)
        Dim myDtHPR As DataTable, myDtHPRAccess As DataTable
        Dim rowHPR As DataRow, rowHPRAccess As DataRow
        Dim msdHPR As clsMultiDS, msdHPRAccess As clsMultiDS
        Dim myDVHPR As DataView

        ' With option_eakte off nothing is done, not even the PEAKTE syspar codes.
        If Not option_eakte Then Exit Sub

        Call importSyspar(hpr5ConnAccess, "PEAKTE")

        If SQLBestand > -1 Then
            ' Only target files of the current stock are loaded, so matching by Datei and Pfad
            ' cannot hit files of another stock.
            msdHPR = New clsMultiDS("SELECT * FROM elAkte WHERE SQLBestand=" & SQLBestand, "elAkte", hpr5Conn)
        Else
            msdHPR = New clsMultiDS("SELECT * FROM elAkte", "elAkte", hpr5Conn)
        End If
        myDtHPR = msdHPR.DataTable("elAkte")
        myDVHPR = myDtHPR.DefaultView
        ' If the source elAkte table cannot be read, the method ends quietly. The PEAKTE codes are
        ' already copied at that point.
        Try
            msdHPRAccess = New clsMultiDS("SELECT * FROM elAkte", "elAkte", hpr5ConnAccess)
        Catch ex As Exception
            Exit Sub
        End Try
        myDtHPRAccess = msdHPRAccess.DataTable("elAkte")

        For Each rowHPRAccess In myDtHPRAccess.Rows

            ' A missing client is resolved through Mitglied and cached. The source mid gives a
            ' source Mitglied, and the target client with that Mitglied gives the id. Example:
            ' source mid 7 has Mitglied "A" and target client "A" has id 42, so colMandant("i7")
            ' becomes 42 and later files of mid 7 reuse it. The target lookup ignores SQLBestand.
            ' If either lookup finds nothing or throws, a message is shown and the file is
            ' skipped.
            If Not colMandant.Contains("i" & rowHPRAccess("mid")) Then
                Try
                    Dim msd2 As clsMultiDS = New clsMultiDS("SELECT mitglied FROM Mandant WHERE id=" & rowHPRAccess("mid"), "mandant", hpr5ConnAccess), dtp As DataTable = msd2.DataTable("mandant")
                    If dtp.Rows.Count = 0 Then
                        MsgBox("Mandant mit id=" & rowHPRAccess("mid") & " von el. Akte id=" & rowHPRAccess("id") & "fehlt")
                        Continue For
                    Else
                        Dim mlglied As String = dtp.Rows(0)("Mitglied")
                        Dim msd3 As clsMultiDS = New clsMultiDS("SELECT id, mitglied FROM Mandant WHERE mitglied='" & Replace(mlglied, "'", "''") & "'", "mandant", hpr5Conn), dtp3 As DataTable = msd3.DataTable("mandant")
                        If dtp3.Rows.Count = 0 Then
                            MsgBox("Mandant mitglied=" & mlglied & " von el. Akte id=" & rowHPRAccess("id") & "fehlt")
                            Continue For
                        Else
                            colMandant.Add(dtp3.Rows(0)("id"), "i" & rowHPRAccess("mid"))
                        End If
                    End If
                Catch exj As Exception
                    MsgBox("Fehler beim Holen mid" & rowHPRAccess("mid") & vbCrLf & exj.Message)
                    Continue For
                End Try
            End If


            Application.DoEvents()
            ' Nulls become empty strings through & "", and quotes are doubled so that names
            ' containing an apostrophe still form a valid filter.
            myDVHPR.RowFilter = "Datei='" & Replace(rowHPRAccess("datei") & "", "'", "''") & "' AND Pfad='" & Replace(rowHPRAccess("Pfad") & "", "'", "''") & "'"
            If myDVHPR.Count > 0 Then
                rowHPR = myDVHPR(0).Row
            Else
                rowHPR = myDtHPR.NewRow()
            End If

            ' Columns are taken from the source by Caption, so every source column except id must
            ' exist in the target. The target keeps its own id, and mid is translated through
            ' colMandant.
            For Each colHPRAccess As DataColumn In myDtHPRAccess.Columns
                Select Case colHPRAccess.Caption.ToLower
                    Case "id"
                    Case "mid"
                        rowHPR("mid") = colMandant("i" & rowHPRAccess("mid"))
                    Case Else
                        rowHPR(colHPRAccess.Caption) = rowHPRAccess(colHPRAccess.Caption)
                End Select
            Next
            ' The tag is also written onto an existing row, which moves a matched file into the
            ' current stock.
            If SQLBestand > -1 Then rowHPR("SQLBestand") = SQLBestand
            ' Count still reflects the filter. A new row is not yet in the table, so Count is 0
            ' and the row is added; a matched row is already in the table and is only changed.
            If myDVHPR.Count = 0 Then myDtHPR.Rows.Add(rowHPR)

            ' Update runs after each file, so files written before a later exception stay in the
            ' target.
            msdHPR.Update("elAkte")
        Next
    End Sub

    ''' <summary>
    ''' Replaces the target stock with the source stock. It deletes the result tables and the
    ''' clients, copies Mandant, builds the client map, then copies Person with new ids and the
    ''' dependent tables through the client and person maps. It returns False as soon as any table
    ''' import fails; tables already written stay.
    ''' </summary>
    Private Function importBestand(ByVal hpr5ConnAccess As clsConn) As Boolean
        Dim colMandant As Collection = Nothing
        Dim colPersonId As Collection = Nothing, strSqlBestand As String, strSqlSelBestand As String

        ' Mandant is scoped by its own SQLBestand. The person tables are scoped through persId,
        ' Person.mid and Mandant.SQLBestand. Without a stock both clauses are empty, so whole
        ' tables are affected.
        If SQLBestand > -1 Then
            strSqlBestand = "WHERE SQLBestand=" & SQLBestand
        Else
            strSqlBestand = ""
        End If
        If SQLBestand > -1 Then
            strSqlSelBestand = "WHERE persId in(SELECT id FROM Person WHERE mid in (SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))"
        Else
            strSqlSelBestand = ""
        End If

        ' The prompt appears only when the target already has clients in scope. Cancel returns
        ' True before any delete.
        If CInt(hpr5Conn.CallSQL("Select count(*) From Mandant " & strSqlBestand, True)) > 0 Then
            If MsgBox("Es werden alle Mandanten und Personen gelöscht!" & vbCrLf & vbCrLf &
                      "Beim Klick auf OK werden alle Personen gelöscht und neu übernommen, bei Abbruch bleiben die Personen und die Datenübernahme macht mit dem nächsten Schritt weiter",
                      MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "HPR Pensionsrückstellung") = MsgBoxResult.Cancel Then
                Return True
            End If
        End If

        ' Dependent tables are deleted before Mandant because their scope subqueries read
        ' Mandant.SQLBestand. Once the clients are gone, the subqueries would match nothing.
        ' persjub and persErgZinsen are cleared only when glob_Jubilaeum is set.
        If glob_Jubilaeum Then
            hpr5Conn.CallSQL("DELETE FROM persjub " & strSqlSelBestand, True)
            hpr5Conn.CallSQL("DELETE FROM persErgZinsen " & strSqlSelBestand, True)
        End If
        hpr5Conn.CallSQL("DELETE FROM persErg2 " & strSqlSelBestand, True)
        hpr5Conn.CallSQL("DELETE FROM persErg " & strSqlSelBestand, True)
        hpr5Conn.CallSQL("DELETE FROM persTW " & strSqlSelBestand, True)
        hpr5Conn.CallSQL("DELETE FROM Mandant " & strSqlBestand, True)

        ' Mandant needs no maps. fillColMandant then pairs the newly written target clients with
        ' their source ids, so it must run after this copy.
        If Not importBestand(hpr5ConnAccess, "Mandant", Nothing, Nothing) Then Return False
        colMandant = fillColMandant(hpr5ConnAccess)


        ' The Person import fills colPersonId. Every later table reads it, and a row whose person
        ' was not imported is skipped.
        colPersonId = New Collection
        If Not importBestand(hpr5ConnAccess, "Person", colMandant, colPersonId) Then Return False

        ' PersTW goes through importBestandTW, which reads the source in groups of AlterAmST.
        If Not importBestandTW(hpr5ConnAccess, "PersTW", colMandant, colPersonId) Then
            Return False
        End If

        If Not importBestand(hpr5ConnAccess, "PersDyn", colMandant, colPersonId) Then
            Return False
        End If

        If Not importBestand(hpr5ConnAccess, "PersErg", colMandant, colPersonId) Then Return False
        If Not importBestand(hpr5ConnAccess, "PersErg2", colMandant, colPersonId) Then Return False

        If Not importBestand(hpr5ConnAccess, "PersErgZinsen", colMandant, colPersonId) Then Return False
        If Not importBestand(hpr5ConnAccess, "PersTZ", colMandant, colPersonId) Then Return False

        If Not importBestand(hpr5ConnAccess, "PersVek", colMandant, colPersonId) Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Builds a map from source client id to target client id by matching Mitglied. Only target
    ''' clients of the current stock are used. Example: target client 15 and source client 3 both
    ''' have Mitglied "B", so the entry is key "i3" with value "15".
    ''' </summary>
    Private Function fillColMandant(ByVal hpr5ConnAccess As clsConn) As Collection
        Dim colMandant As New Collection, row As DataRow, msdHPR As clsMultiDS, dtHPR As DataTable, myMandantId As String
        Dim msdHPRAccess As clsMultiDS, dtHPRAccess As DataTable, strSqlBestand As String

        If SQLBestand > -1 Then
            strSqlBestand = "SELECT id,Mitglied FROM Mandant WHERE SQLBestand=" & SQLBestand
        Else
            strSqlBestand = "SELECT id,Mitglied FROM Mandant"
        End If
        msdHPR = New clsMultiDS(strSqlBestand, "Mandant", hpr5Conn)
        dtHPR = msdHPR.DataTable("Mandant")
        msdHPRAccess = New clsMultiDS("SELECT id,Mitglied FROM Mandant", "Mandant", hpr5ConnAccess)
        dtHPRAccess = msdHPRAccess.DataTable("Mandant")

        For Each row In dtHPR.Rows
            ' Every target client in scope needs a source client with the same Mitglied. Otherwise
            ' indexing the empty Select result throws and the caller's handler reports it.
            myMandantId = dtHPRAccess.Select("mitglied='" & Replace(row("mitglied") & "", "'", "''") & "'")(0)("id").ToString
            colMandant.Add(row("id").ToString, "i" & myMandantId)
        Next
        Return colMandant
    End Function

    ''' <summary>
    ''' Inserts every source row of tabelle into the target as a new row. It translates mid through
    ''' colMandant and persid through colPersonId, and gives Person rows new ids. Rows are written
    ''' in batches. Any exception shows a message naming the table and the last column visited, then
    ''' returns False.
    ''' </summary>
    Private Function importBestand(ByVal hpr5connAccess As clsConn, tabelle As String, ByVal colMandant As Collection, colPersonId As Collection) As Boolean
        Dim col As DataColumn
        Dim ix As Integer = 0
        col = Nothing
        Try
            ' WHERE 1=2 gives an empty table that only has the target's columns, so rows are only
            ' ever inserted, never matched.
            Dim msdHPR As clsMultiDS = New clsMultiDS("SELECT * FROM " & tabelle & " WHERE 1=2", tabelle, hpr5Conn, False, Nothing, True)
            Dim myDtHPR As DataTable = msdHPR.DataTable(tabelle)
            Dim msdHPRAccess As clsMultiDS = New clsMultiDS("SELECT * FROM " & tabelle, tabelle, hpr5connAccess, False, Nothing, True)
            Dim myDtHPRAccess As DataTable = msdHPRAccess.DataTable(tabelle)
            Dim rowHPR As DataRow, rowHPRAccess As DataRow
            frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Value = 0
            frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Maximum = myDtHPRAccess.Rows.Count

            For Each rowHPRAccess In myDtHPRAccess.Rows
                Dim skipRow As Boolean = False
                frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Value += 1
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = tabelle
                Application.DoEvents()
                rowHPR = myDtHPR.NewRow()
                ' The loop runs over target columns. Source-only columns are dropped, and target
                ' columns the source lacks keep the new row's defaults.
                For Each col In myDtHPR.Columns
                    Select Case col.Caption.ToLower
                        Case "mid"
                            ' A mid with no entry in colMandant makes the Collection lookup throw,
                            ' and the Catch reports the table and the mid column.
                            rowHPR("mid") = colMandant("i" & rowHPRAccess("mid"))
                        Case "id"
                            ' Only Person gets a new id. colPersonId stores "i" plus the new id
                            ' under "i" plus the old id: source 10 with new id 512 gives
                            ' colPersonId("i10") = "i512". On other tables the id column is left
                            ' unset.
                            If tabelle = "Person" Then
                                Dim aktId As Long = msdHPR.GetNextSequence("Person", True)
                                rowHPR("id") = aktId
                                colPersonId.Add("i" & aktId, "i" & rowHPRAccess("id"))
                            End If
                        Case "persid"
                            If Not colPersonId.Contains("i" & rowHPRAccess("persid")) Then
                                skipRow = True
                                Exit For
                            End If
                            ' Substring(1) strips the leading "i", so "i512" becomes "512".
                            rowHPR("Persid") = colPersonId("i" & rowHPRAccess("persid")).ToString.Substring(1)
                        Case "ergzins2"
                            If myDtHPRAccess.Columns.Contains(col.Caption) Then
                                ' A null ergzins2 becomes "" before PrAllg.screenToDb converts it.
                                rowHPR(col.Caption) = PrAllg.screenToDb(rowHPRAccess(col.Caption) & "")
                            End If
                        Case "sqlbestand"
                            ' The stock tag is the target's, set below.
                        Case Else
                            If myDtHPRAccess.Columns.Contains(col.Caption) Then
                                rowHPR(col.Caption) = rowHPRAccess(col.Caption)
                            End If
                    End Select
                Next
                ' Exit For only leaves the column loop, and the unadded NewRow is simply dropped.
                If skipRow Then Continue For
                ' Only Mandant gets the SQLBestand tag of a named stock; without one it keeps the
                ' target's default (NULL on SQL Server, as for clients made there). Persons and
                ' results belong to a stock through mid.
                If tabelle = "Mandant" AndAlso SQLBestand > -1 Then
                    rowHPR("SQLBestand") = SQLBestand
                End If

                myDtHPR.Rows.Add(rowHPR)
                ix += 1
                ' Update runs once ix passes 2000, then the next batch starts in a new empty
                ' table. Example: 5000 source rows are written as 2001 at the 2001st row, 2001
                ' more at the 4002nd, and the last 998 after the loop.
                If ix > 2000 Then
                    msdHPR.Update(tabelle)
                    ix = 0
                    msdHPR = New clsMultiDS("SELECT * FROM " & tabelle & " WHERE 1=2", tabelle, hpr5Conn, False, Nothing, True)
                    myDtHPR = msdHPR.DataTable(tabelle)
                End If
            Next
            msdHPR.Update(tabelle)
            Return True
        Catch ex As Exception
            ' col is Nothing only if the exception comes before the first column loop. After the
            ' loop it still names the last column of the last row, also when Update fails.
            If col Is Nothing Then
                MsgBox("Fehler in Zeile 458: " & "Tabelle:" & tabelle & " " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Else
                MsgBox("Fehler in Zeile 458: " & "Tabelle:" & tabelle & "." & col.Caption & " " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies PersTW like importBestand, but reads the source one AlterAmST value at a time. It
    ''' writes after each value and also whenever the pending rows pass 10000. Target ids are left
    ''' unset, mid and persid are translated, and rows of persons not in colPersonId are skipped.
    ''' </summary>
    Private Function importBestandTW(ByVal hpr5connAccess As clsConn, tabelle As String, ByVal colMandant As Collection, colPersonId As Collection) As Boolean
        Dim ix As Integer = 0
        Try
            Dim msdHPR As clsMultiDS = New clsMultiDS("SELECT * FROM " & tabelle & " WHERE 1=2", tabelle, hpr5Conn)
            Dim myDtHPR As DataTable = msdHPR.DataTable(tabelle)
            ' The distinct AlterAmST values, sorted, set the order of the groups and the progress
            ' bar maximum.
            Dim msdHPRAccess As clsMultiDS = New clsMultiDS("select AlterAmST from perstw group by AlterAmST  order by AlterAmST", "perstw", hpr5connAccess, , , True)
            Dim myDtHPRAccess As DataTable = msdHPRAccess.DataTable("perstw")
            Dim dt As DataTable
            Dim rowHPR As DataRow, rowHPRAccess As DataRow
            frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Value = 0
            frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Maximum = myDtHPRAccess.Rows.Count
            frmBestandFunc.globFrmBestand.StatusStripInfo.Text = tabelle

            For Each row As DataRow In myDtHPRAccess.Rows
                ' Each group's value goes straight into the SQL text as it is read.
                Dim msdKunde As clsMultiDS = New clsMultiDS("SELECT * FROM " & tabelle & " WHERE AlterAmST=" & row("AlterAmST"), tabelle, hpr5connAccess, , , True)
                dt = msdKunde.DataTable(tabelle)

                ' An exception while moving the progress bar is ignored, so the import continues.
                Try
                    frmBestandFunc.globFrmBestand.ToolStripProgressBar1.Value += 1
                Catch ex As Exception

                End Try

                For Each rowHPRAccess In dt.Rows
                    Dim skipRow As Boolean = False
                    Application.DoEvents()
                    rowHPR = myDtHPR.NewRow()
                    For Each col As DataColumn In myDtHPR.Columns
                        Select Case col.Caption.ToLower
                            Case "mid"
                                rowHPR("mid") = colMandant("i" & rowHPRAccess("mid"))
                            Case "id"
                            Case "persid"
                                If Not colPersonId.Contains("i" & rowHPRAccess("persid")) Then
                                    skipRow = True
                                    Exit For
                                End If
                                rowHPR("Persid") = colPersonId("i" & rowHPRAccess("persid")).ToString.Substring(1)
                            Case Else
                                If dt.Columns.Contains(col.Caption) Then
                                    rowHPR(col.Caption) = rowHPRAccess(col.Caption)
                                End If
                        End Select
                    Next
                    If skipRow Then Continue For

                    myDtHPR.Rows.Add(rowHPR)
                    ix += 1
                    ' The batch limit only applies inside large groups, because the pending rows
                    ' are also written after every group.
                    If ix > 10000 Then
                        msdHPR.Update(tabelle)
                        ix = 0
                        msdHPR = New clsMultiDS("SELECT * FROM " & tabelle & " WHERE 1=2", tabelle, hpr5Conn, False, Nothing, True)
                        myDtHPR = msdHPR.DataTable(tabelle)
                    End If
                Next
                msdHPR.Update(tabelle)
            Next
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Copies source syspar rows into the shared dtSysPar, but only those whose Code is listed for
    ''' typ, plus isEntgelt. A row is matched by Code, and its Wert is overwritten or a new row is
    ''' added. The changes stay in dtSysPar; this method does not write them to a database. It
    ''' always returns True.
    ''' </summary>
    Private Function importSyspar(ByVal hpr5ConnAccess As clsConn, typ As String) As Boolean
        Dim myDV As DataView = dtSysPar.DefaultView
        Dim myDtHPRAccess As DataTable
        Dim msdHPRAccess As clsMultiDS
        Dim rowHPR As DataRow, rowHPRAccess As DataRow
        Dim passt As Boolean
        msdHPRAccess = New clsMultiDS("SELECT * FROM syspar", "syspar", hpr5ConnAccess)
        myDtHPRAccess = msdHPRAccess.DataTable("syspar")

        For Each rowHPRAccess In myDtHPRAccess.Rows
            passt = False

            ' Only codes listed for the requested typ are copied. PersSort is never copied.
            ' isEntgelt is copied on every call when TORLALINVersion is set, whatever the typ.
            If Not rowHPRAccess("Code") Is DBNull.Value Then
                Select Case (rowHPRAccess("Code") & "").ToString
                    Case "PrognoseHinweis", "prognoseSttagHandling", "prognoseBeiJubi", "prognoseBeiATZ", "prognoseBeiLa", "prognosebeiAkt", "prognoseVorStichtag", "", ""
                        If typ = "PROGNOSE" Then passt = True
                    Case "Beih-TarifBearb", "Beihilfeausgaben", "BeihAllgemein", "TarifWABeihM", "TarifWABeihW"
                        If typ = "BEIH" Then passt = True
                    ' For typ RG three Case lists apply: the RTmod codes with the projection
                    ' settings, the long list of calculation settings, and the three label codes
                    ' below. BundesLand and AnrSVProzent appear in two spellings, so either form
                    ' is copied.
                    Case "RTmodqxaa", "RTmodIX", "RTmodsx", "RTmodhx", "RTmodqxr", "RTmodqxw", "RTmodyx", "RTmodqxi", "RTmodTrendJahre", "RTEndeProjektion"
                        If typ = "RG" Then passt = True
                    Case "zinsKurveAnwenden", "FluktuationVariante", "ghTrendEhAktive", "flukPension", "flukBeih", "flukJubi", "altersVerschiebung",
                         "MindestVersbeachten", "45Dienstjahre", "RentenEinIR", "HGBFinBegDatum", "mitFluktuation", "Richttafel", "ghTrendJubi",
                         "ghTrendATZ", "ghTrendBeih", "TrendMitDynamik", "mntelBeih", "aktVorlage", "mntelVerfahren", "ATZAbfindung", "ghTrendKap",
                          "flEndAlter", "flWert", "ATZVariante", "VarianteJubi", "ErmittlungGRV", "DomiAnr", "DomiZus", "ratierlich",
                         "Stichtag", "RenteAb", "RenteAbFWB", "WaisenEndAlter", "RDynZeitpunkt", "AnspGewErstJ", "FBeginn", "Altersgenauigkeit",
                         "Beih-Tarif", "ZinsGrundlage", "FBegGrundlage", "bundesLand", "anrSVProzent", "AnzZahlungen", "HrWert", "RechnungsZinsVers",
                          "RechnungsZinsATZ", "RechnungsZinsBH", "Bilmon", "SVAnrechDM", "SVAnrechProz", "SVAnrechEUR", "BundesLand", "AnrSVProzent",
                           "RGVorlage", "JubiRatierlich", "bilmogRatierlich", "degressivesmntel"
                        If typ = "RG" Then passt = True
                    Case "BeschriftungZusatz1", "BeschriftungZusatz2", "BeschriftungMandant"
                        If typ = "RG" Then passt = True
                    Case "RUFaktor", "GutaReport", "GUTADrucken"
                        If typ = "EAKTE" Then passt = True
                    Case "eapfad", "eagruppstellen", "eagruppierung", "eaunterordner"
                        If typ = "PEAKTE" Then passt = True
                    Case "PersSort"
                    Case "isEntgelt"
                        If TORLALINVersion Then passt = True
                    Case "JubiAllg"
                        If typ = "JUBI" Then passt = True

                End Select
            End If

            If passt Then
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = rowHPRAccess("Code")
                Application.DoEvents()

                ' The match covers every row in dtSysPar, whatever its SQLBestand, and the Code is
                ' put into the filter without quote doubling.
                myDV.RowFilter = "Code='" & rowHPRAccess("Code") & "'"
                If myDV.Count = 0 Then
                    rowHPR = dtSysPar.NewRow()
                    rowHPR("code") = rowHPRAccess("code")
                    ' Only new rows get the stock tag; a matched row keeps its Code and its
                    ' SQLBestand.
                    If SQLBestand > -1 Then
                        rowHPR("SQLBestand") = SQLBestand
                    End If
                Else
                    rowHPR = myDV(0).Row
                End If
                rowHPR("Wert") = rowHPRAccess("Wert")
                ' Count is still the filter result, so only a row not found is added.
                If myDV.Count = 0 Then dtSysPar.Rows.Add(rowHPR)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Replaces the target prognose rows of the current stock with the source rows. The delete runs
    ''' first, so the later read only returns rows outside the stock scope and nothing is matched.
    ''' Source rows with a null Stichtag are skipped, and six fixed columns are copied. With
    ''' glob_prognose off it returns True without changing anything.
    ''' </summary>
    Private Function importPrognose(ByVal hpr5ConnAccess As clsConn) As Boolean
        If Not glob_prognose Then Return True

        Dim myDtHPR As DataTable, myDtHPRAccess As DataTable
        Dim msdHPR As clsMultiDS, msdHPRAccess As clsMultiDS, strDelSQLBestand As String
        If SQLBestand > -1 Then
            strDelSQLBestand = "DELETE FROM prognose WHERE SQLBestand=" & SQLBestand
        Else
            strDelSQLBestand = "DELETE FROM prognose"
        End If
        hpr5Conn.CallSQL(strDelSQLBestand, True)

        Dim rowHPR As DataRow, rowHPRAccess As DataRow, strSqlBestand As String
        If SQLBestand > -1 Then
            strSqlBestand = "SELECT * FROM prognose WHERE SQLBestand=" & SQLBestand
        Else
            strSqlBestand = "SELECT * FROM prognose"
        End If
        msdHPR = New clsMultiDS(strSqlBestand, "prognose", hpr5Conn)
        myDtHPR = msdHPR.DataTable("prognose")

        msdHPRAccess = New clsMultiDS("SELECT * FROM prognose", "prognose", hpr5ConnAccess)
        myDtHPRAccess = msdHPRAccess.DataTable("prognose")

        For Each rowHPRAccess In myDtHPRAccess.Rows
            If Not rowHPRAccess("Stichtag") Is DBNull.Value Then
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Prognosedaten " & rowHPRAccess("Stichtag")
                Application.DoEvents()

                rowHPR = myDtHPR.NewRow()
                rowHPR("Stichtag") = rowHPRAccess("Stichtag")
                rowHPR("Wert") = rowHPRAccess("Wert")
                rowHPR("Betrag") = rowHPRAccess("Betrag")
                rowHPR("aktive") = rowHPRAccess("aktive")
                rowHPR("la") = rowHPRAccess("la")
                rowHPR("beihilfe") = rowHPRAccess("beihilfe")
                If SQLBestand > -1 Then
                    rowHPR("SQLBestand") = SQLBestand
                End If

                myDtHPR.Rows.Add(rowHPR)
            End If

        Next
        msdHPR.Update("prognose")

        Return True

    End Function

    ''' <summary>
    ''' Replaces the target bhTarif and bhtWerte data with the source data. Tariffs are matched by
    ''' Name and given ids from GetNextSequence. colgindices maps each source tariff id to its
    ''' target id under "x" plus the source id, and the bhtWerte rows use that map to find their
    ''' tariff.
    ''' </summary>
    Private Function importBeih(ByVal hpr5ConnAccess As clsConn) As Boolean
        Dim colgindices As New Collection, ix As Integer, newID As Integer
        If Not glob_beih Then Return True

        Dim myDtHPR As DataTable, myDtHPRAccess As DataTable, myDV As DataView
        Dim msdHPR As clsMultiDS, msdHPRAccess As clsMultiDS, strSql As String
        Dim rowHPR As DataRow, rowHPRAccess As DataRow

        ' On an Access target both tables are emptied completely, ignoring SQLBestand. Otherwise
        ' bhtWerte is deleted first, because its scoped delete finds its rows through
        ' bhtarif.SQLBestand.
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            strSql = "DELETE FROM [bhTarif]"
            hpr5Conn.CallSQL(strSql, True)
            strSql = "DELETE FROM [bhtWerte]"
            hpr5Conn.CallSQL(strSql, True)
        Else
            If SQLBestand > -1 Then
                strSql = "DELETE FROM bhtWerte WHERE Bhtid in (SELECT id FROM bhtarif WHERE SQLBestand=" & SQLBestand & ")"
            Else
                strSql = "DELETE FROM bhtWerte"
            End If
            hpr5Conn.CallSQL(strSql, True)
            If SQLBestand > -1 Then
                strSql = "DELETE FROM bhtarif WHERE SQLBestand=" & SQLBestand
            Else
                strSql = "DELETE FROM bhtarif"
            End If
            hpr5Conn.CallSQL(strSql, True)
        End If
        If SQLBestand > -1 Then
            strSql = "SELECT * FROM bhTarif WHERE SQLBestand=" & SQLBestand
        Else
            strSql = "SELECT * FROM bhTarif"
        End If
        msdHPR = New clsMultiDS(strSql, "bhTarif", hpr5Conn)
        myDtHPR = msdHPR.DataTable("bhTarif")
        myDV = myDtHPR.DefaultView

        msdHPRAccess = New clsMultiDS("SELECT * FROM bhTarif ORDER BY id", "bhTarif", hpr5ConnAccess)
        myDtHPRAccess = msdHPRAccess.DataTable("bhTarif")

        For Each rowHPRAccess In myDtHPRAccess.Rows
            If Not rowHPRAccess("Name") Is DBNull.Value Then
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Beihilfetarif " & rowHPRAccess("Name")
                Application.DoEvents()

                ' After the delete the view can only find rows added earlier in this loop.
                ' Example: source tariffs 4 and 9 both named "T" share one new row and id, and
                ' both "x4" and "x9" map to it, so the later one's WaM to IrW values win.
                myDV.RowFilter = "Name='" & Replace(rowHPRAccess("Name") & "", "'", "''") & "'"
                If myDV.Count = 0 Then
                    rowHPR = myDtHPR.NewRow()
                    rowHPR("Name") = rowHPRAccess("Name")
                    newID = msdHPR.GetNextSequence("BhTarif", True)
                    rowHPR("ID") = newID
                Else
                    rowHPR = myDV(0).Row
                    newID = rowHPR("ID")
                End If

                ' ix is the source tariff id and becomes the colgindices key below. Tariffs with a
                ' null Name get no entry.
                ix = rowHPRAccess("ID")
                rowHPR("WaM") = rowHPRAccess("WaM")
                rowHPR("WaW") = rowHPRAccess("WaW")
                rowHPR("IrM") = rowHPRAccess("IrM")
                rowHPR("IrW") = rowHPRAccess("IrW")
                If SQLBestand > -1 Then
                    rowHPR("SQLBestand") = SQLBestand
                End If

                colgindices.Add(newID, "x" & ix)

                If myDV.Count = 0 Then myDtHPR.Rows.Add(rowHPR)
            End If
        Next
        msdHPR.Update("bhTarif")
        '***************************Werte******************************
        If SQLBestand > -1 Then
            strSql = "SELECT * FROM bhtWerte WHERE Bhtid in (SELECT id FROM bhtarif WHERE SQLBestand=" & SQLBestand & ")"
        Else
            strSql = "SELECT * FROM bhtWerte"
        End If
        msdHPR = New clsMultiDS(strSql, "bhtWerte", hpr5Conn)
        myDtHPR = msdHPR.DataTable("bhtWerte")
        myDV = myDtHPR.DefaultView

        msdHPRAccess = New clsMultiDS("SELECT * FROM bhtWerte ORDER BY BhtId,RentenEintrittsAlter", "bhtWerte", hpr5ConnAccess)
        myDtHPRAccess = msdHPRAccess.DataTable("bhtWerte")
        For Each rowHPRAccess In myDtHPRAccess.Rows
            If Not rowHPRAccess("bhtID") Is DBNull.Value Then
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Beihilfetarif " & rowHPRAccess("RentenEintrittsAlter")
                Application.DoEvents()

                ' Value rows are matched by mapped tariff id and RentenEintrittsAlter, so a pair
                ' repeated in the source overwrites the earlier one. A value row whose tariff was
                ' skipped for a null Name has no colgindices entry. The lookup throws, bhTarif
                ' stays written, and doImportRG shows its tariff message.
                myDV.RowFilter = "bhtID=" & colgindices("x" & rowHPRAccess("bhtID")) & " AND RentenEintrittsAlter=" & rowHPRAccess("RentenEintrittsAlter")
                If myDV.Count = 0 Then
                    rowHPR = myDtHPR.NewRow()
                Else
                    rowHPR = myDV(0).Row
                End If

                rowHPR("bhtID") = colgindices("x" & rowHPRAccess("bhtID"))
                rowHPR("RentenEintrittsAlter") = rowHPRAccess("RentenEintrittsAlter")
                rowHPR("tarif_m") = rowHPRAccess("tarif_m")
                rowHPR("tarif_w") = rowHPRAccess("tarif_w")

                If myDV.Count = 0 Then myDtHPR.Rows.Add(rowHPR)
            End If

        Next
        msdHPR.Update("bhtWerte")

        Return True

    End Function

    ''' <summary>
    ''' Replaces the target PersjubAllgemein rows of the current stock with the source rows whose
    ''' Jahr is not null, copying Jahr, Betrag and Zins. With glob_Jubilaeum off it returns True
    ''' without changes.
    ''' </summary>
    Private Function importJubi(ByVal hpr5ConnAccess As clsConn) As Boolean
        If Not glob_Jubilaeum Then Return True

        Dim myDtHPR As DataTable, myDtHPRAccess As DataTable
        Dim msdHPR As clsMultiDS, msdHPRAccess As clsMultiDS, strDelSQLBestand As String
        Try
            If SQLBestand > -1 Then
                strDelSQLBestand = "DELETE FROM PersjubAllgemein WHERE SQLBestand=" & SQLBestand
            Else
                strDelSQLBestand = "DELETE FROM PersjubAllgemein"
            End If
            hpr5Conn.CallSQL(strDelSQLBestand, True)
        Catch ex As Exception
            ' When the delete throws, the table is created with an id counter and the Jahr, Betrag
            ' and Zins columns before the read below.
            Dim strSQL As String = "CREATE TABLE PersjubAllgemein " & "([id] counter primary key NOT NULL,[Jahr] smallint NULL,[Betrag] single NULL,[Zins] single NULL )"
            hpr5Conn.CallSQL(strSQL, True)
        End Try

        Dim rowHPR As DataRow, rowHPRAccess As DataRow, strSqlBestand As String
        If SQLBestand > -1 Then
            strSqlBestand = "SELECT * FROM PersjubAllgemein WHERE SQLBestand=" & SQLBestand
        Else
            strSqlBestand = "SELECT * FROM PersjubAllgemein"
        End If
        msdHPR = New clsMultiDS(strSqlBestand, "PersjubAllgemein", hpr5Conn)
        myDtHPR = msdHPR.DataTable("PersjubAllgemein")
        ' A source without a readable PersjubAllgemein ends the step with True. The target rows in
        ' scope are already deleted by then.
        Try
            msdHPRAccess = New clsMultiDS("SELECT * FROM PersjubAllgemein", "PersjubAllgemein", hpr5ConnAccess)
        Catch ex As Exception
            Return True
        End Try
        myDtHPRAccess = msdHPRAccess.DataTable("PersjubAllgemein")

        For Each rowHPRAccess In myDtHPRAccess.Rows
            If Not rowHPRAccess("Jahr") Is DBNull.Value Then
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Jubiläumsdaten " & rowHPRAccess("Jahr")
                Application.DoEvents()

                rowHPR = myDtHPR.NewRow()
                rowHPR("Jahr") = rowHPRAccess("Jahr")
                rowHPR("Betrag") = rowHPRAccess("Betrag")
                rowHPR("Zins") = rowHPRAccess("Zins")
                If SQLBestand > -1 Then
                    rowHPR("SQLBestand") = SQLBestand
                End If

                myDtHPR.Rows.Add(rowHPR)
            End If

        Next
        msdHPR.Update("PersjubAllgemein")

        Return True

    End Function

    ''' <summary>
    ''' Replaces the target Zinsvektor rows of the current stock with the source rows whose Jahr is
    ''' not null, copying Jahr and Wert. It is gated by glob_Jubilaeum, and its caller also requires
    ''' glob_zinsvektor.
    ''' </summary>
    Private Function importZinsVektor(ByVal hpr5ConnAccess As clsConn) As Boolean
        If Not glob_Jubilaeum Then Return True

        Dim myDtHPR As DataTable, myDtHPRAccess As DataTable
        Dim msdHPR As clsMultiDS, msdHPRAccess As clsMultiDS, strDelSQLBestand As String
        ' Any error from the delete is ignored and the import goes on.
        Try
            If SQLBestand > -1 Then
                strDelSQLBestand = "DELETE FROM Zinsvektor WHERE SQLBestand=" & SQLBestand
            Else
                strDelSQLBestand = "DELETE FROM Zinsvektor"
            End If
            hpr5Conn.CallSQL(strDelSQLBestand, True)
        Catch ex As Exception
        End Try

        Dim rowHPR As DataRow, rowHPRAccess As DataRow, strSqlBestand As String
        If SQLBestand > -1 Then
            strSqlBestand = "SELECT * FROM Zinsvektor WHERE SQLBestand=" & SQLBestand
        Else
            strSqlBestand = "SELECT * FROM Zinsvektor"
        End If
        msdHPR = New clsMultiDS(strSqlBestand, "Zinsvektor", hpr5Conn)
        myDtHPR = msdHPR.DataTable("Zinsvektor")
        ' A source without a readable Zinsvektor table ends the step with True, after the target
        ' rows in scope were already deleted.
        Try
            msdHPRAccess = New clsMultiDS("SELECT * FROM Zinsvektor", "Zinsvektor", hpr5ConnAccess)
        Catch ex As Exception
            Return True
        End Try
        myDtHPRAccess = msdHPRAccess.DataTable("Zinsvektor")

        For Each rowHPRAccess In myDtHPRAccess.Rows
            If Not rowHPRAccess("Jahr") Is DBNull.Value Then
                frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Zinsvektor " & rowHPRAccess("Jahr")
                Application.DoEvents()

                rowHPR = myDtHPR.NewRow()
                rowHPR("Jahr") = rowHPRAccess("Jahr")
                rowHPR("Wert") = rowHPRAccess("Wert")
                If SQLBestand > -1 Then
                    rowHPR("SQLBestand") = SQLBestand
                End If

                myDtHPR.Rows.Add(rowHPR)
            End If

        Next
        msdHPR.Update("Zinsvektor")

        Return True

    End Function

End Module
