Module bssTallaNia
    ''' <summary>
    ''' Returns one "(year|value)" entry per calendar year, where value is that year's hours
    ''' weighted by each span's factor, divided by the year's total hours; returns Nothing when any
    ''' parse fails.
    ''' </summary>
    Friend Function getKDZtz(ByVal tzText As String) As String
        Dim stunden As Integer, tage As Single, anzahlJahr, jahr As Integer
        Dim buf As String = ""
        Dim datumAlt As Date = CDate("01.01.1755")
        Dim dezimal As Single
        Dim buf2 As String = ""
        Dim x, i As Integer
        Dim Span() As String, datenSpan() As String

        Try
            ' Input may be "(a|...)(b|...)" or ";"-separated, and both become ";"-separated; the
            ' empty item after the last ";" is skipped.
            If tzText.StartsWith("(") Then
                tzText = tzText.Replace("(", "").Replace(")", ";")
            End If

            datenSpan = tzText.Split(";")

            For i = 0 To datenSpan.Length - 1
                If datenSpan(i) <> "" Then
                    Span = datenSpan(i).Split("|")
                    anzahlJahr = strToDate(Span(0)).Year
                    jahr = strToDate(Span(1)).Year
                    If anzahlJahr = jahr Then
                        buf2 = buf2 & "(" & datenSpan(i) & ")"
                    Else
                        ' Splits a span that crosses years into per-year pieces. For example,
                        ' 01.11.2022|28.02.2024 becomes 01.11.2022|31.12.2022,
                        ' 01.01.2023|31.12.2023 and 01.01.2024|28.02.2024, each keeping the four
                        ' trailing fields.
                        For x = anzahlJahr To jahr
                            Select Case x
                                Case anzahlJahr
                                    buf2 = buf2 & "(" & Span(0) & "|" & "31.12." & x & "|" & Span(2) & "|" & Span(3) & "|" & Span(4) & "|" & Span(5) & ")"
                                Case jahr
                                    buf2 = buf2 & "(" & "01.01." & jahr & "|" & Span(1) & "|" & Span(2) & "|" & Span(3) & "|" & Span(4) & "|" & Span(5) & ")"
                                Case Else
                                    buf2 = buf2 & "(" & "01.01." & x & "|" & "31.12." & x & "|" & Span(2) & "|" & Span(3) & "|" & Span(4) & "|" & Span(5) & ")"
                            End Select
                        Next
                    End If
                End If
            Next

            If buf2.StartsWith("(") Then
                buf2 = buf2.Replace("(", "").Replace(")", ";")
            End If

            datenSpan = buf2.Split(";")
            anzahlJahr = 0

            For i = 0 To datenSpan.Length - 1
                If datenSpan(i).Length > 1 Then
                    Span = datenSpan(i).Split("|")
                    ' The factor is field 5 if given, otherwise field 3 divided by field 4, or 0
                    ' when field 4 is 0.
                    If Span(5) <> "" Then
                        dezimal = CSng(Span(5))
                    ElseIf Span(4) = 0 Then
                        dezimal = 0
                    Else
                        dezimal = Span(3) / Span(4)
                    End If

                    ' Pieces must come in ascending year order. Only a larger year starts a new
                    ' bucket, and an earlier year fails the same-year check below, giving Nothing.
                    If strToDate(Span(0)).Year > anzahlJahr Then
                        ' datumAlt keeps its 1755 start value until a piece is added, so the first
                        ' year change emits nothing.
                        If datumAlt.Year > 1900 Then
                            'Stunden Schnitt / Jahr
                            buf = buf & "(" & anzahlJahr & "|" & tage / stunden & ")"

                        End If

                        anzahlJahr = strToDate(Span(0)).Year
                        ' Hours from 1 January to the day after 31 December: 8760, or 8784 in a
                        ' leap year.
                        stunden = DateDiff(DateInterval.Hour, strToDate("01.01." & anzahlJahr), DateAdd(DateInterval.Day, 1, DateSerial(anzahlJahr, 12, 31)))
                        tage = 0
                    End If

                    If strToDate(Span(1)).Year = anzahlJahr Then
                        ' Inclusive hours times factor. For example, 01.07.2023|31.12.2023 with
                        ' factor 0.5 adds 4416 × 0.5 = 2208, giving ≈0.252 for 2023.
                        tage = tage + (DateDiff(DateInterval.Hour, strToDate(Span(0)), DateAdd(DateInterval.Day, 1, strToDate(Span(1)))) * dezimal)
                        datumAlt = DateAdd(DateInterval.Day, 1, strToDate(Span(1)))
                    Else
                        buf = Nothing
                        Exit Try
                    End If
                End If
            Next

            ' The last year is emitted only here, and only when its weighted hours are positive.
            If tage > 0 Then
                buf = buf & "(" & anzahlJahr & "|" & tage / stunden & ")"
            End If

        Catch ex As Exception
            buf = Nothing
        End Try
        Return buf
    End Function

    Private Function strToDate(ByVal dateStr As String) As Date
        ' Expects "dd.mm.yyyy"; non-numeric parts throw, and the caller turns that into Nothing.
        Dim s() As String = dateStr.Split(".")
        Return DateSerial(s(2), s(1), s(0))
    End Function
End Module
