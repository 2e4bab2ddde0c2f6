''' <summary>
''' Collects one line of text from the user. The constructor fills the prompt label and default text
''' and resets the results. OK stores the box text in ret and sets ok True; Cancel leaves ret empty
''' with ok False; either one closes the form. Callers read ret and ok after the form closes.
''' </summary>
Friend Class frmInputBox

    ''' <summary>
    ''' ret stays empty unless OK was clicked, so ok is what tells an accepted empty entry apart
    ''' from a cancel.
    ''' </summary>
    Public ret As String
    Public ok As Boolean

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ret = txtInput.Text
            ok = True

            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    Public Sub New(ByVal parent As Form, ByVal prompt As String, Optional ByVal defValue As String = "")
        InitializeComponent()

        Me.txtInput.Text = defValue
        Me.lblInput.Text = prompt
        ret = ""
        ok = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ret = ""
            ok = False
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmInputBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' Enter and Escape reuse the button handlers, so keyboard and mouse set ret and ok the
            ' same way.
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                btnOK.PerformClick()
            End If
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                btnCancel.PerformClick()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        Try

            ' Tab is suppressed and a tab character is appended at the end of the text.
            If e.KeyCode = Keys.Tab Then
                e.SuppressKeyPress = True
                txtInput.AppendText(vbTab)
            End If
            ' Keys.Add is keypad plus; its "+" is suppressed and "k" is appended at the end
            ' of the text instead.
            If e.KeyCode = Keys.Add Then
                e.SuppressKeyPress = True
                txtInput.AppendText("k")
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
