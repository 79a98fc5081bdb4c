' Fills the person record screen of FrmBestandNewLook for one person id, and starts an in-memory
' new person when no row exists for that id. fillPnlPerson loads the Person row and its child
' tables into one clsMultiDS (mdsPersonen), works out the client id (MID), adds that client's
' Mandant row, and then copies each column into the form's controls, writing defaults back into
' the row where a value is missing. A value shown in parentheses comes from client settings or a
' program default, not from the person. Along the way it sets shared state in vmb and in
' form-level buffers, such as the pension-type flags, retirement age, sex code and glob_z.
' setBewertungsverfahren is paired with resetBewertungsverfahren, and Finally blocks close the
' connection and end the wait screen.
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DynamicDotNetTWAIN
Imports DynamicDotNetTWAIN.DotNetTwainTypeLibrary
Imports System.Drawing.Printing
Imports CrystalDecisions.ReportSource
Imports HPR6.mdlRechenprogramm

Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads person id, or a new person for an unknown id or -1, into the record form and derives
    ''' the retirement age. Returns False when a new person has no selected client or the person
    ''' data cannot be loaded; every other exception is caught, so otherwise True.
    ''' </summary>
    Private Function fillPnlPerson(ByVal id As Long) As Boolean
        ' Client id of the person. It comes from the Person row for an existing person, or from
        ' the first selected entry in lstMandanten for a new one.
        Dim mid As Long
        Static bl As cache = Nothing
        ' Static locals keep their value between calls on the same form instance. bz lets
        ' setMaxLengthPerson run only on the first load.
        Static bz As Boolean = True
        Static mVersArt As String
        Static mPersGruppe As String
        Dim basisCache As New cache
        Dim zinsCol As Collection
        Dim oRow As DataRow = Nothing
        Dim pRow As DataRow
        Static inCalc As Boolean = False

        Try

            ' These three calls set the on-screen calculation flag, clear the message area and
            ' show the wait screen. The outer Finally calls ScreenWait(False) on every path
            ' through this Try.
            vmb.berechenePersonOnScreen = True
            show_msg("", , True)
            ScreenWait()
            Try
                ' The calculation reference date comes from the "Stichtag" setting, with
                ' PrConst.defStichtag as the fallback. Later steps read this date, for example the
                ' derived ages of orphans and widow(er)s and the 2018 transition date.
                vmb.rgBerechnungsStichTag = CDate((getRGa("Stichtag", PrConst.defStichtag)))
                Try
                    ' The whole person tab is enabled only when handle_sperre returns True for
                    ' this id.
                    tabPersonenDaten.Enabled = handle_sperre(-1, id)
                    ' The id is a Long, so the text added to the SQL is only its digits. Every
                    ' child query uses the same id, and some are sorted by year or reference date
                    ' so the grids can be filled in that order.
                    Dim sqlStr As String = "select * from Person where id = " & id
                    Try
                        mdsPersonen = New clsMultiDS(sqlStr, "Person", hpr5Conn)
                        mdsPersonen.Add("Select * from PersDyn where PersId=" & id, "PersDyn")
                        mdsPersonen.Add("Select * from PersVek where PersId=" & id & " order by VektorArt,Jahr", "PersVek")
                        mdsPersonen.Add("Select * from PersTZ where PersId=" & id & " order by Jahr", "PersTZ")
                        mdsPersonen.Add("Select * from PersTW where PersId=" & id & " order by Stichtag", "PersTW")
                        mdsPersonen.Add("Select * from PersErg where PersId=" & id, "PersErg")
                        mdsPersonen.Add("Select * from PersErg2 where PersId=" & id, "PersErg2")
                        mdsPersonen.Add("Select * from PersJub where Persid = " & id & " order by jahr", "PersJub")
                        mdsPersonen.Add("Select * from PersErgZinsen where Persid = " & id & " order by jahr", "PersErgZinsen")
                        Try
                            ' PersAnrGRV is loaded only for EVTAVIK. A failure leaves the table out.
                            If EVTAVIKVersion Then
                                mdsPersonen.Add("Select * from PersAnrGRV where Persid = " & id, "PersAnrGRV")
                            End If
                        Catch ex As Exception

                        End Try


                        ' If no Person row exists, any positive id is turned into -1. The code
                        ' below then treats it as a new person and gives it a fresh id.
                        If mdsPersonen.DataTable("Person").Rows.Count = 0 Then
                            If id > -1 Then
                                id = -1
                            End If
                        End If
                        ' doNothing is set before any control is touched. It goes back to False
                        ' only in the catch below or after all controls are filled, and it stays
                        ' True when the function exits early for a missing client.
                        doNothing = True
                        If id > -1 Then
                            mid = mdsPersonen.DataTable("Person").Rows(0).Item("MID")
                        Else
                            ' A new person needs a client. With nothing selected, the function
                            ' exits with the default False, and the Finally blocks still close the
                            ' connection and end the wait screen.
                            If lstMandanten.SelectedItems.Count = 0 Then
                                MsgBox("Bitte markieren Sie zuerst den Mandant unter dem die Person erstellt werden soll.", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                                Exit Function
                            End If
                            mid = CLng(lstMandanten.SelectedItems(0).Tag)
                        End If
                        ' Runs once MID is known and before the client settings are read. The
                        ' matching resetBewertungsverfahren calls are in the Finally below and at
                        ' the end of the function.
                        setBewertungsverfahren(mid, basisCache)

                        vmb.rgRenteAb = getSettetRG("RenteAb", 65)
                        ' The Mandant query can be added only now, because it needs mid. The
                        ' columns it loads feed the fallbacks further down, such as AnzZahlungen,
                        ' HrWert, AnrSVProzent and WaisenEndAlter.
                        mdsPersonen.Add("Select id,BilMon,RenteAb,Bundesland,WaisenEndAlter,ZinsGrundLage,RechnungsZins,AnrSVProzent,AnzZahlungen,HrWert,RechnungsZinsATZ,RechnungsZinsBH,finBeg,bewertungsverfahren,mandantname from Mandant where Id=" & mid, "Mandant")

                        If id = -1 Then
                            isPersonNew = True
                            ' A new person gets the next value from the Person sequence. That id
                            ' is shown, and below it is also written into the new row and the new
                            ' PersDyn row.
                            id = mdsPersonen.GetNextSequence("Person")
                            Me.txtPersonId.Text = id
                            Me.txtPersonMID.Text = mid
                            ' For the ATZ-only or anniversary-only variants, a new person starts
                            ' as Dynamik and Aktive(r).
                            If glob_NurAtz Or glob_NurJubi Then
                                Me.cmbVersorgungsart.Text = "Dynamik"
                                Me.cmbPersonenGruppe.Text = "Aktive(r)"
                            End If
                            If Trim(mVersArt) <> "" Then
                                Me.cmbVersorgungsart.Text = mVersArt
                                If Trim(mPersGruppe) <> "" Then
                                    Me.cmbPersonenGruppe.Text = mPersGruppe
                                End If
                            End If
                            clearBeamtenVektorOnScreen(Me.grdBeamtenVektor)
                        Else
                            isPersonNew = False
                            Me.txtPersonId.Text = id
                        End If
                    Catch exP As Exception
                        show_msg("Fehler beim Laden der Person: " & exP.Message, , True)
                        doNothing = False
                        Return False
                    Finally
                        ' The database connection is closed right after loading, whether loading
                        ' worked or not. Everything after this works on the in-memory tables.
                        If Not hpr5Conn.isClosed Then
                            hpr5Conn.CloseConn()
                        End If

                    End Try


                    ' The code below always needs a Person row and a PersDyn row. When none was
                    ' loaded, an empty row holding only the id is added to the in-memory table, so
                    ' all columns read as DBNull.
                    If mdsPersonen.DataTable("Person").Rows.Count = 1 Then
                        oRow = mdsPersonen.DataTable("Person").Rows(0)

                    Else
                        oRow = mdsPersonen.DataTable("Person").NewRow()
                        oRow("id") = id
                        mdsPersonen.DataTable("Person").Rows.Add(oRow)
                    End If
                    If mdsPersonen.DataTable("PersDyn").Rows.Count = 1 Then
                        pRow = mdsPersonen.DataTable("PersDyn").Rows(0)
                    Else
                        pRow = mdsPersonen.DataTable("PersDyn").NewRow
                        pRow("PersId") = id
                        mdsPersonen.DataTable("PersDyn").Rows.Add(pRow)
                    End If
                    ' The MID box is overwritten from the row only when the row holds a MID. For a
                    ' new row the value set above stays.
                    If (CStr(oRow("MID") & "").ToString.Length > 0) Then
                        Me.txtPersonMID.Text = CStr(oRow("MID") & "")
                    End If
                    If bz Then
                        setMaxLengthPerson(mdsPersonen.DataTable("Person"), mdsPersonen.DataTable("PersDyn"))
                        bz = False
                    End If

                    txtRechnerisch.Text = ""

                    ansichtNicht = True
                    ' Everything up to the closing End If runs only when exactly one client row
                    ' was loaded. Otherwise the controls keep what they showed before, and only
                    ' the change date, grids and the steps after them are refreshed.
                    If mdsPersonen.DataTable("Mandant").Rows.Count = 1 Then
                        Dim oMand As DataRow
                        oMand = mdsPersonen.DataTable("Mandant").Rows(0)

                        ' Without a valid birth date, the current date is used as the buffered
                        ' birth date.
                        If IsDate(oRow("GebDat") & "") Then
                            buf_gebdat = CDate(oRow("GebDat"))
                        Else
                            buf_gebdat = CDate(Now())
                        End If

                        If glob_beamt Then
                            getBundesland(mdsPersonen, vmb.rgBerechnungsStichTag)
                            checkBesoldung()
                        End If

                        ' A stored "Gehaltsabhängig" is shown as Dynamik. With no stored pension
                        ' type, the type already in the combo is used. If the combo is empty,
                        ' Beamtenversorgung is chosen when the list offers it, else Dynamik, and
                        ' the choice is written back to the row.
                        If (oRow("Versorgungsart") & "") <> "" Then
                            If oRow("Versorgungsart") = "Gehaltsabhängig" Then
                                Me.cmbVersorgungsart.Text = "Dynamik"
                            Else
                                Me.cmbVersorgungsart.Text = oRow("Versorgungsart")
                            End If
                        Else
                            bl = Nothing
                            txtPersonNummer.Focus()
                            If Me.cmbVersorgungsart.Text = "" Then
                                If cmbVersorgungsart.Items.Contains("Beamtenversorgung") Then
                                    Me.cmbVersorgungsart.Text = "Beamtenversorgung"
                                Else
                                    Me.cmbVersorgungsart.Text = "Dynamik"
                                End If
                            End If
                            oRow("Versorgungsart") = Me.cmbVersorgungsart.Text
                        End If

                        ' All three type flags are cleared first, so at most one is True. Any
                        ' other type text, for example an empty one, leaves all three False.
                        buf_sd_versregel = Me.cmbVersorgungsart.Text
                        vmb.isDynamik = False
                        vmb.isKapital = False
                        vmb.isBeamtenVersorgung = False

                        Select Case buf_sd_versregel
                            Case "Beamtenversorgung"
                                vmb.isBeamtenVersorgung = True
                            Case "Dynamik"
                                vmb.isDynamik = True
                            Case "Kapitalzusage"
                                vmb.isKapital = True
                        End Select

                        ' With no stored person group, the current combo text is kept; if that is
                        ' empty, the first list entry is used. The result is written back to the
                        ' row.
                        If (oRow("Personengruppe") & "") <> "" Then
                            Me.cmbPersonenGruppe.Text = oRow("Personengruppe")
                        Else
                            If Me.cmbPersonenGruppe.Text = "" Then
                                Me.cmbPersonenGruppe.SelectedIndex = 0
                            End If
                            oRow("Personengruppe") = Me.cmbPersonenGruppe.Text
                        End If
                        buf_sd_dv = Me.cmbPersonenGruppe.Text
                        ansichtNicht = False

                        Call buildPersonenDatenAnsicht()

                        Me.txtPersonNummer.Text = oRow("PersNr") & ""
                        Me.txtPersonName.Text = oRow("Name") & ""
                        Me.txtGebDat.Text = oRow("GebDat") & ""

                        ' CBool fails on DBNull. The catch further out then shows the message and
                        ' skips the rest of this block.
                        Me.chkGGF.Checked = CBool(oRow("GGF"))

                        If (oRow("Geschlecht") & "") = "" Then
                            Me.cmbGeschlecht.Text = ""
                        Else
                            ' A numeric sex code is stored 1-based. For example, a stored 2
                            ' selects list index 1; text values are set as shown.
                            If IsNumeric(oRow("Geschlecht") & "") Then
                                Me.cmbGeschlecht.SelectedIndex = oRow("Geschlecht") - 1
                            Else
                                Me.cmbGeschlecht.Text = oRow("Geschlecht")
                            End If
                        End If

                        ' Only "weiblich" gives code 1. Any other text, including an empty one,
                        ' gives 0.
                        Select Case cmbGeschlecht.Text
                            Case "weiblich"
                                vmb.buf_geschlecht = 1
                            Case Else
                                vmb.buf_geschlecht = 0
                        End Select

                        Me.txtGebDatPartner.Text = oRow("GebDatPartner") & ""

                        ' Persontab oberer Teil Ende

                        ' persondaten unterer Teil
                        Me.txtPersonZusatzInfo1.Text = oRow("ZusatzInfo1") & ""
                        Me.txtPersonZusatzInfo2.Text = oRow("ZusatzInfo2") & ""

                        isFWB = False
                        ' For a new person the retirement age is not worked out, and both age
                        ' boxes are cleared in the Else branch further below.
                        If Not isPersonNew Then
                            If vmb.isBeamtenVersorgung Then
                                If (oRow("Zulage") & "") = "" Then
                                    Me.cmbZulage.SelectedIndex = 0
                                Else
                                    If IsNumeric(oRow("Zulage") & "") Then
                                        Me.cmbZulage.SelectedIndex = oRow("Zulage")
                                    Else
                                        Me.cmbZulage.Text = oRow("Zulage")
                                    End If
                                End If

                                vmb.buf_zulage = Me.cmbZulage.Text

                                ' The firefighter flag is set only for these two allowance texts
                                ' under Beamtenversorgung. It is False for all other cases.
                                If vmb.buf_zulage = "Feuerwehrzulage" Or vmb.buf_zulage = "Feuerwehrbeamter ohne Feuerwehrzulage" Then
                                    isFWB = True
                                Else
                                    isFWB = False
                                End If

                                ' The row value is compared as text, so only the exact string
                                ' "True" turns the buffered reduction flag on.
                                Select Case oRow("KuerzErrechnen") & ""
                                    Case "True"
                                        buf_kuerzErrechnen = True
                                    Case Else
                                        buf_kuerzErrechnen = False
                                End Select
                            Else
                                isFWB = False
                                buf_kuerzErrechnen = False
                                buf_zulage = ""
                            End If
                            ' A positive stored retirement age is used as it is and shown without
                            ' parentheses. Otherwise the age is worked out from the person group
                            ' below, and parentheses mark a derived value.
                            If IsNumeric(oRow("RenteAb") & "") & "" AndAlso (oRow("RenteAb") & "") > 0 Then
                                buf_Altersrente_ab = oRow("RenteAb")
                                Me.txtRenteAb.Text = buf_Altersrente_ab
                                Me.txtBezRenteAb.Text = buf_Altersrente_ab
                            Else
                                ' The cases cover active and former active persons, orphans and
                                ' widow(er)s, invalids and lifelong orphans, and all other groups.
                                ' Each case sets buf_Altersrente_ab in its own way.
                                Select Case "" & oRow("personengruppe").ToString
                                    Case "Aktive(r)", "Beamte auf Zeit", "ehem. Aktive(r)"
                                        ' "0" & value turns an empty value into "0". For example,
                                        ' DBNull gives "0", which equals 0, so the age is derived.
                                        ' A stored 63 gives "063", which is 63, so the stored
                                        ' value is used.
                                        If IsNumeric("0" & oRow("RenteAb")) Then
                                            If "0" & oRow("RenteAb") = 0 Then
                                                ' fn_buf_ktab is called before buf_ktab is passed to
                                                ' getRenteAbmitAnhebung. The filter persid>-0
                                                ' selects the PersTZ rows whose persid is greater
                                                ' than zero.
                                                fn_buf_ktab(oRow("Versorgungsart") & "", oRow, mdsPersonen.DataTable("PersTZ").Select("persid>-0"), Me.txtGebDat.Text)

                                                buf_Altersrente_ab = getRenteAbmitAnhebung(oRow("RenteAb") & "", oRow("MID") & "", oRow("gebdat") & "", oRow("Personengruppe") & "", oRow("zulage") & "", oRow("DatumErstZugang") & "", oRow("laufbahn") & "", buf_ktab, oRow("KuerzErrechnen"), basisCache, vmb.isBeamtenVersorgung)

                                                Me.txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                                Me.txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                            Else
                                                If IsNumeric(oRow("RenteAb")) = False Then
                                                    buf_Altersrente_ab = getRenteAbmitAnhebung(oRow("RenteAb") & "", oRow("MID") & "", oRow("gebdat") & "", oRow("Personengruppe") & "", oRow("zulage") & "", oRow("DatumErstZugang") & "", oRow("laufbahn") & "", buf_ktab, oRow("KuerzErrechnen"), basisCache, vmb.isBeamtenVersorgung)
                                                Else
                                                    buf_Altersrente_ab = oRow("RenteAb")
                                                End If

                                                Me.txtRenteAb.Text = oRow("RenteAb") & ""
                                                Me.txtBezRenteAb.Text = oRow("RenteAb") & ""
                                            End If
                                        Else
                                            buf_Altersrente_ab = getRenteAbmitAnhebung(oRow("RenteAb") & "", oRow("MID") & "", oRow("gebdat") & "", oRow("Personengruppe") & "", oRow("zulage") & "", oRow("DatumErstZugang") & "", oRow("laufbahn") & "", buf_ktab, oRow("KuerzErrechnen"), basisCache, vmb.isBeamtenVersorgung)

                                            Me.txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                            Me.txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                        End If

                                        ' Whatever the inner branches wrote, these two lines leave
                                        ' both boxes showing the age in parentheses for these
                                        ' groups.
                                        Me.txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                        Me.txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                    Case "Waise", "Witwe(r)"
                                        ' For orphans and widow(er)s the age is the reference year
                                        ' minus the birth year minus 2. For example, reference
                                        ' year 2024 and birth year 2010 give 2024 − 2010 − 2 = 12.
                                        buf_Altersrente_ab = CInt(vmb.rgBerechnungsStichTag.Year) - vmb.buf_gebdat.Year - 2
                                    Case "Invalide", "Waise (lebensl. Zahlung)"
                                        ' "0" & value is compared with 0 as a number. For example,
                                        ' "065" gives 65 > 0, so the stored age is used; an empty
                                        ' value gives "0" and leads to derivation.
                                        If ("0" & oRow("RenteAb")) > 0 Then
                                            buf_Altersrente_ab = oRow("RenteAb")
                                        Else
                                            fn_buf_ktab(oRow("Versorgungsart") & "", oRow, mdsPersonen.DataTable("PersTZ").Select("persid>-0"), Me.txtGebDat.Text)

                                            If vmb.isBeamtenVersorgung Then
                                                buf_Altersrente_ab = getRenteAbmitAnhebung("", oRow("MID") & "", oRow("gebdat") & "", oRow("personengruppe") & "", "", "", "", buf_ktab, False, basisCache, vmb.isBeamtenVersorgung)
                                            Else
                                                buf_Altersrente_ab = getRenteAbmitAnhebung("", oRow("MID") & "", oRow("gebdat") & "", oRow("personengruppe") & "", "", "", "", buf_ktab, False, basisCache, vmb.isBeamtenVersorgung)
                                            End If
                                        End If
                                        Me.txtRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                        Me.txtBezRenteAb.Text = "(" & buf_Altersrente_ab & ")"
                                    Case Else

                                        ' For the remaining groups, a value that is not numeric or
                                        ' not positive falls back to the same year-difference
                                        ' formula as for orphans. Both boxes are left blank for
                                        ' these groups.
                                        If Not IsNumeric(oRow("RenteAb") & "") Then
                                            buf_Altersrente_ab = CInt(vmb.rgBerechnungsStichTag.Year) - vmb.buf_gebdat.Year - 2
                                        Else
                                            If CStr("0" & oRow("RenteAb")) > 0 Then
                                                buf_Altersrente_ab = oRow("RenteAb")
                                            Else
                                                buf_Altersrente_ab = CInt(vmb.rgBerechnungsStichTag.Year) - vmb.buf_gebdat.Year - 2
                                            End If
                                        End If
                                        Me.txtRenteAb.Text = ""
                                        Me.txtBezRenteAb.Text = ""

                                End Select

                            End If

                            ' An age above 115 is rejected with a message and glob_z set to 0.
                            ' Otherwise glob_z takes the age, including zero or negative results
                            ' of the year-difference formula.
                            If buf_Altersrente_ab > 115 Then
                                MsgBox("Renteneintrittsalter falsch", MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                                glob_z = 0

                            Else
                                glob_z = buf_Altersrente_ab
                            End If

                        Else
                            txtRenteAb.Text = ""
                            txtBezRenteAb.Text = ""
                        End If

                        ' Persontab persondaten echer Teil Ende
                        Me.lblStatus.Text = oRow("Status") & ""
                        Me.lblFehlertext.Text = CStr(oRow("Fehlertext") & "").Replace(vbCrLf, " ")

                        Me.lblErgebnisDatum.Text = oRow("Datum") & ""

                        ' Versteckt DatumErstVersorgung, DatumZusage, Geändert, Frühester RenteAb

                        Me.txtDatumZusage.Text = oRow("DatumZusage") & ""
                        Me.txtDatumErstZugang.Text = oRow("DatumErstZugang") & ""

                        If glob_Jubilaeum Then
                            Try
                                fillPnlJub(mdsPersonen.DataTable("PersJub"), basisCache)
                            Catch ex As Exception

                            End Try

                        End If
                        ' Persondaten rechter Teil
                        If glob_NurAtz Then

                            Dim ecd As Date
                            ' The ATZ retirement date comes from the stored ATZRentenEintritt
                            ' column when it is set. Otherwise it is worked out from age and birth
                            ' date when both are usable, else it stays Nothing.
                            If Not IsDBNull(oRow("ATZRentenEintritt")) Then
                                ecd = oRow("ATZRentenEintritt")
                            ElseIf txtGebDat.Text <> "" AndAlso buf_Altersrente_ab > 0 Then
                                ecd = getRentenEintrittsDatum(buf_Altersrente_ab, txtGebDat.Text)
                            Else
                                ecd = Nothing
                            End If

                            ' The ATZ form is initialised and loaded only when an instance exists.
                            If Not lofFrmATZ Is Nothing Then

                                lofFrmATZ.init(oRow, ecd, mid, basisCache)
                                lofFrmATZ.atzLoad(Nothing, basisCache)
                            End If

                        Else
                            Me.txtBeteiligungsfaktor.Text = oRow("Beteiligung") & ""
                            Me.txtDatumAnrBeg.Text = oRow("DatumAnrBeg") & ""
                            Me.txtDatumAbgang.Text = oRow("DatumAbgang") & ""
                            Me.txtEndeAmtszeit.Text = oRow("EndeAmtszeit") & ""
                            Me.chkAbgangAusBv.Checked = oRow("AbgangAusBv")

                            Me.txtBemerkungen.Text = oRow("Bemerkungen") & ""

                            ' The row status is set to "Geändert" on every load in this branch.
                            ' lblStatus above still shows the status value read before this
                            ' change.
                            oRow("Status") = "Geändert"

                            Me.optKuerzErrechnen.Checked = CBool(oRow("KuerzErrechnen"))
                            Me.optKuerzNichtErrechnen.Checked = Not optKuerzErrechnen.Checked
                            Me.txtKuerzfaktor.Text = oRow("Kuerzfaktor") & ""
                            Me.optRgfGehaltErrechnen.Checked = CBool(oRow("RgfGehaltErrechnen"))
                            Me.optRgfGehaltNichtErrechnen.Checked = Not optRgfGehaltErrechnen.Checked
                            ' The format code passed to numToText depends on whether the salary is
                            ' calculated or entered.
                            If optRgfGehaltErrechnen.Checked Then
                                Me.txtRgfGehaltEingabe.Text = numToText(("" & oRow("RgfGehaltEingabe")), "JJ2J", 1)
                            Else
                                Me.txtRgfGehaltEingabe.Text = numToText(("" & oRow("RgfGehaltEingabe")), "JN2J", 1)
                            End If

                            ' Supplement, career path and allowance are stored either as a numeric
                            ' list index or as the entry text. Empty values select the first
                            ' entry.
                            If (oRow("Familienzuschlag") & "") = "" Then
                                Me.cmbFamilienZuschlag.SelectedIndex = 0
                            Else
                                If IsNumeric(oRow("Familienzuschlag") & "") Then
                                    Me.cmbFamilienZuschlag.SelectedIndex = oRow("Familienzuschlag")
                                Else
                                    Me.cmbFamilienZuschlag.Text = oRow("Familienzuschlag")
                                End If
                            End If

                            If (oRow("Laufbahn") & "") = "" Then
                                Me.cmbLaufbahn.SelectedIndex = 0
                            Else
                                If IsNumeric(oRow("Laufbahn") & "") Then
                                    Me.cmbLaufbahn.SelectedIndex = oRow("Laufbahn")
                                Else
                                    Me.cmbLaufbahn.Text = oRow("Laufbahn")
                                End If
                            End If

                            ' The first pay-grade entry is selected only when the list has items,
                            ' so an empty list is left alone.
                            If (oRow("Besoldungsgruppe") & "") = "" Then
                                If cmbBesoldungsGruppe.Items.Count > 0 Then
                                    Me.cmbBesoldungsGruppe.SelectedIndex = 0
                                End If
                            Else
                                Me.cmbBesoldungsGruppe.Text = oRow("Besoldungsgruppe")
                            End If

                            Me.chkArJN.Checked = pRow("ArJN")

                            ' For an invalid under Beamtenversorgung, the benefit field shows the
                            ' invalidity value IrWert, and txtArWert is not written at all.
                            If oRow("Versorgungsart") & "" = "Beamtenversorgung" AndAlso oRow("Personengruppe") & "" = "Invalide" Then
                                Me.txtBezArWert.Text = numToText(pRow("IrWert"), "JN2J", 1)
                            Else
                                Me.txtArWert.Text = numToText(pRow("ArWert"), "JN2J", 1)
                                Me.txtBezArWert.Text = numToText(pRow("ArWert"), "JN2J", 1)
                            End If
                            Try
                                ' Step values are read only for active and former active persons.
                                ' For all other groups the deviating-step box is unticked. A
                                ' failure in this block is ignored and leaves these controls as
                                ' they were.
                                If oRow("Personengruppe") = "Aktive(r)" Or oRow("Personengruppe") = "ehem. Aktive(r)" Then
                                    Me.txtArStg.Text = numToText(pRow("ArStg"), "JN2J", 1)
                                    Me.txtIrStg.Text = numToText(pRow("IrStg"), "JN2J", 1)
                                    If pRow("ArStgJN") Is DBNull.Value Then
                                        Me.chkAbwStg.Checked = False
                                    Else
                                        Me.chkAbwStg.Checked = pRow("ArStgJN")
                                    End If

                                    If (pRow("ArStgWertArt") & "") = "" Then
                                        Me.cmbArStgWertArt.SelectedIndex = 0
                                        Me.cmbIrStgWertArt.SelectedIndex = 0
                                    Else
                                        Me.cmbArStgWertArt.Text = CStr(pRow("ArStgWertArt") & "")
                                        Me.cmbIrStgWertArt.Text = CStr(pRow("IrStgWertArt") & "")
                                    End If
                                Else
                                    Me.chkAbwStg.Checked = False
                                End If
                            Catch ex As Exception
                                ' fehler mit anwartschaftsstrukturgeld
                            End Try

                            Me.chkNurAktiver.Checked = pRow("ArNurAktiver")
                            ' The unit combos are first set to index 0 and then to the text "EUR".
                            Me.cmbArWertArt.SelectedIndex = 0
                            Me.cmbArWertArt.Text = "EUR"
                            Me.cmbVermoegensWert.SelectedIndex = 0
                            Me.cmbVermoegensWert.Text = "EUR"
                            Me.chkAbwHBL.Checked = pRow("ArhJN")

                            Me.txtArhWert.Text = numToText(pRow("ArhWert"), "JN2J", 1)
                            If (pRow("ArhWertArt") & "") = "" Then
                                Me.cmbArhWertArt.SelectedIndex = 0
                            Else
                                Me.cmbArhWertArt.Text = pRow("ArhWertArt")
                            End If

                            Me.chkIrJN.Checked = pRow("IrJN")
                            Me.chkBezIrJN.Checked = pRow("IrJN")

                            Me.txtIrWert.Text = numToText(pRow("IrWert"), "JN2J", 1)
                            Me.txtBezIrWert.Text = numToText(pRow("IrWert"), "JN2J", 1)
                            If (pRow("IrWertArt") & "") = "" Then
                                Me.cmbIrWertArt.SelectedIndex = 0
                            Else
                                Me.cmbIrWertArt.Text = pRow("IrWertArt")
                            End If

                            Me.chkIrAbgekuerzt.Checked = CStr(pRow("IrAbgekuerzt") & "")
                            Me.chkBezRenteAb.Checked = CStr(pRow("IrAbgekuerzt") & "")

                            Me.txtIrhWert.Text = numToText(pRow("IrhWert"), "JN2J", 1)
                            If (pRow("IrhWertArt") & "") = "" Then
                                Me.cmbIrhWertArt.SelectedIndex = 0
                            Else
                                Me.cmbIrhWertArt.Text = pRow("IrhWertArt") & ""
                            End If

                            Me.chkHrJN.Checked = pRow("HrJN")
                            Me.chkBezHrJN.Checked = pRow("HrJN")

                            Me.txtHrWert.Text = numToText(pRow("HrWert"), "JN2J", 1)
                            Me.txtBezHrWert.Text = numToText(pRow("HrWert"), "JN2J", 1)
                            If (pRow("HrWertArt") & "") = "" Then
                                Me.cmbHrWertArt.SelectedIndex = 0
                            Else
                                Me.cmbHrWertArt.Text = pRow("HrWertArt")
                            End If

                            ' The benefit-side (Bez) combos copy the unit just chosen for the main
                            ' combo, so both show the same unit.
                            Me.cmbBezHrWertArt.Text = Me.cmbHrWertArt.Text

                            Me.chkStgJN.Checked = CStr(pRow("StgJN") & "")
                            Me.chkVwJN.Checked = CStr(pRow("VwJN") & "")
                            Me.chkBezStgJN.Checked = CStr(pRow("StgJN") & "")

                            Me.txtVwWert.Text = CStr(pRow("VwWert") & "")
                            Me.txtStgWert.Text = numToText(pRow("StgWert") & "", "JN2J")
                            Me.txtBezStgWert.Text = numToText(pRow("StgWert") & "", "JN2J")
                            If (pRow("StgWertArt") & "") = "" Then
                                Me.cmbStgWertArt.SelectedIndex = 0
                            Else
                                Me.cmbStgWertArt.Text = pRow("StgWertArt")
                            End If
                            Me.cmbBezStgWertArt.Text = Me.cmbStgWertArt.Text

                            Try
                                Me.chkATZ.Checked = oRow("ATZJN")
                            Catch ex As Exception

                            End Try

                        End If
                        ' Payments per year: a Kapitalzusage always shows (1). Otherwise the
                        ' person's value is used when it is set and not 0. Failing that, the
                        ' client's value is shown in parentheses; if the client's value is also
                        ' null or "0", the setting with default 13 is shown, as "(13)" when unset.
                        If Me.cmbVersorgungsart.Text = "Kapitalzusage" Then
                            txtAnzZahlungen.Text = "(1)"
                        ElseIf (IsDBNull(oRow("AnzZahlungen")) Or "0" & oRow("AnzZahlungen") = 0) Then
                            If (IsDBNull(oMand("AnzZahlungen")) Or "" & oMand("AnzZahlungen") = "0") Then
                                txtAnzZahlungen.Text = "(" & getSettetRG("AnzZahlungen", 13) & ")"
                            Else
                                txtAnzZahlungen.Text = "(" & oMand("AnzZahlungen") & ")"
                            End If
                        Else
                            txtAnzZahlungen.Text = oRow("AnzZahlungen")
                        End If

                        ' With no person-specific interest rate, the rate is looked up with -1. A
                        ' stored rate of -1 passes False as the last argument and any other rate
                        ' passes True. The returned collection gives the origin text shown in
                        ' txtZinsHerkunft.
                        If IsDBNull(oRow("ZinsVorsorge")) Then
                            Me.txtPersonZinsFuss.Text = ""
                            zinsCol = basisCache.getVorsorgeZinsFussOhneBerechnung(mid, -1, Me.cmbVersorgungsart.Text, False)
                        Else
                            Me.txtPersonZinsFuss.Text = oRow("ZinsVorsorge")
                            Dim knZins As Boolean = True
                            If CDbl(txtPersonZinsFuss.Text) = -1 Then knZins = False

                            zinsCol = basisCache.getVorsorgeZinsFussOhneBerechnung(mid, CSng(txtPersonZinsFuss.Text), Me.cmbVersorgungsart.Text, knZins)
                        End If
                        Me.txtZinsHerkunft.Text = zinsCol("herkunft")
                        ' HrWert uses the same fallback: person, then client in parentheses, then,
                        ' for glob_beamt only, the setting with default 60. Otherwise the box
                        ' stays blank.
                        If IsDBNull(pRow("HrWert")) Then
                            If IsDBNull(oMand("HrWert")) Then
                                If glob_beamt Then
                                    Me.txtHrWertBeamte.Text = "(" & getSettetRG("HrWert", 60) & ")"
                                Else
                                    Me.txtHrWertBeamte.Text = ""
                                End If
                            Else
                                Me.txtHrWertBeamte.Text = "(" & oMand("HrWert") & ")"
                            End If
                        Else
                            Me.txtHrWertBeamte.Text = pRow("HrWert")
                        End If
                        Me.txtAnrSVJahre.Text = oRow("AnrSVJahre") & ""

                        ' The social-insurance percentage falls back from person to client to the
                        ' setting with default 100. Values that did not come from the person are
                        ' shown in parentheses.
                        If IsDBNull(oRow("AnrSVProzent")) Then
                            If IsDBNull(oMand("AnrSVProzent")) Then
                                Me.txtAnrSVProzent.Text = "(" & getSettetRG("AnrSVProzent", 100) & ")"
                            Else
                                Me.txtAnrSVProzent.Text = "(" & oMand("AnrSVProzent") & ")"
                            End If
                        Else
                            Me.txtAnrSVProzent.Text = oRow("AnrSVProzent")
                        End If

                        ' A Kapitalzusage shows no pension trend of its own. Any empty trend then
                        ' shows the "Rententrend" setting in parentheses.
                        If oRow("versorgungsart") <> "Kapitalzusage" Then
                            txtArRenDynProz.Text = pRow("ArRenDynProz") & ""
                        Else
                            txtArRenDynProz.Text = ""
                        End If
                        If txtArRenDynProz.Text = "" Then txtArRenDynProz.Text = "(" & getSettetRG("Rententrend", "0") & ")"

                        Me.txtRenteBis.Text = oRow("RenteBis") & ""
                        ' An empty pension end age shows the client's orphan end age, or else the
                        ' setting with default 0, in parentheses.
                        If Me.txtRenteBis.Text.Trim = "" Then
                            If IsDBNull(oMand("WaisenEndAlter")) Then
                                Me.txtRenteBis.Text = "(" & getSettetRG("WaisenEndAlter", 0) & ")"
                            Else
                                Me.txtRenteBis.Text = "(" & oMand("WaisenEndAlter") & ")"
                            End If
                        End If


                        If IsDBNull(oRow("FinBeg")) Then
                            Me.cmbFinanzierungsBeginn.Text = ""
                        Else
                            Me.cmbFinanzierungsBeginn.Text = oRow("FinBeg")
                        End If


                        Try
                            ' The grid is rebuilt from the PersTZ rows, which are sorted by year.
                            ' A year is shown in red when it is before the first-entry year.
                            ' Without a valid first-entry date, it is red when it is before birth
                            ' year + 12; for example, a person born 1980 has every year before
                            ' 1992 in red. Errors here are ignored.
                            With grdKuerzungsFaktor
                                .Rows.Clear()
                                Dim aRow As DataGridViewRow
                                Dim aParRow As DataRow
                                For Each aParRow In mdsPersonen.DataTable("PersTZ").Rows
                                    aRow = .Rows(.Rows.Add)
                                    aRow.Cells(0).Value = "" & aParRow("Jahr")
                                    aRow.Cells(1).Value = "" & aParRow("Faktor")
                                    If IsDate(txtDatumErstZugang.Text) Then
                                        If aParRow("Jahr") < CDate(txtDatumErstZugang.Text).Year Then
                                            aRow.DefaultCellStyle.ForeColor = Color.Red
                                        End If
                                    ElseIf IsDate(txtGebDat.Text) Then
                                        If aParRow("Jahr") < CDate(txtGebDat.Text).Year + 12 Then
                                            aRow.DefaultCellStyle.ForeColor = Color.Red
                                        End If
                                    End If

                                Next

                            End With
                        Catch ex As Exception

                        End Try

                        Try
                            ' Failures in the allowance fields are shown to the user in a message
                            ' box with the full exception text, and loading goes on.
                            chkBeihilfeVBetrag.Checked = oRow("BeihilfeVJN")
                            chkBeihilfePBetrag.Checked = oRow("BeihilfePJN")

                            fillPnlPersonBeih("" & oRow("geschlecht"), "" & oRow("BeihilfeVBetrag"), "" & oRow("BeihilfePBetrag"), basisCache)
                        Catch ex As Exception
                            MsgBox(ex.ToString)
                        End Try
                        ' Persondaten rechter Teil Ende
                        Me.Cursor = Cursors.Default
                        ' Lets the form process pending messages before the grids and the rest are
                        ' filled.
                        Application.DoEvents()

                    End If
                    ' A row with no change date shows the current time instead.
                    If Not IsDBNull(oRow("AendDatum")) Then
                        Me.lblAendDatum.Text = oRow("AendDatum")
                    Else
                        Me.lblAendDatum.Text = Now()
                    End If

                    Try
                        ' The result grids and the calculation-basis text are filled from the
                        ' loaded tables. The same text is stored in both the box and its Tag.
                        fill_grid(Me.grdErgebnis)
                        fill_grid(Me.grdErgebnisKurz, True)
                        Me.txtRechengrundlagen.Text = getRGString(mdsPersonen)
                        Me.txtRechengrundlagen.Tag = getRGString(mdsPersonen)
                    Catch ex As Exception
                        show_msg("Fehler in Zeile 4777: " & ex.Message)
                    End Try

                Catch ex As Exception
                    show_msg("Fehler in Zeile 4781: " & ex.Message & vbCrLf & ex.StackTrace, , True)
                End Try

                Try
                    ' The dirty flag and doNothing are cleared only after all controls are filled,
                    ' so a change made later counts as a user change.
                    Me.personIsDirty = False
                    Me.doNothing = False 'Jetzt kann eine Person geaendert werden !

                    If Not glob_NurAtz And Not glob_NurJubi Then
                        ' Only Beamtenversorgung qualifies, and only for the groups Aktive(r),
                        ' ehem. Aktive(r) and Beamte auf Zeit.
                        If (Me.cmbVersorgungsart.Text = "Beamtenversorgung" AndAlso (Me.cmbPersonenGruppe.Text = "Aktive(r)" Or Me.cmbPersonenGruppe.Text = "ehem. Aktive(r)" Or Me.cmbPersonenGruppe.Text = "Beamte auf Zeit")) Then
                            ' txtRechnerisch was cleared near the start, so for the qualifying
                            ' persons the salary is normally recalculated on each load. The result
                            ' comes from pay grade, family supplement, career path and allowance
                            ' at the reference date.
                            If Not IsNumeric(txtRechnerisch.Text) Then
                                If Not IsDate(rgBerechnungsStichTag) Then rgBerechnungsStichTag = defStichTag
                                buf_besoldungsgruppe = Me.cmbBesoldungsGruppe.Text
                                txtRechnerisch.Text = numToText(fn_g_a_b(cmbBesoldungsGruppe.Text, cmbFamilienZuschlag.Text, cmbLaufbahn.Text, cmbZulage.Text, vmb.rgBerechnungsStichTag), "JJ2J", 1)
                                lblBesTab.Text = rgBesTab.bundesLand & " " & rgBesTab.info
                            End If
                        Else
                            Me.txtRechnerisch.Text = ""
                        End If
                    End If

                    Me.Cursor = Cursors.Default

                    ' The civil-servant fields are read only for glob_beamt and are reset
                    ' otherwise. The retirement-age check and the vector update are skipped for
                    ' both orphan groups.
                    If glob_beamt Then
                        If oRow("altersgeld") Is DBNull.Value Then
                            chkisAltersgeld.Checked = False
                        Else
                            chkisAltersgeld.Checked = oRow("altersgeld")
                        End If
                        If oRow("BeamterAufZeit") Is DBNull.Value Then
                            chkIsBeamterAufZeit.Checked = False
                        Else
                            chkIsBeamterAufZeit.Checked = oRow("BeamterAufZeit")
                        End If
                        Try
                            txtBAZWahl.Text = oRow("Wahldatum") & ""
                        Catch ex As Exception
                        End Try

                        If Not Me.cmbPersonenGruppe.Text = "Waise" And Not Me.cmbPersonenGruppe.Text = "Waise (lebensl. Zahlung)" Then
                            ' Outside 0 to 115 the age is reported in the error label and the
                            ' civil-servant vector is not updated.
                            If vmb.buf_Altersrente_ab < 0 Or vmb.buf_Altersrente_ab > 115 Then
                                lblFehlertext.Text = "Renteneintrittsalter nicht korrekt"
                            Else
                                If IsDate(Me.txtGebDat.Text) And Not mdsPersonen.DataTable("PersTZ") Is Nothing Then
                                    Call updateBeamtenVektorOnScreen()
                                End If
                            End If
                        End If
                        handleBAZBeginn()
                    Else
                        chkisAltersgeld.Checked = False
                        chkIsBeamterAufZeit.Checked = False
                        txtBAZWahl.Text = ""
                    End If
                    ' VDWB_Besonderheiten
                    If VDWBVersion Then
                        ' VDWB columns that are missing or unreadable are ignored, and the boxes
                        ' already filled keep their values.
                        Try
                            txtVDWDatVO.Text = oRow("VODAT") & ""
                            txtVDWNach1.Text = oRow("Nachtrag1") & ""
                            txtVDWNach2.Text = oRow("Nachtrag2") & ""
                            txtVDWNach3.Text = oRow("Nachtrag3") & ""
                            txtVDWUnverfallbar.Text = oRow("unverfallbar") & ""
                            txtVDWDatBeginnRente.Text = oRow("BeginnRente") & ""
                        Catch ex As Exception

                        End Try
                    End If

                    Call setBerechtigungen()

                    ' For TORLALIN, a new person is switched to Dynamik with the retirement and
                    ' invalidity boxes ticked. This happens after setBerechtigungen.
                    If isPersonNew And TORLALINVersion Then
                        Me.cmbVersorgungsart.Text = "Dynamik"
                        Me.chkArJN.Checked = True
                        Me.chkIrJN.Checked = True
                    End If
                    If GlobalVars.glob_JubilaeumAb Then
                        txtJubiStart.Text = oRow("JubiStart") & ""
                    End If
                    handleBAZ()
                    ' Cached data are looked up only when the person data tab is the one on
                    ' display.
                    If Me.tbcRG.SelectedTab.Name = Me.tabPersonenDaten.Name Then

                        lookForCachingDaten()
                    End If
                    Me.txtPersonNummer.Focus()
                    Me.txtPersonNummer.SelectionLength = 0
                    ' The distribution tab is hidden first and shown again only when PersErg2
                    ' holds one of the 2018 reference date, the 2018 value or the 2005 value.
                    hideModules(Me.tbcModules, Me.tabVerteilung, False)
                    Try

                        If mdsPersonen.DataTable("persErg2").Rows.Count > 0 Then
                            Dim persErg2row As DataRow = mdsPersonen.DataTable("persErg2").Rows(0)
                            If Not persErg2row("ergStichtag18") Is DBNull.Value Or Not persErg2row("erg2018") Is DBNull.Value Or Not persErg2row("erg2005") Is DBNull.Value Then
                                hideModules(Me.tbcModules, Me.tabVerteilung, True)
                                ' A missing 2018 reference date is filled into the in-memory row
                                ' from the reference date's month and day. For example, a
                                ' reference date of 31 December gives 31.12.2018.
                                If persErg2row("ergStichtag18") Is DBNull.Value Then
                                    persErg2row("ergStichtag18") = DateSerial(2018, vmb.rgBerechnungsStichTag.Month, vmb.rgBerechnungsStichTag.Day)
                                End If
                                txtUbergangsJahr.Text = persErg2row("ergStichtag18")

                                If (Not (("" & persErg2row("erg2005")) = "")) Then
                                    txtTWUbergang.Text = numToText(("" & persErg2row("erg2005")), "JN")
                                Else
                                    txtTWUbergang.Text = ""
                                End If

                                If Not (("" & persErg2row("erg2018")) = "") Then
                                    txtTWFolgejahr.Text = numToText(("" & persErg2row("erg2018")), "JN")
                                Else
                                    txtTWFolgejahr.Text = ""
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        If GlobalVars.isEntwUmgebung Then MsgBox(ex.Message)
                    End Try

                    Try
                        Dim reDatum As Date
                        ' The retirement date is worked out only with a birth date and a positive
                        ' age, else it is Nothing. If lofFrmATZ is Nothing, the call throws and
                        ' the empty catch swallows it.
                        If txtGebDat.Text <> "" AndAlso buf_Altersrente_ab > 0 Then
                            reDatum = getRentenEintrittsDatum(buf_Altersrente_ab, txtGebDat.Text)
                        Else
                            reDatum = Nothing
                        End If
                        lofFrmATZ.init(mdsPersonen.DataTable("Person").Rows(0), reDatum, txtPersonMID.Text, New cache)

                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    show_msg("Fehler in Zeile 4864: " & ex.Message & vbCrLf & ex.StackTrace, , True)
                Finally
                    Me.Cursor = Cursors.Default
                    ' Runs on every path after the loading stage, including failures. It ends the
                    ' valuation-method setting and closes both connections.
                    If Not hpr5Conn.isClosed Then
                        hpr5Conn.CloseConn()
                    End If
                    Call resetBewertungsverfahren()
                    Call closeConn()
                End Try

            Catch ex As Exception

            Finally
                ScreenWait(False)
            End Try

        Catch ex As Exception
        End Try

        ' Runs after the Finally as well, so the reset is applied on all paths except the early
        ' returns with False.
        Call resetBewertungsverfahren()
        Return True
    End Function

End Class
