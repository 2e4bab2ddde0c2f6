' Shows one message with its title, stores the user's OK or Cancel choice in the public OK field,
' and keeps the caption updated with how many messages wait in the shared cMsg. Every exit path
' (OK, Cancel, Escape, Delete) goes through closeIt, and closing then calls cMsg.close. A timer
' refreshes the caption and restores the window after a few ticks if it stays minimized.
Imports System.ComponentModel
Friend Class frmMsg
    Dim title As String = ""
    Dim msg As String = ""
    ''' <summary>
    ''' Ticks since the last restore check or minimize; tmrRefresh restores the window once it
    ''' exceeds 5.
    ''' </summary>
    Dim testMin As Short = 0
    Sub New(ByVal prompt As String, ByVal title As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            testMin = 0
            msg = prompt
            Me.title = title
            lblPrompt.Text = prompt
            Me.Text = title
            ' Here the full count is shown, while tmrRefresh later shows Count - 1 and only when
            ' Count > 1.
            If cMsg.Count > 0 Then Me.Text = Me.Text & "   " & cMsg.Count & " pending messages!"
        Catch ex As Exception

        End Try

    End Sub
    ' OK was clicked
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnOK.Click
        Try
            closeIt(True)
        Catch ex As Exception

        End Try
    End Sub
    ' Cancel was clicked
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnCancel.Click
        Try
            closeIt(False)
        Catch ex As Exception

        End Try
    End Sub
    ' Handles the Escape key.
    Private Sub frmInput_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                ' Escape is treated like Cancel, so OK ends up False.
                closeIt(False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub closeIt(ByVal ReturnVal As Boolean)
        Try
            ' Set before Close so code reading OK after the dialog closes sees the choice;
            ' separate Try blocks let Close run even if this fails.
            Me.OK = ReturnVal
        Catch
        End Try
        Try
            Me.Close()
        Catch
        End Try

    End Sub
    Public OK As Boolean = False
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Try
            ' Passing False saves a timestamped capture instead of replacing the previous one.
            CaptureScreen(Me, False)
        Catch
        End Try


    End Sub

    Private Sub frmMsg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Static mHandled As Boolean
        ' Guards against re-entry should cMsg.close cause this form to close again.
        If mHandled Then Exit Sub
        mHandled = True
        Try
            cMsg.close()
        Catch
        End Try
        mHandled = False
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            Me.Text = Me.title
            If cMsg.Count > 1 Then Me.Text = Me.Text & "   " & cMsg.Count - 1 & " pending messages!"
            ' Starting from 0, this first fires on the seventh tick and then every sixth, because
            ' the same tick resets testMin to 0 and increments it to 1.
            If testMin > 5 Then
                If Me.WindowState = FormWindowState.Minimized Then
                    Me.WindowState = FormWindowState.Normal
                End If
                testMin = 0
            End If
            testMin += 1
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmMsg_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' Restarting the count here gives a freshly minimized window the full delay before
                ' it is restored.
                testMin = 0
            End If

        Catch
        End Try
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Try
            closeIt(False)
        Catch
        End Try
        Try
            ' The dialog closes first, then every pending message in cMsg is cleared.
            cMsg.Clear()
        Catch
        End Try

    End Sub
End Class
