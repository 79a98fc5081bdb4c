''' <summary>
''' Program-wide constants, tables and version flags. The customer and version flags are set only
''' by StartModul.readLicenceProperties from the licence; here they start False.
''' </summary>
Public Module PrConst
    Friend Const msgHead As String = "HPR Pensionsrückstellung"

    ''' <summary>
    ''' Index 0 is the Bund, 1 to 17 the states in the order the state classes use (index field of
    ''' _allgBundesland). Index 14 is an empty slot: it has no rule class (_modBundesland), and
    ''' blank entries are skipped when the lists are filled.
    ''' </summary>
    Friend bundesLand() As String = {"Bund", "Baden-Württemberg", "Bayern", "Berlin", "Brandenburg", "Bremen", "Hamburg", "Hessen",
                                     "Mecklenburg-Vorpommern", "Niedersachsen", "Nordrhein-Westfalen", "Rheinland-Pfalz", "Saarland",
                                     "Sachsen", "", "Sachsen-Anhalt", "Schleswig-Holstein", "Thüringen"}
    ''' <summary>
    ''' States whose contribution ceiling is read from the "Ost" rows (systemTabellen.getBBG).
    ''' </summary>
    Friend bundesLandOst() As String = {"Brandenburg", "Mecklenburg-Vorpommern", "Sachsen", "Sachsen-Anhalt", "Thüringen"}

    ''' <summary>
    ''' Career tracks. The texts are stored in Person.Laufbahn. 5 to 7 carry an office allowance
    ''' (systemTabellen.getAmtZu).
    ''' </summary>
    Friend Tab_LBS() As String = {"nicht einzuordnen", "einfacher Dienst", "mittlerer Dienst bis A09", "gehobener Dienst ab A09",
                                  "höherer Dienst", "mittl. Dienst mit Amtszul. A09", "geh. Dienst mit Amtszul. A13",
                                  "geh. Dienst A09 mit Amtszul."}

    ''' <summary>
    ''' Salary grades as named in the columns of BsgA/BsgABundesland: 1 to 16 are A01 to A16, 17 to
    ''' 27 B01 to B11, 28 to 31 C01 to C04. Index 0 is "X", the grade of a fixed salary.
    ''' </summary>
    Friend Tab_BSG() As String = {"X", "A01", "A02", "A03", "A04", "A05", "A06", "A07", "A08", "A09", "A10", "A11", "A12", "A13", "A14", "A15", "A16",
                                  "B01", "B02", "B03", "B04", "B05", "B06", "B07", "B08", "B09", "B10", "B11",
                                  "C01", "C02", "C03", "C04"}

    ''' <summary>
    ''' Month names, index = month number. Index 0 is the empty entry (no balance month).
    ''' </summary>
    Friend monText() As String = {"", "Januar", "Februar", "März", "April", "Mai", "Juni", "Juli", "August", "September", "Oktober", "November", "Dezember"}

    ''' <summary>
    ''' Year-end of the previous year, the default valuation date.
    ''' </summary>
    Friend defStichtag As Date = DateSerial(Now.Year - 1, 12, 31)
    Friend defaultRichttafel As String = "Demorichttafel"

    Friend customer As String = ""
    Friend TORLALINVersion As Boolean = False
    Friend LANNERENVersion As Boolean = False
    Friend EVTAVIKVersion As Boolean = False
    Friend BRIVOFENVersion As Boolean = False
    Friend ZALTETIXVersion As Boolean = False
    Friend IxvizaVersion As Boolean = False
    Friend SelreLorVersion As Boolean = False
    Friend ZENLEZOVersion As Boolean = False
    Friend lanlalixVersion As Boolean = False
    Friend ValdaroVersion As Boolean = False
    Friend TRIERVERSION As Boolean = False
    Friend VDWBVersion As Boolean = False
    Friend hsosfVersion As Boolean = False
    Friend BVKVersion As Boolean = False
    Friend BSSleereUmsetzungslogik As Boolean = False
    Friend showRentnerEndalter As Boolean = False

    Friend is64Bit As Boolean
    Friend isSimulationBWTab As Boolean = False
    Friend isSimulationBWTabErweitern As Boolean = False
    ''' <summary>
    ''' True: pensions grow in the following year (setting "Simulation" not "1", FrmBestand.Startbildschirm).
    ''' </summary>
    Friend rentenDynFJ As Boolean = True
    Friend fehlerBeihIR As Boolean = False

    ''' <summary>
    ''' Default of the project-specific surcharge RUFaktor in percent.
    ''' </summary>
    Friend Function defProjektSpez() As Single
        Return 10
    End Function

    ''' <summary>
    ''' Registers the providers by file extension, which HPRDB.getProvider looks up: "mdb" and "hpr"
    ''' go through JET, "accdb" through OLEDB. The connections themselves are opened later
    ''' (openSYSTEMDatabases). Calling init again changes nothing.
    ''' </summary>
    Friend Sub init()
        If HPRDB.provider.Count = 0 Then
            HPRDB.provider.Add(providerFactory.AdoNetProvider.JET, "mdb")
            HPRDB.provider.Add(providerFactory.AdoNetProvider.JET, "hpr")
            HPRDB.provider.Add(providerFactory.AdoNetProvider.OLEDB, "accdb")
        End If
    End Sub
End Module
