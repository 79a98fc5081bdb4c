' A partial Windows form class that declares fields for a Crystal Reports form: two clsMultiDS
' data sets, a person-ID string, a ReportDocument, flags and fixed German option texts, plus
' disposal of its designer components.
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> <System.Runtime.InteropServices.ComVisible(False)> Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private mdsPersonen As clsMultiDS
    Private mdsReport As clsMultiDS
    Private personenIDs As String


    Private repDocExpo As ReportDocument

    Private kategorie As String

    ''' <summary>
    ''' Fixed display texts for a selectable print variant; the first one is the choice that prints
    ''' nothing.
    ''' </summary>
    Private Const zaNix As String = "Nichts andrucken"
    Private Const zaKPMG As String = "Variante Vorjahr"
    Private Const zaVV As String = "Variante Abzinsung"

    Private sqlServerWithDataset As Boolean
    Private zufPr, zufATZ As Boolean

    ''' <summary>
    ''' Display texts for grouping choices, ranging from no grouping, through all person groups, to
    ''' two fixed group splits.
    ''' </summary>
    Private Const grpKeine As String = "Keine"
    Private Const grpAlle As String = "nach allen Personengruppen"
    Private Const grpAV As String = "Anwärter/Versorgungsempfänger"
    Private Const grpAEV As String = "Aktive/ehem.Aktive/Versorgungsempfänger"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on explicit disposal, not during finalization; the
        ' base form then frees its own resources.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents chkFavorisiert As System.Windows.Forms.CheckBox
    Friend WithEvents cmbFavorisiert As System.Windows.Forms.ComboBox
    Friend WithEvents cmbArchiviert As System.Windows.Forms.ComboBox
End Class
