' Runs a print preview form that loads person and client data, offers reports by category and
' shows the chosen one in a Crystal Reports viewer created at runtime. On Load the person tables
' are read into mdsPersonen, the category list is built, and control states and window bounds are
' restored from My.Settings. fillCmbReports fills the report list for a category and selects a
' remembered report. listenDruck takes the title from the combo text and passes it to showReport,
' which frees the previous report through clearMe, builds a new one with fill_report and assigns
' it to rptViewer. On closing, onClose runs first, then closeMe frees the reports and writes the
' control states back to My.Settings.
Imports System.IO

Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Combo entries look like "A | Report title", so only the trimmed text after the first "|" is
    ''' passed on, giving "Report title". Text without "|" is used as it is, and an empty combo does
    ''' nothing. The wait cursor is reset after the Catch, so it is restored even when showReport
    ''' throws.
    ''' </summary>
    Private Sub listenDruck(ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS, ByVal mandanten As String)

        Me.Cursor = Cursors.WaitCursor

        Try
            If cmbReports.Text.Length > 0 Then
                Dim reportTitle As String
                If cmbReports.Text.IndexOf("|") > -1 Then
                    reportTitle = cmbReports.Text.Substring(cmbReports.Text.IndexOf("|") + 1).Trim
                Else
                    reportTitle = cmbReports.Text
                End If
                showReport(reportTitle, kategorie, mdsPersonen, mandanten)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Report definitions are reloaded on every call, and only the visible ones of the given
    ''' category are listed, using their ToString text. If the category is not in the dictionary,
    ''' the list stays empty and no preselection happens.
    ''' </summary>
    Private Sub fillCmbReports(ByVal kategorie As String)

        Dim letzterReport = ""
        Try
            Dim lastTxt = cmbReports.Text
            Dim reps = ReportVerwaltung.loadReports("", gutachten)
            cmbReports.Items.Clear()

            If reps.ContainsKey(kategorie) Then
                For Each msr As ReportElement In reps(kategorie)
                    If msr.Visibility Then
                        cmbReports.Items.Add(msr.ToString)
                    End If
                Next
            End If


            If cmbReports.Items.Count > 0 Then
                ' The remembered report is chosen by the category combo's text, not by the
                ' kategorie parameter. Any other text leaves letzterReport empty.
                Select Case cmbKategorie.Text
                    Case "Mandant"
                        letzterReport = My.Settings.LetzterReportM
                    Case "Person"
                        letzterReport = My.Settings.LetzterReportP
                    Case "Bestand"
                        ' letzterReport is still empty at this point, so the Bestand setting is
                        ' always taken.
                        If letzterReport = "" Then
                            letzterReport = My.Settings.LetzterReport
                        End If
                End Select
                ' A remembered "Ergebnis reduziert" is looked up as "Ergebnis".
                If letzterReport = "Ergebnis reduziert" Then
                    letzterReport = "Ergebnis"
                End If

                If reps.ContainsKey(kategorie) Then
                    ' The remembered report is matched by Name first, then by display text. Only
                    ' visible entries count, and if neither matches, the first item is used.
                    Dim rpEl = reps(kategorie).Find(Function(z)
                                                        Return z.Visibility AndAlso z.Name = letzterReport
                                                    End Function)

                    If rpEl IsNot Nothing Then
                        cmbReports.Text = rpEl.ToString
                    Else
                        rpEl = reps(kategorie).Find(Function(z)
                                                        Return z.Visibility AndAlso z.ToString = letzterReport
                                                    End Function)

                        If rpEl IsNot Nothing Then
                            cmbReports.Text = rpEl.ToString
                        Else
                            cmbReports.SelectedIndex = 0
                        End If
                    End If
                End If

            End If

            ' A report held by the form overrides the remembered selection. A report named
            ' "Gutachten" is added to the list explicitly, so the combo holds it even when the
            ' visibility or category filter above left it out.
            If report IsNot Nothing Then
                cmbReports.Text = report.ToString
                If report.Name = "Gutachten" Then
                    cmbReports.Items.Add(report.ToString)
                    cmbReports.Text = report.ToString
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in Zeile 755: " + ex.Message, MsgBoxStyle.Exclamation, "")
        End Try

    End Sub

    ''' <summary>
    ''' With On Error Resume Next, a failing step does not stop the later ones, so the settings are
    ''' still saved if releasing the reports fails.
    ''' </summary>
    Friend Sub closeMe()
        On Error Resume Next
        clearMe()
        mdsPersonen = Nothing
        mdsReport = Nothing

        With My.Settings
            .crxSeitenzahlen = cmbCRXSeitenzahl.Text
            .useBarwerte = chkBarwerte.Checked
            .printZinsausweis = cmbZinsanteil.Text
            .crxLebenserwartung = chklebensErwartung.Checked
            .crxBeihilfe = chkBeihilfe.Checked
            .crxDruckdatum = chkDruckDatum.Checked
            .crxGruppierung = cmbGruppe.Text
            .crxJeMandant = chkJeMandant.Checked
            .showTechnRentner = chkTechnrentner.Checked
            .crxUnterschiedsbetrag = chkUnterschiedsbetragESTG.Checked
            .Anonymisierung = chkAnonymisierung.Checked
            ' Bounds are saved only in the Normal state, as "Top;Left;Height;Width", for example
            ' "100;50;800;1000", which is the format Load parses back. A maximized or minimized
            ' window keeps the last saved bounds.
            If Me.WindowState = FormWindowState.Normal Then
                .frmCrx = Me.Top & ";" & Me.Left & ";" & Me.Height & ";" & Me.Width
            End If
        End With
        My.Settings.Save()

        ' The number of value rows is written back only when the text is numeric. Otherwise the
        ' stored system parameter keeps its value.
        If IsNumeric(txtAnzJahre.Text) Then
            sysparFNC.setSysPar("AnzTeilwertZeilen", txtAnzJahre.Text)
        End If

    End Sub

    ''' <summary>
    ''' onClose runs before closeMe, while the report and the datasets are still loaded.
    ''' </summary>
    Private Sub frmCrystalReportsViewer_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If onClose IsNot Nothing Then
            onClose.Invoke()
        End If
        closeMe()
    End Sub

    Private Sub frmCrystalReportsViewer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp


    End Sub

    Private Sub frmCrystalReportsViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Errors while reading the licence and while binding the viewer are swallowed, so
            ' loading continues without them.
            Try 'Lizenz auslesen
                Dim lizenzid = General.licenceString
                General.readLicenceProperties(lizenzid)
            Catch
            End Try

            Try ' binden des CR-Viewers an das Formular

                ' The viewer is created at runtime inside pnlCR. The rest of the form uses it only
                ' through rptViewer.
                crlb = New CRLatebinding
                rptViewer = crlb.addCrystalReportsViewer(pnlCR)
            Catch
            End Try

            ' This matches "Person", "DirtyPerson" and "NewPerson" regardless of case. The person
            ' data is also loaded for any other category when a person was handed in, because the
            ' category list offers Person whatever category the viewer opened with.
            If kategorie.ToLower.Contains("person") OrElse Val(personenIDs) > 0 Then

                Try
                    'DataTable Person
                    Dim selPerson As String
                    ' personenIDs is either a list like "(3,7)", which gives "in (3,7)", or a
                    ' single id like "42", which gives "= 42". Every person query below uses this
                    ' same clause.
                    If (personenIDs.StartsWith("(") And personenIDs.EndsWith(")")) Then
                        selPerson = "in " + personenIDs
                    Else
                        selPerson = "= " + personenIDs
                    End If

                    ' Person is the dataset's first table, and the related tables are added to it
                    ' under their own names, some sorted by year, vector type or reporting date.
                    mdsPersonen = New clsMultiDS("select * from Person where id " + selPerson, "Person", hpr5conn, , , True)
                    'DataTable PersVek
                    mdsPersonen.Add("Select * from PersDyn where PersId " + selPerson, "PersDyn", , , True)
                    mdsPersonen.Add("Select * from PersVek where PersId " + selPerson + " order by VektorArt,Jahr", "PersVek", , , True)
                    'DataTable PersTZ
                    mdsPersonen.Add("Select * from PersTZ where PersId " + selPerson + " order by Jahr", "PersTZ", , , True)
                    'DataTable PersTW
                    mdsPersonen.Add("Select * from PersTW where PersId " + selPerson + " order by Stichtag", "PersTW", , , True)
                    'DataTable PersErg ,Ergebnis zuer Berechnung
                    mdsPersonen.Add("Select * from PersErg where PersId " + selPerson, "PersErg", , , True)
                    'DataTable PersErg2 ,Ergebnis in HGB und IFRS etc
                    mdsPersonen.Add("Select * from PersErg2 where PersId " + selPerson, "PersErg2", , , True)
                    'DataTable PersJub, enthält bei Jubilare den Jubilaerafaktor
                    mdsPersonen.Add("Select * from PersJub where Persid " + selPerson + " order by jahr", "PersJub", , , True)
                    'DataTable PersErgZinsen, enthält die Zinsen fuer RSt und Beihilfe in diesem Geschäftsjahr
                    mdsPersonen.Add("Select * from PersErgZinsen where Persid " + selPerson + " order by jahr", "PersErgZinsen", , , True)
                    ' This table has its own Try, so if it fails only this table is missing and
                    ' the Mandant table is still loaded.
                    Try
                        mdsPersonen.Add("Select * from PersAnrGRV where Persid " + selPerson, "PersAnrGRV", , , True)
                    Catch ex As Exception

                    End Try
                    'DataTable Mandant
                    Dim persMid As String = mdsPersonen.DataTable("Person").Rows(0).Item("MID")
                    ' The form's mid is replaced by the person's client only for person
                    ' categories.
                    If kategorie.ToLower.Contains("person") Then mid = persMid

                    ' The mandant id is read from the first Person row only. If no person is
                    ' found, Rows(0) throws, and the catch below skips the Mandant table and
                    ' leaves mid unset. The client handed in stays for the other categories.
                    mdsPersonen.Add("Select id,BilMon,RenteAb,Bundesland,WaisenEndAlter,ZinsGrundLage,RechnungsZins,AnrSVProzent,AnzZahlungen,HrWert,RechnungsZinsATZ,RechnungsZinsBH,finBeg,bewertungsverfahren,mandantname from Mandant where Id=" + persMid, "Mandant", , , True)
                Catch ex As Exception

                End Try

            End If

            ' The DirtyPerson and NewPerson categories only add "Person" to the existing items
            ' without clearing them. All other categories get the three standard entries, with the
            ' incoming category selected.
            Select Case kategorie
                Case "DirtyPerson", "NewPerson"
                    cmbKategorie.Items.Add("Person")
                    cmbKategorie.Text = "Person"
                Case Else
                    cmbKategorie.Items.Clear()
                    cmbKategorie.Items.Add("Bestand")
                    cmbKategorie.Items.Add("Mandant")
                    cmbKategorie.Items.Add("Person")
                    cmbKategorie.Text = kategorie
            End Select

            Me.mdsPersonen = mdsPersonen

            lblStatus.Text = ""

            cmbGruppe.Items.Clear()

            cmbGruppe.Items.Add(grpKeine)
            cmbGruppe.Items.Add(grpAlle)
            cmbGruppe.Items.Add(grpAV)
            cmbGruppe.Items.Add(grpAEV)
            Me.Text = "HPR Druckvorschau"

            ' The export button appears only if HPRExport.exe exists in the program data folder.
            If File.Exists(Path.Combine(General.getProgramData, "HPRExport.exe")) Then
                cmdExportBaustein.Visible = True
            End If

            ' Archiving stays off while nothing is loaded. showReport decides again once a report
            ' is shown.
            If rptViewer.ReportSource Is Nothing Then
                cmdArchive.Enabled = False
            End If

            If glob_beih = True Then
                chkBeihilfe.Visible = True
            Else
                chkBeihilfe.Visible = False
                chkBeihilfe.Checked = False
            End If

            ' If no page-number setting was saved, the first entry of the combo is used.
            If My.Settings.crxSeitenzahlen <> "" Then
                cmbCRXSeitenzahl.Text = My.Settings.crxSeitenzahlen
            Else
                cmbCRXSeitenzahl.Text = cmbCRXSeitenzahl.Items(0).ToString
            End If

            cmbArchiviert.SelectedIndex = 0
            rptViewer.EnableDrillDown = False

            'gespeicherte Einstellungen aus Settings laden
            With My.Settings
                ' All of these settings share one Try, so the first setting that fails to load
                ' leaves the rest at their designer defaults.
                Try
                    chkBeihilfe.Checked = .crxBeihilfe
                    chkDruckDatum.Checked = .crxDruckdatum
                    ' If no grouping was saved, the crxGetrennt flag chooses between grpAlle and
                    ' grpKeine.
                    If .crxGruppierung = "" Then
                        If .crxGetrennt Then
                            cmbGruppe.Text = grpAlle
                        Else
                            cmbGruppe.Text = grpKeine
                        End If
                    Else
                        cmbGruppe.Text = .crxGruppierung
                    End If
                    chkJeMandant.Checked = .crxJeMandant
                    cmbZinsanteil.Text = .printZinsausweis
                    chkTechnrentner.Checked = .showTechnRentner
                    chkUnterschiedsbetragESTG.Checked = CType(.crxUnterschiedsbetrag, Boolean)
                    chkAnonymisierung.Checked = .Anonymisierung
                Catch
                End Try
            End With

            ' If the system parameter is not set, 5 rows are used.
            txtAnzJahre.Text = sysparFNC.getSysPar("AnzTeilwertZeilen", 5)

            Try
                chklebensErwartung.Checked = My.Settings.crxLebenserwartung
            Catch
            End Try
            If Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Normal
            End If

            Try
                ' "0;0;0;0" and empty values are skipped. Top and Left are used only from -5 up to
                ' 30 pixels short of the primary working area, so with a 1040-pixel-high working
                ' area Top may be at most 1009. Height is at least 640 and width at least 600. A
                ' part that is not a number throws, and the Catch then keeps the remaining bounds.
                If My.Settings.frmCrx <> "0;0;0;0" And My.Settings.frmCrx.Trim <> "" Then
                    Dim fp = Split(My.Settings.frmCrx, ";")
                    If fp(0) > -5 And fp(0) < Screen.PrimaryScreen.WorkingArea.Height - 30 Then
                        Me.Top = fp(0)
                    End If
                    If fp(1) > -5 And fp(1) < Screen.PrimaryScreen.WorkingArea.Width - 30 Then
                        Me.Left = fp(1)
                    End If
                    If fp(2) < 640 Then
                        Me.Height = 640
                    Else
                        Me.Height = fp(2)
                    End If
                    If fp(3) < 600 Then
                        Me.Width = 600
                    Else
                        Me.Width = fp(3)
                    End If
                End If
            Catch ex As Exception

            End Try

            'Deckblatteinstellungen
            deckblatt.fillCMBDeckblatt(cmbDeckblatt)


            changeCHMPath(HelpProvider1)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Closes and disposes both the viewer's current report and the export document, then forces a
    ''' garbage collection so their resources are freed before the next report is loaded. On Error
    ''' Resume Next lets each step run even if an earlier one fails.
    ''' </summary>
    Private Sub clearMe()
        On Error Resume Next
        If rptViewer.ReportSource IsNot Nothing Then
            Dim rs = rptViewer.ReportSource
            If rs IsNot Nothing Then
                rs.Close()
                rs.Dispose()
            End If

            rptViewer.ReportSource = Nothing
        End If

        If repDocExpo IsNot Nothing Then
            repDocExpo.Close()
            repDocExpo.Dispose()
            repDocExpo = Nothing
        End If
        System.GC.Collect()

    End Sub

    'Periodenbezogene Berichte anzeigen
    '--------------------------------- 
    Friend Sub showReport(ByVal reportTitle As String, ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS, ByVal mandanten As String)

        ' The previous report is freed before the next one is built, so only one report document
        ' is open at a time. If fill_report returns Nothing, the viewer stays empty.
        clearMe()
        Dim rd = fill_report(mandanten, reportTitle, kategorie, mdsPersonen)
        If rd Is Nothing Then Exit Sub

        ' The combo is matched to the loaded report's file. For example, "HPRListe.rpt" gives
        ' "Liste", and the first entry starting with "Liste | " is selected unless the current
        ' text already starts with it.
        Dim selReportName = Path.GetFileNameWithoutExtension(rd.FileName).Replace("HPR", "")

        If Not Me.cmbReports.Text.StartsWith(selReportName + " | ") Then
            For Each itm In Me.cmbReports.Items
                If itm.ToString.StartsWith(selReportName + " | ") Then
                    Me.cmbReports.Text = itm
                    Exit For
                End If
            Next
        End If
        Try

            rptViewer.ShowRefreshButton = False
            rptViewer.ShowCloseButton = False
            rptViewer.ShowGroupTreeButton = False
            ' Archiving is enabled only with the eAkte option and when LetzteMandanten holds
            ' exactly one client. "12" qualifies, "12;15" does not, and an empty value also splits
            ' into one element.
            If option_eakte = True Then
                'berichte für Mandanten in eAkte machbar
                cmdArchive.Enabled = My.Settings.LetzteMandanten.Split(CChar(";")).Length = 1
            Else
                cmdArchive.Enabled = False
            End If

            ' The report is assigned last, after the toolbar buttons have been set up.
            rptViewer.ReportSource = rd
        Catch ex As Exception
            MessageBox.Show("Fehler beim Anzeigen des Berichtes: " + ex.Message)
        End Try

    End Sub
    '--------------------------------

End Class
