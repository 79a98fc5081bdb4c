''' <summary>
''' Print-menu click handlers that forward the clicked item's text (sender.ToString) and a fixed
''' category string to doMnuDrucken on frmBestandFunc.globFrmBestand, which must already be set when
''' a click arrives.
''' </summary>
Module druckenMNU
#Region " mnuDruckenBestand "
    'OK
    Private Sub mnuDruckenClickBestand(ByVal sender As Object, ByVal e As System.EventArgs)
        frmBestandFunc.globFrmBestand.doMnuDrucken(sender.ToString, "Bestand")
    End Sub
#End Region
#Region " mnuDruckenMandant "
    'OK
    Private Sub mnuDruckenClickMandant(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same as the handler above, but with the category "Mandant".
        frmBestandFunc.globFrmBestand.doMnuDrucken(sender.ToString, "Mandant")
    End Sub
#End Region
#Region " mnuDruckenMitglied "
    'OK
    Private Sub mnuDruckenClickPerson(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The category passed here is "Person".
        frmBestandFunc.globFrmBestand.doMnuDrucken(sender.ToString, "Person")
    End Sub
#End Region
End Module
