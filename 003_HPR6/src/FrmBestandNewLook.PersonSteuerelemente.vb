Partial Friend Class FrmBestandNewLook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control sits in a Private WithEvents field, so any method of this class can bind to
    ''' its events with a Handles clause. Each field stays Nothing until a control instance is
    ''' assigned, and reading it before then throws a NullReferenceException.
    ''' </summary>
    Private WithEvents txtZinsHerkunft As System.Windows.Forms.TextBox
    Private WithEvents txtBeteiligungsfaktor As System.Windows.Forms.TextBox
    Private WithEvents lblBeteiligungsfaktor As System.Windows.Forms.Label
    Private WithEvents txtRenteBis As System.Windows.Forms.TextBox
    Private WithEvents txtPersonZinsFuss As System.Windows.Forms.TextBox
    Private WithEvents txtRenteAb As System.Windows.Forms.TextBox
    ''' <summary>
    ''' If a different ComboBox is later assigned to this field, Visual Basic moves any
    ''' Handles-bound handlers from the old control to the new one, because WithEvents variables
    ''' rewire their subscriptions on reassignment.
    ''' </summary>
    Private WithEvents cmbFinanzierungsBeginn As System.Windows.Forms.ComboBox
    Private WithEvents lblFinanzierungsBeginn As System.Windows.Forms.Label
    Private WithEvents lblPersonZins As System.Windows.Forms.Label
    Private WithEvents lblGebDatPartner As System.Windows.Forms.Label
    Private WithEvents lblRenteBis As System.Windows.Forms.Label
    Private WithEvents lblAnzahlZahlungen As System.Windows.Forms.Label
    Private WithEvents lblArRenDynProz As System.Windows.Forms.Label
    Private WithEvents lblAnrSVProzent As System.Windows.Forms.Label
    Private WithEvents lblHrWertBeamte As System.Windows.Forms.Label
    Private WithEvents lblAnrSVJahre As System.Windows.Forms.Label
    Private WithEvents lblRenteAb As System.Windows.Forms.Label
    ''' <summary>
    ''' The grid columns below are fields of the form itself, so code can address a column directly
    ''' instead of looking it up by name or index.
    ''' </summary>
    Private WithEvents grdJubi As System.Windows.Forms.DataGridView
    Private WithEvents grdKuerzungsFaktor As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' These two radio buttons are separate fields. Whether checking one clears the other depends
    ''' on their sharing a parent container, which is not set by anything declared here.
    ''' </summary>
    Private WithEvents optKuerzNichtErrechnen As System.Windows.Forms.RadioButton
    Private WithEvents optKuerzErrechnen As System.Windows.Forms.RadioButton
    Private WithEvents chkBeihilfePBetrag As System.Windows.Forms.CheckBox
    Private WithEvents chkBeihilfeVBetrag As System.Windows.Forms.CheckBox
    Private WithEvents grdBeamtenVektor As System.Windows.Forms.DataGridView
    Private WithEvents txtVDWWRente As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Label171 through Label176 carry no role in their names, so which VDW text box each one
    ''' captions cannot be told from these declarations alone.
    ''' </summary>
    Private WithEvents Label173 As System.Windows.Forms.Label
    Private WithEvents txtVDWWZinsaufwand As System.Windows.Forms.TextBox
    Private WithEvents txtVDWNach2 As System.Windows.Forms.TextBox
    Private WithEvents txtVDWUnverfallbar As System.Windows.Forms.TextBox
    Private WithEvents txtVDWDatVO As System.Windows.Forms.TextBox
    Private WithEvents Label176 As System.Windows.Forms.Label
    Private WithEvents txtVDWDatBeginnRente As System.Windows.Forms.TextBox
    Private WithEvents Label175 As System.Windows.Forms.Label
    Private WithEvents Label174 As System.Windows.Forms.Label
    Private WithEvents Label172 As System.Windows.Forms.Label
    Private WithEvents txtVDWNach3 As System.Windows.Forms.TextBox
    Private WithEvents Label171 As System.Windows.Forms.Label
End Class
