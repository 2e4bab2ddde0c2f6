''' <summary>
''' Eingabe-Form für eine Zeichenkette
''' </summary>
Friend Class frmInput

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Public ret As String
    ''' <summary>
    ''' erstellt eine Eingabeform
    ''' </summary>
    Public Sub New(ByVal prompt As String, ByVal deftext As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.lblPrompt.Text = prompt
        Me.txt.Text = deftext
        ' ret starts as the default text, so Cancel, Escape or closing the window hands back
        ' deftext unchanged; only OK copies the edited text.
        ret = deftext
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ret = txt.Text
        Me.Close()
    End Sub

    Private Sub frmInput_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' KeyPreview is set, so Escape reaches the form even while the multiline text box has
            ' focus.
            If e.KeyCode = Windows.Forms.Keys.Escape Then
                e.Handled = True
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
