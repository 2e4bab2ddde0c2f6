' Keeps a hidden tray form that makes sure the COM component projXMLLoader.dll is copied and
' registered in the system folder, then creates it by ProgID and drives it from a timer. Load
' resolves the folders, builds the resource and settings objects and runs register, then creates
' the loader and starts the timer only when the loader reports a positive refresh cycle. Each tick
' scans the XML files queued on the previous tick (or does one general scan), queues newly listed
' server files, shows the loader's pending errors and swaps the tray icon. Saving settings
' reconnects the loader, and closing releases every held object in turn.
Imports System.Security.Principal
Friend Class frmXMLLOader
    ''' <summary>
    ''' When True, register deletes the installed DLL and installs nothing, and a CreateObject
    ''' failure shows a message asking for an IDE restart; both failure messages end the process.
    ''' </summary>
    Private debug As Boolean = False
    ''' <summary>
    ''' Declared without a type, so every member is late-bound and a missing member only fails at
    ''' run time, inside the surrounding Try.
    ''' </summary>
    Private xmlLoader
    Private appPath As String = Application.StartupPath
    Private rootAppPath As String = Application.StartupPath
    Private sMsg As String
    ''' <summary>
    ''' Stays empty unless the loader reports a positive refresh cycle; while it is empty the tick
    ''' never lists server files.
    ''' </summary>
    Private serverPath As String = ""

    Private WithEvents cRes As clsResource
    Private WithEvents cSet As clsMySettings
    Private cnfPath As String

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Each step has its own Try so one failure does not skip the rest, but the order matters:
    ''' cnfPath must be set before cSet is built, and register runs before CreateObject so the
    ''' registered DLL is the current one.
    ''' </summary>
    Private Sub frmDllManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim s As String = ""
            If System.IO.Directory.Exists(appPath & "\System") Then
                rootAppPath = appPath
            End If
            ' The parent folder's System subfolder wins over the first check, e.g. with a startup
            ' path of C:\App\bin and an existing C:\App\System, rootAppPath becomes C:\App\System.
            s = System.IO.Directory.GetParent(appPath).FullName
            If System.IO.Directory.Exists(s & "\System") Then
                rootAppPath = s & "\System"
            End If
        Catch ex As Exception
        End Try
        Try
            cnfPath = appPath & "\ServerXMLProd.xcnf"
        Catch ex As Exception
        End Try
        Try
            cRes = New clsResource(rootAppPath)
        Catch ex As Exception
        End Try
        Try
            cSet = New clsMySettings(appPath, cnfPath)
        Catch ex As Exception
        End Try
        Try
            ' startAdmin is passed as force, which makes register unregister, copy and re-register
            ' without asking.
            register(debug, startAdmin)
        Catch ex As Exception
        End Try
        Try
            If xmlLoader Is Nothing Then
                Try
                    ' The ProgID only resolves once the DLL is registered; if creation throws,
                    ' both branches show the error and End the process.
                    xmlLoader = CreateObject("projXMLLoader.clsXMLLoader")
                Catch ex As Exception
                    If debug Then
                        MsgBox("Debugging....Error loading DLL XML-Loader!" & vbNewLine &
                                        "***** Please restart your VBA IDE! *****" & vbNewLine &
                                        ex.ToString)
                        End
                    Else
                        MsgBox("Error loading DLL XML-Loader!" & vbNewLine &
                                       ex.ToString)
                        End
                    End If
                End Try
            End If

            ' Catches the case where CreateObject returned Nothing without throwing.
            If xmlLoader Is Nothing Then
                MsgBox("Error loading XML-Loader!")
                Exit Sub
            End If
            xmlLoader.initIt(appPath, "")
            mnuInfo.ToolTipText = xmlLoader.sVersion
            mnuInfo.AutoToolTip = True
            ' refreshZyklus is used directly as the timer interval in milliseconds; zero or less
            ' leaves the timer off and serverPath empty.
            If xmlLoader.refreshZyklus > 0 Then
                tmrRefresh.Interval = xmlLoader.refreshZyklus
                tmrRefresh.Enabled = True
                serverPath = xmlLoader.serverPathProd
            End If
        Catch ex As Exception
            MsgBox("Error initialise DLL XML-Loader!" & vbNewLine &
                   ex.ToString)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        ' Static locals keep their values across ticks; this flag makes a tick return early if
        ' another tick is dispatched while one is still being handled.
        Static tmr_is_running As Boolean = False
        Dim sFile As String
        '--- Spinner sMsg ---
        Dim sSpinner As String = ""
        Static spinneri As Integer = 0
        ' Holds full paths keyed by the path itself; files listed on one tick are scanned on the
        ' next.
        Static XMLFiles As Collection = New Collection

        ' Counts 1, 2, 3 give |, / and -, and count 4 gives \ and resets to 0, so the next tick
        ' starts at 1 again.
        spinneri = spinneri + 1
        Select Case spinneri
            Case 1
                sSpinner = "|"
            Case 2
                sSpinner = "/"
            Case 3
                sSpinner = "-"
            Case Else
                sSpinner = "\"
                spinneri = 0
        End Select
        ' The title is updated before the loader and re-entry checks, so it keeps turning even
        ' when the tick returns early.
        Me.Text = sSpinner & "  " & Application.ProductName

        Try
            If xmlLoader Is Nothing Then Exit Sub
        Catch ex As Exception
        End Try
        If tmr_is_running Then Exit Sub
        tmr_is_running = True

        Try
            ' Only the file name, without its folder, goes to doScan; with an empty queue a single
            ' doScan("") runs instead. The queue is cleared after the loop even if some scans
            ' threw.
            If XMLFiles.Count > 0 Then
                For Each sFile In XMLFiles

                    Try
                        xmlLoader.doScan(System.IO.Path.GetFileName(sFile))
                    Catch ex As Exception
                    End Try
                Next sFile
                Try
                    XMLFiles.Clear()
                Catch ex As Exception
                End Try
            Else
                xmlLoader.doScan("")
            End If
        Catch ex As Exception
        End Try

        Try
            If serverPath <> "" Then
                ' Listing happens after scanning, so files found now wait one interval; the
                ' Contains check avoids the duplicate-key error from Add.
                Dim files() As String = System.IO.Directory.GetFiles(serverPath, "*.xml")
                For Each sFile In files
                    If Not XMLFiles.Contains(sFile) Then
                        XMLFiles.Add(sFile, sFile)
                    End If
                Next sFile
            End If
        Catch ex As Exception
        End Try

        Try
            ' Reads Error repeatedly and shows each non-empty value; the loop ends only when the
            ' loader returns an empty string.
            Do While True
                Dim sOut As String

                sOut = xmlLoader.Error
                If sOut = "" Then
                    Exit Do
                End If
                msgboxComm(sOut, True)
            Loop
        Catch ex As Exception
        End Try

        Try
            ' Static, so the icon alternates between the two resources on each tick that passes
            ' the re-entry guard.
            Static blink As Boolean = False
            mnuInfo.Text = "   " & sSpinner
            blink = Not blink
            If blink Then
                NotifyIcon1.Icon = My.Resources.dxml1
            Else
                NotifyIcon1.Icon = My.Resources.dxml2
            End If
        Catch ex As Exception
        End Try
        ' Every block above catches its own exceptions, so the guard is always released on ticks
        ' that set it.
        tmr_is_running = False
    End Sub

    ''' <summary>
    ''' Each release is guarded separately so a failing close does not stop the ones after it.
    ''' </summary>
    Private Sub frmDllManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' Under Mono the components do not take the icon out of the tray, which kept the ended program running.
            NotifyIcon1.Visible = False
        Catch ex As Exception
        End Try
        Try
            ' If the loader was never created, this late-bound call throws and the assignment
            ' below is skipped.
            xmlLoader.CloseIt()
            xmlLoader = Nothing
        Catch ex As Exception
        End Try
        Try
            If Not cSet Is Nothing Then
                cSet.close()
                cSet = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If Not cRes Is Nothing Then
                cRes.close()
                cRes = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If Not cMsg Is Nothing Then
                cMsg.close()
                cMsg = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picks the system folder, preferring SysWOW64 when it exists, and compares the last write
    ''' time of the DLL shipped with the exe against the installed copy. It copies and registers
    ''' when the copy is missing, differs and the user agrees, or force is set.
    ''' </summary>
    Private Sub register(Optional ByVal debug As Boolean = False,
                         Optional ByVal force As Boolean = False)
        Dim sFolder As String = ""
        Dim sWindows As String = ""
        Dim sFilenameShort As String
        Dim sFilenameLong As String
        Dim sRegisterCommand As String
        Dim sFilenameStart As String
        Dim sFilenameSystem As String
        Dim dtFileStart, dtFileSystem As String

        Try
            sFolder = Environment.GetFolderPath(Environment.SpecialFolder.System)
            sWindows = "C:\WINDOWS"
            ' Example: C:\Windows\System32 loses its last 9 characters (\System32) to give
            ' C:\Windows, then C:\Windows\SysWOW64, which falls back to System32 if absent.
            If sFolder.ToUpper.EndsWith("\SYSTEM32") Then
                sFolder = sFolder.Substring(0, sFolder.Length - 9)
                sWindows = sFolder
                sFolder = sFolder & "\SysWOW64"
                If Not System.IO.Directory.Exists(sFolder) Then
                    sFolder = Environment.GetFolderPath(Environment.SpecialFolder.System)
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            sFilenameSystem = ""
            dtFileSystem = ""
            dtFileStart = ""
            sFilenameStart = ""
            sFilenameShort = "\projXMLLoader.dll"
            sFilenameLong = sFolder & sFilenameShort
            Try
                ' In debug mode the installed copy is removed and nothing is installed.
                If debug Then
                    If System.IO.File.Exists(sFilenameLong) Then
                        IO.File.Delete(sFilenameLong)
                    End If
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            sRegisterCommand = Application.StartupPath
            sRegisterCommand = sRegisterCommand & sFilenameShort
            ' Looks first for StartupPath\projXMLLoader.dll, then
            ' StartupPath\dll\projXMLLoader.dll; if neither exists, sFilenameStart stays empty and
            ' nothing is done.
            If System.IO.File.Exists(sRegisterCommand) Then
                sFilenameStart = sRegisterCommand
                dtFileStart = IO.File.GetLastWriteTime(sFilenameStart).ToString
            Else
                sRegisterCommand = Application.StartupPath
                sRegisterCommand = sRegisterCommand & "\dll" & sFilenameShort
                If System.IO.File.Exists(sRegisterCommand) Then
                    sFilenameStart = sRegisterCommand
                    dtFileStart = IO.File.GetLastWriteTime(sFilenameStart).ToString
                End If
            End If

            If sFilenameStart <> "" Then
                ' isAdmin ends this process when not elevated, so the copy and the regsvr32 call
                ' only run elevated; Shell waits for regsvr32 to finish.
                If Not System.IO.File.Exists(sFilenameLong) Then
                    MsgBox("Component missing ! " & sFilenameLong, MsgBoxStyle.SystemModal)
                    If Not isAdmin() Then Exit Sub
                    IO.File.Copy(sFilenameStart, sFilenameLong, True)
                    sRegisterCommand = sFolder & "\regsvr32.exe"
                    Shell(sRegisterCommand & " " & sFilenameLong, AppWinStyle.NormalFocus, True)
                Else
                    dtFileSystem = IO.File.GetLastWriteTime(sFilenameLong).ToString
                    ' The times are compared as formatted strings, so any difference counts,
                    ' whether the shipped file is newer or older; force skips the prompt.
                    If dtFileStart <> dtFileSystem Or force Then
                        If force Then
                            If Not isAdmin() Then Exit Sub
                            ' The old copy is unregistered before it is overwritten, and regsvr32
                            ' is taken from the same folder as the DLL.
                            sRegisterCommand = sFolder & "\regsvr32.exe /u"
                            Shell(sRegisterCommand & " " & sFilenameLong, AppWinStyle.NormalFocus, True)
                            IO.File.Copy(sFilenameStart, sFilenameLong, True)
                            sRegisterCommand = sFolder & "\regsvr32.exe"
                            Shell(sRegisterCommand & " " & sFilenameLong, AppWinStyle.NormalFocus, True)
                        Else
                            Dim ans As MsgBoxResult
                            ans = MsgBox("Component differs ! " & sFilenameLong & vbNewLine & "Will you install the current version?", MsgBoxStyle.SystemModal + MsgBoxStyle.OkCancel)
                            If ans = MsgBoxResult.Ok Then
                                If Not isAdmin() Then Exit Sub
                                sRegisterCommand = sFolder & "\regsvr32.exe /u"
                                Shell(sRegisterCommand & " " & sFilenameLong, AppWinStyle.NormalFocus, True)
                                IO.File.Copy(sFilenameStart, sFilenameLong, True)
                                sRegisterCommand = sFolder & "\regsvr32.exe"
                                Shell(sRegisterCommand & " " & sFilenameLong, AppWinStyle.NormalFocus, True)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            msgboxComm("Error register XML-Loader!" & vbNewLine & ex.ToString, True)
        End Try
    End Sub

    Private Sub frmDllManager_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Try
            ' Any attempt to show the form hides it again, so the app appears only as the tray
            ' icon.
            If Visible Then Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnde.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Try
            ' Only hides the tray menu; the program keeps running.
            mnuNotify.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tries Application.Restart and, if that throws, writes and starts update.bat, which
    ''' relaunches the exe after this process exits.
    ''' </summary>
    Private Sub restart()
        Try
            Application.Restart()
        Catch ex As Exception
            GoTo fallback
        End Try
        Exit Sub
fallback:
        Try
            Dim updateFilePath As String
            Dim str As String

            updateFilePath = Application.StartupPath & "\" & My.Application.Info.AssemblyName & ".exe"
            str = "ECHO ON" & vbNewLine
            str = str & "ECHO Wait while closing running application" & vbNewLine
            str = str & "ECHO OFF" & vbNewLine

            str = str & ":test" & vbNewLine
            ' The batch loops while tasklist still lists an image with this exe's name, then waits
            ' 4 seconds and starts the exe from the startup folder.
            str = str & "tasklist /FI " & Chr(34) & "IMAGENAME eq " & System.IO.Path.GetFileName(updateFilePath) & Chr(34) & " | find /I " & Chr(34) & System.IO.Path.GetFileName(updateFilePath) & Chr(34) & " > nul" & vbNewLine
            str = str & "IF %ERRORLEVEL% equ 0 goto test" & vbNewLine
            str = str & "echo Program " & updateFilePath & " closed!" & vbNewLine

            str = str & "TIMEOUT /T 4" & vbNewLine
            str = str & "cd  " & Chr(34) & Application.StartupPath & Chr(34) & vbNewLine
            str = str & Chr(34) & updateFilePath & Chr(34) & vbNewLine

            str = str & "PAUSE" & vbNewLine
            Dim path = Application.StartupPath & "\" & "update.bat"
            System.IO.File.WriteAllText(path, str)

            ' The batch is started before Close so that it is already waiting when this process
            ' exits.
            Process.Start(path)
            Me.Close()
        Catch
        End Try
    End Sub
    Private Sub mnuRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRestart.Click
        Try
            restart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        Try
            cSet.edit()
        Catch ex As Exception
            msgboxComm("Error edit: " & vbNewLine & ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only a positive refresh cycle changes the timer and serverPath; a zero cycle after saving
    ''' leaves a running timer and the old path in place.
    ''' </summary>
    Private Sub cSet_SettingsSaved() Handles cSet.SettingsSaved
        Try
            xmlLoader.reConnect()
            If xmlLoader.refreshZyklus > 0 Then
                tmrRefresh.Interval = xmlLoader.refreshZyklus
                tmrRefresh.Enabled = True
                serverPath = xmlLoader.serverPathProd
            End If
        Catch ex As Exception
            msgboxComm("Error reConnect: " & vbNewLine & ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the current Windows identity is in the Administrators role. Otherwise it
    ''' calls restartAdmin and then End, so a non-elevated caller never gets control back.
    ''' </summary>
    Friend Function isAdmin() As Boolean
        Dim isElevated As Boolean = False
        Dim identity As WindowsIdentity
        Dim principal As WindowsPrincipal
        Try
            identity = WindowsIdentity.GetCurrent()
            principal = New WindowsPrincipal(identity)
            isElevated = principal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception

        End Try
        Try
            If Not isElevated Then
                Me.restartAdmin()
                End
            End If
        Catch ex As Exception
        End Try
        Return isElevated
    End Function

    ''' <summary>
    ''' Relaunches the same exe with /Admin through shell execute with the runas verb, which asks
    ''' for elevation. If the start throws, it returns without exiting, and the caller's End still
    ''' ends the process.
    ''' </summary>
    Private Sub restartAdmin()
        Dim processStartInfo As ProcessStartInfo =
                New ProcessStartInfo()
        processStartInfo.UseShellExecute = True
        processStartInfo.WorkingDirectory =
               Environment.CurrentDirectory
        processStartInfo.FileName = Application.ExecutablePath
        processStartInfo.Arguments = "/Admin"
        processStartInfo.Verb = "runas"
        Try
            Process.Start(processStartInfo)
        Catch
            Exit Sub
        End Try
        Application.Exit()
    End Sub
End Class
