' Holds module-wide state fields and a set of helper routines: copying runtime files from the
' application's dll\vb6 folder into the Windows system folder and registering them with regsvr32,
' reporting file sizes, capturing a form to a PNG and sending it to the shell's print verb,
' enlarging event logs, building a process memory summary string, and checking or requesting
' administrator rights. regOCX is the main path. It runs a fixed sequence of copy, install and
' register blocks, each in its own Try, so one failure does not stop the blocks after it. It calls
' regVB6OCX at the end, or earlier on each return path. The Friend fields are visible across the
' assembly, and of them only cStartup is read in this module. Most routines swallow exceptions and
' return a default value instead of raising.
Option Strict Off
Option Explicit On


Imports Microsoft.Win32

Module modAutostart
#Region "Public Declarations"
#Region "public variables+classes"
    ''' <summary>
    ''' CaptureScreen reads appPath from this; while it is Nothing, the access throws inside a Try
    ''' and the capture folder stays under the startup path.
    ''' </summary>
    Friend cStartup As clsStartup = Nothing
    Friend cMsg As clsMsg = Nothing
    Friend res As clsResource = Nothing
    Friend flagSetRegistryAccess As Boolean = False
    Friend showErrorFile As String = ""
    Friend gMsgText As String = ""
    Friend regValCompress As Short = 0
    Friend flagDoStartUp As Boolean
    Friend flagExportErr As Boolean
    Friend flagDoRestart As Boolean
    Friend flagAppEvent As Boolean
    Friend flagDoStop As Boolean
    Friend fAutostart As frmAutostart
    Friend prodDir As String
    Friend fStatus As frmStatus
    Friend fStatusTime As Date
    Friend fStartUp As frmStartup
    Friend flagStartupShowErrors As Boolean
    ' exportMDB structure
    Friend copyMdbData As String = ""
    ''' <summary>
    ''' Created when the module is first touched, so it is an empty Collection rather than Nothing
    ''' until something reassigns it.
    ''' </summary>
    Friend colCopyJob As New Collection
    Friend countCopyMdbData As Short = 0
    Friend startupFilter As String = ""
#End Region

#End Region


