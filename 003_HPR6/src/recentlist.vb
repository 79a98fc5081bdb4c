' Keeps the RecentList setting as a pipe-separated, newest-first list of database paths, putting
' dbPath at the front, removing its older copy and any entry equal to dbNeu regardless of case,
' and keeping at most 20 entries.
Option Strict Off
Option Explicit On
Module recentlist
    Friend Sub addRecentList(ByVal dbPath As String, ByVal dbNeu As String)
        If My.Settings.RecentList = "" Then
            My.Settings.RecentList = dbPath
            Exit Sub
        End If
        Dim dbArr() As String = My.Settings.RecentList.Split("|")
        Dim i As Integer
        For i = 0 To dbArr.Length - 1
            If dbArr(i).ToUpper = dbPath.ToUpper Then
                dbArr(i) = ""
            End If
            If dbArr(i).ToUpper = dbNeu.ToUpper Then
                dbArr(i) = ""
            End If
        Next

        ' Blanked entries leave doubled separators, e.g. "A|B|C" with dbPath "b" becomes "b|A||C",
        ' and then "b|A|C".
        Dim s As String = dbPath & "|" & Join(dbArr, "|").Replace("||", "|")

        dbArr = s.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
        For i = dbArr.Length - 1 To 20 Step -1
            dbArr(i) = ""
        Next
        My.Settings.RecentList = Join(Array.FindAll(dbArr, Function(x) x <> ""), "|")
    End Sub
End Module
