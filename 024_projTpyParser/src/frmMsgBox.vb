'Klasse um einen eigenen Fehler Dialog zu erstellen
Friend Class frmMsgBox

    ''' <summary>
    ''' Shows itself modally, so construction returns only after the dialog closes.
    ''' </summary>
    Public Sub New(ByVal Msg As String, _
                   Optional ByVal delegateAutoClose As autoclose = Nothing)
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen unter InitializeComponent() hinzu.
        fautoclose = delegateAutoClose
        lblMsgBox.Text = Msg
        ' fautoclose is set before this call because the timer polls it while the dialog is open.
        Me.ShowDialog()


    End Sub

    Public Delegate Function autoclose() As Boolean
    Private fautoclose As autoclose

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Polls every 500 ms. Without a delegate only OK closes the dialog.
    ''' </summary>
    Private Sub tmrAutoClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAutoClose.Tick
        Try
            If fautoclose IsNot Nothing Then
                If fautoclose() Then
                    Me.Close()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
