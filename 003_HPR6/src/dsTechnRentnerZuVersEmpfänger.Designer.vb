'''<summary>
'''Technische Rentner, die zu Versorgungsempfängern werden (Tabelle 0), und der Stichtag der Rechengrundlagen (Tabelle 1).
'''Nur die Tabellen und Spalten, die der Code liest und schreibt.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlRootAttribute("dsTechnRentnerZuVersEmpfänger")>  _
Partial Public Class dsTechnRentnerZuVersEmpfänger
    Inherits Global.System.Data.DataSet
    
    Private tableVersEmpfaenger As Global.System.Data.DataTable
    
    Private tableStichtag As Global.System.Data.DataTable
    
    Public Sub New()
        MyBase.New
        Me.DataSetName = "dsTechnRentnerZuVersEmpfänger"
        Me.tableVersEmpfaenger = New Global.System.Data.DataTable("VersEmpfaenger")
        Me.tableVersEmpfaenger.Columns.Add("ID", GetType(Integer))
        Me.tableVersEmpfaenger.Columns.Add("PersNr", GetType(String))
        Me.tableVersEmpfaenger.Columns.Add("Name", GetType(String))
        Me.tableVersEmpfaenger.Columns.Add("MandantName", GetType(String))
        Me.tableVersEmpfaenger.Columns.Add("Teilwert", GetType(Double))
        Me.tableVersEmpfaenger.Columns.Add("Barwert", GetType(Double))
        Me.tableVersEmpfaenger.Columns.Add("Stichtag", GetType(Date))
        Me.tableVersEmpfaenger.Columns.Add("Sterbewahrscheinlichkeit", GetType(Double))
        MyBase.Tables.Add(Me.tableVersEmpfaenger)
        Me.tableStichtag = New Global.System.Data.DataTable("Stichtag")
        Me.tableStichtag.Columns.Add("Stichtag", GetType(Date))
        MyBase.Tables.Add(Me.tableStichtag)
    End Sub
    
    Public ReadOnly Property VersEmpfaenger() As Global.System.Data.DataTable
        Get
            Return Me.tableVersEmpfaenger
        End Get
    End Property
    
    Public ReadOnly Property Stichtag() As Global.System.Data.DataTable
        Get
            Return Me.tableStichtag
        End Get
    End Property
    
End Class
