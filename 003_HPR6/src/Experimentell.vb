''' <summary>
''' Ties the visibility of six FrmBestand controls to isEntwUmgebung, so they are shown when it is
''' true and hidden otherwise.
''' </summary>
Module Experimentell

    Public Sub experimentelleFeatures()
        FrmBestand.chkMandantArchiviert.Visible = isEntwUmgebung
        FrmBestand.cmbMandantPersonengruppe.Visible = isEntwUmgebung
        FrmBestand.cmbMandantVersorgungsart.Visible = isEntwUmgebung
        FrmBestand.Label187.Visible = isEntwUmgebung
        FrmBestand.ctxPersonHistorie.Visible = isEntwUmgebung
        FrmBestand.chkRgGhTechRentner.Visible = isEntwUmgebung
    End Sub
End Module
