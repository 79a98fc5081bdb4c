' Ersatz für Microsoft SQL Server (System.Data.SqlClient) über SQLite: die Verbindung. Sie meldet
' sich an der Instanz auf diesem Rechner an (SqlInstanz: Windows-Anmeldung oder SQL-Anmeldung mit
' Kennwort) und öffnet die Datenbank aus "Initial Catalog", eine SQLite-Datei, als Verbindung des
' Jet-Ersatzes (stubs/Jet).
Imports System.Data.Common
Imports System.Data.OleDb

Namespace Global.System.Data.SqlClient

    Friend NotInheritable Class SqlConnection
        Inherits OleDbConnection

        ''' <summary>Die Datenbank nach USE; sonst die aus der Verbindungszeichenfolge.</summary>
        Private db As String
        ''' <summary>Name der Anmeldung (Login) und des Benutzers in der Datenbank.</summary>
        Friend Anmeldung As String = ""
        Friend Benutzer As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub

        Public Overrides ReadOnly Property Database As String
            Get
                If db IsNot Nothing Then Return db
                For Each key As String In {"Initial Catalog", "Database"}
                    If getKey(key) <> "" Then Return getKey(key)
                Next
                Return "master"
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return SqlInstanz.Version
            End Get
        End Property

        Friend Overrides Function datei() As String
            Return SqlInstanz.datei(Database)
        End Function

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("Die Verbindung wurde nicht geschlossen.")
            Anmeldung = SqlInstanz.anmelden(Me)
            oeffnen(Database)
        End Sub

        Private Sub oeffnen(ByVal name As String)
            If SqlInstanz.datei(name) Is Nothing Then Throw New SqlException("Die von der Anmeldung angeforderte Datenbank """ & name & """ kann nicht geöffnet werden. Fehler bei der Anmeldung für den Benutzer '" & Anmeldung & "'.")
            db = name
            MyBase.Open()
            Try
                Benutzer = SqlInstanz.benutzer(Me)
            Catch
                Close()
                Throw
            End Try
        End Sub

        Public Overrides Sub Close()
            MyBase.Close()
            db = Nothing
        End Sub

        ''' <summary>
        ''' USE: die Verbindung wechselt in eine andere Datenbank derselben Instanz.
        ''' </summary>
        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("Die Verbindung ist nicht geöffnet.")
            Dim vorher As String = db
            MyBase.Close()
            Try
                oeffnen(databaseName)
            Catch
                oeffnen(vorher)
                Throw
            End Try
        End Sub

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCommand("", Me)
        End Function

    End Class

End Namespace
