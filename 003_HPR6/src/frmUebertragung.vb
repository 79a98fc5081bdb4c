' Runs a data exchange with a remote API for the calculation automation, either as a single send
' or receive, or repeatedly on a timer. On load it adds the needed PERSON columns and sets the
' automatisierung flag. That flag comes from system parameters or from the API user's type, and it
' decides which direction each transfer uses. The start button hands the work to
' BerechnungsAutomatisierung according to the mode. In Automatic mode it starts periodicEvent,
' whose tick launches the bw worker, and the worker's progress handler receives, recalculates,
' sends and restarts the timer. Both printMessage overloads report to the log file, the tray icon
' text and a status label.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.IO
Imports System.IO.Compression
Imports System.ComponentModel
Public Class frmUebertragung
    ''' <summary>
    ''' Send and Receive run one transfer that starts by itself when the form is shown, while
    ''' Automatic waits for the start button and repeats on the timer.
    ''' </summary>
    Public Enum Modus
        Send
        Receive
        Automatic
    End Enum
    ''' <summary>
    ''' The mid and pid values, which default to -1, reach only sendInputData, and user reaches
    ''' sendOutputData and insertInputData. Any mode other than Send or Receive gets the automation
    ''' captions.
    ''' </summary>
    Public Sub New(ByVal mode As Modus, Optional ByVal user As String = "", Optional ByVal mid As Integer = -1, Optional ByVal pid As Integer = -1)
        InitializeComponent()
        Me.mode = mode
        Me.user = user
        Me.mid = mid
        Me.pid = pid
        Select Case Me.mode
            Case Modus.Send
                Me.Text = "Daten senden"
                lblTitle.Text = "Daten werden gesendet..."
            Case Modus.Receive
                Me.Text = "Daten empfangen"
                lblTitle.Text = "Daten werden empfangen..."
            Case Else
                Me.Text = "Daten senden / empfangen automatisieren"
                lblTitle.Text = "Automatisiertes Senden bzw. empfangen starten..."
        End Select
    End Sub

    Private mode As Modus
    Private user As String
    Private mid As Integer = -1
    Private pid As Integer = -1
    ''' <summary>
    ''' These constants are the keys passed to sysparFNC.getSysPar, not the setting values
    ''' themselves, and they are Friend so other code reads the same parameters.
    ''' </summary>
    Friend Const URL As String = "url_to_api"
    Friend Const TOKEN As String = "api_token"
    Friend Const AUTO As String = "api_automatically"
    Friend Const TIME As String = "api_automatically_time"
    Friend Const LOG As String = "api_log"
    ''' <summary>
    ''' When a label is set through setLabel, status output goes to it instead of lblState, and the
    ''' form closes itself after the start handler ends.
    ''' </summary>
    Private state As ToolStripLabel = Nothing
    Private Sub frmUebertragung_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The columns are added first so that later transfers and queries find them.
            extendDatabase()
            ' With automation on and a capture client, the AUTOVersion parameter decides, and with
            ' automation off the flag is False. Otherwise the API user is fetched, and the flag is
            ' True only when that user's type is "calculation".
            If glob_BerechnungsAutomatisierung = True And glob_ErfassungsClient = True Then
                If sysparFNC.getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung" Then
                    automatisierung = True
                Else
                    automatisierung = False
                End If
            ElseIf glob_BerechnungsAutomatisierung = False Then
                automatisierung = False
            Else
                If glob_ErfassungsClient = False And glob_BerechnungsAutomatisierung = True Then
                    Dim api = New UserApi(sysparFNC.getSysPar(URL))
                    Dim user = api.getUser(Me.notifyIcon, Me.lblState)
                    ' If no user comes back, the flag stays False.
                    If user IsNot Nothing Then
                        If user.type = "calculation" Then
                            automatisierung = True
                        Else
                            automatisierung = False
                        End If

                    Else
                        automatisierung = False
                    End If
                Else
                    automatisierung = False
                End If
            End If

            ' Only Automatic mode offers moving the form to the background.
            cmdIntoBackground.Visible = (mode = Modus.Automatic)
        Catch ex As Exception
            printMessage(ex, notifyIcon, lblState)
        End Try
    End Sub
    ''' <summary>
    ''' This must be called before the transfer starts, because the start handler checks state on
    ''' each call.
    ''' </summary>
    Sub setLabel(ByVal label As ToolStripLabel)
        state = label
    End Sub
    Private Sub cmdStartProcess_Click(sender As Object, e As EventArgs) Handles cmdStartProcess.Click
        Try
            ' These buttons are locked while the transfer runs, and the Finally block restores
            ' them.
            cmdCancel.Enabled = True
            cmdIntoBackground.Enabled = False
            cmdStartProcess.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            Select Case mode
                Case Modus.Send
                    ' The flag sets the direction: the calculation side sends output and receives
                    ' input, and the other side sends input and receives output.
                    If automatisierung Then
                        BerechnungsAutomatisierung.sendOutputData(pbMain, notifyIcon, If(state Is Nothing, lblState, state), user)
                    Else
                        BerechnungsAutomatisierung.sendInputData(pbMain, notifyIcon, If(state Is Nothing, lblState, state), mid, pid)
                    End If

                Case Modus.Receive
                    If automatisierung Then
                        ' Input is inserted only when shouldDeleteData returns True.
                        If BerechnungsAutomatisierung.shouldDeleteData() Then
                            BerechnungsAutomatisierung.insertInputData(pbMain, notifyIcon, If(state Is Nothing, lblState, state), user)
                        End If
                    Else
                        BerechnungsAutomatisierung.insertOutputData(pbMain, notifyIcon, If(state Is Nothing, lblState, state))
                    End If
                Case Else
                    ' The button caption serves as the on/off state of the periodic process.
                    If cmdStartProcess.Text = "Prozess Stoppen" Then
                        isActive = False
                        periodicEvent.Stop()
                        cmdIntoBackground.Enabled = False
                        cmdStartProcess.Text = "Prozess Starten"
                    Else
                        ' If shouldDeleteData returns False, the timer, isActive and the caption
                        ' all stay unchanged.
                        If BerechnungsAutomatisierung.shouldDeleteData Then
                            ' The TIME parameter counts minutes and is converted implicitly. An
                            ' empty value gives 60000 ms, and "5" gives 300000 ms.
                            If (sysparFNC.getSysPar(TIME) = "") Then
                                periodicEvent.Interval = 60000
                            Else
                                periodicEvent.Interval = 60000 * sysparFNC.getSysPar(TIME)
                            End If
                            isActive = True
                            periodicEvent.Start()
                            cmdIntoBackground.Enabled = True
                            cmdStartProcess.Text = "Prozess Stoppen"
                        End If
                    End If
            End Select
            ' The main form's start screen is rebuilt after every branch, including after a stop.
            frmBestandFunc.globFrmBestand.buildStartScreen()

        Catch ex As Exception
            printMessage(ex, notifyIcon, If(state Is Nothing, lblState, state))
        Finally
            cmdCancel.Enabled = False
            ' The background button stays usable only while the periodic process is active, so in
            ' Send and Receive it ends up disabled.
            cmdIntoBackground.Enabled = isActive
            cmdStartProcess.Enabled = True
            Me.Cursor = Cursors.Default
            ' With an external label, the dialog closes after a single run, even when that run
            ' failed.
            If state IsNot Nothing Then
                Me.Close()
            End If
        End Try
    End Sub

    Private Sub periodicEvent_Tick(sender As Object, e As EventArgs) Handles periodicEvent.Tick
        ' The loop waits until the worker is idle, because RunWorkerAsync throws on a busy
        ' BackgroundWorker.
        While bw.IsBusy

        End While
        bw.RunWorkerAsync()
    End Sub

    Dim isActive As Boolean = False
    Private automatisierung As Boolean

    ''' <summary>
    ''' The worker thread only stops the timer and reports 100. The actual exchange runs in
    ''' bw_ProgressChanged, which touches controls and the main form.
    ''' </summary>
    Private Sub bw_DoWork(sender As Object, e As DoWorkEventArgs) Handles bw.DoWork
        Try
            periodicEvent.Stop()
            bw.ReportProgress(100)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub


    Private Sub cmdIntoBackground_Click(sender As Object, e As EventArgs) Handles cmdIntoBackground.Click
        ' DialogResult Cancel lets a modal caller return, and hiding both forms leaves only the
        ' tray icon, while the timer keeps running.
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
        frmBestandFunc.globFrmBestand.Hide()
        notifyIcon.Visible = True
        notifyIcon.ShowBalloonTip(3000)
    End Sub

    Private Sub menOpenHPR_Click(sender As Object, e As EventArgs) Handles menOpenHPR.Click
        ' The tray menu shows both forms again and removes the icon.
        frmBestandFunc.globFrmBestand.Show()
        Me.Show()
        notifyIcon.Visible = False
    End Sub


    ''' <summary>
    ''' The message and stack trace are appended to the log file. The icon text is cut to 58
    ''' characters plus the five-character prefix, 63 in total, which is the NotifyIcon.Text limit.
    ''' The lbl argument must not be Nothing.
    ''' </summary>
    Friend Shared Sub printMessage(ByVal ex As Exception, ByVal icon As NotifyIcon, ByVal lbl As ToolStripLabel)
        Dim file = sysparFNC.getSysPar(LOG)
        Dim msg = ex.Message + vbNewLine
        msg += ex.StackTrace
        If Not icon Is Nothing Then
            If icon.Visible = True Then
                If ex.Message.Length > 58 Then
                    icon.Text = "HPR: " + ex.Message.Substring(0, 58)

                Else
                    icon.Text = "HPR: " + ex.Message
                End If
                writeFile(file, msg)
            Else
                writeFile(file, msg)
            End If
        Else
            writeFile(file, msg)
        End If
        lbl.ForeColor = My.Settings.FarbeHevorhebung
        lbl.Text = ex.Message
    End Sub

    ''' <summary>
    ''' This is the informational counterpart of the overload above: the label is colored green, and
    ''' a blank msg leaves the icon text as just "HPR".
    ''' </summary>
    Friend Shared Sub printMessage(ByVal title As String, ByVal msg As String, ByVal icon As NotifyIcon, ByVal lbl As ToolStripLabel)
        Dim file = sysparFNC.getSysPar(LOG)
        If Not icon Is Nothing Then
            If icon.Visible = True Then
                If msg.Trim = "" Then
                    icon.Text = "HPR"
                ElseIf msg.Length > 58 Then
                    icon.Text = "HPR: " + msg.Substring(0, 58)

                Else
                    icon.Text = "HPR: " + msg
                End If
                writeFile(file, title + vbNewLine + msg)
            Else
                writeFile(file, title + vbNewLine + msg)
            End If
        Else
            writeFile(file, title + vbNewLine + msg)
        End If
        lbl.ForeColor = Color.Green
        lbl.Text = msg
    End Sub

    ''' <summary>
    ''' Content is appended only when a path is configured and the file already exists, so the log
    ''' file is never created here.
    ''' </summary>
    Private Shared Sub writeFile(ByVal file As String, ByVal content As String)
        If Not file = "" Then
            If My.Computer.FileSystem.FileExists(file) Then
                My.Computer.FileSystem.WriteAllText(file, content + vbNewLine, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each cycle inserts received input, switches the main form to its info tab and recalculates,
    ''' then sends the output. The tab deselect flag is opened only around SelectTab.
    ''' </summary>
    Private Sub bw_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bw.ProgressChanged
        Try
            'Empfang      
            BerechnungsAutomatisierung.insertInputData(pbMain, notifyIcon, lblState)

            frmBestandFunc.globFrmBestand.fillPnlInfo("Bestand")
            frmBestandFunc.globFrmBestand.alllowTabControlDeselect = True
            frmBestandFunc.globFrmBestand.listenstatus = "bestandberechnen"
            frmBestandFunc.globFrmBestand.tabControl1.SelectTab(frmBestandFunc.globFrmBestand.tabPageInfo)
            frmBestandFunc.globFrmBestand.alllowTabControlDeselect = False
            frmBestandFunc.globFrmBestand.berechnen()
            'Senden 
            BerechnungsAutomatisierung.sendOutputData(pbMain, notifyIcon, lblState)
            ' The timer was stopped in bw_DoWork, so it resumes only if the process has not been
            ' stopped in the meantime.
            If Me.isActive = True Then
                periodicEvent.Start()
            End If

        Catch ex As Exception
            ' After an error isActive is False, so the stopped timer stays off.
            isActive = False
            printMessage(ex, notifyIcon, If(state Is Nothing, lblState, state))
        End Try
    End Sub

    ''' <summary>
    ''' Each ALTER TABLE has its own Try so that a failing statement, for example one for a column
    ''' that already exists, does not skip the rest. This makes repeated calls harmless. Both server
    ''' branches send the same SQL.
    ''' </summary>
    Public Shared Sub extendDatabase()
        Try
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                hpr5Conn.CallSQL("ALTER TABLE PERSON ADD lastSent DATE")
            Else
                hpr5Conn.CallSQL("ALTER TABLE PERSON ADD lastSent DATE")
            End If
        Catch ex As Exception

        End Try
        Try
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                hpr5Conn.CallSQL("ALTER TABLE PERSON ADD lastReceived DATE")
            Else
                hpr5Conn.CallSQL("ALTER TABLE PERSON ADD lastReceived DATE")
            End If
        Catch ex As Exception

        End Try
        Try
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                Dim ergebnis = hpr5Conn.CallSQL("ALTER TABLE PERSON ADD apiStatus VARCHAR(50) DEFAULT ''")
                Console.WriteLine(ergebnis)
            Else
                hpr5Conn.CallSQL("ALTER TABLE PERSON ADD apiStatus VARCHAR(50) DEFAULT ''")
            End If
        Catch ex As Exception

        End Try
        Try
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                hpr5Conn.CallSQL("ALTER TABLE Person add apiRG LONGTEXT DEFAULT ''")
            Else
                hpr5Conn.CallSQL("ALTER TABLE Person add apiRG LONGTEXT DEFAULT ''")
            End If
        Catch ex As Exception

        End Try
        Try
            ' The True argument makes CallSQL return the count, and any stored list-view settings
            ' for apiStatus are then deleted.
            Dim result As Integer = hpr5Conn.CallSQL("SELECT count(id) FROM ListViewProperties WHERE Tabelle='Person' and Feld='apiStatus'", True)
            If result <> 0 Then
                hpr5Conn.CallSQL("DELETE FROM ListViewProperties WHERE Tabelle='Person' and Feld='apiStatus'")
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub ctxOpenLogFile_Click(sender As Object, e As EventArgs) Handles ctxOpenLogFile.Click
        Try
            ' The log path is opened through the shell, so it uses the program associated with the
            ' file type.
            Dim path As String = sysparFNC.getSysPar(frmUebertragung.LOG)
            If My.Computer.FileSystem.FileExists(path) = True Then
                Process.Start(path)
            End If
        Catch ex As Exception
            printMessage(ex, notifyIcon, lblState)
        End Try
    End Sub

    Private Sub ctxStop_Click(sender As Object, e As EventArgs) Handles ctxStop.Click
        Try
            ' This resets to the same stopped state as the toggle in cmdStartProcess_Click and
            ' also brings both forms back from the tray.
            isActive = False
            periodicEvent.Stop()
            cmdIntoBackground.Enabled = False
            cmdStartProcess.Text = "Prozess starten"
            frmBestandFunc.globFrmBestand.Show()
            Me.Show()
            notifyIcon.Visible = False


        Catch ex As Exception
            printMessage(ex, notifyIcon, lblState)
        End Try
    End Sub

    Private Sub frmUebertragung_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub frmUebertragung_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' DoEvents lets the form paint before the transfer, which runs synchronously on the UI
        ' thread. Send and Receive hide the start button and begin at once.
        Application.DoEvents()
        If Me.mode = Modus.Send Or Me.mode = frmUebertragung.Modus.Receive Then
            Me.cmdStartProcess.Visible = False
            cmdStartProcess_Click(sender, e)
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' This sets the shared CANCEL flag on BerechnungsAutomatisierung and disables the button
        ' so the request is made only once.
        BerechnungsAutomatisierung.CANCEL = True
        cmdCancel.Enabled = False
    End Sub
End Class
