'''<summary>
'''Vektoren (Anwartschafts-, Hinterbliebenen-, Sterbegeldvektoren) je Person und Jahr für die Berichte.
'''Nur die Tabellen und Spalten, die der Code liest und schreibt.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlRootAttribute("dsVektoren")>  _
Partial Public Class dsVektoren
    Inherits Global.System.Data.DataSet
    
    Private tablePerson As PersonDataTable
    
    Private tableVektoren As VektorenDataTable
    
    Public Sub New()
        MyBase.New
        Me.DataSetName = "dsVektoren"
        Me.tablePerson = New PersonDataTable()
        MyBase.Tables.Add(Me.tablePerson)
        Me.tableVektoren = New VektorenDataTable()
        MyBase.Tables.Add(Me.tableVektoren)
    End Sub
    
    Public ReadOnly Property Person() As PersonDataTable
        Get
            Return Me.tablePerson
        End Get
    End Property
    
    Public ReadOnly Property Vektoren() As VektorenDataTable
        Get
            Return Me.tableVektoren
        End Get
    End Property
    
    '''<summary>
    '''Tabelle Person.</summary>
    Partial Public Class PersonDataTable
        Inherits Global.System.Data.TypedTableBase(Of PersonRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Person"
            MyBase.Columns.Add(New Global.System.Data.DataColumn("ID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("PName", GetType(String), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("PNummer", GetType(String), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("MName", GetType(String), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("MNummer", GetType(String), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("Richttafel", GetType(String), Nothing, Global.System.Data.MappingType.Element))
        End Sub
        
        Public Function NewPersonRow() As PersonRow
            Return CType(Me.NewRow, PersonRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New PersonRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(PersonRow)
        End Function
    End Class
    
    '''<summary>
    '''Zeile der Tabelle Person.</summary>
    Partial Public Class PersonRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property ID() As Integer
            Get
                Return CType(Me("ID"), Integer)
            End Get
            Set
                Me("ID") = value
            End Set
        End Property
        
        Public Property PName() As String
            Get
                Return CType(Me("PName"), String)
            End Get
            Set
                Me("PName") = value
            End Set
        End Property
        
        Public Property PNummer() As String
            Get
                Return CType(Me("PNummer"), String)
            End Get
            Set
                Me("PNummer") = value
            End Set
        End Property
        
        Public Property MName() As String
            Get
                Return CType(Me("MName"), String)
            End Get
            Set
                Me("MName") = value
            End Set
        End Property
        
        Public Property MNummer() As String
            Get
                Return CType(Me("MNummer"), String)
            End Get
            Set
                Me("MNummer") = value
            End Set
        End Property
        
        Public Property Richttafel() As String
            Get
                Return CType(Me("Richttafel"), String)
            End Get
            Set
                Me("Richttafel") = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Tabelle Vektoren.</summary>
    Partial Public Class VektorenDataTable
        Inherits Global.System.Data.TypedTableBase(Of VektorenRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Vektoren"
            MyBase.Columns.Add(New Global.System.Data.DataColumn("PersId", GetType(Integer), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("Jahr", GetType(Integer), Nothing, Global.System.Data.MappingType.Element))
            MyBase.Columns.Add(New Global.System.Data.DataColumn("VektorAR", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("VektorARH", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("VektorIR", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("VektorIRH", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("VektorHR", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("VektorSG", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("BWAR", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("BWARH", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("BWIR", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("BWIRH", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("BWHR", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
            MyBase.Columns.Add(New Global.System.Data.DataColumn("BWSG", GetType(Double), Nothing, Global.System.Data.MappingType.Element) With {.DefaultValue = 0D})
        End Sub
        
        Public Function NewVektorenRow() As VektorenRow
            Return CType(Me.NewRow, VektorenRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New VektorenRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(VektorenRow)
        End Function
    End Class
    
    '''<summary>
    '''Zeile der Tabelle Vektoren.</summary>
    Partial Public Class VektorenRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property PersId() As Integer
            Get
                Return CType(Me("PersId"), Integer)
            End Get
            Set
                Me("PersId") = value
            End Set
        End Property
        
        Public Property Jahr() As Integer
            Get
                Return CType(Me("Jahr"), Integer)
            End Get
            Set
                Me("Jahr") = value
            End Set
        End Property
        
        Public Property VektorAR() As Double
            Get
                Return CType(Me("VektorAR"), Double)
            End Get
            Set
                Me("VektorAR") = value
            End Set
        End Property
        
        Public Property VektorARH() As Double
            Get
                Return CType(Me("VektorARH"), Double)
            End Get
            Set
                Me("VektorARH") = value
            End Set
        End Property
        
        Public Property VektorIR() As Double
            Get
                Return CType(Me("VektorIR"), Double)
            End Get
            Set
                Me("VektorIR") = value
            End Set
        End Property
        
        Public Property VektorIRH() As Double
            Get
                Return CType(Me("VektorIRH"), Double)
            End Get
            Set
                Me("VektorIRH") = value
            End Set
        End Property
        
        Public Property VektorHR() As Double
            Get
                Return CType(Me("VektorHR"), Double)
            End Get
            Set
                Me("VektorHR") = value
            End Set
        End Property
        
        Public Property VektorSG() As Double
            Get
                Return CType(Me("VektorSG"), Double)
            End Get
            Set
                Me("VektorSG") = value
            End Set
        End Property
        
        Public Property BWAR() As Double
            Get
                Return CType(Me("BWAR"), Double)
            End Get
            Set
                Me("BWAR") = value
            End Set
        End Property
        
        Public Property BWARH() As Double
            Get
                Return CType(Me("BWARH"), Double)
            End Get
            Set
                Me("BWARH") = value
            End Set
        End Property
        
        Public Property BWIR() As Double
            Get
                Return CType(Me("BWIR"), Double)
            End Get
            Set
                Me("BWIR") = value
            End Set
        End Property
        
        Public Property BWIRH() As Double
            Get
                Return CType(Me("BWIRH"), Double)
            End Get
            Set
                Me("BWIRH") = value
            End Set
        End Property
        
        Public Property BWHR() As Double
            Get
                Return CType(Me("BWHR"), Double)
            End Get
            Set
                Me("BWHR") = value
            End Set
        End Property
        
        Public Property BWSG() As Double
            Get
                Return CType(Me("BWSG"), Double)
            End Get
            Set
                Me("BWSG") = value
            End Set
        End Property
    End Class
    
End Class
