' Creates Access stocks from a template file, switches between stocks kept on SQL Server, drives
' the import tab, and filters typed characters in the form's numeric text boxes. A new Access
' stock is copied from the template and can have its example data removed over a separate
' connection. It is then opened through changeDb or only added to the recent list. closeDB and
' SQLBestandWechseln share the same teardown: move to the start tab, call handle_sperre, clear
' both caches, and close the calculation bases and system parameters before any new state is
' loaded. Every programmatic tab change raises alllowTabControlDeselect just around SelectTab and
' lowers it straight after.
Imports HPR6.General
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports HPR6.PrConst
Imports HPR6.PrTable
Imports HPR6.PrAllg
Imports HPR6.PrFunc
Imports HPR6.HPRDB
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports Dynamsoft.DotNet.TWAIN

Partial Friend Class FrmBestand
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for a target .accdb path, copies the template bestand.hpr from the program data folder
    ''' there, optionally empties the example tables, then opens the file or only records it in the
    ''' recent list. Any exception is shown by the outer handler, possibly after the copy already
    ''' exists.
    ''' </summary>
    Private Sub AccessCreateNewDB()
        Try
            Dim saveFile As New SaveFileDialog

            ' An existing file is not overwritten; the check below offers to open it instead, so
            ' the dialog's own overwrite prompt is turned off.
            saveFile.OverwritePrompt = False
            saveFile.Title = "Verzeichnis und Name des neuen Bestandes"
            saveFile.CheckPathExists = True

            ' With AddExtension and DefaultExt, a typed name without extension gets ".accdb", so
            ' "Neu" becomes "Neu.accdb".
            saveFile.AddExtension = True
            saveFile.DefaultExt = "accdb"
            saveFile.InitialDirectory = My.Settings.NeuerBestand
            saveFile.Filter = "Microsoft Access | *.accdb"
            If saveFile.ShowDialog = DialogResult.Cancel Then Exit Sub

            ' The folder is remembered as soon as the dialog is confirmed, including the branches
            ' below that exit early.
            My.Settings.NeuerBestand = System.IO.Path.GetDirectoryName(saveFile.FileName)

            ' For an existing file nothing is copied or deleted: it is either opened or just added
            ' to the recent list.
            If System.IO.File.Exists(saveFile.FileName) Then


                If MsgBox("Bestand schon vorhanden!" & vbCrLf & vbCrLf & _
                          "Soll der neue Bestand geöffnet werden?", _
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.Yes Then
                    changeDb(saveFile.FileName)
                    Exit Sub
                Else
                    recentlist.addRecentList(saveFile.FileName, "")
                    Exit Sub
                End If
            End If

            ' The target cannot exist at this point because of the check above, so the copy
            ' creates a new file.
            FileCopy(getProgramData() & "\Daten\bestand.hpr", saveFile.FileName)

            Dim fi As System.IO.FileInfo
            fi = New System.IO.FileInfo(saveFile.FileName)
            ' Xor toggles the bit, so it clears ReadOnly only because IsReadOnly has confirmed the
            ' bit is set.
            If fi.IsReadOnly Then
                fi.Attributes = fi.Attributes Xor System.IO.FileAttributes.ReadOnly
            End If

            If MsgBox("Wollen Sie Beispiel-Daten in der Datenbank haben?", _
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.No Then

                'löschen der beispiel-daten!
                Try
                    ' A separate login and connection are built for the new file, so the currently
                    ' open hpr5Conn is neither used nor changed.
                    Dim newLogin As New clsLogin("admin", hppw, "", saveFile.FileName, getProvider(saveFile.FileName), "", False, False)
                    Dim newConn As New clsConn
                    newConn.Provider = getProvider(saveFile.FileName)

                    newConn.SetConn(newLogin.GetConnStr)
                    newConn.OpenConn()
                    ' Each listed table is emptied in turn, with Person and Mandant last; the
                    ' structure of the file stays intact.
                    newConn.CallSQL("DELETE FROM PersAnrGRV", False, True)
                    newConn.CallSQL("DELETE FROM PersDyn", False, True)
                    newConn.CallSQL("DELETE FROM PersErg", False, True)
                    newConn.CallSQL("DELETE FROM PersErg2", False, True)
                    newConn.CallSQL("DELETE FROM PersErgZinsen", False, True)
                    newConn.CallSQL("DELETE FROM PersJub", False, True)
                    newConn.CallSQL("DELETE FROM PersjubAllgemein", False, True)
                    newConn.CallSQL("DELETE FROM PersTW", False, True)
                    newConn.CallSQL("DELETE FROM PersTZ", False, True)
                    newConn.CallSQL("DELETE FROM PersVek", False, True)
                    newConn.CallSQL("DELETE FROM Person", False, True)
                    newConn.CallSQL("DELETE FROM Mandant", False, True)

                    newConn.CloseConn()

                Catch ex As System.Exception
                    ' A failure here only shows its message; the new file stays in place and the
                    ' steps below still run.
                    MsgBox(ex.Message)
                End Try

            End If

            ' Offered for every newly created file, whether or not the example data was removed.
            If MsgBox("Neuer Bestand wurde angelegt!" & vbCrLf & vbCrLf & _
                          "Soll der neue Bestand geöffnet werden?", _
                          MsgBoxStyle.Question + MsgBoxStyle.YesNo, "HPR Pensionsrückstellung") = MsgBoxResult.Yes Then
                changeDb(saveFile.FileName)
            Else
                recentlist.addRecentList(saveFile.FileName, "")
            End If


        Catch ex As System.Exception
            MsgBox("Fehler in Zeile 20405: " & ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Sub

    ''' <summary>
    ''' Shared by two menu entries; both only bring up the import tab.
    ''' </summary>
    Private Sub RechengrundlagenImportierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImpRG.Click, mnuSQLDatenAusACC.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabImpACC)
        alllowTabControlDeselect = False
    End Sub


    ''' <summary>
    ''' Only lets the user choose the source file for the import; the import itself starts in
    ''' cmdImport_Click.
    ''' </summary>
    Private Sub cmdImpRG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImpRG.Click
        Dim fileName As String

        Dim impRecDat = New OpenFileDialog
        With impRecDat
            .Title = "HPR Pensionsrückstellung HPR Bestand"
            ' CheckFileExists is off, so any typed path is accepted here and checked only when the
            ' import runs.
            .CheckFileExists = False
            .Filter = "HPR Bestand |*.mdb"
            ' The start folder is taken from hpr5Conn.db only for Access connections, where that
            ' value is a file path.
            If hpr5Conn.server = serverTyp.ACCESS Then
                .InitialDirectory = System.IO.Path.GetDirectoryName(hpr5Conn.db)
            End If
            .Multiselect = False
            ' Text ending in a backslash is a folder, not a file name, so the dialog starts with
            ' an empty name.
            If Not txtImpRGDatei.Text.EndsWith("\") Then
                .FileName = txtImpRGDatei.Text
            Else
                .FileName = ""
            End If

            If .ShowDialog() = DialogResult.Cancel Then Exit Sub

            fileName = .FileName
        End With


        txtImpRGDatei.Text = fileName

    End Sub





    Private Sub frmEinstellungenACCESS_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

    End Sub

    ''' <summary>
    ''' Accepts a drag only when the first dropped file has the extension .mdb, .hpr or .accdb,
    ''' compared in lower case, so "Bestand.ACCDB" is accepted; later files in the drop are not
    ''' checked.
    ''' </summary>
    Private Sub frmEinstellungenACCESS_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent("FileDrop") Then
            Dim MyFiles As Object, sFile As String
            ' Get the data in a file drop format.
            MyFiles = e.Data.GetData("FileDrop")
            ' Assuming that you have one file, you want the first (0) element
            ' Or, you can loop through the array for all files dragged.
            sFile = System.IO.Path.GetExtension(MyFiles(0)).ToLower
            If sFile = ".mdb" OrElse sFile = ".hpr" OrElse sFile = ".accdb" Then
                ' Move is the only effect offered for an accepted file; anything else shows the
                ' no-drop cursor.
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None

            End If

        Else
            e.Effect = DragDropEffects.None

        End If
    End Sub

    ''' <summary>
    ''' Runs the import from the selected file, measures its duration, and always removes the wait
    ''' screen in Finally, even after an error.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click
        Try
            ' With "all" selected every part is imported except the stock, which also needs
            ' chkImpBestand (And, not Or); with "select" each part follows its own checkbox.
            Dim allImp As Boolean = optAll.Checked
            ScreenWait(True, "")
            Dim Anfangszeit As Date = Now
            ' Example: optAll on, chkImpBestand off: every part except the stock is passed as
            ' True.
            doImportRG(txtImpRGDatei.Text, chkImpRGBeih.Checked Or allImp, chkImpRGjubi.Checked Or allImp, chkImpRGPrognose.Checked Or allImp, chkImpElAkte.Checked Or allImp, chkImpBestand.Checked And allImp, chkImpRGRechengrundlagen.Checked Or allImp, chkImpUni.Checked Or allImp)

            ' The mandant list is refilled whenever chkImpBestand is checked; that checkbox is
            ' only enabled while optAll is on.
            If chkImpBestand.Checked Then
                frmBestandFunc.mandantenFillLstVw()
            End If

            Dim Endzeit As Date = Now

            ' The elapsed seconds are split into hours, minutes and seconds: 3725 gives 1 hour,
            ' leaving 125, which gives 2 minutes and 5 seconds, shown as "1:02:05".
            Dim DiffZeit As Integer = Microsoft.VisualBasic.DateDiff(DateInterval.Second, Anfangszeit, Endzeit)
            Dim iStd As Integer = Math.Floor(DiffZeit / 3600)
            DiffZeit = DiffZeit - iStd * 3600
            Dim iMin As Integer = Math.Floor(DiffZeit / 60)
            Dim iSek As Integer = DiffZeit - iMin * 60

            MsgBox("Datenübernahme beendet" & vbCrLf & "Dauer: " & iStd & ":" & Format(iMin, "00") & ":" & Format(iSek, "00"), MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Catch ex As System.Exception
            MsgBox("Fehler in Zeile 21119: " & ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Finally
            ScreenWait(False, "")
        End Try
    End Sub

    Private Sub mnuAuswAuswertung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAuswBestandsEntw.Click
        frmBestandFunc.showAuswertung()
    End Sub

    Private Sub mnuAuswProduktaufteilung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAuswProduktaufteilung.Click
        frmBestandFunc.showKostenzuordnung()
    End Sub

    Private Sub mnuNeuerBestand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuACCNeuerBestand.Click
        AccessCreateNewDB()
    End Sub


    ''' <summary>
    ''' Shows the password tab in its user variant by moving the user label into the place of the
    ''' hidden database description.
    ''' </summary>
    Private Sub mnuSQLServerChangePWD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSQLServerChangePWD.Click
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabPageKennwortVerwaltung)
        alllowTabControlDeselect = False
        lblUserKennWtVerwaltung.Visible = True
        lblUserKennWtVerwaltung.Top = lblDBKennwortVerwaltungDescription.Top
        lblDBKennwortVerwaltungDescription.Visible = False

    End Sub
    ''' <summary>
    ''' The interest curve dialog needs the year of the reference date; if the text cannot be read
    ''' as a date (CDate follows the current culture), the message is shown and no dialog opens.
    ''' </summary>
    Private Sub cmdZinsKurve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZinsKurve.Click

        Dim Zinskurve As New frmZinskurve
        Try
            Zinskurve.init(CDate(txtRgBerech_STG.Text).Year)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End Try
        Zinskurve.ShowDialog()
        ' The form is disposed explicitly because a dialog shown with ShowDialog is not disposed
        ' when it closes.
        Zinskurve.Dispose()

    End Sub

    ''' <summary>
    ''' Shared by three checkboxes; each enables only its own input controls, and the grid is
    ''' refilled after every change.
    ''' </summary>
    Private Sub chkBeihGetrennt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBeihGetrennt.CheckedChanged, chkBeihAllgemein.CheckedChanged, chkBeihAlternativ.CheckedChanged

        pnlBeihilfeGetrennt.Enabled = chkBeihGetrennt.Checked
        txtRgBeihilfeausgaben.Enabled = chkBeihAllgemein.Checked
        grdBeihAlternativVers.Enabled = chkBeihAlternativ.Checked
        Panel13.Enabled = chkBeihAlternativ.Checked
        fillBhtGrid()
    End Sub

    ''' <summary>
    ''' Adds each TWAIN source name that the list does not yet contain each time the list is opened;
    ''' entries already present are never removed.
    ''' </summary>
    Private Sub cmbEinstellungenScanner_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEinstellungenScanner.DropDown
        Dim lngCount As Integer
        Dim scanner As DynamicDotNetTwain = Nothing

        Try
            scanner = Eakte.getTwain

            ' The loop runs from 0 to SourceCount - 1, so no source yields no loop pass and leaves
            ' the list as it is.
            For lngCount = 0 To scanner.SourceCount - 1
                If Not cmbEinstellungenScanner.Items.Contains(scanner.SourceNameItems(Convert.ToInt16(lngCount)).ToString) Then
                    Call cmbEinstellungenScanner.Items.Add(scanner.SourceNameItems(Convert.ToInt16(lngCount)).ToString)
                End If
            Next lngCount


        Catch ex As System.Exception
            MsgBox("Fehler in Zeile 20757: " & ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try
    End Sub


    ''' <summary>
    ''' Allows only digits, dots and backspace for the reference date; where the dots go is not
    ''' checked here.
    ''' </summary>
    Private Sub txtRgBerech_STG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRgBerech_STG.KeyPress
        ' ChrW(22), ChrW(3) and ChrW(24) are the characters that Ctrl+V, Ctrl+C and Ctrl+X deliver
        ' to KeyPress, so paste, copy and cut still work. Pasted text raises no KeyPress per character, so it passes
        ' unfiltered.
        If ("1234567890." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clicking the label toggles its checkbox, so the label acts as part of the checkbox.
    ''' </summary>
    Private Sub Label118_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label118.Click
        chkEhemAktiveBereitsRatierlich.Checked = Not chkEhemAktiveBereitsRatierlich.Checked
    End Sub

    ''' <summary>
    ''' Every typed character is marked handled, so this mandant id box cannot be changed from the
    ''' keyboard.
    ''' </summary>
    Private Sub mandantNoKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_mp_MandantId.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Whole numbers only: digits and backspace, with no decimal separator and no minus sign.
    ''' </summary>
    Private Sub RGNumericKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRgFLukEndAlter.KeyPress, txtRgAltersVerschiebung.KeyPress, fbeginn.KeyPress
        If ("1234567890" & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Digits, comma and dot are allowed, but only one comma: with "3,5" in the box a second comma
    ''' is rejected. Dots are not counted, and the comma check looks at the whole existing text,
    ''' including any selected part.
    ''' </summary>
    Private Sub RGDecimalKeyx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRGZinsVers2.KeyPress, berech_anzren.KeyPress, berech_hblproz.KeyPress, txtZinsBH.KeyPress, txtZinsATZ.KeyPress, txtRGBilmogGehaltstrend.KeyPress, txtRGBilmogRententrend.KeyPress, txtRgFlukWahrscheinlichkeit.KeyPress, Berech_MaxAnrRente_EUR.KeyPress, Berech_AnrSV.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the decimal filter but also lets a minus sign through, at any position and any
    ''' number of times.
    ''' </summary>
    Private Sub RGNegativDecimalKeyx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZinsVers.KeyPress, txtZinsJubi.KeyPress
        If ("-1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Whole numbers only for these mandant fields.
    ''' </summary>
    Private Sub mandantNumericKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMandantWaisenEA.KeyPress, txt_mp_Gutachten.KeyPress
        If ("1234567890" & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimal filter for the mandant rates and amounts: one comma at most, dots not limited.
    ''' </summary>
    Private Sub mandantDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMandantZinsVers.KeyPress, txtMandantZinsBH.KeyPress, txtMandantZinsATZ.KeyPress, txtMandantAnrechGesRenteProz.KeyPress, txtMandantAnzRen.KeyPress, txtMandantHRWert.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same single-comma decimal filter as the other amount fields.
    ''' </summary>
    Private Sub txtBezIrWert_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBezIrWert.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Date fields accept digits and dots only, with no check of the date format.
    ''' </summary>
    Private Sub PersonDateKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDatumAbgang.KeyPress, txtEndeAmtszeit.KeyPress, txtDatumAnrBeg.KeyPress, txtDatumErstZugang.KeyPress
        If ("1234567890." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimal filter for the person's salary and pension amounts; a second comma is rejected.
    ''' </summary>
    Private Sub PersonDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArWert.KeyPress, txtArhWert.KeyPress, txtIrWert.KeyPress, txtIrhWert.KeyPress, txtHrWert.KeyPress, txtStgWert.KeyPress, txtVwWert.KeyPress, txtArStg.KeyPress, txtIrStg.KeyPress, txtBezArWert.KeyPress, txtBezHrWert.KeyPress, txtBezStgWert.KeyPress, txtRgfGehaltEingabe.KeyPress, txtHrWertBeamte.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Despite its name this filter also lets comma and dot through, with no limit on how many.
    ''' </summary>
    Private Sub PersonNumericKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRenteBis.KeyPress, txtAnrSVJahre.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimal filter for factors, percentages and counts of the person; a second comma is
    ''' rejected.
    ''' </summary>
    Private Sub PersonDecimalKeyx_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBeteiligungsfaktor.KeyPress, txtArRenDynProz.KeyPress, txtAnrSVProzent.KeyPress, txtAnzZahlungen.KeyPress, txtKuerzfaktor.KeyPress, txtBeihilfePBetrag.KeyPress, txtBeihilfeVBetrag.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lets the interest rate of the person be negative: minus sign, digits and a single comma.
    ''' </summary>
    Private Sub PersonNegativeDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPersonZinsFuss.KeyPress
        If ("-1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Whole numbers only, including the two combo boxes, whose typed text is filtered the same
    ''' way.
    ''' </summary>
    Private Sub BSSNumericKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtfeu_zurech.KeyPress, txtfeu_svanr.KeyPress, txtMindestalterAnr.KeyPress, txtMindestalterEintritt.KeyPress, cmbSonstArab.KeyPress, cmbBSSHBLFaktor.KeyPress, txtBSSAGEIR.KeyPress, txtBSSAGEHR.KeyPress
        If ("1234567890" & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Single-comma decimal filter for this field.
    ''' </summary>
    Private Sub BSSDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBSSAGEStg.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single-comma decimal filter for the allowance amount and the tariff fields.
    ''' </summary>
    Private Sub BeihDecimalKeys_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRgBeihilfeausgaben.KeyPress, txtRGTarifIrBeihM.KeyPress, txtRGTarifIrBeihW.KeyPress, txtRGTarifWABeihW.KeyPress, txtRGTarifWABeihM.KeyPress
        If ("1234567890,." & vbBack & ChrW(22) & ChrW(3) & ChrW(24)).IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
        End If

        If (e.KeyChar = ",") Then
            If CType(sender, TextBox).Text.IndexOf(",") > -1 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub PAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PAToolStripMenuItem.Click
        releasTest()
    End Sub

    ''' <summary>
    ''' Switches to a fixed test database, runs the calculation, both printouts and doReleaseTest,
    ''' then switches back to the database remembered in dbLast.
    ''' </summary>
    Private Sub releasTest()
        Dim dbLast As String
        dbLast = GlobalVars.DATA_MDB

        changeDb("C:\Eigene Dateien\HPR\HPR5_ReleaseTest.mdb")

        remoteBerechnen()
        persTwZufPrintPR()
        persTwZufPrintATZ()
        doReleaseTest()
        changeDb(dbLast)
        MsgBox("Fertig")
    End Sub
    ''' <summary>
    ''' Refreshes the warning about replacing existing persons whenever the stock import is switched
    ''' on or off.
    ''' </summary>
    Private Sub chkImpBestand_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkImpBestand.CheckedChanged
        handleImpInfoDelete()
    End Sub

    ''' <summary>
    ''' Tears down all state of the open stock in order: leave the data pages, save the SQL stock
    ''' selection, call handle_sperre, clear caches, close calculation bases and system parameters,
    ''' then close and drop the connection. Without a connection nothing happens.
    ''' </summary>
    Private Sub closeDB()
        If hpr5Conn Is Nothing Then Exit Sub
        ' Both callers asked lookForDirtyPanelOrCancel already; the page switch below must not ask again.
        personIsDirty = False
        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabStart)
        alllowTabControlDeselect = False

        ' Only SQL Server connections keep a stock selection in SQLBestand, so Access connections
        ' skip the save.
        If hpr5Conn.server <> serverTyp.ACCESS Then saveSQLBestand(SQLBestand)
        closeDBInfo()

        ' Called with -1 for both arguments, the same call SQLBestandWechseln makes before
        ' clearing its caches.
        handle_sperre(-1, -1)

        If datenCacheMP IsNot Nothing Then
            datenCacheMP.Clear()
        End If
        If datenCache2 IsNot Nothing Then
            datenCache2.Clear()
        End If
        rechengrundlagen.closeRG()
        sysparFNC.closeSysPar()
        vma.locMDSMandanten = Nothing

        If hpr5Conn IsNot Nothing Then
            If hpr5Conn.isClosed = False Then
                hpr5Conn.CloseConn()
            End If
            ' Setting hpr5Conn to Nothing is what other handlers, such as handleImpInfoDelete and
            ' the SQL menu, test for "no stock open".
            hpr5Conn = Nothing
        End If
        My.Settings.LetzteMandanten = ""
        My.Settings.LetztePersonen = ""
        lstInfo.Items.Clear()
        kennwortEingabeOk = False
        ' The password state is reset together with the connection.
        privDatenBankKennWort = Nothing

    End Sub

    ''' <summary>
    ''' Switches to another stock on the same SQL Server connection. The id is looked up first, so a
    ''' failed query leaves the current stock fully open; only then is the old state torn down and
    ''' the new one loaded.
    ''' </summary>
    Private Sub SQLBestandWechseln(ByVal stichtag As String, ByVal bestand As String)
        Dim SQLBest As Object

        Try
            ' Doubling single quotes keeps the values inside their SQL string literals: O'Neil
            ' becomes O''Neil.
            SQLBest = hpr5Conn.CallSQL("SELECT id FROM SQLBestand WHERE bestand='" & Replace(bestand, "'", "''") & "' AND Stichtagtext='" & Replace(stichtag, "'", "''") & "'", True, False)
        Catch ex As System.Exception
            MsgBox("Fehler in Zeile 21261: " & ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Exit Sub
        End Try

        alllowTabControlDeselect = True
        tabControl1.SelectTab(tabStart)
        alllowTabControlDeselect = False

        handle_sperre(-1, -1)
        personIsDirty = False

        If datenCacheMP IsNot Nothing Then
            datenCacheMP.Clear()
        End If
        If datenCache2 IsNot Nothing Then
            datenCache2.Clear()
        End If


        rechengrundlagen.closeRG()
        sysparFNC.closeSysPar()
        vma.locMDSMandanten = Nothing

        My.Settings.LetzteMandanten = ""
        My.Settings.LetztePersonen = ""
        lstInfo.Items.Clear()

        ' The previous stock goes to the recent list only when one was selected (SQLBestand > -1),
        ' keyed as DATA_MDB plus ":" plus its name.
        If SQLBestand > -1 Then
            Dim oldPath As String
            oldPath = GlobalVars.DATA_MDB & ":" & SQLBestandName
            recentlist.addRecentList(oldPath, GlobalVars.DATA_MDB & ":" & stichtag & "/" & bestand)
        End If
        SQLBestand = CInt(SQLBest)
        ' The name is built as stichtag/bestand, so the status bar shows
        ' source/db/stichtag/bestand.
        SQLBestandName = stichtag & "/" & bestand
        StatusStripDatenbank.Text = hpr5Conn.source & "/" & hpr5Conn.db & "/" & SQLBestandName

        Try
            ' The calculation bases must be loaded first: the state-specific setup below reads
            ' BundesLand and Stichtag from them.
            rechengrundlagen.rgInit(Nothing)

            sysparFNC.initSysPar(SQLBestand, Nothing)

            ' Errors in the civil-servant setup are caught and dropped so the remaining labels and
            ' settings still load.
            Try
                If glob_beamt Then
                    _modBundesland.init(rechengrundlagen.getDrRGa("BundesLand", "Bund"), rechengrundlagen.getDrRGa("Stichtag", CStr(defStichtag)))
                    init45Dienstjahre()
                End If
            Catch ex As System.Exception
            Finally
            End Try

            lblPersonZusatz1.Text = sysparFNC.getSysPar("BeschriftungZusatz1", lblPersonZusatz1.Text)
            lblPersonZusatz2.Text = sysparFNC.getSysPar("BeschriftungZusatz2", lblPersonZusatz2.Text)

            beschriftungMandant = sysparFNC.getSysPar("BeschriftungMandant", "Mandant")
            ' An empty value from the system parameters falls back to "Mandant", as does a missing
            ' one.
            If beschriftungMandant = "" Then beschriftungMandant = "Mandant"
        Catch ex As System.Exception
            MsgBox("Fehler während des Öffnens der Rechengrundlagen: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try

        Try
            ' If the list cannot be filled, the database tab shows the error text instead of the
            ' mandant pages.
            If Not frmBestandFunc.mandantenFillLstVw() Then
                lblDatabaseErrorMessage.Text = "Die Mandanten können nicht angezeigt werden"
                alllowTabControlDeselect = True
                tabControl1.SelectTab(tabDatenbank)
                alllowTabControlDeselect = False
            End If
        Catch ex As System.Exception
            MsgBox("Fehler während des Anzeigens der Mandantenliste: " & ex.Message, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        ' With no mandants an empty mandant form is opened for input and the person list is
        ' cleared; otherwise the first mandant is selected and shown.
        If lstMandanten.Items.Count = 0 Then
            alllowTabControlDeselect = True
            tabControl1.SelectTab(tabMandant)
            alllowTabControlDeselect = False
            fillPnlMandant("")
            setBerechtigungen()
            lstPersonen.Items.Clear()
        Else
            lstMandanten.Items(0).Selected = True
            showMandant(True)
        End If

        ' Sorting errors are ignored so a stored sort index that does not fit does not stop the
        ' switch.
        Try
            personenSortieren(My.Settings.PersonSortIndex)
        Catch ex As System.Exception
        End Try
        Try
            mandantenSortieren(My.Settings.MandantSortIndex)
        Catch ex As System.Exception
        End Try

    End Sub
    ''' <summary>
    ''' Opens the stock dialog in "neu" mode and switches to the new stock unless the dialog was
    ''' cancelled.
    ''' </summary>
    Private Sub mnuNeuerSQLServerBestand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNeuerSQLServerBestand.Click
        Dim sqlBest As frmSQLBestand
        sqlBest = New frmSQLBestand
        sqlBest.init("neu", sysparFNC.dtSysPar, hpr5Conn)
        sqlBest.ShowDialog()
        If sqlBest.cancel Then Exit Sub

        SQLBestandWechseln(sqlBest.SQLBestandStichtag, sqlBest.SQLBestandsName)

    End Sub

    ''' <summary>
    ''' Opens the stock dialog in "Select" mode; an empty stock name returned without a cancel
    ''' leaves the current stock in place.
    ''' </summary>
    Private Sub mnuSQLBestandOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSQLBestandOpen.Click

        Dim sqlBest As frmSQLBestand
        sqlBest = New frmSQLBestand

        sqlBest.init("Select", sysparFNC.dtSysPar, hpr5Conn)
        sqlBest.ShowDialog()
        If sqlBest.cancel Then Exit Sub

        If (sqlBest.SQLBestandsName.Length > 0) Then
            SQLBestandWechseln(sqlBest.SQLBestandStichtag, sqlBest.SQLBestandsName)
        End If
    End Sub

    ''' <summary>
    ''' The selection panel is usable only when "select" is chosen, the stock checkbox only when
    ''' "all" is chosen; the warning is refreshed first.
    ''' </summary>
    Private Sub optAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAll.CheckedChanged
        handleImpInfoDelete()
        pnlImpACCSelect.Enabled = optSelect.Checked
        chkImpBestand.Enabled = optAll.Checked

    End Sub

    ''' <summary>
    ''' Shows the warning only when the stock would be imported (checkbox on and "all" chosen) and
    ''' the open database already holds persons.
    ''' </summary>
    Private Sub handleImpInfoDelete()
        If hpr5Conn Is Nothing Then Exit Sub

        If chkImpBestand.Checked And optAll.Checked Then
            ' Prefixing "0" makes an empty result convert to 0 and keeps numbers intact: "12"
            ' becomes "012", which is 12.
            If CInt("0" & hpr5Conn.CallSQL("Select count(*) From Person", True, False)) > 0 Then
                lblImpInfoDelete.Visible = True
            Else
                lblImpInfoDelete.Visible = False
            End If
        Else
            lblImpInfoDelete.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The stock menu entries are enabled only with SQL Server available and a non-Access
    ''' connection open; login and database creation depend only on SQL Server availability.
    ''' </summary>
    Private Sub mnuSQLServer_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSQLServer.DropDownOpening
        mnuSQLServerLogin.Enabled = glob_SQLSERVER
        mnuSQLServerDBAnlegen.Enabled = glob_SQLSERVER
        If hpr5Conn Is Nothing Then
            mnuSQLBestandOpen.Enabled = False
            mnuSQLDatenAusACC.Enabled = False
        Else
            If hpr5Conn.server = serverTyp.ACCESS Then
                mnuSQLBestandOpen.Enabled = False
                mnuSQLDatenAusACC.Enabled = False
            Else
                mnuSQLBestandOpen.Enabled = glob_SQLSERVER
                mnuSQLDatenAusACC.Enabled = glob_SQLSERVER
            End If
        End If

    End Sub

    Private Sub mnuSQLServerDBAnlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSQLServerDBAnlegen.Click
        SQLcreateNewDB()

    End Sub


    ''' <summary>
    ''' Shows the form's default instance modally.
    ''' </summary>
    Private Sub cmdRGZinsVektor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRGZinsVektor.Click
        frmZinsVektor.ShowDialog()

    End Sub

    Private Sub pnlVersorgungsLeistungen_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub


End Class
