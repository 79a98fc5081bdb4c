' Stand-in für den Jet/ACE-OLE-DB-Provider (System.Data.OleDb) über SQLite: DataAdapter und
' CommandBuilder. Das Füllen und Zurückschreiben leistet DbDataAdapter/DbCommandBuilder von
' System.Data; hier stehen nur die OLE-DB-Eigenheiten (Platzhalter ?, Namen in [ ]).
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    Friend Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Event RowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Me.New(New OleDbCommand(selectCommandText, selectConnection))
        End Sub

        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    Friend Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        ''' <summary>
        ''' UPDATE und DELETE suchen die Zeile nur über ihren Schlüssel: SQLite vergleicht die
        ''' gespeicherten Werte nach ihrer Schreibweise (Single, Datum, Ja/Nein), nicht nach dem
        ''' Access-Typ, und fände mit allen Werten im WHERE Zeilen nicht wieder.
        ''' </summary>
        Public Sub New()
            QuotePrefix = "["
            QuoteSuffix = "]"
            ConflictOption = ConflictOption.OverwriteChanges
        End Sub

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            Me.New()
            DataAdapter = adapter
        End Sub

        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
        End Sub

        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "p" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return "?"
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            ' DataAdapter ist beim Setzen noch der alte Adapter: ist es dieser, wird abgemeldet.
            If adapter Is DataAdapter Then
                RemoveHandler DirectCast(adapter, OleDbDataAdapter).RowUpdating, AddressOf adapterRowUpdating
            Else
                AddHandler DirectCast(adapter, OleDbDataAdapter).RowUpdating, AddressOf adapterRowUpdating
            End If
        End Sub

        Private Sub adapterRowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace
