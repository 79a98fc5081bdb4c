' Stand-in für die Crystal Reports Laufzeit (CrystalDecisions.Windows.Forms): die Vorschau zeigt den
' Bericht ihrer ReportSource als Text, eine Zeile je Berichtszeile.
Imports System.Reflection
Imports CrystalDecisions.CrystalReports.Engine

<Assembly: AssemblyVersion("13.0.4000.0")>
<Assembly: AssemblyFileVersion("13.0.4000.0")>

Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None = 0
        GroupTree = 1
        ParameterPanel = 2
    End Enum

    Public Class ExceptionEventArgs
        Inherits EventArgs
        Public Property Exception As Exception
        Public Property Handled As Boolean
    End Class

    Public Class CrystalReportViewer
        Inherits UserControl

        ''' <summary>
        ''' Ein Fehler beim Aufbereiten des Berichts; ohne Handled zeigt die Vorschau ihn an.
        ''' </summary>
        Public Event [Error](source As Object, e As ExceptionEventArgs)

        Private ReadOnly txtBericht As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
                                                         .WordWrap = False, .Dock = DockStyle.Fill, .Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 9)}
        Private _reportSource As Object
        Private _zoom As Integer = 100

        Public Sub New()
            Controls.Add(txtBericht)
        End Sub

        ''' <summary>
        ''' Der angezeigte Bericht (ein ReportDocument); Setzen zeigt ihn an.
        ''' </summary>
        Public Property ReportSource As Object
            Get
                Return _reportSource
            End Get
            Set(value As Object)
                _reportSource = value
                RefreshReport()
            End Set
        End Property

        Public Sub RefreshReport()
            Dim doc As ReportDocument = TryCast(_reportSource, ReportDocument)
            Try
                txtBericht.Text = If(doc Is Nothing, "", Ausgabe.text(doc))
            Catch ex As Exception
                Dim e As New ExceptionEventArgs With {.Exception = ex}
                RaiseEvent [Error](Me, e)
                txtBericht.Text = If(e.Handled, "", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Vergrößerung in Prozent; 1 und 2 stehen für Seitenbreite und ganze Seite (100 %).
        ''' </summary>
        Public Sub Zoom(zoomLevel As Integer)
            ' Every value under 25 falls back to 100 %, not just 1 and 2, and nothing is fitted to
            ' the window as in the real viewer; for example, Zoom(150) gives a 13.5-point font.
            _zoom = If(zoomLevel < 25, 100, zoomLevel)
            txtBericht.Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, CSng(9 * _zoom / 100))
        End Sub

        ''' <summary>
        ''' These settings are only stored: the text view has no toolbar, group tree or drill-down,
        ''' and SelectionFormula does not filter records as it does in the real viewer.
        ''' </summary>
        Public Property ActiveViewIndex As Integer = -1
        Public Property CachedPageNumberPerDoc As Integer = 10
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowGroupTreeButton As Boolean = True
        Public Property ShowLogo As Boolean = True
        Public Property ShowParameterPanelButton As Boolean = True
        Public Property ShowRefreshButton As Boolean = True
        Public Property EnableDrillDown As Boolean = True
        Public Property ToolPanelView As ToolPanelViewType = ToolPanelViewType.GroupTree
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""
    End Class

End Namespace
