' Prepares the Crystal Reports selection form and loads the report data. init must run before the
' form is used. It stores the category, the person IDs and the person dataset. It fills the
' category and group combos, sets the filter captions and the starting tab, and asks
' fillCmbReports for the report list. fillMDS sends data loading to the print-server fill or the
' Access fill, based on one flag. Both fills receive the report document by reference.
#Region "Imports"
Imports rpt = CrystalDecisions.CrystalReports.Engine
Imports System.Windows.Forms
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
#End Region

Partial Friend Class frmCrystalRp
    Inherits System.Windows.Forms.Form

    Private WithEvents cmbReports As System.Windows.Forms.ComboBox
    Private WithEvents cmbKategorie As System.Windows.Forms.ComboBox
    Private WithEvents cmdVorschau As System.Windows.Forms.Button
    Private WithEvents cmdArchive As System.Windows.Forms.Button

    Private WithEvents chkDruckDatum As System.Windows.Forms.CheckBox
    Private WithEvents cmbCRXSeitenzahl As System.Windows.Forms.ComboBox
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents rptViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Private WithEvents chkBarwerte As System.Windows.Forms.CheckBox
    Private WithEvents chkBeihilfe As System.Windows.Forms.CheckBox

    Private WithEvents lblFilter1 As System.Windows.Forms.Label
    Private WithEvents txtFilter1 As System.Windows.Forms.TextBox
    Private WithEvents lblFilter2 As System.Windows.Forms.Label
    Private WithEvents txtFilter2 As System.Windows.Forms.TextBox
    Private WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents pnlFilter As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents chkJeMandant As System.Windows.Forms.CheckBox
    Private WithEvents txtAnzJahre As System.Windows.Forms.TextBox
    Private WithEvents cmbZinsanteil As System.Windows.Forms.ComboBox
    Private WithEvents cmdDeckblatt As System.Windows.Forms.Button
    Private WithEvents cmbDeckblatt As System.Windows.Forms.ComboBox
    Private WithEvents tabCrx As System.Windows.Forms.TabControl
    Private WithEvents TabPage1 As System.Windows.Forms.TabPage
    Private WithEvents TabPage2 As System.Windows.Forms.TabPage
    Private WithEvents cmdExportBaustein As System.Windows.Forms.Button
    Private WithEvents lblStatus As System.Windows.Forms.Label
    Private WithEvents pnlVDWBayern As System.Windows.Forms.GroupBox
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents txtVDW3 As System.Windows.Forms.TextBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtVDW1 As System.Windows.Forms.TextBox
    Private WithEvents txtVDW2 As System.Windows.Forms.TextBox
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents txtVDWGehalttrend As System.Windows.Forms.TextBox
    Private WithEvents chklebensErwartung As System.Windows.Forms.CheckBox
    Private WithEvents cmbGruppe As System.Windows.Forms.ComboBox
    Private WithEvents chkTechnrentner As System.Windows.Forms.CheckBox
    Private WithEvents chkUnterschiedsbetragESTG As System.Windows.Forms.CheckBox
    Private WithEvents cmdDirektInPDF As System.Windows.Forms.Button


#Region "private variables"

#End Region

#Region "init"
    Friend Sub init(ByVal selPersonenIds As String, ByVal selKategorie As String, ByVal StichTag As Date, ByVal mdsPersonen As clsMultiDS, ByVal zus1 As String, ByVal zus2 As String, ByVal tabNr As Integer)
        kategorie = selKategorie
        tabCrx.SelectedIndex = tabNr
        Me.personenIDs = selPersonenIds
        ' Initial festlegen, dass Rechtsänderungen zugrunde gelegt werden 04072007
        zufATZ = Not GlobalVars.glob_atz
        zufPr = False
        'wenn aus Individualreports eine Person editiert wurde, wird die Mandantennummer aus der Dataview MandantPrintPerson gezogen, da sonst beim Drucken die frisch editierte 
        'Person beim PrintPersonenReport verschwunden ist
        If selKategorie.ToLower.Contains("person") Then
            ' Takes the mandant id from the first row of the "Mandant" table, so that table must
            ' have at least one row or Rows(0) throws.
            mid = CInt(mdsPersonen.DataTable("Mandant").Rows(0).Item("id"))
        End If

        Select Case selKategorie
            ' Items are added without a Clear, so entries already in cmbKategorie stay and
            ' "Person" can appear twice after repeated calls.
            Case "DirtyPerson", "NewPerson"
                cmbKategorie.Items.Add("Person")
                cmbKategorie.Text = "Person"
            Case Else
                cmbKategorie.Items.Clear()
                cmbKategorie.Items.Add("Bestand")
                ' "Mandant" is offered only when the LetzteMandanten setting is non-empty.
                ' "Person" is offered only when person IDs were passed. For example, empty
                ' selPersonenIds and an empty setting leave only "Bestand".
                If My.Settings.LetzteMandanten.Length > 0 Then
                    cmbKategorie.Items.Add("Mandant")
                End If
                If selPersonenIds.Length > 0 Then
                    cmbKategorie.Items.Add("Person")
                End If
                cmbKategorie.Text = selKategorie
        End Select

        Me.mdsPersonen = mdsPersonen
        ' Receives the original selKategorie, so "DirtyPerson" or "NewPerson" reaches
        ' fillCmbReports unchanged even though the combo shows "Person". mdsPersonen is stored
        ' first so it is already set when the list is built.
        fillCmbReports(selKategorie)
        lblStatus.Text = ""

        lblFilter1.Text = zus1
        lblFilter2.Text = zus2

        ' Clearing first keeps the four group entries from piling up when init is called again.
        cmbGruppe.Items.Clear()
        cmbGruppe.Items.Add(grpKeine)
        cmbGruppe.Items.Add(grpAlle)
        cmbGruppe.Items.Add(grpAV)
        cmbGruppe.Items.Add(grpAEV)

    End Sub
#End Region

#Region "private Methoden"

    ''' <param name="mdsPersonen">in dieses Multi Dataset werden die ADO DAtasets zusammengefaßt</param>
    Private Function fillMDS(ByVal actMandant As String, ByRef reportDocument As rpt.ReportDocument, _
    ByVal kategorie As String, ByVal mdsPersonen As clsMultiDS, ByVal isDSPrintServer As Boolean) As clsMultiDS

        ' isDSPrintServer alone picks the data source. Either fill can modify reportDocument
        ' through the ByRef parameter, and its clsMultiDS is returned unchanged.
        If isDSPrintServer Then
            Return fillisDSPrintServer(actMandant, reportDocument, kategorie, mdsPersonen)
        Else
            Return fillAccessDataset(actMandant, reportDocument, kategorie, mdsPersonen)
        End If
    End Function

#End Region

End Class
