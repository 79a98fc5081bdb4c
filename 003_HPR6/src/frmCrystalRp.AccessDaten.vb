' Builds the multi-table dataset a Crystal report is filled from, loading only the tables that the
' report or one of its subreports references. The category sets the row scope. For Bestand it is
' all data, narrowed by SQLBestand when set; for Mandant it is the semicolon-separated IDs in
' actMandant; for Person it is the form's person ID list, and there the person tables are only
' created empty. For a single person, rows held in memory in mdsPersonen are then copied into
' those empty tables, so values not yet stored in the database reach the report. Errors are shown
' in a message box and yield Nothing, and the shared hpr5 connection is closed in the Finally
' block.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System.Environment

Imports rechnen

Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' A caller gets Nothing for an unknown kategorie or after any reported error. mdsPersonen may
    ''' be Nothing, because it is only read when kategorie is Person, and the merge at the end only
    ''' runs once personID was taken from its first Person row.
    ''' </summary>
    Private Function fillAccessDataset(ByVal actMandant As String, ByRef reportDocument As ReportDocument, ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS) As clsMultiDS

        Dim mdsRP As clsMultiDS = Nothing

        Dim table As Table
        Dim myReportDoc As ReportDocument
        ' Collection keyed by table name, so every later Contains is a key lookup. Visual Basic
        ' Collection keys compare case-insensitively, which is why spellings such as persergzinsen
        ' and PersErgZinsen find the same entry.
        Dim reportfields As New Collection

        ' WHERE fragment on persid, set per category and later spliced into the Vektoren query. It
        ' is distinct from the form member Me.personenIDs that is read in the Person case.
        Dim personenIDs As String

        Dim reportFieldsMandant As String = ""

        Try
            ' -1 means there is no single in-memory person. Any value above -1 triggers the merge
            ' of mdsPersonen rows near the end. Only the Person category can set it, and later
            ' steps may reset it to -1.
            Dim personID As Long

            ' ermittelt die ID der aktuellen Person
            If kategorie = "Person" Then
                Dim dtPerson As DataTable

                ' A missing dataset or Person table leaves personID at -1, so the merge is skipped
                ' and mdsPersonen is not read again.
                If mdsPersonen Is Nothing Then
                    personID = -1
                Else
                    dtPerson = mdsPersonen.DataTable("Person")

                    If dtPerson Is Nothing Then
                        personID = -1
                    Else
                        If dtPerson.Rows.Count > 0 Then
                            ' immer erste Person (bei den Personen handelt es sich immer um eine Person)
                            personID = dtPerson.Rows(0).Item("id")
                        Else
                            ' sollte nicht vorkommen
                            personID = -1
                        End If
                    End If
                End If
            Else
                personID = -1
            End If

            ' Collects the table names the main report binds to. Only these names decide which
            ' tables are queried below.
            For Each table In reportDocument.Database.Tables
                reportfields.Add(table.Name, table.Name)
            Next

            ' Subreport tables are added only when absent, because Collection.Add rejects a key
            ' that already exists.
            For Each myReportDoc In reportDocument.Subreports
                For Each table In myReportDoc.Database.Tables
                    If Not reportfields.Contains(table.Name) Then
                        reportfields.Add(table.Name, table.Name)
                    End If
                Next
            Next

            ' Vektoren is built from persvek by its own query further down. Whenever the report
            ' uses Vektoren, PersVek is loaded into the dataset as well.
            If reportfields.Contains("Vektoren") AndAlso Not reportfields.Contains("PersVek") Then
                reportfields.Add("PersVek", "PersVek")
            End If

            ' getReportFields yields the Mandant columns the report uses, and stripping the table
            ' prefix turns e.g. Mandant.MandantName,Mandant.Mitglied into MandantName,Mitglied.
            ' That form works as a select list on Mandant.
            reportFieldsMandant = getReportFields(reportDocument, "Mandant")
            reportFieldsMandant = reportFieldsMandant.Replace("Mandant.", "")

            Dim mySysPar As String
            Dim order As String

            ' PersSort N sorts persons by PersNr; the default A or any other value sorts by Name.
            ' The result only feeds the ORDER BY of the Person queries.
            mySysPar = sysparFNC.getSysPar("PersSort", "A")

            If mySysPar = "N" Then
                order = "PersNr"
            Else
                order = "Name"
            End If

            ' Each branch creates mdsRP with its first table through the constructor, which also
            ' binds GlobalVars.hpr5Conn. Later tables are appended with Add, and only when the
            ' report references them.
            Select Case kategorie

                Case "Bestand"

                    ' With SQLBestand above -1, every person table is restricted through nested IN
                    ' subqueries to persons whose Mandant carries that SQLBestand value. Otherwise
                    ' the else branch loads the same tables unfiltered.
                    If sqlServer.SQLBestand > -1 Then
                        ' SQL-Bestand: Basistabellen:
                        ' Mandant
                        ' Person
                        '
                        mdsRP = New clsMultiDS("Select " + reportFieldsMandant + " from Mandant " + _
                     "WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + " order by Mitglied,MandantName", _
                                                 "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)

                        ' Persons are linked to the Mandant rows above through mid and sorted by
                        ' the PersSort order.
                        mdsRP.Add("Select * from Person " + _
                       "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + ") order by " + order, "Person", False, Nothing, True)

                        If reportfields.Contains("PersDyn") Then
                            mdsRP.Add("Select * from PersDyn " + _
                              "WHERE persid in (SELECT id From Person " + _
                              "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + "))", _
                              "PersDyn", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersTW") Then
                            Dim anzTeilwertZeilen As String
                            ' Keeps rows with bwg>0 from the person's ergstichtag onward for
                            ' AnzTeilwertZeilen calendar years. With the default 5 and an
                            ' ergstichtag in 2020, rows up to the end of 2024 are kept, since 2025
                            ' < 5 + 2020 fails. The syspar text is spliced in unquoted, so it has
                            ' to be a number.
                            anzTeilwertZeilen = sysparFNC.getSysPar("AnzTeilwertZeilen", "5")
                            mdsRP.Add("Select * from PersTW tw where bwg>0 and ( year(Stichtag)< " + anzTeilwertZeilen + " + year((Select ergstichtag from perserg where perserg.PersId = tw.persid))) and ( stichtag >= (Select ergstichtag from perserg where perserg.PersId = tw.persid)) " + _
                             "AND persid in (SELECT id From Person " + _
                             "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + ")) order BY Stichtag,persId", _
                             "PersTW", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersErg") Then
                            mdsRP.Add("Select * from PersErg  " + _
                              "WHERE persid in (SELECT id From Person " + _
                              "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + "))", _
                              "PersErg", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersErg2") Then
                            mdsRP.Add("Select * from PersErg2  " + _
                              "WHERE persid in (SELECT id From Person " + _
                              "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + "))", _
                              "PersErg2", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersVek") Then
                            mdsRP.Add("Select * from PersVek  " + _
                              "WHERE persid in (SELECT id From Person " + _
                              "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + ")) " + _
                              "order by VektorArt,Jahr ", _
                              "PersVek", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersTZ") Then
                            mdsRP.Add("Select * from PersTZ  " + _
                              "WHERE persid in (SELECT id From Person " + _
                              "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + ")) " + _
                              "order by jahr", _
                              "PersTZ", False, Nothing, True)
                        End If

                        ' The key lookup matches regardless of case. The dataset table is named
                        ' Persergzinsen while the SQL reads PersErgZinsen.
                        If reportfields.Contains("persergzinsen") Then
                            mdsRP.Add("Select * from PersErgZinsen  " + _
                                "WHERE persid in (SELECT id From Person " + _
                                "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + "))" + _
                                " ORDER by jahr", _
                                "Persergzinsen", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersJub") Then
                            mdsRP.Add("Select * from PersJub " + _
                              "WHERE persid in (SELECT id From Person " + _
                              "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + ")) order by jahr", _
                              "PersJub", False, Nothing, True)
                        End If

                        If reportfields.Contains("Prognose") Then
                            If sqlServer.SQLBestand > -1 Then
                                ' Einfache Abfrage
                                mdsRP.Add("Select * from Prognose " + _
                                            "WHERE SQLBestand=" + sqlServer.SQLBestand.ToString, _
                                            "Prognose", False, Nothing, True)
                            Else
                                mdsRP.Add("Select * from Prognose", "Prognose", False, Nothing, True)
                            End If
                        End If

                        ' A failure loading persanrgrv is swallowed, so the report is filled
                        ' without that table instead of the whole load aborting. The merge below
                        ' checks for the table's absence.
                        Try
                            If reportfields.Contains("persanrgrv") Then
                                mdsRP.Add("Select * from persanrgrv " + _
                                  "WHERE persid in (SELECT id From Person " + _
                                  "WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" + sqlServer.SQLBestand.ToString + ")) ", _
                                  "persanrgrv", False, Nothing, True)
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        ' Nicht Sql-Version Basistabellen:
                        ' Mandant
                        ' Person
                        '
                        mdsRP = New clsMultiDS("Select " + reportFieldsMandant + " from Mandant order by Mitglied,MandantName", _
                                                 "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)

                        ' Without SQLBestand the same tables are loaded without any WHERE, with
                        ' the same sort orders as the filtered branch.
                        mdsRP.Add("Select * from Person order by " + order, "Person", False, Nothing, True)

                        If reportfields.Contains("PersDyn") Then
                            mdsRP.Add("Select * from PersDyn ", "PersDyn", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersTW") Then
                            Dim anzTeilwertZeilen As String
                            anzTeilwertZeilen = sysparFNC.getSysPar("AnzTeilwertZeilen", "5")
                            mdsRP.Add("Select * from PersTW tw where bwg>0 and ( year(Stichtag)< " + anzTeilwertZeilen + " + year((Select ergstichtag from perserg where perserg.PersId = tw.persid))) and ( stichtag >= (Select ergstichtag from perserg where perserg.PersId = tw.persid)) order BY Stichtag,persId", "PersTW", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersErg") Then
                            mdsRP.Add("Select * from PersErg", "PersErg", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersErg2") Then
                            mdsRP.Add("Select * from PersErg2", "PersErg2", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersVek") Then
                            mdsRP.Add("Select * from PersVek order by VektorArt,Jahr ", "PersVek", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersTZ") Then
                            mdsRP.Add("Select * from PersTZ order by jahr", "PersTZ", False, Nothing, True)
                        End If

                        If reportfields.Contains("persergzinsen") Then
                            mdsRP.Add("Select * from PersErgZinsen ORDER by jahr", "Persergzinsen", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersJub") Then
                            mdsRP.Add("Select * from PersJub order by jahr", "PersJub", False, Nothing, True)
                        End If

                        If reportfields.Contains("Prognose") Then
                            If sqlServer.SQLBestand > -1 Then
                                ' Einfache Abfrage
                                mdsRP.Add("Select * from Prognose " + _
                                            "WHERE SQLBestand=" + sqlServer.SQLBestand.ToString, _
                                            "Prognose", False, Nothing, True)
                            Else
                                mdsRP.Add("Select * from Prognose", "Prognose", False, Nothing, True)
                            End If
                        End If

                        Try
                            If reportfields.Contains("persanrgrv") Then
                                mdsRP.Add("Select * from persanrgrv", "persanrgrv", False, Nothing, True)
                            End If

                        Catch exc As Exception

                        End Try

                    End If

                    ' Grundlegendes Select-Where-Statement
                    personenIDs = ""

                Case "Mandant"
                    Dim mandantIDs As String
                    ' actMandant holds semicolon-separated IDs, and Split with Join turns e.g. 3;7
                    ' into 3,7 for the IN lists. Every person table below then takes the persons
                    ' whose mid is in that list.
                    mandantIDs = Join(actMandant.Split(";"), ",")

                    ' Unlike the Person category, Mandant here selects only the report's field
                    ' list from reportFieldsMandant.
                    mdsRP = New clsMultiDS("Select " + reportFieldsMandant + " from Mandant where id in (" + mandantIDs + ") order by Mitglied,MandantName", _
                                             "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)

                    mdsRP.Add("Select * from Person where mid in (" + mandantIDs + ") order by " + order, _
                              "Person", False, Nothing, True)


                    If reportfields.Contains("PersDyn") Then
                        mdsRP.Add("Select * from PersDyn where persid in(select id from person where mid in (" + mandantIDs + ") )", _
                                  "PersDyn", False, Nothing, True)

                    End If

                    If reportfields.Contains("PersTW") Then
                        Dim anzTeilwertZeilen As String
                        anzTeilwertZeilen = sysparFNC.getSysPar("AnzTeilwertZeilen", "5")

                        ' Same PersTW year window as in Bestand, with the outer table referenced
                        ' by name because this query has no alias.
                        Dim sqlCmd As String = "Select * from PersTW where persid in(select id from person where mid in (" + mandantIDs + ")) AND bwg>0 and ( year(Stichtag)< " + anzTeilwertZeilen + " + year((Select ergstichtag from perserg where perserg.PersId = PersTW.persid))) and (stichtag >= (Select ergstichtag from perserg where perserg.PersId = PersTW.persid)) order by Stichtag,persid"

                        mdsRP.Add(sqlCmd, "PersTW", False, Nothing, True)

                    End If

                    If reportfields.Contains("PersErg") Then
                        mdsRP.Add("Select * from PersErg where persid in(select id from person where mid in (" + mandantIDs + "))", _
                              "PersErg", False, Nothing, True)
                    End If

                    If reportfields.Contains("PersErg2") Then
                        mdsRP.Add("Select * from PersErg2 where persid in(select id from person where mid in (" + mandantIDs + ") )", _
                                  "PersErg2", False, Nothing, True)
                    End If


                    If reportfields.Contains("PersVek") Then
                        mdsRP.Add("Select * from PersVek where persid in(select id from person where mid in (" + mandantIDs + ") ) order by VektorArt,Jahr ", "PersVek", False, Nothing, True)
                    End If

                    If reportfields.Contains("PersTZ") Then
                        mdsRP.Add("Select * from PersTZ where persid in(select id from person where mid in (" + mandantIDs + ")) order by jahr", "PersTZ", False, Nothing, True)
                    End If

                    If reportfields.Contains("persergzinsen") Then
                        mdsRP.Add("Select * from PersErgZinsen where persid in (SELECT id from person where mid in (" + mandantIDs + ")) order by jahr", "Persergzinsen", False, Nothing, True)
                    End If

                    If reportfields.Contains("PersJub") Then
                        mdsRP.Add("Select * from PersJub where persid in(select id from person where mid in (" + mandantIDs + ")) order by jahr", "PersJub", False, Nothing, True)
                    End If

                    If reportfields.Contains("Prognose") Then
                        If sqlServer.SQLBestand > -1 Then
                            ' Einfache Abfrage
                            mdsRP.Add("Select * from Prognose " + _
                                        "WHERE SQLBestand=" + sqlServer.SQLBestand.ToString, _
                                        "Prognose", False, Nothing, True)
                        Else
                            mdsRP.Add("Select * from Prognose", "Prognose", False, Nothing, True)
                        End If
                    End If

                    Try
                        If reportfields.Contains("persanrgrv") Then
                            ' Only the EVTAVIK version restricts persanrgrv to the selected
                            ' mandants; otherwise the whole table is loaded.
                            If PrConst.EVTAVIKVersion Then
                                mdsRP.Add("Select * from persanrgrv where persid in(select id from person where mid in (" + mandantIDs + "))", "persanrgrv", False, Nothing, True)
                            Else
                                mdsRP.Add("Select * from persanrgrv", "persanrgrv", False, Nothing, True)
                            End If
                        End If
                    Catch exc As Exception

                    End Try
                    ' "angehakt" dazu selektieren
                    personenIDs = "where persid in( select id from person where mid in (" + mandantIDs + "))"
                Case "Person"
                    Dim personenIDListe As String
                    ' Me.personenIDs is the form's semicolon-separated list of checked persons,
                    ' not the local WHERE fragment of the same name. For example, 12;15 becomes
                    ' 12,15.
                    personenIDListe = Join(Me.personenIDs.Split(";"), ",")

                    ' nun gibt es noch zwei Möglichkeiten:
                    '   1. Es gibt tatsächlich mehr als eine Person: dann ist die personID nicht zulässig (personID <-1)
                    '   2. Es ist lediglich eine Person vorhanden: entsprechenden Personen-DataSet wird benötigt
                    '       In diesem Fall ist personID > -1
                    If personenIDListe.IndexOf(",") > -1 Then
                        ' es liegen mehrere IDs vor
                        personID = -1
                    End If

                    ' An empty selection becomes -1, so the IN list built from it below is still
                    ' valid SQL.
                    If personenIDListe.Length = 0 Then personenIDListe = "-1"

                    ' Without the save permission, the list is replaced by personID alone and
                    ' personID is reset, so the in-memory merge is skipped. A single checked
                    ' person 12 with personID 12 gives list 12 and personID -1. Several checked
                    ' persons already set personID to -1, so the list becomes -1.
                    If Not HPRSettings.berechtigungSpeichern Then
                        personenIDListe = personID
                        personID = -1
                    End If

                    ' Nun passt die Zuordnung

                    ' alle Tabellen auf eine Dummy-Abfrage setzen
                    Try
                        ' WHERE 1=2 returns no rows but still yields each table's columns, so the
                        ' report finds its tables and NewRow in the merge gets a matching schema.
                        ' Person and PersDyn are created whatever the report uses, because the
                        ' merge writes into both.
                        mdsRP = New clsMultiDS("Select * from Person WHERE 1=2 order by " + order, "Person", GlobalVars.hpr5Conn, False, Nothing, True)

                        mdsRP.Add("Select * from PersDyn where 1=2", "PersDyn", False, Nothing, True)
                        If reportfields.Contains("PersTW") Then
                            mdsRP.Add("Select * from PersTW where 1=2", "PersTW", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersErg") Then
                            mdsRP.Add("Select * from PersErg where 1=2", "PersErg", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersErg2") Then
                            mdsRP.Add("Select * from PersErg2 where 1=2", "PersErg2", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersVek") Then
                            mdsRP.Add("Select * from PersVek where 1=2", "PersVek", False, Nothing, True)
                        End If


                        If reportfields.Contains("PersTZ") Then
                            mdsRP.Add("Select * from PersTZ where 1=2", "PersTZ", False, Nothing, True)
                        End If

                        ' Mandant is the only person-related table read with real rows here. It
                        ' selects all columns for the mandants in actMandant.
                        If reportfields.Contains("Mandant") Then
                            Dim mandantIDs As String
                            mandantIDs = Join(actMandant.Split(";"), ",")

                            mdsRP.Add("Select * from Mandant where id in (" + mandantIDs + ") order by Mitglied,MandantName", "Mandant", False, Nothing, True)
                        End If

                        If reportfields.Contains("persergzinsen") Then
                            mdsRP.Add("Select * from PersErgZinsen where 1=2", "Persergzinsen", False, Nothing, True)
                        End If

                        If reportfields.Contains("PersJub") Then
                            mdsRP.Add("Select * from PersJub where 1=2", "PersJub", False, Nothing, True)
                        End If


                        ' Prognose is not tied to persons, so its rows are loaded here just as in
                        ' the other categories.
                        If reportfields.Contains("Prognose") Then
                            If sqlServer.SQLBestand > -1 Then
                                ' Einfache Abfrage
                                mdsRP.Add("Select * from Prognose " + _
                                            "WHERE SQLBestand=" + sqlServer.SQLBestand.ToString, _
                                            "Prognose", False, Nothing, True)
                            Else
                                mdsRP.Add("Select * from Prognose", "Prognose", False, Nothing, True)
                            End If
                        End If

                        Try
                            ' Matches persanrgrv too, since the lookup ignores case. A load error
                            ' is ignored and leaves the table out.
                            If reportfields.Contains("PersAnrGRV") Then
                                mdsRP.Add("Select * from PersAnrGRV where 1=2", "PersAnrGRV", False, Nothing, True)
                            End If
                        Catch exc As Exception

                        End Try

                        ' The checked person IDs reach the database only through this fragment,
                        ' which narrows the Vektoren query. The other person tables stay empty
                        ' apart from what the merge below adds.
                        personenIDs = " where persid in (" + personenIDListe + ")"
                    Catch ex As Exception
                        ' Names the table reported by mdsRP when the dataset exists, then returns
                        ' Nothing. The outer Finally still closes the connection.
                        If mdsRP Is Nothing Then
                            MsgBox("Fehler in Zeile 236: " + ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        Else
                            MsgBox("Fehler in Zeile 236: " + ex.Message + vbCrLf + _
                             "Tabelle: " + mdsRP.tableName, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                        End If
                        Return Nothing
                    End Try

                ' Any other category returns Nothing before any query has been added.
                Case Else
                    Return Nothing
            End Select

            Try
                ' Syspar is appended for every category when the report references it. A failure
                ' here aborts the whole load.
                If reportfields.Contains("Syspar") Then
                    mdsRP.Add("Select * from Syspar", "Syspar", False, Nothing, True)
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 433: " + ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Return Nothing
            End Try

            Try
                If reportfields.Contains("Vektoren") Then

                    ' personenIDs narrows the innermost distinct list. For Bestand it is empty, so
                    ' all persvek rows count; for Mandant it covers the mandants' persons; for
                    ' Person it covers the checked IDs.
                    Dim sqlString As String
                    ' Pivots persvek: for each distinct persid and Jahr it left-joins one row per
                    ' vector type Ar, Arh, Ir, Irh, Hr and Sg and exposes its wert as a column of
                    ' that name. Example: persid 12, Jahr 2021 with only Ar 1.5 and Hr 2.0 stored
                    ' yields one row with those values and NULL in the other four. Two rows of one
                    ' type for the same persid and Jahr multiply the output rows.
                    sqlString = "select i5.*, sg.wert as Sg from " & _
                                "(select i4.*, hr.wert as Hr from " & _
                                "(select i3.*, irh.wert as Irh from " & _
                                "(select i2.*, ir.wert as Ir from " & _
                                "(select i1.*, arh.wert as Arh from " & _
                                "(select l.*, ar.wert as Ar from " & _
                                "(select distinct persid,Jahr from persvek " + personenIDs + ") as l " & _
                                "left outer join persvek as ar " & _
                                "on (ar.persid = l.persid and ar.jahr = l.jahr and ar.vektorart = 'Ar') ) i1 " & _
                                "left outer join persvek as arh " & _
                                "on (arh.persid = i1.persid and arh.jahr = i1.jahr and arh.vektorart = 'Arh') ) i2 " & _
                                "left outer join persvek as ir " & _
                                "on (ir.persid = i2.persid and ir.jahr = i2.jahr and ir.vektorart = 'Ir') ) i3 " & _
                                "left outer join persvek as irh " & _
                                "on (irh.persid = i3.persid and irh.jahr = i3.jahr and irh.vektorart = 'Irh') ) as i4 " & _
                                "left outer join persvek as hr " & _
                                "on ( hr.persid = i4.persid and hr.jahr = i4.jahr and hr.vektorart = 'Hr') ) as i5 " & _
                                "left outer join persvek as sg " & _
                                "on ( sg.persid = i5.persid and sg.jahr = i5.jahr and sg.vektorart = 'Sg') "

                    mdsRP.Add(sqlString, "Vektoren", False, Nothing, False)

                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 325: " + ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Return Nothing
            End Try


            ' Reached only for the Person category, when the form's list holds at most one ID,
            ' mdsPersonen has a Person row and the save permission is set. The copied rows land in
            ' tables that were created empty above.
            If personID > -1 Then

                ' Spezialfall:
                ' Es ist nur eine Person angehakt, d.h. die Inhalte der Person, die sich noch nicht in der DB befinden
                ' werden der PersDyn-Tabelle hinzugefügt
                '
                ' das Dataset sollte bereits den richtigen Inhalt aufweisen
                Dim dtaRowDyn As DataRow    ' hier immer aus dem neuen Dataset
                Dim dtaPersRow As DataRow   ' hier immer aus dem neuen Dataset
                Dim dtaPersRow2 As DataRow  ' hier immer aus dem neuen Dataset
                Dim dvRow As DataView
                Dim row2 As DataRow
                Dim i As Integer
                ' die aktuelle Datenzeile des neuen DataSets
                If mdsPersonen.DataTable("PersDyn").Rows.Count > 0 Then
                    ' The first PersDyn row of mdsPersonen is copied whole. ItemArray copies by
                    ' position, so both PersDyn tables need the same column order.
                    row2 = mdsPersonen.DataTable("PersDyn").Rows.Item(0)
                    dtaRowDyn = mdsRP.DataTable("PersDyn").NewRow
                    dtaRowDyn.ItemArray = row2.ItemArray
                    mdsRP.DataTable("PersDyn").Rows.Add(dtaRowDyn)
                Else
                    ' Without an in-memory PersDyn row a blank one is added, so personToDataRow
                    ' still receives a PersDyn row.
                    dtaRowDyn = mdsRP.DataTable("PersDyn").NewRow
                    mdsRP.DataTable("PersDyn").Rows.Add(dtaRowDyn)
                End If

                dtaPersRow = mdsRP.DataTable("Person").NewRow
                ' Row 0 is the row just added, because the PersDyn query returned nothing.
                dtaRowDyn = mdsRP.DataTable("PersDyn").Rows.Item(0)

                ' die aktuelle Datenzeile des neuen DataSets
                If mdsPersonen.DataTable("Person").Rows.Count > 0 Then
                    row2 = mdsPersonen.DataTable("Person").Rows.Item(0)

                    ' Die Änderung der PersDyn-Zeile betrifft nur Felder, welche hinzugefügt wurden, d.h. normal 
                    ' nur die Stammfelder 
                    ' Gebe die Felder aus der Permas-DB nicht die Information aus dem 
                    ' neuen Datensatz, da normal die entsprechende Person noch nicjt in der
                    ' Datenbank ist
                    ' später sind ohnehin neue Änderungen durch eine Abspeicherung möglich
                    dtaPersRow2 = mdsPersonen.DataTable("Person").Rows.Item(0)       ' aus dem neuen DataSet
                    ' Only these listed columns are taken from the in-memory Person row; no other
                    ' Person column is copied here.
                    dtaPersRow.Item("VertragsDatum") = dtaPersRow2.Item("VertragsDatum")
                    dtaPersRow.Item("BeginnArbeitsphase") = dtaPersRow2.Item("BeginnArbeitsphase")
                    dtaPersRow.Item("BeginnFreistellungsPhase") = dtaPersRow2.Item("BeginnFreistellungsPhase")
                    dtaPersRow.Item("BruttoTeilzeitGehalt") = dtaPersRow2.Item("BruttoTeilzeitGehalt")
                    dtaPersRow.Item("SVBeitraege") = dtaPersRow2.Item("SVBeitraege")
                    dtaPersRow.Item("AufstockungsBetrag") = dtaPersRow2.Item("AufstockungsBetrag")
                    dtaPersRow.Item("ZusatzbeitragGRV") = dtaPersRow2.Item("ZusatzbeitragGRV")
                    dtaPersRow.Item("EinmalAufwand") = dtaPersRow2.Item("EinmalAufwand")
                    dtaPersRow.Item("ATZJN") = dtaPersRow2.Item("ATZJN")
                    dtaPersRow.Item("ATZBerArt") = dtaPersRow2.Item("ATZBerArt")
                    dtaPersRow.Item("atzAnzZahlungen") = dtaPersRow2.Item("atzAnzZahlungen")
                    dtaPersRow.Item("Aenddatum") = dtaPersRow2.Item("Aenddatum")

                End If
                ' Called before the new Person row is added to its table, with both the Person row
                ' and the PersDyn row.
                frmBestandFunc.globFrmBestand.personToDataRow(dtaPersRow, dtaRowDyn)


                mdsRP.DataTable("Person").Rows.Add(dtaPersRow)

                If reportfields.Contains("PersTZ") Then
                    ' Narrows the DefaultView of PersTZ to the current person before
                    ' persTZtoDataRow receives the table.
                    dvRow = mdsRP.DataTable("PersTZ").DefaultView
                    dvRow.RowFilter = "Persid=" + personID.ToString

                    frmBestandFunc.globFrmBestand.persTZtoDataRow(mdsRP.DataTable("PersTZ"))
                End If


                If reportfields.Contains("PersErg") Then
                    ' Deleted rows are skipped because reading a deleted row's ItemArray throws.
                    ' The rest are copied by position into the empty PersErg table.
                    For Each dtaPersRow In mdsPersonen.DataTable("PersErg").Rows
                        If dtaPersRow.RowState() = DataRowState.Deleted Then Continue For
                        dtaRowDyn = mdsRP.DataTable("PersErg").NewRow
                        dtaRowDyn.ItemArray = dtaPersRow.ItemArray
                        ' nicht tatsächlicher DataAdapter, nur um update zu erhalten
                        mdsRP.DataTable("PersErg").Rows.Add(dtaRowDyn)
                    Next
                End If
                If reportfields.Contains("PersErg2") Then
                    For Each dtaPersRow In mdsPersonen.DataTable("PersErg2").Rows
                        If dtaPersRow.RowState() = DataRowState.Deleted Then Continue For
                        ' Same copy as for PersErg, into the empty PersErg2 table.
                        dtaRowDyn = mdsRP.DataTable("PersErg2").NewRow
                        dtaRowDyn.ItemArray = dtaPersRow.ItemArray
                        ' nicht tatsächlicher DataAdapter, nur um update zu erhalten
                        mdsRP.DataTable("PersErg2").Rows.Add(dtaRowDyn)
                    Next
                End If
                If reportfields.Contains("PersTW") Then
                    For Each dtaPersRow In mdsPersonen.DataTable("PersTW").Rows
                        dtaRowDyn = mdsRP.DataTable("PersTW").NewRow
                        Try
                            ' Copies column by column up to the target's column count. If one
                            ' column fails, the remaining ones keep their defaults and the row is
                            ' still added. Deleted rows are not skipped in this loop.
                            For i = 0 To dtaRowDyn.ItemArray.Length - 1
                                dtaRowDyn.Item(i) = dtaPersRow.Item(i)
                            Next
                        Catch e As Exception

                        End Try
                        mdsRP.DataTable("PersTW").Rows.Add(dtaRowDyn)
                    Next
                End If

                Try
                    ' The table was added as Persergzinsen and is addressed as PersErgZinsen here.
                    ' An error only shows a message, and the merge continues with the next table.
                    If reportfields.Contains("PersErgZinsen") Then
                        For Each dtaPersRow In mdsPersonen.DataTable("PersErgZinsen").Rows   ' der neue Dataset   
                            If dtaPersRow.RowState() <> DataRowState.Deleted Then
                                dtaRowDyn = mdsRP.DataTable("PersErgZinsen").NewRow
                                dtaRowDyn.ItemArray = dtaPersRow.ItemArray
                                ' nicht tatsächlicher DataAdapter, nur um update zu erhalten
                                mdsRP.DataTable("PersErgZinsen").Rows.Add(dtaRowDyn)
                            End If
                        Next
                    End If
                Catch e As Exception
                    MsgBox("Fehler in Zeile 520: " + e.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End Try

                Try
                    If reportfields.Contains("PersJub") Then
                        dvRow = mdsRP.DataTable("PersJub").DefaultView
                        ' Filters the DefaultView of PersJub to the current person, then appends
                        ' the non-deleted in-memory rows.
                        dvRow.RowFilter = "Persid=" + personID.ToString

                        For Each dtaPersRow In mdsPersonen.DataTable("PersJub").Rows   ' der neue Dataset   
                            If dtaPersRow.RowState() <> DataRowState.Deleted Then
                                dtaRowDyn = mdsRP.DataTable("PersJub").NewRow
                                dtaRowDyn.ItemArray = dtaPersRow.ItemArray
                                ' nicht tatsächlicher DataAdapter, nur um update zu erhalten
                                mdsRP.DataTable("PersJub").Rows.Add(dtaRowDyn)
                            End If
                        Next
                    End If
                Catch e As Exception
                    MsgBox("Fehler in Zeile 521: " + e.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End Try

                Try
                    ' Merged only in the EVTAVIK version and only if PersAnrGRV was actually
                    ' loaded. Its load above swallows errors, so the table may be absent, hence
                    ' the Nothing check.
                    If PrConst.EVTAVIKVersion AndAlso reportfields.Contains("PersAnrGRV") AndAlso Not (mdsRP.DataTable("PersAnrGRV") Is Nothing) Then
                        ' Suchausdruck (in der Version 2004 gibt es keine PersAnrGRV-Tabelle
                        dvRow = mdsRP.DataTable("PersAnrGRV").DefaultView
                        dvRow.RowFilter = "Persid=" + personID.ToString
                        ' mdsPersonen may also lack PersAnrGRV; in that case only the view filter
                        ' is set.
                        If Not (mdsPersonen.DataTable("PersAnrGRV") Is Nothing) Then
                            For Each dtaPersRow In mdsPersonen.DataTable("PersAnrGRV").Rows   ' der neue Dataset   
                                If dtaPersRow.RowState() <> DataRowState.Deleted Then
                                    dtaRowDyn = mdsRP.DataTable("PersAnrGRV").NewRow
                                    dtaRowDyn.ItemArray = dtaPersRow.ItemArray
                                    ' nicht tatsächlicher DataAdapter, nur um update zu erhalten
                                    mdsRP.DataTable("PersAnrGRV").Rows.Add(dtaRowDyn)
                                End If
                            Next
                        End If
                    End If
                Catch e As Exception
                    MsgBox("Fehler in Zeile 502: " + e.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End Try

            End If

            ' Reached after Bestand, Mandant or a successful Person load, with or without the
            ' merge.
            Return mdsRP

        Catch e As Exception
            ' After this message the function ends without a Return statement, so its result is
            ' Nothing.
            MsgBox("Fehler in Zeile 490: " + e.Message + vbCrLf + e.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        Finally
            ' Runs on every exit from the Try, including the early Return Nothing paths, and
            ' closes the shared hpr5Conn if it is still open.
            If Not GlobalVars.hpr5Conn.isClosed Then
                GlobalVars.hpr5Conn.CloseConn()
            End If
        End Try

    End Function

End Class
