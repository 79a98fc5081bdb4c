' Holds two tables in memory, both loaded through one clsMultiDS. Rechengrundlagen has one row per
' Bewertungsverfahren, and RechengrundlagenAllgemein is used as a single row. rgInit must run
' first, and it filters both loads by SQLBestand when that is 0 or more. The getters and setters
' read and write cells of these rows and add rows on demand. saveRGToDB writes the tables back,
' and when a direct update fails it falls back to a fresh load and a column-by-column copy.
' closeRG saves the tables and then drops them.
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Reflection

Friend Module rechengrundlagen
    ''' <summary>
    ''' Owns both tables, and saveRGToDB does nothing while this is Nothing.
    ''' </summary>
    Private mdsVorlagen As clsMultiDS
    Friend dtRG, dtRGa As DataTable
    Private drRG, drRGa As DataRow
    Private privbewertungsverfahren As String = ""
    Private privRowFilter As String = ""
    ''' <summary>
    ''' -1 means the tables are not filtered. A value of 0 or more filters the loads and is stamped
    ''' into new rows that have a SQLBestand column.
    ''' </summary>
    Friend SQLBestand As Int32 = -1
    Private retDrRg As DataRow
    ''' <summary>
    ''' Returns the row for a Bewertungsverfahren and adds it when it is missing. Asking for the
    ''' same value twice, for example "A" then "A", returns the cached row without querying the view
    ''' again.
    ''' </summary>
    Friend Function getDrRg(Bewertungsverfahren As String) As DataRow
        Dim rowFilter As String = "Bewertungsverfahren='" & Bewertungsverfahren & "'"
        If rowFilter = privRowFilter Then
            Return retDrRg
        Else
            privRowFilter = rowFilter
        End If
        Dim dv As DataView = dtRG.DefaultView
        ' The filter stays on dtRG's shared DefaultView after this call returns.
        dv.RowFilter = rowFilter
        If dv.Count = 0 Then
            retDrRg = dtRG.Rows.Add()
            retDrRg("Bewertungsverfahren") = Bewertungsverfahren
            If retDrRg.Table.Columns.Contains("SQLBestand") Then
                retDrRg("SQLBestand") = SQLBestand
            End If
        Else
            retDrRg = dv.Item(0).Row
        End If
        Return retDrRg
    End Function

    ''' <summary>
    ''' Gives def when the cell is DBNull or empty, and also on any exception, such as an unknown
    ''' column or a dtRGa that was never loaded.
    ''' </summary>
    Friend Function getDrRGa(field As String, def As String) As String
        Try
            Dim drRGA As DataRow = getDrRGa()
            If drRGA(field) Is DBNull.Value Then
                Return def
            End If
            Dim ret As String = CStr(drRGA(field))
            If ret = "" Then
                Return def
            End If
            Return ret
        Catch ex As Exception
            Return def
        End Try
    End Function

    ''' <summary>
    ''' Always returns row 0 and adds it first when the table is empty. Under a SQLBestand filter
    ''' the new row gets the stamp, so it matches the WHERE clause when the data is loaded again.
    ''' </summary>
    Friend Function getDrRGa() As DataRow
        If SQLBestand > -1 Then
            If dtRGa.Rows.Count = 0 Then
                Dim drRGA As DataRow = dtRGa.Rows.Add()
                If drRGA.Table.Columns.Contains("SQLBestand") Then
                    drRGA("SQLBestand") = SQLBestand
                End If
                Return drRGA
            Else
                Return dtRGa.Rows(0)
            End If
        Else
            If dtRGa.Rows.Count = 0 Then
                Return dtRGa.Rows.Add()
            Else
                Return dtRGa.Rows(0)
            End If
        End If
    End Function

    Friend Sub rgInit(Optional conn As clsConn = Nothing)
        If conn Is Nothing Then
            conn = General.hpr5conn
        End If
        ' The tables are replaced below, so the cached row in getDrRg must not survive the reload.
        privRowFilter = ""
        Dim sqlRg As String
        Dim sqlRga As String
        If SQLBestand > -1 Then
            sqlRg = "select * from Rechengrundlagen WHERE SQLBestand=" & SQLBestand
            sqlRga = "select * from RechengrundlagenAllgemein WHERE SQLBestand=" & SQLBestand
        Else
            sqlRg = "select * from Rechengrundlagen"
            sqlRga = "select * from RechengrundlagenAllgemein"
        End If

        Try
            mdsVorlagen = New clsMultiDS(sqlRg, "Rechengrundlagen", conn)
            mdsVorlagen.Add(sqlRga, "RechengrundlagenAllgemein")
            dtRG = mdsVorlagen.DataTable("Rechengrundlagen")
            dtRGa = mdsVorlagen.DataTable("RechengrundlagenAllgemein")
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' A blank wert is ignored. A code that matches a column in both tables is written to both
    ''' rows.
    ''' </summary>
    Friend Sub setSysParAusSupport(code As String, wert As String, bewertungsverfahren As String)
        Dim ex As String = ""
        Try
            If wert.Trim = "" Then Exit Sub
            If dtRG.Columns.Contains(code) Then
                Dim drRg As DataRow = getDrRg(bewertungsverfahren)
                drRg(code) = wert
            End If
            If dtRGa.Columns.Contains(code) Then
                Dim drRga As DataRow = getDrRGa()
                drRga(code) = wert
            End If
        Catch ex1 As Exception
            Exit Sub
        End Try
    End Sub

    Friend Function getBewertungsverfahren() As String
        If General.isEntwUmgebung = True Then
        End If
        Return privbewertungsverfahren
    End Function

    Friend Sub resetBewertungsverfahren()
        privbewertungsverfahren = ""
    End Sub

    ''' <summary>
    ''' Reads from the drRGa field that setSettedRG assigns, and returns defaultWert for an empty
    ''' cell or an error. In the development environment an unknown name breaks into the debugger.
    ''' </summary>
    Friend Function getRGa(name As String, defaultWert As String) As String
        Dim retWert As String = ""
        Try
            If dtRGa.Columns.Contains(name) Then
                retWert = CStr(drRGa(name) & "")
                If retWert = "" Then
                    Return defaultWert
                Else
                    Return retWert
                End If
            Else
                If General.isEntwUmgebung = True Then
                    Stop
                End If
            End If
        Catch ex As Exception
        End Try
        Return defaultWert
    End Function

    ''' <summary>
    ''' When name exists in both tables, the Rechengrundlagen value overwrites the one from
    ''' RechengrundlagenAllgemein and wins.
    ''' </summary>
    Friend Function getSettetRG(name As String, defaultWert As String) As String
        Dim retWert As String = ""
        Try
            If dtRGa.Columns.Contains(name) Then
                retWert = CStr(drRGa(name) & "")
            End If
            If dtRG.Columns.Contains(name) Then
                If General.isEntwUmgebung = True AndAlso privbewertungsverfahren = "" Then
                    Stop
                End If
                retWert = CStr(drRG(name) & "")
            End If
            If retWert = "" Then
                Return defaultWert
            Else
                Return retWert
            End If
        Catch ex As Exception
        End Try
        Return defaultWert
    End Function

    ''' <summary>
    ''' RechengrundlagenAllgemein takes precedence, and dtRG is checked only when the column is
    ''' absent there. An empty wert is stored as DBNull. The method also refreshes the drRGa and
    ''' drRG fields that the getters read.
    ''' </summary>
    Friend Sub setSettedRG(name As String, wert As String)
        If (dtRGa.Columns.Contains(name)) Then
            drRGa = getDrRGa()
            If wert = "" Then
                drRGa(name) = DBNull.Value
            Else
                drRGa(name) = wert
            End If
        Else
            If (dtRG.Columns.Contains(name)) Then
                drRG = getDrRg(privbewertungsverfahren)
                If General.isEntwUmgebung = True AndAlso privbewertungsverfahren = "" Then
                    Stop
                End If
                If wert = "" Then
                    drRG(name) = DBNull.Value
                Else
                    drRG(name) = wert
                End If
            Else
                If General.isEntwUmgebung = True Then
                    Stop
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each table is saved independently, so a failure on the first does not stop the second. The
    ''' fallback reloads from General.hpr5conn, not from the connection passed to rgInit.
    ''' </summary>
    Friend Sub saveRGToDB()
        If mdsVorlagen Is Nothing = False Then
            Try
                mdsVorlagen.Update(dtRG.TableName)
            Catch ex As Exception
                Dim sql As String
                If SQLBestand > -1 Then
                    sql = "select * from Rechengrundlagen WHERE SQLBestand=" & SQLBestand
                Else
                    sql = "select * from Rechengrundlagen"
                End If
                Dim mds As New clsMultiDS(sql, "Rechengrundlagen", General.hpr5conn)
                Dim dt As DataTable = mds.DataTable("Rechengrundlagen")
                Dim dv As DataView = mds.DataTable("Rechengrundlagen").DefaultView
                Dim dr, dr1 As DataRow
                Dim col As DataColumn
                ' Target rows are matched by Bewertungsverfahren, and a new target row is added
                ' when there is no match.
                For Each dr In dtRG.Rows
                    dv.RowFilter = "Bewertungsverfahren ='" & dr("Bewertungsverfahren") & "'"
                    If dv.Count = 0 Then
                        dr1 = dt.Rows.Add()
                    Else
                        dr1 = dv.Item(0).Row
                    End If
                    For Each col In dtRG.Columns

                        Dim a As String = col.Caption.ToLower
                        Select Case a
                            ' The id column is skipped, compared case-insensitively, so the target
                            ' row keeps its own key.
                            Case "id"
                            Case Else
                                ' Caption is used as the column name on both sides, so each
                                ' Caption must equal a column name of the reloaded table.
                                dr1(col.Caption) = dr(col.Caption)
                        End Select
                    Next
                Next
                Try
                    mds.Update("Rechengrundlagen")
                Catch ex1 As Exception
                    MsgBox("Fehler in Zeile 398: " & ex1.Message, MsgBoxStyle.Exclamation)
                End Try

            End Try
            Try
                mdsVorlagen.Update(dtRGa.TableName)
            Catch ex As Exception
                Dim sql As String
                If SQLBestand > -1 Then
                    sql = "select * from RechengrundlagenAllgemein WHERE SQLBestand=" & SQLBestand
                Else
                    sql = "select * from RechengrundlagenAllgemein"
                End If
                Dim mds As New clsMultiDS(sql, "RechengrundlagenAllgemein", General.hpr5conn)
                Dim dt As DataTable = mds.DataTable("RechengrundlagenAllgemein")
                Dim dr As DataRow
                If dt.Rows.Count = 0 Then
                    dr = dt.Rows.Add()
                Else
                    dr = dt.Rows(0)
                End If
                ' Only the first row is copied, which matches the single-row use in getDrRGa.
                Dim drRGaTmp As DataRow = dtRGa.Rows(0)
                Dim col As DataColumn
                Dim col2 As String
                For Each col In dtRGa.Columns
                    col2 = col.Caption
                    Select Case col2.ToLower
                        Case "id"
                            ' nix tun
                        Case Else
                            ' A string longer than the schema field size is reported and skipped.
                            ' Every other column is copied and saved immediately, so a failed
                            ' update leaves the earlier columns stored and ends the method.
                            If col.DataType.FullName = "System.String" AndAlso (drRGaTmp(col2) & "").ToString.Length > GetFieldLengthFromSchema(dtRGa, mdsVorlagen, col2, True) Then
                                MsgBox("Die Eingabe " & col2 & " konnte nicht gespeichert werden" & vbNewLine & "Feldgröße: " & CStr(GetFieldLengthFromSchema(dtRGa, mdsVorlagen, col2, True)), MsgBoxStyle.Exclamation)
                            Else
                                dr(col2) = drRGaTmp(col2)
                                Try
                                    mds.Update("RechengrundlagenAllgemein")
                                Catch ex1 As Exception
                                    MsgBox("Fehler in Zeile 427: " & ex1.Message & vbNewLine & "Feld: " & col2, MsgBoxStyle.Exclamation)
                                    Exit Sub
                                End Try
                            End If

                    End Select
                Next
                mds.Update("RechengrundlagenAllgemein")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Finds fName in the table that mds returns for dt's name, and Rows.Find needs a primary key
    ''' on that table. Numeric types count as 15 and DateTime and Boolean as 10; otherwise
    ''' ColumnSize is used, and any failure gives 200. A string column with ColumnSize 50 returns
    ''' 50, so a 60-character value is rejected.
    ''' </summary>
    Friend Function GetFieldLengthFromSchema(dt As DataTable, mds As clsMultiDS, fName As String, leaveOpen As Boolean) As Integer
        Try
            If dt Is Nothing Then Return 0
            Dim t As String = dt.TableName
            Dim Dtr As DataRow = mds(t, leaveOpen).Rows.Find(fName)
            Select Case Dtr.Item("datatype").ToString
                Case "System.Double", "System.Single", "System.Int32", "System.Int64"
                    Return 15
                Case "System.DateTime"
                    Return 10
                Case "System.Boolean"
                    Return 10
                Case Else
                    Return CType(Dtr("ColumnSize").ToString, Integer)
            End Select
        Catch ex As Exception
            Return 200
        End Try
    End Function


    ''' <summary>
    ''' After this, rgInit must run again before any getter or setter uses the tables.
    ''' </summary>
    Friend Sub closeRG()
        saveRGToDB()
        mdsVorlagen = Nothing
        dtRG = Nothing
        dtRGa = Nothing
    End Sub
End Module
