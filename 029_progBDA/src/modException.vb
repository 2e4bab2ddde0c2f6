' Reports errors globally: initException attaches handlers for unhandled AppDomain and UI-thread
' exceptions, and both pass the exception to msgboxEx. msgboxEx first tries to hand the text to a
' late-bound projNetMain.clsAppData through ConnBuilder.msgBoxComm. If that object can't be
' created or the call throws, it writes the text plus a filtered call-stack summary from getDetail
' to the Windows Application event log and shows a system-modal OK/Cancel box. getStackTrace
' supplies the raw trace when getDetail's filtering leaves nothing.
Imports System.Threading
Imports System.Reflection

Module modException
    ''' <summary>
    ''' Typed as Object so the calls on it are late-bound; it stays Nothing until CreateObject
    ''' succeeds, so creation is retried on every message until then.
    ''' </summary>
    Friend cAppData As Object = Nothing
    ''' <summary>
    ''' Builds "Exception: &lt;Source&gt;  &lt;ex.ToString()&gt;" (message and stack trace). The result stays Ok if building the
    ''' text fails.
    ''' </summary>
    Friend Function msgboxEx(ByVal ex As Exception) As MsgBoxResult
        Dim msgtx As String = "Exception: "
        msgboxEx = MsgBoxResult.Ok
        Try
            msgtx = msgtx & ex.Source & "  " & ex.ToString()
            msgboxEx = msgboxEx(msgtx)
        Catch ex1 As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns Ok when the message was handed to msgBoxComm or when anything fails, otherwise the
    ''' button pressed in the box.
    ''' </summary>
    Friend Function msgboxEx(ByVal ex As String) As MsgBoxResult
        Dim txt As String = ""
        msgboxEx = MsgBoxResult.Ok
        Try
            If cAppData Is Nothing Then cAppData = CreateObject("projNetMain.clsAppData")
            If cAppData IsNot Nothing Then
                cAppData.ConnBuilder.msgBoxComm(ex)
                Exit Function
            End If

        Catch ey As Exception
        Finally
        End Try
        Try
            txt = ex & " " & getDetail()
            ' The logged text is capped, e.g. a 35000-character text is cut to 30000 characters
            ' plus "...".
            If txt.Length > 30000 Then txt = txt.Substring(0, 30000) & "..."
            Try
                ' Creating an event source can fail without sufficient rights; then logging is
                ' skipped and the box is still shown.
                If Not EventLog.SourceExists(My.Application.Info.Title) Then EventLog.CreateEventSource(My.Application.Info.Title, "Application")
                EventLog.WriteEntry(My.Application.Info.Title, txt, EventLogEntryType.Error, 0, CType(0, Short))
            Catch ex2 As Exception
            End Try
            ' The box shows only the message, not the stack detail that went to the log.
            txt = ex
            msgboxEx = MsgBox(txt, vbOKCancel Or vbSystemModal)
        Catch ex1 As Exception
        Finally
        End Try
    End Function
    ''' <summary>
    ''' SetUnhandledExceptionMode is accepted only before the first window is created, hence the
    ''' OpenForms check and the call ahead of InitializeComponent in frmStart.
    ''' </summary>
    Friend Sub initException()

        'Hook up the Application's unhandled exception event handler.
        ' This is an AppDomain-specific event, and will receive all of the unhandled exceptions for all of the threads.
        Dim appDom As AppDomain = AppDomain.CurrentDomain
        Try
            AddHandler appDom.UnhandledException, AddressOf MYExceptionHandler

            'Hook up the Application's thread exception event handler. 
            ' This is for handled exceptions in Winforms applications, and is NOT AppDomain-specific.
            AddHandler Application.ThreadException, AddressOf MYThreadHandler
            Try
                If Application.OpenForms.Count = 0 Then Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub
    Friend Sub MYExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

        Try

            ' If ExceptionObject is not an Exception, CType throws and the empty Catch drops the
            ' report.
            Dim ex As Exception = CType(e.ExceptionObject, Exception)
            msgboxEx(ex)

        Catch exc As Exception

        Finally

        End Try

    End Sub
    Friend Sub MYThreadHandler(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)

        Try

            Dim ex As Exception = e.Exception
            msgboxEx(ex)


        Catch exc As Exception

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Walks the current stack from frame 1 upward, frame 0 being getDetail itself, and builds one
    ''' line per kept frame: " Module: M   Method: N   Line: n   File: f". Frames without line
    ''' information from System., Microsoft. or mscorlib modules are dropped. A frame whose method
    ''' name contains MYThreadHandler, FirstChanceHandler, msgbox or log clears the text, so only
    ''' callers beyond the last such frame remain: for getDetail, msgboxEx, msgboxEx,
    ''' MYThreadHandler, the output starts at MYThreadHandler's caller.
    ''' </summary>
    Friend Function getDetail() As String
        getDetail = ""
        Dim LOGALL As Boolean = False
        Dim Message As String = ""
        Try
            Dim oST As StackTrace
            Try
                ' True asks for file and line information; if that throws, a trace without it is
                ' tried, and if that also fails its message is returned.
                oST = New StackTrace(True)  '// create new StackTrace
            Catch exc As Exception
                Try
                    oST = New StackTrace()  '// create new StackTrace
                Catch ex1 As Exception
                    getDetail = ex1.Message
                    Exit Function
                Finally
                End Try
            Finally
            End Try
            Dim iLvl As Integer  '// levels to move up in stack to find class/method
            If oST.FrameCount > 1 Then
                For iLvl = 1 To oST.FrameCount - 1
                    Dim oSF As StackFrame = Nothing  '// current stack frame
                    Dim oMB As MethodBase = Nothing  '// current method base
                    Dim sFile As String = ""
                    Dim iLine As Integer = 1
                    Dim sModule As String = ""
                    Dim sMethod As String = ""
                    Dim sFull As String = ""
                    Dim sFilet As String = ""
                    Dim LogIt As Boolean = False
                    Dim LogIt2 As Boolean = True
                    Try
                        oSF = oST.GetFrame(iLvl)
                        If oSF IsNot Nothing Then
                            sFile = oSF.GetFileName
                            iLine = oSF.GetFileLineNumber()
                            oMB = oSF.GetMethod()
                            If oMB IsNot Nothing Then
                                sMethod = oMB.Name
                                sModule = oMB.Module.Name
                            End If
                        End If
                    Catch ex As Exception
                    Finally
                    End Try
                    ' A line number of 0 means the frame has no source information.
                    If iLine = 0 Then
                        LogIt = False
                        LogIt = LogIt Or (sModule.IndexOf("System.", StringComparison.OrdinalIgnoreCase) >= 0)
                        LogIt = LogIt Or (sModule.IndexOf("Microsoft.", StringComparison.OrdinalIgnoreCase) >= 0)
                        LogIt = LogIt Or (sModule.IndexOf("mscorlib.dll", StringComparison.OrdinalIgnoreCase) >= 0)
                        If LogIt Then
                            LogIt2 = False
                        End If
                    End If
                    If iLine > 0 Or LogIt2 Or LOGALL Then
                        LogIt = False
                        If sMethod <> "" Then
                            LogIt = LogIt Or (sMethod.IndexOf("MYThreadHandler", StringComparison.OrdinalIgnoreCase) >= 0)
                            LogIt = LogIt Or (sMethod.IndexOf("FirstChanceHandler", StringComparison.OrdinalIgnoreCase) >= 0)
                            LogIt = LogIt Or (sMethod.IndexOf("msgbox", StringComparison.OrdinalIgnoreCase) >= 0)
                            LogIt = LogIt Or (sMethod.IndexOf("log", StringComparison.OrdinalIgnoreCase) >= 0)
                        End If

                        If LogIt Then
                            Message = ""
                        Else
                            If iLine > 0 Then sFull = "   Line: " & iLine
                            If sFile <> "" Then
                                ' Keeps only the file name, e.g. "C:\src\frmStart.vb" becomes
                                ' "frmStart.vb".
                                Dim l As Integer = sFile.LastIndexOf("\")
                                If l > 0 Then sFile = sFile.Substring(l + 1)
                                sFilet = "   File: " & sFile
                            End If
                            ' Constructor frames are shown by file name without extension, e.g.
                            ' "New Class frmStart"; with no file name the text is just "New Class
                            ' ".
                            If sMethod = ".ctor" Then
                                Dim l As Integer = sFile.LastIndexOf(".")
                                If l > 0 Then sFile = sFile.Substring(0, l)
                                sMethod = "New Class " & sFile
                            End If
                            Message = Message & " Module: " & sModule & "   Method: " & sMethod & sFull & sFilet & vbCrLf
                        End If
                    End If

                Next
                ' When every frame was filtered out, the full trace text is used instead.
                If Message = "" Then Message = getStackTrace()
            End If

        Catch ex As Exception
        Finally
        End Try
        getDetail = Message
    End Function
    ''' <summary>
    ''' Returns the current stack as text, with file information if available, retrying without it
    ''' when the first text is empty; returns "" on any failure.
    ''' </summary>
    Friend Function getStackTrace() As String
        getStackTrace = ""
        Try
            Dim Message As String = ""
            Dim oST As StackTrace = Nothing
            oST = New StackTrace(True)  '// create new StackTrace
            Message = oST.ToString
            If Message = "" Then
                oST = New StackTrace(False)  '// create new StackTrace
                Message = oST.ToString
            End If
            getStackTrace = Message
        Catch ex As Exception
            getStackTrace = ""
        End Try
    End Function
End Module
