' Helper routines for the stock form, all working on the form instance held in globFrmBestand. The
' client list is loaded from the Mandant table using column layouts from the saved list-view
' settings, and the result grid is laid out from a layout string of "key,width,visible" entries.
' Other routines build and fill the yearly vector grid, check the user grid and a person's
' buffered master data, and write the jubilee grid back into its DataTable. komprimiereMDB,
' backupMDB and backupRichttafel copy or compact the database files through komprimieren, which
' closes the shared connection of the source file first. Two selection handlers keep their
' highlighted indexes in Static lists between calls.
#Region "Imports"

Imports System.Data.OleDb

#End Region ' Imports

Module frmBestandFunc
#Region "Funktionen Mandanten"
    ''' <summary>
    ''' The form every routine in this module reads and writes. It must be assigned before any of
    ''' those routines runs; until then each access through it fails with a NullReferenceException.
    ''' </summary>
    Friend globFrmBestand As FrmBestand
    ''' <summary>
    ''' Clears and reloads lstMandanten from the Mandant table and returns False after showing a
    ''' message if any step fails. Each entry in the saved column layout is split on "," and its
    ''' first part is used as a database column name. If the list has no column headers yet, the
    ''' routine returns True at once and leaves both the items and the visibility untouched.
    ''' </summary>
    Friend Function mandantenFillLstVw() As Boolean
        Dim lstVw As ListView = globFrmBestand.lstMandanten
        Dim result As Boolean

        Dim colx As String()
        Dim colCount As Integer
        Dim sortorderComparer As System.Collections.IComparer

        sortorderComparer = Nothing
        Dim tab As clsMultiDS
        Dim dt As DataTable

        Dim sqlMandant As String
        Dim initials As String()
        Dim colIdx As Integer

        Dim selIndexes As ListView.SelectedIndexCollection

        Dim lstviewCols As String

        Try
            ' The setting is a ";"-separated list of column entries. For example,
            ' "Mnr,60;MandantName,200" gives colx two entries, and their first comma parts are
            ' "Mnr" and "MandantName".
            lstviewCols = HPRSettings.getListViewSetting("lstMandanten")
            colx = lstviewCols.Split(";")
            colCount = colx.Length

            ' A list without headers has nothing to map the row fields onto, so loading is
            ' skipped.
            If lstVw.Columns.Count = 0 Then
                'create lstVw with columns-headings
                Return True
            Else
                result = True
                Try
                    selIndexes = lstVw.SelectedIndices

                    ReDim initials(colCount - 1)
                    ' The items are cleared before the query runs. If the query or the row mapping
                    ' fails, the list stays empty or only partly filled, and the caller gets
                    ' False.
                    lstVw.Items.Clear()

                    For colIdx = 0 To colCount - 1
                        initials(colIdx) = colx(colIdx).Split(",")(0)
                    Next

                    ' Access reads every client row. On the server the rows are filtered by
                    ' SQLBestand: the value -1 selects the rows where the field is null, and any
                    ' other value is appended to the filter as a number.
                    If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                        sqlMandant = "Select * from Mandant"
                    Else
                        If sqlServer.SQLBestand = -1 Then
                            sqlMandant = "Select * from Mandant WHERE SQLBestand IS Null"
                        Else
                            'both Conditions unclear (sqlServer.SQLBestand = -1 should be sqlServer.SQLBestand  = NULL)
                            sqlMandant = "Select * from Mandant WHERE SQLBestand=" & sqlServer.SQLBestand
                        End If
                    End If

                    tab = New clsMultiDS(sqlMandant, "Mandant", GlobalVars.hpr5Conn, False, Nothing, True)

                    dt = tab.DataTable("Mandant")

                    ' The current sorter is detached while the rows are added, so the list is not
                    ' re-sorted on every Add. The Finally block restores it even when loading
                    ' fails.
                    sortorderComparer = lstVw.ListViewItemSorter

                    lstVw.ListViewItemSorter = Nothing

                    For Each dr As DataRow In dt.Rows
                        Call mandantenAddLstItem(colx, dr)
                    Next

                Catch ex As Exception
                    ' Failures from the query or from mandantenAddLstItem land here. Failures from
                    ' reading the layout setting are caught by the outer handler instead.
                    MsgBox("Fehler in Zeile 730: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    result = False
                Finally
                    ' If no sorter was set, the form's own sort routine runs with the saved index,
                    ' but only when a saved sort order exists. Otherwise the items stay in query
                    ' order.
                    If sortorderComparer IsNot Nothing Then
                        lstVw.ListViewItemSorter = sortorderComparer
                    Else
                        If My.Settings.mandantSortOrder <> "" Then globFrmBestand.mandantenSortieren(My.Settings.MandantSortIndex)
                    End If
                End Try
            End If

        Catch ex As Exception
            result = False
            MsgBox("Fehler in Zeile 79: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")

        Finally

        End Try

        'LOAD finished
        lstVw.Visible = True

        ' The list is made visible on both the success and the failure path. Only the early return
        ' for a list without headers skips this step.
        Return result
    End Function

#End Region

#Region "Funktionen Rechengrundlagen"

    ''' <summary>
    ''' Builds one list item from a data row and appends it to lstMandanten. The first layout entry
    ''' gives the item text. Each later entry with a non-empty column name adds a subitem named
    ''' after that column, and entries with an empty name are skipped. Because of this skipping,
    ''' subitem positions can differ from column positions. For example, with cols {"Mnr,60", ",0",
    ''' "MandantName,200"} the item gets the text of Mnr and a single subitem MandantName at subitem
    ''' index 1.
    ''' </summary>
    Friend Sub mandantenAddLstItem(ByVal cols As String(), ByVal dr As DataRow)
        Try
            Dim colCount As Integer = cols.Length
            Dim value As String
            Dim lstItem As ListViewItem
            Dim subitm As ListViewItem.ListViewSubItem
            Dim colIdx As Integer
            Dim ini As String
            Dim lstVw As ListView = globFrmBestand.lstMandanten

            ini = cols(0).Split(",")(0)
            If ini.Length > 0 Then
                ' A name that is not a column of the row throws an ArgumentException. ToString on
                ' DBNull returns an empty string, so null fields display as blank text.
                value = dr.Item(ini).ToString
                If IsDBNull(value) Then
                    value = ""
                End If
            Else
                value = ""
            End If
            lstItem = New ListViewItem(value)
            With lstItem
                ' The id is stored as a string, and findMandantLstIndex later compares this Tag
                ' with a Long id through late binding.
                .Tag = CStr(dr.Item("id"))
                ' Naming subitem 0 lets other code look up the first column by the name
                ' "Mitglied".
                .SubItems(0).Name = "Mitglied"
            End With
            'Beginning with sec col

            For colIdx = 1 To colCount - 1
                ini = cols(colIdx).Split(",")(0)
                If ini.Length > 0 Then
                    value = dr.Item(ini).ToString
                    If IsDBNull(value) Then
                        value = ""
                    End If

                    subitm = New ListViewItem.ListViewSubItem
                    With subitm
                        .Name = ini
                        .Text = value.ToString
                        .Tag = CStr(dr.Item("id"))
                    End With
                    lstItem.SubItems.Add(subitm)
                End If
            Next
            lstVw.Items.Add(lstItem)
        Catch ex As Exception
            ' The exception is passed on to mandantenFillLstVw, which shows a message and stops
            ' adding rows.
            Throw ex
        End Try

    End Sub

