Partial Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    Private WithEvents txtIrhWert As System.Windows.Forms.TextBox
    Private WithEvents txtArhWert As System.Windows.Forms.TextBox
    Private WithEvents cmbIrhWertArt As System.Windows.Forms.ComboBox
    Friend WithEvents pnlAbweichungen As System.Windows.Forms.Panel
    Private WithEvents txtGebDatPartner As System.Windows.Forms.TextBox
    Private WithEvents txtArRenDynProz As System.Windows.Forms.TextBox
    Private WithEvents txtAnrSVProzent As System.Windows.Forms.TextBox
    Private WithEvents txtAnrSVJahre As System.Windows.Forms.TextBox
    Private WithEvents txtAnzZahlungen As System.Windows.Forms.TextBox
    Private WithEvents txtHrWertBeamte As System.Windows.Forms.TextBox
    Friend WithEvents tbcModules As System.Windows.Forms.TabControl
    Friend WithEvents tabJubiDaten As System.Windows.Forms.TabPage
    Friend WithEvents tabTeilzeit As System.Windows.Forms.TabPage
    Private WithEvents txtKuerzfaktor As System.Windows.Forms.TextBox
    Friend WithEvents tabBeihilfeDaten As System.Windows.Forms.TabPage
    Friend WithEvents txtBeihilfePBetrag As System.Windows.Forms.TextBox
    Friend WithEvents txtBeihilfeVBetrag As System.Windows.Forms.TextBox
    Friend WithEvents tabEigeneFelder As System.Windows.Forms.TabPage
    Friend WithEvents grdEigeneFelder As System.Windows.Forms.DataGridView
    Friend WithEvents tabTeilwerte As System.Windows.Forms.TabPage
    Private WithEvents txtGebDat As System.Windows.Forms.TextBox
    Private WithEvents cmbGeschlecht As System.Windows.Forms.ComboBox

End Class
