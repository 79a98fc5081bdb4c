Imports System.Reflection
Imports System.Windows.Forms
Imports HPR6

''' <summary>
''' Eine neue Person nach einer geöffneten und die Optionsseite, im Hauptfenster wie beim Start (StartTests,
''' Meldungsfenster werden bestätigt).
''' </summary>
Public Class NeuePersonOptionenTests

    ''' <summary>
    ''' Die neue Zeile trägt die Vorgaben der Datenbank (Ja/Nein ist Nein), fillPnlPerson läuft durch: nichts bleibt von
    ''' der vorigen Person, die Einheiten der Leistungen stehen auf EUR.
    ''' </summary>
    <Fact>
    Public Sub Neue_Person_nach_einer_Person_beginnt_leer()
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                frm.lstPersonen.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = "Muster, Max").Selected = True
                GetType(FrmBestand).GetMethod("showPerson", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing)
                Assert.Equal("%", FensterSeitenTests.feld(frm, "cmbHrWertArt").Text)

                frm.mnuPersonNeu.PerformClick()

                Assert.Equal("", FensterSeitenTests.feld(frm, "txtPersonNummer").Text)
                Assert.Equal("", FensterSeitenTests.feld(frm, "cmbGeschlecht").Text)
                Assert.Equal("", FensterSeitenTests.feld(frm, "txtArWert").Text)
                Assert.False(DirectCast(FensterSeitenTests.feld(frm, "chkHrJN"), CheckBox).Checked)
                Assert.Equal("EUR", FensterSeitenTests.feld(frm, "cmbHrWertArt").Text)
                Assert.False(CBool(frm.mdsPersonen.DataTable("Person").Rows(0)("AbgangAusBv")))
            End Sub, True)
        Assert.DoesNotContain(meldungen, Function(m) m.StartsWith("Fehler"))
    End Sub

    ''' <summary>Das Druckmenü hat die Einträge, deren Nummer My.Settings.mnuPrint hält; die Optionen danach gelten.</summary>
    <Fact>
    Public Sub Optionen_zeigen_Druckmenue_und_die_folgenden_Einstellungen()
        Try
            StartTests.imHauptfenster(
                Sub(frm)
                    HPR6.My.Settings.mnuPrint = "1"
                    HPR6.My.Settings.relevanteBerichte = True
                    frm.mnuOptionen.PerformClick()

                    Dim druckmenue As ComboBox = FensterSeitenTests.feld(frm, "cmbMnuPrint")
                    Assert.Equal({"Druckvorschau", "Drucken"}, druckmenue.Items.Cast(Of String))
                    Assert.Equal(1, druckmenue.SelectedIndex)
                    Assert.True(frm.chkNurRelevanteBerichte.Checked)
                End Sub, True)
        Finally
            HPR6.My.Settings.Reset()
        End Try
    End Sub

End Class
