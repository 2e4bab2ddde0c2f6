''' <summary>
''' Shows a modeless "Running" progress form, centred on the owner form or on the screen, whose bar
''' starts with a maximum of 800. Each assignment to text moves the bar forward by one step, and the
''' bar goes back to zero once it reaches Maximum. To keep frequent updates cheap, the label is
''' painted at once only while it is empty, and afterwards only about once every 500 assignments.
''' Callers can call refresh to paint the latest text straight away. MaxValue ignores values of zero
''' or below, and a new maximum also sends the bar back to its minimum. close closes the form, and
''' exceptions in most members are discarded.
''' </summary>
Public Class clsProgress
    Dim str As String = ""
    Dim frm As frmProgress
    Public Property text() As String
        Get
            Return str
        End Get
        Set(value As String)
            Static n As Integer = 0
            str = value
            If frm.prg.Value < frm.prg.Maximum Then
                frm.prg.Value = frm.prg.Value + 1
            Else
                frm.prg.Value = 0
            End If
            If frm.lblText.Text = "" Then
                frm.lblText.Text = str

                frm.lblText.Refresh()
            Else
                If n > 500 Then
                    frm.lblText.Text = str

                    frm.lblText.Refresh()
                    frm.prg.Refresh()
                    frm.Refresh()
                    n = 0
                End If
                n += 1
            End If
        End Set
    End Property
    Public Sub refresh()
        Try
            frm.lblText.Text = str

            frm.lblText.Refresh()
            frm.prg.Refresh()
            frm.Refresh()
        Catch ex As Exception

        End Try

    End Sub
    Public Property MaxValue As Integer
        Get
            Return frm.prg.Maximum
        End Get
        Set(value As Integer)
            If value > 0 Then
                Try
                    frm.prg.Value = frm.prg.Minimum
                    frm.prg.Maximum = value
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property
    Public Sub close()
        Try
            frm.Close()
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New(ByVal owner As Form)
        Try
            str = ""
            frm = New frmProgress
            Try
                frm.prg.Minimum = 0
                frm.prg.Value = 0
                frm.prg.Maximum = 800
            Catch ex As Exception

            End Try
            frm.lblText.Text = ""
        Catch ex As Exception

        End Try
        Try
            frm.Enabled = True
            frm.StartPosition = FormStartPosition.CenterParent
            frm.Text = "Running"
            If owner Is Nothing Then
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.Show()
            Else
                frm.Show(owner)
                frm.Left = owner.Left + (owner.Width / 2) - (frm.Width / 2)
                frm.Top = owner.Top + (owner.Height / 2) - (frm.Height / 2)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
