' Reports errors: unhandled exceptions from the application domain and from Windows Forms threads
' pass through two handlers into msgboxEx. msgboxEx turns the exception into text and either hands
' it to a late-bound application object, or writes it to the Windows event log and shows a message
' box. getDetail and getStackTrace build the call-trace text that is added to the log entry.
' initException must run before the first form opens, or the Windows Forms catch mode is not set.
' All calls share the cached cAppData object.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

Module modException
    ''' <summary>
    ''' Late-bound object created on first use by msgboxEx(String) and reused afterwards; it stays
    ''' Nothing while creation fails, so creation is retried on every call.
    ''' </summary>
    Friend cAppData As Object = Nothing


    ''' <summary>
    ''' Builds "Exception: &lt;Source&gt;  &lt;ex.ToString()&gt;" (message and stack trace) and passes it to the string overload. If
    ''' building it fails, for example because ex is Nothing, nothing is shown and Ok is returned.
    ''' </summary>
    Friend Function msgboxEx(ex As Exception) As MsgBoxResult
        Dim stError As String
        Dim ret As MsgBoxResult
        stError = "Exception: "
        ret = MsgBoxResult.Ok
        Try
            stError += ex.Source & "  " & ex.ToString()
            ret = msgboxEx(stError)
        Catch ex1 As Exception
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Returns Ok whenever the text goes to the external object or any step fails; otherwise
    ''' returns the button the user pressed in the OK/Cancel box.
    ''' </summary>
    Friend Function msgboxEx(ex As String) As MsgBoxResult
        Dim stError As String
        Dim ret As MsgBoxResult
        stError = ""
        ret = MsgBoxResult.Ok
        Try
            If cAppData Is Nothing Then
                ' CreateObject looks the class up by its registered ProgID, so this only succeeds
                ' where that class is registered on the machine.
                cAppData = CreateObject("projNetMain.clsAppData")
            End If
            If cAppData IsNot Nothing Then
                ' The external object takes over the whole report; in that case nothing is logged
                ' or shown here.
                cAppData.ConnBuilder.msgBoxComm(ex)
                Return ret
            End If
        Catch ex1 As Exception
        End Try

        Try
            ' Fallback path: the logged text is the message plus the filtered call trace from
            ' getDetail.
            stError = ex + " " + getDetail()
            ' Truncating to 30000 characters plus "..." keeps the entry below the event log's
            ' message size limit.
            If stError.Length > 30000 Then
                stError = stError.Substring(0, 30000) + "..."
            End If

            ' Creating an event source needs administrator rights. If this throws, only the log
            ' entry is skipped and the message box below is still shown.
            Try
                If Not EventLog.SourceExists(My.Application.Info.Title) Then
                    EventLog.CreateEventSource(My.Application.Info.Title, "Application")
                End If
                EventLog.WriteEntry(My.Application.Info.Title, _
                        stError, EventLogEntryType.Error, 0, 0)
            Catch ex2 As Exception
            End Try

            ' The box shows only the given text. The call trace goes to the event log alone.
            stError = ex
            ' SystemModal keeps the box above other windows until it is answered.
            ret = MsgBox(stError, MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)

        Catch ex1 As Exception
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Registers both handlers; call it once, since each call adds another handler and every
    ''' exception would then be reported once per registration.
    ''' </summary>
    Friend Sub initException()
        Dim xdomain As AppDomain = AppDomain.CurrentDomain
        Try

            AddHandler xdomain.UnhandledException, AddressOf MYExceptionHandler
            AddHandler Application.ThreadException, AddressOf MYThreadHandler
            Try
                ' SetUnhandledExceptionMode throws once any window exists, so it is only tried
                ' while no form is open; CatchException routes UI-thread exceptions to
                ' Application.ThreadException instead of the default dialog.
                If Application.OpenForms.Count = 0 Then
                    Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
    End Sub

    Friend Sub MYExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try

            ' ExceptionObject can be any object; if it is not an Exception the cast throws and
            ' nothing is reported.
            Dim ex As Exception = CType(e.ExceptionObject, Exception)
            msgboxEx(ex)


        Catch ex As Exception
        End Try
        Exit Sub

    End Sub

    Friend Sub MYThreadHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Try
            Dim ex As Exception = e.Exception
            msgboxEx(ex)


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks the current call stack and returns one line per relevant frame, skipping frame 0,
    ''' which is getDetail itself. Frames without line data from System, Microsoft or mscorlib
    ''' modules are left out. A method name containing MYThreadHandler, FirstChanceHandler, msgbox
    ''' or log (any case) discards everything gathered so far, so only frames outside the last
    ''' reporting helper remain. If nothing remains, the full text from getStackTrace is returned.
    ''' </summary>
    Friend Function getDetail() As String
        Dim fr As System.Diagnostics.StackFrame = Nothing
        Dim m As System.Reflection.MethodBase = Nothing
        Dim cnt, x, pos As Integer
        Dim stackTrace As System.Diagnostics.StackTrace
        Dim filename, modulename, methodname, sfid, sfile, detail As String
        Dim linenumber As Integer
        Dim systemStack As Boolean
        Dim uD As Boolean
        Dim kill As Boolean = False

        getDetail = ""
        detail = ""
        Try
            ' Capturing file and line data can fail; retry without it and, if that fails too,
            ' return the error message as the detail.
            Try
                stackTrace = New System.Diagnostics.StackTrace(True)
            Catch ex As Exception
                Try
                    stackTrace = New System.Diagnostics.StackTrace
                Catch ex2 As Exception
                    getDetail = ex2.Message
                    Exit Function
                End Try
            End Try

            cnt = stackTrace.FrameCount
            If cnt > 1 Then
                For x = 1 To stackTrace.FrameCount - 1
                    fr = Nothing
                    m = Nothing
                    filename = ""
                    linenumber = 1
                    modulename = ""
                    methodname = ""
                    sfid = ""
                    sfile = ""
                    Try
                        fr = stackTrace.GetFrame(x)
                        If fr IsNot Nothing Then
                            filename = If(fr.GetFileName, "")
                            linenumber = fr.GetFileLineNumber()
                            m = fr.GetMethod
                            If m IsNot Nothing Then
                                methodname = m.Name
                                modulename = m.Module.Name
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    'Line = 0 = System- Frame, alle anderen haben eine Line
                    ' im Falle eines OnError-Ereignisses kann in der Class der Exceptionfehler ausgelöst werden
                    ' und mehrere auszublendende Frames werden gefüllt
                    systemStack = False
                    uD = True
                    If linenumber = 0 Then
                        systemStack = False
                        systemStack = systemStack Or (modulename.IndexOf("System.", StringComparison.OrdinalIgnoreCase) >= 0)
                        systemStack = systemStack Or (modulename.IndexOf("Microsoft.", StringComparison.OrdinalIgnoreCase) >= 0)
                        systemStack = systemStack Or (modulename.IndexOf("mscorlib.dll", StringComparison.OrdinalIgnoreCase) >= 0)
                        If systemStack Then
                            uD = False
                        End If
                    End If
                    If linenumber > 0 Or uD Or kill Then
                        systemStack = False
                        If methodname <> "" Then
                            systemStack = systemStack Or (methodname.IndexOf("MYThreadHandler", StringComparison.OrdinalIgnoreCase) >= 0)
                            systemStack = systemStack Or (methodname.IndexOf("FirstChanceHandler", StringComparison.OrdinalIgnoreCase) >= 0)
                            systemStack = systemStack Or (methodname.IndexOf("msgbox", StringComparison.OrdinalIgnoreCase) >= 0)
                            systemStack = systemStack Or (methodname.IndexOf("log", StringComparison.OrdinalIgnoreCase) >= 0)
                        End If
                        If systemStack Then
                            ' Clears the accumulated text rather than skipping just this frame;
                            ' inner frames come first, so only callers of the reporting code
                            ' survive.
                            detail = ""
                        Else
                            If linenumber > 0 Then
                                sfid = "   Line: " & CStr(linenumber)
                            End If
                            If filename <> "" Then
                                pos = filename.LastIndexOf("\")
                                If pos > 0 Then
                                    filename = filename.Substring(pos + 1)
                                End If
                                sfile = "   File: " & filename
                            End If
                            If methodname = ".ctor" Then
                                pos = filename.LastIndexOf(".")
                                If pos > 0 Then
                                    filename = filename.Substring(0, pos)
                                End If
                                methodname = "New Class " + filename
                            End If
                            detail = detail & " Module: " & modulename + "   Method: " + methodname + sfid + sfile + vbCrLf
                        End If
                    End If
                Next
                ' Only reached when the stack has more than one frame; with a single frame an
                ' empty string is returned.
                If detail = "" Then
                    detail = getStackTrace()
                End If
            End If
        Catch ex As Exception
        End Try
        getDetail = detail
    End Function

    ''' <summary>
    ''' Returns the formatted stack trace, first with file and line details and, if that text is
    ''' empty, without them; returns "" on any error.
    ''' </summary>
    Friend Function getStackTrace() As String
        getStackTrace = ""
        Try
            Dim trace As String
            Dim stackTrace As System.Diagnostics.StackTrace = Nothing

            trace = ""
            stackTrace = New System.Diagnostics.StackTrace(True)
            trace = stackTrace.ToString
            If trace = "" Then
                stackTrace = New System.Diagnostics.StackTrace(False)
                trace = stackTrace.ToString
            End If
            getStackTrace = trace
        Catch ex As Exception
            getStackTrace = ""
        End Try
    End Function

End Module
