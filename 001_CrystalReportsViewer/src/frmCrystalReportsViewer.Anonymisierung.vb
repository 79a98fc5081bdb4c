' Masks person data in the loaded report's layout when the Anonymisierung setting is on. A first
' pass replaces field objects bound to {Person.Name} or {Person.PersNr} with text objects showing
' "xxxxx" at the same place and size. It also rebuilds {@person} formula fields as a text object
' that joins a PersNr part and a Name part, each masked or kept as a live field according to
' ano_PersNr and ano_Name. A second pass clones every text object, swaps paragraph elements that
' refer to {@person} for the same two parts, and writes the clone back with Modify. Crystal types
' are resolved through crlb by their fully qualified name strings, and changes go through
' reportDocument's ReportObjectController.
Partial Public Class frmCrystalReportsViewer
    Inherits Form

    ''' <summary>
    ''' Works against the reportDocument field, and every Add, Remove and Modify below changes its
    ''' ReportClientDocument in place.
    ''' </summary>
    Private Sub doAnonymize(ByVal doc)
        Try
            ' These name-based lookups run before the settings check, so if a type or enum member
            ' cannot be resolved, the exception is thrown even when anonymising is off.
            Dim crFieldKind = crlb.getEnumValue("CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum", "crReportObjectKindField")
            Dim crFieldObjectClassType = crlb.getClassType("CrystalDecisions.ReportAppServer.ReportDefModel.FieldObject")
            Dim crTextKind = crlb.getEnumValue("CrystalDecisions.ReportAppServer.ReportDefModel.CrReportObjectKindEnum", "crReportObjectKindText")

            ' With the setting off the method returns without touching the report.
            If My.Settings.Anonymisierung() Then
                ' Daten anonymisieren
                Dim reportObjectController = crlb.loadProperty("CrystalDecisions.ReportAppServer.Controllers.ReportDefController2Class", "ReportObjectController", reportDocument.ReportClientDocument.ReportDefController, Nothing, Nothing)
                Dim _CrReportObjects
                ' Only field objects are returned here; text objects are handled by the second
                ' pass further down.
                _CrReportObjects = crlb.loadMethod("CrystalDecisions.ReportAppServer.Controllers.ReportObjectControllerClass", "GetReportObjectsByKind", reportObjectController, crFieldKind)
                ' The upper bound is evaluated once when the loop starts, so the loop runs over
                ' the count at that moment.
                For i As Integer = 0 To _CrReportObjects.count - 1
                    Dim _CrField = crlb.loadProperty("CrystalDecisions.ReportAppServer.ReportDefModel.ReportObjectsClass", "Item", _CrReportObjects, Nothing, i)
                    ' This is a plain comparison of the DataSource string as it stands, while the
                    ' {@person} check below lowercases the value first.
                    If ano_Name AndAlso _CrField.DataSource = "{Person.Name}" Then
                        ' A text object holds Paragraphs, and each paragraph holds
                        ' ParagraphElements; here the placeholder gets one paragraph with one text
                        ' element.
                        Dim _CrNewText = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.TextObjectClass", Nothing)
                        Dim _CrNewParagraph = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphClass", Nothing)
                        ' The font is set on the paragraph here and again on the text object
                        ' itself further down.
                        Call createFont(_CrNewParagraph.FontColor.Font)
                        Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                        _CrNewParagraphElement.Text = "xxxxx"
                        _CrNewParagraph.ParagraphElements.Add(_CrNewParagraphElement)
                        _CrNewText.Paragraphs.Add(_CrNewParagraph)

                        ' The geometry is copied from the field so the placeholder takes exactly
                        ' the same spot.
                        _CrNewText.Width = _CrField.Width
                        _CrNewText.Height = _CrField.Height
                        _CrNewText.Top = _CrField.Top
                        _CrNewText.Left = _CrField.Left

                        Call createFont(_CrNewText.FontColor.Font)

                        ' The new object goes into the section found from the field's Name, so it
                        ' must be added while _CrField is still available, before the Remove.
                        reportDocument.ReportClientDocument.ReportDefController.ReportObjectController.Add(_CrNewText, getSectionByName(_CrField.Name, reportDocument))

                        reportDocument.ReportClientDocument.ReportDefController.ReportObjectController.Remove(_CrField)


                    End If

                    ' These are independent If blocks, so each field is tested against all three
                    ' conditions in turn.
                    If ano_PersNr AndAlso _CrField.DataSource = "{Person.PersNr}" Then
                        Dim _CrNewText = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.TextObjectClass", Nothing)
                        Dim _CrNewParagraph = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphClass", Nothing)
                        Call createFont(_CrNewParagraph.FontColor.Font)
                        Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                        _CrNewParagraphElement.Text = "xxxxx"
                        _CrNewParagraph.ParagraphElements.Add(_CrNewParagraphElement)
                        _CrNewText.Paragraphs.Add(_CrNewParagraph)

                        _CrNewText.Width = _CrField.Width
                        _CrNewText.Height = _CrField.Height
                        _CrNewText.Top = _CrField.Top
                        _CrNewText.Left = _CrField.Left

                        Call createFont(_CrNewText.FontColor.Font)

                        reportDocument.ReportClientDocument.ReportDefController.ReportObjectController.Add(_CrNewText, getSectionByName(_CrField.Name, reportDocument))

                        reportDocument.ReportClientDocument.ReportDefController.ReportObjectController.Remove(_CrField)


                    End If

                    ' Unlike the two cases above, this one is lowercased before comparing, and it
                    ' runs whatever the flags are. With both flags off, the new text object still
                    ' replaces the formula but shows the live PersNr and Name fields.
                    If _CrField.DataSource.ToLower = "{@person}" Then
                        Dim _CrNewText = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.TextObjectClass", Nothing)
                        Dim _CrNewParagraph = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphClass", Nothing)
                        Call createFont(_CrNewParagraph.FontColor.Font)
                        ' Example: with ano_PersNr on and ano_Name off, the paragraph becomes
                        ' "xxxxx", " ", then a field element bound to {Person.Name}.
                        If ano_PersNr Then
                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                            _CrNewParagraphElement.Text = "xxxxx"
                            _CrNewParagraph.ParagraphElements.Add(_CrNewParagraphElement)
                        Else
                            ' A field element with a DataSource keeps the real value bound, so
                            ' this part is shown unmasked.
                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphFieldElementClass", Nothing)
                            _CrNewParagraphElement.DataSource = "{Person.PersNr}"
                            _CrNewParagraph.ParagraphElements.Add(_CrNewParagraphElement)
                        End If

                        ' The space separates the PersNr part from the Name part in this single
                        ' paragraph.
                        Dim _space = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                        _space.Text = " "

                        _CrNewParagraph.ParagraphElements.Add(_space)

                        If ano_Name Then
                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                            _CrNewParagraphElement.Text = "xxxxx"
                            _CrNewParagraph.ParagraphElements.Add(_CrNewParagraphElement)
                        Else
                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphFieldElementClass", Nothing)
                            _CrNewParagraphElement.DataSource = "{Person.Name}"
                            _CrNewParagraph.ParagraphElements.Add(_CrNewParagraphElement)
                        End If

                        _CrNewText.Paragraphs.Add(_CrNewParagraph)

                        _CrNewText.Width = _CrField.Width
                        _CrNewText.Height = _CrField.Height
                        _CrNewText.Top = _CrField.Top
                        _CrNewText.Left = _CrField.Left

                        Call createFont(_CrNewText.FontColor.Font)

                        reportDocument.ReportClientDocument.ReportDefController.ReportObjectController.Add(_CrNewText, getSectionByName(_CrField.Name, reportDocument))

                        reportDocument.ReportClientDocument.ReportDefController.ReportObjectController.Remove(_CrField)

                    End If
                Next

                ' Second pass over text objects, which can embed {@person} as a paragraph element
                ' rather than as a field object.
                _CrReportObjects = crlb.loadMethod("CrystalDecisions.ReportAppServer.Controllers.ReportObjectControllerClass", "GetReportObjectsByKind", reportObjectController, crTextKind)
                For i As Integer = 0 To _CrReportObjects.count - 1
                    Dim _CrText = crlb.loadProperty("CrystalDecisions.ReportAppServer.ReportDefModel.ReportObjectsClass", "Item", _CrReportObjects, Nothing, i)
                    ' Edits are made on the clone, and the Modify call at the end of the loop body
                    ' replaces the original with it.
                    Dim _CrNewText = _CrText.Clone(True)
                    For Each _CrParagraphs In _CrNewText.Paragraphs
                        For Each _CrParagraph In _CrParagraphs.ParagraphElements
                            ' The element type must implement the interface resolved by name, so only
                            ' such elements are checked for a data source.
                            If crlb.getClassType("CrystalDecisions.ReportAppServer.ReportDefModel.ISCRParagraphFieldElement").IsAssignableFrom(_CrParagraph.GetType) Then
                                ' Only field elements whose DataSource is exactly {@person},
                                ' ignoring case, are replaced.
                                Dim _CrParagraphField = _CrParagraph
                                If (_CrParagraphField.DataSource IsNot Nothing) Then
                                    If _CrParagraphField.DataSource.ToLower = "{@person}" Then
                                        ' The two new parts are inserted in front of the matching
                                        ' element, and the element itself is removed afterwards by
                                        ' its shifted index.
                                        Dim elementIndex As Integer = _CrParagraphs.ParagraphElements.FindIndexOf(_CrParagraphField)

                                        If ano_PersNr Then
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                                            _CrNewParagraphElement.Text = "xxxxx"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex, _CrNewParagraphElement)
                                        Else
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphFieldElementClass", Nothing)
                                            _CrNewParagraphElement.DataSource = "{Person.PersNr}"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex, _CrNewParagraphElement)
                                        End If
                                        If ano_Name Then
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                                            _CrNewParagraphElement.Text = "xxxxx"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex + 1, _CrNewParagraphElement)
                                        Else
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphFieldElementClass", Nothing)
                                            _CrNewParagraphElement.DataSource = "{Person.Name}"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex + 1, _CrNewParagraphElement)
                                        End If
                                        ' Example: for elements [A, {@person}, B] with
                                        ' elementIndex 1, inserting P at 1 gives [A, P, {@person},
                                        ' B]. Inserting N at 2 gives [A, P, N, {@person}, B], and
                                        ' removing index 3 leaves [A, P, N, B]. Unlike the field
                                        ' pass, no space element goes between the two parts.
                                        _CrParagraphs.ParagraphElements.Remove(elementIndex + 2)
                                    End If
                                End If
                            End If
                            ' This is a separate check from the field-element one above, aimed at
                            ' plain text elements.
                            If crlb.getClassType("CrystalDecisions.ReportAppServer.ReportDefModel.ISCRParagraphTextElement").IsAssignableFrom(_CrParagraph.GetType) Then
                                Dim _CrParagraphField = _CrParagraph
                                If (_CrParagraphField.Text IsNot Nothing) Then
                                    ' This match uses Contains, so the whole text element is
                                    ' replaced, and any other text in that same element is dropped
                                    ' along with the {@person} reference.
                                    If _CrParagraphField.Text.ToLower.Contains("{@person}") Then
                                        Dim elementIndex As Integer = _CrParagraphs.ParagraphElements.FindIndexOf(_CrParagraphField)
                                        If ano_PersNr Then
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                                            _CrNewParagraphElement.Text = "xxxxx"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex, _CrNewParagraphElement)
                                        Else
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphFieldElementClass", Nothing)
                                            _CrNewParagraphElement.DataSource = "{Person.PersNr}"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex, _CrNewParagraphElement)
                                        End If
                                        If ano_Name Then
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass", Nothing)
                                            _CrNewParagraphElement.Text = "xxxxx"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex + 1, _CrNewParagraphElement)
                                        Else
                                            Dim _CrNewParagraphElement = crlb.newObject("CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphFieldElementClass", Nothing)
                                            _CrNewParagraphElement.DataSource = "{Person.Name}"
                                            _CrParagraphs.ParagraphElements.Insert(elementIndex + 1, _CrNewParagraphElement)
                                        End If
                                        ' The same index shift applies as in the field-element
                                        ' case: the original element sits at elementIndex + 2
                                        ' after the two inserts.
                                        _CrParagraphs.ParagraphElements.Remove(elementIndex + 2)
                                    End If
                                End If
                            End If
                        Next
                    Next
                    ' Modify is called for every text object, including ones where nothing
                    ' matched.
                    reportDocument.ReportClientDocument.ReportDefController.ReportObjectController.Modify(_CrText, _CrNewText)
                Next

            End If
        Catch ex As Exception
            ' Objects already replaced stay replaced, so a failure partway leaves the report partly
            ' anonymised. The error goes on to fill_report, which reports it and returns no report.
            Console.WriteLine(ex.Message)
            ' A bare Throw rethrows the same exception and keeps its original stack trace.
            Throw
        End Try
    End Sub

End Class
