' Builds the window title, the version strings and the data folder from attributes on the entry
' assembly. Private readers fetch the company, product and file version by reflection, and return
' an empty string or Nothing when an attribute is missing. GetAssemblyTitle combines the product
' name with the short version and falls back to built-in names. GetApplicationDataDirectory
' chooses the working directory when IsDevelopmentEnvironment is true. Otherwise it uses a
' company, product and version folder under common application data, created on first use.
Imports CrystalReportsViewer
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.ApplicationServices

Namespace Global.QUALELIO.Utils
    Friend Module Application

        '-------------------------------------------------------------------------------
        ' private consts
        '-------------------------------------------------------------------------------
        Private Const DEFAULT_PRODUCT_NAME As String = "HPR Pensionsrückstellung"
        Private Const DEFAULT_PRODUCT_NAME_SHORT As String = "HPR"
        Private Const DEFAULT_VERSION_SHORT As Integer = 2

        Private Function GetAssemblyCompany() As String
            '-------------------------------------------------------------------------------
            ' gibt den eigentümer der anwendung zurück, dieser wurde festgelegt
            ' mittels AssemblyCompanyAttribute in AssemblyInfo.vb
            '-------------------------------------------------------------------------------

            Dim attr As AssemblyCompanyAttribute
            Dim assem As Assembly = Reflection.Assembly.GetEntryAssembly
            ' A missing attribute yields an empty string, which later drops out of the data folder
            ' path.
            If Attribute.IsDefined(assem, GetType(AssemblyCompanyAttribute)) Then
                attr = Attribute.GetCustomAttribute(assem, GetType(AssemblyCompanyAttribute))
                Return attr.Company
            End If

            Return String.Empty
        End Function

        Private Function GetAssemblyProduct() As String
            '-------------------------------------------------------------------------------
            ' gibt den produktnamen des anmwendung zurück, dieser wurde festgelegt
            ' mittels AssemblyProductAttribute in AssemblyInfo.vb
            '-------------------------------------------------------------------------------

            Dim attr As AssemblyProductAttribute
            Dim assem As Assembly = Reflection.Assembly.GetEntryAssembly
            If Attribute.IsDefined(assem, GetType(AssemblyProductAttribute)) Then
                attr = Attribute.GetCustomAttribute(assem, GetType(AssemblyProductAttribute))
                Return attr.Product
            End If

            Return String.Empty
        End Function

        Private Function GetAssemblyTitle(shortTitle As Boolean, appendix As String) As String
            '-------------------------------------------------------------------------------
            ' gibt den programmtitel zurück. der name wird von der assembly AssemblyProductAttribute
            ' eingerichtet
            '-------------------------------------------------------------------------------

            Dim title As String = String.Empty

            Dim assem As Assembly = Reflection.Assembly.GetEntryAssembly
            Dim product As String = GetAssemblyProduct()
            ' Takes the first space-separated word. An empty product splits into one empty string,
            ' which the fallback on the next lines replaces.
            Dim productShort As String = product.Split(New Char() {" "c})(0)

            product = IIf(String.IsNullOrWhiteSpace(product), DEFAULT_PRODUCT_NAME, product)
            productShort = IIf(String.IsNullOrWhiteSpace(productShort), DEFAULT_PRODUCT_NAME_SHORT, productShort)

            title = String.Format("{0} {1} - {2}", _
                                  IIf(shortTitle, productShort, product), _
                                  GetVersionShort, _
                                  appendix)

            ' Collapsing runs of spaces handles an empty version. "Alpha Beta  - Report" becomes
            ' "Alpha Beta - Report". The trim also strips hyphens at either end of the product or
            ' appendix.
            Return Regex.Replace(title, " {2,}", " ").Trim(New Char() {" "c, "-"c})
        End Function

        Private Function GetAssemblyVersion() As Version
            '-------------------------------------------------------------------------------
            ' gibt die anwendungsversion zurück, die version wurde mittels
            ' AssemblyFileVersionAttribut in AssemblyInfo.vb angegeben
            '-------------------------------------------------------------------------------
            Dim attr As AssemblyFileVersionAttribute
            Dim assem As Assembly = Reflection.Assembly.GetEntryAssembly
            If Attribute.IsDefined(assem, GetType(AssemblyFileVersionAttribute)) Then
                attr = Attribute.GetCustomAttribute(assem, GetType(AssemblyFileVersionAttribute))
                ' Reads the file version attribute rather than AssemblyVersion, so the title and
                ' the data folder follow that value.
                Return Converter.ToVersion(attr.Version, Nothing)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Full product name, short version and optional appendix.
        ''' </summary>
        Public Function GetTitle(Optional appendix As String = "") As String
            Return GetAssemblyTitle(False, appendix)
        End Function

        ''' <summary>
        ''' Same as GetTitle but with only the product's first word.
        ''' </summary>
        Public Function GetTitleShort(Optional appendix As String = "") As String
            Return GetAssemblyTitle(True, appendix)
        End Function

        Public Function GetVersion() As String

            Dim ver As Version = GetAssemblyVersion()

            If ver Is Nothing Then
                Return String.Empty
            Else
                Return ver.ToString
            End If
        End Function

        Public Function GetVersionShort() As String

            Dim ver As Version = GetAssemblyVersion()

            If ver Is Nothing Then
                Return String.Empty
            Else
                ' Keeps major and minor only, and this same text names the per-version data
                ' folder.
                Return ver.ToString(DEFAULT_VERSION_SHORT)
            End If
        End Function

        Public Function GetApplicationDataDirectory() As String
            '-------------------------------------------------------------------------------
            ' gibt das directory zurück in dem die anwendungsdaten abgelegt sind
            '-------------------------------------------------------------------------------

            If IsDevelopmentEnvironment() Then
                ' No folder is created here, and the result depends on whatever working directory
                ' the process was started in.
                Return IO.Directory.GetCurrentDirectory()

            Else
                Dim dir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                ' Path.Combine omits empty parts, so missing attributes shorten the path, as in
                ' <common app data>\Company\Product\2.3.
                dir = IO.Path.Combine(dir, GetAssemblyCompany, GetAssemblyProduct, GetVersionShort)
                ' CreateDirectory also creates missing parent folders, so a first run builds the
                ' whole chain.
                If Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)

                Return dir
            End If

        End Function

        ''' <summary>
        ''' True when a debugger is attached, or when a file named after the entry assembly with
        ''' ".vshost.application" appended exists in the current working directory, not in the
        ''' executable's folder.
        ''' </summary>
        Public Function IsDevelopmentEnvironment() As Boolean
            If Debugger.IsAttached Then Return True
            Dim assem As Assembly = Reflection.Assembly.GetEntryAssembly
            Dim DEBUG_ENV = IO.Path.Combine(IO.Directory.GetCurrentDirectory(), assem.GetName.Name & ".vshost.application")
            Return IO.File.Exists(DEBUG_ENV)
        End Function

    End Module
End Namespace
