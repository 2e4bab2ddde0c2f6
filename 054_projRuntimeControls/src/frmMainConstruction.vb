' Hosts controls built at runtime, driven by a clsHandleRuntimeControls controller that Load
' creates from the panFkt and panPic panels and the form name. The shared colPanelConstr
' collection lets only the first open form of a given name have an enabled controller. Later ones
' get a disabled controller. Depending on cBuild.Multitouch, the constructor sets up either
' zooming through c1Zoom or touch events through c1Touch. A user close only hides the form.
' Closing or pressing Escape ends and releases the controller.
Imports projRuntimeControls.modRuntimeControls

''' <summary>
''' Hauptform für die Runtime Steuerelemente
''' </summary>
Friend Class frmMainConstruction

#Region "Konstruktor"
    Dim frmName As String
    Dim settingname As String
    Private WithEvents cCtrl As clsHandleRuntimeControls
    Private cBtn As ProjNetMain.clsFormRes
    ''' <summary>
    ''' erstellt eine Steuerform
    ''' </summary>
    Public Sub New(ByVal FormName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The settings key is "FormConstruction-" plus the form name, e.g.
        ' "FormConstruction-Main". frmName later serves as the key in colPanelConstr.
        settingname = "FormConstruction-" & FormName
        frmName = FormName
        ' The demo menu shows only while regOk is False.
        mnuDemo.Visible = Not regOk
        ' Add any initialization after the InitializeComponent() call.
        Try
            ' If cBuild is Nothing or Multitouch is 0 or below, c1Zoom and c1Touch both stay
            ' Nothing, which the zoom handlers check before use.
            If Not cBuild Is Nothing Then
                If cBuild.Multitouch > 0 Then
                    ' A value of 1 selects zooming, and any larger value selects the touch event
                    ' provider.
                    If cBuild.Multitouch = 1 Then
                        Try
                            c1Zoom = New C1.Win.TouchToolKit.C1Zoom
                            c1Zoom.ZoomFactor = 1.0
                            c1Zoom.KeepAspectRatio = True
                        Catch ex As Exception
                        End Try
                        ' This is a separate Try, so a failed creation leaves c1Zoom as Nothing
                        ' and the target assignment is skipped.
                        Try
                            If c1Zoom IsNot Nothing Then
                                c1Zoom.ZoomFactor = 1.0
                                c1Zoom.Target = Me
                            End If
                        Catch ex As Exception
                        End Try
                    Else

                        Try
                            ' create C1TouchEventProvider instance
                            c1Touch = New C1.Win.TouchToolKit.C1TouchEventProvider()
                            ' specify Pen Flick enabled 
                            c1Touch.EnablePenFlicks = True
                            ' specify Press-and-Hold input enabled 
                            c1Touch.EnablePressAndHold = True
                            c1Touch.ManipulationMode = C1.Win.TouchToolKit.ManipulationModes.All
                            ' specify C1Touch handles touch events instead of Windows APIs
                            c1Touch.SetEnableTouchEvents(Me, True)

                        Catch ex As Exception
                        End Try

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Before Load has run, or after the controller is released, cCtrl is Nothing and the resulting
    ''' exception is swallowed.
    ''' </summary>
    Public Sub setFocus()
        Try
            cCtrl.flagSetFocus = True
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Form-Behandlung"
    Private Sub frmMainConstruction_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If c1Zoom IsNot Nothing Then
                c1Zoom.ZoomFactor = 1.0
                c1Zoom.ClosePanWindow()
            End If
        Catch ex As Exception

        End Try
        ' The controller is ended before the close reason is checked, so it is ended and released
        ' for every close reason.
        Try
            If Not cCtrl Is Nothing Then
                cCtrl.frmEnde()
                cCtrl = Nothing

            End If
        Catch ex As Exception

        End Try
        ' A user close is cancelled and the form hidden, so the instance can be shown again. Other
        ' reasons, such as application shutdown, let it close.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        Else
        End If
    End Sub

    Private Sub frmMainConstruction_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' Escape ends and releases the controller but leaves the form open.
            If e.KeyCode = Windows.Forms.Keys.Escape Then
                e.Handled = True
                Try
                    If Not cCtrl Is Nothing Then
                        cCtrl.frmEnde()
                        cCtrl = Nothing
                    End If
                Catch ex As Exception

                End Try

                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMainConstruction_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            cCtrl = New clsHandleRuntimeControls(Me, panFkt, panPic, frmName, clsPanelConstruction.enumConstructType.Form)
            ' A name already in the collection gets a disabled controller. This form never removes
            ' its entry.
            If colPanelConstr.Contains(frmName) Then
                cCtrl.Disabled = True
            Else
                colPanelConstr.Add(frmName, frmName)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnde.Click
        Try
            ' Unlike closing or Escape, this keeps the cCtrl reference after ending it.
            cCtrl.frmEnde()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Multitouch-Behandlung"

    Private WithEvents c1Zoom As C1.Win.TouchToolKit.C1Zoom

    Private WithEvents c1Touch As C1.Win.TouchToolKit.C1TouchEventProvider

    Private Sub frmMainConstruction_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Try
            If Not c1Zoom Is Nothing Then
                ' Resizing resets the zoom to 1.0, which raises ZoomFactorChanged and closes the
                ' pan window.
                c1Zoom.ZoomFactor = 1.0

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The factor is clamped to at least 1, and a zoom only stays when it is above 1.8. For
    ''' example, 0.8 becomes 1.0; 1.5 is reset to 1.0 and the pan window closes; 2.0 opens the pan
    ''' window.
    ''' </summary>
    Private Sub c1Zoom_ZoomFactorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles c1Zoom.ZoomFactorChanged
        Try
            If c1Zoom.ZoomFactor < 1 Then
                c1Zoom.ZoomFactor = 1.0
            End If
        Catch ex As Exception

        End Try
        Try
            If c1Zoom.ZoomFactor > 1.8 Then
                c1Zoom.ShowPanWindow()
            Else
                c1Zoom.ZoomFactor = 1.0
                c1Zoom.ClosePanWindow()
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cCtrl_ResetZoomFactor() Handles cCtrl.ResetZoomFactor
        Try
            If Not c1Zoom Is Nothing Then
                ' The zoom resets only while the pan window is hidden, so a zoomed view that is
                ' being panned is kept.
                If Not c1Zoom.IsPanWindowShown Then
                    c1Zoom.ZoomFactor = 1.0
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
