''' <summary>
''' Drives a report viewer form that lives in a separately loaded assembly, reached only through
''' reflection. My.Settings.fr selects one of two viewer DLLs in the application folder. The
''' constructor builds that assembly's HPRVersion object and passes it, the connection string and
''' "Reports" to the viewer form. Each forwarding method looks up the public method of the same name
''' on the form's type and invokes it on the single form instance. showDialog invokes showViewer.
''' </summary>
Public Class ReportViewerLateBinding

    Private assembly As Reflection.Assembly

    Private hprVersion, frmReportViewer As Object
    Private viewerType As Type

    ''' <summary>
    ''' Only the first public constructor of each type is used. It must accept the three strings and
    ''' then the three objects in exactly this order, otherwise Invoke throws.
    ''' </summary>
    Sub New(ByVal version As String, ByVal rechenkern As String, ByVal beamtenrecht As String, connstr As String)
        Dim pv As Type = Nothing

        ' FastReports AND CrystalReports erzeugen immer eine ReportviewerFormular.
        If My.Settings.fr Then
            ' The path is built from the application directory, so the chosen DLL must sit next to
            ' the executable.
            assembly = Reflection.Assembly.LoadFile(My.Application.Info.DirectoryPath & "/FastReportViewer.dll")
            pv = assembly.GetType("FastReportViewer.HPRVersion")
        Else
            assembly = Reflection.Assembly.LoadFile(My.Application.Info.DirectoryPath & "/CrystalReportsViewer.dll")
            pv = assembly.GetType("CrystalReportsViewer.HPRVersion")
        End If

        Dim cons As Reflection.ConstructorInfo

        Dim params() As String = {version, rechenkern, beamtenrecht}
        cons = pv.GetConstructors()(0)
        hprVersion = cons.Invoke(params)

        Dim vparams() As Object = {hprVersion, connstr, "Reports"}


        If My.Settings.fr Then
            viewerType = assembly.GetType("FastReportViewer.frmFastReportsViewer")
        Else
            viewerType = assembly.GetType("CrystalReportsViewer.frmCrystalReportsViewer")
        End If


        cons = viewerType.GetConstructors()(0)
        frmReportViewer = cons.Invoke(vparams)

    End Sub


#Region "Forwarding-Methoden"
    Sub setKategorie(ByVal kategorie As String)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setKategorie")
        Dim par(0) As Object
        par(0) = kategorie
        pm.Invoke(frmReportViewer, par)
    End Sub
    Sub setBestand(ByVal id As Integer)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setBestand")
        Dim par(0) As Object
        ' An id of -1 is passed to the viewer as 0. Every other id is forwarded unchanged.
        If id = -1 Then
            par(0) = 0
        Else
            par(0) = id
        End If

        pm.Invoke(frmReportViewer, par)
    End Sub
    Sub setMandant(ByVal id As Integer)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setMandant")
        Dim par(0) As Object
        par(0) = id
        pm.Invoke(frmReportViewer, par)
    End Sub

    Sub setPerson(ByVal id As Integer)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setPerson")
        Dim par(0) As Object
        par(0) = id
        pm.Invoke(frmReportViewer, par)
    End Sub
    Sub setReport(ByVal report As Object)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setReport")
        Dim par(0) As Object
        par(0) = report
        pm.Invoke(frmReportViewer, par)
    End Sub
    Sub addDS(ByVal loader As FastReportViewer.DSLoader)
        ' My.Settings.fr is read again at call time. When it is off, the loader is silently not
        ' passed on.
        If My.Settings.fr Then
            Dim pm As Reflection.MethodInfo = viewerType.GetMethod("addDS")
            Dim par(0) As FastReportViewer.DSLoader
            par(0) = loader
            pm.Invoke(frmReportViewer, par)
        End If
    End Sub

    Sub setRelevanteBerichteAnzeigen(ByVal relevanteBerichte As Boolean)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setRelevanteBerichteAnzeigen")
        Dim par(0) As Object
        par(0) = relevanteBerichte
        pm.Invoke(frmReportViewer, par)
    End Sub

    Sub setNachPNRSortieren(ByVal nachPNRSortieren As Boolean)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setNachPNRSortieren")
        Dim par(0) As Object
        par(0) = nachPNRSortieren
        pm.Invoke(frmReportViewer, par)
    End Sub

    Sub setLblMandant(ByVal mandant As String)
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("setLblMandant")
        Dim par(0) As Object
        par(0) = mandant
        pm.Invoke(frmReportViewer, par)
    End Sub

    ''' <summary>
    ''' Calls the viewer's showViewer with no arguments.
    ''' </summary>
    Sub showDialog()
        Dim pm As Reflection.MethodInfo = viewerType.GetMethod("showViewer")
        Dim par() As Object = Nothing
        pm.Invoke(frmReportViewer, par)
    End Sub

#End Region
End Class
