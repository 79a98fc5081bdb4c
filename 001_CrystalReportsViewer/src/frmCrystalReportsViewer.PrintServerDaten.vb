' Builds the data set that a Crystal Reports document is filled with, and points report tables at
' a connection. fillisDSPrintServer first collects the table names used by the report and its
' subreports. Depending on the category, it then loads aggregated person results for all clients
' or for selected clients, or detail tables for selected persons, with optional tables loaded only
' when the report names them. All queries go through the shared General.hpr5conn, which is closed
' at the end whatever the outcome. SetConnectionToReport applies one ConnectionInfo to every table
' of a report and, recursively, of its subreports.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing

Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

#Region "Hilfsroutinen"

    ''' <summary>
    ''' Returns the filled clsMultiDS, or Nothing for an unknown category or any caught error;
    ''' errors are shown in message boxes, not thrown. actMandant is a semicolon-separated id list,
    ''' and mdsPersonen supplies the person id used for a PersTW placeholder row.
    ''' </summary>
    Private Function fillisDSPrintServer(ByVal actMandant As String, ByRef reportDocument As Object, ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS) As clsMultiDS
        Dim Fehlertext As String = ""
        Dim basetable As String
        Dim pmandant As String = ""
        Dim mds As clsMultiDS

        mds = Nothing

        ' Keyed by table name. A VB Collection compares string keys without regard to case, so a
        ' check such as Contains("persergzinsen") matches the report's table whatever its letter
        ' case, and adding a key that already exists throws.
        Dim ReportTableNames As New Collection

        Try

            Dim table As Object
            Dim dt As DataTable
            Dim pid As Long

            ' pid defaults to -1 when no person data set or Person table is given; otherwise it is
            ' the id of the first Person row.
            If mdsPersonen Is Nothing Then
                pid = -1
            Else
                dt = mdsPersonen.DataTable("Person")
                If dt Is Nothing Then
                    pid = -1
                Else
                    pid = dt.Rows(0).Item("id")
                End If
            End If

            For Each table In reportDocument.Database.Tables


                ReportTableNames.Add(table.Name, table.Name)


            Next
            Dim subreportdocument As Object
            ' Subreports can reuse main-report tables, so each name is checked before adding to
            ' avoid a duplicate-key error.
            For Each subreportdocument In reportDocument.Subreports

                For Each table In subreportdocument.Database.Tables
                    If Not ReportTableNames.Contains(table.Name) Then

                        ReportTableNames.Add(table.Name, table.Name)

                    End If
                Next
            Next
            ' The Vektoren table is built from persvek further down, and that step runs only when
            ' PersVek is in the list, so a report that asks only for Vektoren still gets it.
            If ReportTableNames.Contains("Vektoren") AndAlso Not ReportTableNames.Contains("PersVek") Then ReportTableNames.Add("PersVek", "PersVek")
            Dim sortby As String

            ' PersSort = N sorts persons by personnel number; any other value, including the
            ' default A, sorts by name. The sort is used only in the Person category.
            Select Case SysparFNC.getSysPar("PersSort", "A")
                Case "N" : sortby = "PersNr"
                Case Else : sortby = "Name"
            End Select
            Select Case kategorie
                Case "Bestand"
                    mds = New clsMultiDS("Select * from Mandant order by Mitglied,MandantName",
                                                "Mandant",
                                                General.hpr5conn)

                    ' Gives one row per combination of the grouped result columns, with summed
                    ' values and count(*) as anzahl. isanw keeps the two active groups and maps
                    ' every other group to Versorgungsempfänger. No client filter applies in this
                    ' category.
                    basetable = "select ErgDegrMntel,ErgIsEStG, ErgBilMoGRatierlich,modifiziert,berechnungsvariante, ErgStichtag, mid,ErgRichttafel, ergunverfallbar,sum(ergteilwertvorsorge)as ergteilwertvorsorge,sum(ErgBarwertVorsorge)as ErgBarwertVorsorge,sum(ErgBarwertATZ)as ErgBarwertATZ,sum(ErgBarwertBeihilfe)as ErgBarwertBeihilfe,sum(ErgTeilwertBeihilfe)as ErgTeilwertBeihilfe,sum(ErgTeilwertJub)as ErgTeilwertJub,mid, count(*)as anzahl,personengruppe,case personengruppe WHEN 'Aktive(r)' then 'Aktive(r)' WHEN 'ehem. Aktive(r)' then 'ehem. Aktive(r)' else 'Versorgungsempfänger' END as isanw ,ergjubberart,ergATZBerArt FROM person inner join perserg on person.id=perserg.persid join perserg2 on person.id=perserg2.persid GROUP BY personengruppe,mid, ergunverfallbar,ErgRichttafel,ErgStichtag,berechnungsvariante,modifiziert,ErgBilMoGRatierlich,ErgDegrMntel,ErgIsEStG,ergjubberart,ergATZBerArt"
                    mds.Add(basetable, "Person")
                    Fehlertext = ""

                Case "Mandant"

                    mds = New clsMultiDS("Select * from Mandant order by Mitglied,MandantName",
                                              "Mandant",
                                                General.hpr5conn)
                    ' Same aggregation, limited to the given clients: an actMandant of 3;7 becomes
                    ' in(3,7).
                    basetable = "select ErgDegrMntel,ErgIsEStG, ErgBilMoGRatierlich,modifiziert,berechnungsvariante, ErgStichtag, mid,ErgRichttafel, ergunverfallbar,sum(ergteilwertvorsorge)as ergteilwertvorsorge,sum(ErgBarwertVorsorge)as ErgBarwertVorsorge,sum(ErgBarwertATZ)as ErgBarwertATZ,sum(ErgBarwertBeihilfe)as ErgBarwertBeihilfe,sum(ErgTeilwertBeihilfe)as ErgTeilwertBeihilfe,sum(ErgTeilwertJub)as ErgTeilwertJub,mid, count(*)as anzahl,personengruppe,case personengruppe WHEN 'Aktive(r)' then 'Aktive(r)' WHEN 'ehem. Aktive(r)' then 'ehem. Aktive(r)' else 'Versorgungsempfänger' END as isanw ,ergjubberart,ergATZBerArt FROM person inner join perserg on person.id=perserg.persid  join perserg2 on person.id=perserg2.persid WHERE person.mid in( " & actMandant.Replace(";", ",") & ") GROUP BY personengruppe,mid, ergunverfallbar,ErgRichttafel,ErgStichtag,berechnungsvariante,modifiziert,ErgBilMoGRatierlich,ErgDegrMntel,ErgIsEStG,ergjubberart,ergATZBerArt"
                    mds.Add(basetable, "Person")

                Case "Person"

                    Dim strarr() As String
                    Dim strpids As String

                    ' A personenIDs value of 12;15 becomes 12,15, and because it contains a comma
                    ' pid is set to -1. A single id 12 keeps pid from mdsPersonen. An empty string
                    ' becomes -1, so the IN list is never empty.
                    strpids = personenIDs
                    strarr = strpids.Split(";")
                    strpids = Join(strarr, ",")
                    If strpids.IndexOf(",") > -1 Then pid = -1
                    If strpids.Length = 0 Then strpids = "-1"
                    Try

                        mds = New clsMultiDS("Select * from Person where id in (" & strpids & ")" & pmandant & " order by " & sortby,
                                                "Person",
                                                General.hpr5conn)

                        ' Person and PersDyn are always loaded; the tables below are loaded only
                        ' when the report uses them.
                        mds.Add("Select * from PersDyn where Persid in (" & (strpids) & ") order by PersId", "PersDyn")

                        If ReportTableNames.Contains("PersErg") Then mds.Add("Select * from PersErg where Persid in (" & (strpids) & ")", "PersErg")
                        If ReportTableNames.Contains("PersTW") Then
                            mds.Add("Select * from PersTW where Persid in (" & (strpids) & ") order by Stichtag", "PersTW")
                            dt = mds.DataTable("Perstw")
                            ' Without PersTW rows, one row is added that takes its Stichtag from
                            ' the first PersErg row, so the report still has a date. Without a
                            ' loaded PersErg table no row is added.
                            If dt.Rows.Count = 0 Then
                                If mds.DataTable("PersErg") IsNot Nothing AndAlso mds.DataTable("PersErg").Rows.Count > 0 Then
                                    Dim datarow As DataRow
                                    datarow = dt.NewRow
                                    ' With several ids pid is already -1 here, so the placeholder
                                    ' row is not tied to one person; with one id the row gets that
                                    ' id.
                                    If strpids.IndexOf(",") > -1 Then datarow.Item("Persid") = pid Else datarow.Item("Persid") = personenIDs
                                    datarow.Item("Stichtag") = mds.DataTable("PersErg").Rows(0).Item("ErgStichtag")
                                    dt.Rows.Add(datarow)
                                End If
                            End If
                        End If
                        If ReportTableNames.Contains("PersErg2") Then mds.Add("Select * from PersErg2 where Persid in (" & (strpids) & ") ", "PersErg2")
                        If ReportTableNames.Contains("PersVek") Then mds.Add("Select * from PersVek where Persid in (" & (strpids) & ")order by VektorArt,Jahr ", "PersVek")
                        If ReportTableNames.Contains("PersTZ") Then mds.Add("Select * from PersTZ where Persid in (" & (strpids) & ")order by jahr", "PersTZ")
                        If ReportTableNames.Contains("Mandant") Then
                            Dim mandstring As String

                            mandstring = Join(actMandant.Split(";"), ",")
                            mds.Add("Select * from Mandant where id in (" & mandstring & ") order by Mitglied,MandantName", "Mandant")

                        End If
                        If ReportTableNames.Contains("persergzinsen") Then mds.Add("Select * from PersErgZinsen where Persid in (" & strpids & ") order by jahr", "Persergzinsen")
                        If ReportTableNames.Contains("PersJub") Then mds.Add("Select * from PersJub where Persid in (" & strpids & ")order by Jahr ", "PersJub")

                        If ReportTableNames.Contains("Prognose") Then
                            ' A SQLBestand above -1 limits the Prognose rows to that value;
                            ' otherwise all Prognose rows are loaded.
                            If rechengrundlagen.SQLBestand > -1 Then
                                mds.Add("Select * from Prognose WHERE SQLBestand=" & rechengrundlagen.SQLBestand, "Prognose")
                            Else
                                mds.Add("Select * from Prognose", "Prognose")
                            End If
                        End If
                        Try
                            ' where 1=2 yields no rows, so the report gets the table's columns
                            ' only. A failure here is ignored so the remaining steps still run.
                            If ReportTableNames.Contains("PersAnrGRV") Then mds.Add("Select * from PersAnrGRV where 1=2", "PersAnrGRV")
                        Catch ex As Exception

                        End Try


                        ' Fehlertext is reused as the WHERE clause of the Vektoren query. It stays
                        ' empty for Bestand and Mandant, so in those categories the query covers
                        ' every persvek row.
                        Fehlertext = " where persid in (" & strpids & ")"
                    Catch ex As Exception
                        ' On a load error the user sees the message, plus the table being added if
                        ' the data set exists, and Nothing is returned; the Finally block still
                        ' closes the connection.
                        If mds Is Nothing Then
                            MsgBox("Fehler in Zeile 236: " & ex.Message, MsgBoxStyle.Exclamation, "")
                        Else
                            MsgBox("Fehler in Zeile 236: " & ex.Message & vbCrLf & "Tabelle: " & mds.tableName, MsgBoxStyle.Exclamation, "")
                        End If

                        Return Nothing
                    End Try
                Case Else

                    Return Nothing

            End Select

            Try

                If ReportTableNames.Contains("PersVek") Then

                    ' Pivots persvek into one row per person and year. The distinct persid/Jahr
                    ' pairs are left-joined once per vector type, which gives columns Ar, Arh, Ir,
                    ' Irh, Hr and Sg, each null when that type has no row for the pair.
                    Dim sql = "select i5.*, sg.wert as Sg from (select i4.*, hr.wert as Hr from " _
                         & "(select i3.*, irh.wert as Irh from (select i2.*, ir.wert as Ir from " _
                         & "(select i1.*, arh.wert as Arh from (select l.*, ar.wert as Ar " _
                         & "from (select distinct persid,Jahr from persvek " & Fehlertext & ") as l " _
                         & "left outer join persvek as ar on (ar.persid = l.persid and ar.jahr = l.jahr " _
                         & "and ar.vektorart = 'Ar') ) i1 left outer join persvek as arh on " _
                         & "(arh.persid = i1.persid and arh.jahr = i1.jahr and arh.vektorart = 'Arh') ) i2 " _
                         & "left outer join persvek as ir on (ir.persid = i2.persid and ir.jahr = i2.jahr " _
                         & "and ir.vektorart = 'Ir') ) i3 left outer join persvek as irh on " _
                         & "(irh.persid = i3.persid and irh.jahr = i3.jahr and irh.vektorart = 'Irh') ) " _
                         & "as i4 left outer join persvek as hr on ( hr.persid = i4.persid " _
                         & "and hr.jahr = i4.jahr and hr.vektorart = 'Hr') ) as i5 left outer join persvek " _
                         & "as sg on ( sg.persid = i5.persid and sg.jahr = i5.jahr and sg.vektorart = 'Sg') "

                    mds.Add(sql, "Vektoren", False, Nothing, False)
                End If


            Catch ex As Exception
                MsgBox("Fehler in Zeile 325: " & ex.Message, MsgBoxStyle.Exclamation, "")
                Return Nothing
            End Try

            ' Reached only when every step succeeded; after an error caught below, the function
            ' result is never assigned and Nothing is returned.
            fillisDSPrintServer = mds
        Catch ex As Exception
            MsgBox("Fehler in Zeile 490: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "")

        Finally
            ' Runs on every exit path, including the early Return statements, so the shared
            ' connection is closed whether loading succeeded or not.
            If Not General.hpr5conn.isClosed Then General.hpr5conn.CloseConn()
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Parameters are untyped and their members are resolved at run time, so any report object that
    ''' exposes Database.Tables and Subreports works.
    ''' </summary>
    Private Sub SetConnectionToReport(ByVal report, ByVal connection)
        For Each t In report.Database.Tables
            ' Each table's log-on info receives the new ConnectionInfo and is then handed back
            ' through ApplyLogOnInfo.
            Dim li = t.LogOnInfo
            li.ConnectionInfo = connection
            t.ApplyLogOnInfo(li)
        Next

        ' Subreports are handled by calling this method on them, which also covers their tables
        ' and any nested subreports.
        For Each s In report.Subreports
            For Each t In s.Database.Tables
                SetConnectionToReport(s, connection)
            Next
        Next

    End Sub

End Class
