' Lets the user pick an existing Bestand by its Stichtag from the SQLBestand table, or create a
' new one, and hands the choice back through the Friend fields SQLBestandsName, SQLBestandStichtag
' and cancel once the form closes. init must run first: it stores the connection and the syspar
' table and decides which panel is shown. Choosing a Stichtag fills the Bestand list, and choosing
' a Bestand fills the info fields. A list with a single entry selects itself, which chains both
' steps. Creating a Bestand inserts its row, copies syspar and RGVorlagen rows onto its new id,
' then reloads the selection view.
Imports System.Text
Friend Class frmSQLBestand

    Friend SQLBestandsName As String = ""
    Friend SQLBestandStichtag As String
    ''' <summary>
    ''' Starts True, so closing the form any way other than cmdOpen or a successful cmdNew reports a
    ''' cancel.
    ''' </summary>
    Friend cancel As Boolean = True

    ''' <summary>
    ''' Overwritten by every query in this form, so it only holds the result of the latest load.
    ''' </summary>
    Private dtSQLBestand As DataTable
    ''' <summary>
    ''' Source of the syspar rows that cmdNew_Click copies onto a newly created Bestand.
    ''' </summary>
    Private dtSysPar As DataTable
    Private hpr5Conn As clsConn


    ''' <summary>
    ''' p = "neu" shows only the new-Bestand panel and loads no lists. "lesend" loads the Stichtag
    ''' list and hides cmdScreenNeu. Any other value shows the selection panel and loads the same
    ''' list.
    ''' </summary>
    Friend Sub init(ByVal p As String, ByVal pdtSysPar As DataTable, ByVal phpr5Conn As clsConn)
        Dim dr As DataRow
        Dim ds As clsMultiDS

        dtSysPar = pdtSysPar
        hpr5Conn = phpr5Conn

        Me.lblServer.Text = hpr5Conn.source & "/" & hpr5Conn.db

        If p = "neu" Then
            Me.pnlnew.Location = Me.pnlSelect.Location
            Me.pnlnew.Visible = True
            Me.pnlSelect.Visible = False
        ElseIf p = "lesend" Then

            Me.cmdScreenNeu.Visible = False
            dr = Nothing
            ' Grouping on both Stichtag and StichtagText lists each date once, newest first, even
            ' though only the text is selected.
            ds = New clsMultiDS("SELECT stichtagText FROM SQLBestand group by Stichtag,stichtagText ORDER BY Stichtag DESC", "SQLBestand", hpr5Conn, False, Nothing, False)
            dtSQLBestand = ds.DataTable("SQLBestand")
            Me.lstStichtag.Items.Clear()
            Me.lstBestand.Items.Clear()
            For Each dr In dtSQLBestand.Rows
                Me.lstStichtag.Items.Add(dr("StichtagText"))
            Next
            ' An empty list disables cmdOpen; cmdScreenNeu_Click enables it again.
            If Me.lstStichtag.Items.Count = 0 Then
                Me.cmdOpen.Enabled = False
            End If
            Try
                ' After the loop dr still holds the last row, which is the only one here. Setting
                ' Text selects that item and fires lstStichtag_SelectedIndexChanged, which loads
                ' the Bestand list. Any error is swallowed.
                If Me.lstStichtag.Items.Count = 1 Then
                    Me.lstStichtag.Text = dr("StichtagText")
                End If
            Catch ex As Exception
            End Try

        Else
            Me.pnlnew.Visible = False
            Me.pnlSelect.Visible = True
            dr = Nothing
            ' Same loading as the "lesend" branch, except that cmdScreenNeu stays visible.
            ds = New clsMultiDS("SELECT stichtagText FROM SQLBestand group by Stichtag,stichtagText ORDER BY Stichtag DESC", "SQLBestand", hpr5Conn, False, Nothing, False)
            dtSQLBestand = ds.DataTable("SQLBestand")
            Me.lstStichtag.Items.Clear()
            Me.lstBestand.Items.Clear()
            For Each dr In dtSQLBestand.Rows
                Me.lstStichtag.Items.Add(dr("StichtagText"))
            Next
            If Me.lstStichtag.Items.Count = 0 Then
                Me.cmdOpen.Enabled = False
            End If
            Try
                If Me.lstStichtag.Items.Count = 1 Then
                    Me.lstStichtag.Text = dr("StichtagText")
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub frmSQLBestandOpen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 510
        Me.Height = 310
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcancel.Click
        ' Clears both outputs so a caller never sees a stale selection after a cancel.
        SQLBestandsName = ""
        SQLBestandStichtag = ""
        cancel = True
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click

        ' Both lists need a selection; the outputs are only written once both checks pass.
        If Me.lstBestand.Text = "" Then
            MsgBox("Bestand auswählen", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If
        If Me.lstStichtag.Text = "" Then
            MsgBox("Stichtag auswählen", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If
        SQLBestandsName = Me.lstBestand.Text
        SQLBestandStichtag = Me.lstStichtag.Text
        cancel = False
        Me.Close()
    End Sub

    Private Sub lstStichtag_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstStichtag.SelectedIndexChanged
        Dim dr As DataRow = Nothing
        ' Single quotes in the text are doubled before being embedded in the SQL string. The query
        ' runs even with no selection, but the list is only refilled when an item is selected.
        Dim ds As New clsMultiDS("SELECT Bestand,stichtagText FROM SQLBestand WHERE StichtagText='" & Replace(lstStichtag.Text, "'", "''") & "' ORDER BY Stichtag DESC", "SQLBestand", hpr5Conn, False, Nothing, False)
        dtSQLBestand = ds.DataTable("SQLBestand")
        ' Clears the figures of the previously chosen Bestand before the list is refilled.
        leereInfoFelder()
        If lstStichtag.SelectedIndex > -1 Then
            Me.lstBestand.Items.Clear()
            For Each dr In dtSQLBestand.Rows
                Me.lstBestand.Items.Add(dr("Bestand"))
            Next
            Try
                ' A single Bestand is selected automatically, which fires
                ' lstBestand_SelectedIndexChanged and fills the info fields.
                If lstBestand.Items.Count = 1 Then
                    Me.lstBestand.Text = dtSQLBestand.Rows(0)("Bestand")
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcance.Click
        ' Returns to the selection panel without reloading the lists.
        Me.pnlSelect.Visible = True
        Me.pnlnew.Visible = False
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
    End Sub

    Private Sub txtSichtag_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSichtag.TextChanged
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Dim drEreg As DataRow
        Dim dr As DataRow
        Dim dt As DataTable
        Dim dt2 As DataTable
        Dim ds As clsMultiDS

        ' Checks run in order: a valid date, then the trimmed name is not empty (so "  " counts as
        ' empty), then the name is at most 250 characters.
        If Not IsDate(Me.txtSichtag.Text) Then
            MsgBox("Stichtag falsch", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Me.txtSichtag.Focus()
            Exit Sub
        End If
        Me.txtName.Text = Me.txtName.Text.Trim
        If Me.txtName.Text = "" Then
            MsgBox("Bestandname fehlt", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Me.txtName.Focus()
            Exit Sub
        End If
        If Me.txtName.TextLength > 250 Then
            MsgBox("Bestandname zu lang", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
            Exit Sub
        End If

        ' Duplicate check on the Bestand and Stichtag pair. The loaded table, which is empty when
        ' there is no duplicate, also supplies the schema for the new row.
        ds = New clsMultiDS("SELECT * FROM SQLBestand WHERE Bestand='" & Replace(Me.txtName.Text, "'", "''") & "' AND Stichtag='" & Replace(Me.txtSichtag.Text, "'", "''") & "'", "SQLBestand", hpr5Conn, False, Nothing, False)
        dt = ds.DataTable("SQLBestand")
        If dt.Rows.Count > 0 Then
            MsgBox("Bestand '" & Me.txtSichtag.Text & "/" & Me.txtName.Text & "' bereits vorhanden!", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If
        drEreg = dt.NewRow
        drEreg("Bestand") = Me.txtName.Text
        ' Stichtag and StichtagText both receive the typed date text, so later lookups by
        ' StichtagText match exactly what the user entered.
        drEreg("Stichtag") = Me.txtSichtag.Text
        drEreg("StichtagText") = Me.txtSichtag.Text
        dt.Rows.Add(drEreg)
        ds.Update("SQLBestand")

        SQLBestandsName = Me.txtName.Text
        SQLBestandStichtag = Me.txtSichtag.Text
        Dim oSqlBestand As Object

        Try
            ' The new id is read back by name and StichtagText, because the insert went through
            ' the DataTable rather than a call that returns the id.
            oSqlBestand = hpr5Conn.CallSQL("SELECT id FROM SQLBestand WHERE bestand='" & Replace(SQLBestandsName, "'", "''") & "' AND Stichtagtext='" & Replace(SQLBestandStichtag, "'", "''") & "'", True, False)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 21261: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End Try
        Dim sqlSyspar As String
        ' A current SQLBestand of -1 or lower selects the syspar rows whose SQLBestand is NULL.
        If sqlServer.SQLBestand > -1 Then
            sqlSyspar = "select * from syspar WHERE sqlbestand=" & sqlServer.SQLBestand
        Else
            sqlSyspar = "select * from syspar WHERE SQLBestand is NULL"
        End If
        ds = New clsMultiDS(sqlSyspar, "syspar", hpr5Conn, False, Nothing, True)
        dt = ds.DataTable("syspar")

        ' Rows with code RELEASE or SQLBESTAND are skipped by their empty Case. STICHTAG is copied
        ' with wert set to the new date. Every other code is copied unchanged. All copies get the
        ' new id.
        For Each dr In dtSysPar.Rows
            drEreg = dt.NewRow
            Select Case dr("CODE").ToString.ToUpper
                Case "RELEASE"
                Case "SQLBESTAND"
                Case "Stichtag".ToUpper
                    drEreg.ItemArray = dr.ItemArray
                    drEreg("SQLBestand") = oSqlBestand
                    drEreg("wert") = Me.txtSichtag.Text
                    dt.Rows.Add(drEreg)
                Case Else
                    drEreg.ItemArray = dr.ItemArray
                    drEreg("SQLBestand") = oSqlBestand
                    dt.Rows.Add(drEreg)
            End Select
        Next
        ds.Update("syspar")

        Dim sqlRGVorlagen As String
        If sqlServer.SQLBestand > -1 Then
            sqlRGVorlagen = "select * from RGVorlagen WHERE sqlbestand=" & sqlServer.SQLBestand
        Else
            sqlRGVorlagen = "select * from RGVorlagen WHERE SQLBestand is NULL"
        End If
        ' The table is loaded twice. dt is the source, and dt2 from the second clsMultiDS receives
        ' the copies; ds now refers to that second instance, so Update writes dt2. For example,
        ' three templates for the current Bestand yield three new rows carrying the new id.
        ds = New clsMultiDS(sqlRGVorlagen, "RGVorlagen", hpr5Conn, False, Nothing, True)
        dt = ds.DataTable("RGVorlagen")

        ds = New clsMultiDS(sqlRGVorlagen, "RGVorlagen", hpr5Conn, False, Nothing, True)
        dt2 = ds.DataTable("RGVorlagen")
        For Each dr In dt.Rows
            drEreg = dt2.NewRow
            drEreg.ItemArray = dr.ItemArray
            drEreg("SQLBestand") = oSqlBestand
            dt2.Rows.Add(drEreg)
        Next
        ds.Update("RGVorlagen")
        ' After creation, FIXBestand runs and init("") switches back to the reloaded selection
        ' panel. The form stays open with the outputs already set.
        cancel = False
        FIXBestand()

        init("", dtSysPar, hpr5Conn)
    End Sub
    ''' <summary>
    ''' Acts only when some Mandant still has a NULL SQLBestand. It creates a Bestand named
    ''' 'unbenannt' using the syspar stichtag, reads its id, attaches every NULL row of eight tables
    ''' to it, and makes it the current SQLBestand.
    ''' </summary>
    Private Sub FIXBestand()
        Dim oSqlBestand As Object

        If hpr5Conn.CallSQL("SELECT Count(*) FROM Mandant WHERE SQLBestand is NULL", True, False) > 0 Then
            Dim stichtag As String = sysparFNC.getSysPar("stichtag", "")
            hpr5Conn.CallSQL("INSERT INTO SQLBestand (Bestand,stichtag,stichtagText)VALUES('unbenannt','" & stichtag & "','" & stichtag & "')", True, False)
            Try
                oSqlBestand = hpr5Conn.CallSQL("SELECT id FROM SQLBestand WHERE bestand='unbenannt' AND Stichtagtext='" & stichtag & "'", True, False)
            Catch ex As Exception
                MsgBox("Fehler in Zeile 21261: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                Exit Sub
            End Try


            ' Each update touches only rows still NULL, so rows already attached to a Bestand keep
            ' their id.
            hpr5Conn.CallSQL("Update elakte set SQLBestand=" & oSqlBestand & " WHERE SQLBestand is Null", True, False)
            hpr5Conn.CallSQL("Update Prognose set SQLBestand=" & oSqlBestand & "  WHERE SQLBestand is Null", True, False)
            hpr5Conn.CallSQL("Update RGVorlagen set SQLBestand=" & oSqlBestand & "  WHERE SQLBestand is Null", True, False)
            hpr5Conn.CallSQL("Update Syspar set SQLBestand=" & oSqlBestand & "  WHERE SQLBestand is Null", True, False)
            hpr5Conn.CallSQL("Update persJubAllgemein set SQLBestand=" & oSqlBestand & "  WHERE SQLBestand is Null", True, False)
            hpr5Conn.CallSQL("Update zinsvektor set SQLBestand=" & oSqlBestand & "  WHERE SQLBestand is Null", True, False)
            hpr5Conn.CallSQL("Update Mandant set SQLBestand=" & oSqlBestand & "  WHERE SQLBestand is Null", True, False)
            hpr5Conn.CallSQL("Update bhtarif set SQLBestand=" & oSqlBestand & "  WHERE SQLBestand is Null", True, False)

            ' Later lookups in cmdNew_Click that use sqlServer.SQLBestand now select rows by this
            ' id instead of by NULL.
            sqlServer.SQLBestand = oSqlBestand
        End If
    End Sub

    Private Sub txtSichtag_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSichtag.Validating
        PrAllg.normalize_date(sender)
    End Sub


    Private Sub lstBestand_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBestand.DoubleClick
        ' A double-click goes through cmdOpen, including its validation.
        Me.cmdOpen.PerformClick()
    End Sub
    Private Sub leereInfoFelder()
        Me.txtMandant.Text = ""
        Me.txtPerson.Text = ""
        Me.txtBarwert.Text = ""
        Me.txtTeilwert.Text = ""
        Me.txtID.Text = ""
    End Sub
    Private Sub lstBestand_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBestand.SelectedIndexChanged
        Dim oCount As Object
        Dim sqlSTR As New StringBuilder
        Dim oID As Object
        Dim SQLSTR2 As String

        Try
            leereInfoFelder()
            oID = hpr5Conn.CallSQL("SELECT id FROM SQLBESTAND WHERE StichtagText ='" & Replace(Me.lstStichtag.Text, "'", "''") & "' AND Bestand='" & Replace(lstBestand.Text, "'", "''") & "'", True, False)
            ' A Nothing result means no matching row. CallSQL can also return an Exception object
            ' instead of throwing one, and that message is shown.
            If oID Is Nothing Then Exit Sub
            If TypeOf oID Is Exception Then
                MsgBox(DirectCast(oID, Exception).Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Exit Sub
            End If
            Me.txtID.Text = oID
            ' Persons are counted through the ids of the Mandant rows belonging to this Bestand.
            oCount = hpr5Conn.CallSQL("SELECT COUNT(*) FROM Person WHERE mid in(SELECT id FROM Mandant WHERE SQLBestand=" & oID.ToString & ")", True, False)
            If Not oCount Is Nothing Then Me.txtPerson.Text = oCount
            oCount = hpr5Conn.CallSQL("SELECT COUNT(*) FROM Mandant WHERE SQLBestand=" & oID.ToString, True, False)
            If Not oCount Is Nothing Then Me.txtMandant.Text = oCount
            SQLSTR2 = "SELECT Sum(ErgBarwertVorsorge) from perserg WHERE persid in (SELECT id FROM Person WHERE mid in (SELECT id FROM Mandant WHERE SQLBestand=" & oID.ToString & "))"
            oCount = hpr5Conn.CallSQL(SQLSTR2, True, False)
            ' SUM over no rows yields DBNull, so both values are set to 0 and the Teilwert query,
            ' which covers the same rows, is skipped.
            If oCount Is DBNull.Value Then
                Me.txtBarwert.Text = 0
                Me.txtTeilwert.Text = 0
                Exit Sub
            End If
            If Not oCount Is Nothing Then Me.txtBarwert.Text = oCount
            SQLSTR2 = "SELECT Sum(ErgTeilwertVorsorge) from perserg WHERE persid in (SELECT id FROM Person WHERE mid in (SELECT id FROM Mandant WHERE SQLBestand=" & oID.ToString & "))"
            oCount = hpr5Conn.CallSQL(SQLSTR2, True, False)
            If oCount Is DBNull.Value Then
                Me.txtTeilwert.Text = "0" : Exit Sub
            End If
            If Not oCount Is Nothing Then Me.txtTeilwert.Text = oCount
        Catch ex As Exception
            MsgBox("Fehler in Zeile 237: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End Try
    End Sub

    Private Sub cmdScreenNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScreenNeu.Click
        ' Also enables cmdOpen, which init disables when no Stichtag exists.
        Me.pnlnew.Location = pnlSelect.Location
        Me.pnlnew.Visible = True
        pnlSelect.Visible = False
        Me.cmdOpen.Enabled = True
    End Sub
End Class
