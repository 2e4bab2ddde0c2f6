' Provides the startup configuration window. It loads the shared cStartup settings into
' checkboxes, the startup list and txtDelTage, and writes them back through cStartup.save before
' listing or running the startup. Much of the code manages a StartUp.lnk shortcut to this
' executable. TwinCATStartUp finds the TwinCAT StartUp folder, through the registry for TwinCAT 3
' or through the All Users start menu otherwise, and the create, delete and checkbox handlers
' build on the path it returns. Restart, stop and error handlers only hide the form or set shared
' flags and values, and a timer builds the window title from shared status strings.
Imports System.IO

Friend Class frmStartup
    ''' <summary>
    ''' Copies the checkbox states into cStartup, parses txtDelTage, saves, and then shows the
    ''' refreshed settingInfo. Save errors go to the status bar; the TwinCAT checkbox is refreshed
    ''' afterwards in any case.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            cStartup.autoinstall = chkAutoinstall.Checked
            cStartup.compressProgMdb = chkRepairProg.Checked
            cStartup.startupOnOff = chkActive.Checked

            Try
                ' txtDelTage holds two integers joined by '#'. For example, "30#7" gives delTage
                ' 30 and delFertig 7, while "30" alone gives 30 and 0.
                Dim aDel() As String = txtDelTage.Text.Split("#"c)
                Select Case aDel.GetLength(0)
                    Case 0
                        cStartup.delTage = 0
                        cStartup.delFertig = 0
                    Case 1
                        cStartup.delTage = CInt(aDel(0))
                        cStartup.delFertig = 0
                    Case 2
                        cStartup.delTage = CInt(aDel(0))
                        cStartup.delFertig = CInt(aDel(1))
                    ' Fields past the second are ignored, so "30#7#1" is stored exactly like
                    ' "30#7".
                    Case Else
                        cStartup.delTage = CInt(aDel(0))
                        cStartup.delFertig = CInt(aDel(1))
                End Select
            Catch ex As Exception
                ' A field CInt cannot convert, such as "abc#7", resets both values to 0 instead of
                ' aborting the save.
                cStartup.delTage = 0
                cStartup.delFertig = 0
            End Try

            ' Both values must be set before save so the stored file matches the text box;
            ' settingInfo is read only after the save.
            cStartup.save()
            lblInfo.Text = cStartup.settingInfo
        Catch ex As Exception
            stsLabel.Text = Now.ToShortTimeString & ": Error Save Settings: " & ex.Message

        End Try

        Try
            ' Re-reads the shortcut state from disk rather than trusting the checkbox.
            chkTwinCATStartUp.Checked = TwinCATStartUp()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as mnuSave_Click, but after saving it also runs the startup once with False and
    ''' reloads the list. Unlike the save handler, any error here is silently dropped.
    ''' </summary>
    Private Sub mnuRunStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRunStartup.Click
        Try
            cStartup.autoinstall = chkAutoinstall.Checked
            cStartup.compressProgMdb = chkRepairProg.Checked
            cStartup.startupOnOff = chkActive.Checked

            Try
                Dim aDel() As String = txtDelTage.Text.Split("#"c)
                Select Case aDel.GetLength(0)
                    Case 0
                        cStartup.delTage = 0
                        cStartup.delFertig = 0
                    Case 1
                        cStartup.delTage = CInt(aDel(0))
                        cStartup.delFertig = 0
                    Case 2
                        cStartup.delTage = CInt(aDel(0))
                        cStartup.delFertig = CInt(aDel(1))
                    Case Else
                        cStartup.delTage = CInt(aDel(0))
                        cStartup.delFertig = CInt(aDel(1))
                End Select
            Catch ex As Exception
                cStartup.delTage = 0
                cStartup.delFertig = 0
            End Try

            ' Saving first means runStartup works on the settings just entered, not the previously
            ' stored ones.
            cStartup.save()
            cStartup.runStartup(False)
            cStartup.fillLst(lstStartup)
            lblInfo.Text = cStartup.settingInfo
        Catch ex As Exception

        End Try

        Try
            chkTwinCATStartUp.Checked = TwinCATStartUp()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loads each setting into its control in its own Try block, so one failing value leaves the
    ''' remaining controls filled.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Try
            cStartup.fillLst(lstStartup)
        Catch ex As Exception

        End Try
        Try
            chkAutoinstall.Checked = cStartup.autoinstall
        Catch ex As Exception

        End Try
        Try
            chkRepairProg.Checked = cStartup.compressProgMdb
        Catch ex As Exception

        End Try
        Try
            ' Writes the same "days#finished" form that the save handlers parse, for example
            ' "30#7".
            txtDelTage.Text = cStartup.delTage.ToString & "#" & CStr(cStartup.delFertig)
        Catch ex As Exception

        End Try
        Try
            chkActive.Checked = cStartup.startupOnOff
        Catch ex As Exception

        End Try
        Try
            chkTwinCATStartUp.Checked = TwinCATStartUp()
        Catch ex As Exception

        End Try
        Try
            ' The run menu items on this form and on fAutostart follow the active checkbox,
            ' matching chkActive_CheckedChanged.
            mnuRunStartup.Visible = chkActive.Checked
        Catch ex As Exception

        End Try
        Try
            fAutostart.RunStartupToolStripMenuItem.Visible = chkActive.Checked
        Catch ex As Exception

        End Try
        Try
            lblInfo.Text = cStartup.settingInfo
        Catch ex As Exception

        End Try

        Try
            ' Edit Settings is offered only when a "System" folder exists under cStartup.appPath.
            If Not IO.Directory.Exists(cStartup.appPath & "\System") Then
                EditSettingsToolStripMenuItem.Visible = False
            Else
                EditSettingsToolStripMenuItem.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same action as the popup menu's add item; both pass the list box so cStartup can update it
    ''' directly.
    ''' </summary>
    Private Sub mnuAddStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddStartup.Click
        Try
            cStartup.addStartup(lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpAddStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpAddStartup.Click
        Try
            cStartup.addStartup(lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpInsertStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpInsertStartup.Click
        Try
            cStartup.insStartup(lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpDeleteStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteStartup.Click
        Try
            cStartup.delStartup(lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpMoveStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpMoveStartup.Click
        Try
            cStartup.moveStartup(lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuCreateTWinCatStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateTWinCatStartup.Click
        Try
            setTwinCatStartUp(True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the TwinCAT StartUp.lnk exists. When a string is passed in lnkFile, the
    ''' shortcut's full path is also written back to it. TwinCAT 3 is looked up first, and any other
    ''' system type, or an error while detecting it, falls through to the older folder search.
    ''' </summary>
    Private Function TwinCATStartUp(Optional ByRef lnkFile As String = Nothing) As Boolean
        Dim target As String = ""
        Dim twincat As Short = 0
        Dim xmlDataSvr As Short = 0
        Dim admin As Boolean = False

        ' A caller that passes a string gets "" unless a path is found; callers test for "" before
        ' touching files.
        If Not lnkFile Is Nothing Then
            lnkFile = ""
        End If

        TwinCATStartUp = False
        Try
            ' Fills twincat and xmlDataSvr by reference; only twincat = 3 selects the registry
            ' lookup.
            getSystemType(twincat, xmlDataSvr)
            If twincat = 3 Then  'TC3
                target = "C:\TwinCAT\3.1\Target\StartUp"
                Try
                    Dim reg As Microsoft.Win32.RegistryKey = Nothing
                    ' The WOW6432Node key is tried first and the native key second; the default
                    ' path is kept only if neither key opens.
                    reg = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\Beckhoff\TwinCAT3\3.1")
                    If Not reg Is Nothing Then
                        target = ""
                        ' A missing TargetDir value becomes "" through CStr, and the Contains
                        ' check below then restores the default path.
                        target = CStr(reg.GetValue("TargetDir"))
                        If target <> "" Then
                            ' The trailing backslash is stripped so the path has no double
                            ' separator, e.g. "C:\TwinCAT\3.1\Target\" becomes
                            ' "C:\TwinCAT\3.1\Target\StartUp".
                            If target.EndsWith("\") Then target = target.Substring(0, target.Length - 1)
                            target += "\StartUp"
                        End If
                        reg.Close()
                    Else
                        reg = Nothing
                        reg = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Beckhoff\TwinCAT3\3.1")
                        If Not reg Is Nothing Then
                            target = ""
                            target = CStr(reg.GetValue("TargetDir"))
                            If target <> "" Then
                                If target.EndsWith("\") Then target = target.Substring(0, target.Length - 1)
                                target += "\StartUp"
                            End If
                            reg.Close()
                        End If
                    End If
                    If Not target.Contains("StartUp") Then
                        target = "C:\TwinCAT\3.1\Target\StartUp"
                    End If
                Catch ex As Exception
                    target = "C:\TwinCAT\3.1\Target\StartUp"
                End Try
                target = target & "\StartUp.lnk"
                If Not lnkFile Is Nothing Then
                    lnkFile = target
                End If
                If File.Exists(target) Then TwinCATStartUp = True
                ' The TwinCAT 3 branch returns here, before the checkbox update and the
                ' administrator check further down.
                Exit Function
            End If
        Catch ex As Exception
            xmlDataSvr = 0
            twincat = 0
        End Try

        ' TC2
        Try
            Dim myShell As Object = CreateObject("WScript.Shell")
            Dim allUserProfiles As String = Environment.GetEnvironmentVariable("ALLUSERSPROFILE")
            ' With a ProgramData-style profile, the shared start menu folder is built directly
            ' from ALLUSERSPROFILE.
            If allUserProfiles.ToUpper.Contains("PROGRAMDATA") Then
                target = allUserProfiles & "\Microsoft\Windows\Start Menu\Programs\TwinCAT System\StartUp"
            Else
                ' Otherwise the path is derived from the current user's Startup folder by dropping
                ' its last segment and swapping the user name for "All Users".
                target = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
                Dim sUser As String = My.User.Name
                Dim pos As Integer = sUser.IndexOf("\")
                If pos > 0 Then
                    sUser = sUser.Substring(pos + 1)
                End If
                pos = target.LastIndexOf("\")
                If pos > 0 Then
                    target = target.Substring(0, pos)
                End If
                If target.Contains(sUser) Then
                    target = target.Replace(sUser, "All Users")
                Else
                    ' Retried case-insensitively by upper-casing both strings, so the resulting
                    ' path comes out in upper case.
                    sUser = sUser.ToUpper
                    target = target.ToUpper
                    If target.Contains(sUser) Then
                        target = target.Replace(sUser, "All Users")
                    End If
                End If
                target = target & "\TwinCAT System\StartUp"
            End If
            target = target & "\StartUp.lnk"
            ' Passing lnkFile signals that the caller intends to write there, so the administrator
            ' check is enabled.
            If Not lnkFile Is Nothing Then
                lnkFile = target   ' remember the lnk file name for later use
                admin = True       ' needs admin rights to write to it
            End If

            If File.Exists(target) Then TwinCATStartUp = True
        Catch ex As Exception
            msgboxComm("!**** Error StartUp: " & ex.ToString & vbNewLine & target, True)
        End Try

        Try
            ' Updated before the administrator check, so the checkbox shows whether the file
            ' exists even when the exception below follows.
            chkTwinCATStartUp.Checked = TwinCATStartUp
        Catch ex As Exception

        End Try
        If admin Then   ' check on admin rights only if needed
            ' The exception reaches the caller after lnkFile has already been set, so the caller's
            ' code after the call does not run.
            If Not isAdmin() Then Throw New System.Exception("Need Administrator rights !!")
        End If
    End Function

    ''' <summary>
    ''' Overwrites StartUp.lnk in the roaming Quick Launch folder so it points at this executable.
    ''' </summary>
    Private Sub mnuCreateTaskleistenShortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreateTaskleistenShortcut.Click
        Dim target As String
        target = ""
        Try
            Dim myShell As Object = CreateObject("WScript.Shell")
            Dim myShortcut As Object
            target = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            target = target & "\Microsoft\Internet Explorer\Quick Launch"
            myShortcut = myShell.CreateShortcut(target & "\StartUp.lnk")
            myShortcut.TargetPath = Application.ExecutablePath
            myShortcut.Save()
        Catch ex As Exception
            msgboxComm("!****  Error ShortCut: " & ex.ToString & vbNewLine & target, True)
        End Try

    End Sub

    ''' <summary>
    ''' Asks TwinCATStartUp only for the shortcut path and clears that path's folder. If the
    ''' administrator check throws, nothing is deleted.
    ''' </summary>
    Private Sub mnuDeleteTWinCatStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteTWinCatStartup.Click
        Dim target As String
        target = ""
        Try
            TwinCATStartUp(target)
            If target <> "" Then
                target = IO.Path.GetDirectoryName(target)
                If Directory.Exists(target) Then
                    ' Deletes every file in the StartUp folder, not only StartUp.lnk.
                    For Each files As String In Directory.GetFiles(target)
                        File.Delete(files)
                    Next files
                End If
            End If

        Catch ex As Exception

        End Try
        Try
            ' Called without an argument, so no path is requested and no administrator check
            ' applies.
            chkTwinCATStartUp.Checked = TwinCATStartUp()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like the Quick Launch handler, but the shortcut is placed on the current user's desktop.
    ''' </summary>
    Private Sub mnuCreateDesktopShortcut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateDesktopShortcut.Click
        Dim target As String
        target = ""
        Try
            Dim myShell As Object = CreateObject("WScript.Shell")
            Dim myShortcut As Object
            target = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            myShortcut = myShell.CreateShortcut(target & "\StartUp.lnk")
            myShortcut.TargetPath = Application.ExecutablePath
            myShortcut.Save()
        Catch ex As Exception
            msgboxComm("!****  Error ShortCut StartUp: " & ex.ToString & vbNewLine & target, True)
        End Try
    End Sub
    ''' <summary>
    ''' With True, replaces the TwinCAT StartUp.lnk with a new shortcut to this executable; with
    ''' False, only removes it. The path comes from TwinCATStartUp, so a missing administrator right
    ''' appears as a status-bar error.
    ''' </summary>
    Public Sub setTwinCatStartUp(ByVal b As Boolean)
        Dim lnkFileTw As String = ""

        Try
            If b Then
                Try
                    TwinCATStartUp(lnkFileTw)
                    If lnkFileTw <> "" Then
                        If IO.File.Exists(lnkFileTw) Then
                            ' An existing shortcut is deleted first so the new one is written
                            ' fresh.
                            IO.File.Delete(lnkFileTw)
                        End If
                        Dim myShell As Object = CreateObject("WScript.Shell")
                        Dim myShortcut As Object = myShell.CreateShortcut(lnkFileTw)
                        myShortcut.TargetPath = Application.ExecutablePath
                        myShortcut.Save()
                        stsLabel.Text = Now.ToShortTimeString & ": Set TwinCatStartup: " & lnkFileTw
                    End If
                Catch ex As Exception
                    stsLabel.Text = Now.ToShortTimeString & ": Error TwinCatStartup: " & ex.Message
                End Try
            Else
                Try
                    TwinCATStartUp(lnkFileTw)
                    If lnkFileTw <> "" Then
                        ' The status message appears only when a file was actually removed.
                        If IO.File.Exists(lnkFileTw) Then
                            IO.File.Delete(lnkFileTw)
                            stsLabel.Text = Now.ToShortTimeString & ": Remove TwinCatStartup "
                        End If
                    End If
                Catch ex As Exception
                    stsLabel.Text = Now.ToShortTimeString & ": Error TwinCatStartup: " & ex.Message
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Click fires after the checkbox has toggled, so Checked already holds the requested state.
    ''' </summary>
    Private Sub chkTwinCATStartUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTwinCATStartUp.Click
        Try
            If chkTwinCATStartUp.Checked Then
                setTwinCatStartUp(True)
            Else
                setTwinCatStartUp(False)
            End If
        Catch ex As Exception

        End Try

        Try
            Try
                ' Resets the box to what exists on disk, so it flips back when creating or
                ' removing the shortcut failed.
                chkTwinCATStartUp.Checked = TwinCATStartUp()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chkActive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkActive.CheckedChanged
        Try
            mnuRunStartup.Visible = chkActive.Checked
            ' Only toggles menu visibility and reports on the status bar; startupOnOff is stored
            ' only on save or run.
            fAutostart.RunStartupToolStripMenuItem.Visible = chkActive.Checked
            If chkActive.Checked Then
                stsLabel.Text = Now.ToShortTimeString & ": Switch AutoStartup active "
            Else
                stsLabel.Text = Now.ToShortTimeString & ": Switch AutoStartup off "
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EditSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSettingsToolStripMenuItem.Click
        Try
            ' Shown modally and disposed at once; getInfoSettings then rebuilds settingInfo so the
            ' label shows the edited values.
            Dim f As New frmEditSetting(cs)
            f.ShowDialog()
            f.Dispose()
            cStartup.getInfoSettings()
        Catch ex As Exception

        End Try
        Try
            lblInfo.Text = cStartup.settingInfo
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuRegisterVB6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' SystemModal keeps the confirmation on top; regOCX(True) runs only on OK.
            Dim dbResult As MsgBoxResult = MsgBox("Register VB6 DLL/OCX ?", MsgBoxStyle.SystemModal Or vbOKCancel, "Registration")
            If dbResult = MsgBoxResult.Ok Then
                regOCX(True)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRestart.Click
        Try
            ' The form is only hidden, not closed, and fStartUp keeps its reference.
            Me.Hide()
        Catch ex As Exception

        End Try

        Try
            ' Only sets the shared flag; the restart itself is not performed in this handler.
            flagDoRestart = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStop.Click
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
        Try
            ' Same pattern as restart: hide the form, then set the shared stop flag.
            flagDoStop = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuErrors.Click
        Try
            ' sDir is cleared before showErrors is called with Nothing and an empty string.
            sDir = ""
            showErrors(Nothing, "")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            ' Builds the title from non-empty shared strings in a fixed order. For example, an
            ' empty memInUse with runningTime "X" gives "Startup  X".
            If memInUse <> "" Then
                Me.Text = memInUse
            Else
                Me.Text = "Startup  "
            End If
            If memZeroPaged <> "" Then
                Me.Text = Text & memZeroPaged
            End If
            If fileSizeMDB <> "" Then
                Me.Text = Text & fileSizeMDB
            End If
            If runningTime <> "" Then
                Me.Text = Text & runningTime
            End If
            If sCountdown <> "" Then
                Me.Text = Text & sCountdown
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub frmStartup_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Spezieller CloseFunction bei dem Formular 
        ' Release Formular pointer von modAutostart
        Try
            fStartUp = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmStartup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Keeps picLine as wide as the form after each resize.
            picLine.Width = Me.Width
        Catch ex As Exception

        End Try
    End Sub
End Class
