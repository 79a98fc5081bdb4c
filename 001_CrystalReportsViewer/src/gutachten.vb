''' <summary>
''' Builds the expert report for one record through the viewer's fill_report, can print it, and can
''' export it as a PDF into the electronic file through Eakte.eaNeueDatei. Control runs in a fixed
''' order: fill the report, set up the printer and print, then export and archive. Errors surface as
''' message boxes. The Finally block deletes the temporary PDF and closes the report whichever way
''' the Try ends.
''' </summary>
Module gutachten 'Reaktion auf den gleichnamigen Knopf in frmBriefkopf

    Friend Sub archiviereEakteUndDrucke(ByVal mid As Long, ByVal mnr As String, ByVal drucker As String, ByVal inhalt As String, _
                                        ByVal nichtDrucken As Boolean, ByVal eakteDat As Date, ByVal gutaDuplex As Boolean, ByVal viewer As frmCrystalReportsViewer)
        Dim oCrystal As New CRLatebinding 'CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim oCRep As Object = oCrystal.newObject("CrystalDecisions.CrystalReports.Engine.ReportDocument", Nothing)
        Dim fPath As String = ""
        Dim reportname As String = "Gutachten"
        Dim t As String = "Mandant"
        Try

            'Hier muss die Logik so bleiben. CrViewer muss "Person" als Zusatztabelle bkekommen, sonst geht's nicht
            oCRep.Close()
            ' The freshly created report object is closed and replaced by the one fill_report
            ' returns for mid, the report name and table t. A Nothing result shows a message and
            ' ends the sub.
            oCRep = viewer.fill_report(CStr(mid), reportname, t, Nothing)

            If oCRep Is Nothing Then
                MsgBox("Gutachten konnte nicht erstellt werden", MsgBoxStyle.Information, header)
                Exit Sub
            End If

            ' Concatenating with "" turns a Nothing printer into an empty string. In that case the
            ' printer settings, the record filter and printing are all skipped.
            If ("" & drucker).Length > 0 Then 'drucker ist nur leer, wenn nichts gedruckt werden soll
                oCRep.PrintOptions.PrinterName = drucker
                If gutaDuplex Then
                    oCRep.PrintOptions.PrinterDuplex = oCrystal.getEnumValue("CrystalDecisions.Shared.PrinterDuplex", "Vertical")
                Else
                    oCRep.PrintOptions.PrinterDuplex = oCrystal.getEnumValue("CrystalDecisions.Shared.PrinterDuplex", "Simplex")
                End If
                ' Limits the report to one person; for example, mid 42 gives {Person.mid}=42. This
                ' filter is set only when a printer is given.
                oCRep.RecordSelectionFormula = "{Person.mid}=" & mid
                If Not nichtDrucken Then
                    oCRep.PrintToPrinter(1, False, 0, 0)
                End If
            End If
            If option_eakte Then
                ' The tick count of the current time of day varies between calls, so repeated
                ' exports get different temporary names, such as "<ticks>guta.pdf" in the user's
                ' application data folder.
                fPath = FileIO.SpecialDirectories.CurrentUserApplicationData _
                      & "\" & Now.TimeOfDay.Ticks & "guta.pdf"
                oCRep.ExportToDisk(oCrystal.getEnumValue("CrystalDecisions.Shared.ExportFormatType", "PortableDocFormat"), fPath)
                If Not System.IO.File.Exists(fPath) Then
                    MsgBox("Datei " & fPath & " konnte nicht erstellt werden", MsgBoxStyle.Critical, header)
                    Exit Sub
                End If
                Eakte.eaNeueDatei(mnr, mid, inhalt, fPath, eakteDat)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            Try
                If fPath <> "" AndAlso Dir(fPath) <> "" Then Kill(fPath)
            Catch ex As Exception
            End Try
            If Not oCRep Is Nothing Then
                oCRep.Close()
                oCRep = Nothing
            End If
        End Try
    End Sub

End Module
