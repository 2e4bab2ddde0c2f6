' Shared helpers for the application: they load a DataSet from a Jet database file over OLE DB,
' turn stored integer color codes into Color values, read and write the "AppPath" and
' "ClientNetId" app settings in an executable's config file, and test whether paths and files
' exist under a time limit. They also rank the current Windows user, strip or test for special
' characters, capture a form's screen area and send it to print, and report exceptions to the
' event log and a message box with a filtered call-stack summary. Other helpers format byte
' counts, load, scale and cache images, and attach style icons to tool strip items. appPath is the
' base folder for the "Bilder" paths, and MainBackColor is getColor's default. Error reports flow
' from msgboxEx(Exception) to msgboxEx(String), which appends getDetail, which falls back to
' getStackTrace when its filtering leaves nothing.
Imports System.Configuration

Module modPublic


    ''' <summary>
    ''' Base folder for the "\Bilder" paths built in CaptureScreen and existImageInDynamicPicFolder,
    ''' and the value StartupPath returns when reading the config throws.
    ''' </summary>
    Friend appPath As String
    Friend systemPath As String
    Friend winPath As String
    Friend splash As ProjNetMain.frmSplash


    ''' <summary>
    ''' Default and fallback result of getColor for codes 0 and for failed conversions.
    ''' </summary>
    Friend MainBackColor As System.Drawing.Color = Color.FromArgb(255, 244, 244, 244)
    ''' <summary>
    ''' These are fixed opaque greys, so unlike the SystemColors properties named beside them they
    ''' do not follow the Windows color scheme.
    ''' </summary>
    Friend SystemColorsControl As System.Drawing.Color = Color.FromArgb(255, 237, 237, 237) 'SystemColors.Control
    Friend SystemColorsControlDark As System.Drawing.Color = Color.FromArgb(255, 211, 211, 211) 'SystemColors.ControlDark
    Friend SystemColorsControlDarkDark As System.Drawing.Color = Color.FromArgb(255, 188, 188, 188) 'SystemColors.ControlDarkDark 
    Friend SystemColorsControlLight As System.Drawing.Color = Color.FromArgb(255, 245, 245, 245) 'SystemColors.ControlLight 
    Friend SystemColorsControlLightLight As System.Drawing.Color = Color.FromArgb(255, 253, 253, 253) 'SystemColors.ControlLightLight 

    ''' <summary>
    ''' Values rise with privilege; getUserState returns one of them and getUserStatus turns it into
    ''' a label.
    ''' </summary>
    Friend Enum USER_PRIV
        GUEST = 0
        USER = 1
        POWERUSER = 2
        ADMIN = 3
    End Enum

    ''' <summary>
    ''' Replaces whatever dset held with a new DataSet named dsetName and fills a table of the same
    ''' name with the rows of sql. The result is 1 whether or not the fill succeeds; failures go to
    ''' cLog.msgBoxComm instead, and dset may then hold an empty or partly filled DataSet.
    ''' </summary>
    Friend Function fillDataSet(ByRef dset As DataSet, ByVal dsetName As String, ByVal file As String, ByVal sql As String) As Integer
        fillDataSet = 1
        Dim dwAdapter As OleDb.OleDbDataAdapter
        Dim dbConn As OleDb.OleDbConnection
        Dim strCon As String
        Try
            dset = New DataSet(dsetName)
            strCon = getConnString(file)
            dbConn = New OleDb.OleDbConnection(strCon)
            ' The adapter opens the closed connection itself for FillSchema and Fill and closes it
            ' again afterwards.
            dwAdapter = New OleDb.OleDbDataAdapter(sql, dbConn)
            ' Loaded rows are marked Unchanged, so a later Update finds nothing to write until
            ' rows are edited.
            dwAdapter.AcceptChangesDuringUpdate = True
            dwAdapter.AcceptChangesDuringFill = True
            ' Builds the table's columns and primary key from the source before any rows are
            ' loaded, so Fill works against that schema.
            dwAdapter.FillSchema(dset, SchemaType.Source, dsetName)
            dwAdapter.Fill(dset, dsetName)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Quotes the path inside the connection string, e.g. C:\db\a.mdb becomes Data
    ''' Source="C:\db\a.mdb";Provider="Microsoft.Jet.OLEDB.4.0", so paths with spaces or semicolons
    ''' stay one value.
    ''' </summary>
    Friend Function getConnString(ByVal path As String) As String
        getConnString = ""
        getConnString = "Data Source=""" & path & """;Provider=""Microsoft.Jet.OLEDB.4.0"""
    End Function

    ''' <summary>
    ''' Picks black or white text for a background. It weights the channels 0.299, 0.587 and 0.114
    ''' to get brightness and inverts it to a darkness from 0 to 1. Darkness below 0.5 gives black,
    ''' otherwise white. Alpha is ignored and the result is opaque.
    ''' </summary>
    Public Function ContrastForeColor(ByVal Col As Color) As Color
        Try
            Dim colVal As Short
            colVal = 0
            ' Worked example: (244,244,244) gives 1 - 244/255 ≈ 0.04, so black. Navy (0,0,128)
            ' gives 1 - 14.6/255 ≈ 0.94, so white.
            Dim greyValue As Double = 1 - (0.299 * Col.R + 0.587 * Col.G + 0.114 * Col.B) / 255
            If greyValue < 0.5 Then
                colVal = 0
            Else
                colVal = &HFF
            End If
            ContrastForeColor = Color.FromArgb(CInt(colVal), CInt(colVal), CInt(colVal))
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Decodes a stored color code. 0 keeps defColor, 1 to 167 are cast to KnownColor, and -1 means
    ''' Transparent. Every other value goes to ColorTranslator.FromWin32, which reads it as
    ''' 0x00BBGGRR, so 255 gives red. Codes from 1 to 167 never reach FromWin32: 100 becomes
    ''' KnownColor 100, not a dark red.
    ''' </summary>
    Public Function getBackColor(ByVal iColor As Integer, ByVal defColor As System.Drawing.Color) As System.Drawing.Color
        getBackColor = defColor
        Try
            If iColor = 0 Then
            ElseIf iColor >= 1 And iColor <= 167 Then  ' Colors
                Dim col As KnownColor = 0
                col = CType(iColor, KnownColor)
                getBackColor = Color.FromKnownColor(col)
            Else
                If iColor = -1 Then
                    getBackColor = Color.Transparent
                Else
                    getBackColor = ColorTranslator.FromWin32(iColor)
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Adds increase to each channel and caps each at 255, e.g. (200,100,230) with 50 gives
    ''' (250,150,255). The result is always opaque. increase must not push a channel below 0,
    ''' because only the upper bound is capped and FromArgb throws for negative channels.
    ''' </summary>
    Function GetLighterColor(basecolor As Color, Optional increase As Integer = 50) As Color
        Dim nR As Integer = Math.Min(basecolor.R + increase, 255)
        Dim nG As Integer = Math.Min(basecolor.G + increase, 255)
        Dim nB As Integer = Math.Min(basecolor.B + increase, 255)

        Return Color.FromArgb(nR, nG, nB)
    End Function

    ''' <summary>
    ''' Same decoding as getBackColor, but the default is MainBackColor, and any exception also
    ''' resets the result to MainBackColor.
    ''' </summary>
    Friend Function getColor(ByVal col As Integer) As System.Drawing.Color
        getColor = MainBackColor
        Try
            If col = 0 Then
            ElseIf col >= 1 And col <= 167 Then  ' Colors
                Dim locCol As KnownColor = 0
                locCol = CType(col, KnownColor)
                getColor = Color.FromKnownColor(locCol)
            Else
                If col = -1 Then
                    getColor = Color.Transparent
                Else
                    getColor = ColorTranslator.FromWin32(col)
                End If
            End If
        Catch ex As Exception
            getColor = MainBackColor
        End Try
    End Function

    Private newPropertyValue As String

    ''' <summary>
    ''' The getter reads AppPath through getStartupPath and sets externKonfig to whether a non-empty
    ''' value was found. It returns "" when no entry exists; appPath is returned only if the call
    ''' throws. Each read can also show a message box when the configured folder is not found within
    ''' 3 seconds.
    ''' </summary>
    Friend Property StartupPath() As String
        Get
            StartupPath = appPath
            Try
                StartupPath = getStartupPath()
                If StartupPath <> "" Then
                    externKonfig = True
                Else
                    externKonfig = False
                End If
            Catch ex As Exception
                StartupPath = appPath
            End Try
        End Get
        Set(ByVal value As String)
            ' Setting the property runs setStartupPath, which shows a file dialog; all errors are
            ' swallowed here.
            Try
                setStartupPath(value)
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Writes Pfad as the AppPath setting into a config file the user picks. The result is always
    ''' Pfad, whatever happens. A non-empty Pfad must be reachable within 3000 ms; otherwise a
    ''' system-modal box is shown and nothing is written. If the dialog is cancelled, nothing is
    ''' written.
    ''' </summary>
    Friend Function setStartupPath(ByVal Pfad As String) As String
        setStartupPath = Pfad
        Try
            If Pfad <> "" Then
                If Not PathExists(Pfad, 3000) Then
                    Try
                        MsgBox("StartupPath not found: " & Pfad, vbSystemModal)
                        Exit Function
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            modPublic.msgboxEx(ex)
        End Try

        Try
            Dim locAppPath As KeyValueConfigurationElement = Nothing
            ' Default choice is the running program's own config file, e.g.
            ' C:\App\Main.exe.config.
            Dim newConfigName As String = System.Windows.Forms.Application.ExecutablePath & ".config"
            Dim progSelect As FileDialog = New OpenFileDialog()
            Try
                progSelect.CheckFileExists = True
                progSelect.CheckPathExists = True
                progSelect.Filter = "*.config|*.config"
                progSelect.InitialDirectory = System.IO.Path.GetDirectoryName(newConfigName)
                progSelect.FileName = newConfigName
                Dim result As DialogResult = progSelect.ShowDialog()
                If result = DialogResult.OK Then
                    Try
                        ' OpenExeConfiguration expects the executable path and adds ".config"
                        ' itself, so the extension is cut off: C:\App\Main.exe.config becomes
                        ' C:\App\Main.exe.
                        newConfigName = System.IO.Path.GetDirectoryName(progSelect.FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(progSelect.FileName)
                        Dim nConfig As System.Configuration.Configuration
                        nConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(newConfigName)

                        ' Cases: non-empty Pfad adds the key if it is missing or updates it if
                        ' present; empty Pfad removes an existing key. With an empty Pfad and no
                        ' key nothing changes, but Save still runs.
                        locAppPath = nConfig.AppSettings.Settings.Item("AppPath")
                        If locAppPath Is Nothing Then
                            If Pfad <> "" Then
                                nConfig.AppSettings.Settings.Add("AppPath", Pfad)
                            End If
                        Else
                            If Pfad <> "" Then
                                locAppPath.Value = Pfad
                            Else
                                nConfig.AppSettings.Settings.Remove("AppPath")
                            End If
                        End If
                        nConfig.Save()
                    Catch ex As System.Exception
                        msgboxEx(ex)
                    End Try
                End If
            Catch ex As System.Exception
                msgboxEx(ex)
            End Try
        Catch ex As System.Exception
            msgboxEx(ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads AppPath from the running program's application-level config
    ''' (ConfigurationUserLevel.None, not a per-user file). A missing entry or any exception gives
    ''' "". A configured folder that is not found within 3000 ms is still returned; it only triggers
    ''' a warning box.
    ''' </summary>
    Friend Function getStartupPath() As String
        getStartupPath = ""
        Try
            Dim locAppPath As KeyValueConfigurationElement = Nothing
            Dim nConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)
            locAppPath = nConfig.AppSettings.Settings.Item("AppPath")
            If locAppPath Is Nothing Then
                Exit Function
            Else
                getStartupPath = locAppPath.Value
                If Not PathExists(getStartupPath, 3000) Then
                    Try
                        MsgBox("StartupPath not found: " & getStartupPath, vbSystemModal)
                    Catch ex As System.Exception
                    End Try
                End If
            End If

        Catch ex As System.Exception
            getStartupPath = ""
        End Try
    End Function
    ''' <summary>
    ''' Returns the ClientNetId app setting of the running program's config, or "" when the key is
    ''' missing or reading fails. Unlike getStartupPath it does not check the value.
    ''' </summary>
    Friend Function getConfigClientNetId() As String
        getConfigClientNetId = ""
        Try
            Dim locNetIDEntry As KeyValueConfigurationElement = Nothing
            Dim nConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)
            locNetIDEntry = nConfig.AppSettings.Settings.Item("ClientNetId")
            If locNetIDEntry Is Nothing Then
                Exit Function
            Else
                getConfigClientNetId = locNetIDEntry.Value
            End If

        Catch ex As System.Exception
            getConfigClientNetId = ""
        End Try
    End Function

    ''' <summary>
    ''' The lambda captures the local exists, and CheckPathFunction assigns it ByRef, so the worker
    ''' thread's answer lands in the variable returned below. The Join timeout in milliseconds (3000
    ''' in the startup-path checks) bounds the wait even if the directory check itself blocks.
    ''' IsBackground keeps a stuck check from holding the process open at exit.
    ''' </summary>
    Public Function PathExists(ByVal path As String, ByVal timeout As Int32) As Boolean
        ' This function checks whether a directory at the specified path exists or not.
        ' Returns True if the directory exists, false when path doesn't exist or some error like timeout occurred
        Dim exists As Boolean = False
        Try
            ' create a thread that checks the directory exists or not
            ' Have to run the thread in the background
            Dim th As System.Threading.Thread = New System.Threading.Thread( _
            Sub()
                CheckPathFunction(path, exists)
            End Sub)
            th.IsBackground = True
            th.Start()

            ' Wait for the thread to return the result
            Dim res As Boolean = th.Join(timeout) ' Join method returns true the thread terminates normally, otherwise false, usually for timeout

            If res Then
                ' Thread joined successfully. It is terminated because its job is finished!, So return the thread return value
            Else
                ' Can't wait any longer for the thread to give result. Abort it! Timed Out
                th.Abort()
            End If
        Catch ex As System.Exception
        End Try

        ' After a timeout this is whatever exists holds at that moment, which is False unless the
        ' worker set it just then.
        Return exists
    End Function 'PathExists

    ''' <summary>
    ''' exists is cleared first, so an exception inside the check leaves it False; the return value
    ''' always equals exists.
    ''' </summary>
    Public Function CheckPathFunction(ByVal file As String, ByRef exists As Boolean) As Boolean
        Try
            exists = False
            exists = IO.Directory.Exists(file)
        Catch ex As System.Exception
        End Try
        Return exists
    End Function

    ''' <summary>
    ''' Same timed background pattern as PathExists, but for a file through CheckFileFunction.
    ''' </summary>
    Public Function FileExists(ByVal file As String, ByVal timeout As Int32) As Boolean
        ' This function checks whether a file at the specified path exists or not.
        ' Returns True if the file exists, false when path doesn't exist or some error like timeout occurred
        Dim exists As Boolean = False
        Try
            ' create a thread that checks the file exists or not
            ' Have to run the thread in the background
            Dim th As System.Threading.Thread = New System.Threading.Thread( _
            Sub()
                CheckFileFunction(file, exists)
            End Sub)
            th.IsBackground = True
            th.Start()

            ' Wait for the thread to return the result
            Dim res As Boolean = th.Join(timeout) ' Join method returns true the thread terminates normally, otherwise false, usually for timeout

            If res Then
                ' Thread joined successfully. It is terminated because its job is finished!, So return the thread return value
            Else
                ' Can't wait any longer for the thread to give result. Abort it! Timed Out
                th.Abort()
            End If
        Catch ex As System.Exception
        End Try

        Return exists
    End Function 'FileExists 

    ''' <summary>
    ''' File counterpart of CheckPathFunction: exists is False unless File.Exists reports the file.
    ''' </summary>
    Public Function CheckFileFunction(ByVal file As String, ByRef exists As Boolean) As Boolean
        Try
            exists = False
            exists = IO.File.Exists(file)
        Catch ex As System.Exception
        End Try
        Return exists
    End Function

    Friend Function getUserStatus() As String
        getUserStatus = ""
        Try
            Dim currWi As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent)
            Dim status As String = ""
            Dim name As String = ""
            Dim domain As String = ""
            Dim userName As String = currWi.Identity.Name
            name = userName.Substring(userName.IndexOf("\") + 1)
            domain = userName.Substring(0, userName.IndexOf("\"))
            userName = Nothing
            ' getUserState only returns the four enum values, so the Case Else branch, which would
            ' leave the status empty, is not reached.
            Select Case getUserState()
                Case USER_PRIV.ADMIN
                    status = "Administrator"
                Case USER_PRIV.GUEST
                    status = "Gast"
                Case USER_PRIV.POWERUSER
                    status = "PowerUser"
                Case USER_PRIV.USER
                    status = "User"
                Case Else

            End Select
            status = name & " " & status & " " & domain
            getUserStatus = status
        Catch ex As System.Exception

        End Try
    End Function

    ''' <summary>
    ''' Roles are tested from highest to lowest, so a member of both Administrators and Users gets
    ''' ADMIN. No matching role, or an exception, leaves the GUEST default.
    ''' </summary>
    Friend Function getUserState() As USER_PRIV
        getUserState = USER_PRIV.GUEST
        Try
            Dim id As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent)

            If id.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator) Then
                getUserState = USER_PRIV.ADMIN
                Exit Function
            End If
            If id.IsInRole(System.Security.Principal.WindowsBuiltInRole.PowerUser) Then
                getUserState = USER_PRIV.POWERUSER
                Exit Function
            End If
            If id.IsInRole(System.Security.Principal.WindowsBuiltInRole.User) Then
                getUserState = USER_PRIV.USER
                Exit Function
            End If
            If id.IsInRole(System.Security.Principal.WindowsBuiltInRole.Guest) Then
                getUserState = USER_PRIV.GUEST
                Exit Function
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Removes dots, regex metacharacters, brackets, braces, quotes, slashes, %, &amp;, #, ~,
    ''' commas, colons, semicolons, CR, LF and spaces, e.g. "A-1 (x).y" becomes "A1xy". The matches
    ''' are collected from the original text, and each Replace deletes all copies of that character.
    ''' str is ByRef, so the caller's variable is changed too.
    ''' </summary>
    Friend Function removeWildcards(ByRef str As String) As String
        Try
            ' http://regexlib.com/RETester.aspx?regexp_id=318
            For Each item As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(str, "[\.\?\+\*\^\$\-_:,;~\#'\\\(\)\{\}/%&""\]\[\r\n ]")
                str = str.Replace(item.Value, "")
            Next
            removeWildcards = str
        Catch ex As Exception
            removeWildcards = str
        End Try
    End Function
    ''' <summary>
    ''' Same character set as removeWildcards minus the space, so "a.b c" becomes "ab c". The
    ''' caller's variable is changed as well.
    ''' </summary>
    Friend Function removeAccessWildcards(ByRef str As String) As String
        Try
            ' http://regexlib.com/RETester.aspx?regexp_id=318
            For Each item As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(str, "[\.\?\+\*\^\$\-_:,;~\#'\\\(\)\{\}/%&""\]\[\r\n]")
                str = str.Replace(item.Value, "")
            Next
            removeAccessWildcards = str
        Catch ex As Exception
            removeAccessWildcards = str
        End Try
    End Function

    Friend Function replaceWildcards(ByRef str As String) As String
        Try
            ' Escapes the XML special characters & < > " ', e.g. a<b becomes a&lt;b. str itself
            ' stays unchanged.
            replaceWildcards = Security.SecurityElement.Escape(str)
        Catch ex As System.Exception
            ' If escaping throws, the text comes back unescaped.
            replaceWildcards = str
        End Try
    End Function

    ''' <summary>
    ''' Returns True when str contains a character from the removeAccessWildcards set, so True means
    ''' invalid. Each match is reported separately with Source as a prefix, e.g. "a..b" reports "."
    ''' twice. An exception also returns True, so a failed check counts as invalid. str is not
    ''' modified.
    ''' </summary>
    Friend Function testAccessWildcards(ByRef str As String, ByVal Source As String) As Boolean
        testAccessWildcards = False
        Try
            ' http://regexlib.com/RETester.aspx?regexp_id=318
            For Each item As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(str, "[\.\?\+\*\^\$\-_:,;~\#'\\\(\)\{\}/%&""\]\[\r\n]")
                Try
                    cLog.msgBoxComm(Source & ": Invalid character (" & item.Value & ") found! ")
                Catch ex As Exception
                End Try
                testAccessWildcards = True
            Next
        Catch ex As Exception
            testAccessWildcards = True
        End Try
    End Function

    ''' <summary>
    ''' Copies the screen area under the form's bounds, so any window lying on top is captured too.
    ''' The image is saved as PNG under appPath\Bilder\ScreenCapture and handed to the shell's
    ''' "print" verb. Any error is swallowed without a message.
    ''' </summary>
    Friend Sub CaptureScreen(ByVal frmMain As Form, Optional ByVal overwrite As Boolean = True)
        Dim drawing As Bitmap = Nothing
        Dim memoryGraphics As Graphics = Nothing
        Dim dc2 As Graphics = Nothing
        Try
            Dim path As String = appPath & "\Bilder\ScreenCapture"
            Dim changeableFile As String

            memoryGraphics = frmMain.CreateGraphics()
            Dim s As Size = frmMain.Size
            ' The Bitmap takes its resolution from the form's Graphics; the pixels come from
            ' CopyFromScreen below.
            drawing = New Bitmap(s.Width, s.Height, memoryGraphics)

            dc2 = Graphics.FromImage(drawing)
            dc2.CopyFromScreen(frmMain.Location.X, frmMain.Location.Y, 0, 0, s)

            If Not System.IO.Directory.Exists(path) Then
                System.IO.Directory.CreateDirectory(path)
            End If
            ' With overwrite, each form keeps one file named after frmMain.Name. Without it, the
            ' name gets a timestamp down to the second, so two captures in the same second still
            ' replace each other.
            If overwrite Then
                changeableFile = path & "\" & frmMain.Name & ".Png"
                If System.IO.File.Exists(changeableFile) Then
                    System.IO.File.Delete(changeableFile)
                End If
            Else
                changeableFile = path & "\" & frmMain.Name & "-" & Format(Now, "yyyy#MM#dd-HH#mm#ss") & ".Png"
                If System.IO.File.Exists(changeableFile) Then
                    System.IO.File.Delete(changeableFile)
                End If
            End If

            drawing.Save(changeableFile, System.Drawing.Imaging.ImageFormat.Png)

            ' The shell starts the program registered to print PNG files, with its window hidden.
            Dim info As New ProcessStartInfo()
            info.Verb = "print"
            info.WindowStyle = ProcessWindowStyle.Hidden
            info.FileName = changeableFile
            info.UseShellExecute = True
            Process.Start(info)
        Catch ex As System.Exception

        Finally
            ' The Graphics from the bitmap is disposed before the bitmap, and the form's Graphics
            ' last.
            If dc2 IsNot Nothing Then dc2.Dispose()
            If drawing IsNot Nothing Then drawing.Dispose()
            If memoryGraphics IsNot Nothing Then memoryGraphics.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Formats "Exception: &lt;Source&gt;  &lt;Message&gt;" and passes it to the string overload.
    ''' If that fails, e.g. for a Nothing ex, no box is shown and Ok is returned.
    ''' </summary>
    Public Function msgboxEx(ByVal ex As Exception) As MsgBoxResult
        Dim str As String
        Dim result As MsgBoxResult
        str = "Exception: "
        result = MsgBoxResult.Ok
        Try
            str = str & ex.Source & "  " & ex.Message
            result = msgboxEx(str)
        Catch exx As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Logs the text plus the getDetail stack summary as an Error in the Windows Application log,
    ''' using the application title as source and creating that source if needed. The message box
    ''' then shows only the original text, with OK and Cancel buttons. If any event-log call throws,
    ''' the box is skipped and Ok is returned.
    ''' </summary>
    Public Function msgboxEx(ByVal ex As String) As MsgBoxResult
        Dim str As String = ""
        Dim result As MsgBoxResult = MsgBoxResult.Ok
        Try
            str = ex & " " & getDetail()
            ' Caps the logged text at 30000 characters plus "...".
            If str.Length > 30000 Then
                str = str.Substring(0, 30000) + "..."
            End If
            If Not System.Diagnostics.EventLog.SourceExists(My.Application.Info.Title) Then
                System.Diagnostics.EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If
            System.Diagnostics.EventLog.WriteEntry(My.Application.Info.Title, str, EventLogEntryType.Error, 0, CShort(0))
            str = ex
            result = MsgBox(str, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
        Catch ex1 As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Summarises the current call stack, one line per kept frame, starting at frame 1 so getDetail
    ''' itself is left out. flagGetStackDetail is raised on entry and lowered at the end.
    ''' </summary>
    Public Function getDetail() As String
        Dim stack As String = ""
        Dim flagStopFirst As Boolean = False
        getDetail = ""
        flagGetStackDetail = True
        Try
            Dim exStackTrace As StackTrace
            Dim i As Integer
            Try
                ' Frames are first requested with file and line information; if that throws, a
                ' trace without it is tried.
                exStackTrace = New StackTrace(True)
            Catch ex As Exception
                Try
                    exStackTrace = New StackTrace()
                Catch ex1 As Exception
                    getDetail = ex1.Message
                    Exit Function
                End Try
            End Try

            If exStackTrace.FrameCount > 1 Then
                For i = 1 To exStackTrace.FrameCount - 1
                    Dim stackFrame As System.Diagnostics.StackFrame = Nothing
                    Dim methodBase As System.Reflection.MethodBase = Nothing
                    Dim filePath As String = ""
                    Dim lineNumber As Integer = 1
                    Dim moduleName As String = ""
                    Dim methodName As String = ""
                    Dim strLineNumber As String = ""
                    Dim strFileName As String = ""
                    Dim skip As Boolean = False
                    Dim accept As Boolean = True
                    Try
                        stackFrame = exStackTrace.GetFrame(i)
                        If stackFrame IsNot Nothing Then
                            filePath = stackFrame.GetFileName()
                            lineNumber = stackFrame.GetFileLineNumber()
                            methodBase = stackFrame.GetMethod()
                            If methodBase IsNot Nothing Then
                                methodName = methodBase.Name
                                moduleName = methodBase.Module.Name
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' A line number of 0 means no source information. Such frames from modules
                    ' whose names contain "System.", "Microsoft." or "mscorlib.dll" are dropped.
                    If lineNumber = 0 Then
                        skip = False
                        skip = skip Or (moduleName.IndexOf("System.", StringComparison.OrdinalIgnoreCase) >= 0)
                        skip = skip Or (moduleName.IndexOf("Microsoft.", StringComparison.OrdinalIgnoreCase) >= 0)
                        skip = skip Or (moduleName.IndexOf("mscorlib.dll", StringComparison.OrdinalIgnoreCase) >= 0)
                        If skip Then
                            accept = False
                        End If
                    End If
                    If lineNumber > 0 Or accept Or flagStopFirst Then
                        skip = False
                        ' Frames whose method name contains FirstChanceHandler, msgbox or log in
                        ' any case are skipped. This also catches names such as ShowDialog,
                        ' because they contain "log".
                        If methodName <> "" Then
                            skip = skip Or (methodName.IndexOf("FirstChanceHandler", StringComparison.OrdinalIgnoreCase) >= 0)
                            skip = skip Or (methodName.IndexOf("msgbox", StringComparison.OrdinalIgnoreCase) >= 0)
                            skip = skip Or (methodName.IndexOf("log", StringComparison.OrdinalIgnoreCase) >= 0)
                        End If
                        If skip Then
                            ' A skipped frame clears everything gathered so far. Frames run
                            ' outward from getDetail, so only frames beyond the outermost matching
                            ' msgbox, log or handler frame remain.
                            stack = ""
                        Else
                            If lineNumber > 0 Then
                                strLineNumber = "   Line: " & lineNumber
                            End If
                            If filePath <> "" Then
                                ' Keeps only the file name, e.g. C:\src\frmMain.vb becomes
                                ' frmMain.vb.
                                Dim posStart As Integer = filePath.LastIndexOf("\")
                                If posStart > 0 Then
                                    filePath = filePath.Substring(posStart + 1)
                                End If
                                strFileName = "   File: " & filePath
                            End If
                            ' Constructors are shown as "New Class" plus the file name without its
                            ' extension, e.g. "New Class frmMain".
                            If methodName = ".ctor" Then  ' New Class
                                Dim posEnd As Integer = filePath.LastIndexOf(".")
                                If posEnd > 0 Then
                                    filePath = filePath.Substring(0, posEnd)
                                End If
                                methodName = "New Class " & filePath
                            End If
                            ' Each line reads like " Module: ProjNetMain.exe   Method:
                            ' Button1_Click   Line: 42   File: frmMain.vb".
                            stack = stack & " Module: " & moduleName & "   Method: " & methodName & strLineNumber & strFileName & vbNewLine
                        End If
                    End If
                Next
                ' If filtering leaves nothing, the full framework trace is used instead; with one
                ' frame or fewer the result stays "".
                If stack = "" Then
                    stack = getStackTrace()
                End If

            End If


        Catch ex As Exception
        End Try
        getDetail = stack
        flagGetStackDetail = False
    End Function

    ''' <summary>
    ''' Returns the framework's text for the current stack with file and line details; if that text
    ''' is empty, it retries without them. Errors give "".
    ''' </summary>
    Public Function getStackTrace() As String
        getStackTrace = ""
        Try
            Dim StackTraceString As String = ""
            Dim exStackTrace As System.Diagnostics.StackTrace = Nothing
            exStackTrace = New StackTrace(True)
            StackTraceString = exStackTrace.ToString()

            If StackTraceString = "" Then
                exStackTrace = New StackTrace(False)
                StackTraceString = exStackTrace.ToString()
            End If

            getStackTrace = StackTraceString

        Catch ex As Exception
            getStackTrace = ""
        End Try
    End Function

    ''' <summary>
    ''' Uses powers of 1024 and rounds to two decimals: 1536 gives "1.5 KB", and 5000000 gives
    ''' 5000000/1048576 ≈ 4.77, so "4.77 MB". Values below 1024, including negatives, are shown in
    ''' B. The number follows the current culture, so the decimal separator may be a comma.
    ''' </summary>
    Public Function formatByte(ByVal TheSize As Long) As String
        formatByte = TheSize.ToString
        Try

            Dim Temp As Double = 0
            Dim Measurement As String = "B"
            If TheSize < 1024 Then
                Temp = TheSize
            ElseIf TheSize >= 1024 AndAlso TheSize < 1048576 Then
                Temp = Math.Round(TheSize / 1024, 2)
                Measurement = "KB"
            ElseIf TheSize >= 1048576 AndAlso TheSize < 1073741824 Then
                Temp = Math.Round(TheSize / 1048576, 2)
                Measurement = "MB"
            ElseIf TheSize >= 1073741824 AndAlso TheSize < 1099511627776 Then
                Temp = Math.Round(TheSize / 1073741824, 2)
                Measurement = "GB"
            ElseIf TheSize >= 1099511627776 Then
                Temp = Math.Round(TheSize / 1099511627776, 2)
                Measurement = "TB"
            End If
            formatByte = Temp.ToString & " " & Measurement

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the picture of fName from cache. On first use it is loaded as a copy, so the file is
    ''' not held open; clearImageCache disposes the copies.
    ''' </summary>
    Friend Function getCachedImage(ByVal cache As Dictionary(Of String, Image), ByVal fName As String) As Image
        Dim img As Image = Nothing
        If Not cache.TryGetValue(fName, img) Then
            ' FileShare.ReadWrite lets the file be opened even while another process has it open
            ' for writing.
            Using fs As New System.IO.FileStream(fName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                Using src As Image = Image.FromStream(fs)
                    ' Image.FromStream needs its stream for the image's lifetime, so a detached
                    ' Bitmap copy is made before both Usings close.
                    img = New Bitmap(src)
                End Using
            End Using
            ' The key is fName exactly as passed, so two spellings of one path load two copies. A
            ' missing file throws to the caller and nothing is cached.
            cache(fName) = img
        End If
        Return img
    End Function
    ''' <summary>
    ''' Images handed out earlier by getCachedImage are disposed as well, so nothing may still
    ''' display them.
    ''' </summary>
    Friend Sub clearImageCache(ByVal cache As Dictionary(Of String, Image))
        For Each img As Image In cache.Values
            img.Dispose()
        Next
        cache.Clear()
    End Sub
    ''' <summary>
    ''' Takes the image off the button and disposes it.
    ''' </summary>
    Friend Sub releaseImage(ByVal btn As Button)
        ' The image is detached before disposal, so the button never holds a disposed image.
        Dim img As Image = btn.Image
        If img Is Nothing Then Return
        btn.Image = Nothing
        img.Dispose()
    End Sub

    ''' <summary>
    ''' With size 0 the file is used as is, unless minDim and a positive minImageSize ask for
    ''' exactly minImageSize square and either side differs. Any positive size always uses a square
    ''' copy. Copies are stretched without keeping the aspect ratio and saved beside the source,
    ''' e.g. icon.bmp at 32 becomes icon.bmp32x32.png. A copy that already exists is reused even if
    ''' the source changed. Image.FromFile keeps the loaded file locked while the image lives.
    ''' </summary>
    Friend Function getImage(ByVal fName As String, ByVal size As Integer, ByVal minDim As Boolean, ByVal minImageSize As Integer) As Image
        getImage = Nothing
        Dim locImage As System.Drawing.Image = Nothing
        Try
            If size = 0 Then
                locImage = Image.FromFile(fName, True)
                If minDim Then
                    If minImageSize > 0 Then
                        If locImage.Width <> minImageSize Or locImage.Height <> minImageSize Then
                            locImage.Dispose()
                            locImage = Nothing
                            Dim fnnewName As String = fName & minImageSize & "x" & minImageSize & ".png"
                            If System.IO.File.Exists(fnnewName) Then
                                locImage = Image.FromFile(fnnewName, True)
                            Else
                                Using srcImage As Image = Image.FromFile(fName, True)
                                    Using newImage As Bitmap = New Bitmap(srcImage, minImageSize, minImageSize)
                                        newImage.Save(fnnewName, System.Drawing.Imaging.ImageFormat.Png)
                                    End Using
                                End Using
                                locImage = Image.FromFile(fnnewName, True)
                            End If
                        End If
                    End If
                End If
            Else
                Dim fnnewName As String = fName & size & "x" & size & ".png"
                If System.IO.File.Exists(fnnewName) Then
                    locImage = Image.FromFile(fnnewName, True)
                Else
                    Using srcImage As Image = Image.FromFile(fName, True)
                        Using newImage As Bitmap = New Bitmap(srcImage, size, size)
                            newImage.Save(fnnewName, System.Drawing.Imaging.ImageFormat.Png)
                        End Using
                    End Using
                    locImage = Image.FromFile(fnnewName, True)
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a file that is not an image, a missing file or a non-positive
            ' size, makes the code retry fName as an icon at 32x32. Only if that fails too is an
            ' error reported and Nothing returned.
            Try
                locImage = New System.Drawing.Icon(fName, New Size(32, 32)).ToBitmap
            Catch exx As Exception
                cLog.msgBoxComm(exx, " Error load Image <" & fName & ">!", True)
                locImage = Nothing
            End Try
        End Try
        getImage = locImage
    End Function

    ''' <summary>
    ''' Stores a clsMenuTag with the icon ID and size in ctrl.Tag. The image is loaded from
    ''' getImageDef when the control has none, or when its image carries a Tag, which marks it as
    ''' set by this routine. An image without a Tag, e.g. one set in the designer, is kept. If
    ''' getImageDef returns Nothing, setting Image.Tag throws and ctrl.Tag stays unchanged.
    ''' </summary>
    Public Sub WriteStyleIconInfoToCtrlTag(ByRef ctrl As System.Windows.Forms.ToolStripStatusLabel, _
                                           ByVal baseImageID As projStyleIcons.StyleIcons.DefIconNames, Optional ByVal imageBaseSize As Integer = -1)
        Dim menuTag As New clsMenuTag
        Try
            menuTag.ImageBaseID = baseImageID
            menuTag.ImageIconSize = imageBaseSize
            If ctrl.Image Is Nothing Then
                ctrl.Image = modPublic.getImageDef(menuTag.ImageBaseID, menuTag.ImageIconSize)
                ctrl.Image.Tag = menuTag.ImageBaseID
            Else
                If Not ctrl.Image.Tag Is Nothing Then
                    ctrl.Image = modPublic.getImageDef(menuTag.ImageBaseID, menuTag.ImageIconSize)
                    ctrl.Image.Tag = menuTag.ImageBaseID
                End If
            End If
            ctrl.Tag = menuTag
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same steps for ToolStripLabel; a ToolStripStatusLabel argument goes to the more specific
    ''' overload above.
    ''' </summary>
    Public Sub WriteStyleIconInfoToCtrlTag(ByRef ctrl As System.Windows.Forms.ToolStripLabel, _
                                           ByVal baseImageID As projStyleIcons.StyleIcons.DefIconNames, Optional ByVal imageBaseSize As Integer = -1)
        Dim menuTag As New clsMenuTag
        Try
            menuTag.ImageBaseID = baseImageID
            menuTag.ImageIconSize = imageBaseSize
            If ctrl.Image Is Nothing Then
                ctrl.Image = modPublic.getImageDef(menuTag.ImageBaseID, menuTag.ImageIconSize)
                ctrl.Image.Tag = menuTag.ImageBaseID
            Else
                If Not ctrl.Image.Tag Is Nothing Then
                    ctrl.Image = modPublic.getImageDef(menuTag.ImageBaseID, menuTag.ImageIconSize)
                    ctrl.Image.Tag = menuTag.ImageBaseID
                End If
            End If
            ctrl.Tag = menuTag
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same steps for menu items.
    ''' </summary>
    Public Sub WriteStyleIconInfoToCtrlTag(ByRef ctrl As System.Windows.Forms.ToolStripMenuItem, _
                                           ByVal baseImageID As projStyleIcons.StyleIcons.DefIconNames, Optional ByVal imageBaseSize As Integer = -1)
        Dim menuTag As New clsMenuTag
        Try
            menuTag.ImageBaseID = baseImageID
            menuTag.ImageIconSize = imageBaseSize
            If ctrl.Image Is Nothing Then
                ctrl.Image = modPublic.getImageDef(menuTag.ImageBaseID, menuTag.ImageIconSize)
                ctrl.Image.Tag = menuTag.ImageBaseID
            Else
                If Not ctrl.Image.Tag Is Nothing Then
                    ctrl.Image = modPublic.getImageDef(menuTag.ImageBaseID, menuTag.ImageIconSize)
                    ctrl.Image.Tag = menuTag.ImageBaseID
                End If
            End If
            ctrl.Tag = menuTag
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks cBuild.StyleIcons for the image matching the current fktButtonStyle, key and size; any
    ''' exception gives Nothing.
    ''' </summary>
    Friend Function getImageDef(ByVal key As projStyleIcons.StyleIcons.DefIconNames, Optional ByVal iconSize As Integer = 0) As Image
        getImageDef = Nothing
        Try
            getImageDef = cBuild.StyleIcons.GetImageFromStyleImageList(fktButtonStyle, key, iconSize)

        Catch ex As Exception
        End Try


    End Function
    ''' <summary>
    ''' key is first mapped through cDefPicture.pictureName, with reference defaulting to key; a
    ''' non-empty mapping replaces it. Styles 0 to 2 search imgMnuFkt01 and then imgMnuFkt02, and
    ''' the first hit wins. Other styles look up key plus ".png" in imgMnu3. A miss records
    ''' "Missing" for the possibly remapped key and returns Nothing.
    ''' </summary>
    Friend Function getImageDef(ByVal key As String, Optional ByVal reference As String = "") As Image
        getImageDef = Nothing
        Try
            If reference = "" Then
                reference = key
            End If

            Dim newKey As String = cDefPicture.pictureName(key, reference)
            If newKey <> "" Then
                key = newKey
            End If
            Select Case fktButtonStyle
                Case 0, 1, 2

                    If fRefresh.imgMnuFkt01.Images.ContainsKey(key) Then
                        getImageDef = fRefresh.imgMnuFkt01.Images.Item(key)
                        Exit Function
                    End If
                    If fRefresh.imgMnuFkt02.Images.ContainsKey(key) Then
                        getImageDef = fRefresh.imgMnuFkt02.Images.Item(key)
                        Exit Function
                    End If
                    cDefPicture.pictureName(key, reference) = "Missing"
                Case Else
                    If fRefresh.imgMnu3.Images.ContainsKey(key & ".png") Then
                        getImageDef = fRefresh.imgMnu3.Images.Item(key & ".png")
                    Else
                        getImageDef = Nothing
                        cDefPicture.pictureName(key, reference) = "Missing"
                    End If
            End Select
        Catch ex As Exception
            getImageDef = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Returns the path relative to appPath\Bilder, "Dynamic\&lt;imageName&gt;.bmp". If the file is
    ''' absent, Image is saved there first. The result is "" when the file still does not exist or
    ''' saving throws, e.g. because the Dynamic folder is missing, since it is not created here.
    ''' Save(String) takes the format from the image, not from the .bmp extension.
    ''' </summary>
    Friend Function existImageInDynamicPicFolder(ByVal imageName As String, ByVal Image As Image) As String
        existImageInDynamicPicFolder = "Dynamic\" & imageName & ".bmp"

        Try
            Dim dynNewPicture = appPath & "\Bilder\" & existImageInDynamicPicFolder

            If System.IO.File.Exists(dynNewPicture) = False Then
                If Not Image Is Nothing Then
                    Image.Save(dynNewPicture)
                End If

                If System.IO.File.Exists(dynNewPicture) = False Then
                    existImageInDynamicPicFolder = ""
                End If

            End If

        Catch ex As Exception
            existImageInDynamicPicFolder = ""
        End Try
    End Function

    ''' <summary>
    ''' Replaces each of \ / : ? * ^ " &lt; &gt; | with sChar: "a/b:c" gives "abc" by default, or
    ''' "a_b_c" with "_".
    ''' </summary>
    Friend Function CleanFilename(ByVal sFilename As String, Optional ByVal sChar As String = "") As String
        Return System.Text.RegularExpressions.Regex.Replace(sFilename, "[\\/:?*^""<>|]", sChar)
    End Function

    ''' <summary>
    ''' True when at least one process has that name, given without the ".exe" extension; a failed
    ''' query gives False.
    ''' </summary>
    Private Function CheckIfRunning(ByVal sProcessName As String) As Boolean
        CheckIfRunning = False
        Try
            Dim allProcess() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName(sProcessName)
            If allProcess.Length > 0 Then
                CheckIfRunning = True
            Else
                CheckIfRunning = False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' showBar False resets the value, stops the marquee and hides the bar. showBar with setBar
    ''' sets the style and maximum, resets to 0 and shows the bar. showBar alone advances a Blocks
    ''' bar by Step, so with max 100 and stepping 1 it takes 100 calls to fill, and PerformStep
    ''' stops at Maximum. Marquee bars are left alone in that case.
    ''' </summary>
    Public Sub ShowProgressBar(ByVal progressBar As System.Windows.Forms.ProgressBar, ByVal showBar As Boolean, _
                        Optional ByVal setBar As Boolean = False, Optional ByVal max As Integer = 100, _
                        Optional ByVal stepping As Integer = 1, Optional ByVal styleMarquee As Boolean = False)
        Try
            If showBar Then
                If setBar Then
                    If styleMarquee Then
                        progressBar.Style = ProgressBarStyle.Marquee
                        ' In marquee mode, stepping is reused as the animation speed in
                        ' milliseconds.
                        progressBar.MarqueeAnimationSpeed = stepping
                    Else
                        progressBar.Style = ProgressBarStyle.Blocks
                        progressBar.Step = stepping
                    End If
                    progressBar.Maximum = max
                    progressBar.Value = 0
                    progressBar.Visible = True
                    progressBar.Refresh()
                Else
                    If progressBar.Style = ProgressBarStyle.Blocks Then
                        progressBar.PerformStep()
                    End If
                End If
                ' Refresh repaints at once, so progress shows even while the calling loop keeps
                ' the UI thread busy.
                progressBar.Refresh()
            Else
                progressBar.Value = 0
                progressBar.MarqueeAnimationSpeed = 0
                progressBar.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
