' Imports a tab-separated pension data file one line at a time into Person and PersDyn rows, one
' row pair per accounting view, and writes the calculated results back out as a tab-separated
' export. The import needs a fixed order of calls. First, checkBRIVOFENMandanten creates the
' mandant rows and empties the person table. Then getDataBRIVOFEN with zeile 0 stores the header
' names. For each data line, getDataBRIVOFEN fills the shared brivofenItem collection, and
' putDataBRIVOFEN reads it and calls addPerson once per view. Finally, closeBRIVOFEN takes the
' reporting date and month from the last line read. Each Person's Persnr is ID_INTERN, a space and
' a view label, and doEliQaExport and getLine find results again by exactly that string, with
' getHeader supplying the matching column names.
Imports System.IO
Imports System.Text

Module bssBRIVOFEN

    Friend brivofenItemSpalten As Collection
    ''' <summary>
    ''' Values of the current data line, keyed by column name. Each getDataBRIVOFEN call replaces
    ''' it, and putDataBRIVOFEN, addPerson and closeBRIVOFEN read whatever line was loaded last.
    ''' </summary>
    Friend brivofenItem As Collection
    ''' <summary>
    ''' Mandant names as stored in MandantName. addPerson filters the Mandant table by these exact
    ''' strings, so they must match what checkBRIVOFENMandanten inserts.
    ''' </summary>
    Private Const mandantHBBW As String = "Handelsbilanz BW"
    Private Const mandantSRBW As String = "Steuerbilanz BW"
    Private Const mandantSRTW As String = "Steuerbilanz TW"
    Private Const mandantHBTW As String = "Handelsbilanz TW"
    Private Const mandantHBBW7 As String = "Handelsbilanz BW 7"
    Private Const mandantIFRS As String = "IFRS"
    Private Const mandantIFRSCSC As String = "IFRS Dienstzeitaufwand"
    Private Const mandantBURentner As String = "Rentner BU"
    Private Const mandantHBLRentner As String = "Rentner HBL"

    ''' <summary>
    ''' View labels: each is appended after ID_INTERN and a space to form a Person's Persnr, and the
    ''' same label picks the export columns in getHeader and the row in getLine. The four labels
    ''' ending in "7" give Persnr values ending in "7", which the rate split in doEliQaExport
    ''' depends on.
    ''' </summary>
    Private Const persArtEliQaMaSRBw As String = "EliQa SR SUM Ma Bw"
    Private Const persArtEliQaMaHBBw As String = "EliQa HB SUM Ma Bw"
    Private Const HB_7_BW_11_ELIQA As String = "EliQa HB SUM Ma Bw7"
    Private Const persArtEliQaAgSRTw As String = "EliQa SR SUM Ag Tw"
    Private Const persArtEliQaAgSRBw As String = "EliQa SR SUM Ag Bw"
    Private Const persArtEliQaAgHBTw As String = "EliQa HB SUM Ag Tw"
    Private Const persArtEliQaAgHBBw As String = "EliQa HB SUM Ag Bw"
    Private Const HB_7_BW_12_ELIQA As String = "EliQa HB SUM Ag Bw7"
    Private Const persArtRenteZugSRTw As String = "Rente SR Zugesagt Tw"
    Private Const persArtRenteZugSRBw As String = "Rente SR Zugesagt Bw"
    Private Const persArtRenteZugHBTw As String = "Rente HB Zugesagt Tw"
    Private Const persArtRenteZugHBBw As String = "Rente HB Zugesagt Bw"
    Private Const persArtRenteErdSRBw As String = "Rente SR Erdient Bw"
    Private Const persArtRenteErdHBBw As String = "Rente HB Erdient Bw"
    Private Const HB_7_BW_2_RENTE_ERD As String = "Rente HB Erdient Bw7"
    Private Const persArtKapitalLwSRTw As String = "Kapital SR M5 Lw Tw"
    Private Const persArtKapitalLwSRBw As String = "Kapital SR M5 Lw Bw"
    Private Const persArtKapitalLwHBTw As String = "Kapital HB M5 Lw Tw"
    Private Const persArtKapitalLwHBBw As String = "Kapital HB M5 Lw Bw"
    Private Const HB_7_BW_3_KAPITAL_ERD As String = "Kapital HB M5 BW ERD7"
    ''' <summary>
    ''' Same text as mandantIFRS; here it serves only as a case label in getHeader.
    ''' </summary>
    Private Const IFRS As String = "IFRS"
    Private Const persArtKapitalErdSRBw As String = "Kapital SR M5 BW ERD"
    Private Const persArtKapitalErdHBBw As String = "Kapital HB M5 BW ERD"

    ''' <summary>
    ''' Accepts a split line with at least five fields and logs shorter ones through schreibe_fehler
    ''' with the line number. The result is the text "True" or "False", not a Boolean.
    ''' </summary>
    Friend Function testGueltigBRIVOFEN(ByVal varr() As String, ByVal zeile As Integer) As String

        If varr.Length < 5 Then
            schreibe_fehler(zeile, "ungültige Zeile")
            Return "False"
        End If
        Return "True"

    End Function

    ''' <summary>
    ''' Loads the whole mandant table, adds whichever of the nine mandants are missing, writes the
    ''' additions back with Update, and then deletes every person row. If any step throws, it shows
    ''' the exception text and returns False.
    ''' </summary>
    Friend Function checkBRIVOFENMandanten() As Boolean

        Try
            Dim mds As New clsMultiDS("Select * from mandant", "mandant", hpr5Conn, False, Nothing, False)
            Dim dt As DataTable = mds.DataTable("mandant")

            ' The third argument goes into Orgeinheit. A mandant that already exists keeps its old
            ' values, since addMandant only ever adds.
            addMandant(mandantHBTW, dt, "HB TW")
            addMandant(mandantHBBW, dt, "HB BW")
            addMandant(mandantSRTW, dt, "SR TW")
            addMandant(mandantSRBW, dt, "SR BW")
            addMandant(mandantHBBW7, dt, "HB BW 7")
            addMandant(mandantIFRS, dt, "IFRS")
            addMandant(mandantIFRSCSC, dt, "IFRS CSC")
            addMandant(mandantBURentner, dt, "BU")
            addMandant(mandantHBLRentner, dt, "HBL")
            mds.Update("mandant")

            ' Runs only after the mandant update has succeeded; a failure before this point leaves
            ' the person rows in place.
            hpr5Conn.CallSQL("delete from person", True, False)

            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Adds one mandant row unless a row with the same MandantName already exists. The lookup goes
    ''' through the table's DefaultView, whose RowFilter stays set to this name afterwards.
    ''' MandantName and Mitglied both receive the full name, Orgeinheit the short code.
    ''' </summary>
    Private Sub addMandant(Name As String, ByRef dt As DataTable, oe As String)

        Dim dv As DataView = dt.DefaultView
        dv.RowFilter = "MandantName='" & Name & "'"
        If dv.Count = 0 Then
            Dim dr As DataRow = dt.NewRow
            dr("MandantName") = Name
            dr("Mitglied") = Name
            dr("Orgeinheit") = oe
            dt.Rows.Add(dr)
        End If

    End Sub

    Friend Function getDataBRIVOFEN(ByVal varr() As String, ByVal zeile As Integer) As Boolean

        Try
            Dim i As Integer

            If zeile = 0 Then
                ' Header names are trimmed before they are stored; data values further down are
                ' stored untrimmed.
                brivofenItemSpalten = New Collection
                For i = 0 To varr.Length - 1
                    brivofenItemSpalten.Add(varr(i).Trim, "i" & CStr(i))
                Next
                Return True
            Else
                brivofenItem = New Collection
                ' Walks the header columns, not the values. Extra trailing values are dropped, and
                ' a short line leaves its last columns out of the collection, so a later lookup of
                ' such a column throws. For example, with ten headers and eight values, columns i8
                ' and i9 are absent.
                For i = 0 To brivofenItemSpalten.Count - 1
                    If varr.Length > i Then brivofenItem.Add(varr(i), CStr(brivofenItemSpalten("i" & CStr(i))))
                Next
                ' The comparison rate must always be present as a key, because putDataBRIVOFEN and
                ' addPerson read it without checking.
                If Not brivofenItem.Contains("HB_ZIN_BILMOG_7") Then brivofenItem.Add("", "HB_ZIN_BILMOG_7")
                ' Missing or zero comparison rates are reported as info only. A non-numeric rate
                ' also suppresses every HB BW 7 case in putDataBRIVOFEN.
                If Not IsNumeric(brivofenItem("HB_ZIN_BILMOG_7")) Then
                    schreibe_info(zeile, "Vergleichszins fehlt")
                ElseIf brivofenItem("HB_ZIN_BILMOG_7") = 0 Then
                    schreibe_info(zeile, "Vergleichszins beträgt 0%")
                End If
            End If
            Return True
        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies the reporting date and month from the last loaded data line into the calculation
    ''' settings through rechengrundlagen.setSettedRG. Each part has its own handler, so a bad date
    ''' does not stop the month from being set. If no line was loaded, the Exit Sub inside the first
    ''' Try ends the whole routine.
    ''' </summary>
    Friend Sub closeBRIVOFEN()

        Dim i As Integer

        Try

            If brivofenItem Is Nothing Then Exit Sub
            If brivofenItem.Contains("BIL_DAT") AndAlso IsDate(brivofenItem("BIL_DAT")) Then
                ' Any BIL_DAT that parses as a date is reformatted into day.month.year text before
                ' it is stored as Stichtag; anything else leaves Stichtag unchanged.
                rechengrundlagen.setSettedRG("Stichtag", Format(CDate(brivofenItem("BIL_DAT")), "dd.MM.yyyy"))
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 152: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

        Try
            If brivofenItem.Contains("BIL_MONAT_KONTAKT") Then
                ' Searches monText from index 12 down to 0 and stops at the first exact match, so
                ' if two entries held the same text the higher index would win. That index, as
                ' text, becomes BilMon; no match leaves BilMon unchanged.
                For i = 12 To 0 Step -1
                    If monText(i) = brivofenItem("BIL_MONAT_KONTAKT") Then
                        rechengrundlagen.setSettedRG("BilMon", CStr(i))

                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox("Fehler in Zeile 168: " & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        End Try

    End Sub

    ''' <summary>
    ''' Creates one Person row and its PersDyn row for one accounting view. Errors are logged per
    ''' line and "F" is returned; "N" means the rows were added. The grant date comes in as text,
    ''' so an empty or invalid date column falls back to the entry date DEI_VERT.
    ''' </summary>
    Private Function addPerson(ByVal dvMandant As DataView,
                ByRef mds As clsMultiDS,
                ByVal zeile As Integer,
                ByVal mandant As String,
                ByVal zusatzInfo1 As String,
                ByVal bemerkungen As String,
                ByVal versArt As String,
                ByVal leistungsWert As String,
                ByVal IRWert As String,
                ByVal HRWert As String,
                ByVal renteAb As String,
                ByVal zusDat As String,
                ByVal personenGruppe As String,
                Optional ByVal zins As Single = -1) As String

        Dim drPers As DataRow
        Dim drPersDyn As DataRow
        Dim dtPers As DataTable = mds.DataTable("Person")
        Dim dtPersDyn As DataTable = mds.DataTable("PersDyn")
        Dim dvPers As DataView = dtPers.DefaultView
        Dim dvPersDyn As DataView = dtPersDyn.DefaultView
        Dim mid As Integer
        Dim persid As Integer
        Dim iValue As Single
        Dim zusageDatum As DateTime
        ' This sits before the Try, so a fallback DEI_VERT that is not a date throws straight to
        ' putDataBRIVOFEN, which then returns "F" and skips the remaining views of the line.
        If IsDate(zusDat) Then
            zusageDatum = zusDat
        Else
            zusageDatum = brivofenItem("DEI_VERT")
        End If

        ' Prefixing "0" makes an empty field read as zero and leaves digits as they are: "" gives
        ' 0, "65" gives "065", i.e. 65, and "1200,5" gives "01200,5". The CInt is also outside the
        ' Try, so a non-numeric RenteAb throws to the caller instead of being logged per view.
        renteAb = CInt("0" & renteAb)
        leistungsWert = "0" & leistungsWert
        IRWert = "0" & IRWert
        HRWert = "0" & HRWert

        Try
            ' The mandant must already exist, since checkBRIVOFENMandanten creates them. Otherwise
            ' dvMandant(0) throws and only this view fails.
            dvMandant.RowFilter = "MandantName='" & mandant & "'"
            mid = CInt(dvMandant(0)("id"))
            ' The row is attached before its id is set, so the handler at the end must remove it
            ' again when any later assignment fails. The same holds for the PersDyn row.
            drPers = dtPers.NewRow
            dtPers.Rows.Add(drPers)
            persid = CInt(mds.GetNextSequence("Person", True))
            drPers("id") = persid
            ' Persnr is the lookup key used by getLine and doEliQaExport: ID_INTERN, one space,
            ' then the view label passed in as zusatzInfo1. The ZusatzInfo1 column itself holds
            ' only ID_INTERN, which is what doEliQaExport groups by.
            drPers("PersNr") = brivofenItem("ID_INTERN") & " " & zusatzInfo1
            drPers("MID") = mid
            drPers("DatumAnrBeg") = DBNull.Value
            ' Bemerkungen starts with the view label, followed by the input column name and header
            ' text that putDataBRIVOFEN built.
            drPers("Bemerkungen") = zusatzInfo1 & bemerkungen
            drPers("ZusatzInfo2") = brivofenItem("ID_INTERN_FIRMA_ZU")
            drPers("ZusatzInfo1") = brivofenItem("ID_INTERN")
            drPers("Fehlertext") = DBNull.Value
            drPers("Gebdat") = brivofenItem("GEB_KONT")
            drPers("GebDatPartner") = screenToDb(brivofenItem("GEB_PART"))
            drPers("Geschlecht") = brivofenItem("GES_KON")
            drPers("Name") = brivofenItem("Kontakt")
            drPers("Versorgungsart") = versArt
            ' The local personenGruppe keeps the special values InvalideBU and Witwe(r)HBL for the
            ' PersDyn Select further down, while the stored Personengruppe gets the plain group
            ' name.
            If personenGruppe = "" Then
                personenGruppe = brivofenItem("ST_VORSORGE")
                drPers("Personengruppe") = brivofenItem("ST_VORSORGE")
            Else
                Select Case personenGruppe
                    Case "InvalideBU"
                        drPers("Personengruppe") = "Invalide"
                    Case "Witwe(r)HBL"
                        drPers("Personengruppe") = "Witwe(r)"
                    Case Else
                        drPers("Personengruppe") = personenGruppe
                End Select
            End If

            drPers("DatumZusage") = zusageDatum
            drPers("DatumErstZugang") = brivofenItem("DEI_VERT")
            drPers("DatumAbgang") = screenToDb(brivofenItem("DAU_VERT"))
            drPers("RenteAb") = renteAb
            ' Picks the rate. The HB BW 7 mandant takes HB_ZIN_BILMOG_7 when it is numeric.
            ' Otherwise the default zins of -1 means HB_ZIN_BILMOG, and any other value is used as
            ' given, e.g. 6 from the SR BW calls or IFRS_ZIN from the IFRS calls.
            If mandant = mandantHBBW7 And IsNumeric(brivofenItem("HB_ZIN_BILMOG_7")) Then
                drPers("ZinsVorsorge") = brivofenItem("HB_ZIN_BILMOG_7")
            ElseIf zins = -1 Then
                drPers("ZinsVorsorge") = screenToDb(brivofenItem("HB_ZIN_BILMOG"))
            Else
                drPers("ZinsVorsorge") = zins
            End If
            drPersDyn = dtPersDyn.NewRow
            dtPersDyn.Rows.Add(drPersDyn)
            ' Dynamik copies DYN_RENTE into all six dynamics percentages, with an empty value
            ' reading as 0. Kapitalzusage zeroes three of them, and any other versArt leaves them
            ' untouched.
            Select Case versArt
                Case "Dynamik"
                    iValue = CSng("0" & brivofenItem("DYN_RENTE"))
                    drPersDyn("ArRenDynProz") = iValue
                    drPersDyn("IrRenDynProz") = iValue
                    drPersDyn("HrRenDynProz") = iValue
                    drPersDyn("ArhRenDynProz") = iValue
                    drPersDyn("IrhRenDynProz") = iValue
                    drPersDyn("StgRenDynProz") = iValue

                Case "Kapitalzusage"
                    drPersDyn("ArRenDynProz") = 0
                    drPersDyn("IrRenDynProz") = 0
                    drPersDyn("HrRenDynProz") = 0

            End Select
            ' Links the dynamic row to the Person row created above through the sequence id.
            drPersDyn("persid") = persid

            ' Branches on the local group, so InvalideBU and Witwe(r)HBL land in their own cases.
            ' A group not listed here gets no flags or amounts in PersDyn beyond persid and the
            ' dynamics set above.
            Select Case personenGruppe
                Case "Aktive(r)", "ehem. Aktive(r)"
                    drPersDyn("ArJN") = True
                    drPersDyn("IrJN") = True
                    drPersDyn("IrhJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArhJN") = False
                    ' IR_ABGEK is read inside its own Try: if the column is absent or its value
                    ' does not convert, IrAbgekuerzt is set to True.
                    Try
                        drPersDyn("IrAbgekuerzt") = brivofenItem("IR_ABGEK")

                    Catch ex As Exception
                        drPersDyn("IrAbgekuerzt") = True
                    End Try

                    ' Appending an empty string keeps these amounts as text; they already carry
                    ' the leading "0" added at the top of the method.
                    drPersDyn("ArWert") = leistungsWert & ""
                    drPersDyn("ArhWert") = 0
                    drPersDyn("ArhWert") = 0
                    drPersDyn("ArhRenDynProz") = 0
                    drPersDyn("IrWert") = IRWert & ""
                    drPersDyn("IrWertArt") = "EUR"
                    drPersDyn("IrhWert") = 0
                    drPersDyn("IrhRenDynProz") = 0
                    drPersDyn("HrWert") = HRWert & ""
                    drPersDyn("HrWertArt") = "EUR"
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"
                    drPersDyn("StgRenDynProz") = 0

                Case "Rentner(in)", "Versorgungsempfänger"
                    fillRentenEintrittRentner(drPers)
                    drPersDyn("ArJN") = True
                    drPersDyn("ArWert") = leistungsWert & ""
                    drPersDyn("IrJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = HRWert & ""
                    drPersDyn("HrWertArt") = "EUR"
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"

                Case "Witwe(r)", "Waise (lebensl. Zahlung)"
                    drPersDyn("ArJN") = False
                    drPersDyn("IrJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = leistungsWert & ""
                    drPersDyn("HrWertArt") = "EUR"

                ' Turns the row into one for the partner: the birth date comes from GEB_PART and
                ' the sex from GES_PAR when they are present. With no GES_PAR, the contact's sex
                ' is flipped, and any value other than männlich or weiblich is kept as it is.
                Case "Witwe(r)HBL"
                    drPersDyn("ArJN") = False
                    drPersDyn("IrJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = leistungsWert & ""
                    drPersDyn("HrWertArt") = "EUR"
                    If IsDate(brivofenItem("GEB_PART") & "") Then
                        drPers("gebdat") = brivofenItem("GEB_PART")
                    End If
                    If brivofenItem("GES_PAR") & "" <> "" Then
                        drPers("geschlecht") = brivofenItem("GES_PAR")

                    Else
                        Select Case drPers("geschlecht")
                            Case "männlich"
                                drPers("geschlecht") = "weiblich"
                            Case "weiblich"
                                drPers("geschlecht") = "männlich"
                        End Select
                    End If

                Case "Waise"
                    drPersDyn("ArJN") = False
                    drPersDyn("IrJN") = False
                    drPersDyn("HrJN") = True
                    drPersDyn("StgJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrWert") = 0
                    drPersDyn("HrWert") = leistungsWert & ""
                    drPersDyn("HrWertArt") = "EUR"
                    ' Only the Waise group clears RenteBis; the other groups leave it as the new
                    ' row holds it.
                    drPers("RenteBis") = DBNull.Value

                Case "Invalide"
                    drPersDyn("ArJN") = False
                    drPersDyn("ArWert") = 0
                    drPersDyn("IrJN") = True
                    drPersDyn("IrWert") = leistungsWert
                    drPersDyn("IrWertArt") = "EUR"
                    drPersDyn("HrJN") = True
                    drPersDyn("HrWert") = HRWert
                    drPersDyn("HrWertArt") = "EUR"
                    drPersDyn("StgJN") = False
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"

                ' Unlike Invalide, InvalideBU still puts leistungsWert into ArWert although ArJN
                ' is False, and takes IrWert from IRWert. putDataBRIVOFEN passes AR_ERD and IR_ERD
                ' here.
                Case "InvalideBU"
                    drPersDyn("IrAbgekuerzt") = True
                    drPersDyn("ArJN") = False
                    drPersDyn("ArWert") = leistungsWert
                    drPersDyn("IrJN") = True
                    drPersDyn("IrWert") = IRWert
                    drPersDyn("IrWertArt") = "EUR"
                    drPersDyn("HrJN") = True
                    drPersDyn("HrWert") = HRWert
                    drPersDyn("HrWertArt") = "EUR"
                    drPersDyn("StgJN") = False
                    drPersDyn("StgWert") = 0
                    drPersDyn("StgWertArt") = "%"

            End Select
            ' "N" signals success. putDataBRIVOFEN ignores the result, so one failing view does
            ' not stop the following addPerson calls.
            Return "N"

        Catch ex As Exception
            ' Undoes the partial insert so that no half-filled Person or PersDyn row stays in the
            ' tables. drPersDyn is still Nothing if the failure came before it was created.
            If drPersDyn IsNot Nothing AndAlso drPersDyn.RowState <> DataRowState.Detached Then dtPersDyn.Rows.Remove(drPersDyn)
            If drPers IsNot Nothing AndAlso drPers.RowState <> DataRowState.Detached Then dtPers.Rows.Remove(drPers)
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try

    End Function

    ''' <summary>
    ''' Turns the current brivofenItem into Person rows. Each amount column with a positive value
    ''' opens a block that calls addPerson once per accounting view, each call with its own mandant,
    ''' label, amounts, RenteAb column and rate. Returns "" when done or when no line is loaded, and
    ''' "F" after logging when a block throws; the blocks after it are then skipped for this line.
    ''' </summary>
    Friend Function putDataBRIVOFEN(ByRef mds As clsMultiDS, ByVal zeile As Integer) As String

        Dim s As String
        Dim dt As DataTable = mds.DataTable("Mandant")
        Dim dv As DataView = dt.DefaultView
        Dim errFlag As Boolean = False
        Dim dr As DataRow = Nothing

        Try
            If brivofenItem Is Nothing Then Return ""

            ' Putting "0" in front before the numeric comparison makes an empty field 0, which
            ' skips the block; "1500" becomes "01500", i.e. 1500 > 0. A non-numeric value throws
            ' and ends the line with "F". The same test guards every block below.
            If "0" & brivofenItem("LW_SUM_MA_M") > 0 Then

                ' execStr plus the header text becomes the remark in Bemerkungen, recording which
                ' input column produced the row.
                Dim execStr As String = vbCrLf & "LW_SUM_MA_M -> "
                s = execStr & getHeader(persArtEliQaMaSRBw, False, True, False)
                ' The SR BW view passes rate 6 explicitly and uses LW_SUM_MA_M as its amount,
                ' while the HB views below use LW_AKT_ERD_MA_M with the rate taken from the line.
                addPerson(dv, mds, zeile, mandantSRBW, persArtEliQaMaSRBw, s, "Kapitalzusage", brivofenItem("LW_SUM_MA_M"), 0, brivofenItem("HV_ANT_MA"), brivofenItem("PA_ZUG_11_ELIQA_MA"), brivofenItem("ZU_DAT_1_ELIQA"), "", 6)
                s = execStr & getHeader(persArtEliQaMaHBBw, True, True, False)
                addPerson(dv, mds, zeile, mandantHBBW, persArtEliQaMaHBBw, s, "Kapitalzusage", brivofenItem("LW_AKT_ERD_MA_M"), 0, brivofenItem("HV_ANT_MA"), brivofenItem("PA_ZUG_11_ELIQA_MA"), brivofenItem("ZU_DAT_1_ELIQA"), "", -1)
                ' HB BW 7 rows are created only when the comparison rate is numeric, matching the
                ' info message from getDataBRIVOFEN.
                If IsNumeric(brivofenItem("HB_ZIN_BILMOG_7")) Then
                    s = execStr & getHeader(HB_7_BW_11_ELIQA, True, True, False)
                    addPerson(dv, mds, zeile, mandantHBBW7, HB_7_BW_11_ELIQA, s, "Kapitalzusage", brivofenItem("LW_AKT_ERD_MA_M"), 0, brivofenItem("HV_ANT_MA"), brivofenItem("PA_ZUG_11_ELIQA_MA"), brivofenItem("ZU_DAT_1_ELIQA"), "", -1)
                End If

                ' IFRS and IFRS Dienstzeitaufwand rows are added only for a numeric IFRS_ZIN above
                ' zero, which then becomes the rate of both rows. The literal "IFRS" is the same
                ' text as mandantIFRS.
                If IsNumeric(brivofenItem("IFRS_ZIN")) AndAlso brivofenItem("IFRS_ZIN") > 0 Then
                    s = execStr & "IFRS LW_SUM_MA_M"
                    addPerson(dv, mds, zeile, "IFRS", "IFRS_BW_11_ELIQA", s, "Kapitalzusage", brivofenItem("LW_AKT_ERD_MA_M"), 0, brivofenItem("HV_ANT_MA"), brivofenItem("FA_ZU_11_ELIQA_MA"), brivofenItem("ZU_DAT_1_ELIQA"), "", CSng(brivofenItem("IFRS_ZIN")))
                    s = execStr & "IFRS LW_SUM_MA_M"
                    addPerson(dv, mds, zeile, mandantIFRSCSC, "IFRS_CSC_BW_11_ELIQA", s, "Kapitalzusage", brivofenItem("LW_AKT_ERD_MA_M"), 0, brivofenItem("HV_ANT_MA"), brivofenItem("FA_ZU_11_ELIQA_MA"), brivofenItem("ZU_DAT_1_ELIQA"), "", CSng(brivofenItem("IFRS_ZIN")))
                End If

            End If

            ' This block has no HB BW view. That row comes from LW_AKT_ERD_AG_M in the next block,
            ' so either can be produced without the other.
            If "0" & brivofenItem("LW_SUM_AG_M") > 0 Then

                Dim execStr As String = vbCrLf & "LW_SUM_AG_M -> "

                s = execStr & getHeader(persArtEliQaAgSRTw, True, True, False)
                addPerson(dv, mds, zeile, mandantSRTW, persArtEliQaAgSRTw, s, "Kapitalzusage", brivofenItem("LW_SUM_AG_M"), 0, brivofenItem("HV_ANT_AG"), brivofenItem("FA_ZU_12_ELIQA_AG"), brivofenItem("ZU_DAT_1_ELIQA"), "", -1)

                s = execStr & getHeader(persArtEliQaAgSRBw, True, True, False)
                addPerson(dv, mds, zeile, mandantSRBW, persArtEliQaAgSRBw, s, "Kapitalzusage", brivofenItem("LW_SUM_AG_M"), 0, brivofenItem("HV_ANT_AG"), brivofenItem("PA_ZUG_12_ELIQA_AG"), brivofenItem("ZU_DAT_1_ELIQA"), "", 6)

                s = execStr & getHeader(persArtEliQaAgHBTw, True, True, False)
                addPerson(dv, mds, zeile, mandantHBTW, persArtEliQaAgHBTw, s, "Kapitalzusage", brivofenItem("LW_SUM_AG_M"), 0, brivofenItem("HV_ANT_AG"), brivofenItem("FA_ZU_12_ELIQA_AG"), brivofenItem("ZU_DAT_1_ELIQA"), "", -1)

                If IsNumeric(brivofenItem("IFRS_ZIN")) AndAlso brivofenItem("IFRS_ZIN") > 0 Then
                    s = execStr & "IFRS LW_SUM_AG_M"
                    addPerson(dv, mds, zeile, "IFRS", "IFRS_BW_12_ELIQA", s, "Kapitalzusage", brivofenItem("LW_SUM_AG_M"), 0, brivofenItem("HV_ANT_AG"), brivofenItem("FA_ZU_12_ELIQA_AG"), brivofenItem("ZU_DAT_1_ELIQA"), "", CSng(brivofenItem("IFRS_ZIN")))
                    s = execStr & "IFRS LW_SUM_AG_M"
                    addPerson(dv, mds, zeile, mandantIFRSCSC, "IFRS_CSC_BW_12_ELIQA", s, "Kapitalzusage", brivofenItem("LW_SUM_AG_M"), 0, brivofenItem("HV_ANT_AG"), brivofenItem("FA_ZU_12_ELIQA_AG"), brivofenItem("ZU_DAT_1_ELIQA"), "", CSng(brivofenItem("IFRS_ZIN")))
                End If

            End If

            If "0" & brivofenItem("LW_AKT_ERD_AG_M") > 0 Then

                Dim execStr As String = vbCrLf & "LW_AKT_ERD_AG_M -> "
                s = execStr & getHeader(persArtEliQaAgHBBw, True, True, False)
                addPerson(dv, mds, zeile, mandantHBBW, persArtEliQaAgHBBw, s, "Kapitalzusage", brivofenItem("LW_AKT_ERD_AG_M"), 0, brivofenItem("HV_ANT_AG"), brivofenItem("PA_ZUG_12_ELIQA_AG"), brivofenItem("ZU_DAT_1_ELIQA"), "", -1)
                If IsNumeric(brivofenItem("HB_ZIN_BILMOG_7")) Then
                    s = execStr & getHeader(HB_7_BW_12_ELIQA, True, True, False)
                    addPerson(dv, mds, zeile, mandantHBBW7, HB_7_BW_12_ELIQA, s, "Kapitalzusage", brivofenItem("LW_AKT_ERD_AG_M"), 0, brivofenItem("HV_ANT_AG"), brivofenItem("PA_ZUG_12_ELIQA_AG"), brivofenItem("ZU_DAT_1_ELIQA"), "", -1)
                End If

            End If

            ' These rows depend on ST_VORSORGE. Aktive(r) uses AR_ZUG, IR_ZUG and HR_ZUG for the
            ' four views and always adds the BU and HBL rows. Every other group uses the AR_ERD,
            ' IR_ERD and HR_ERD amounts and gets BU and HBL rows only as ehem. Aktive(r).
            If "0" & brivofenItem("AR_ZUG") > 0 Then

                Dim execStr As String = vbCrLf & "AR_ZUG -> "
                If brivofenItem("ST_VORSORGE") = "Aktive(r)" Then
                    s = execStr & getHeader(persArtRenteZugSRTw, True, True, True)
                    addPerson(dv, mds, zeile, mandantSRTW, persArtRenteZugSRTw, s, "Dynamik", brivofenItem("AR_ZUG"), brivofenItem("IR_ZUG"), brivofenItem("HR_ZUG"), brivofenItem("FA_ZU_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)

                    s = execStr & getHeader(persArtRenteZugSRBw, True, True, True)
                    addPerson(dv, mds, zeile, mandantSRBW, persArtRenteZugSRBw, s, "Dynamik", brivofenItem("AR_ZUG"), brivofenItem("IR_ZUG"), brivofenItem("HR_ZUG"), brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", 6)

                    s = execStr & getHeader(persArtRenteZugHBTw, True, True, True)
                    addPerson(dv, mds, zeile, mandantHBTW, persArtRenteZugHBTw, s, "Dynamik", brivofenItem("AR_ZUG"), brivofenItem("IR_ZUG"), brivofenItem("HR_ZUG"), brivofenItem("FA_ZU_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)

                    s = execStr & getHeader(persArtRenteZugHBBw, True, True, True)
                    addPerson(dv, mds, zeile, mandantHBBW, persArtRenteZugHBBw, s, "Dynamik", brivofenItem("AR_ZUG"), brivofenItem("IR_ZUG"), brivofenItem("HR_ZUG"), brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)

                    ' The BU and HBL rows use the mandant name as their label, so their Persnr
                    ' ends in "Rentner BU" or "Rentner HBL"; doEliQaExport excludes exactly these
                    ' when scanning rates. Both pass "" as the remark, and HBL also passes 0 as
                    ' RenteAb.
                    addPerson(dv, mds, zeile, mandantBURentner, mandantBURentner, "", "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), 0, brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "InvalideBU", -1)
                    addPerson(dv, mds, zeile, mandantHBLRentner, mandantHBLRentner, "", "Dynamik", brivofenItem("HR_ERD"), 0, 0, 0, brivofenItem("ZU_DAT_2_RENTE"), "Witwe(r)HBL", -1)

                Else
                    s = execStr & getHeader(persArtRenteZugSRTw, True, True, True)
                    addPerson(dv, mds, zeile, mandantSRTW, persArtRenteZugSRTw, s, "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), brivofenItem("HR_ERD"), brivofenItem("FA_ZU_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)

                    s = execStr & getHeader(persArtRenteZugSRBw, True, True, True)
                    addPerson(dv, mds, zeile, mandantSRBW, persArtRenteZugSRBw, s, "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), brivofenItem("HR_ERD"), brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", 6)

                    s = execStr & getHeader(persArtRenteZugHBTw, True, True, True)
                    addPerson(dv, mds, zeile, mandantHBTW, persArtRenteZugHBTw, s, "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), brivofenItem("HR_ERD"), brivofenItem("FA_ZU_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)

                    s = execStr & getHeader(persArtRenteZugHBBw, True, True, True)
                    addPerson(dv, mds, zeile, mandantHBBW, persArtRenteZugHBBw, s, "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), brivofenItem("HR_ERD"), brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)

                    If brivofenItem("ST_VORSORGE") = "ehem. Aktive(r)" Then
                        addPerson(dv, mds, zeile, mandantBURentner, mandantBURentner, "", "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), 0, brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "InvalideBU", -1)
                        addPerson(dv, mds, zeile, mandantHBLRentner, mandantHBLRentner, "", "Dynamik", brivofenItem("HR_ERD"), 0, 0, 0, brivofenItem("ZU_DAT_2_RENTE"), "Witwe(r)HBL", -1)
                    End If
                End If

                ' The IFRS rows use the AR_ZUG, IR_ZUG and HR_ZUG amounts whatever ST_VORSORGE
                ' holds.
                If IsNumeric(brivofenItem("IFRS_ZIN")) AndAlso brivofenItem("IFRS_ZIN") > 0 Then
                    s = execStr & "IFRS AR_ZUG"
                    addPerson(dv, mds, zeile, "IFRS", "IFRS_BW_2_RENTE", s, "Dynamik", brivofenItem("AR_ZUG"), brivofenItem("IR_ZUG"), brivofenItem("HR_ZUG"), brivofenItem("FA_ZU_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", CSng(brivofenItem("IFRS_ZIN")))
                    s = execStr & "IFRS AR_ZUG"
                    addPerson(dv, mds, zeile, mandantIFRSCSC, "IFRS_CSC_BW_2_RENTE", s, "Dynamik", brivofenItem("AR_ZUG"), brivofenItem("IR_ZUG"), brivofenItem("HR_ZUG"), brivofenItem("FA_ZU_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", CSng(brivofenItem("IFRS_ZIN")))
                End If

            End If

            ' AR_ERD is checked on its own, so a line with both AR_ZUG and AR_ERD gets both the
            ' Zugesagt and the Erdient views.
            If "0" & brivofenItem("AR_ERD") > 0 Then

                Dim execStr As String = vbCrLf & "AR_ERD -> "
                s = execStr & getHeader(persArtRenteErdSRBw, False, True, True)
                addPerson(dv, mds, zeile, mandantSRBW, persArtRenteErdSRBw, s, "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), brivofenItem("HR_ERD"), brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", 6)

                s = execStr & getHeader(persArtRenteErdHBBw, False, True, True)
                addPerson(dv, mds, zeile, mandantHBBW, persArtRenteErdHBBw, s, "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), brivofenItem("HR_ERD"), brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)
                If IsNumeric(brivofenItem("HB_ZIN_BILMOG_7")) Then
                    s = execStr & getHeader(HB_7_BW_2_RENTE_ERD, False, True, True)
                    addPerson(dv, mds, zeile, mandantHBBW7, HB_7_BW_2_RENTE_ERD, s, "Dynamik", brivofenItem("AR_ERD"), brivofenItem("IR_ERD"), brivofenItem("HR_ERD"), brivofenItem("PA_ZUG_2_RENTE"), brivofenItem("ZU_DAT_2_RENTE"), "", -1)
                End If

            End If

            ' Same four-view pattern as the employer part: the SR BW view takes rate 6, and the
            ' others take the line's HB_ZIN_BILMOG.
            If "0" & brivofenItem("M5_LW") > 0 Then

                Dim execStr As String = vbCrLf & "M5_LW -> "

                s = execStr & getHeader(persArtKapitalLwSRTw, True, True, False)
                addPerson(dv, mds, zeile, mandantSRTW, persArtKapitalLwSRTw, s, "Kapitalzusage", brivofenItem("M5_LW"), 0, brivofenItem("HV_M5"), brivofenItem("FA_ZU_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", -1)

                s = execStr & getHeader(persArtKapitalLwSRBw, True, True, False)
                addPerson(dv, mds, zeile, mandantSRBW, persArtKapitalLwSRBw, s, "Kapitalzusage", brivofenItem("M5_LW"), 0, brivofenItem("HV_M5"), brivofenItem("PA_ZUG_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", 6)

                s = execStr & getHeader(persArtKapitalLwHBTw, True, True, False)
                addPerson(dv, mds, zeile, mandantHBTW, persArtKapitalLwHBTw, s, "Kapitalzusage", brivofenItem("M5_LW"), 0, brivofenItem("HV_M5"), brivofenItem("FA_ZU_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", -1)

                s = execStr & getHeader(persArtKapitalLwHBBw, True, True, False)
                addPerson(dv, mds, zeile, mandantHBBW, persArtKapitalLwHBBw, s, "Kapitalzusage", brivofenItem("M5_LW"), 0, brivofenItem("HV_M5"), brivofenItem("PA_ZUG_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", -1)

                If IsNumeric(brivofenItem("IFRS_ZIN")) AndAlso brivofenItem("IFRS_ZIN") > 0 Then
                    s = execStr & "IFRS M5_LW"
                    addPerson(dv, mds, zeile, "IFRS", "IFRS_BW_3_KAPITAL", s, "Kapitalzusage", brivofenItem("M5_LW"), 0, brivofenItem("HV_M5"), brivofenItem("FA_ZU_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", CSng(brivofenItem("IFRS_ZIN")))
                    s = execStr & "IFRS M5_LW"
                    addPerson(dv, mds, zeile, mandantIFRSCSC, "IFRS_CSC_BW_3_KAPITAL", s, "Kapitalzusage", brivofenItem("M5_LW"), 0, brivofenItem("HV_M5"), brivofenItem("FA_ZU_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", CSng(brivofenItem("IFRS_ZIN")))
                End If

            End If

            ' As with AR_ERD, only SR BW, HB BW and, with a numeric comparison rate, HB BW 7 are
            ' produced; there is no IFRS row for this amount.
            If "0" & brivofenItem("M5_BW_ER") > 0 Then

                Dim execStr As String = vbCrLf & "M5_BW_ER -> "
                s = execStr & getHeader(persArtKapitalErdSRBw, False, True, False)
                addPerson(dv, mds, zeile, mandantSRBW, persArtKapitalErdSRBw, s, "Kapitalzusage", brivofenItem("M5_BW_ER"), 0, brivofenItem("HV_M5"), brivofenItem("PA_ZUG_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", 6)

                s = execStr & getHeader(persArtKapitalErdHBBw, False, True, False)
                addPerson(dv, mds, zeile, mandantHBBW, persArtKapitalErdHBBw, s, "Kapitalzusage", brivofenItem("M5_BW_ER"), 0, brivofenItem("HV_M5"), brivofenItem("PA_ZUG_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", -1)

                If IsNumeric(brivofenItem("HB_ZIN_BILMOG_7")) Then
                    s = execStr & getHeader(HB_7_BW_3_KAPITAL_ERD, True, True, False)
                    addPerson(dv, mds, zeile, mandantHBBW7, HB_7_BW_3_KAPITAL_ERD, s, "Kapitalzusage", brivofenItem("M5_BW_ER"), 0, brivofenItem("HV_M5"), brivofenItem("PA_ZUG_3_KAPITAL"), brivofenItem("ZU_DAT_3_KAP"), "", -1)
                End If

            End If

            Return ""

        Catch ex As Exception
            schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try

    End Function

    ''' <summary>
    ''' Writes one tab-separated line per distinct ZusatzInfo1, holding the calculated values of
    ''' every view in the same column order as the header row. Rates and the month come from
    ''' PersErg, and the per-view values from getLine, which shares the module-level views loaded
    ''' here. Any exception shows a single message box and ends the export.
    ''' </summary>
    Friend Sub doEliQaExport()

        Dim dr As DataRow
        Dim dt As DataTable

        Dim zins As String
        Dim bilmon As String
        Dim bw7_ir As String
        Dim bw7_hr As String
        Dim i As Integer
        Try

            Dim fd As New OpenFileDialog
            fd.DefaultExt = ".txt"
            fd.Multiselect = False
            ' CheckFileExists is off so that a new name can be typed. An existing file is deleted
            ' first, so the writer's append flag still starts from an empty file.
            fd.CheckFileExists = False
            fd.Filter = "*.txt|*.txt"

            If fd.ShowDialog = DialogResult.Cancel Then Exit Sub
            If File.Exists(fd.FileName) Then Kill(fd.FileName)

            ' The first BIL_DAT column of every data line is filled with this system parameter,
            ' falling back to defStichtag.
            Dim stichtag As String = sysparFNC.getSysPar("Stichtag", CStr(defStichtag))

            ' Distinct contact ids; the loop below writes one output line per id, in sorted order.
            Dim mdsPersons As New clsMultiDS("Select ZusatzInfo1 From Person GROUP BY ZusatzInfo1 ORDER BY ZusatzInfo1", "person", hpr5Conn, False, Nothing, False)
            dt = mdsPersons.DataTable("Person")

            Dim mdsPers As New clsMultiDS("Select * From Person", "Person", hpr5Conn, False, Nothing, False)
            mdsPers.Add("Select * From PersErg", "PersErg", False, Nothing, False)
            mdsPers.Add("Select * From PersTW", "PersTW", False, Nothing, False)

            ' These module-level views are shared with getLine and getZins, so they must be set
            ' before either of them is called.
            dvTw = mdsPers.DataTable("PersTW").DefaultView
            dvPers = mdsPers.DataTable("Person").DefaultView
            dvPersErg = mdsPers.DataTable("PersErg").DefaultView

            Using sw As New IO.StreamWriter(fd.FileName, True, System.Text.Encoding.Default)

                Dim sb As New StringBuilder
                ' Header cells come from getHeader with the same flags that each data line passes
                ' to getLine, which keeps the columns aligned by position rather than by name.
                sb.Append("ID_INTERN_FIRMA_ZU" & vbTab & "ID_INTERN" & vbTab & "BIL_DAT" & vbTab & "ST_VORSORGE" & vbTab)
                sb.Append(getHeader(persArtEliQaMaSRBw, False, True, False))
                sb.Append(getHeader(persArtEliQaMaHBBw, False, True, False))
                sb.Append(getHeader(persArtEliQaAgSRTw, True, False, False))
                sb.Append(getHeader(persArtEliQaAgSRBw, False, True, False))
                sb.Append(getHeader(persArtEliQaAgHBTw, True, False, False))
                sb.Append(getHeader(persArtEliQaAgHBBw, False, True, False))
                sb.Append(getHeader(persArtRenteZugSRTw, True, False, False))
                sb.Append(getHeader(persArtRenteZugSRBw, False, True, True))
                sb.Append(getHeader(persArtRenteZugHBTw, True, False, False))
                sb.Append(getHeader(persArtRenteZugHBBw, False, True, True))
                sb.Append(getHeader(persArtRenteErdSRBw, False, True, True))
                sb.Append(getHeader(persArtRenteErdHBBw, False, True, True))
                sb.Append(getHeader(persArtKapitalLwSRTw, True, False, False))
                sb.Append(getHeader(persArtKapitalLwSRBw, False, True, False))
                sb.Append(getHeader(persArtKapitalLwHBTw, True, False, False))
                sb.Append(getHeader(persArtKapitalLwHBBw, False, True, False))
                sb.Append(getHeader(persArtKapitalErdSRBw, False, True, False))
                sb.Append(getHeader(persArtKapitalErdHBBw, False, True, False))
                ' These two headers stand over the single BU and HBL cells that each data line
                ' gets from getLine.
                sb.Append("BW_2_IR_AKTU" & vbTab)
                sb.Append("BW_2_HR_AKTU" & vbTab)
                ' Each data line fills these four columns with bilmon, the ErgStichtag value and
                ' the two rates, in that order. These are the same names that getDataBRIVOFEN,
                ' addPerson and closeBRIVOFEN read on import.
                sb.Append("BIL_MONAT_KONTAKT" & vbTab)
                sb.Append("BIL_DAT" & vbTab)
                sb.Append("HB_ZIN_BILMOG" & vbTab)
                sb.Append("HB_ZIN_BILMOG_7" & vbTab)
                sb.Append("HB_7_BW_11_ELIQA" & vbTab)
                sb.Append("HB_7_BW_12_ELIQA" & vbTab)
                sb.Append("HB_7_BW_2_RENTE_ERD" & vbTab)
                sb.Append("HB_7_BW_3_KAPITAL_ERD" & vbTab)
                sb.Append("IFRS_BW_11_ELIQA" & vbTab)
                sb.Append("IFRS_BW_12_ELIQA" & vbTab)
                sb.Append("IFRS_BW_2_RENTE" & vbTab)
                sb.Append("IFRS_BW_3_KAPITAL" & vbTab)
                ' The four IFRS_DZAUFW headers stand over the IFRS_CSC values of the data lines.
                sb.Append("IFRS_DZAUFW_11_ELIQA" & vbTab)
                sb.Append("IFRS_DZAUFW_12_ELIQA" & vbTab)
                sb.Append("IFRS_DZAUFW_2_RENTE" & vbTab)
                sb.Append("IFRS_DZAUFW_3_KAPITAL" & vbTab)
                ' WriteLine on a StringBuilder writes its text. Every line, header included, ends
                ' with a trailing tab.
                sw.WriteLine(sb)

                For Each dr In dt.Rows

                    sb = New StringBuilder
                    zins = ""
                    bilmon = ""
                    bw7_ir = ""
                    bw7_hr = ""
                    Dim zusatzInfo1 As String = dr("ZusatzInfo1") & ""
                    ' Empty ids are skipped. The BU and HBL rows are left out of the filter so
                    ' that their results do not feed the rate columns.
                    If zusatzInfo1 = "" Then Continue For
                    dvPers.RowFilter = "ZusatzInfo1='" & zusatzInfo1 & "' AND Persnr<>'" & zusatzInfo1 & " " & mandantBURentner & "' AND Persnr<>'" & zusatzInfo1 & " " & mandantHBLRentner & "'"
                    drPers = Nothing
                    ' Every matching person overwrites zins, and bilmon when the result is a
                    ' Teilwertverfahren one, so the last row in view order wins; a person with
                    ' zero or several PersErg rows is ignored. After the loop drPers holds the
                    ' last matching row. It stays Nothing if only BU or HBL rows exist, which
                    ' makes the next Append throw and ends the export.
                    For i = 0 To dvPers.Count - 1
                        drPers = dvPers(i).Row
                        dvPersErg.RowFilter = "persid=" & drPers("id")
                        If dvPersErg.Count = 1 Then
                            zins = dvPersErg(0)("ErgStichtag")
                            If dvPersErg(0)("berechnungsvariante") = "Teilwertverfahren" AndAlso dvPersErg(0)("ergBilanzMonat") & "" <> "" Then
                                bilmon = dvPersErg(0)("ergBilanzMonat")
                            End If
                            If Not dvPersErg(0)("ergIsESTG") Then
                                ' A Persnr ending in "7" sends the rate to the HB_ZIN_BILMOG_7
                                ' column; otherwise it goes to HB_ZIN_BILMOG.
                                If Not drPers("persnr").ToString.EndsWith("7") Then
                                    bw7_ir = dvPersErg(0)("ergZinsvorsorge")
                                Else
                                    bw7_hr = dvPersErg(0)("ergZinsvorsorge")
                                End If
                            End If

                        End If

                    Next

                    ' These two Appends must come before the first getLine call, because getLine
                    ' reassigns the shared drPers field.
                    sb.Append(drPers("ZusatzInfo2")).Append(vbTab)
                    sb.Append(zusatzInfo1).Append(vbTab)
                    sb.Append(stichtag).Append(vbTab)
                    sb.Append(drPers("Personengruppe")).Append(vbTab)
                    ' Each getLine call appends the cells for one view, writing "0" for every
                    ' requested cell when that view has no Person row.
                    sb.Append(getLine(zusatzInfo1, persArtEliQaMaSRBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, persArtEliQaMaHBBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, persArtEliQaAgSRTw, True, False, False))
                    sb.Append(getLine(zusatzInfo1, persArtEliQaAgSRBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, persArtEliQaAgHBTw, True, False, False))
                    sb.Append(getLine(zusatzInfo1, persArtEliQaAgHBBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, persArtRenteZugSRTw, True, False, False))
                    sb.Append(getLine(zusatzInfo1, persArtRenteZugSRBw, False, True, True))
                    sb.Append(getLine(zusatzInfo1, persArtRenteZugHBTw, True, False, False))
                    sb.Append(getLine(zusatzInfo1, persArtRenteZugHBBw, False, True, True))
                    sb.Append(getLine(zusatzInfo1, persArtRenteErdSRBw, False, True, True))
                    sb.Append(getLine(zusatzInfo1, persArtRenteErdHBBw, False, True, True))
                    sb.Append(getLine(zusatzInfo1, persArtKapitalLwSRTw, True, False, False))
                    sb.Append(getLine(zusatzInfo1, persArtKapitalLwSRBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, persArtKapitalLwHBTw, True, False, False))
                    sb.Append(getLine(zusatzInfo1, persArtKapitalLwHBBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, persArtKapitalErdSRBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, persArtKapitalErdHBBw, False, True, False))
                    sb.Append(getLine(zusatzInfo1, mandantBURentner, False, True, False))
                    sb.Append(getLine(zusatzInfo1, mandantHBLRentner, False, True, False))
                    sb.Append(bilmon & vbTab & zins & vbTab & bw7_ir & vbTab)
                    sb.Append(bw7_hr & vbTab)
                    sb.Append(getLine(zusatzInfo1, HB_7_BW_11_ELIQA, False, True, False))
                    sb.Append(getLine(zusatzInfo1, HB_7_BW_12_ELIQA, False, True, False))
                    sb.Append(getLine(zusatzInfo1, HB_7_BW_2_RENTE_ERD, False, True, False))
                    sb.Append(getLine(zusatzInfo1, HB_7_BW_3_KAPITAL_ERD, False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_BW_11_ELIQA", False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_BW_12_ELIQA", False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_BW_2_RENTE", False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_BW_3_KAPITAL", False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_CSC_BW_11_ELIQA", False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_CSC_BW_12_ELIQA", False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_CSC_BW_2_RENTE", False, True, False))
                    sb.Append(getLine(zusatzInfo1, "IFRS_CSC_BW_3_KAPITAL", False, True, False))

                    sw.WriteLine(sb)
                Next
                sw.Flush()
                sw.Close()
            End Using
            MsgBox("Export beendet", MsgBoxStyle.Information, "HPR Pensionsrückstellung")

        Catch ex As Exception
            MsgBox("Mindestens ein Fall wurde nicht berechnet" & vbCrLf & ex.Message, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
        End Try

    End Sub

    ''' <summary>
    ''' Shared lookup state. doEliQaExport sets the three views once per export, while getLine and
    ''' getZins rewrite their RowFilter and the row fields on every call, overwriting whatever the
    ''' caller left there.
    ''' </summary>
    Private dvPers As DataView
    Private dvPersErg As DataView
    Private dvTw As DataView
    Private drPers As DataRow
    Private drPersErg As DataRow
    Private drTw As DataRow

    ''' <summary>
    ''' Returns the ErgZinsVorsorge of the view whose Persnr is ID_INTERN plus the label, as one
    ''' tab-terminated cell; with no such Person it returns "0" and a tab. A Person without a
    ''' PersErg row makes dvPersErg(0) throw.
    ''' </summary>
    Private Function getZins(ID_INTERN As String, zusatzInfo1 As String) As String

        Dim sb As New StringBuilder
        dvPers.RowFilter = "Persnr='" & ID_INTERN & " " & zusatzInfo1 & "'"
        Dim persid As Integer
        If dvPers.Count = 0 Then
            sb.Append("0" & vbTab)
        Else
            drPers = dvPers(0).Row

            persid = CInt(drPers("id"))
            dvPersErg.RowFilter = "Persid=" & persid
            drPersErg = dvPersErg(0).Row
            sb.Append(CSng("0" & drPersErg("ErgZinsVorsorge")) & vbTab)
        End If
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Builds up to three tab-terminated cells for one view, one per True flag, in the order Tw,
    ''' Bw, Bw65. The view is found by Persnr equal to ID_INTERN, a space and the label. Without a
    ''' match, each requested cell is "0", so the column count stays the same. Only the first
    ''' matching Person and PersErg rows are used, and a missing PersErg or PersTW row throws to
    ''' doEliQaExport.
    ''' </summary>
    Private Function getLine(ID_INTERN As String, zusatzInfo1 As String, Tw As Boolean, Bw As Boolean, Bw65 As Boolean) As String

        Dim sb As New StringBuilder
        dvPers.RowFilter = "Persnr='" & ID_INTERN & " " & zusatzInfo1 & "'"
        Dim persid As Integer
        If dvPers.Count = 0 Then
            If Tw Then sb.Append("0" & vbTab)
            If Bw Then sb.Append("0" & vbTab)
            If Bw65 Then sb.Append("0" & vbTab)

        Else
            drPers = dvPers(0).Row
            persid = CInt(drPers("id"))

            dvPersErg.RowFilter = "Persid=" & persid
            drPersErg = dvPersErg(0).Row

            ' The Tw cell gets a literal "0" in front of the runden result, e.g. 1234 is written
            ' as "01234". For the Bw cell the "0" goes in front of the source value instead, so an
            ' empty ErgBarwertVorsorge reads as 0.
            If Tw Then sb.Append("0" & runden(CSng(drPersErg("ErgTeilwertVorsorge")), 0) & vbTab)
            If Bw Then sb.Append(runden(CSng("0" & drPersErg("ErgBarwertVorsorge")), 0) & vbTab)

            ' Bw65 looks up the PersTW row whose AlterAmST equals the person's ErgRenteAb, e.g.
            ' 65, and writes its bwg. The filter is cleared afterwards.
            If Bw65 Then
                Dim renteAb As Integer = CInt(drPersErg("ErgRenteAb"))
                dvTw.RowFilter = "AlterAmST=" & renteAb & " AND Persid=" & persid
                drTw = dvTw(0).Row
                sb.Append(runden(CSng("0" & drTw("bwg")), 0) & vbTab)
                dvTw.RowFilter = ""

            End If
        End If
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Maps a view label to its column names, one per True flag in the order tw, bw, bw65.
    ''' putDataBRIVOFEN uses the same text for Bemerkungen, so changing a name here changes both the
    ''' export header and new remarks.
    ''' </summary>
    Private Function getHeader(logik As String, tw As Boolean, bw As Boolean, bw65 As Boolean) As String
        Dim sb As New StringBuilder
        Select Case logik
            Case IFRS
                If tw Then sb.Append("IFRS 1" & vbTab)
                If bw Then sb.Append("IFRS 2" & vbTab)
                If bw65 Then sb.Append("IFRS 3" & vbTab)

            Case persArtEliQaMaSRBw
                If tw Then sb.Append("twEliQa SR SUM Ma Bw" & vbTab)
                If bw Then sb.Append("SB_BW_11_ELIQA_MA_AKTU" & vbTab)
                If bw65 Then sb.Append("bwpaEliQa SR SUM Ma Bw" & vbTab)

            Case persArtEliQaMaHBBw
                If tw Then sb.Append("twEliQa HB SUM Ma Bw" & vbTab)
                If bw Then sb.Append("HB_BW_11_ELIQA" & vbTab)
                If bw65 Then sb.Append("bwpaEliQa HB SUM Ma Bw" & vbTab)

            Case persArtEliQaAgSRTw
                If tw Then sb.Append("SB_TW_12_ELIQA_AG" & vbTab)
                If bw Then sb.Append("bwEliQa SR SUM Ag Tw" & vbTab)
                If bw65 Then sb.Append("bwpaEliQa SR SUM Ag Tw" & vbTab)

            Case persArtEliQaAgSRBw
                If tw Then sb.Append("twEliQa SR SUM Ag Bw" & vbTab)
                If bw Then sb.Append("SB_BW_12_ELIQA_AG_AKTU" & vbTab)
                If bw65 Then sb.Append("bwpaEliQa SR SUM Ag Bw" & vbTab)

            Case persArtEliQaAgHBTw
                If tw Then sb.Append("HB_TW1_ELIQA_AG" & vbTab)
                If bw Then sb.Append("twEliQa HB SUM Ag Tw" & vbTab)
                If bw65 Then sb.Append("bwpaEliQa HB SUM Ag Tw" & vbTab)

            Case persArtEliQaAgHBBw
                If tw Then sb.Append("twEliQa HB SUM Ag Bw" & vbTab)
                If bw Then sb.Append("HB_BW_12_ELIQA" & vbTab)
                If bw65 Then sb.Append("bwpaEliQa HB SUM Ag Bw" & vbTab)

            Case persArtRenteZugSRTw
                If tw Then sb.Append("SB_TW_2_RENTE" & vbTab)
                If bw Then sb.Append("bwRente SR Zugesagt Tw" & vbTab)
                If bw65 Then sb.Append("bwpaRente SR Zugesagt Tw" & vbTab)

            Case persArtRenteZugSRBw
                If tw Then sb.Append("twRente SR Zugesagt Bw" & vbTab)
                If bw Then sb.Append("SB_BW_2_RENTE_AKTU" & vbTab)
                If bw65 Then sb.Append("BW_2_RENTE_PA" & vbTab)

            Case persArtRenteZugHBTw
                If tw Then sb.Append("HB_TW2_RENTE" & vbTab)
                If bw Then sb.Append("bwRente HB Zugesagt Tw" & vbTab)
                If bw65 Then sb.Append("bwpaRente HB Zugesagt Tw" & vbTab)

            Case persArtRenteZugHBBw
                If tw Then sb.Append("twRente HB Zugesagt Bw" & vbTab)
                If bw Then sb.Append("HB_BW_2_RENTE" & vbTab)
                If bw65 Then sb.Append("HB_BW_2_RENTE_PA" & vbTab)

            Case persArtRenteErdSRBw
                If tw Then sb.Append("bwRente SR Erdient Bw" & vbTab)
                If bw Then sb.Append("BW_2_RENTE_ERD" & vbTab)
                If bw65 Then sb.Append("BW_2_RENTE_ERD_PA" & vbTab)

            Case persArtRenteErdHBBw
                If tw Then sb.Append("twRente HB Erdient Bw" & vbTab)
                If bw Then sb.Append("HB_BW_2_RENTE_ERD" & vbTab)
                If bw65 Then sb.Append("HB_BW_2_RENTE_ERD_PA" & vbTab)

            Case persArtKapitalLwSRTw
                If tw Then sb.Append("SB_TW_3_KAP" & vbTab)
                If bw Then sb.Append("bwpaKapital SR M5 Lw Tw" & vbTab)
                If bw65 Then sb.Append("bwpaKapital SR M5 Lw Tw" & vbTab)

            Case persArtKapitalLwSRBw
                If tw Then sb.Append("twKapital SR M5 Lw Bw" & vbTab)
                If bw Then sb.Append("SB_BW_3_KAPITAL_AKTU" & vbTab)
                If bw65 Then sb.Append("bwpaKapital SR M5 Lw Bw" & vbTab)

            Case persArtKapitalLwHBTw
                If tw Then sb.Append("HB_TW3_KAP" & vbTab)
                If bw Then sb.Append("bwKapital HB M5 Lw Tw" & vbTab)
                If bw65 Then sb.Append("bwpaKapital HB M5 Lw Tw" & vbTab)

            Case persArtKapitalLwHBBw
                If tw Then sb.Append("twKapital HB M5 Lw Bw" & vbTab)
                If bw Then sb.Append("HB_BW_3_KAPITAL_AKTU" & vbTab)
                If bw65 Then sb.Append("bwpaKapital HB M5 Lw Bw" & vbTab)

            Case persArtKapitalErdSRBw
                If tw Then sb.Append("twKapital SR M5 BW ERD" & vbTab)
                If bw Then sb.Append("BW_3_KAPITAL_ERD" & vbTab)
                If bw65 Then sb.Append("bwpaKapital SR M5 BW ERD" & vbTab)

            Case persArtKapitalErdHBBw
                If tw Then sb.Append("twKapital HB M5 BW ERD" & vbTab)
                If bw Then sb.Append("HB_BW_3_KAPITAL_ERD" & vbTab)
                If bw65 Then sb.Append("bwpaKapital HB M5 BW ERD" & vbTab)

            ' The four HB 7 labels always give a single column named after the label itself,
            ' whatever the flags.
            Case HB_7_BW_2_RENTE_ERD, HB_7_BW_12_ELIQA, HB_7_BW_11_ELIQA, HB_7_BW_3_KAPITAL_ERD
                sb.Append(logik & vbTab)

            Case Else
                ' Any other label reaches Stop, which breaks into the debugger, and adds no
                ' column.
                Stop
        End Select
        Return sb.ToString

    End Function

End Module
