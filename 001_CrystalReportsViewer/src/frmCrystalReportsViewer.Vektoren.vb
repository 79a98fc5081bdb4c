' Builds a typed dataset of persons with their yearly vector values, builds Crystal Reports logon
' info from the connection string, and handles category and preview events on the viewer form.
' fillDSVektoren loads three tables through one clsMultiDS, then walks each person's PersVek rows
' year by year, copies values with fillData and passes each year's row to addRow, which keeps it
' only when a BW value is non-zero. getLogOnInfo picks an ODBC Access setup or a plain server
' setup. The preview handler resolves the Mandant list, calls listenDruck and then decides whether
' archiving is allowed.
Imports System.Data.SqlClient

Partial Public Class frmCrystalReportsViewer
    Inherits Form

    ''' <summary>
    ''' Walks every area, section and report object of the late-bound document and returns the
    ''' section holding the first object whose Name equals name, or Nothing if none matches; an
    ''' error on one object is printed and the scan goes on.
    ''' </summary>
    Private Function getSectionByName(ByVal name As String, ByVal doc As Object) As Object

        For Each area In doc.ReportClientDocument.ReportDefController.ReportDefinition.Areas
            For Each sec In area.Sections
                For Each rob In sec.ReportObjects
                    Try
                        Console.WriteLine(rob.Name)
                        If rob.Name = name Then
                            Return sec
                        End If
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try
                Next
            Next
        Next
        Return Nothing
    End Function

    Private Function fillDSVektoren(Optional ByVal mid As Integer = -1, Optional ByVal pid As Integer = -1) As dsVektoren
        Dim where = ""

        ' -1 means no filter; if both are given, the pid clause replaces the mid clause, e.g.
        ' mid=3, pid=7 gives " WHERE p.id=7".
        If Not mid = -1 Then
            where = " WHERE p.mid=" & mid
        End If

        If Not pid = -1 Then
            where = " WHERE p.id=" & pid
        End If

        Dim ds As New dsVektoren
        Dim mds As New clsMultiDS("SELECT p.id as PId, p.PersNr as PNummer, p.Name as PName, m.Mitglied as MNummer, m.MandantName as MName" & " FROM Person p INNER JOIN Mandant m On p.MID=m.id" & where,
                                  "Person", HPR5conn, False, Nothing, False)
        ' Ordering by Jahr keeps each person's filtered rows grouped by year, which the intJahr
        ' check below relies on.
        mds.Add("SELECT * FROM PersVek ORDER BY Jahr", "PersVek", False, Nothing, False)
        ' PersTW is loaded whole and narrowed in memory per person and year.
        mds.Add("SELECT * FROM PersTW", "PersTW", False, Nothing, False)
        Dim vPerson As DataView
        Dim intJahr As Integer
        For Each rPers As DataRow In mds.DataTable("Person").Rows

            Dim rPerson = ds.Person.NewPersonRow
            rPerson.ID = rPers("PId")
            rPerson.PName = rPers("PName")
            rPerson.PNummer = rPers("PNummer")
            rPerson.MName = rPers("MName")
            rPerson.MNummer = rPers("MNummer")
            ds.Person.Rows.Add(rPerson)

            vPerson = mds.DataTable("PersVek").DefaultView
            vPerson.RowFilter = "PersId=" & rPerson.ID
            ' Reset per person so the first year of every person is always handled.
            intJahr = 0
            For Each rPersVek As DataRowView In vPerson

                Dim rVek = ds.Vektoren.NewVektorenRow

                Dim vPersWo As DataView = mds.DataTable("PersTW").DefaultView

                ' Limits PersTW to this person's rows with Stichtag from 1 January to 31 December
                ' of the row's year; only the first match is used below.
                vPersWo.RowFilter = "PersId=" & rPerson.ID & " AND Stichtag >= #1.1." & rPersVek("Jahr") & "# and Stichtag <= #12.31." & rPersVek("Jahr") & "#"
                rVek.PersId = rPerson.ID
                rVek.Jahr = rPersVek("Jahr")
                ' Each code fills column "Vektor" plus the code in upper case, e.g. "Arh" fills
                ' VektorARH.
                fillData(rVek, "Ar", mds.DataTable("PersVek"))
                fillData(rVek, "Arh", mds.DataTable("PersVek"))
                fillData(rVek, "Ir", mds.DataTable("PersVek"))
                fillData(rVek, "Irh", mds.DataTable("PersVek"))
                fillData(rVek, "Hr", mds.DataTable("PersVek"))
                fillData(rVek, "Sg", mds.DataTable("PersVek"))

                If Not vPersWo.Count = 0 Then
                    ' Concatenating 0 turns a DBNull into "0" and 12 into "012"; the string is
                    ' then converted implicitly to the column's type.
                    rVek.BWAR = 0 & (vPersWo(0)("bwa"))
                    rVek.BWARH = 0 & (vPersWo(0)("bwah"))
                    rVek.BWIR = 0 & (vPersWo(0)("bwi"))
                    rVek.BWIRH = 0 & (vPersWo(0)("bwih"))
                    rVek.BWHR = 0 & (vPersWo(0)("bwh"))
                    rVek.BWSG = 0 & (vPersWo(0)("bwsg"))
                End If

                ' Only the first PersVek row of a year creates a row, since fillData already
                ' looked up all six codes for that year; e.g. rows 2020 Ar, 2020 Ir, 2021 Ar try
                ' rows for 2020 and 2021 only.
                If Not intJahr = rVek.Jahr Then
                    intJahr = rVek.Jahr
                    'Die Zeile wird nur hinzugefügt, wenn Werte erfasst sind.
                    addRow(rVek, ds)
                End If

            Next
        Next
        Return ds
    End Function

    Private Sub fillData(ByRef rVek As dsVektoren.VektorenRow, ByVal type As String, ByVal dtVek As DataTable)
        Dim dv = dtVek.DefaultView
        ' Filters by person, year and VektorArt and copies Wert from the first match; with no
        ' match the column is left as it was.
        dv.RowFilter = "PersId=" & rVek.PersId & " AND Jahr=" & rVek.Jahr & " AND VektorArt='" & type & "'"
        If Not dv.Count = 0 Then
            rVek("Vektor" & type.ToUpper) = dv(0)("Wert")
        End If
    End Sub

    Private Sub addRow(ByVal rVek As dsVektoren.VektorenRow, ByVal dsVektoren As dsVektoren)


        ' Same "0 &" prefix as when filling; if every BW value is 0 the new row is never attached
        ' and is dropped.
        If (0 & rVek.BWAR) <> 0 Or (0 & rVek.BWARH) <> 0 Or
           (0 & rVek.BWIR) <> 0 Or (0 & rVek.BWIRH) <> 0 Or
           (0 & rVek.BWHR) <> 0 Or (0 & rVek.BWSG) <> 0 Then
            'Wenn einer der BW Werte nicht 0 ist, dann sind sie ausgefüllt.
            dsVektoren.Vektoren.Rows.Add(rVek)
        End If

    End Sub

    Private Function getLogOnInfo()

        ' Splits the connection string into key/value pairs, skipping blank parts and parts that
        ' do not split into exactly two pieces; a repeated key makes d.Add throw.
        Dim s = conn.Split(";")
        Dim d As New Dictionary(Of String, String)
        Dim at As String()
        Dim sqlServerInfo

        For Each ds In s
            If Not ds.Trim = "" And ds.Contains("=") Then
                at = ds.Split("=")
                If at.Count = 2 Then
                    d.Add(at(0).Trim, at(1).Trim)
                End If
            End If
        Next

        ' On 64-bit or with an .accdb file, logon goes through the ODBC Access driver, whose
        ' connection string is nested as QE_LogonProperties inside the attributes object.
        If is64Bit Or HPR5conn.db.ToLower.EndsWith(".accdb") Then

            Dim accessInfo
            accessInfo = crlb.newObject("CrystalDecisions.Shared.DbConnectionAttributes", Nothing)
            accessInfo.Collection.Set("Connection String", "Driver={Microsoft Access Driver (*.mdb, *.accdb)};Dbq=" & HPR5conn.db & ";Uid=Admin;Pwd=" & hppw() & ";")

            'Login Informationen für die Datenquelle werden in dieser Einstellung konfiguriert.
            sqlServerInfo = crlb.newObject("CrystalDecisions.Shared.DbConnectionAttributes", Nothing)
            With sqlServerInfo.Collection
                .Set("UseDSNProperties", False)
                .Set("Database DLL", "crdb_odbc.dll")
                .Set("QE_DatabaseName", String.Empty)
                .Set("QE_DatabaseType", "ODBC (RDO)")
                .Set("QE_LogonProperties", accessInfo)
                .Set("QE_ServerDescription", String.Empty)
                .Set("QE_SQLDB", True)
                .Set("SSO Enabled", False)
            End With

            Dim sqlServerLoginInfo
            sqlServerLoginInfo = crlb.newObject("CrystalDecisions.Shared.TableLogOnInfo", Nothing)
            With sqlServerLoginInfo
                .ConnectionInfo.DatabaseName = HPR5conn.db
                .ConnectionInfo.UserID = "Admin"
                .ConnectionInfo.Password = hppw()
                .ConnectionInfo.Attributes = sqlServerInfo
                .ConnectionInfo.Type = crlb.getEnumValue("CrystalDecisions.Shared.ConnectionInfoType", "CRQE")
            End With
            Return sqlServerLoginInfo
        Else
            Dim sqlServerLoginInfo = crlb.newObject("CrystalDecisions.Shared.TableLogOnInfo", Nothing)
            ' Data Source serves as both database and server name; if the key is missing, the
            ' lookup throws.
            sqlServerLoginInfo.ConnectionInfo.DatabaseName = d("Data Source")
            sqlServerLoginInfo.ConnectionInfo.ServerName = d("Data Source")
            sqlServerLoginInfo.ConnectionInfo.UserID = ""
            sqlServerLoginInfo.ConnectionInfo.Password = hppw()

            Return sqlServerLoginInfo
        End If


    End Function
    ''' <summary>
    ''' The tab is disabled and DoEvents lets the form repaint before the report list is filled; the
    ''' filter panel is enabled only for "Bestand" and "Mandant". Errors are swallowed so the tab
    ''' and cursor are always restored before getFavoriten runs.
    ''' </summary>
    Private Sub cmbKategorie_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbKategorie.SelectedIndexChanged
        tabCrx.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Try

            fillCmbReports(cmbKategorie.Text)
            Select Case cmbKategorie.Text
                Case "Bestand", "Mandant"
                    pnlFilter.Enabled = True
                Case Else
                    pnlFilter.Enabled = False
            End Select
        Catch ex As Exception

        End Try
        tabCrx.Enabled = True
        Me.Cursor = Cursors.Default

        getFavoriten()

    End Sub

    Private Sub btnVorschau_Click(sender As Object, e As EventArgs) Handles cmdVorschau.Click

        Dim mandanten As String

        Try

            tabCrx.Enabled = False
            Application.DoEvents()

            Try

                kategorie = cmbKategorie.Text
                ' A form-level mid wins unless blank or "-1"; otherwise the last saved Mandanten
                ' are used, and an empty result becomes "-1".
                If Not String.IsNullOrWhiteSpace(mid) AndAlso mid <> "-1" Then
                    mandanten = mid
                Else
                    mandanten = My.Settings.LetzteMandanten
                End If
                If String.IsNullOrWhiteSpace(mandanten) Then mandanten = "-1"

                listenDruck(kategorie, mdsPersonen, mandanten)


                If option_eakte AndAlso rptViewer.ReportSource IsNot Nothing AndAlso cmbKategorie.Text <> "Bestand" Then
                    ' Archiving needs the option, a loaded report, a category other than "Bestand"
                    ' and exactly one saved Mandant, i.e. no ";" in the setting.
                    cmdArchive.Enabled = My.Settings.LetzteMandanten.Split(";").Length = 1
                Else
                    cmdArchive.Enabled = False
                End If

            Catch ex As Exception
                MsgBox("Fehler in Zeile 1652: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical)

            End Try
        Catch ex As Exception

            MsgBox("Fehler in Zeile 1656: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical)
        End Try
        ' Runs after both handlers, so the tab is re-enabled even after an error message.
        tabCrx.Enabled = True

    End Sub

End Class
