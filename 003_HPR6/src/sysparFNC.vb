Imports System.Windows.Forms
Imports System.Collections.Generic
Module sysparFNC

  Friend dtSysPar As DataTable
  Dim mdsSyspar As clsMultiDS

  Dim colAllItems As Collection

  ''' <summary>
  ''' lädt die Syspar
  ''' </summary>
  ''' <param name="SQLBestand">negative Zahl: alle DB-Felder die "Null" sind, übrige Zahlen: Feld SQLBestand - gesetzt wie angegeben</param>
  Friend Sub initSysPar(ByVal SQLBestand As String, Optional ByVal conn As clsConn = Nothing)
    ' Without a connection argument, the main connection is used.
    If conn Is Nothing Then conn = hpr5Conn
    Try
      If conn Is Nothing Then
        MsgBox("Noch keine Datenbank geöffnet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        Exit Sub
      End If
      Dim strSQL As String
      ' Access loads every row. Otherwise a SQLBestand of 0 or more selects that set, and a
      ' negative one selects rows without SQLBestand. A non-numeric value makes CDbl throw, which
      ' is caught below.
      If conn.server = HPRDB.serverTyp.ACCESS Then
        strSQL = "Select * from Syspar ORDER BY id"
      ElseIf CDbl(SQLBestand) > -1 Then
        strSQL = "Select * from Syspar WHERE SQLBestand=" & SQLBestand & " ORDER BY id"
      Else
        strSQL = "Select * from Syspar WHERE SQLBestand is Null ORDER BY id"
      End If
      ' Kept in the module so saveSysPar can write changes back.
      mdsSyspar = New clsMultiDS(strSQL, "Syspar", conn, , , True)
      dtSysPar = mdsSyspar.get_DataTable("Syspar")
      ' Filled only here; the setSysPar methods change dtSysPar but not this collection.
      colAllItems = fillSysParAllItems()
    Catch ex As Exception
      MsgBox("Fehler in Zeile 65: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
    End Try
  End Sub

  ''' <summary>
  ''' Keys are the codes. For a duplicate code, Add fails, the error is dropped, and the first row
  ''' in id order keeps the key.
  ''' </summary>
  Private Function fillSysParAllItems() As Collection
    Dim col = New Collection
    For Each dr As DataRow In dtSysPar.Rows
      Try
        col.Add(dr("Wert"), dr("Code") & "")
      Catch ex As Exception

      End Try
    Next
    Return col
  End Function


  ''' <summary>
  ''' Unlike fillSysParAllItems, a duplicate code or a missing table ends the loop and returns what
  ''' was collected so far.
  ''' </summary>
  Friend Function getSysParAllItems() As Collection
    Dim col = New Collection
    Try
      For Each dr As DataRow In dtSysPar.Rows()
        col.Add(dr("Wert"), dr("Code") & "")
      Next
    Catch ex As Exception
    End Try
    Return col
  End Function

  ''' <summary>
  ''' Columns of dtRG and dtRGa take priority over Syspar. Without a collection, the lookup falls
  ''' back to dtSysPar. Collection keys are matched regardless of case.
  ''' </summary>
  Friend Function getSysPar(ByVal name As String, ByVal col As Collection, Optional ByVal defaultWert As String = "") As String
    If dtRG IsNot Nothing Then
      If dtRG.Columns.Contains(name) Then
        ' dtRG isRelease-abhängig
        If isEntwUmgebung Then Stop
        Return getSettetRG(name, defaultWert)
      End If
      If dtRGa.Columns.Contains(name) Then
        ' dtRGa ist release-unabhängig
        If isEntwUmgebung Then Stop
        Return getDrRGa(name, defaultWert)
      End If
    End If

    If col Is Nothing Then
      Return getSysPar(name, defaultWert)
    End If
    If col.Contains(name) Then
      Return col(name) & ""
    End If
    Return defaultWert
  End Function

  ''' <summary>
  ''' A missing table, a missing code or any error yields defaultWert.
  ''' </summary>
  Friend Function getSysPar(ByVal name As String, Optional ByVal defaultWert As String = "") As String
    If dtRG IsNot Nothing Then
      If dtRG.Columns.Contains(name) Then
        ' dtRG isRelease-abhängig
        If isEntwUmgebung Then Stop
        Return getSettetRG(name, defaultWert)
      End If
      If dtRGa.Columns.Contains(name) Then
        ' dtRGa ist release-unabhängig
        If isEntwUmgebung Then Stop
        Return getDrRGa(name, defaultWert)
      End If
    End If

    Try

      ' falls gerade die Syspar initiiert werden wird noch nix zurückgeliefert
      If dtSysPar Is Nothing Then
        Return defaultWert
      End If
      ' falls das gesuchte Item fehlt wird der Vorgabewert zurückgeliefert
      Dim dra() As DataRow = dtSysPar.Select("code='" & name & "'")
      If dra.Length = 0 Then
        Return defaultWert
      End If

      ' With several rows for one code, the first wins. A null Wert fails the string conversion
      ' and ends in defaultWert.
      Return dra(0)("Wert")
    Catch ex As Exception

    End Try
    Return defaultWert
  End Function


  ''' <summary>
  ''' Changes only dtSysPar in memory; saveSysPar writes them. dtSysPar must be loaded, and errors
  ''' are not caught here.
  ''' </summary>
  Public Sub setSysPar(ByVal parameters As Dictionary(Of String, Object))

    ' der gleicht Code wie bei setSysPar(string, object) , nur läuft die Arbeit hier schneller ab, wenn mehrere Items gesetzt werden sollen
    ' bei einem Item habe ich es nicht für lohnend erachtet, diese Kode hier zu duplizieren
    For Each _parameter As KeyValuePair(Of String, Object) In parameters
      If String.IsNullOrWhiteSpace(_parameter.Key) Then Continue For

      ' falls die Param bereits auf dem Release stehen gibt es ein Problem: sie würden nämlich eingemeisselt, das geht aber nur bei Updates
      ' auf eine neuere Release, tritt hier der Fall ein dass ein älteres Release eingespielt wird, könnte das zu Fehlern führen
      If dtRG IsNot Nothing AndAlso dtRG.Columns.Contains(_parameter.Key) Then
        Stop
      End If
      If dtRGa IsNot Nothing AndAlso dtRGa.Columns.Contains(_parameter.Key) Then
        Stop
      End If

      Dim dra() As DataRow = dtSysPar.Select("Code = '" & _parameter.Key & "'")
      Dim param As String = ""
      ' Values are cut to 255 characters with LANNERENVersion, else to 50, then trimmed. For
      ' example, 60 characters become the first 50.
      If _parameter.Value Is DBNull.Value Or _parameter.Value Is Nothing Then
        param = ""
      Else
        ' die Systemparameter und die Bausteine werden aus der DB in ein String-Feld der Länge 50 gelesen (+ 1000 Zeichen für die LongParameter)
        param = Mid(_parameter.Value, 1, IIf(LANNERENVersion, 255, 50)).Trim

      End If

      ' New and existing rows both get the current SQLBestand, or null when it is negative.
      If dra.Length = 0 Then

        Dim nRow = dtSysPar.NewRow
        nRow("Code") = _parameter.Key
        nRow("Wert") = param
        If dtSysPar.Columns.IndexOf("SQLBestand") <> -1 Then
          nRow("SQLBestand") = IIf(sqlServer.SQLBestand > -1, sqlServer.SQLBestand, DBNull.Value)
        End If
        dtSysPar.Rows.Add(nRow)
      Else
        Dim row = dra(0)
        row("Wert") = param
        If dtSysPar.Columns.IndexOf("SQLBestand") <> -1 Then
          row("SQLBestand") = IIf(sqlServer.SQLBestand > -1, sqlServer.SQLBestand, DBNull.Value)
        End If
      End If
    Next
  End Sub
  ''' <summary>
  ''' With no table loaded, the value goes to the database at once. Otherwise only dtSysPar changes,
  ''' and saveSysPar must follow. Values are cut to 50 characters unless LANNERENVersion, and errors
  ''' are swallowed.
  ''' </summary>
  Friend Sub setSysPar(ByVal name As String, ByVal param As String)
    Try

      If dtRG IsNot Nothing AndAlso dtRG.Columns.Contains(name) Then
        Stop

      End If
      If dtRGa IsNot Nothing AndAlso dtRGa.Columns.Contains(name) Then
        Stop

      End If

      If dtSysPar Is Nothing Then
        If hpr5Conn Is Nothing Then
          MsgBox("Noch keine Datenbank geöffnet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
          Exit Sub
        End If
        Dim strSQL As String
        If sqlServer.SQLBestand > -1 Then
          strSQL = "select * from syspar WHERE SQLBestand=" & sqlServer.SQLBestand & " AND Code='" & Replace(name, "'", "''") & "'"
        Else
          strSQL = "Select * from Syspar where Code='" & Replace(name, "'", "''") & "'" & IIf(hpr5Conn.server = HPRDB.serverTyp.ACCESS, "", " AND SQLBestand is Null")
        End If
        Dim mds = New clsMultiDS(strSQL, "Syspar", hpr5Conn, , , True)
        If Not LANNERENVersion AndAlso param.Length > 50 Then
          param = param.Substring(0, 50)
        End If
        Dim dt = mds.get_DataTable("Syspar")
        Dim row As DataRow
        If dt.Rows.Count > 0 Then
          row = dt.Rows(0)
          row("Wert") = param.Trim
        Else
          row = dt.NewRow
          row("Wert") = param.Trim
          row("Code") = name.Trim
          If sqlServer.SQLBestand > -1 Then
            row("SQLBestand") = sqlServer.SQLBestand
          End If
          dt.Rows.Add(row)
        End If
        mds.Update("Syspar")
        Exit Sub
      End If
      If Not LANNERENVersion AndAlso param.Length > 50 Then
        param = param.Substring(0, 50)
      End If
      Dim dav As DataView = dtSysPar.DefaultView
      ' The shared default view is filtered and reset afterwards. An existing row keeps its
      ' SQLBestand on this path.
      dav.RowFilter = "Code='" & name & "'"
      Dim dr As DataRow
      If dav.Count > 0 Then
        dr = dav(0).Row
        dr("Wert") = param.Trim
      Else
        dr = dtSysPar.NewRow
        dr("Wert") = param.Trim
        dr("Code") = name.Trim
        If sqlServer.SQLBestand > -1 Then
          dr("SQLBestand") = sqlServer.SQLBestand
        End If
        dtSysPar.Rows.Add(dr)
      End If
      dav.RowFilter = ""
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Saves before dropping the table. Afterwards getSysPar returns defaults, and setSysPar(name,
  ''' param) writes straight to the database.
  ''' </summary>
  Friend Sub closeSysPar()
    saveSysPar()
    mdsSyspar = Nothing
    dtSysPar = Nothing
  End Sub

  ''' <summary>
  ''' If the normal update fails, the table is reloaded and each in-memory row is merged by code: a
  ''' missing code gets a new row, and the others take the in-memory value. Errors in this second
  ''' pass are not caught.
  ''' </summary>
  Friend Sub saveSysPar()
    If mdsSyspar Is Nothing Then
      Exit Sub
    End If
    Try

      mdsSyspar.Update("Syspar")
    Catch ex As Exception
      Dim strSQL As String
      If sqlServer.SQLBestand > -1 Then
        strSQL = "select * from syspar WHERE SQLBestand=" & sqlServer.SQLBestand
      Else
        strSQL = "select * from syspar" & IIf(hpr5Conn.server = HPRDB.serverTyp.ACCESS, "", " WHERE SQLBestand is Null")

      End If
      ' With a negative SQLBestand, rows without SQLBestand are loaded; Access loads every row.
      Dim mdsSP = New clsMultiDS(strSQL, "syspar", hpr5Conn, , , False)
      Dim dtSP As DataTable = mdsSP.get_DataTable("syspar")
      Dim dvSP As DataView
      dvSP = mdsSP.get_DataTable("syspar").DefaultView

      For Each dr As DataRow In dtSysPar.Rows
        dvSP.RowFilter = "code='" & dr("code") & "'"
        Dim row As DataRow
        If dvSP.Count = 0 Then
          row = dtSP.NewRow
          row("code") = dr("code")
          If sqlServer.SQLBestand > -1 Then
            row("SQLBestand") = sqlServer.SQLBestand
          End If
          dtSP.Rows.Add(row)
        Else
          row = dvSP(0).Row
        End If
        Select Case dr("code").ToString
          Case "Release"
            ' das Release nur, wenn das HPR größer ist als das letzte schreiben
            If IsDBNull(row("wert")) OrElse dr("wert") > row("wert") Then
              row("wert") = dr("wert")
            End If

          Case Else
            row("wert") = dr("wert")
            row("code") = dr("code")
        End Select
      Next

      mdsSP.Update("syspar")
    End Try

  End Sub
End Module
