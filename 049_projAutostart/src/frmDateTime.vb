''' <summary>
''' Date-range dialog: after it closes, the caller reads ok, aktDateFrom and aktDateTo. ok is True
''' only if OK was pressed and both picker values converted.
''' </summary>
Friend Class frmDateTime
    Public ok As Boolean = False
    Public aktDateFrom As Date
    Public aktDateTo As Date
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' The values round-trip through text and CDate; if either conversion throws, ok stays
            ' False but the form still closes.
            aktDateFrom = CDate(DateTimePicker1.Value.ToString)
            aktDateTo = CDate(DateTimePicker2.Value.ToString)
            ok = True
        Catch ex As Exception
        End Try
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ok = False
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnToDay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToDay.Click
        Try
            DateTimePicker1.Value = Now()
            DateTimePicker2.Value = Now()
        Catch ex As Exception
        End Try
    End Sub
End Class
