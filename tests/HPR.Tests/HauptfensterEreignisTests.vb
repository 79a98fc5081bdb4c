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
        ' Find searches nested containers too, and Single throws when the name is missing or
        ' appears twice, so a renamed field fails here instead of passing by accident.
        Dim tb As Control = frm.Controls.Find(feld, True).Single()
        ' The field gets its content before the key arrives, because some handlers decide by what
        ' is already typed; for example, a second comma is refused only when "5,5" is already
        ' there.
        tb.Text = text
        Dim e As New KeyPressEventArgs(zeichen)
        ' OnKeyPress is protected on Control, so it is called through reflection. It raises
        ' KeyPress to the handlers wired in the constructor, and a handler that rejects the
        ' character sets Handled on this same args object.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, {e})
        ' An accepting handler leaves Handled False, so the result is True.
        Return Not e.Handled
    End Function

    <Fact>
    Public Sub Mandantenfelder_nehmen_nur_die_Zeichen_ihres_Werts()
        ' The form is only constructed and never shown, so these checks need nothing more than the
        ' handlers attached during construction.
        Using frm As New FrmBestand
            Assert.False(nimmt(frm, "txtMandantWaisenEA", "a"c))
            Assert.True(nimmt(frm, "txtMandantWaisenEA", "7"c))
            ' Digits pass but a comma is refused, so this field takes whole numbers only.
            Assert.False(nimmt(frm, "txtMandantWaisenEA", ","c))
            ' With "5" in the field, one comma is accepted as a decimal separator.
            Assert.True(nimmt(frm, "txtMandantZinsVers", ","c, "5"))
            ' With "5,5" already in the field, a second comma is refused.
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
            ' A minus sign is refused here but accepted in the interest field on the next line, so
            ' the key filters differ from field to field.
            Assert.False(nimmt(frm, "txtArWert", "-"c))
            Assert.True(nimmt(frm, "txtPersonZinsFuss", "-"c))
            Assert.False(nimmt(frm, "txtAnzZahlungen", "b"c))
            Assert.False(nimmt(frm, "txtRenteBis", "a"c))
            Assert.False(nimmt(frm, "txtBruttoTz", "a"c))
            ' The date field refuses a comma.
            Assert.False(nimmt(frm, "txtVertragsDatum", ","c))
        End Using
    End Sub

    <Fact>
    Public Sub Zoom_skaliert_von_100_Prozent_aus()
        Using frm As New FrmBestand
            Dim feld As Control = frm.Controls.Find("txtGebDat", True).Single()
            ' The starting width is the 100 % reference for both zoom steps.
            Dim breite As Integer = feld.Width
            frm.mnuZoom150.PerformClick()
            ' CInt rounds the scaled value, so a width of 100 becomes 150.
            Assert.Equal(CInt(breite * 1.5), feld.Width)
            frm.mnuZoom100.PerformClick()
            ' Going back to 100 % must give the exact starting width, so the 150 % step must leave
            ' no rounding residue behind.
            Assert.Equal(breite, feld.Width)
        End Using
    End Sub

    <Fact>
    Public Sub Wertart_Prozent_sperrt_den_Vektor_der_Hinterbliebenenrente()
        Using frm As New FrmBestand
            Dim wertArt As ComboBox = frm.Controls.Find("cmbArhWertArt", True).Single()
            ' Setting SelectedItem raises the selection change at once, and that handler sets the
            ' button state. This only works if "%" and "EUR" are items of the combo; otherwise the
            ' selection does not change.
            wertArt.SelectedItem = "%"
            Assert.False(frm.btnAltersHinterBliebenenRente.Enabled)
            wertArt.SelectedItem = "EUR"
            Assert.True(frm.btnAltersHinterBliebenenRente.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Menue_EAkte_zeigt_die_Akte_des_gewaehlten_Mandanten()
        Using frm As New FrmBestand
            ' The id field and a selected list item together give the menu a mandant to open the
            ' file for.
            frm.Controls.Find("txt_mp_MandantId", True).Single().Text = "1"
            ' Eine Auswahl hat die Liste erst, wenn sie angelegt ist.
            Assert.NotEqual(IntPtr.Zero, frm.lstMandanten.Handle)
            ' Items.Add returns the new ListViewItem, so it can be selected in the same
            ' expression.
            frm.lstMandanten.Items.Add("1").Selected = True
            ' This guards the precondition: without a real selection the menu check below would
            ' test something else.
            Assert.Equal(1, frm.lstMandanten.SelectedItems.Count)
            frm.mnuMandantEAkte.PerformClick()
            ' Success is judged by the name of the selected tab page.
            Assert.Equal("TabPageEAkte", frm.tabControl1.SelectedTab.Name)
        End Using
    End Sub

    Private Shared Sub rufe(ByVal ctl As Object, ByVal methode As String, ByVal e As EventArgs)
        ' Public and non-public instance methods are both found. GetMethod returns Nothing for an
        ' unknown name and throws on overloads with that name.
        Dim m As MethodInfo = ctl.GetType.GetMethod(methode, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        ' Parameterless methods such as showPerson are invoked with Nothing; all others get e as
        ' their single argument.
        m.Invoke(ctl, If(m.GetParameters.Length = 0, Nothing, {e}))
    End Sub

    Private Shared Sub waehlePerson(ByVal frm As FrmBestand, ByVal nr As String)
        ' First throws when no item has this text, so the person number must exist in the sample
        ' data.
        frm.lstPersonen.Items.Cast(Of ListViewItem).First(Function(i) i.Text = nr).Selected = True
        ' showPerson is private; calling it after the selection does what a click in the list
        ' does.
        rufe(frm, "showPerson", Nothing)
    End Sub

    ''' <summary>
    ''' Programm › Beenden gleich nach dem Start: Mono prüft beim Schließen jedes Feld, auch das leere Endalter der
    ''' Rechengrundlagen; danach speichert FrmBestand_FormClosing die Systemparameter.
    ''' </summary>
    <Fact>
    Public Sub Beenden_nach_dem_Start_speichert_die_Systemparameter()
        Dim bestand As String = ""
        Dim beendet As Boolean
        Dim fehler As Exception = Nothing
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                ' The database path is read inside the window callback, while the program still
                ' holds it, so the file can be reopened after exit.
                bestand = GlobalVars.DATA_MDB
                ' A marker value is written before exit; finding it in the file later proves that
                ' closing saved the system parameters.
                sysparFNC.setSysPar("JubiAllg", "I")
                ' Ausnahmen im Nachrichtenweg des Fensters fängt Mono und meldet sie hier
                Dim melde As Threading.ThreadExceptionEventHandler = Sub(s, e) fehler = e.Exception
                ' The handler is attached only around the click and removed right after, so it
                ' does not catch exceptions from other tests.
                AddHandler Application.ThreadException, melde
                frm.mnuProgrammBeenden.PerformClick()
                RemoveHandler Application.ThreadException, melde
                ' Closing clears the global main-window reference, so Nothing here shows that the
                ' exit really ran.
                beendet = frmBestandFunc.globFrmBestand Is Nothing
            End Sub, True)
        Assert.Empty(meldungen)
        Assert.Null(fehler)
        Assert.True(beendet)
        ' The SQLite file is opened directly, apart from the program's own connection, which is
        ' gone by now.
        Using cn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & bestand), cmd As Mono.Data.Sqlite.SqliteCommand = cn.CreateCommand
            cn.Open()
            cmd.CommandText = "SELECT Wert FROM syspar WHERE Code='JubiAllg'"
            Assert.Equal("I", CStr(cmd.ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub Endalter_unter_dem_Aktivenendalter_wird_korrigiert()
        Using frm As New FrmBestand
            Dim rentEnd As Control = frm.Controls.Find("Berech_RentEnd", True).Single()
            ' The active end age is 65 and the pensioner end age is set to 60, below it.
            frm.Controls.Find("Berech_AktEnd", True).Single().Text = "65"
            rentEnd.Text = "60"
            ' Das Rentnerendalter zeigt nur eine Version mit showRentnerEndalter (Lizenz).
            PrConst.showRentnerEndalter = True
            Try
                ' Calling OnValidating does what leaving the field does and runs the correcting
                ' handler.
                rufe(rentEnd, "OnValidating", New System.ComponentModel.CancelEventArgs)
            Finally
                PrConst.showRentnerEndalter = False
            End Try
            ' The example traces as 60 < 65, so the value becomes one above the active end age,
            ' which is 66.
            Assert.Equal("66", rentEnd.Text)
        End Using
    End Sub

    ''' <summary>Die Bestandsberechnung (hinter der Editionsprüfung) zeigt „Daten werden gelesen.“ im Meldungsfeld, ohne Fenster.</summary>
    <Fact>
    Public Sub Bestandsberechnung_meldet_das_Lesen_im_Meldungsfeld()
        Dim texte As New List(Of String)
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                ' Every text change is recorded in order, because the message is cleared again
                ' before the callback returns.
                AddHandler frm.StatusStripMeldung.TextChanged, Sub() texte.Add(frm.StatusStripMeldung.Text)
                ' glob_standard False gets the menu past the edition check. It is restored in
                ' Finally.
                GlobalVars.glob_standard = False
                Try
                    frm.mnuBestandBerechnen.PerformClick()
                Finally
                    GlobalVars.glob_standard = True
                End Try
            End Sub, True)
        Assert.Empty(meldungen)
        ' IndexOf finds the first occurrence. The next recorded text must be the cleared field; if
        ' the message were the last entry, the index access would throw.
        Dim i As Integer = texte.IndexOf("Daten werden gelesen.")
        ' On failure the joined sequence of texts shows what appeared instead.
        Assert.True(i >= 0 AndAlso texte(i + 1) = "", String.Join("|", texte))
    End Sub

    ''' <summary>Mit einem Benutzer der Benutzerverwaltung zeigt der Start die Anmeldeseite; nur das richtige Kennwort öffnet.</summary>
    <Fact>
    Public Sub Benutzeranmeldung_zeigt_die_Anmeldeseite_und_prueft_das_Kennwort()
        Dim sichtbar, nachFalschem, angemeldet As Boolean
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                ' A user row in ktab makes the start screen ask for a login.
                GlobalVars.hpr5Conn.CallSQL("INSERT INTO ktab (kn, kk, admin, rechnen, verwaltung) VALUES ('anna', 'geheim', True, True, True)")
                ' The start screen is rebuilt after the user exists, because the window was
                ' already built without one.
                frm.buildStartScreen()
                sichtbar = frm.txtKennWort.Visible AndAlso frm.btnKennwortEingabeOk.Visible
                frm.Controls.Find("txtKennWortName", True).Single().Text = "anna"
                frm.txtKennWort.Text = "falsch"
                frm.btnKennwortEingabeOk.PerformClick()
                ' After a wrong password the password page must still be shown.
                nachFalschem = frm.txtKennWort.Visible
                frm.txtKennWort.Text = "geheim"
                frm.btnKennwortEingabeOk.PerformClick()
                ' A successful login shows the main split view and the person list and hides the
                ' password field.
                angemeldet = frm.SplitContainer1.Visible AndAlso frm.lstPersonen.Visible AndAlso Not frm.txtKennWort.Visible
            End Sub, True)
        Assert.True(sichtbar)
        Assert.True(nachFalschem)
        Assert.True(angemeldet)
        ' Exactly one message is expected, and it comes from the wrong attempt.
        Assert.Equal({"Falsches Kennwort eingegeben."}, meldungen)
    End Sub

    ''' <summary>Eine Person aus der Personenliste auf einen Mandanten gezogen bietet dessen Menü zum Einfügen an.</summary>
    <Fact>
    Public Sub Person_auf_Mandant_ziehen_bietet_sie_zum_Einfuegen_an()
        Dim angebot As String = ""
        StartTests.imHauptfenster(
            Sub(frm)
                waehlePerson(frm, "1001")
                ' was lstPersonen.DoDragDrop mitgibt; Ziehen und Ablegen bekommt nur ein Steuerelement mit AllowDrop
                Dim e As New DragEventArgs(New DataObject(frm.lstPersonen.SelectedItems), 1, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                ' Only a control with AllowDrop gets drag events, so without it Effect stays None
                ' and the drop below is skipped.
                If frm.lstMandanten.AllowDrop Then rufe(frm.lstMandanten, "OnDragEnter", e)
                ' The drop runs only if DragEnter accepted the data with Copy.
                If e.Effect = DragDropEffects.Copy Then rufe(frm.lstMandanten, "OnDragDrop", e)
                frm.lstMandanten.Items(0).Selected = True
                ' The private method recomputes the context menu for the now selected mandant, and
                ' that sets the insert text.
                rufe(frm, "mandantenContextBerechtigungen", Nothing)
                angebot = frm.mnuMandantPersonenInsert.Text
            End Sub)
        Assert.Equal("Eine Person einfügen", angebot)
    End Sub

    ''' <summary>
    ''' Extras › Prüfung IR der TORLALIN-Variante (Flag, wie die Lizenz es setzt): die Bausteine der Person bis neun Jahre
    ''' nach der Zusage, mit den Verrentungsfaktoren des Bestands.
    ''' </summary>
    <Fact>
    Public Sub Pruefung_IR_zeigt_die_Bausteine_bis_neun_Jahre_nach_der_Zusage()
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                Dim sql = Sub(s As String) GlobalVars.hpr5Conn.CallSQL(s)
                ' Factor 100 for ages 50 to 70.
                sql("CREATE TABLE verrentungsfaktoren (age long, faktor single)")
                For alter As Integer = 50 To 70
                    sql("INSERT INTO verrentungsfaktoren (age, faktor) VALUES (" & alter & ", 100)")
                Next
                sql("CREATE TABLE bausteineTORLALIN (id counter primary key not null, persid long, datum varchar(10), baustein single, isMon bit, isAG bit, isPlanung bit)")
                ' Building blocks for person 1: 500 for 2023 and 520 for 2024.
                sql("INSERT INTO bausteineTORLALIN (persid, datum, baustein, isMon, isAG, isPlanung) VALUES (1, '2023', 500, False, True, False)")
                sql("INSERT INTO bausteineTORLALIN (persid, datum, baustein, isMon, isAG, isPlanung) VALUES (1, '2024', 520, False, True, False)")
                PrConst.TORLALINVersion = True
                Try
                    waehlePerson(frm, "1001")
                    ' With a grant in 2020, nine years after the grant is 2029, which ends the
                    ' listed years.
                    frm.Controls.Find("txtDatumZusage", True).Single().Text = "01.04.2020"
                    frm.mnuTORLALINCheckIR.PerformClick()
                Finally
                    PrConst.TORLALINVersion = False
                    ' closeDIHKberechnung runs in Finally, so whatever the check opened is closed
                    ' even when it throws.
                    TORLALIN.closeDIHKberechnung()
                End Try
            End Sub, True)
        ' erworben 1020, dazu 2025 bis 2029 je der Baustein von 2024 (Faktor 100)
        Dim erwartet As String = "Startwert: 1020" & Environment.NewLine & String.Concat(Enumerable.Range(2025, 5).Select(Function(j) " " & j & "   520" & Environment.NewLine)) & " = 3620"
        ' Single requires exactly one message, and TrimEnd drops the trailing line break. Worked
        ' numbers: 500 + 520 = 1020, then 5 × 520 = 2600, which gives 3620.
        Assert.Equal(erwartet, Assert.Single(meldungen).TrimEnd)
    End Sub

    ''' <summary>
    ''' Ein Mandant ohne Namen wird beim Speichern abgelehnt: die Meldung bleibt im Meldungsfeld neben dem Statustext stehen,
    ''' auch nachdem ScreenWait(False) den Statustext geleert hat.
    ''' </summary>
    <Fact>
    Public Sub Meldung_der_Pruefung_bleibt_nach_dem_Speichern_stehen()
        Dim meldung As String = Nothing, status As String = Nothing
        Dim meldungen As List(Of String) = StartTests.imHauptfenster(
            Sub(frm)
                frm.tabControl1.SelectTab("tabMandant")
                frm.Controls.Find("txt_mp_Name", True).Single().Text = ""
                ' save runs with an empty name on the mandant tab, so validation refuses it.
                frm.save()
                meldung = frm.StatusStripMeldung.Text
                ' Both status fields are read after save returns, after ScreenWait(False) has run.
                status = frm.StatusStripInfo.Text
            End Sub, True)
        Assert.Empty(meldungen)
        Assert.Equal("Bitte geben Sie einen Namen ein.", meldung)
        Assert.Equal("", status)
    End Sub

    ''' <summary>
    ''' Neustart mit Datenbank-Kennwort (Demo): die Kennwortseite zeigt kein Menü SQL-Server; nach dem Kennwort folgt es
    ''' der Lizenz (Schalter glob_SQLSERVER, wie die Lizenzprüfung ihn setzt).
    ''' </summary>
    <Fact>
    Public Sub Kennwortseite_zeigt_das_Menue_SQL_Server_erst_nach_der_Lizenz()
        Dim seite As String = "", vorher As Boolean = True, nachher As Boolean
        StartTests.imHauptfenster(
            Sub(frm)
                ' A database password makes a newly built window start on the password page.
                HPRSettings.datenBankKennWort = "geheim"
                Try
                    ' Using disposes the second window at the end, even if an assertion inside
                    ' throws.
                    Using neu As New FrmBestand
                        neu.Show()
                        seite = neu.tabControl1.SelectedTab.Name
                        ' Before the login the menu is not available, whatever the licence flag
                        ' says.
                        vorher = neu.MenuStrip1.Items("mnuSQLServer").Available
                        ' The flag is set between showing the page and entering the password, so
                        ' only the login step can make the menu follow it.
                        GlobalVars.glob_SQLSERVER = True
                        neu.txtKennWort.Text = "geheim"
                        neu.btnKennwortEingabeOk.PerformClick()
                        nachher = neu.MenuStrip1.Items("mnuSQLServer").Available
                    End Using
                Finally
                    GlobalVars.glob_SQLSERVER = False
                    HPRSettings.datenBankKennWort = ""
                    ' The global main-window reference is set back to the test's window, because
                    ' the second window may have replaced it.
                    frmBestandFunc.globFrmBestand = frm
                End Try
            End Sub)
        Assert.Equal("tabPageKennwortEingabe", seite)
        Assert.False(vorher)
        Assert.True(nachher)
    End Sub

    ''' <summary>Die Sperrsymbole der Statusleiste sind Bilder, ohne ihren Namen als Text.</summary>
    <Fact>
    Public Sub Sperrsymbole_der_Statusleiste_zeigen_ein_Bild_ohne_Namen()
        Using frm As New FrmBestand
            For Each name As String In {"StatusStripLockedIcon", "StatusStripUnlockedIcon"}
                Dim symbol As ToolStripItem = frm.StatusStrip1.Items(name)
                Assert.NotNull(symbol.Image)
                ' DisplayStyle Image hides any text, and the check below also requires that the
                ' text itself is empty.
                Assert.Equal(ToolStripItemDisplayStyle.Image, symbol.DisplayStyle)
                Assert.Equal("", symbol.Text)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' E-Akte › Datei öffnen, eine PDF, die schon im Archivordner liegt, mit „Speichern und entfernen“ archivieren: die
    ''' Zeile in elAkte nennt diese Datei, und das Schließen der Akte löscht sie nicht.
    ''' </summary>
    <Fact>
    Public Sub Datei_im_Archivordner_bleibt_die_archivierte_Datei()
        Dim archiv As String = Path.Combine(Path.GetTempPath(), "hprea" & Guid.NewGuid.ToString("N"))
        Dim datei As String = Path.Combine(archiv, "brief.pdf")
        ' A temporary archive folder holds a file with only a PDF header line.
        Directory.CreateDirectory(archiv)
        File.WriteAllText(datei, "%PDF-1.4")
        Dim zeilen As DataTable = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                ' The trailing slash makes the archive root a folder prefix that a file name is
                ' appended to.
                HauptfensterTests.eakteOeffnen(frm, archiv & "/")
                ' Der Anwender gibt im Dialog den Pfad ein und bestätigt jede Meldung.
                Dim anwender As New Timer With {.Interval = 100, .Enabled = True}
                AddHandler anwender.Tick,
                    Sub()
                        ' On each tick every modal form is handled: message boxes are closed, and
                        ' any other dialog gets the path and is confirmed.
                        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                            If f.GetType.Name = "MessageBoxForm" Then
                                f.Close()
                            Else
                                ' This assumes the dialog's focused control is its path field.
                                f.ActiveControl.Text = datei
                                f.AcceptButton.PerformClick()
                            End If
                        Next
                    End Sub
                BerechnungTests.klicke(frm, "tlEakteOpenFile")
                FensterSeitenTests.feld(frm, "txtEakteInhalt").Text = "Im Archiv"
                ' The content label must be set before saving, because the query below finds the
                ' row by it.
                BerechnungTests.klicke(frm, "tlEakteSaveRemove")
                Eakte.closeEA()
                ' The timer is disposed only after closeEA, so dialogs raised while the file view
                ' closes are still answered.
                anwender.Dispose()
                zeilen = New clsMultiDS("SELECT Pfad, Datei FROM elAkte WHERE Inhalt='Im Archiv'", "t", GlobalVars.hpr5Conn, False, Nothing, True).DataTable("t")
                GlobalVars.option_eakte = False
            End Sub)

        Assert.Equal(1, zeilen.Rows.Count)
        ' Pfad and Datei together must give the original file; backslashes are turned into slashes
        ' so the comparison works on either separator.
        Assert.Equal(datei, (zeilen.Rows(0)("Pfad") & zeilen.Rows(0)("Datei")).Replace("\", "/"))
        ' The file still exists after the file view closed.
        Assert.True(File.Exists(datei))
        Directory.Delete(archiv, True)
    End Sub

    ''' <summary>Ein Geburtsdatum vor 1900 wird gemeldet, sobald der Anwender das Feld Geburtsdatum verlässt.</summary>
    <Fact>
    Public Sub Geburtsdatum_vor_1900_wird_beim_Verlassen_gemeldet()
        Dim meldung As String = Nothing
        StartTests.imHauptfenster(
            Sub(frm)
                waehlePerson(frm, "1001")
                Dim gebDat As Control = frm.Controls.Find("txtGebDat", True).Single()
                gebDat.Text = "15.03.1850"
                ' Validating runs as it does when the field loses focus, and it writes the message
                ' into the status field.
                rufe(gebDat, "OnValidating", New System.ComponentModel.CancelEventArgs)
                meldung = frm.StatusStripMeldung.Text
            End Sub, True)
        Assert.Equal("Geburtsdatum ungültig!", meldung)
    End Sub

    ''' <summary>
    ''' Mit einem SQL-Server-Bestand, in dessen DBInfo die Optionen die Farbe Bezeichner gespeichert haben, malt der
    ''' Reiter einer geänderten Seite (showTabChanged) in der Farbe Hervorhebung, nicht in der Farbe Bezeichner.
    ''' </summary>
    <Fact>
    Public Sub Geaenderter_Reiter_ist_unter_SQL_Server_hervorgehoben()
        ' A random suffix of eight hex digits keeps each run's database name unique.
        Dim db As String = "HPRTest_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim verbindung = Function(name As String) As clsConn
                             ' The connection goes to a SQL Server on localhost, so this test
                             ' needs one that is reachable.
                             Dim login As New clsLogin("", "", "localhost", name, providerFactory.AdoNetProvider.SQLClient, "W")
                             Dim c As clsConn = login.GetConn
                             c.Provider = providerFactory.AdoNetProvider.SQLClient
                             ' The provider is set before SetConn so the connection string is used
                             ' with the SQLClient provider.
                             c.SetConn(login.GetConnStr)
                             Return c
                         End Function
        Dim master As clsConn = verbindung("master")
        ' CallSQL returns Nothing on success here, so a failing CREATE stops the test before
        ' anything changes.
        Assert.Null(master.CallSQL("CREATE DATABASE [" & db & "]", True))
        ' The global connection is saved and restored in Finally, because the form reads its
        ' settings through it.
        Dim vorher As clsConn = GlobalVars.hpr5Conn
        Dim farbe As Drawing.Color
        Try
            GlobalVars.hpr5Conn = verbindung(db)
            GlobalVars.hpr5Conn.CallSQL("CREATE TABLE [dbo].[DBInfo]([id] [bigint] IDENTITY(1,1) NOT NULL PRIMARY KEY,[Code] [varchar](100) NULL,[Wert] [varchar](100) NULL)", True)
            DBInfo.init(GlobalVars.hpr5Conn)
            ' White is stored as the label colour, so a correct result must differ from it.
            DBInfo.setDBInfo("FarbeBezeichner", CStr(Drawing.Color.White.ToArgb))
            ' The 20×20 bitmap serves as the drawing surface for the tab.
            Using frm As New FrmBestand, bild As New Drawing.Bitmap(20, 20), g As Drawing.Graphics = Drawing.Graphics.FromImage(bild)
                Dim tbc As TabControl = frm.Controls.Find("tbcErweiterungen", True).Single()
                ' wie FrmBestand_Load
                tbc.DrawMode = TabDrawMode.OwnerDrawFixed
                ' The first tab page is marked as changed, which should make it draw in the
                ' highlight colour.
                ValidatorModule.showTabChanged(tbc.TabPages(0), False)
                ' The draw rectangle covers the whole bitmap, so pixel 0,0 shows the tab's
                ' background.
                rufe(tbc, "OnDrawItem", New DrawItemEventArgs(g, tbc.Font, New Drawing.Rectangle(0, 0, 20, 20), 0, DrawItemState.None))
                farbe = bild.GetPixel(0, 0)
            End Using
        Finally
            ' DBInfo is closed before the connection is restored and the database is dropped, so
            ' nothing holds it open.
            DBInfo.closeDBInfo()
            GlobalVars.hpr5Conn = vorher
            master.CallSQL("DROP DATABASE [" & db & "]", True)
        End Try
        ' The expected colour is the highlight setting, under the name it has in the settings.
        Assert.Equal(HPR6.My.Settings.FarbeHevorhebung.ToArgb, farbe.ToArgb)
    End Sub

End Class
