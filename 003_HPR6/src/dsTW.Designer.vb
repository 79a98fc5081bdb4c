'''<summary>
'''Die Teilwerte der Personen für den Bericht DS676 (DSToFRX): Mandant, Person mit den bis zu 13
'''Spaltenköpfen Header1..13 (aus den Systemparametern grdErg) und je Stichtag eine Zeile TW mit Spalte1..13.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
 Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Public Class dsTW
    Inherits Global.System.Data.DataSet
    
    Private tableMandant As MandantDataTable
    
    Private tablePerson As PersonDataTable
    
    Private tableTW As TWDataTable
    
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    Public ReadOnly Property Mandant() As MandantDataTable
        Get
            Return Me.tableMandant
        End Get
    End Property
    
    Public ReadOnly Property Person() As PersonDataTable
        Get
            Return Me.tablePerson
        End Get
    End Property
    
    Public ReadOnly Property TW() As TWDataTable
        Get
            Return Me.tableTW
        End Get
    End Property
    
    Private Sub InitClass()
        Me.DataSetName = "dsTW"
        Me.Prefix = ""
        Me.EnforceConstraints = true
        Me.tableMandant = New MandantDataTable()
        MyBase.Tables.Add(Me.tableMandant)
        Me.tablePerson = New PersonDataTable()
        MyBase.Tables.Add(Me.tablePerson)
        Me.tableTW = New TWDataTable()
        MyBase.Tables.Add(Me.tableTW)
    End Sub
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Public Class MandantDataTable
        Inherits Global.System.Data.TypedTableBase(Of MandantRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Mandant"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        Public Function NewMandantRow() As MandantRow
            Return CType(Me.NewRow,MandantRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MandantRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MandantRow)
        End Function
        
        Private Sub InitClass()
            MyBase.Columns.Add("ID", GetType(Integer))
            MyBase.Columns.Add("Mitglied", GetType(String))
            MyBase.Columns.Add("MandantName", GetType(String))
            MyBase.Columns.Add("OrgEinheit", GetType(String))
        End Sub
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Public Class PersonDataTable
        Inherits Global.System.Data.TypedTableBase(Of PersonRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Person"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        Public Function NewPersonRow() As PersonRow
            Return CType(Me.NewRow,PersonRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New PersonRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(PersonRow)
        End Function
        
        Private Sub InitClass()
            MyBase.Columns.Add("ID", GetType(Integer))
            MyBase.Columns.Add("MID", GetType(Integer))
            MyBase.Columns.Add("PersNr", GetType(String))
            MyBase.Columns.Add("Name", GetType(String))
            MyBase.Columns.Add("Richttafel", GetType(String))
            MyBase.Columns.Add("Header1", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header2", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header3", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header4", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header5", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header6", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header7", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header8", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header9", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header10", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header11", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header12", GetType(String)).DefaultValue = ""
            MyBase.Columns.Add("Header13", GetType(String)).DefaultValue = ""
        End Sub
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Public Class TWDataTable
        Inherits Global.System.Data.TypedTableBase(Of TWRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "TW"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        Public Function NewTWRow() As TWRow
            Return CType(Me.NewRow,TWRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New TWRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(TWRow)
        End Function
        
        Private Sub InitClass()
            MyBase.Columns.Add("PersId", GetType(Integer))
            MyBase.Columns.Add("Stichtag", GetType(Date))
            MyBase.Columns.Add("Spalte1", GetType(Double))
            MyBase.Columns.Add("Spalte2", GetType(Double))
            MyBase.Columns.Add("Spalte3", GetType(Double))
            MyBase.Columns.Add("Spalte4", GetType(Double))
            MyBase.Columns.Add("Spalte5", GetType(Double))
            MyBase.Columns.Add("Spalte6", GetType(Double))
            MyBase.Columns.Add("Spalte7", GetType(Double))
            MyBase.Columns.Add("Spalte8", GetType(Double))
            MyBase.Columns.Add("Spalte9", GetType(Double))
            MyBase.Columns.Add("Spalte10", GetType(Double))
            MyBase.Columns.Add("Spalte11", GetType(Double))
            MyBase.Columns.Add("Spalte12", GetType(Double))
            MyBase.Columns.Add("Spalte13", GetType(Double))
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class MandantRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property ID() As Integer
            Get
                Return CType(Me("ID"),Integer)
            End Get
            Set
                Me("ID") = value
            End Set
        End Property
        
        Public Property Mitglied() As String
            Get
                Return CType(Me("Mitglied"),String)
            End Get
            Set
                Me("Mitglied") = value
            End Set
        End Property
        
        Public Property MandantName() As String
            Get
                Return CType(Me("MandantName"),String)
            End Get
            Set
                Me("MandantName") = value
            End Set
        End Property
        
        Public Property OrgEinheit() As String
            Get
                Return CType(Me("OrgEinheit"),String)
            End Get
            Set
                Me("OrgEinheit") = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PersonRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property ID() As Integer
            Get
                Return CType(Me("ID"),Integer)
            End Get
            Set
                Me("ID") = value
            End Set
        End Property
        
        Public Property MID() As Integer
            Get
                Return CType(Me("MID"),Integer)
            End Get
            Set
                Me("MID") = value
            End Set
        End Property
        
        Public Property PersNr() As String
            Get
                Return CType(Me("PersNr"),String)
            End Get
            Set
                Me("PersNr") = value
            End Set
        End Property
        
        Public Property Name() As String
            Get
                Return CType(Me("Name"),String)
            End Get
            Set
                Me("Name") = value
            End Set
        End Property
        
        Public Property Richttafel() As String
            Get
                Return CType(Me("Richttafel"),String)
            End Get
            Set
                Me("Richttafel") = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class TWRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property PersId() As Integer
            Get
                Return CType(Me("PersId"),Integer)
            End Get
            Set
                Me("PersId") = value
            End Set
        End Property
        
        Public Property Stichtag() As Date
            Get
                Return CType(Me("Stichtag"),Date)
            End Get
            Set
                Me("Stichtag") = value
            End Set
        End Property
    End Class
End Class
