Imports HPR6

''' <summary>
''' Lizenzprüfung des Programms über StartModul.checkLicence/readLicenceProperties und
''' Produkt.IsLizenzPropertySet.
''' </summary>
Public Class LizenzStartTests

    ' Rückfallschlüssel von General.licenceString
    Private Const demoSchluessel As String = "demoppluf9n6pgwmzrgmk"

    ''' <summary>Wohlgeformt, alle 32 Merkmale gesetzt, Signatur prüft nicht.</summary>
    Private Shared Function gefaelscht(ByVal produkt As String) As String
        Return produkt & "-kunde-5-0-0-" & New String("1"c, 32) & "-" & New String("0"c, 512)
    End Function

    <Fact>
    Public Sub Demolizenz_ist_gueltig_und_ohne_Merkmale()
        Assert.Equal(StartModul.licenceState.ok, StartModul.checkLicence(demoSchluessel))

        GlobalVars.glob_beih = True
        GlobalVars.option_eakte = True
        GlobalVars.glob_Jubilaeum = True
        StartModul.readLicenceProperties(demoSchluessel)

        Assert.True(GlobalVars.isDemoLizenz)
        Assert.Equal("Standard", GlobalVars.stufe)
        Assert.False(GlobalVars.glob_beamt)
        Assert.False(GlobalVars.glob_beih)
        Assert.False(GlobalVars.option_eakte)
        Assert.False(GlobalVars.glob_Jubilaeum)
        Assert.False(GlobalVars.glob_SQLSERVER)
    End Sub

    ''' <summary>
    ''' Ein im Code stehender Schlüssel (nicht zerlegbar) und wohlgeformte mit falscher Signatur
    ''' sind ungültig und schalten auch keinen Baustein frei.
    ''' </summary>
    <Fact>
    Public Sub Fremde_Schluessel_sind_ungueltig()
        Assert.Equal(StartModul.licenceState.ungültig, StartModul.checkLicence("ipvfkabni9mkmhkzkwg7e"))
        Assert.Equal(StartModul.licenceState.ungültig, StartModul.checkLicence(gefaelscht("PR65")))
        Assert.False(Produkt.IsLizenzPropertySet(gefaelscht("HPRB"), 1))
    End Sub

End Class
