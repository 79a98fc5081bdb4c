''' <summary>
''' Loads, saves and deletes named import/export schemas kept in the IESchemas table, and fills a
''' field-selection grid from the FldInfo table. ladeSchemas turns each stored name into an
''' ImpExpGenerell keyed by that name. saveSchema writes a schema's name, path, separator, person
''' flag and comma-joined column names back as either a new or an updated row, and loescheSchema
''' removes rows by name. ladeSpaltenInGrid checks each FldInfo field against the live table columns
''' and picks its visibility from global flags, then hands it to addFieldToGrid, which applies the
''' Baustein flags and fills the cells. The Column, Filter and ImpExpAltersteilzeit classes hold the
''' column lists, filters and a fixed column set that these schemas use.
''' </summary>
Module EigeneSchemas

    ' Läd alle eigenen Schemas aus SQL DB und legt diese in dict ab
    Function ladeSchemas(ByVal dict As Dictionary(Of String, ImpExpBasis), ByVal worker As System.ComponentModel.BackgroundWorker) As Dictionary(Of String, ImpExpBasis)

        ' Only the names are read; each ImpExpGenerell is built from its name alone.
        Dim rs As New clsMultiDS("SELECT schName FROM IESchemas", "IESchemas", hpr5Conn)
        Dim strName As String
        For Each dr As DataRow In rs.DataTable("IESchemas").Rows
            strName = dr.Item("schName").ToString.Trim
            ' Names are trimmed before use as keys, so Dictionary.Add throws on a name already
            ' present in dict or on two stored names that trim to the same text. Rows after that
            ' one are then not loaded. Every schema gets the same worker.
            dict.Add(strName, New ImpExpGenerell(worker, strName))
        Next

        ' The caller's dictionary is filled in place and handed back, not copied.
        Return dict
    End Function

    ' Speichert das Schema indb
    Sub saveSchema(ByVal schema As ImpExpGenerell)

        ' Quotes in the name are doubled so it stays inside the SQL literal, e.g. O'Neil becomes
        ' O''Neil. All columns are selected so the found row can be edited and written back.
        Dim rs As New clsMultiDS("SELECT * FROM IESchemas WHERE schName='" & Replace(schema.Name, "'", "''") & "'", "IESchemas", hpr5Conn)
        Dim tbl As DataTable = rs.DataTable("IESchemas")

        Dim dr As DataRow
        Dim dt As DataTable
        Dim blAdd As Boolean = False

        ' No match means a new row is created. Otherwise only the first matching row is changed,
        ' even if the name is stored more than once.
        If tbl.Rows.Count = 0 Then
            dr = tbl.NewRow
            blAdd = True
        Else
            dr = tbl.Rows(0)
        End If

        Dim strField As String = ""
        ' Each name is followed by a comma, so columns a and b give "a,b," with a trailing comma,
        ' and an empty list gives "".
        For Each f As Column In schema.Columns
            strField = strField & f.ColumnName & ","
        Next

        ' Daten aus Felder zusammenbasteln
        With dr
            .Item("schName") = schema.Name
            .Item("schTextDatei") = schema.Pfad
            .Item("schTrenn") = schema.Separator
            .Item("schPersAnlegen") = schema.PersonenAnlegen
            .Item("schFields") = strField
        End With

        ' Only a newly created row must be added; an existing row was edited inside the table
        ' already.
        If blAdd Then rs.DataTable("IESchemas").Rows.Add(dr)

        ' The insert or update reaches the database only through this Update on the IESchemas
        ' table.
        rs.Update("IESchemas")
    End Sub

    ' Löscht das Schema 
    Sub loescheSchema(schema As ImpExpGenerell)
        ' Uses the same quote doubling as saveSchema and removes every row with that name.
        hpr5Conn.CallSQL("DELETE FROM IESchemas WHERE schName='" & Replace(schema.Name, "'", "''") & "'", False, False)
    End Sub

    ' Läd alle Spalten aus freie Auswertung in das DataGrid rein
    Function ladeSpaltenInGrid(ByVal grdFelder As DataGridView, Optional ByVal dt As DataTable = Nothing) As DataTable
        ' Any exception inside the loop ends it. Rows already added stay in the grid, and the
        ' message below is shown whatever the cause.
        Try
            Dim rs As clsMultiDS
            ' A caller-supplied dt is used as given. Otherwise non-excluded FldInfo rows are read
            ' in lfdnr order from the system connection.
            If dt Is Nothing Then
                rs = New clsMultiDS("Select * from FldInfo where FldExcluded = false order by lfdnr", "FldInfo", systemtabellen.hpr5SystemConn)
                dt = rs.DataTable("FldInfo")
            End If

            ' Clearing first keeps repeated calls from stacking duplicate rows.
            grdFelder.Rows.Clear()

            ' WHERE 1=2 returns no rows, only the table's columns, which is all the Contains check
            ' below needs.
            Dim rsDummy As New clsMultiDS("SELECT * FROM Person WHERE 1=2", "Person", GlobalVars.hpr5Conn)

            For Each dr As DataRow In dt.Rows
                ' Each table named in FldInfo is loaded once into rsDummy and reused for later
                ' fields of the same table.
                Dim tbl As DataTable = rsDummy.DataTable(dr("TableName"))
                If tbl Is Nothing Then
                    rsDummy.Add("SELECT * FROM " + dr("TableName") + " WHERE 1=2", dr("TableName"))
                    tbl = rsDummy.DataTable(dr("TableName"))
                End If

                ' Fields with no matching column in the database table get no grid row at all.
                If tbl.Columns.Contains(dr("FldName")) = False Then Continue For

                ' PersDyn fields are added hidden whenever glob_NurAtz or glob_NurJubi is set,
                ' whatever their name.
                If dr("TableName") = "PersDyn" And (GlobalVars.glob_NurAtz Or GlobalVars.glob_NurJubi) Then
                    addFieldToGrid(dr, False, grdFelder)
                ElseIf dr("TableName") = "PersErg" Then
                    ' Prefixing "" turns a DBNull field name into "" so the Select Case can
                    ' compare it.
                    Select Case "" & dr("FldName")
                        Case "ErgBarwertATZFJ", "ErgBarwertATZ", "ErgZinsATZ"
                            addFieldToGrid(dr, glob_atz, grdFelder)
                        Case "ErgKoPraemieBeihilfe", "ErgBarwertBeihilfe", "ErgTeilwertBeihilfeFJ", "ErgTeilwertBeihilfe",
                           "ErgBeihilfePHerkunft", "ErgBeihilfePBetrag", "ErgBeihilfeVHerkunft", "ErgBeihilfeVBetrag"
                            addFieldToGrid(dr, glob_beih, grdFelder)
                        Case Else
                            ' Other PersErg fields are hidden only in glob_NurAtz mode.
                            addFieldToGrid(dr, Not glob_NurAtz, grdFelder)
                    End Select
                Else
                    Select Case "" & dr("FldName")

                        Case "BeihilfeVJN", "BeihilfeVBetrag", "BeihilfePJN", "BeihilfePBetrag",
                        "ErgBeihilfeVBetrag", "ErgBeihilfeVHerkunft", "ErgBeihilfePBetrag", "ErgBeihilfePHerkunft",
                        "ErgTeilwertBeihilfe", "ErgTeilwertBeihilfeFJ", "ErgKoPraemieBeihilfe", "ErgBarwertBeihilfe", "ErgZinsBeihilfe"
                            addFieldToGrid(dr, glob_beih, grdFelder)

                        Case "ZusatzInfo1"
                            ' The label from the system parameter is written into the source row
                            ' itself, so a caller-supplied dt is changed as well.
                            dr("FldDescription") = sysparFNC.getSysPar("BeschriftungZusatz1", "Zusatzinformation1")
                            addFieldToGrid(dr, True, grdFelder)

                        Case "ZusatzInfo2"
                            dr("FldDescription") = sysparFNC.getSysPar("BeschriftungZusatz2", "Zusatzinformation2")
                            addFieldToGrid(dr, True, grdFelder)

                        Case "ATZJN", "VertragsDatum", "BeginnArbeitsphase", "BeginnFreistellungsPhase", "BruttoTeilzeitGehalt",
                             "EinmalAufwand", "ZusatzbeitragGRV", "SVBeitraege", "AufstockungsBetrag",
                             "ATZBerArt", "ErgBarwertATZ", "ErgBarwertATZFJ", "ErgZinsATZ", "ATZRentenEintritt"
                            addFieldToGrid(dr, glob_atz, grdFelder)

                        ' Rows with an empty or null field name are skipped here and get no grid
                        ' row.
                        Case ""
                            Continue For

                        Case "GebDatPartner", "DatumErstZugang", "DatumAnrBeg", "DatumZusage", "DatumAbgang", "AbgangAusBv",
                             "Versorgungsart", "Personengruppe", "KuerzErrechnen", "Kuerzfaktor",
                             "RgfGehaltErrechnen", "RgfGehaltEingabe",
                             "Familienzuschlag", "Laufbahn", "Besoldungsgruppe", "Zulage"
                            addFieldToGrid(dr, Not glob_NurAtz, grdFelder)

                        Case "EndeAmtszeit", "FinBeg", "RenteBis", "AnzZahlungen", "AnrSVProzent", "AnrSVJahre"
                            addFieldToGrid(dr, Not glob_NurAtz, grdFelder)
                        ' Any field not listed above is passed as visible, though its Baustein
                        ' value can still hide it in addFieldToGrid.
                        Case Else
                            addFieldToGrid(dr, True, grdFelder)
                    End Select
                End If

            Next
        Catch ex As Exception
            ' The message always names the database, even when the failure came from the grid or a
            ' missing column.
            MsgBox("Die Datenbank kann nicht geöffnet werden", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try

        ' Nothing is returned in every path; the result is the filled grid.
        Return Nothing
    End Function

    ' Fügt einen Datensatz in Datagrid rein
    Private Sub addFieldToGrid(ByVal dr As DataRow, ByVal visible As Boolean, ByVal grdFelder As DataGridView)
        ' Rows.Add returns the index of the new row, which is used for every cell below.
        Dim newrow As Integer = grdFelder.Rows.Add

        ' A False from the caller always hides the row. Baustein is checked only when the caller
        ' passed True, so either step can hide a field but neither can show one the other hid.
        If visible = False Then
            grdFelder.Rows(newrow).Visible = False
        Else
            ' Without a Baustein column, or with an empty or unknown Baustein value, the row stays
            ' visible.
            If dr.Table.Columns.Contains("Baustein") Then
                Select Case dr("Baustein").ToString
                    Case "ATZ"
                        grdFelder.Rows(newrow).Visible = glob_atz
                    Case "Beih"
                        grdFelder.Rows(newrow).Visible = glob_beih
                    Case "Beamt"
                        grdFelder.Rows(newrow).Visible = glob_beamt
                    Case "modifyRT"
                        grdFelder.Rows(newrow).Visible = glob_RTModify
                    Case "Jubi"
                        grdFelder.Rows(newrow).Visible = glob_Jubilaeum
                    Case "TORLALIN"
                        grdFelder.Rows(newrow).Visible = PrConst.TORLALINVersion
                    Case "Vergleich"
                        grdFelder.Rows(newrow).Visible = glob_7jahreZins
                    Case ""
                        grdFelder.Rows(newrow).Visible = True
                    Case Else
                        grdFelder.Rows(newrow).Visible = True
                End Select
            Else
                grdFelder.Rows(newrow).Visible = True
            End If
        End If

        grdFelder.Rows(newrow).Height = 21
        ' DBNull gives "" from ToString, so a null description also falls back to showing the
        ' field name.
        If dr("FldDescription").ToString.Length = 0 Then
            grdFelder.Rows(newrow).Cells(1).Value = dr("FldName")
        Else
            grdFelder.Rows(newrow).Cells(1).Value = dr("FldDescription")
        End If
        ' Cells 2 to 4 carry name, table and data type unchanged so later code can map a chosen
        ' row back to its field.
        grdFelder.Rows(newrow).Cells(2).Value = dr("FldName")
        grdFelder.Rows(newrow).Cells(3).Value = dr("TableName")
        grdFelder.Rows(newrow).Cells(4).Value = dr("DatenTyp")
        ' A missing lfdNr takes the grid's RowCount, which already includes this row. With two
        ' rows added before, the value is 3, or one more if the grid shows a new-row line.
        If "" & dr("lfdNr") = "" Then
            grdFelder.Rows(newrow).Cells(5).Value = grdFelder.RowCount
        Else
            grdFelder.Rows(newrow).Cells(5).Value = dr("lfdNr")
        End If

        ' PersNr and Mitglied are checked and locked in column 0 so they cannot be left out of a
        ' selection.
        If dr("FldName") = "PersNr" Or dr("FldName") = "Mitglied" Then
            grdFelder.Rows(newrow).Cells(0).Value = True
            grdFelder.Rows(newrow).Cells(0).ReadOnly = True
        End If
    End Sub
End Module

' Dieses Class stellt die Spalten da, die die Benutzer evtl. verwenden wollen
Public Class Column
    ''' <summary>
    ''' All three parts default to empty strings. Table and Label travel with the column, but
    ''' saveSchema stores only ColumnName.
    ''' </summary>
    Sub New(Optional ByVal table As String = "", Optional ByVal column As String = "", Optional ByVal label As String = "")
        Me.Table = table
        Me.ColumnName = column
        Me.Label = label
    End Sub

    Private strTable As String

    Public Property ColumnName As String
        Get
            Return strColumn
        End Get
        Set(value As String)
            strColumn = value
        End Set
    End Property
    Private strColumn As String
    Public Property Table() As String
        Get
            Return strTable
        End Get
        Set(value As String)
            strTable = value
        End Set
    End Property
    Public Property Label() As String
        Get
            Return strLabel
        End Get
        Set(value As String)
            strLabel = value
        End Set
    End Property
    Private strLabel As String
End Class

' Dieses Klasse definiert die Filter des jeweiligen Schemas
Public Class Filter
    ''' <summary>
    ''' Gruppen and Personen start as empty lists so items can be added without a null check. Query
    ''' has no default and is Nothing until set.
    ''' </summary>
    Public Property Personengruppen As String = ""
    Public Property Gruppen As List(Of Integer) = New List(Of Integer)
    Public Property Personen As List(Of Integer) = New List(Of Integer)
    Public Property Query() As String
        Get
            Return strQuery
        End Get
        Set(value As String)
            strQuery = value
        End Set
    End Property
    Private strQuery As String
End Class

Public Class ImpExpAltersteilzeit
    Inherits ImpExpBasis

    ''' <summary>
    ''' Every instance starts with a semicolon separator, person creation switched on and the fixed
    ''' column list below.
    ''' </summary>
    Sub New(ByVal worker As System.ComponentModel.BackgroundWorker)
        MyBase.New(worker)
        Me.Separator = ";"
        Me.PersonenAnlegen = True
        Me.fuegeSpaltenHinzu()
    End Sub

    ''' <summary>
    ''' doExport, doImport and validate return Ergebnis as it stands, without touching any of the
    ''' columns.
    ''' </summary>
    Protected Overrides Function doExport() As String

        Return Ergebnis

    End Function
    Protected Overrides Function doImport() As String

        Return Ergebnis

    End Function

    Public Overrides Function validate() As String
        Return Ergebnis
    End Function

    Private Sub fuegeSpaltenHinzu()
        ' A new list replaces any Columns set by the base class. The order of the Adds below is
        ' the order of Columns and of the comma-joined string saveSchema stores.
        Columns = New List(Of Column)

        Columns.Add(New Column("Mandant", "mnr", "Mandantennummer"))
        Columns.Add(New Column("Mandant", "orgeinheit", "Organisationseinheit"))
        Columns.Add(New Column("Mandant", "mname", "Name Mandant"))
        Columns.Add(New Column("Mandant", "mstrasse", "Strasse Mandant"))
        Columns.Add(New Column("Mandant", "mplz", "PLZ Mandant"))
        Columns.Add(New Column("Mandant", "mOrt", "Ort Mandant"))
        Columns.Add(New Column("Mandant", "bilanzmonat", "Bilanzmonat"))

        Columns.Add(New Column("Person", "persnr", "Personennummer"))
        Columns.Add(New Column("Person", "gebdat", "Geburtsdatum"))
        Columns.Add(New Column("Person", "geschlecht", "Geschlecht"))
        Columns.Add(New Column("Person", "pname", "Name Person"))
        Columns.Add(New Column("Person", "pvorname", "Vorname Person"))
        ' Here the labels differ from the column names: pstrasse, pplz and port are shown as
        ' Zusatzinfo 1, 2a and 2b.
        Columns.Add(New Column("Person", "pstrasse", "Zusatzinfo 1"))
        Columns.Add(New Column("Person", "pplz", "Zusatzinfo 2a"))
        Columns.Add(New Column("Person", "port", "Zusatzinfo 2b"))
        Columns.Add(New Column("Person", "anspruchsart", "Anspruchsart"))
        Columns.Add(New Column("Person", "eintrittsdatum", "Eintrittsdatum"))
        Columns.Add(New Column("Person", "austrittsdatum", "Austrittsdatum"))
        Columns.Add(New Column("Person", "zusagedatum", "Zusagedatum"))
        Columns.Add(New Column("Person", "laufbahn", "Laufbahn"))
        Columns.Add(New Column("Person", "bsg", "Besoldungsgruppe"))
        Columns.Add(New Column("Person", "fam", "Familienzuschlag"))
        Columns.Add(New Column("Person", "zulage", "Zulage"))
        Columns.Add(New Column("Person", "rgf", "Rgf. Gehalt"))
        Columns.Add(New Column("Person", "anrJahreGRV", "Anrechnungsjahre GRV"))
        Columns.Add(New Column("Person", "anrfaktorGRV", "Anrechnungsfaktor GRV"))
        Columns.Add(New Column("Person", "anrBeginn", "Anrechnungsbeginn"))
        ' Besides Mandant and Person, single columns come from PersTZ, PersDyn and PersJub.
        Columns.Add(New Column("PersTZ", "teilzeitdaten", "Teilzeitdaten"))
        Columns.Add(New Column("Person", "kz", "Kürzungsfaktor"))
        Columns.Add(New Column("Person", "anzZahlungen", "Rentenzahl"))
        Columns.Add(New Column("PersDyn", "arwert", "Rentenhöhe"))
        Columns.Add(New Column("Person", "renteAb", "Rente ab"))
        Columns.Add(New Column("Person", "beihilfeJN", "Beihilfe"))
        Columns.Add(New Column("Person", "hblFaktor", "HBL-Faktor"))
        Columns.Add(New Column("Person", "vertragsdatum", "Vertragsdatum"))
        Columns.Add(New Column("Person", "arbeitsphase", "Beginn Arbeitsphase"))
        Columns.Add(New Column("Person", "freiphase", "Beginn Freistellungsphase"))
        Columns.Add(New Column("Person", "bruttoATZ", "Brutto Teilzeitgehalt"))
        Columns.Add(New Column("Person", "svATZ", "SV Beiträge"))
        Columns.Add(New Column("Person", "aufstGehalt", "Aufstockungsbetrag"))
        Columns.Add(New Column("Person", "aufstGRV", "Zusatzbeitrag GRV"))
        Columns.Add(New Column("Person", "einmalaufwand", "Einmalaufwand"))
        Columns.Add(New Column("Person", "ATZvariante", "ATZ Berechnungsvariante"))
        Columns.Add(New Column("Person", "WaisenEndalter", "Waisenendalter"))
        Columns.Add(New Column("Person", "rentenEintrittATZ", "Renteneintrittsdatum ATZ"))

        Columns.Add(New Column("PersJub", "Jubi", "Jubiläumsrückstellung"))
        Columns.Add(New Column("Person", "Beteiligungsfaktor", "Beteiligungsfaktor"))

        Columns.Add(New Column("Person", "mbl", "Bundesland Mandant"))
        Columns.Add(New Column("Person", "rechenzins", "Rechenzins"))
        Columns.Add(New Column("Person", "zinsATZ", "Rechenzins für ATZ"))
        Columns.Add(New Column("Person", "atzAnzZahlungen", "Anzahl Zahlungen ATZ"))

        ' Beihilfe appears as beihilfeJN above and again as separate BeihilfeV and BeihilfeP
        ' entries for the insured person and the partner.
        Columns.Add(New Column("Person", "BeihilfeV", "Beihilfe Versicherter"))
        Columns.Add(New Column("Person", "BeihilfeP", "Beihilfe Partner"))
        Columns.Add(New Column("Person", "Wahldatum", "Wahldatum"))
        Columns.Add(New Column("Person", "hinweis", "Hinweis"))
    End Sub

End Class
