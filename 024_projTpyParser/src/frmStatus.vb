Public Class frmStatus

    ''' <summary>
    ''' Repaints the label at once instead of waiting for the message loop to handle the paint
    ''' request.
    ''' </summary>
    Public Sub showStatus(ByVal Status As String)
        Try
            lblStatus.Text = Status
            lblStatus.Refresh()
            lblStatus.Update()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' With refresh False only the text is set and the label repaints with the next message loop, so
    ''' fast callers are not slowed by a repaint for every message.
    ''' </summary>
    Public Sub showStatus(ByVal Status As String, ByVal refresh As Boolean)
        Try
            If refresh Then
                showStatus(Status)
            Else
                lblStatus.Text = Status
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only raises the stop flag, and closing the window raises it too.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            modTpyParser.stopParsing = True
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Under Mono the components do not take the icon out of the tray, which kept the ended program running.
            NotifyIcon1.Visible = False
        Catch ex As Exception
        End Try
        Try
            modTpyParser.stopParsing = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmStatus_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

            ' Keeps a 150-pixel gap above the bottom-anchored button.
            lblStatus.Height = btnStop.Top - 150

        Catch ex As Exception

        End Try
    End Sub
End Class
