Partial Class FrmBestand
    Inherits Form

#Region "Karteireiter Dienstverhältnisart"
    Friend WithEvents grpDienstverhältnis As HPRGroupBox

#End Region
    Private WithEvents txtJubiStart As TextBox
    Private WithEvents lblJubiAb As Label
    Private WithEvents txtDatumAbgang As TextBox
    Private WithEvents txtEndeAmtszeit As TextBox
    Private WithEvents lblEndeAmtszeit As Label
    Private WithEvents lblDatumAbgang As Label
    Private WithEvents txtDatumAnrBeg As TextBox
    Private WithEvents lblDatumAnrBeg As Label
    Private WithEvents lblDatumZusage As Label
    Private WithEvents txtDatumZusage As TextBox
    Private WithEvents txtDatumErstZugang As TextBox
    Private WithEvents lblDatumErstZugang As Label

#Region "Karteireiter Versorgungsart"
    Friend WithEvents grpVersorgungsart As HPRGroupBox
    Private WithEvents chkisAltersgeld As CheckBox
    Private WithEvents pnlBAZ As Panel
    Private WithEvents txtBAZWahl As TextBox
    Private WithEvents lblBAZWahl As Label
    Private WithEvents chkIsBeamterAufZeit As CheckBox
    Private WithEvents chkAbgangAusBv As CheckBox
    Private WithEvents cmbPersonenGruppe As ComboBox
    Private WithEvents cmbVersorgungsart As ComboBox
#End Region


#Region "Karteireiter Benutzerverwaltung"
    Private WithEvents cmdReportsVersioning As Button
    Private WithEvents cmdSupport As Button
    Private WithEvents TabBenutzerVerwaltung As TabPage
    Private WithEvents pnlBVSqlServer As Panel
    Private WithEvents cmdBVSqlServerAddUser As Button
    Private WithEvents grdBVSqlServer As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents dbCreator As DataGridViewCheckBoxColumn
    Friend WithEvents sysAdmin As DataGridViewCheckBoxColumn
    Friend WithEvents db_reader As DataGridViewCheckBoxColumn
    Friend WithEvents db_writer As DataGridViewCheckBoxColumn
    Friend WithEvents db_owner As DataGridViewCheckBoxColumn
    Private WithEvents cmdBVSqlServerCancel As Button
    Private WithEvents cmdBVSqlServerOK As Button
    Private WithEvents pnlBVAccess As Panel
    Private WithEvents btnBVAccessCancel As Button
    Private WithEvents btnBVAccessOK As Button
    Private WithEvents grdBVAccess As DataGridView
    Friend WithEvents ID As DataGridViewTextBoxColumn
    Friend WithEvents Benutzername As DataGridViewTextBoxColumn
    Friend WithEvents Kennwort As DataGridViewTextBoxColumn
    Friend WithEvents Verwalten As DataGridViewCheckBoxColumn
    Friend WithEvents Rechnen As DataGridViewCheckBoxColumn
    Friend WithEvents Admin As DataGridViewCheckBoxColumn
#End Region

    Private WithEvents TabPageEAP As TabPage
    Private WithEvents pnlEAkteParam As Panel
    Private WithEvents grdEAkteParam As DataGridView
    Friend WithEvents grdEakteColListe As DataGridViewTextBoxColumn
    Friend WithEvents grdEakteColBeschreibung As DataGridViewTextBoxColumn
    Friend WithEvents grdEAkteColIndividuell As DataGridViewCheckBoxColumn
    Friend WithEvents ReportName As DataGridViewTextBoxColumn
    Private WithEvents txtstellen As TextBox
    Private WithEvents chkgruppierung As CheckBox
    Private WithEvents chkunterordner As CheckBox
    Private WithEvents txtpfad As TextBox
    Private WithEvents TabPageEAkte As TabPage
    Private WithEvents pnlEakte As Panel
    Private WithEvents txtElAkteDatum As TextBox
    Private WithEvents Datum As ColumnHeader
    Private WithEvents Inhalt As ColumnHeader
    Private WithEvents Ersteller As ColumnHeader
    Friend WithEvents WebBrowser1 As WebBrowser
    Private WithEvents lblSeiten As Label
    Private WithEvents txtEakteInhalt As TextBox
    Private WithEvents lblImageControl As Label
    Private WithEvents txtEakteDatei As TextBox
    Private WithEvents TabPageImpExp As TabPage
    Friend WithEvents pnlImpExp As Panel
    Private WithEvents btnIEExport As Button
    Friend WithEvents Label186 As Label
    Private WithEvents btnIEImport As Button
    Private WithEvents chkIEAlle As CheckBox
    Private WithEvents grdIEFelder As DataGridView
    Friend WithEvents IEExportieren As DataGridViewCheckBoxColumn
End Class
