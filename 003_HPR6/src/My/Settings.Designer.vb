Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "Funktion zum automatischen Speichern von My.Settings"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Mono schreibt einen Wert, der nie gesetzt wurde (die Vorgabe), leer in die user.config und liest ihn
        ''' danach als '' (Text) zurück; neu zugewiesen schreibt es ihn aus, so liest er sich als er selbst.
        ''' </summary>
        Protected Overrides Sub OnSettingsSaving(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs)
            For Each wert As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                If Not wert.IsDirty Then wert.PropertyValue = wert.PropertyValue
            Next
            MyBase.OnSettingsSaving(sender, e)
        End Sub
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Ansicht1")>  _
        Public Property Ansicht() As String
            Get
                Return CType(Me("Ansicht"),String)
            End Get
            Set
                Me("Ansicht") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property AngemeldeterBenutzer() As String
            Get
                Return CType(Me("AngemeldeterBenutzer"),String)
            End Get
            Set
                Me("AngemeldeterBenutzer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSAGEAbschlaege() As String
            Get
                Return CType(Me("BSSAGEAbschlaege"),String)
            End Get
            Set
                Me("BSSAGEAbschlaege") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSAGEHR() As String
            Get
                Return CType(Me("BSSAGEHR"),String)
            End Get
            Set
                Me("BSSAGEHR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSAGEIR() As String
            Get
                Return CType(Me("BSSAGEIR"),String)
            End Get
            Set
                Me("BSSAGEIR") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSAGEStg() As String
            Get
                Return CType(Me("BSSAGEStg"),String)
            End Get
            Set
                Me("BSSAGEStg") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSAnrGRV() As String
            Get
                Return CType(Me("BSSAnrGRV"),String)
            End Get
            Set
                Me("BSSAnrGRV") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSAnzahl() As String
            Get
                Return CType(Me("BSSAnzahl"),String)
            End Get
            Set
                Me("BSSAnzahl") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSFeuRenteAb() As String
            Get
                Return CType(Me("BSSFeuRenteAb"),String)
            End Get
            Set
                Me("BSSFeuRenteAb") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSFeuZurechnung() As String
            Get
                Return CType(Me("BSSFeuZurechnung"),String)
            End Get
            Set
                Me("BSSFeuZurechnung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSHBLFaktor() As String
            Get
                Return CType(Me("BSSHBLFaktor"),String)
            End Get
            Set
                Me("BSSHBLFaktor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSmindestAnr() As String
            Get
                Return CType(Me("BSSmindestAnr"),String)
            End Get
            Set
                Me("BSSmindestAnr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSmindestEintritt() As String
            Get
                Return CType(Me("BSSmindestEintritt"),String)
            End Get
            Set
                Me("BSSmindestEintritt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property BSSRenteAb() As String
            Get
                Return CType(Me("BSSRenteAb"),String)
            End Get
            Set
                Me("BSSRenteAb") = value
            End Set
        End Property
        
        '''<summary>
        '''Name der Installationsdatei der Crystal Reports Laufzeit (32 Bit) auf dem Download-Server des Herstellers.
        '''</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public ReadOnly Property CRLaufzeitDatei32() As String
            Get
                Return CType(Me("CRLaufzeitDatei32"),String)
            End Get
        End Property
        
        '''<summary>
        '''Name der Installationsdatei der Crystal Reports Laufzeit (64 Bit) auf dem Download-Server des Herstellers.
        '''</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public ReadOnly Property CRLaufzeitDatei64() As String
            Get
                Return CType(Me("CRLaufzeitDatei64"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property crxBeihilfe() As Boolean
            Get
                Return CType(Me("crxBeihilfe"),Boolean)
            End Get
            Set
                Me("crxBeihilfe") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property crxDruckdatum() As Boolean
            Get
                Return CType(Me("crxDruckdatum"),Boolean)
            End Get
            Set
                Me("crxDruckdatum") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property crxFavoriten() As String
            Get
                Return CType(Me("crxFavoriten"),String)
            End Get
            Set
                Me("crxFavoriten") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property crxGetrennt() As Boolean
            Get
                Return CType(Me("crxGetrennt"),Boolean)
            End Get
            Set
                Me("crxGetrennt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property crxGruppierung() As String
            Get
                Return CType(Me("crxGruppierung"),String)
            End Get
            Set
                Me("crxGruppierung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property crxJeMandant() As Boolean
            Get
                Return CType(Me("crxJeMandant"),Boolean)
            End Get
            Set
                Me("crxJeMandant") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property crxLebenserwartung() As Boolean
            Get
                Return CType(Me("crxLebenserwartung"),Boolean)
            End Get
            Set
                Me("crxLebenserwartung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property crxSeitenzahlen() As String
            Get
                Return CType(Me("crxSeitenzahlen"),String)
            End Get
            Set
                Me("crxSeitenzahlen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property crxUnterschiedsbetrag() As Boolean
            Get
                Return CType(Me("crxUnterschiedsbetrag"),Boolean)
            End Get
            Set
                Me("crxUnterschiedsbetrag") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property defaultNewSQLDB() As String
            Get
                Return CType(Me("defaultNewSQLDB"),String)
            End Get
            Set
                Me("defaultNewSQLDB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property eAkteSortIndex() As Integer
            Get
                Return CType(Me("eAkteSortIndex"),Integer)
            End Get
            Set
                Me("eAkteSortIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LightSteelBlue")>  _
        Public Property FarbeBezeichner() As Global.System.Drawing.Color
            Get
                Return CType(Me("FarbeBezeichner"),Global.System.Drawing.Color)
            End Get
            Set
                Me("FarbeBezeichner") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Control")>  _
        Public Property FarbeGruppe() As Global.System.Drawing.Color
            Get
                Return CType(Me("FarbeGruppe"),Global.System.Drawing.Color)
            End Get
            Set
                Me("FarbeGruppe") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Blue")>  _
        Public Property FarbeHevorhebung() As Global.System.Drawing.Color
            Get
                Return CType(Me("FarbeHevorhebung"),Global.System.Drawing.Color)
            End Get
            Set
                Me("FarbeHevorhebung") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Window")>  _
        Public Property FarbeHintergrund() As Global.System.Drawing.Color
            Get
                Return CType(Me("FarbeHintergrund"),Global.System.Drawing.Color)
            End Get
            Set
                Me("FarbeHintergrund") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property fileUni() As String
            Get
                Return CType(Me("fileUni"),String)
            End Get
            Set
                Me("fileUni") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property fr() As Boolean
            Get
                Return CType(Me("fr"),Boolean)
            End Get
            Set
                Me("fr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property frmBestandHeight() As Integer
            Get
                Return CType(Me("frmBestandHeight"),Integer)
            End Get
            Set
                Me("frmBestandHeight") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property frmBestandLeft() As Integer
            Get
                Return CType(Me("frmBestandLeft"),Integer)
            End Get
            Set
                Me("frmBestandLeft") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property frmBestandTop() As Integer
            Get
                Return CType(Me("frmBestandTop"),Integer)
            End Get
            Set
                Me("frmBestandTop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property frmBestandWidth() As Integer
            Get
                Return CType(Me("frmBestandWidth"),Integer)
            End Get
            Set
                Me("frmBestandWidth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0;0;0;0")>  _
        Public Property frmCrx() As String
            Get
                Return CType(Me("frmCrx"),String)
            End Get
            Set
                Me("frmCrx") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property frmVek() As String
            Get
                Return CType(Me("frmVek"),String)
            End Get
            Set
                Me("frmVek") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property grdErgebnis() As String
            Get
                Return CType(Me("grdErgebnis"),String)
            End Get
            Set
                Me("grdErgebnis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property IELogDatei() As String
            Get
                Return CType(Me("IELogDatei"),String)
            End Get
            Set
                Me("IELogDatei") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property IELogik() As String
            Get
                Return CType(Me("IELogik"),String)
            End Get
            Set
                Me("IELogik") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property IEText() As String
            Get
                Return CType(Me("IEText"),String)
            End Get
            Set
                Me("IEText") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property initialDirEakte() As String
            Get
                Return CType(Me("initialDirEakte"),String)
            End Get
            Set
                Me("initialDirEakte") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property InternetVersion() As String
            Get
                Return CType(Me("InternetVersion"),String)
            End Get
            Set
                Me("InternetVersion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastMessage() As String
            Get
                Return CType(Me("LastMessage"),String)
            End Get
            Set
                Me("LastMessage") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastReportsUpdate() As String
            Get
                Return CType(Me("LastReportsUpdate"),String)
            End Get
            Set
                Me("LastReportsUpdate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LetzteDatenbank() As String
            Get
                Return CType(Me("LetzteDatenbank"),String)
            End Get
            Set
                Me("LetzteDatenbank") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LetzteMandanten() As String
            Get
                Return CType(Me("LetzteMandanten"),String)
            End Get
            Set
                Me("LetzteMandanten") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LetztePersonen() As String
            Get
                Return CType(Me("LetztePersonen"),String)
            End Get
            Set
                Me("LetztePersonen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LetzterReport() As String
            Get
                Return CType(Me("LetzterReport"),String)
            End Get
            Set
                Me("LetzterReport") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LetzterReportM() As String
            Get
                Return CType(Me("LetzterReportM"),String)
            End Get
            Set
                Me("LetzterReportM") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LetzterReportP() As String
            Get
                Return CType(Me("LetzterReportP"),String)
            End Get
            Set
                Me("LetzterReportP") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property letztesDeckblatt() As String
            Get
                Return CType(Me("letztesDeckblatt"),String)
            End Get
            Set
                Me("letztesDeckblatt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property lstEakte() As String
            Get
                Return CType(Me("lstEakte"),String)
            End Get
            Set
                Me("lstEakte") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property lstMandanten() As String
            Get
                Return CType(Me("lstMandanten"),String)
            End Get
            Set
                Me("lstMandanten") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property lstPersonen() As String
            Get
                Return CType(Me("lstPersonen"),String)
            End Get
            Set
                Me("lstPersonen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property MandantSortIndex() As Integer
            Get
                Return CType(Me("MandantSortIndex"),Integer)
            End Get
            Set
                Me("MandantSortIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property mandantSortOrder() As String
            Get
                Return CType(Me("mandantSortOrder"),String)
            End Get
            Set
                Me("mandantSortOrder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property mnuPrint() As String
            Get
                Return CType(Me("mnuPrint"),String)
            End Get
            Set
                Me("mnuPrint") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property NeuerBestand() As String
            Get
                Return CType(Me("NeuerBestand"),String)
            End Get
            Set
                Me("NeuerBestand") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property NeuerImportExport() As Boolean
            Get
                Return CType(Me("NeuerImportExport"),Boolean)
            End Get
            Set
                Me("NeuerImportExport") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property PersonSortIndex() As Integer
            Get
                Return CType(Me("PersonSortIndex"),Integer)
            End Get
            Set
                Me("PersonSortIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property PinnedList() As String
            Get
                Return CType(Me("PinnedList"),String)
            End Get
            Set
                Me("PinnedList") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property printZinsausweis() As String
            Get
                Return CType(Me("printZinsausweis"),String)
            End Get
            Set
                Me("printZinsausweis") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RecentList() As String
            Get
                Return CType(Me("RecentList"),String)
            End Get
            Set
                Me("RecentList") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property relevanteBerichte() As Boolean
            Get
                Return CType(Me("relevanteBerichte"),Boolean)
            End Get
            Set
                Me("relevanteBerichte") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ReportsDesc() As String
            Get
                Return CType(Me("ReportsDesc"),String)
            End Get
            Set
                Me("ReportsDesc") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ScannerName() As String
            Get
                Return CType(Me("ScannerName"),String)
            End Get
            Set
                Me("ScannerName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property SettingsUpgraded() As Boolean
            Get
                Return CType(Me("SettingsUpgraded"),Boolean)
            End Get
            Set
                Me("SettingsUpgraded") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property showTechnRentner() As Boolean
            Get
                Return CType(Me("showTechnRentner"),Boolean)
            End Get
            Set
                Me("showTechnRentner") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ShowScannerDialog() As Boolean
            Get
                Return CType(Me("ShowScannerDialog"),Boolean)
            End Get
            Set
                Me("ShowScannerDialog") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("200")>  _
        Public Property SplitterDistance1() As Integer
            Get
                Return CType(Me("SplitterDistance1"),Integer)
            End Get
            Set
                Me("SplitterDistance1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("300")>  _
        Public Property SplitterDistance2() As Integer
            Get
                Return CType(Me("SplitterDistance2"),Integer)
            End Get
            Set
                Me("SplitterDistance2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property SQLNetDrive() As String
            Get
                Return CType(Me("SQLNetDrive"),String)
            End Get
            Set
                Me("SQLNetDrive") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property useBarwerte() As Boolean
            Get
                Return CType(Me("useBarwerte"),Boolean)
            End Get
            Set
                Me("useBarwerte") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property windowState() As Integer
            Get
                Return CType(Me("windowState"),Integer)
            End Get
            Set
                Me("windowState") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://updates.example/download/updates/")>  _
        Public ReadOnly Property updateRootPath() As String
            Get
                Return CType(Me("updateRootPath"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://downloads.example/download/updates/files/")>  _
        Public ReadOnly Property downloadRootPath() As String
            Get
                Return CType(Me("downloadRootPath"),String)
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
