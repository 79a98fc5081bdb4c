' Stand-in für die Crystal Reports Laufzeit: liest die Berichtsvorlage. Eine Vorlage (.rpt) ist in
' diesem Stand-in eine schlichte XML-Datei:
'
'   <Report>
'     <SummaryInfo ReportTitle="Bestandsliste" ReportSubject="1.0" KeywordsInReport="Bestand" ReportComments="" />
'     <Connection ServerName="bestand.hpr" />                  (DataSourceConnections, mehrere möglich)
'     <Table Name="Person"><Field Name="Name" /><Field Name="mid" /></Table>
'     <Link Source="{Mandant.id}" Destination="{Person.mid}" />
'     <Parameter Name="Headline" Type="StringParameter" />     (Type: ParameterValueKind, Vorgabe String)
'     <Formula Name="Anzahl">{Person.Name}</Formula>
'     <Sort Field="{Person.Name}" Direction="AscendingOrder" />
'     <Selection>{Person.mid} = {?Mandant}</Selection>        (Auswahlformel)
'     <Section Name="Kopf"><Text Name="Titel">{?Headline}</Text></Section>
'     <Section Name="Details" Table="Person"><Field Name="Name1" Source="{Person.Name}" /></Section>
'     <Subreport Name="Unterbericht"> ... wie Report ... </Subreport>
'   </Report>
Imports System.Xml.Linq
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Friend Module Vorlage

        Friend Sub lesen(doc As ReportDocument, x As XElement)
            doc.Database.Tables.Clear()
            doc.Database.Links.Clear()
            doc.DataDefinition.ParameterFields.Clear()
            doc.DataDefinition.FormulaFields.Clear()
            doc.DataDefinition.SortFields.Clear()
            doc.DataDefinition.RecordSelectionFormula = "" & CStr(x.Element("Selection"))
            doc.ReportDefinition.Sections.Clear()
            doc.Subreports.Clear()
            doc.DataSourceConnections.Clear()

            Dim si As XElement = x.Element("SummaryInfo")
            If si IsNot Nothing Then
                doc.SummaryInfo.ReportTitle = attr(si, "ReportTitle")
                doc.SummaryInfo.ReportSubject = attr(si, "ReportSubject")
                doc.SummaryInfo.KeywordsInReport = attr(si, "KeywordsInReport")
                doc.SummaryInfo.ReportComments = attr(si, "ReportComments")
                doc.SummaryInfo.ReportAuthor = attr(si, "ReportAuthor")
            End If
            For Each c In x.Elements("Connection")
                doc.DataSourceConnections.Add(New ConnectionInfo With {.ServerName = attr(c, "ServerName"), .DatabaseName = attr(c, "DatabaseName")})
            Next
            For Each t In x.Elements("Table")
                Dim tab As New Table With {.Name = attr(t, "Name")}
                For Each f In t.Elements("Field")
                    tab.Fields.Add(New DatabaseFieldDefinition With {.Name = attr(f, "Name"), .TableName = tab.Name})
                Next
                doc.Database.Tables.Add(tab)
            Next
            For Each l In x.Elements("Link")
                Dim link As New TableLink
                link.SourceFields.Add(feld(attr(l, "Source")))
                link.DestinationFields.Add(feld(attr(l, "Destination")))
                doc.Database.Links.Add(link)
            Next
            For Each p In x.Elements("Parameter")
                Dim pf As New ParameterField With {.Name = attr(p, "Name")}
                If attr(p, "Type") <> "" Then pf.ParameterValueType = CType([Enum].Parse(GetType(ParameterValueKind), attr(p, "Type")), ParameterValueKind)
                doc.DataDefinition.ParameterFields.Add(pf)
            Next
            For Each f In x.Elements("Formula")
                doc.DataDefinition.FormulaFields.Add(New FormulaFieldDefinition With {.Name = attr(f, "Name"), .Text = f.Value})
            Next
            For Each s In x.Elements("Sort")
                Dim sf As New SortField With {.Field = feld(attr(s, "Field"))}
                If attr(s, "Direction") <> "" Then sf.SortDirection = CType([Enum].Parse(GetType(SortDirection), attr(s, "Direction")), SortDirection)
                doc.DataDefinition.SortFields.Add(sf)
            Next
            For Each s In x.Elements("Section")
                Dim sec As New Section With {.Name = attr(s, "Name"), .TableName = attr(s, "Table"), .Suppress = attr(s, "Suppress") = "true"}
                For Each o In s.Elements
                    Select Case o.Name.LocalName
                        Case "Text"
                            sec.ReportObjects.Add(New TextObject With {.Name = attr(o, "Name"), .Text = o.Value})
                        Case "Field"
                            sec.ReportObjects.Add(New FieldObject With {.Name = attr(o, "Name"), .DataSource = feld(attr(o, "Source"), doc)})
                    End Select
                Next
                doc.ReportDefinition.Sections.Add(sec)
            Next
            For Each s In x.Elements("Subreport")
                Dim unterbericht As New ReportDocument With {.Name = attr(s, "Name")}
                lesen(unterbericht, s)
                doc.Subreports.Add(unterbericht)
            Next
        End Sub

        Private Function attr(x As XElement, name As String) As String
            Return "" & CStr(x.Attribute(name))
        End Function

        ''' <summary>
        ''' Das Feld zu "{Tabelle.Feld}", "{@Formel}" oder "{?Parameter}".
        ''' </summary>
        Friend Function feld(formulaName As String, Optional doc As ReportDocument = Nothing) As FieldDefinition
            Dim n As String = formulaName.Trim.TrimStart("{"c).TrimEnd("}"c)
            If n.StartsWith("@") AndAlso doc IsNot Nothing AndAlso doc.DataDefinition.FormulaFields(n.Substring(1)) IsNot Nothing Then
                Return doc.DataDefinition.FormulaFields(n.Substring(1))
            End If
            Dim i As Integer = n.IndexOf("."c)
            If i < 0 Then Return New DatabaseFieldDefinition With {.Name = n}
            Return New DatabaseFieldDefinition With {.TableName = n.Substring(0, i), .Name = n.Substring(i + 1)}
        End Function

    End Module

End Namespace
