Public Class frmList

    Sub New(ByVal err As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            txt.Text = err
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' Each activation puts the caret at the start with nothing selected.
            txt.Select(0, 0)
        Catch ex As Exception
        End Try
    End Sub
End Class
