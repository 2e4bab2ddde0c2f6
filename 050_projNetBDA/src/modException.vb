' Central error reporting: initException hooks the AppDomain and Windows Forms thread exception
' events to handlers that pass each exception through msgboxEx. msgboxEx first hands the text to
' an application object created late-bound by ProgID and kept in cAppData. If that object cannot
' be created or its call fails, msgboxEx writes an Application event log entry with a filtered
' call-stack summary from getDetail and then shows a system-modal OK/Cancel box. Each routine
' catches its own exceptions.
Imports System.Reflection

Module modException
   ''' <summary>
   ''' Held as Object and called late-bound; it is filled on the first msgboxEx(String) call and
   ''' reused by later calls.
   ''' </summary>
   Friend cAppData As Object = Nothing           'as clsAppData

   ''' <summary>
   ''' Prefixes the exception's Source and full ToString text (type, message, stack) and reports it
   ''' through the string overload; returns Ok if that fails.
   ''' </summary>
   Friend Function msgboxEx(ByVal ex As Exception) As MsgBoxResult
      Dim fehler As String = "Exception: "
      msgboxEx = MsgBoxResult.Ok
      Try
         fehler &= ex.Source & "  " & ex.ToString()
         msgboxEx = msgboxEx(fehler)
      Catch exx As Exception
      End Try
   End Function

   Friend Function msgboxEx(ByVal ex As String) As MsgBoxResult
      Dim fehler As String = ""
      msgboxEx = MsgBoxResult.Ok
      Try
         ' If CreateObject throws, cAppData stays Nothing, so the next call tries again; after a
         ' successful hand-off the function returns the default Ok without showing a local box.
         If cAppData Is Nothing Then
            cAppData = CreateObject("projNetMain.clsAppData")       'as clsAppData
         End If
         If Not (cAppData Is Nothing) Then
            cAppData.ConnBuilder.msgBoxComm(ex)
            Exit Function
         End If
      Catch exx As Exception

      End Try

      Try
         fehler = ex & " " & getDetail()
         ' Caps the log text at 30000 characters plus "..." so the entry stays under the event
         ' log's message size limit.
         If fehler.Length > 30000 Then fehler = fehler.Substring(0, 30000) & "..."
         ' Creating a source needs administrator rights; if it throws, only the log entry is skipped.
         Try
            If Not EventLog.SourceExists(My.Application.Info.Title) Then
               Call EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If
            Call EventLog.WriteEntry(My.Application.Info.Title, fehler, EventLogEntryType.Error, 0, 0)
         Catch exx2 As Exception
         End Try
         ' The box shows only the given text, without the call stack detail written to the log.
         fehler = ex
         ' Returns the user's choice, Ok or Cancel, to the caller.
         msgboxEx = MsgBox(fehler, MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal, Nothing)
      Catch exx As Exception
      End Try
   End Function

   ''' <summary>
   ''' SetUnhandledExceptionMode is accepted only before the first window exists, hence the
   ''' OpenForms check; a later call only registers the handlers. Calling this twice registers each
   ''' handler twice, so each exception would be reported twice.
   ''' </summary>
   Friend Sub initException()
      Dim dom As AppDomain
      dom = AppDomain.CurrentDomain
      Try
         AddHandler dom.UnhandledException, AddressOf MYExceptionHandler

         AddHandler Application.ThreadException, AddressOf MYThreadHandler

         Try
            If Application.OpenForms.Count = 0 Then Call Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
         Catch ex As Exception
         End Try
      Catch exx As Exception
      End Try
   End Sub

   Friend Sub MYExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
      Try
         ' ExceptionObject is typed Object, so a thrown object that is not an Exception fails this
         ' conversion and is swallowed.
         Dim ex As Exception = e.ExceptionObject
         Call msgboxEx(ex)
      Catch exx As Exception
      End Try
   End Sub
   Friend Sub MYThreadHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
      Try
         Dim ex As Exception = e.Exception
         Call msgboxEx(ex)
      Catch exx As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Builds one line per stack frame in the form " Module: m   Method: n   Line: l   File: f";
   ''' starting at frame 1 skips getDetail itself.
   ''' </summary>
   Friend Function getDetail() As String
      Dim s1 As String = ""
      Dim write As Boolean = False
      getDetail = ""
      Try
         Dim st As StackTrace
         ' If file and line information cannot be read, the fallback trace has none, so every
         ' frame then has lineNum 0.
         Try
            st = New StackTrace(True)
         Catch ex As Exception
            Try
               st = New StackTrace()
            Catch ex2 As Exception
               getDetail = ex2.Message
               Exit Function
            End Try
         End Try

         If st.FrameCount > 1 Then
            Dim frameI As Integer
            For frameI = 1 To st.FrameCount - 1
               Dim sf As StackFrame = Nothing
               Dim mb As MethodBase = Nothing
               Dim fileName As String = ""
               Dim lineNum As Integer = 1
               Dim moduleName As String = ""
               Dim methodName As String = ""
               Dim s As String = ""
               Dim s2 As String = ""
               Dim ignore As Boolean = False
               Dim checkModule As Boolean = True
               Try
                  sf = st.GetFrame(frameI)
                  If Not (sf Is Nothing) Then
                     fileName = If(sf.GetFileName(), "")
                     lineNum = sf.GetFileLineNumber()
                     mb = sf.GetMethod
                     If Not (mb Is Nothing) Then
                        methodName = mb.Name
                        moduleName = mb.Module.Name
                     End If
                  End If
               Catch ex As Exception
               End Try
               ' A frame without line information from a framework module (name containing
               ' System., Microsoft. or mscorlib.dll) is left out; frames with line information,
               ' or from other modules, are kept.
               If lineNum = 0 Then
                  ignore = False
                  ignore = ignore Or moduleName.IndexOf("System.", StringComparison.OrdinalIgnoreCase) >= 0
                  ignore = ignore Or moduleName.IndexOf("Microsoft.", StringComparison.OrdinalIgnoreCase) >= 0
                  ignore = ignore Or moduleName.IndexOf("mscorlib.dll", StringComparison.OrdinalIgnoreCase) >= 0
                  If ignore Then checkModule = False
               End If
               If lineNum > 0 Or checkModule Or write Then
                  ignore = False
                  If methodName <> "" Then
                     ignore = ignore Or methodName.IndexOf("MYThreadHandler", StringComparison.OrdinalIgnoreCase) >= 0
                     ignore = ignore Or methodName.IndexOf("FirstChanceHandler", StringComparison.OrdinalIgnoreCase) >= 0
                     ignore = ignore Or methodName.IndexOf("msgbox", StringComparison.OrdinalIgnoreCase) >= 0
                     ignore = ignore Or methodName.IndexOf("log", StringComparison.OrdinalIgnoreCase) >= 0
                  End If
                  ' Frames from the handlers, the msgbox routines or any method whose name
                  ' contains "log" (case-insensitive, so Dialog also matches) are dropped. The
                  ' text gathered so far is cleared, so only frames outside the outermost such
                  ' frame remain.
                  If ignore Then
                     s1 = ""
                  Else
                     Dim ii As Integer
                     If lineNum > 0 Then s2 = "   Line: " & lineNum
                     If fileName <> "" Then
                        ii = fileName.LastIndexOf("\")
                        If ii > 0 Then fileName = fileName.Substring(ii + 1)
                        s = "   File: " & fileName
                     End If
                     ' Constructor frames are named after the file without its extension, e.g.
                     ' File clsOrder.vb gives "New Class clsOrder"; without file information the
                     ' name is just "New Class ".
                     If methodName = ".ctor" Then
                        ii = fileName.LastIndexOf(".")
                        If ii > 0 Then fileName = fileName.Substring(0, ii)
                        methodName = "New Class " & fileName
                     End If
                     s1 &= " Module: " & moduleName & "   Method: " & methodName & s2 & s & vbCrLf
                  End If
               End If
            Next
            ' When filtering leaves nothing, the full unfiltered trace text is used instead.
            If s1 = "" Then
               s1 = getStackTrace()
            End If
         End If
      Catch ex As Exception
      End Try
      getDetail = s1
   End Function
   ''' <summary>
   ''' Returns the framework's own trace text, with file and line information when available, or an
   ''' empty string if building it fails.
   ''' </summary>
   Friend Function getStackTrace() As String
      getStackTrace = ""
      Try
         Dim s As String = ""
         Dim st As StackTrace = Nothing

         st = New StackTrace(True)
         s = st.ToString
         If s = "" Then
            st = New StackTrace(False)
            s = st.ToString
         End If
         getStackTrace = s
      Catch ex As Exception
         getStackTrace = ""
      End Try
   End Function
End Module
