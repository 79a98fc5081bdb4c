' Holds the shared state of a calculation run: rule flags, cached tables and buffers, plus the
' connection held in locMDSMandanten. When prognosis is enabled, initBerechnungsLaufCache loads
' the prognose rows into rgDVPrognose. When Beihilfe is also enabled, it loads the Beihilfe-only
' rows into rgDtPrognoseBeih. closeMe releases these caches, closes any open connection in
' locMDSMandanten and resets the buffers. Call it after a run so the next run starts without stale
' data.
Partial Module vma

    Friend isInterimATZ As Boolean = False
    Private zins7Vektor As New Dictionary(Of Integer, Single)
    Friend bufIsAltersgeld As Boolean
    Friend rgMntelBeih As Boolean = False
    Private useZinsvektor As Boolean

    Private rgAmtszeitBeachten As Boolean
    Friend buf_isAltersgeld As Boolean
    Friend rgVerteilung As Boolean
    Friend bufPersId As Long
    Friend rgGhJubi As Boolean
    Friend rgGhKap As Boolean
    Friend rgGhTechnRentner As Boolean
    Friend rgGehaltTrendATZ As Boolean
    Friend rgGhEhAktive As Boolean
    Friend rgATZAbfindungInRente As Boolean = False
    Friend rgZinsVersorgung As Single

    Friend Const zhEStG As String = "EStG"
    Friend Const zhMandant As String = "Ma"
    Friend Const zhRechenGrundlagen As String = "Rg"
    Friend Const zhPerson As String = "Pe"
    ''' <summary>
    ''' The value keeps its trailing space.
    ''' </summary>
    Friend Const zhRestlaufZeit As String = "Rl "
    Friend bufkGRVJahre As Double
    Friend isBarwertVerfahren As Boolean
    Friend isTeilwertVerfahren As Boolean
    Friend hasVorsorgeBerechnung As Boolean
    Friend hasBeih As Boolean
    Friend hasATZ As Boolean
    Friend hasJubi As Boolean
    Private bufBT As beihilfe.beihilfeTarif = Nothing
    Private bufDtJubiAllg As DataTable = Nothing
    Friend buf_VorsorgeZinsFuss As Single
    Friend buf_Zins2 As String
    Private ergZinsGrundlage As String

    Private dtZinsvektor As DataTable

    Friend locMDSMandanten As clsMultiDS = Nothing

    ''' <summary>
    ''' Runs in one Try block, so an exception stops the remaining resets and is shown in a message
    ''' box instead of reaching the caller.
    ''' </summary>
    Friend Sub closeMe()
        Try
            rgDVPrognose = Nothing
            rgDtPrognoseBeih = Nothing
            If Not locMDSMandanten Is Nothing Then
                ' The connection is closed only while still open, and the holder is then cleared
                ' either way.
                If Not locMDSMandanten.Conn.isClosed Then
                    locMDSMandanten.Conn.CloseConn()
                End If
                locMDSMandanten = Nothing
            End If
            ' Resets buf_mid to -1 rather than leaving the last value in place.
            buf_mid = -1
            bufBT = Nothing
            bufDtJubiAllg = Nothing
            dtZinsvektor = Nothing
            drPrognoseBeihilfe = Nothing
        Catch ex As Exception
            MsgBox("Fehler in Zeile 80: " & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Sub

    ''' <summary>
    ''' Always returns True; a failing query raises its exception to the caller instead of returning
    ''' False. When glob_prognose is off, nothing is loaded and the cached views keep their current
    ''' values.
    ''' </summary>
    Friend Function initBerechnungsLaufCache() As Boolean
        Dim retVal As Boolean
        Dim mdsMandanten As clsMultiDS = Nothing
        Dim dt As DataTable
        Dim strSelect As String

        If GlobalVars.glob_prognose Then

            ' A non-negative SQLBestand restricts the rows. For example, 3 builds "WHERE
            ' SQLBestand=3", while -1 loads every prognose row; both sort by gueltig then id.
            If SQLBestand > -1 Then
                strSelect = "Select * from prognose WHERE SQLBestand=" & CStr(SQLBestand) & " order by gueltig,id"
            Else
                strSelect = "Select * from prognose order by gueltig,id"
            End If

            mdsMandanten = New clsMultiDS(strSelect, "prognose", GlobalVars.hpr5Conn, False, Nothing, True)

            dt = mdsMandanten.get_DataTable("prognose")
            rgDVPrognose = dt.DefaultView

            If GlobalVars.glob_beih Then
                ' The boolean filter literal depends on the provider: 1 for SQLClient and True for
                ' all others.
                If GlobalVars.hpr5Conn.Provider = providerFactory.AdoNetProvider.SQLClient Then
                    If SQLBestand > -1 Then
                        strSelect = "Select * from prognose WHERE SQLBestand=" & CStr(SQLBestand) & " AND Beihilfe=1 order by gueltig,id"
                    Else
                        strSelect = "Select * from prognose WHERE Beihilfe=1 order by gueltig,id"
                    End If
                Else
                    If SQLBestand > -1 Then
                        strSelect = "Select * from prognose WHERE SQLBestand=" & CStr(SQLBestand) & " AND Beihilfe=True order by gueltig,id"
                    Else
                        strSelect = "Select * from prognose WHERE Beihilfe=True order by gueltig,id"
                    End If
                End If

                ' This reuses the local variable, so only the DataView from the first query keeps
                ' the first table.
                mdsMandanten = New clsMultiDS(strSelect, "prognose", GlobalVars.hpr5Conn, False, Nothing, True)
                rgDtPrognoseBeih = mdsMandanten.get_DataTable("prognose")

            End If
        End If

        ' Only locMDSMandanten is closed by closeMe; the local query objects above are never
        ' assigned to it.
        locMDSMandanten = Nothing

        retVal = True
        Return retVal

    End Function


    Friend berechnung As baustein
    Private rgBeihTarifTabelle As String
    Friend drPrognoseBeihilfe() As System.Data.DataRow
    Friend bufPrognosePension As Boolean

End Module
