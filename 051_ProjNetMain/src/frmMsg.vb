''' <summary>
''' A message dialog that shows a prompt and title. OK, Cancel, Escape and any other close all lead
''' to closeIt, which runs the matching optional callback, stores the choice in OK and closes the
''' form. A per-instance flag stops closeIt from running again while it is already running, because
''' its own Me.Close raises FormClosing, which calls it a second time. The two print menu items both
''' pass the form to CaptureScreen.
''' </summary>
Public Class frmMsg

    ''' <summary>
    ''' This is only True when the OK button has gone through closeIt. Read it after the dialog has
    ''' closed.
    ''' </summary>
    Public OK As Boolean = False
    ''' <summary>
    ''' These optional callbacks run before the form closes. If a callback is Nothing, nothing runs,
    ''' and any exception a callback throws is swallowed.
    ''' </summary>
    Friend okButtonPressed As okFunction = Nothing
    Friend cancelButtonPressed As okFunction = Nothing
    Friend plc As String = ""

    Public Delegate Sub okFunction()

    Public Sub New(ByVal prompt As String, ByVal title As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            lblPrompt.Text = prompt
            Me.Text = title
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Call closeIt(True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Call closeIt(False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmInput_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Call closeIt(False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub closeIt(ByVal ReturnVal As Boolean)
        ' Without this guard, the FormClosing raised by Me.Close would run the cancel callback
        ' after an OK press and reset OK to False.
        Static working As Boolean = False
        If working Then Exit Sub
        working = True
        Try

            If ReturnVal Then
                Try
                    If okButtonPressed IsNot Nothing Then
                        okButtonPressed()
                    End If
                Catch ex As Exception
                End Try
            Else
                Try
                    If cancelButtonPressed IsNot Nothing Then
                        cancelButtonPressed()
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        Try
            OK = ReturnVal
            Me.Close()
        Catch ex As Exception
        End Try
        working = False
    End Sub

    Private Sub frmMsg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Try
            CaptureScreen(Me, False)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub frmMsg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close started some other way, such as the title-bar button, takes the Cancel path.
            ' A close that started from closeIt returns here straight away.
            Call closeIt(False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpPrint.Click
        Try
            CaptureScreen(Me, False)
        Catch ex As Exception
        End Try
    End Sub
End Class
