''' <summary>
''' Process-wide state shared by module name across the program: three database connections, licence
''' and feature flags, paths, and string constants used as option keys. All fields are plain mutable
''' fields that any code can overwrite at any time. Booleans without an initializer start as False.
''' isEntwUmgebung switches getProgramData to the current directory and enables debugMsgBox.
''' </summary>
Public Module GlobalVars
    Friend Const ZV As Boolean = False

    Friend hpr5Conn As clsConn
    Public hprhnConn As clsConn
    Friend hpr5db2Conn As clsConn
    ''' <summary>
    ''' Names the registry value that licenceString reads and writes.
    ''' </summary>
    Friend hprregkey As String = "Lizenz"
    Friend crx_lib As String
    Friend data_lib As String
    Friend tzvariante As Integer = 2
    Friend DATA_MDB As String  'Database
    Friend DATA_MDB_RTN As String
    Friend DATA_MDB_RT As String
    Friend globRT2005G As Boolean
    Friend globRT2018G As Boolean
    Friend globRT98Tafel As Boolean
    Friend quotBarwertverfahren As Boolean
    Friend glob_BV As Boolean
    Friend option_gutachten As Boolean
    Friend option_eakte As Boolean
    Friend glob_standard As Boolean
    Friend glob_beamt As Boolean
    ''' <summary>
    ''' Evaluated when the module is first used. hpr6ApplicationPath falls back to it when the
    ''' registry holds no path.
    ''' </summary>
    Friend applicationPath As String = My.Application.Info.DirectoryPath
    Friend isDemoLizenz As Boolean = False
    Friend stufe As String = ""
    Friend licensString As String = ""
    Friend noOfLicences As Integer = 0
    Friend glob_beih, glob_atz, glob_Kostenaufteilung, glob_bestandsHochrechnung, glob_haslandesabo As Boolean
    Friend glob_Jubilaeum, glob_JubilaeumAb As Boolean
    Friend glob_KEINE_Besoldung As Boolean = False
    Friend glob_ErfassungsClient As Boolean = False
    Friend glob_BerechnungsAutomatisierung As Boolean = False
    Friend glob_NurAtz As Boolean = False
    Friend interimNurATZ As Boolean = False
    Friend glob_NurJubi, glob_7jahreZins, glob_liquiditaet As Boolean
    Friend glob_Revision As Boolean
    Friend glob_prognose As Boolean
    Friend glob_Planungsbaustein As Boolean
    Friend glob_AltersVerschiebung As Boolean = False
    Friend glob_RTModify As Boolean
    Friend glob_SQLSERVER As Boolean
    Friend glob_zinsvektor As Boolean = False
    Friend glob_DAV2004R As Boolean = False
    Friend glob_ZeitRente As Boolean = False
    Friend isDebugMode As Boolean = False
    Friend glob_break As Boolean = True
    Friend isEntwUmgebung As Boolean = False
    Friend glob_abogekuendigt As Boolean = False

    ''' <summary>
    ''' Key names for system parameters. OPT_GUTA_REPORT equals the "GutaReport" key that the report
    ''' code passes to getSysPar literally.
    ''' </summary>
    Friend Const OPT_ANZ_TEILWERTZAHLEN As String = "AnzTeilwertZeilen"
    Friend Const OPT_BESCHRIFTUNG_ZUSATZ_1 As String = "BeschriftungZusatz1"
    Friend Const OPT_BESCHRIFTUNG_ZUSATZ_2 As String = "BeschriftungZusatz2"
    Friend Const OPT_PERS_SORT As String = "PersSort"
    Friend Const OPT_BESCHRIFTUNG_MANDANT As String = "BeschriftungMandant"
    Friend Const OPT_UPDATE_ON_START As String = "searchUpdatesOnStart"
    Friend Const OPT_SQL_SERVER_DATASET As String = "SQLServerDataset"
    Friend Const OPT_ANSICHT_JE_DB As String = "AnsichtJeDB"
    Friend Const OPT_GUTA_DRUCKER As String = "GutaDrucker"
    Friend Const OPT_GUTA_REPORT As String = "GutaReport"
    Friend Const OPT_GUTA_DRUCKEN As String = "GUTADrucken"
    Friend Const OPT_GUTA_DUPLEX As String = "GUTADuplex"
    Friend Const OPT_AUTO_VERSION As String = "AUTOVersion"
    ''' <summary>
    ''' These two constants are the possible values stored under OPT_AUTO_VERSION.
    ''' </summary>
    Friend Const OPT_AUTO_VERSION_AUTO As String = "Berechnungs-Automatisierung"
    Friend Const OPT_AUTO_VERSION_ERF As String = "Erfassungs-Client"
    'An- / Abwesenheit von Pers-Nr /Name /Zusatz im Titel einer Abrechnung
    Friend Const OPT_ANO_PERSNR As String = "OPT_ANO_PERSNR"
    Friend Const OPT_ANO_NAME As String = "OPT_ANO_NAME"
    Friend Const OPT_ANO_ZUSATZ As String = "OPT_ANO_ZUSATZ"
End Module
