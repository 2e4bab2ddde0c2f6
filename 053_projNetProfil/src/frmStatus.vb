''' <summary>
''' Small status window: showStatus writes a text into lblStatus and repaints it at once, the
''' constructor centres the window over an optional owner form, and closing sets the shared fStatus
''' reference to Nothing.
''' </summary>
Public Class frmStatus

    Public Sub showStatus(ByVal Status As String)
        Try
            lblStatus.Text = Status
            ' Refresh and Update repaint the label immediately, so the new text shows even while
            ' the caller keeps the UI thread busy.
            lblStatus.Refresh()
            lblStatus.Update()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            fStatus = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New(ByVal owner As System.Windows.Forms.Form)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            If Not owner Is Nothing Then
                With Me
                    ' Centres on the owner, e.g. owner Left 100, Width 800 and own Width 300 give
                    ' 100 + 400 - 150 = 350; Top is computed the same way.
                    .Left = owner.Left + owner.Width / 2 - .Width / 2
                    .Top = owner.Top + owner.Height / 2 - .Height / 2
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub


End Class
