' Defines an abstract import/export schema whose subclasses supply per-record hooks for export and
' import, plus a helper that builds field descriptors from the FldInfo metadata table. A subclass
' constructor names the schema and fills Felder by passing "Table.Field" strings to
' getFieldByName. That helper queries FldInfo for a non-excluded row matching both parts and wraps
' the first match. Any other outcome yields a default ImpExpFeld. The TORLALIN subclass lists nine
' fields and returns records unchanged in both directions.
Imports HPRDB

Public MustInherit Class CustomSchema
    Inherits ImpExpSchema
    Public MustOverride Function ModifyDataToExport(data As Dictionary(Of String, String), conn As clsConn) As Dictionary(Of String, String)
    Public MustOverride Function ModifyDataToImport(data As Dictionary(Of String, String), conn As clsConn) As Dictionary(Of String, String)
    ''' <summary>
    ''' Splits on every dot, so "Person.PersNr" gives table Person and field PersNr, and a name
    ''' without a dot skips the query. Quotes are doubled before being spliced into the SQL. Only
    ''' the lowest lfdnr row is used, since the loop returns on its first pass. The descriptor takes
    ''' its first argument from FldDescription and keeps the full dotted string as its second.
    ''' </summary>
    Protected Function getFieldByName(fieldName As String) As ImpExpFeld
        Try
            Dim parts As String() = fieldName.Split("."c)
            If parts.Length > 1 Then
                Dim ds As New clsMultiDS("SELECT * FROM FldInfo WHERE FldExcluded=0 AND FldName='" & parts(1).Replace("'", "''") & "' and TableName='" & parts(0).Replace("'", "''") & "' ORDER BY lfdnr",
                                     "FldInfo", hpr5Conn)
                For Each r As DataRow In ds.DataTable("FldInfo").Rows
                    Dim fld_name As String = "" & r("FldDescription").ToString.Trim
                    Dim table As String = "" & r("TableName").ToString.Trim
                    Dim datatype As String = "" & r("DatenTyp").ToString.Trim
                    Dim nr As Integer = CInt(r("lfdnr").ToString.Trim)
                    Return New ImpExpFeld(fld_name, fieldName, table, datatype, nr)
                Next
            End If
        Catch ex As Exception
            ' The error is shown in a message box and then falls through to the default
            ' descriptor, so a failed lookup still adds an entry to Felder.
            MsgBox(ex.Message)
        End Try
        Return New ImpExpFeld
    End Function
End Class

Public Class TORLALINBestandSchema
    Inherits CustomSchema

    Sub New()
        Name = "TORLALIN Bestand"
        ' Fields are appended in this order. The export groups them by table in first-seen order.
        Felder.Add(getFieldByName("Person.PersNr"))
        Felder.Add(getFieldByName("Mandant.Mitglied"))
        Felder.Add(getFieldByName("Person.Name"))
        Felder.Add(getFieldByName("Person.Geschlecht"))
        Felder.Add(getFieldByName("Person.GebDat"))
        Felder.Add(getFieldByName("Person.DatumErstZugang"))
        Felder.Add(getFieldByName("Person.DatumAnrBeginn"))
        Felder.Add(getFieldByName("Person.DatumZusage"))
        Felder.Add(getFieldByName("Person.DatumAbgang"))
    End Sub

    ''' <summary>
    ''' Pass-through hooks: records leave and arrive unmodified.
    ''' </summary>
    Public Overrides Function ModifyDataToExport(data As Dictionary(Of String, String), conn As clsConn) As Dictionary(Of String, String)
        Return data
    End Function

    Public Overrides Function ModifyDataToImport(data As Dictionary(Of String, String), conn As clsConn) As Dictionary(Of String, String)
        Return data
    End Function
End Class
