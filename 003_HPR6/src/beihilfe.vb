' Builds a beihilfeTarif, a set of four multipliers (WaM, WaW, IrM, IrW) plus an optional werte
' table. These come from one of three places: a system parameter, values held by FrmBestand, or
' the BhTarif and BhtWerte tables read through clsMultiDS on hpr5Conn. Unless allgemein is set,
' getBeihilfeTarif first looks the tariff up by id or by name. A single labelled section then
' fills in the multipliers for the chosen case. The module-level fields are neither read nor
' written by this function.
Imports HPR6DAO

Friend Module beihilfe
    Friend buf_bhlf_versjn As Boolean
    Friend buf_bhlf_tarif_Vers As Single
    Friend buf_bhlf_epjn As Boolean
    Friend buf_bhlf_tarif_EP As Single
    Friend lab_Bh_TW As Long
    Friend lab_Bh_BW_gesamt As Long
    Friend lab_Bh_Ko As Long
    Friend rgGhBeih As Boolean
    Friend lab_tw_bhfolgejahr As Long
    Friend beihMitGHDErsatzZins As Boolean = True
    Friend glob_dynamik_Beihilfe As Single = 0
    Friend glob_GH_Beihilfe As Single = 0

    ''' <summary>
    ''' Result of getBeihilfeTarif; isAllgemein and isAlternativ record which source filled the
    ''' multipliers.
    ''' </summary>
    Friend Class beihilfeTarif
        Friend name As String
        Friend id As Long
        Friend WaM As Single
        Friend WaW As Single
        Friend IrM As Single
        Friend IrW As Single
        Friend werte As DataTable
        Friend isAllgemein As Boolean
        Friend isAlternativ As Boolean = False
    End Class

    ''' <summary>
    ''' Three sources: allgemein uses one system setting for all four multipliers, alternativ the
    ''' two FrmBestand values, otherwise the tariff found by bhtId or, when bhtId is below 0, by
    ''' name. Unless alternativ is set, returns Nothing when no name is given or no tariff matches.
    ''' </summary>
    Friend Function getBeihilfeTarif(bhtId As Long, name As String, allgemein As Boolean, alternativ As Boolean) As beihilfeTarif
        Dim multiDS As clsMultiDS = Nothing
        Dim tarifTable As DataTable = Nothing
        Dim bht As New beihilfeTarif
        ' Declared Integer, so the system parameter read below is rounded by CInt before it is
        ' copied into the Single fields; CInt rounds halves to even, so 2.5 becomes 2.
        Dim waM As Integer
        Dim i As Integer = 0
        Dim sql As String

        ' Aufruf mit allgemein = True --> keinen speziellen Beihilfetarif ermitteln
        If allgemein = False Then
            ' An id of 0 or more loads the tariff row and its BhtWerte rows into one clsMultiDS,
            ' and the name is then ignored. Only rows with a retirement age above 59 are kept, in
            ' ascending order.
            If bhtId > -1 Then
                multiDS = New clsMultiDS("Select * from BhtWerte where BhtId=" & bhtId & " AND renteneintrittsalter>59 order by RentenEintrittsalter", "BhtWerte", hpr5Conn, False, Nothing, True)
                multiDS.Add("select * from BhTarif where id=" & bhtId, "Bhtarif", False, Nothing, True)
                tarifTable = multiDS.DataTable("BhTarif")
            Else 'Wert über Namen holen
                ' This block runs only when allgemein is False, so of the two flags tested below,
                ' only alternativ can send control to sectionWirkungsTarif.
                If name.Trim = "" Then
                    'kein besonderer Beihilfetarif eingetragen
                    If allgemein Or alternativ Then
                        GoTo sectionWirkungsTarif
                    Else
                        If berechenePersonOnScreen Then MsgBox("Beihilfetarif fehlt" & vbCrLf & "Öffnen Sie die Rechengrundlagen und geben Sie einen Tarif an", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                        Return Nothing
                    End If
                End If
                ' When SQLBestand is -1 or below, the name lookup is not narrowed to a Bestand.
                ' Single quotes in the name are doubled so that the name stays inside the SQL
                ' literal.
                If SQLBestand > -1 Then
                    sql = "select * from BhTarif where name='" & name.Replace("'", "''") & "' AND SQLBestand=" & SQLBestand
                Else
                    sql = "select * from BhTarif where name='" & name.Replace("'", "''") & "'"
                End If
                multiDS = New clsMultiDS(sql, "Bhtarif", hpr5Conn, False, Nothing, True)
                If multiDS.DataTable("bhTarif").Rows.Count = 0 Then
                    If allgemein Or alternativ Then
                        GoTo sectionWirkungsTarif
                    Else
                        Return Nothing
                    End If
                End If
                ' If several rows share the name, the first row's id is taken, and its BhtWerte
                ' rows are added to the same clsMultiDS.
                bhtId = multiDS.DataTable("bhTarif").Rows(0)("id")
                multiDS.Add("Select * from BhtWerte where BhtId=" & bhtId & " AND renteneintrittsalter>59 order by RentenEintrittsalter", "BhtWerte", False, Nothing, True)
                tarifTable = multiDS.DataTable("BhTarif")
            End If
        End If

' Reached by falling through or by GoTo. After a GoTo, multiDS is Nothing or lacks the BhtWerte
' table, and only the alternativ branch below runs, which does not use it.
sectionWirkungsTarif:
        If allgemein Then
            waM = CInt(getSysPar("Beihilfeausgaben", "0")) ' Wirkungsmultiplikator
            bht.WaM = waM
            bht.WaW = waM
            bht.IrW = waM
            bht.IrM = waM
            bht.isAllgemein = True
            Try
                If (Not multiDS Is Nothing) Then
                    bht.werte = multiDS.DataTable("BhtWerte")
                End If
            Catch ex As Exception
                bht.werte = Nothing
            End Try
        ElseIf alternativ = True Then
            Dim waW As Integer

            ' Alternativwerte aus FrmBestand
            waM = FrmBestand.getBhtAlternativ("Versicherter")
            waW = FrmBestand.getBhtAlternativ("Partner")
            ' WaM and IrM take the Versicherter value and WaW and IrW the Partner value; werte is
            ' left Nothing.
            bht.WaM = waM
            bht.WaW = waW
            bht.IrM = waM
            bht.IrW = waW
            bht.isAllgemein = False
            bht.isAlternativ = True
        Else
            'DB! BHtWert-Tabelle ist 1,2...100
            bht.werte = multiDS.DataTable("BhtWerte")
            ' multiDS is set here, because with both flags False every path that skipped the
            ' lookup has already returned Nothing.
            bht.isAllgemein = False

            Dim gefunden As Boolean = False
            If tarifTable IsNot Nothing Then
                If tarifTable.Rows.Count > 0 Then
                    ' Only the wam column is tested for DBNull; when it has a value, the other
                    ' three columns are read as well.
                    If Not tarifTable.Rows(0)("wam") Is System.DBNull.Value Then
                        bht.WaM = tarifTable.Rows(0)("waM")
                        bht.WaW = tarifTable.Rows(0)("waW")
                        bht.IrM = tarifTable.Rows(0)("IrM")
                        bht.IrW = tarifTable.Rows(0)("IrW")
                        gefunden = True
                    End If
                End If
            End If
            If Not gefunden Then 'Defaultwerte eintragen
                ' Prefixing "0" gives a numeric string for the implicit conversion to Single: "7"
                ' becomes "07", that is 7, and the default "0" becomes "00", that is 0.
                bht.WaM = "0" & getSysPar("TarifWABeihM", "0")
                bht.WaW = "0" & getSysPar("TarifWABeihW", "0")
                bht.IrW = "0" & getSysPar("TarifirBeihW", "0")
                bht.IrM = "0" & getSysPar("TarifirBeihM", "0")
            End If
        End If
        Return bht
    End Function

End Module
