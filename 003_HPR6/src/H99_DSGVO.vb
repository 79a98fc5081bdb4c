' Wraps an embedded Crystal Reports file as a strongly typed ReportClass, and adds a companion
' component through which a report-caching host can create instances of it. H99_DSGVO names its
' embedded resource, then offers read-only shortcuts to 42 report sections and 19 parameter
' fields, each fetched by a fixed position. Those positions must match the order of sections and
' parameters inside the .rpt file, because nothing here checks a name. CachedH99_DSGVO implements
' ICachedReport with fixed answers, and its CreateReport is the only place that builds H99_DSGVO.
' Option Strict Off allows implicit narrowing and late binding in this file, while Option Explicit
' On still requires every variable to be declared.
Option Strict Off
Option Explicit On

Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.ComponentModel
Imports System.Drawing
Imports CrystalDecisions.ReportSource

''' <summary>
''' Typed handle on one report layout. All behaviour of loading, data binding and printing comes
''' from ReportClass, and this class only adds the resource name and positional accessors into
''' ReportDefinition and DataDefinition.
''' </summary>
Public Class H99_DSGVO
    Inherits ReportClass

    ''' <summary>
    ''' The constructor has an empty body and does no setup of its own, so the report content is
    ''' only reached through the resource name properties below.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Short name of the embedded report resource. The setter discards any assignment, so reading
    ''' the property always returns the fixed string whatever a caller has set.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "H99 DSGVO.RPT"
        End Get
        Set(ByVal value As String)
            '' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Fixed flag read by the ReportClass machinery. As with the other overrides, assignments are
    ''' ignored and reads always give True.
    ''' </summary>
    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            '' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Namespace-qualified form of ResourceName: the same file name with "HPR6." in front. It has
    ''' to match the name under which the .rpt is embedded in the assembly, or the report cannot be
    ''' found when it loads.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "HPR6.H99 DSGVO.RPT"
        End Get
        Set(ByVal value As String)
            '' Do nothing
        End Set
    End Property

	''' <summary>
	''' Browsable(False) hides this property from the designer's property grid, and Hidden keeps
	''' designers from writing it into serialized code. The same pair of attributes is repeated on
	''' every accessor in this class.
	''' </summary>
	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			' Sections are reached purely by index. Section1 is index 0 and Section5 is index 41,
			' so the layout must hold at least 42 sections. A lower count throws on access to a
			' missing index, and reordering sections in the .rpt silently points these properties
			' at the wrong band.
			Return Me.ReportDefinition.Sections(0)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(1)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection32() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			' The number in a group header's name does not follow its position.
			' GroupHeaderSection32 sits at index 2 and GroupHeaderSection28 at index 3, so the
			' index, not the name, decides which band is returned.
			Return Me.ReportDefinition.Sections(2)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection28() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(3)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(4)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection2() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(5)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection31() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(6)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection3() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(7)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection5() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(8)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection4() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(9)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection6() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(10)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection47() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(11)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection46() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(12)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection7() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(13)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection17() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(14)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection39() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(15)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection45() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(16)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection37() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(17)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection54() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(18)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection55() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(19)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection9() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(20)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection8() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(21)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection43() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(22)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection60() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(23)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection42() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(24)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection16() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(25)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection20() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(26)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection49() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(27)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection21() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(28)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection25() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(29)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection24() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(30)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection23() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(31)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection22() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(32)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection59() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(33)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection58() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(34)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupHeaderSection34() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(35)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property DetailSection8() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			' Indices 2 through 35 are group headers, 34 in all. DetailSection8 follows at index
			' 36, so adding or removing a group in the .rpt shifts the detail band and every later
			' index.
			Return Me.ReportDefinition.Sections(36)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupFooterSection1() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			' The group footers take indices 37 to 39, only three of them against 34 headers.
			' Footer numbers 1, 2 and 3 therefore cannot be matched to headers by their numbers
			' alone.
			Return Me.ReportDefinition.Sections(37)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupFooterSection2() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(38)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property GroupFooterSection3() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(39)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			' Section4 and Section5 take the last two positions, 40 and 41, after the footers.
			' Section3, which the naming would suggest, has no accessor here.
			Return Me.ReportDefinition.Sections(40)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
		Get
			Return Me.ReportDefinition.Sections(41)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_DETAIL() As CrystalDecisions.Shared.IParameterField
		Get
			' Parameter fields are also taken by position from DataDefinition.ParameterFields,
			' starting at 0 with Parameter_DETAIL. Values must be assigned through these returned
			' fields, or through the report's own parameter calls, before the report runs.
			Return Me.DataDefinition.ParameterFields(0)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_ANZJAHRE() As CrystalDecisions.Shared.IParameterField
		Get
			' Parameter_ANZJAHRE is index 1. Renaming a parameter in the .rpt leaves this accessor
			' working, but inserting one before it shifts every following index by one.
			Return Me.DataDefinition.ParameterFields(1)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_Headline() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(2)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_Druckdatum() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(3)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_Seitenzahl() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(4)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_version() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(5)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_prognose() As CrystalDecisions.Shared.IParameterField
		Get
			' Index 6 of 19. The mapping from property name to position is fixed here, so a
			' maintainer who changes the parameter list in the report must renumber every accessor
			' after the change.
			Return Me.DataDefinition.ParameterFields(6)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_Seitenzahlfort() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(7)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_ReportTitle() As CrystalDecisions.Shared.IParameterField
		Get
			' Parameter_ReportTitle at index 8 follows the same positional rule. Its value comes
			' only from whatever the caller assigns, since this class sets no parameter values
			' itself.
			Return Me.DataDefinition.ParameterFields(8)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_glob_zinsvektor() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(9)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_lblMandant() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(10)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_showTechnrentner() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(11)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_glob_vergleich() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(12)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_jeMandant() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(13)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_UnterschiedsbetragEStG() As CrystalDecisions.Shared.IParameterField
		Get
			' Index 14 begins a run of accessors, Parameter_UnterschiedsbetragEStG through
			' Parameter_PrintZA at indices 14 to 17. Keeping them contiguous depends on the
			' parameter order in the .rpt matching the order listed here.
			Return Me.DataDefinition.ParameterFields(14)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_ZAZinsaufwand() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(15)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_ZAVV() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(16)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_PrintZA() As CrystalDecisions.Shared.IParameterField
		Get
			Return Me.DataDefinition.ParameterFields(17)
		End Get
	End Property

	<Browsable(False),  _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
	Public ReadOnly Property Parameter_footer() As CrystalDecisions.Shared.IParameterField
		Get
			' Parameter_footer is the last index, 18. The report therefore needs at least 19
			' parameter fields, or reading this property throws on the out-of-range index.
			Return Me.DataDefinition.ParameterFields(18)
		End Get
	End Property

