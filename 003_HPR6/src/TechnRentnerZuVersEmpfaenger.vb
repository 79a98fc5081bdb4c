''' <summary>
''' Collects the IDs of active members whose computed retirement date falls on or before a given
''' cut-off date. Persons (optionally one client's), the client IDs and the general calculation
''' settings are loaded into one clsMultiDS. For each active person,
''' RentenEintritt.getRenteAbmitAnhebung supplies a retirement age in whole years, and birth date
''' plus that age is compared with the cut-off. getIDOfMandant and get45DJ each read a single value
''' from a clsMultiDS and fall back to 0 or False after showing a message.
''' </summary>
Module TechnRentnerZuVersEmpfaenger

    Public Function technRentnerToVersEmpfaenger(ByVal stichtag As Date, Optional ByVal id As Integer = -1) As List(Of Integer)
        Dim where As String = ""
        Dim whereMandant As String = ""

        ' An id of -1 means all clients; any other value restricts the persons by MID and the
        ' client query by id.
        If id <> -1 Then where = " WHERE MID=" & id
        If id <> -1 Then whereMandant = " WHERE id=" & id
        Dim mds As New clsMultiDS("SELECT * FROM Person" & where, "Person", GlobalVars.hpr5Conn, False, Nothing, False)
        mds.Add("SELECT ID FROM Mandant" & whereMandant, "Mandant", False, Nothing, False)
        mds.Add("SELECT * FROM RechengrundlagenAllgemein", "RechengrundlagenAllgemein", False, Nothing, False)

        Dim geburtsdatum As Date
        Dim versorgungsart As String
        Dim personengruppe As String
        Dim zulage As String
        Dim result As New List(Of Integer)

        Dim isRate45DJForAll As Boolean = get45DJ(mds)
        Dim endOfPreviousYear As Date = stichtag
        Dim renteAb As Date

        Dim isBeamt As Boolean


        With mds.get_DataTable("Person")

            For Each row As DataRow In .Rows
                ' People without a birth date are skipped before any conversion, since no
                ' retirement date can be derived for them.
                If row("gebdat") Is DBNull.Value Then Continue For
                geburtsdatum = row("gebdat")
                zulage = "" & row("zulage")
                versorgungsart = row("versorgungsart")
                personengruppe = row("personengruppe")
                isBeamt = CBool(versorgungsart.Trim().ToLower().StartsWith("beamt"))

                If personengruppe.Trim().ToLower().StartsWith("aktiv") Then
                    Dim cache As New cache

                    Dim jahre As Integer = RentenEintritt.getRenteAbmitAnhebung(row("RenteAb") & "", row("MID") & "", row("gebdat") & "", row("Personengruppe") & "", row("zulage") & "", row("DatumErstZugang") & "", row("laufbahn") & "", buf_ktab, CBool(row("KuerzErrechnen")), cache, isBeamt)
                    renteAb = geburtsdatum.AddYears(jahre)

                    ' A retirement date equal to or before the cut-off counts. Example: born
                    ' 1958-05-10 with 66 years gives 2024-05-10; against a cut-off of 2024-12-31
                    ' CompareTo is negative, so the ID is added.
                    Dim res As Integer = renteAb.CompareTo(endOfPreviousYear)
                    If res <= 0 Then
                        result.Add(CInt(row("ID")))
                    End If
                End If

            Next
        End With

        Return result
    End Function


    Public Function getIDOfMandant(ByVal mandant As String, ByVal mds As clsMultiDS) As Integer
        Dim result As Integer = 0
        Try
            ' Only the text before the first colon is matched, so "1234: Name" looks up Mitglied
            ' 1234; single quotes are doubled for the SQL literal.
            mds.Add("SELECT Id FROM Mandant WHERE Mitglied='" & mandant.Split(":")(0).Trim.Replace("'", "''") & "'", "Mandant", False, Nothing, False)
            result = mds.get_DataTable("Mandant").Rows(0).Item("Id")
            ' Only reached when a row was found; if the lookup throws, the table stays in mds and
            ' 0 is returned.
            mds.DeleteTable("Mandant")
        Catch ex As Exception
            MsgBox("Fehler beim Holen der Mandanten-ID!")
        End Try
        Return result
    End Function

    Private Function get45DJ(ByVal mds As clsMultiDS) As Boolean
        Dim result As Boolean = False
        Try
            ' Reads rente45DJ from the first settings row; with no row the message is shown and
            ' False is returned.
            result = mds.get_DataTable("RechengrundlagenAllgemein").Rows(0).Item("rente45DJ")
        Catch ex As Exception
            MsgBox("Fehler beim Holen der Rechengrundlagen!")
        End Try
        Return result
    End Function

End Module
