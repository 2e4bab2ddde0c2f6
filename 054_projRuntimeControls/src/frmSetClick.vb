''' <summary>
''' Branches on the sender's text when ComboBox1's selection changes, matching five fixed labels and
''' ignoring any errors.
''' </summary>
Friend Class frmSetClick

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            Select Case sender.text
            Case "Form"
            Case "Query"
            Case "Help"
            Case "Error"
            Case "Maschdat"
            End Select
        Catch ex As Exception

        End Try
    End Sub
End Class
