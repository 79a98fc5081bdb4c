' Handles the VKD import: each input row is checked, parsed into the shared BSS.bssItem, and then
' used to update the matching person row with a computed Beteiligung. initVKD must run first,
' because it sets the column order, the captions and the calculation cache that the other routines
' read. getDataVKD fills BSS.bssItem, and getPerson and putDataVKD then use it to find the Mandant
' and the person. putDataVKD loads the person's calculation buffers and derives a Versorgung value
' and a salary base, which together give the Abfindung.
Imports System.Math
Module BssVKDa

    ''' <summary>
    ''' Column order of the input rows. Each name's position is its index, so mnr is 0 and
    ''' Beteiligung is 5, which matches the fixed indexes used in testGueltigVKD.
    ''' </summary>
    Private Const reihenfolgeLang As String = _
        "mnr;persnr;name;vorname;Abfindung;Beteiligung"
    Friend Const captionsVKD As String = _
      "Mandantennummer;Personennr.;Name;Vorname;Abfindung;Beteiligung"
    ''' <summary>
    ''' initVKD creates this anew and hands it to both initBerechnungsLauf and ladeBufvarsPerson, so
    ''' all rows of one run share it.
    ''' </summary>
    Private berechnungsCache As cache


    ''' <summary>
    ''' Returns the strings "True" or "False", not a Boolean. Checks the fixed positions 0, 1 and 5
    ''' (Mandant, Personnr., Beteiligung), and the Abfindung column is not checked. Only the first
    ''' failing check is reported.
    ''' </summary>
    Friend Function testGueltigVKD(ByVal varr As String(), ByVal zeile As Int32) As String

        If varr(0).Trim.Length = 0 Then
            BSS.schreibe_fehler(zeile, "Mandant fehlt")
            Return "False"
        ElseIf varr(1).Trim.Length = 0 Then
            BSS.schreibe_fehler(zeile, "Personnr. fehlt")
            Return "False"
        ElseIf varr(5).Trim.Length = 0 Then
            BSS.schreibe_fehler(zeile, "mon. Beteiligung fehlt")
            Return "False"
        ElseIf Not IsNumeric(varr(5)) Then
            BSS.schreibe_fehler(zeile, "mon. Beteiligung falsch")
            Return "False"
        End If

        Return "True"
    End Function

    Friend Sub initVKD()


        berechnungsCache = New cache
        BSS.colReihenfolge = BSS.loadReihenfolge(Nothing, reihenfolgeLang)
        BSS.reihenfolge = reihenfolgeLang
        BSS.colReihenfolge = BSS.colReihenfolge
        BSS.captions = captionsVKD
        Dim akt_vorlage As String
        akt_vorlage = HPRSettings.getAktVorlage()

        vma.initBerechnungsLaufCache()
        rechengrundlagen.resetBewertungsverfahren()
        vma.initBerechnungsLauf(akt_vorlage, berechnungsCache)
    End Sub

    ''' <summary>
    ''' Replaces BSS.bssItem for each row. persnr and Beteiligung are located through the column
    ''' map, while mnr is read from position 0. Any exception is logged against the row and yields
    ''' False.
    ''' </summary>
    Friend Function getDataVKD(ByVal varr As String(), ByVal zeile As Int32) As Boolean

        BSS.bssItem = New bssBestand
        Try
            BSS.bssVarr = varr
            BSS.bssItem.importLogik = "VKD"

            BSS.bssItem.mnr(varr(0), "J")
            BSS.bssItem.persNr(BSS.feld(BSS.colReihenfolge("persnr")), "J")
            BSS.bssItem.beteiligungsFaktor = BSS.feld(BSS.colReihenfolge("Beteiligung"))


            Return True
        Catch ex As Exception
            BSS.schreibe_fehler(zeile, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Needs exactly one Mandant whose Mitglied equals the current mnr, then exactly one person
    ''' with that persnr under that Mandant's id. Zero or several matches log an error with row 0
    ''' and return Nothing.
    ''' </summary>
    Private Function getPerson(ByVal mds As clsMultiDS) As DataRow

        Dim dv As DataView

        dv = mds.DataTable("Mandant").DefaultView
        dv.RowFilter = "Mitglied='" & BSS.bssItem.mnr & "'"
        If dv.Count <> 1 Then
            BSS.schreibe_fehler(0, "Mandant " & BSS.bssItem.mnr & " nicht gefunden")
            Return Nothing
        End If

        Dim mid As Long = dv(0)("id")

        dv = mds.DataTable("person").DefaultView
        dv.RowFilter = "persnr='" & BSS.bssItem.persNr & "' AND mid=" & mid
        If dv.Count <> 1 Then
            BSS.schreibe_fehler(0, "Person " & BSS.bssItem.persNr & "/Mandant " & BSS.bssItem.mnr & " nicht gefunden")
            Return Nothing
        End If

        Return dv(0).Row
    End Function

    ''' <summary>
    ''' Returns "F" on any failure and "U" once the person's Beteiligung has been written.
    ''' </summary>
    Friend Function putDataVKD(ByRef mds As clsMultiDS, ByVal zeile As Int32) As String

        Dim dt As DataTable = mds.DataTable("Mandant")
        Dim dv As DataView = dt.DefaultView
        Dim institutionNeu As Boolean = False
        Dim dr As DataRow = Nothing

        Try

            dr = getPerson(mds)
            If dr Is Nothing Then Return "F"
            If dr("versorgungsart") <> "Beamtenversorgung" Then
                BSS.schreibe_fehler(zeile, "Keine Beamtenversorgung")
                Return "F"
            End If

            If Not vma.ladeBufvarsPerson(dr,
              mds.DataTable("persDyn").Rows(0),
              mds.DataTable("persTZ").Select("1=1"),
              mds.DataTable("persVek"),
              True, vmb.rgBerechnungsStichTag, berechnungsCache) Then
                BSS.schreibe_fehler(zeile, " ")
                Return "F"
            End If


            vmb.glob_z = vmb.buf_Altersrente_ab
            vmb.buf_anrbeg = vma.fn_anrbeg(vmb.buf_anrbeg,
              vmb.buf_eintritt, vmb.buf_sd_zusdat)
            ' Returns here without logging an error.
            If vmb.buf_anrbeg Is Nothing Then Return "F"

            vma.fn_buf_ktab(dr("Versorgungsart") & "", dr,
            mds.DataTable("PersTZ").Select("persid>-0"),
            vmb.buf_gebdat)

            ' Prefixing "0" turns an empty value into 0 and leaves a value such as "0.8" as 0.8. A
            ' result of 0 is treated as no reduction and stored back as 1.
            vmb.buf_kuerzungsfaktor = CDbl("0" & dr("Kuerzfaktor"))
            If vmb.buf_kuerzungsfaktor = 0 Then
                vmb.buf_kuerzungsfaktor = 1
                dr("Kuerzfaktor") = 1
            End If
            vmb.buf_kuerzErrechnen = dr("KuerzErrechnen")

            Dim vekVersorgung As Double()

            vekVersorgung = BeamtenVektor.build_beamtenvektoren(vmb.buf_anrbeg,
                                vmb.buf_ktab,
                                vmb.buf_kuerzungsfaktor,
                                vmb.buf_kuerzErrechnen,
                                True)

            ' The vector is indexed at glob_z, the Altersrente start assigned above.
            Dim versorgung As Double = Round(vekVersorgung(vmb.glob_z), 4)
            Dim rgf As Double

            ' The salary base is either computed from pay group, family allowance, career and
            ' allowance at the calculation date, or taken as entered.
            If dr("RgfGehaltErrechnen") Then
                rgf = Round(vmb.fn_g_a_b(
                                            dr("BesoldungsGruppe") & "",
                                            dr("FamilienZuschlag") & "",
                                            dr("Laufbahn") & "",
                                            dr("Zulage") & "",
                                vmb.rgBerechnungsStichTag, True, Nothing), 2)
            Else
                rgf = CDbl(dr("RgfGehaltEingabe"))
            End If

            ' Example: versorgung 2.5 and rgf 4000 give an Abfindung of 100.
            Dim abfindung As Double = versorgung * rgf / 100
            If abfindung = 0 Then
                BSS.schreibe_fehler(zeile, "Abfindung ist 0")
                Return "F"
            End If

            ' Stores one minus the imported amount relative to the Abfindung, so an imported 25
            ' against an Abfindung of 100 stores 0.75. The zero check above keeps this division
            ' finite.
            dr("Beteiligung") = Round(1 - CDbl(BSS.bssItem.beteiligungsFaktor) / abfindung, 2)

            Return "U"

        Catch ex As Exception
            BSS.schreibe_fehler(zeile, ex.Message)
            Return "F"
        End Try

    End Function

    ''' <summary>
    ''' Reads the Mandant number through the column map that initVKD sets up.
    ''' </summary>
    Friend Function getMnrVKD(ByVal varr() As String, ByVal zeile As Int32) As String

        Return varr(BSS.colReihenfolge("mnr"))
    End Function

End Module