End Class

''' <summary>
''' Component that a report-caching host can use through ICachedReport to obtain H99_DSGVO
''' instances. ToolboxBitmap only chooses the icon shown for it in the designer toolbox, taken from
''' the ExportOptions assembly.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")>  _
Public Class CachedH99_DSGVO
	Inherits Component
	Implements ICachedReport

	''' <summary>
	''' Always reports True, so the host may cache reports created by this component. The setter
	''' ignores assignments, so callers cannot switch caching off through it.
	''' </summary>
	Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
		Get
			Return True
		End Get
		Set(ByVal Value As Boolean)
				'Do nothing
		End Set
	End Property

	''' <summary>
	''' Always reports False, declining to share database logon info among cached copies. As with
	''' IsCacheable, setting it has no effect.
	''' </summary>
	Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
		Get
			Return False
		End Get
		Set(ByVal Value As Boolean)
				'Do nothing
		End Set
	End Property

	''' <summary>
	''' Returns the library's default cache timeout constant. Any TimeSpan assigned is dropped, so
	''' the timeout cannot be tuned per instance here.
	''' </summary>
	Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
		Get
			Return CachedReportConstants.DEFAULT_TIMEOUT
		End Get
		Set(ByVal value As TimeSpan)
				' Do nothing
		End Set
	End Property

	''' <summary>
	''' Builds a new H99_DSGVO on each call rather than reusing one, leaving any reuse to the
	''' caching host.
	''' </summary>
	Public Overridable Function CreateReport() As ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
		Dim rpt As H99_DSGVO = New H99_DSGVO
		' Passes this component's Site to the new report, so the report sees the same container
		' and designer services as its creator. When the component is not sited, the report's Site
		' is simply set to Nothing.
		rpt.Site = Site
		Return rpt
	End Function


	''' <summary>
	''' Lets the host ask for a cache key specific to a request. The RequestContext argument is not
	''' read, so every request gets the same answer.
	''' </summary>
	Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
			' The key is never assigned after this declaration, so the function always returns
			' Nothing.
			Dim key as String = nothing

			Return key
		End Function

End Class
