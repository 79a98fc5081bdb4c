' Collects the table-qualified field names a report document uses, and keeps a per-user favourites
' list of reports. The field collectors each take a running comma-terminated list and a table
' name, append every "table.field" they find that is not already listed, and return the extended
' list, so they can be chained over one shared string. Two fixed lists add field names that are
' not read from the report. Favourites are stored in My.Settings.crxFavoriten as comma-separated
' "(category;report)" entries. The dontChange flag lets getFavoriten set chkFavorisiert without
' its handler adding or removing an entry.
Partial Public Class frmCrystalReportsViewer
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Field objects contribute their FormulaName with the braces stripped, e.g. "{PERSON.NAME}"
    ''' becomes "PERSON.NAME". Text objects contribute every braced name inside their text.
    ''' </summary>
    Private Function getreportField(sql As String, reportDocument As Object, tableName As String) As String
        Dim value As String
        Dim splitFields() As String

        For Each ReportObject In reportDocument.ReportDefinition.ReportObjects
            If ReportObject.Kind = 1 Then
                value = ReportObject.DataSource.FormulaName
                value = value.Replace("{", "")
                value = value.Replace("}", "")
                If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                    ' The search is a case-insensitive substring test on value plus comma, so a
                    ' name already present in any case is not added again.
                    If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                        sql = sql & value & ","
                    End If
                End If
            ElseIf ReportObject.Kind = 2 Then

                'manche Variablen, wie z.B. ORTVON werden hier von den retten "{" aufgesplittet
                'so wird verhinderrt, dass bei "{ORTVON.BEZEW}=' '" das "BEZEW}=' '"
                splitFields = ReportObject.Text.Split("{")
                ' Piece 0 is the text before the first brace, so a result of one piece means the
                ' text has no field reference.
                If splitFields.Length > 1 Then
                    For i As Integer = 0 To splitFields.Length - 1
                        value = splitFields(i)
                        If value.IndexOf("}") > -1 Then
                            ' "{ORTVON.BEZEW}=' '" splits into "" and "ORTVON.BEZEW}=' '", and
                            ' this cut leaves "ORTVON.BEZEW".
                            value = value.Substring(0, value.IndexOf("}")) 'der Teil ab "}" raus
                            If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                                If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                                    sql = sql & value & ","
                                End If
                            End If
                        End If
                    Next
                End If

            End If
        Next
        Return sql

    End Function

    ''' <summary>
    ''' Adds the source fields of every database link, so the columns used to join tables are kept
    ''' in the list.
    ''' </summary>
    Private Function getLinkFields(sql As String, reportDocument As Object, tableName As String) As String

        Dim value As String

        For Each reportTable In reportDocument.Database.Links
            For Each field In reportTable.SourceFields
                value = field.FormulaName.Replace("{", "")
                value = value.Replace("}", "")
                If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                    If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                        sql = sql & value & ","
                    End If
                End If
            Next
        Next

        Return sql

    End Function

    ''' <summary>
    ''' Adds the fields the report sorts on, using the same brace stripping and duplicate test as
    ''' the other collectors.
    ''' </summary>
    Private Function getSortFields(sql As String, reportDocument As Object, tableName As String) As String

        Dim value As String

        For Each sf In reportDocument.DataDefinition.SortFields
            value = sf.Field.FormulaName.Replace("{", "")
            value = value.Replace("}", "")
            If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & value & ","
                End If
            End If
        Next

        Return sql

    End Function

    Private Function getLinkParameterFields(sql As String, reportDocument As Object, tableName As String) As String
        Dim value As String
        For Each sf In reportDocument.ParameterFields
            ' Replace removes every "Pm-" in the name, so a parameter named "Pm-PERSON.ID" is
            ' matched as "PERSON.ID".
            value = sf.Name.Replace("Pm-", "")
            If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & value & ","
                End If
            End If
        Next
        Return sql

    End Function

    ''' <summary>
    ''' Scans each formula's text for braced names. A piece is cut at its first "}" only after it
    ''' passes the table prefix test.
    ''' </summary>
    Private Function getFormulaFields(sql As String, reportDocument As Object, tableName As String) As String
        Dim value As String
        Dim splitFields() As String

        For Each formula In reportDocument.DataDefinition.FormulaFields

            If formula.Text IsNot Nothing Then
                splitFields = formula.Text.Split("{")
                For i As Integer = 0 To splitFields.Length - 1
                    value = splitFields(i)
                    ' Only pieces that begin with the table name are kept; text after the closing
                    ' brace, such as operators, is dropped by the cut below.
                    If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                        value = value.Substring(0, value.IndexOf("}")) 'der Teil ab "}" raus
                        If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                            sql = sql & value & ","
                        End If
                    End If
                Next
            End If

        Next

        Return sql

    End Function

    ''' <summary>
    ''' Returns "RgfGehaltErrechnen,AbgangAusBV,id,mid," regardless of any report or table, in the
    ''' same comma-terminated form as the collectors.
    ''' </summary>
    Private Function getPErsonFields() As String
        Dim value As String
        value = "" 'Werden in maschinistengroupheadersection gesetzt, nicht in Database.Tables
        value = value & "RgfGehaltErrechnen" & "," 'Für personenliste/reportname REPORTVer_PersonenGehalt
        value = value & "AbgangAusBV" & ","
        value = value & "id" & ","
        value = value & "mid" & ","
        Return value
    End Function
    ''' <summary>
    ''' A fixed list in the same comma-terminated form. No prefix or duplicate check is applied
    ''' here.
    ''' </summary>
    Private Function getPErsDynFields() As String

        Dim value As String
        value = "" 'Werden in maschinistengroupheadersection gesetzt, nicht in Database.Tables
        value = value & "ArJN" & ","
        value = value & "IRJn" & ","
        value = value & "ARHJN" & ","
        value = value & "IRHJN" & ","
        value = value & "STGJN" & ","
        value = value & "HRJN" & ","
        value = value & "ARANWDYNART" & ","
        value = value & "ARhANWDYNART" & ","
        value = value & "IRANWDYNART" & ","
        value = value & "IRhANWDYNART" & ","
        value = value & "HRANWDYNART" & ","
        value = value & "STGANWDYNART" & ","

        value = value & "ARRenDynProz" & "," 'Für personenliste/reportname REPORTVer_STGHochrechung
        value = value & "ARhRenDynProz" & "," 'Für personenliste/reportname REPORTVer_STGHochrechnung
        value = value & "IRSTGJN" & ","
        value = value & "ARSTGJN" & ","
        value = value & "Persid" & ","  'Für personenliste/reportname REPORTVer_STGHochrechnung

        Return value
    End Function

    ''' <summary>
    ''' Reads two selection formulas in turn and applies the same split, prefix test and cut to
    ''' each.
    ''' </summary>
    Private Function getReocordSelectionFields(sql As String, reportDocument As Object, tableName As String) As String
        Dim value As String = reportDocument.DataDefinition.RecordSelectionFormula
        Dim splitFields() As String
        Dim l As Integer
        splitFields = value.Split(New Char() {"{"c})
        For l = 0 To splitFields.Length - 1
            value = splitFields(l)
            If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                value = value.Substring(0, value.IndexOf("}")) 'der Teil ab "}" raus
                If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & value & ","
                End If
            End If
        Next

        ' Because of the shared duplicate test, a field named in both formulas appears only once.
        value = reportDocument.RecordSelectionFormula
        splitFields = value.Split(New Char() {"{"c})
        For l = 0 To splitFields.Length - 1
            value = splitFields(l)
            If value.StartsWith(tableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                value = value.Substring(0, value.IndexOf("}")) 'der Teil ab "}" raus
                If sql.IndexOf(value & ",", StringComparison.CurrentCultureIgnoreCase) = -1 Then
                    sql = sql & value & ","
                End If
            End If
        Next

        Return sql
    End Function


    ''' <summary>
    ''' Stores the current category and report as "(category;report)" when checked and removes that
    ''' entry when unchecked. Nothing is stored if either combo box is empty.
    ''' </summary>
    Private Sub chkFavorisiert_CheckedChanged(sender As Object, e As EventArgs) Handles chkFavorisiert.CheckedChanged
        Dim favName As String

        ' The flag is consumed by exactly one event, so the next change made by the user is
        ' handled normally.
        If dontChange Then
            dontChange = False
            Exit Sub
        End If

        If Not cmbKategorie.Text = "" And Not cmbReports.Text = "" Then
            favName = "(" & cmbKategorie.Text & ";" & cmbReports.Text & ")"
            If chkFavorisiert.Checked Then
                ' The parentheses make each entry distinct, so this substring test does not match
                ' one name inside a longer one.
                If Not My.Settings.crxFavoriten.Contains(favName) Then
                    If My.Settings.crxFavoriten = "" Then
                        My.Settings.crxFavoriten = favName
                    Else
                        My.Settings.crxFavoriten &= "," & favName
                    End If
                End If
            Else
                ' Removal depends on position. "(A;X)" alone leaves "". "(A;X),(B;Y)" becomes
                ' "(B;Y)" by dropping the entry and its comma. Any later entry is removed together
                ' with the comma before it.
                If My.Settings.crxFavoriten.Trim = favName Then
                    My.Settings.crxFavoriten = ""
                ElseIf My.Settings.crxFavoriten.StartsWith(favName & ",") Then
                    My.Settings.crxFavoriten = My.Settings.crxFavoriten.Substring(favName.Length + 1)
                Else
                    My.Settings.crxFavoriten = My.Settings.crxFavoriten.Replace("," & favName, "")
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds cmbFavorisiert from the stored favourites of the current category and checks
    ''' chkFavorisiert when the current report is among them.
    ''' </summary>
    Private Sub getFavoriten()
        Dim favies As String()
        Dim reportName As String
        Dim kategorie As String

        cmbFavorisiert.Items.Clear()
        cmbFavorisiert.Items.Add("")
        cmbFavorisiert.Text = ""
        ' Unchecking raises CheckedChanged only if the box was checked. The flag is set exactly in
        ' that case, so the handler exits instead of deleting the favourite.
        dontChange = chkFavorisiert.Checked
        chkFavorisiert.Checked = False

        favies = My.Settings.crxFavoriten.Split(","c)
        If favies IsNot Nothing Then
            For Each favoriten In favies
                If Not favoriten = "" Then
                    ' "(Personal;Liste)" becomes "Personal;Liste". reportName then holds the part
                    ' before the semicolon, which the handler takes from cmbKategorie, and
                    ' kategorie holds the report part.
                    favoriten = favoriten.Replace("(", "").Replace(")", "")

                    reportName = favoriten.Split(";"c)(0)
                    kategorie = favoriten.Split(";"c)(1)

                    ' Only entries of the selected category are listed, and they are listed by
                    ' their report part.
                    If cmbKategorie.Text.Trim = reportName Then
                        cmbFavorisiert.Items.Add(kategorie)

                        If cmbReports.Text.Trim = kategorie Then
                            dontChange = True
                            chkFavorisiert.Checked = True
                            cmbFavorisiert.Text = kategorie
                        End If

                    End If

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' The blank first item added by getFavoriten leaves cmbReports unchanged.
    ''' </summary>
    Private Sub cmbFavorisiert_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFavorisiert.SelectedIndexChanged
        If Not cmbFavorisiert.Text = "" Then
            cmbReports.Text = cmbFavorisiert.Text
        End If

    End Sub

    ''' <summary>
    ''' Exports the report currently shown in rptViewer to a PDF file chosen by the user, with the
    ''' desktop as the start folder.
    ''' </summary>
    Private Sub cmdDirektInPDF_Click(sender As Object, e As EventArgs) Handles cmdDirektInPDF.Click
        Dim SaveFile As New SaveFileDialog

        SaveFile.Filter = "PDF-Dokument|*.pdf"
        SaveFile.Title = "Speichern Sie das Dokument."
        SaveFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop
        SaveFile.ShowDialog()

        ' The dialog result is not read. An empty file name is taken as cancel.
        If SaveFile.FileName <> "" Then
            With rptViewer.ReportSource
                ' The export format is passed as the PortableDocFormat member of the Crystal
                ' ExportFormatType enumeration, looked up by its type name and member name.
                .ExportToDisk(crlb.getEnumValue("CrystalDecisions.Shared.ExportFormatType", "PortableDocFormat"), SaveFile.FileName)
                ' The report source stays open for the viewer; clearMe closes and disposes it.
            End With

        End If

    End Sub


End Class
