' Runs a hidden tray form that drives a startup object (cStartup) and a set of shared flags. The
' constructor creates cStartup and checks the install folder, and Load registers a file-type open
' command, system power and session handlers, and starts the refresh timer. Tray menu items mostly
' only set flags such as flagDoStartUp, flagDoRestart, flagDoStop, flagExportErr or showErrorFile.
' On each tick the timer handles these flags in a fixed order, then runs the daily export and
' shows queued messages. Closing, suspend and session end each pass a reason text to
' cStartup.Close.
Option Strict Off
Option Explicit On

Imports Microsoft.win32
''' <summary>
''' The form never shows itself: Load and every Activated hide it, so the tray icon and its context
''' menu are the only user interface.
''' </summary>
Friend Class frmAutostart
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Short date text of the last exported day. It is kept in memory so that My.Settings is read
    ''' only once, on the first tick.
    ''' </summary>
    Private lastExport As String = ""


#Region "form Events"
    ''' <summary>
    ''' Hides the form again each time it is activated, so bringing it forward never leaves a
    ''' visible window.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As System.EventArgs) Handles MyBase.Activated
        Try
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gives cStartup the close reason before the tray icon is hidden. Hiding the icon stops it
    ''' lingering in the notification area after exit.
    ''' </summary>
    Private Sub frmAutostart_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            cStartup.Close(" => form closing reason: " & e.CloseReason.ToString)
        Catch ex As Exception

        End Try
        Try
            NotifyIcon1.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Dim reg As Microsoft.Win32.RegistryKey
            ' The file type's open command is rewritten on each start, whether the type exists or
            ' not. This keeps it pointing at the current executable path, with the
            ' opened file's path as argument. Failures, for example missing rights on ClassesRoot,
            ' are ignored.
            reg = My.Computer.Registry.ClassesRoot.OpenSubKey("ev_auto_file")
            If reg IsNot Nothing Then reg.Close()
            Using cmdKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey("ev_auto_file\shell\open\command")
                cmdKey.SetValue("", Application.ExecutablePath & " ""%l"" ", Microsoft.Win32.RegistryValueKind.String)
            End Using

        Catch ex As Exception

        End Try
        Try
            ' Each setup step has its own Try, so a failure in the event log setup or the handler
            ' registration does not stop the timer from starting.
            SetEventLogProperties()
        Catch ex As Exception
        End Try
        Try
            ' These SystemEvents handlers run on a system event thread, not through the timer, so
            ' they call cStartup.Close directly.
            AddHandler Microsoft.Win32.SystemEvents.PowerModeChanged, AddressOf Me.PowerModeChanged
            AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf Me.SessionEnding
        Catch ex As Exception

        End Try

        Try
            Me.Hide()
        Catch ex As Exception

        End Try
        Try
            ' Starting the timer begins the tick loop that carries out every flag-driven action.
            tmrRefresh.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowConfigurationToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles ShowConfigurationToolStripMenuItem.Click
        Try
            ' Creates the configuration window only the first time. Later clicks set TopMost to
            ' True and then False, which pulls the existing window to the front without leaving it
            ' pinned above other windows.
            If fStartUp Is Nothing Then
                fStartUp = New frmStartup
                fStartUp.Show()
            Else
                fStartUp.TopMost = True
                fStartUp.TopMost = False
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub RunStartupToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles RunStartupToolStripMenuItem.Click
        Try
            ' Only sets the request flag. The next timer tick runs the startup, so the menu click
            ' returns at once.
            flagDoStartUp = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NotifyIcon1_Click(sender As Object, e As System.EventArgs) Handles NotifyIcon1.Click
        Try
            mnuNotify.Show(Cursor.Position)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub NotifyIcon1_DoubleClick(sender As Object, e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Try
            mnuNotify.Show(Cursor.Position)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "refresh Timer"
    ''' <summary>
    ''' Guards against re-entry. A tick that begins while an earlier one is still inside its work,
    ''' for example during a message box, leaves at once.
    ''' </summary>
    Private runningCheck As Boolean

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            ' Until the constructor has created cStartup, every tick does nothing.
            If cStartup Is Nothing Then Exit Sub
        Catch ex As Exception
        End Try
        If runningCheck = True Then Exit Sub
        runningCheck = True

        Try
            If flagDoStartUp = True Then
                ' Each flag is cleared before its action runs, so a failing action is not retried
                ' on every tick.
                flagDoStartUp = False
                Try
                    NotifyIcon1.Text = "Run Startup! Please wait!"
                Catch ex As Exception

                End Try
                Try
                    cStartup.runStartup(False)
                Catch ex As Exception

                End Try
                Try
                    NotifyIcon1.Text = "Autostart  - " & Application.StartupPath
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Try
            If flagDoRestart = True Then
                flagDoRestart = False
                Try
                    NotifyIcon1.Text = "Restart! Please wait!"
                Catch ex As Exception

                End Try
                Try
                    ' flagAppEvent is passed inverted. It is reset to False at the end of every
                    ' tick, so it only affects requests handled in the same tick that it was set.
                    cStartup.runRestart(Not flagAppEvent)
                Catch ex As Exception

                End Try
                Try
                    NotifyIcon1.Text = "Autostart  - " & Application.StartupPath
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

        Try
            If flagDoStop = True Then
                flagDoStop = False
                Try
                    NotifyIcon1.Text = "Perform Stop! Please wait!"
                Catch ex As Exception

                End Try
                Try
                    cStartup.runStop(Not flagAppEvent)
                Catch ex As Exception

                End Try
                Try
                    NotifyIcon1.Text = "Autostart  - " & Application.StartupPath
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Try
            ' The daily export runs on every tick but only does work when the date changes (see
            ' doDailyExport).
            Me.doDailyExport()
        Catch ex As Exception
        End Try
        Try
            If flagExportErr = True Then
                flagExportErr = False
                exportEvents()
            End If
        Catch ex As Exception

        End Try
        Try
            If showErrorFile <> "" Then
                ' showErrorFile is filled by the import menu. It is shown once and then cleared,
                ' so it is not opened again on the next tick.
                showErrors(Nothing, showErrorFile)
                showErrorFile = ""
            End If
            If flagStartupShowErrors Then
                showErrors(Nothing, "")
                flagStartupShowErrors = False
            End If
        Catch ex As Exception

        End Try
        Try
            If gMsgText <> "" Then
                msgboxComm(gMsgText, True)
                gMsgText = ""
            End If
        Catch ex As Exception

        End Try
        ' Reset last so that the next tick can run. An exception above this point but outside the
        ' inner Try blocks would leave runningCheck set.
        flagAppEvent = False
        runningCheck = False
    End Sub
    ''' <summary>
    ''' Exports yesterday's events once per calendar day. ByToday holds yesterday's short date, and
    ''' an export happens whenever it differs from lastExport. Example: on day D, a missing setting
    ''' makes lastExport D-2. That differs from ByToday (D-1), so the setting is saved as D-1 and
    ''' D-1 is exported. Later ticks on day D compare equal and skip.
    ''' </summary>
    Private Sub doDailyExport()
        Try
            Dim ByToday As String
            ByToday = DateAdd(DateInterval.Day, -1, Now).ToShortDateString

            Try
                If lastExport = "" Then
                    lastExport = My.Settings.LastExport
                    ' The default of two days ago can never equal yesterday, so the first run
                    ' always exports.
                    If lastExport = "" Then lastExport = DateAdd(DateInterval.Day, -2, Now).ToShortDateString
                End If
            Catch ex As Exception
                lastExport = DateAdd(DateInterval.Day, -2, Now).ToShortDateString
            End Try


            Try
                If lastExport <> ByToday Then
                    lastExport = ByToday
                    ' The date is saved before exporting. If exportDailyEvents throws, only the
                    ' in-memory value is reset to two days ago, which makes the next tick try the
                    ' export again.
                    My.Settings("LastExport") = ByToday
                    My.Settings.Save()
                    exportDailyEvents(ByToday)
                End If
            Catch ex As Exception
                lastExport = DateAdd(DateInterval.Day, -2, Now).ToShortDateString
            End Try

        Catch ex As Exception
        End Try
    End Sub

#End Region

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Try
            ' Publishes this form through the shared fAutostart field before the startup object is
            ' created.
            fAutostart = Me
        Catch ex As Exception

        End Try
        Try
            mnuInfo.Text = "Version: " & Application.ProductVersion
            mnuAppPath.Text = Application.StartupPath
        Catch ex As Exception

        End Try
        Try
            Dim Path As String
            Path = Application.StartupPath
            ' If the executable's own folder has no System subfolder, the parent folder is
            ' checked. For example, for C:\App\bin the code tests C:\App\System for prog.mdb,
            ' storage.mdb or productionLog.mdb, and if one exists it asks the user to move the
            ' executable to C:\App.
            If Not IO.Directory.Exists(Path & "\System") Then
                Dim length As Int16
                length = Path.LastIndexOf("\")
                Path = Path.Substring(0, length)
                If IO.Directory.Exists(Path & "\System") Then
                    If IO.File.Exists(Path & "\System\prog.mdb") Then
                        msgboxComm("Please store your projStartup.exe in Path:" & Path, True)
                    Else
                        If IO.File.Exists(Path & "\System\storage.mdb") Then
                            msgboxComm("Please store your projStartup.exe in Path:" & Path, True)
                        Else
                            If IO.File.Exists(Path & "\System\productionLog.mdb") Then
                                msgboxComm("Please store your projStartup.exe in Path:" & Path, True)
                            Else

                            End If
                        End If
                    End If
                Else

                End If
            End If

        Catch ex As Exception

        End Try
        Try
            NotifyIcon1.Text = "Run Startup! Please wait!"
        Catch ex As Exception

        End Try
        Try
            ' A failure here leaves cStartup as Nothing, which makes every timer tick return
            ' early. The user is told through msgboxComm.
            cStartup = New clsStartup(Application.StartupPath)
        Catch ex As Exception
            msgboxComm("Startup could not be initialized: " & ex.Message, True)
        End Try
        Try
            NotifyIcon1.Text = "Autostart  - " & Application.StartupPath
        Catch ex As Exception

        End Try
    End Sub
    Private Sub EndeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EndeToolStripMenuItem.Click
        Try
            ' unloadIt is set before Close, so the FormClosing call into cStartup.Close sees the
            ' exit request. The tray's Close item only hides the menu.
            cStartup.unloadIt = True
        Catch ex As Exception

        End Try
        Try
        Catch ex As Exception

        End Try
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Try
            mnuNotify.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuRestart_Click(sender As Object, e As System.EventArgs) Handles mnuRestart.Click
        Try
            flagDoRestart = True
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuStop_Click(sender As Object, e As System.EventArgs) Handles mnuStop.Click
        Try
            flagDoStop = True
        Catch ex As Exception

        End Try
    End Sub


#Region "EventHandler"

    Private Sub PowerModeChanged(ByVal sender As Object, ByVal e As PowerModeChangedEventArgs)
        Try


            ' Only Suspend acts, telling cStartup to close with the mode name as reason.
            ' StatusChange and Resume are ignored.
            Select Case e.Mode
                Case PowerModes.StatusChange
                Case PowerModes.Resume
                Case PowerModes.Suspend
                    Try
                        cStartup.Close(e.Mode.ToString)
                    Catch ex As Exception

                    End Try
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SessionEnding(ByVal sender As Object, ByVal e As SessionEndingEventArgs)
        Try
            cStartup.Close(e.Reason.ToString)
        Catch ex As Exception

        End Try
        Try

            Select Case e.Reason
                Case SessionEndReasons.Logoff
                Case SessionEndReasons.SystemShutdown
            End Select
        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Sub mnuShowErrors_Click(sender As Object, e As System.EventArgs) Handles mnuShowErrors.Click
        Try
            showErrors(Nothing, "")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExportErrors_Click(sender As Object, e As System.EventArgs) Handles mnuExportErrors.Click
        Try
            flagExportErr = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuImportErrors_Click(sender As Object, e As System.EventArgs) Handles mnuImportErrors.Click
        ' The dialog opens in the fixed folder C:\EventExports, which is created first if needed.
        ' The chosen .ev or .xml file is not opened here: it is put into showErrorFile for the
        ' next timer tick to display.
        Dim initPath As String = "c:\EventExports"
        Try
            If Not IO.Directory.Exists(initPath) Then
                IO.Directory.CreateDirectory(initPath)
            End If
        Catch ex As Exception

        End Try
        Try
            Dim filedialog As New OpenFileDialog
            filedialog.DefaultExt = "ev"
            filedialog.Filter = "*.ev|*.ev|*.xml|*.xml"
            filedialog.CheckPathExists = True
            filedialog.CheckFileExists = True
            filedialog.InitialDirectory = initPath
            Dim result As DialogResult
            result = filedialog.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                showErrorFile = filedialog.FileName
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuCompressDatabase_Click(sender As Object, e As System.EventArgs) Handles mnuCompressDatabase.Click
        Dim initPath As String
        initPath = Application.StartupPath
        Try
            If Not IO.Directory.Exists(initPath) Then
                IO.Directory.CreateDirectory(initPath)
            End If
        Catch ex As Exception

        End Try
        Try
            Dim filedialog As New OpenFileDialog
            filedialog.DefaultExt = "mdb"
            filedialog.Filter = "*.mdb|*.mdb"
            filedialog.CheckPathExists = True
            filedialog.CheckFileExists = True
            filedialog.InitialDirectory = initPath
            Dim result As DialogResult
            result = filedialog.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                ' Unlike the other menu actions, compression runs directly in the click handler on
                ' the UI thread rather than through a timer flag.
                funcCompressMDB(filedialog.FileName)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
