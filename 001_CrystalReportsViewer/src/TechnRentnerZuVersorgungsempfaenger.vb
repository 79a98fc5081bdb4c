''' <summary>
''' Technische Rentner: aktive Personen, deren Renteneintritt nach dem Recht ihres Bundeslandes
''' bis zu einem Stichtag erreicht ist und die damit zu Versorgungsempfängern werden.
''' </summary>
Friend Module TechnRentnerZuVersorgungsempfaenger

    ''' <summary>
    ''' Die Bundesländer in der Reihenfolge von HPR6 (PrConst.bundesLand): Index 0 der Bund, 14 leer.
    ''' </summary>
    Friend ReadOnly bundesLand() As String = {"Bund", "Baden-Württemberg", "Bayern", "Berlin", "Brandenburg", "Bremen", "Hamburg", "Hessen",
                                                 "Mecklenburg-Vorpommern", "Niedersachsen", "Nordrhein-Westfalen", "Rheinland-Pfalz", "Saarland",
                                                 "Sachsen", "", "Sachsen-Anhalt", "Schleswig-Holstein", "Thüringen"}

    ''' <summary>
    ''' Das Bundesland der Rechengrundlagen des Bestands; ohne Eintrag gilt der Bund.
    ''' </summary>
    Friend Function getBundesland(ByVal conn As clsConn) As String
        Dim mds As New clsMultiDS("SELECT * FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", conn, False, Nothing, False)
        Dim dt As DataTable = mds.DataTable("RechengrundlagenAllgemein")
        getBundesland = ""
        If dt.Rows.Count > 0 AndAlso dt.Columns.Contains("Bundesland") Then getBundesland = ("" & dt.Rows(0)("Bundesland")).Trim
        If getBundesland = "" Then getBundesland = bundesLand(0)
    End Function

    ''' <summary>
    ''' Die Regeln des Bundeslandes zu seinem Namen; ein unbekannter Name gibt die des Bundes.
    ''' </summary>
    Friend Function stringToBundesland(ByVal name As String) As Bundesland
        For Each bl As Bundesland In New Bundesland() {New BadenWuerttemberg, New Bayern, New Berlin, New Brandenburg, New Bremen, New Hamburg, New Hessen,
                                                       New MeckPom, New NDS, New NRW, New RheinlandPfalz, New Saarland, New Sachsen, New SachsenAnhalt, New SH, New Thueringen}
            If bl.getName.Trim.Equals(("" & name).Trim, StringComparison.CurrentCultureIgnoreCase) Then Return bl
        Next
        Return New Bund
    End Function

    ''' <summary>
    ''' Die IDs der aktiven Personen (id = -1: aller Mandanten, sonst des Mandanten id), deren
    ''' Renteneintritt nach den Regeln von bl auf oder vor dem Stichtag liegt.
    ''' </summary>
    Friend Function technRentnerToVersEmpfaenger(ByVal stichtag As Date, ByVal bl As Bundesland, ByVal id As Integer) As List(Of Integer)
        Dim where As String = ""
        If id <> -1 Then where = " WHERE MID=" & id
        Dim mds As New clsMultiDS("SELECT * FROM Person" & where, "Person", General.hpr5conn, False, Nothing, False)
        mds.Add("SELECT * FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", False, Nothing, False)
        Dim rg45DJ As Boolean = False
        Try
            rg45DJ = mds.DataTable("RechengrundlagenAllgemein").Rows(0).Item("rente45DJ")
        Catch ex As Exception
            MsgBox("Fehler beim Holen der Rechengrundlagen!")
        End Try

        Dim result As New List(Of Integer)
        For Each row As DataRow In mds.DataTable("Person").Rows
            If row("gebdat") Is DBNull.Value Then Continue For
            If Not ("" & row("personengruppe")).Trim().ToLower().StartsWith("aktiv") Then Continue For
            If bl.getRentenEintrittsDatumEcht(row("gebdat"), "" & row("zulage"), rg45DJ) <= stichtag Then result.Add(CInt(row("ID")))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Renteneintritt aus dem Rentenalter in Jahren (mit Bruchteil) und dem Geburtsdatum.
    ''' </summary>
    Friend Function getRentenEintrittsDatum(ByVal renteAb As Single, ByVal gebDat As Date) As Date
        Return New Bund().getRentenEintrittsDatum(renteAb, gebDat)
    End Function

End Module
