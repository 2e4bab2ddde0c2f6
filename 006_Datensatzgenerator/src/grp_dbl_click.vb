Public Class grp_dbl_click
    Inherits GroupBox

    Private WithEvents clickTimer As New System.Windows.Forms.Timer

    Public Event MouseClickSingle(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseClickDouble(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Dim RememberSender As Object
    Dim RememberMOuseEventArgs As System.Windows.Forms.MouseEventArgs
    Private Sub clickTimer_Tick( _
           ByVal sender As Object, _
           ByVal e As System.EventArgs) Handles clickTimer.Tick

        ' When the Timer is triggered, 
        ' the Button has been pressed once. 
        ' We can stop the Timer here. 
        clickTimer.Stop()
        ' Here you might want to carry out the Button event 
        ' code to handle the single click. 
        RaiseEvent MouseClickSingle(RememberSender, RememberMOuseEventArgs)

    End Sub

    Private Sub myClickPanel_MouseUp( _
           ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        If Not clickTimer.Enabled Then
            ' If the Timer is not enabled, the button was pressed first time. 
            ' Since we can't know, at this point, whether it is a 
            ' single click or the first click of a double click, 
            ' enable the Timer to trigger an event where we can handle 
            ' the situation. 
            RememberSender = sender
            RememberMOuseEventArgs = e
            clickTimer.Interval = System.Windows.Forms.SystemInformation.DoubleClickTime
            clickTimer.Start()
        Else
            ' The button has been pressed twice now, so we can disable the 
            ' Timer to prevent it from triggering an event in nine hours ;-) 
            clickTimer.Stop()
            ' Now we can handle the second click. 
            RaiseEvent MouseClickDouble(sender, e)
        End If

    End Sub

End Class
