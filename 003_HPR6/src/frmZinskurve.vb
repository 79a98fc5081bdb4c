' Edits an interest curve of one row per year, holding a rate and an optional second rate, stored
' in table zinsVektor. Call init before the form loads, because the query it builds is used both
' for loading the grid and for saving. Saving checks every grid row, stores the apply flag as a
' system parameter, deletes the stored rows and writes the grid back as new rows.
Option Strict Off
Option Explicit On
Friend Class frmZinskurve
    Public Sub New()
        InitializeComponent()
    End Sub

    Dim Jahr As Integer
    Dim sql As String = ""

    Private Sub frmZinskurve_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fillPnlZinskurve()
    End Sub
    ''' <summary>
    ''' Any SQLBestand of -1 or lower means no filter on bestand, so all rows of the table are read
    ''' and, on saving, deleted.
    ''' </summary>
    Friend Sub init(berechnungsJahr As Integer)
        Me.Jahr = berechnungsJahr
        If sqlServer.SQLBestand > -1 Then
            sql = "SELECT * FROM zinsVektor WHERE SQLBestand=" & sqlServer.SQLBestand & " ORDER BY jahr"
        Else
            sql = "SELECT * FROM zinsVektor ORDER BY jahr"
        End If
    End Sub
    Private Sub fillPnlZinskurve()
        ' Only the display is affected: second-rate values are still loaded and saved while the
        ' column is hidden.
        If Not glob_7jahreZins Then
            DataGridView1.Columns(colZins2.Name).Visible = False
        End If

        Dim r As DataRow
        Dim t As DataTable
        Dim i As Integer = 0

        chkAnwenden.Checked = CBool(getSysPar("zinsKurveAnwenden", "False"))

        Dim ds As clsMultiDS
        Dim sqlstr As String
        ' If the first query fails for any reason, the table and its two indexes are created and
        ' the query runs again. An error on that retry is not caught here.
        Try
            ds = New clsMultiDS(sql, "zinsvektor", hpr5Conn, False, Nothing, False)
        Catch ex As Exception
            hpr5Conn.CallSQL("CREATE table zinsVektor (id counter primary key not null,jahr smallint not null, wert single, wert2 single, SQLBestand int)", True, True)
            Application.DoEvents()
            sqlstr = "CREATE UNIQUE INDEX [IX_zinsVektor] ON zinsVektor([jahr] Asc)WITH DISALLOW NULL"
            hpr5Conn.CallSQL(sqlstr, True, False)
            sqlstr = "CREATE NONCLUSTERED INDEX [IX_Zinsvektor_SQLBestand] ON [Zinsvektor] ([SQLBestand] Asc)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)"
            hpr5Conn.CallSQL(sqlstr, True, False)
            ds = New clsMultiDS(sql, "zinsvektor", hpr5Conn, False, Nothing, False)
        End Try

        With DataGridView1
            .Rows.Clear()
            t = ds.DataTable("zinsvektor")
            ' Example with Jahr 2024: rows for 2024 and earlier, and for 2030 and later, are gray,
            ' while 2025 to 2029 keep the default color.
            For Each r In t.Rows
                .Rows.Add()

                If IsNumeric(r.Item("jahr")) Then
                    If r.Item("jahr") <= Jahr Then
                        .Rows(i).DefaultCellStyle.ForeColor = Color.Gray
                    End If
                    If r.Item("jahr") > Jahr + 5 Then
                        .Rows(i).DefaultCellStyle.ForeColor = Color.Gray
                    End If
                End If
                .Rows(i).Cells(colJahr.Name).Value = r.Item("Jahr")
                .Rows(i).Cells(colZins.Name).Value = r.Item("wert")
                .Rows(i).Cells(colZins2.Name).Value = r.Item("wert2")
                i += 1
            Next
        End With
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpeichern.Click
        Dim r As DataRow
        Dim t As DataTable
        Dim v As DataView
        Dim i As Integer = 0

        Dim berechjahr As Integer

        ' A row is skipped when both its year and cell index 1 are empty. Any other row needs a
        ' year that Int turns into a whole number from 2010 to 2050, and a rate from -5 to 20.
        ' Otherwise saving stops before anything is written.
        For Each dg As DataGridViewRow In DataGridView1.Rows
            If dg.Cells(colJahr.Name).Value & "" = "" And dg.Cells(1).Value & "" = "" Then
            Else
                If Not IsNumeric(dg.Cells(colJahr.Name).Value) Then
                    MsgBox("Jahr muss nummerisch sein", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Exit Sub
                Else
                    dg.Cells(colJahr.Name).Value = Int(dg.Cells(colJahr.Name).Value)
                    If dg.Cells(colJahr.Name).Value < 2010 Or dg.Cells(colJahr.Name).Value > 2050 Then
                        MsgBox("Jahr nicht zulässig", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                        Exit Sub
                    End If
                End If
                If Not IsNumeric(dg.Cells(colZins.Name).Value) Then
                    MsgBox("Zins muss nummerisch sein", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Exit Sub
                End If
                If dg.Cells(colZins.Name).Value < -5 Or dg.Cells(colZins.Name).Value > 20 Then
                    MsgBox("Wert nicht zulässig", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    Exit Sub
                End If
            End If
        Next

        Call setSysPar("zinsKurveAnwenden", CStr(chkAnwenden.Checked))

        berechjahr = CDate(getRGa("Stichtag", PrConst.defStichtag)).Year

        ' After this delete, the reload below returns no rows, so every grid row becomes a new
        ' record and rows removed from the grid leave the database.
        hpr5Conn.CallSQL("DELETE FROM zinsvektor" & If(sqlServer.SQLBestand > -1, " WHERE SQLBestand=" & sqlServer.SQLBestand, ""), False, False)

        Dim ds As clsMultiDS
        ds = New clsMultiDS(sql, "zinsvektor", hpr5Conn, False, Nothing, False)

        t = ds.DataTable("zinsvektor")
        v = t.DefaultView

        For Each dg As DataGridViewRow In DataGridView1.Rows
            If IsNumeric(dg.Cells(colJahr.Name).Value & "") Then
                berechjahr = dg.Cells(colJahr.Name).Value
                ' A match here is a row already added for the same year, so a year that appears
                ' twice in the grid becomes one record holding the last row's values.
                v.RowFilter = "jahr=" & berechjahr
                If v.Count = 0 Then
                    r = t.NewRow
                    t.Rows.Add(r)
                    If sqlServer.SQLBestand > -1 Then
                        r.Item("SQLBestand") = sqlServer.SQLBestand
                    End If
                Else
                    r = v.Item(0).Row
                End If

                r.Item("jahr") = berechjahr
                If IsNumeric(dg.Cells(colZins.Name).Value & "") Then
                    r.Item("wert") = dg.Cells(colZins.Name).Value
                Else
                    r.Item("wert") = DBNull.Value
                End If
                If IsNumeric(dg.Cells(colZins2.Name).Value & "") Then
                    r.Item("wert2") = dg.Cells(colZins2.Name).Value
                Else
                    r.Item("wert2") = DBNull.Value
                End If
            End If
        Next

        ' Only the new rows are written here, because the delete above has already run against the
        ' database.
        ds.Update("zinsVektor")
        Me.Close()
    End Sub
End Class
