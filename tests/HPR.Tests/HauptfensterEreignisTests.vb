Imports System.Reflection
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Ereignisse des Hauptfensters, wie InitializeComponent es baut: die Tastenfilter der Mandanten-
''' und Personenfelder, der Zoom, die Wertart der Hinterbliebenenrente und die elektronische Akte.
''' </summary>
Public Class HauptfensterEreignisTests

    ''' <summary>True, wenn das Feld das Zeichen annimmt (KeyPress nicht behandelt).</summary>
    Private Shared Function nimmt(ByVal frm As FrmBestand, ByVal feld As String, ByVal zeichen As Char, Optional ByVal text As String = "") As Boolean
        Dim tb As Control = frm.Controls.Find(feld, True).Single()
        tb.Text = text
        Dim e As New KeyPressEventArgs(zeichen)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, {e})
        Return Not e.Handled
    End Function

    <Fact>
    Public Sub Mandantenfelder_nehmen_nur_die_Zeichen_ihres_Werts()
        Using frm As New FrmBestand
            Assert.False(nimmt(frm, "txtMandantWaisenEA", "a"c))
            Assert.True(nimmt(frm, "txtMandantWaisenEA", "7"c))
            Assert.False(nimmt(frm, "txtMandantWaisenEA", ","c))
            Assert.True(nimmt(frm, "txtMandantZinsVers", ","c, "5"))
            Assert.False(nimmt(frm, "txtMandantZinsVers", ","c, "5,5"))
            ' Die Mandanten-Id setzt nur das Programm.
            Assert.False(nimmt(frm, "txt_mp_MandantId", "7"c))
        End Using
    End Sub

    <Fact>
    Public Sub Personenfelder_nehmen_keine_Buchstaben()
        Using frm As New FrmBestand
            Assert.False(nimmt(frm, "txtArWert", "a"c))
            Assert.True(nimmt(frm, "txtArWert", "3"c))
            Assert.False(nimmt(frm, "txtArWert", "-"c))
            Assert.True(nimmt(frm, "txtPersonZinsFuss", "-"c))
            Assert.False(nimmt(frm, "txtAnzZahlungen", "b"c))
            Assert.False(nimmt(frm, "txtRenteBis", "a"c))
            Assert.False(nimmt(frm, "txtBruttoTz", "a"c))
            Assert.False(nimmt(frm, "txtVertragsDatum", ","c))
        End Using
    End Sub

    <Fact>
    Public Sub Zoom_skaliert_von_100_Prozent_aus()
        Using frm As New FrmBestand
            Dim feld As Control = frm.Controls.Find("txtGebDat", True).Single()
            Dim breite As Integer = feld.Width
            frm.mnuZoom150.PerformClick()
            Assert.Equal(CInt(breite * 1.5), feld.Width)
            frm.mnuZoom100.PerformClick()
            Assert.Equal(breite, feld.Width)
        End Using
    End Sub

    <Fact>
    Public Sub Wertart_Prozent_sperrt_den_Vektor_der_Hinterbliebenenrente()
        Using frm As New FrmBestand
            Dim wertArt As ComboBox = frm.Controls.Find("cmbArhWertArt", True).Single()
            wertArt.SelectedItem = "%"
            Assert.False(frm.btnAltersHinterBliebenenRente.Enabled)
            wertArt.SelectedItem = "EUR"
            Assert.True(frm.btnAltersHinterBliebenenRente.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Menue_EAkte_zeigt_die_Akte_des_gewaehlten_Mandanten()
        Using frm As New FrmBestand
            frm.Controls.Find("txt_mp_MandantId", True).Single().Text = "1"
            ' Eine Auswahl hat die Liste erst, wenn sie angelegt ist.
            Assert.NotEqual(IntPtr.Zero, frm.lstMandanten.Handle)
            frm.lstMandanten.Items.Add("1").Selected = True
            Assert.Equal(1, frm.lstMandanten.SelectedItems.Count)
            frm.mnuMandantEAkte.PerformClick()
            Assert.Equal("TabPageEAkte", frm.tabControl1.SelectedTab.Name)
        End Using
    End Sub

End Class
