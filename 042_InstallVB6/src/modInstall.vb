' Installs and registers the application's legacy COM runtime files. install checks that
' appPath\DLL exists and calls regOCX with force. regOCX unpacks an optional PreInstallation.cab
' into appPath\dll\vb6, copies helper tools, type libraries, DLLs and OCX files into systemPath,
' registers them through doShell, and hands the XML data server to regTcXmlDataSvr. The path
' fields must be set before any call. TwinCATVersion and XMLVersion start at 2 until getSystemType
' overwrites them, and regTcXmlDataSvr, loadXMLObject and stopSystem branch on them. copy and
' doShell report every action through fInstall.inst, and isAdmin, restartAdmin and
' setRegistryAccess handle elevation and key permissions.
Imports System.IO
Imports System.Security.Principal
Public Module modInstall
    ''' <summary>
    ''' When True, copy skips File.Copy and doShell skips launching, but both still log "OK" lines,
    ''' so a run shows what would happen without changing the machine.
    ''' </summary>
    Friend simulation As Boolean = False
    Friend startAdmin As Boolean
    ''' <summary>
    ''' Folder where regtlib.exe is looked for, and copied to from appPath\dll\vb6, before type
    ''' libraries are registered.
    ''' </summary>
    Friend winpath As String = "C:\WINDOWS"
    Friend appPath As String
    Friend systemPath As String
    ''' <summary>
    ''' Target folder for the Server and Prog executables; when it is empty, regOCX skips both of
    ''' those steps.
    ''' </summary>
    Friend appPathExe As String
    ''' <summary>
    ''' A value of 0 makes regTcXmlDataSvr, loadXMLObject and stopSystem return at once; 2 and 3
    ''' select file names, folders and CLSIDs.
    ''' </summary>
    Dim TwinCATVersion As Integer = 2    'wird mit Getsystemtype überschrieben
    ''' <summary>
    ''' Compared against TwinCATVersion in regTcXmlDataSvr: above 3 triggers unregistering an
    ''' existing server, and equality makes the server copy date-checked and allows an early exit
    ''' once the object loads.
    ''' </summary>
    Dim XMLVersion As Integer = 2     'wird mit Getsystemtype überschrieben
    Friend vtw As Short = 0
    Friend vxm As Short = 0

    ''' <summary>
    ''' Receives each progress and error line; copy, doShell and regTcXmlDataSvr call its inst
    ''' method, so it must be assigned before they run.
    ''' </summary>
    Friend fInstall As frmInstall
    Friend hasError As Boolean
    ''' <summary>
    ''' Passed ByRef to stopSystem, which clears it after the first call, so the stop warning and
    ''' the 4-second wait happen once; regTcXmlDataSvr sets it back to True on entry.
    ''' </summary>
    Friend msgStopSys As Boolean = True
   
    ''' <summary>
    ''' Refuses to run when appPath\DLL is missing, because every later copy and registration reads
    ''' from below appPath.
    ''' </summary>
    Public Sub install()

        If Not Directory.Exists(appPath & "\DLL") Then
            MsgBox("Installationpath not found! " & appPath & "\DLL", MsgBoxStyle.SystemModal)
            Exit Sub
        End If

       
        ' With force True, the extract tool is provisioned, the runtime installer and the setup
        ' run without prompting, and existing files in systemPath are re-registered.
        regOCX(True)

    End Sub
    ''' <summary>
    ''' Runs a fixed sequence of independent stages: provision the extract tool, unpack the cab,
    ''' install the runtime, copy helper tools, handle the XML server, then copy and register .tlb,
    ''' .dll, .ocx and server .exe files and refresh the Prog executables. Each stage has its own
    ''' Try, so one failing stage does not stop the next. Most failures are swallowed or only
    ''' logged.
    ''' </summary>
    Friend Sub regOCX(Optional force As Boolean = False)
        ' Keeps the caller's flag, because later stages overwrite force with True; only the final
        ' setup step reads forceSetup, so it still prompts when called without force.
        Dim forceSetup As Boolean = force
        'extract
        Try
            ' The lookup order for extract.exe is systemPath, then appPath\dll\vb6, then appPath.
            ' The tool is copied into systemPath from the first place it is found, and only when
            ' forced.
            If force Then
                Dim fileEI As String, dirEI As String
                'EXTRACT TOOL
                fileEI = "\extract.exe"
                dirEI = systemPath
                If Not File.Exists(dirEI & fileEI) Then
                    dirEI = appPath & "\dll\vb6\" & fileEI
                    If File.Exists(dirEI) Then
                        Try
                            Call copy(dirEI, systemPath & fileEI, True)
                        Catch ex As Exception

                        End Try
                    Else
                        dirEI = appPath & fileEI
                        If File.Exists(dirEI) Then
                            Try
                                Call copy(dirEI, systemPath & fileEI, True)
                            Catch ex As Exception

                            End Try
                        Else

                        End If
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

        'PreInstallation.cab extract
        Try
            Dim batchfile As Boolean = True
            Dim res As MsgBoxResult
            Dim cabFile As String = appPath & "\PreInstallation.cab"
            ' The cab is optional. res is fixed to Ok, so an existing archive is always processed
            ' without asking.
            If File.Exists(cabFile) Then
                res = MsgBoxResult.Ok
                Dim dirPath As String = ""

                If res = MsgBoxResult.Ok Then
                    Try
                        ' Without recursion this only removes an empty leftover folder. A
                        ' non-empty one throws, the error is ignored, and extraction then
                        ' overwrites its files.
                        Directory.Delete(appPath & "\cab")
                    Catch ex As Exception
                    End Try

                    Try
                        dirPath = appPath & "\cab"
                        If Not Directory.Exists(dirPath) Then
                            Directory.CreateDirectory(dirPath)
                        End If
                        ' The extract command names the tool without a folder, so extract.exe must
                        ' be found on the process search path. doShell waits for it to finish
                        ' before the folder is read.
                        ExtractCABFile(cabFile, dirPath)
                    Catch ex As Exception
                    End Try

                    Try
                        dirPath = appPath & "\dll"
                        If Not Directory.Exists(dirPath) Then
                            Directory.CreateDirectory(dirPath)
                        End If
                        ' Creates dll and then dll\vb6, because the copy loops below write into
                        ' dll\vb6 and File.Copy does not create folders.
                        dirPath = dirPath & "\vb6"
                        If Not Directory.Exists(dirPath) Then
                            Directory.CreateDirectory(dirPath)
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        Dim Files() As String
                        Dim str As String
                        Dim str1 As String
                        str = appPath
                        str = str & "\cab"
                        ' Only .ocx and .dll files from the top of the cab folder are kept. Every
                        ' other extracted file is removed with the folder below.
                        Files = Directory.GetFiles(str, "*.ocx")
                        For Each str In Files
                            str1 = appPath
                            str1 = str1 & "\dll\vb6\" & Path.GetFileName(str)
                            'copy
                            copy(str, str1, True)
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        Dim Files() As String
                        Dim str As String
                        Dim str1 As String
                        str = appPath
                        str = str & "\cab"
                        Files = Directory.GetFiles(str, "*.dll")
                        For Each str In Files
                            str1 = appPath
                            str1 = str1 & "\dll\vb6\" & Path.GetFileName(str)
                            'copy
                            copy(str, str1, True)
                        Next
                    Catch ex As Exception
                    End Try

                    ' Any file left in the cab folder counts as a successful extraction. When
                    ' nothing was extracted, the archive is kept so a later run can retry it.
                    Dim extracted As Boolean = False
                    Try
                        extracted = Directory.GetFiles(appPath & "\cab").Length > 0
                    Catch ex As Exception
                    End Try

                    Try
                        ' Recursive delete. Unlike the earlier cleanup, a failure here is shown to
                        ' the user.
                        Directory.Delete(appPath & "\cab", True)
                    Catch exp As Exception
                        MsgBox(exp.ToString, MsgBoxStyle.SystemModal)
                    End Try

                    Try
                        If extracted Then File.Delete(appPath & "\PreInstallation.cab")
                    Catch exp As Exception
                        MsgBox(exp.ToString, MsgBoxStyle.SystemModal)
                    End Try
                End If
            End If
        Catch exp As Exception
            MsgBox("Error extract PreInstallation:" & vbNewLine & exp.ToString, MsgBoxStyle.SystemModal)
        End Try
        ' Nothing below can work without appPath\dll\vb6. The method returns quietly unless
        ' forced, in which case it names the missing path.
        Try
            Dim dirPath As String = appPath & "\dll\vb6"
            If Not Directory.Exists(dirPath) Then
                If force Then MsgBox("Registerpath not found :" & dirPath, MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        'Register vbrun60
        Try
            Dim dirE As String, fileE As String
            fileE = "\msvbvm60.dll"
            dirE = systemPath
            ' Runs the runtime installer when msvbvm60.dll is missing from systemPath or when
            ' forced. Without force and with the DLL present, the Else branch leaves regOCX, so
            ' every later stage, including the XML server and all registrations, is skipped.
            If Not File.Exists(dirE & fileE) Or force Then

                fileE = "\dll\vb6\vbrun60sp6.exe"
                dirE = appPath
                dirE = dirE & fileE
                If File.Exists(dirE) Then
                    Dim res As MsgBoxResult
                    ' Forced runs skip the OK/Cancel prompt. If the installer file is absent,
                    ' nothing runs and the method continues.
                    If force Then
                        res = MsgBoxResult.Ok
                    Else
                        res = MsgBox("Installation missing !  Run: " & dirE & "!", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
                    End If
                    If res = MsgBoxResult.Ok Then
                        Call doShell(dirE, "Install")
                    End If
                End If
            Else
                If force Then
                    MsgBox("No Installation Done", MsgBoxStyle.SystemModal)
                End If
                Exit Sub
            End If
        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.SystemModal)

        End Try
        'Register expsrv 
        Try
            ' expsrv.dll, gacutil.exe and regasm.exe follow the same rule: each is copied into
            ' systemPath only if missing there and never replaced. The regasm.exe placed here is
            ' the one the .dll stage calls.
            Dim dirE As String, fileE As String
            fileE = "\expsrv.dll"
            dirE = systemPath
            If Not File.Exists(dirE & fileE) Then
                dirE = appPath
                dirE = dirE & "\dll\vb6\" & fileE
                If File.Exists(dirE) Then
                    Try
                        Call copy(dirE, systemPath & fileE, True)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
        'Register gacutil 
        Try
            Dim dirE As String, fileE As String
            fileE = "\gacutil.exe"
            dirE = systemPath
            If Not File.Exists(dirE & fileE) Then
                dirE = appPath
                dirE = dirE & "\dll\vb6\" & fileE
                If File.Exists(dirE) Then
                    Try
                        Call copy(dirE, systemPath & fileE, True)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try

        'Register regasm
        Try
            Dim dirE As String, fileE As String
            fileE = "\regasm.exe"
            dirE = systemPath
            If Not File.Exists(dirE & fileE) Then
                dirE = appPath
                dirE = dirE & "\dll\vb6\" & fileE
                If File.Exists(dirE) Then
                    Try
                        Call copy(dirE, systemPath & fileE, True)

                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Errors from the XML server step are swallowed so type library and DLL registration
            ' still run.
            regTcXmlDataSvr(force)
        Catch ex As Exception

        End Try

        'Register vb6-*.Tlb

        Try
            ' Each .tlb in dll\vb6 goes to systemPath. When the copy there is missing, it is
            ' copied; when it exists and force is set, it is replaced only if the source is newer.
            ' The systemPath copy is then registered.
            Dim str As String
            str = appPath
            str = str & "\dll\vb6"
            Dim Files() As String = Directory.GetFiles(str, "*.tlb")
            Dim str1 As String
            For Each str1 In Files
                str = systemPath
                str = str & "\" & Path.GetFileName(str1)
                ' Without force, a type library already in systemPath is neither copied nor
                ' registered again.
                If Not File.Exists(str) Or force Then


                    Try
                        If Not File.Exists(str) Then
                            Call copy(str1, str, True)
                        Else
                            Dim dat1 As Date = File.GetLastWriteTime(str1)
                            Dim dat2 As Date = File.GetLastWriteTime(str)
                            ' DateDiff counts from the target's time to the source's, so only a
                            ' positive result means the source is newer. For example, a source
                            ' written a few minutes after the target on the same day gives 0 and
                            ' is not copied.
                            Dim dayDiff As Long = DateDiff("d", dat2, dat1)
                            If dayDiff > 0 Then
                                Call copy(str1, str, True)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' regtlib.exe is copied into winpath the first time it is needed, and
                        ' later iterations reuse it.
                        If Not File.Exists(winpath & "\regtlib.exe") Then
                            If File.Exists(appPath & "\dll\vb6\regtlib.exe") Then
                                Call copy(appPath & "\dll\vb6\regtlib.exe", winpath & "\regtlib.exe", True)
                            End If
                        End If
                        str1 = systemPath
                        ' Prefers regtlib.exe in winpath and falls back to regsvr32 /s from
                        ' systemPath. Registration uses the systemPath copy, not the file in
                        ' dll\vb6.
                        If File.Exists(winpath & "\regtlib.exe") Then
                            str1 = winpath & "\regtlib.exe  " & str
                        Else
                            str1 = str1 & "\regsvr32.exe  /s " & str
                        End If
                        If File.Exists(str) Then
                            Call doShell(str1, "Register")
                        End If
                    Catch exp As Exception
                        MsgBox(exp.ToString(), MsgBoxStyle.SystemModal)
                    End Try
                End If
            Next
        Catch exp As Exception
        End Try
        'Register All Net-DLL's (vb6\*.dll) am gleichen Ort , Framework 4
        Try
            Dim str As String
            str = appPath
            str = str & "\dll\vb6"
            ' The same copy rule applies to each .dll. Each one is then passed to both regsvr32
            ' and regasm, so whichever tool does not suit the file fails, and that result is
            ' logged by doShell.
            Dim Files() As String = Directory.GetFiles(str, "*.dll")
            Dim str1 As String
            For Each str1 In Files

                str = systemPath
                str = str & "\" & Path.GetFileName(str1)
                If Not File.Exists(str) Or force Then

                    Try
                        If Not File.Exists(str) Then
                            Call copy(str1, str, True)
                        Else
                            Dim dat1 As Date = File.GetLastWriteTime(str1)
                            Dim dat2 As Date = File.GetLastWriteTime(str)
                            Dim dayDiff As Long = DateDiff("d", dat2, dat1)
                            If dayDiff > 0 Then
                                Call copy(str1, str, True)
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' res is fixed to Ok, so both registration commands always run for a
                        ' copied or forced DLL.
                        Dim res As MsgBoxResult = MsgBoxResult.Ok
                        If res = MsgBoxResult.Ok Then
                            Try
                                str1 = systemPath
                                str1 = str1 & "\regsvr32.exe /s " & str
                                If File.Exists(str) Then
                                    Call doShell(str1, "Register")
                                End If
                            Catch exp As Exception
                                MsgBox(exp.ToString(), MsgBoxStyle.SystemModal)
                            End Try
                            Try
                                str1 = systemPath
                                ' Uses /codebase so the assembly is registered with its file
                                ' location in systemPath, and /silent to suppress regasm's
                                ' messages.
                                str1 = str1 & "\regasm.exe  " & str & " /codebase /silent"
                                If File.Exists(str) Then
                                    Call doShell(str1, "Register")
                                End If
                            Catch exp As Exception
                                MsgBox(exp.ToString(), MsgBoxStyle.SystemModal)
                            End Try
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next

        Catch exp As Exception
        End Try
        'Register All OCX's (vb6\*.ocx) am gleichen Ort
        Try
            Dim str As String
            str = appPath
            str = str & "\dll\vb6"
            ' OCX controls follow the same copy rule as the DLLs and are registered with regsvr32
            ' /s from systemPath.
            Dim Files() As String = Directory.GetFiles(str, "*.ocx")
            Dim str1 As String
            For Each str1 In Files
                str = systemPath
                str = str & "\" & Path.GetFileName(str1)
                If Not File.Exists(str) Or force Then

                    Try
                        If Not File.Exists(str) Then
                            Call copy(str1, str, True)
                        Else
                            Dim dat1 As Date = File.GetLastWriteTime(str1)
                            Dim dat2 As Date = File.GetLastWriteTime(str)
                            Dim dayDiff As Long = DateDiff("d", dat2, dat1)
                            If dayDiff > 0 Then
                                Call copy(str1, str, True)
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        str1 = systemPath
                        str1 = str1 & "\regsvr32.exe /s " & str
                        If File.Exists(str) Then
                            Call doShell(str1, "Register")
                        End If
                    Catch exp As Exception
                        MsgBox(exp.ToString(), MsgBoxStyle.SystemModal)
                    End Try

                End If
            Next

        Catch exp As Exception
        End Try

        'Register All vb6 - *.dll (3 and later )

        Try
            Dim doRegSys As Boolean = True
            ' From here on force is True regardless of the caller, so every .dll in dll\vb6 is
            ' copied when newer and registered with regsvr32 again.
            force = True
            Dim str As String
            str = appPath
            str = str & "\dll\vb6"

            Dim Files() As String = Directory.GetFiles(str, "*.dll")
            Dim str1 As String
            For Each str1 In Files
                str = systemPath
                str = str & "\" & Path.GetFileName(str1)
                If Not File.Exists(str) Or force Then
                    Try
                        If Not File.Exists(str) Then
                            Call copy(str1, str, True)
                        Else
                            Dim dat1 As Date = File.GetLastWriteTime(str1)
                            Dim dat2 As Date = File.GetLastWriteTime(str)
                            Dim dayDiff As Long = DateDiff("d", dat2, dat1)
                            If dayDiff > 0 Then
                                Call copy(str1, str, True)
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        str1 = systemPath
                        str1 = str1 & "\regsvr32.exe /s " & str
                        If File.Exists(str) Then
                            Call doShell(str1, "Register")
                        End If
                    Catch exp As Exception
                        MsgBox(exp.ToString(), MsgBoxStyle.SystemModal)
                    End Try
                End If
            Next
        Catch exp As Exception
        End Try

        'Register All vb6 - *.exe COM (3 and later )

        Try
            ' Executables from dll\vb6\Server go to appPathExe\Server and are run with /RegServer
            ' to register themselves. The Server folder must already exist, because a failed
            ' File.Copy is only logged by copy.
            If Not appPathExe = "" Then
                force = True
                Dim str As String
                str = appPath
                str = str & "\dll\vb6\Server"

                Dim Files() As String = Directory.GetFiles(str, "*.exe")
                Dim str1 As String
                For Each str1 In Files
                    str = appPathExe & "\Server"
                    str = str & "\" & Path.GetFileName(str1)
                    If Not File.Exists(str) Or force Then
                        Try
                            If Not File.Exists(str) Then
                                Call copy(str1, str, True)
                            Else
                                Dim dat1 As Date = File.GetLastWriteTime(str1)
                                Dim dat2 As Date = File.GetLastWriteTime(str)
                                Dim dayDiff As Long = DateDiff("d", dat2, dat1)
                                If dayDiff > 0 Then
                                    Call copy(str1, str, True)
                                End If
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            str1 = str & " /RegServer"
                            If File.Exists(str) Then
                                Call doShell(str1, "Register Server")
                            End If
                        Catch exp As Exception
                            MsgBox(exp.ToString(), MsgBoxStyle.SystemModal)
                        End Try
                    End If
                Next
            End If
        Catch exp As Exception
        End Try
        'COPY All vb6 - *.exe PROG and later)
        Try
            ' Prog executables only replace files that already exist in appPathExe, and only when
            ' at least a day newer by DateDiff. Missing ones are never added.
            If Not appPathExe = "" Then
                force = True
                Dim str As String
                str = appPath
                str = str & "\dll\vb6\Prog"

                Dim Files() As String = Directory.GetFiles(str, "*.exe")
                Dim str1 As String
                For Each str1 In Files
                    str = appPathExe
                    str = str & "\" & Path.GetFileName(str1)
                    If File.Exists(str) Then
                        Try
                            Dim dat1 As Date = File.GetLastWriteTime(str1)
                            Dim dat2 As Date = File.GetLastWriteTime(str)
                            Dim dayDiff As Long = DateDiff("d", dat2, dat1)
                            If dayDiff > 0 Then
                                Call copy(str1, str, True)
                            End If
                        Catch ex As Exception
                        End Try

                    End If
                Next
            End If
        Catch exp As Exception
        End Try

        'Setup
        'Register vb6-ocx-setup
        Try
            Dim dirE As String, fileE As String
            fileE = "\todg8.ocx"
            dirE = systemPath
            ' todg8.ocx in systemPath is the marker for the setup step. MinSetup1.exe runs when
            ' the marker is missing or the caller forced it, and otherwise the user is asked
            ' first.
            If Not File.Exists(dirE & fileE) Or forceSetup Then

                fileE = "\dll\vb6\MinSetup\MinSetup1.exe"
                dirE = appPath
                dirE = dirE & fileE
                If File.Exists(dirE) Then
                    Dim res As MsgBoxResult
                    If forceSetup Then
                        res = MsgBoxResult.Ok
                    Else
                        res = MsgBox("Installation missing !  Run: " & dirE & "!", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
                    End If
                    If res = MsgBoxResult.Ok Then
                        Call doShell(dirE, "Install")
                    End If
                End If
            End If
        Catch exp As Exception
            MsgBox(exp.Message, MsgBoxStyle.SystemModal)

        End Try
        Try
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds a command of the form extract.exe "cab" *.* /y /l "target". It quotes both paths,
    ''' extracts every file into targetDirectory and overwrites existing files. Errors are
    ''' swallowed, so callers detect failure by checking the folder.
    ''' </summary>
    Public Sub ExtractCABFile(ByVal cabFile As String, ByVal targetDirectory As String)
        Try
            Dim wrkstr As String = ""
            wrkstr = "extract.exe " & Chr(34) & cabFile & Chr(34) & " *.*  /y" & " /l " & Chr(34) & targetDirectory & Chr(34)

            ' doShell waits for the process to end, so the caller's later Directory.GetFiles sees
            ' the extracted files.
            doShell(wrkstr, "Extract")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Checks the current Windows identity for the built-in Administrators role. Any exception
    ''' leaves the result False.
    ''' </summary>
    Friend Function isAdmin() As Boolean
        isAdmin = False
        Try
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim principal As New WindowsPrincipal(identity)
            isAdmin = principal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception
        End Try
        Return isAdmin
    End Function
    ''' <summary>
    ''' Starts a second copy of this executable with the /Admin argument and the runas verb, which
    ''' asks Windows for elevation. The current process ends only if that start succeeds.
    ''' </summary>
    Friend Sub restartAdmin()
        'New Version
        Dim startInfo As New ProcessStartInfo()
        ' Verb is honoured only through the shell, so UseShellExecute must stay True.
        startInfo.UseShellExecute = True
        startInfo.WorkingDirectory = Environment.CurrentDirectory
        startInfo.FileName = Application.ExecutablePath
        startInfo.Arguments = "/Admin"
        startInfo.Verb = "runas" ' This is what actually runs the process as administrator

        Try
            Process.Start(startInfo)
        Catch
            ' The user refused to allow privileges elevation.
            ' Do nothing and return directly ...
            Return
        End Try
        ' Reached only after a successful start, so the elevated and unelevated copies do not both
        ' carry on.
        Application.[Exit]()
    End Sub
    ''' <summary>
    ''' Locates the XML server executable, refuses to act if copies exist in both known places, and
    ''' unregisters an unknown server version. It copies the bundled server over it, locates it
    ''' again, registers it with /RegTcServer2 and confirms the result by creating its COM object.
    ''' dirE carries the chosen server path between these steps.
    ''' </summary>
    Friend Sub regTcXmlDataSvr(force As Boolean)

        Dim twoV As Boolean = False
        Dim threeV As Boolean = False

        Dim dv3 As Boolean = False


        Dim dirE As String = "", fileE As String = ""
        Dim path2 As String = ""

        ' Makes sure the first stopSystem call in this run warns the user and waits.
        msgStopSys = True

        If TwinCATVersion = 0 Then
            Exit Sub
        End If

        Try

            'System Pfade ermitteln 

            If TwinCATVersion = 2 Or TwinCATVersion = 3 Then
                ' twoV means a server already sits in systemPath. For version 3, dirE is then
                ' switched to the fixed Win32 folder when a server exists there (threeV), and
                ' otherwise falls back to systemPath.
                dirE = systemPath
                dirE = dirE & "\TcXmlDatasrv.exe"
                If File.Exists(dirE) Then twoV = True
            End If


            If TwinCATVersion = 3 Then
                dirE = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32"
                dirE = dirE & "\TcXmlDatasrv.exe"
                If File.Exists(dirE) Then
                    threeV = True
                Else
                    dirE = systemPath
                    dirE = dirE & "\TcXmlDatasrv.exe"
                End If
            End If

            'dll Ort

            If TwinCATVersion = 2 Then
                ' Source file in dll\vb6: TcXmlDatasrv.exe for version 2, TcXmlDatasrv-v3.exe for
                ' version 3. dv3 only says the source for the detected version exists.
                path2 = appPath
                path2 = path2 & "\dll\vb6\TcXmlDatasrv.exe"
                If File.Exists(path2) Then dv3 = True
            End If

            If TwinCATVersion = 3 Then
                path2 = appPath
                path2 = path2 & "\dll\vb6\TcXmlDatasrv-v3.exe"
                If File.Exists(path2) Then dv3 = True
            End If

        Catch ex As Exception

        End Try

        Try
            ' A server in both places is ambiguous, so nothing is installed.
            If threeV And twoV Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

            ' XMLVersion above 3 means getSystemType found a CLSID other than the two known ones.
            ' The running system is stopped, and the found server is unregistered with
            ' /UnregServer and /UnregTcServer2 before it is overwritten.
            If XMLVersion > 3 Then
                If threeV Or twoV Then

                    Try
                        stopSystem(msgStopSys)
                    Catch ex As Exception

                    End Try
                    Try
                        fileE = dirE & " /UnregServer"
                        Call doShell(fileE, "UnRegister")
                    Catch ex As Exception

                    End Try


                    Try
                        fileE = dirE & " /UnregTcServer2 "
                        Call doShell(fileE, "UnRegister")
                    Catch ex As Exception

                    End Try

                End If

            End If
        Catch ex As Exception

        End Try

        Try
            If dv3 Then

                ' The bundled server is copied only when the C:\Twincat folder exists.
                If Not Directory.Exists("C:\Twincat") Then
                    MsgBox("Error install XMLDataSvr! No TwinCAT found! Please install TwinCAT first", MsgBoxStyle.SystemModal)
                    Exit Sub
                End If

                ' With different versions the server is always overwritten; with equal versions,
                ' allways=False replaces it only when the source is at least a day newer. Both
                ' calls stop the system before copying.
                If Not TwinCATVersion = XMLVersion Then
                    Call copy(path2, dirE, True, True)
                Else
                    Call copy(path2, dirE, True, True, False)
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            ' Detection is repeated because the copy may have just created the file in systemPath,
            ' which changes twoV and the dirE path to register.
            twoV = False
            threeV = False
            'System Pfade ermitteln 
            If TwinCATVersion = 2 Or TwinCATVersion = 3 Then
                dirE = systemPath
                dirE = dirE & "\TcXmlDatasrv.exe"
                If File.Exists(dirE) Then twoV = True
            End If

            If TwinCATVersion = 3 Then
                dirE = "C:\TwinCAT\Functions\TF6421-XML-Server\Win32"
                dirE = dirE & "\TcXmlDatasrv.exe"
                If File.Exists(dirE) Then
                    threeV = True
                Else
                    dirE = systemPath
                    dirE = dirE & "\TcXmlDatasrv.exe"
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If threeV And twoV Then
                MsgBox("Error: XMLDataSvr existiert mehrfach! XMLDataSvr wird nicht installiert!", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            ' No server file anywhere means there is nothing to register.
            If (Not threeV) And (Not twoV) Then Exit Sub
        Catch ex As Exception

        End Try

        Try
            'XML Data-SVR for XMLVer 3 and newer 
            If TwinCATVersion = XMLVersion Then
                Try

                    Try
                        stopSystem(msgStopSys)
                    Catch ex As Exception

                    End Try
                    Try
                        fileE = dirE & " /RegTcServer2 "
                        Call doShell(fileE, "Register")
                    Catch ex As Exception

                    End Try


                Catch ex As Exception

                End Try
                If loadXMLObject() Then
                    fInstall.inst("XMLDataSvr is registered!")
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            stopSystem(msgStopSys)
        Catch ex As Exception

        End Try
        Try
            fileE = dirE & " /RegTcServer2 "
            Call doShell(fileE, "Register")
        Catch ex As Exception

        End Try

        Try


            If loadXMLObject() Then
                fInstall.inst("XMLDataSvr is registered!")
            Else
                fInstall.inst("XMLDataSvr is not registered!")
                MsgBox("Error: XMLDataSvr for TwinCAT" & TwinCATVersion & " not correct registered!", MsgBoxStyle.SystemModal)

            End If
        Catch ex As Exception

        End Try

        'TwinCat XML DataServer fertig
    End Sub
    ''' <summary>
    ''' Creates the XML server's COM object from the CLSID for version 2 or 3 and sets IgnoreOrder
    ''' on it through late binding. Success means both worked. A failure is reported in a dialog
    ''' only when C:\Twincat exists, and it returns False.
    ''' </summary>
    Private Function loadXMLObject() As Boolean
        loadXMLObject = False
        Dim clsid As Guid = New Guid
        If TwinCATVersion = 0 Then
            Exit Function
        Else
            Try
                If TwinCATVersion = 2 Then clsid = New Guid("5854028A-3EA7-416B-A6DE-73415F774CFB")
                If TwinCATVersion = 3 Then clsid = New Guid("D5B23EF9-D745-440e-BC83-B3A97BFC0A08")
                Dim objType As Type = Type.GetTypeFromCLSID(clsid)
                Dim obj = Activator.CreateInstance(objType)
                ' Late-bound call: an object without IgnoreOrder throws here, and that counts as a
                ' failed load.
                obj.IgnoreOrder = True
                obj = Nothing
                loadXMLObject = True
            Catch exp As Exception
                Try
                    If Directory.Exists("C:\Twincat") Then
                        MsgBox("Error load XMLDataSvr by GUID: " & exp.ToString, MsgBoxStyle.SystemModal)
                    End If
                Catch ex As Exception
                End Try
            End Try
        End If
        Return loadXMLObject

    End Function
    ''' <summary>
    ''' Creates the COM object for CLSID 4460C5E0-394F-11d4-99D8-00E01890498A (the same value for
    ''' versions 2 and 3), optionally warns, calls StopSystem and, when warning, waits 4000 ms. msg
    ''' is cleared at the end even after an error. For example, the first call from regTcXmlDataSvr
    ''' shows the box and waits, and later calls in the same run do neither.
    ''' </summary>
    Friend Sub stopSystem(ByRef msg As Boolean)
        Dim clsid As Guid = New Guid
        If TwinCATVersion = 0 Then
            Exit Sub
        Else

            Try
                If TwinCATVersion = 2 Then clsid = New Guid("4460C5E0-394F-11d4-99D8-00E01890498A")
                If TwinCATVersion = 3 Then clsid = New Guid("4460C5E0-394F-11d4-99D8-00E01890498A")
                If Not clsid.ToString = "" Then

                    Dim objType As Type = Type.GetTypeFromCLSID(clsid)
                    Dim obj = Activator.CreateInstance(objType)
                    Try
                        If msg Then
                            MsgBox("To register TcXMLDataSvr the System will be stopped!", MsgBoxStyle.SystemModal)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' A failure of StopSystem itself is ignored, so registration continues
                        ' even if the system did not stop.
                        obj.StopSystem()
                    Catch ex As Exception

                    End Try
                    Try
                        If msg Then
                            System.Threading.Thread.Sleep(4000)
                        End If
                    Catch exp As Exception
                    End Try
                    Try
                        obj = Nothing
                    Catch exp As Exception
                    End Try
                End If

            Catch exp As Exception
                Try
                    ' The error is shown only on the warning pass and only when C:\Twincat exists.
                    If msg Then If Directory.Exists("C:\Twincat") Then MsgBox("Error stop System: " & exp.ToString, MsgBoxStyle.SystemModal)
                Catch ex As Exception
                End Try
            End Try
        End If
        Try
            msg = False
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Copies source to target when the target is missing, or when it exists and allways is True,
    ''' or when allways is False and the source is newer by DateDiff. A missing source does nothing.
    ''' stopSys stops the system first, and errors are logged rather than thrown, so callers' Catch
    ''' blocks around copy are seldom reached.
    ''' </summary>
    Private Sub copy(source As String, target As String, overwrite As Boolean, Optional stopSys As Boolean = False, Optional allways As Boolean = True)

        Try
            Dim myres As MsgBoxResult = MsgBoxResult.No
            If Not File.Exists(source) Then
                Exit Sub

            End If
            If Not File.Exists(target) Then
                myres = MsgBoxResult.Ok
            Else
                Dim dat1 As Date = File.GetLastWriteTime(source)
                Dim dat2 As Date = File.GetLastWriteTime(target)
                ' Example with allways False: a source written three days after the target gives 3
                ' and is copied, while the same day or older gives 0 or less and is skipped.
                Dim dayDiff As Long = DateDiff("d", dat2, dat1)
                If allways Then
                    myres = MsgBoxResult.Ok
                Else
                    If dayDiff > 0 Then
                        myres = MsgBoxResult.Ok
                    End If
                End If
            End If

            If myres = MsgBoxResult.Ok Then
                If stopSys Then
                    Try
                        stopSystem(msgStopSys)
                    Catch ex As Exception

                    End Try
                End If
                ' In simulation mode the "OK => Copy" line is still logged although nothing was
                ' copied.
                If Not simulation Then File.Copy(source, target, overwrite)
                fInstall.inst("OK => Copy: " & target)
            End If
        Catch exp As Exception
            Try
                fInstall.inst("Error => Copy: " & target & "    " & exp.ToString)
            Catch ex As Exception
            End Try
        End Try


    End Sub
    ''' <summary>
    ''' Runs a command line hidden and, because Wait is True, blocks until it exits. The returned
    ''' number is logged after the command, with a prefix for the values listed. Any other number is
    ''' logged with only the caller's label, and exceptions from Shell are logged with an "Error
    ''' =&gt;" prefix.
    ''' </summary>
    Private Sub doShell(bef As String, msg As String)
        Try
            If Not simulation Then
                Dim i As Integer = 0
                Err.Clear()
                i = Shell(bef, AppWinStyle.Hide, True)
                If i = 5 Then msg = "Error Invalid Style! => " & msg
                If i = 53 Then msg = "Error File not found! => " & msg
                If i = 91 Then msg = "Error File not found! => " & msg
                If i = 0 Then msg = "OK => " & msg
                fInstall.inst(msg & ": " & bef & "  " & i)
            Else
                fInstall.inst("OK => " & msg & ": " & bef)

            End If
        Catch exp As Exception
            Try
                msg = "Error => " & msg
                fInstall.inst(msg & ": " & bef & "    " & exp.ToString)
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Detects the installed versions. xmlDataSvr comes from the CLSID registered for the server's
    ''' ProgID: 2 or 3 for the two known CLSIDs (the same ones loadXMLObject uses), 4 for any other
    ''' value, 0 if none. twincat becomes 2 or 3 from registry keys and 0 when c:\twincat is
    ''' missing. Both are returned ByRef and copied into the module fields. The function's own
    ''' result stays False, so callers read the ByRef values.
    ''' </summary>
    Friend Function getSystemType(ByRef twincat As Short, ByRef xmlDataSvr As Short) As Boolean
        getSystemType = False

        twincat = 0
        xmlDataSvr = 0
        'Ermitteln TwinCAT-Version anhand der XMLDatasvr-Version! 
        Try
            ' The default "" covers a key without a default value, and GetValue returns Nothing
            ' when the key is missing; both leave xmlDataSvr at 0.
            Dim theVersion As String = My.Computer.Registry.GetValue("HKEY_CLASSES_ROOT\TcXmlDataSrv.TcXmlDataSrv\CLSID", "", "")
            If Not theVersion = Nothing Then
                theVersion = theVersion.Trim.ToUpper
                If Not theVersion = "" Then
                    ' theVersion is already trimmed and upper-cased, so the literals must be
                    ' upper-case, braces included.
                    If theVersion.ToUpper = "{5854028A-3EA7-416B-A6DE-73415F774CFB}" Then
                        xmlDataSvr = 2
                    Else
                        If theVersion.ToUpper = "{D5B23EF9-D745-440E-BC83-B3A97BFC0A08}" Then
                            xmlDataSvr = 3
                        Else
                            xmlDataSvr = 4
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Try
            ' The "-1" default only applies when the key exists, and a missing key gives Nothing,
            ' so any existing version key sets 2.
            Dim theVersion As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Beckhoff\TwinCAT\2.11.000", "", "-1")
            If Not theVersion = Nothing Then
                twincat = 2
            End If
        Catch ex As Exception

        End Try

        Try
            Dim theCat3Key As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Beckhoff\TwinCAT3Disabled", "", "-1")
            ' When the disabled marker key exists, the HKCU check is skipped and the version-2
            ' result stands.
            If Not theCat3Key = Nothing Then GoTo checkFolder
        Catch ex As Exception

        End Try
        Try
            Dim theVersion As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Beckhoff\TwinCAT3", "", "-1")
            If Not theVersion = Nothing Then
                ' Overrides a version-2 result found above, because the HKCU key is checked later.
                twincat = 3
                If theVersion = "-1" Then
                    'ActiveX XMLServer is not installed
                End If
            End If
        Catch ex As Exception

        End Try
checkFolder:
        Try
            ' A missing c:\twincat folder forces 0 whatever the registry said.
            If Not Directory.Exists("c:\twincat") Then twincat = 0
        Catch ex As Exception
        End Try
        TwinCATVersion = twincat
        XMLVersion = xmlDataSvr


        Return getSystemType
    End Function
    ''' <summary>
    ''' Makes sure the built-in Users group has full control and Everyone has read access on the
    ''' application's key under HKLM, adding each rule only when no matching one exists. Group names
    ''' are resolved from well-known SIDs, so they match the account names in the access list on any
    ''' OS language. All errors are swallowed and the result is always True.
    ''' </summary>
    Friend Function setRegistryAccess() As Boolean
        Dim Reg1 As Microsoft.Win32.RegistryKey

        Dim regKey As String = ""
        Dim userEsa As String = ""
        Dim user As String = ""
        setRegistryAccess = True
        Dim su As Boolean = False
        Dim esa As Boolean = False
        Try
            'Details: https://docs.microsoft.com/en-us/openspecs/windows_protocols/ms-dtyp/81d92bba-d22b-4a8c-908a-554ab29148ab
            Try
                Dim userC As New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing)
                Dim userCname As System.Security.Principal.NTAccount
                userCname = TryCast(userC.Translate(GetType(System.Security.Principal.NTAccount)), System.Security.Principal.NTAccount)
                user = userCname.ToString

            Catch exp As Exception
            End Try
            Try
                Dim userE As New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.WorldSid, Nothing)
                Dim userEname As System.Security.Principal.NTAccount
                userEname = TryCast(userE.Translate(GetType(System.Security.Principal.NTAccount)), System.Security.Principal.NTAccount)
                userEsa = userEname.ToString
            Catch exp As Exception

            End Try

            Try
                Reg1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                Dim R_Rules As System.Security.AccessControl.RegistrySecurity = Reg1.GetAccessControl()
                ' Includes explicit and inherited rules, translated to account names so they
                ' compare with user and userEsa.
                For Each Rule As System.Security.AccessControl.RegistryAccessRule In R_Rules.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount))
                    Dim Sid As String = Rule.IdentityReference.ToString
                    If Sid = user Then
                        Try
                            ' Equality test: a rule granting a different combination of rights
                            ' does not count, and the rule is added again below.
                            If Rule.RegistryRights = System.Security.AccessControl.RegistryRights.FullControl Then
                                su = True
                            End If
                        Catch exp As Exception

                        End Try
                    Else
                        If Sid = userEsa Then
                            Try
                                If Rule.RegistryRights = System.Security.AccessControl.RegistryRights.ReadKey Then
                                    esa = True
                                End If

                            Catch exp As Exception
                            End Try
                        Else
                            'Alte SID 
                        End If
                    End If
                Next
                Reg1.Close()
            Catch exp As Exception
            End Try
            Try
                Try
                    If Not su Then
                        Reg1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                        Dim rsw As System.Security.AccessControl.RegistrySecurity = Reg1.GetAccessControl()
                        ' Specify the operation to be performed
                        Dim ObjRegistryAccessRuleOne As System.Security.AccessControl.RegistryAccessRule = New System.Security.AccessControl.RegistryAccessRule(user,
                     System.Security.AccessControl.RegistryRights.FullControl,
                     System.Security.AccessControl.InheritanceFlags.ContainerInherit _
                    Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                    System.Security.AccessControl.PropagationFlags.None,
                     System.Security.AccessControl.AccessControlType.Allow)

                        ' Rules apply to the key and, through the inheritance flags, to its
                        ' subkeys and values. SetAccessRule replaces earlier allow rules for the
                        ' same identity instead of adding another.
                        rsw.SetAccessRule(ObjRegistryAccessRuleOne)

                        Reg1.SetAccessControl(rsw)
                        Reg1.Close()
                    End If
                Catch exp As Exception

                Finally
                    ' Close is also reached after a failure, so the key is released if OpenSubKey
                    ' succeeded. Closing an already closed key does nothing.
                    If Reg1 IsNot Nothing Then Reg1.Close()
                End Try
                Try
                    If Not esa Then
                        Reg1 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Beckhoff\TWinCat-Application", True)
                        Dim rsw As System.Security.AccessControl.RegistrySecurity = Reg1.GetAccessControl()
                        ' Specify the operation to be performed
                        Dim ObjRegistryAccessRuleOne As System.Security.AccessControl.RegistryAccessRule = New System.Security.AccessControl.RegistryAccessRule(userEsa,
                     System.Security.AccessControl.RegistryRights.ReadKey,
                     System.Security.AccessControl.InheritanceFlags.ContainerInherit _
                    Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                    System.Security.AccessControl.PropagationFlags.None,
                     System.Security.AccessControl.AccessControlType.Allow)

                        rsw.SetAccessRule(ObjRegistryAccessRuleOne)

                        Reg1.SetAccessControl(rsw)
                        Reg1.Close()
                    End If
                Catch exp As Exception
                Finally
                    If Reg1 IsNot Nothing Then Reg1.Close()
                End Try
            Catch exp As Exception
            End Try
        Catch exp As Exception
        End Try
    End Function

End Module
