Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.CodeDom.Compiler
Imports System.Diagnostics

''' <summary>
''' Marked as produced by xsd, so regenerating from the schema replaces hand edits. The root must be
''' "update" in this namespace, or deserialization fails and download returns Nothing.
''' </summary>
<GeneratedCodeAttribute("xsd", "4.6.1590.0")>
<Serializable()> _
<DebuggerStepThrough()> _
<DesignerCategory("code")> _
<XmlType([Namespace]:="http://tempuri.org/update.xsd")> _
<XmlRoot("update", [Namespace]:="http://tempuri.org/update.xsd", IsNullable:=False)> _
Public Class Update
    Private versionsField() As Version

    Private messagesField() As Message

    ''' <summary>
    ''' Each array item is a "version" element inside versions, and nil items are not allowed.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("version", IsNullable:=False)> _
    Public Property versions() As Version()
        Get
            Return Me.versionsField
        End Get
        Set(ByVal value As Version())
            Me.versionsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("message", IsNullable:=False)> _
    Public Property messages() As Message()
        Get
            Return Me.messagesField
        End Get
        Set(ByVal value As Message())
            Me.messagesField = value
        End Set
    End Property
End Class

''' <summary>
''' One "version" entry of update.xml: which part (name), its version number (id) and what it brings.
''' </summary>
<Serializable()> _
<XmlType(AnonymousType:=True, [Namespace]:="http://tempuri.org/update.xsd")> _
Public Class Version
    Public Property name As UpdateName
    Public Property id As String
    Public Property description As String
End Class

''' <summary>
''' One "message" entry of update.xml, shown once per new title; link is opened on request.
''' </summary>
<Serializable()> _
<XmlType(AnonymousType:=True, [Namespace]:="http://tempuri.org/update.xsd")> _
Public Class Message
    Public Property name As UpdateName
    Public Property title As String
    Public Property description As String
    Public Property link As String
End Class
