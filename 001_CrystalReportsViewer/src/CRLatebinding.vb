' Loads the Crystal Reports .NET assemblies at run time and lets callers create objects, read enum
' values, call methods and get or set properties by fully qualified class name, with no
' compile-time reference. The constructor first makes sure an install folder can be found. It then
' creates one LateBinding per assembly and stores it in dictAssembly under the assembly name.
' Every generic accessor derives that name from the class name with SplitClassName and forwards to
' the matching LateBinding, returning Nothing for assemblies not in the dictionary. An instance
' must be constructed successfully before any accessor is used, while hasCurrentVersion needs no
' instance.
Imports QUALELIO.Utils

Public Class CRLatebinding

    ''' <summary>
    ''' Joined below the install folder together with a win64_x64 or win32_x86 subfolder and dotnet
    ''' in the constructor.
    ''' </summary>
    Private Const PATH_PART = "Common\SAP BusinessObjects Enterprise XI 4.0\"
    'dictionary für die bereits geladenen objekte
    Dim lbEngine, lbShared, lbForms, lbClientDoc, lbController, lbDefModel As LateBinding
    ''' <summary>
    ''' Maps an assembly name to its LateBinding; keys must equal what SplitClassName yields for
    ''' that assembly's classes, e.g. "CrystalDecisions.Windows.Forms" for
    ''' "CrystalDecisions.Windows.Forms.CrystalReportViewer".
    ''' </summary>
    Dim dictAssembly As Dictionary(Of String, LateBinding)
    Sub New()
        Dim installPath As String = getInstallLocationFromRegistry()
        ' An empty string means no usable folder was found, so construction stops and no instance
        ' exists without the runtime.
        If installPath = "" Then
            Throw New Exception("Die Crystal Reports Laufzeitumgebung wurde nicht installiert!")
        End If
        Dim path As String
        If General.is64Bit Then
            path = IO.Path.Combine(installPath, PATH_PART, "win64_x64", "dotnet")
        Else
            path = IO.Path.Combine(installPath, PATH_PART, "win32_x86", "dotnet")
        End If
        Try
            ' All six bindings get the same General.CRVersions; if any one fails, the rest are
            ' skipped and the error is rethrown with the original message appended, so no instance
            ' with a partly filled dictionary is returned.
            dictAssembly = New Dictionary(Of String, LateBinding)
            lbEngine = New LateBinding("CrystalDecisions.CrystalReports.Engine", General.CRVersions)
            dictAssembly.Add("CrystalDecisions.CrystalReports.Engine", lbEngine)
            lbShared = New LateBinding("CrystalDecisions.Shared", General.CRVersions)
            dictAssembly.Add("CrystalDecisions.Shared", lbShared)
            lbForms = New LateBinding("CrystalDecisions.Windows.Forms", General.CRVersions)
            dictAssembly.Add("CrystalDecisions.Windows.Forms", lbForms)
            lbClientDoc = New LateBinding("CrystalDecisions.ReportAppServer.ClientDoc", General.CRVersions)
            dictAssembly.Add("CrystalDecisions.ReportAppServer.ClientDoc", lbClientDoc)
            lbController = New LateBinding("CrystalDecisions.ReportAppServer.Controllers", General.CRVersions)
            dictAssembly.Add("CrystalDecisions.ReportAppServer.Controllers", lbController)
            lbDefModel = New LateBinding("CrystalDecisions.ReportAppServer.ReportDefModel", General.CRVersions)
            dictAssembly.Add("CrystalDecisions.ReportAppServer.ReportDefModel", lbDefModel)
        Catch ex As Exception
            Throw New Exception("Es gibt Probleme beim späten Einbinden!" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so it can run before the constructor. Only the first CRVersions entry is tried: it
    ''' is split at "|" into a version and a public key token that form a strong assembly name. Any
    ''' failure, including an entry without "|" (res(1) then does not exist), yields False instead
    ''' of an exception.
    ''' </summary>
    Public Shared Function hasCurrentVersion() As Boolean
        Dim str As String = General.CRVersions(0)
        Try
            Dim res = Split(str, "|")
            Reflection.Assembly.Load("CrystalDecisions.CrystalReports.Engine, Version=" & res(0) & ", Culture=neutral, PublicKeyToken=" & res(1))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The viewer's type is unknown at compile time, so it is created through newObject and
    ''' configured by late-bound calls on Object, and the ToolPanelView value must come from
    ''' getEnumValue. Errors go to a message box and Nothing is returned, so callers must check the
    ''' result.
    ''' </summary>
    Public Function addCrystalReportsViewer(pnl As Windows.Forms.Panel)
        Try
            Dim crViewer As Object = newObject("CrystalDecisions.Windows.Forms.CrystalReportViewer")
            pnl.Controls.Add(crViewer)

            crViewer.Dock = DockStyle.Fill
            crViewer.ActiveViewIndex = -1
            crViewer.BorderStyle = BorderStyle.FixedSingle
            crViewer.CachedPageNumberPerDoc = 10
            crViewer.Cursor = Cursors.Default
            crViewer.Location = New System.Drawing.Point(0, 0)
            crViewer.Name = "crv"
            crViewer.ShowGroupTreeButton = False
            crViewer.ShowLogo = False
            crViewer.ShowParameterPanelButton = False
            crViewer.ShowRefreshButton = False
            crViewer.TabIndex = 0
            Dim toolPanelType = getEnumValue("CrystalDecisions.Windows.Forms.ToolPanelViewType", "None")
            crViewer.ToolPanelView = toolPanelType
            crViewer.Zoom(2)
            Return crViewer

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Routing example: "CrystalDecisions.Windows.Forms.CrystalReportViewer" gives the key
    ''' "CrystalDecisions.Windows.Forms". An unknown assembly yields Nothing rather than an error;
    ''' getClassType, getEnumValue, loadMethod and loadProperty follow the same pattern.
    ''' </summary>
    Public Function newObject(cls As String, ParamArray parameters() As Object) As Object
        Dim sAssembly As String = SplitClassName(cls)
        If dictAssembly.ContainsKey(sAssembly) Then
            Return dictAssembly.Item(sAssembly).LoadClass(cls, parameters)
        Else
            Return Nothing
        End If
    End Function

    Public Function getClassType(cls As String) As Type
        Dim sAssembly As String = SplitClassName(cls)
        If dictAssembly.ContainsKey(sAssembly) Then
            Return dictAssembly.Item(sAssembly).GetClassType(cls)
        Else
            Return Nothing
        End If
    End Function

    Public Function getEnumValue(cls As String, value As String) As Object
        Dim sAssembly As String = SplitClassName(cls)
        If dictAssembly.ContainsKey(sAssembly) Then
            Return dictAssembly.Item(sAssembly).getEnumValue(cls, value)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' LateBinding.LoadMethod takes obj before method, the reverse of this method's own order.
    ''' </summary>
    Public Function loadMethod(cls As String, method As String, obj As Object, ParamArray parameters() As Object) As Object
        Dim sAssembly As String = SplitClassName(cls)
        If dictAssembly.ContainsKey(sAssembly) Then
            Return dictAssembly.Item(sAssembly).LoadMethod(cls, obj, method, parameters)
        Else
            Return Nothing
        End If
    End Function

    Public Function loadProperty(cls As String, prop As String, obj As Object, Optional value As Object = Nothing, Optional index As Object = Nothing) As Object
        Dim sAssembly As String = SplitClassName(cls)
        If dictAssembly.ContainsKey(sAssembly) Then
            Return dictAssembly.Item(sAssembly).LoadProperty(cls, obj, prop, value, index)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Skips the dictionary and always uses the ReportDefModel binding, passing Nothing as value
    ''' and parameters in the index position of LoadProperty.
    ''' </summary>
    Public Function loadReportProperty(cls As String, obj As Object, name As String, parameters As Object) As Object
        Return lbDefModel.LoadProperty(cls, obj, name, Nothing, parameters)
    End Function
    ''' <summary>
    ''' Resolves cls in the ReportDefModel assembly only; Convert.ChangeType returns obj unchanged
    ''' when it already has that type and otherwise needs IConvertible, failing with
    ''' InvalidCastException.
    ''' </summary>
    Public Function convertModel(obj As Object, cls As String) As Object
        Dim tip As Type = lbDefModel.GetClassType(cls)
        Return Convert.ChangeType(obj, tip)
    End Function

    ''' <summary>
    ''' A folder from getLocationOfCR replaces the fixed default only if it exists. The chosen
    ''' folder is returned if it exists and "" otherwise. If anything throws along the way, the
    ''' default is returned without the existence check.
    ''' </summary>
    Private Function getInstallLocationFromRegistry() As String
        Dim instPath As String
        If General.is64Bit Then
            instPath = "C:\Program Files (x86)\SAP BusinessObjects\Crystal Reports for .NET Framework 4.0"
        Else
            instPath = "C:\Program Files (x86)\SAP BusinessObjects\Crystal Reports for .NET Framework 4.0"
        End If
        Try

            Dim pfad As String = getLocationOfCR()
            If pfad <> "" Then
                If My.Computer.FileSystem.DirectoryExists(pfad) Then instPath = pfad
            End If

            If My.Computer.FileSystem.DirectoryExists(instPath) Then
                Return instPath
            Else
                Return ""
            End If
        Catch ex As Exception
        End Try
        Return instPath
    End Function

    Private Function getLocationOfCR() As String
        ' A runtime folder set in My.Settings.CRLaufzeitPfad (relative to this library) counts when it
        ' holds the report engine; otherwise the registry decides.
        Dim einstellung As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CRLatebinding).Assembly.Location), My.Settings.CRLaufzeitPfad)
        If IO.File.Exists(IO.Path.Combine(einstellung, "CrystalDecisions.CrystalReports.Engine.dll")) Then Return IO.Path.GetFullPath(einstellung)
        ' Scans every product entry under the Windows Installer key and returns the
        ' InstallLocation of the first whose lower-cased DisplayName contains the runtime name.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Installer")
            For Each skey As String In key.GetSubKeyNames()
                Using temp As Microsoft.Win32.RegistryKey = key.OpenSubKey(skey)
                Try
                    ' Entries without InstallProperties leave sub2 as Nothing; the resulting
                    ' exception is caught below and the scan moves on.
                    Using sub2 As Microsoft.Win32.RegistryKey = temp.OpenSubKey("InstallProperties")
                    If sub2.GetValue("DisplayName") <> Nothing Then
                        If sub2.GetValue("DisplayName").ToString().ToLower().Contains("sap crystal reports runtime engine") Then
                            ' Prefixing "" turns a missing InstallLocation into an empty string,
                            ' which the caller treats as not found.
                            Return "" & sub2.GetValue("InstallLocation")

                        End If
                    End If
                    End Using
                Catch ex As Exception
                End Try
                End Using
            Next
        End Using
        ' No match: the caller falls back to its fixed default folder.
        Return ""

    End Function

    ''' <summary>
    ''' Drops everything from the last dot on, so a qualified class name becomes its dictionary key;
    ''' a name without any dot makes Substring throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Function SplitClassName(cls As String) As String
        Return cls.Substring(0, cls.LastIndexOf("."))
    End Function
End Class
