' Declares the fields of a Windows Forms form. They include controls declared WithEvents so
' Handles clauses can attach their event handlers, plus private state such as flags, connection
' strings, collections and references to other forms. The class is Partial, so these declarations
' merge with its other parts at compile time, and ComVisible(False) keeps the type hidden from
' COM.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Resources
Imports System.ComponentModel
Imports SQHDll
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports HPR6.UpdateVersion
Imports HPR6.clsMultiDS


<System.Runtime.InteropServices.ComVisible(False)>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend access lets any code in the same assembly read or replace this data set holder, not
    ''' only the form itself.
    ''' </summary>
    Friend mdsPersonen As clsMultiDS
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, assigning a new instance to one of them
    ''' moves its Handles-based event handlers to that new instance.
    ''' </summary>
    Friend WithEvents lblBesTab As Label
    Friend WithEvents gbAbweichungen As HPRGroupBox
    Friend WithEvents lblPersonEditMeldung As Label
    Friend WithEvents GroupBox5 As HPRGroupBox
    Friend WithEvents cJubiJahr As DataGridViewTextBoxColumn
    Friend WithEvents cUrlaubstage As DataGridViewTextBoxColumn
    Friend WithEvents cJubiBetrag As DataGridViewTextBoxColumn
    Friend WithEvents cJubiZins As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents tabBeamtenVektor As TabPage
    Friend WithEvents tabVDW As TabPage
    Friend WithEvents tabVerteilung As TabPage
    Friend WithEvents tabDebug As TabPage
    Friend WithEvents txtPersonId As TextBox
    Friend WithEvents grdErgebnisKurz As DataGridView
    Friend WithEvents Label189 As Label
    Friend WithEvents tabAltersteilzeit As TabPage
    Friend WithEvents chkATZ As CheckBox
    Friend WithEvents gbOpt As HPRGroupBox
    Friend WithEvents tbcRGModules As TabControl
    Friend WithEvents tabRGBeamtenrecht As TabPage
    Friend WithEvents tabFluktuation As TabPage
    Friend WithEvents tabModule As TabPage
    Friend WithEvents tabTrends As TabPage
    Friend WithEvents tabMandant As TabPage
    Friend WithEvents mnuRechenzins2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents chkOptNeuesDesign As CheckBox


    Private selectedPersonen4move As Boolean


    Private dbKennwort As String


    Friend isPersonNew As Boolean

    Private infoEbene As String
    ''' <summary>
    ''' Microsoft.VisualBasic.Collection is 1-based and compares its string keys case-insensitively,
    ''' so index and key lookups on these two collections must follow those rules.
    ''' </summary>
    Private colBVDeletePersonen As Collection
    Private colPID2MID As Collection

    Private locFrmInfo As FrmHprInfo

    Private lofFrmATZ As frmATZ

    Private bhtDoNothing As Boolean
    Private dataBaseName As String
    Private serverName As String
    Private authMode As String
    Private userId As String
    Private listenstatus As String

End Class
