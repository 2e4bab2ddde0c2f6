''' <summary>
''' Modal input of one value, or of two (e.g. target and speed of an axis). OK tells whether the
''' input was confirmed; the texts are read from txtInput1 and txtInput2.
''' </summary>
Public Class frmInputModal

    Public OK As Boolean = False

    Public Sub New(ByVal prompt As String, ByVal defaultText As String, ByVal title As String, Optional ByVal twoFields As Boolean = False, Optional ByVal prompt2 As String = "", Optional ByVal defaultText2 As String = "")
        InitializeComponent()
        Text = title
        lblPrompt1.Text = prompt
        txtInput1.Text = defaultText
        lblPrompt2.Text = prompt2
        txtInput2.Text = defaultText2
        lblPrompt2.Visible = twoFields
        txtInput2.Visible = twoFields
        If Not twoFields Then
            btnOK.Top = txtInput1.Bottom + 12
            btnCancel.Top = btnOK.Top
            ClientSize = New Size(ClientSize.Width, btnOK.Bottom + 12)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        OK = True
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        OK = False
        Close()
    End Sub
End Class
