''' <summary>
''' Compares the version stored in a Crystal Reports document's author summary field with an
''' expected version for its file name, and warns the user when they differ. Expected versions come
''' from the reportsVersion.reportsVersionen string, which is parsed once into a collection on the
''' first check. saveReportVersioning produces that string by loading each .rpt in a folder and
''' writing a VB module whose reportsVersionen holds "NAME.RPT,version;" entries.
''' </summary>
Module ReportsVersioning

    ''' <summary>
    ''' Maps each upper-case report file name to its expected version; it stays Nothing until the
    ''' first check of a versioned report fills it.
    ''' </summary>
    Private colReportsVersioning As Collection = Nothing

    Friend Sub checkVersion(ByVal repName As String, ByVal reportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal msgText As String)

        Try

            Dim errText As String
            Dim vers As String

            ' Reports without an author entry carry no version and are skipped before the table is
            ' even built.
            vers = getReportVersion(reportDocument)

            If vers = "" Then
                Exit Sub
            End If

            If colReportsVersioning Is Nothing Then
                fillColReportsVersioning()
            End If

            If colReportsVersioning.Contains(repName.ToUpper) Then

                ' A name missing from the table passes silently; only a known name with a
                ' different version shows the message and the status-bar text.
                If vers <> colReportsVersioning(repName.ToUpper) Then

                    errText = msgText & vbNewLine & vbNewLine & "Die Aktualisierung ist ggf. nicht vollständig durchgeführt worden!"
                    errText &= vbNewLine & vbNewLine & "Gefunden Version " & vers & "  Erwartete Version " & colReportsVersioning(repName.ToUpper)
                    MsgBox(errText, MsgBoxStyle.Information, "HPR Pensionsrückstellung")
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = msgText & " Die Aktualisierung ist ggf. nicht vollständig durchgeführt worden!"
                End If
            End If


        Catch ex As Exception


        End Try


    End Sub
    ''' <summary>
    ''' Splits on ";" into entries and splits each entry on "," into name and version, and Add(item,
    ''' key) makes the trimmed name the key: "HPR01.RPT,1.2" yields key "HPR01.RPT" with value
    ''' "1.2". An entry needs its comma at position 2 or later and an untrimmed name longer than
    ''' four characters, so the empty piece after the final ";" is dropped.
    ''' </summary>
    Private Sub fillColReportsVersioning()

        Dim it As Integer
        Dim s1() As String
        Dim s() As String

        colReportsVersioning = New Collection

        s = reportsVersion.reportsVersionen.Split(";"c)
        For it = 0 To s.Length - 1

            If (s(it).IndexOf(",") > 1) Then
                s1 = s(it).Split(","c)
                If s1(1).Length > 0 And s1(0).Length > 4 Then
                    colReportsVersioning.Add(s1(1).Trim, s1(0).Trim)
                End If
            End If

        Next


    End Sub
    ''' <summary>
    ''' The version is the trimmed text of the author summary field; a missing field or any
    ''' exception gives "", which checkVersion treats as unversioned.
    ''' </summary>
    Friend Function getReportVersion(ByVal reportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument) As String

        Try

            If reportDocument.SummaryInfo.ReportAuthor Is Nothing Then
                Return ""
            Else
                Return reportDocument.SummaryInfo.ReportAuthor.ToString.Trim
            End If


        Catch ex As Exception

        End Try

        Return ""

    End Function
    Friend Sub saveReportVersioning(ByVal reportFilesPath As String)
        'Erzeugen des String für die Reportversionen

        Dim i As Integer
        Dim repFileName As String
        Dim rd As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim ver As String
        Dim pathStart As Integer

        Dim fn() As String

        frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Lade Drucklisten..."

        ' A trailing separator is needed so that cutting pathStart characters from each found path
        ' leaves only the file name.
        If Not (reportFilesPath.EndsWith("\") Or reportFilesPath.EndsWith("/")) Then
            reportFilesPath &= "\"
        End If

        'Dateien finden
        fn = System.IO.Directory.GetFiles(reportFilesPath, "*.rpt")
        pathStart = reportFilesPath.Length

        Using vstr As New System.IO.StreamWriter("../../version.vb", False, System.Text.Encoding.Default)

            vstr.WriteLine("Module reportsVersion")
            vstr.Write("    Friend reportsVersionen As String = " & Chr(34))

            For i = 0 To fn.Length - 1

                repFileName = fn(i).Substring(pathStart)
                System.Windows.Forms.Application.DoEvents()
                ' Names ending in "b.rpt" in any letter case are left out, and so, just below, are
                ' names containing HPRSUB.
                If Not repFileName.ToLower.EndsWith("b.rpt") Then
                    'Es exitieren zwei Library Reports für Personendaten in 5.3.32
                    'entweder HPRSUB.RPT oder HprSubPersB.RPT
                    'Die generieren Fehler in dieser Routine, id main library reports werden nicht disponiert!
                    System.Windows.Forms.Application.DoEvents()
                    If repFileName.ToUpper.IndexOf("HPRSUB") > -1 Then
                        Continue For
                    End If
                    frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "Versioniere " & repFileName
                    ' One ReportDocument is reused, loaded here and closed after each file is
                    ' read.
                    rd.Load(reportFilesPath & repFileName)
                    Try
                        ver = getReportVersion(rd)
                        If ver <> "" Then
                            ' Entries are written upper-case in the form fillColReportsVersioning
                            ' splits apart.
                            vstr.Write(repFileName.ToUpper & "," & ver & ";")
                        End If
                    Catch ex As Exception

                    End Try

                    rd.Close()
                End If

            Next

            vstr.WriteLine(Chr(34))
            vstr.WriteLine("End Module")

            frmBestandFunc.globFrmBestand.StatusStripInfo.Text = "FERTIG"

        End Using

    End Sub

End Module
