Imports System.Reflection
Imports HPR6

''' <summary>
''' Teile, die das Hauptfenster aus anderen Dateien bezieht: die Aktualisierungsprüfung liest
''' update.xml in die Klassen Version und Message (modUpdate), und LateBinding lädt den
''' CrystalReportsViewer so, wie ReportViewer es tut; dazu das Ziehen aus der Personenliste und die Freigabe eines Dialogs des
''' Hauptfensters nach dem Schließen.
''' </summary>
Public Class HauptfensterTests

    <Fact>
    Public Sub Updatedatei_liefert_Version_und_Nachricht_zum_Schluessel()
        Dim datei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString & "update.xml")
        File.WriteAllText(datei,
            "<update xmlns=""http://tempuri.org/update.xsd"">" &
            "<versions>" &
            "<version><name>fr</name><id>6.5.1</id><description>Programm</description></version>" &
            "<version><name>reports</name><id>42</id><description>Neue Berichte</description></version>" &
            "</versions>" &
            "<messages><message><name>fr</name><title>Hinweis</title><description>Text</description><link>https://example.org/info</link></message></messages>" &
            "</update>")
        Try
            Dim url As String = New Uri(datei).AbsoluteUri
            Dim reports As Version = modUpdate.getVersion(UpdateName.reports, url)
            Assert.Equal("42", reports.id)
            Assert.Equal("Neue Berichte", reports.description)

            Dim nachricht As Message = modUpdate.getMessage(UpdateName.fr, url)
            Assert.Equal("Hinweis", nachricht.title)
            Assert.Equal("https://example.org/info", nachricht.link)

            ' Ein Schlüssel ohne Eintrag gibt Nothing.
            Assert.Null(modUpdate.getVersion(UpdateName.hnDB, url))
        Finally
            File.Delete(datei)
        End Try
    End Sub

    <Fact>
    Public Sub LateBinding_nimmt_einzelne_Argumente_fuer_Konstruktor_und_Methode()
        ' HPR6 läuft aus seinem Programmordner; dort liegt CrystalReportsViewer.dll.
        Directory.SetCurrentDirectory(AppContext.BaseDirectory)
        Dim lb As New LateBinding("CrystalReportsViewer.dll")
        Dim version As Object = lb.LoadClass("CrystalReportsViewer.HPRVersion", "6.5.0", "1.0.4", "1.0.9")
        Assert.NotNull(version)
        Assert.Equal("1.0.4", lb.LoadMethod("CrystalReportsViewer.HPRVersion", version, "getKern"))
    End Sub

    ''' <summary>
    ''' Der Zeiger verlässt die Personenliste ohne gedrückte Taste: das beginnt kein Ziehen, das unter Mono bis zum nächsten
    ''' Klick bliebe und ihn schluckte. Ein Ziehen beginnt, wenn der Anwender eine Person mit gedrückter Taste zieht (ItemDrag).
    ''' </summary>
    <Fact>
    Public Sub Verlassen_der_Personenliste_beginnt_kein_Ziehen()
        Dim verlassen As New Threading.Thread(
            Sub()
                Using frm As New FrmBestand
                    ' Ziehen kann nur eine angelegte Liste.
                    If frm.lstPersonen.Handle <> IntPtr.Zero Then
                        GetType(Windows.Forms.Control).GetMethod("OnMouseLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.lstPersonen, {EventArgs.Empty})
                    End If
                End Using
            End Sub)
        verlassen.IsBackground = True
        verlassen.SetApartmentState(Threading.ApartmentState.STA)
        verlassen.Start()
        Assert.True(verlassen.Join(TimeSpan.FromSeconds(10)), "Das Verlassen der Liste beginnt ein Ziehen")
    End Sub

    ''' <summary>
    ''' Bestand › Ermittlung Zinsanteil Variante Vorjahr: nach dem Schließen ist der Dialog freigegeben. Sonst baut ihn unter
    ''' Mono der Finalizer-Thread ab, beim Beenden (GC.Collect im FormClosing) neben dem Schließen des Hauptfensters.
    ''' </summary>
    <Fact>
    Public Sub Zinsanteil_Dialog_ist_nach_dem_Schliessen_freigegeben()
        Dim dialog As Windows.Forms.Form = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                Dim schliessen As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
                AddHandler schliessen.Tick,
                    Sub()
                        For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.OfType(Of frmZinsausweis).ToList
                            dialog = f
                            f.Close()
                        Next
                    End Sub
                GetType(FrmBestand).GetMethod("mnuBerechnungZA_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {Nothing, EventArgs.Empty})
                schliessen.Dispose()
            End Sub)
        Assert.NotNull(dialog)
        Assert.True(dialog.IsDisposed)
    End Sub

End Class
