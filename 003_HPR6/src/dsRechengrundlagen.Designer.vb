'''<summary>
'''Die Rechengrundlagen eines Gutachtens für die Berichte (DSToFRX.fillRechengrundlagen):
'''eine Zeile Global, je Mandant eine Zeile Mandant, je Person eine Zeile Person und der Flexizins (zinsVektor).
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
 Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Public Class dsRechengrundlagen
    Inherits Global.System.Data.DataSet
    
    Private tableGlobal As _GlobalDataTable
    
    Private tableMandant As MandantDataTable
    
    Private tablePerson As PersonDataTable
    
    Private tableFlexizins As FlexizinsDataTable
    
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    Public ReadOnly Property _Global() As _GlobalDataTable
        Get
            Return Me.tableGlobal
        End Get
    End Property
    
    Public ReadOnly Property Mandant() As MandantDataTable
        Get
            Return Me.tableMandant
        End Get
    End Property
    
    Public ReadOnly Property Person() As PersonDataTable
        Get
            Return Me.tablePerson
        End Get
    End Property
    
    Public ReadOnly Property Flexizins() As FlexizinsDataTable
        Get
            Return Me.tableFlexizins
        End Get
    End Property
    
    Private Sub InitClass()
        Me.DataSetName = "dsRechengrundlagen"
        Me.Prefix = ""
        Me.EnforceConstraints = true
        Me.tableGlobal = New _GlobalDataTable()
        MyBase.Tables.Add(Me.tableGlobal)
        Me.tableMandant = New MandantDataTable()
        MyBase.Tables.Add(Me.tableMandant)
        Me.tablePerson = New PersonDataTable()
        MyBase.Tables.Add(Me.tablePerson)
        Me.tableFlexizins = New FlexizinsDataTable()
        MyBase.Tables.Add(Me.tableFlexizins)
    End Sub
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Public Class _GlobalDataTable
        Inherits Global.System.Data.TypedTableBase(Of GlobalRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Global"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        Public Function NewGlobalRow() As GlobalRow
            Return CType(Me.NewRow,GlobalRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New GlobalRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(GlobalRow)
        End Function
        
        Private Sub InitClass()
            MyBase.Columns.Add("ID", GetType(Integer))
            MyBase.Columns.Add("Bewertungsverfahren", GetType(String))
            MyBase.Columns.Add("Bewertungsverfahren_ATZ", GetType(String))
            MyBase.Columns.Add("Jubiläumsrückstellung", GetType(String))
            MyBase.Columns.Add("Zins_Pensionsrückstellung", GetType(String))
            MyBase.Columns.Add("Zins_Vergleichsberechnung_7_Jahre", GetType(String))
            MyBase.Columns.Add("Zins_Beihilfe", GetType(String))
            MyBase.Columns.Add("Zins_Altersteilzeit", GetType(String))
            MyBase.Columns.Add("Finanzierungsbeginn", GetType(String))
            MyBase.Columns.Add("ratierlich", GetType(String))
            MyBase.Columns.Add("Zins_Jubiläumsrückstellung", GetType(String))
            MyBase.Columns.Add("Rentendynamik", GetType(String))
            MyBase.Columns.Add("Gehaltstrend", GetType(String))
            MyBase.Columns.Add("Gehaltstrend_beeinflusst_Jubiläumszusagen", GetType(String))
            MyBase.Columns.Add("Gehaltstrend_beeinflusst_Altersteilzeit", GetType(String))
            MyBase.Columns.Add("Höchstalter_Fluktuation", GetType(String))
            MyBase.Columns.Add("Beihilfe", GetType(String))
            MyBase.Columns.Add("Jubiläumszusagen", GetType(String))
            MyBase.Columns.Add("Fluktuation", GetType(String))
            MyBase.Columns.Add("Fluktualtionswahrscheinlichkeit", GetType(String))
            MyBase.Columns.Add("Beihilfe_muss_erdient_werden", GetType(String))
            MyBase.Columns.Add("Kürzung_der_Versorgungszusage", GetType(String))
            MyBase.Columns.Add("Genauigkeit_Alter", GetType(String))
            MyBase.Columns.Add("_Anrechnungs_ges__Rente", GetType(String))
            MyBase.Columns.Add("_Anspruchsgewichung_1_Jahr", GetType(String))
            MyBase.Columns.Add("_Anzahl_Zahlungen_p_a_", GetType(String))
            MyBase.Columns.Add("Einmalaufwand_nach_Freistellung", GetType(String))
            MyBase.Columns.Add("Beihilfetarif", GetType(String))
            MyBase.Columns.Add("Besoldungstabelle", GetType(String))
            MyBase.Columns.Add("Bilanzmonat", GetType(String))
            MyBase.Columns.Add("Bundesland", GetType(String))
            MyBase.Columns.Add("Dominianz_Finanzierungsbeginn", GetType(String))
            MyBase.Columns.Add("_Ermittlung_ges__rente", GetType(String))
            MyBase.Columns.Add("Gehaltstrend_und_Rententrend_beeinflussen_die_Beihilfe", GetType(String))
            MyBase.Columns.Add("Gehaltstrend_wird_bei_ehemalig_Aktiven_fortentwickelt", GetType(String))
            MyBase.Columns.Add("_Hinterbl_Versorgungssatz", GetType(String))
            MyBase.Columns.Add("Mindestversorgung_beachten", GetType(String))
            MyBase.Columns.Add("Aktivenendalter", GetType(String))
            MyBase.Columns.Add("Endalter_Feuerwehrbeamter", GetType(String))
            MyBase.Columns.Add("_Anhebung_abschlagsfreies_Ruhestandseintrittsalter_wg__Dienstunfähigkeit", GetType(String))
            MyBase.Columns.Add("Richttafeln", GetType(String))
            MyBase.Columns.Add("Rentenumlagefaktor", GetType(String))
            MyBase.Columns.Add("Berechnungsstichtag", GetType(String))
            MyBase.Columns.Add("Maximalanrechnung_GRV", GetType(String))
            MyBase.Columns.Add("Waisenendalter", GetType(String))
            MyBase.Columns.Add("_45_ruhegehaltsfähige_DJ_beachten", GetType(String))
            MyBase.Columns.Add("Amtszeitregelung_Beamter_auf_Zeit_beachten", GetType(String))
            MyBase.Columns.Add("Altersverschiebung", GetType(String))
            MyBase.Columns.Add("Gehaltstrend_beeinflusst_Kapitalzusage", GetType(String))
        End Sub
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Public Class MandantDataTable
        Inherits Global.System.Data.TypedTableBase(Of MandantRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Mandant"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        Public Function NewMandantRow() As MandantRow
            Return CType(Me.NewRow,MandantRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MandantRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MandantRow)
        End Function
        
        Private Sub InitClass()
            MyBase.Columns.Add("ID", GetType(Integer))
            MyBase.Columns.Add("Glid", GetType(Integer))
            MyBase.Columns.Add("MandantMitglied", GetType(String))
            MyBase.Columns.Add("MandantName", GetType(String))
            MyBase.Columns.Add("Bilanzmonat", GetType(String))
            MyBase.Columns.Add("Gutachten_Textnummer", GetType(String))
            MyBase.Columns.Add("Bundesland", GetType(String))
            MyBase.Columns.Add("Aktivenendalter", GetType(String))
            MyBase.Columns.Add("Waisenendalter", GetType(String))
            MyBase.Columns.Add("Zins_bei_HGB", GetType(String))
            MyBase.Columns.Add("Zins_Versorgung", GetType(String))
            MyBase.Columns.Add("_Anrechnung_ges__Rente", GetType(String))
            MyBase.Columns.Add("_Anzahl_Zahlungen_p_a_", GetType(String))
            MyBase.Columns.Add("_Hinterbl_Versorgungssatz", GetType(String))
            MyBase.Columns.Add("Zins_ATZ", GetType(String))
            MyBase.Columns.Add("Zins_Beihilfe", GetType(String))
            MyBase.Columns.Add("Finanzierungsbeginn_HGB", GetType(String))
            MyBase.Columns.Add("Bewertungsverfahren", GetType(String))
        End Sub
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Public Class PersonDataTable
        Inherits Global.System.Data.TypedTableBase(Of PersonRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Person"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        Public Function NewPersonRow() As PersonRow
            Return CType(Me.NewRow,PersonRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New PersonRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(PersonRow)
        End Function
        
        Private Sub InitClass()
            MyBase.Columns.Add("ID", GetType(Integer))
            MyBase.Columns.Add("MID", GetType(Integer))
            MyBase.Columns.Add("PersonNr", GetType(String))
            MyBase.Columns.Add("PersonName", GetType(String))
            MyBase.Columns.Add("_Zins_Vers_", GetType(String))
            MyBase.Columns.Add("_Anzahl_Zahlung_p_a_", GetType(String))
            MyBase.Columns.Add("Aktivenendalter", GetType(String))
            MyBase.Columns.Add("Anrechnungsjahre_GRV", GetType(String))
            MyBase.Columns.Add("_Anrechnungsjahre_GRV_in__", GetType(String))
            MyBase.Columns.Add("Beteiligungsfaktor", GetType(String))
            MyBase.Columns.Add("Finanzierungsbeginn", GetType(String))
            MyBase.Columns.Add("Geburtsdatum_Partner", GetType(String))
            MyBase.Columns.Add("Zins_ATZ", GetType(String))
            MyBase.Columns.Add("Anzahl_Zahlungen_ATZ", GetType(String))
            MyBase.Columns.Add("_Hinterbl_Versorgungssatz", GetType(String))
            MyBase.Columns.Add("_Rentendynamik_in__", GetType(String))
        End Sub
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Public Class FlexizinsDataTable
        Inherits Global.System.Data.TypedTableBase(Of FlexizinsRow)
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Flexizins"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        Public Function NewFlexizinsRow() As FlexizinsRow
            Return CType(Me.NewRow,FlexizinsRow)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New FlexizinsRow(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(FlexizinsRow)
        End Function
        
        Private Sub InitClass()
            MyBase.Columns.Add("ID", GetType(Integer))
            MyBase.Columns.Add("Jahr", GetType(Integer))
            MyBase.Columns.Add("Zins", GetType(Double))
            MyBase.Columns.Add("Zins2", GetType(Double))
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GlobalRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property ID() As Integer
            Get
                Return CType(Me("ID"),Integer)
            End Get
            Set
                Me("ID") = value
            End Set
        End Property
        
        Public Property Bewertungsverfahren() As String
            Get
                Return CType(Me("Bewertungsverfahren"),String)
            End Get
            Set
                Me("Bewertungsverfahren") = value
            End Set
        End Property
        
        Public Property Bewertungsverfahren_ATZ() As String
            Get
                Return CType(Me("Bewertungsverfahren_ATZ"),String)
            End Get
            Set
                Me("Bewertungsverfahren_ATZ") = value
            End Set
        End Property
        
        Public Property Jubiläumsrückstellung() As String
            Get
                Return CType(Me("Jubiläumsrückstellung"),String)
            End Get
            Set
                Me("Jubiläumsrückstellung") = value
            End Set
        End Property
        
        Public Property Zins_Pensionsrückstellung() As String
            Get
                Return CType(Me("Zins_Pensionsrückstellung"),String)
            End Get
            Set
                Me("Zins_Pensionsrückstellung") = value
            End Set
        End Property
        
        Public Property Zins_Vergleichsberechnung_7_Jahre() As String
            Get
                Return CType(Me("Zins_Vergleichsberechnung_7_Jahre"),String)
            End Get
            Set
                Me("Zins_Vergleichsberechnung_7_Jahre") = value
            End Set
        End Property
        
        Public Property Zins_Beihilfe() As String
            Get
                Return CType(Me("Zins_Beihilfe"),String)
            End Get
            Set
                Me("Zins_Beihilfe") = value
            End Set
        End Property
        
        Public Property Zins_Altersteilzeit() As String
            Get
                Return CType(Me("Zins_Altersteilzeit"),String)
            End Get
            Set
                Me("Zins_Altersteilzeit") = value
            End Set
        End Property
        
        Public Property Finanzierungsbeginn() As String
            Get
                Return CType(Me("Finanzierungsbeginn"),String)
            End Get
            Set
                Me("Finanzierungsbeginn") = value
            End Set
        End Property
        
        Public Property ratierlich() As String
            Get
                Return CType(Me("ratierlich"),String)
            End Get
            Set
                Me("ratierlich") = value
            End Set
        End Property
        
        Public Property Zins_Jubiläumsrückstellung() As String
            Get
                Return CType(Me("Zins_Jubiläumsrückstellung"),String)
            End Get
            Set
                Me("Zins_Jubiläumsrückstellung") = value
            End Set
        End Property
        
        Public Property Rentendynamik() As String
            Get
                Return CType(Me("Rentendynamik"),String)
            End Get
            Set
                Me("Rentendynamik") = value
            End Set
        End Property
        
        Public Property Gehaltstrend() As String
            Get
                Return CType(Me("Gehaltstrend"),String)
            End Get
            Set
                Me("Gehaltstrend") = value
            End Set
        End Property
        
        Public Property Gehaltstrend_beeinflusst_Jubiläumszusagen() As String
            Get
                Return CType(Me("Gehaltstrend_beeinflusst_Jubiläumszusagen"),String)
            End Get
            Set
                Me("Gehaltstrend_beeinflusst_Jubiläumszusagen") = value
            End Set
        End Property
        
        Public Property Gehaltstrend_beeinflusst_Altersteilzeit() As String
            Get
                Return CType(Me("Gehaltstrend_beeinflusst_Altersteilzeit"),String)
            End Get
            Set
                Me("Gehaltstrend_beeinflusst_Altersteilzeit") = value
            End Set
        End Property
        
        Public Property Höchstalter_Fluktuation() As String
            Get
                Return CType(Me("Höchstalter_Fluktuation"),String)
            End Get
            Set
                Me("Höchstalter_Fluktuation") = value
            End Set
        End Property
        
        Public Property Beihilfe() As String
            Get
                Return CType(Me("Beihilfe"),String)
            End Get
            Set
                Me("Beihilfe") = value
            End Set
        End Property
        
        Public Property Jubiläumszusagen() As String
            Get
                Return CType(Me("Jubiläumszusagen"),String)
            End Get
            Set
                Me("Jubiläumszusagen") = value
            End Set
        End Property
        
        Public Property Fluktuation() As String
            Get
                Return CType(Me("Fluktuation"),String)
            End Get
            Set
                Me("Fluktuation") = value
            End Set
        End Property
        
        Public Property Fluktualtionswahrscheinlichkeit() As String
            Get
                Return CType(Me("Fluktualtionswahrscheinlichkeit"),String)
            End Get
            Set
                Me("Fluktualtionswahrscheinlichkeit") = value
            End Set
        End Property
        
        Public Property Beihilfe_muss_erdient_werden() As String
            Get
                Return CType(Me("Beihilfe_muss_erdient_werden"),String)
            End Get
            Set
                Me("Beihilfe_muss_erdient_werden") = value
            End Set
        End Property
        
        Public Property Kürzung_der_Versorgungszusage() As String
            Get
                Return CType(Me("Kürzung_der_Versorgungszusage"),String)
            End Get
            Set
                Me("Kürzung_der_Versorgungszusage") = value
            End Set
        End Property
        
        Public Property Genauigkeit_Alter() As String
            Get
                Return CType(Me("Genauigkeit_Alter"),String)
            End Get
            Set
                Me("Genauigkeit_Alter") = value
            End Set
        End Property
        
        Public Property _Anrechnungs_ges__Rente() As String
            Get
                Return CType(Me("_Anrechnungs_ges__Rente"),String)
            End Get
            Set
                Me("_Anrechnungs_ges__Rente") = value
            End Set
        End Property
        
        Public Property _Anspruchsgewichung_1_Jahr() As String
            Get
                Return CType(Me("_Anspruchsgewichung_1_Jahr"),String)
            End Get
            Set
                Me("_Anspruchsgewichung_1_Jahr") = value
            End Set
        End Property
        
        Public Property _Anzahl_Zahlungen_p_a_() As String
            Get
                Return CType(Me("_Anzahl_Zahlungen_p_a_"),String)
            End Get
            Set
                Me("_Anzahl_Zahlungen_p_a_") = value
            End Set
        End Property
        
        Public Property Einmalaufwand_nach_Freistellung() As String
            Get
                Return CType(Me("Einmalaufwand_nach_Freistellung"),String)
            End Get
            Set
                Me("Einmalaufwand_nach_Freistellung") = value
            End Set
        End Property
        
        Public Property Beihilfetarif() As String
            Get
                Return CType(Me("Beihilfetarif"),String)
            End Get
            Set
                Me("Beihilfetarif") = value
            End Set
        End Property
        
        Public Property Besoldungstabelle() As String
            Get
                Return CType(Me("Besoldungstabelle"),String)
            End Get
            Set
                Me("Besoldungstabelle") = value
            End Set
        End Property
        
        Public Property Bilanzmonat() As String
            Get
                Return CType(Me("Bilanzmonat"),String)
            End Get
            Set
                Me("Bilanzmonat") = value
            End Set
        End Property
        
        Public Property Bundesland() As String
            Get
                Return CType(Me("Bundesland"),String)
            End Get
            Set
                Me("Bundesland") = value
            End Set
        End Property
        
        Public Property Dominianz_Finanzierungsbeginn() As String
            Get
                Return CType(Me("Dominianz_Finanzierungsbeginn"),String)
            End Get
            Set
                Me("Dominianz_Finanzierungsbeginn") = value
            End Set
        End Property
        
        Public Property _Ermittlung_ges__rente() As String
            Get
                Return CType(Me("_Ermittlung_ges__rente"),String)
            End Get
            Set
                Me("_Ermittlung_ges__rente") = value
            End Set
        End Property
        
        Public Property Gehaltstrend_und_Rententrend_beeinflussen_die_Beihilfe() As String
            Get
                Return CType(Me("Gehaltstrend_und_Rententrend_beeinflussen_die_Beihilfe"),String)
            End Get
            Set
                Me("Gehaltstrend_und_Rententrend_beeinflussen_die_Beihilfe") = value
            End Set
        End Property
        
        Public Property Gehaltstrend_wird_bei_ehemalig_Aktiven_fortentwickelt() As String
            Get
                Return CType(Me("Gehaltstrend_wird_bei_ehemalig_Aktiven_fortentwickelt"),String)
            End Get
            Set
                Me("Gehaltstrend_wird_bei_ehemalig_Aktiven_fortentwickelt") = value
            End Set
        End Property
        
        Public Property _Hinterbl_Versorgungssatz() As String
            Get
                Return CType(Me("_Hinterbl_Versorgungssatz"),String)
            End Get
            Set
                Me("_Hinterbl_Versorgungssatz") = value
            End Set
        End Property
        
        Public Property Mindestversorgung_beachten() As String
            Get
                Return CType(Me("Mindestversorgung_beachten"),String)
            End Get
            Set
                Me("Mindestversorgung_beachten") = value
            End Set
        End Property
        
        Public Property Aktivenendalter() As String
            Get
                Return CType(Me("Aktivenendalter"),String)
            End Get
            Set
                Me("Aktivenendalter") = value
            End Set
        End Property
        
        Public Property Endalter_Feuerwehrbeamter() As String
            Get
                Return CType(Me("Endalter_Feuerwehrbeamter"),String)
            End Get
            Set
                Me("Endalter_Feuerwehrbeamter") = value
            End Set
        End Property
        
        Public Property _Anhebung_abschlagsfreies_Ruhestandseintrittsalter_wg__Dienstunfähigkeit() As String
            Get
                Return CType(Me("_Anhebung_abschlagsfreies_Ruhestandseintrittsalter_wg__Dienstunfähigkeit"),String)
            End Get
            Set
                Me("_Anhebung_abschlagsfreies_Ruhestandseintrittsalter_wg__Dienstunfähigkeit") = value
            End Set
        End Property
        
        Public Property Richttafeln() As String
            Get
                Return CType(Me("Richttafeln"),String)
            End Get
            Set
                Me("Richttafeln") = value
            End Set
        End Property
        
        Public Property Rentenumlagefaktor() As String
            Get
                Return CType(Me("Rentenumlagefaktor"),String)
            End Get
            Set
                Me("Rentenumlagefaktor") = value
            End Set
        End Property
        
        Public Property Berechnungsstichtag() As String
            Get
                Return CType(Me("Berechnungsstichtag"),String)
            End Get
            Set
                Me("Berechnungsstichtag") = value
            End Set
        End Property
        
        Public Property Maximalanrechnung_GRV() As String
            Get
                Return CType(Me("Maximalanrechnung_GRV"),String)
            End Get
            Set
                Me("Maximalanrechnung_GRV") = value
            End Set
        End Property
        
        Public Property Waisenendalter() As String
            Get
                Return CType(Me("Waisenendalter"),String)
            End Get
            Set
                Me("Waisenendalter") = value
            End Set
        End Property
        
        Public Property _45_ruhegehaltsfähige_DJ_beachten() As String
            Get
                Return CType(Me("_45_ruhegehaltsfähige_DJ_beachten"),String)
            End Get
            Set
                Me("_45_ruhegehaltsfähige_DJ_beachten") = value
            End Set
        End Property
        
        Public Property Amtszeitregelung_Beamter_auf_Zeit_beachten() As String
            Get
                Return CType(Me("Amtszeitregelung_Beamter_auf_Zeit_beachten"),String)
            End Get
            Set
                Me("Amtszeitregelung_Beamter_auf_Zeit_beachten") = value
            End Set
        End Property
        
        Public Property Altersverschiebung() As String
            Get
                Return CType(Me("Altersverschiebung"),String)
            End Get
            Set
                Me("Altersverschiebung") = value
            End Set
        End Property
        
        Public Property Gehaltstrend_beeinflusst_Kapitalzusage() As String
            Get
                Return CType(Me("Gehaltstrend_beeinflusst_Kapitalzusage"),String)
            End Get
            Set
                Me("Gehaltstrend_beeinflusst_Kapitalzusage") = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class MandantRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property ID() As Integer
            Get
                Return CType(Me("ID"),Integer)
            End Get
            Set
                Me("ID") = value
            End Set
        End Property
        
        Public Property Glid() As Integer
            Get
                Return CType(Me("Glid"),Integer)
            End Get
            Set
                Me("Glid") = value
            End Set
        End Property
        
        Public Property MandantMitglied() As String
            Get
                Return CType(Me("MandantMitglied"),String)
            End Get
            Set
                Me("MandantMitglied") = value
            End Set
        End Property
        
        Public Property MandantName() As String
            Get
                Return CType(Me("MandantName"),String)
            End Get
            Set
                Me("MandantName") = value
            End Set
        End Property
        
        Public Property Bilanzmonat() As String
            Get
                Return CType(Me("Bilanzmonat"),String)
            End Get
            Set
                Me("Bilanzmonat") = value
            End Set
        End Property
        
        Public Property Gutachten_Textnummer() As String
            Get
                Return CType(Me("Gutachten_Textnummer"),String)
            End Get
            Set
                Me("Gutachten_Textnummer") = value
            End Set
        End Property
        
        Public Property Bundesland() As String
            Get
                Return CType(Me("Bundesland"),String)
            End Get
            Set
                Me("Bundesland") = value
            End Set
        End Property
        
        Public Property Aktivenendalter() As String
            Get
                Return CType(Me("Aktivenendalter"),String)
            End Get
            Set
                Me("Aktivenendalter") = value
            End Set
        End Property
        
        Public Property Waisenendalter() As String
            Get
                Return CType(Me("Waisenendalter"),String)
            End Get
            Set
                Me("Waisenendalter") = value
            End Set
        End Property
        
        Public Property Zins_bei_HGB() As String
            Get
                Return CType(Me("Zins_bei_HGB"),String)
            End Get
            Set
                Me("Zins_bei_HGB") = value
            End Set
        End Property
        
        Public Property Zins_Versorgung() As String
            Get
                Return CType(Me("Zins_Versorgung"),String)
            End Get
            Set
                Me("Zins_Versorgung") = value
            End Set
        End Property
        
        Public Property _Anrechnung_ges__Rente() As String
            Get
                Return CType(Me("_Anrechnung_ges__Rente"),String)
            End Get
            Set
                Me("_Anrechnung_ges__Rente") = value
            End Set
        End Property
        
        Public Property _Anzahl_Zahlungen_p_a_() As String
            Get
                Return CType(Me("_Anzahl_Zahlungen_p_a_"),String)
            End Get
            Set
                Me("_Anzahl_Zahlungen_p_a_") = value
            End Set
        End Property
        
        Public Property _Hinterbl_Versorgungssatz() As String
            Get
                Return CType(Me("_Hinterbl_Versorgungssatz"),String)
            End Get
            Set
                Me("_Hinterbl_Versorgungssatz") = value
            End Set
        End Property
        
        Public Property Zins_ATZ() As String
            Get
                Return CType(Me("Zins_ATZ"),String)
            End Get
            Set
                Me("Zins_ATZ") = value
            End Set
        End Property
        
        Public Property Zins_Beihilfe() As String
            Get
                Return CType(Me("Zins_Beihilfe"),String)
            End Get
            Set
                Me("Zins_Beihilfe") = value
            End Set
        End Property
        
        Public Property Finanzierungsbeginn_HGB() As String
            Get
                Return CType(Me("Finanzierungsbeginn_HGB"),String)
            End Get
            Set
                Me("Finanzierungsbeginn_HGB") = value
            End Set
        End Property
        
        Public Property Bewertungsverfahren() As String
            Get
                Return CType(Me("Bewertungsverfahren"),String)
            End Get
            Set
                Me("Bewertungsverfahren") = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PersonRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property ID() As Integer
            Get
                Return CType(Me("ID"),Integer)
            End Get
            Set
                Me("ID") = value
            End Set
        End Property
        
        Public Property MID() As Integer
            Get
                Return CType(Me("MID"),Integer)
            End Get
            Set
                Me("MID") = value
            End Set
        End Property
        
        Public Property PersonNr() As String
            Get
                Return CType(Me("PersonNr"),String)
            End Get
            Set
                Me("PersonNr") = value
            End Set
        End Property
        
        Public Property PersonName() As String
            Get
                Return CType(Me("PersonName"),String)
            End Get
            Set
                Me("PersonName") = value
            End Set
        End Property
        
        Public Property _Zins_Vers_() As String
            Get
                Return CType(Me("_Zins_Vers_"),String)
            End Get
            Set
                Me("_Zins_Vers_") = value
            End Set
        End Property
        
        Public Property _Anzahl_Zahlung_p_a_() As String
            Get
                Return CType(Me("_Anzahl_Zahlung_p_a_"),String)
            End Get
            Set
                Me("_Anzahl_Zahlung_p_a_") = value
            End Set
        End Property
        
        Public Property Aktivenendalter() As String
            Get
                Return CType(Me("Aktivenendalter"),String)
            End Get
            Set
                Me("Aktivenendalter") = value
            End Set
        End Property
        
        Public Property Anrechnungsjahre_GRV() As String
            Get
                Return CType(Me("Anrechnungsjahre_GRV"),String)
            End Get
            Set
                Me("Anrechnungsjahre_GRV") = value
            End Set
        End Property
        
        Public Property _Anrechnungsjahre_GRV_in__() As String
            Get
                Return CType(Me("_Anrechnungsjahre_GRV_in__"),String)
            End Get
            Set
                Me("_Anrechnungsjahre_GRV_in__") = value
            End Set
        End Property
        
        Public Property Beteiligungsfaktor() As String
            Get
                Return CType(Me("Beteiligungsfaktor"),String)
            End Get
            Set
                Me("Beteiligungsfaktor") = value
            End Set
        End Property
        
        Public Property Finanzierungsbeginn() As String
            Get
                Return CType(Me("Finanzierungsbeginn"),String)
            End Get
            Set
                Me("Finanzierungsbeginn") = value
            End Set
        End Property
        
        Public Property Geburtsdatum_Partner() As String
            Get
                Return CType(Me("Geburtsdatum_Partner"),String)
            End Get
            Set
                Me("Geburtsdatum_Partner") = value
            End Set
        End Property
        
        Public Property Zins_ATZ() As String
            Get
                Return CType(Me("Zins_ATZ"),String)
            End Get
            Set
                Me("Zins_ATZ") = value
            End Set
        End Property
        
        Public Property Anzahl_Zahlungen_ATZ() As String
            Get
                Return CType(Me("Anzahl_Zahlungen_ATZ"),String)
            End Get
            Set
                Me("Anzahl_Zahlungen_ATZ") = value
            End Set
        End Property
        
        Public Property _Hinterbl_Versorgungssatz() As String
            Get
                Return CType(Me("_Hinterbl_Versorgungssatz"),String)
            End Get
            Set
                Me("_Hinterbl_Versorgungssatz") = value
            End Set
        End Property
        
        Public Property _Rentendynamik_in__() As String
            Get
                Return CType(Me("_Rentendynamik_in__"),String)
            End Get
            Set
                Me("_Rentendynamik_in__") = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class FlexizinsRow
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub
        
        Public Property ID() As Integer
            Get
                Return CType(Me("ID"),Integer)
            End Get
            Set
                Me("ID") = value
            End Set
        End Property
        
        Public Property Jahr() As Integer
            Get
                Return CType(Me("Jahr"),Integer)
            End Get
            Set
                Me("Jahr") = value
            End Set
        End Property
        
        Public Property Zins() As Double
            Get
                Return CType(Me("Zins"),Double)
            End Get
            Set
                Me("Zins") = value
            End Set
        End Property
        
        Public Property Zins2() As Double
            Get
                Return CType(Me("Zins2"),Double)
            End Get
            Set
                Me("Zins2") = value
            End Set
        End Property
    End Class
End Class
