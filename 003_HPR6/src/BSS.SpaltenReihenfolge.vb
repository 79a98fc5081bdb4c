' Matches the header captions of an imported row to internal field names, and declares the claim
' kinds the import uses. readReihenfolge pairs a semicolon list of captions with a semicolon list
' of internal names by position. It then returns a collection whose keys are internal names and
' whose values are column positions.
Option Strict Off
Option Explicit On

Imports HPR6
Imports HPR6.PrAllg
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports HPR6.bssATZ


Partial Module BSS


    <System.Runtime.InteropServices.ComVisible(False)>
    Friend Enum anspruch
        aktiver = 1
        ehAktiver = 2
        rentner = 3
        witwe = 4
        waise = 5
        invalide = 6
        waiseLb = 7
        ehrensoldHessen = 8
        ehrensoldRp = 9
        unfallausgleich = 10
        wahlbeamter = 11
    End Enum


    Friend Function readReihenfolge(ByVal varr() As String, ByVal reihenfolgeLang As String, ByVal captions As String) As Collection

        Dim colCaptionsBest As Collection = New Collection
        Dim captionsBest() As String = captions.Split(";")
        Dim languageIndexBest() As String = reihenfolgeLang.Split(";")

        'CaptionsBest durchlaufen und colCaptions füllen
        For j As Integer = 0 To captionsBest.Length - 1
            If captionsBest(j).Trim() <> "" Then
                ' Empty caption slots are skipped, so their internal names never match a header
                ' column.
                colCaptionsBest.Add(languageIndexBest(j), captionsBest(j).Trim())
            End If
        Next

        Dim treffer As Collection = New Collection

        'Schleife über libelle und treffer erzeugen
        For j As Integer = 0 To varr.Length - 1
            If varr(j).Trim() <> "" Then
                If colCaptionsBest.Contains(varr(j).Trim()) Then
                    ' Keys are internal names and values are column positions; a caption that
                    ' appears twice in the header makes Add throw because the key already exists.
                    treffer.Add(j, colCaptionsBest(varr(j).Trim()))
                Else
                    treffer.Add(j, "Unbek." & j)
                End If
            Else
                ' An empty column is keyed by its own position, for example "1", so it still takes
                ' up its index.
                treffer.Add(j, j)
            End If

        Next

        'Schleife über languageindex und Treffer füllen
        For j As Integer = 0 To languageIndexBest.Length - 1
            ' Example: the header Personennummer, empty, Foo with captions
            ' Mandantennummer;Personennummer and names mnr;persnr gives persnr→0, "1"→1 and
            ' "Unbek.2"→2. Then mnr, which is not in the header, gets position 3.
            If Not treffer.Contains(languageIndexBest(j)) Then
                ' Each name missing from the header gets the next free position past the row's
                ' columns, because Count grows with every Add.
                treffer.Add(treffer.Count, languageIndexBest(j))
            End If
        Next

        Return treffer

    End Function


    'Testen, ob in der Reihenfolge eine Ueberschrift steht
    Friend Function isUberschrift(ByVal zeile As Integer) As Boolean

        ' Returns False for every row number.
        isUberschrift = False

    End Function

End Module
