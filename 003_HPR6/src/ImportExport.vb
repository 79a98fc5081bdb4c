Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Linq.Expressions


Module ImportExport

    Private keys As List(Of String)
    ''' <summary>
    ''' Cache shared by the import methods. getData creates it with Mandant and Person,
    ''' loadForeignKeys adds whole foreign tables by name, and loadOrSaveMandant, loadOrSavePerson
    ''' and loadOrSaveForeignTables filter, edit and write it back. Several other methods declare a
    ''' local variable of the same name that hides this field, so their data sets never touch the
    ''' cache.
    ''' </summary>
    Private mds As clsMultiDS = Nothing
    ''' <summary>
    ''' Next ID handed to a newly created Person row by loadOrSavePerson; -1 means not yet seeded.
    ''' getData sets it to MAX(ID)+1 and each new person increments it, so new person IDs come from
    ''' this counter and not from the database.
    ''' </summary>
    Private personId As Int64 = -1
    Private foreignLoaded As Boolean = False

    ''' <summary>
    ''' Returns one ImpExpFeld per FldInfo row that is not excluded, in lfdnr order. The local mds
    ''' hides the module cache, so this read leaves the import cache alone.
    ''' </summary>
    Public Function loadFields() As List(Of ImpExpFeld)
        Dim result As New List(Of ImpExpFeld)

        Dim mds As clsMultiDS = New clsMultiDS("SELECT * FROM FldInfo WHERE FldExcluded=0 ORDER BY lfdnr", "FldInfo", hpr5Conn)

        For Each row As DataRow In mds.DataTable("FldInfo").Rows
            ' Prefixing "" and trimming keeps every value a string; a DBNull column reads as an
            ' empty string through ToString.
            Dim description As String = "" & row("FldDescription").ToString().Trim()
            Dim name As String = "" & row("FldName").ToString().Trim()
            Dim tablename As String = "" & row("TableName").ToString().Trim()
            Dim datentyp As String = "" & row("DatenTyp").ToString().Trim()
            ' lfdnr goes from text to Integer by implicit conversion, so a value that is not a
            ' number, such as an empty one, throws here and aborts the whole list.
            Dim lfdnr As Integer = row("lfdnr").ToString().Trim()
            result.Add(New ImpExpFeld(description, name, tablename, datentyp, lfdnr))
        Next

        Return result
    End Function

    ''' <summary>
    ''' verbindet sich mit der Importdatei (.xls oder .xlsx)
    ''' </summary>
    ''' <param name="path">Pfad zur Datei</param>
    ''' <returns>Verbindung zur Excel-Datei</returns>
    Public Function connect(path As String) As OleDbConnection
        ' Only builds the connection; it is not opened here. The provider depends on how the
        ' trimmed path ends: a name ending in "xls" uses the Jet 4.0 provider with Excel 8.0.
        ' Anything else, including "data.xlsx" and an upper-case "DATA.XLS" (EndsWith compares
        ' case-sensitively), uses the ACE 12.0 provider with Excel 12.0. HDR=NO makes the first
        ' sheet row data rather than column names. Any exception, such as from a null path, yields
        ' Nothing, so callers must test the result.
        Try
            If path.Trim().EndsWith("xls") Then
                Return New OleDbConnection(String.Format("provider=Microsoft.Jet.OLEDB.4.0;Data Source='{0}';Extended Properties='Excel 8.0;HDR=NO;IMEX=0;'", path))
            Else
                Return New OleDbConnection(String.Format("provider=Microsoft.ACE.OLEDB.12.0;Data Source='{0}';Extended Properties='Excel 12.0;HDR=NO;IMEX=0;'", path))
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' wandelt eine IList in eine DataTable um. Siehe Quelle.
    ''' </summary>
    ''' <remarks>https://stackoverflow.com/a/564380</remarks>
    Public Function ToDataTable(Of T)(ByVal data As IList(Of T)) As DataTable
        ' Builds one column per public property of T as reported by TypeDescriptor. Nullable(Of X)
        ' is unwrapped to X because a DataColumn cannot have a nullable type, so an Integer?
        ' property becomes an Integer column.
        Dim properties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(T))
        Dim table As DataTable = New DataTable()

        For Each prop As PropertyDescriptor In properties
            table.Columns.Add(prop.Name, If(Nullable.GetUnderlyingType(prop.PropertyType), prop.PropertyType))
        Next

        ' Each item becomes one row in list order; an empty list gives a table that has the
        ' columns but no rows.
        For Each item As T In data
            Dim row As DataRow = table.NewRow()
            For Each prop As PropertyDescriptor In properties
                ' A property value of Nothing is stored as DBNull, the value a DataRow uses for a
                ' missing entry.
                row(prop.Name) = If(prop.GetValue(item), DBNull.Value)
            Next

            table.Rows.Add(row)
        Next

        Return table
    End Function

    ''' <summary>
    ''' liest alle Schemas aus und liefert sie als Liste zurück
    ''' </summary>
    ''' <returns>Liste mit allen Schemas</returns>
    Public Function getSchemas() As List(Of ImpExpSchema)
        ' Loads impExpSchema, schema_field and the complete FldInfo into one local data set and
        ' assembles each schema in memory by re-filtering two DataViews. Only these three queries
        ' reach the database, however many schemas are stored.
        Dim result As New List(Of ImpExpSchema)

        Dim mds As clsMultiDS = New clsMultiDS("SELECT * FROM impExpSchema", "impExpSchema", hpr5Conn)
        mds.Add("SELECT * FROM schema_field", "schema_field")
        mds.Add("SELECT * FROM FldInfo", "FldInfo")

        Dim schemaFields As DataView = mds.DataTable("schema_field").DefaultView
        Dim fldInfos As DataView = mds.DataTable("FldInfo").DefaultView

        For Each dataRowSchema As DataRow In mds.DataTable("impExpSchema").Rows
            Dim schema As New ImpExpSchema()
            schema.Name = dataRowSchema("name").ToString().Trim()
            ' The separator is not trimmed, unlike the other texts, so a whitespace separator such
            ' as a tab is kept.
            schema.Separator = dataRowSchema("separator").ToString()
            schema.Pfad = dataRowSchema("pfad").ToString().Trim()
            schema.Log = dataRowSchema("logDatei").ToString().Trim()
            schema.SQLAbfrage = dataRowSchema("sqlAbfrage").ToString().Trim()
            ' The flags are INTEGER columns on Access and BIT columns on the server, and either
            ' converts implicitly to the Boolean properties.
            schema.PersonenAnlegen = dataRowSchema("personenAnlegen")
            schema.LoeschLogik = dataRowSchema("loeschlogik").ToString().Trim()
            ' Versorgungsart and Personengruppe are stored as one semicolon-separated text, the
            ' form insertOrUpdateSchema writes. "Beamtenversorgung; Dynamik" splits into
            ' "Beamtenversorgung" and "Dynamik" after trimming. An empty text adds nothing, so the
            ' list stays empty instead of holding one empty entry.
            Dim s_versorgungsart As String = dataRowSchema("versorgungsart").ToString().Trim()
            If Not s_versorgungsart = "" Then
                For Each s_vorsorgungsart As String In s_versorgungsart.Split(";")
                    schema.Versorgungsart.Add(s_vorsorgungsart.Trim())
                Next
            End If
            Dim s_personengruppe As String = dataRowSchema("personengruppe").ToString().Trim()
            If Not s_personengruppe = "" Then
                For Each s_personengruppe2 As String In s_personengruppe.Split(";")
                    schema.Personengruppe.Add(s_personengruppe2.Trim())
                Next
            End If
            schema.Eingebaut = dataRowSchema("eingebaut")
            ' Setting RowFilter re-filters the same view for each schema, so only this schema's
            ' links are enumerated below.
            schemaFields.RowFilter = "schema=" & dataRowSchema("ID")
            For Each dataRowSchemaField As DataRowView In schemaFields
                ' Each link is resolved by FldInfo ID; a link whose field has no FldInfo row
                ' produces no ImpExpFeld and is dropped without notice.
                fldInfos.RowFilter = "ID=" & dataRowSchemaField("field")

                Dim defaultValue As String = "" & dataRowSchemaField("defaultValue")
                Dim feldWerteIgnorieren As Boolean = False
                ' The flag reads as "1"/"0" from the Access INTEGER column or "True"/"False" from
                ' the server BIT column, and the implicit Boolean conversion accepts both; NULL
                ' leaves it False.
                Dim v_feldWerteIgnorieren As String = "" & dataRowSchemaField("feldWerteIgnorieren")
                If Not v_feldWerteIgnorieren = "" Then
                    feldWerteIgnorieren = v_feldWerteIgnorieren
                End If

                For Each dataRowfldInfo As DataRowView In fldInfos
                    Dim feldDescription As String = "" & dataRowfldInfo("FldDescription")
                    Dim feldName As String = "" & dataRowfldInfo("FldName")
                    Dim tabellenName As String = "" & dataRowfldInfo("TableName")
                    Dim datenTyp As String = "" & dataRowfldInfo("DatenTyp")
                    ' As in loadFields, lfdnr passes through a string into Integer, so an empty
                    ' value throws here.
                    Dim lfdnr As Integer = "" & dataRowfldInfo("lfdnr")
                    Dim schemaField As New ImpExpFeld(feldDescription, feldName, tabellenName, datenTyp, lfdnr)
                    ' Default value and ignore flag belong to the schema_field link, not to
                    ' FldInfo, so the same field can carry different defaults in different
                    ' schemas.
                    schemaField.DefaultValue = defaultValue
                    schemaField.FeldWerteIgnorieren = feldWerteIgnorieren
                    schema.Felder.Add(schemaField)
                Next
            Next

            result.Add(schema)
        Next

        ' A default-constructed ImpExpSchema is appended after the stored ones, so the list always
        ' holds one more entry than impExpSchema has rows, and callers meet it like any other
        ' schema.
        result.Add(New ImpExpSchema())

        Return result
    End Function

    ''' <summary>
    ''' lädt das Schema mit dem gegebenen Namen
    ''' </summary>
    ''' <param name="name">namen des Schemas</param>
    ''' <returns>Schema</returns>
    Public Function getSchema(name As String) As ImpExpSchema
        ' Rebuilds the full schema list through getSchemas on every call and returns the first
        ' entry whose trimmed name equals the trimmed argument, or Nothing when none matches.
        Dim result As ImpExpSchema = Nothing

        For Each schema As ImpExpSchema In getSchemas()
            If schema.Name.Trim() = name.Trim() Then
                result = schema
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Passing False means a schema flagged Eingebaut is left untouched, so built-in schemas cannot
    ''' be changed through this entry point.
    ''' </summary>
    Public Sub insertOrUpdateSchema(schema As ImpExpSchema)
        insertOrUpdateSchema(schema, False)
    End Sub

    ''' <summary>
    ''' Fügt das Schema hinzu oder aktualisiert es, wenn es schon existiert. Die Felder werden
    ''' vorher bereinigt und dann als neue Felder hinzugefügt.
    ''' </summary>
    ''' <param name="schema">herzufügendes oder zu aktualisierendes Schema</param>
    Private Sub insertOrUpdateSchema(schema As ImpExpSchema, eingebautUeberschreiben As Boolean)
        ' With eingebautUeberschreiben False, a built-in schema returns before anything is read or
        ' written.
        If (Not eingebautUeberschreiben) And schema.Eingebaut Then
            Return
        End If

        Dim name As String = schema.Name.Trim()
        ' Single quotes in the name are doubled so the name stays one SQL string literal; Alt's is
        ' sent as 'Alt''s'.
        Dim mds As clsMultiDS = New clsMultiDS("SELECT * FROM impExpSchema WHERE name='" & name.Replace("'", "''") & "'", "impExpSchema", hpr5Conn)
        Dim id As Integer
        mds.Add("SELECT * FROM FldInfo", "FldInfo")

        Dim dataRowImpExportSchema As DataRow
        ' An existing schema is updated in place. Its schema_field links are deleted first, unless
        ' the stored row is built-in, because the field list is re-inserted from schema.Felder
        ' further down. A schema not yet stored gets a new row in the local table.
        If mds.DataTable("impExpSchema").Rows.Count() <> 0 Then
            dataRowImpExportSchema = mds.DataTable("impExpSchema").Rows(0)
            If Not dataRowImpExportSchema("eingebaut") Then
                hpr5Conn.CallSQL("DELETE FROM schema_field WHERE schema=" & dataRowImpExportSchema("ID"))
            End If
        Else
            dataRowImpExportSchema = mds.DataTable("impExpSchema").NewRow()
            mds.DataTable("impExpSchema").Rows.Add(dataRowImpExportSchema)
        End If

        dataRowImpExportSchema("name") = schema.Name.Trim()
        dataRowImpExportSchema("separator") = schema.Separator
        dataRowImpExportSchema("pfad") = schema.Pfad.Trim()
        dataRowImpExportSchema("logDatei") = schema.Log.Trim()
        dataRowImpExportSchema("sqlAbfrage") = schema.SQLAbfrage.Trim()
        dataRowImpExportSchema("personenAnlegen") = schema.PersonenAnlegen
        dataRowImpExportSchema("loeschlogik") = schema.LoeschLogik.Trim()

        ' The lists are joined with a trailing semicolon that is then removed. Entries "A" and "B"
        ' give "A;B;", appending ")" gives "A;B;)", and removing ";)" leaves "A;B". An empty list
        ' leaves the column unassigned, so an existing row keeps its previous value.
        Dim s_versorgungsart As String = ""
        For Each versorgungsart As String In schema.Versorgungsart
            s_versorgungsart += versorgungsart.Trim() & ";"
        Next
        If Not s_versorgungsart = "" Then
            dataRowImpExportSchema("versorgungsart") = String.Concat(s_versorgungsart, ")").Replace(";)", "")
        End If

        ' The same variable is reused to join Personengruppe in the same way.
        s_versorgungsart = ""
        For Each personengruppe As String In schema.Personengruppe
            s_versorgungsart += personengruppe.Trim() & ";"
        Next
        If Not s_versorgungsart = "" Then
            dataRowImpExportSchema("personengruppe") = String.Concat(s_versorgungsart, ")").Replace(";)", "")
        End If

        ' The built-in flag is read back from the database by name and not taken from
        ' schema.Eingebaut. A new schema is therefore stored as not built-in, and an existing one
        ' keeps its stored flag.
        dataRowImpExportSchema("eingebaut") = isEingebaut(schema.Name)

        ' After saving, the local table is dropped and the ID is re-read by name, because a newly
        ' inserted row receives its ID from the database's auto-increment column. If no row is
        ' found, no fields are written.
        mds.Update("impExpSchema")
        mds.DeleteTable("impExpSchema")

        mds.Add("SELECT ID FROM impExpSchema WHERE name='" & name.Replace("'", "''") & "'", "impExpSchema")
        If mds.DataTable("impExpSchema").Rows.Count() = 0 Then
            Return
        End If

        id = mds.DataTable("impExpSchema").Rows(0)("ID")

        ' Field links are only written for schemas that are not built-in; built-in schemas keep
        ' the links that addBuiltInSchema and updateBuiltInSchema created.
        If Not dataRowImpExportSchema("eingebaut") Then

            Dim fldInfos As DataView = mds.DataTable("FldInfo").DefaultView
            For Each schemaField As ImpExpFeld In schema.Felder
                ' Each field is matched to FldInfo by its running number Nummer, not by name, so a
                ' field whose number has no FldInfo row is skipped. The Count is used as a
                ' Boolean: any non-zero count is True.
                fldInfos.RowFilter = "lfdnr=" & schemaField.Nummer
                If fldInfos.Count() Then
                    Dim id_field As Integer = fldInfos(0)("id")
                    ' The ignore flag is written as 0 or 1, which both the INTEGER column on
                    ' Access and the BIT column on the server accept; the default value has its
                    ' quotes doubled like the name.
                    Dim feldWerteIgnorieren As Integer = 0
                    If schemaField.FeldWerteIgnorieren Then
                        feldWerteIgnorieren = 1
                    End If
                    Dim result As Object = hpr5Conn.CallSQL("INSERT INTO schema_field([schema], [field], [defaultValue], [feldWerteIgnorieren]) VALUES(" & id & ", " & id_field & ", '" & ("" & schemaField.DefaultValue).Replace("'", "''") & "', " & feldWerteIgnorieren & ")")
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' löscht das angegebene Schema
    ''' </summary>
    ''' <param name="schema">das Schema</param>
    Public Sub deleteSchema(schema As ImpExpSchema)
        ' Deletes the schema_field links before the schema row, since schema_field.schema
        ' references impExpSchema(id) in the tables updateDatabase creates. Unlike
        ' insertOrUpdateSchema, this method does not check the built-in flag. A name with no
        ' stored row deletes nothing.
        Dim mds As clsMultiDS = New clsMultiDS("SELECT ID FROM impExpSchema WHERE name='" & schema.Name.Trim().Replace("'", "''") & "'", "impExpSchema", hpr5Conn)
        If mds.DataTable("impExpSchema").Rows.Count() Then
            Dim id As Integer = mds.DataTable("impExpSchema").Rows(0)("ID")
            hpr5Conn.CallSQL("DELETE FROM schema_field WHERE [schema]=" & id)
            hpr5Conn.CallSQL("DELETE FROM impExpSchema WHERE ID=" & id)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when no schema with this exact name is stored, otherwise the stored eingebaut
    ''' value converted to Boolean; a Nothing name is treated as empty through the "" prefix.
    ''' </summary>
    Public Function isEingebaut(name As String) As Boolean

        Dim mds As clsMultiDS = New clsMultiDS("SELECT eingebaut FROM impExpSchema WHERE name='" & ("" & name).Replace("'", "''") & "'", "impExpSchema", hpr5Conn)
        Return If(mds.DataTable("impExpSchema").Rows.Count() = 0, False, mds.DataTable("impExpSchema").Rows(0)(0))
    End Function

    ''' <summary>
    ''' Applies the deletion rules that cover the whole database rather than one Mandant; an empty
    ''' LoeschLogik or "Nichts löschen" deletes nothing. On Access all persons, and optionally all
    ''' Mandants, are deleted outright. On the server only Mandants whose SQLBestand equals the
    ''' current sqlServer.SQLBestand are affected, so persons and Mandants of other SQLBestand
    ''' values survive.
    ''' </summary>
    Public Sub initLoeschlogik(schema As ImpExpSchema)
        If (Not schema.LoeschLogik = "") And (Not schema.LoeschLogik = "Nichts löschen") Then
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                If schema.LoeschLogik = "Alle Personen des gesamten Bestandes" Then
                    hpr5Conn.CallSQL("DELETE FROM Person")
                End If
                If schema.LoeschLogik = "Alle Personen und alle Mandanten" Then
                    hpr5Conn.CallSQL("DELETE FROM Person")
                    hpr5Conn.CallSQL("DELETE FROM Mandant")
                End If
            Else
                If schema.LoeschLogik = "Alle Personen des gesamten Bestandes" Then
                    ' With an empty Mitglied, getMandantId returns an Integer array of the
                    ' matching Mandant IDs; an empty array makes the loop do nothing.
                    Dim ids As Integer() = getMandantId("", sqlServer.SQLBestand)
                    For Each id As Integer In ids
                        hpr5Conn.CallSQL("DELETE FROM Person WHERE MID=" & id)
                    Next
                End If
                If schema.LoeschLogik = "Alle Personen und alle Mandanten" Then
                    ' Persons are deleted Mandant by Mandant before the Mandant rows themselves,
                    ' so no person row is left with the MID of a deleted Mandant.
                    Dim ids As Integer() = getMandantId("", sqlServer.SQLBestand)
                    For Each id As Integer In ids
                        hpr5Conn.CallSQL("DELETE FROM Person WHERE MID=" & id)
                    Next
                    hpr5Conn.CallSQL("DELETE FROM Mandant WHERE Mandant.SQLBestand=" & sqlServer.SQLBestand)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For "Alle Personen von importierten Mandanten", deletes every person of the Mandant with the
    ''' given Mitglied; any other LoeschLogik does nothing here. On the server the Mandant lookup is
    ''' also limited to the current SQLBestand.
    ''' </summary>
    Public Sub importLoeschlogik(schema As ImpExpSchema, mitglied As String)
        If schema.LoeschLogik = "Alle Personen von importierten Mandanten" Then
            Dim id_mandant = If(hpr5Conn.server = HPRDB.serverTyp.ACCESS, getMandantId(mitglied), getMandantId(mitglied, sqlServer.SQLBestand))
            hpr5Conn.CallSQL("DELETE FROM Person WHERE MID=" & id_mandant)
        End If
    End Sub

    ''' <summary>
    ''' Returns two different shapes through Object. An empty mitglied gives an Integer array of
    ''' Mandant IDs, filtered to one SQLBestand unless it is -1. A non-empty mitglied gives the
    ''' single value CallSQL returns for the ID lookup by trimmed Mitglied. Callers must know which
    ''' shape they asked for.
    ''' </summary>
    Private Function getMandantId(mitglied As String, Optional sqlBestand As Integer = -1) As Object
        If mitglied = "" Then
            Dim mds As clsMultiDS = New clsMultiDS("SELECT ID, SQLBestand FROM Mandant", "Mandant", hpr5Conn)
            Dim dv As DataView = mds.DataTable("Mandant").DefaultView
            If sqlBestand <> -1 Then
                dv.RowFilter = "SQLBestand=" & sqlBestand
            End If
            ' An array declared with upper bound Count-1 has exactly Count elements: three
            ' matching Mandants give result(2), and none gives result(-1), an empty array.
            Dim result(dv.Count() - 1) As Integer

            For i As Integer = 0 To dv.Count() - 1
                result(i) = dv(i)("ID")
            Next

            Return result
        Else
            If sqlBestand = -1 Then
                Return hpr5Conn.CallSQL("SELECT ID FROM Mandant WHERE Mitglied='" & mitglied.Trim().Replace("'", "''") & "'", True)
            Else
                Return hpr5Conn.CallSQL("SELECT ID FROM Mandant WHERE Mitglied='" & mitglied.Trim().Replace("'", "''") & "' AND SQLBestand=" & sqlBestand, True)
            End If
        End If
    End Function

    ''' <summary>
    ''' Must run before loadOrSaveMandant, loadOrSavePerson and loadOrSaveForeignTables, which read
    ''' and write the module cache. Without force, the cache and the counter are only loaded the
    ''' first time. With force both are reloaded, which also drops foreign tables that
    ''' loadForeignKeys added earlier.
    ''' </summary>
    Public Sub getData(force As Boolean)
        If mds Is Nothing Or force Then
            mds = New clsMultiDS("Select * FROM Mandant", "Mandant", hpr5Conn)
            mds.Add("SELECT * FROM Person", "Person")
        End If
        If personId = -1 Or force Then
            Dim result As Object = hpr5Conn.CallSQL("SELECT MAX(ID) FROM Person", True)
            ' MAX over an empty Person table returns DBNull, so numbering starts at 1; otherwise a
            ' maximum of 41 makes the next new person 42.
            personId = If(TypeOf result Is DBNull, 1, result + 1)
        End If
    End Sub

    ''' <summary>
    ''' Stores the current highest Person ID as lastid of the 'Person' row in sequences, creating
    ''' that row when it is missing, so the sequence reflects the IDs loadOrSavePerson assigned on
    ''' its own. Any error is swallowed, and with an empty Person table the DBNull maximum is
    ''' written as it is.
    ''' </summary>
    Public Sub updateSequence()
        Try
            Dim result As Object = hpr5Conn.CallSQL("SELECT MAX(ID) FROM Person", True)

            Dim mds_ As New clsMultiDS("Select * from sequences where tabelle='Person'", "sequences", hpr5Conn)
            Dim dt = mds_.DataTable("sequences")
            Dim row As DataRow

            If dt.Rows.Count() = 0 Then
                row = dt.NewRow
                row("tabelle") = "Person"
                row("lastid") = result
                dt.Rows.Add(row)
            Else
                dt.Rows(0)("lastid") = result
            End If

            mds_.Update("sequences")
        Catch ex As Exception
            'keines
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the Mandant of this input row in the cached Mandant table by trimmed Mitglied, on
    ''' the server also by the current SQLBestand, or adds a new row. It then writes the row's
    ''' Mandant fields, saves, and returns the Mandant's database ID. The cache must already have
    ''' been filled by getData.
    ''' </summary>
    Public Function loadOrSaveMandant(fields As ImpExpFeldCollection, row As Int32, schema As ImpExpSchema) As Int32
        Dim ddict As Dictionary(Of ImpExpFeld, String)
        Dim dataRow As DataRow
        Dim dv As DataView
        Dim mitglied As String = ""

        ddict = fields.getFields(row, "Mandant")
        mitglied = fields.getItem(row, "Mandant.Mitglied")
        dv = mds.DataTable("Mandant").DefaultView
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            dv.RowFilter = "Mitglied='" & mitglied.Trim().Replace("'", "''") & "'"
        Else
            dv.RowFilter = "Mitglied='" & mitglied.Trim().Replace("'", "''") & "' AND SQLBestand=" & sqlServer.SQLBestand
        End If
        If dv.Count <> 0 Then
            dataRow = dv(0).Row
        Else
            dataRow = mds.DataTable("Mandant").NewRow
            mds.DataTable("Mandant").Rows.Add(dataRow)
            ' A new Mandant gets the name "Mandant " & Mitglied, e.g. "Mandant 4711", when
            ' fields.has reports nothing for 2 or for Mandant.MandantName; an imported name can
            ' still replace it below.
            If Not fields.has(row, 2) Then
                dataRow("MandantName") = "Mandant " & mitglied
            ElseIf Not fields.has(row, "Mandant.MandantName") Then
                dataRow("MandantName") = "Mandant " & mitglied
            End If
        End If

        For Each key As ImpExpFeld In ddict.Keys
            ' MandantName is only overwritten by a non-blank cell, so a blank cell erases neither
            ' an existing name nor the generated one. Every other field is always written through
            ' setValue, which may substitute defaults for blank cells.
            If key.Name = "MandantName" Then
                If ("" & ddict(key)).Trim() <> "" Then
                    dataRow(key.Name) = setValue(mds.DataTable("Mandant"), key, fields, row, schema)
                End If
            Else
                dataRow(key.Name) = setValue(mds.DataTable("Mandant"), key, fields, row, schema)
            End If
        Next

        ' Save errors are swallowed; the ID is read back from the database either way.
        Try
            mds.Update("Mandant")
        Catch ex As Exception
            'keines
        End Try

        ' The ID is queried because a newly added row only receives its ID in the database;
        ' writing it into the cached row also provides the return value below.
        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            dataRow("ID") = hpr5Conn.CallSQL("SELECT id FROM Mandant WHERE Mitglied='" & mitglied.Trim().Replace("'", "''") & "'", True, True)
        Else
            dataRow("ID") = hpr5Conn.CallSQL("SELECT id FROM Mandant WHERE Mitglied='" & mitglied.Trim().Replace("'", "''") & "' AND SQLBestand=" & sqlServer.SQLBestand, True, True)
        End If

        Return dataRow("ID")
    End Function

    ''' <summary>
    ''' Converts the cell of field key in input row row into a value for the column of the same name
    ''' in dt. The cell is trimmed and the markers [nl] and [sep] are replaced by a line break and
    ''' the schema separator, so "A[nl]B" becomes two lines.
    ''' </summary>
    Private Function setValue(dt As DataTable, key As ImpExpFeld, dictionary As ImpExpFeldCollection, row As Int32, schema As ImpExpSchema) As Object
        Dim entry As String = "" & dictionary.getItem(row, key)
        entry = entry.Trim().Replace("[nl]", vbNewLine).Replace("[sep]", schema.Separator)
        ' Set before any conversion, so it names this field whenever a conversion below throws.
        ImpProcess.lastKey = key.Tabelle & "." & key.Name

        ' A field flagged FeldWerteIgnorieren always yields its DefaultValue, even when the cell
        ' has content.
        If key.FeldWerteIgnorieren Then
            Return key.DefaultValue
        End If

        If entry <> "" Then
            ' Dates and Booleans are converted from the raw cell, not from the marker-replaced
            ' entry. Convert.ToDateTime uses the current culture and throws on text it cannot
            ' parse. Other column types receive the trimmed text and depend on the DataRow
            ' converting it when it is assigned.
            If dt.Columns(key.Name).DataType Is GetType(DateTime) Or dt.Columns(key.Name).DataType Is GetType(Date) Then
                Return Convert.ToDateTime(dictionary.getItem(row, key))
            ElseIf dt.Columns(key.Name).DataType Is GetType(Boolean) Then
                ' Only exactly "1" or "True" give True; "true", "ja" or "0" give False.
                Return (dictionary.getItem(row, key) & "").Trim() = "1" Or (dictionary.getItem(row, key) & "").Trim() = "True"
            Else
                Return entry.Trim()
            End If
        Else
            ' For a blank cell, a non-empty DefaultValue wins. Otherwise integer and floating
            ' columns get the column's DefaultValue when nullable (DBNull unless the column
            ' defines one) and 0 otherwise, Booleans get False, and dates and nullable strings get
            ' DBNull. FinBeg and Mandant.RenteAb get DBNull when their type matched none of these.
            ' Everything else, including a column missing from dt, falls through to an empty
            ' string.
            If key.DefaultValue <> "" Then
                Return key.DefaultValue
            ElseIf dt.Columns(key.Name) IsNot Nothing Then
                If dt.Columns(key.Name).DataType Is GetType(Int16) Or dt.Columns(key.Name).DataType Is GetType(Integer) Or dt.Columns(key.Name).DataType Is GetType(Int64) Or dt.Columns(key.Name).DataType Is GetType(Int32) Or dt.Columns(key.Name).DataType Is GetType(Int64) Then
                    Return If(dt.Columns(key.Name).AllowDBNull, dt.Columns(key.Name).DefaultValue, 0)
                ElseIf dt.Columns(key.Name).DataType Is GetType(Single) Or dt.Columns(key.Name).DataType Is GetType(Double) Or dt.Columns(key.Name).DataType Is GetType(Decimal) Then
                    Return If(dt.Columns(key.Name).AllowDBNull, dt.Columns(key.Name).DefaultValue, 0.0)
                ElseIf dt.Columns(key.Name).DataType Is GetType(Boolean) Then
                    Return False
                ElseIf dt.Columns(key.Name).DataType Is GetType(DateTime) Or dt.Columns(key.Name).DataType Is GetType(Date) Then
                    Return DBNull.Value
                ElseIf dt.Columns(key.Name).DataType Is GetType(String) AndAlso dt.Columns(key.Name).AllowDBNull Then
                    Return DBNull.Value
                ElseIf key.Name = "FinBeg" Then
                    Return DBNull.Value
                ElseIf key.Tabelle = "Mandant" And key.Name = "RenteAb" Then
                    Return DBNull.Value
                End If
            End If
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Finds or creates the person of input row row under Mandant mid, writes its Person fields and
    ''' saves. Returns the person's ID, 0 when the row has no Person fields, or -1 when no matching
    ''' person exists and the schema may not create persons; that case counts the row as ungueltig.
    ''' result counts created and updated persons.
    ''' </summary>
    Public Function loadOrSavePerson(fields As ImpExpFeldCollection, row As Int32, mid As Int32, schema As ImpExpSchema, ByRef result As ImpProcess.Result) As Int32
        Dim dict As Dictionary(Of ImpExpFeld, String)
        Dim dataRow As DataRow
        Dim dv As DataView
        Dim pid As Integer = 0
        Dim nummer As String = fields.getItem(row, "Person.PersNr")
        Dim neu As Boolean

        dict = fields.getFields(row, "Person")
        If dict.Count() = 0 Then
            Return 0
        End If

        dv = mds.DataTable("Person").DefaultView
        dv.AllowNew = True
        dv.AllowEdit = True
        ' A person is identified by MID together with trimmed PersNr, so the same PersNr under
        ' another Mandant is a different person.
        dv.RowFilter = "MID=" & mid & " AND PersNr='" & nummer.Trim().Replace("'", "''") & "'"

        If dv.Count = 0 And Not schema.PersonenAnlegen Then
            result.ungueltig += 1
            Return -1
        End If

        neu = False
        ' An existing person keeps its ID. A new one takes the next number from personId, which is
        ' why getData must have seeded the counter; two new persons after a maximum of 41 get 42
        ' and 43.
        If dv.Count <> 0 Then
            dataRow = dv(0).Row
            dataRow("MID") = mid
            pid = dataRow("ID")
        Else
            dataRow = mds.DataTable("Person").NewRow
            mds.DataTable("Person").Rows.Add(dataRow)
            pid = personId
            personId += 1
            dataRow("ID") = pid
            dataRow("MID") = mid
            neu = True
        End If

        For Each key As ImpExpFeld In dict.Keys
            dataRow(key.Name) = setValue(mds.DataTable("Person"), key, fields, row, schema)

            ' wenn es sich um ein Beamten-Schema handelt, dann muss das Datum Erstzugang auch aktualisiert werden.
            If schema.Eingebaut And schema.Name = "ATZ Angestellte" And key.Tabelle = "Person" And key.Name = "VertragsDatum" And "" & dataRow("Versorgungsart") = "Beamtenversorgung" Then
                dataRow("DatumErstZugang") = dataRow(key.Name)
                dataRow("DatumZusage") = dataRow(key.Name)
            End If
        Next

        ' Each person is saved immediately, so a failure in a later input row does not undo
        ' persons already written.
        mds.Update("Person")

        If neu Then
            result.erstellt += 1
        Else
            result.aktualisiert += 1
        End If

        Return pid
    End Function

    ''' <summary>
    ''' lädt die aus den Schlüsseln keys stammenden Tabellen, um daraus Datensätze
    ''' anzulegen oder zu aktualisieren.
    ''' </summary>
    ''' <param name="keys">Liste mit den zu ladenden Tabellen</param>
    Private Sub loadForeignKeys(keys As List(Of String))
        ' Adds each named table, read in full, to the module cache once. A table that is absent is
        ' added in both cases, whether DataTable returns Nothing or throws, and a table already
        ' cached is not reloaded.
        For Each key As String In keys
            Try
                If mds.DataTable(key) Is Nothing Then
                    mds.Add("SELECT * FROM " & key, key)
                End If
            Catch ex As Exception
                mds.Add("SELECT * FROM " & key, key)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' lädt die Fremdtabellen zum gegebenen Datensatz und fügt die Daten entweder
    ''' hinzu, wenn die Fremdtabelle dafür noch keinen Datensatz enthält oder sie
    ''' aktualisiert den Datensatz in der Fremdtabelle.
    ''' </summary>
    Public Sub loadOrSaveForeignTables(dict As ImpExpFeldCollection, row As Int32, excluded As List(Of Int32), keys As Dictionary(Of String, String), pid As Int32, schema As ImpExpSchema)
        ' Writes the row's fields that getForeignFields groups by table name, leaving out those in
        ' excluded, into one row per table keyed by PersId pid; that row is created when the
        ' person has none. Each table is loaded whole into the cache and then filtered by PersId.
        Dim foreignFields As Dictionary(Of String, Dictionary(Of ImpExpFeld, String)) = dict.getForeignFields(row, excluded)

        loadForeignKeys(foreignFields.Keys.ToList())

        For Each key As String In foreignFields.Keys
            Dim dataRow As DataRow
            Dim dv As DataView
            dv = mds.DataTable(key).DefaultView
            dv.RowFilter = "PersId=" & pid
            If dv.Count <> 0 Then
                dataRow = dv(0).Row
            Else
                dataRow = mds.DataTable(key).NewRow
                mds.DataTable(key).Rows.Add(dataRow)
                dataRow("PersId") = pid
            End If

            ' Before the imported values are applied, PersDyn columns are reset to fixed defaults
            ' on every call, also for an existing row: flags False, rate percentages and most
            ' values DBNull, ArWert 0, value types "%", limits "Keine Begrenzung" and dynamics
            ' "Keine". A PersDyn column the schema does not cover therefore loses its stored
            ' value; for other tables these calls change nothing.
            foreignFieldSetDefault(key, dataRow, "ArJN", False)
            foreignFieldSetDefault(key, dataRow, "ArhJN", False)
            foreignFieldSetDefault(key, dataRow, "IrJN", False)
            foreignFieldSetDefault(key, dataRow, "IrhJN", False)
            foreignFieldSetDefault(key, dataRow, "HrJN", False)
            foreignFieldSetDefault(key, dataRow, "StgJN", False)

            foreignFieldSetDefault(key, dataRow, "ArRenDynProz", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "ArhRenDynProz", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "IrRenDynProz", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "IrhRenDynProz", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "StgRenDynProz", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "HrRenDynProz", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "IrAbgekuerzt", False)

            foreignFieldSetDefault(key, dataRow, "ArWert", 0)
            foreignFieldSetDefault(key, dataRow, "ArhWert", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "IrWert", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "IrhWert", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "HrWert", DBNull.Value)
            foreignFieldSetDefault(key, dataRow, "StgWert", DBNull.Value)

            foreignFieldSetDefault(key, dataRow, "ArhWertArt", "%")
            foreignFieldSetDefault(key, dataRow, "IrWertArt", "%")
            foreignFieldSetDefault(key, dataRow, "IrhWertArt", "%")
            foreignFieldSetDefault(key, dataRow, "HrWertArt", "%")
            foreignFieldSetDefault(key, dataRow, "StgWertArt", "%")

            foreignFieldSetDefault(key, dataRow, "arnuraktiver", False)

            foreignFieldSetDefault(key, dataRow, "ArBegrArt", "Keine Begrenzung")
            foreignFieldSetDefault(key, dataRow, "ArhBegrArt", "Keine Begrenzung")
            foreignFieldSetDefault(key, dataRow, "IrBegrArt", "Keine Begrenzung")
            foreignFieldSetDefault(key, dataRow, "IrhBegrArt", "Keine Begrenzung")
            foreignFieldSetDefault(key, dataRow, "HrBegrArt", "Keine Begrenzung")
            foreignFieldSetDefault(key, dataRow, "StgBegrArt", "Keine Begrenzung")

            foreignFieldSetDefault(key, dataRow, "ArAnwDynArt", "Keine")
            foreignFieldSetDefault(key, dataRow, "ArhAnwDynArt", "Keine")
            foreignFieldSetDefault(key, dataRow, "IrAnwDynArt", "Keine")
            foreignFieldSetDefault(key, dataRow, "IrhAnwDynArt", "Keine")
            foreignFieldSetDefault(key, dataRow, "HrAnwDynArt", "Keine")
            foreignFieldSetDefault(key, dataRow, "StgAnwDynArt", "Keine")

            For Each fldName As ImpExpFeld In foreignFields(key).Keys
                ' Fields whose column is not in the target table are skipped instead of raising an
                ' error.
                If dataRow.Table.Columns(fldName.Name) IsNot Nothing Then
                    dataRow(fldName.Name) = setValue(mds.DataTable(key), fldName, dict, row, schema)
                End If
            Next

            ' For Beamtenversorgung these settings run after the imported values and override them
            ' according to Personengruppe. For example, an "Aktive(r)" person ends with IrWert 100
            ' and StgWert 200 as percentages, whatever the file held. Any other Personengruppe
            ' keeps the imported values, and like the defaults above these settings only affect
            ' PersDyn.
            If dict.getItem(row, "Person.Versorgungsart") = "Beamtenversorgung" Then
                Select Case dict.getItem(row, "Person.Personengruppe")
                    Case "Aktive(r)", "ehem. Aktive(r)"
                        foreignFieldSetDefault(key, dataRow, "ArJN", True)
                        foreignFieldSetDefault(key, dataRow, "IrJN", True)
                        foreignFieldSetDefault(key, dataRow, "HrJN", True)
                        foreignFieldSetDefault(key, dataRow, "StgJN", True)
                        foreignFieldSetDefault(key, dataRow, "IrWert", 100)
                        foreignFieldSetDefault(key, dataRow, "StgWert", 200)
                        foreignFieldSetDefault(key, dataRow, "IrWertArt", "%")
                        foreignFieldSetDefault(key, dataRow, "StgWertArt", "%")
                    Case "Versorgungsempfänger"
                        foreignFieldSetDefault(key, dataRow, "ArJN", True)
                        foreignFieldSetDefault(key, dataRow, "IrJN", False)
                        foreignFieldSetDefault(key, dataRow, "HrJN", True)
                        foreignFieldSetDefault(key, dataRow, "StgJN", True)
                        foreignFieldSetDefault(key, dataRow, "StgWert", 200)
                        foreignFieldSetDefault(key, dataRow, "IrWertArt", "%")
                        foreignFieldSetDefault(key, dataRow, "StgWertArt", "%")
                    Case "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)"
                        foreignFieldSetDefault(key, dataRow, "ArJN", True)
                        foreignFieldSetDefault(key, dataRow, "IrJN", False)
                        foreignFieldSetDefault(key, dataRow, "HrJN", True)
                        foreignFieldSetDefault(key, dataRow, "StgJN", False)
                        foreignFieldSetDefault(key, dataRow, "HrWertArt", "EUR")
                    Case "Invalide"
                        foreignFieldSetDefault(key, dataRow, "ArJN", False)
                        foreignFieldSetDefault(key, dataRow, "IrJN", True)
                        foreignFieldSetDefault(key, dataRow, "HrJN", True)
                        foreignFieldSetDefault(key, dataRow, "IrWertArt", "EUR")
                        foreignFieldSetDefault(key, dataRow, "StgJN", True)
                        foreignFieldSetDefault(key, dataRow, "StgWert", 200)
                        foreignFieldSetDefault(key, dataRow, "StgWertArt", "%")
                End Select
            End If
            ' Each table is saved once per input row.
            mds.Update(key)
        Next
    End Sub

    ''' <summary>
    ''' Berechnet die durch die ImpExportSchemas gelieferte Besoldung
    ''' </summary>
    ''' <param name="schema">das Schema</param>
    Public Sub calcBesoldung(schema As ImpExpSchema, mid As Integer)
        ' Überprüfung, ob es sich um ein Beamten-Schema handelt und ob Besoldungsfelder im Schema geladen werden
        Dim hasLaufbahnField As Boolean = False
        Dim hasBesgr As Boolean = False
        Dim hasZulage As Boolean = False
        Dim hasFami As Boolean = False
        For Each feld As ImpExpFeld In schema.Felder
            If feld.Tabelle = "Person" Then
                If feld.Name = "Besoldungsgruppe" Then
                    hasBesgr = True
                End If
                If feld.Name = "Laufbahn" Then
                    hasLaufbahnField = True
                End If
                If feld.Name = "Zulage" Then
                    hasZulage = True
                End If
                If feld.Name = "Familienzuschlag" Then
                    hasFami = True
                End If
            End If
        Next
        ' Nothing is calculated unless the schema has all four Person fields Besoldungsgruppe,
        ' Laufbahn, Zulage and Familienzuschlag; three of the four are not enough.
        If Not (hasBesgr And hasFami And hasZulage And hasLaufbahnField) Then Return

        ' Loads the Mandant mid, all its persons and the entire PersDyn table into a local data
        ' set, which is handed to vma.getBundesland together with the Stichtag before the loop.
        Dim mds As New clsMultiDS("SELECT * FROM Mandant WHERE id=" & mid, "Mandant", hpr5Conn)
        mds.Add("SELECT * FROM Person WHERE MID=" & mid, "Person")
        mds.Add("SELECT * FROM PersDyn", "PersDyn")
        Dim dv As DataView = mds.DataTable("PersDyn").DefaultView

        ' The Stichtag comes from rechengrundlagen, with PrConst.defStichtag passed along as the
        ' fallback.
        Dim stichtag As Date = rechengrundlagen.getDrRGa("Stichtag", PrConst.defStichtag)
        vma.getBundesland(mds, stichtag)

        For Each dataRow As DataRow In mds.DataTable("Person").Rows
            Dim summeArWert As Double
            Try
                ' vmb.fn_g_a_b receives the person's four Besoldung fields as text and the
                ' Stichtag. Any exception turns the amount into 0, so that person's ArWert becomes
                ' 0 and the run continues.
                summeArWert = vmb.fn_g_a_b("" & dataRow("Besoldungsgruppe"), "" & dataRow("Familienzuschlag"), "" & dataRow("Laufbahn"), "" & dataRow("Zulage"), stichtag, False)
            Catch ex As Exception
                summeArWert = 0.0
            End Try
            dv.RowFilter = "PersId=" & dataRow("ID")
            ' Each person of the Mandant needs a PersDyn row, as loadOrSaveForeignTables creates
            ' for schemas with PersDyn fields, since dv(0) throws without one. The amount is
            ' rounded to two decimals with .NET's default midpoint-to-even rounding.
            dv(0).Row("ArWert") = Math.Round(summeArWert, 2)
        Next
        ' All PersDyn changes are saved in one update after the loop.
        mds.Update("PersDyn")
    End Sub

    ''' <summary>
    ''' Assigns def to column col only when the table is PersDyn; every other table name leaves the
    ''' row unchanged. The column must exist in PersDyn, or the assignment throws.
    ''' </summary>
    Private Sub foreignFieldSetDefault(key As String, ByRef row As DataRow, col As String, def As Object)
        If key = "PersDyn" Then
            row(col) = def
        End If
    End Sub

    ''' <summary>
    ''' Updates the database step by step, each step in its own Try, so a failing step shows a
    ''' message box and the next step still runs. The steps create the schema tables, drop two
    ''' FldInfo indexes, insert missing FldInfo rows, close gaps in lfdnr, assign fixed numbers and
    ''' register the built-in schemas.
    ''' </summary>
    Public Sub updateDatabase(hpr5Conn As clsConn)
        Try
            ' The two dialects differ in types: Access uses AUTOINCREMENT keys and INTEGER flags,
            ' the server BIGINT IDENTITY keys and BIT flags. In both, schema_field refers to
            ' impExpSchema and FldInfo.
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                Dim SQL As String = "CREATE TABLE [impExpSchema](" &
                    "[ID] AUTOINCREMENT CONSTRAINT PK_imp_exp_schema PRIMARY KEY," &
                    "[name] VARCHAR(255) NOT NULL," &
                    "[separator] VARCHAR(5) NOT NULL," &
                    "[pfad] TEXT," &
                    "[logDatei] TEXT," &
                    "[sqlAbfrage] TEXT," &
                    "[personenAnlegen] INTEGER," &
                    "[loeschlogik] VARCHAR(50)," &
                    "[versorgungsart] TEXT," &
                    "[personengruppe] TEXT," &
                    "[eingebaut] INTEGER)"
                hpr5Conn.CallSQL(SQL)

                SQL = "CREATE TABLE schema_field(" &
                    "[ID] AUTOINCREMENT CONSTRAINT PK_schema_field PRIMARY KEY," &
                    "[schema] INTEGER NOT NULL REFERENCES impExpSchema(id)," &
                    "[defaultValue] TEXT," &
                    "[feldWerteIgnorieren] INTEGER," &
                    "[field] INTEGER NOT NULL REFERENCES FldInfo(id))"
                hpr5Conn.CallSQL(SQL)
            Else
                Dim SQL As String = "CREATE TABLE [dbo].[impExpSchema](" &
                "[ID] BIGINT IDENTITY(1,1) PRIMARY KEY," &
                "[name] VARCHAR(255) NOT NULL," &
                "[separator] VARCHAR(5) NOT NULL," &
                "[pfad] TEXT," &
                "[logDatei] TEXT," &
                "[sqlAbfrage] TEXT," &
                "[personenAnlegen] BIT," &
                "[loeschlogik] VARCHAR(50)," &
                "[versorgungsart] TEXT," &
                "[personengruppe] TEXT," &
                "[eingebaut] BIT)"
                hpr5Conn.CallSQL(SQL)

                SQL = "CREATE TABLE [dbo].[schema_field](" &
                "[ID] BIGINT IDENTITY(1,1) PRIMARY KEY," &
                "[schema] BIGINT NOT NULL," &
                "[defaultValue] TEXT," &
                "[feldWerteIgnorieren] BIT," &
                "[field] BIGINT NOT NULL," &
                "FOREIGN KEY([field]) REFERENCES FldInfo(id)," &
                "FOREIGN KEY([schema]) REFERENCES impExpSchema(id))"
                hpr5Conn.CallSQL(SQL)
            End If
        Catch ex As Exception
            MsgBox("Problem beim Erstellen der Tabellen:" + vbNewLine + ex.Message)
        End Try

        ' jetzt die Indexe in FldInfo löschen, so dass wir beim nächsten Mal etwas Neues anlegen können, wenn wir wollen:
        Try
            ' Access drops an index with the "ON table" form, while the server statement here
            ' names it as table.index.
            If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
                hpr5Conn.CallSQL("DROP INDEX FldName ON FldInfo")
                hpr5Conn.CallSQL("DROP INDEX FldDescription ON FldInfo")
            Else
                hpr5Conn.CallSQL("DROP INDEX FldInfo.FldName")
                hpr5Conn.CallSQL("DROP INDEX FldInfo.FldDescription")
            End If
        Catch ex As Exception
            MsgBox("Problem beim Löschen der Indizes:" + vbNewLine + ex.Message)
        End Try

        ' dann müssen wir noch die fehlenden Felder hinzufügen
        Try
            ' Each entry holds FldName, FldDescription, TableName and lfdnr; the lfdnr is given as
            ' text and converted when stored.
            Dim fehlendeFelder As New List(Of String())

            fehlendeFelder.Add(New String() {"OrgEinheit", "Organisationseinheit", "Mandant", 3})
            fehlendeFelder.Add(New String() {"MandantName", "Name Mandant", "Mandant", 4})
            fehlendeFelder.Add(New String() {"MandantStrasse", "Strasse Mandant", "Mandant", 5})
            fehlendeFelder.Add(New String() {"MandantPLZ", "PLZ Mandant", "Mandant", 6})
            fehlendeFelder.Add(New String() {"MandantOrt", "Ort Mandant", "Mandant", 7})
            fehlendeFelder.Add(New String() {"BilMon", "Bilanzmonat", "Mandant", 8})
            fehlendeFelder.Add(New String() {"Bundesland", "Bundesland", "Mandant", 9})
            fehlendeFelder.Add(New String() {"RenteAb", "Rente ab", "Mandant", 10})
            fehlendeFelder.Add(New String() {"WaisenEndAlter", "Endalter für Waisenbezüge", "Mandant", 11})
            fehlendeFelder.Add(New String() {"ZinsGrundLage", "Zinsgrundlage", "Mandant", 12})
            fehlendeFelder.Add(New String() {"RechnungsZins", "Rechnungszins für Versorgung", "Mandant", 13})
            fehlendeFelder.Add(New String() {"RechnungsZinsBH", "Rechnungszins für Beihilfe", "Mandant", 14})
            fehlendeFelder.Add(New String() {"RechnungsZinsATZ", "Rechnungszins für ATZ", "Mandant", 15})
            fehlendeFelder.Add(New String() {"AnrSVProzent", "Rechnungsfaktor GRV", "Mandant", 16})
            fehlendeFelder.Add(New String() {"AnzZahlungen", "Anzahl Zahlungen p.a.", "Mandant", 17})
            fehlendeFelder.Add(New String() {"HrWert", "Hinterbliebenen Versorgungssatz", "Mandant", 18})
            fehlendeFelder.Add(New String() {"textnr", "Textnr", "Mandant", 19})
            fehlendeFelder.Add(New String() {"finBeg", "Finanzierungsbeginn", "Mandant", 20})

            fehlendeFelder.Add(New String() {"jubilaeum", "Jubiläum", "PersJub", 227})
            fehlendeFelder.Add(New String() {"JubiStart", "Startdatum Jubiläum", "Person", 228})
            fehlendeFelder.Add(New String() {"Wahldatum", "Wahldatum Beamter auf Zeit", "Person", 229})
            fehlendeFelder.Add(New String() {"vektoren", "Vektoren", "PersVek", 230})
            fehlendeFelder.Add(New String() {"SockelBetragProz", "Prozentualer Sockelbetrag", "PersDyn", 231})
            ' The step only runs while no Mandant field MandantName exists, so it is applied once;
            ' the same query supplies an empty table with the right columns for the new rows.
            Dim mds As clsMultiDS = New clsMultiDS("SELECT FldName, FldDescription, FldExcluded, TableName, lfdnr FROM FldInfo WHERE FldName='MandantName' AND TableName='Mandant'", "FldInfo", hpr5Conn)
            If mds.DataTable("FldInfo").Rows.Count() = 0 Then
                ' Moving every number above 2 up by 18 frees lfdnr 3 to 20 for the eighteen
                ' Mandant fields listed first. The field at 3 moves to 21 and OrgEinheit takes 3,
                ' while the last five entries get the fixed numbers 227 to 231.
                hpr5Conn.CallSQL("UPDATE FldInfo SET lfdnr=lfdnr+18 WHERE lfdnr>2")
                hpr5Conn.CallSQL("DELETE FROM FldInfo WHERE FldName='berechnetMit'")
                For Each feld As String() In fehlendeFelder
                    Dim dr As DataRow = mds.DataTable("FldInfo").NewRow()
                    mds.DataTable("FldInfo").Rows.Add(dr)
                    dr("FldName") = feld(0)
                    dr("FldDescription") = feld(1)
                    dr("FldExcluded") = False
                    dr("TableName") = feld(2)
                    dr("lfdnr") = feld(3)
                Next
                ' All new rows are written in a single update after the loop.
                mds.Update("FldInfo")
            End If
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen der fehlenden Felder:" & vbNewLine & ex.Message)
        End Try

        ' die Lücke mit POSNR existiert hoffentlich jetzt nicht mehr:
        Try
            Dim mds As New clsMultiDS("SELECT * FROM FldInfo", "FldInfo", hpr5Conn)
            Dim dv As DataView = mds.DataTable("FldInfo").DefaultView
            ' The step runs when the FldInfo row with lfdnr 25 has an empty FldName; if no such
            ' row exists, dv(0) throws and the message box reports the step as failed.
            dv.RowFilter = "lfdnr=25"
            dv.AllowEdit = True

            Dim result As String = ("" & dv(0)("FldName")).ToString.Trim
            Dim sqlResult As Object
            If result = "" Then
                ' lfdnr 165 is renamed before the renumbering below, while it still carries that
                ' number.
                dv.RowFilter = "lfdnr=165"
                dv(0)("FldDescription") = "Rente bis Alter"
                mds.Update("FldInfo")
                ' CallSQL hands back an Exception object instead of throwing, so each result is
                ' checked and rethrown, which stops the remaining renumbering at the first
                ' failure.
                sqlResult = hpr5Conn.CallSQL("DELETE FROM FldInfo WHERE lfdnr=25 OR lfdnr=29 OR lfdnr=56 OR lfdnr=57 OR lfdnr=60 OR lfdnr=154")
                If TypeOf sqlResult Is Exception Then
                    Throw DirectCast(sqlResult, Exception)
                End If
                ' After 25, 29, 56, 57, 60 and 154 are deleted, each range moves down by the count
                ' of deleted numbers below it. 26 to 28 become 25 to 27, 30 to 55 become 28 to 53,
                ' 58 and 59 become 54 and 55, 61 to 153 become 56 to 148, and 155 onward moves
                ' down by 6. The updates must run from low to high; in the other order, 155 would
                ' become 149 and then move again with the 60 to 153 range.
                sqlResult = hpr5Conn.CallSQL("UPDATE FldInfo SET lfdnr=lfdnr-1 WHERE lfdnr>24 AND lfdnr<29")
                If TypeOf sqlResult Is Exception Then
                    Throw DirectCast(sqlResult, Exception)
                End If
                sqlResult = hpr5Conn.CallSQL("UPDATE FldInfo SET lfdnr=lfdnr-2 WHERE lfdnr>=29 AND lfdnr<56")
                If TypeOf sqlResult Is Exception Then
                    Throw DirectCast(sqlResult, Exception)
                End If
                sqlResult = hpr5Conn.CallSQL("UPDATE FldInfo SET lfdnr=lfdnr-4 WHERE lfdnr>=56 AND lfdnr<60")
                If TypeOf sqlResult Is Exception Then
                    Throw DirectCast(sqlResult, Exception)
                End If
                sqlResult = hpr5Conn.CallSQL("UPDATE FldInfo SET lfdnr=lfdnr-5 WHERE lfdnr>=60 AND lfdnr<154")
                If TypeOf sqlResult Is Exception Then
                    Throw DirectCast(sqlResult, Exception)
                End If
                sqlResult = hpr5Conn.CallSQL("UPDATE FldInfo SET lfdnr=lfdnr-6 WHERE lfdnr>=154")
                If TypeOf sqlResult Is Exception Then
                    Throw DirectCast(sqlResult, Exception)
                End If
            End If
        Catch ex As Exception
            MsgBox("Problem beim Löschen von Lücken:" & vbNewLine & ex.Message)
        End Try
        Try
            Dim fehlendeFelder As List(Of Object()) = New List(Of Object())
            fehlendeFelder.Add(New Object() {179, "BruttoTeilzeitGehalt"})
            fehlendeFelder.Add(New Object() {180, "SVBeitraege"})
            fehlendeFelder.Add(New Object() {181, "ATZRentenEintritt"})
            fehlendeFelder.Add(New Object() {182, "AufstockungsBetrag"})
            fehlendeFelder.Add(New Object() {183, "Beteiligung"})
            fehlendeFelder.Add(New Object() {184, "ZinsVorsorge"})
            fehlendeFelder.Add(New Object() {185, "ZusatzbeitragGRV"})
            fehlendeFelder.Add(New Object() {186, "ZinsATZ"})
            fehlendeFelder.Add(New Object() {187, "EinmalAufwand"})
            fehlendeFelder.Add(New Object() {188, "ATZBerArt"})
            fehlendeFelder.Add(New Object() {189, "zinsVorsLeistung"})
            ' Runs only while BruttoTeilzeitGehalt is not yet at lfdnr 179.
            Dim mds As clsMultiDS = New clsMultiDS("SELECT * FROM FldInfo WHERE FldName='BruttoTeilzeitGehalt' AND lfdnr=179", "FldInfo", hpr5Conn)
            If mds.DataTable("FldInfo").Rows.Count() = 0 Then
                ' Wenn wir noch keine passenden Felder haben, dann müssen wir die laufenden Nummern der Vorsorge-Schema-Felder entsprechend anpassen.
                hpr5Conn.CallSQL("Update FldInfo SET lfdnr=lfdnr+6 WHERE lfdnr>=184")
                For Each fld As Object() In fehlendeFelder
                    ' Each listed field then gets its fixed number by FldName alone, whatever
                    ' table it belongs to; a field at 184 first moves to 190, while ZinsVorsorge
                    ' is set to 184.
                    hpr5Conn.CallSQL("UPDATE FldInfo SET lfdnr=" & fld(0) & " WHERE FldName='" & fld(1) & "'")
                Next
            End If
        Catch ex As Exception
            MsgBox("Problem beim Aktualisieren der laufenden Nummern:" & vbNewLine & ex.Message)
        End Try
        Try
            Dim fields_mandant_hpr As String()() = {
                New String() {"Mitglied", "Mandant"},
                New String() {"Orgeinheit", "Mandant"},
                New String() {"MandantName", "Mandant"},
                New String() {"MandantStrasse", "Mandant"},
                New String() {"MandantPlz", "Mandant"},
                New String() {"MandantOrt", "Mandant"},
                New String() {"BilMon", "Mandant"},
                New String() {"Bundesland", "Mandant"},
                New String() {"RenteAb", "Mandant"},
                New String() {"WaisenEndAlter", "Mandant"},
                New String() {"ZinsGrundLage", "Mandant"},
                New String() {"RechnungsZins", "Mandant"},
                New String() {"RechnungsZinsBH", "Mandant"},
                New String() {"RechnungsZinsATZ", "Mandant"},
                New String() {"AnrSVProzent", "Mandant"},
                New String() {"AnzZahlungen", "Mandant"},
                New String() {"HrWert", "Mandant"},
                New String() {"textnr", "Mandant"},
                New String() {"finBeg", "Mandant"}
            }
            ' addBuiltInSchema only creates a schema whose name is not stored yet, so these blocks
            ' register each built-in schema once and never change an existing one. Each pair is
            ' FldName and TableName, resolved against FldInfo; pairs that match no row or more
            ' than one are skipped.
            addBuiltInSchema(hpr5Conn, "Mandant", "", fields_mandant_hpr)
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen des eingebauten Schemas 'Mandant':" & vbNewLine & ex.Message)
        End Try

        Try
            Dim fields_person_atz As String()() = {
                New String() {"Mitglied", "Mandant"},
                New String() {"Orgeinheit", "Mandant"},
                New String() {"MandantName", "Mandant"},
                New String() {"MandantStrasse", "Mandant"},
                New String() {"MandantPlz", "Mandant"},
                New String() {"MandantOrt", "Mandant"},
                New String() {"PersNr", "Person"},
                New String() {"GebDat", "Person"},
                New String() {"Geschlecht", "Person"},
                New String() {"Name", "Person"},
                New String() {"RenteAb", "Person"},
                New String() {"Versorgungsart", "Person"},
                New String() {"Personengruppe", "Person"},
                New String() {"VertragsDatum", "Person"},
                New String() {"BeginnArbeitsphase", "Person"},
                New String() {"BeginnFreistellungsPhase", "Person"},
            New String() {"BruttoTeilzeitGehalt", "Person"},
            New String() {"SVBeitraege", "Person"},
            New String() {"AufstockungsBetrag", "Person"},
            New String() {"ZusatzbeitragGRV", "Person"},
            New String() {"EinmalAufwand", "Person"},
            New String() {"ATZBerArt", "Person"},
            New String() {"ZinsATZ", "Person"},
            New String() {"ATZRentenEintritt", "Person"},
            New String() {"ATZJN", "Person"}
        }
            ' This is the schema loadOrSavePerson recognises by name when it copies VertragsDatum
            ' into DatumErstZugang and DatumZusage.
            addBuiltInSchema(hpr5Conn, "ATZ Angestellte", "", fields_person_atz)
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen des eingebauten Schemas 'ATZ Angestellte':" & vbNewLine & ex.Message)
        End Try

        Try
            Dim fields_beideKZU As String()() = {
                New String() {"Mitglied", "Mandant"},
                New String() {"Orgeinheit", "Mandant"},
                New String() {"MandantName", "Mandant"},
                New String() {"MandantStrasse", "Mandant"},
                New String() {"MandantPlz", "Mandant"},
                New String() {"MandantOrt", "Mandant"},
                New String() {"BilMon", "Mandant"},
                New String() {"PersNr", "Person"},
                New String() {"GebDat", "Person"},
                New String() {"Geschlecht", "Person"},
                New String() {"Name", "Person"},
                New String() {"ZusatzInfo1", "Person"},
                New String() {"ZusatzInfo2", "Person"},
                New String() {"DatumErstZugang", "Person"},
                New String() {"DatumAbgang", "Person"},
                New String() {"DatumZusage", "Person"},
                New String() {"Versorgungsart", "Person"},
                New String() {"Personengruppe", "Person"},
                New String() {"ArWert", "PersDyn"},
                New String() {"IrWert", "PersDyn"},
                New String() {"HrWert", "PersDyn"},
                New String() {"ArNurAktiver", "PersDyn"},
                New String() {"RenteAb", "Person"},
                New String() {"FinBeg", "Person"},
                New String() {"ArAnwDynArt", "PersDyn"},
                New String() {"IrAnwDynArt", "PersDyn"},
                New String() {"HrAnwDynArt", "PersDyn"},
                New String() {"IrWertArt", "PersDyn"},
                New String() {"HrWertArt", "PersDyn"},
                New String() {"Beteiligung", "Person"},
                New String() {"Bundesland", "Mandant"},
                New String() {"ZinsVorsorge", "Person"},
                New String() {"ArJN", "PersDyn"},
                New String() {"IrJN", "PersDyn"},
                New String() {"HrJN", "PersDyn"}
                }
            ' The third argument becomes the schema's Versorgungsart; Mandant, ATZ Angestellte and
            ' Jubiläum are registered with an empty one.
            addBuiltInSchema(hpr5Conn, "Kapitalzusage", "Kapitalzusage", fields_beideKZU)
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen des eingebauten Schemas 'Kapitalzusage':" & vbNewLine & ex.Message)
        End Try

        Try
            Dim fields_vorsorge As String()() = {
                New String() {"Mitglied", "Mandant"},
                New String() {"Orgeinheit", "Mandant"},
                New String() {"MandantName", "Mandant"},
                New String() {"MandantStrasse", "Mandant"},
                New String() {"MandantPlz", "Mandant"},
                New String() {"MandantOrt", "Mandant"},
                New String() {"BilMon", "Mandant"},
                New String() {"PersNr", "Person"},
                New String() {"GebDat", "Person"},
                New String() {"Geschlecht", "Person"},
                New String() {"Name", "Person"},
                New String() {"ZusatzInfo1", "Person"},
                New String() {"ZusatzInfo2", "Person"},
                New String() {"DatumErstZugang", "Person"},
                New String() {"DatumZusage", "Person"},
                New String() {"RenteAb", "Person"},
                New String() {"jubilaeum", "PersJub"},
                New String() {"JubiStart", "Person"},
                New String() {"Versorgungsart", "Person"},
                New String() {"Personengruppe", "Person"}
            }
            addBuiltInSchema(hpr5Conn, "Jubiläum", "", fields_vorsorge)
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen des eingebauten Schemas 'Jubiläum':" & vbNewLine & ex.Message)
        End Try

        ' Dynamikschema hinzufügen
        Try
            Dim fields_dynamik As String()() = {
                New String() {"Mitglied", "Mandant"},
                New String() {"Orgeinheit", "Mandant"},
                New String() {"MandantName", "Mandant"},
                New String() {"MandantStrasse", "Mandant"},
                New String() {"MandantPlz", "Mandant"},
                New String() {"MandantOrt", "Mandant"},
                New String() {"BilMon", "Mandant"},
                New String() {"PersNr", "Person"},
                New String() {"GebDat", "Person"},
                New String() {"Geschlecht", "Person"},
                New String() {"Name", "Person"},
                New String() {"ZusatzInfo1", "Person"},
                New String() {"ZusatzInfo2", "Person"},
                New String() {"DatumErstZugang", "Person"},
                New String() {"DatumAbgang", "Person"},
                New String() {"DatumZusage", "Person"},
                New String() {"Versorgungsart", "Person"},
                New String() {"Personengruppe", "Person"},
                New String() {"ArWert", "PersDyn"},
                New String() {"ArhWert", "PersDyn"},
                New String() {"IrWert", "PersDyn"},
                New String() {"IrhWert", "PersDyn"},
                New String() {"HrWert", "PersDyn"},
                New String() {"StgWert", "PersDyn"},
                New String() {"GebDatPartner", "Person"},
                New String() {"ArRenDynProz", "PersDyn"},
                New String() {"IrAbgekuerzt", "PersDyn"},
                New String() {"ArNurAktiver", "PersDyn"},
                New String() {"AnzZahlungen", "Person"},
                New String() {"RenteBis", "Person"},
                New String() {"RenteAb", "Person"},
                New String() {"BeihilfeVJN", "Person"},
                New String() {"BeihilfePJN", "Person"},
                New String() {"FinBeg", "Person"},
                New String() {"ArAnwDynArt", "PersDyn"},
                New String() {"ArhAnwDynArt", "PersDyn"},
                New String() {"IrAnwDynArt", "PersDyn"},
                New String() {"IrhAnwDynArt", "PersDyn"},
                New String() {"HrAnwDynArt", "PersDyn"},
                New String() {"StgAnwDynArt", "PersDyn"},
                New String() {"ArhWertArt", "PersDyn"},
                New String() {"IrWertArt", "PersDyn"},
                New String() {"IrhWertArt", "PersDyn"},
                New String() {"HrWertArt", "PersDyn"},
                New String() {"StgWertArt", "PersDyn"},
                New String() {"Beteiligung", "Person"},
                New String() {"Bundesland", "Mandant"},
                New String() {"ZinsVorsorge", "Person"},
                New String() {"ArJN", "PersDyn"},
                New String() {"ArhJN", "PersDyn"},
                New String() {"IrJN", "PersDyn"},
                New String() {"IrhJN", "PersDyn"},
                New String() {"HrJN", "PersDyn"},
                New String() {"StgJN", "PersDyn"},
                New String() {"ArStg", "PersDyn"},
                New String() {"ArStgJN", "PersDyn"},
                New String() {"ArStgWertArt", "PersDyn"},
                New String() {"IrStg", "PersDyn"},
                New String() {"IrStgJN", "PersDyn"},
                New String() {"IrStgWertArt", "PersDyn"}
        }
            addBuiltInSchema(hpr5Conn, "Dynamik", "Dynamik", fields_dynamik)
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen des eingebauten Schemas 'Dynamik':" & vbNewLine & ex.Message)
        End Try

        ' Beamtenschema hinzufügen:
        Try
            Dim fields_dienstbezuege As String()() = {
                New String() {"Mitglied", "Mandant"},
                New String() {"Orgeinheit", "Mandant"},
                New String() {"MandantName", "Mandant"},
                New String() {"MandantStrasse", "Mandant"},
                New String() {"MandantPlz", "Mandant"},
                New String() {"MandantOrt", "Mandant"},
                New String() {"BilMon", "Mandant"},
                New String() {"PersNr", "Person"},
                New String() {"GebDat", "Person"},
                New String() {"Geschlecht", "Person"},
                New String() {"Name", "Person"},
                New String() {"ZusatzInfo1", "Person"},
                New String() {"ZusatzInfo2", "Person"},
                New String() {"DatumErstZugang", "Person"},
                New String() {"DatumAbgang", "Person"},
                New String() {"DatumZusage", "Person"},
                New String() {"Versorgungsart", "Person"},
                New String() {"Personengruppe", "Person"},
                New String() {"Laufbahn", "Person"},
                New String() {"Besoldungsgruppe", "Person"},
                New String() {"Familienzuschlag", "Person"},
                New String() {"Zulage", "Person"},
                New String() {"RgfGehaltErrechnen", "Person"},
                New String() {"RgfGehaltEingabe", "Person"},
                New String() {"AnrSVJahre", "Person"},
                New String() {"AnrSVProzent", "Person"},
                New String() {"DatumAnrBeg", "Person"},
                New String() {"Teilzeit", "PersTZ"},
                New String() {"Kuerzfaktor", "Person"},
                New String() {"AnzZahlungen", "Person"},
                New String() {"ArWert", "PersDyn"},
                New String() {"RenteAb", "Person"},
                New String() {"BeihilfeVJN", "Person"},
                New String() {"BeihilfePJN", "Person"},
                New String() {"HrWert", "PersDyn"},
                New String() {"BeginnArbeitsphase", "Person"},
                New String() {"BeginnFreistellungsPhase", "Person"},
                New String() {"BruttoTeilzeitGehalt", "Person"},
                New String() {"SVBeitraege", "Person"},
                New String() {"AufstockungsBetrag", "Person"},
                New String() {"ZusatzbeitragGRV", "Person"},
                New String() {"EinmalAufwand", "Person"},
                New String() {"ATZBerArt", "Person"},
                New String() {"WaisenEndAlter", "Mandant"},
                New String() {"ATZRentenEintritt", "Person"},
                New String() {"jubilaeum", "PersJub"},
                New String() {"Beteiligung", "Person"},
                New String() {"Bundesland", "Mandant"},
                New String() {"ZinsVorsorge", "Person"},
                New String() {"ZinsATZ", "Person"},
                New String() {"atzAnzZahlungen", "Person"},
                New String() {"BeihilfeVBetrag", "Person"},
                New String() {"BeihilfePBetrag", "Person"},
                New String() {"Wahldatum", "Person"},
                New String() {"KuerzErrechnen", "Person"},
                New String() {"ArJN", "PersDyn"},
                New String() {"IrJN", "PersDyn"},
                New String() {"IrWert", "PersDyn"},
                New String() {"IrWertArt", "PersDyn"},
                New String() {"HrJN", "PersDyn"},
                New String() {"HrWertArt", "PersDyn"},
                New String() {"Vertragsdatum", "Person"},
                New String() {"ATZJN", "Person"},
                New String() {"StgJN", "PersDyn"},
                New String() {"StgWert", "PersDyn"},
                New String() {"StgWertArt", "PersDyn"},
                New String() {"BeamterAufZeit", "Person"}
            }
            ' This schema carries Laufbahn, Besoldungsgruppe, Familienzuschlag and Zulage, the
            ' four fields calcBesoldung requires before it calculates anything.
            addBuiltInSchema(hpr5Conn, "Beamtenrecht", "Beamtenversorgung", fields_dienstbezuege)
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen des eingebauten Schemas 'Beamtenrecht':" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds single fields to existing built-in schemas; each entry is FldName, TableName,
    ''' FldDescription, DatenTyp and lfdnr, and the FldInfo row is created when missing. The
    ''' one-element array is reused, with its entry replaced before the second call. Both calls
    ''' share one Try, so a failure in the first skips the second.
    ''' </summary>
    Public Sub updateSchemas1(hpr5Conn As clsConn)
        Try
            Dim fields_beamtenrecht_10 As String()() = {
                 New String() {"BeamterAufZeit", "Person", "Beamter auf Zeit", "Boolean", "232"}
            }
            updateBuiltInSchema(hpr5Conn, "Beamtenrecht", "Beamtenversorgung", fields_beamtenrecht_10)

            fields_beamtenrecht_10(0) = New String() {"altersgeld", "Person", "Altersgeld", "Boolean", "233"}
            updateBuiltInSchema(hpr5Conn, "Dynamik", "Dynamik", fields_beamtenrecht_10)
        Catch ex As Exception
            MsgBox("Problem beim Hinzufügen des eingebauten Schemas 'Beamtenrecht':" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the named schema with separator ";", the built-in flag and person creation switched
    ''' on, then links the given fields. Columns not set here, such as sqlAbfrage and loeschlogik,
    ''' stay unassigned.
    ''' </summary>
    Private Sub addBuiltInSchema(hpr5conn As clsConn, name As String, versorgungsart As String, columns As String()())
        Dim mds As clsMultiDS = New clsMultiDS("SELECT * FROM impExpSchema WHERE name='" & name & "'", "impExpSchema", hpr5conn)
        If mds.DataTable("impExpSchema").Rows.Count() = 0 Then
            Dim dataRowImpExportSchema As DataRow = mds.DataTable("impExpSchema").NewRow()
            mds.DataTable("impExpSchema").Rows.Add(dataRowImpExportSchema)
            dataRowImpExportSchema("name") = name
            dataRowImpExportSchema("separator") = ";"
            dataRowImpExportSchema("eingebaut") = True
            dataRowImpExportSchema("personenAnlegen") = True
            dataRowImpExportSchema("pfad") = ""
            dataRowImpExportSchema("logDatei") = ""
            dataRowImpExportSchema("versorgungsart") = versorgungsart
            Dim schema As New ImpExpSchema()

            mds.Update("impExpSchema")
            mds.DeleteTable("impExpSchema")

            ' The new row's ID is re-read by name because the database assigns it; links are only
            ' written when exactly one schema has that name.
            mds.Add("SELECT ID FROM impExpSchema WHERE name='" & name & "'", "impExpSchema")
            mds.Add("SELECT id, FldName, TableName FROM FldInfo", "FldInfo")
            Dim fldInfos As DataView = mds.DataTable("FldInfo").DefaultView
            If mds.DataTable("impExpSchema").Rows.Count() = 1 Then
                Dim id_schema As Integer = mds.DataTable("impExpSchema").Rows(0)("ID")
                For Each params As String() In columns
                    ' DataView filters compare strings case-insensitively unless the table is set
                    ' to case-sensitive, so "Orgeinheit" in the lists above finds the FldInfo row
                    ' OrgEinheit.
                    fldInfos.RowFilter = "FldName='" & params(0) & "' AND TableName='" & params(1) & "'"
                    If fldInfos.Count() = 1 Then
                        Dim id_field As Integer = fldInfos(0)("id")
                        hpr5conn.CallSQL("INSERT INTO schema_field([schema], [field]) VALUES(" & id_schema & ", " & id_field & ")")
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes one field link, given as a FldInfo id, from the named schema; the schema ID is the
    ''' scalar CallSQL returns for the lookup by name.
    ''' </summary>
    Private Sub removeBuiltInSchema(hpr5conn As clsConn, name As String, fldNr As String)
        Dim sqlSchemaId As Integer = hpr5conn.CallSQL("SELECT id FROM impExpSchema WHERE name='" & name & "'", True)
        hpr5conn.CallSQL("DELETE FROM schema_field WHERE schema=" & sqlSchemaId & " and field=" & fldNr)
    End Sub

    ''' <summary>
    ''' Adds links for the given fields to an existing schema without duplicating them. A field
    ''' already linked is left alone, and a missing FldInfo row is first inserted from the entry's
    ''' description, type and lfdnr. A schema name with no stored row changes nothing.
    ''' </summary>
    Private Sub updateBuiltInSchema(hpr5conn As clsConn, name As String, versorgungsart As String, columns As String()())
        Dim mds As clsMultiDS = New clsMultiDS("SELECT id FROM impExpSchema WHERE name='" & name & "'", "impExpSchema", hpr5conn)
        mds.Add("SELECT id, FldName, TableName FROM FldInfo", "FldInfo")
        mds.Add("SELECT * FROM schema_field", "schema_field")
        Dim fldInfo As DataView = mds.DataTable("FldInfo").DefaultView
        Dim schemaField As DataView = mds.DataTable("schema_field").DefaultView

        If mds.DataTable("impExpSchema").Rows.Count() <> 0 Then
            Dim dataRowImpExportSchema As DataRow = mds.DataTable("impExpSchema").Rows(0)
            If mds.DataTable("impExpSchema").Rows.Count() = 1 Then
                Dim id_schema As Integer = mds.DataTable("impExpSchema").Rows(0)("ID")
                For Each params As String() In columns
                    fldInfo.RowFilter = "FldName='" & params(0) & "' AND TableName='" & params(1) & "'"
                    If fldInfo.Count() = 1 Then
                        Dim id_field As Integer = fldInfo(0)("id")
                        ' The schema_field snapshot was read once at the start, so it shows
                        ' whether the link existed before this call.
                        schemaField.RowFilter = "schema=" & id_schema & " and field=" & id_field
                        If schemaField.Count() = 0 Then
                            hpr5conn.CallSQL("INSERT INTO schema_field([schema], [field]) VALUES(" & id_schema & ", " & id_field & ")")
                        End If
                    Else
                        hpr5conn.CallSQL("INSERT INTO FldInfo(FldName, FldDescription, TableName, Datentyp, LfdNr) VALUES('" & params(0) & "', '" & params(2) & "', '" & params(1) & "', '" & params(3) & "', " & params(4) & ")")
                        ' The new FldInfo row's id is read back by FldName and TableName because
                        ' the database assigns it.
                        Dim id_field As Integer = hpr5conn.CallSQL("select id from FldInfo where FldName='" & params(0) & "' AND TableName='" & params(1) & "'", True)
                        hpr5conn.CallSQL("INSERT INTO schema_field([schema], [field]) VALUES(" & id_schema & ", " & id_field & ")")
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 below 100, otherwise max divided by 100 and converted to Integer. The division is
    ''' floating point and the conversion rounds half to even, so 199 gives 2, 250 gives 2 and 350
    ''' gives 4.
    ''' </summary>
    Public Function getFaktor(max As Integer) As Integer
        If max < 100 Then
            Return 1
        End If
        Return max / 100
    End Function

End Module
