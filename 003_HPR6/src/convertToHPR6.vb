''' <summary>
''' Converts an older database into the layout the newer program expects. It builds one
''' calculation-basis row per method (Rechengrundlagen) and one general row, taking template values
''' from RgVorlagen and laying them over the system parameters. It also upgrades the perserg2,
''' syspar and Prognose tables. An Access variant handles one file; a SQL Server variant repeats the
''' work for each stock in SQLBestand, which init must first load into dtBestande from a non-Access
''' connection. Both create functions fill the rows returned by getDrRg and getDrRGa, save them once
''' through saveRGToDB, and report errors by message box and a False result.
''' </summary>
Module convertToHPR6
    ''' <summary>
    ''' Rows of SQLBestand, one per stock, loaded by init; their id column drives the stock loop in
    ''' createRechengrundlagenSQL. It stays Nothing when init ran against an Access connection.
    ''' </summary>
    Dim dtBestande As DataTable
    Friend Sub init(Optional conn As clsConn = Nothing)
        ' Without an argument, the module-wide hpr5Conn is read.
        If conn Is Nothing Then conn = hpr5Conn
        ' The stock list is read only for server connections; on Access, dtBestande is left
        ' untouched.
        If conn.server <> HPRDB.serverTyp.ACCESS Then
            Dim ds As New clsMultiDS("Select * from SQLBestand", "SQLBestand", conn, False, Nothing, False)
            dtBestande = ds.dataTable("SQLBestand")
        End If
    End Sub
    ''' <summary>
    ''' Access variant. It creates both target tables and turns each distinct template name in
    ''' RgVorlagen into a filled calculation-basis row. It then fills the general row from the
    ''' parameters of the last template read and saves. It returns True on success or when the first
    ''' table cannot be created, and False after any reported error.
    ''' </summary>
    Friend Function createRechengrundlagenAccess(ByVal hprConn As clsConn) As Boolean
        Dim coll As Collection
        ' Declared outside the template loop. Afterwards it holds the collection built for the
        ' last template name read, even one that the Select Case rejected, and that collection
        ' feeds the general row.
        Dim colSysparRG As Collection :colSysparRG = Nothing
        Try
            frmBestandFunc.globFrmBestand.ScreenWait(True, "Konvertiere Rechengrundlagen")

            'rechengrundlagen
            'mache aus den Vorlagen einzelne rechengrundlagen
            'intern wird die Bezeichnung Rechengrundlage verwendet

            Dim sql As String :sql = "CREATE TABLE Rechengrundlagen (" &
                "id counter primary key not null," &
                "Bewertungsverfahren varchar(255)," &
                "ATZVariante varchar(255) NULL," &
                "VarianteJubi varchar(255) NULL," &
                "ZinsGrundlage varchar(255) NULL," &
                "RechnungsZinsVers double NULL," &
                "RechnungsZins2 varchar(10) NULL," &
                "RechnungsZinsBH double NULL," &
                "RechnungsZinsATZ double NULL," &
                "FBegGrundlage varchar(255) NULL," &
                "FBeginn smallint NULL," &
                "JubiRatierlich bit," &
                "RechnungsZinsJubi double NULL," &
                "Rententrend double NULL," &
                "Gehaltstrend double NULL," &
                "ghTrendJubi bit NULL," &
                "ghTrendATZ bit NULL," &
                "flEndAlter smallint NULL," &
                "flukBeih bit NULL," &
                "flukJubi bit NULL," &
                "FluktuationVariante varchar(255) NULL," &
                "flWert double NULL," &
                "mntelBeih bit NULL," &
                "mntelVerfahren varchar(255) NULL," &
                "ratierlich bit NULL," &
                "degressivesmntel bit," &
                "bilmogRatierlich bit" &
                ")"

            ' A failing CREATE TABLE for Rechengrundlagen stops the conversion. The method returns
            ' True at once, and neither the second table nor any row is produced, so a second run
            ' on a file that already has this table ends here.
            Try
                hpr5Conn.CallSQL(sql, True, True)
            Catch ex As Exception

                Return True
            End Try

            sql = "CREATE TABLE RechengrundlagenAllgemein(" &
                    "id counter primary key not null," &
                    "Altersgenauigkeit varchar(2) NULL," &
                    "AnrSVProzent double NULL," &
                    "AnspGewErstJ varchar(255) NULL," &
                    "AnzZahlungen double NULL," &
                    "ATZAbfindung bit NULL," &
                    "BeihTarif varchar(255) NULL," &
                    "besTab varchar(255) NULL," &
                    "BilMon smallint NULL," &
                    "BundesLand varchar(255) NULL," &
                    "DomiAnr bit NULL," &
                    "DomiZus bit NULL," &
                    "ErmittlungGRV varchar(255) NULL," &
                    "ghTrendBeih bit NULL," &
                    "ghTrendEhAktive bit NULL," &
                    "HrWert double NULL," &
                    "MindestVersbeachten bit NULL," &
                    "RDynZeitpunkt varchar(255) NULL," &
                    "RenteAb varchar(3) NULL," &
                    "RenteAbFWB varchar(3) NULL," &
                    "RentenEinIR bit NULL," &
                    "Richttafel varchar(255) NULL," &
                    "RUFaktor double NULL," &
                    "Stichtag 	 datetime NULL," &
                    "SVAnrechEUR double NULL," &
                    "WaisenEndAlter smallint NULL," &
                    "rente45DJ bit NULL" &
                    ")"
            ' Unlike the first statement, a failure here falls to the outer handler and yields
            ' False.
            hpr5Conn.CallSQL(sql, True, True)

        Catch ex As Exception
            MsgBox("Fehler Konvertieren Rechengrundlagen-Erstellen Tabellen: ", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return False
        End Try
        ' Prepared before rows are requested from getDrRg and getDrRGa below; in this variant it
        ' receives Nothing instead of a connection.
        rechengrundlagen.rgInit(Nothing)
        ' Only the keys matter. The values are Nothing, and getSysParRGAllItems uses this
        ' collection only through Contains, so a template row replaces a parameter only when its
        ' code is one of these keys. VB Collection keys ignore case, so "Beih-Tarif" also answers
        ' to "beih-tarif" later.
        coll = New Collection
        coll.Add(Nothing, "ATZVariante", Nothing, Nothing)
        coll.Add(Nothing, "VarianteJubi", Nothing, Nothing)
        coll.Add(Nothing, "ZinsGrundlage", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsVers", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZins2", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsBH", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsATZ", Nothing, Nothing)
        coll.Add(Nothing, "FBegGrundlage", Nothing, Nothing)
        coll.Add(Nothing, "FBeginn", Nothing, Nothing)
        coll.Add(Nothing, "Beih-Tarif", Nothing, Nothing)
        coll.Add(Nothing, "JubiRatierlich", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsJubi", Nothing, Nothing)
        ' Keys keep this spelling. The rententrend and gehaltstrend columns are therefore mapped
        ' to them explicitly below, because a Contains on the column caption would not find them.
        coll.Add(Nothing, "Rententrent", Nothing, Nothing)
        coll.Add(Nothing, "Gehaltstrent", Nothing, Nothing)
        coll.Add(Nothing, "degressivesmntel", Nothing, Nothing)
        coll.Add(Nothing, "bilmogRatierlich", Nothing, Nothing)

        ' All template rows are read once; getSysParRGAllItems filters them per name in memory.
        Dim ds As New clsMultiDS("SELECT * FROM RgVorlagen", "RgVorlagen", hpr5Conn, False, Nothing, True)
        Try
            Dim dtRgVorlagen As DataTable = ds.dataTable("RgVorlagen")

            ' Distinct template names; each yields at most one calculation-basis row.
            ds = New clsMultiDS("SELECT Vorlage FROM RGVorlagen group by Vorlage", "RGVorlagen", hpr5Conn, False, Nothing, True)
            Dim dtRo As DataTable = ds.dataTable("RgVorlagen")

            Dim VorlageNeu As String :VorlageNeu = Nothing
            For Each drVorlagenNeu As DataRow In dtRo.Rows
                ' Rows with a null name are skipped, so CStr below never sees DBNull.
                If drVorlagenNeu("Vorlage") Is DBNull.Value Then Continue For

                VorlageNeu = CStr(drVorlagenNeu("Vorlage"))
                ' The parameter collection for this name: the system parameters, with each listed
                ' code replaced by the template's Wert.
                colSysparRG = getSysParRGAllItems(VorlageNeu, coll, dtRgVorlagen)

                Dim drRg As DataRow
                ' Names are compared in lower case, so "PUC" and "puc" both reach the PUC method.
                ' In this variant "bilmog" maps to the plain Anwartschaftsbarwertverfahren row.
                ' Any other name is announced in a message box and skipped without ending the
                ' conversion.
                Select Case VorlageNeu.ToLower
                    Case "estg teilwertverfahren"
                        drRg = getDrRg("EStG Teilwertverfahren")
                    Case "hgb anwartschaftsbarwertverfahren (puc)", "puc"
                        drRg = getDrRg("HGB Anwartschaftsbarwertverfahren (PUC)")
                    Case "hgb teilwertverfahren"
                        drRg = getDrRg("HGB Teilwertverfahren")
                    Case "modifiziertes teilwertverfahren"
                        drRg = getDrRg("HGB modifiziertes Teilwertverfahren nach Engbroks")
                    Case "hgb anwartschaftsbarwertverfahren", "bilmog"
                        drRg = getDrRg("HGB Anwartschaftsbarwertverfahren")
                    ' "IFRS".ToLower evaluates at run time to "ifrs", so only that spelling, in
                    ' any case, selects the IFRS row.
                    Case "IFRS".ToLower
                        drRg = getDrRg("IFRS (IAS 19) Anwartschaftsbarwertverfahren")
                    Case Else
                        MsgBox("Das Verfahren " & VorlageNeu & " kann nicht übernommen werden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                        Continue For
                End Select
                ' Every column of the row's table is visited. Caption equals the column name
                ' unless it was set otherwise.
                For Each rgCol As DataColumn In drRg.Table.Columns

                    Select Case rgCol.Caption.ToLower
                        ' The empty cases leave id, method name and stock id as getDrRg returned
                        ' them.
                        Case "id"
                        Case "bewertungsverfahren"
                        Case "sqlbestand"
                        Case "rententrend"
                            If colSysparRG.Contains("Rententrent") Then drRg(rgCol.Caption) = colSysparRG("Rententrent")
                        Case "gehaltstrend"
                            If colSysparRG.Contains("Gehaltstrent") Then drRg(rgCol.Caption) = colSysparRG("Gehaltstrent")
                        Case "rente45dj"
                            ' Read without a Contains check. If the collection has no
                            ' 45Dienstjahre key, the indexer throws, and the outer handler reports
                            ' it and returns False.
                            drRg("rente45DJ") = colSysparRG("45Dienstjahre")
                        Case "rechnungszinsvers"
                            If colSysparRG.Contains(rgCol.Caption) Then
                                Try
                                    ' The Object-to-string comparison treats Nothing and "" alike
                                    ' as empty, so only filled parameters overwrite the column. A
                                    ' value the column cannot hold, such as text in a double
                                    ' column, throws here; the column is named in the message and
                                    ' the method returns False.
                                    If colSysparRG(rgCol.Caption) <> "" Then drRg(rgCol.Caption) = colSysparRG(rgCol.Caption)
                                Catch ex As Exception
                                    MsgBox("Fehler Konvertieren Rechengrundlagen-" & rgCol.Caption, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                                    Return False
                                End Try
                            End If
                        Case Else
                            ' Same rule as for rechnungszinsvers: listed, non-empty parameters are
                            ' copied, and a failing assignment reports the column and returns
                            ' False.
                            If colSysparRG.Contains(rgCol.Caption) Then
                                Try
                                    If colSysparRG(rgCol.Caption) <> "" Then drRg(rgCol.Caption) = colSysparRG(rgCol.Caption)
                                Catch ex As Exception
                                    MsgBox("Fehler Konvertieren Rechengrundlagen-" & rgCol.Caption, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                                    Return False
                                End Try
                            End If
                    End Select
                Next
            Next
        Catch ex As Exception
            MsgBox("Fehler Konvertieren Rechengrundlagen", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return False
        End Try
        ' Still Nothing when every template name was null or none existed; the general row is then
        ' left unfilled.
        If colSysparRG IsNot Nothing Then
            Try

                ' The single general row, filled from the parameters of the last template
                ' processed.
                Dim drRg As DataRow = getDrRGa()

                For Each rgCol As DataColumn In drRg.Table.Columns
                    Try
                        Select Case rgCol.Caption.ToLower
                            Case "id"
                            Case "bewertungsverfahren"
                            Case "sqlbestand"
                            Case "beihtarif"
                                ' Continue For moves to the next column when no tariff parameter
                                ' exists. The lower-case key matches the "Beih-Tarif" key because
                                ' Collection keys ignore case.
                                If Not colSysparRG.Contains("beih-tarif") Then Continue For
                                drRg(rgCol.Caption) = colSysparRG.Item("beih-tarif")
                            Case "rente45dj"
                                If colSysparRG.Contains("45Dienstjahre") Then drRg(rgCol.Caption) = colSysparRG.Item("45Dienstjahre")
                            Case Else
                                If colSysparRG.Contains(rgCol.Caption) Then
                                    Try
                                        If colSysparRG.Item(rgCol.Caption) <> "" Then drRg(rgCol.Caption) = colSysparRG.Item(rgCol.Caption)
                                    Catch ex As Exception
                                        ' Rethrown so the per-column handler below names the
                                        ' failing column.
                                        Throw
                                    End Try
                                End If
                        End Select
                    Catch ex As Exception
                        MsgBox("Fehler Konvertieren Rechengrundlagen-" & rgCol.Caption, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                        Return False
                    End Try
                Next
            Catch ex As Exception
                MsgBox("Fehler Konvertieren Rechengrundlagen-allgem. Rechengrundlagen", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                Return False
            End Try

        End If
        Try
            ' One save after all rows are filled. If it fails, the tables created above remain and
            ' the method returns False.
            saveRGToDB()
        Catch ex As Exception
            MsgBox("Fehler Konvertieren Rechengrundlagen-Speichern", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Server variant of the same mapping. The tables get an IDENTITY id starting at 0 and a
    ''' SQLBestand column. The template conversion is repeated for each stock in dtBestande,
    ''' followed by a single save.
    ''' </summary>
    Friend Function createRechengrundlagenSQL(ByVal hprConn As clsConn) As Boolean
        Dim coll As Collection
        Dim colSysparRG As Collection : colSysparRG = Nothing
        Dim sqlBestand As Integer
        Try
            frmBestandFunc.globFrmBestand.ScreenWait(True, "Konvertiere Rechengrundlagen")

            'rechengrundlagen
            'mache aus den Vorlagen einzelne rechengrundlagen
            'intern wird die Bezeichnung Rechengrundlage verwendet

            Dim sql As String :sql = "CREATE TABLE [dbo].[Rechengrundlagen]([ID] [bigint] IDENTITY(0,1) NOT NULL," &
                "[Bewertungsverfahren] [nvarchar](255) NOT NULL," &
                "[ATZVariante] [nvarchar](255) NULL," &
                "[VarianteJubi] [nvarchar](255) NULL," &
                "[ZinsGrundlage] [nvarchar](255) NULL," &
                "[RechnungsZinsVers] [float] NULL," &
                "[RechnungsZins2] [nvarchar](10) NULL," &
                "[RechnungsZinsBH] [float] NULL," &
                "[RechnungsZinsATZ] [float] NULL," &
                "[FBegGrundlage] [nvarchar](255) NULL," &
                "[FBeginn] [tinyint] NULL," &
                "[flEndAlter] [tinyint] NULL," &
                "[flukBeih] [bit] NULL," &
                "[flukJubi] [bit] NULL," &
                "[FluktuationVariante] [nvarchar](255) NULL," &
                "[flWert] [float] NULL," &
                "[ghTrendJubi] [bit] NULL," &
                "[ghTrendATZ] [bit] NULL," &
                "[JubiRatierlich] [bit] NULL," &
                "[mntelBeih] [bit] NULL," &
                "[mntelVerfahren] [nvarchar](255) NULL," &
                "[ratierlich] [bit] NULL," &
                "[RechnungsZinsJubi] [float] NULL," &
                "[Rententrend] [float] NULL," &
                "[Gehaltstrend] [float] NULL," &
                "[degressivesmntel] [bit] NULL," &
                "[bilmogRatierlich] [bit] NULL," &
                "[SQLBestand] [smallint] NULL CONSTRAINT [PK_Rechengrundlagen] " &
                "PRIMARY KEY CLUSTERED ([ID] Asc)) " &
                "ON [PRIMARY]"

            ' Unlike the Access variant, a failing CREATE here ends in the handler below and
            ' returns False rather than True.
            hprConn.CallSQL(sql, True, True)

            sql = "CREATE TABLE [dbo].[RechengrundlagenAllgemein]([ID] [bigint] IDENTITY(0,1) NOT NULL," &
                    "[Altersgenauigkeit] [varchar](2) NULL," &
                    "[AnrSVProzent] [float] NULL," &
                    "[AnspGewErstJ] [nvarchar](255) NULL," &
                    "[AnzZahlungen] [float] NULL," &
                    "[ATZAbfindung] [bit] NULL," &
                    "[BeihTarif] [nvarchar](255) NULL," &
                    "[besTab] [nvarchar](255) NULL," &
                    "[BilMon] [tinyint] NULL," &
                    "[BundesLand] [nvarchar](255) NULL," &
                    "[DomiAnr] [bit] NULL," &
                    "[DomiZus] [bit] NULL," &
                    "[ErmittlungGRV] [nvarchar](255) NULL," &
                    "[ghTrendBeih] bit NULL," &
                    "ghTrendEhAktive bit NULL," &
                    "[HrWert] [float] NULL," &
                    "[MindestVersbeachten] [bit] NULL," &
                    "[RDynZeitpunkt] [nvarchar](255) NULL," &
                    "[RenteAb] [nvarchar](3) NULL," &
                    "[RenteAbFWB] [nvarchar](3) NULL," &
                    "[RentenEinIR] [bit] NULL," &
                    "[Richttafel] [nvarchar](255) NULL," &
                    "[RUFaktor] [float] NULL," &
                    "[SVAnrechEUR] [float] NULL," &
                    "[Stichtag] [smalldatetime] NULL," &
                    "[WaisenEndAlter] [tinyint] NULL," &
                    "[rente45DJ] [bit] NULL," &
                    "[ghTrendTechnRentner] [bit] NULL," &
                    "[SQLBestand] [smallint] NULL CONSTRAINT" &
                    " [PK_RechengrundlagenAllgemein] PRIMARY KEY CLUSTERED ([ID] " &
                    "Asc)) ON [PRIMARY]"
            hprConn.CallSQL(sql, True, True)
            ' Prepared with the server connection only after both tables were created.
            rechengrundlagen.rgInit(hprConn)

        Catch ex As Exception
            MsgBox("Fehler Konvertieren Rechengrundlagen-Erstellen Tabellen: ", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return False
        End Try
        coll = New Collection
        coll.Add(Nothing, "ATZVariante", Nothing, Nothing)
        coll.Add(Nothing, "VarianteJubi", Nothing, Nothing)
        coll.Add(Nothing, "ZinsGrundlage", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsVers", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZins2", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsBH", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsATZ", Nothing, Nothing)
        coll.Add(Nothing, "FBegGrundlage", Nothing, Nothing)
        coll.Add(Nothing, "FBeginn", Nothing, Nothing)
        coll.Add(Nothing, "Beih-Tarif", Nothing, Nothing)
        coll.Add(Nothing, "JubiRatierlich", Nothing, Nothing)
        coll.Add(Nothing, "RechnungsZinsJubi", Nothing, Nothing)
        coll.Add(Nothing, "Rententrent", Nothing, Nothing)
        coll.Add(Nothing, "Gehaltstrent", Nothing, Nothing)
        coll.Add(Nothing, "degressivesmntel", Nothing, Nothing)
        coll.Add(Nothing, "bilmogRatierlich", Nothing, Nothing)

        ' Requires init to have filled dtBestande. The loop sits outside any Try, so an exception
        ' raised by the loop itself goes to the caller.
        For Each dr As DataRow In dtBestande.Rows

            sqlBestand = CInt(dr("id"))
            ' Reset per stock, so a stock without named templates does not fill its general row
            ' from the previous stock's parameters.
            colSysparRG = Nothing
            ' Parameters and the active stock are switched before this stock's template queries
            ' and getSysParRGAllItems, which starts from getSysParAllItems.
            initSysPar(CStr(sqlBestand), Nothing)
            sqlServer.SQLBestand = sqlBestand

            ' Both queries are limited to the current stock; with sqlBestand 3, only that stock's
            ' templates and names are read.
            Dim ds As New clsMultiDS("SELECT * FROM RgVorlagen WHERE sqlBestand=" & sqlBestand, "RgVorlagen", hpr5Conn, False, Nothing, True)
            Try
                Dim dtRgVorlagen As DataTable = ds.dataTable("RgVorlagen")

                ds = New clsMultiDS("SELECT Vorlage FROM RGVorlagen WHERE sqlBestand=" & sqlBestand & " GROUP BY Vorlage", "RGVorlagen", hpr5Conn, False, Nothing, True)
                Dim dtRo As DataTable = ds.dataTable("RgVorlagen")

                Dim VorlageNeu As String :VorlageNeu = Nothing
                For Each drVorlagenNeu As DataRow In dtRo.Rows

                    If drVorlagenNeu("Vorlage") Is DBNull.Value Then Continue For

                    VorlageNeu = CStr(drVorlagenNeu("Vorlage"))
                    colSysparRG = getSysParRGAllItems(VorlageNeu, coll, dtRgVorlagen)

                    Dim drRg As DataRow
                    Select Case VorlageNeu.ToLower
                        ' Here "bilmog" maps to the PUC row, whereas the Access variant maps it to
                        ' the plain Anwartschaftsbarwertverfahren row.
                        Case "bilmog"
                            drRg = getDrRg("HGB Anwartschaftsbarwertverfahren (PUC)")
                        Case "estg teilwertverfahren"
                            drRg = getDrRg("EStG Teilwertverfahren")
                        Case "hgb anwartschaftsbarwertverfahren (puc)", "puc"
                            drRg = getDrRg("HGB Anwartschaftsbarwertverfahren (PUC)")
                        Case "hgb teilwertverfahren"
                            drRg = getDrRg("HGB Teilwertverfahren")
                        Case "modifiziertes teilwertverfahren"
                            drRg = getDrRg("HGB modifiziertes Teilwertverfahren nach Engbroks")
                        Case "hgb anwartschaftsbarwertverfahren"
                            drRg = getDrRg("HGB Anwartschaftsbarwertverfahren")
                        Case "IFRS".ToLower
                            drRg = getDrRg("IFRS (IAS 19) Anwartschaftsbarwertverfahren")
                        Case Else
                            MsgBox("Das Verfahren " & VorlageNeu & " kann nicht übernommen werden", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                            Continue For
                    End Select
                    For Each rgCol As DataColumn In drRg.Table.Columns

                        Select Case rgCol.Caption.ToLower
                            Case "id"
                            Case "bewertungsverfahren"
                            Case "sqlbestand"
                            Case "rententrend"
                                If colSysparRG.Contains("Rententrent") Then drRg(rgCol.Caption) = colSysparRG("Rententrent")
                            Case "gehaltstrend"
                                If colSysparRG.Contains("Gehaltstrent") Then drRg(rgCol.Caption) = colSysparRG("Gehaltstrent")
                            Case "rente45dj"
                                ' As in the Access variant, a missing 45Dienstjahre key throws and
                                ' ends in the handler below with False.
                                drRg("rente45DJ") = colSysparRG("45Dienstjahre")
                            Case Else
                                If colSysparRG.Contains(rgCol.Caption) Then
                                    Try
                                        If colSysparRG(rgCol.Caption) <> "" Then drRg(rgCol.Caption) = colSysparRG(rgCol.Caption)
                                    Catch ex As Exception
                                        MsgBox("Fehler Konvertieren Rechengrundlagen-" & rgCol.Caption, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                                        Return False
                                    End Try
                                End If
                        End Select
                    Next
                Next
            Catch ex As Exception
                MsgBox("Fehler Konvertieren Rechengrundlagen", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                Return False
            End Try
            ' Filled once per stock, from the parameters of that stock's last template.
            If colSysparRG IsNot Nothing Then
                Try

                    Dim drRg As DataRow = getDrRGa()

                    For Each rgCol As DataColumn In drRg.Table.Columns
                        Try
                            Select Case rgCol.Caption.ToLower
                                Case "id"
                                Case "bewertungsverfahren"
                                Case "sqlbestand"
                                Case "beihtarif"
                                    If Not colSysparRG.Contains("beih-tarif") Then Continue For
                                    drRg(rgCol.Caption) = colSysparRG.Item("beih-tarif")
                                Case "rente45dj"
                                    If colSysparRG.Contains("45Dienstjahre") Then drRg(rgCol.Caption) = colSysparRG.Item("45Dienstjahre")

                                Case Else
                                    If colSysparRG.Contains(rgCol.Caption) Then
                                        Try
                                            If colSysparRG.Item(rgCol.Caption) <> "" Then drRg(rgCol.Caption) = colSysparRG.Item(rgCol.Caption)
                                        Catch ex As Exception
                                            Throw
                                        End Try
                                    End If
                            End Select
                        Catch ex As Exception
                            MsgBox("Fehler Konvertieren Rechengrundlagen-" & rgCol.Caption, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                            Return False
                        End Try
                    Next

                Catch ex As Exception
                    MsgBox("Fehler Konvertieren Rechengrundlagen-allgem. Rechengrundlagen", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
                    Return False
                End Try
            End If
        Next

        Try
            ' A single save follows the loop over all stocks; an error in any stock returns before
            ' this point.
            saveRGToDB()
        Catch ex As Exception
            MsgBox("Fehler Konvertieren Rechengrundlagen-Speichern", MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sets the aktVorlage60 parameter from RGVorlage2HPR6Vorlage(""). When perserg2 still lacks
    ''' Rententrend, it adds the two trend columns and widens syspar code and wert to 255
    ''' characters. The Rententrend check alone decides whether all four statements run. It always
    ''' returns True.
    ''' </summary>
    Friend Function allgemein(ByVal hpr5Conn As clsConn, ByVal dtPErsErg2 As DataTable) As Boolean
        sysparFNC.setSysPar("aktVorlage60", Hpr5Kompatibel.RGVorlage2HPR6Vorlage(""))

        If Not dtPErsErg2.Columns.Contains("Rententrend") Then
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD Rententrend varchar(10)", True, True)
            hpr5Conn.CallSQL("ALTER TABLE perserg2 ADD Gehaltstrend varchar(10)", True, True)
            hpr5Conn.CallSQL("ALTER TABLE syspar ALTER COLUMN code varchar(255)", True, True)
            hpr5Conn.CallSQL("ALTER TABLE syspar ALTER COLUMN wert varchar(255)", True, True)

        End If

        Return True
    End Function
    ''' <summary>
    ''' Adds gueltig and abStichtag to Prognose and fills them. It returns True early, with no
    ''' updates, when either column already exists, so the updates run only on the call that adds
    ''' both columns.
    ''' </summary>
    Friend Function updatePrognose(ByVal hpr5Conn As clsConn) As Boolean
        Dim sql As String

        frmBestandFunc.globFrmBestand.ScreenWait(True, "Konvertiere Prognosetabelle")
        ' WHERE 1=2 returns no rows but still supplies the column list for the Contains checks.
        Dim ds As New clsMultiDS("SELECT * FROM PRognose WHERE 1=2", "Prognose", hpr5Conn, False, Nothing, True)
        Dim dtPrognose As DataTable : dtPrognose = ds.dataTable("Prognose")

        If hpr5Conn.server = HPRDB.serverTyp.ACCESS Then

            If Not dtPrognose.Columns.Contains("gueltig") Then
                sql = "ALTER TABLE Prognose ADD gueltig smalldatetime"
                hpr5Conn.CallSQL(sql, True, True)
            Else
                Return True
            End If

            If Not dtPrognose.Columns.Contains("abStichtag") Then
                sql = "ALTER TABLE Prognose ADD abStichtag bit"
                hpr5Conn.CallSQL(sql, True, True)
            Else
                Return True
            End If
        Else
            If Not dtPrognose.Columns.Contains("gueltig") Then
                sql = "ALTER TABLE Prognose ADD gueltig smalldatetime"
                hpr5Conn.CallSQL(sql, True, True)
            Else
                Return True
            End If
            If Not dtPrognose.Columns.Contains("abStichtag") Then
                sql = "ALTER TABLE Prognose ADD abStichtag bit"
                hpr5Conn.CallSQL(sql, True, True)
            Else
                Return True
            End If

        End If

        ' abStichtag becomes 1 on every row only when the stored handling text equals this
        ' sentence exactly; any other or missing value gives 0.
        If getSysPar("prognoseSttagHandling", "") = "alle angegebenen Erhöhungen werden ab dem Berechnungsstichtag verwendet" Then
            sql = "UPDATE Prognose set abStichtag =1"
            hpr5Conn.CallSQL(sql, True, True)
        Else
            sql = "UPDATE Prognose set abStichtag =0"
            hpr5Conn.CallSQL(sql, True, True)
        End If

        ' gueltig starts as a copy of each row's stichtag.
        hpr5Conn.CallSQL("UPDATE prognose set gueltig=stichtag", True, True)



        If getSysPar("prognoseSttagHandling", "") = "alle angegebenen Erhöhungen werden ab dem Berechnungsstichtag verwendet" Then
            sql = "UPDATE Prognose set abStichtag =1"
            hpr5Conn.CallSQL(sql, True, True)
        Else
            sql = "UPDATE Prognose set abStichtag =0"
            hpr5Conn.CallSQL(sql, True, True)
        End If
        hpr5Conn.CallSQL("UPDATE prognose set gueltig=stichtag", True, True)
        ' An empty PrognoseLaDyn adds no row.
        If getSysPar("PrognoseLaDyn", "") <> "" Then
            ' Commas become dots so the value is a valid SQL number literal: "1,5" turns into 1.5.
            Dim prognoseLaDyn As String = Replace(getSysPar("PrognoseLaDyn", ""), ",", ".")
            ' SQLBestand is written only when a stock is set (greater than -1). The new row
            ' carries la=1, aktive=0, abStichtag=1, and the converted value in Wert.
            If sqlServer.SQLBestand > -1 Then
                hpr5Conn.CallSQL("INSERT INTO Prognose (gueltig,stichtag,abStichtag,aktive,la,Wert,SQLBestand)" &
                                      "VALUES('01.01.2017','01.01.2017',1,0,1," & prognoseLaDyn & "," & sqlServer.SQLBestand & ")", True, True)
            Else
                hpr5Conn.CallSQL("INSERT INTO Prognose (gueltig,stichtag,abStichtag,aktive,la,Wert)" &
                                     "VALUES('01.01.2017','01.01.2017',1,0,1," & prognoseLaDyn & ")", True, True)

            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the parameter collection for one template. It starts from getSysParAllItems; for each
    ''' RgVorlagen row of that name whose code is a key of colRGinVorlagen, it replaces the entry
    ''' under that code with the row's Wert.
    ''' </summary>
    Private Function getSysParRGAllItems(vorlagerg As String, colRGinVorlagen As Collection, dtRgVorlagen As DataTable) As Collection
        Dim colSysParRG As Collection : colSysParRG = getSysParAllItems()
        Try
            ' Single quotes are doubled for the DataTable filter, so a'b becomes a''b. Rows arrive
            ' in id order, so when a code repeats, the higher id wins: id 3 with Wert 1.5, then id
            ' 7 with Wert 2.0, leaves 2.0.
            For Each drRG As DataRow In dtRgVorlagen.Select("Vorlage='" & Replace(vorlagerg, "'", "''") & "'", "id")
                If colRGinVorlagen.Contains(CStr(drRG("code"))) Then
                    If colSysParRG.Contains(CStr(drRG("code"))) Then
                        ' Removed first, because Add with an existing key throws.
                        colSysParRG.Remove(drRG("code"))
                    End If
                    colSysParRG.Add(drRG("Wert"), CStr(drRG("Code")))
                End If
            Next
        Catch ex As Exception
            ' The error is shown but not rethrown; the partly updated collection is still
            ' returned.
            MsgBox("Fehler in Zeile 87: " & ex.Message, MsgBoxStyle.Exclamation, "HPR Pensionsrückstellung")
        End Try

        Return colSysParRG
    End Function



End Module
