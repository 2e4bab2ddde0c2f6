''' <summary>
''' Reports exceptions: initException hooks AppDomain.UnhandledException and
''' Application.ThreadException to handlers that pass the exception to msgboxEx. The string overload
''' of msgboxEx first tries a late-bound COM object held in cAppData and shows the text through its
''' ConnBuilder. Only when that object cannot be created or its call throws does it write an
''' event-log entry with the text plus the stack listing from getDetail and show a system-modal
''' message box. getDetail builds a filtered frame listing and falls back to the full text of
''' getStackTrace when nothing survives the filter.
''' </summary>
Module modException

    ''' <summary>
    ''' Created on first use by msgboxEx and then reused; it stays Nothing when creation fails, so
    ''' every later report tries the creation again.
    ''' </summary>
    Friend cAppData As Object = Nothing

    ''' <summary>
    ''' zeigt eine Exception an
    ''' </summary>
    ''' <param name="ex">Exception, die angezeigt werden soll</param>
    ''' <returns>Returncode</returns>
    Friend Function msgboxEx(ByVal ex As System.Exception) As MsgBoxResult

        Dim exmeld As String = "Exception: "
        Dim ret As MsgBoxResult = MsgBoxResult.Ok

        Try

            ' If ex itself is Nothing, reading Source throws, the Try swallows it and Ok is
            ' returned without any message being shown.
            exmeld = exmeld & ex.Source & "  " & ex.ToString()
            ret = msgboxEx(exmeld)

        Catch
        End Try

        Return ret
    End Function

    Friend Function msgboxEx(ByVal ex As String) As MsgBoxResult

        Dim exmeld As String = ""
        Dim ret As MsgBoxResult = MsgBoxResult.Ok


        Try
            If (cAppData Is Nothing) Then
                'erzeugen 
                cAppData = CreateObject("projNetMain.clsAppData")
            End If

            If Not cAppData Is Nothing Then
                'anzeige über ConnBuilder.msgBoxComm
                cAppData.ConnBuilder.msgBoxComm(ex)
                GoTo ifend
            End If


        Catch exobj As Exception

        End Try


        'anzeige über MsgBox
        Try
            ' getDetail runs inside this method, so its name filter drops the msgboxEx frames from
            ' the listing.
            exmeld = ex & " " & getDetail()
            'Wenn die Meldung zu lang wird gibt es eine Exception ArgumentoutofRange
            If exmeld.Length > 30000 Then exmeld = exmeld.Substring(0, 30000) & "..."

            'Logeinträge mit source erzeugen. wird hier über das Programm realisiert
            ' Creating a source needs administrative rights; if it fails, only the log entry is skipped.
            Try
                If (Not EventLog.SourceExists(My.Application.Info.Title)) Then
                    EventLog.CreateEventSource(My.Application.Info.Title, "Application")
                End If
                EventLog.WriteEntry(My.Application.Info.Title, exmeld, EventLogEntryType.Error, 0, CType(0, Int16))
            Catch
            End Try

            ' The box shows only the original text; the stack detail goes to the event log alone.
            exmeld = ex
            ' The user's Ok or Cancel choice is passed back to the caller; SystemModal keeps the
            ' box above other windows.
            ret = MsgBox(exmeld, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)

        Catch
        End Try
