''' <summary>
''' Keeps one active state rule object in clsbundesland and rebuilds it only when the state name,
''' reference date or loaded salary table changes. init turns a missing or blank name into "Bund",
''' loads the salary table for that state and date, and leaves everything unchanged if no table
''' results. Otherwise it reuses the current object on a full match, or builds the subclass whose
''' PrConst.bundesLand entry equals the name, with _Bund as fallback.
''' </summary>
Module _modBundesland
    Friend clsbundesland As _allgBundesland
    '*****************************************
	Friend cacheBesTabVerlauf As Collection = New Collection
	Friend cacheFeuerwehrZulage As Collection = New Collection
    Friend cacheMindestbetrag As Collection = New Collection
    Friend Sub init(ByVal bufBundesland As String, ByVal stichtag As Date)
        If bufBundesland Is Nothing Then
            '*** das Land Bund muß als Default zuletzt kommen, da einige Bundesländer schon auf den Bund zugreifen
            bufBundesland = "Bund"
        End If
        ' Checked after the Nothing test so Trim is never called on Nothing; a name of only spaces
        ' also becomes "Bund".
        If bufBundesland.Trim = "" Then
            bufBundesland = "Bund"
        End If
        ' Loaded before the reuse test, which compares the table id, and before construction,
        ' since MeckPom and NDS read systemTabellen.rgBesTab in their constructors.
        Call systemTabellen.SetBesoldungsTab(bufBundesland, stichtag, True)
        If systemTabellen.rgBesTab Is Nothing Then Exit Sub
        ' All three must match for reuse, so a new table for the same state and date still forces
        ' a fresh object.
        If Not clsbundesland Is Nothing AndAlso (bufBundesland = clsbundesland.name() And clsbundesland.privStichtag = stichtag And clsbundesland.besTabID = systemTabellen.rgBesTab.id) Then
            Exit Sub
        End If
        Select Case bufBundesland
            Case PrConst.bundesLand(0) : clsbundesland = New _Bund(stichtag)
            Case PrConst.bundesLand(1) : clsbundesland = New BaW(stichtag)
            Case PrConst.bundesLand(2) : clsbundesland = New Bayern(stichtag)
            Case PrConst.bundesLand(3) : clsbundesland = New Berlin(stichtag)
            Case PrConst.bundesLand(4) : clsbundesland = New BrBu(stichtag)
            Case PrConst.bundesLand(5) : clsbundesland = New Bremen(stichtag)
            Case PrConst.bundesLand(6) : clsbundesland = New Hamburg(stichtag)
            Case PrConst.bundesLand(7) : clsbundesland = New Hessen(stichtag)
            Case PrConst.bundesLand(8) : clsbundesland = New MeckPom(stichtag)
            Case PrConst.bundesLand(9) : clsbundesland = New NDS(stichtag)
            Case PrConst.bundesLand(10) : clsbundesland = New NRW(stichtag)
            Case PrConst.bundesLand(11) : clsbundesland = New RP(stichtag)
            Case PrConst.bundesLand(12) : clsbundesland = New Saar(stichtag)
            Case PrConst.bundesLand(13) : clsbundesland = New Sachsen(stichtag)
            Case PrConst.bundesLand(14) ' geht nicht
            Case PrConst.bundesLand(15) : clsbundesland = New SachsenAnhalt(stichtag)
            Case PrConst.bundesLand(16) : clsbundesland = New SH(stichtag)
            Case PrConst.bundesLand(BundeslandIndex.Thueringen) : clsbundesland = New Th(stichtag)
            ' Unknown names get the federal rules.
            Case Else : clsbundesland = New _Bund(stichtag)
        End Select
    End Sub
End Module
