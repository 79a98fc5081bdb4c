Imports System.Reflection

''' <summary>
''' Lizenzprüfung des Programms über StartModul.checkLicence/readLicenceProperties und
''' Produkt.IsLizenzPropertySet. Die Module sind Friend und werden über Reflection erreicht.
''' Braucht im Testprojekt eine Referenz auf HPR6.
''' </summary>
Public Class LizenzStartTests

    Private Shared ReadOnly hpr6 As Assembly = GetType(HPR6.GlobalVars).Assembly
    Private Const statisch As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static

    Private Shared Function aufruf(ByVal modul As String, ByVal methode As String, ByVal ParamArray args() As Object) As Object
        Return hpr6.GetType("HPR6." & modul).GetMethod(methode, statisch).Invoke(Nothing, args)
    End Function

    Private Shared Property globalVar(ByVal name As String) As Object
        Get
            Return GetType(HPR6.GlobalVars).GetField(name, statisch).GetValue(Nothing)
        End Get
        Set(ByVal value As Object)
            GetType(HPR6.GlobalVars).GetField(name, statisch).SetValue(Nothing, value)
        End Set
    End Property

    ' Rückfallschlüssel von General.licenceString
    Private Const demoSchluessel As String = "demoppluf9n6pgwmzrgmk"

    ''' <summary>Wohlgeformt, alle 32 Merkmale gesetzt, Signatur prüft nicht.</summary>
    Private Shared Function gefaelscht(ByVal produkt As String) As String
        Return produkt & "-kunde-5-0-0-" & New String("1"c, 32) & "-" & New String("0"c, 512)
    End Function

    <Fact>
    Public Sub Demolizenz_ist_gueltig_und_ohne_Merkmale()
        Assert.Equal("ok", aufruf("StartModul", "checkLicence", demoSchluessel).ToString)

        globalVar("glob_beih") = True
        globalVar("option_eakte") = True
        globalVar("glob_Jubilaeum") = True
        aufruf("StartModul", "readLicenceProperties", demoSchluessel)

        Assert.True(CBool(globalVar("isDemoLizenz")))
        Assert.Equal("Standard", globalVar("stufe"))
        Assert.False(CBool(globalVar("glob_beamt")))
        Assert.False(CBool(globalVar("glob_beih")))
        Assert.False(CBool(globalVar("option_eakte")))
        Assert.False(CBool(globalVar("glob_Jubilaeum")))
        Assert.False(CBool(globalVar("glob_SQLSERVER")))
    End Sub

    ''' <summary>
    ''' Ein im Code stehender Schlüssel (nicht zerlegbar) und ein wohlgeformter mit falscher
    ''' Signatur sind ungültig.
    ''' </summary>
    <Theory>
    <InlineData("ipvfkabni9mkmhkzkwg7e")>
    <InlineData("PR65")>
    Public Sub Fremder_Schluessel_ist_ungueltig(ByVal schluessel As String)
        If schluessel.StartsWith("PR") Then schluessel = gefaelscht(schluessel)
        Assert.Equal("ungültig", aufruf("StartModul", "checkLicence", schluessel).ToString)
    End Sub

    <Fact>
    Public Sub Gefaelschter_Bausteinschluessel_setzt_kein_Merkmal()
        Assert.False(CBool(aufruf("Produkt", "IsLizenzPropertySet", gefaelscht("HPRB"), 1)))
    End Sub

End Class
