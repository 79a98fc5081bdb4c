' Builds the data set that feeds a Crystal report. It decides which database tables to query from
' the table names used by the report and its subreports, then limits the rows by kategorie. For
' "Bestand" the rows are limited by SQLBestand. For "Mandant" they are limited by a list of
' Mandant ids. For "Person" most queries return only empty table shapes, and the rows are then
' copied in from the in-memory mdsPersonen. After the category queries it adds Syspar and a
' pivoted Vektoren query, can mask person fields, and always closes hpr5conn. joinIDList turns
' every id list into plain comma-separated integers before it goes into an IN clause.
Imports System.Net.Mail
Imports System.Windows.Forms
Imports System.Data.Odbc
Imports System.Drawing.Printing
Imports System.Data.OleDb


Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    Dim n As Collection

    ''' <summary>
    ''' Returns the filled clsMultiDS, or Nothing for an unknown kategorie or after any error
    ''' reported by message box. reportDocument is late-bound: only its Database.Tables and
    ''' Subreports members are read here. In the "Person" case, mdsPersonen supplies the rows that
    ''' are copied in.
    ''' </summary>
    Private Function fillAccessDataset(ByVal actMandant As String, ByRef reportDocument As Object, ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS) As clsMultiDS
        Dim mds As clsMultiDS = Nothing


        ' Holds the table names used by the report, keyed by name. Collection keys compare
        ' case-insensitively, so a check for "persergzinsen" also matches a report table called
        ' "PersErgZinsen".
        Dim fields As New Collection
        Dim tdx
        Dim personenFilter As String
        Dim mandantenIDs As String
        Dim mdas() As String
        Dim reportFields As String = ""
        Try


            ' A value of -1 means "not one specific person". Only the "Person" category with a
            ' loaded Person table sets a real id here, taken from the first row of mdsPersonen.
            Dim actPersID As Long

            If kategorie <> "Person" Then
                actPersID = -1
            Else
                If mdsPersonen Is Nothing Then
                    actPersID = -1
                Else
                    Dim tmpTable As DataTable = mdsPersonen.DataTable("Person")

                    If tmpTable Is Nothing Then
                        actPersID = -1
                    Else
                        actPersID = tmpTable.Rows(0)("id")
                    End If

                End If
            End If
            'Relevante Tabellen und Subreports bestimmen

            For Each tdx In reportDocument.Database.Tables
                fields.Add(tdx.Name, tdx.Name)
            Next
            ' Subreports may reuse tables of the main report. Adding an existing key to a
            ' Collection throws, hence the Contains guard.
            For Each sdx As Object In reportDocument.Subreports
                For Each tdx In sdx.Database.Tables
                    If Not fields.Contains(tdx.Name) Then fields.Add(tdx.Name, tdx.Name)
                Next
            Next
            ' Vektoren is built from persvek, so PersVek is also loaded whenever the report uses
            ' Vektoren.
            If fields.Contains("Vektoren") Then
                If Not fields.Contains("PersVek") Then fields.Add("PersVek", "PersVek")
            End If


            'Reportfelder
            reportFields = getReportFields(reportDocument, "Mandant").Replace("Mandant.", "")

            Dim ORderType As String
            Dim personField As String
            ' The person sort order comes from the system parameter "PersSort", which defaults to
            ' "A". Only "N" sorts by PersNr; any other value sorts by Name.
            ORderType = getSysPar("PersSort", "A")

            If ORderType = "N" Then
                personField = "PersNr"
            Else
                personField = "Name"
            End If
            Select Case kategorie


                Case "Bestand"
                    ' With a SQLBestand set, every query is limited through nested subqueries to
                    ' persons of Mandant rows carrying that SQLBestand. Without it, the Else
                    ' branch loads whole tables.
                    If SQLBestand > -1 Then

                        ' The select list is the report's Mandant fields with the "Mandant."
                        ' prefix stripped, so the Mandant table is read only with the columns the
                        ' report uses.
                        mds = New clsMultiDS("Select " & reportFields & " from Mandant WHERE SQLBestand=" & SQLBestand & " order by Mitglied,MandantName", "Mandant", hpr5conn)
                        mds.Add("Select * from Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ") order by " & personField, "Person")
                        If fields.Contains("PersDyn") Then
                            mds.Add("Select * from PersDyn WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))", "PersDyn")
                        End If
                        If fields.Contains("PersTW") Then
                            Dim anzeigeJahre As String
                            ' The number of PersTW years to show comes from "AnzTeilwertZeilen",
                            ' default 5. It is pasted directly into the SQL text.
                            anzeigeJahre = getSysPar("AnzTeilwertZeilen", 5)
                            ' Keeps rows with bwg>0 whose Stichtag is on or after the person's
                            ' ergstichtag in perserg and lies in a year before that year plus
                            ' anzeigeJahre. Example: ergstichtag in 2020 with 5 gives Stichtag
                            ' years 2020 to 2024.
                            mds.Add("Select * from PersTW tw where bwg>0 and ( year(Stichtag)< " & anzeigeJahre & " + year((Select ergstichtag from perserg where perserg.PersId = tw.persid))) and ( stichtag >= (Select ergstichtag from perserg where perserg.PersId = tw.persid)) AND persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ")) order BY Stichtag,persId", "PersTW")
                        End If
                        If fields.Contains("PersErg") Then
                            mds.Add("Select * from PersErg " & " WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))", "PersErg")
                        End If
                        If fields.Contains("PersErg2") Then
                            mds.Add("Select * from PersErg2 " & " WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & "))", "PersErg2")
                        End If
                        If fields.Contains("PersVek") Then
                            mds.Add("Select * from PersVek " & " WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ")) order by VektorArt,Jahr ", "PersVek")
                        End If
                        If fields.Contains("PersTZ") Then
                            mds.Add("Select * from PersTZ " & " WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ")) order by jahr", "PersTZ")
                        End If
                        ' The report key may be in any case, but the data set table is always
                        ' named "Persergzinsen".
                        If fields.Contains("persergzinsen") Then
                            mds.Add("Select * from PersErgZinsen " & " WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ")) ORDER by jahr", "Persergzinsen")
                        End If
                        If fields.Contains("PersJub") Then
                            mds.Add("Select * from PersJub WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ")) order by jahr", "PersJub")
                        End If


                        ' Prognose is limited only by SQLBestand, never by Mandant or person.
                        If fields.Contains("Prognose") Then
                            If SQLBestand > -1 Then
                                mds.Add("Select * from Prognose WHERE SQLBestand=" & SQLBestand, "Prognose")
                            Else
                                mds.Add("Select * from Prognose", "Prognose")
                            End If
                        End If

                        ' An error while adding persanrgrv is swallowed, so the remaining tables
                        ' still reach the report.
                        Try
                            If fields.Contains("persanrgrv") Then
                                mds.Add("Select * from persanrgrv" & " WHERE persid in (SELECT id From Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & SQLBestand & ")) ", "persanrgrv")
                            End If
                        Catch ex As Exception


                        End Try

                    Else

                        ' No SQLBestand: Mandant, Person and every requested person table are
                        ' loaded without a row filter.
                        mds = New clsMultiDS("Select " & reportFields & " from Mandant order by Mitglied,MandantName", "Mandant", hpr5conn)
                        mds.Add("Select * from Person order by " & personField, "Person")
                        If fields.Contains("PersDyn") Then
                            mds.Add("Select * from PersDyn ", "PersDyn")
                        End If
                        If fields.Contains("PersTW") Then
                            Dim anzeigeJahre As String
                            anzeigeJahre = getSysPar("AnzTeilwertZeilen", 5)
                            mds.Add("Select * from PersTW tw where bwg>0 and ( year(Stichtag)< " & anzeigeJahre & " + year((Select ergstichtag from perserg where perserg.PersId = tw.persid))) and ( stichtag >= (Select ergstichtag from perserg where perserg.PersId = tw.persid)) order BY Stichtag,persId", "PersTW")
                        End If
                        If fields.Contains("PersErg") Then
                            mds.Add("Select * from PersErg", "PersErg")
                        End If
                        If fields.Contains("PersErg2") Then
                            mds.Add("Select * from PersErg2", "PersErg2")
                        End If
                        If fields.Contains("PersVek") Then
                            mds.Add("Select * from PersVek order by VektorArt,Jahr ", "PersVek")
                        End If
                        If fields.Contains("PersTZ") Then
                            mds.Add("Select * from PersTZ order by jahr", "PersTZ")
                        End If
                        If fields.Contains("persergzinsen") Then
                            mds.Add("Select * from PersErgZinsen ORDER by jahr", "Persergzinsen")
                        End If
                        If fields.Contains("PersJub") Then
                            mds.Add("Select * from PersJub order by jahr", "PersJub")
                        End If

                        If fields.Contains("Prognose") Then
                            If SQLBestand > -1 Then
                                mds.Add("Select * from Prognose WHERE SQLBestand=" & SQLBestand, "Prognose")
                            Else
                                mds.Add("Select * from Prognose", "Prognose")
                            End If
                        End If
                        Try
                            If fields.Contains("persanrgrv") Then
                                mds.Add("Select * from persanrgrv", "persanrgrv")
                            End If
                        Catch ex As Exception


                        End Try

                    End If
                    ' An empty personenFilter leaves the Vektoren query below unrestricted, over
                    ' all persvek rows, in both Bestand branches.
                    personenFilter = ""


                Case "Mandant"
                    ' actMandant is a ";"-separated id list. Example: "12;7" becomes "12,7" after
                    ' joining and joinIDList.
                    mdas = actMandant.Split(";")
                    mandantenIDs = joinIDList(Join(mdas, ","))
                    ' Each query in this branch is limited to persons whose mid is in the
                    ' normalised Mandant id list.
                    mds = New clsMultiDS("Select " & reportFields & " from Mandant where id in (" & mandantenIDs & ") order by Mitglied,MandantName", "Mandant", hpr5conn)
                    mds.Add("Select * from Person where mid in (" & mandantenIDs & ") order by " & personField, "Person")
                    If fields.Contains("PersDyn") Then
                        mds.Add("Select * from PersDyn where persid in(select id from person where mid in (" & mandantenIDs & ") )", "PersDyn")
                    End If
                    If fields.Contains("PersTW") Then
                        Dim anzeigeJahre As String
                        anzeigeJahre = getSysPar("AnzTeilwertZeilen", 5)
                        Dim s As String
                        ' This is the same PersTW year window as in the Bestand case, here limited
                        ' to persons of the chosen Mandant rows.
                        s = "Select * from PersTW where persid in(select id from person where mid in (" & mandantenIDs & ")) AND bwg>0 and ( year(Stichtag)< " & anzeigeJahre & " + year((Select ergstichtag from perserg where perserg.PersId = PersTW.persid))) and (stichtag >= (Select ergstichtag from perserg where perserg.PersId = PersTW.persid)) order by Stichtag,persid"
                        mds.Add(s, "PersTW")
                    End If
                    If fields.Contains("PersErg") Then
                        mds.Add("Select * from PersErg where persid in(select id from person where mid in (" & mandantenIDs & "))", "PersErg")
                    End If
                    If fields.Contains("PersErg2") Then
                        mds.Add("Select * from PersErg2 where persid in(select id from person where mid in (" & mandantenIDs & ") )", "PersErg2")
                    End If
                    If fields.Contains("PersVek") Then
                        mds.Add("Select * from PersVek where persid in(select id from person where mid in (" & mandantenIDs & ") ) order by VektorArt,Jahr ", "PersVek")
                    End If
                    If fields.Contains("PersTZ") Then
                        mds.Add("Select * from PersTZ where persid in(select id from person where mid in (" & mandantenIDs & ")) order by jahr", "PersTZ")
                    End If
                    If fields.Contains("persergzinsen") Then
                        mds.Add("Select * from PersErgZinsen where persid in (SELECT id from person where mid in (" & mandantenIDs & ")) order by jahr", "Persergzinsen")
                    End If
                    If fields.Contains("PersJub") Then
                        mds.Add("Select * from PersJub where persid in(select id from person where mid in (" & mandantenIDs & ")) order by jahr", "PersJub")
                    End If
                    If fields.Contains("Prognose") Then
                        If SQLBestand > -1 Then
                            mds.Add("Select * from Prognose WHERE SQLBestand=" & SQLBestand, "Prognose")
                        Else
                            mds.Add("Select * from Prognose", "Prognose")
                        End If
                    End If
                    Try
                        If fields.Contains("persanrgrv") Then
                            mds.Add("Select * from persanrgrv where persid in(select id from person where mid in (" & mandantenIDs & "))", "persanrgrv")
                        End If
                    Catch ex As Exception


                    End Try
                    ' Limits the later Vektoren query to persons of the chosen Mandant rows.
                    personenFilter = "where persid in( select id from person where mid in (" & mandantenIDs & "))"
                    'Wenn nur eine Person per ODBC-Erstellung aufgerufen wird
                Case "Person"
                    Dim pIDs As String
                    ' Concatenating with "" turns a Nothing personenIDs into an empty string. The
                    ' brackets are removed so that "(3,9)" becomes "3,9" before normalising.
                    pIDs = "" & personenIDs
                    pIDs = pIDs.Replace(")", "")
                    pIDs = pIDs.Replace("(", "")
                    Dim pid As String
                    pid = joinIDList(pIDs)


                    If pid.IndexOf(",") > -1 Then actPersID = -1 ' Join() ergibt bei mehr als einem Person Komma
                    ' An empty list becomes "-1" so the IN clause built from pid is never empty.
                    If pid.Length = 0 Then pid = "-1" ' Standardeinstellung 
                    Try
                        ' The condition 1=2 fetches the table shape with no rows. The person rows
                        ' themselves are copied from mdsPersonen further down.
                        mds = New clsMultiDS("Select * from Person WHERE 1=2 order by " & personField, "Person", hpr5conn)

                        ' PersDyn is added unconditionally, because the copy step below always
                        ' writes into it.
                        mds.Add("Select * from PersDyn where 1=2", "PersDyn")
                        If fields.Contains("PersTW") Then mds.Add("Select * from PersTW where 1=2", "PersTW")
                        If fields.Contains("PersErg") Then mds.Add("Select * from PersErg where 1=2", "PersErg")
                        If fields.Contains("PersErg2") Then mds.Add("Select * from PersErg2 where 1=2", "PersErg2")
                        If fields.Contains("PersVek") Then mds.Add("Select * from PersVek where 1=2", "PersVek")
                        If fields.Contains("PersTZ") Then mds.Add("Select * from PersTZ where 1=2", "PersTZ")
                        ' Mandant is the one table in this branch that is read with real rows. If
                        ' actMandant yields no ids, it falls back to mid.
                        If fields.Contains("Mandant") Then
                            mdas = actMandant.Split(";")
                            mandantenIDs = joinIDList(Join(mdas, ","))
                            If mandantenIDs.Trim = "" Then mandantenIDs = joinIDList(mid)
                            mds.Add("Select * from Mandant where id in (" & mandantenIDs & ") order by Mitglied,MandantName", "Mandant")

                        End If
                        If fields.Contains("persergzinsen") Then
                            mds.Add("Select * from PersErgZinsen where 1=2", "Persergzinsen")
                        End If
                        If fields.Contains("PersJub") Then
                            mds.Add("Select * from PersJub where 1=2", "PersJub")
                        End If
                        If fields.Contains("Prognose") Then
                            If SQLBestand > -1 Then
                                mds.Add("Select * from Prognose WHERE SQLBestand=" & SQLBestand, "Prognose")
                            Else
                                mds.Add("Select * from Prognose", "Prognose")
                            End If
                        End If
                        Try
                            ' This check also matches a report table named "persanrgrv", since the
                            ' key check ignores case.
                            If fields.Contains("PersAnrGRV") Then
                                mds.Add("Select * from PersAnrGRV where 1=2", "PersAnrGRV")
                            End If
                        Catch ex As Exception


                        End Try

                        personenFilter = " where persid in (" & pid & ")"
                    Catch ex As Exception
                        ' mds.tableName is shown only when the data set was already created.
                        If mds Is Nothing Then
                            MsgBox("Fehler in Zeile 236: " & ex.Message, MsgBoxStyle.Exclamation)
                        Else
                            MsgBox("Fehler in Zeile 236: " & ex.Message & vbCrLf & "Tabelle: " & mds.tableName, MsgBoxStyle.Exclamation)
                        End If
                        Return Nothing
                    End Try

                Case Else
                    Return Nothing

            End Select


            Try
                ' Syspar is loaded unfiltered whenever the report uses it.
                If fields.Contains("Syspar") Then
                    mds.Add("Select * from Syspar", "Syspar") 'für den Bestand im Expertbericht
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 433: " & ex.Message, MsgBoxStyle.Exclamation)
                Return Nothing
            End Try

            Dim s1 As String
            'Erstellung der SQL-Anweisungen für die Vektoren
            Try
                If fields.Contains("Vektoren") Then
                    ' The query takes the distinct (persid, Jahr) pairs of persvek, narrowed by
                    ' personenFilter. Six left outer joins then each pull the wert of one
                    ' vektorart into its own column: Ar, Arh, Ir, Irh, Hr and Sg. Example: persid
                    ' 5 with only Ar and Sg rows for 2021 gives one row where those two columns
                    ' are filled and the other four are null.
                    s1 = "select i5.*, sg.wert as Sg from (select i4.*, hr.wert as Hr from (select i3.*, irh.wert as Irh from (select i2.*, ir.wert as Ir from (select i1.*, arh.wert as Arh from (select l.*, ar.wert as Ar from (select distinct persid,Jahr from persvek " & personenFilter & ") as l left outer join persvek as ar on (ar.persid = l.persid and ar.jahr = l.jahr and ar.vektorart = 'Ar') ) i1 left outer join persvek as arh on (arh.persid = i1.persid and arh.jahr = i1.jahr and arh.vektorart = 'Arh') ) i2 left outer join persvek as ir on (ir.persid = i2.persid and ir.jahr = i2.jahr and ir.vektorart = 'Ir') ) i3 left outer join persvek as irh on (irh.persid = i3.persid and irh.jahr = i3.jahr and irh.vektorart = 'Irh') ) as i4 left outer join persvek as hr on ( hr.persid = i4.persid and hr.jahr = i4.jahr and hr.vektorart = 'Hr') ) as i5 left outer join persvek as sg on ( sg.persid = i5.persid and sg.jahr = i5.jahr and sg.vektorart = 'Sg') "
                    mds.Add(s1, "Vektoren", , , False)
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 325: " & ex.Message, MsgBoxStyle.Exclamation)
                Return Nothing
            End Try

            ' And binds tighter than Or here. The copy runs for one known person, or when
            ' personenIDs is written in brackets such as "(3,9)".
            If actPersID > -1 Or ("" & personenIDs).StartsWith("(") And ("" & personenIDs).EndsWith(")") Then

                ' Rows are copied by ItemArray into the empty-shaped tables, so the column order
                ' of mdsPersonen and mds must match.
                If mdsPersonen.DataTable("PersDyn").Rows.Count > 0 Then
                    For zi As Integer = 0 To mdsPersonen.DataTable("PersDyn").Rows.Count - 1
                        Dim sourrow As DataRow = mdsPersonen.DataTable("PersDyn").Rows(zi)
                        Dim targrow As DataRow = mds.DataTable("PersDyn").NewRow
                        targrow.ItemArray = sourrow.ItemArray
                        mds.DataTable("PersDyn").Rows.Add(targrow)
                    Next
                Else
                    ' When there is no PersDyn row, one blank row is added so PersDyn is never
                    ' empty for the report.
                    Dim targrow As DataRow = mds.DataTable("PersDyn").NewRow
                    mds.DataTable("PersDyn").Rows.Add(targrow)
                End If
                Dim rrow As DataRow = mds.DataTable("PersDyn").Rows(0)


                If mdsPersonen.DataTable("Person").Rows.Count > 0 Then
                    For zi As Integer = 0 To mdsPersonen.DataTable("Person").Rows.Count - 1
                        Dim sourrow As DataRow = mdsPersonen.DataTable("Person").Rows(zi)
                        Dim targrow As DataRow = mds.DataTable("Person").NewRow
                        targrow.ItemArray = sourrow.ItemArray
                        mds.DataTable("Person").Rows.Add(targrow)
                    Next
                End If

                If fields.Contains("PersTZ") Then
                    Dim tmpTableViewPersTZ As DataView
                    ' The filter applies only to the DefaultView; Rows still contains every copied
                    ' row. With actPersID -1 the view matches Persid=-1.
                    tmpTableViewPersTZ = mds.DataTable("PersTZ").DefaultView
                    tmpTableViewPersTZ.RowFilter = "Persid=" & actPersID
                    For Each srow As DataRow In mdsPersonen.DataTable("PersTZ").Rows
                        ' ItemArray cannot be read from a Deleted row, so such rows are skipped.
                        If srow.RowState <> DataRowState.Deleted Then
                            Dim targrow As DataRow = mds.DataTable("PersTZ").NewRow
                            targrow.ItemArray = srow.ItemArray
                            mds.DataTable("PersTZ").Rows.Add(targrow)
                        End If
                    Next
                End If
                'PersErg
                If fields.Contains("PersErg") Then
                    ' PersErg and PersErg2 copy every row, including rows whose RowState is not
                    ' checked.
                    For Each srow As DataRow In mdsPersonen.DataTable("PersErg").Rows
                        Dim targrow As DataRow = mds.DataTable("PersErg").NewRow
                        targrow.ItemArray = srow.ItemArray
                        mds.DataTable("PersErg").Rows.Add(targrow)
                    Next
                End If
                'PersErg2
                If fields.Contains("PersErg2") Then

                    For Each srow As DataRow In mdsPersonen.DataTable("PersErg2").Rows
                        Dim targrow As DataRow = mds.DataTable("PersErg2").NewRow
                        targrow.ItemArray = srow.ItemArray
                        mds.DataTable("PersErg2").Rows.Add(targrow)
                    Next
                End If

                'PersTW
                If fields.Contains("PersTW") Then

                    ' PersTW is copied column by column by index. If a column fails, copying of
                    ' that row stops, but the partly filled row is still added.
                    For Each srow As DataRow In mdsPersonen.DataTable("PersTW").Rows
                        Dim targrow As DataRow = mds.DataTable("PersTW").NewRow
                        Try

                            For i As Integer = 0 To targrow.ItemArray.Length - 1
                                targrow(i) = srow(i)
                            Next

                        Catch ex As Exception

                        End Try


                        mds.DataTable("PersTW").Rows.Add(targrow)
                    Next
                End If

                'PersErgZinsen
                Try
                    ' Errors in the PersErgZinsen copy are shown but do not stop the other tables
                    ' or the return.
                    If fields.Contains("PersErgZinsen") Then

                        For Each srow As DataRow In mdsPersonen.DataTable("PersErgZinsen").Rows
                            If srow.RowState <> DataRowState.Deleted Then
                                Dim targrow As DataRow = mds.DataTable("PersErgZinsen").NewRow
                                targrow.ItemArray = srow.ItemArray
                                mds.DataTable("PersErgZinsen").Rows.Add(targrow)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 520: " & ex.Message, MsgBoxStyle.Exclamation)
                End Try
                'PersJub
                Try
                    If fields.Contains("PersJub") Then
                        Dim tmpTableViewPersTZ As DataView
                        ' PersJub uses the same view-only Persid filter as PersTZ.
                        tmpTableViewPersTZ = mds.DataTable("PersJub").DefaultView
                        tmpTableViewPersTZ.RowFilter = "Persid=" & actPersID

                        For Each srow As DataRow In mdsPersonen.DataTable("PersJub").Rows
                            If srow.RowState <> DataRowState.Deleted Then
                                Dim targrow As DataRow = mds.DataTable("PersJub").NewRow
                                targrow.ItemArray = srow.ItemArray
                                mds.DataTable("PersJub").Rows.Add(targrow)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Fehler in Zeile 521: " & ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
            Try
                ' When the Anonymisierung setting is on, the ano_PersNr and ano_Name flags
                ' overwrite those Person columns with "xxxxx". Any error here is ignored.
                If My.Settings.Anonymisierung = True Then
                    Dim tmptable As DataTable = mds.DataTable("Person")
                    For Each trow As DataRow In tmptable.Rows
                        If ano_PersNr = True Then trow("PersNr") = "xxxxx"
                        If ano_Name = True Then trow("Name") = "xxxxx"
                    Next
                End If
            Catch

            End Try

            Return mds

        Catch ex As Exception
            ' Errors not caught by an inner Try are reported with a stack trace, and the function
            ' then returns Nothing.
            MsgBox("Fehler in Zeile 490: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation)
        Finally
            ' Finally also runs on every Return inside the Try, so hpr5conn is closed on every
            ' path if it is still open.
            If hpr5conn.isClosed = False Then hpr5conn.CloseConn()
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Splits on ";" and ",", drops blank parts and parses each part as a Long in invariant
    ''' culture. Example: " 12; 7,,3" becomes "12,7,3". Empty or Nothing input gives "". A part that
    ''' is not an integer throws, and so does a number too large for a Long.
    ''' </summary>
    Private Shared Function joinIDList(ByVal ids As String) As String
        Dim parts As New System.Collections.Generic.List(Of String)
        For Each part As String In ("" & ids).Split(New Char() {";"c, ","c})
            If part.Trim() = "" Then Continue For
            Dim value As Long = Long.Parse(part.Trim(), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture)
            parts.Add(value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Next
        Return String.Join(",", parts)
    End Function


End Class
