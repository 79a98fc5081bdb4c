' Declares an internal enumeration hidden from COM and a public one that is serialized to XML by
' member name.
#Region "Enums"
<System.Runtime.InteropServices.ComVisible(False)>
Friend Enum Vart
    ATZ
    Vers
    BH
    jubi
    Kapital
End Enum
#End Region

''' <summary>
''' Because XML serialization writes and reads each member by its name, renaming a member changes
''' the XML text it produces and accepts.
''' </summary>
<System.Serializable()>
<System.CodeDom.Compiler.GeneratedCode("xsd", "4.6.1590.0")>
<System.Xml.Serialization.XmlType(Namespace:="http://tempuri.org/update.xsd")>
Public Enum UpdateName
    cr
    fr
    bw
    systemDB
    hnDB
    db2
    planungDB
    reports
End Enum