ifend:
        Return ret
    End Function


    ''' <summary>
    ''' erzeugen der globalen exceptionhandler
    ''' </summary>
    Friend Sub initException()
        Dim myDomain As AppDomain = AppDomain.CurrentDomain

        Try
            AddHandler myDomain.UnhandledException, AddressOf MYExceptionHandler

            'gibt probleme mit der doppeldeutigkeit, 
            AddHandler Application.ThreadException, AddressOf MYThreadHandler
            Try
                ' SetUnhandledExceptionMode is accepted only before the first window is created,
                ' so it runs only when no form is open yet; initException must therefore be called
                ' before any form is shown for UI-thread exceptions to reach ThreadException.
                If (Windows.Forms.Application.OpenForms.Count > 0) Then
                Else
                    ' Handles vorhandense Forms
                    Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' handler für normale exceptions
    ''' </summary>
    ''' <remarks>globaler exceptionhandler</remarks>
    Friend Sub MYExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

        Try
            ' If ExceptionObject is not an Exception, the CType throws and the Try drops the
            ' report silently.
            Dim exc As Exception = CType(e.ExceptionObject, Exception)
            msgboxEx(exc)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' handler für exceptions in Threads
    ''' </summary>
    ''' <remarks>globaler exceptionhandler für threads</remarks>
    Friend Sub MYThreadHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)

        Try
            Dim exc As Exception = e.Exception
            msgboxEx(exc)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gibt den Stacktrace als String zurück
    ''' </summary>
    ''' <returns>StacktraceString</returns>
    Friend Function getDetail() As String

        Dim ex As String = ""
        Dim withsystem As Boolean = False
        Dim ret As String = ""

        Try
            Dim sTrace As System.Diagnostics.StackTrace
            Dim sFrame As System.Diagnostics.StackFrame
            Dim method As System.Reflection.MethodBase
            Dim fileName As String
            Dim lineNumber As Integer
            Dim methodName As String
            Dim moduleName As String
            Dim isSystem As Boolean
            Dim fillStack As Boolean

            Try
                ' Passing True captures file names and line numbers where debug information
                ' exists; the plain constructor is the fallback.
                sTrace = New StackTrace(True)
            Catch ex1 As Exception
                Try
                    sTrace = New StackTrace()
                Catch ex2 As Exception
                    ret = ex2.Message
                    Return ret
                End Try
            End Try

            ' With one frame or fewer nothing is listed and getStackTrace is not consulted either,
            ' so the result is empty.
            If sTrace.FrameCount > 1 Then
                For i = 1 To sTrace.FrameCount - 1
                    'Index 0 wäre diese Funktion
                    sFrame = Nothing
                    method = Nothing
                    fileName = ""
                    ' Starting at 1 keeps a frame whose lookup throws from being treated as a
                    ' line-0 system frame; it is listed with empty module and method.
                    lineNumber = 1
                    moduleName = ""
                    methodName = ""
                    isSystem = False
                    fillStack = True

                    Try
                        sFrame = sTrace.GetFrame(i)

                        If Not sFrame Is Nothing Then
                            fileName = sFrame.GetFileName()
                            ' GetFileLineNumber gives 0 when no debug information is present.
                            lineNumber = sFrame.GetFileLineNumber()
                            method = sFrame.GetMethod()

                            If Not method Is Nothing Then
                                methodName = method.Name
                                moduleName = method.Module.Name
                            End If
                        End If
                    Catch ex1 As Exception

                    End Try

                    If lineNumber = 0 Then
                        'wenn die line=0 ist, Systemmodule nicht ausgeben

                        isSystem = False
                        isSystem = isSystem Or moduleName.IndexOf("System.", StringComparison.OrdinalIgnoreCase) >= 0
                        isSystem = isSystem Or moduleName.IndexOf("Microsoft.", StringComparison.OrdinalIgnoreCase) >= 0
                        isSystem = isSystem Or moduleName.IndexOf("mscorlib.dll", StringComparison.OrdinalIgnoreCase) >= 0

                        If isSystem Then
                            fillStack = False
                        End If

                    End If

                    If lineNumber > 0 Or fillStack Or withsystem Then

                        isSystem = False
                        ' Case-insensitive substring tests, so any method whose name contains log,
                        ' such as ShowDialog, also matches.
                        If Not methodName = "" Then
                            isSystem = isSystem Or methodName.IndexOf("MYThreadHandler", StringComparison.OrdinalIgnoreCase) >= 0
                            isSystem = isSystem Or methodName.IndexOf("FirstChanceHandler", StringComparison.OrdinalIgnoreCase) >= 0
                            isSystem = isSystem Or methodName.IndexOf("msgbox", StringComparison.OrdinalIgnoreCase) >= 0
                            isSystem = isSystem Or methodName.IndexOf("log", StringComparison.OrdinalIgnoreCase) >= 0
                        End If

                        If isSystem Then
                            ' Clears the listing built so far rather than skipping only this
                            ' frame: frames run from innermost outward, so the result keeps only
                            ' frames outside the outermost match, e.g. the callers of the
                            ' exception handlers.
                            ex = ""
                        Else
                            Dim St_Line As String = ""
                            Dim St_File As String = ""

                            If lineNumber > 0 Then
                                St_Line = "   Line: " & lineNumber
                            End If
                            If Not fileName = "" Then
                                'wegen Code Security dateinamen verstümmeln
                                Dim iPos As Integer = fileName.LastIndexOf("\")
                                ' Keeps only the file name, e.g. src\frmMain.vb becomes
                                ' frmMain.vb.
                                If iPos > 0 Then
                                    fileName = fileName.Substring(iPos + 1)
                                End If
                                St_File = "   File: " & fileName
                            End If

                            ' Constructors are labelled by the already shortened file name without
                            ' extension, e.g. frmMain.vb gives New Class frmMain; without file
                            ' information it becomes just New Class.
                            If methodName = ".ctor" Then
                                'Konstruktor zuordnen
                                If fileName Is Nothing Then fileName = ""
                                Dim iPos As Integer = fileName.LastIndexOf(".")
                                If iPos > 0 Then
                                    fileName = fileName.Substring(0, iPos)
                                End If
                                methodName = "New Class " & fileName
                            End If

                            ' One line per frame, e.g. Module: app.exe   Method: Save   Line: 42
                            ' File: frmMain.vb.
                            ex = ex & " Module: " & moduleName & "   Method: " & methodName & St_Line & St_File & vbCrLf
                        End If

                    End If
                Next

                ' If every frame was filtered out, the unfiltered trace text is used instead.
                If ex = "" Then
                    ex = getStackTrace()
                End If
            End If
        Catch
        End Try

        ' Any exception inside the loop is swallowed and the listing built up to that point is
        ' returned.
        ret = ex
        Return ret

    End Function

    Friend Function getStackTrace() As String

        Dim ret As String = ""
        Try
            Dim ex As String = ""
            Dim sTrace As System.Diagnostics.StackTrace = Nothing

            sTrace = New StackTrace(True)
            ex = sTrace.ToString()

            ' Falls back to a trace without file information when the first text comes back empty;
            ' if either step throws, the result is an empty string.
            If ex = "" Then
                sTrace = New StackTrace(False)
                ex = sTrace.ToString()
            End If

            ret = ex
        Catch esys As Exception
            ret = ""
        End Try

        Return ret
    End Function


End Module
