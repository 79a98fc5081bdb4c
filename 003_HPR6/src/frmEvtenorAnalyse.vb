' Updates an Excel template from an HPR database. The user picks the database and the template,
' ticks Mandanten in the grid, can add a category per Mandant, and chooses the year and either
' Barwert or Teilwert. cmdStart then runs bg_DoWork on the BackgroundWorker, which builds a
' Mandant ID filter and drives EvtenorExcel through its load, compare and write steps before
' closing it. The progress and completion handlers report status and unlock the UI. aktConn is
' shared by the grid loader, the worker and the separate consistency analysis, which lists
' suspicious persons in frmLog.
Imports HPR6.GlobalVars

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports System.Windows.Forms

Public Class frmEvtenorAnalyse

    ''' <summary>
    ''' Stays Nothing until bg_DoWork creates it, and keeps the last instance after a run. Both
    ''' cmdStop and bg_ProgressChanged check it for Nothing before use.
    ''' </summary>
    Private evtenorExcel As EvtenorExcel = Nothing
    ''' <summary>
    ''' Open connection to whichever database ladeMandanten last loaded into the grid; the worker
    ''' and the analysis query both read from it.
    ''' </summary>
    Private aktConn As clsConn
    ''' <summary>
    ''' Copied from cmbjahr on the UI thread in cmdStart_Click, so the worker does not read the
    ''' combo itself.
    ''' </summary>
    Friend jahr As Integer

    ''' <summary>
    ''' Offers only the previous and the current year. In November and December the current year is
    ''' preselected, otherwise the previous one.
    ''' </summary>
    Private Sub EvtenorAnalyse_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting the text fires txtNewPath_TextChanged, so the Start button state is checked
        ' right away.
        txtNewPath.Text = hpr5Conn.db

        ladeMandanten()

        cmbjahr.Items.Clear()
        cmbjahr.Items.Add(Now.Year - 1)
        cmbjahr.Items.Add(Now.Year)
        If Now.Month >= 11 Then
            cmbjahr.Text = Now.Year
        Else
            cmbjahr.Text = Now.Year - 1
        End If
    End Sub


    Private Sub cmdNewPathSearch_Click(sender As Object, e As EventArgs) Handles cmdNewPathSearch.Click

        txtNewPath.Text = openFileDialog("Neuen Bestand öffnen", "HPR-Bestand | *.mdb;*.accdb")
        ' The grid lists the Mandanten of the chosen database, as bg_DoWork looks them up there.
        If File.Exists(txtNewPath.Text) Then ladeMandanten()
    End Sub

    ''' <summary>
    ''' Replaces aktConn with a fresh connection to txtNewPath and adds one grid row per Mandant.
    ''' Column 0 is the tick (default True), 1 is Mitglied, 2 is the name and 3 is an empty category
    ''' cell the user may fill.
    ''' </summary>
    Private Sub ladeMandanten()
        aktConn = getConnection(txtNewPath.Text)

        'Lade Mandanten und befülle Grid
        grdMandanten.Rows.Clear()
        Dim mds As New clsMultiDS("SELECT * FROM Mandant", _
                                  "Mandant", aktConn, False, Nothing, False)
        For Each row As DataRow In mds.DataTable("Mandant").Rows
            grdMandanten.Rows.Add(True, row("Mitglied"), row("MandantName"), "")
        Next
        mds = Nothing
    End Sub

    Private Sub cmdTemplatePathSearch_Click(sender As Object, e As EventArgs) Handles cmdTemplatePathSearch.Click
        txtTemplatePath.Text = openFileDialog("Vorlage öffnen", "Excel | *.xlsx")
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, FileName is an empty string, so the path box is cleared and the
    ''' TextChanged handlers disable Start.
    ''' </summary>
    Private Function openFileDialog(title As String, filter As String) As String
        Dim dialog As New OpenFileDialog
        Dim result As String
        dialog.Title = title
        dialog.Filter = filter
        dialog.ShowDialog()

        result = dialog.FileName

        If Not result Is Nothing Then
            Return result
        Else
            Return ""

        End If
    End Function

    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        ' Locks the inputs before the worker starts, so Start cannot call RunWorkerAsync again
        ' while the worker is busy.
        changeUI(True)
        jahr = CInt(cmbjahr.Text)
        bg.RunWorkerAsync()

    End Sub

    Private Sub cmdStop_Click(sender As Object, e As EventArgs) Handles cmdStop.Click
        ' Stop only works once the worker has created evtenorExcel.
        If evtenorExcel IsNot Nothing Then
            evtenorExcel.stopActions()
        End If
    End Sub

    Private Sub bg_DoWork(sender As Object, e As DoWorkEventArgs) Handles bg.DoWork
        ' Ticked IDs are appended with a trailing comma and closed afterwards. For example, IDs 3
        ' and 7 give "MID IN (3,7,)", and the Replace turns that into "MID IN (3,7)".
        Dim akt_mandantenfilter As String = "MID IN ("
        ' Maps a Mandant ID to the category typed in grid column 3; Mandanten with a blank
        ' category get no entry.
        Dim mandantenkategorie As New Dictionary(Of Integer, String)
        Dim mds As New clsMultiDS("SELECT * FROM Mandant", _
                                  "Mandant", aktConn, False, Nothing, False)
        Dim rv As DataView = mds.DataTable("Mandant").DefaultView
        Dim alle_mandanten As Boolean = True

        For Each row As DataGridViewRow In grdMandanten.Rows
            If CBool(row.Cells(0).Value) Then

                'Mandantenauswahl
                Dim mitglied As String = row.Cells(1).Value.ToString.Trim
                ' Single quotes in Mitglied are doubled so the DataView filter expression stays
                ' valid; the first matching Mandant row supplies the ID.
                rv.RowFilter = "Mitglied='" & mitglied.Replace("'", "''") & "'"
                akt_mandantenfilter &= rv.Item(0)("ID") & ","

                'Mandantenkategorie auslesen
                Dim kategorie As String = row.Cells(3).Value.ToString.Trim
                If kategorie <> "" Then
                    mandantenkategorie.Add(rv.Item(0)("ID"), kategorie)
                End If
            Else
                ' A single unticked row marks the selection as partial. The flag is passed to
                ' every EvtenorExcel step and triggers the warning below.
                alle_mandanten = False
            End If
        Next
        akt_mandantenfilter &= ")"
        akt_mandantenfilter = akt_mandantenfilter.Replace(",)", ")")

        ' With a partial selection, persons missing from the database cannot be told apart from
        ' persons in unselected Mandanten. The user must confirm this. On Cancel the worker ends
        ' normally, and RunWorkerCompleted restores the UI.
        If Not alle_mandanten Then
            If MsgBox("Achtung! Es werden nur Personen im Excel aktualisiert, welche in der" & vbCrLf & _
                      "HPR-Datenbank in den ausgewählten Mandanten vorhanden sind." & vbCrLf & _
                   "Letztjährig vorhandene Personen, die nicht mehr in der Daten-" & vbCrLf & _
                   "bank vorhanden sind, können nicht als Abgang erkannt werden", vbOKCancel) = vbCancel Then
                Return
            End If
        End If

        ' Until this assignment evtenorExcel is Nothing, so Stop has no effect while the filter
        ' is built or the warning is open.
        evtenorExcel = New EvtenorExcel(txtTemplatePath.Text, aktConn, bg, rbBarwert.Checked, akt_mandantenfilter, mandantenkategorie)
        ' The Excel persons are loaded first, then the database persons for the chosen year, so
        ' findOldPeople can compare both before anything is written. close runs after
        ' writeDataToExcel returns or any step fails.
        Try
            evtenorExcel.loadAvailablePersonsFromExcel(alle_mandanten)
            evtenorExcel.loadPersonsFromDatabase(jahr, alle_mandanten)
            evtenorExcel.findOldPeople()
            evtenorExcel.writeDataToExcel(alle_mandanten)
        Finally
            evtenorExcel.close()
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread. The percentage drives the bar, and the text comes from EvtenorExcel's
    ''' current message.
    ''' </summary>
    Private Sub bg_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bg.ProgressChanged
        pbStatus.Value = e.ProgressPercentage
        If evtenorExcel IsNot Nothing Then
            lblStatus.Text = evtenorExcel.getMessage
        End If
    End Sub

    ''' <summary>
    ''' Any exception from bg_DoWork arrives here in e.Error, after the Finally block has already
    ''' closed the Excel object.
    ''' </summary>
    Private Sub bg_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bg.RunWorkerCompleted
        pbStatus.Value = 0
        changeUI(False)
        If e.Error IsNot Nothing Then
            MsgBox("Fehler bei Übertragung: " & e.Error.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Logs in as admin with HPRDB.hppw and the provider that HPRDB picks for this file, then sets
    ''' the provider and connection string on the connection and opens it. The caller receives an
    ''' open connection.
    ''' </summary>
    Private Function getConnection(db As String) As clsConn

        'HPR5-DB anpassen
        Dim hpr5Login As New clsLogin("admin", HPRDB.hppw, _
                                      "", db, HPRDB.getProvider(db), _
                                      "", _
                                      False, False)

        Dim aktConn As clsConn = hpr5Login.GetConn

        aktConn.Provider = HPRDB.getProvider(db)

        aktConn.SetConn(hpr5Login.GetConnStr)
        aktConn.OpenConn()
        Return aktConn
    End Function

    ''' <summary>
    ''' True locks all inputs and enables only Stop; False reverses this. cmdStart is re-enabled
    ''' here without the file check done in ggf_enable_uebertragung.
    ''' </summary>
    Private Sub changeUI(work As Boolean)
        cmdNewPathSearch.Enabled = Not work
        cmdTemplatePathSearch.Enabled = Not work

        grdMandanten.Enabled = Not work
        rbBarwert.Enabled = Not work
        rbTeilwert.Enabled = Not work

        cmdStart.Enabled = Not work
        cmdStop.Enabled = work

    End Sub

    Private Sub cmdanalyse_Click(sender As Object, e As EventArgs) Handles cmdanalyse.Click
        ' Five UNION ALL parts, each returning Gruppe, MandantName, PersNr, Name, Versorgungsart,
        ' Personengruppe and Bemerkungen. The "Wechsler" part lists persons whose note and Mandant
        ' name (or Personengruppe and Versorgungsart) disagree about "wechsler". The "Verstorben"
        ' part does the same for "verstorben". The three "allg. Fehler" parts list PersTW rows for
        ' the chosen year where bwg+twg is 0, persons with no PersTW row at all, and persons whose
        ' Status is not 'OK'. AND binds tighter than OR, so each AND pair is one alternative. The
        ' year is inserted through CInt, so only a number reaches the SQL.
        Dim sql As String = "SELECT 'Wechsler' as Gruppe, Mandant.MandantName, " & _
                                "Person.PersNr, Person.Name, Person.Versorgungsart, " & _
                                "Person.Personengruppe, Person.Bemerkungen " & _
                            "FROM (Person INNER JOIN Mandant ON " & _
                                "Person.MID = Mandant.Id) " & _
                            "WHERE  " & _
                                "(Person.Bemerkungen LIKE '%wechsler%') " & _
                                    "AND (Mandant.MandantName NOT LIKE '%wechsler%') " & _
                                "OR " & _
                                "(Person.Bemerkungen NOT LIKE '%wechsler%') " & _
                                    "AND (Mandant.MandantName LIKE '%wechsler%') " & _
                                "OR " & _
                                "(Person.Bemerkungen LIKE '%wechsler%') " & _
                                    "AND ((Person.Versorgungsart NOT LIKE '%Beamtenversorgung%') " & _
                                    "OR(Person.Personengruppe NOT LIKE '%ehem. Aktive(r)%')) " & _
                                "or  " & _
                                "(Person.Bemerkungen LIKE '%wechsler%') " & _
                                    "AND (Person.Personengruppe NOT LIKE '%ehem. Aktive(r)%') " & _
                                "OR " & _
                                "(Person.Bemerkungen NOT LIKE '%wechsler%') " & _
                                    "AND (Person.Personengruppe LIKE '%ehem. Aktive(r)%') " & _
                        "union all " & _
                            "SELECT 'Verstorben' as gruppe, Mandant.MandantName, " & _
                                "Person.PersNr, Person.Name, Person.Versorgungsart, " & _
                                "Person.Personengruppe, " & _
                                "Person.Bemerkungen " & _
                            "FROM (Person INNER JOIN Mandant ON " & _
                                "Person.MID = Mandant.Id) " & _
                            "WHERE  " & _
                                "(Person.Bemerkungen LIKE '%verstorben%') " & _
                                    "AND (Mandant.MandantName NOT LIKE '%verstorben%') " & _
                                "OR " & _
                                "(Person.Bemerkungen NOT LIKE '%verstorben%') " & _
                                    "AND (Mandant.MandantName LIKE '%verstorben%') " & _
                        "union all " & _
                            "SELECT 'allg. Fehler' AS Gruppe, " & _
                                "Mandant.MandantName, Person.PersNr, Person.Name, " & _
                                "Person.Versorgungsart, Person.Personengruppe, " & _
                                "'kein Barwert/Teilwert' as Bemerkungen " & _
                            "FROM   " & _
                                "(Person INNER JOIN Mandant ON " & _
                                "Person.MID = Mandant.Id) " & _
                            "WHERE  " & _
                                "(Person.ID IN                   " & _
                                "(SELECT PersId FROM PersTW WHERE " & _
                                "(format(Stichtag, 'yyyy') = " & CInt(cmbjahr.Text) & ") AND (bwg + twg = 0)))  " & _
                        "union all " & _
                            "SELECT 'allg. Fehler' AS Gruppe, " & _
                                "Mandant.MandantName, Person.PersNr, Person.Name, " & _
                                "Person.Versorgungsart, Person.Personengruppe, " & _
                                "'kein Berechnung' as Bemerkungen " & _
                            "FROM   " & _
                                "(Person INNER JOIN Mandant ON " & _
                                "Person.MID = Mandant.Id) " & _
                            "WHERE  " & _
                                "(Person.ID not IN                   " & _
                                "(SELECT PersId FROM PersTW ))" & _
                        "union all " & _
                            "SELECT 'allg. Fehler' AS Gruppe, " & _
                                "Mandant.MandantName, Person.PersNr, Person.Name, " & _
                                "Person.Versorgungsart, Person.Personengruppe, " & _
                                "'Berechnungsstatus: ' & Person.Status AS Bemerkungen " & _
                            "FROM   " & _
                                "(Person INNER JOIN Mandant ON " & _
                                "Person.MID = Mandant.Id) " & _
                            "WHERE " & _
                                "(Person.Status <> 'OK')   "
        Try
            Dim dt As DataTable
            Dim mds As New clsMultiDS(sql, "Analyse", aktConn, False, Nothing, False)

            dt = mds.DataTable("Analyse")
            ' An empty result means no part of the query matched, so only a message is shown and
            ' frmLog is not opened.
            If dt.Rows.Count = 0 Then
                MsgBox("Kein Problem im zu übertragenden Bestand festgestellt")
                Exit Sub
            End If
            Dim frm As New frmLog
            frm.dgvLog.DataSource = dt
            frm.ShowDialog()
        Catch ex As Exception
            MsgBox("Fehler bei Analyse: " & ex.ToString)
        End Try
    End Sub

    Private Sub txtNewPath_TextChanged(sender As Object, e As EventArgs) Handles txtNewPath.TextChanged
        ggf_enable_uebertragung()
    End Sub

    Private Sub txtTemplatePath_TextChanged(sender As Object, e As EventArgs) Handles txtTemplatePath.TextChanged
        ggf_enable_uebertragung()
    End Sub

    ''' <summary>
    ''' Start is enabled only while both the template and the database path point to existing files.
    ''' Both TextChanged handlers call this.
    ''' </summary>
    Public Sub ggf_enable_uebertragung()
        If File.Exists(txtTemplatePath.Text) Then
            If File.Exists(txtNewPath.Text) Then
                cmdStart.Enabled = True
            Else
                cmdStart.Enabled = False
            End If
        Else
            cmdStart.Enabled = False
        End If
    End Sub

End Class
