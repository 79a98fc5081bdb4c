' Builds titles, version strings and a data directory from attributes of the entry assembly, read
' through reflection. GetTitle and GetTitleShort both go through GetAssemblyTitle, which combines
' the product attribute with the short file version and an optional appendix.
' GetApplicationDataDirectory combines the common application data folder with the company,
' product and short version, unless IsDevelopmentEnvironment reports a development run. A missing
' attribute yields an empty string or Nothing instead of an exception, and the product-name
' defaults fill the gaps in titles.
Option Explicit On
Option Infer Off
Option Strict On

Imports FastReportViewer
Imports System.Text.RegularExpressions

Namespace Global.QUALELIO.Utils
Public Module Application
    Private Const DEFAULT_PRODUCT_NAME As String = "NORRERIO Pensionsrückstellung"
    Private Const DEFAULT_PRODUCT_NAME_SHORT As String = "NORRERIO"
    Private Const DEFAULT_VERSION_SHORT As Integer = 2

    ''' <summary>
    ''' Returns an empty string when the entry assembly has no company attribute.
    ''' </summary>
    Private Function GetAssemblyCompany() As String
        Dim oEntryAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        If Attribute.IsDefined(oEntryAssembly, GetType(System.Reflection.AssemblyCompanyAttribute)) Then
            Dim aaCompany As System.Reflection.AssemblyCompanyAttribute = CType(Attribute.GetCustomAttribute(oEntryAssembly,
                              GetType(System.Reflection.AssemblyCompanyAttribute)), System.Reflection.AssemblyCompanyAttribute)
            Return aaCompany.Company
        Else
            Return String.Empty
        End If
    End Function

    Private Function GetAssemblyProduct() As String
        Dim oEntryAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        If Attribute.IsDefined(oEntryAssembly, GetType(System.Reflection.AssemblyProductAttribute)) Then
            Dim aaProduct As System.Reflection.AssemblyProductAttribute = CType(Attribute.GetCustomAttribute(oEntryAssembly,
                              GetType(System.Reflection.AssemblyProductAttribute)), System.Reflection.AssemblyProductAttribute)
            Return aaProduct.Product
        Else
            Return String.Empty
        End If
    End Function

    Private Function GetAssemblyTitle(shortTitle As Boolean, appendix As String) As String
        Dim entryAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        Dim productName As String = GetAssemblyProduct()
        ' The short name is the first word of the product name, e.g. "NORRERIO
        ' Pensionsrückstellung" gives "NORRERIO". An empty product splits into a single empty
        ' word, which the next lines replace with the default.
        Dim productNameShort As String = productName.Split(New Char() {" "c})(0)
        productName = CStr(IIf(String.IsNullOrWhiteSpace(productName), DEFAULT_PRODUCT_NAME, productName))
        productNameShort = CStr(IIf(String.IsNullOrWhiteSpace(productNameShort), DEFAULT_PRODUCT_NAME_SHORT, productNameShort))
        ' With shortTitle the short name is used, otherwise the full product name, followed by the
        ' short version and the appendix.
        Dim sTitle As String = String.Format("{0} {1} - {2}",
                                             IIf(shortTitle, productNameShort, productName),
                                             GetVersionShort(),
                                             appendix)
        ' Removes the double spaces and the trailing " - " left by an empty version or appendix,
        ' e.g. "NORRERIO 2.1 - " becomes "NORRERIO 2.1".
        Return Regex.Replace(sTitle, " {2,}", " ").Trim(New Char() {" "c, "-"c})
    End Function

    ''' <summary>
    ''' Returns Nothing when the file version attribute is missing; GetVersion and GetVersionShort
    ''' turn that into an empty string.
    ''' </summary>
    Private Function GetAssemblyVersion() As Version
        Dim oEntryAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        If Attribute.IsDefined(oEntryAssembly, GetType(System.Reflection.AssemblyFileVersionAttribute)) Then
            Dim avAttribute As System.Reflection.AssemblyFileVersionAttribute = CType(Attribute.GetCustomAttribute(oEntryAssembly,
                              GetType(System.Reflection.AssemblyFileVersionAttribute)), System.Reflection.AssemblyFileVersionAttribute)
            Return Converter.ToVersion(avAttribute.Version)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The full title uses the whole product name, e.g. "NORRERIO Pensionsrückstellung 2.1 -
    ''' appendix".
    ''' </summary>
    Public Function GetTitle(Optional ByVal appendix As String = "") As String
        Return GetAssemblyTitle(False, appendix)
    End Function

    ''' <summary>
    ''' The short title uses only the first word of the product name.
    ''' </summary>
    Public Function GetTitleShort(Optional ByVal appendix As String = "") As String
        Return GetAssemblyTitle(True, appendix)
    End Function

    Public Function GetVersion() As String
        Dim avAssembly As Version = GetAssemblyVersion()
        If avAssembly Is Nothing Then
            Return String.Empty
        Else
            Return avAssembly.ToString()
        End If
    End Function

    Public Function GetVersionShort() As String
        Dim avAssembly As Version = GetAssemblyVersion()
        If avAssembly Is Nothing Then
            Return String.Empty
        Else
            Return avAssembly.ToString(DEFAULT_VERSION_SHORT)
        End If
    End Function

    ''' <summary>
    ''' In a development run this returns the working directory unchanged; otherwise it returns
    ''' CommonApplicationData\Company\Product\ShortVersion and creates that folder on first use.
    ''' </summary>
    Public Function GetApplicationDataDirectory() As String
        If IsDevelopmentEnvironment() Then
            Return System.IO.Directory.GetCurrentDirectory()
        End If

        Dim directory As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        ' Path.Combine leaves out empty parts, so a missing company, product or version shortens
        ' the path instead of producing double separators.
        directory = System.IO.Path.Combine(directory, GetAssemblyCompany(), GetAssemblyProduct(), GetVersionShort())

        If Not System.IO.Directory.Exists(directory) Then
            System.IO.Directory.CreateDirectory(directory)
        End If

        Return directory
    End Function

    ''' <summary>
    ''' Counts as development when a debugger is attached or when a file named after the entry
    ''' assembly plus ".vshost.application" exists in the working directory.
    ''' </summary>
    Public Function IsDevelopmentEnvironment() As Boolean
        If System.Diagnostics.Debugger.IsAttached Then
            Return True
        End If

        Dim assembly As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly
        Dim fileName As String = System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory(),
                                                        assembly.GetName().Name & ".vshost.application")
        Return System.IO.File.Exists(fileName)
    End Function
End Module
End Namespace
