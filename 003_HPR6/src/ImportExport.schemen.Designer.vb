Option Strict Off
Option Explicit On

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.18020"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/schemen.xsd"),  _
 System.Xml.Serialization.XmlRootAttribute("schemen", [Namespace]:="http://tempuri.org/schemen.xsd", IsNullable:=false)>  _
Public Class Schemen
    
    Private schemaField() As Schema
    
    <System.Xml.Serialization.XmlElementAttribute("schema")>  _
    Public Property schema() As Schema()
        Get
            Return Me.schemaField
        End Get
        Set
            Me.schemaField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.18020"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/schemen.xsd")>  _
Public Class Schema
    
    Private fileNameField As String
    
    Private checkSumField As String
    
    Public Property fileName() As String
        Get
            Return Me.fileNameField
        End Get
        Set
            Me.fileNameField = value
        End Set
    End Property
    
    Public Property checkSum() As String
        Get
            Return Me.checkSumField
        End Get
        Set
            Me.checkSumField = value
        End Set
    End Property
End Class
