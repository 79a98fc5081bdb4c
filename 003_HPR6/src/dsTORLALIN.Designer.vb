'''<summary>
'''Hochrechnung und Teilwertentwicklung je Jahr (Tabelle 0), dazu Mandanten und Prognose.
'''Nur die Tabellen und Spalten, die der Code liest und schreibt.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlRootAttribute("dsTORLALIN")>  _
Partial Public Class dsTORLALIN
    Inherits Global.System.Data.DataSet
    
    Private tableHochrechnung As Global.System.Data.DataTable
    
    Private tableMandant As MandantDataTable
    
    Private tablePrognose As Global.System.Data.DataTable
    
    Public Sub New()
        MyBase.New
        Me.DataSetName = "dsTORLALIN"
        Me.tableHochrechnung = New Global.System.Data.DataTable("Hochrechnung")
        Me.tableHochrechnung.Columns.Add("jahr", GetType(Integer))
        Me.tableHochrechnung.Columns.Add("mid", GetType(Long))
        Me.tableHochrechnung.Columns.Add("2005G", GetType(Integer))
        Me.tableHochrechnung.Columns.Add("1998", GetType(Integer))
        Me.tableHochrechnung.Columns.Add("2018G", GetType(Integer))
        Me.tableHochrechnung.Columns.Add("aktive", GetType(Double))
        Me.tableHochrechnung.Columns.Add("anzaktive", GetType(Double))
        Me.tableHochrechnung.Columns.Add("rentner", GetType(Double))
        Me.tableHochrechnung.Columns.Add("anzrentner", GetType(Double))
        Me.tableHochrechnung.Columns.Add("rentnerNeu", GetType(Double))
        Me.tableHochrechnung.Columns.Add("anzrentnerNeu", GetType(Double))
        Me.tableHochrechnung.Columns.Add("unverfallbar", GetType(Double))
        Me.tableHochrechnung.Columns.Add("anzunverfallbar", GetType(Double))
        Me.tableHochrechnung.Columns.Add("witwen", GetType(Double))
        Me.tableHochrechnung.Columns.Add("anzwitwen", GetType(Double))
        Me.tableHochrechnung.Columns.Add("IR", GetType(Double))
        Me.tableHochrechnung.Columns.Add("anzIR", GetType(Double))
        Me.tableHochrechnung.Columns.Add("WA", GetType(Double))
        Me.tableHochrechnung.Columns.Add("anzwa", GetType(Double))
        MyBase.Tables.Add(Me.tableHochrechnung)
        Me.tableMandant = New MandantDataTable()
        MyBase.Tables.Add(Me.tableMandant)
        Me.tablePrognose = New Global.System.Data.DataTable("prognose")
        MyBase.Tables.Add(Me.tablePrognose)
    End Sub
    
    Public ReadOnly Property Hochrechnung() As Global.System.Data.DataTable
        Get
            Return Me.tableHochrechnung
        End Get
    End Property
    
    Public ReadOnly Property Mandant() As MandantDataTable
        Get
            Return Me.tableMandant
        End Get
    End Property
    
    Public ReadOnly Property Prognose() As Global.System.Data.DataTable
        Get
            Return Me.tablePrognose
        End Get
    End Property
    
    '''<summary>
    '''Tabelle mandant.</summary>
    Partial Public Class MandantDataTable
        Inherits Global.System.Data.TypedTableBase(Of MandantRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "mandant"
            MyBase.Columns.Add(New Global.System.Data.DataColumn("id", GetType(Long), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("mandantName", GetType(String), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("mitglied", GetType(String), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("orgEinheit", GetType(String), Nothing, Global.System.Data.MappingType.Element))
        End Sub
        
        Public Function NewMandantRow() As MandantRow
            Return CType(Me.NewRow, MandantRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MandantRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MandantRow)
        End Function
    End Class
    
    '''<summary>
    '''Zeile der Tabelle mandant.</summary>
    Partial Public Class MandantRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property id() As Long
            Get
                Return CType(Me("id"), Long)
            End Get
            Set
                Me("id") = value
            End Set
        End Property
        
        Public Property mandantName() As String
            Get
                Return CType(Me("mandantName"), String)
            End Get
            Set
                Me("mandantName") = value
            End Set
        End Property
        
        Public Property mitglied() As String
            Get
                Return CType(Me("mitglied"), String)
            End Get
            Set
                Me("mitglied") = value
            End Set
        End Property
        
        Public Property orgEinheit() As String
            Get
                Return CType(Me("orgEinheit"), String)
            End Get
            Set
                Me("orgEinheit") = value
            End Set
        End Property
    End Class
    
End Class
