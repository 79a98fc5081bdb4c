' Handles the person table's row-changing event with an empty body, leaving changes untouched.
Partial Class dsPrintServer
    Partial Class personDataTable

        Private Sub personDataTable_personRowChanging(sender As Object, e As personRowChangeEvent) Handles Me.personRowChanging

        End Sub

    End Class

End Class
