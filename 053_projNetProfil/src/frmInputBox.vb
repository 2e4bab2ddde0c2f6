''' <summary>
''' Asks for one line of text: New shows the prompt with defValue modally over parent. ok is True
''' only after OK (or Enter); ret then holds the text, otherwise it stays empty.
''' </summary>
Friend Class frmInputBox
    Inherits System.Windows.Forms.Form

    Public ret As String = ""
    Public ok As Boolean = False

    Friend WithEvents lblInput As New Label With {.Dock = DockStyle.Top, .Height = 40}
    Friend WithEvents txtInput As New TextBox With {.Dock = DockStyle.Top}
    Friend WithEvents btnOK As New Button With {.Text = "OK", .Width = 100}
    Friend WithEvents btnCancel As New Button With {.Text = "Abbruch", .Width = 100}

    Public Sub New(ByVal parent As Form, ByVal prompt As String, Optional ByVal defValue As String = "")
        Dim pan As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
        pan.Controls.AddRange(New Control() {btnCancel, btnOK})
        Controls.Add(txtInput)
        Controls.Add(lblInput)
        Controls.Add(pan)
        ClientSize = New Size(420, 130)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        AcceptButton = btnOK
        CancelButton = btnCancel
        Name = "frmInputBox"
        Text = parent?.Text
        lblInput.Text = prompt
        txtInput.Text = defValue
        ShowDialog(parent)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ret = txtInput.Text
        ok = True
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ret = ""
        ok = False
        Close()
    End Sub
End Class
