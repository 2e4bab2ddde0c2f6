''' <summary>
''' Tray-resident form that links a notification icon's context menu to the watch list, the login
''' and the log file. It also runs two timers: one shows the login once when a shared flag is set,
''' and the other checks app registrations hourly and opens a registration form. When
''' cBuild.hideSystem is set, WndProc blocks moving and closing the window. All handlers swallow
''' their exceptions, so a failing action leaves the form running.
''' </summary>
Friend Class frmRefresh
    Private clsB As clsConnBuilder
    Private fRegister As frmRegister

    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            ' Filtering applies only when cBuild exists and hideSystem is true; otherwise,
            ' including on an exception, every message goes to the base handler.
            If cBuild Is Nothing Then
                GoTo nach
            End If
            If Not cBuild.hideSystem Then
                GoTo nach
            End If
        Catch
            GoTo nach
        End Try
        Try
            If m.Msg = &H112 And m.WParam.ToInt32() = &HF010 Then
                'SC_MOVE = Verschieben
                Return
            End If
            ' &HA1 with wParam 2 is a left mouse press on the caption bar; dropping it stops a
            ' title-bar drag from starting.
            If m.Msg = &HA1 And m.WParam.ToInt32() = 2 Then
                'Abfangen der  Titelleistenerkennung ohne Clickmessage
                Return
            End If
            ' Returning without calling the base handler means the close command never runs.
            If m.Msg = &H112 AndAlso m.WParam.ToInt32() = &HF060 Then
                'SC_CLOSE = close button
                Return
            End If
        Catch
        End Try
nach:
        MyBase.WndProc(m)
    End Sub
    Private Sub frmRefresh_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            ' The tray icon is hidden on disposal and again on closing, so it does not linger in
            ' the notification area once the form is gone.
            NotifyIcon1.Visible = False
        Catch
        End Try
    End Sub
    Private Sub WatchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WatchToolStripMenuItem.Click
        Try
            If Not clsB Is Nothing Then
                clsB.showWatchList("")
            End If
        Catch
        End Try
    End Sub
    Public Sub New(cBuild As clsConnBuilder)
        InitializeComponent()
        clsB = cBuild
    End Sub

    Private Sub LoginToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoginToolStripMenuItem.Click
        Try
            cUser.login()
        Catch
        End Try
    End Sub

    Private Sub cLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogdateiToolStripMenuItem.Click
        Try
            cLog.showLogdatei()
        Catch

        End Try
    End Sub

    Private Sub NotifyIcon1_Click(sender As Object, e As EventArgs) Handles NotifyIcon1.Click
        Try
            ContextMenuStrip1.Show()
        Catch

        End Try
    End Sub

    Private Sub NotifyIcon1_Disposed(sender As Object, e As EventArgs) Handles NotifyIcon1.Disposed
        Try
            Me.NotifyIcon1.Visible = False
        Catch

        End Try
    End Sub

    Private Sub frmRefresh_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Me.NotifyIcon1.Visible = False
        Catch

        End Try
    End Sub

    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        Try
            ' Disabling the timer makes each enable a single check; the shorter interval applies
            ' the next time it is enabled.
            tmrRefresh.Enabled = False
            tmrRefresh.Interval = 1000
            If flagShowLogin Then
                ' The flag is cleared before showLogin, so a throwing showLogin is not retried on
                ' later ticks.
                flagShowLogin = False
                cBuild.showLogin()
            End If
        Catch
        End Try
    End Sub

    Private Sub tmrRegister_Tick(sender As Object, e As EventArgs) Handles tmrRegister.Tick
        Try
            ' After the first tick the check repeats every 3,600,000 ms, which is one hour.
            tmrRegister.Interval = 3600000
            If Not colReg.Contains(".NetMain") Then
                colReg.Add(cReg, ".NetMain")
            End If
            Try
                For Each r As clsAppRegistation In colReg
                    If Not r.isRegistrated Then
                        If Not r.demo Then
                            ' A single form instance is kept. It is rebuilt for the current entry
                            ' only after disposal, so while it is already visible, other
                            ' unregistered entries open nothing.
                            If fRegister Is Nothing Then
                                fRegister = New frmRegister(r)
                            End If
                            If Not fRegister.Visible Then
                                Try
                                    If fRegister.IsDisposed Then
                                        fRegister = New frmRegister(r)
                                    End If
                                Catch ex As Exception
                                End Try
                                fRegister.Show()
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        Catch
        End Try
    End Sub
End Class
