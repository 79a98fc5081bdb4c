''' <summary>
''' Holds the calculation bases in memory: the Rechengrundlagen table with one row per
''' Bewertungsverfahren, and the RechengrundlagenAllgemein table, whose first row holds general
''' values. rgInit loads both through a clsMultiDS, limited to sqlServer.SQLBestand when that is
''' above -1, and must run before any lookup. setBewertungsverfahren binds the current rows drRG and
''' drRGa, which most read and write helpers use. saveRGToDB writes the tables back, and closeRG
''' saves and then drops them.
''' </summary>
Module rechengrundlagen

    ''' <summary>
    ''' Current Bewertungsverfahren after any name translation; empty means none is chosen, and
    ''' rgInit then skips re-binding drRG.
    ''' </summary>
    Private privbewertungsverfahren As String = ""
    ''' <summary>
    ''' Filter string of the last getDrRg lookup, used as the cache key for retDrRg; rgInit clears
    ''' it so a reload cannot return a row of the old table.
    ''' </summary>
    Private privRowFilter As String = ""
    Private mdsVorlagen As clsMultiDS
    Friend dtRG As DataTable
    Friend dtRGa As DataTable
    ''' <summary>
    ''' Current per-method row and general row, bound by setBewertungsverfahren and re-bound by
    ''' rgInit after a reload.
    ''' </summary>
    Private drRG As DataRow
    Private drRGa As DataRow
    Private retDrRg As DataRow
    ''' <summary>
    ''' Connection of the last successful load, reused by saveRGToDB when a direct update fails.
    ''' </summary>
    Private privConn As clsConn

    ''' <summary>
    ''' Finds the row for a method through dtRG.DefaultView, leaving its RowFilter set afterwards,
    ''' or adds one stamped with SQLBestand when that column exists. A repeated call with the same
    ''' name returns the cached row without filtering again.
    ''' </summary>
    Friend Function getDrRg(ByVal Bewertungsverfahren As String) As DataRow
        Dim sFilter As String = "Bewertungsverfahren='" & Bewertungsverfahren & "'"
        If sFilter = privRowFilter Then
            Return retDrRg
        End If
        privRowFilter = sFilter
        Dim dv As DataView = dtRG.DefaultView
        dv.RowFilter = sFilter
        If dv.Count = 0 Then
            retDrRg = dtRG.Rows.Add()
            retDrRg.Item("Bewertungsverfahren") = Bewertungsverfahren
            If retDrRg.Table.Columns.Contains("SQLBestand") Then retDrRg.Item("SQLBestand") = sqlServer.SQLBestand
        Else
            retDrRg = dv.Item(0).Row
        End If
        Return retDrRg
    End Function

    ''' <summary>
    ''' Returns a general-row column as a string, or def when it is DBNull, empty or unreadable; a
    ''' missing column throws and also yields def.
    ''' </summary>
    Friend Function getDrRGa(ByVal [field] As String, ByVal def As String) As String
        Try
            Dim drRGa As DataRow
            drRGa = getDrRGa()
            If drRGa.Item([field]) Is DBNull.Value Then Return def
            Dim s As String
            s = CStr(drRGa.Item([field]))
            If s = "" Then Return def
            Return s
        Catch exc As System.Exception
            Return def
        End Try
    End Function

    ''' <summary>
    ''' Returns the first general row, adding one when the table is empty; a new row gets SQLBestand
    ''' only when a stock is selected and the column exists.
    ''' </summary>
    Friend Function getDrRGa() As DataRow
        Dim drRGa As DataRow
        If sqlServer.SQLBestand > -1 Then
            If dtRGa.Rows.Count = 0 Then
                drRGa = dtRGa.Rows.Add()
                If drRGa.Table.Columns.Contains("SQLBestand") Then drRGa.Item("SQLBestand") = sqlServer.SQLBestand
            Else
                drRGa = dtRGa.Rows(0)
            End If
        Else
            If dtRGa.Rows.Count = 0 Then
                drRGa = dtRGa.Rows.Add()
            Else
                drRGa = dtRGa.Rows(0)
            End If
        End If

        Return drRGa
    End Function

    ''' <summary>
    ''' Clears the row cache before reloading. Load errors go on to the caller, which reports them.
    ''' </summary>
    Friend Sub rgInit(Optional conn As clsConn = Nothing)
        Dim sqlstr As String
        Dim sqlstrAllg As String
        If conn Is Nothing Then conn = hpr5Conn
        privRowFilter = ""
        ' A SQLBestand above -1 limits both tables to that stock; otherwise all rows are loaded.
        If sqlServer.SQLBestand > -1 Then
            sqlstr = "select * from Rechengrundlagen WHERE SQLBestand=" & CStr(sqlServer.SQLBestand)
            sqlstrAllg = "select * from RechengrundlagenAllgemein WHERE SQLBestand=" & CStr(sqlServer.SQLBestand)
        Else
            sqlstr = "select * from Rechengrundlagen"
            sqlstrAllg = "select * from RechengrundlagenAllgemein"
        End If
        Try
            mdsVorlagen = New clsMultiDS(sqlstr, "Rechengrundlagen", conn, False, Nothing, False)
            privConn = conn
            mdsVorlagen.Add(sqlstrAllg, "RechengrundlagenAllgemein", False, Nothing, False)

            dtRG = mdsVorlagen.DataTable("Rechengrundlagen")
            dtRGa = mdsVorlagen.DataTable("RechengrundlagenAllgemein")
            ' The reload replaces both tables, so rows bound earlier would point into the old
            ' ones; they are looked up again only if they had been bound.
            If drRG IsNot Nothing AndAlso privbewertungsverfahren <> "" Then drRG = getDrRg(privbewertungsverfahren)
            If drRGa IsNot Nothing Then drRGa = getDrRGa()

        Catch exc As System.Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Copies a value into each table that has a column named code, so into both rows when both
    ''' have it. Blank values are ignored, and errors show a message box instead of being thrown.
    ''' </summary>
    Friend Sub setSysParAusSupport(ByVal code As String, ByVal wert As String, ByVal bewertungsverfahren As String)
        Dim str As String = ""
        Try
            If wert.Trim = "" Then Exit Sub
            If dtRG.Columns.Contains(code) Then
                Dim dr As DataRow
                dr = getDrRg(bewertungsverfahren)
                dr.Item(code) = wert
            End If
            If dtRGa.Columns.Contains(code) Then
                Dim dr As DataRow
                dr = getDrRGa()
                dr.Item(code) = wert
            End If
        Catch exc As System.Exception
            MsgBox("Der Wert " & code & " konnte nicht übernommen werden: " & exc.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try
    End Sub

    Friend Sub setBewertungsverfahren(ByVal mid As Long, ByVal cache As cache)
        Dim vorlage As String = cache.getAktVorlageMandant(mid)
        privbewertungsverfahren = vorlage
        drRG = getDrRg(vorlage)
        drRGa = getDrRGa()
    End Sub
    Friend Function getBewertungsverfahren() As String
        Return privbewertungsverfahren
    End Function
    Friend Sub resetBewertungsverfahren()
        privbewertungsverfahren = ""
    End Sub
    ''' <summary>
    ''' BilMoG, PUC and IFRS are translated by Hpr5Kompatibel.RGVorlage2HPR6Vorlage first, so the
    ''' stored name and the bound row use the translated form.
    ''' </summary>
    Friend Sub setBewertungsverfahren(ByVal bewertungsverfahren As String)
        Dim s As String
        s = privbewertungsverfahren
        Select Case bewertungsverfahren
            Case "BilMoG", "PUC", "IFRS"
                privbewertungsverfahren = Hpr5Kompatibel.RGVorlage2HPR6Vorlage(bewertungsverfahren)
            Case Else
                privbewertungsverfahren = bewertungsverfahren
        End Select
        bewertungsverfahren = privbewertungsverfahren
        drRG = getDrRg(bewertungsverfahren)
        drRGa = getDrRGa()
    End Sub
    ''' <summary>
    ''' A missing column, DBNull or an empty value gives defaultWert, as does any exception, such as
    ''' drRGa still being Nothing before a method is chosen.
    ''' </summary>
    Friend Function getRGa(ByVal name As String, ByVal defaultWert As String) As String
        Dim sret As String = ""
        Try

            If dtRGa.Columns.Contains(name) Then
                sret = CStr(drRGa(name) & "")
                If sret = "" Then
                    getRGa = defaultWert
                Else
                    getRGa = sret
                End If
                Exit Function
            End If

            If isEntwUmgebung Then
                Stop
            End If

        Catch exc As System.Exception
        End Try
        Return defaultWert
    End Function
    ''' <summary>
    ''' Reads the general row when it has the column, else the row of the template cache gives for
    ''' mid, or the cached current template when mid is -1; drRG is not used, so another method than
    ''' the current one can be read.
    ''' </summary>
    Friend Function getRG(ByVal name As String, ByVal defaultWert As String, ByVal mid As Long, ByVal cache As cache) As String
        Dim sret As String = ""

        Try

            If dtRGa.Columns.Contains(name) Then
                sret = CStr(drRGa(name) & "")
                If sret = "" Then
                    getRG = defaultWert
                Else
                    getRG = sret
                End If
                Exit Function
            End If

            If dtRG.Columns.Contains(name) Then
                Dim dr As DataRow
                If mid = -1 Then
                    If isEntwUmgebung Then
                        Stop
                    End If
                    dr = getDrRg(cache.getCachedAktVorlage)
                Else
                    dr = getDrRg(cache.getAktVorlageMandant(mid))

                End If

                sret = CStr(dr(name) & "")

                If sret = "" Then
                    getRG = defaultWert
                Else
                    getRG = sret
                End If
                Exit Function
            End If
            If isEntwUmgebung Then
                Stop
            End If

        Catch exc As System.Exception
        End Try
        Return defaultWert
    End Function
    ''' <summary>
    ''' When both tables have the column, the method value overwrites the general one even if empty,
    ''' e.g. general "5" with method DBNull gives defaultWert.
    ''' </summary>
    Friend Function getSettetRG(ByVal name As String, ByVal defaultWert As String) As String
        Dim sret As String = ""

        Try
            If dtRGa.Columns.Contains(name) Then
                sret = CStr(drRGa(name) & "")
            End If

            If dtRG.Columns.Contains(name) Then
                If isEntwUmgebung AndAlso privbewertungsverfahren = "" Then Stop
                sret = CStr(drRG(name) & "")
            End If

            If sret = "" Then
                Return defaultWert
            Else
                Return sret
            End If

        Catch exc As System.Exception

        End Try
        Return defaultWert
    End Function
    ''' <summary>
    ''' Writes the general row when it has the column, else drRG; an empty wert stores DBNull, which
    ''' the readers turn back into their default.
    ''' </summary>
    Friend Sub setSettedRG(ByVal name As String, ByVal wert As String)
        If dtRGa.Columns.Contains(name) Then
            If wert = "" Then
                drRGa(name) = DBNull.Value
            Else
                drRGa(name) = wert
            End If
            Exit Sub
        End If

        If dtRG.Columns.Contains(name) Then
            If isEntwUmgebung AndAlso privbewertungsverfahren = "" Then Stop
            If wert = "" Then
                drRG(name) = DBNull.Value
            Else
                drRG(name) = wert
            End If
            Exit Sub
        End If
        If isEntwUmgebung Then Stop
    End Sub
    ''' <summary>
    ''' Does nothing before rgInit. When a direct update fails, it reloads a fresh copy over
    ''' privConn with the same stock filter, copies the cached values in and updates that copy
    ''' instead.
    ''' </summary>
    Friend Sub saveRGToDB()
        Dim drVorlage As DataRow
        Dim drVorlage1 As DataRow
        Dim dtVorlage As DataTable

        Dim dvVorlage As DataView
        If mdsVorlagen Is Nothing = False Then
            Try
                mdsVorlagen.Update(dtRG.TableName)
            Catch exc As System.Exception
                Dim sSQL As String
                If sqlServer.SQLBestand > -1 Then
                    sSQL = "select * from Rechengrundlagen WHERE SQLBestand=" & CStr(sqlServer.SQLBestand)
                Else
                    sSQL = "select * from Rechengrundlagen"
                End If


                Dim mdsVorlage As New clsMultiDS(sSQL, "Rechengrundlagen", privConn, False, Nothing, False)
                dtVorlage = mdsVorlage.DataTable("Rechengrundlagen")
                dvVorlage = mdsVorlage.DataTable("Rechengrundlagen").DefaultView
                For Each drVorlage In dtRG.Rows
                    dvVorlage.RowFilter = "Bewertungsverfahren ='" & drVorlage.Item("Bewertungsverfahren") & "'"
                    If dvVorlage.Count = 0 Then
                        drVorlage1 = dtVorlage.Rows.Add()
                    Else
                        drVorlage1 = dvVorlage.Item(0).Row
                    End If
                    ' Every column but id is copied, matched by caption in any letter case, so the
                    ' fresh row keeps its own id.
                    For Each dc As DataColumn In dtRG.Columns
                        Select Case dc.Caption.ToLower
                            Case "id"
                                Continue For
                            Case Else
                                drVorlage1.Item(dc.Caption) = drVorlage.Item(dc.Caption)
                        End Select
                    Next
                Next
                Try
                    mdsVorlage.Update("Rechengrundlagen")
                Catch exc_ As Exception
                    MsgBox("Fehler in Zeile 398: " & exc_.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                End Try
            End Try
            Try
                mdsVorlagen.Update(dtRGa.TableName)
            Catch exc As System.Exception
                Dim sSQL As String

                If sqlServer.SQLBestand > -1 Then
                    sSQL = "select * from RechengrundlagenAllgemein WHERE SQLBestand=" & CStr(sqlServer.SQLBestand)
                Else
                    sSQL = "select * from RechengrundlagenAllgemein"
                End If

                Dim mdsVorlage As New clsMultiDS(sSQL, "RechengrundlagenAllgemein", privConn, False, Nothing, False)
                dtVorlage = mdsVorlage.DataTable("RechengrundlagenAllgemein")
                ' Only the first general row is copied, so dtRGa must hold at least one row here.
                If dtVorlage.Rows.Count = 0 Then
                    drVorlage1 = dtVorlage.Rows.Add()
                Else
                    drVorlage1 = dtVorlage.Rows(0)
                End If
                drVorlage = dtRGa.Rows(0)
                For Each dc As DataColumn In dtRGa.Columns
                    Dim val As String
                    val = dc.Caption
                    Select Case val.ToLower
                        Case "id"
                            Continue For
                        Case Else
                            ' A string longer than the field size given by the schema is skipped
                            ' with a message, and the other columns are still copied.
                            If dc.DataType.FullName = "System.String" AndAlso ((drVorlage.Item(val) & "").ToString.Length > General.GetFieldLengthFromSchema(dtRGa, mdsVorlagen, val, True)) Then
                                MsgBox("Die Eingabe " & val & " konnte nicht gespeichert werden" & vbNewLine & "Feldgröße: " & CStr(General.GetFieldLengthFromSchema(dtRGa, mdsVorlagen, val, True)), MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                                Continue For
                            End If
                            drVorlage1.Item(val) = drVorlage.Item(val)
                            ' Saving after each column lets a failure name its field; the first
                            ' failure ends the save, leaving later columns uncopied.
                            Try
                                mdsVorlage.Update("RechengrundlagenAllgemein")
                            Catch exc_ As Exception
                                MsgBox("Fehler in Zeile 427: " & exc_.Message & vbNewLine & "Feld: " & val, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
                                Exit Sub
                            End Try
                    End Select
                Next
                mdsVorlage.Update("RechengrundlagenAllgemein")
            End Try
        End If

    End Sub
    ''' <summary>
    ''' privRowFilter and the bound rows stay as they are; rgInit must run again before further
    ''' lookups.
    ''' </summary>
    Friend Sub closeRG()
        saveRGToDB()
        mdsVorlagen = Nothing
        dtRG = Nothing
        dtRGa = Nothing
    End Sub

End Module
