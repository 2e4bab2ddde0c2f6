''' <summary>
''' Modal dialog that lets the user revise a message string and hands the result back to the caller.
''' The edit function seeds both the text box and the ret field with the incoming text, shows the
''' form modally, then returns ret. After that, only the OK handler overwrites ret, so Cancel,
''' Escape or closing the window yields the original text. A clsFormRes object is created on Load
''' and is closed and released on FormClosing. Exceptions in every handler are caught and ignored.
''' </summary>
Friend Class frmEditUserMsg
    Public cFormRes As clsFormRes

    Private ret As String

    ''' <summary>
    ''' Presents user message for edit. Class level variable retrieves result.
    ''' </summary>
    ''' <param name="UserMsg">User message start.</param>
    ''' <returns>Returns revised user message.</returns>
    Public Function edit(ByVal UserMsg As String) As String
        ' Setting the return value first means an exception anywhere below still hands back the
        ' unchanged message.
        edit = UserMsg
        Try
            ret = UserMsg
            txtUserMsg.Text = ret
            ' ShowDialog blocks until the form closes or hides, so ret is read only after the user
            ' has finished.
            ShowDialog()
            edit = ret
        Catch exc As Exception
        End Try
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ret = txtUserMsg.Text
        Catch exc As Exception
        End Try
        Close()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmEditUserMsg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch exc As Exception
        End Try

    End Sub

    Private Sub frmEditUserMsg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                ' Hiding still ends the modal ShowDialog call, and ret is left untouched, so the
                ' starting text is returned.
                Me.Hide()
            End If
        Catch exc As Exception

        End Try
    End Sub

    Private Sub frmEditUserMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cFormRes = New clsFormRes(Me, "EditUserMsg", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch exc As Exception

        End Try
    End Sub

    Private Sub frmEditUserMsg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' A minimised modal dialog is restored at once so the blocked caller's dialog
                ' stays on screen.
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch exc As Exception

        End Try
    End Sub

End Class
