''' <summary>
''' Keeps a code/value settings table (Syspar) in memory and reads and writes it by Code. initSysPar
''' loads the rows into dtSysPar through a clsMultiDS and builds a Collection keyed by Code. The
''' getSysPar overloads check columns of dtRG and dtRGa first and then fall back to the Collection
''' or the table. The setSysPar overloads change dtSysPar in memory, or write straight to the
''' database when no table is loaded. saveSysPar writes the memory table back; if that fails, it
''' merges the rows into freshly read ones, and closeSysPar saves before dropping both references.
''' </summary>
Module sysparFNC
    ''' <summary>
    ''' Holds the adapter whose Update writes dtSysPar back; it is Nothing until initSysPar succeeds
    ''' and again after closeSysPar.
    ''' </summary>
    Private mdsSyspar As clsMultiDS   'wird nur zum Speichern des Recordset gebraucht
    ''' <summary>
    ''' When this is Nothing, getSysPar returns defaults and the string overload of setSysPar writes
    ''' directly to the database.
    ''' </summary>
    Friend dtSysPar As DataTable                    'wird wirklich gebraucht während Laufzeit
    ''' <summary>
    ''' Built once at load time; later setSysPar calls do not refresh it.
    ''' </summary>
    Private colAllItems As Collection

    ''' <summary>
    ''' conn falls back to hpr5conn. A SQLBestand of -1 or lower selects rows whose SQLBestand is
    ''' Null, and on an ACCESS server every row loads regardless of SQLBestand.
    ''' </summary>
    Friend Sub initSysPar(SQLBestand As String, Optional ByVal conn As clsConn = Nothing)
        If conn Is Nothing Then conn = hpr5conn
        Try

            If conn Is Nothing Then
                MsgBox("Noch keine Datenbank geöffnet", MsgBoxStyle.Information, header)
                Return
            End If

            Dim sql_string As String
            If conn.server = serverTyp.ACCESS Then
                sql_string = "Select * from Syspar ORDER BY id"
            Else
                If SQLBestand > -1 Then
                    sql_string = "Select * from Syspar WHERE SQLBestand=" & SQLBestand & " ORDER BY id"
                Else
                    sql_string = "Select * from Syspar WHERE SQLBestand is Null ORDER BY id"
                End If
            End If
            mdsSyspar = New clsMultiDS(sql_string, "Syspar", conn, False, Nothing, True)

            dtSysPar = mdsSyspar.DataTable("Syspar")

            ' Must follow the assignment of dtSysPar, because fillSysParAllItems iterates that
            ' table.
            colAllItems = fillSysParAllItems()
        Catch ex As Exception
            MsgBox("Fehler in Zeile 65: " & ex.Message, MsgBoxStyle.Information, header)
        End Try

    End Sub
    ''' <summary>
    ''' Collection.Add throws on a duplicate key, and the per-row Try skips it. With rows ordered by
    ''' id, the first row for each Code wins.
    ''' </summary>
    Private Function fillSysParAllItems() As Collection
        Dim allitems As New Collection
        For Each dr As DataRow In dtSysPar.Rows
            Try
                allitems.Add(dr("Wert"), dr("Code") & "")
            Catch ex As Exception
            End Try
        Next
        Return allitems
    End Function
    ''' <summary>
    ''' The whole loop shares one Try, so the first duplicate Code ends it and returns the rows
    ''' collected so far. If dtSysPar is Nothing, an empty Collection is returned.
    ''' </summary>
    Friend Function getSysParAllItems() As Collection

        Dim allitems As New Collection
        Try
            For Each dr As DataRow In dtSysPar.Rows
                allitems.Add(dr("Wert"), dr("Code") & "")
            Next
        Catch ex As Exception
        End Try
        Return allitems
    End Function

    ''' <summary>
    ''' Columns of dtRG, then dtRGa, take precedence over Syspar, and the debugger stops there when
    ''' isEntwUmgebung. A Nothing col falls through to the table-lookup overload.
    ''' </summary>
    Friend Function getSysPar(ByVal name As String, ByVal col As Collection, Optional ByVal defaultWert As String = "") As String
        If dtRG IsNot Nothing Then
            If dtRG.Columns.Contains(name) Then
                If isEntwUmgebung Then Stop
                Return getSettetRG(name, defaultWert)
            ElseIf dtRGa.Columns.Contains(name) Then
                If isEntwUmgebung Then Stop
                Return getDrRGa(name, defaultWert)
            End If
        End If

        If col Is Nothing Then Return getSysPar(name, defaultWert)

        If col.Contains(name) Then
            ' Appending "" turns a Nothing entry into an empty string.
            Return col(name) & ""
        End If
        Return defaultWert

    End Function
    Friend Function getSysPar(ByVal name As String, Optional ByVal defaultWert As String = "") As String
        If dtRG IsNot Nothing Then
            If dtRG.Columns.Contains(name) Then
                If isEntwUmgebung Then Stop
                Return getSettetRG(name, defaultWert)
            ElseIf dtRGa.Columns.Contains(name) Then
                If isEntwUmgebung Then Stop
                Return getDrRGa(name, defaultWert)
            End If
        End If

        Try
            If dtSysPar Is Nothing Then Return defaultWert
            ' Any exception from the filter expression or the conversion below is swallowed, and
            ' the default is returned.
            Dim drarr As DataRow() = dtSysPar.Select("code='" & name & "'")
            If drarr.Length = 0 Then Return defaultWert
            ' Only the first matching row is used. A DBNull Wert cannot convert to String, so the
            ' Catch returns defaultWert instead.
            Return drarr(0)("Wert")
        Catch ex As Exception
        End Try
        Return defaultWert
    End Function

    ''' <summary>
    ''' Changes only the in-memory dtSysPar, so it needs initSysPar to have loaded the table.
    ''' Nothing reaches the database until saveSysPar runs.
    ''' </summary>
    Public Sub setSysPar(ByVal parameters As Dictionary(Of String, Object))

        For Each kvp In parameters

            If String.IsNullOrWhiteSpace(kvp.Key) Then Continue For
            If dtRG IsNot Nothing Then
                If dtRG.Columns.Contains(kvp.Key) AndAlso isEntwUmgebung Then Stop
            End If
            If dtRGa IsNot Nothing Then
                If dtRGa.Columns.Contains(kvp.Key) AndAlso isEntwUmgebung Then Stop
            End If
            ' The match on Code is exact, so the key must equal a stored Code to update it rather
            ' than add a new row.
            Dim drarr As DataRow() = dtSysPar.Select("Code = '" & kvp.Key & "'")

            Dim wert As String = ""
            ' Both Nothing and DBNull are stored as an empty string.
            If kvp.Value Is DBNull.Value Or kvp.Value Is Nothing Then
                wert = ""
            Else
                ' Truncation comes before Trim. A 60-character value keeps its first 50 characters
                ' (255 for LANNERENVersion) and may get shorter after trimming.
                wert = Mid(kvp.Value, 1, IIf(LANNERENVersion, 255, 50)).Trim
            End If

            If drarr.Length = 0 Then 'neuen Wert anlegen
                Dim dr As DataRow = dtSysPar.NewRow
                dr("Code") = kvp.Key
                dr("Wert") = wert
                If dtSysPar.Columns.IndexOf("SQLBestand") <> -1 Then
                    ' The SQLBestand in scope here is not a parameter. A value of -1 or lower
                    ' stores Null, and the column is rewritten on updates as well as inserts.
                    dr("SQLBestand") = IIf(SQLBestand > -1, SQLBestand, DBNull.Value)
                End If
                dtSysPar.Rows.Add(dr)
            Else                                    'wert updaten
                Dim dr As DataRow = drarr(0)
                dr("Wert") = wert
                If dtSysPar.Columns.IndexOf("SQLBestand") <> -1 Then
                    dr("SQLBestand") = IIf(SQLBestand > -1, SQLBestand, DBNull.Value)
                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' With no loaded table, the row is read by Code and written back at once. Otherwise only
    ''' dtSysPar changes, and saving waits for saveSysPar.
    ''' </summary>
    Friend Sub setSysPar(ByVal name As String, ByVal param As String)
        Try
            If dtRG IsNot Nothing Then
                If dtRG.Columns.Contains(name) AndAlso isEntwUmgebung Then Stop
            End If
            If dtRGa IsNot Nothing Then
                If dtRGa.Columns.Contains(name) AndAlso isEntwUmgebung Then Stop
            End If
            If dtSysPar Is Nothing Then
                If hpr5conn Is Nothing Then
                    MsgBox("Noch keine Datenbank geöffnet", MsgBoxStyle.Information, header)
                    Return
                End If
                Dim sqlstring As String

                If SQLBestand > -1 Then
                    ' Doubling single quotes keeps a name such as O'X inside the SQL string
                    ' literal.
                    sqlstring = "select * from syspar WHERE SQLBestand=" & SQLBestand & " AND Code='" & Replace(name, "'", "''") & "'"
                Else
                    sqlstring = "Select * from Syspar where Code='" & Replace(name, "'", "''") & "'"
                End If
                'mit Multiparameter arbeiten da gleichzeitig
                '   lesen und bei Bedarf schreiben
                Dim mdsSys As New clsMultiDS(sqlstring, "Syspar", hpr5conn, False, Nothing, True)
                ' Truncation comes before Trim here too. Unlike the dictionary overload,
                ' LANNERENVersion keeps the full length with no 255 cap.
                If LANNERENVersion = False AndAlso param.Length > 50 Then param = param.Substring(0, 50)

                Dim dt As DataTable = mdsSys.DataTable("Syspar")
                Dim dr As DataRow
                If dt.Rows.Count > 0 Then
                    dr = dt.Rows(0)
                    dr("Wert") = param.Trim
                Else
                    'und INSERT-wert hinzufügen
                    dr = dt.NewRow
                    dr("Wert") = param.Trim
                    dr("Code") = name.Trim
                    ' Only new rows get SQLBestand, and existing rows keep theirs.
                    If SQLBestand > -1 Then dr("SQLBestand") = SQLBestand
                    dt.Rows.Add(dr)
                End If

                ' Writes this single row to the database immediately.
                mdsSys.Update("Syspar")
            Else
                If LANNERENVersion = False AndAlso param.Length > 50 Then param = param.Substring(0, 50)

                Dim dv As DataView = dtSysPar.DefaultView
                ' This filters the table's shared DefaultView, which is why it is cleared again
                ' below.
                dv.RowFilter = "Code='" & name & "'"
                Dim dr As DataRow
                If dv.Count > 0 Then
                    dr = dv(0).Row
                    dr("Wert") = param.Trim
                Else 'neue Sysparvariable
                    dr = dtSysPar.NewRow
                    dr("Wert") = param.Trim
                    dr("Code") = name.Trim
                    If SQLBestand > -1 Then dr("SQLBestand") = SQLBestand
                    dtSysPar.Rows.Add(dr)
                End If
                ' Cleared so that later users of DefaultView see every row again.
                dv.RowFilter = ""
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Speichern von " & name & ": " & ex.Message, MsgBoxStyle.Information, header)
        End Try
    End Sub
    ''' <summary>
    ''' Saving must come first, because the references it uses are dropped afterwards.
    ''' </summary>
    Friend Sub closeSysPar()
        saveSysPar()
        mdsSyspar = Nothing
        dtSysPar = Nothing
    End Sub

    ''' <summary>
    ''' Does nothing when no table was loaded. If the direct Update fails, it re-reads the stored
    ''' rows, overlays every in-memory row by code and writes that merged set.
    ''' </summary>
    Friend Sub saveSysPar()
        If mdsSyspar IsNot Nothing Then
            'wir holen immer das gesamte Recordset neu ab, da sich der Wert 'Release' ändern,
            'bzw. auch versionsabhängig sein kann.
            'Tritt dieses Problem in einem Mehrbenutzer-Netz auf, so gibt es beim Updaten eine Fehlermeldung,
            'daß Datensätze anderweitig geändert/neu angelegt wurden.
            'Dieses Verhalten muß so gewünscht sein. Evtl. muß hier dann eine Ausnahme geprüft werden und
            'besondere Behandlungen behandelt werden.

            Try
                mdsSyspar.Update("Syspar")
            Catch ex As Exception
                'Ausnahme: bei Exception sollte einfach die Änderungen zusammenmischen
                '   merge übernimmt die details nicht.
                Dim sql As String
                ' Unlike initSysPar, a set rechengrundlagen.SQLBestand is checked before the
                ' ACCESS case, and General.hpr5conn is always used.
                If rechengrundlagen.SQLBestand > -1 Then
                    sql = "select * from syspar WHERE SQLBestand=" & rechengrundlagen.SQLBestand
                ElseIf General.hpr5conn.server = serverTyp.ACCESS Then
                    sql = "select * from syspar"
                Else
                    sql = "select * from syspar WHERE SQLBestand is Null"
                End If
                Dim mds As New clsMultiDS(sql, "syspar", General.hpr5conn, False, Nothing, False)
                Dim dt As DataTable = mds.DataTable("syspar")
                Dim dv As DataView = mds.DataTable("syspar").DefaultView
                For Each dr As DataRow In dtSysPar.Rows() 'Liste zu übertragender Werte hat Vorrang, da neuer als gespeicherte Dataset 
                    ' Each memory row is matched to a freshly read row by code. An unmatched code
                    ' becomes a new row in the fresh table.
                    dv.RowFilter = "code='" & dr("code") & "'"
                    Dim drTarget As DataRow
                    If dv.Count = 0 Then
                        drTarget = dt.NewRow
                        ' New rows get SQLBestand only when it is set, and otherwise stay Null.
                        If rechengrundlagen.SQLBestand > -1 Then drTarget("SQLBestand") = rechengrundlagen.SQLBestand
                        dt.Rows.Add(drTarget)
                    Else
                        drTarget = dv(0).Row
                    End If
                    Select Case dr("code").ToString
                        ' Release is only ever raised. The stored value is replaced only when the
                        ' in-memory one compares greater or none is stored, so an older client cannot lower it.
                        Case "Release"
                            'neuester Wert gewinnt: Kein Überschreiben mit alten Kunden ...
                            If IsDBNull(drTarget("wert")) OrElse dr("wert") > drTarget("wert") Then
                                drTarget("wert") = dr("wert")
                                drTarget("code") = dr("code")
                            End If
                        ' Every other code is overwritten by the in-memory value, because that
                        ' list is newer than the stored data.
                        Case Else
                            drTarget("wert") = dr("wert")
                            drTarget("code") = dr("code")
                    End Select
                Next
                ' Rows that exist only in the database are written back unchanged.
                mds.Update("syspar")
            End Try
        End If
    End Sub
End Module
''' <summary>
''' Holds three strings set once by the constructor and exposes them only through getters.
''' </summary>
Public Class HPRVersion
    Dim hpr As String
    Dim kern As String
    Dim beamtenrecht As String
    Sub New(hpr As String, kern As String, beamtenrecht As String)
        Me.hpr = hpr
        Me.kern = kern
        Me.beamtenrecht = beamtenrecht
    End Sub

    Function getHPR() As String
        Return Me.hpr
    End Function

    Function getKern() As String
        Return Me.kern
    End Function

    Function getBeamtenrecht() As String
        Return Me.beamtenrecht
    End Function

End Class
