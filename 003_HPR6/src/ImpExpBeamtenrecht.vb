''' <summary>
''' Imports a semicolon-separated file of civil-servant pension records into the in-memory Person,
''' PersDyn, PersVek, PersTZ and, when GlobalVars.glob_Jubilaeum is set, PersJub tables. doImport
''' loads those tables through loadData and skips the first file line as a header. For every other
''' line it pairs each cell with the key at the same position in Columns, turns the pairs into a
''' bssBestand with getDataBEA, and writes that object into the tables with putDataBEA, which hands
''' over to fill_aktive or fill_rentner. getDataBEA stores the ATZ values of the row in shared BSS
''' fields, and fill_aktive reads them back, so a row must be parsed and then written before the
''' next row is parsed. Mandant rows are saved at once, one row at a time, by convertMitgliedToMid;
''' all other tables are saved together after the loop. Messages for every row collect in Ergebnis,
''' which doImport, doExport and validate all return.
''' </summary>
Public Class ImpExpBeamtenrecht

    Inherits ImpExpBasis

    ''' <summary>
    ''' Sets a semicolon as the cell separator, turns on PersonenAnlegen and builds Columns, whose
    ''' order decides which cell position maps to which key in doImport.
    ''' </summary>
    Public Sub New(ByVal worker As System.ComponentModel.BackgroundWorker)
        MyBase.New(worker, Nothing)
        Separator = ";"
        PersonenAnlegen = True
        fuegeSpaltenHinzu()
    End Sub

    ''' <summary>
    ''' Writes nothing and returns the text collected in Ergebnis so far.
    ''' </summary>
    Protected Overrides Function doExport() As String
        Return Ergebnis
    End Function

    Protected Overrides Function doImport() As String
        ' loadData decides whether the tables hold every row or only the rows of the current
        ' SQLBestand, which also limits which existing persons putDataBEA can find and update.
        Dim mds As clsMultiDS = loadData()

        Dim ColumnNames As New List(Of String)
        Try
            Dim zeile As List(Of List(Of String))

            WF.open(Pfad, Separator, True)
            Try
                zeile = WF.allLine
                If zeile IsNot Nothing Then

                    ' ColumnNames follows the order of Columns, so cell index n of a line is read
                    ' under the key ColumnNames(n).
                    For Each item As Column In Columns
                        ColumnNames.Add(item.ColumnName)
                    Next

                    For i As Integer = 1 To zeile.Count - 1
                        BackgroundWorker.ReportProgress(CInt(100 / (zeile.Count - 1) * i))
                        Try


                            Dim spaltenNamenWerte As New Dictionary(Of String, String)
                            ' If a line has more cells than there are columns, ColumnNames(index)
                            ' throws and the Catch below logs the row. If it has fewer, the
                            ' missing keys make getDataBEA fail and return Nothing, and putDataBEA
                            ' then logs the row as failed through its own Catch.
                            Dim splitted() As String = zeile(i).ToArray()
                            For index As Integer = 0 To splitted.Length - 1
                                spaltenNamenWerte.Add(ColumnNames(index), splitted(index))
                            Next

                            Dim mitglied As bssBestand = getDataBEA(spaltenNamenWerte, i)
                            putDataBEA(mds, i, mitglied)

                        Catch ex As Exception
                            ' A row that fails is logged with its row number, and the loop
                            ' continues with the next row.
                            Ergebnis &= "Zeile " & i & ": " & ex.Message & vbNewLine
                        End Try
                    Next
                    ' Person, PersDyn, PersVek, PersTZ and PersJub are written only after every row
                    ' has been processed. Person goes first, before the tables whose rows refer to
                    ' its id through persid. An exception here is appended to Ergebnis by the Catch
                    ' below.
                    mds.Update("Person")
                    mds.Update("PersDyn")
                    mds.Update("PersVek")
                    mds.Update("PersTZ")
                    If GlobalVars.glob_Jubilaeum Then mds.Update("PersJub")

                End If
            Catch ex As Exception
                ' Catches failures while reading the lines or while saving the tables, and logs
                ' the full exception text instead of only the message.
                Ergebnis &= ex.ToString & vbNewLine
            End Try
        Catch ex As Exception
            ' Reached only for failures outside the inner Try, such as WF.open, and shown to the
            ' user instead of being written to Ergebnis.
            MsgBox(ex.ToString)
        Finally
            ' Runs on every path, so the closing text is appended and WF is closed even when
            ' opening the file failed.
            Ergebnis &= "Import abgeschlossen!"
            WF.close()
        End Try

        Return Ergebnis
    End Function

    Public Overrides Function validate() As String
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Finds or creates the Person row for the record and its PersDyn row, writes the fields common
    ''' to all groups, and hands over to fill_aktive or fill_rentner for the fields that depend on
    ''' the group. It returns "N" for a new person, "U" for an existing one and "F" when the row
    ''' failed, and it appends one Ergebnis line per row.
    ''' </summary>
    Private Function putDataBEA(ByRef mds As clsMultiDS, zeile As Integer, item As bssBestand) As String

        Dim statusNeu As String = ""


        Dim mitglied As bssBestand = item

        Dim dr As DataRow
        Dim drPersDyn As DataRow

        Dim dtMandant As DataTable
        Dim dtPersDyn As DataTable
        Dim drc() As DataRow
        Dim drcPersDyn() As DataRow
        dtMandant = mds.get_DataTable("Person")
        dtPersDyn = mds.get_DataTable("PersDyn")

        Dim mandantendV As DataView = mds.get_DataTable("Mandant").DefaultView
        Dim pid As Long
        Dim MID As Long
        Dim dtPers_TZ As DataTable = mds.get_DataTable("persTZ")

        Dim dtJub As DataTable = mds.get_DataTable("persjub")
        Dim drjub() As DataRow = Nothing
        Dim dtpersvek As DataTable = mds.get_DataTable("PersVek")

        Try

            ' Nothing is passed, so convertMitgliedToMid builds its own clsMultiDS for each row.
            ' It may insert and save a Mandant row at once, apart from the bulk Update at the end
            ' of doImport.
            MID = convertMitgliedToMid(mitglied, Nothing)

            ' When BSS.bssDBisEmpty is set, no lookup is done and every row creates a new Person,
            ' so duplicate PersNr values in the file give duplicate persons.
            If BSS.bssDBisEmpty Then
                dr = dtMandant.NewRow
                dtMandant.Rows.Add(dr)
                ' The id is taken from the sequence before anything is saved, so PersDyn, PersTZ,
                ' PersVek and PersJub rows can refer to it through persid in the same run.
                pid = mds.GetNextSequence("Person", True)
                dr("id") = pid

                statusNeu = "N"
            Else

                ' Matches on client id and PersNr within the loaded rows. When several rows match,
                ' the first one is updated.
                drc = dtMandant.Select("MID = '" & MID & "' AND PersNr = '" & mitglied.persNr & "'")

                If drc.Length = 0 Then
                    dr = dtMandant.NewRow
                    dtMandant.Rows.Add(dr)
                    pid = mds.GetNextSequence("Person", True)
                    dr("id") = pid
                    statusNeu = "N"
                Else
                    dr = drc(0)
                    pid = dr("id")
                    statusNeu = "U"
                End If
            End If

            ' Uses the first PersDyn row of the person, or creates one linked by persid.
            drcPersDyn = dtPersDyn.Select("PersID = " & pid)
            If drcPersDyn.Length = 0 Then
                drPersDyn = dtPersDyn.NewRow
                dtPersDyn.Rows.Add(drPersDyn)
                drPersDyn("persid") = pid
            Else
                drPersDyn = drcPersDyn(0)
            End If


            dr("PersNr") = mitglied.persNr
            dr("MID") = MID
            ' Both the change date and the record date get the import time, and Status marks the
            ' row as imported.
            dr("AendDatum") = Now
            dr("Status") = "Import"
            dr("Datum") = Now


            ' Versorgungsart and Personengruppe are only first values here. fill_aktive and
            ' fill_rentner overwrite both of them from anspruchsArt.
            dr("Versorgungsart") = mitglied.versart
            dr("Gebdat") = mitglied.gebDat
            dr("Geschlecht") = mitglied.geschlecht
            dr("Personengruppe") = mitglied.anspruchsArt

            dr("Name") = screenToDb(mitglied.nameFormatted)
            dr("ZusatzInfo1") = screenToDb(mitglied.pstrasse)
            ' Joins postcode and town with one space, for example "12345" and "Ort" give "12345
            ' Ort".
            dr("ZusatzInfo2") = screenToDb(mitglied.pplz & " " & mitglied.port)

            dr("DatumErstZugang") = screenToDb(mitglied.eintrittDat)

            dr("DatumAbgang") = screenToDb(mitglied.austrittsDat)
            dr("DatumZusage") = screenToDb(mitglied.zusageDat)

            dr("ZinsVorsorge") = screenToDb(mitglied.zinsVorsorge)
            dr("ZinsATZ") = screenToDb(mitglied.zinsATZ)
            dr("AnzZahlungen") = screenToDb(mitglied.anzZahlungen)

            dr("Bemerkungen") = screenToDb(mitglied.hinweis)

            ' Beihilfe code: "0" or blank clears both flags, "1" sets only V, and "2" sets V and
            ' P. Any other value is only reported, and the flags keep what the row already held,
            ' which is the stored value for an existing person.
            If GlobalVars.glob_beih Then
                Select Case mitglied.beihilfe.Trim
                    Case "0", ""
                        dr("BeihilfeVJN") = False
                        dr("BeihilfePJN") = False
                    Case "1"
                        dr("BeihilfeVJN") = True
                        dr("BeihilfePJN") = False
                    Case "2"
                        dr("BeihilfeVJN") = True
                        dr("BeihilfePJN") = True
                    Case Else
                        BSS.schreibe_info(zeile, "Ungültiger Wert in Beihilfe: '" & mitglied.beihilfe & "'")
                End Select
                ' Beihilfe2 überschreiben

                Try
                    ' The group overrides the code: "ehem. Aktive(r)" clears both flags, and
                    ' orphans or widows lose only P. For example, code "2" with "Witwe(r)" ends
                    ' with V True and P False.
                    Select Case mitglied.anspruchsArt
                        Case "ehem. Aktive(r)"
                            dr("BeihilfeVJN") = False
                            dr("BeihilfePJN") = False
                        Case "Waise", "Waise (lebensl. Zahlung)", "Witwe(r)"
                            dr("BeihilfePJN") = False
                    End Select
                Catch ex As Exception
                End Try

            Else
                dr("BeihilfeVJN") = False
                dr("BeihilfePJN") = False

            End If


            ' Every PersDyn flag and amount is reset first, because the fill routines set only the
            ' parts relevant to the group, and values from an earlier import must not remain in
            ' the parts they leave alone.
            drPersDyn("ArJN") = False
            drPersDyn("ArhJN") = False
            drPersDyn("IrJN") = False
            drPersDyn("IrhJN") = False
            drPersDyn("HrJN") = False
            drPersDyn("StgJN") = False

            drPersDyn("ArRenDynProz") = 0
            drPersDyn("ArhRenDynProz") = 0
            drPersDyn("IrRenDynProz") = 0
            drPersDyn("IrhRenDynProz") = 0

            drPersDyn("StgRenDynProz") = 0
            drPersDyn("HrRenDynProz") = 0


            drPersDyn("IrAbgekuerzt") = False
            drPersDyn("ArWert") = 0
            drPersDyn("ArhWert") = 0
            drPersDyn("IrWert") = 0
            drPersDyn("IrhWert") = 0
            drPersDyn("HrWert") = 0
            drPersDyn("StgWert") = 0
            drPersDyn("arnuraktiver") = False

            'Aktive
            Select Case mitglied.anspruchsArt
                ' The four groups still in service go to fill_aktive, and every other anspruchsArt
                ' is treated as a pension recipient.
                Case "Aktive(r)", "ehem. Aktive(r)", "ruhender Altersgeldempfänger", "Beamte auf Zeit"
                    fill_aktive(mitglied, dr, drPersDyn, dtJub, dtPers_TZ, dtpersvek)
                Case Else
                    fill_rentner(mitglied, dr, drPersDyn)
            End Select

            dr("Beteiligung") = screenToDb(mitglied.beteiligungsFaktor)
            dr("BeihilfeVBetrag") = screenToDb(mitglied.beihB)
            dr("BeihilfePBetrag") = screenToDb(mitglied.beihEP)
            ' A wahlDatum of Nothing holds the year 1, so any year before 1900 is stored as
            ' DBNull.
            If mitglied.wahlDatum.Year < 1900 Then
                dr("Wahldatum") = System.DBNull.Value
            Else
                dr("Wahldatum") = screenToDb(CStr(mitglied.wahlDatum))
            End If
            ' fehlertext can be filled by the jubilee step in fill_aktive. The row is then
            ' reported as an error and returns "F" instead of the new or update status.
            If mitglied.fehlertext <> "" Then
                Ergebnis &= "Fehler in Zeile " & zeile & ": " & mitglied.fehlertext & vbNewLine
                Return "F"
            End If

            Ergebnis &= "Zeile " & zeile & " erfolgreich importiert!" & vbNewLine

            Return statusNeu

        Catch ex As Exception
            Ergebnis &= "Fehler in Zeile " & zeile & ": " & ex.Message & vbNewLine
            Return "F"
        End Try
    End Function

    ''' <summary>
    ''' Fills the Person and PersDyn rows of a person still in service. Versorgungsart comes from
    ''' glob_beamt and the group. "Beamtenversorgung" then takes percentage values for PersDyn and
    ''' writes part-time rows through putDataTZ. "Dynamik" takes the salary and the BSS default
    ''' percentages and rebuilds the PersVek vector. After that come the ATZ fields from BSS and,
    ''' when enabled, the jubilee data.
    ''' </summary>
    Private Sub fill_aktive(ByVal bssItem As bssBestand, ByRef drPerson As DataRow,
                            ByRef drPersDyn As DataRow, ByRef dtJub As DataTable, ByVal dtTZ As DataTable, ByVal dtpersvek As DataTable)

        Dim pid As Long


        ' Without glob_beamt every active person is set to "Dynamik", and altersgeld and
        ' beamteraufzeit are left as they are.
        If GlobalVars.glob_beamt Then
            Select Case bssItem.anspruchsArt

                Case "ruhender Altersgeldempfänger"
                    drPerson("Versorgungsart") = "Dynamik"
                    drPerson("altersgeld") = True
                    drPerson("beamteraufzeit") = False


                Case "Beamte auf Zeit"
                    drPerson("Versorgungsart") = "Beamtenversorgung"
                    drPerson("altersgeld") = False
                    drPerson("beamteraufzeit") = True

                Case Else
                    drPerson("Versorgungsart") = "Beamtenversorgung"
                    drPerson("altersgeld") = False
                    drPerson("beamteraufzeit") = False
            End Select
        Else
            drPerson("Versorgungsart") = "Dynamik"
        End If

        fillRentenEintrittAktivex(bssItem, drPerson)

        ' The group is taken from the exit date, not from the file value. For example, "Beamte auf
        ' Zeit" with a valid exit date becomes "ehem. Aktive(r)", and an exit date that cannot be
        ' parsed gives "Aktive(r)" with no DatumAbgang.
        If IsDate(bssItem.austrittsDat) Then
            drPerson("Personengruppe") = "ehem. Aktive(r)"
            drPerson("DatumAbgang") = screenToDb(bssItem.austrittsDat)
        Else
            drPerson("Personengruppe") = "Aktive(r)"
            drPerson("DatumAbgang") = System.DBNull.Value
        End If
        drPerson("AbgangAusBv") = False

        If drPerson("Versorgungsart") = "Beamtenversorgung" Then
            ' A laufbahn above 0 means get_laufbahndaten recognised the pay grade, so the salary
            ' is calculated from grade, family allowance and supplement. A laufbahn of 0 uses the
            ' salary given in the file instead.
            If bssItem.laufbahn > 0 Then
                drPerson("Laufbahn") = PrConst.Tab_LBS(bssItem.laufbahn)
                drPerson("Besoldungsgruppe") = bssItem.BSG
                drPerson("Familienzuschlag") = bssItem.familienZuschlag
                drPerson("RgfGehaltErrechnen") = True
                drPerson("Zulage") = screenToDb(bssItem.zulageBeamtenrecht)
                drPerson("RgfGehaltEingabe") = 0
            Else
                drPerson("RgfGehaltErrechnen") = False
                drPerson("Laufbahn") = PrConst.Tab_LBS(bssItem.laufbahn)
                drPerson("Besoldungsgruppe") = bssItem.BSG
                drPerson("Familienzuschlag") = "unbekannt"
                drPerson("Zulage") = "keine"
                If IsNumeric(bssItem.rgfGehalt & "") Then
                    ' Formatting as Currency and converting back rounds to the currency decimals
                    ' of the current culture, for example 1234.567 becomes 1234.57.
                    drPerson("RgfGehaltEingabe") = CDec(Format(CDec(bssItem.rgfGehalt), "Currency"))
                End If
            End If
        End If

        drPerson("DatumErstZugang") = bssItem.eintrittDat
        drPerson("DatumZusage") = bssItem.zusageDat

        'nur bei Aktiven 


        drPerson("DatumAnrBeg") = screenToDb(bssItem.anrBeginn)
        ' On Access the value is assigned directly. On other servers, if the value from screenToDb
        ' is rejected, the raw text is stored as an integer with CInt instead.
        If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Then
            drPerson("AnrSVJahre") = screenToDb(bssItem.anrJahreGRV)
        Else
            Try
                drPerson("AnrSVJahre") = screenToDb(bssItem.anrJahreGRV)
            Catch ex As Exception
                drPerson("AnrSVJahre") = CInt(bssItem.anrJahreGRV)
            End Try
        End If
        drPerson("AnrSVProzent") = screenToDb(bssItem.anrfaktorGRV)
        drPerson("Kuerzfaktor") = screenToDb(bssItem.kzFaktor)


        ' For "Beamtenversorgung", Ar, Ir, Hr and Stg are switched on, with Ir at 100 %, Hr at the
        ' HBL share and Stg at 200 %. ArWert stays 0 from the reset unless the salary is not
        ' numeric, in which case it becomes DBNull.
        If drPerson("Versorgungsart") = "Beamtenversorgung" Then
            drPersDyn("ArJN") = True
            drPersDyn("IrJN") = True
            drPersDyn("IrhJN") = False
            drPersDyn("HrJN") = True
            drPersDyn("StgJN") = True
            drPersDyn("ArhJN") = False
            drPersDyn("IrAbgekuerzt") = False
            If Not IsNumeric(bssItem.rgfGehalt) Then
                drPersDyn("ArWert") = System.DBNull.Value
            End If

            drPersDyn("ArRenDynProz") = 0

            drPersDyn("ArhWert") = 0
            drPersDyn("ArhWert") = 0
            drPersDyn("ArhRenDynProz") = 0
            drPersDyn("IrWert") = 100
            drPersDyn("IrWertArt") = "%"
            drPersDyn("IrRenDynProz") = 0

            drPersDyn("IrhWert") = 0
            drPersDyn("IrhRenDynProz") = 0

            drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
            drPersDyn("HrWertArt") = "%"
            drPersDyn("HrRenDynProz") = 0
            drPersDyn("StgWert") = 200
            drPersDyn("StgWertArt") = "%"
            drPersDyn("StgRenDynProz") = 0
            ' drPerson("id") is already set by putDataBEA, so the new part-time rows are linked to
            ' this person.
            putDataTZ(bssItem, dtTZ, drPerson("id"), drPerson)
        Else
            ' For "Dynamik", Ar carries the salary. Ir, Hr and Stg are switched on only when the
            ' matching BSS default is numeric and above 0, and that value is then used as a
            ' percentage.
            drPersDyn("ArJN") = True
            drPersDyn("ArWert") = bssItem.rgfGehalt

            If IsNumeric(BSS.vgAGEIR) AndAlso BSS.vgAGEIR > 0 Then
                drPersDyn("IrJN") = True
                drPersDyn("IrWert") = BSS.vgAGEIR
                drPersDyn("IrWertArt") = "%"

            Else
                drPersDyn("IrJN") = False
                drPersDyn("IrWert") = 0
            End If

            If IsNumeric(BSS.vgAGEHR) AndAlso BSS.vgAGEHR > 0 Then
                drPersDyn("HrJN") = True
                drPersDyn("HrWert") = BSS.vgAGEHR
                drPersDyn("HrWertArt") = "%"
            Else
                drPersDyn("HrJN") = False
                drPersDyn("HrWert") = 0
            End If


            If IsNumeric(BSS.vgAGEStg) AndAlso BSS.vgAGEStg > 0 Then
                drPersDyn("StgJN") = True
                drPersDyn("StgWert") = BSS.vgAGEStg
                drPersDyn("StgWertArt") = "%"
            Else
                drPersDyn("StgJN") = False
                drPersDyn("StgWert") = 0
            End If

            drPersDyn("IrhJN") = False
            drPersDyn("ArhJN") = False
            ' gebdat must already hold a date. DBNull makes CDate throw, and putDataBEA's Catch
            ' then records the row as failed.
            vektorAltersgeld(drPerson, dtpersvek, CDate(drPerson("gebdat")).Year)

        End If
        ' These BSS ATZ fields were set by get_atzdaten while getDataBEA parsed this same row,
        ' which is why parsing and writing must alternate row by row.
        If BSS.atzVorhanden Then
            drPerson("ATZBerArt") = BSS.berechnungsVariante
            If IsDate(BSS.atz_atzvdatum) Then
                drPerson("VertragsDatum") = screenToDb(BSS.atz_atzvdatum)
            Else
                drPerson("VertragsDatum") = System.DBNull.Value
            End If

            drPerson("BeginnArbeitsphase") = screenToDb(CStr(BSS.atz_atzadatum))
            drPerson("BeginnFreistellungsPhase") = screenToDb(CStr(BSS.atz_atzfdatum))

            drPerson("BruttoTeilzeitGehalt") = BSS.atz_atzgehalt
            drPerson("atzAnzZahlungen") = BSS.atzAnzZahlungen
            drPerson("SVBeitraege") = BSS.atz_atzsv
            drPerson("AufstockungsBetrag") = BSS.atz_atzaufstockung
            drPerson("ZusatzbeitragGRV") = BSS.atz_atzgrvzusatzbeitrag
            drPerson("EinmalAufwand") = BSS.atz_atzeinmal

            'ATZ-Jahr noch nicht ermittelt
            drPerson("ATZJN") = BSS.atzJn

            drPerson("ATZRentenEintritt") = screenToDb(bssItem.rentenEintrittATZ)
        Else
            drPerson("ATZJN") = False
            drPerson("ATZBerArt") = System.DBNull.Value
            drPerson("VertragsDatum") = System.DBNull.Value
            drPerson("BeginnArbeitsphase") = System.DBNull.Value
            drPerson("BeginnFreistellungsPhase") = System.DBNull.Value

            drPerson("BruttoTeilzeitGehalt") = System.DBNull.Value
            drPerson("SVBeitraege") = System.DBNull.Value
            drPerson("AufstockungsBetrag") = System.DBNull.Value
            drPerson("ZusatzbeitragGRV") = System.DBNull.Value
            drPerson("EinmalAufwand") = System.DBNull.Value
        End If


        ' Jubilee data is written only when the feature is on and the row has a jubilee cell. A
        ' non-empty result from putJubi2Table is added to fehlertext, which makes putDataBEA
        ' return "F".
        If GlobalVars.glob_Jubilaeum Then
            If Not bssItem.jubiDaten.ToString = "" Then
                pid = drPerson("id")
                ' putJubi2Table checks the dates of BSS.bssItem.
                BSS.bssItem = bssItem
                Dim jubiFehler As String = ImpExpJubilaeum.putJubi2Table(dtJub, bssItem.jubiDaten, pid)
                If jubiFehler <> "" Then bssItem.fehlertext &= jubiFehler & vbCrLf
            End If
        End If

    End Sub


    ''' <summary>
    ''' Fills a pension recipient in three passes over anspruchsArt. The first pass sets
    ''' Versorgungsart, with the Altersgeld groups set to "Dynamik". The second pass sets
    ''' Personengruppe, and in some cases Versorgungsart again. After the fields that only apply to
    ''' active persons are cleared, the third pass fills PersDyn for the group.
    ''' </summary>
    Private Sub fill_rentner(ByVal bssItem As bssBestand, ByVal drPerson As DataRow,
                             ByVal drPersDyn As DataRow)

        Select Case bssItem.anspruchsArt

            Case "Witwenaltersgeld", "Waisenaltersgeld", "Waisenaltersgeld (lebensl.)", "Altersgeldempfänger", "Invalidenaltersgeld"

                drPerson("Versorgungsart") = "Dynamik"
                drPerson("altersgeld") = True

            Case Else
                drPerson("Versorgungsart") = "Beamtenversorgung"
        End Select

        Select Case bssItem.anspruchsArt

            Case 3, "Versorgungsempfänger", "Rentner(in)"
                ' The choice depends on the first pass. For example, "Rentner(in)" under
                ' "Beamtenversorgung" is stored as "Versorgungsempfänger".
                If CStr(drPerson("Versorgungsart") & "") = "Beamtenversorgung" Then
                    drPerson("Personengruppe") = "Versorgungsempfänger"
                Else
                    drPerson("Personengruppe") = "Rentner(in)"
                End If

            Case "Witwe(r)"
                drPerson("Personengruppe") = "Witwe(r)"

            Case "Waise"
                drPerson("Personengruppe") = "Waise"

            Case "Invalide"
                drPerson("Personengruppe") = "Invalide"
            Case "Waise (lebensl. Zahlung)"
                drPerson("Personengruppe") = "Waise (lebensl. Zahlung)"
            Case 8, 9, 10
                drPerson("Versorgungsart") = "Dynamik"
                drPerson("Personengruppe") = "Rentner(in)"
            Case "Altersgeldempfänger"
                drPerson("Versorgungsart") = "Dynamik"
                drPerson("Personengruppe") = "Rentner(in)"
            Case "Witwenaltersgeld"
                drPerson("Personengruppe") = "Witwe(r)"
                drPerson("Versorgungsart") = "Dynamik"
            Case "Waisenaltersgeld"
                drPerson("Personengruppe") = "Waise"
                drPerson("Versorgungsart") = "Dynamik"
            Case "Waisenaltersgeld (lebensl.)"
                drPerson("Personengruppe") = "Waise (lebensl. Zahlung)"
                drPerson("Versorgungsart") = "Dynamik"
            Case "Invalidenaltersgeld"
                drPerson("Personengruppe") = "Invalide"
                drPerson("Versorgungsart") = "Dynamik"

        End Select

        ' Fields that only matter while a person is in service are cleared or zeroed for every
        ' recipient.
        drPerson("DatumAbgang") = System.DBNull.Value
        drPerson("AbgangAusBv") = False
        drPerson("RgfGehaltErrechnen") = False

        ' Recipients under "Beamtenversorgung" get a placeholder grade "X", laufbahn table entry 0
        ' and an entered salary of 0.
        If drPerson("Versorgungsart") & "" = "Beamtenversorgung" Then

            drPerson("Laufbahn") = PrConst.Tab_LBS(0)
            drPerson("Besoldungsgruppe") = "X"
            drPerson("Familienzuschlag") = "unbekannt"
            drPerson("Zulage") = "keine"
            drPerson("RgfGehaltEingabe") = 0
        End If

        drPerson("DatumErstZugang") = System.DBNull.Value
        drPerson("DatumZusage") = System.DBNull.Value
        drPerson("AnrSVJahre") = 0
        drPerson("RenteAb") = 0
        drPerson("DatumAnrBeg") = System.DBNull.Value

        Select Case bssItem.anspruchsArt

            ' Ar carries the amount from the file. Ir stays off whatever vgAGEIR holds, while Hr
            ' and Stg follow the BSS defaults as percentages.
            Case "Altersgeldempfänger"
                fillRentenEintrittRentnerx(bssItem, drPerson)
                drPersDyn("ArJN") = True
                drPersDyn("ArWert") = bssItem.arWert
                If IsNumeric(BSS.vgAGEIR) AndAlso BSS.vgAGEIR > 0 Then
                    drPersDyn("IrJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("IrWertArt") = "%"
                Else
                    drPersDyn("IrJN") = False
                    drPersDyn("IrWert") = 0
                End If

                If IsNumeric(BSS.vgAGEHR) AndAlso BSS.vgAGEHR > 0 Then
                    drPersDyn("HrJN") = True
                    drPersDyn("HrWert") = BSS.vgAGEHR
                    drPersDyn("HrWertArt") = "%"
                Else
                    drPersDyn("HrJN") = False
                    drPersDyn("HrWert") = 0
                End If


                If IsNumeric(BSS.vgAGEStg) AndAlso BSS.vgAGEStg > 0 Then
                    drPersDyn("StgJN") = True
                    drPersDyn("StgWert") = BSS.vgAGEStg
                    drPersDyn("StgWertArt") = "%"
                Else
                    drPersDyn("StgJN") = False
                    drPersDyn("StgWert") = 0
                End If


            Case 3, "Versorgungsempfänger"
                fillRentenEintrittRentnerx(bssItem, drPerson)
                drPersDyn("ArJN") = True
                drPersDyn("ArWert") = bssItem.arWert
                drPersDyn("IrJN") = False
                drPersDyn("IrWert") = 0
                drPersDyn("HrJN") = True
                drPersDyn("StgJN") = True
                drPersDyn("IrWert") = 0
                drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
                drPersDyn("HrWertArt") = "%"
                drPersDyn("StgWert") = 200
                drPersDyn("StgWertArt") = "%"

            ' For survivors the pension amount is put into Hr as a fixed EUR value, and Ar stays
            ' at 0.
            Case "Witwe(r)", "Waise (lebensl. Zahlung)", "Witwenaltersgeld", "Waisenaltersgeld (lebensl.)"
                drPersDyn("ArJN") = True
                drPersDyn("IrJN") = False
                drPersDyn("HrJN") = True
                drPersDyn("StgJN") = False
                drPersDyn("ArWert") = 0
                drPersDyn("IrWert") = 0
                drPersDyn("HrWert") = bssItem.arWert
                drPersDyn("HrWertArt") = "EUR"
            Case "Waise", "Waisenaltersgeld"
                drPersDyn("ArJN") = True
                drPersDyn("IrJN") = False
                drPersDyn("HrJN") = True
                drPersDyn("StgJN") = False
                drPersDyn("ArWert") = 0
                drPersDyn("IrWert") = 0
                drPersDyn("HrWert") = bssItem.arWert
                drPersDyn("HrWertArt") = "EUR"
                ' For orphans the pension also ends at waisenEndAlter, stored in RenteBis.
                drPerson("RenteBis") = screenToDb(bssItem.waisenEndAlter)

            ' For invalids Ir carries the amount in EUR. RenteAb is set only under
            ' "Beamtenversorgung", so under "Dynamik" it stays at the 0 set above.
            Case "Invalide", "Invalidenaltersgeld"
                If drPerson("Versorgungsart") = "Beamtenversorgung" Then
                    fillRentenEintrittRentnerx(bssItem, drPerson)
                End If
                drPersDyn("ArJN") = False
                drPersDyn("ArWert") = 0
                drPersDyn("IrJN") = True
                drPersDyn("IrWert") = bssItem.arWert
                drPersDyn("IrWertArt") = "EUR"
                drPersDyn("HrJN") = True

                drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
                drPersDyn("HrWertArt") = "%"

                drPersDyn("StgJN") = True
                drPersDyn("StgWert") = 200
                drPersDyn("StgWertArt") = "%"

            Case 8, 9, 10
                fillRentenEintrittRentnerx(bssItem, drPerson)
                drPersDyn("ArJN") = True
                drPersDyn("ArWert") = bssItem.arWert

                drPersDyn("IrJN") = False
                drPersDyn("IrWert") = 0

                Select Case bssItem.anspruchsArt
                    Case 8
                        drPersDyn("HrJN") = True
                        drPersDyn("StgJN") = False
                        drPersDyn("HrWert") = screenToDb(bssItem.HBLAnteil)
                        drPersDyn("StgWert") = DBNull.Value
                    Case 9, 10
                        drPersDyn("HrJN") = False
                        drPersDyn("StgJN") = False
                        drPersDyn("HrWert") = DBNull.Value
                        drPersDyn("StgWert") = DBNull.Value
                End Select

                drPersDyn("IrWert") = 0
                drPersDyn("HrWertArt") = "%"
                drPersDyn("StgWertArt") = "%"
        End Select

        drPersDyn("IrAbgekuerzt") = False


    End Sub

    ''' <summary>
    ''' Uses the person's own RenteAb only when it is a number above 0. Otherwise it falls back to
    ''' BSS.vgSonst_arab, which may be 0 because only -1 and below count as unset, and otherwise to
    ''' DBNull. For example, renteAb "0" takes the default.
    ''' </summary>
    Private Sub fillRentenEintrittRentnerx(bssItem As bssBestand, ByVal drPerson As DataRow)
        Dim renteAbPerson As String

        ' Rentenbeginn anpassen
        renteAbPerson = bssItem.renteAb

        If IsNumeric(renteAbPerson) AndAlso renteAbPerson > 0 Then
            drPerson("RenteAb") = renteAbPerson
        Else
            If BSS.vgSonst_arab > -1 Then
                drPerson("RenteAb") = BSS.vgSonst_arab

            Else
                drPerson("RenteAb") = System.DBNull.Value
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the yearly Ar percentage vector of a person: it deletes the old PersVek rows and
    ''' adds 115 rows for birth year + 0 to + 114. From the retirement age onward the value is 100.
    ''' Before it, 3.6 is deducted for each year early, up to at most 10.2. With a retirement age of
    ''' 67, age 65 gives 100 - 7.2 = 92.8 and age 64 gives 100 - 10.2 = 89.8.
    ''' </summary>
    Private Sub vektorAltersgeld(ByVal drPerson As DataRow, ByVal dtPersVek As DataTable, ByVal gebjahr As Integer)

        Dim i As Integer
        Dim abschlag As Single
        Dim renteAbPerson As Integer
        Dim drvek As DataRow
        Dim dvPersVek As DataView = dtPersVek.DefaultView

        Dim pid As Long = drPerson("id")
        dvPersVek.RowFilter = "Persid=" & pid

        ' Deleted rows leave the filtered view, so Count drops after each Delete and index 0
        ' always points to the next remaining row.
        While dvPersVek.Count > 0
            dvPersVek.Delete(0)
        End While

        ' A numeric vgAGEAbschlaege overrides the age of the person. Otherwise the age is
        ' calculated and also kept in vmb.buf_Altersrente_ab.
        If IsNumeric(BSS.vgAGEAbschlaege) Then
            renteAbPerson = BSS.vgAGEAbschlaege
        Else
            vmb.buf_Altersrente_ab = getRenteAbmitAnhebungAGE(drPerson("RenteAb") & "", drPerson("gebdat") & "")
            renteAbPerson = vmb.buf_Altersrente_ab
        End If

        'neuen Vektor anlegen
        Dim datZusage As DateTime = drPerson("DatumZusage")
        ' DatumZusage must hold a date, since DBNull cannot be converted and makes the row fail.
        For i = 0 To 114

            drvek = dtPersVek.NewRow
            drvek("Vektorart") = "Ar"
            drvek("Persid") = pid
            drvek("jahr") = gebjahr + i
            ' Every row is dated on the commitment month and day of its year. DateSerial moves day
            ' overflow into the next month, so 29 February becomes 1 March in years that are not
            ' leap years.
            drvek("Datum") = DateSerial(CInt(gebjahr + i), datZusage.Month, datZusage.Day)
            If i >= renteAbPerson Then
                drvek("wert") = 100
            Else
                abschlag = (renteAbPerson - i) * 3.6
                If abschlag > 10.2 Then abschlag = 10.2
                If abschlag < 0 Then
                    abschlag = 0
                End If
                drvek("wert") = 100 - abschlag
            End If
            dtPersVek.Rows.Add(drvek)

        Next
    End Sub

    ''' <summary>
    ''' Works out the retirement age in whole years. A person value above 20 comes first, then a
    ''' value above 20 in the cmbSonst_arab text, then the birth year. For PrConst.bundesLand(11),
    ''' birth years before 1956 give 65 and those before 1962 give 66. For every other state the
    ''' first limit is 1953. Later birth years give 67. For example, born 1954 gives 65 in the first
    ''' case and 66 otherwise. A missing birth date gives 0, which makes every vector value 100.
    ''' </summary>
    Private Function getRenteAbmitAnhebungAGE(renteAbPerson As String, gebDat As String) As Integer
        Dim buf_jahr As Integer

        If IsNumeric(renteAbPerson) AndAlso renteAbPerson > 20 Then
            Return CInt(renteAbPerson)

        Else
            If IsNumeric(BSS.cmbSonst_arab.Text) AndAlso BSS.cmbSonst_arab.Text > 20 Then
                Return CInt(BSS.cmbSonst_arab.Text)
            Else
                If Not IsDate(gebDat) Then
                    Return 0
                Else
                    buf_jahr = CDate(gebDat).Year

                    Select Case clsbundesland.name
                        Case PrConst.bundesLand(11)
                            If buf_jahr < 1956 Then
                                Return 65
                            ElseIf buf_jahr < 1962 Then
                                Return 66
                            Else
                                Return 67
                            End If
                        Case Else
                            If buf_jahr < 1953 Then
                                Return 65
                            ElseIf buf_jahr < 1962 Then
                                Return 66
                            Else
                                Return 67
                            End If
                    End Select
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Replaces the part-time rows of the person. Old rows are deleted from the end backwards so
    ''' that the indexes still to be visited stay valid as deleted rows leave the view.
    ''' </summary>
    Private Sub putDataTZ(ByVal bssItem As bssBestand, ByVal dtPersTz As DataTable, persid As Long, drPerson As DataRow)
        Dim i As Integer
        Dim dr As DataRow

        Dim dv As DataView = dtPersTz.DefaultView

        dv.RowFilter = "PersId=" & persid
        For i = dv.Count - 1 To 0 Step -1
            dv.Item(i).Delete()
        Next

        If bssItem.teilzeit Then
            drPerson("KuerzErrechnen") = True
            ' Reads indexes 0 through UBound - 1 of tzJarr, so the last element is not read. Years
            ' with factor 1 get no row, for example factor 0.5 is stored and 1 is skipped.
            For i = 0 To UBound(bssItem.tzJarr) - 1

                If Not bssItem.tzFarr(i) = 1 Then
                    dr = dtPersTz.NewRow
                    dr("PersId") = persid
                    dr("Jahr") = bssItem.tzJarr(i)
                    dr("Faktor") = bssItem.tzFarr(i)
                    dtPersTz.Rows.Add(dr)
                End If
            Next
        Else
            drPerson("KuerzErrechnen") = False
        End If

    End Sub


    ''' <summary>
    ''' For persons flagged feuBea, only BSS.vgFeu_arab counts, and only when it is above 0.
    ''' Otherwise any numeric renteAb is used, including 0, unlike the recipient version. After that
    ''' comes vgSonst_arab when it is above -1, and finally DBNull.
    ''' </summary>
    Private Sub fillRentenEintrittAktivex(bssItem As bssBestand, ByVal drPerson As DataRow)
        Dim renteAbPerson As String

        ' Rentenbeginn anpassen
        renteAbPerson = bssItem.renteAb

        If bssItem.feuBea Then
            If BSS.vgFeu_arab > 0 Then
                drPerson("RenteAb") = BSS.vgFeu_arab
            Else
                drPerson("RenteAb") = System.DBNull.Value
            End If
        Else
            If IsNumeric(renteAbPerson) Then
                drPerson("RenteAb") = renteAbPerson
            Else
                If BSS.vgSonst_arab > -1 Then
                    drPerson("RenteAb") = BSS.vgSonst_arab

                Else
                    drPerson("RenteAb") = System.DBNull.Value
                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' Copies the cells of one row from the key-to-value map into a new bssBestand. Every key is
    ''' read directly, so a missing key throws, except for hinweis, BeihilfeV, BeihilfeP and
    ''' Wahldatum, which have their own Try blocks. On failure the error is reported through
    ''' BSS.schreibe_fehler and Nothing is returned.
    ''' </summary>
    Private Function getDataBEA(varr As Dictionary(Of String, String), zeile As Integer) As bssBestand
        Dim bssItem As bssBestand
        Dim gebd As String


        Try
            bssItem = New bssBestand
            bssItem.privZeile = zeile
            bssItem.importLogik = "Beamtenrecht"


            bssItem.mnr(varr("mnr"), "J")
            bssItem.orgEinheit = varr("orgeinheit")
            bssItem.name = varr("mname")
            bssItem.mstrasse = varr("mstrasse")
            bssItem.mplz = varr("mplz")
            bssItem.mort = varr("mOrt")
            bssItem.bilanzMonat = varr("bilanzmonat")
            bssItem.bundesLandM = varr("mbl")


            bssItem.persNr(varr("persnr"), "J")

            bssItem.gebDat(varr("gebdat"), "")

            bssItem.geschlecht = varr("geschlecht")
            bssItem.name = varr("pname")
            bssItem.vorname = varr("pvorname")

            bssItem.pstrasse = varr("pstrasse")
            bssItem.pplz = varr("pplz")
            bssItem.port = varr("port")


            bssItem.anspruchsArt = varr("anspruchsart")

            bssItem.eintrittDat(varr("eintrittsdatum"))

            bssItem.austrittsDat = varr("austrittsdatum")
            bssItem.zusageDat = varr("zusagedatum")

            ' The file code decides the Versorgungsart kept on bssItem. Codes are compared in
            ' upper case with spaces trimmed, and any code not listed gives "Beamtenversorgung".
            Select Case varr("anspruchsart").ToUpper.Trim
                Case "RAG", "AG", "AW", "AWA", "AWB", "AI"
                    bssItem.versart = "Dynamik"
                Case Else
                    bssItem.versart = "Beamtenversorgung"
            End Select

            ' Pay grade data is read only for these three groups, so "ruhender
            ' Altersgeldempfänger" keeps its default laufbahn.
            Select Case bssItem.anspruchsArt
                Case "Aktive(r)", "ehem. Aktive(r)", "Beamte auf Zeit"
                    get_laufbahndaten(bssItem, varr, zeile)
            End Select


            bssItem.familienZuschlag = varr("fam")
            bssItem.zulageBeamtenrecht = varr("zulage")
            bssItem.rgfGehalt = varr("rgf")

            bssItem.anrfaktorGRV = varr("anrfaktorGRV")
            bssItem.anrJahreGRV = varr("anrJahreGRV")
            bssItem.anrBeginn = varr("anrBeginn")

            bssItem.teilzeit = varr("teilzeitdaten")
            bssItem.kzFaktor = varr("kz")

            bssItem.anzZahlungen = varr("anzzahlungen")
            bssItem.arWert = varr("arwert")
            bssItem.renteAb(varr("renteAb"), "J")

            bssItem.beihilfe = varr("beihilfeJN")

            Try
                bssItem.hinweis = varr("hinweis")
            Catch ex As Exception

            End Try

            bssItem.HBLAnteil = varr("hblFaktor")


            ' Waisenrente, die wird besonderst eingegeben!
            get_atzdaten(zeile, varr)
            bssItem.waisenEndAlter = varr("waisenendalter")
            bssItem.rentenEintrittATZ(varr("rentenEintrittATZ"), "")


            ' Any ';' in the jubilee cell becomes '|' before the text reaches putJubi2Table.
            bssItem.jubiDaten = varr("Jubi").Replace(";", "|")
            bssItem.beteiligungsFaktor = varr("beteiligungsfaktor")


            bssItem.zinsVorsorge = varr("rechenzins")
            bssItem.zinsATZ = varr("zinsATZ")

            Try
                bssItem.beihB = varr("BeihilfeV")
                bssItem.beihEP = varr("BeihilfeP")
            Catch ex As Exception

            End Try

            Try
                ' dataufbe normalises the date text first, and a value that is still not a date
                ' leaves wahlDatum as Nothing.
                gebd = dataufbe(varr("Wahldatum"))
                If IsDate(gebd) Then
                    bssItem.wahlDatum = gebd
                Else
                    bssItem.wahlDatum = Nothing
                End If
            Catch ex As Exception
                bssItem.wahlDatum = Nothing
            End Try


            Return bssItem

        Catch ex As Exception
            BSS.schreibe_fehler(zeile, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Normalises a date text to dd.MM.yyyy. Blank returns "". A parseable date that is not 10
    ''' characters long is reformatted, for example "1.2.2020" gives "01.02.2020". Text with dots at
    ''' positions 3 and 6 is returned unchanged. Anything else is treated as ddMMyyyy digits, for
    ''' example "01022020" gives "01.02.2020".
    ''' </summary>
    Friend Function dataufbe(indat As String) As String
        Dim reStr As String

        If indat.Trim = "" Then
            Return ""
        End If


        If IsDate(indat) And indat.Length <> 10 Then
            Return Format(CDate(indat), "dd.MM.yyyy")
        End If


        If Mid(indat, 3, 1) = "." Then

            If Mid(indat, 6, 1) = "." Then
                reStr = indat
            Else
                reStr = Mid(indat, 1, 2) & "." & Mid(indat, 3, 2) & "." & Mid(indat, 5, 4)
            End If
        Else
            reStr = Mid(indat, 1, 2) & "." & Mid(indat, 3, 2) & "." & Mid(indat, 5, 4)
        End If


        Return reStr
    End Function

    ''' <summary>
    ''' Turns the bsg cell into a laufbahn number and a normalised grade code with two digits, for
    ''' example "A7" gives laufbahn 2 and "A07", and "A13 G.D." gives laufbahn 3 and "A13". The
    ''' plain values "A9" and "A13" clear pbsg, so laufbahn is then taken from the laufbahn cell
    ''' instead. A failure is reported through BSS.schreibe_fehler and the return value is False.
    ''' </summary>
    Private Function get_laufbahndaten(bssItem As bssBestand, varr As Dictionary(Of String, String), zeile As Integer) As Boolean

        Dim rv As Boolean
        Dim amt As Boolean
        Dim BSGalt As String
        Dim pbsg As Boolean  'für Bezneu

        ' wenig Besoldung 
        If GlobalVars.glob_KEINE_Besoldung Then
            bssItem.laufbahn = 0
            Return True
        End If

        ' amt is True only for the laufbahn cell values 2, 4 and 6. It moves A09 to laufbahn 5 and
        ' A13 to laufbahn 6.
        amt = get_amtszulage(bssItem, varr, zeile)

        pbsg = True

        rv = False
        BSGalt = Trim(varr("bsg"))

        Select Case BSGalt.ToUpper
            Case "A1", "A2", "A3", "A4", "A5"
                bssItem.laufbahn = 1
                bssItem.BSG = "A0" & Mid(BSGalt, 2, 1)
                rv = True
            Case "A6", "A7", "A8", "A9", "A9 M.D."
                If BSGalt = "A9" Then
                    pbsg = False
                End If
                bssItem.laufbahn = 2
                bssItem.BSG = "A0" & Mid(BSGalt, 2, 1)
                rv = True
                If bssItem.BSG = "A09" Then
                    If amt Then
                        bssItem.laufbahn = 5 ' zukünftig Gehobenerm. D
                    End If
                End If
            Case "A9 G.D."
                bssItem.laufbahn = 3
                bssItem.BSG = "A09"
                rv = True
            Case "A10", "A11", "A12", "A13", "A13 G.D."
                If BSGalt = "A13" Then
                    pbsg = False
                End If
                bssItem.laufbahn = 3
                bssItem.BSG = "A" & Mid(BSGalt, 2, 2)
                rv = True
                If bssItem.BSG = "A13" Then
                    If amt Then
                        bssItem.laufbahn = 6 ' zukünftig Gehobenerm. D
                    End If
                End If
            Case "A13 H.D.", "A14", "A15", "A16"
                bssItem.laufbahn = 4
                ' Left(…, 3) drops the suffix, so "A13 H.D." becomes "A13".
                bssItem.BSG = Left(BSGalt, 3)
                rv = True
            Case "B1", "B2", "B3", "B4", "B5", "B6", "B7", "B8", "B9"
                bssItem.laufbahn = 4
                bssItem.BSG = "B0" & Mid(BSGalt, 2, 1)
                rv = True
            Case "B10", "B11"
                bssItem.laufbahn = 4
                bssItem.BSG = Mid(BSGalt, 1, 3)
                rv = True
            Case "FEST G.D", "FEST M.D", ""
                bssItem.laufbahn = 0

                bssItem.BSG = "X"
                rv = True ' war False, ist aber eigentlich ok, ohne Rechtsfolgen
            Case "C1", "C2", "C3", "C4"
                bssItem.laufbahn = 4
                bssItem.BSG = "C0" & Mid(BSGalt, 2, 1)
                rv = True
            Case "C01", "C02", "C03", "C04"
                bssItem.laufbahn = 4
                bssItem.BSG = BSGalt
                rv = True
            Case "ANWÄRTMD"
                bssItem.laufbahn = 2
                bssItem.BSG = "A05"
                rv = True
            Case "ANWÄRTGD"
                bssItem.laufbahn = 3
                bssItem.BSG = "A09"
                rv = True
            Case ""
                get_gehalt(bssItem, varr, zeile)
                If bssItem.rgfGehalt >= 0 Then
                    bssItem.laufbahn = 0

                    bssItem.BSG = "X"
                    rv = True
                Else
                    rv = False
                End If

            ' An unknown grade becomes laufbahn 0 with grade "X" and is reported as an error. The
            ' row is still imported.
            Case Else
                bssItem.laufbahn = 0
                bssItem.BSG = "X"
                rv = False
        End Select

        If Not rv Then
            ' keine saubere BSG -> kein gehalt, feste Gehaltslfd
            BSS.schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
        ElseIf Not pbsg Then
            ' For plain "A9" or "A13" the laufbahn cell is mapped as 0→1, 1→2, 2→5, 3→3, 4→6, 5→4
            ' and 6→7. Any other value is reported as an error.
            If Not IsNumeric(varr("laufbahn")) Then
                BSS.schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")
                rv = False
            Else
                'schieben, für Besoldungsrecht BSG eine Stufe tiefer
                Select Case varr("laufbahn")
                    Case 0
                        bssItem.laufbahn = 1
                    Case 1
                        bssItem.laufbahn = 2
                    Case 2
                        bssItem.laufbahn = 5
                    Case 3
                        bssItem.laufbahn = 3
                    Case 4
                        bssItem.laufbahn = 6
                    Case 5
                        bssItem.laufbahn = 4
                    Case 6
                        bssItem.laufbahn = 7
                    Case Else
                        BSS.schreibe_fehler(zeile, "ungültige/fehlende Laufbahninformation")

                        rv = False
                End Select
            End If
        End If
        Return rv ' Die zentrale Funktion erledigt die Gehälter
        ' Fehler werden vorher geprüft

    End Function

    ''' <summary>
    ''' Reads the salary as whole cents and converts it to euros, for example "345678" gives
    ''' 3456.78. Text with '.' or ',' is rejected. A blank salary becomes 0 unless
    ''' glob_KEINE_Besoldung is set, in which case it is reported as missing. Any conversion error
    ''' jumps to the label at the end and is reported as an invalid salary.
    ''' </summary>
    Private Function get_gehalt(bssItem As bssBestand, varr As Dictionary(Of String, String), zeile As Integer) As Boolean

        Dim rgf As String = ""
        On Error GoTo Err_gehaltroutine
        rgf = "0"

        If Trim(varr("rgf") & "") = "" Then
            If GlobalVars.glob_KEINE_Besoldung Then
                BSS.schreibe_fehler(zeile, "Feld 24: Gehalt fehlt")
                Return False
            End If

        Else

            rgf = varr("rgf")

            If rgf.IndexOf(".") > -1 Or rgf.IndexOf(",") > -1 Then
                BSS.schreibe_fehler(zeile, "Gehalt muss in Centbeträgen angegeben werden: " & rgf)
                Return False
            End If

            rgf = CDbl(varr("rgf")) / 100
        End If

        If Trim(rgf) = "" Then rgf = 0

        If IsNumeric(rgf) Then
            bssItem.rgfGehalt = CDbl(rgf)
            Return True
        Else
            BSS.schreibe_fehler(zeile, "ungültiges Gehalt")
            Return False
        End If
Err_gehaltroutine:
        BSS.schreibe_fehler(zeile, "ungültiges Gehalt")
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when the laufbahn cell is numeric and equals 2, 4 or 6.
    ''' </summary>
    Private Function get_amtszulage(bssItem As bssBestand, varr As Dictionary(Of String, String), zeile As Integer) As Boolean
        Dim rv As Boolean = False
        If Not IsNumeric(varr("laufbahn")) Then
            rv = False
        Else
            Select Case varr("laufbahn")
                Case 2
                    rv = True
                Case 4
                    rv = True
                Case 6
                    rv = True
                Case Else
                    rv = False
            End Select
        End If
        Return rv
    End Function

    ''' <summary>
    ''' Resets every shared BSS ATZ field first, so values from the previous row cannot carry over.
    ''' It then rejects the five amount cells when they contain '.' or ','. The amounts are stored
    ''' only when the contract date normalises to a date and fillATZGrundDaten recognises the
    ''' variant.
    ''' </summary>
    Private Function get_atzdaten(zeile As Integer, varr As Dictionary(Of String, String)) As Boolean
        BSS.berechnungsVariante = ""
        BSS.atz_atzvdatum = ""
        BSS.atz_atzadatum = Nothing
        BSS.atz_atzfdatum = Nothing

        BSS.atz_atzgehalt = 0
        BSS.atz_atzsv = 0
        BSS.atz_atzaufstockung = 0
        BSS.atz_atzgrvzusatzbeitrag = "0"
        BSS.atz_atzeinmal = 0
        BSS.atzAnzZahlungen = 0
        BSS.atzJn = False
        BSS.atzVorhanden = False

        Try
            Dim tmp_df As String

            tmp_df = "" & varr("bruttoATZ") & ""
            If tmp_df.IndexOf(".") > -1 Or tmp_df.IndexOf(",") > -1 Then
                BSS.schreibe_fehler(zeile, "Brutto Teilzeitgehalt muss in Centbeträgen angegeben werden: " & tmp_df)
                Return False
            End If
            tmp_df = "" & varr("svATZ") & ""
            If tmp_df.IndexOf(".") > -1 Or tmp_df.IndexOf(",") > -1 Then
                BSS.schreibe_fehler(zeile, "SV Beiträge muss in Centbeträgen angegeben werden: " & tmp_df)
                Return False
            End If
            tmp_df = "" & varr("aufstGehalt") & ""
            If tmp_df.IndexOf(".") > -1 Or tmp_df.IndexOf(",") > -1 Then
                BSS.schreibe_fehler(zeile, "Aufstockung muss in Centbeträgen angegeben werden: " & tmp_df)
                Return False
            End If
            tmp_df = "" & varr("aufstGRV") & ""
            If tmp_df.IndexOf(".") > -1 Or tmp_df.IndexOf(",") > -1 Then
                BSS.schreibe_fehler(zeile, "Zusatzbeitrag GRV muss in Centbeträgen angegeben werden: " & tmp_df)
                Return False
            End If
            tmp_df = "" & varr("einmalaufwand") & ""
            If tmp_df.IndexOf(".") > -1 Or tmp_df.IndexOf(",") > -1 Then
                BSS.schreibe_fehler(zeile, "Einmalaufwand muss in Centbeträgen angegeben werden: " & tmp_df)
                Return False
            End If

            If IsDate(dataufbe("" & varr("vertragsdatum"))) Then
                fillATZGrundDaten(varr)
                If BSS.atzVorhanden Then
                    BSS.atz_atzvdatum = dataufbe(varr("vertragsdatum"))
                    BSS.atz_atzadatum = dataufbe(varr("arbeitsphase"))
                    BSS.atz_atzfdatum = dataufbe(varr("freiphase"))

                    ' Putting "0" in front makes a blank cell parse as 0, and the cents are
                    ' divided by 100, for example "12345" becomes "012345" and then 123.45.
                    BSS.atz_atzgehalt = CDbl("0" & varr("bruttoATZ")) / 100
                    Try
                        If IsNumeric(varr("atzAnzZahlungen")) Then
                            BSS.atzAnzZahlungen = CSng(varr("atzAnzZahlungen"))
                        Else
                            ' A missing or non-numeric count of ATZ payments defaults to 12.
                            BSS.atzAnzZahlungen = 12
                        End If
                    Catch ex As Exception

                    End Try

                    BSS.atz_atzsv = CDbl("0" & varr("svATZ")) / 100
                    BSS.atz_atzaufstockung = CDbl("0" & varr("aufstGehalt")) / 100
                    BSS.atz_atzgrvzusatzbeitrag = CDbl("0" & varr("aufstGRV")) / 100
                    BSS.atz_atzeinmal = CDbl("0" & varr("einmalaufwand")) / 100
                End If
            End If
            Return False

        Catch ex As Exception
            BSS.schreibe_fehler(zeile, "Fehler in ATZ Daten")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Recognises the variant case-insensitively after trimming. It accepts the full codes P, V,
    ''' IEntl, IAbf, DRP and RG and the short forms "i" or "ia" for IAbf and "ie" for IEntl. Any
    ''' other value clears atzJn and atzVorhanden, so no ATZ amounts are stored for the row.
    ''' </summary>
    Private Sub fillATZGrundDaten(varr As Dictionary(Of String, String))
        ' Soviel Text, aber für den Anwender so besser!
        Select Case Trim(varr("ATZvariante").ToLower)

            Case "P".ToLower
                BSS.berechnungsVariante = "P"

                BSS.atzJn = True
                BSS.atzVorhanden = True
            Case "V".ToLower
                BSS.berechnungsVariante = "V"
                BSS.atzJn = True
                BSS.atzVorhanden = True
            Case "IEntl".ToLower
                BSS.berechnungsVariante = "IEntl"
                BSS.atzJn = True
                BSS.atzVorhanden = True
            Case "IAbf".ToLower
                BSS.berechnungsVariante = "IAbf"
                BSS.atzJn = True
                BSS.atzVorhanden = True
            Case "DRP".ToLower
                BSS.berechnungsVariante = "DRP"
                BSS.atzJn = True
                BSS.atzVorhanden = True
            Case "RG".ToLower
                BSS.berechnungsVariante = "RG"
                BSS.atzJn = True
                BSS.atzVorhanden = True

            Case "i", "ia"
                BSS.berechnungsVariante = "IAbf"
                BSS.atzJn = True
                BSS.atzVorhanden = True
            Case "ie"
                BSS.berechnungsVariante = "IEntl"
                BSS.atzJn = True
                BSS.atzVorhanden = True
            Case Else
                BSS.berechnungsVariante = ""
                BSS.atzJn = False
                BSS.atzVorhanden = False
        End Select

    End Sub

    ''' <summary>
    ''' Returns the id of the Mandant row whose Mitglied equals the member number, with quotes
    ''' doubled for the SQL text. If no such row exists, one is built from the client fields, saved
    ''' at once and read back, so that the id assigned by the database can be used. The temporary
    ''' Mandant table is dropped again before returning.
    ''' </summary>
    Private Function convertMitgliedToMid(mitglied As bssBestand, ByRef mds As clsMultiDS) As Long
        Dim dr As DataRow
        Dim pid As Integer = 0
        Dim mnrSql As String = Replace(mitglied.mnr, "'", "''")

        If mds Is Nothing Then
            mds = New clsMultiDS("SELECT * FROM Mandant WHERE Mitglied='" & mnrSql & "'", "Mandant", GlobalVars.hpr5Conn, False, Nothing, False)
        Else
            mds.Add("SELECT * FROM Mandant WHERE Mitglied='" & mnrSql & "'", "Mandant", False, Nothing, False)
        End If

        If mds.get_DataTable("Mandant").Rows.Count = 0 Then
            'Mandant anlegen
            dr = mds.get_DataTable("Mandant").NewRow
            dr("Mitglied") = mitglied.mnr
            dr("MandantName") = mitglied.name
            dr("MandantPLZ") = mitglied.mplz
            dr("MandantOrt") = mitglied.mort
            dr("MandantStrasse") = mitglied.mstrasse
            mds.get_DataTable("Mandant").Rows.Add(dr)
            mds.Update("Mandant")

            mds.DeleteTable("Mandant")
            mds.Add("SELECT * FROM Mandant WHERE Mitglied='" & mnrSql & "'", "Mandant", False, Nothing, False)
        End If
        pid = mds.get_DataTable("Mandant").Rows(0)("id")
        mds.DeleteTable("Mandant")
        Return pid
    End Function

    ''' <summary>
    ''' Loads the Person rows for PersNr and client id. When none exist, it adds an empty row and
    ''' returns the table if PersonenAnlegen is set, and returns Nothing otherwise.
    ''' </summary>
    Private Function getPersonDataTable(persNr As String, mid As Long, ByRef mds As clsMultiDS) As DataTable
        Dim dr As DataRow

        mds.Add("SELECT * FROM Person WHERE PersNr='" & Replace(persNr, "'", "''") & "' and MID=" & mid, "Person", False, Nothing, False)
        If mds.get_DataTable("Person").Rows.Count = 0 Then
            If PersonenAnlegen Then
                'Person anlegen
                dr = mds.get_DataTable("Person").NewRow
                mds.get_DataTable("Person").Rows.Add(dr)
                Return mds.get_DataTable("Person")
            Else
                Return Nothing
            End If
        Else
            Return mds.get_DataTable("Person")
        End If
    End Function

    Private Function loadData() As clsMultiDS
        Dim mds As clsMultiDS = Nothing

        ' On Access, or when SQLBestand is -1, every row of every table is loaded. Otherwise each
        ' table is limited to the SQLBestand through the chain Mandant → Person → persid. PersJub
        ' is loaded only with glob_Jubilaeum set, matching the conditional Update in doImport.
        If GlobalVars.hpr5Conn.server = HPRDB.serverTyp.ACCESS Or sqlServer.SQLBestand = -1 Then
            mds = New clsMultiDS("Select * from Person", "Person", GlobalVars.hpr5Conn, False, Nothing, True)
            mds.Add("Select * from PersDyn", "PersDyn", False, Nothing, True)
            mds.Add("Select * from Mandant", "Mandant", False, Nothing, True)
            mds.Add("Select * from PersTZ", "PersTZ", False, Nothing, True)
            mds.Add("Select * from PersVek", "PersVek", False, Nothing, True)
            If GlobalVars.glob_Jubilaeum Then
                mds.Add("Select * from PersJub", "PersJub", False, Nothing, True)
            End If
        Else
            Dim veco As String
            Dim fkey As String
            Dim mand As String
            Dim persVek As String
            Dim persTZ As String
            Dim persJub As String
            veco = "Select * from Person WHERE mid in(" &
                   "SELECT id FROM Mandant WHERE SQLBestand=" & sqlServer.SQLBestand & ")"
            mand = "SELECT * FROM Mandant WHERE SQLBestand=" & sqlServer.SQLBestand
            fkey = "Select * from PersDyn WHERE persid in(" &
                   "SELECT id FROM Person WHERE mid in(" &
                   "SELECT id FROM Mandant WHERE SQLBestand=" & sqlServer.SQLBestand & "))"
            persVek = "Select * from PersVek WHERE persid in(" &
                       "SELECT id FROM Person WHERE mid in(" &
                       "SELECT id FROM Mandant WHERE SQLBestand=" & sqlServer.SQLBestand & "))"
            persTZ = "Select * from PersTZ WHERE persid in(" &
                       "SELECT id FROM Person WHERE mid in(" &
                       "SELECT id FROM Mandant WHERE SQLBestand=" & sqlServer.SQLBestand & "))"
            persJub = "Select * from PersJub WHERE persid in(" &
                       "SELECT id FROM Person WHERE mid in(" &
                       "SELECT id FROM Mandant WHERE SQLBestand=" & sqlServer.SQLBestand & "))"

            mds = New clsMultiDS(veco, "Person", GlobalVars.hpr5Conn, False, Nothing, True)

            mds.Add(fkey, "PersDyn", False, Nothing, True)
            mds.Add(mand, "Mandant", False, Nothing, True)
            mds.Add(persTZ, "PersTZ", False, Nothing, True)
            mds.Add(persVek, "PersVek", False, Nothing, True)

            If GlobalVars.glob_Jubilaeum Then
                mds.Add(persJub, "PersJub", False, Nothing, True)
            End If

        End If
        Return mds
    End Function

    ''' <summary>
    ''' Defines the expected file layout. Position in this list is position in the file, and the
    ''' second argument is the key that getDataBEA reads, so moving, adding or removing an entry
    ''' shifts every later cell to another key.
    ''' </summary>
    Private Sub fuegeSpaltenHinzu()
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
        Columns.Add(New Column("PersTZ", "teilzeitdaten", "Teilzeitdaten"))
        Columns.Add(New Column("Person", "kz", "Kürzungsfaktor"))
        Columns.Add(New Column("Person", "anzzahlungen", "Rentenzahl"))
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
        Columns.Add(New Column("Person", "waisenendalter", "Waisenendalter"))
        Columns.Add(New Column("Person", "rentenEintrittATZ", "Renteneintrittsdatum ATZ"))
        Columns.Add(New Column("PersJub", "Jubi", "Jubiläumsrückstellung"))
        Columns.Add(New Column("Person", "beteiligungsfaktor", "Beteiligungsfaktor"))

        ' The client state column comes after the jubilee and participation columns, so it is read
        ' from that position in the file even though it belongs to the client block.
        Columns.Add(New Column("Person", "mbl", "Bundesland Mandant"))

        Columns.Add(New Column("Person", "rechenzins", "Rechenzins"))
        Columns.Add(New Column("Person", "zinsATZ", "Rechenzins für ATZ"))

        Columns.Add(New Column("Person", "atzAnzZahlungen", "Anzahl Zahlungen ATZ"))

        Columns.Add(New Column("Person", "BeihilfeV", "Beihilfe Versicherter"))
        Columns.Add(New Column("Person", "BeihilfeP", "Beihilfe Partner"))


        Columns.Add(New Column("Person", "Wahldatum", "Wahldatum"))

        Columns.Add(New Column("Person", "hinweis", "Hinweis"))

    End Sub

End Class
