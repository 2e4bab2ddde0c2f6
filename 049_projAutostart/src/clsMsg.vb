''' <summary>
''' Drives a queue of pending messages and a periodic health check from a one-second Windows Forms
''' timer. Each tick shows the first queued message in a frmMsg owned by fAutostart and brings it
''' back to the front every few ticks. Once cStartup and res are ready, every eleventh tick also
''' samples the database file size, running time and two memory performance counters, folds them
''' into one status code regValCompress, and logs any change. On configurable intervals it then
''' queues a user prompt or writes a status line. add keeps at most one message queued; closeMsgForm
''' removes it, closes the form and, when the form reports OK and the message carried func 1, calls
''' cStartup.runRestart(True).
''' </summary>
Class clsMsg
    Private WithEvents tmr As New Windows.Forms.Timer
    Private colMsg As New Collection
    Private fMsg As frmMsg
    ''' <summary>
    ''' Base for runningTime and the cyclic restart check; set again on the first tick that passes
    ''' the readiness checks and by resetTimes.
    ''' </summary>
    Private startzeit As Date = Now
    ''' <summary>
    ''' Time of the last user prompt cycle; the countdown is measured from here.
    ''' </summary>
    Private msgDateTime As Date = Now
    Private statusMsgDateTime As Date = Now
    ''' <summary>
    ''' Tick counter that cycles 0..10; the checks below run only when it is 0, so about every 11
    ''' seconds.
    ''' </summary>
    Private testZykl As Integer = 0

    Public Sub New()
        Try
            tmr.Interval = 1000 '1s
            tmr.Enabled = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Restarts every interval clock and sets testZykl to 0 so the next ready tick runs the checks
    ''' at once; then drops the first queued message and closes its form.
    ''' </summary>
    Public Sub resetTimes()
        Try
            startzeit = Now
            msgDateTime = Now
            statusMsgDateTime = Now
            testZykl = 0
        Catch ex As Exception

        End Try

        Try
            closeMsgForm()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
        ' Stays True until the first tick that gets past the readiness checks, so running time
        ' counts from then rather than from construction.
        Static Dim restartStarted As Boolean = True
        ' Keeps a tick from re-entering while an earlier one is still inside this handler; every
        ' exit path below goes through endTick to clear it.
        Static Dim inTickInit As Boolean = False
        ' Ticks since the form was shown or last brought forward; after 6 ticks it is brought
        ' forward again.
        Static Dim counter As Int16 = 0
        ' These flags hold the last check results between check cycles, because they are only
        ' recomputed when testZykl is 0.
        Static Dim testMemCompressGreater As Boolean = False
        Static Dim zyklRestart As Boolean = False
        Static Dim testMemRestartInUse As Boolean = False
        Static Dim testMemRestartZeroPaged As Boolean = False

        Dim zeit As New TimeSpan
        Dim tmp As Int32

        If inTickInit Then Exit Sub
        inTickInit = True

        Try
            ' Message display runs on every tick, even before startup is ready.
            If colMsg.Count > 0 Then
                Dim md As clsMsg.clsMsgData = CType(colMsg.Item(1), clsMsg.clsMsgData)
                If fMsg Is Nothing Then
                    fMsg = New frmMsg(md.msg, md.title)
                    fMsg.Show(fAutostart)
                    ' Setting TopMost on and off raises the form above other windows without
                    ' leaving it permanently on top.
                    fMsg.TopMost = True
                    fMsg.TopMost = False
                    counter = 0
                Else
                    counter += CType(1, Int16)
                    If counter > 5 Then
                        counter = 0
                        fMsg.TopMost = True
                        fMsg.TopMost = False
                    End If
                End If
            End If
        Catch
        End Try

        Try
            ' Each GoTo skips all checks and does not advance testZykl, so the check cycle resumes
            ' from the same count once startup is ready.
            If cStartup Is Nothing Then GoTo endTick
            If cStartup.firstTime Then GoTo endTick
            If cStartup.restart Then GoTo endTick
            If res Is Nothing Then GoTo endTick

            If restartStarted Then
                startzeit = Now
                restartStarted = False
            End If
        Catch
        End Try

        Try
            ' testDatabaseSize is in millions of bytes; for example, 500 sets a limit of
            ' 500,000,000 bytes. A file size too large for Int32 makes the conversion throw,
            ' blanking fileSizeMDB and leaving the flag unchanged.
            If testDatabaseSize > 0 Then
                If cStartup.fProg <> "" Then
                    If testZykl = 0 Then
                        tmp = CType(getFileSize(cStartup.fProg), Int32)
                        fileSizeMDB = formatByte(tmp) & " (prog.mdb)   "
                        If tmp > testDatabaseSize * 1000000 Then
                            testMemCompressGreater = True
                        Else
                            testMemCompressGreater = False
                        End If
                    End If
                End If
            End If
        Catch
            fileSizeMDB = ""
        End Try

        Try
            If zyklischerRestartEveryHour > 0 Then
                If testZykl = 0 Then
                    ' Days are shown separately and only the Hours part follows; for example, 1
                    ' day 2 h 5 min gives "1" & sDays & " 2:05 " & sRunning.
                    zeit = Now - startzeit
                    runningTime = ""
                    If zeit.Days > 0 Then
                        runningTime = CType(zeit.Days, String) & sDays & " "
                    End If

                    If zeit.Minutes < 10 Then
                        runningTime = runningTime & CType(zeit.Hours, String) & ":0" & CType(zeit.Minutes, String) & " " & sRunning & "   "
                    Else
                        runningTime = runningTime & CType(zeit.Hours, String) & ":" & CType(zeit.Minutes, String) & " " & sRunning & "   "
                    End If

                    ' Compares total hours, so with zyklischerRestartEveryHour = 24, exactly 1 day
                    ' 0:00 already sets the flag.
                    If zeit.TotalHours >= zyklischerRestartEveryHour Then
                        zyklRestart = True
                    Else
                        zyklRestart = False
                    End If
                End If
            End If
        Catch
            runningTime = ""
        End Try

        Try
            If testZeroPaged > 0 Then
                If testZykl = 0 Then
                    ' A Static counter is created only once, on the first check that needs it.
                    ' NextValue is read twice, and the comparison uses the second reading.
                    Static Dim perfZeroPaged As New System.Diagnostics.PerformanceCounter("Memory", "Free & Zero Page List Bytes")
                    Try
                        memZeroPaged = formatByte(CType(perfZeroPaged.NextValue(), Int64)) & " " & sFreeZero & "    "
                    Catch
                        memZeroPaged = ""
                    End Try
                    ' The flag is set when free and zeroed page memory falls below testZeroPaged,
                    ' which is compared in bytes.
                    If perfZeroPaged.NextValue < testZeroPaged Then
                        testMemRestartZeroPaged = True
                    Else
                        testMemRestartZeroPaged = False
                    End If
                End If
            End If
        Catch
            memZeroPaged = ""
        End Try

        Try
            If testMemInUse > 0 Then
                If testZykl = 0 Then

                    Static Dim perfMemInUse As New System.Diagnostics.PerformanceCounter("Memory", "% Committed Bytes In Use")

                    Try
                        memInUse = CType(perfMemInUse.NextValue, Int32).ToString & sMemUse & "   "

                    Catch
                        memInUse = ""
                    End Try

                    ' The flag is set when the committed memory percentage exceeds testMemInUse.
                    If perfMemInUse.NextValue > testMemInUse Then
                        testMemRestartInUse = True
                    Else
                        testMemRestartInUse = False
                    End If
                End If
            End If
        Catch
            memInUse = ""
        End Try

        Try
            ' Later assignments win, so 3 beats 2 beats 1, and 4 is used only when no other flag
            ' is set. For example, compress plus in-use gives 3, zero-paged alone gives 4, and
            ' zero-paged with a cyclic restart gives 2.
            If testZykl = 0 Then
                regValCompress = 0
                If testMemCompressGreater Then regValCompress = 1
                If zyklRestart Then regValCompress = 2
                If testMemRestartInUse Then regValCompress = 3
                If testMemRestartZeroPaged Then
                    If regValCompress = 0 Then
                        regValCompress = 4
                    End If
                End If
            End If
        Catch
        End Try

        Try
            ' Starts at 0, so an initial state of 0 produces no log line; only real transitions
            ' pass this test.
            Static Dim regValCompressOld As Int16 = 0
            If regValCompressOld <> regValCompress Then
                Try
                    sWorkingSet = getWorkingSetStr(regValCompress)
                Catch
                End Try
                Try
                    ' Clearing first leaves closeMsgForm nothing to remove, so its func stays 0
                    ' and a state change never triggers a restart, even if the form reports OK.
                    colMsg.Clear()
                    closeMsgForm()
                Catch
                End Try
                If writeStatusToRegistry Then
                    Select Case regValCompress
                        ' State 4 is written to the registry only when restartZeroPaged is set;
                        ' every other state is always written.
                        Case 4
                            If restartZeroPaged Then writeKeyRegistry("Autostart", "CompressProgMDB", CType(regValCompress, String))
                        Case Else
                            writeKeyRegistry("Autostart", "CompressProgMDB", CType(regValCompress, String))
                    End Select

                End If
                Dim cs As String = ""
                ' Builds one log line per state change; state 0 names the state it came from.
                Select Case regValCompress
                    Case 0
                        cs = "!****   Reset State from " & CType(regValCompressOld, String)
                        msgboxComm(cs & "  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                    Case 1
                        cs = "!****   " & res.resStr("Die Datenbank sollte komprimiert werden!", clsResourceKeys.applText.ToString("DatabaseLimitHint"))
                        msgboxComm(cs & "  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                    Case 2
                        cs = "!****   " & res.resStr("Die Datenbank sollte komprimiert werden!", clsResourceKeys.applText.ToString("DatabaseLimitHint"))
                        msgboxComm(cs & "  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                    Case 3
                        cs = "!****   " & memInUse & "!" & res.resStr("Please restart your Computer!", clsResourceKeys.applText.ToString("RestartYourComputer"))
                        msgboxComm(cs & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                    Case 4
                        cs = "!****   " & memZeroPaged & "  **** " & res.resStr("Memory Limit reached!", clsResourceKeys.applText.ToString("MemoryLimitReached"))
                        msgboxComm(cs & "  " & memInUse & fileSizeMDB & runningTime & sWorkingSet, False)
                    Case Else
                        cs = "!****   " & res.resStr("Die Datenbank sollte komprimiert werden!", clsResourceKeys.applText.ToString("DatabaseLimitHint"))
                        msgboxComm(cs & "  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                End Select
                regValCompressOld = regValCompress
            End If
        Catch
        End Try

        Try
            If testZykl = 0 Then
                ' Any nonzero userMsgZyklusTime enables prompts; the value is an interval in
                ' minutes.
                If userMsgZyklusTime Then
                    zeit = Now - msgDateTime
                    If zeit.TotalMinutes >= userMsgZyklusTime Then
                        sCountdown = "Countdown 0:00 (" & regValCompress & ")   "
                    Else
                        ' Remaining time is shown as whole minutes and seconds; for example, an
                        ' interval of 30 with 12.5 minutes elapsed leaves 17.5 minutes, shown as
                        ' "Countdown 17:30".
                        Dim zeit2 As TimeSpan = msgDateTime.AddMinutes(userMsgZyklusTime) - Now
                        ' Pads seconds below 10 with a leading zero.
                        If zeit2.Seconds > 9 Then
                            sCountdown = "Countdown " & CInt(Int(zeit2.TotalMinutes)) & ":" & zeit2.Seconds & " (" & regValCompress & ")   "
                        Else
                            sCountdown = "Countdown " & CInt(Int(zeit2.TotalMinutes)) & ":0" & zeit2.Seconds & " (" & regValCompress & ")   "
                        End If
                    End If

                    If zeit.TotalMinutes >= userMsgZyklusTime Then
                        ' Only a nonzero status prompts. States 1 and 2 queue a question with func
                        ' 1, which closeMsgForm treats as restart on OK. State 3 queues a notice
                        ' with func 0. Other states are only logged.
                        If regValCompress Then
                            Try
                                sWorkingSet = getWorkingSetStr(regValCompress)
                            Catch
                            End Try
                            Try
                                Dim cs As String = ""
                                Select Case regValCompress
                                    Case 1, 2
                                        cs = res.resStr("Die Datenbank sollte komprimiert werden!" & vbCrLf & "Wollen Sie neu starten?", clsResourceKeys.applText.ToString("DatabaseLimit"))
                                        cMsg.add(cs, "", 1)
                                        msgboxComm("!**** MsgBox (" & CType(regValCompress, String) & ")  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                                    Case 3
                                        cs = memInUse & "!" & vbCrLf & res.resStr("Please restart your Computer!", clsResourceKeys.applText.ToString("RestartYourComputer"))
                                        cMsg.add(cs, "", 0)
                                        msgboxComm("!**** MsgBox (" & CType(regValCompress, String) & ")  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                                    Case Else
                                        msgboxComm("!**** Status (" & CType(regValCompress, String) & ")  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                                End Select
                            Catch
                            End Try
                            ' Resetting the status clock as well keeps a separate status line from
                            ' following right after the prompt.
                            msgDateTime = Now
                            statusMsgDateTime = Now
                        Else
                            ' With status 0 only the prompt clock restarts, so the countdown
                            ' starts over.
                            msgDateTime = Now
                        End If
                    End If
                Else
                    sCountdown = "  User Msg off (" & regValCompress & ")  "
                End If
            End If
        Catch
        End Try

        Try
            If testZykl = 0 Then
                ' Any nonzero statusMsgZyklusTime enables periodic status lines, at that interval
                ' in minutes.
                If statusMsgZyklusTime Then
                    zeit = Now - statusMsgDateTime
                    If zeit.TotalMinutes >= statusMsgZyklusTime Then
                        Try
                            sWorkingSet = getWorkingSetStr(regValCompress)
                        Catch
                        End Try
                        msgboxComm("!**** Status (" & CType(regValCompress, String) & ")  " & memInUse & "  " & memZeroPaged & fileSizeMDB & runningTime & sWorkingSet, False)
                        statusMsgDateTime = Now
                    End If
                End If
            End If
        Catch
        End Try

        ' Wraps after 10, so values 0..10 give one check cycle every 11 ticks.
        testZykl += 1
        If testZykl > 10 Then testZykl = 0

endTick:
        inTickInit = False

    End Sub

    ''' <summary>
    ''' Messages are keyed by their text, so a duplicate text is ignored. Any other message first
    ''' clears the queue and closes the current form; because the queue is empty by then, the old
    ''' message's func is not acted on. An empty title becomes "Startup".
    ''' </summary>
    Friend Sub add(ByVal msg As String, ByVal title As String, Optional ByVal func As Integer = 0)
        Try
            If Not colMsg.Contains(msg) Then
                Try
                    If colMsg.Count > 0 Then
                        colMsg.Clear()
                        closeMsgForm()
                    End If
                Catch
                End Try
                Dim mv As New clsMsg.clsMsgData
                mv.msg = msg
                mv.title = title
                mv.func = func
                If mv.title = "" Then mv.title = "Startup"
                colMsg.Add(mv, msg)
            End If
        Catch
        End Try

    End Sub

    Friend ReadOnly Property Count() As Integer
        Get
            ' Falls back to 0 if the collection cannot be read.
            Try
                Return colMsg.Count
            Catch
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reads func from the first queued message before removing it, then closes the form. OK is
    ''' read after Close, and only func 1 acts. Clearing fMsg lets the next tick show the next
    ''' queued message. With an empty queue func stays 0.
    ''' </summary>
    Friend Sub closeMsgForm()
        Dim func As Integer = 0
        Try
            If colMsg.Count > 0 Then
                Try
                    Dim md As clsMsg.clsMsgData = CType(colMsg.Item(1), clsMsg.clsMsgData)
                    func = md.func
                Catch
                End Try
                Try
                    colMsg.Remove(1)
                Catch
                End Try
            End If
        Catch
        End Try

        Try
            If Not fMsg Is Nothing Then

                Try
                    fMsg.Close()
                Catch
                End Try

                Try
                    If fMsg.OK Then
                        Select Case func
                            Case 1
                                cStartup.runRestart(True)
                        End Select
                    End If
                Catch
                End Try

                Try
                    fMsg = Nothing
                Catch
                End Try
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Holds one queued message: its text, its title and a func code, where 1 asks closeMsgForm to
    ''' restart when the form reports OK.
    ''' </summary>
    Public Class clsMsgData
        Friend msg As String = ""
        Friend title As String = ""
        Friend func As Integer = 0
    End Class
End Class