#Region "public functions"
    ''' <summary>
    ''' With force False, this only copies files that are missing and asks before running
    ''' installers. With force True, it also seeds extract.exe, unpacks PreInstallation.cab, runs
    ''' installers without asking and re-copies newer files. Three Exit Sub paths return early, and
    ''' each of them first calls regVB6OCX.
    ''' </summary>
    Friend Sub regOCX(Optional ByVal force As Boolean = False)
        Dim s As String
        Dim t As String

        ' register vm
        Try
            If force = True Then
                ' Each file name starts with a backslash so it can be appended straight to a
                ' folder path.
                s = "\extract.exe"
                t = Environment.GetFolderPath(Environment.SpecialFolder.System)
                t = t & s

                ' A copy of extract.exe already in the system folder is left alone; otherwise
                ' dll\vb6 is tried first and then the startup folder itself, and copy failures are
                ' ignored.
                If System.IO.File.Exists(t) = True Then
                    ' no action
                Else
                    t = System.Windows.Forms.Application.StartupPath
                    t &= "\dll\vb6\" & s
                    If System.IO.File.Exists(t) = True Then
                        Try
                            System.IO.File.Copy(t, Environment.GetFolderPath(Environment.SpecialFolder.System) & s, True)
                        Catch exc As Exception
                        End Try
                    Else
                        t = System.Windows.Forms.Application.StartupPath
                        t &= s
                        If System.IO.File.Exists(t) = True Then
                            Try
                                System.IO.File.Copy(t, Environment.GetFolderPath(Environment.SpecialFolder.System) & s, True)
                            Catch exc As Exception
                            End Try
                        Else
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            If force = True Then
                ' The folders dll and dll\vb6 are created before extraction so that ExtractCABFile
                ' has an existing target folder. In this block, a failure is the only one that is
                ' shown to the user.
                t = System.Windows.Forms.Application.StartupPath & "\PreInstallation.cab"
                If System.IO.File.Exists(t) = True Then
                    Dim path As String
                    path = System.Windows.Forms.Application.StartupPath & "\dll"
                    If System.IO.Directory.Exists(path) = False Then
                        System.IO.Directory.CreateDirectory(path)
                    End If
                    path &= "\vb6"
                    If System.IO.Directory.Exists(path) = False Then
                        System.IO.Directory.CreateDirectory(path)
                    End If
                    ExtractCABFile(t, path)
                End If
            End If
        Catch ex As Exception
            MsgBox("Error extract PreInstallation:" & vbCrLf & ex.ToString)
        End Try

        Try
            Dim regPath As String
            ' Without a dll\vb6 folder there is nothing to copy, so the routine only registers the
            ' two named OCXs and returns. regVB6OCX does nothing when force is False, so in that
            ' case the whole call ends with no effect.
            regPath = System.Windows.Forms.Application.StartupPath & "\dll\vb6"
            If System.IO.Directory.Exists(regPath) = False Then
                If force = True Then
                    MsgBox("Registerpath not found :" & regPath)
                End If
                Try
                    Call regVB6OCX(force)
                Catch ex As Exception
                End Try
                Exit Sub
            End If
        Catch ex As Exception
            ' If the existence check itself throws, the same fallback is taken, so the routine
            ' never reaches the copy blocks with an unknown folder state.
            Try
                Call regVB6OCX(force)
            Catch ex1 As Exception
            End Try
            Exit Sub
        End Try

        ' check if vbrun60 is installed if force then install
        Try
            Dim msvbvm60dll As String
            Dim msvbvm60 As String
            s = "\msvbvm60.dll"
            t = Environment.GetFolderPath(Environment.SpecialFolder.System)
            msvbvm60 = t & s
            ' The runtime installer is considered when msvbvm60.dll is missing or force is set.
            ' Under force it runs without asking; otherwise an OK/Cancel system-modal prompt
            ' decides. Shell's third argument True blocks until the installer exits. If
            ' vbrun60sp6.exe is absent, nothing happens and the routine continues.
            If System.IO.File.Exists(msvbvm60) = False Or force = True Then
                s = "\dll\vb6\vbrun60sp6.exe"
                msvbvm60dll = System.Windows.Forms.Application.StartupPath
                msvbvm60dll &= s
                If System.IO.File.Exists(msvbvm60dll) Then
                    Dim a As MsgBoxResult
                    If force Then
                        a = MsgBoxResult.Ok
                    Else
                        a = MsgBox("Installation missing !  Run: " & msvbvm60dll & "!", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    End If
                    If (a = MsgBoxResult.Ok) Then
                        Shell(msvbvm60dll, AppWinStyle.NormalFocus, True)
                    End If
                End If
            Else
                ' This branch is reached only when the runtime is present and force is False. So
                ' everything below, including the DLL and OCX copy loops, runs only when the
                ' runtime was missing or force was requested.
                If force Then
                    MsgBox("No Installation Done")
                End If
                Try
                    Call regVB6OCX(force)
                Catch ex As Exception
                End Try
                Exit Sub
            End If
        Catch errEx As Exception
            MsgBox(errEx.Message, MsgBoxStyle.SystemModal)
        End Try

        ' expsrv.dll is copied only when the system folder lacks it, and is never overwritten,
        ' even under force.
        Try
            Dim expsrvdll As String
            Dim expsrv As String
            s = "\expsrv.dll"
            t = Environment.GetFolderPath(Environment.SpecialFolder.System)
            expsrv = t & s
            If System.IO.File.Exists(expsrv) = False Then
                t = System.Windows.Forms.Application.StartupPath
                t &= "\dll\vb6\" & s
                If System.IO.File.Exists(t) Then
                    Try
                        System.IO.File.Copy(t, expsrv, True)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try

        ' Same copy-if-missing pattern as the expsrv block, applied to gacutil.exe.
        Try
            Dim zipExe As String
            Dim zipExeSysdir As String
            s = "\gacutil.exe"
            t = Environment.GetFolderPath(Environment.SpecialFolder.System)
            zipExeSysdir = t & s
            If System.IO.File.Exists(zipExeSysdir) = False Then
                t = System.Windows.Forms.Application.StartupPath
                t &= "\dll\vb6\" & s
                If System.IO.File.Exists(t) Then
                    Try
                        System.IO.File.Copy(t, zipExeSysdir, True)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try

        ' Same copy-if-missing pattern again, for regasm.exe.
        Try
            Dim zipExe As String
            Dim zipExeSysdir As String
            s = "\regasm.exe"
            t = Environment.GetFolderPath(Environment.SpecialFolder.System)
            zipExeSysdir = t & s
            If System.IO.File.Exists(zipExeSysdir) = False Then
                t = System.Windows.Forms.Application.StartupPath
                t &= "\dll\vb6\" & s
                If System.IO.File.Exists(t) Then
                    Try
                        System.IO.File.Copy(t, zipExeSysdir, True)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try

        ' Each DLL in dll\vb6 is copied when missing from the system folder. When it exists and
        ' force is set, the copy is replaced only if its source is newer by at least one calendar
        ' day. The system-folder copy is then registered silently with regsvr32, even if the copy
        ' step failed.
        Try
            Dim mystartpath As String
            mystartpath = System.Windows.Forms.Application.StartupPath
            mystartpath &= "\dll\vb6"
            For Each foundFile As String In System.IO.Directory.GetFiles(mystartpath, "*.dll")
                Dim dll As String
                dll = Environment.GetFolderPath(Environment.SpecialFolder.System)
                dll = dll & "\" & System.IO.Path.GetFileName(foundFile)
                If System.IO.File.Exists(dll) = False Or force = True Then
                    Try
                        If System.IO.File.Exists(dll) = False Then
                            System.IO.File.Copy(foundFile, dll, True)
                        Else
                            Dim srcDate As Date
                            Dim dstDate As Date
                            Dim dstint As Long
                            srcDate = System.IO.File.GetLastWriteTime(foundFile)
                            dstDate = System.IO.File.GetLastWriteTime(dll)
                            ' DateDiff with "d" counts midnight boundaries crossed, not 24-hour
                            ' spans. Example: destination 1 Mar 23:00 and source 2 Mar 01:00 gives
                            ' 1, so the file is copied. A source from later on the same day gives
                            ' 0, so it is not copied.
                            dstint = DateDiff("d", dstDate, srcDate)
                            If dstint > 0 Then
                                System.IO.File.Copy(foundFile, dll, True)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        foundFile = Environment.GetFolderPath(Environment.SpecialFolder.System)
                        foundFile &= "\regsvr32.exe /s " & dll
                        'fehlermeldung da X64 bit
                        Shell(foundFile, AppWinStyle.NormalFocus, True)
                    Catch exc As Exception
                        MsgBox(exc.ToString, MsgBoxStyle.SystemModal)
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            Dim mystartpath As String
            mystartpath = System.Windows.Forms.Application.StartupPath
            mystartpath &= "\dll\vb6"
            ' This is the same copy-and-register pass as the DLL loop, for OCX files.
            For Each foundFile As String In System.IO.Directory.GetFiles(mystartpath, "*.ocx")
                Dim dll As String
                dll = Environment.GetFolderPath(Environment.SpecialFolder.System)
                dll = dll & "\" & System.IO.Path.GetFileName(foundFile)
                If System.IO.File.Exists(dll) = False Or force = True Then
                    Try
                        If System.IO.File.Exists(dll) = False Then
                            System.IO.File.Copy(foundFile, dll, True)
                        Else
                            Dim srcDate As Date
                            Dim dstDate As Date
                            Dim dstint As Long
                            srcDate = System.IO.File.GetLastWriteTime(foundFile)
                            dstDate = System.IO.File.GetLastWriteTime(dll)
                            dstint = DateDiff("d", dstDate, srcDate)
                            If dstint > 0 Then
                                System.IO.File.Copy(foundFile, dll, True)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        foundFile = Environment.GetFolderPath(Environment.SpecialFolder.System)
                        foundFile &= "\regsvr32.exe /s " & dll
                        'fehlermeldung da X64 bit
                        Shell(foundFile, AppWinStyle.NormalFocus, True)
                    Catch exc As Exception
                        MsgBox(exc.ToString, MsgBoxStyle.SystemModal)
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try

        ' register all
        Try
            Dim mystartpath As String
            ' force is overwritten here, so this pass re-registers every DLL whatever the caller
            ' passed. The MinSetup block and the final regVB6OCX call below also run in forced
            ' mode. As a result, DLLs go through regsvr32 a second time when the caller already
            ' passed True.
            force = True
            mystartpath = System.Windows.Forms.Application.StartupPath
            mystartpath &= "\dll\vb6"
            For Each foundFile As String In System.IO.Directory.GetFiles(mystartpath, "*.dll")
                Dim dll As String
                dll = Environment.GetFolderPath(Environment.SpecialFolder.System)
                dll = dll & "\" & System.IO.Path.GetFileName(foundFile)
                If System.IO.File.Exists(dll) = False Or force = True Then
                    Try
                        If System.IO.File.Exists(dll) = False Then
                            System.IO.File.Copy(foundFile, dll, True)
                        Else
                            Dim srcDate As Date
                            Dim dstDate As Date
                            Dim dstint As Long
                            srcDate = System.IO.File.GetLastWriteTime(foundFile)
                            dstDate = System.IO.File.GetLastWriteTime(dll)
                            dstint = DateDiff("d", dstDate, srcDate)
                            If dstint > 0 Then
                                System.IO.File.Copy(foundFile, dll, True)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        foundFile = Environment.GetFolderPath(Environment.SpecialFolder.System)
                        foundFile &= "\regsvr32.exe /s " & dll
                        'fehlermeldung da X64 bit
                        Shell(foundFile, AppWinStyle.NormalFocus, True)
                    Catch exc As Exception
                        MsgBox(exc.ToString, MsgBoxStyle.SystemModal)
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try

        ' msetup
        Try
            Dim msetupcab As String
            Dim msetup As String
            Dim test As Boolean

            s = "\todg8.ocx"
            t = Environment.GetFolderPath(Environment.SpecialFolder.System)
            msetup = t & s
            ' Because force is True by this point, MinSetup1.exe runs without a prompt whenever it
            ' exists, and the routine waits for it to exit.
            If System.IO.File.Exists(msetup) = False Or force = True Then
                s = "\dll\vb6\MinSetup\MinSetup1.exe"
                msetupcab = System.Windows.Forms.Application.StartupPath
                msetupcab &= s
                test = System.IO.File.Exists(msetupcab)
                If test = True Then
                    Dim a As MsgBoxResult
                    If force Then
                        a = MsgBoxResult.Ok
                    Else
                        a = MsgBox("Installation missing !  Run: " & msetupcab & "!", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    End If
                    If (a = MsgBoxResult.Ok) Then
                        Shell(msetupcab, AppWinStyle.NormalFocus, True)
                    End If
                Else
                End If
            Else
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.SystemModal)
        End Try

        Try
            ' This registers slide.ocx and cadviewlib.ocx from the system folder, because force is
            ' True here.
            Call regVB6OCX(force)
        Catch ex As Exception
        End Try

        Try
            ' Shown on every run that gets past the runtime check, whether or not any individual
            ' step succeeded.
            MsgBox("Registration done!", vbSystemModal, "Registration")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when force is True. It registers the two named OCXs, but only if they are already
    ''' in the system folder. Each has its own Try, so a failure on the first shows a message and
    ''' the second is still attempted.
    ''' </summary>
    Private Sub regVB6OCX(ByVal force As Boolean)
        Try
            If force = True Then
                Dim s As String
                Dim cmd As String
                s = Environment.GetFolderPath(Environment.SpecialFolder.System)

                ' register slide.ocx:
                Try
                    If System.IO.File.Exists(s & "\slide.ocx") Then
                        cmd = s & "\regsvr32.exe /s " & s & "\slide.ocx"
                        Shell(cmd, AppWinStyle.NormalFocus, True)
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.SystemModal)
                End Try

                ' register cadviewlib.ocx:
                Try
                    If System.IO.File.Exists(s & "\cadviewlib.ocx") Then
                        cmd = s & "\regsvr32.exe /s " & s & "\cadviewlib.ocx"
                        Shell(cmd, AppWinStyle.NormalFocus, True)
                    End If
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.SystemModal)
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns a space-padded size string, or "" on any failure. For a missing file,
    ''' FileInfo.Length throws, so that case also gives "". A value of exactly 1024 stays in the
    ''' lower unit: 1024 bytes gives " 1024 Byte ".
    ''' </summary>
    Friend Function getFileSizeStr(ByVal file As String) As String
        Dim functionReturnValue As String = ""
        Dim e As Long = 0

        Try
            Dim fso As System.IO.FileInfo

            fso = My.Computer.FileSystem.GetFileInfo(file)
            e = fso.Length
            If e <= 1024 Then
                functionReturnValue = " " & e & " Byte "
                Return functionReturnValue
            End If

            ' CLng rounds to the nearest whole number, with halves going to the even number. So
            ' 1536 bytes becomes 1.5 and then 2, giving " 2 KB ", while 2560 bytes becomes 2.5 and
            ' then 2.
            e = CLng(e / 1024)
            If e <= 1024 Then
                functionReturnValue = " " & e & " KB "
                Return functionReturnValue
            End If

            ' The MB step divides the already rounded KB value, so rounding happens twice.
            ' Example: 1,572,864 bytes gives 1536 KB, then 1.5, then " 2 MB ".
            e = CLng(e / 1024)
            functionReturnValue = " " & e & " MB "

        Catch excep As Exception
        End Try

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Returns the length in bytes, or 0 on any failure, so a missing file cannot be told apart
    ''' from an empty one.
    ''' </summary>
    Friend Function getFileSize(ByVal file As String) As Long
        Dim functionReturnValue As Long = 0

        Try
            Dim fso As System.IO.FileInfo
            fso = My.Computer.FileSystem.GetFileInfo(file)
            functionReturnValue = fso.Length
        Catch excep As Exception
        End Try

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Grabs the screen area covered by the form's outer bounds into a PNG under
    ''' Bilder\ScreenCapture, below cStartup.appPath when that is set or below the startup path
    ''' otherwise. It then hands the file to the shell's print verb. With overwrite True, one file
    ''' per form name is replaced each time; with overwrite False, the name carries a timestamp to
    ''' the second. All errors are swallowed.
    ''' </summary>
    Friend Sub CaptureScreen(ByVal frmMain As System.Windows.Forms.Form, Optional ByVal overwrite As Boolean = True)
        Dim myImage As Bitmap = Nothing
        Dim formGraphics As Graphics = Nothing
        Dim myGraphics As Graphics = Nothing
        Try
            Dim folder As String
            Dim file As String
            folder = System.Windows.Forms.Application.StartupPath & "\Bilder\ScreenCapture"

            ' Make a Graphics object from the Form

            Dim s As Size
            ' The form's Graphics is used only so that the bitmap is created with matching
            ' resolution settings.
            formGraphics = frmMain.CreateGraphics()
            ' Find out the shielded rectangle size.
            s = frmMain.Size
            Try
                If cStartup.appPath <> "" Then
                    folder = cStartup.appPath & "\Bilder\ScreenCapture"
                End If
            Catch ex As Exception
            End Try
            ' Create the Bitmap object.
            myImage = New Bitmap(s.Width, s.Height, formGraphics)
            ' CopyFromScreen copies whatever is visible at the form's screen position, so
            ' overlapping windows or off-screen parts end up in the image as they appear.
            myGraphics = Graphics.FromImage(myImage)
            ' Copy the screen into the Bitmap object.
            myGraphics.CopyFromScreen(frmMain.Location.X, frmMain.Location.Y, 0, 0, s)
            If System.IO.Directory.Exists(folder) = False Then
                System.IO.Directory.CreateDirectory(folder)
            End If
            If overwrite Then
                file = folder & "\" & frmMain.Name & ".Png"
                If System.IO.File.Exists(file) Then
                    System.IO.File.Delete(file)
                End If
            Else
                ' An existing file of the same timestamped name is deleted first, so two captures
                ' in the same second keep only the later one.
                file = folder & "\" & frmMain.Name & "-" & Format(Now, "yyyy#MM#dd-HH#mm#ss") & ".Png"
                If System.IO.File.Exists(file) Then
                    System.IO.File.Delete(file)
                End If
            End If
            ' Save the Bitmap to harddisk.
            myImage.Save(file, System.Drawing.Imaging.ImageFormat.Png)
            ' load file to default printer
            Dim info As System.Diagnostics.ProcessStartInfo
            info = New System.Diagnostics.ProcessStartInfo()
            info.Verb = "print"
            info.WindowStyle = ProcessWindowStyle.Hidden
            info.FileName = file
            info.UseShellExecute = True
            ' UseShellExecute with the print verb lets the shell's registered handler for PNG
            ' files do the printing. The call does not wait for it, and a missing handler throws
            ' into the empty Catch.
            System.Diagnostics.Process.Start(info)
            ' always use ShellExecuteEX for its superior handling
        Catch ex As Exception
        Finally
            ' These are disposed in the Finally so that the GDI objects are released even when
            ' saving or printing throws.
            If myGraphics IsNot Nothing Then myGraphics.Dispose()
            If myImage IsNot Nothing Then myImage.Dispose()
            If formGraphics IsNot Nothing Then formGraphics.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Walks every event log on the machine and raises its MaximumKilobytes to 100032 where it is
    ''' lower. While doing so, it builds a per-log text summary in testErrMsg. There is no Try here,
    ''' so a registry or permission failure on any log propagates to the caller and the remaining
    ''' logs are skipped.
    ''' </summary>
    Friend Sub oldSetEventLogProperties()
        Dim aLogNames As System.Diagnostics.EventLog() = System.Diagnostics.EventLog.GetEventLogs()
        Dim aLogName As System.Diagnostics.EventLog
        Dim testErrMsg As String = ""
        For Each aLogName In aLogNames
            Dim currentSet As Long = 0
            testErrMsg &= aLogName.LogDisplayName & ":"
            testErrMsg &= "  Log name = " & vbTab & vbTab & aLogName.Log
            testErrMsg &= "  Number of event log entries =" & aLogName.Entries.Count.ToString

            ' The log's file path is read from its service key under HKLM. When the key is
            ' missing, the path and size lines are omitted from the summary.
            Dim logKey As RegistryKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\EventLog\" & aLogName.Log)
            If (Not logKey Is Nothing) Then
                Dim fileValue As Object = logKey.GetValue("File")
                If (Not fileValue Is Nothing) Then
                    testErrMsg &= "  Log file path = " & vbTab & fileValue.ToString
                    Dim logFile As System.IO.FileInfo = New System.IO.FileInfo(fileValue.ToString())
                    If (logFile.Exists) Then
                        ' The size is converted to kilobytes and bumped by one when there is a
                        ' remainder. Example: 1100 bytes rounds to 1 and the remainder 76 makes it
                        ' 2; 2048 bytes stays 2.
                        currentSet = CLng(logFile.Length / 1024)
                        If (logFile.Length Mod 1024 <> 0) Then currentSet += 1
                        testErrMsg &= "  Current size = " & vbTab & " " & currentSet.ToString & " kilobytes"
                    End If
                Else
                    testErrMsg &= "  Log file path = " & vbTab & " <not set>"
                End If
                logKey.Close()
            End If

            ' The old maximum is captured before raising it, so the summary reports the size as it
            ' was before this call.
            currentSet = aLogName.MaximumKilobytes
            If aLogName.MaximumKilobytes < 100032 Then
                aLogName.MaximumKilobytes = 100032
            End If

            testErrMsg &= "  Maximum size = " & vbTab & " " & currentSet.ToString & " kilobytes"
            testErrMsg &= "  Overflow setting = " & vbTab & aLogName.OverflowAction.ToString
            Select Case aLogName.OverflowAction
                Case System.Diagnostics.OverflowAction.OverwriteOlder
                    testErrMsg &= vbTab & " Entries are retained a minimum Of " & aLogName.MinimumRetentionDays & " days."
                Case System.Diagnostics.OverflowAction.DoNotOverwrite
                    testErrMsg &= vbTab & " Older entries are Not overwritten."
                Case System.Diagnostics.OverflowAction.OverwriteAsNeeded
                    testErrMsg &= vbTab & " If number Of entries equals max size limit, a New Event log entry overwrites the oldest entry."
            End Select
            testErrMsg &= vbCrLf
        Next

    End Sub


    ''' <summary>
    ''' Applies the same 100032 KB minimum to the Application and System logs only, each in its own
    ''' Try, so failing to set one does not skip the other. The overflow action is only checked,
    ''' never changed: when it differs from OverwriteAsNeeded, a message asks for a manual change.
    ''' </summary>
    Friend Sub SetEventLogProperties()
        Try
            Dim aLogName As New System.Diagnostics.EventLog("Application")
            If aLogName.MaximumKilobytes < 100032 Then
                aLogName.MaximumKilobytes = 100032
            End If
            If aLogName.OverflowAction <> System.Diagnostics.OverflowAction.OverwriteAsNeeded Then
                msgboxComm("Please change Application Eventlog OverflowAction to OverwriteAsNeeded!", True)
            End If
        Catch e As Exception
        End Try

        Try
            Dim aLogName As New System.Diagnostics.EventLog("System")
            If aLogName.MaximumKilobytes < 100032 Then
                aLogName.MaximumKilobytes = 100032
            End If
            If aLogName.OverflowAction <> System.Diagnostics.OverflowAction.OverwriteAsNeeded Then
                msgboxComm("Please change System Eventlog OverflowAction to OverwriteAsNeeded!", True)
            End If
        Catch e As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Builds a one-line memory report of running processes, largest first, prefixed with the time,
    ''' the process count and the totals. It returns "" when regVal is not positive and
    ''' logWorkingSet is 0, and also on any outer failure.
    ''' </summary>
    Friend Function getWorkingSetStr(ByVal regVal As Integer) As String
        Dim functionReturnValue As String = ""
        Dim s As String = ""

        Try
            Dim proc As Process
            Dim title As String = ""
            Dim processes() As Process = Process.GetProcesses()

            Dim li As Integer
            Dim sortList As New SortedDictionary(Of Long, String)
            Dim totalWorkingSet As Long = 0
            Dim totalPagedMemorySize As Long = 0
            Dim count As Long = 0
            Dim key As Long = 0
            Dim highCount As Boolean = False
            Dim c As Integer = 0
            Dim checkstring As String = ""

            ' Any positive regVal lists every process, not only those above the logWorkingSet
            ' threshold.
            If regVal > 0 Then highCount = True
            If highCount = True OrElse logWorkingSet <> 0 Then

                For Each proc In processes
                    Try
                        totalWorkingSet += proc.WorkingSet64
                        totalPagedMemorySize += proc.PagedMemorySize64

                        ' Only names longer than four characters are upper-cased. A name of four
                        ' characters or fewer is compared exactly as written, so it matches only
                        ' if already upper-case.
                        If proc.ProcessName.Length > 4 Then
                            checkstring = proc.ProcessName.Substring(0, 4).ToUpper
                        Else
                            checkstring = proc.ProcessName
                        End If
                        ' Processes in these prefix groups are always listed and are marked with a
                        ' leading "$". c counts how many marked entries are waiting to be emitted.
                        If checkstring = "SYST" OrElse _
                            checkstring = "TCAT" OrElse _
                            checkstring = "TCXM" OrElse _
                            checkstring = "TCEV" OrElse _
                            checkstring = "TCSY" Then
                            title = "$" & proc.ProcessName & _
                                " (" & formatByte(proc.WorkingSet64) & "/" & formatByte(proc.PagedMemorySize64) & _
                                "/" & proc.Threads.Count & "Th/" & proc.HandleCount & "Hd/" & checkstring & ")    "
                            ' The sort key is the larger of the working set and the paged memory
                            ' size, so the list is ordered by whichever figure is bigger.
                            If proc.WorkingSet64 > proc.PagedMemorySize64 Then
                                key = proc.WorkingSet64
                            Else
                                key = proc.PagedMemorySize64
                            End If
                            ' Equal keys are shifted up by one until free, so processes of the
                            ' same size are all kept. Example: two at 1000 become 1000 and 1001.
                            Do While sortList.ContainsKey(key)
                                key = key + 1
                            Loop
                            sortList.Add(key, title)
                            c = c + 1
                        Else
                            If checkstring = "PROJ" Then
                                title = ""
                                Try
                                    ' CPU time is cut to eight characters, for example
                                    ' "00:01:23.4560000" becomes "00:01:23". Reading it can throw
                                    ' for processes this account cannot open, which leaves the
                                    ' field empty.
                                    title = proc.TotalProcessorTime.ToString
                                    If title.Length > 8 Then
                                        title = title.Substring(0, 8)
                                    End If
                                Catch ex As Exception
                                    title = ""
                                End Try
                                If proc.Responding Then
                                    title = "$*" & proc.ProcessName & _
                                        " (" & formatByte(proc.WorkingSet64) & "/" & formatByte(proc.PagedMemorySize64) & _
                                        "/" & proc.Threads.Count & "Th/" & proc.HandleCount & "Hd/" & title & ")    "
                                Else
                                    title = "$*" & proc.ProcessName & " not responding" & _
                                        " (" & formatByte(proc.WorkingSet64) & "/" & formatByte(proc.PagedMemorySize64) & _
                                        "/" & proc.Threads.Count & "Th/" & proc.HandleCount & "Hd/" & title & ")    "
                                End If
                                If proc.WorkingSet64 > proc.PagedMemorySize64 Then
                                    key = proc.WorkingSet64
                                Else
                                    key = proc.PagedMemorySize64
                                End If
                                Do While sortList.ContainsKey(key)
                                    key = key + 1
                                Loop
                                sortList.Add(key, title)
                                c = c + 1
                            Else
                                ' Other processes are listed only above the threshold, or always
                                ' when highCount is set. They get no "$" mark and do not count in
                                ' c.
                                If proc.WorkingSet64 > logWorkingSet Or _
                                    proc.PagedMemorySize64 > logWorkingSet Or highCount Then
                                    title = proc.ProcessName & _
                                        " (" & formatByte(proc.WorkingSet64) & "/" & formatByte(proc.PagedMemorySize64) & _
                                       ")    "
                                    If proc.WorkingSet64 > proc.PagedMemorySize64 Then
                                        key = proc.WorkingSet64
                                    Else
                                        key = proc.PagedMemorySize64
                                    End If
                                    Do While sortList.ContainsKey(key)
                                        key = key + 1
                                    Loop
                                    sortList.Add(key, title)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        msgboxComm(ex, "Error list WorkingSet (1)!")
                    End Try
                Next

                s = ""
                count = 0
                If sortList.Count > 0 Then
                    li = sortList.Count
                    ' Walks the keys from largest to smallest. Marked entries are always appended,
                    ' with "$" removed. Unmarked entries are appended only while some marked entry
                    ' is still pending (c > 0) and fewer than seven unmarked entries have been
                    ' added. Example, in descending order: unmarked A, marked B, unmarked C with c
                    ' = 1 gives A and B, and C is dropped because c reaches 0.
                    Do While li
                        li = li - 1
                        If c <= 0 Or _
                            count > 6 Then
                            Try
                                title = sortList.Values.ElementAt(li)
                                If title.StartsWith("$") Then
                                    s = s & title.Substring(1)
                                    c = c - 1
                                End If
                            Catch ex As Exception
                                msgboxComm(ex, "Error list WorkingSet (2)!")
                            End Try
                        Else
                            Try
                                title = sortList.Values.ElementAt(li)
                                If title.StartsWith("$") Then
                                    s = s & title.Substring(1)
                                    c = c - 1
                                Else
                                    s = s & title
                                    count = count + 1
                                End If
                            Catch ex As Exception
                                msgboxComm(ex, "Error list WorkingSet (2)!")
                            End Try
                        End If

                    Loop
                End If


                If s <> "" Then
                    ' The totals cover every process the loop could read, not just the listed
                    ' ones, and processes.Count includes processes that threw.
                    functionReturnValue = "(" & Now.ToShortTimeString & "/" & processes.Count & "Processes/" & formatByte(totalWorkingSet) & _
                                    "/" & formatByte(totalPagedMemorySize) & ") " & s
                Else
                    functionReturnValue = "(" & Now.ToShortTimeString & "/" & processes.Count & " Processes/" & formatByte(totalWorkingSet) & _
                                    "/" & formatByte(totalPagedMemorySize) & ")    "
                End If
            End If
        Catch ex As Exception
        End Try

        Return functionReturnValue
    End Function

    ''' <summary>
    ''' True only when the current token is in the built-in Administrators role. Under UAC, an
    ''' administrator running without elevation usually gets False. Any failure also returns False.
    ''' </summary>
    Friend Function isAdmin() As Boolean
        Dim admin As Boolean = False

        Try
            Dim identity As System.Security.Principal.WindowsIdentity
            identity = System.Security.Principal.WindowsIdentity.GetCurrent()

            Dim pricipal As System.Security.Principal.WindowsPrincipal
            pricipal = New System.Security.Principal.WindowsPrincipal(identity)

            Dim test As Boolean
            test = pricipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
            If test Then
                admin = True
            End If

        Catch ex As Exception
        End Try

        Return admin

    End Function

    ''' <summary>
    ''' Relaunches the same executable through the runas verb, which shows the elevation prompt, and
    ''' passes "/Admin" as its only argument. If the start throws, for example because the prompt is
    ''' declined, this instance keeps running; otherwise it calls Application.Exit so that only the
    ''' new instance remains.
    ''' </summary>
    Friend Sub restartAdmin()
        Dim startInfo As New ProcessStartInfo()
        startInfo.UseShellExecute = True
        ' The new process inherits the current directory, so relative paths resolve the same way
        ' in the elevated instance.
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = Application.ExecutablePath
        startInfo.Arguments = "/Admin"
        startInfo.Verb = "runas"
        Try
            Process.Start(startInfo)
        Catch
            ' The user refused to allow privileges elevation.
            ' Do nothing and return directly ...
            Return
        End Try

        Application.Exit()
    End Sub

#End Region

End Module
