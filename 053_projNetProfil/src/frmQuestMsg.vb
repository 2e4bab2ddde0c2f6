''' <summary>
''' A question with three answers whose button texts the caller sets (prompt, title,
''' OKButtonText, NOButtonText, CANCELButtonText). After ShowDialog, ret holds Ok, No or Cancel
''' for the button pressed, and Abort when the window was closed without an answer.
''' </summary>
Friend Class frmQuestMsg
    Inherits System.Windows.Forms.Form

    Public prompt As String = ""
    Public title As String = ""
    Public OKButtonText As String = "OK"
    Public NOButtonText As String = "No"
    Public CANCELButtonText As String = "Cancel"
    ''' <summary>
    ''' Abort stays only when no button was pressed; Load sets it back to Abort as well.
    ''' </summary>
    Public ret As MsgBoxResult = MsgBoxResult.Abort

    Friend WithEvents lblPrompt As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
    Friend WithEvents btnOK As New Button With {.Width = 110}
    Friend WithEvents btnNO As New Button With {.Width = 110}
    Friend WithEvents btnCancel As New Button With {.Width = 110}

    Public Sub New()
        Dim pan As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
        ' With RightToLeft, the first control added sits at the right, so the buttons read OK, No,
        ' Cancel from left to right.
        pan.Controls.AddRange(New Control() {btnCancel, btnNO, btnOK})
        Controls.Add(lblPrompt)
        Controls.Add(pan)
        ClientSize = New Size(380, 150)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Name = "frmQuestMsg"
    End Sub

    ''' <summary>
    ''' Texts are taken from the public fields in Load rather than in New, so the caller sets them
    ''' after construction and before ShowDialog.
    ''' </summary>
    Private Sub frmQuestMsg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ret = MsgBoxResult.Abort
        Text = title
        lblPrompt.Text = prompt
        btnOK.Text = OKButtonText
        btnNO.Text = NOButtonText
        btnCancel.Text = CANCELButtonText
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Each button stores its answer before Close; ShowDialog then returns and the caller reads
        ' ret.
        ret = MsgBoxResult.Ok
        Close()
    End Sub

    Private Sub btnNO_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNO.Click
        ret = MsgBoxResult.No
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ret = MsgBoxResult.Cancel
        Close()
    End Sub
End Class
