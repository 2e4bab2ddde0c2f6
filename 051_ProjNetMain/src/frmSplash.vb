''' <summary>
''' Start-up window (modPublic.splash, clsConnBuilder.showSplash): program name, version and the
''' current loading step. It closes itself three seconds after the last step.
''' </summary>
Public NotInheritable Class frmSplash

    Private infoText As String = ""
    Private mPauseView As Boolean = False

    ''' <summary>
    ''' Current loading step; while PauseView is set it is kept and shown when the pause ends.
    ''' </summary>
    Public Property info As String
        Get
            Return infoText
        End Get
        Set(ByVal value As String)
            infoText = value
            If Not mPauseView Then showInfo()
        End Set
    End Property

    ''' <summary>
    ''' Pauses the display of info during loops with many steps.
    ''' </summary>
    Public Property PauseView As Boolean
        Get
            Return mPauseView
        End Get
        Set(ByVal value As Boolean)
            mPauseView = value
            If Not value Then showInfo()
        End Set
    End Property

    Private Sub showInfo()
        Try
            lblInfo.Text = infoText
            lblInfo.Refresh()
            tmrClose.Stop()
            tmrClose.Start()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmSplash_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ApplicationTitle.Text = If(My.Application.Info.Title <> "", My.Application.Info.Title, Application.ProductName)
            Version.Text = "Version " & Application.ProductVersion
        Catch ex As Exception

        End Try
        tmrClose.Start()
    End Sub

    Private Sub tmrClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClose.Tick
        tmrClose.Stop()
        Close()
    End Sub
End Class
