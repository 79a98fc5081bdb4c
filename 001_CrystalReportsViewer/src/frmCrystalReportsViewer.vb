' Declares the designer-side part of a Windows Forms viewer form: how it releases its components,
' its child controls, and fields holding report, dataset, connection and viewer state. Several of
' these fields are typed Object and are therefore used through late binding.
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes base-class disposal run even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' when the designer created one; a finalizer-driven call skips it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkFavorisiert As System.Windows.Forms.CheckBox
    Friend WithEvents cmbFavorisiert As System.Windows.Forms.ComboBox
    Friend WithEvents cmbArchiviert As System.Windows.Forms.ComboBox
    Friend WithEvents pnlDrucken As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents labanzj As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlCR As Panel

    Private report As ReportElement
    Private gutachten As String
    Private kategorie As String

    Private mdsPersonen As clsMultiDS
    Private mdsReport As clsMultiDS
    Private personenIDs As String

    ''' <summary>
    ''' Typed Object, like the logon info, viewer and document below, so members on them are
    ''' resolved at run time rather than compile time.
    ''' </summary>
    Private repDocExpo As Object
    Private conn As String
    Private sqlServerLogonInfo As Object

    Private sqlServerWithDataset As Boolean
    Private zufPr As Boolean
    Private zufATZ As Boolean

    Const grpKeine As String = "Keine"
    Const grpAlle As String = "nach allen Personengruppen"
    Const grpAV As String = "Anwärter/Versorgungsempfänger"
    Const grpAEV As String = "Aktive/ehem.Aktive/Versorgungsempfänger"

    Private hprVersion As HPRVersion
    Private beschriftungMandant As String
    Private onClose As Func(Of Boolean)

    Private rptViewer As Object

    Private crlb As CRLatebinding
    Private reportDocument As Object

End Class
