''' <summary>
''' Serves per-age table values from a shared cache keyed by table name, sex, birth year, value type
''' and age offset. The first instance for a given richttafel fills the cache through init for both
''' sexes and every birth year from 1900 to the current year. For each year, init picks the table
''' module, sets the globals rgRTStartJahr and rgRTEndeProjektion that the module's loader reads,
''' calls the loader and copies 96 ages for each of the seven types into hData. Later instances find
''' the cache filled and only keep their own sex and birth year for getData.
''' </summary>
Public Class Heubeck

    ''' <summary>
    ''' init lists these seven codes in this order, and code number t takes its values from table
    ''' column t.
    ''' </summary>
    Public Const RENTNER_STERBLICHKEIT As String = "RENT_STERB"
    Public Const INVALIDEN_STERBLICHKEIT As String = "INV_STERB"
    Public Const AKTIVEN_STERBLICHKEIT As String = "AKT_STERB"
    Public Const AKTIVER_INVALIDER As String = "AKT_INV"
    Public Const TOD_VERHEIRATET As String = "TOD_VERH"
    Public Const ALTER_WITWE_TOD As String = "WITWE_TOD"
    Public Const WITWE_STERB As String = "WITWE_STERB"

    Private richttafel As String
    Private geschlecht As String
    Private gebJahr As Integer
    ''' <summary>
    ''' Shared by all instances. A key is plain concatenation: "Heubeck2018G", "weiblich", 1960,
    ''' "AKT_STERB" and 45 give "Heubeck2018Gweiblich1960AKT_STERB45".
    ''' </summary>
    Private Shared hData As Dictionary(Of String, Double) = New Dictionary(Of String, Double)()

    Public Sub New(richttafel As String, geschlecht As String, gebJahr As Integer)
        Me.richttafel = richttafel
        ' getData uses this string verbatim in its keys, so it must be exactly "männlich" or
        ' "weiblich". Any other spelling or case finds no key, and every lookup returns 0.
        Me.geschlecht = geschlecht
        Me.gebJahr = gebJahr

        ' The cache is filled once per richttafel, for both sexes and birth years 1900 to the current year.
        If Not hData.ContainsKey(richttafel & "männlich" & 1900 & RENTNER_STERBLICHKEIT & 0) Then
            For Each g As String In New String() {"männlich", "weiblich"}
                For y As Integer = 1900 To Date.Now.Year
                    init(g, y, richttafel)
                Next
            Next
        End If

    End Sub


    Public Function getData(type As String, alter As Integer) As Double
        Try
            'Zuerst werden die Alterswerte ab 20 in den Daten aufgeführt 
            If alter >= 20 Then
                ' & binds looser than -, so the offset is computed first: alter 65 looks up offset
                ' 45. Ages above 115, birth years outside 1900 to the load year and unknown types
                ' find no key and yield 0.
                If hData.ContainsKey(richttafel & geschlecht & gebJahr & type & alter - 20) Then
                    Return hData(richttafel & geschlecht & gebJahr & type & alter - 20)
                Else
                    Return 0.0
                End If
            End If
            Return 0.0
        Catch ex As Exception
            Return 0.0
        End Try
    End Function

    Private Sub init(geschlecht As String, gebJahr As Integer, richttafel As String)
        Dim geschl As Integer
        If geschlecht.ToLower() = "männlich" Then
            geschl = 0
        Else
            geschl = 1
        End If

        If Not hData.ContainsKey(richttafel & geschlecht & gebJahr) Then
            Dim typen As List(Of String)

            ' On first use this allocates the shared four-dimensional array, whose one-element
            ' placeholder is what Length = 1 detects. It also sets the globals the loader uses to
            ' cap birth years, so this block must run before the loader call.
            Select Case richttafel
                Case "Heubeck2005G"
                    If heub2005G.heubtab2005.Length = 1 Then
                        heub2005G.heubtab2005 = New Double(2, heub2005G.maxGebJahrHPRHN - 1887, 96, 7) {}
                    End If
                    rgRTEndeProjektion = heub2005G.maxGebJahrHPRHN
                    rgRTStartJahr = heub2005G.startJahr

                Case "Heubeck2018G"
                    rgRTEndeProjektion = heub2018G.maxGebJahrHPRHN
                    rgRTStartJahr = heub2018G.startJahr
                    If heub2018G.heubtab2018.Length = 1 Then
                        heub2018G.heubtab2018 = New Double(2, heub2018G.maxGebJahrHPRHN - 1900, 96, 8) {}
                    End If
                Case Else
                    rgRTEndeProjektion = heub2018G.maxGebJahrHPRHN
                    rgRTStartJahr = heub2018G.startJahr
                    If heub2018G.heubtab2018.Length = 1 Then
                        heub2018G.heubtab2018 = New Double(2, heub2018G.maxGebJahrHPRHN - 1900, 96, 8) {}
                    End If
            End Select

            typen = New List(Of String)
            typen.AddRange(New String() {RENTNER_STERBLICHKEIT, INVALIDEN_STERBLICHKEIT, AKTIVEN_STERBLICHKEIT, AKTIVER_INVALIDER, TOD_VERHEIRATET, ALTER_WITWE_TOD, WITWE_STERB})

            If richttafel = "Heubeck2018G" Then

                Call heub2018G.lade_heubecktafeln2018(gebJahr, geschl)

                For t As Integer = 0 To typen.Count - 1
                    For alter As Integer = 0 To 95
                        ' The birth year is indexed from 1900, the same offset the 2018 loader
                        ' uses when it stores rows.
                        hData.Add(richttafel & geschlecht & gebJahr & typen(t) & alter, heub2018G.heubtab2018(geschl, gebJahr - 1900, alter, t))
                    Next

                    ' For the first type, offsets 75 to 95 (ages 95 and up) are replaced with
                    ' column 7. Column 7 prefers fldqsg over fldqsr, the reverse of column 0.
                    If t = 0 Then
                        For a As Integer = 75 To 95
                            hData(richttafel & geschlecht & gebJahr & typen(t) & a) = heub2018G.heubtab2018(geschl, gebJahr - 1900, a, 7)
                        Next
                    End If
                Next

            ElseIf richttafel = "Heubeck2005G" Then

                Call heub2005G.lade_heubecktafeln2005(gebJahr, geschl)

                For j As Integer = 0 To typen.Count - 1
                    For alter As Integer = 0 To 95
                        ' The birth year is indexed from 1887 here, matching the offset the 2005
                        ' loader writes to.
                        hData.Add(richttafel & geschlecht & gebJahr & typen(j) & alter, heub2005G.heubtab2005(geschl, gebJahr - 1887, alter, j))
                    Next
                Next

            Else
                '''Default nimmt Werte 1
                For j As Integer = 0 To typen.Count - 1
                    For alter As Integer = 0 To 95
                        ' No database read happens on this path, though the globals above were
                        ' still set from the 2018 module.
                        hData.Add(richttafel & geschlecht & gebJahr & typen(j) & alter, 1)
                    Next
                Next

            End If
        End If
    End Sub

End Class
