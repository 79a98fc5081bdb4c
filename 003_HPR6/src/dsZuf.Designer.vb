'''<summary>
'''Rückstellungen und Zuführungen der nächsten Jahre je Mandant.
'''Nur die Tabellen und Spalten, die der Code liest und schreibt.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlRootAttribute("dsZuf")>  _
Partial Public Class dsZuf
    Inherits Global.System.Data.DataSet
    
    Private tablemandant As Global.System.Data.DataTable
    
    Private tabledt As Global.System.Data.DataTable
    
    Public Sub New()
        MyBase.New
        Me.DataSetName = "dsZuf"
        Me.tablemandant = New Global.System.Data.DataTable("mandant")
        Me.tablemandant.Columns.Add("mid", GetType(Long))
        Me.tablemandant.Columns.Add("OE", GetType(String))
        Me.tablemandant.Columns.Add("mitglied", GetType(String))
        Me.tablemandant.Columns.Add("name", GetType(String))
        Me.tablemandant.Columns.Add("isPlanungsMandant", GetType(Boolean))
        MyBase.Tables.Add(Me.tablemandant)
        Me.tabledt = New Global.System.Data.DataTable("dt")
        Me.tabledt.Columns.Add("mid", GetType(Long))
        Me.tabledt.Columns.Add("stichtag", GetType(Integer))
        Me.tabledt.Columns.Add("jahr", GetType(Integer))
        Me.tabledt.Columns.Add("rueckstellung", GetType(Double))
        Me.tabledt.Columns.Add("rueckstellungLa", GetType(Double))
        Me.tabledt.Columns.Add("rueckstellungGes", GetType(Double))
        Me.tabledt.Columns.Add("zufuehrung", GetType(Double))
        Me.tabledt.Columns.Add("zufuehrungLa", GetType(Double))
        Me.tabledt.Columns.Add("zufuehrungGes", GetType(Double))
        Me.tabledt.Columns.Add("h1998", GetType(Boolean))
        Me.tabledt.Columns.Add("h2005G", GetType(Boolean))
        Me.tabledt.Columns.Add("h2018G", GetType(Boolean))
        MyBase.Tables.Add(Me.tabledt)
    End Sub
    
    Public ReadOnly Property mandant() As Global.System.Data.DataTable
        Get
            Return Me.tablemandant
        End Get
    End Property
    
    Public ReadOnly Property dt() As Global.System.Data.DataTable
        Get
            Return Me.tabledt
        End Get
    End Property
    
End Class
