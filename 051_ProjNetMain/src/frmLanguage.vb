' Shows one flag button per language in colLangStr and applies the language the user picks.
' insLang builds the buttons in Panel1 four to a row, marks the current language and sizes the
' form to fit. A button click passes its text and the pgbLoadstate progress bar to changeLanguage,
' refreshes the caption and closes the form. Escape hides the form instead.
Imports System.Windows.Forms

Partial Class frmLanguage
    Private lh As Integer
    Private WithEvents button As System.Windows.Forms.Button

    Private Sub frmLanguage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

        Catch ex As Exception

        End Try

    End Sub
    Private Sub frmLanguage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try
            If e.KeyCode = Keys.Escape Then
                ' Marking the key handled stops it being processed further; hiding rather than
                ' closing keeps this form instance in place.
                e.Handled = True
                Me.Hide()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmLanguage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            Icon = Nothing

            Text = aktLanguageStr & " (Actual Language)"

            insLang()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub insLang()
        Dim l As String
        Dim img As System.Drawing.Image = Nothing
        Dim newbutton As System.Windows.Forms.Button
        Dim b As Integer
        Dim dx, b1, dy As Integer
        Dim n As Integer
        Dim row As Integer

        Try
            dx = 100
            b1 = 70
            dy = 70
            Panel1.Controls.Clear()
            For Each l In colLangStr
                Try
                    ' If no flag image can be loaded, the exception is absorbed and the button
                    ' shows only its text.
                    img = cBuild.getImageDef("Flags_" & l.ToUpper(), -1)
                Catch ex As Exception
                    img = Nothing
                End Try

                newbutton = New Windows.Forms.Button
                newbutton.Height = 70
                newbutton.Width = 100
                newbutton.Visible = True
                Panel1.Controls.Add(newbutton)
                If Not img Is Nothing Then newbutton.Image = img
                newbutton.Text = l
                newbutton.Name = l
                newbutton.TextImageRelation = Windows.Forms.TextImageRelation.ImageAboveText
                ' Only the button whose name equals aktLanguageStr gets the highlight colours.
                If l = aktLanguageStr Then
                    newbutton.UseVisualStyleBackColor = True
                    newbutton.BackColor = System.Drawing.Color.AliceBlue
                    newbutton.ForeColor = System.Drawing.Color.Red
                End If
                n = n + 1
                ' Each button goes at column b × 100 and row × 70. For example, the fifth language
                ' has b = 0 and row = 1, so it sits at Left 0, Top 70.
                newbutton.Left = dx * b
                newbutton.Top = b1 * row
                ' The handler is attached here because buttons created at run time are not the
                ' WithEvents field.
                AddHandler newbutton.Click, AddressOf Me.button_Click
                b = b + 1
                If b >= 4 Then
                    b = 0
                    row = row + 1
                End If
                ' dy ends as the bottom edge of the last row, for example 140 for five languages;
                ' with no languages it stays 70.
                dy = newbutton.Top + 70
            Next
            Width = 406
            lh = dy
            ' The form height is the button area plus the panel offset, a 30-pixel margin, the
            ' button bar and the progress bar.
            Height = dy + Panel1.Top + 30 + TableLayoutPanel1.Height + pgbLoadstate.Height
        Catch ex As Exception

        End Try
    End Sub
    Private Sub button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles button.Click

        Try
            Dim l As String
            Dim btn As Button = DirectCast(sender, Button)

            l = btn.Text

            ' An empty button text skips changeLanguage, but the form still closes.
            If l <> "" Then
                changeLanguage(l, pgbLoadstate)
            End If

            Text = aktLanguageStr & " (Actual Language)"
            Me.Close()

        Catch ex As Exception
            ' On failure the caption is refreshed and the form stays open.
            Text = aktLanguageStr & " (Actual Language)"

        End Try

    End Sub
    Private Sub frmExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Button.Click
        Me.Close()
    End Sub

    Private Sub frmLanguage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' A minimized modal dialog is restored to Normal so it stays visible.
            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal = True Then
                    WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
