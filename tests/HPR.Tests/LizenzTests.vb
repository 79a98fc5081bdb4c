Imports System.Reflection

''' <summary>
''' Lizenzprüfung über General.readLicenceProperties und ausbauStufe der FastReportViewer-Bibliothek.
''' Die Mitglieder von General sind Friend und werden über Reflection erreicht.
''' </summary>
Public Class LizenzTests

    Private Shared ReadOnly general As Type = GetType(FastReportViewer.General)

    Private Shared Sub readLicenceProperties(ByVal licence As String)
        ' Invokes the shared non-public method with Nothing as its target; an exception thrown
        ' inside it arrives wrapped in a TargetInvocationException.
        general.GetMethod("readLicenceProperties", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {licence})
    End Sub

    ''' <summary>
    ''' Indexed shared property keyed by field name, so the tests can read and set General's shared
    ''' fields as wert("name"); a misspelt name makes GetField return Nothing and the access then
    ''' throws.
    ''' </summary>
    Private Shared Property wert(ByVal name As String) As Object
        Get
            Return general.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        End Get
        Set(ByVal value As Object)
            general.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
        End Set
    End Property

    ''' <summary>
    ''' Feature flags that allesEin switches on and allesAus expects to be off afterwards; a name
    ''' added here joins both checks.
    ''' </summary>
    Private Shared ReadOnly merkmale() As String = {"glob_beamt", "glob_beih", "glob_atz", "glob_Jubilaeum", "option_eakte",
        "option_gutachten", "glob_BV", "glob_bestandsHochrechnung", "glob_Kostenaufteilung", "globRT2005G", "globRT2018G",
        "glob_SQLSERVER", "glob_zinsvektor", "glob_7jahreZins"}

    ''' <summary>
    ''' Sets every flag and the level to non-default values, so a passing allesAus shows that
    ''' readLicenceProperties reset them and did not just leave them.
    ''' </summary>
    Private Shared Sub allesEin()
        For Each m As String In merkmale
            wert(m) = True
        Next
        wert("stufe") = "Kommunal"
    End Sub

    Private Shared Sub allesAus()
        For Each m As String In merkmale
            ' The flag name is the assertion message, so a failure names the field.
            Assert.False(CBool(wert(m)), m)
        Next
        Assert.Equal("Standard", wert("stufe"))
        ' glob_standard is not preset by allesEin, so only its state after the call is checked.
        Assert.True(CBool(wert("glob_standard")))
    End Sub

    <Fact>
    Public Sub Rueckfallschluessel_ist_Demolizenz_ohne_Merkmale()
        allesEin()
        ' Preset opposite to the expected result, so the assertion below shows that the call set
        ' the demo flag.
        wert("isDemoLizenz") = False

        readLicenceProperties("<demo-licence-key>")

        Assert.True(CBool(wert("isDemoLizenz")))
        Assert.Equal(1, wert("noOfLicences"))
        allesAus()
    End Sub

    ''' <summary>
    ''' Ein Schlüssel, der sich nicht zerlegen lässt, und einer in der richtigen Form, dessen Signatur
    ''' nicht prüft (alle 32 Merkmale gesetzt, Stufe Kommunal), schalten alles ab.
    ''' </summary>
    <Theory>
    <InlineData("keine-lizenz")>
    <InlineData("pr65-kunde-5-0-0-11111111111111111111111111111111-")>
    Public Sub Ungueltiger_Schluessel_wird_abgewiesen(ByVal schluessel As String)
        ' Appends the 512-character signature part to the dash-terminated case; the unsplittable
        ' key has no trailing dash and stays as given.
        If schluessel.EndsWith("-") Then schluessel &= New String("0"c, 512)
        allesEin()
        ' Here the preset is true, the reverse of the fallback test, because a rejected key must
        ' clear the demo flag.
        wert("isDemoLizenz") = True

        readLicenceProperties(schluessel)

        Assert.False(CBool(wert("isDemoLizenz")))
        Assert.Equal(0, wert("noOfLicences"))
        Assert.Equal("", wert("customer"))
        allesAus()
    End Sub

End Class
