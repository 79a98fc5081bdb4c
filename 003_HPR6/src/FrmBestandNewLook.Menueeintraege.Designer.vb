Partial Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    Friend WithEvents toolImpProtokoll As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolImpImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuTORLALINCheckIR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDebug As System.Windows.Forms.Label

    Private WithEvents ctxPrognose As System.Windows.Forms.ContextMenuStrip
    Private WithEvents mnuProgAlleDelete As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuProgDelete As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPersonSuchenZurListe As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBestandBerechnenZurListe As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuMandantBerechnZurListe As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPersonBerechnen As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuRTmod As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBestandsanalyse As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tlSeparatorDBACCESS As System.Windows.Forms.ToolStripSeparator
    Private WithEvents tlSeparatorKennwort As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuBestandDeletePersonen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBestandDeleteMandanten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBestandDeleteSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSystemJubiDaten As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuAktOhneInt As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuACCNeuerBestand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImpRG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAuswBestandsEntw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAuswProduktaufteilung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSQLServerChangePWD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSQLKillDB As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents RechenzinsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbxCurrentImageIndex As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbxTotalImageNum As System.Windows.Forms.ToolStripLabel
    Friend WithEvents toolBarEakte As System.Windows.Forms.ToolStrip
    Friend WithEvents tlEakteFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlEakteNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlEakteLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlEaktePrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents mnuRepair As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents PAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeperatorPinned As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuSQLServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuSQLServerLogin As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSQLBestandOpen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSQLDatenAusACC As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSQLServerDBAnlegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusBundesland As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusBesTab As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents mnuVektorenBerechnen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuVekBerMandant As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuReports As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuHilfeSupport As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuExportbaustein As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxMandantsuchen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMandantPersonenInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxMandantVektorenBerechnen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPersonDelete As System.Windows.Forms.ToolStripMenuItem
End Class
