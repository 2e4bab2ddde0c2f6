' Queues user messages, PLC messages and PLC input boxes, writes them to the Windows Application
' event log and an error history, and shows them one at a time through a 400 ms WinForms timer.
' The msgBoxComm overloads and inputMsgBoxEx all funnel into log. log builds the event text, adds
' a clsMsgBoxData to colMsg or colInpBox under a key that blocks duplicates, and writes the
' history and event log entries; plcMsg fills colPlcMsg directly. tmr_Tick shows the first item of
' the highest-ranked non-empty queue and backs off while other modal forms are open or a pause
' countdown runs. The frm methods write PLC variables, invoke callbacks, remove the item and call
' resetHide so the next item can appear.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports ProjNetMain.clsConnBuilder

Friend Class clsLogdatei
  ''' <summary>
  ''' clsMsgBoxData.Reset: RESET_PLC_VAR resets the PLC variable of a message when it is confirmed.
  ''' </summary>
  Friend Enum MSGBOXRESETTYPE As Short
    NO_RESET = 0
    RESET_PLC_VAR = 1
  End Enum
  ''' <summary>
  ''' Set to True at the end of every log call, whether or not the call succeeded.
  ''' </summary>
  Friend firstChangeLogOnOff As Boolean = True

  ''' <summary>
  ''' Timer tick in milliseconds; also the unit that setStopTmr and resetHide use to turn seconds
  ''' into tick counts.
  ''' </summary>
  Const tmrInterval As Integer = 400
  ''' <summary>
  ''' Ticks between re-raising a visible message form: 50 × 400 ms = 20 s. resetHide also preloads
  ''' the counter with this value.
  ''' </summary>
  Dim testCountLong As Integer = 50
  ''' <summary>
  ''' Ticks between re-raising a visible input box or PLC message form: 8 × 400 ms = 3.2 s.
  ''' </summary>
  Dim testCountFast As Integer = 8
  ''' <summary>
  ''' Ticks counted since the visible form was last shown or raised.
  ''' </summary>
  Dim aktTestCount As Integer = 0
  ''' <summary>
  ''' Remaining ticks of a display pause; while it is above zero, each tick only counts it down.
  ''' </summary>
  Dim stopTmr As Integer = 0
  Public eventLogger As EventLog
  ''' <summary>
  ''' Entry count of the Application log, read at construction.
  ''' </summary>
  Public currentLogCount As Integer
    ''' <summary>
    ''' Display queues of clsMsgBoxData keyed by their key, so Contains serves as the duplicate
    ''' check; item 1 is the one that gets shown.
    ''' </summary>
    Friend colMsg As Collection
    Friend colPlcMsg As Collection
    Friend colInpBox As Collection

    ''' <summary>
    ''' Drives all display; a WinForms timer ticks on the UI thread, so its handler can touch the
    ''' forms directly.
    ''' </summary>
    Private WithEvents tmr As System.Windows.Forms.Timer

  ''' <summary>
  ''' Each of these is replaced by a new instance whenever a new item is shown on it.
  ''' </summary>
  Private WithEvents frmMsg As frmMsgBox
  Private WithEvents frmPlcMsg As frmMsgBoxPlc
  Private WithEvents frmInpBox As frmInputBox
  Private hideMsg As Boolean
  Private cMsg As Integer = 0
  Private cPlcMsg As Integer = 0
  Private cInpBox As Integer = 0
  ''' <summary>
  ''' Set when event source or logger creation failed; log then skips every event log write.
  ''' </summary>
  Private logErr As Boolean

  ''' <summary>
  ''' Starts the display timer first, so queues are polled every 400 ms for the object's whole life.
  ''' On Error Resume Next lets a failing step fall through to the next one; the Err.Number checks
  ''' after the two event log steps are what detect those failures.
  ''' </summary>
  Public Sub New()
    On Error Resume Next

    tmr = New Windows.Forms.Timer
    tmr.Interval = tmrInterval
    tmr.Enabled = True

    ' Fills the shared appPath only while it is empty. A start folder ending in \SERVER (any case)
    ' loses those 7 characters, e.g. C:\Plant\Server becomes C:\Plant.
    If appPath = "" Then
      appPath = System.Windows.Forms.Application.StartupPath
      If appPath.ToUpper.EndsWith("\SERVER") Then
        appPath = appPath.Substring(0, appPath.Length - 7)
      End If
    End If

    '=== Original Windows Application Logger
    colMsg = New Microsoft.VisualBasic.Collection
    colPlcMsg = New Microsoft.VisualBasic.Collection
    colInpBox = New Microsoft.VisualBasic.Collection

    Dim appName As String = My.Application.Info.Title

    ' Creating the event source for the application title fails without enough rights. A failure
    ' sets logErr, which makes log skip its event log writes later.
    If Not EventLog.SourceExists(appName) Then
      Err.Clear()
      EventLog.CreateEventSource(appName, "Application")
      If Err.Number Then
        logErr = True
        MsgBox("Sucurity Permission Error creating EventSource " & appName & " :" & vbCrLf & " The first time, you must start the programm as Administrator!" & vbCrLf & Err.Description, MsgBoxStyle.SystemModal)
      End If
    End If

    ' Code logic based on http://www.connectionstrings.com/systemdiagnosticseventlog
    If eventLogger Is Nothing Then
      Err.Clear()
      eventLogger = New EventLog("Application")
      If Err.Number Then
        logErr = True
        MsgBox("Error EventLogger :" & Err.Description, MsgBoxStyle.SystemModal)
      End If
    End If

    ' Starts at zero and is then overwritten with the Application log's entry count; if the logger
    ' is missing, Resume Next leaves it at zero.
    currentLogCount = 0

    ' get the number of log entries
    currentLogCount = eventLogger.Entries.Count

    ' Each form is closed and replaced the first time tmr_Tick finds an item for it while it is
    ' hidden.
    frmMsg = New frmMsgBox
    frmPlcMsg = New frmMsgBoxPlc
    frmInpBox = New frmInputBox
  End Sub

  ''' <summary>
  ''' Queues an input box keyed by plcVar alone, so a second request for the same variable is
  ''' dropped while the first is queued. writeHistory is passed as False, so no history is written
  ''' and the event log only gets the entry when flagLogAllSymbolNotFound is set.
  ''' </summary>
  Public Sub inputMsgBoxEx(ByVal userMsgText As String, ByVal plcVar As String, ByVal multiMsgBox As Collection)
    Try
      log(Nothing, "", userMsgText, enumLogEntry.None, EventLogEntryType.Information, 1, True, plcVar, Nothing, False, multiMsgBox)
    Catch ex As Exception
    End Try
  End Sub

  '==================================== ACHTUNG!!!=============================================================================
  'ich möchte die Msgbox auch aufrufen können ohne History-Schreournen (z.B. Cx alles ausgeschaltet). Es wird der konstruktor msgboxcomm(string area, string msgtext)
  'aufgerufen - auch wenn fktTasten übergeben werden (type= nothing). Darum writehistory abfragen.
  Public Overridable Sub msgBoxComm(ByVal area As String, ByVal userMsgText As String, Optional ByVal writeHistory As Boolean = True)
    ' writeHistory drives both flags: False means the text is neither queued for display nor put
    ' into history, and without an exception it reaches the event log only through
    ' flagLogAllSymbolNotFound. True queues it, records it and logs it.
    Try
      If Not writeHistory Then 'immer Msgbox anzeigen, keine Logeinträge
        log(Nothing, area, userMsgText, enumLogEntry.None, EventLogEntryType.Information, 1, False, "", Nothing, writeHistory)
      Else
        log(Nothing, area, userMsgText, enumLogEntry.None, EventLogEntryType.Information, 1, True, "", Nothing, writeHistory)
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' A call with text alone binds here rather than to the next overload, since VB prefers an
  ''' overload needing no omitted optional argument; such text is logged and put in history but
  ''' never shown.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal userMsgText As String)

    Try
            log(Nothing, "", userMsgText, enumLogEntry.None, EventLogEntryType.Information, 1, False, "", Nothing, True)
    Catch ex As Exception
    End Try
  End Sub


  ''' <summary>
  ''' Same switch as the area overload; log substitutes the application title as area.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal userMsgText As String, Optional ByVal writeHistory As Boolean = True)
    Try
      If Not writeHistory Then 'immer Msgbox anzeigen, keine Logeinträge
        log(Nothing, "", userMsgText, enumLogEntry.None, EventLogEntryType.Information, 1, False, "", Nothing, writeHistory)
      Else
        log(Nothing, "", userMsgText, enumLogEntry.None, EventLogEntryType.Information, 1, True, "", Nothing, writeHistory)
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' fktTasten is stored in the queued clsMsgBoxData, whose callbacks and PlcResponseFormClosed
  ''' variable the frm methods use later; ApplicationLog becomes the event ID and history code.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByRef fktTasten As clsMsgBoxFunc, Optional ByVal writeHistory As Boolean = True)
    Try
      If Not writeHistory Then 'immer Msgbox anzeigen, keine Logeinträge
        log(Nothing, "", userMsgText, enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, False, "", fktTasten, writeHistory)
      Else
        log(Nothing, "", userMsgText, enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, "", fktTasten, writeHistory)
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' With no text, log uses e.Message as text and title. Because an exception is present,
  ''' showDetail forces an Error entry into the event log even when writeHistory is False, though
  ''' nothing is queued then.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal e As Exception, Optional ByVal writeHistory As Boolean = True)
    Try
      If Not writeHistory Then 'immer Msgbox anzeigen, keine Logeinträge
        log(e, "", "", enumLogEntry.MsgBox, EventLogEntryType.Error, 1, False, "", Nothing, writeHistory)
      Else
        log(e, "", "", enumLogEntry.MsgBox, EventLogEntryType.Error, 1, True, "", Nothing, writeHistory)
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Display and history are chosen independently here, unlike the overloads that tie showMsgBox to
  ''' writeHistory.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByVal showMsgBox As Boolean, Optional ByVal writeHistory As Boolean = True)
    Try
      log(Nothing, "", userMsgText, enumLogEntry.None, EventLogEntryType.Information, 1, showMsgBox, , , writeHistory)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' With text given, the event log detail holds e.ToString followed by getDetail, while the text
  ''' alone forms the title and the duplicate key.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal e As Exception, ByVal userMsgText As String, Optional ByVal writeHistory As Boolean = True)
    Try
      If Not writeHistory Then 'immer Msgbox anzeigen, keine Logeinträge
        log(e, "", userMsgText, enumLogEntry.MsgBox, EventLogEntryType.Error, 1, False, , Nothing, writeHistory)
      Else
        log(e, "", userMsgText, enumLogEntry.MsgBox, EventLogEntryType.Error, 1, True, , Nothing, writeHistory)
      End If
    Catch ex As Exception
    End Try
  End Sub

  Public Overridable Sub msgBoxComm(ByVal e As Exception, ByVal area As String, ByVal userMsgText As String, Optional ByVal writeHistory As Boolean = True)
    Try
      If Not writeHistory Then 'immer Msgbox anzeigen, keine Logeinträge
        log(e, area, userMsgText, enumLogEntry.MsgBox, EventLogEntryType.Error, 1, False, , Nothing, writeHistory)
      Else
        log(e, area, userMsgText, enumLogEntry.MsgBox, EventLogEntryType.Error, 1, True, , Nothing, writeHistory)
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Failures reaching this level are shown in a system-modal box, whereas the overloads above
  ''' swallow them.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByVal entryType As EventLogEntryType, ByVal showMsgBox As Boolean, Optional ByVal writeHistory As Boolean = True)
    Try
      log(Nothing, "", userMsgText, enumLogEntry.None, entryType, 1, showMsgBox, , , writeHistory)
    Catch ex As Exception
      MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
    End Try
  End Sub

  ''' <summary>
  ''' logType becomes the event ID of the event log entry and, offset by 100, the history code.
  ''' </summary>
  Public Overridable Sub msgBoxComm(ByVal userMsgText As String, ByVal logType As enumLogEntry, Optional ByVal entryType As EventLogEntryType = EventLogEntryType.Information, Optional ByVal priority As Integer = 1, Optional ByVal showMsgBox As Boolean = False, Optional ByVal writeHistory As Boolean = True)
    Try
      log(Nothing, "", userMsgText, logType, entryType, priority, showMsgBox, , , writeHistory)
    Catch ex As Exception
      MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
    End Try
  End Sub

  Public Overridable Sub msgBoxComm(ByVal e As Exception, ByVal userMsgText As String, ByVal logType As enumLogEntry, Optional ByVal entryType As EventLogEntryType = EventLogEntryType.Information, Optional ByVal priority As Integer = 1, Optional ByVal showMsgBox As Boolean = False, Optional ByVal writeHistory As Boolean = True)
    Try
      log(e, "", userMsgText, logType, entryType, priority, showMsgBox, , , writeHistory)
    Catch ex As Exception
      MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
    End Try
  End Sub

  Public Overridable Sub msgBoxComm(ByVal e As Exception, ByVal area As String, ByVal userMsgText As String, ByVal logType As enumLogEntry, Optional ByVal entryType As EventLogEntryType = EventLogEntryType.Information, Optional ByVal priority As Integer = 1, Optional ByVal showMsgBox As Boolean = False, Optional ByVal writeHistory As Boolean = True)
    Try
      log(e, area, userMsgText, logType, entryType, priority, showMsgBox, , , writeHistory)
    Catch ex As Exception
      MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
    End Try
  End Sub

  ''' <summary>
  ''' Reset is stored in clsMsgBoxData; with RESET_PLC_VAR, OK or delete on the message form writes
  ''' False to plcVarName.
  ''' </summary>
  Friend Overridable Sub msgBoxComm(ByVal userMsgText As String, ByVal logType As enumLogEntry, ByVal entryType As EventLogEntryType, ByVal priority As Integer, ByVal showMsgBox As Boolean, ByVal plcVarName As String, Optional ByVal writeHistory As Boolean = True, Optional ByVal Reset As Short = 0)
    Try
      log(Nothing, "", userMsgText, logType, entryType, priority, showMsgBox, plcVarName, Nothing, writeHistory, , Reset)
    Catch ex As Exception
      MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
    End Try
  End Sub

  Public Overridable Sub msgBoxComm(ByVal e As Exception, ByVal userMsgText As String, ByVal showMsgBox As Boolean, Optional ByVal writeHistory As Boolean = True)
    Try
      log(e, "", userMsgText, enumLogEntry.MsgBox, EventLogEntryType.Error, 1, showMsgBox, , , writeHistory)
    Catch ex As Exception
      MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
    End Try
  End Sub

  ''' <summary>
  ''' Central path for every entry: derives title, detail and event text, queues for display when
  ''' showMsgBox is set, adds history when writeHistory is set, and writes the event log. Each stage
  ''' sits in its own Try, so a failure in one does not stop the later stages.
  ''' </summary>
  Private Sub log(ByVal e As Exception, ByVal area As String, ByVal userMsgText As String, ByVal logType As enumLogEntry, ByVal entryType As EventLogEntryType, ByVal priority As Integer, ByVal showMsgBox As Boolean, Optional ByVal plcVarName As String = "", Optional ByRef fktTasten As clsMsgBoxFunc = Nothing, Optional ByVal writeHistory As Boolean = True, Optional ByVal multiMsgBox As Microsoft.VisualBasic.Collection = Nothing, Optional ByVal Reset As Short = 0)

    Try
      Dim msgTitle As String = ""
      Dim logText As String = "" 'message for the logger
      Dim key As String
      Dim detail As String = ""

      Dim showDetail As Boolean = False
      Try
        ' Detail:
        If Not e Is Nothing Then
          If userMsgText.Trim = "" Then
            userMsgText = e.Message
            detail = getDetail()
          Else
            detail = e.ToString & vbCrLf & getDetail()
          End If
          showDetail = True

        Else
          detail = getDetail()
        End If
      Catch ex As Exception
      End Try

      Try
        msgTitle = userMsgText

        ' The area fallback only affects the event text; the queue key uses the title separately.
        If area = "" Then area = My.Application.Info.Title
      Catch ex As Exception
      End Try

      Try
        ' Without cUser, the Windows account name minus its domain is used, e.g. DOMAIN\op1 gives
        ' op1.
        If cUser Is Nothing Then
          Dim a() As String = My.User.Name.Split(Convert.ToChar("\"))
          logText &= "<User>" & a.Last & "</User>" & "  "
        Else
          logText &= "<User>" & cUser.currentUser & "</User>" & "  "
        End If
        ' Result looks like <User>op1</User>  <Area>App</Area>  <Msg>Pump off</Msg>  with a new
        ' line and a Detail element added when detail is non-empty.
        logText &= "<Area>" & area & "</Area>" & "  "
        logText &= "<Msg>" & userMsgText & "</Msg>" & "  "

        If detail <> "" Then logText &= vbCrLf & "<Detail>" & detail & "</Detail>"
      Catch ex As Exception
      End Try

      'logging eventLogger!
      Dim sourceName As String = My.Application.Info.Title
      Dim entryTypeIntern As EventLogEntryType = entryType
      Dim logTypeIntern As enumLogEntry = logType
      Dim priorityIntern As Integer = priority

      ' The key is title#text#plcVarName, e.g. App#Pump off#, so identical text for the same
      ' variable is queued once until it is removed; input boxes use plcVarName alone as their
      ' key.
      key = sourceName & "#" & msgTitle & "#" & plcVarName
      If showMsgBox Then
        If Not multiMsgBox Is Nothing Then
          key = plcVarName
          If Not colInpBox.Contains(key) Then
            colInpBox.Add(New clsMsgBoxData(sourceName, msgTitle, detail, logTypeIntern, entryTypeIntern, priorityIntern, plcVarName, fktTasten, multiMsgBox, Reset, key, ""), key)
          End If
        Else
          If Not colMsg.Contains(key) Then
            colMsg.Add(New clsMsgBoxData(sourceName, msgTitle, detail, logTypeIntern, entryTypeIntern, priorityIntern, plcVarName, fktTasten, multiMsgBox, Reset, key, ""), key)
          End If
        End If
      End If

      If writeHistory Then
        If Not cErrorList Is Nothing Then
          ' History code is 100 plus the numeric logType.
          cErrorList.addHistory(sourceName, msgTitle, 100 + logType)
        End If
      End If

      If logErr = False Then
        ' Exceptions reach the event log even without history through showDetail. Cutting the text
        ' to 30000 characters plus ... keeps it under the event log's message length limit, and
        ' logType is passed as the event ID.
        If writeHistory Or flagLogAllSymbolNotFound Or showDetail Then
          'logger
          Try
            If logText.Length > 30000 Then logText = logText.Substring(0, 30000) & "..."
            EventLog.WriteEntry(sourceName, logText, entryTypeIntern, logTypeIntern)
          Catch ex As Exception
          End Try
        End If
      End If

    Catch ex As Exception
      Try
        If ex.StackTrace Is Nothing Then
          MsgBox(ex.Source & vbCrLf & ex.Message, MsgBoxStyle.SystemModal)
        Else
          MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
        End If
      Catch ex1 As Exception
      End Try
    End Try
      firstChangeLogOnOff = True

  End Sub

  ''' <summary>
  ''' Queues a PLC message for the PLC message form with no history or event log write; entry type
  ''' and priority are zero, and plcVarBool goes to clsMsgBoxData as its last argument. The
  ''' title#text#plcVar key keeps a repeated report from being queued twice.
  ''' </summary>
  Friend Sub plcMsg(ByVal plcVar As String, ByVal userMsgText As String, ByVal plcVarBool As String)
    Try
      Dim msgTitle As String = ""
      Dim key As String = ""

      msgTitle = userMsgText

      'logging eventLogger!
      Dim sourceName As String = My.Application.Info.Title
      Dim entryTypeIntern As EventLogEntryType = 0
      Dim logTypeIntern As enumLogEntry = enumLogEntry.None
      Dim priorityIntern As Integer = 0

      key = sourceName & "#" & msgTitle & "#" & plcVar
      If Not colPlcMsg.Contains(key) Then
      colPlcMsg.Add(New clsMsgBoxData(sourceName, msgTitle, "", logTypeIntern, entryTypeIntern, priorityIntern, plcVar, Nothing, Nothing, 0, key, plcVarBool), key)
      End If
    Catch ex As Exception
      MsgBox(ex.Source & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.SystemModal)
    End Try
  End Sub

  ''' <summary>
  ''' Stops polling first so the tick cannot reopen a form while the queues are cleared; only the
  ''' message form is closed. Clearing drops queued items without running their callbacks or PLC
  ''' writes.
  ''' </summary>
  Public Sub close()
    Try
      tmr.Enabled = False
    Catch ex As Exception
    End Try
    Try
      frmMsg.Close()
    Catch ex As Exception
    End Try
    Try
      colMsg.Clear()
      colPlcMsg.Clear()
      colInpBox.Clear()
      eventLogger.Close()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Turns a pause in seconds into timer ticks and starts it only when no countdown runs, so a
  ''' running pause is never extended. With 400 ms ticks, 6 s gives 15 ticks; 5 s gives 12.5, which
  ''' the Integer assignment rounds to even as 12; 3 s gives 7.5, rounded to 8. Zero or less gives
  ''' one tick. The parameter hides the constant, hence the class-qualified name.
  ''' </summary>
  Private Sub setStopTmr(ByVal tmrInterval As Integer)
    Try
      If stopTmr = 0 Then
        tmrInterval *= 1000
        If tmrInterval > clsLogdatei.tmrInterval Then
          stopTmr = tmrInterval / clsLogdatei.tmrInterval
        Else
          stopTmr = 1
        End If

      End If
      ' The re-raise counter restarts in every case, even when the pause was not changed.
      aktTestCount = 0
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Given minVal in seconds, it only shortens a running pause to at most that many ticks (2 s
  ''' gives 5) and changes nothing else. Without it, it ends any pause, records the queue sizes and
  ''' preloads the counter with testCountLong, so the next unblocked tick re-raises a visible form
  ''' at once.
  ''' </summary>
  Friend Sub resetHide(Optional ByVal minVal As Integer = 0)
    Try
      If minVal > 0 Then
        minVal *= 1000
        If minVal > tmrInterval Then
          minVal = minVal / tmrInterval
        Else
          minVal = 1
        End If

        If stopTmr > minVal Then stopTmr = minVal 'Bugfix Clear during message show first stops in 5 sec

        Exit Sub
      End If
      hideMsg = False
      stopTmr = 0
      cMsg = colMsg.Count
      cPlcMsg = colPlcMsg.Count
      cInpBox = colInpBox.Count
      aktTestCount = testCountLong
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Suppresses display for about six seconds by starting a 15-tick countdown, unless a countdown
  ''' is already running.
  ''' </summary>
  Private Sub setHide()
    Try
      aktTestCount = 0
      hideMsg = True

      'bei F6-misoperation wird das MsgBoxFormular passiv und es wartet bis frmDeactivated.
      'In der Zwischenzeit ist ds Fenster modal und kann nicht aktiviert werden.
      'Darum von 5 auf 6 (buglog.txt)
      setStopTmr(6)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' For each queued message: when Reset is RESET_PLC_VAR and plcVar is set, writes False to that
  ''' variable, then runs FormClosedCallback and writes True to PlcResponseFormClosed;
  ''' OKButtonCallback is not run. Each message has its own Try, so one failing write does not skip
  ''' the rest. The queue is cleared and the display reset only after the loop.
  ''' </summary>
  Friend Sub frmMsg_DeleteAll()
    Dim c As clsMsgBoxData

    Try
      For Each c In colMsg
        Try
          Try
            If c.Reset = MSGBOXRESETTYPE.RESET_PLC_VAR Then
              If c.plcVar <> "" Then
                cAds.WriteToPLC(c.plcVar, False, False)
              End If
            End If
          Catch ex As Exception
          End Try
          If Not c.cFktKey Is Nothing Then
            If Not c.cFktKey.FormClosedCallback Is Nothing Then c.cFktKey.FormClosedCallback.Invoke()

            If c.cFktKey.PlcResponseFormClosed <> "" Then
              cAds.WriteToPLC(c.cFktKey.PlcResponseFormClosed, True, False)
            End If
          End If
        Catch ex As Exception
        End Try
      Next
    Catch ex As Exception
    End Try
    Try
      colMsg.Clear()
      resetHide()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Same per-item steps as frmMsg_DeleteAll for one message, then removal by key; a key that is
  ''' already gone is ignored and resetHide still runs.
  ''' </summary>
  Friend Sub frmMsg_DeleteMsg(ByVal c As clsMsgBoxData)
    Try
      Try
        Try
          If c.Reset = MSGBOXRESETTYPE.RESET_PLC_VAR Then
            If c.plcVar <> "" Then
              cAds.WriteToPLC(c.plcVar, False, False)
            End If
          End If
        Catch ex As Exception
        End Try
        If Not c.cFktKey Is Nothing Then
          If Not c.cFktKey.FormClosedCallback Is Nothing Then c.cFktKey.FormClosedCallback.Invoke()
          If c.cFktKey.PlcResponseFormClosed <> "" Then
            cAds.WriteToPLC(c.cFktKey.PlcResponseFormClosed, True, False)
          End If
        End If
      Catch ex As Exception
      End Try
    Catch ex As Exception
    End Try
    Try
      colMsg.Remove(c.key)
    Catch ex As Exception
    End Try
    Try
      resetHide()
    Catch ex As Exception
    End Try
  End Sub

  Friend Sub frmMsg_HideForAMoment()
    setHide()
  End Sub

  ''' <summary>
  ''' Differs from delete only by running OKButtonCallback before FormClosedCallback; the PLC reset
  ''' variable is still written first.
  ''' </summary>
  Friend Sub frmMsg_OKButton(ByVal c As clsMsgBoxData)
    Try
      Try
        Try
          If c.Reset = MSGBOXRESETTYPE.RESET_PLC_VAR Then
            If c.plcVar <> "" Then
              cAds.WriteToPLC(c.plcVar, False, False)
            End If
          End If
        Catch ex As Exception
        End Try
      Catch ex As Exception
      End Try
      Try
        If Not c.cFktKey Is Nothing Then
          If Not c.cFktKey.OKButtonCallback Is Nothing Then c.cFktKey.OKButtonCallback.Invoke()
          If Not c.cFktKey.FormClosedCallback Is Nothing Then c.cFktKey.FormClosedCallback.Invoke()
          If c.cFktKey.PlcResponseFormClosed <> "" Then
            cAds.WriteToPLC(c.cFktKey.PlcResponseFormClosed, True, False)
          End If
        End If
      Catch ex As Exception
      End Try
    Catch ex As Exception
    End Try
    Try
      colMsg.Remove(c.key)
    Catch ex As Exception
    End Try
    Try
      resetHide()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Unlike the message queue, every input box writes False to its plcVar without checking Reset,
  ''' and does so after the callbacks rather than before.
  ''' </summary>
  Friend Sub frmInpBox_DeleteAll()
    Dim c As clsMsgBoxData

    Try
      For Each c In colInpBox
        Try
          If Not c.cFktKey Is Nothing Then
            If Not c.cFktKey.FormClosedCallback Is Nothing Then c.cFktKey.FormClosedCallback.Invoke()

            If c.cFktKey.PlcResponseFormClosed <> "" Then
              cAds.WriteToPLC(c.cFktKey.PlcResponseFormClosed, True, False)
            End If
          End If
        Catch ex As Exception
        End Try
        Try
          cAds.WriteToPLC(c.plcVar, False, False)
        Catch ex As Exception
        End Try
      Next
    Catch ex As Exception
    End Try
    Try
      colInpBox.Clear()
      resetHide()
    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Single-item form of frmInpBox_DeleteAll, followed by removal by key.
  ''' </summary>
  Friend Sub frmInpBox_DeleteMsg(ByVal c As clsMsgBoxData)
    Try
      Try
        If Not c.cFktKey Is Nothing Then
          If Not c.cFktKey.FormClosedCallback Is Nothing Then c.cFktKey.FormClosedCallback.Invoke()

          If c.cFktKey.PlcResponseFormClosed <> "" Then
            cAds.WriteToPLC(c.cFktKey.PlcResponseFormClosed, True, False)
          End If
        End If
      Catch ex As Exception
      End Try
      Try
        cAds.WriteToPLC(c.plcVar, False, False)
      Catch ex As Exception
      End Try
    Catch ex As Exception
    End Try
    Try
      colInpBox.Remove(c.key)
    Catch ex As Exception
    End Try
    Try
      resetHide()
    Catch ex As Exception
    End Try
  End Sub

  Friend Sub frmInpBox_HideForAMoment()
    setHide()

  End Sub

  ''' <summary>
  ''' Order: OKButtonCallback, FormClosedCallback, True to PlcResponseFormClosed, False to plcVar,
  ''' then removal and resetHide.
  ''' </summary>
  Friend Sub frmInpBox_OKButton(ByVal c As clsMsgBoxData)
    Try
      Try
        If Not c.cFktKey Is Nothing Then
          If Not c.cFktKey.OKButtonCallback Is Nothing Then c.cFktKey.OKButtonCallback.Invoke()
          If Not c.cFktKey.FormClosedCallback Is Nothing Then c.cFktKey.FormClosedCallback.Invoke()

          If c.cFktKey.PlcResponseFormClosed <> "" Then
            cAds.WriteToPLC(c.cFktKey.PlcResponseFormClosed, True, False)
          End If
        End If
      Catch ex As Exception
      End Try
      Try
        cAds.WriteToPLC(c.plcVar, False, False)
      Catch ex As Exception
      End Try
    Catch ex As Exception
    End Try
    Try
      colInpBox.Remove(c.key)
    Catch ex As Exception
    End Try
    Try
      resetHide()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' PLC messages need no callbacks or PLC writes here; removal plus resetHide let the next queued
  ''' PLC message show.
  ''' </summary>
  Friend Sub frmPlcMsg_FormClosing(ByVal c As clsMsgBoxData)
    Try
      colPlcMsg.Remove(c.key)
    Catch ex As Exception
    End Try
    Try
      resetHide()
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Pauses display for about five seconds (12 ticks) unless a pause is already running; the result
  ''' is always True.
  ''' </summary>
  Friend Function frmDeactivate(ByVal msgFrm As Form) As Boolean

    Dim ok As Boolean = True
    Try
      setStopTmr(5)
    Catch ex As Exception
    End Try
    Return ok
  End Function

  ''' <summary>
  ''' Returns True when message forms must stay back: the root form is minimized, a second modal
  ''' form is open, a visible form cannot take focus, a minimized form is modal, or one modal form
  ''' is open. In every True case except the minimized root form, msgFrm loses TopMost so the modal
  ''' form can stay above it.
  ''' </summary>
  Friend Function setModaleFrmOverMsgFrm(ByVal msgFrm As Form) As Boolean
    Dim moreModalForms As Boolean = False
    Dim modalFrm As Form = Nothing
    Dim hideTemp As Boolean = False

    setModaleFrmOverMsgFrm = hideTemp
    Try
      Dim frm As Form
      For Each frm In Application.OpenForms
        If frm.WindowState <> FormWindowState.Minimized Then
          If frm.Modal Then
            If modalFrm Is Nothing Then
              modalFrm = frm
            Else
              moreModalForms = True
            End If
          End If
          ' A visible form that cannot take focus counts like a second modal form.
          If frm.Visible And Not frm.CanFocus Then moreModalForms = True
        Else
          If frm.Modal Then moreModalForms = True

        End If
      Next
      ' Checked after the scan, so a minimized root form returns True without touching msgFrm's
      ' TopMost.
      Try
        If Not rootForm Is Nothing Then
          If rootForm.WindowState = FormWindowState.Minimized Then
            hideTemp = True
            Return hideTemp
          End If
        End If
      Catch ex As Exception
      End Try

      If moreModalForms Then
        If Not msgFrm Is Nothing Then
          If msgFrm.TopMost Then msgFrm.TopMost = False
        End If
        hideTemp = True
        ' Exit Try jumps straight to the final Return with True.
        Exit Try
      End If

      If Not modalFrm Is Nothing Then
        hideTemp = True
        If Not msgFrm Is Nothing Then
          If msgFrm.TopMost Then msgFrm.TopMost = False
        End If
        If Not modalFrm.Focused Then
        End If


      End If
    Catch ex As Exception

    End Try
    Return hideTemp
  End Function
  ''' <summary>
  ''' Brings msgFrm forward only when setModaleFrmOverMsgFrm sees nothing blocking: makes it
  ''' visible, restores it from minimized, brings it to front unless it already holds focus, and
  ''' fits it to the screen through cBuild. Returns False in every path.
  ''' </summary>
  Friend Function setMsgFrmTopmost(ByVal msgFrm As Form) As Boolean
    Dim hideTemp As Boolean = False

    Try
      If setModaleFrmOverMsgFrm(msgFrm) Then Return hideTemp
    Catch ex As Exception
    End Try
    Try
      If Not msgFrm.Visible Then msgFrm.Visible = True
      If msgFrm.WindowState = FormWindowState.Minimized Then msgFrm.WindowState = FormWindowState.Normal
    Catch ex As Exception

    End Try

    Try
      If Not msgFrm.ContainsFocus Then msgFrm.BringToFront()
    Catch ex As Exception
    End Try
    Try
      cBuild.resizeToScreen(msgFrm)
    Catch ex As Exception
    End Try
    Return hideTemp
  End Function
  ''' <summary>
  ''' A blocking modal form starts a 3-second (8-tick) pause and ends the tick; a running pause
  ''' counts down one tick and ends it. The countdown does not run while blocked, so a pause started
  ''' by the block still lasts 8 ticks (3.2 s) after the modal form closes.
  ''' </summary>
  Private Sub tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr.Tick
    Try
      If setModaleFrmOverMsgFrm(Nothing) Then
        setStopTmr(3)
        Exit Sub
      End If
      If stopTmr > 0 Then
        stopTmr -= 1
        aktTestCount = 0
        Exit Sub
      End If
    Catch ex As Exception

    End Try

    Try
      ' Queues are served in fixed order: input boxes, then PLC messages, then messages. Each tick
      ' handles only one queue, so a message waits until both other queues are empty.
      If colInpBox.Count > 0 Then
        Dim c As clsMsgBoxData
        ' A hidden form is closed and replaced by a new instance showing item 1, the oldest queued
        ' entry; while it stays visible, the counter re-raises it every 8 ticks, about 3.2 s.
        If Not frmInpBox.Visible Then 'immer nur das erste der Collection anzeigen. Neu aufbauen wen noch schliessen
          c = colInpBox.Item(1)
          frmInpBox.Close()
          frmInpBox = New frmInputBox
          frmInpBox.showMsg(c)
          setMsgFrmTopmost(frmInpBox)
          aktTestCount = 0
        Else
          aktTestCount = aktTestCount + 1
          If aktTestCount >= testCountFast Then
            setMsgFrmTopmost(frmInpBox)
            aktTestCount = 0
          End If
        End If
        Exit Sub
      End If
    Catch ex As Exception

    End Try
    Try
      If colPlcMsg.Count > 0 Then
        Dim c As clsMsgBoxData
        If Not frmPlcMsg.Visible Then 'immer nur das erste der Collection anzeigen. Neu aufbauen wen noch schliessen
          c = colPlcMsg.Item(1)
          frmPlcMsg.Close()
          frmPlcMsg = New frmMsgBoxPlc
          frmPlcMsg.showPLCMsg(c)
          setMsgFrmTopmost(frmPlcMsg)
          aktTestCount = 0
        Else
          aktTestCount = aktTestCount + 1
          If aktTestCount >= testCountFast Then

            setMsgFrmTopmost(frmPlcMsg)
            aktTestCount = 0
          End If
        End If
        Exit Sub
      End If
    Catch ex As Exception

    End Try
    Try
      If colMsg.Count > 0 Then
        Dim c As clsMsgBoxData
        If Not frmMsg.Visible Then 'immer nur das erste der Collection anzeigen. Neu aufbauen wen noch schliessen
          c = colMsg.Item(1)
          frmMsg.Close()
          frmMsg = New frmMsgBox
          frmMsg.showMsg(c)
          setMsgFrmTopmost(frmMsg)
          aktTestCount = 0
        Else
          aktTestCount = aktTestCount + 1
          ' Ordinary messages are re-raised less often, every 50 ticks, about 20 s.
          If aktTestCount >= testCountLong Then
            setMsgFrmTopmost(frmMsg)
            aktTestCount = 0
          End If
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Shows the log form modally and disposes of it when it closes; always returns 1.
  ''' </summary>
  Public Function showLogdatei() As Long
    showLogdatei = 1
    Try
      Using tempForm As New frmLogdatei
        tempForm.ShowDialog()
      End Using
    Catch ex As Exception
    End Try
  End Function
End Class
