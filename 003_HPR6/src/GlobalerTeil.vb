' Gives other code access to a FrmBestand form's two status labels and web browser, and passes
' wait-screen requests on to that form. The constructor copies the form's three control references
' into the backing fields once, so if the form later replaces one of those controls, the change
' shows here only after the property is set again.
Option Strict Off
Option Explicit On
Class GlobalerTeil
    Private frmBestand As FrmBestand

    Private WithEvents lblStatusBundesland As ToolStripStatusLabel
    Private WithEvents lblStatusStripInfo As ToolStripStatusLabel
    Private WithEvents wbWebBrowser1 As WebBrowser

    Public Sub New(frmBestand As FrmBestand)
        Me.frmBestand = frmBestand
        ' With a Nothing form, the three properties stay Nothing until they are set from outside.
        If frmBestand IsNot Nothing Then
            statusBundesland = frmBestand.statusBundesland
            StatusStripInfo = frmBestand.StatusStripInfo
            WebBrowser1 = frmBestand.WebBrowser1
        End If
    End Sub
    Public Property statusBundesland() As ToolStripStatusLabel
        Get
            Return lblStatusBundesland
        End Get
        Set(ByVal Value As ToolStripStatusLabel)
            lblStatusBundesland = Value
        End Set
    End Property
    Public Property StatusStripInfo() As ToolStripStatusLabel
        Get
            Return lblStatusStripInfo
        End Get
        Set(ByVal Value As ToolStripStatusLabel)
            lblStatusStripInfo = Value
        End Set
    End Property
    Public Property WebBrowser1() As WebBrowser
        Get
            Return wbWebBrowser1
        End Get
        Set(ByVal Value As WebBrowser)
            wbWebBrowser1 = Value
        End Set
    End Property
    ''' <summary>
    ''' When no form was given, nothing happens, so callers need no check of their own.
    ''' </summary>
    Friend Sub ScreenWait(isWait As Boolean, Optional statusStr As String = "")
        If frmBestand IsNot Nothing Then
            frmBestand.ScreenWait(isWait, statusStr)
        End If
    End Sub
End Class
