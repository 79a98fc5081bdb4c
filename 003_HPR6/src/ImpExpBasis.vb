Imports System.ComponentModel

''' <summary>
''' Abstract base for import and export jobs that run on a BackgroundWorker, with subclasses
''' supplying validate, doImport and doExport. The caller sets the properties before the worker
''' starts, and the subclass reads them during the run. When the worker raises DoWork, doAction
''' picks the export or import routine from the Export flag and stores the returned text in
''' Ergebnis. buildFilterString turns a Filter into a WHERE clause that subclasses can append to
''' their queries.
''' </summary>
Public MustInherit Class ImpExpBasis
    Public Enum enLoeschLogik
        AllePersonenLoeschen = 0
        AllePersonenUndAlleMandantenLoeschen = 1
        AllePersonenDesImportiertenMandantenLoeschen = 2
        NichtsLoeschen = 3
    End Enum
    Private lstColumns As List(Of Column)
    Private dictVorgaben As Dictionary(Of Column, String)
    Private strPfad As String
    Private strSeparator As String
    Private enumLoeschLogik As enLoeschLogik
    Private boolPersonenAnlegen As Boolean
    Private strErgebnis As String
    Private tmpFilter As Filter = Nothing
    Public MustOverride Function validate() As String
    Private boolExport As Boolean
    ''' <summary>
    ''' Declared WithEvents so that assigning it in the constructor attaches doAction through its
    ''' Handles clause.
    ''' </summary>
    Protected WithEvents worker As BackgroundWorker

    ''' <summary>
    ''' Columns may stay Nothing. Pfad starts empty, while Separator and Filter stay Nothing until
    ''' they are assigned.
    ''' </summary>
    Public Sub New(worker As BackgroundWorker, Optional columns As List(Of Column) = Nothing)
        Me.worker = worker
        Me.lstColumns = columns
        Me.dictVorgaben = New Dictionary(Of Column, String)
        Me.strPfad = ""
    End Sub

    Public ReadOnly Property BackgroundWorker As BackgroundWorker
        Get
            Return Me.worker
        End Get
    End Property
    Public Property Columns As List(Of Column)
        Get
            Return Me.lstColumns
        End Get
        Set(value As List(Of Column))
            Me.lstColumns = value
        End Set
    End Property
    Public Property Vorgaben As Dictionary(Of Column, String)
        Get
            Return Me.dictVorgaben
        End Get
        Set(value As Dictionary(Of Column, String))
            Me.dictVorgaben = value
        End Set
    End Property
    Public Property Pfad As String
        Get
            Return Me.strPfad
        End Get
        Set(value As String)
            Me.strPfad = value
        End Set
    End Property
    Public Property Separator As String
        Get
            Return Me.strSeparator
        End Get
        Set(value As String)
            Me.strSeparator = value
        End Set
    End Property
    Public Property LoeschLogik As enLoeschLogik
        Get
            Return Me.enumLoeschLogik
        End Get
        Set(value As enLoeschLogik)
            Me.enumLoeschLogik = value
        End Set
    End Property
    Public Property PersonenAnlegen As Boolean
        Get
            Return Me.boolPersonenAnlegen
        End Get
        Set(value As Boolean)
            Me.boolPersonenAnlegen = value
        End Set
    End Property
    Public Property Ergebnis As String
        Get
            Return Me.strErgebnis
        End Get
        Set(value As String)
            Me.strErgebnis = value
        End Set
    End Property
    Public Property Filter As Filter
        Get
            Return Me.tmpFilter
        End Get
        Set(value As Filter)
            Me.tmpFilter = value
        End Set
    End Property
    Public Property Export As Boolean
        Get
            Return Me.boolExport
        End Get
        Set(value As Boolean)
            Me.boolExport = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the result to an empty string rather than Nothing.
    ''' </summary>
    Public Sub clearResults()
        Me.Ergebnis = ""
    End Sub
    Protected MustOverride Function doImport() As String
    Protected MustOverride Function doExport() As String
    ''' <summary>
    ''' Runs on the worker thread and reads Export only once, so Export must be set before
    ''' RunWorkerAsync. The result goes only into Ergebnis, not into e.Result.
    ''' </summary>
    Public Sub doAction(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles worker.DoWork
        If Me.Export Then
            Me.Ergebnis = Me.doExport
        Else
            Me.Ergebnis = Me.doImport
        End If
    End Sub

    ''' <summary>
    ''' Returns either an empty string or text starting with " WHERE ", which a caller can append
    ''' straight after a FROM clause.
    ''' </summary>
    Protected Function buildFilterString(filter As Filter) As String
        Dim strReturn As String = " WHERE "
        If filter IsNot Nothing Then
            'Filter bilden:
            Dim lstPers As List(Of String) = New List(Of String)
            ' Explicit person ids take precedence, and groups are consulted only when Personen is
            ' Nothing or empty.
            If filter.Personen Is Nothing = False AndAlso filter.Personen.Count > 0 Then
                For Each pers As Integer In filter.Personen
                    lstPers.Add(pers.ToString)
                Next
            Else
                Dim lstGrp As List(Of String) = New List(Of String)
                If filter.Gruppen IsNot Nothing Then
                    For Each g As Integer In filter.Gruppen
                        lstGrp.Add(g.ToString)
                    Next
                    If lstGrp.Count > 0 Then
                        ' Collects the ids of every Person whose mid is one of the given groups,
                        ' through hpr5conn.
                        Dim dat As clsMultiDS = New clsMultiDS("SELECT id FROM Person WHERE mid in (" & Join(lstGrp.ToArray, ",") & ")", "Person", hpr5conn, False, Nothing, False)
                        For Each dr As DataRow In dat.DataTable("Person").Rows
                            lstPers.Add(CStr(dr.Item("id")))
                        Next
                        dat = Nothing
                    Else
                        ' Nothing means no id condition at all, unlike an empty list.
                        lstPers = Nothing
                    End If
                Else
                    lstPers = Nothing
                End If
            End If

            If lstPers IsNot Nothing Then
                If lstPers.Count > 0 Then
                    strReturn &= "id in (" & Join(lstPers.ToArray, ",") & ") "
                Else
                    ' Groups were given but matched no persons, so a condition matching nothing is
                    ' added. For example, Gruppen {3} with no members yields " WHERE 1=0 ".
                    strReturn &= "1=0 "
                End If
            End If
            ' The value is used as one SQL literal, with single quotes doubled. For example,
            ' O'Neil becomes 'O''Neil'.
            If filter.Personengruppen.Trim <> "" Then
                ' A clause ending in "WHERE " means no condition has been added yet, so no AND is
                ' needed.
                If strReturn.EndsWith("WHERE ") Then
                    strReturn &= "Personengruppe='" & filter.Personengruppen.Replace("'", "''") & "' "
                Else
                    strReturn &= " AND Personengruppe='" & filter.Personengruppen.Replace("'", "''") & "' "
                End If
            End If
            If filter.Query.Trim <> "" Then
                If strReturn.EndsWith("WHERE ") Then
                    ' The query text is appended verbatim as raw SQL.
                    strReturn &= filter.Query
                Else
                    strReturn &= " AND " & filter.Query
                End If
            End If
        End If
        ' This covers a Nothing filter or one that added nothing. For example, Personen {5,7} with
        ' Personengruppen "A" gives " WHERE id in (5,7)  AND Personengruppe='A' ", while an empty
        ' filter gives "".
        If strReturn.EndsWith("WHERE ") Then
            strReturn = ""
        End If
        Return strReturn
    End Function
End Class
