''' <summary>
''' Shows a grid of per-person statistics from a REST API, limited to the persons selected from the
''' local database. The constructor builds and loads a Person/Mandant query, and the Load handler
''' uses those rows twice. First it takes the distinct Mandant names as user names for token
''' lookups. Then it uses them to filter the returned statistics by member and PersNr. Which API
''' path runs depends on the global automation flags and the AUTOVersion parameter.
''' </summary>
Public Class frmStatistics
    Private mds As clsMultiDS
    Private url As String

    Public Sub New(Optional ByVal mid As Integer = -1, Optional ByVal pid As Integer = -1)
        ' This call is required by the designer.
        InitializeComponent()
        url = getSysPar("url_to_api", "")

        Dim wherePid As String = ""
        ' A person id takes precedence over a mandant id; when both are -1 there is no WHERE
        ' clause and every person is loaded.
        If pid <> -1 Then
            wherePid = " WHERE Person.id=" & pid
        ElseIf mid <> -1 Then
            wherePid = " WHERE Person.mid=" & mid
        End If

        Dim sql As String = "SELECT Mandant.Mitglied, Mandant.MandantName, Person.PersNr, Person.Name FROM (Person INNER JOIN Mandant ON Mandant.id=Person.mid)" & wherePid & " ORDER BY Mandant.Mitglied, Person.PersNr"
        ' The table is registered as "Person", the name the Load handler looks it up by.
        mds = New clsMultiDS(sql, "Person", hpr5Conn, False, Nothing, False)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmStatistics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim UserList As New List(Of String)
        Dim personString As String
        For Each row As DataRow In mds.getDataTable("Person").Rows
            personString = String.Format("{0}||{1}::{2}||{3}", row(0), row(1), row(2), row(3))
            ' Column 1 (MandantName) is collected without duplicates and later serves as the user
            ' name for token requests.
            If Not UserList.Contains(row(1)) Then
                UserList.Add(row(1))
            End If
        Next
        Dim rStat As New StatisticsApi(url)
        Dim statlist As New List(Of StatisticsApi.Statistics)

        ' Token mode applies in two cases: automation without a capture client, or both flags set
        ' while AUTOVersion reads "Berechnungs-Automatisierung".
        If (glob_BerechnungsAutomatisierung = True And glob_ErfassungsClient = False) Or (glob_BerechnungsAutomatisierung = True And glob_ErfassungsClient = True And getSysPar("AUTOVersion", "") = "Berechnungs-Automatisierung") Then
            Dim rest_user As New UserApi(url)
            Dim token_list As New List(Of String)
            For Each usr As String In UserList
                Dim token As String = rest_user.getTokenByUserName(Nothing, lblState, usr)
                ' Users whose lookup returns an empty token are dropped, so no statistics are
                ' fetched for them.
                If token <> "" Then token_list.Add(token)
            Next
            For Each token As String In token_list
                statlist.AddRange(rStat.getStatistics(token, Nothing, lblState))
            Next
        Else
            ' Outside token mode, a single call without a token supplies the whole list.
            statlist = rStat.getStatistics(Nothing, lblState)
        End If

        grdStatistics.Rows.Clear()
        For Each stat As StatisticsApi.Statistics In statlist
            Dim isRelevant As Boolean = False
            ' Each statistic is checked against every person row until the first match. For
            ' example, a Mitglied of "u - 12" matches a statistic with username "u" and member
            ' "12".
            For Each row As DataRow In mds.getDataTable("Person").Rows
                ' A statistic is shown only when the Mitglied is its member value, or "username - member"
                ' as received in calculation automation, and the PersNr matches; appending ""
                ' turns a null Mitglied into an empty string.
                If ((row(0) & "") = stat.member Or (row(0) & "") = stat.username & " - " & stat.member) And row(2) = stat.person_number Then
                    isRelevant = True
                    Exit For
                End If
            Next
            If isRelevant Then
                grdStatistics.Rows.Add(stat.username, stat.email, stat.member, stat.person_number, stat.person_state, stat.person_error, stat.input_date, stat.output_date, stat.deleted_date)
            End If
        Next

    End Sub
End Class
