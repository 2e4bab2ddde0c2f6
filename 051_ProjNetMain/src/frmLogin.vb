''' <summary>
''' Login form of clsUserList.login: user name and password; OK or Cancel as DialogResult.
''' </summary>
Friend Class frmLogin
    Public cFormRes As clsFormRes

    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            cFormRes = New clsFormRes(Me, "Login", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub
End Class
