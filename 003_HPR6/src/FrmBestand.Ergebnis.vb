' Fills the result grid from the "PersTW" table and marks the row whose year matches the Stichtag
' year from rechengrundlagen. It also drives the grid's context menu, which toggles column
' visibility, resets the headers and saves the layout. handle_sperre keeps one lock row in the
' Sperren table through its static variables, releasing the previous one before each new request.
' fillPnlBHT loads the aid tariff list and the related settings, then calls fillBhtGrid and
' fillBhtAlternativ to fill the alternative grids for insured persons and partners.
Imports System.ComponentModel

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    Private WithEvents ContextMenuGrdErgebnis As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ctxEAkteScannen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ctxEAkteHinzufuegen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents chkPrognoseZumStichtag As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Writes one grid row per "PersTW" row at the same index. Cell indices are fixed: columns 0–9
    ''' are always written, while 10–22 are written only when their glob_ flag is set. Numbers are
    ''' converted to text by numGRDergebnis.
    ''' </summary>
    Private Sub fill_grdErgebnis()
        Dim dr As DataRow
        Dim dt As DataTable
        Dim i As Integer
        Dim ri As DataGridViewRow
        Dim oZeile As Integer
        Dim s As String
        Dim stichtagJahr As Integer

        ' The year comes from the stored Stichtag when it parses as a date; otherwise the default
        ' Stichtag's year is used. For example, a Stichtag of 31.12.2023 gives 2023.
        s = rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag)
        If IsDate(s) Then
            stichtagJahr = Year(rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag))
        Else
            stichtagJahr = PrConst.defStichtag.Year

        End If

        dt = mdsPersonen.DataTable("PersTW")
        ' An empty table clears the grid and returns early, so the scroll step and the checkbox
        ' step below do not run.
        If dt.Rows.Count = 0 Then
            grdErgebnis.Rows.Clear()
            grdErgebnis.RowCount = 0
            Return
        End If
        grdErgebnis.RowCount = dt.Rows.Count
        ' i starts at -1 and is incremented first in the loop, so the first data row goes to grid
        ' row 0.
        i = -1

        Dim iStichtag As Boolean
        ' oZeile keeps the last row whose year matches. If no row matches it stays 0, and the grid
        ' scrolls to the top.
        oZeile = 0
        For Each dr In dt.Rows
            i = i + 1
            ri = grdErgebnis.Rows(i)
            ' Appending "" turns DBNull into an empty string, so both the cell and the IsDate
            ' check below cope with missing dates.
            ri.Cells(0).Value = dr("Stichtag") & ""
            iStichtag = False
            If IsDate(dr("Stichtag") & "") Then
                If stichtagJahr = Year(dr("Stichtag")) Then
                    oZeile = i
                    iStichtag = True
                End If
            End If
            If dr("dezalter") IsNot DBNull.Value Then
                ' The "N" format gives two decimals with the current culture's separators; for
                ' example, 45.5 becomes "45.50".
                ri.Cells(1).Value = Format(dr("dezalter"), "N")
            Else
                ri.Cells(1).Value = ""
            End If
            ri.Cells(2).Value = numGRDergebnis(dr("twg"))
            ri.Cells(3).Value = numGRDergebnis(dr("bwg"))
            ri.Cells(4).Value = numGRDergebnis(dr("bwa"))
            ri.Cells(5).Value = numGRDergebnis(dr("bwah"))
            ri.Cells(6).Value = numGRDergebnis(dr("bwi"))
            ri.Cells(7).Value = numGRDergebnis(dr("bwih"))
            ri.Cells(8).Value = numGRDergebnis(dr("bwh"))
            ri.Cells(9).Value = numGRDergebnis(dr("bwsg"))

            If glob_beih Then
                ri.Cells(10).Value = numGRDergebnis(dr("bht"))
                ri.Cells(11).Value = numGRDergebnis(dr("bhv"))
                ri.Cells(12).Value = numGRDergebnis(dr("bhh"))
            End If
            If glob_atz Then
                ri.Cells(13).Value = numGRDergebnis(dr("atz"))
                ' If one of these columns is missing, the exception skips every remaining ATZ cell
                ' in this row, and no message is shown.
                Try
                    ri.Cells(14).Value = numGRDergebnis(dr("atzerfrckstd"))
                    ri.Cells(15).Value = numGRDergebnis(dr("atzaufstck"))
                    ri.Cells(16).Value = numGRDergebnis(dr("atzeinmalaufw"))
                Catch exa As Exception

                End Try
            End If

            If glob_Jubilaeum Then
                ri.Cells(17).Value = numGRDergebnis(dr("twj"))

            End If
            If glob_prognose Then
                Try
                    ' A non-empty pfaktor is rounded to four places; for example, 1.023456 becomes
                    ' 1.0235. A value that cannot be rounded leaves the cell as it was.
                    If (Not dr("pfaktor") & "" = "") Then
                        ri.Cells(18).Value = Math.Round(dr("pfaktor"), 4)
                    Else
                        ri.Cells(18).Value = ""

                    End If
                Catch ex As Exception

                End Try

            Else
                ri.Cells(18).Value = ""

            End If


            If glob_zinsvektor Then
                Try
                    'Rechenzins
                    If IsNumeric(dr("Rechenzins") & "") Then
                        ri.Cells(19).Value = dr("Rechenzins") & ""
                    Else
                        ' die Zinsen werden nachträglich dazugeholt, wenn nicht schon berechnet ist
                        If vma.buf_VorsorgeZinsFuss = 0 Then
                            Dim drPers As DataRow = mdsPersonen.DataTable("Person").Rows(0)
                            Dim zinsPerson As Single
                            Dim ok_Vorsorge As Boolean = False
                            ' With no ZinsVorsorge on the person, -1 and ok_Vorsorge = False are
                            ' passed to the lookup instead of a rate.
                            If IsDBNull(drPers("ZinsVorsorge")) = False Then
                                zinsPerson = drPers("ZinsVorsorge")
                                ok_Vorsorge = True
                            Else
                                ok_Vorsorge = False
                                zinsPerson = -1
                            End If
                            Dim bclass As New cache
                            Dim drVorsorge As Collection
                            ' The Mandant id is resolved in two steps. A buffered 0 is replaced by
                            ' the id of the first Mandant row. A resulting -1 is replaced by the
                            ' Tag of the first selected list item, if there is one.
                            If buf_mid = 0 Then buf_mid = mdsPersonen.DataTable("Mandant").Rows(0)("id")
                            If buf_mid = -1 Then
                                If Me.lstMandanten.SelectedItems.Count <> 0 Then
                                    buf_mid = CInt(lstMandanten.SelectedItems(0).Tag)
                                End If
                            End If
                            drVorsorge = bclass.getVorsorgeZinsFussOhneBerechnung(buf_mid, zinsPerson, buf_sd_versregel, ok_Vorsorge)
                            buf_VorsorgeZinsFuss = drVorsorge("zins")
                        End If
                        ri.Cells(19).Value = buf_VorsorgeZinsFuss
                    End If
                Catch exR As Exception

                End Try
            End If


            ' In this block, errors on twg2/bwg2 are shown in a message box, while a missing
            ' Rechenzins2 is ignored silently.
            If glob_7jahreZins Then
                Try
                    ri.Cells(21).Value = numGRDergebnis(dr("twg2"))
                    ri.Cells(22).Value = numGRDergebnis(dr("bwg2"))
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
                Try
                    ri.Cells(20).Value = numGRDergebnis(dr("Rechenzins2"))
                Catch exR As Exception

                End Try
            End If

            If iStichtag Then
                ri.DefaultCellStyle.ForeColor = My.Settings.FarbeHevorhebung
            Else
                ri.DefaultCellStyle.ForeColor = Color.Black

            End If
        Next
        ' Setting the scroll position can throw, for instance when the row cannot be displayed.
        ' The error is ignored so that filling still finishes.
        Try
            grdErgebnis.FirstDisplayedScrollingRowIndex = oZeile
        Catch ex As Exception

        End Try


        Try
            ' The checkbox is reset first, so it stays unchecked when "perserg" has no rows, the
            ' value is empty, or the conversion to Boolean fails.
            chkPrognoseZumStichtag.Checked = False
            If mdsPersonen.DataTable("perserg").Rows.Count > 0 Then
                If mdsPersonen.DataTable("perserg").Rows(0)("mitPrognose") & "" <> "" Then
                    chkPrognoseZumStichtag.Checked = mdsPersonen.DataTable("perserg").Rows(0)("mitPrognose")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns "" for DBNull or for any value CInt cannot convert. Otherwise CInt rounds with
    ''' banker's rounding and "#,###" adds group separators: 1234567.5 gives "1,234,568" and 2.5
    ''' gives "2". Zero also gives "", because "#" shows no digit for 0.
    ''' </summary>
    Private Function numGRDergebnis(ByVal o As Object) As String
        If o Is DBNull.Value Then
            numGRDergebnis = ""
        Else
            Try
                numGRDergebnis = Format(CInt(o), "#,###")
            Catch ex As Exception
                numGRDergebnis = ""
            End Try
        End If

    End Function
    Private Sub ContextMenuGrdErgebnis_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextMenuGrdErgebnis.Closing
        ' The Close below raises Closing again; only the first call (AutoClose still False) acts.
        If ContextMenuGrdErgebnis.AutoClose Then Exit Sub
        Try
            ' The cursor is reset after the Try, so it returns to default even when saving fails.
            Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ContextMenuGrdErgebnis.AutoClose = True
            ContextMenuGrdErgebnis.Close()
            Application.DoEvents()

            ' The layout is saved only after the menu has closed, keyed by the Mandant id text
            ' shown in txt_mp_MandantId.
            StartModul.saveAnsicht(txt_mp_MandantId.Text, grdErgebnis)
        Catch ex As Exception

        End Try
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' After an item's check state is toggled, the grid columns are synchronised with menu items
    ''' from index 2 on. Item i controls column i-2; for example, item 5 controls column 3.
    ''' </summary>
    Private Sub ContextMenuGrdErgebnis_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuGrdErgebnis.ItemClicked
        Dim i As Integer = 0
        Dim ts As ToolStripMenuItem
        ' Items tagged "text" are labels, not column switches, so clicking one changes nothing.
        If e.ClickedItem.Tag = "text" Then Exit Sub

        Try
            ' If an item in the range is not a ToolStripMenuItem, the cast throws. The loop then
            ' stops, and the remaining columns keep their visibility.
            CType(e.ClickedItem, ToolStripMenuItem).Checked = Not CType(e.ClickedItem, ToolStripMenuItem).Checked
            For i = 2 To grdErgebnis.ColumnCount + 1
                ts = ContextMenuGrdErgebnis.Items(i)
                ' A hidden menu item always hides its column, whatever its check state.
                If ts.Visible Then
                    grdErgebnis.Columns(i - 2).Visible = ts.Checked
                Else
                    grdErgebnis.Columns(i - 2).Visible = False

                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ContextMenuGrdErgebnis_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuGrdErgebnis.Opening
        openContextMenuGrdErgebnis(ContextMenuGrdErgebnis, grdErgebnis)
    End Sub
    Private Sub ToolStripMenuGrdErgebnisReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuGrdErgebnisReset.Click
        Try
            Cursor = Cursors.WaitCursor
            ' The menu is closed only after the headers have been repainted and pending events
            ' processed.
            resetGrdErgebnis()
            Application.DoEvents()

            ContextMenuGrdErgebnis.Close()
        Catch ex As Exception

        End Try
        Cursor = Cursors.Default

    End Sub
    Private Sub resetGrdErgebnis()
        Try
            Cursor = Cursors.WaitCursor
            ' The spec has 20 semicolon-separated entries in the same order as cells 0–19 in
            ' fill_grdErgebnis. Each entry is "caption,width,flag", such as "Alter,45,True".
            ' Prognoseerhöhung and Rechenzins carry false, and cells 20–22 have no entry.
            ergebnis_HeadPaint(("Stichtag,75,True;Alter,45,True;Teilwert,65,True;Barwert,65,True;" & "BW AR,65,True;BW ARh,65,True;BW IR,65,True;BW IRh,65,True;BW HR,65,True;BW Stg,65,True;Teilw Beih,65,True;BW BeihVers,65,True;BW BeihEp,65,True;BW ATZ,65,True;ATZ ER,65,True;ATZ Auf,65,True;ATZ EA,65,True;TW Jub,50,True;Prognoseerhöhung ges.,80,false;Rechenzins,75,false").Split(";"), grdErgebnis)

            Application.DoEvents()

        Catch ex As Exception

        End Try
        Cursor = Cursors.Default

    End Sub

    Private Sub ContextMenuEakte_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuEakte.Opening
        ' "Anzeigen" needs a selected document. The add and scan entries follow the enabled state
        ' of their toolbar buttons.
        If grdEakte.SelectedItems.Count = 0 Then
            ctxEAkteAnzeigen.Enabled = False
        Else
            ctxEAkteAnzeigen.Enabled = True
        End If
        ctxEAkteHinzufuegen.Enabled = tlEakteOpenFile.Enabled
        ctxEAkteScannen.Enabled = tlEakteScannen.Enabled

    End Sub
    ''' <summary>
    ''' Holds at most one lock, stored in the statics vzNr/persNr. Each call first deletes the lock
    ''' it holds. A call with (-1, -1) only releases and returns True. Any other call tries to take
    ''' the lock for (mnr, pnr): it returns False if a row already exists, and True after inserting
    ''' its own row.
    ''' </summary>
    Private Function handle_sperre(ByVal mnr As Long, ByVal pnr As Long) As Boolean
        Static sDatum_Verwendungszweck As Integer = -1
        Static vzNr As Long = -1
        Static persNr As Long = -1
        Dim dr As DataRow
        Dim dt As DataTable
        Dim msD As clsMultiDS
        Dim s As String
        ' schutz auf benutzerberechtigung
        Try

            ' Without save permission the function returns True at once and neither releases nor
            ' takes a lock.
            If Not berechtigungSpeichern Then
                handle_sperre = True
                Exit Function
            End If
            ' Or is used, so the lock is released when either number is set.
            If vzNr > -1 Or persNr > -1 Then
                s = "Delete from Sperren where Mitglied = " & vzNr & " and PersNr = " & persNr
                hpr5Conn.CallSQL(s, True, True)
                vzNr = -1
                persNr = -1

            End If
            If mnr = -1 And pnr = -1 Then
                vzNr = mnr
                persNr = pnr
                handle_sperre = True
                Exit Function
            End If

            s = "Select * from Sperren where Mitglied = " & mnr & " and PersNr = " & pnr

            msD = New clsMultiDS(s, "Sperren", hpr5Conn, False, Nothing, True)
            dt = msD.DataTable("Sperren")
            ' Any row found belongs to another user, since our own row was deleted above. The
            ' statics stay at -1.
            If dt.Rows.Count > 0 Then
                StatusStripUnlockedIcon.Visible = False

                StatusStripLockedIcon.Visible = True

                mnuSystem.ForeColor = My.Settings.FarbeHevorhebung
                ' A pnr of -1 marks a lock on the whole Mandant rather than on one person, which
                ' selects the message text.
                If pnr = -1 Then
                    StatusStripLockedIcon.ToolTipText = "Mandant ist von " & dt.Rows(0)("Anwender") & " gesperrt"
                Else
                    StatusStripLockedIcon.ToolTipText = "Person ist von " & dt.Rows(0)("Anwender") & " gesperrt"

                End If

                show_msg(StatusStripLockedIcon.ToolTipText, Nothing, False, Microsoft.VisualBasic.MsgBoxStyle.Exclamation)
                handle_sperre = False
                Exit Function
            Else
                dr = dt.NewRow
                dr("Mitglied") = mnr
                dr("Persnr") = pnr
                dr("Datum") = Today
                ' The logged-in user name is stored when present; otherwise the registered user
                ' name is used. The value is cut to at most 50 characters below.
                If (angemeldeterBenutzer & "").Length > 0 Then
                    dr("Anwender") = angemeldeterBenutzer

                Else
                    dr("Anwender") = registrierterBenutzerName
                End If
                If (dr("anwender") & "").ToString.Length > 50 Then
                    dr("anwender") = dr("anwender").ToString.Substring(0, 50)
                End If
                dt.Rows.Add(dr)
                ' The statics are set only after Update. If Update throws, they stay at -1 and
                ' the function returns its default, False.
                msD.Update("Sperren")
                vzNr = mnr
                persNr = pnr
                sDatum_Verwendungszweck = sqlServer.SQLBestand
                StatusStripUnlockedIcon.Visible = True
                StatusStripLockedIcon.Visible = False
                mnuSystem.ForeColor = SystemColors.ControlText
                If pnr = -1 Then
                    StatusStripUnlockedIcon.ToolTipText = "Mandant kann bearbeitet werden"
                Else
                    StatusStripUnlockedIcon.ToolTipText = "Person kann bearbeitet werden"
                End If
                show_msg("", Nothing, False, Microsoft.VisualBasic.MsgBoxStyle.Exclamation)
                handle_sperre = True

            End If
        Catch ex As Exception
            ' On any error the return value keeps its default of False, so the caller treats the
            ' record as not lockable.
            show_msg("Fehler beim Sperren: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Reloads the tariff combo box, the stored tariff names and the three aid mode checkboxes from
    ''' the system parameters, then refills both aid grids.
    ''' </summary>
    Private Sub fillPnlBHT(ByVal colSysPar As Collection)
        Dim beihAlt As String = cmbBhtTabellen.SelectedText
        Try
            Dim msD As clsMultiDS
            Dim s As String
            ' When the SQLBestand value is -1 or less, tariffs of every Bestand are listed.
            If sqlServer.SQLBestand > -1 Then
                s = "Select Name,Id from BhTarif WHERE SQLBestand=" & sqlServer.SQLBestand & " order by Name"
            Else
                s = "Select Name,Id from BhTarif order by Name"
            End If
            msD = New clsMultiDS(s, "BhTarif", hpr5Conn, False, Nothing, False)
            Dim dtBht As DataTable = msD.DataTable("BhTarif")
            ' bhtDoNothing stays True while the combo box is rebound and its text set. It is
            ' cleared before the grid fills, and also in the error path so the flag is never left
            ' set.
            bhtDoNothing = True
            ' The data source is cleared first, so an empty tariff table leaves the combo box
            ' unbound instead of showing old rows.
            cmbBhtTabellen.DataSource = Nothing
            If dtBht.Rows.Count <> 0 Then

                cmbBhtTabellen.DisplayMember = "Name"
                cmbBhtTabellen.ValueMember = "id"
                cmbBhtTabellen.DataSource = dtBht
            End If
            s = sysparFNC.getSysPar("Beih-TarifBearb", "Beispieltarif")
            cmbBhtTabellen.Text = s
            s = sysparFNC.getSysPar("Beih-Tarif", "Beispieltarif")
            txtBeihlfeTarif.Text = s

            bhtDoNothing = False
            Call fillBhtGrid()
            Call fillBhtAlternativ()

            txtRgBeihilfeausgaben.Text = sysparFNC.getSysPar("Beihilfeausgaben", "0")
            ' The stored strings such as "False" are converted to Boolean. A value that cannot be
            ' converted throws, and the error message is shown.
            chkBeihAllgemein.Checked = sysparFNC.getSysPar("BeihAllgemein", "False")

            chkBeihAlternativ.Checked = sysparFNC.getSysPar("BeihAlternativ", "False")
            ' "Getrennt" is checked exactly when neither of the other two modes is checked. If
            ' both others are checked, all three end up as Allgemein and Alternativ checked,
            ' Getrennt unchecked.
            chkBeihGetrennt.Checked = (Not chkBeihAllgemein.Checked And Not chkBeihAlternativ.Checked)
        Catch ex As Exception
            show_msg("Fehler beim Laden der Beihilfe Tabellennamen!", Nothing, True, Microsoft.VisualBasic.MsgBoxStyle.Exclamation)
            bhtDoNothing = False
        End Try

    End Sub
    ''' <summary>
    ''' Fills the insured-person grid and the partner grid in the same way, from BhtAlternativ rows
    ''' filtered by Typ. Each grid row holds the ID, Jahr, Anzahl and Zahlungen values.
    ''' </summary>
    Private Sub fillBhtAlternativ()
        Dim msD As clsMultiDS
        Dim dtv As DataTable
        Dim i As Integer
        Dim neueDr As DataRow
        Dim dr As DataRow
        Dim ind As Integer
        Dim ri As DataGridViewRow

        grdBeihAlternativVers.Rows.Clear()
        msD = New clsMultiDS("SELECT * FROM BhtAlternativ WHERE Typ='Versicherter'", "BhtAlternativ",
                         hpr5Conn, False, Nothing, False)
        dtv = msD.DataTable("BhtAlternativ")
        ' With no stored rows, three rows are created for the three years before the Stichtag
        ' year; a Stichtag in 2024 gives 2023, 2022 and 2021. These rows are only added to the
        ' local table, so their ID and amounts are empty.
        If dtv.Rows.Count = 0 Then
            For i = 1 To 3
                neueDr = dtv.NewRow()
                neueDr("Jahr") = CDate(rechengrundlagen.getSettetRG("Stichtag", Now)).Year - i
                dtv.Rows.Add(neueDr)
            Next
        End If
        For Each dr In dtv.Rows
            ind = grdBeihAlternativVers.Rows.Add()
            ri = grdBeihAlternativVers.Rows(ind)
            ri.Cells(0).Value = dr("ID")
            ri.Cells(1).Value = dr("Jahr")
            ri.Cells(2).Value = dr("Anzahl")
            ri.Cells(3).Value = dr("Zahlungen")

        Next
        dtv = Nothing

        grdBeihAlternativAng.Rows.Clear()
        msD = New clsMultiDS("SELECT * FROM BhtAlternativ WHERE Typ='Partner'", "BhtAlternativ",
                         hpr5Conn, False, Nothing, False)

        dtv = msD.DataTable("BhtAlternativ")
        ' Same three-year default as for the insured person, here for the partner rows.
        If dtv.Rows.Count = 0 Then
            For i = 1 To 3
                neueDr = dtv.NewRow()
                neueDr("Jahr") = CDate(rechengrundlagen.getSettetRG("Stichtag", Now)).Year - i
                dtv.Rows.Add(neueDr)
            Next
        End If
        For Each dr In dtv.Rows
            ind = grdBeihAlternativAng.Rows.Add()
            ri = grdBeihAlternativAng.Rows(ind)
            ri.Cells(0).Value = dr("ID")
            ri.Cells(1).Value = dr("Jahr")
            ri.Cells(2).Value = dr("Anzahl")
            ri.Cells(3).Value = dr("Zahlungen")

        Next
        dtv = Nothing

    End Sub
End Class
