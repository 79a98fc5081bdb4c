' Lets the user map the header columns of an import file onto known import fields and store each
' mapping under a name in table schema_conv. The constructor records the file path and separator,
' and Load validates the file and reads its header: the first text line, the line after a
' [metadata] line, or the column names of an Excel sheet. Load then lists one grid row per field
' and pre-ticks rows whose Spalte value matches a header entry. reset reloads the stored names
' after every save or delete, and picking a name copies its pairs back into the grid.
Imports System.Data.OleDb

Public Class frmImpExpKonvEditor

    Private path As String
    Private separator As String

    Private header As String()
    Private fields As List(Of ImpExpFeld)

    Public Sub New(path As String, separator As String)

        Me.InitializeComponent()

        Me.path = path
        ' The literal token <TAB> becomes a real tab character, and any other text is kept as
        ' given; an empty separator is rejected later by validateFields.
        If (separator = "<TAB>") Then
            Me.separator = vbTab
        Else
            Me.separator = separator
        End If
    End Sub

    Private Sub frmImpExpKonvEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Validation has to run first, because it fills header, which the combo column below
        ' depends on.
        If Not Me.validateFields() Then
            Me.Close()
            Return
        End If

        Me.fields = ImportExport.loadFields()

        Me.grdKonvEditor.Rows.Clear()

        Dim column = Me.grdKonvEditor.Columns(Me.colKonvEditorImport.Index)
        ' The header names become the choices of every cell in the import column, and rows added
        ' afterwards take these items.
        CType(column, DataGridViewComboBoxColumn).Items.AddRange(header)

        For Each fld As ImpExpFeld In Me.fields
            ' The six values follow the grid's column order, and the import cell starts as an
            ' empty string.
            grdKonvEditor.Rows.Add(fld.Nummer, False, fld.Tabelle, fld.Name, fld.Label, "")
        Next

        ' Pre-selection compares lower-cased, trimmed text, so a header entry "Name " matches a
        ' Spalte value "name". The first match wins and stores the header text exactly as it was
        ' read.
        For Each row As DataGridViewRow In Me.grdKonvEditor.Rows
            For Each cmb As String In CType(row.Cells(Me.colKonvEditorImport.Index), DataGridViewComboBoxCell).Items
                If (cmb.ToLower().Trim() = row.Cells(Me.colKonvEditorSpalte.Index).Value.ToString().ToLower().Trim()) Then
                    row.Cells(Me.colKonvEditorImport.Index).Value = cmb
                    row.Cells(Me.colKonvEditorSelected.Index).Value = True
                    Exit For
                End If
            Next
        Next

        ' Fills the names combo with the conversions already stored.
        Me.reset()
    End Sub

    Private Sub grdKonvEditor_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grdKonvEditor.DataError
        ' Shows grid value errors as a plain message box.
        MsgBox(e.Exception.Message)
    End Sub

    Private Sub cmdKonvEditorDelete_Click(sender As Object, e As EventArgs) Handles cmdKonvEditorDelete.Click
        If (Me.cmbKonvEditorNames.Text = "") Then
            MsgBox("Name existiert nicht!")
        Else
            Me.deleteConversion(Me.cmbKonvEditorNames.Text)
            MsgBox("Datensatz erfolgreich gelöscht!")
        End If

        ' Runs whether or not the action happened, so the name box is always emptied and its list
        ' reloaded from the database.
        Me.reset()
    End Sub

    Private Sub cmdKonvEditorSave_Click(sender As Object, e As EventArgs) Handles cmdKonvEditorSave.Click
        If (Me.cmbKonvEditorNames.Text = "") Then
            MsgBox("Name existiert nicht!")
        Else
            Me.saveConversion(Me.cmbKonvEditorNames.Text)
            MsgBox("Datensatz erfolgreich hinzugefügt!")
        End If

        Me.reset()
    End Sub

    Private Sub reset()
        Me.cmbKonvEditorNames.Text = ""
        Me.cmbKonvEditorNames.Items.Clear()

        ' The combo holds Conversion objects, and their ToString supplies the displayed name.
        For Each conv As Conversion In getConversions().Values
            Me.cmbKonvEditorNames.Items.Add(conv)
        Next
    End Sub


    Private Function validateFields() As Boolean

        If Not My.Computer.FileSystem.FileExists(Me.path) Then
            MsgBox("Datei existiert nicht!")
            Return False
        End If

        If (Me.separator = "") Then
            MsgBox("Separator ist leer!")
            Return False
        End If

        Me.header = readHeader()

        ' At least two names are required, so a header line that does not contain the separator
        ' yields one entry and is rejected.
        If Me.header Is Nothing OrElse Me.header.Length <= 1 Then
            MsgBox("Header ist Fehlerhaft!")
            Return False
        End If

        Return True
    End Function

    Private Function readHeader() As String()
        Try
            ' The extension test is case-sensitive, so a file ending in ".XLS" is read as text.
            If Me.path.EndsWith(".xls") Or Me.path.EndsWith(".xlsx") Then
                Dim ds As DataSet = Nothing
                Try
                    ' excelToDT returns Nothing instead of throwing, so the explicit throw is what
                    ' leads to the prompt for another sheet name.
                    ds = Me.excelToDT(Me.path.Trim(), "Tabelle1")
                    If ds Is Nothing Then Throw New InvalidOperationException("Tabelle1")
                Catch e As Exception
                    Dim eingabe As String
                    eingabe = InputBox("Tabelle mit Name 'Tabelle1' nicht gefunden. Bitte geben Sie einen anderen Tabellen-Namen ein.")
                    ' If this second attempt also yields Nothing, ds.Tables throws, and the outer
                    ' Catch returns Nothing, which validateFields reports as a faulty header.
                    ds = Me.excelToDT(Me.path.Trim(), eingabe)
                End Try

                Dim s(ds.Tables(0).Columns.Count - 1) As String
                Dim i As Integer = 0
                For Each col As DataColumn In ds.Tables(0).Columns
                    s(i) = col.ColumnName
                    i = i + 1
                Next
                Return s
            Else
                Using sr As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(Me.path)
                Dim header As String = sr.ReadLine()
                ' Example: a first line "[Metadata]" followed by "A;B;C" with separator ";" gives
                ' the header A, B, C.
                If (header.ToLower.Trim.Contains("[metadata]")) Then
                    Dim sheader As String = sr.ReadLine()
                    Dim s As String() = sheader.Split(Me.separator)
                    sr.Close()
                    Return s
                End If

                Dim s1 As String() = header.Split(Me.separator)
                sr.Close()
                Return s1
                End Using
            End If
        Catch ex As Exception
            ' Every read failure, including an empty file, ends here as Nothing.
            Return Nothing
        End Try
    End Function


    Private Function excelToDT(path As String, table As String) As DataSet
        Try
            Dim conexion As OleDbConnection = Me.connect(path)
            ' Selects the whole sheet; the trailing $ and the brackets make the name refer to a
            ' worksheet.
            Dim adaptador As New OleDbDataAdapter("select * FROM [" & table & "$]", conexion)
            Dim ds As New DataSet
            ' Fill opens the closed connection itself, and any failure falls through to the empty
            ' Catch, which returns Nothing.
            adaptador.Fill(ds)
            conexion.Close()
            Return ds
        Catch ex As Exception

        End Try

        Return Nothing
    End Function

    Private Function connect(path As String) As OleDbConnection
        Try
            ' Names ending in "xls" get the Excel 8.0 properties; everything else, such as xlsx,
            ' gets Excel 12.0 with the same Jet provider.
            If (path.Trim.EndsWith("xls")) Then
                Return New OleDbConnection(String.Format("provider=Microsoft.Jet.OLEDB.4.0;Data Source='{0}';Extended Properties=Excel 8.0;IMEX=0;", path))
            End If

            Return New OleDbConnection(String.Format("provider=Microsoft.Jet.OLEDB.4.0;Data Source='{0}';Extended Properties=Excel 12.0;IMEX=0;", path))
        Catch ex As Exception

        End Try

        Return Nothing

    End Function

    Public Sub saveConversion(name As String)
        ' Saving replaces the whole mapping: every stored row with this name is deleted first,
        ' then one row is inserted per ticked grid row. Quotes are doubled so the name fits inside
        ' the SQL literal.
        Dim a = GlobalVars.hpr5Conn.CallSQL("DELETE FROM schema_conv WHERE name='" & Replace(name, "'", "''") & "'", False, False)

        For Each row As DataGridViewRow In Me.grdKonvEditor.Rows
            ' The ID cell holds the field number, which is stored as nummer.
            Dim selected As Boolean = row.Cells(Me.colKonvEditorSelected.Index).Value
            Dim id As Integer = row.Cells(Me.colKonvEditorID.Index).Value
            Dim import As String = row.Cells(Me.colKonvEditorImport.Index).Value

            If (selected) Then
                a = GlobalVars.hpr5Conn.CallSQL("INSERT INTO schema_conv(name, nummer, import_field) VALUES('" & Replace(name, "'", "''") & "', " & id & ", '" & Replace(import, "'", "''") & "')", False, False)
            End If
        Next
    End Sub

    Public Sub deleteConversion(name As String)
        GlobalVars.hpr5Conn.CallSQL("DELETE FROM schema_conv WHERE name='" & Replace(name, "'", "''") & "'", False, False)
    End Sub

    ''' <summary>
    ''' Groups all table rows by name into one Conversion each. Later rows repeating a nummer
    ''' already seen for that name are ignored, so rows (A,3,"Nr"), (A,3,"X"), (B,5,"Y") give A
    ''' {3:"Nr"} and B {5:"Y"}.
    ''' </summary>
    Public Shared Function getConversions() As Dictionary(Of String, Conversion)
        Dim convs = New Dictionary(Of String, Conversion)
        Dim mds As New clsMultiDS("SELECT * FROM schema_conv", "schema_conv", GlobalVars.hpr5Conn, False, Nothing, False)
        For Each dr As DataRow In mds.DataTable("schema_conv").Rows
            If (convs.ContainsKey(dr("name").ToString())) Then
                If (Not convs(dr("name").ToString()).fields.ContainsKey(dr("nummer").ToString())) Then
                    convs(dr("name").ToString()).fields.Add(dr("nummer").ToString(), dr("import_field").ToString())
                End If
            Else
                Dim conv As New Conversion
                conv.name = dr("name").ToString()
                Dim dict As New Dictionary(Of Integer, String)
                dict.Add(dr("nummer").ToString(), dr("import_field").ToString())
                conv.fields = dict
                convs.Add(conv.name, conv)
            End If
        Next

        Return convs
    End Function

    ''' <summary>
    ''' Creates schema_conv with Access or SQL Server syntax depending on the server type. Any
    ''' error, for example when the table already exists, is swallowed.
    ''' </summary>
    Public Shared Sub initDatabase(ByVal conn As clsConn)
        Try
            If (conn.server = HPRDB.serverTyp.ACCESS) Then
                Dim accessStr As String = "CREATE TABLE schema_conv([ID] AUTOINCREMENT CONSTRAINT PK_history PRIMARY KEY,[name] TEXT,[nummer] INTEGER NOT NULL,[import_field] TEXT)"
                conn.CallSQL(accessStr, False, False)

            Else
                Dim accessStr As String = "CREATE TABLE [dbo].[schema_conv]([ID] BIGINT IDENTITY(1,1) PRIMARY KEY,[name] TEXT,[nummer] BIGINT NOT NULL,[import_field] TEXT)"
                Dim result = conn.CallSQL(accessStr, False, False)
            End If
        Catch e As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' One named mapping from field number to the import column name; ToString returns the name so
    ''' the combo can display it.
    ''' </summary>
    Class Conversion
        Public Property name As String

        Public Property fields As Dictionary(Of Integer, String)
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class

    Private Sub cmbKonvEditorNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbKonvEditorNames.SelectedIndexChanged
        If (Me.cmbKonvEditorNames.Text = "") Then Return

        Dim selection As Conversion = CType(Me.cmbKonvEditorNames.SelectedItem, Conversion)

        ' All rows are cleared first, so no pairs from the previous selection remain.
        For Each row As DataGridViewRow In Me.grdKonvEditor.Rows
            row.Cells(Me.colKonvEditorSelected.Index).Value = False
            row.Cells(Me.colKonvEditorImport.Index).Value = ""
        Next

        If selection IsNot Nothing Then
            ' For each stored field number, finds the first row whose ID text equals it, ticks
            ' that row and sets its import column.
            For Each id As Integer In selection.fields.Keys
                For Each row As DataGridViewRow In Me.grdKonvEditor.Rows
                    If row.Cells(Me.colKonvEditorID.Index).Value.ToString().Equals(id.ToString()) Then
                        row.Cells(Me.colKonvEditorSelected.Index).Value = True
                        row.Cells(Me.colKonvEditorImport.Index).Value = selection.fields(id)
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

End Class
