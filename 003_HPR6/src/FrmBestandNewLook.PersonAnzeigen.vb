' Controls the mandant and person part of the form: which toolbar, menu and context-menu commands
' are enabled, the column-chooser menus built from the ListViewProperties table, the display of
' one or several selected persons, and the person IDs kept for cut and copy. showMandant and
' showPerson first fill the panels through mandantAnzeigen or personAnzeigen and then call
' setBerechtigungen, so command states are computed from the tab and record shown after loading.
' setBerechtigungen reads the archive flag of the first selected mandant from the database on
' every call. It combines that flag with the berechtigung* permission fields, the active tab of
' tbcRG and whether the shown record is unsaved. Cut and copy store the selected person IDs as a
' semicolon-separated string in selectedPersonen, and selectedPersonen4move records whether the
' action was a move or a copy.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports HPR6.clsMain
Imports System.Collections.Generic
Imports System.Text

Imports DynamicDotNetTWAIN
Imports DynamicDotNetTWAIN.PDF
Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form


#Region "Berechtigungen"
    ''' <summary>
    ''' Recomputes Enabled, Visible and ToolTipText of the toolbar, menu and context-menu commands
    ''' from scratch, so it must run again whenever the selected tab, the selected mandant, a
    ''' permission field or the new/saved state of the shown record changes.
    ''' </summary>
    Private Sub setBerechtigungen()
        ' Each failing statement is skipped and the next one runs. For example, with no mandant
        ' selected SelectedItems(0) throws, the archive read fails, isArchived keeps its default
        ' False, and all later command states are still set.
        On Error Resume Next

        Dim isArchived As Boolean
        ' Becomes True only for an unsaved person on the person tab (isPersonNew) or an empty id
        ' box on the mandant tab; on every other tab it stays False.
        Dim isNewDataRow As Boolean = False
        '================  current RowData =========================
        '----NEUEN Datensatz unterscheiden----
        Select Case tbcRG.SelectedTab.Name
            Case tabPersonenDaten.Name
                isNewDataRow = isPersonNew
            Case tabMandant.Name
                If txt_mp_MandantId.TextLength = 0 Then isNewDataRow = True
        End Select
        '----Archiv-Status lesen----
        Dim dsMan As New clsMultiDS("SELECT archiviert FROM Mandant WHERE id=" & CLng(lstMandanten.SelectedItems(0).Tag), "Mandant", hpr5Conn, False, Nothing, False)
        ' A mandant id with no row in the table is treated as not archived.
        If dsMan.DataTable("Mandant").Rows.Count <> 0 Then
            isArchived = CBool(dsMan.DataTable("Mandant").Rows(0)("archiviert"))
        Else
            isArchived = False
        End If
        '----Drucken---- 
        Select Case tbcRG.SelectedTab.Name
            Case tabPersonenDaten.Name
                toolDrucken.Enabled = berechtigungDrucken
                toolDrucken.ToolTipText = "Person drucken"
            Case tabMandant.Name
                toolDrucken.Enabled = berechtigungDrucken
                toolDrucken.ToolTipText = "Mandant drucken"
            Case tabPageInfo.Name
                toolDrucken.Enabled = berechtigungDrucken
                toolDrucken.ToolTipText = "Mandant drucken"
            Case Else
                toolDrucken.ToolTipText = ""
                toolDrucken.Enabled = False
        End Select
        ' The info tab is included because personAnzeigen shows a multi-person selection there, so
        ' printing persons stays available for it.
        If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Or tbcRG.SelectedTab.Name = tabPageInfo.Name Then
            mnuPersonDrucken.Enabled = berechtigungDrucken
            ctxPersonDrucken.Enabled = berechtigungDrucken
        Else
            mnuPersonDrucken.Enabled = False
            ctxPersonDrucken.Enabled = False
        End If
        If tbcRG.SelectedTab.Name = tabMandant.Name Then
            mnuMandantDrucken.Enabled = berechtigungDrucken
            ctxMandantDrucken.Enabled = berechtigungDrucken
        Else
            mnuMandantDrucken.Enabled = berechtigungDrucken
            ctxMandantDrucken.Enabled = berechtigungDrucken
        End If
        '----Berechnen----
        If glob_standard Then
            ' In glob_standard mode only the person tab can calculate a person,
            ' ctxMandantBerechnen is hidden, and mnuMandantBerechnen depends only on permission
            ' and archive flag, whatever tab is active.
            If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Then
                toolBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                ctxPersonBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                mnuPersonBerechnen.Enabled = berechtigungBerechnung And Not isArchived
            Else
                toolBerechnen.Enabled = False
                ctxPersonBerechnen.Enabled = False
                mnuPersonBerechnen.Enabled = False
            End If
            ctxMandantBerechnen.Visible = False

            mnuMandantBerechnen.Enabled = (berechtigungMandantBerechnen And Not isArchived)
        Else
            ' For an unsaved record at most person calculation on the person tab is offered; both
            ' mandant calculation entries stay off until the record has been stored.
            If isNewDataRow Then
                If tbcRG.SelectedTab.Name = tabPersonenDaten.Name Then
                    toolBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                    ctxPersonBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                    mnuPersonBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                    ctxMandantBerechnen.Enabled = False
                    mnuMandantBerechnen.Enabled = False

                Else
                    mnuPersonBerechnen.Enabled = False
                    toolBerechnen.Enabled = False
                    ctxPersonBerechnen.Enabled = False
                    ctxMandantBerechnen.Enabled = False
                    mnuMandantBerechnen.Enabled = False
                End If
            Else
                ' For a saved record each tab decides which calculation entries apply, and each
                ' entry a case enables also requires Not isArchived. For example,
                ' berechtigungBerechnung True with isArchived True gives toolBerechnen False on
                ' the person tab.
                Select Case tbcRG.SelectedTab.Name
                    Case tabPersonenDaten.Name
                        toolBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                        ctxPersonBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                        ctxMandantBerechnen.Enabled = False
                        mnuMandantBerechnen.Enabled = (berechtigungMandantBerechnen And Not isArchived)
                        mnuPersonBerechnen.Enabled = (berechtigungMandantBerechnen And Not isArchived)
                    Case tabMandant.Name
                        ' On the mandant tab the toolbar button follows
                        ' berechtigungMandantBerechnen instead of berechtigungBerechnung.
                        toolBerechnen.Enabled = berechtigungMandantBerechnen And Not isArchived
                        ctxPersonBerechnen.Enabled = False
                        ctxMandantBerechnen.Enabled = berechtigungMandantBerechnen And Not isArchived
                        mnuMandantBerechnen.Enabled = berechtigungMandantBerechnen And Not isArchived
                        mnuPersonBerechnen.Enabled = False
                    Case tabPageInfo.Name
                        toolBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                        ctxPersonBerechnen.Enabled = berechtigungBerechnung And Not isArchived
                        ctxMandantBerechnen.Enabled = berechtigungMandantBerechnen And Not isArchived
                        mnuMandantBerechnen.Enabled = berechtigungMandantBerechnen And Not isArchived
                        mnuPersonBerechnen.Enabled = False
                    Case Else
                        toolBerechnen.Enabled = False
                        ctxPersonBerechnen.Enabled = False
                        ctxMandantBerechnen.Enabled = berechtigungMandantBerechnen And Not isArchived
                        mnuMandantBerechnen.Enabled = berechtigungMandantBerechnen And Not isArchived
                        mnuPersonBerechnen.Enabled = False
                End Select
            End If
        End If
        '---Gutachten
        If tbcRG.SelectedTab.Name = tabMandant.Name Then
            ' The Gutachten and E-Akte entries are only set while the mandant tab is active; on
            ' other tabs they keep whatever state they had before.
            ctxMandantGutachten.Enabled = berechtigungGuta
            mnuMandantGutachten.Enabled = berechtigungGuta

            ' The E-Akte entries are switched off first and turned on again only for exactly one
            ' selected mandant with option_eakte set, then following berechtigungEakteSehen.
            ctxElAkte.Enabled = False
            mnuMandantEAkte.Enabled = False
            If lstMandanten.SelectedItems.Count = 1 Then
                If option_eakte Then
                    ctxElAkte.Enabled = berechtigungEakteSehen
                    mnuMandantEAkte.Enabled = berechtigungEakteSehen
                End If
            End If
        End If
        '====löschen
        toolDelete.Enabled = False
        ' All delete entries are reset here, so each case below only switches on its own entries,
        ' and any tab without a case leaves deleting disabled.
        toolDelete.ToolTipText = ""
        mnuMandantDelete.Enabled = False
        mnuPersonDelete.Enabled = False
        ctxMandantenDelete.Enabled = False
        ctxPersonenDelete.Enabled = False


        Select Case tbcRG.SelectedTab.Name
            Case tabMandant.Name
                ' An empty txt_mp_MandantId means the mandant has not been stored yet, so there is
                ' nothing to delete.
                If txt_mp_MandantId.TextLength > 0 Then
                    toolDelete.Enabled = berechtigungDelete AndAlso Not isNewDataRow
                    mnuMandantDelete.Enabled = berechtigungDelete AndAlso Not isNewDataRow
                    ctxMandantenDelete.Enabled = True
                    toolDelete.ToolTipText = "Mandant löschen"
                End If


            Case tabPersonenDaten.Name
                If Not isPersonNew Then
                    toolDelete.Enabled = berechtigungDelete AndAlso Not isNewDataRow
                    mnuPersonDelete.Enabled = berechtigungDelete AndAlso Not isNewDataRow
                    ctxPersonenDelete.Enabled = True
                    toolDelete.ToolTipText = "Person löschen"
                End If
            ' On the Beihilfe tab the toolbar delete removes a Beihilfe tariff and depends only on
            ' berechtigungDelete.
            Case tabBeihilfe.Name
                toolDelete.Enabled = berechtigungDelete
                toolDelete.ToolTipText = "Beihilfetarif löschen"
        End Select
        ' showRGinterim blocks only the toolbar button for a new mandant; the menu entry depends
        ' on the permission alone.
        toolMandantNeu.Enabled = berechtigungNeu And Not showRGinterim
        mnuMandantHinzufügen.Enabled = berechtigungNeu
        ' Copying a mandant needs the mandant tab with an already stored mandant; the context
        ' entry mirrors the menu entry, so the two always agree.
        mnuMandantKopieren.Enabled = (berechtigungNeu AndAlso Not isNewDataRow AndAlso tbcRG.SelectedTab.Name = tabMandant.Name)
        ctxMandantKopieren.Enabled = mnuMandantKopieren.Enabled
        ' Personen
        If lstMandanten.SelectedItems.Count = 1 AndAlso Not isNewDataRow Then
            ' New persons need exactly one selected, saved mandant, and the tooltips name that
            ' mandant using the text from txt_mp_Name.
            toolPersonNeu.Enabled = berechtigungNeu AndAlso Not isNewDataRow And Not showRGinterim
            toolPersonNeu.ToolTipText = "Neue Person für Mandant " & txt_mp_Name.Text
            mnuPersonNeu.Enabled = berechtigungNeu AndAlso Not isNewDataRow
            mnuPersonNeu.ToolTipText = "Neue Person für Mandant " & txt_mp_Name.Text

            ctxPersonNeu.Enabled = berechtigungNeu AndAlso Not isNewDataRow
        Else
            toolPersonNeu.Enabled = False
            toolPersonNeu.ToolTipText = ""
            mnuPersonNeu.Enabled = False
            mnuPersonNeu.ToolTipText = ""
            ctxPersonNeu.Enabled = False
        End If

        ' Copying into a new person is offered only on the person tab and only for a person that
        ' is already stored.
        If tbcRG.SelectedTab.Name <> tabPersonenDaten.Name Then
            mnuPersonNeuKopie.Enabled = False
            ctxPersonNeuCopy.Enabled = False
            toolNeuePersonKopieren.Enabled = False
        Else
            mnuPersonNeuKopie.Enabled = berechtigungNeu AndAlso Not isPersonNew
            ctxPersonNeuCopy.Enabled = berechtigungNeu AndAlso Not isPersonNew
            toolNeuePersonKopieren.Enabled = berechtigungNeu AndAlso Not isPersonNew
        End If

        ' The person and mandant tabs also require their edit area to be enabled. The options tab
        ' can always be saved, the listed display tabs never, and the EAP tab follows
        ' berechtigungParamEakte instead of berechtigungSpeichern.
        Select Case tbcRG.SelectedTab.Name
            Case tabPersonenDaten.Name
                toolSave.Enabled = berechtigungSpeichern And tabPersonenDaten.Enabled
            Case tabMandant.Name
                toolSave.Enabled = berechtigungSpeichern And pnlMandantEdit.Enabled
            Case TabPageEAP.Name
                toolSave.Enabled = berechtigungParamEakte
            Case TabPageBeamtenSchnittstelle.Name, tabDatenbank.Name, tabPageInfo.Name, tabPageKonvert.Name
                toolSave.Enabled = False
            Case tabOptionen.Name
                toolSave.Enabled = True
            Case Else
                toolSave.Enabled = berechtigungSpeichern
        End Select


        ' =============Rechengrundlagen ================================
        mnuRechenGrundLagen.Enabled = berechtigungRG

    End Sub
#End Region


    ''' <summary>
    ''' Loads the selected mandant, refreshing the person list if requested, and only then
    ''' recomputes command states so they match the newly shown mandant. Any exception is shown in a
    ''' message box with its stack trace and is not passed on.
    ''' </summary>
    Friend Sub showMandant(ByVal refreshPersonenLst As Boolean)
        Try

            mandantAnzeigen(refreshPersonenLst)

            setBerechtigungen()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 3617: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")

        End Try
    End Sub
    ''' <summary>
    ''' Fills the mandant and person column-chooser submenus with one item per ListViewProperties
    ''' row, using Feld as the item Name and Beschriftung as its Text. Returns False if reading
    ''' either table fails and True otherwise. A failure on the mandant table is reported as the
    ''' open file not being an HPR database, so this call also checks the database.
    ''' </summary>
    Private Function buildContextMenues() As Boolean
        Try

            Try
                ' Clearing first keeps repeated calls from adding each column twice.
                ctxMandantSpalten.DropDownItems.Clear()
                Dim holMandantProperties As New clsMultiDS("Select * from ListViewProperties where Tabelle='Mandant'", "ListViewProperties", hpr5Conn, False, Nothing, True)
                Dim dtM As DataTable = holMandantProperties.DataTable("ListViewProperties")
                Dim ctxItem As ToolStripMenuItem
                For Each drv As DataRow In dtM.Rows

                    ctxItem = New ToolStripMenuItem
                    ctxItem.Name = drv("Feld").ToString
                    ctxItem.Text = CStr(drv("Beschriftung"))
                    ctxMandantSpalten.DropDownItems.AddRange(New ToolStripItem() {ctxItem})
                    ' The Mitglied column gets an item but stays hidden, so it cannot be switched
                    ' from this menu.
                    If drv("Feld") = "Mitglied" Then ctxItem.Visible = False
                Next drv

            Catch exTable As Exception
                MsgBox("Die Datei '" & hpr5Conn.db & "' ist KEINE HPR Datenbank!", MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                Return False
            End Try

            Try
                ctxPersonSpalten.DropDownItems.Clear()
                Dim holPersonProperties As New clsMultiDS("Select * from ListViewProperties where Tabelle='Person'", "ListViewProperties", hpr5Conn, False, Nothing, True)
                Dim dtP As DataTable = holPersonProperties.DataTable("ListViewProperties")

                Dim ctxItem As ToolStripMenuItem
                For Each drv As DataRow In dtP.Rows
                    ctxItem = New ToolStripMenuItem
                    ctxItem.Name = drv("Feld").ToString
                    ctxItem.Text = CStr(drv("Beschriftung"))
                    ctxPersonSpalten.DropDownItems.AddRange(New ToolStripItem() {ctxItem})
                    ' As with Mitglied for mandants, the PersNr item exists but is hidden.
                    If drv("Feld") = "PersNr" Then ctxItem.Visible = False
                Next drv

            Catch exTable As Exception
                ' Unlike the mandant part, a failure here returns False without a message.
                Return False
            End Try

        Catch exGeneral As Exception


        Finally

        End Try


        Return True

    End Function
    ''' <summary>
    ''' The clicked item's Name holds the Feld value set in buildContextMenues. After
    ''' toggleColumnVisibility has handled the click, the columns of lstMandanten are rebuilt.
    ''' </summary>
    Private Sub mnuMandantSpalten_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ctxMandantSpalten.DropDownItemClicked
        toggleColumnVisibility(lstMandanten, sender, e)
        buildLstViewColumns(lstMandanten)

    End Sub

    ''' <summary>
    ''' Same flow as for mandants, applied to lstPersonen.
    ''' </summary>
    Private Sub mnuPersonSpalten_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ctxPersonSpalten.DropDownItemClicked
        toggleColumnVisibility(lstPersonen, sender, e)
        buildLstViewColumns(lstPersonen)
    End Sub

    ''' <summary>
    ''' Remembers the current selection and shows either the info tab for several persons or the
    ''' person tab for a single person.
    ''' </summary>
    Private Sub personAnzeigen()

        ' PersonenIDs einlesen und zurückschreiben für Listenfenster
        Dim sbPersonIDs As New StringBuilder()
        ' Tags are joined with ";", so selected tags 12, 15 and 40 are stored as "12;15;40"; with
        ' nothing selected an empty string is stored in LetztePersonen.
        For Each lstItem As ListViewItem In lstPersonen.SelectedItems
            If sbPersonIDs.Length = 0 Then
                sbPersonIDs.Append(lstItem.Tag.ToString())
            Else
                sbPersonIDs.Append(";").Append(lstItem.Tag.ToString)
            End If
        Next lstItem
        My.Settings.LetztePersonen = sbPersonIDs.ToString

        ' alllowTabControlDeselect is True only around the programmatic tab switch and is reset
        ' right after, both here and below.
        If lstPersonen.SelectedItems.Count > 1 Then  ' mehrere Personen selektiert
            alllowTabControlDeselect = True
            fillPnlInfo("Person")
            listenstatus = "personenanzeigen"
            tbcRG.SelectTab(tabPageInfo)
            alllowTabControlDeselect = False
            Exit Sub
        End If
        Dim actPERID As Long
        If lstPersonen.SelectedItems.Count = 1 Then
            ' With exactly one item selected, Count - 1 is index 0.
            actPERID = CLng(lstPersonen.SelectedItems(lstPersonen.SelectedItems.Count - 1).Tag)
            fillPnlPerson(actPERID)
            fillPnlEigeneFelder(actPERID)
        ElseIf lstPersonen.Items.Count <= 0 Then
            fillPnlPerson(-1)
            fillPnlEigeneFelder(-1)
        End If
        ' The person tab is selected only if it is not already active.
        If tbcRG.SelectedTab.Name <> tabPersonenDaten.Name Then
            alllowTabControlDeselect = True
            tbcRG.SelectTab(tabPersonenDaten)
            alllowTabControlDeselect = False
        End If


    End Sub
    ''' <summary>
    ''' Returns early while doNothing is set or when no person is selected, so in those cases
    ''' neither the panels nor the command states change. setBerechtigungen runs last so it sees the
    ''' tab chosen by personAnzeigen.
    ''' </summary>
    Private Sub showPerson()
        If doNothing Then Exit Sub 'Preventing reentrance



        If lstPersonen.SelectedItems.Count = 0 Then Exit Sub


        personAnzeigen()
        setBerechtigungen()


    End Sub

    ''' <summary>
    ''' Each tag is prefixed with ";" and the first character is cut off afterwards. For example,
    ''' tags 7 and 9 build ";7;9" and store "7;9". Setting selectedPersonen4move to True marks these
    ''' persons for moving.
    ''' </summary>
    Private Sub ctxPersonenAusschneiden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxPersonenAusschneiden.Click
        Dim i As Integer
        Dim tmp As String = ""
        For i = 0 To lstPersonen.SelectedItems.Count - 1
            tmp = tmp & ";" & lstPersonen.SelectedItems(i).Tag.ToString
        Next i
        ' Without a selection tmp stays empty, and Substring(1) is skipped because it would fail
        ' on an empty string.
        If tmp.Length = 0 Then
            selectedPersonen = ""
        Else
            selectedPersonen = tmp.Substring(1)
        End If
        selectedPersonen4move = True
    End Sub

    ''' <summary>
    ''' Builds the same ID string as cutting, but selectedPersonen4move is False, so the persons are
    ''' marked for copying rather than moving.
    ''' </summary>
    Private Sub ctxPersonenKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxPersonenKopieren.Click
        Dim i As Integer
        Dim tmp As String = ""
        For i = 0 To lstPersonen.SelectedItems.Count - 1
            tmp = tmp & ";" & lstPersonen.SelectedItems(i).Tag.ToString
        Next i
        If tmp.Length = 0 Then
            selectedPersonen = ""
        Else
            selectedPersonen = tmp.Substring(1)
        End If
        selectedPersonen4move = False

    End Sub
    ''' <summary>
    ''' Reports whether a person with this number exists under the mandant given by mandantNr, which
    ''' is matched against MID.
    ''' </summary>
    Private Function personExists(ByVal personNr As String, ByVal mandantNr As String) As Boolean


        Dim dt As System.Data.DataTable
        Dim ds As clsMultiDS
        Try
            ' Quotes in the person number are doubled so it stays one SQL string literal, for
            ' example A'1 becomes 'A''1'. A non-numeric mandantNr makes CLng throw inside the Try.
            ds = New clsMultiDS("Select * from Person where PersNr='" & Replace(personNr, "'", "''") & "' and MID=" & CLng(mandantNr), "Person", hpr5Conn, False, Nothing, False)
            dt = ds.DataTable("Person")
        Catch ex As Exception
            MsgBox("Fehler bei Suchen nach Person " & personNr & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            ' Any failed lookup is reported and then answers True, so callers treat it as if the
            ' person already exists.
            Return True
        End Try
        ' One or more matching rows count as existing.
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