#End Region ' Funktionen Rechengrundlagen

    ''' <summary>
    ''' Centers the first matching panel on the selected tab. A direct Panel child tagged "Panel" or
    ''' "Container" is used at once. Otherwise, inside each direct Panel child in turn, the first
    ''' child tagged "Panel" is used. Children that are not Panels are ignored. The person-data tab
    ''' is left alone.
    ''' </summary>
    Friend Sub centerActivePanel(ByVal tabControl1 As TabControl)

        If tabControl1.SelectedTab.Name = "tabPersonenDaten" Then Exit Sub

        Dim pnl As Control
        Dim pnl_x As Control
        For Each pnl_x In tabControl1.SelectedTab.Controls

            If TypeOf pnl_x Is Panel Then
                If pnl_x.Tag = "Panel" OrElse pnl_x.Tag = "Container" Then
                    ' pnl_x is declared as Control, and the TypeOf check above makes the
                    ' conversion to Panel for centerPanel succeed.
                    centerPanel(pnl_x, tabControl1)
                    Exit Sub

                Else
                    ' A nested panel with this name is treated like the person-data tab itself,
                    ' and the search ends without centering anything.
                    If pnl_x.Name = "tabPersonenDaten" Then Exit Sub
                    For Each pnl In pnl_x.Controls

                        If pnl.Tag = "Panel" Then
                            centerPanel(pnl, tabControl1)
                            Exit Sub
                        End If

                    Next
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Uses integer division. For example, a tab of height 500 with a panel of height 300 gives a
    ''' Top of (200 \ 2) - 13 = 87. A tab of width 800 with a panel of width 600 gives a Left of 100
    ''' - 7 = 93. A panel larger than the tab gets negative coordinates. Any exception is ignored.
    ''' </summary>
    Private Sub centerPanel(ByVal pnl As Panel, ByVal tabControl1 As TabControl)
        Try
            pnl.Top = (tabControl1.Height - pnl.Height) \ 2 - 13
            pnl.Left = (tabControl1.Width - pnl.Width) \ 2 - 7
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Checks the user-administration grid and returns False after a message when a rule is broken.
    ''' ColumnIndex -1 means a full check before saving: it also requires a password for every named
    ''' user on Access and at least one admin. A positive ColumnIndex marks the edited column, whose
    ''' cell in the current row is blanked when the licence count is exceeded.
    ''' </summary>
    Friend Function proofGrdBenutzer(ByVal ColumnIndex As Integer, ByVal grdBenutzerVerwaltung As DataGridView) As Boolean
        Dim BenutzerAdmin As Boolean = False
        Dim anzBen As Integer = 0
        ' A grid that cannot take focus, for example because it is hidden or disabled, fails the
        ' check without a message.
        If Not grdBenutzerVerwaltung.CanFocus Then Return False
        ' With one row or none, every rule is skipped and True is returned, including the admin
        ' rule of the full check.
        If grdBenutzerVerwaltung.Rows.Count > 1 Then
            For Each row As DataGridViewRow In grdBenutzerVerwaltung.Rows
                ' Rows with an empty user name are neither counted nor checked. This includes the
                ' grid's placeholder row for new entries.
                If Not row.Cells("Benutzername").Value Is Nothing Then
                    If row.Cells("Benutzername").Value.ToString.Length > 0 Then
                        If Not row.Cells("Admin") Is Nothing Then
                            If row.Cells("Admin").Value Then
                                BenutzerAdmin = True
                            End If
                        End If
                        ' Each named user counts against the licence, whether or not the user is
                        ' an admin.
                        anzBen += 1

                        ' Passwords are checked only on Access and only in the full check. The
                        ' first user without a password ends the check.
                        If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS AndAlso ColumnIndex = -1 Then
                            If row.Cells("Kennwort").Value Is Nothing Then
                                MsgBox("Bei Person " & row.Cells("Benutzername").Value.ToString & " fehlt das Kennwort." & vbNewLine & "Speichervorgang fehlgeschlagen!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                                Return False
                            ElseIf row.Cells("Kennwort").Value.ToString.Length = 0 Then
                                MsgBox("Bei Person " & row.Cells("Benutzername").Value.ToString & " fehlt das Kennwort." & vbNewLine & "Speichervorgang fehlgeschlagen!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                                Return False
                            End If
                        End If
                    End If
                End If
            Next row

            ' For example, with noOfLicences 3 and four named rows, anzBen reaches 4 and the check
            ' fails. A ColumnIndex of 0 is not blanked, because only values above 0 are.
            If anzBen > GlobalVars.noOfLicences Then
                MsgBox("Ihre Lizenz erlaubt nur " & GlobalVars.noOfLicences & " Benutzer mit aktivierten Berechtigungen", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                If ColumnIndex > 0 Then grdBenutzerVerwaltung.CurrentRow.Cells(ColumnIndex).Value = ""
                Return False
            End If

            ' The admin rule applies only to the full check, so edits to single cells may leave
            ' the grid without an admin until it is saved.
            If ColumnIndex = -1 AndAlso Not BenutzerAdmin Then
                MsgBox("Mindestens ein Benutzer muß die Berechtigung 'Admin' besitzen.", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Return False
            End If
        End If

        Return True


    End Function


#Region "Versorgungell"

    ''' <summary>
    ''' Checks the buffered master data in vmb in a fixed order and stops at the first failure,
    ''' showing a message for it. A birth year below 1900 fails silently. As a side effect, an
    ''' invalid Anrechnungsbeginn is replaced by the entry date, and this change stays even when a
    ''' later check fails.
    ''' </summary>
    Friend Function plausiBVek() As Boolean
        ' Prüfung der Grunddaten
        ' Geburtsdatum  startet mit 1899!!

        If vmb.buf_gebdat.Year < 1900 Then
            Return False
        End If

        ' The entry date is held as text. Fewer than 10 non-blank characters count as empty, while
        ' a full "DD.MM.YYYY" value has exactly 10.
        If vmb.buf_eintritt.Trim.Length < 10 Then
            PrAllg.show_msg("Das Eintrittsdatum muß ausgefüllt sein.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If

        If Not PrAllg.isDatum(vmb.rgBerechnungsStichTag) Then
            PrAllg.show_msg("Der Stichtag in den Rechengrundlagen ist nicht korrekt eingetragen.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If
        If vmb.buf_sd_dv.Length = 0 Then
            PrAllg.show_msg("Es wurde keine Personengruppe angegeben.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If
        If vmb.buf_sd_versregel.Length = 0 Then
            PrAllg.show_msg("Es wurde keine Versorgungsart angegeben.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If

        If Not PrAllg.isDatum(vmb.buf_sd_abgdat) Then
            PrAllg.show_msg("Das Austrittdatum ist nicht korrekt eingetragen.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If
        If Not PrAllg.isDatum(vmb.buf_gebdat) Then
            PrAllg.show_msg("Das Geburtsdatum ist nicht korrekt eingetragen.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If

        If Not IsNumeric(vmb.buf_Altersrente_ab) Then
            PrAllg.show_msg("Das Renteneintrittsalter ist nicht korrekt eingetragen.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If

        If Not PrAllg.isDatum(vmb.buf_anrbeg) Then
            ' This default is written before the date-order checks, so the comparison at the end
            ' of the routine also sees the entry date.
            vmb.buf_anrbeg = vmb.buf_eintritt
        End If
        ' These comparisons mix the birth date with date strings through late binding. For
        ' example, a birth date in 1980 and an entry date in 1979 fail with the message below.
        If IsDate(vmb.buf_eintritt) AndAlso vmb.buf_gebdat > vmb.buf_eintritt Then
            PrAllg.show_msg("Das Eintrittsdatum kann nicht älter als das Geburtsdatum sein.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If
        If IsDate(vmb.buf_anrbeg) AndAlso vmb.buf_gebdat > vmb.buf_anrbeg Then
            PrAllg.show_msg("Das Datum Anrechnungsbeginn kann nicht älter als das Geburtsdatum sein.", Nothing, False, MsgBoxStyle.Exclamation)
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Writes one cell of the vector grid. The row argument is the column index and col selects the
    ''' kind of value. Kind 0 sets the column header, and kind 2 stores the value in the first row
    ''' and decides whether the column is shown. Kinds 1 and 3 do nothing. Indexes above 69 are
    ''' ignored, which matches the 70 columns built by buildGrid. Every exception is swallowed.
    ''' </summary>
    Friend Sub setTextMatrix(ByVal row As Integer, ByVal col As Integer, ByVal value As String, ByVal gebdat As String, ByVal grdBeamtenVektor As DataGridView)
        Dim grdBeam As DataGridView = grdBeamtenVektor

        Try
            If row > 69 Then Exit Sub

            'row = Spalte
            'col == Zeile
            Select Case col
                Case 0
                    grdBeam.Columns(row).HeaderText = value

                Case 1
                    'AnzeigenButton aktivieren
                Case 2 'Summe
                    ' The value is written only when the first row already has a cell at that
                    ' index.
                    If grdBeam.Rows(0).Cells.Count > row Then grdBeam.Rows(0).Cells(row).Value = value

                    ' The header is either a date or a year number; buildGrid writes year numbers.
                    ' A column whose year is before birth year + retirement age + 1 and that has a
                    ' value is shown. For example, a birth year of 1960 and buf_Altersrente_ab 65
                    ' give a limit of 2026, so the column "2025" with a value is shown.
                    If IsDate(grdBeam.Columns(row).HeaderText) Then
                        If Year(CDate(grdBeam.Columns(row).HeaderText)) < (CType(gebdat, Date).Year + vmb.buf_Altersrente_ab + 1) AndAlso grdBeam.Rows(0).Cells(row).Value <> "" Then
                            grdBeam.Columns(row).Visible = True
                        Else
                            Try
                                ' Past the limit, a column is shown only if the previous column's
                                ' value is below this one. For column 0 the index -1 throws, and
                                ' the column's visibility stays unchanged.
                                If grdBeam.Rows(0).Cells(row - 1).Value < value Then grdBeam.Columns(row).Visible = True Else grdBeam.Columns(row).Visible = False
                            Catch ex As Exception

                            End Try
                        End If
                    Else
                        ' In the year-header branch the column is first hidden past the limit. The
                        ' check below can then show it again when the previous value is smaller.
                        If CType(grdBeam.Columns(row).HeaderText, Double) < (CType(gebdat, Date).Year + vmb.buf_Altersrente_ab + 1) AndAlso grdBeam.Rows(0).Cells(row).Value <> "" Then
                            grdBeam.Columns(row).Visible = True
                        Else
                            grdBeam.Columns(row).Visible = False
                        End If
                        Try
                            If grdBeam.Rows(0).Cells(row - 1).Value < value Then grdBeam.Columns(row).Visible = True
                        Catch ex As Exception

                        End Try
                    End If
                Case 3
                    'abgedeckt in AnzeigenButton

            End Select
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Resets the vector grid to one row and 70 columns. Column 0 holds the row label, and columns
    ''' 1 to 69 are headed with consecutive years starting at the birth year. For example, a birth
    ''' date in 1960 gives headers "1960" through "2028", because the loop runs from 0 to 68.
    ''' </summary>
    Friend Sub buildGrid(ByVal gebdat As String, ByVal grdBeamtenVektor As DataGridView)
        Dim Max_Rente As Integer
        Dim Jahr As Integer
        ' This conversion is outside any Try, so a gebdat that is not a date throws to the caller
        ' before the grid is touched.
        Jahr = Year(CDate(gebdat))

        Try
            grdBeamtenVektor.Rows.Clear()
        Catch ex As Exception

        End Try
        Try
            grdBeamtenVektor.ColumnCount = 70

        Catch ex As Exception
            MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        grdBeamtenVektor.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grdBeamtenVektor.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        'Den Zeilennamen setzen
        Try
            ' A row is added only when none remains. If Rows.Clear failed above, the existing
            ' first row is reused.
            If grdBeamtenVektor.Rows.Count = 0 Then
                grdBeamtenVektor.Rows.Add()
                grdBeamtenVektor.Rows(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If
            ' Turning off the placeholder row keeps Rows(0) as the only data row that
            ' setTextMatrix and clearBeamtenVektorOnScreen work on.
            grdBeamtenVektor.AllowUserToAddRows = False


            grdBeamtenVektor.Columns(0).HeaderText = "Jahr"
            grdBeamtenVektor.Columns(0).Width = 65

            grdBeamtenVektor.Rows(0).Cells(0).Value = "Vektor (%)"

            grdBeamtenVektor.Columns(0).Visible = True

            With grdBeamtenVektor
                For Max_Rente = 0 To .Columns.Count - 2
                    .Columns(Max_Rente + 1).HeaderText = CStr(Jahr + Max_Rente)
                    .Columns(Max_Rente + 1).Width = 60


                Next Max_Rente
            End With

        Catch ex As Exception
            MsgBox("Fehler beim Erstellen der Tabelle!" & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try

    End Sub

    ''' <summary>
    ''' Blanks every value cell of the first two rows and leaves cell 0, the row label, unchanged.
    ''' With fewer than two rows, only the rows that exist are cleared.
    ''' </summary>
    Friend Sub clearBeamtenVektorOnScreen(ByVal grdBeamtenVektor As DataGridView)
        Dim colCount As Short
        If grdBeamtenVektor.Rows.Count > 0 Then
            With grdBeamtenVektor.Rows(0)
                For colCount = 0 To .Cells.Count - 2
                    .Cells(colCount + 1).Value = ""
                Next
            End With

            If grdBeamtenVektor.Rows.Count > 1 Then
                With grdBeamtenVektor.Rows(1)
                    For colCount = 0 To .Cells.Count - 2
                        .Cells(colCount + 1).Value = ""
                    Next
                End With
            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Saves a copy of the tables database DATA_MDB_RT to a file the user picks, named
    ''' data_lib\HPR5db2_YYYYMMDD.mdb by default. An existing file is deleted first, and the copy is
    ''' made through komprimieren, which shows its own message on failure.
    ''' </summary>
    Friend Sub backupRichttafel()
        Dim result As DialogResult
        Dim s_dia As New SaveFileDialog
        Dim today As Date
        today = Date.Today

        If Not System.IO.File.Exists(DATA_MDB_RT) Then
            MsgBox("Fehler: die Datei 'hpr5db2.mdb' im Verzeichnis 'Daten' ist nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End If


        With s_dia
            ' Right("0" & month, 2) pads the number to two digits. Month 3 becomes "03", while
            ' month 11 gives "011" and then "11".
            .FileName = data_lib & "\HPR5db2_" &
                today.Year &
                Right("0" & today.Month.ToString, 2) &
                Right("0" & today.Day.ToString, 2) &
                ".mdb"
            .DefaultExt = "mdb"
            .Title = "Datensicherung Individuelle Richttafeln"
            .Filter = " (*.mdb)|*.mdb"
            .OverwritePrompt = True
            result = s_dia.ShowDialog
        End With

        If result = DialogResult.Cancel Then Exit Sub

        ' Only a failure to delete the existing file jumps to Err_Behandlung. Failures inside
        ' komprimieren are reported there, and its result is not checked here.
        If Dir(s_dia.FileName, FileAttribute.Normal) <> "" Then
            On Error GoTo Err_Behandlung
            Kill(s_dia.FileName)
        End If

        ' komprimieren closes hpr5db2Conn before copying and does not reopen it.
        Call komprimieren(s_dia.FileName, DATA_MDB_RT)
        Exit Sub
Err_Behandlung:
        MsgBox("Die Datei '" & s_dia.FileName & "' kann nicht gelöscht werden.", MsgBoxStyle.Critical)
    End Sub


    ''' <summary>
    ''' Chooses a column layout for the result grid and hands it to ergebnis_HeadPaint. The row's
    ''' "Ansicht" field is used when per-calculation display is off and the field is set. Otherwise
    ''' the saved grdErgebnis setting is used when the system parameter grdErg0 is empty, and
    ''' failing that the 19 parameters grdErg0 to grdErg18.
    ''' </summary>
    Friend Sub grdErgebnis_head(ByVal dr As DataRow, ByVal grdErgebnis As DataGridView)

        Dim isJedeBerechnungOnLine As Boolean = CBool(getSysPar("AnsichtJeDB", True))

        'no good solution: Interim atz component .is not disposed - and start of HPR subsequently
        If vma.isInterimATZ Then Exit Sub

        Dim cols As String()

        ' Appending "" turns a DBNull field into an empty string, so a null Ansicht falls through
        ' to the other sources.
        If Not isJedeBerechnungOnLine AndAlso dr IsNot Nothing AndAlso dr.Item("Ansicht") & "" <> "" Then
            cols = dr.Item("Ansicht").Split(";")
        Else
            ' In Visual Basic an empty string compares equal to Nothing, so an empty or missing
            ' grdErg0 selects the saved setting.
            If getSysPar("grdErg0", "") = Nothing Then
                cols = My.Settings.grdErgebnis.Split(";")

            Else
                ' This source holds 19 entries. Columns 19 to 22 then keep the defaults that
                ' ergebnis_HeadPaint sets before it applies the layout.
                ReDim cols(18)
                Dim sysPars As Microsoft.VisualBasic.Collection
                sysPars = getSysParAllItems()
                For idx = 0 To 18
                    cols(idx) = sysPars("grdErg" & idx)
                Next idx

            End If
        End If
        ergebnis_HeadPaint(cols, grdErgebnis)

    End Sub

    ''' <summary>
    ''' Rebuilds the result grid with 23 columns. Each column gets a default header, tooltip and
    ''' visibility from the global feature flags, and its key is registered with its index. The
    ''' layout entries, each "key,width,visible", then set the width, display position and
    ''' visibility of known keys. Because of On Error Resume Next, a malformed entry only skips the
    ''' failing statement, and the rest of the layout is still applied.
    ''' </summary>
    Friend Sub ergebnis_HeadPaint(ByVal cols As String(), ByVal grdErgebnis As DataGridView)
        Dim idx As Integer
        Dim values As String()
        Dim field As String
        Dim counter As Integer
        Dim colN As DataGridViewColumn

        Dim sysParColIndexes As New Microsoft.VisualBasic.Collection

        'falsch! wenn nur ein Kundenindex zurückgegeben wird  oder wenn der letzte Mandant schlechte Rohdaten geliefert hat - kann nicht initiiert werden
        On Error Resume Next
        grdErgebnis.Columns.Clear()
        ' The 23 columns match the indexes 0 to 22 registered below, and each key maps to its
        ' column index.
        grdErgebnis.ColumnCount = 23

        sysParColIndexes.Add(Item:=0, Key:="Stichtag", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(0)
            .HeaderText = "Stichtag"
        End With

        sysParColIndexes.Add(Item:=1, Key:="Alter", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(1)
            .HeaderText = "Alter"
            .ToolTipText = "Alter am jeweiligen Berechnungsstichtag"
        End With

        sysParColIndexes.Add(Item:=2, Key:="Teilwert", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(2)
            .HeaderText = "Teilwert"
            .ToolTipText = "Teilwert gesamt"
            ' In only-ATZ or only-jubilee mode every value column from Teilwert to BW Stg is
            ' hidden by default.
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=3, Key:="Barwert", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(3)
            .HeaderText = "Barwert"
            .ToolTipText = "Barwert gesamt"
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=4, Key:="BW AR", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(4)
            .HeaderText = "BW AR"
            .ToolTipText = "Barwert aus Altersrente"
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=5, Key:="BW ARh", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(5)
            .HeaderText = "BW ARh"
            .ToolTipText = "Barwert Hinterbliebenenrente aus Altersrente"
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=6, Key:="BW IR", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(6)
            .HeaderText = "BW IR"
            .ToolTipText = "Barwert aus Invalidenrente"
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=7, Key:="BW IRh", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(7)
            .HeaderText = "BW IRh"
            .ToolTipText = "Barwert Hinterbliebenenrente aus Invalidenrente"
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=8, Key:="BW HR", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(8)
            .HeaderText = "BW HR"
            .ToolTipText = "Barwert aus Hinterbliebenenrente"
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=9, Key:="BW Stg", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(9)
            .HeaderText = "BW Stg"
            .ToolTipText = "Barwert aus Sterbegeld"
            .Visible = Not (glob_NurAtz Or glob_NurJubi)
        End With

        sysParColIndexes.Add(Item:=10, Key:="Teilw Beih", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(10)
            .HeaderText = "Teilw Beih"
            .ToolTipText = "Teilwert Beihilfe"
            .Visible = glob_beih
        End With

        sysParColIndexes.Add(Item:=11, Key:="BW BeihVers", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(11)
            .HeaderText = "BW BeihVers"
            .ToolTipText = "Barwert Beihilfe des Versicherten"
            .Visible = glob_beih
        End With

        sysParColIndexes.Add(Item:=12, Key:="BW BeihEp", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(12)
            .HeaderText = "BW BeihEp"
            .ToolTipText = "Barwert Beihilfe des Ehepartners"
            .Visible = glob_beih
        End With

        sysParColIndexes.Add(Item:=13, Key:="BW ATZ", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(13)
            .HeaderText = "BW ATZ"
            .ToolTipText = "Barwert aus Altersteilzeit gesamt"
            .Visible = glob_atz
        End With
        sysParColIndexes.Add(Item:=14, Key:="ATZ ER", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(14)
            .HeaderText = "ATZ ER"
            .ToolTipText = "Barwert Erfüllungsrückstand aus Altersteilzeit"
            .Visible = glob_atz
        End With
        sysParColIndexes.Add(Item:=15, Key:="ATZ Auf", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(15)
            .HeaderText = "ATZ Auf"
            .ToolTipText = "Barwert Aufstockung aus Altersteilzeit"
            .Visible = glob_atz
        End With
        sysParColIndexes.Add(Item:=16, Key:="ATZ EA", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(16)
            .HeaderText = "ATZ EA"
            .ToolTipText = "Barwert Einmalaufwand aus Altersteilzeit"
            .Visible = glob_atz
        End With

        sysParColIndexes.Add(Item:=17, Key:="TW Jub", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(17)
            .HeaderText = "TW Jub"
            .ToolTipText = "Teilwert aus Jubiläumsberechnung"
            .Visible = glob_Jubilaeum
        End With

        sysParColIndexes.Add(Item:=18, Key:="Prognoseerhöhung ges.", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(18)
            .HeaderText = "Prognoseerhöhung ges."
            .ToolTipText = "Faktor Prognosetabelle gesamt"
            .Visible = glob_prognose
            .Width = 80
        End With

        sysParColIndexes.Add(Item:=19, Key:="Rechenzins", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(19)
            .HeaderText = "Rechenzins"
            .ToolTipText = "Rechenzins Folgejahre"
            .Visible = glob_zinsvektor
            .Width = 80
        End With

        sysParColIndexes.Add(Item:=20, Key:="Rechenzins2", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(20)
            .HeaderText = "Rechenzins 7J"
            .ToolTipText = "Rechenzins aus Vergleichsberechnung"
            .Visible = glob_7jahreZins
            .Width = 80
        End With

        sysParColIndexes.Add(Item:=21, Key:="TWG2", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(21)
            .HeaderText = "Teilwert 7J"
            .ToolTipText = "Teilwert aus Vergleichsberechnung"
            .Visible = glob_7jahreZins
            .Width = 75
        End With

        sysParColIndexes.Add(Item:=22, Key:="BWG2", Before:=Nothing, After:=Nothing)
        With grdErgebnis.Columns(22)
            .HeaderText = "Barwert 7J"
            .ToolTipText = "Barwert aus Vergleichsberechnung"
            .Visible = glob_7jahreZins
            .Width = 75
        End With

        ' For example, the entry "Teilwert,,True" at position 3 maps to index 2, gets the default
        ' width 65 because position 3 falls under Case Else, gets display position 3, and is shown
        ' unless only-ATZ or only-jubilee mode is on.
        For counter = 0 To cols.Length - 1
            field = cols(counter)
            values = field.Split(",")
            If sysParColIndexes.Contains(values(0)) Then
                idx = sysParColIndexes(values(0))

                If values(1).Trim = "" Then
                    ' The default width depends on the entry's position in the list, not on the
                    ' column index it maps to.
                    Select Case counter
                        Case 0
                            With grdErgebnis.Columns(idx)
                                .Width = 75
                            End With
                        Case 1, 20, 21
                            With grdErgebnis.Columns(idx)
                                .Width = 45
                            End With
                        Case 18, 19
                            With grdErgebnis.Columns(idx)
                                .Width = 50
                            End With
                        Case Else
                            With grdErgebnis.Columns(idx)
                                .Width = 65
                            End With
                    End Select
                Else
                    ' The width text is converted implicitly, and a non-numeric width fails and is
                    ' skipped.
                    grdErgebnis.Columns(idx).Width = values(1)
                End If


                ' The display order follows the order of the layout entries. Unknown keys are
                ' skipped without taking up a display position.
                grdErgebnis.Columns(idx).DisplayIndex = counter

                ' The third part is converted to Boolean. A disabled feature flag always hides its
                ' columns, whatever the layout says. If the third part is missing, the statement
                ' fails and the column keeps its default visibility.
                Select Case idx
                    Case 2 To 9
                        If glob_NurAtz Or glob_NurJubi Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case 10 To 12
                        If Not glob_beih Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case 13
                        If Not glob_atz Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case 14 To 16
                        If Not glob_atz Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case 17
                        If Not glob_Jubilaeum Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case 18
                        If Not glob_prognose Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case 19
                        If Not glob_zinsvektor Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case 20 To 22
                        If Not glob_7jahreZins Then
                            grdErgebnis.Columns(idx).Visible = False
                        Else
                            grdErgebnis.Columns(idx).Visible = values(2)
                        End If
                    Case Else
                        grdErgebnis.Columns(idx).Visible = values(2)
                End Select
            End If
        Next

        ' Sorting is disabled and the cells are right-aligned. Only the header of column 0 is then
        ' set back to the left.
        For Each colN In grdErgebnis.Columns
            colN.SortMode = DataGridViewColumnSortMode.NotSortable
            colN.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            colN.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        grdErgebnis.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

    End Sub


    ''' <summary>
    ''' Grid rows whose year in cell 0 and amount in cell 2 are both numeric are stored in grid
    ''' order. For example, with three table rows and two valid grid rows, the first two table rows
    ''' are overwritten and the third is deleted. With five valid grid rows, the three table rows
    ''' are reused and two new rows are added.
    ''' </summary>
    Friend Sub persJubToDataRow(ByVal dtJub As DataTable, ByVal personId As Long, ByVal grdJubi As DataGridView)
        'stores the values of a person-jubilaeum grid to the datatable in clsPers
        If dtJub Is Nothing Then Exit Sub
        ' Nothing is stored while the grid is hidden, so the table keeps its previous rows.
        If Not grdJubi.Visible Then Exit Sub

        ' Committing the edit first makes the value of the cell being edited readable below.
        grdJubi.EndEdit()

        Dim dr As DataRow
        Dim counter As Integer = 0
        ' The table rows not deleted yet, taken before any row is added or deleted below.
        Dim zeilen() As DataRow = dtJub.Select()

        For rowIdx = 0 To grdJubi.Rows.Count - 1
            ' Prefixing "" makes Nothing or DBNull read as an empty string, which IsNumeric
            ' rejects, so such rows are skipped.
            If IsNumeric("" & grdJubi.Rows(rowIdx).Cells(0).Value) AndAlso IsNumeric("" & grdJubi.Rows(rowIdx).Cells(2).Value) Then
                counter += 1
                ' The n-th stored grid row reuses the n-th of these table rows; beyond them a new
                ' row is appended.
                If counter <= zeilen.Length Then
                    dr = zeilen(counter - 1)

                Else
                    dr = dtJub.NewRow
                    dtJub.Rows.Add(dr)
                    ' Only new rows of the table persjubAllgemein get SQLBestand, and only when it
                    ' is above -1.
                    If sqlServer.SQLBestand > -1 AndAlso dtJub.TableName = "persjubAllgemein" Then
                        dr("SQLBestand") = sqlServer.SQLBestand
                    End If
                End If
                ' With personId -1 neither PersId nor zins is written, so a reused row keeps its
                ' old values there.
                If personId > -1 Then
                    dr("PersId") = personId
                    ' A cell starting with "(" is stored as null, just like a non-numeric cell.
                    ' Urlaub below follows the same rule.
                    If (grdJubi.Rows(rowIdx).Cells(3).Value & "").ToString.StartsWith("(") Then
                        dr("zins") = DBNull.Value
                    ElseIf IsNumeric(grdJubi.Rows(rowIdx).Cells(3).Value & "") Then
                        dr("zins") = grdJubi.Rows(rowIdx).Cells(3).Value
                    Else
                        dr("zins") = DBNull.Value
                    End If
                End If
                dr("Jahr") = grdJubi.Rows(rowIdx).Cells(0).Value
                dr("Betrag") = grdJubi.Rows(rowIdx).Cells(2).Value

                If (grdJubi.Rows(rowIdx).Cells(1).Value & "").ToString.StartsWith("(") Then
                    dr("Urlaub") = DBNull.Value
                ElseIf IsNumeric(grdJubi.Rows(rowIdx).Cells(1).Value & "") Then
                    dr("Urlaub") = grdJubi.Rows(rowIdx).Cells(1).Value
                Else
                    dr("Urlaub") = DBNull.Value
                End If
            End If

        Next
        ' Table rows beyond the stored grid rows are deleted. Delete removes rows added since the
        ' last AcceptChanges and marks the others as deleted.
        While counter < zeilen.Length
            zeilen(counter).Delete()
            counter += 1
        End While

    End Sub


#Region "Bestand"
#Region "Bestand Komprimieren"
    ''' <summary>
    ''' After confirmation, compacts DATA_MDB into data_lib\Si_HPR5 with the same extension, deletes
    ''' the original, copies the compacted file over it and deletes the temporary file. The
    ''' confirmation warns about the wait when the file is over 50,000,000 bytes. The result message
    ''' warns about the size limit when the file is over 2,000,000,000 bytes.
    ''' </summary>
    Friend Sub komprimiereMDB()
        Dim temp_db As String

        Dim Resp As MsgBoxResult

        'db2-Datei erzeugen
        temp_db = data_lib & "\Si_HPR5" & IO.Path.GetExtension(DATA_MDB)
        ' Desc is shown in both error messages after the label "Person".
        Dim Desc As String
        Dim Titel As String
        Dim Caption As String

        Desc = "Personen- und Mandantdaten"

        ' Pooled OLE DB connections are released and a collection is forced so that no connection
        ' keeps the file busy while it is measured and compacted.
        Data.OleDb.OleDbConnection.ReleaseObjectPool()
        GC.Collect()
        If My.Computer.FileSystem.GetFileInfo(GlobalVars.hpr5Conn.db).Length > 50000000 Then
            Caption = "Bestand wird komprimiert." & vbNewLine & vbNewLine & "Dieser Vorgang kann einige Sekunden dauern." & vbNewLine & "In dieser Zeit reagiert HPR nicht!"

        Else
            Caption = "Bestand wird komprimiert."
        End If

        Titel = "(10016) DB komprimieren"
        Resp = MsgBox(Caption, vbQuestion + vbOKCancel, Titel)

        If Resp = vbOK Then
            globFrmBestand.ScreenWait(True, "")
            ' When komprimieren fails it has already shown a message, and only the wait screen is
            ' reset. The original file is not touched.
            If komprimieren(temp_db, DATA_MDB) Then

                'original-Datei löschen
                On Error GoTo Err_Behandlung_originalDel
                ' The original can be deleted here because komprimieren has closed hpr5Conn, and
                ' nothing reopens it in this routine.
                Kill(DATA_MDB)

                On Error GoTo Err_Behandlung_originalReplace
                ' If the copy fails, the original is already gone. The handler tells the user
                ' where the temporary copy is and ends the application.
                Call FileCopy(temp_db, DATA_MDB)

                Titel = "(10020) DB komprimieren"
                If My.Computer.FileSystem.GetFileInfo(GlobalVars.hpr5Conn.db).Length > 2000000000 Then
                    Caption = "Bestand wurde komprimiert." & vbNewLine & vbNewLine &
            "Der Bestand hat beinahe die maximale Größe erreicht!" & vbNewLine &
            " Der Bestand muss ggf. auf zwei MS Access Datenbanken gesplittet werden. Optional kann auf die Datenbank MS SQL Server gewechselt werden."
                    Resp = MsgBox(Caption, vbExclamation, Titel)

                Else
                    Caption = "Bestand wurde komprimiert."
                    Resp = MsgBox(Caption, vbInformation, Titel)
                End If


                ' From here on, errors are no longer caught. A failure to delete the temporary
                ' file goes to the caller and skips resetting the wait screen.
                On Error GoTo 0
                'temporäre datei löschen
                Kill(temp_db)
            End If
        End If

        globFrmBestand.ScreenWait(False, "")
        Exit Sub
' Reached only when deleting the original fails. The compacted temporary copy stays in place and
' the application keeps running.
Err_Behandlung_originalDel:
        Caption = "Originalbestand kann nicht entfernt werden"
        Caption = Caption & vbNewLine & "Person: " & Desc
        Caption = Caption & vbNewLine & "Fehler-Nr: " & Err().Number
        Caption = Caption & vbNewLine & "Beschreibung: " & Err().Description

        Titel = "(10017) DB komprimieren"
        Resp = MsgBox(Caption, vbCritical, Titel)

        globFrmBestand.ScreenWait(False, "")
        Exit Sub

' Unlike the handler above, this one terminates the application with End after the message.
Err_Behandlung_originalReplace:
        Caption = "Originalbestand kann nicht ersetzt werden. Bitte ersetzen Sie ihre Datenbank " & DATA_MDB & "durch die Sicherungsdatei!"
        Caption = Caption & vbNewLine & "Sicherungsdatei: " & temp_db
        Caption = Caption & vbNewLine & "Person: " & Desc
        Caption = Caption & vbNewLine & "Fehler-Nr: " & Err().Number
        Caption = Caption & vbNewLine & "Beschreibung: " & Err().Description

        Titel = "(10017) DB komprimieren"
        Resp = MsgBox(Caption, vbCritical, Titel)
        End

    End Sub

#End Region


    ''' <summary>
    ''' Lets the user pick an .mdb or .accdb file and returns the result of setDatabasesPath for it.
    ''' Cancel, any other extension and a file that Dir does not find all return False. An exception
    ''' shows a message and also returns False.
    ''' </summary>
    Friend Function sucheMDB() As Boolean
        Dim fDialog As OpenFileDialog
        Dim reDim_persDBPfad As Boolean

        fDialog = New System.Windows.Forms.OpenFileDialog

        fDialog.Filter = " HPR Bestand|*.mdb; *.accdb"
        fDialog.CheckFileExists = True
        fDialog.Multiselect = False
        fDialog.FileName = "hpr.mdb"
        fDialog.Title = "Suche HPR Bestandsdatenbank"

        If fDialog.ShowDialog() = DialogResult.Cancel Then Return False

        Try
            If fDialog.FileName.ToLower.EndsWith(".mdb") Then
                ' Dir with FileAttribute.Normal returns an empty string when no such file exists,
                ' so Length > 0 checks that the file is there.
                If Dir(fDialog.FileName, FileAttribute.Normal).Length > 0 Then
                    If setDatabasesPath(fDialog.FileName) Then
                        reDim_persDBPfad = True
                    End If
                End If
            ElseIf fDialog.FileName.ToLower.EndsWith(".accdb") Then
                If Dir(fDialog.FileName, FileAttribute.Normal).Length > 0 Then
                    If setDatabasesPath(fDialog.FileName) Then
                        reDim_persDBPfad = True
                    End If
                End If
            End If

        Catch ex As Exception
            PrAllg.show_msg("Fehler beim Öffnen der Datenbank: " & ex.Message, Nothing, True, MsgBoxStyle.Exclamation)
            Return False
        End Try

        Return reDim_persDBPfad

    End Function

    ''' <summary>
    ''' Copies DATA_MDB to a file the user picks and returns its path, or "" on cancel, when the
    ''' name equals the open database, or when an existing file cannot be deleted. After a
    ''' successful copy it connects to the copy and empties its Sperren and Benutzer tables. The
    ''' wait screen is turned on before the dialog and reset on every return path.
    ''' </summary>
    Friend Function backupMDB() As String

        Dim connSicherung As clsConn = Nothing
        Dim fDialog As SaveFileDialog
        Dim result As DialogResult


        fDialog = New System.Windows.Forms.SaveFileDialog

        Data.OleDb.OleDbConnection.ReleaseObjectPool()
        GC.Collect()

        globFrmBestand.ScreenWait(True, "")
        With fDialog
            ' The default name is data_lib\HPR_YYYYMMDD.mdb, with the month and day padded to two
            ' digits as in backupRichttafel.
            .FileName = data_lib & "\HPR_" & Today.Year &
                Right("0" & Today.Month.ToString, 2) &
                Right("0" & Today.Day.ToString, 2) &
                ".mdb"
            .DefaultExt = "mdb"
            .Title = "Datensicherung Bestand"
            .Filter = "(*.accdb)|*.accdb| (*.mdb)|*.mdb"
            .OverwritePrompt = True
            result = fDialog.ShowDialog
        End With

        If result = DialogResult.Cancel Then
            globFrmBestand.ScreenWait(False, "")
            Return ""
        End If
        Application.DoEvents()

        ' This compares the full path strings exactly, so the same file written with a different
        ' path form is not caught here.
        If fDialog.FileName = GlobalVars.hpr5Conn.db Then
            globFrmBestand.ScreenWait(False, "")
            MsgBox("Der Name der Sicherungskopie ist die aktuell geöffnete Datenbank." & vbNewLine & "Wählen Sie einen anderen Namen/Pfad aus.", MsgBoxStyle.Exclamation)
            Return ""
        End If

        If Dir(fDialog.FileName, FileAttribute.Normal) <> "" Then
            On Error GoTo Err_Behandlung
            Kill(fDialog.FileName)
        End If

        If komprimieren(fDialog.FileName, DATA_MDB) Then
            ' The copy is opened as admin with the password from HPRDB.hppw and the provider that
            ' matches its extension.
            Dim connectionDetails As New clsLogin("admin", HPRDB.hppw(), "", fDialog.FileName, HPRDB.getProvider(fDialog.FileName), "", False, False)
            connSicherung = connectionDetails.GetConn
            connSicherung.Provider = HPRDB.getProvider(fDialog.FileName)
            connSicherung.SetConn(connectionDetails.GetConnStr)
            ' These deletes run only on the copy. The open database keeps its rows.
            Call connSicherung.CallSQL("Delete from Sperren", True, False)
            Call connSicherung.CallSQL("Delete from Benutzer", True, False)
        End If

        globFrmBestand.ScreenWait(False, "")
        Return fDialog.FileName

Err_Behandlung:
        MsgBox("Die Datei " & fDialog.FileName & " kann nicht gelöscht werden", MsgBoxStyle.Critical)
        globFrmBestand.ScreenWait(False, "")

        Return ""

    End Function

    ''' <summary>
    ''' Writes a copy of dataSource (the stock DATA_MDB or the tables database DATA_MDB_RT) to
    ''' komprimierteDB, deleting an existing file there first. Returns False after showing a message
    ''' on any failure.
    ''' </summary>
    Private Function komprimieren(ByVal komprimierteDB As String, ByVal dataSource As String) As Boolean
        Dim strText As String
        Dim strDBPW As String = HPRDB.hppw()

        Dim Resp As MsgBoxResult
        ' The result starts as True, and each error label sets it to False.
        komprimieren = True

        'db2-Datei löschen
        On Error GoTo Err_Behandlung_temporaerDel
        ' An existing target is deleted before copying. A failure here has its own message, which
        ' names the backup file.
        If Dir(komprimierteDB, FileAttribute.Normal) <> "" Then
            Kill(komprimierteDB)

        End If
        On Error GoTo Err_Behandlung
        ' The JRO JetEngine performs the compaction for .mdb targets.
        Dim jetEngine As New JRO.JetEngine

        On Error GoTo Err_Behandlung

        ' CompactDatabase needs the source file closed, so the shared connection of dataSource is
        ' closed here. This function does not reopen it.
        Dim quelle As clsConn = If(dataSource = DATA_MDB, GlobalVars.hpr5Conn, GlobalVars.hpr5db2Conn)
        ' Closing the connection releases the file for compaction. Callers that need the
        ' connection afterwards must open it again.
        If Not quelle.isClosed Then
            quelle.CloseConn()
            GC.Collect()
        End If
        ' Only names ending in lowercase ".mdb" are compacted through JRO. Any other name,
        ' including ".accdb" or ".MDB", gets a plain copy of dataSource with no compaction.
        If komprimierteDB.EndsWith(".mdb") Then
            ' The target connection string is the source's with the database path replaced, so
            ' provider and password carry over to the compacted copy.
            jetEngine.CompactDatabase(quelle.ConnStr, quelle.ConnStr.Replace(dataSource, komprimierteDB))
        Else
            ' File.Copy does not overwrite, which is why the target was deleted first.
            IO.File.Copy(dataSource, komprimierteDB)
        End If

        Exit Function

' Any failure in closing, compacting or copying ends here with a message, and the result is False.
Err_Behandlung:
        strText = "Datenbank kann nicht komprimiert werden"
        strText = strText & vbNewLine & "Fehler-Nr: " & Err().Number
        strText = strText & vbNewLine & "Beschreibung: " & Err().Description

        Resp = MsgBox(strText, vbCritical, "(10017) DB komprimieren")
        Return False

Err_Behandlung_temporaerDel:
        MsgBox("Die vorhandene Datensicherung " & komprimierteDB & " kann nicht gelöscht werden", MsgBoxStyle.Critical, "(10017) DB komprimieren")
        Return False

    End Function

#End Region
    ''' <summary>
    ''' Maps a pension type and person group to a code of the form prefix-suffix. The prefix is B
    ''' for Beamtenversorgung, K for Kapitalzusage and D for Dynamik, Gehaltsabhängig or any unknown
    ''' type. The suffix comes from the group, and an unknown group gives "AK". For example,
    ''' ("Kapitalzusage", "Invalide") gives "K-AK", and ("Dynamik", "Beamte auf Zeit") gives "D-AK".
    ''' </summary>
    Friend Function getVersorgungsArt(ByVal versorgungsArt As String, ByVal personenGruppe As String) As String
        Dim vabez As String

        ' In only-ATZ or only-jubilee mode the arguments are ignored and the result is always
        ' "B-AK".
        If GlobalVars.glob_NurAtz Or GlobalVars.glob_NurJubi Then
            vabez = "B-AK"
        Else
            Select Case versorgungsArt
                Case "Beamtenversorgung"
                    Select Case personenGruppe
                        ' Only Beamtenversorgung has a code for "Beamte auf Zeit". The other types
                        ' map this group to their default.
                        Case "Beamte auf Zeit"
                            vabez = "B-AZ"
                        Case "Aktive(r)"
                            vabez = "B-AK"
                        Case "ehem. Aktive(r)"
                            vabez = "B-EAK"
                        ' "Rentner(in)" and "Versorgungsempfänger" share one code in each of the
                        ' three tables.
                        Case "Rentner(in)", "Versorgungsempfänger"
                            vabez = "B-RE"
                        Case "Witwe(r)"
                            vabez = "B-WI"
                        Case "Waise"
                            vabez = "B-WA"
                        Case "Waise (lebensl. Zahlung)"
                            vabez = "B-WB"
                        Case "Invalide"
                            vabez = "B-IN"
                        Case Else
                            vabez = "B-AK"
                    End Select
                Case "Dynamik", "Gehaltsabhängig"
                    Select Case personenGruppe
                        Case "Aktive(r)"
                            vabez = "D-AK"
                        Case "ehem. Aktive(r)"
                            vabez = "D-EAK"
                        Case "Rentner(in)", "Versorgungsempfänger"
                            vabez = "D-RE"
                        Case "Witwe(r)"
                            vabez = "D-WI"
                        Case "Waise"
                            vabez = "D-WA"
                        Case "Waise (lebensl. Zahlung)"
                            vabez = "D-WB"
                        Case "Invalide"
                            vabez = "D-IN"
                        Case Else
                            vabez = "D-AK"
                    End Select
                Case "Kapitalzusage"
                    Select Case personenGruppe
                        Case "Aktive(r)"
                            vabez = "K-AK"
                        Case "ehem. Aktive(r)"
                            vabez = "K-EAK"
                        Case "Rentner(in)", "Versorgungsempfänger"
                            vabez = "K-RE"
                        Case "Witwe(r)"
                            vabez = "K-WI"
                        Case "Waise"
                            vabez = "K-WA"
                        Case "Waise (lebensl. Zahlung)"
                            vabez = "K-WB"
                        Case Else
                            vabez = "K-AK"
                    End Select
                Case Else
                    vabez = "D-AK"
            End Select
        End If
        Return vabez
    End Function


    ''' <summary>
    ''' Appends a row to lstInfo that matches the columns from createGrdInfo. The item text stays
    ''' empty for column "X", followed by Mandant, Nummer, Namen, Status and pid, and the item's Tag
    ''' is the pid. With mid -1 the client id is looked up in colPID2MI by pid. Each of the three
    ''' Try blocks shows its own message, so a failure in one block does not stop the later blocks
    ''' from running.
    ''' </summary>
    Friend Sub addInfoListItem(ByVal mid As Long, ByVal nummer As String, ByVal name As String, ByVal status As String, ByVal pid As String, Optional ByVal colPID2MI As Microsoft.VisualBasic.Collection = Nothing)

        Dim itm As ListViewItem = Nothing
        Dim subItm As ListViewItem.ListViewSubItem
        Dim mitem As ListViewItem = Nothing

        Try
            ' If mid is -1 and no collection is passed, or the pid is not in it, the lookup
            ' throws. The item is then never created, and the later blocks fail too, each with its
            ' own message.
            If mid = -1 Then mid = colPID2MI(pid)
            itm = New ListViewItem
            itm.Tag = pid

            subItm = New ListViewItem.ListViewSubItem
            mitem = findMandantLstIndex(mid)
            If mitem IsNot Nothing Then
                ' The client list item must have a subitem named "MandantName", which
                ' mandantenAddLstItem creates from the layout. The text reads "number - name". If
                ' the client is not found, the cell stays empty.
                subItm.Text = mitem.SubItems(0).Text & " - " & mitem.SubItems("MandantName").Text & ""
            End If

            subItm.Name = "Mandant"
            itm.SubItems.Add(subItm)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1108-1: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        Try

            subItm = New ListViewItem.ListViewSubItem
            subItm.Text = nummer
            subItm.Name = "Nummer"
            itm.SubItems.Add(subItm)

            subItm = New ListViewItem.ListViewSubItem
            subItm.Text = name
            subItm.Name = "Namen"
            itm.SubItems.Add(subItm)

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1108-2: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        End Try

        Try
            subItm = New ListViewItem.ListViewSubItem
            subItm.Text = status
            subItm.Name = "Status"
            itm.SubItems.Add(subItm)

            subItm = New ListViewItem.ListViewSubItem
            subItm.Text = pid
            subItm.Name = "pid"
            itm.SubItems.Add(subItm)

            globFrmBestand.lstInfo.Items.Add(itm)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1108-3: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Sub

    '' one time access to mandant-list
    Private Function findMandantLstIndex(ByVal id As Long) As ListViewItem
        ' The Static variable keeps the last item found across calls. Repeated calls for the same
        ' client return it without searching the list.
        Static previous As ListViewItem = Nothing
        If previous IsNot Nothing AndAlso previous.Tag = id Then
            Return previous
        Else
            Dim fv As ListViewItem()
            ' Find matches the item Name against the id's string form. When that finds nothing, a
            ' linear scan compares each item's Tag with the id.
            fv = globFrmBestand.lstMandanten.Items.Find(id, False)

            If fv.Length > 0 Then
                previous = fv(0)
                Return previous
            Else
                For Each t As Object In globFrmBestand.lstMandanten.Items
                    If t.tag = id Then
                        previous = t
                        Return t
                    End If

                Next
            End If
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Switches the application culture to German when its display name does not start with
    ''' "Deutsch". It then checks that dates and numbers are formatted the German way and shows one
    ''' message listing the settings to change. Finally it sets isEntwUmgebung from whether a
    ''' certain file exists in the application folder.
    ''' </summary>
    Friend Function frmNew() As Boolean
        Try
            Dim nachrichtText As String = ""
            Dim tds As Date
            Dim dest As Decimal

            Try


                If Not My.Application.Culture.DisplayName.StartsWith("Deutsch") Then
                    My.Application.ChangeCulture("de-DE")

                End If

                tds = Now

                ' Under German formatting, CStr of the current time starts with "DD.MM.", so the
                ' character at index 2 is ".".
                If CStr(tds).Substring(2, 1) <> "." Then
                    nachrichtText = "Bitte ändern Sie in den Systemeinstellungen das Datum auf Format 'TT.MM.JJJJ'"
                End If

                ' With day-first parsing the fixed string gives month 2. Month-first parsing would
                ' give month 1 and trigger the message.
                tds = CDate("01.02.2020")

                If tds.Month <> 2 AndAlso nachrichtText = "" Then
                    nachrichtText = "Bitte ändern Sie in den Systemeinstellungen das Datum auf Format 'TT.MM.JJJJ'"
                End If

                ' Under German formatting, 1.1D converts to "1,1", so the character at index 1 is
                ' ",". A "." separator adds the number-format message.
                dest = 1.1D
                Dim dest_ts As String = dest

                If dest_ts.Substring(1, 1) <> "," Then
                    If nachrichtText = "" Then
                        nachrichtText = "Bitte ändern Sie in den Systemeinstellungen die Zahlen auf Format '123.456.789,00'"
                    Else
                        nachrichtText = nachrichtText & vbNewLine & "Bitte ändern Sie in den Systemeinstellungen die Zahlen auf Format '123.456.789,00'"
                    End If
                End If
                If nachrichtText <> "" Then
                    MsgBox("HPR ist nur auf deutschem Gebietschema lauffähig" & vbNewLine & nachrichtText, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                End If
            Catch ex As Exception
                MsgBox("HPR ist nur auf deutschem Gebietschema lauffähig" & vbNewLine & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

            End Try

            Try


                ' Any error while checking the file leaves the flag False.
                GlobalVars.isEntwUmgebung = IO.File.Exists(GlobalVars.applicationPath & "\HPR6.vshost.application")
                Application.DoEvents()


            Catch ex As Exception
                GlobalVars.isEntwUmgebung = False

            End Try


        Catch ex As Exception
            MsgBox("Fehler in InitializeComponent(): " & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace.ToString)
        End Try

    End Function


    ''' <summary>
    ''' Paints the selected items of lstPersonen with highlight colors and keeps their indexes in a
    ''' Static list. The next call resets those indexes to window colors before painting the new
    ''' selection. For example, if the old selection was {2,5} and the new one is {5,7}, items 2 and
    ''' 5 are reset and then 5 and 7 are highlighted. Finally the status text shows the total number
    ''' of rows and the number selected.
    ''' </summary>
    Friend Sub personIndexChanged()
        Static selIdx As List(Of Integer) = Nothing

        Dim lst As ListView = globFrmBestand.lstPersonen

        Try
            ' One Try wraps the whole reset loop. An index that no longer exists, for example
            ' after the list was reloaded, stops the reset of the remaining items without a
            ' message.
            If selIdx IsNot Nothing Then
                For Each cidx As Integer In selIdx
                    lst.Items.Item(cidx).BackColor = System.Drawing.SystemColors.Window
                    lst.Items.Item(cidx).ForeColor = System.Drawing.SystemColors.WindowText
                Next
            End If
        Catch ex As Exception

        End Try

        ' The colors set here make the selection visible, so the list's own selection highlight
        ' can be hidden.
        lst.HideSelection = True 'false
        selIdx = New List(Of Integer)

        For Each cidx As Integer In lst.SelectedIndices
            lst.Items.Item(cidx).BackColor = System.Drawing.SystemColors.Highlight
            lst.Items.Item(cidx).ForeColor = System.Drawing.SystemColors.HighlightText
            selIdx.Add(cidx)
        Next cidx

        globFrmBestand.txtListenDaten.Text = "Anzahl Zeilen: " & lst.Items.Count & " Ausgewählte Zeilen: " & lst.SelectedItems.Count
    End Sub

    ''' <summary>
    ''' Works like personIndexChanged for lstMandanten, with its own Static list of indexes and
    ''' without updating the status text.
    ''' </summary>
    Friend Sub mandantIndexChanged()
        Static selIdx As List(Of Integer) = Nothing

        Dim lst As ListView = globFrmBestand.lstMandanten

        Try

            If selIdx IsNot Nothing Then
                For Each cidx As Integer In selIdx
                    lst.Items.Item(cidx).BackColor = System.Drawing.SystemColors.Window
                    lst.Items.Item(cidx).ForeColor = System.Drawing.SystemColors.WindowText
                Next
            End If
        Catch ex As Exception

        End Try

        lst.HideSelection = True 'false
        selIdx = New List(Of Integer)

        For Each cidx As Integer In lst.SelectedIndices
            lst.Items.Item(cidx).BackColor = System.Drawing.SystemColors.Highlight
            lst.Items.Item(cidx).ForeColor = System.Drawing.SystemColors.HighlightText
            selIdx.Add(cidx)
        Next cidx

    End Sub

    ''' <summary>
    ''' Clear also removes items, so the list is empty afterwards. The column names here are the
    ''' names that addInfoListItem gives its subitems, except the first and last.
    ''' </summary>
    Friend Sub createGrdInfo(ByVal lstInfo As ListView)
        Dim clmColHead As ColumnHeader

        lstInfo.Columns.Clear()
        lstInfo.Clear()


        clmColHead = New ColumnHeader
        clmColHead.Text = ""
        clmColHead.Name = "X"
        ' The narrow first column holds the empty item text, so the first visible data column is
        ' Mandant.
        clmColHead.Width = 1
        lstInfo.Columns.Add(clmColHead)

        clmColHead = New ColumnHeader
        clmColHead.Text = "Mandant"
        clmColHead.Name = "Mandant"
        clmColHead.Width = 300
        lstInfo.Columns.Add(clmColHead)

        clmColHead = New ColumnHeader
        clmColHead.Text = "Nummer"
        clmColHead.Name = "Nummer"
        clmColHead.Width = 70
        lstInfo.Columns.Add(clmColHead)

        clmColHead = New ColumnHeader
        clmColHead.Text = "Person"
        clmColHead.Name = "Namen"
        clmColHead.Width = 180
        lstInfo.Columns.Add(clmColHead)

        clmColHead = New ColumnHeader
        clmColHead.Text = "Status"
        clmColHead.Name = "Status"
        clmColHead.Width = 100
        lstInfo.Columns.Add(clmColHead)

        clmColHead = New ColumnHeader
        clmColHead.Text = "id"
        clmColHead.Name = "id"

        ' The id column is shown only in debug mode and has width 0 otherwise.
        If GlobalVars.isDebugMode Then
            clmColHead.Width = 50
        Else
            clmColHead.Width = 0
        End If
        lstInfo.Columns.Add(clmColHead)


    End Sub

    ''' <summary>
    ''' Compares the number with each client item's text, which is the first layout column, and
    ''' stops at the first match.
    ''' </summary>
    Friend Function existsMandantNummer(ByVal Mnr As String, ByVal lstMandanten As ListView) As Boolean

        For Each itm As ListViewItem In lstMandanten.Items
            If Mnr = itm.SubItems(0).Text Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' The info window is modeless and stays above other windows.
    ''' </summary>
    Friend Sub showHPRInfo()
        Dim infoForm As New FrmHprInfo
        infoForm.TopMost = True
        infoForm.TopLevel = True
        infoForm.btnAbbrechen.Visible = True
        Call infoForm.Show()
    End Sub

    ''' <summary>
    ''' Starts the external evaluation program from the application folder, passing the licence, the
    ''' database path and the view to open as one ";"-separated argument string. If the file is
    ''' missing, only a message is shown.
    ''' </summary>
    Friend Sub showAuswertung()

        Try
            If IO.File.Exists(GlobalVars.applicationPath & "\Auswertung.exe") Then
                Dim ac As Process
                ac = Process.Start(GlobalVars.applicationPath & "\Auswertung.exe", "licence=" & licenceString & ";DATA_MDB=" & DATA_MDB & ";Open=JahresAbschluss")
            Else
                MsgBox("Auswertung.exe nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 16631: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

        End Try

    End Sub

    ''' <summary>
    ''' Works like showAuswertung, with a different executable and the same argument string.
    ''' </summary>
    Friend Sub showKostenzuordnung()

        Try
            If IO.File.Exists(GlobalVars.applicationPath & "\HPRKostenzuordnung.exe") Then
                Dim ac As Process
                ac = Process.Start(GlobalVars.applicationPath & "\HPRKostenzuordnung.exe", "licence=" & licenceString & ";DATA_MDB=" & DATA_MDB & ";Open=JahresAbschluss")
            Else
                MsgBox("HPRKostenzuordnung.exe nicht vorhanden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 16631: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

        End Try

    End Sub


    ''' <summary>
    ''' Builds a one-line summary of the calculation bases from the first rows of person, persDyn,
    ''' persErg and persErg2. It returns "" when there is no data set or when persErg2 or persErg is
    ''' empty. Because of On Error Resume Next, a failing step is skipped and the rest of the
    ''' summary is still built.
    ''' </summary>
    Friend Function getRGString(ByVal mdsPersonen As clsMultiDS) As String
        Dim strSb As New Text.StringBuilder
        Dim rententrend As Double
        Dim field As String
        Dim sideEffect As Boolean
        Dim zv As String
        Dim first As Boolean
        Dim lines As String()
        Dim line As String
        Dim idx As Integer

        Dim personDR As DataRow
        Dim persDynDR As DataRow
        Dim persErgDR As DataRow
        Dim persErg2DR As DataRow

        Dim orDT As DataTable
        Dim tab As clsMultiDS

        On Error Resume Next
        If mdsPersonen Is Nothing Then Return ""
        If mdsPersonen.DataTable("persErg2") Is Nothing Then Return ""
        If mdsPersonen.DataTable("persErg2").Rows.Count = 0 Then Return ""

        personDR = mdsPersonen.DataTable("person").Rows(0)
        persDynDR = mdsPersonen.DataTable("persDyn").Rows(0)

        If mdsPersonen.DataTable("persErg").Rows.Count = 0 Then Return ""

        persErgDR = mdsPersonen.DataTable("persErg").Rows(0)

        If mdsPersonen.DataTable("persErg2").Rows.Count > 0 Then
            persErg2DR = mdsPersonen.DataTable("persErg2").Rows(0)
        Else
            persErg2DR = Nothing
        End If

        ' For the Teilwert method, "modifiziert" takes precedence over ErgIsEStG, and HGB is the
        ' fallback. Any other method is named Anwartschaftsbarwertverfahren, followed by
        ' ergMNTELText, or by "PUC " when that text is empty and ErgDegrMntel is true.
        Select Case (persErgDR("berechnungsvariante") & "").ToString
            Case "Teilwertverfahren"
                'Dies ist EStG Teilwertverfahren
                If CBool((Not persErgDR("modifiziert") Is DBNull.Value) AndAlso CBool(persErgDR("modifiziert"))) Then
                    strSb.Append("mod. Teilwertverfahren  ")
                ElseIf CBool((Not persErgDR("ErgIsEStG") Is DBNull.Value) AndAlso CBool(persErgDR("ErgIsEStG"))) Then
                    strSb.Append("EStG Teilwertverfahren  ")
                Else
                    strSb.Append("HGB Teilwertverfahren  ")
                End If

            Case Else
                strSb.Append("Anwartschaftsbarwertverfahren ")
                If persErg2DR("ergMNTELText") & "" <> "" Then
                    strSb.Append(persErg2DR("ergMNTELText")).Append(" ")
                ElseIf Not persErgDR("ErgDegrMntel") Is DBNull.Value Then
                    If persErgDR("ErgDegrMntel") & "" = True Then strSb.Append("PUC ")
                End If

        End Select

        If Not persErgDR("ErgZinsVorsorge") Is DBNull.Value Then
            strSb.Append("Zins V:" & runden(persErgDR("ErgZinsVorsorge"), 2) & "%")
        End If

        If glob_beih Then
            If personDR("BeihilfeVJN") & "" = "True" Then
                ' The "0" prefix turns DBNull into "0". A value such as 5.5 becomes "05,5", which
                ' still reads as 5.5.
                strSb.Append("  Zins B:" & runden("0" & persErgDR.Item("ErgZinsBeihilfe"), 2) & "%")
            End If
        End If
        If glob_atz Then
            If personDR("ATZJN") & "" = "True" Then
                strSb.Append("  Zins ATZ:" & runden("0" & persErgDR.Item("ErgZinsATZ"), 2) & "%")
            End If
        End If
        If glob_Jubilaeum Then

            If IsNumeric("" & persErgDR("ErgZinsJub")) Then
                strSb.Append("  Zins J:" & runden("0" & persErgDR.Item("ErgZinsJub"), 2) & "%")
            End If
        End If
        ' The pension trend comes from persErg2 when it is numeric. If it rounds to 0 for a type
        ' other than Kapitalzusage, ArRenDynProz from persDyn is used instead. For example, with a
        ' trend of 0, type Dynamik and ArRenDynProz 1.5, the text shows "Rententrend:1,5%". The
        ' trend is appended even when it is 0.
        rententrend = 0.0#

        field = personDR("Versorgungsart")
        If IsNumeric("" & persErg2DR("Rententrend")) Then
            rententrend = runden(persErg2DR("Rententrend"), 2)

            If rententrend = 0 And Not (field = "Kapitalzusage") Then
                If Not persDynDR("ArRenDynProz") Is DBNull.Value Then rententrend = runden(persDynDR("ArRenDynProz"), 2)
            End If
        Else
            If Not field = "Kapitalzusage" Then rententrend = runden(persDynDR("ArRenDynProz"), 2)

        End If
        strSb.Append("  Rententrend:" & runden(rententrend, 2) & "%")

        If IsNumeric("" & persErg2DR("gehaltstrend")) Then
            strSb.Append("  Gehaltstrend:" & runden(persErg2DR.Item("gehaltstrend"), 2) & "%")
        End If

        ' The financing start age is shown only for the Teilwert method.
        If (persErgDR("berechnungsvariante") & "").ToString = "Teilwertverfahren" Then strSb.Append("  Finanzierungsbeginn:" & runden("0" & persErgDR.Item("ErgAlterFinBeg"), 2))

        If CBool((Not persErgDR("ergFluktuation") Is DBNull.Value) AndAlso CBool(persErgDR("ergFluktuation"))) Then
            If IsDBNull(persErgDR("ergFluktAbweichung")) Then
                ' With fluctuation on and no deviating percentage, the standard tables are named.
                ' Otherwise the percentage and the end age are shown.
                strSb.Append(";  Fluktuation: nach Heubeck")
            Else
                strSb.Append(";  Fluktuation: " & persErgDR("ergFluktAbweichung") & "% bis Alter " & persErgDR("ergFlukEndalter"))
            End If

        End If

        'mandantencomponente

        If mdsPersonen.DataTable("persErg2") Is Nothing Then Return strSb.ToString
        ' This check repeats the one at the start of the routine, so normally it does not end the
        ' routine.
        If mdsPersonen.DataTable("persErg2").Rows.Count = 0 Then Return strSb.ToString

        If Not persErg2DR("altersverschiebung") Is DBNull.Value Then
            If persErg2DR("altersverschiebung") <> 0 Then
                strSb.Append("; Altersverschiebung um " & persErg2DR("altersverschiebung") & " Jahre")
            End If
        End If

        ' The mortality table counts as modified when any factor differs from "1", or when RTmodyx
        ' differs from "0". This is checked only when RTmodqxaa is not null.
        If Not persErg2DR("RTmodqxaa") Is DBNull.Value Then
            If persErg2DR("RTmodqxaa") & "" <> "1" Or
                    persErg2DR("RTmodIX") & "" <> "1" Or
                    persErg2DR("RTmodqxi") & "" <> "1" Or
                    persErg2DR("RTmodqxr") & "" <> "1" Or
                    persErg2DR("RTmodqxw") & "" <> "1" Or
                    persErg2DR("RTmodsx") & "" <> "1" Or
                    persErg2DR("RTmodhx") & "" <> "1" Or
                    persErg2DR("RTmodyx") & "" <> "0" Then
                strSb.Append(";Richttafel modifiziert")
            End If
        End If
        ' The client row is loaded into personDR, replacing the person row. The flag is appended
        ' when any selected field is non-empty, and BilMon counts only when it is above 0. For
        ' example, BilMon 0 with all other fields null adds nothing, while a RechnungsZins of 3
        ' adds the flag once.
        If personDR("mid") IsNot DBNull.Value Then

            tab = New clsMultiDS("SELECT BilMon, Bundesland, RenteAb, WaisenEndAlter, RechnungsZins ,AnrSVProzent, AnzZahlungen ,HrWert, RechnungsZinsATZ, RechnungsZinsBH, finBeg ,bewertungsverfahren FROM Mandant Where id=" & personDR("mid"), "Mandant", GlobalVars.hpr5Conn, False, Nothing, False)
            orDT = tab.DataTable("Mandant")

            If orDT.Rows.Count = 1 Then

                personDR = orDT.Rows(0)
                For idx = 0 To personDR.ItemArray.Length - 1
                    Select Case personDR.Table.Columns(idx).Caption
                        Case "BilMon"
                            If (personDR.ItemArray(idx) & "").ToString.Length > 0 Then
                                If personDR.ItemArray(idx) > 0 Then
                                    strSb.Append("; Abweichende Rechengrundlagen im Mandanten!")
                                    Exit For
                                End If
                            End If
                        Case Else
                            If (personDR.ItemArray(idx) & "").ToString.Length > 0 Then
                                strSb.Append("; Abweichende Rechengrundlagen im Mandanten!")
                                Exit For
                            End If

                    End Select
                Next

            End If
        End If

        ' The name of the mortality table is appended after all previous parts.
        strSb.Append(" " & persErgDR("ErgRichttafel"))

        If glob_7jahreZins Then
            ' The "0" prefix lets an empty rate compare as 0, so only a positive comparison rate
            ' is shown.
            If "0" & persErg2DR.Item("ergzins2") > 0 Then
                strSb.Append("; Vergleichsberechnung: " & persErg2DR.Item("ergzins2") & "%")
            End If
        End If

        'Flag ob abweichende Prognosetabelle angewendet wurde
        If glob_prognose Then
            ' The forecast text is split at carriage returns, and its first line is ignored. The
            ' flag is added as soon as a later line differs from the replaced-salary-table note.
            zv = "" & persErgDR.Item("ergPrognoseText")
            If zv.Trim <> "" Then
                first = True
                lines = zv.Trim.Split(CChar(vbCrLf))
                For Each line In lines
                    If first Then
                        first = False
                    ElseIf line.Contains("Prognose der Aktiven wird in der Beamtenbesoldung durch aktuellere Besoldungstabelle ersetzt!") Then
                        'dies soll nicht mehr aufgeführt werden.
                    Else
                        strSb.Append("; Prognose wird berücksichtigt")
                        Exit For
                    End If
                Next
            End If
        End If
        If glob_zinsvektor Then
            ' Loads the interest vector into mdsPersonen for this check only and deletes it again
            ' afterwards. For each year and rate in it, the PersTW rows with that Rechenzins are
            ' filtered. The flag is set when one of them has a Stichtag in that year.
            If CBool(getSysPar("zinsKurveAnwenden", False)) Then
                sideEffect = False
                mdsPersonen.Add("SELECT * FROM zinsVektor", "zinsVektor", False, Nothing, False)
                Dim vw As DataView = mdsPersonen.DataTable("PersTW").DefaultView
                Dim stichTagsJahr As Integer
                Dim rechenZins As Double
                Dim rechenZins2 As Double
                For Each dr As DataRow In mdsPersonen.DataTable("zinsVektor").Rows
                    stichTagsJahr = dr.Item("jahr").ToString
                    rechenZins = dr.Item("wert").ToString
                    rechenZins2 = dr.Item("wert2").ToString
                    ' The invariant culture writes the rate with "." as the decimal separator,
                    ' which the RowFilter expression needs. German formatting would produce ",".
                    vw.RowFilter = "Rechenzins=" & rechenZins.ToString(Globalization.CultureInfo.InvariantCulture)
                    For Each dv As DataRowView In vw
                        Dim stichTag As Date = dv.Item("Stichtag")
                        If stichTag.Year = stichTagsJahr Then
                            sideEffect = True
                            Exit For
                        End If
                    Next
                Next

                Call mdsPersonen.DeleteTable("zinsVektor")

                If sideEffect Then
                    strSb.Append("; Flexizins wurde angewendet")
                End If
            End If
        End If

        Return strSb.ToString
    End Function

    ''' <summary>
    ''' Store the current listview settings after reordering 
    ''' </summary>
    ''' <param name="lst">ListView</param>
    ''' <remarks>4 listviews are supposed  lstPersonen, lstMandanten ... are key words and the settings are stored in Properties.Settings </remarks>
    Friend Sub columnReordered(ByVal lst As ListView)
        ' Saves the column layout that the list currently reports. A list that cannot take focus,
        ' for example one not yet shown, is not saved.
        If Not lst.CanFocus Then Exit Sub

        Dim lstViewSetting As String
        Dim sideParts() As String

        lstViewSetting = HPRSettings.getListViewCols(lst)
        sideParts = lstViewSetting.Split(";")
        Dim cols As New Collection

        Try
            HPRSettings.saveListViewsSettings(lst, lstViewSetting)
        Catch ex As Exception
            MsgBox("Fehler in Zeile 1508: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
    End Sub


    ''' <summary>
    ''' Store the current listview settings after col width is changed
    ''' </summary>
    ''' <param name="lst">ListView</param>
    ''' <param name="e">ColumnWidthChangedEventArgs</param>
    ''' <remarks>ColumnDisplayIndex -1  indicates a column that is removed in the current customized version of HPR</remarks>
    Friend Sub columnWidthChanged(ByVal lst As ListView, ByVal e As ColumnWidthChangedEventArgs)
        ' Replaces the width part of the layout entry at the resized column's index and saves the
        ' whole layout. For example, "Mnr,60;Name,200" with column 1 resized to 250 becomes
        ' "Mnr,60;Name,250". An entry without a width part throws, and a message is shown instead
        ' of saving.
        If lst.Columns(e.ColumnIndex).DisplayIndex = -1 Then Exit Sub
        If lst.CanFocus Then

            Dim oldLstVwSetting As String
            Dim cols As String()
            Dim colProps As String()

            oldLstVwSetting = HPRSettings.getListViewCols(lst)

            cols = oldLstVwSetting.Split(";")

            Try
                colProps = cols(e.ColumnIndex).Split(",")
                colProps(1) = lst.Columns(e.ColumnIndex).Width.ToString

                cols(e.ColumnIndex) = Join(colProps, ",")
                oldLstVwSetting = Join(cols, ";")
                HPRSettings.saveListViewsSettings(lst, oldLstVwSetting)
            Catch ex As Exception
                MsgBox("Fehler in Zeile 1532: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

        End If

    End Sub

End Module
