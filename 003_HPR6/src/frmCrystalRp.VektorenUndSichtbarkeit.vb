' Supplies the report form with data and control state. It builds a typed dsVektoren dataset of
' persons with their yearly vector values and present values, produces Crystal Reports logon
' information for the Access data file, reacts to category and preview clicks, and enables only
' the option controls a chosen report can use. fillDSVektoren loads three tables through one
' clsMultiDS and then walks each person. It hands the lookup of each vector type to fillData and
' the keep-or-drop decision to addRow. handlevisibility remembers the last report name in
' visibilityHandledFile, so controls are reset only when a different report is handled.
Imports HPR6.sysparFNC
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared.CommonEnums

Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the dataset for one person, one client or everyone. A pid overrides mid because the
    ''' second WHERE replaces the first, and with both at -1 no filter is applied. PersVek and
    ''' PersTW are loaded unfiltered and narrowed per person in memory through DataView row filters.
    ''' </summary>
    Private Function fillDSVektoren(Optional ByVal mid As Integer = -1, Optional ByVal pid As Integer = -1) As dsVektoren
        Dim WHERE As String = ""
        If mid <> -1 Then
            WHERE = " WHERE p.mid=" & mid
        End If
        If pid <> -1 Then
            WHERE = " WHERE p.id=" & pid
        End If

        Dim ds As New dsVektoren
        Dim mds As New clsMultiDS("SELECT p.id as PId, p.PersNr as PNummer, p.Name as PName, m.Mitglied as MNummer, m.MandantName as MName FROM Person p INNER JOIN Mandant m On p.MID=m.id" & WHERE, "Person", hpr5conn)
        mds.Add("SELECT * FROM PersVek ORDER BY Jahr", "PersVek")
        mds.Add("SELECT * FROM PersTW", "PersTW")

        ' Each person row is added even when it ends up with no vector rows.
        For Each rMan As DataRow In mds.DataTable("Person").Rows
            Dim r As dsVektoren.PersonRow = ds.Person.NewPersonRow
            r.ID = CLng(rMan("PId"))
            r.PName = CStr(rMan("PName"))
            r.PNummer = CStr(rMan("PNummer"))
            r.MName = CStr(rMan("MName"))
            r.MNummer = CStr(rMan("MNummer"))
            ds.Person.Rows.Add(r)

            Dim dvVek As DataView = mds.DataTable("PersVek").DefaultView
            dvVek.RowFilter = "PersId=" & r.ID
            Dim lastJahr As Integer = 0
            ' PersVek can hold several rows per person and year, one per VektorArt. Because the
            ' query sorts by Jahr, the rows of a year are adjacent; a Vektoren row is built for
            ' each, but at most one per year is passed on.
            For Each rPersVek As DataRowView In dvVek
                Dim rVek As dsVektoren.VektorenRow = ds.Vektoren.NewVektorenRow
                Dim dvTw As DataView = mds.DataTable("PersTW").DefaultView
                ' Limits present-value rows to Stichtag dates in the same Jahr as the current
                ' vector row.
                dvTw.RowFilter = "PersId=" & r.ID & " AND Stichtag >= #1.1." & rPersVek("Jahr") & "# and Stichtag <= #12.31." & rPersVek("Jahr") & "#"
                rVek.PersId = r.ID
                rVek.Jahr = CInt(rPersVek("Jahr"))

                fillData(rVek, "Ar", mds.DataTable("PersVek"))
                fillData(rVek, "Arh", mds.DataTable("PersVek"))
                fillData(rVek, "Ir", mds.DataTable("PersVek"))
                fillData(rVek, "Irh", mds.DataTable("PersVek"))
                fillData(rVek, "Hr", mds.DataTable("PersVek"))
                fillData(rVek, "Sg", mds.DataTable("PersVek"))
                ' Only the first matching PersTW row is used. Prefixing 0 turns a DBNull into "0",
                ' while a value such as 250 becomes "0250", which converts back to 250 on
                ' assignment.
                If dvTw.Count Then
                    rVek.BWAR = 0 & dvTw(0)("bwa")
                    rVek.BWARH = 0 & dvTw(0)("bwah")
                    rVek.BWIR = 0 & dvTw(0)("bwi")
                    rVek.BWIRH = 0 & dvTw(0)("bwih")
                    rVek.BWHR = 0 & dvTw(0)("bwh")
                    rVek.BWSG = 0 & dvTw(0)("bwsg")
                End If
                ' Only the first vector row of each year reaches addRow; later rows of the same
                ' year are built but discarded.
                If lastJahr <> rVek.Jahr Then
                    lastJahr = rVek.Jahr
                    addRow(rVek, ds)
                End If
            Next
        Next

        Return ds
    End Function

    ''' <summary>
    ''' Copies the Wert of the first PersVek row matching person, year and VektorArt into the column
    ''' named Vektor plus the upper-cased type, so "Arh" fills VektorARH. With no match the column
    ''' stays unset.
    ''' </summary>
    Private Sub fillData(ByRef rVek As dsVektoren.VektorenRow, ByVal type As String, ByVal dtVek As DataTable)
        Dim dvVek As DataView = dtVek.DefaultView
        dvVek.RowFilter = "PersId=" & rVek.PersId & " AND Jahr=" & rVek.Jahr & " AND VektorArt='" & type & "'"
        If dvVek.Count Then
            rVek.Item("Vektor" & type.ToUpper) = dvVek(0)("Wert")
        End If
    End Sub

    ''' <summary>
    ''' Adds the row to the Vektoren table only when at least one of its six present values is
    ''' nonzero, so years whose present values are all zero are left out of the dataset.
    ''' </summary>
    Private Sub addRow(ByVal rVek As dsVektoren.VektorenRow, ByVal dsVektoren As dsVektoren)
        If 0 & rVek.BWAR <> 0 Or 0 & rVek.BWARH <> 0 Or 0 & rVek.BWIR <> 0 Or 0 & rVek.BWIRH <> 0 Or 0 & rVek.BWHR <> 0 Or 0 & rVek.BWSG <> 0 Then
            dsVektoren.Vektoren.Rows.Add(rVek)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the logon by PrConst.is64Bit. The 64-bit path connects through the Crystal ODBC
    ''' (RDO) layer with an Access ODBC connection string pointing at DATA_MDB. The other path only
    ''' sets database and server name to DATA_MDB with an empty user. Both take the password from
    ''' hppw.
    ''' </summary>
    Private Function getLogOnInfo() As TableLogOnInfo
        If PrConst.is64Bit Then
            Dim attr_QE_LogonProperties As New DbConnectionAttributes()
            With attr_QE_LogonProperties.Collection
                .Set("Connection String", "Driver={Microsoft Access Driver (*.mdb, *.accdb)};Dbq=" & DATA_MDB & ";Uid=Admin;Pwd=" & hppw() & ";")
            End With
            Dim attr_TableConnection_ As New DbConnectionAttributes()
            With attr_TableConnection_.Collection
                .Set("UseDSNProperties", False)
                .Set("Database DLL", "crdb_odbc.dll")
                .Set("QE_DatabaseName", String.Empty)
                .Set("QE_DatabaseType", "ODBC (RDO)")
                ' The Access connection string is nested inside the table connection attributes as
                ' QE_LogonProperties.
                .Set("QE_LogonProperties", attr_QE_LogonProperties)
                .Set("QE_ServerDescription", String.Empty)
                .Set("QE_SQLDB", True)
                .Set("SSO Enabled", False)
            End With
            Dim myTableLogOnInfo As New TableLogOnInfo
            With myTableLogOnInfo
                .ConnectionInfo.DatabaseName = DATA_MDB
                .ConnectionInfo.UserID = "Admin"
                .ConnectionInfo.Password = hppw()
                .ConnectionInfo.Attributes = attr_TableConnection_
                .ConnectionInfo.Type = ConnectionInfoType.CRQE
            End With
            getLogOnInfo = myTableLogOnInfo
        Else
            Dim myTableLogOnInfo As New TableLogOnInfo
            With myTableLogOnInfo
                .ConnectionInfo.DatabaseName = DATA_MDB
                .ConnectionInfo.ServerName = DATA_MDB
                .ConnectionInfo.UserID = ""
                .ConnectionInfo.Password = hppw()
            End With
            getLogOnInfo = myTableLogOnInfo
        End If
    End Function


    ''' <summary>
    ''' The tab stays disabled while the report list reloads; errors are reported and the tab and
    ''' cursor are always restored.
    ''' </summary>
    Private Sub cmbKategorie_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbKategorie.SelectedIndexChanged
        tabCrx.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        ' DoEvents lets the disabled tab and the wait cursor show before the report list reloads.
        Application.DoEvents()
        Try
            fillCmbReports(cmbKategorie.Text)
            ' The filter panel is usable only for the Bestand and Mandant categories.
            Select Case cmbKategorie.Text
                Case "Bestand", "Mandant"
                    pnlFilter.Enabled = True
                Case Else
                    pnlFilter.Enabled = False
            End Select
        Catch ex As Exception
            MsgBox("Fehler: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        tabCrx.Enabled = True
        Me.Cursor = Cursors.Default
        ' Favourites are reloaded after the controls are restored and outside the Try, so an error
        ' here is not caught by this handler.
        getFavoriten()

    End Sub

    ''' <summary>
    ''' Prints the selected category through listenDruck, passing the form's mid when one is set and
    ''' otherwise the saved LetzteMandanten list. The tab is re-enabled at the end whether or not
    ''' printing failed, since both exception handlers only show a message.
    ''' </summary>
    Private Sub btnVorschau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVorschau.Click
        Dim rMid As String
        Try
            tabCrx.Enabled = False
            Application.DoEvents()
            Try
                kategorie = cmbKategorie.Text

                If mid <> -1 Then
                    rMid = mid
                Else
                    rMid = My.Settings.LetzteMandanten
                End If
                listenDruck(kategorie, mdsPersonen, rMid)
                ' Archiving needs the e-file option, a loaded report and a category other than
                ' Bestand. It is allowed only when the saved client list holds exactly one entry,
                ' e.g. "12" but not "12;15".
                If option_eakte AndAlso (Not rptViewer.ReportSource Is Nothing) AndAlso (cmbKategorie.Text <> "Bestand") Then
                    cmdArchive.Enabled = My.Settings.LetzteMandanten.Split(";"c).Length = 1
                Else
                    cmdArchive.Enabled = False
                End If
            Catch ex As Exception
                MsgBox("Fehler in Zeile 1652: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
            End Try

        Catch ex As Exception
            MsgBox("Fehler in Zeile 1656: " & ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Critical, "HPR Pensionsrückstellung")
        End Try
        tabCrx.Enabled = True
    End Sub


    ''' <summary>
    ''' Returns at once when rptName equals the last handled name, so the controls keep their
    ''' current state for a repeated report. Otherwise every option control starts disabled and the
    ''' interest-share list holds only zaNix. Each control is turned back on by the report name or
    ''' by a matching parameter field.
    ''' </summary>
    Private Sub handlevisibility(ByVal reportDocument As ReportDocument, ByVal rptName As String)
        If rptName = Me.visibilityHandledFile Then Return
        Me.visibilityHandledFile = rptName
        cmbGruppe.Enabled = False
        cmbArchiviert.Enabled = False
        chkJeMandant.Enabled = False
        chkDruckDatum.Enabled = False
        cmbCRXSeitenzahl.Enabled = False
        chkBeihilfe.Enabled = False
        chkBarwerte.Enabled = False
        txtAnzJahre.Enabled = False
        chklebensErwartung.Enabled = False
        cmbZinsanteil.Items.Clear()
        cmbZinsanteil.Items.Add(zaNix)
        chkTechnrentner.Enabled = False
        chklebensErwartung.Enabled = False
        Select Case rptName.ToUpper
            Case "HPR608.RPT", "HPR609.RPT"
                chklebensErwartung.Enabled = True
            Case "HPR540.RPT"
            Case "HPR539.RPT"
            Case "HPR541.RPT"
            ' These two reports replace the filter panel with the VDW Bayern panel at the same
            ' position.
            Case "VDW BAYERN.RPT", "HPR557.RPT"
                pnlFilter.Visible = False
                pnlVDWBayern.Visible = True
                pnlVDWBayern.Location = pnlFilter.Location
        End Select
        ' Parameter names are compared upper-cased, so each control is enabled only if the report
        ' declares the matching parameter.
        For Each pf As ParameterField In reportDocument.ParameterFields
            Dim pfName As String = pf.ParameterFieldName
            Select Case pfName.ToUpper
                Case "SHOWTECHNRENTNER"
                    chkTechnrentner.Enabled = True
                Case "GETRENNT"
                    cmbGruppe.Enabled = True
                Case "ARCHIVIERT"
                    cmbArchiviert.Enabled = True
                Case "JEMANDANT"
                    ' Per-client output is offered only in the Bestand category.
                    chkJeMandant.Enabled = cmbKategorie.Text = "Bestand"
                Case "DRUCKDATUM"
                    chkDruckDatum.Enabled = True
                Case "SEITENZAHL"
                    cmbCRXSeitenzahl.Enabled = True
                Case "BEIHILFEANZ", "BEIH"
                    chkBeihilfe.Enabled = glob_beih
                Case "USEBARWERTE"
                    chkBarwerte.Enabled = True
                Case "ANZJAHRE"
                    txtAnzJahre.Enabled = True
                Case "ZAVV"
                    If Not cmbZinsanteil.Items.Contains(zaVV) Then cmbZinsanteil.Items.Add(zaVV)
                Case "PRINTZA"
                    ' zaKPMG is offered only when the ZAErgebnis system parameter is numeric and
                    ' nonzero. Any error while reading it is ignored, and the option is then not
                    ' added.
                    Try
                        Dim zaPar As String = getSysPar("ZAErgebnis", "0") & ""
                        If IsNumeric(zaPar) Then
                            If CDbl(zaPar) Then
                                If Not cmbZinsanteil.Items.Contains(zaKPMG) Then cmbZinsanteil.Items.Add(zaKPMG)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
            End Select
        Next
        ' With only zaNix in the list there is nothing to choose, so the combo is disabled;
        ' otherwise the last saved choice is restored.
        If cmbZinsanteil.Items.Count = 1 Then
            cmbZinsanteil.Enabled = False
        Else
            cmbZinsanteil.Enabled = True
            cmbZinsanteil.Text = My.Settings.printZinsausweis
        End If
        chkUnterschiedsbetragESTG.Checked = My.Settings.crxUnterschiedsbetrag
    End Sub
End Class
