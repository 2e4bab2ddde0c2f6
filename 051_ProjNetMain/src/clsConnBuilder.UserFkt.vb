' Turns user-function commands into actions and gathers the helper calls the rest of the program
' makes on this class. handleFkt splits a "~"-separated command into an evUserFktArgs and passes
' it to res.fireFktButtonEvent. The evUserFkt handler routes each command by name to a show
' method, to shutDown, or to one of five reusable external error-list forms. Other members write
' to the PLC through cAds, reuse one numeric-input dialog in touch mode, look up cached settings
' in dicSetRes, read message texts from msgRows, and log assembly load and resolve events to the
' Windows event log. Most members discard exceptions and return a default value instead.
Imports C1.Win.C1Report

Imports C1.C1Report
Imports ProjStyleIcons.projIcons

Partial Public Class clsConnBuilder

    '' PLC Error List

    Public Function handleFkt(fkt As String) As Long
        Dim f1 As Long


        Dim rpts As String = ""
        Try

            Dim fktSplit() As String
            Dim e As New clsFormRes.evUserFktArgs
            ' Split on "~": "System-Extern~ShowError2~p~n" gives fktName "Extern", subFktName
            ' "ShowError2", path "p" and parameter "n". Missing trailing parts leave those fields
            ' at their defaults.
            fktSplit = fkt.Split("~")
            ' Replace removes every "System-" in the first part, not just a leading one.
            e.fktName = Replace(fktSplit(0), "System-", "")
            If fktSplit.GetUpperBound(0) > 0 Then e.subFktName = fktSplit(1)
            If fktSplit.GetUpperBound(0) > 1 Then e.path = fktSplit(2)
            If fktSplit.GetUpperBound(0) > 2 Then e.parameter = fktSplit(3)
            ' buttonUp must be True, or the evUserFkt handler returns without acting.
            e.buttonUp = True
            e.doResize = True

            Try
                res.fireFktButtonEvent(e)

            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

        Return f1
    End Function
    Private Sub clsConnBuilder_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles Me.evUserFkt
        Try
            ' Only button-up events are acted on, so a press never triggers an action twice.
            If e.buttonUp = False Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ' fktName must match exactly and is case-sensitive. Names that are not listed fall to
            ' Case Else and do nothing.
            Select Case e.fktName
                Case "Application"
                    If e.subFktName = "ShutDown" Then shutDown()
                Case "Language"
                    showLanguage()
                Case "Logdatei"
                    showLogdatei()

                Case "Login"
                    'System-Login~Show()'
                    showLogin()
                Case "SPS-Fehler"
                    If e.subFktName = "Show" Then showPlcErrList()
                Case "Anlagenstatus"
                    If e.subFktName = "Show" Then showAnlagenstatus()

                Case "Achs-Hand"
                    If e.subFktName = "Show" Then showAchshand()
                Case "NCI-Kanal"
                    If e.subFktName = "Show" Then showNCIKanal()
                Case "SPS-HandTree"
                    If e.subFktName = "Show" Then showHandTree()
                ' Maschdat and Maschkonst open the same view, and so do Watch and WatchTree below.
                Case "Maschdat"
                    If e.subFktName = "Show" Then showMachine()
                Case "Maschkonst"
                    If e.subFktName = "Show" Then showMachine()
                Case "Teileverfolgung"
                    If e.subFktName = "Show" Then
                        showTeileverfolgung(1)
                    ElseIf e.subFktName.StartsWith("Show") Then
                        showTeileverfolgung(e.subFktName.Substring(4))
                    End If

                Case "Watch"
                    If e.subFktName = "Show" Then showWatchList("")
                Case "WatchTree"
                    If e.subFktName = "Show" Then showWatchList("")
                Case "Maschine"
                    If e.subFktName = "Show" Then show()
                Case "Extern"
                    ' handled is set before subFktName is checked, so every Extern command counts
                    ' as handled, even one that opens nothing.
                    e.handled = True
                    Try
                        If e.subFktName.StartsWith("ShowError") Then
                            Try
                                ' "ShowError" is nine characters long, so Substring(9, 1) reads
                                ' only the next character. "ShowError3" selects 3, and
                                ' "ShowError12" selects 1. A non-digit gives Val = 0, which does
                                ' nothing. Plain "ShowError" throws here and the exception is
                                ' caught.
                                Select Case CShort(Val(e.subFktName.Substring(9, 1)))
                                    Case 0
                                    Case 1
                                        Try
                                            ' The Static form lives for the whole process. Each
                                            ' slot 1 to 5 keeps its own window, which is reused
                                            ' and refilled with the new path and name on every
                                            ' call. Digits 6 to 9 match no case.
                                            Static fErrList As frmExternErrorList = Nothing
                                            If fErrList Is Nothing Then fErrList = New frmExternErrorList
                                            fErrList.errorPath = e.path
                                            fErrList.errorName = e.parameter
                                            fErrList.showErrorList()
                                            showFrm(fErrList, "")
                                        Catch ex As Exception

                                        End Try
                                    Case 2
                                        Try
                                            Static fErrList2 As frmExternErrorList = Nothing
                                            If fErrList2 Is Nothing Then fErrList2 = New frmExternErrorList
                                            fErrList2.errorPath = e.path
                                            fErrList2.errorName = e.parameter
                                            fErrList2.showErrorList()
                                            showFrm(fErrList2, "")
                                        Catch ex As Exception

                                        End Try
                                    Case 3
                                        Try
                                            Static fErrList3 As frmExternErrorList = Nothing
                                            If fErrList3 Is Nothing Then fErrList3 = New frmExternErrorList
                                            fErrList3.errorPath = e.path
                                            fErrList3.errorName = e.parameter
                                            fErrList3.showErrorList()
                                            showFrm(fErrList3, "")
                                        Catch ex As Exception

                                        End Try
                                    Case 4
                                        Try
                                            Static fErrList4 As frmExternErrorList = Nothing
                                            If fErrList4 Is Nothing Then fErrList4 = New frmExternErrorList
                                            fErrList4.errorPath = e.path
                                            fErrList4.errorName = e.parameter
                                            fErrList4.showErrorList()
                                            showFrm(fErrList4, "")
                                        Catch ex As Exception

                                        End Try
                                    Case 5
                                        Try
                                            Static fErrList5 As frmExternErrorList = Nothing
                                            If fErrList5 Is Nothing Then fErrList5 = New frmExternErrorList
                                            fErrList5.errorPath = e.path
                                            fErrList5.errorName = e.parameter
                                            fErrList5.showErrorList()
                                            showFrm(fErrList5, "")
                                        Catch ex As Exception

                                        End Try
                                End Select

                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception

                    End Try
                Case Else
            End Select
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes each loaded assembly's full name and code base as an Error entry to the "Application"
    ''' log, under the application title as the source.
    ''' </summary>
    Private Sub MYAssemblyLoad(sender As Object, e As AssemblyLoadEventArgs)
        Dim msg As String
        msg = "MyAssemblyLoad:" & vbNewLine
        Try
            msg = msg & e.LoadedAssembly.FullName & "  " & e.LoadedAssembly.CodeBase

            '  make sure string is not longer than 32K chars
            If msg.Length > 30000 Then msg = msg.Substring(0, 30000) & "..."
            ' The source is created on first use. Any failure here or in the write is discarded,
            ' so loading continues either way.
            If Not EventLog.SourceExists(My.Application.Info.Title) Then
                EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If
            EventLog.WriteEntry(My.Application.Info.Title, msg, EventLogEntryType.Error, 0, CType(0, Int16))
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Logs the failed name but returns Nothing on every path, so it never supplies an assembly and
    ''' the runtime's normal failure follows.
    ''' </summary>
    Private Function MYAssemblyResolve(sender As Object, e As ResolveEventArgs) As System.Reflection.Assembly
        Dim myAssembly As System.Reflection.Assembly = Nothing
        Dim msg As String
        msg = "MyAssemblyResolve:" & vbNewLine
        Try
            msg = msg & e.Name()
            ' The test runs on the lowered message, so any name containing ".resources" in any
            ' case returns before logging, which keeps resource lookups out of the log.
            If msg.ToLower.Contains(".resources") Then Return myAssembly
            '  make sure string is not longer than 32K chars
            If msg.Length > 30000 Then msg = msg.Substring(0, 30000) & "..."
            If Not EventLog.SourceExists(My.Application.Info.Title) Then
                EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If
            EventLog.WriteEntry(My.Application.Info.Title, msg, EventLogEntryType.Error, 0, CType(0, Int16))
        Catch ex As Exception

        End Try
        Return myAssembly
    End Function

    Public Function WriteToPLC(ByVal SPSVarName As String, ByVal value As Object) As Long
        Dim f1 As Long

        Try

            ' The third argument is always False here. If cAds throws, the caller gets 0, the
            ' default of f1.
            f1 = cAds.WriteToPLC(SPSVarName, value, False)

        Catch ex As Exception

        End Try
        Return f1
    End Function

    ''' <summary>
    ''' Opens the numeric-input dialog only when the box is enabled and flagOnlyTouch is set. In
    ''' every other case the text is left unchanged and False is returned.
    ''' </summary>
    Public Overridable Function textBoxInput(ByVal t As TextBox) As Boolean
        textBoxInput = False
        Try
            If t.Enabled = True Then
                If flagOnlyTouch Then
                    ' One dialog is created lazily and shared by both overloads, so its state
                    ' carries over from call to call.
                    If fNumInput Is Nothing Then fNumInput = New frmNumInput
                    fNumInput.Value = t.Text
                    ' ok is reset before each showing, so a confirmation left from an earlier
                    ' input cannot be taken as this one.
                    fNumInput.ok = False
                    fNumInput.ShowDialog()
                    If fNumInput.ok Then
                        t.Text = fNumInput.Value
                        textBoxInput = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same flow as the TextBox overload, without the Enabled check. str changes only when the
    ''' dialog is confirmed.
    ''' </summary>
    Public Overridable Function textBoxInput(ByRef str As String) As Boolean
        textBoxInput = False
        Try
            If flagOnlyTouch Then
                If fNumInput Is Nothing Then fNumInput = New frmNumInput
                fNumInput.Value = str
                fNumInput.ok = False
                fNumInput.ShowDialog()
                If fNumInput.ok Then
                    str = fNumInput.Value
                    textBoxInput = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function readAppRegistry(ByVal path As String, ByVal key As String) As String
        Try
            readAppRegistry = readOptionRegistry(path, key)
        Catch ex As Exception
            ' Any registry error reads as "", so a missing key and a failure look the same to the
            ' caller.
            readAppRegistry = ""
        End Try

    End Function


    Public Function writeAppRegistry(ByVal path As String, ByVal key As String, ByVal value As String) As Long
        Try
            writeAppRegistry = writeOptionRegistry(path, key, value)
        Catch ex As Exception
            ' On an exception the result is 1. Otherwise it is whatever writeOptionRegistry
            ' returns.
            writeAppRegistry = 1
        End Try

    End Function

    ''' <summary>
    ''' Saves resources, lets an optional hook delay the shutdown, then asks the user and on Ok
    ''' starts a Windows shutdown and exits the application.
    ''' </summary>
    Public Sub shutDown()
        Dim shutDownTime As Integer = 15
        Static flag As Integer = 0
        Dim zeit As Long
        Try
            res.saveResourceDB(True)

            ' State machine on flag. In state 0 the hook returns a delay: below 15 it leaves the
            ' loop with 15 seconds. At 15 or more it starts a timer (state 1). In state 1 the hook
            ' is polled until it returns a negative value (reset to 15) or the delay has passed.
            ' Example: the hook returns 30, so it is polled for up to 30000 ms and the shutdown is
            ' scheduled with "/t 30".
            Do
                If Not preCallFunction_ShutDown Is Nothing Then
                    Select Case flag
                        Case 0
                            shutDownTime = preCallFunction_ShutDown()
                            If shutDownTime < 15 Then
                                shutDownTime = 15
                                flag = 0
                            Else
                                zeit = GetTickCount
                                flag = 1
                            End If
                        Case 1
                            If preCallFunction_ShutDown() < 0 Then
                                shutDownTime = 15
                                flag = 0
                            Else
                                ' GetTickCount is in milliseconds, which is why the delay in
                                ' seconds is multiplied by 1000.
                                If GetTickCount - zeit > shutDownTime * 1000 Then flag = 0
                            End If
                    End Select
                Else
                    flag = 0
                End If
            Loop While flag <> 0

            Dim ret As MsgBoxResult
            Dim rpts As String
            rpts = resStr("Shut down?")
            ret = MsgBox(rpts, MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, projSettings("ProjectName"))
            ' On Cancel nothing more happens, but resources have already been saved and the hook
            ' has already run.
            If ret = MsgBoxResult.Ok Then
                Process.Start("shutdown", "/s /t " & shutDownTime)

                ' raiseApplicationEnd is skipped when closing is already under way, so
                ' end-of-application handlers run only once.
                If isClosing = False Then
                    raiseApplicationEnd()
                End If
                Application.Exit()

            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Returns the cached instance for the name, or Nothing when the name is unknown. Lookup errors
    ''' are reported through cLog.
    ''' </summary>
    Public Function getSettings(ByVal settingName As String) As clsMySettings
        getSettings = Nothing
        Try

            If dicSetRes.ContainsKey(settingName) Then
                getSettings = dicSetRes.Item(settingName)
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error getSettings " & settingName, True)
            getSettings = Nothing
        End Try
    End Function

    Public Function reloadSettings(ByVal settingName As String) As clsMySettings
        reloadSettings = Nothing
        Try

            If dicSetRes.ContainsKey(settingName) Then
                reloadSettings = dicSetRes.Item(settingName)
                ' Reload refreshes the cached object in place, so every holder of this instance
                ' sees the reloaded values.
                reloadSettings.Reload()
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error reloadSettings " & settingName, True)
            reloadSettings = Nothing
        End Try
    End Function

    Public Sub fireUserTextEvent(ByVal userText As String, ByVal parameter As String)
        Try

            ' Any exception thrown by a handler reaches this Try and is discarded, so the caller
            ' never sees it.
            RaiseEvent userText(userText, parameter)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub firechangeMaschdatValue(ByVal filename As String, ByVal parameter As String)
        Try

            RaiseEvent changeMaschdatValue(filename, parameter)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' defaultText is overwritten only when the dialog is confirmed. A closed dialog or an error
    ''' returns Cancel with the text unchanged.
    ''' </summary>
    Public Function inputBoxModal(ByVal owner As Form, ByVal prompt As String, ByRef defaultText As String, ByVal title As String) As MsgBoxResult
        inputBoxModal = MsgBoxResult.Cancel
        Try
            Dim f As New frmInputModal(prompt, defaultText, title, False, "", "")
            ' Without an owner the dialog is shown unowned rather than failing.
            If owner Is Nothing Then
                f.ShowDialog()
            Else
                f.ShowDialog(owner)
            End If
            If f.OK Then
                defaultText = f.txtInput1.Text
                inputBoxModal = MsgBoxResult.Ok
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns Ok only when the dialog reports OK. Every other outcome, including an error, gives
    ''' Cancel.
    ''' </summary>
    Public Function MsgBoxModal(ByVal owner As Form, ByVal prompt As String, ByVal title As String) As MsgBoxResult
        MsgBoxModal = MsgBoxResult.Cancel
        Try
            Dim f As New frmMsg(prompt, title)
            If owner Is Nothing Then
                f.ShowDialog()
            Else
                f.ShowDialog(owner)
            End If
            If f.OK Then
                MsgBoxModal = MsgBoxResult.Ok
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function updateCallback(ByVal userId As Integer, ByVal data As Object) As Integer
        updateCallback = 0
        Try
            ' Only userId 1 is handled: a True value is written back to plcLiveVarResp. False,
            ' unknown ids and data that cannot convert write nothing, and the result is always 0.
            Select Case userId
                Case 1
                    Dim b As Boolean = False
                    b = Convert.ToBoolean(data)
                    If b Then
                        cAds.WriteToPLC(plcLiveVarResp, b, False)
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Function

    Public ReadOnly Property Multitouch() As Integer
        Get
            Return flagMultiTouch
        End Get
    End Property

    ''' <summary>
    ''' msgId is a zero-based index into msgRows. With 10 rows, msgId 9 returns row 9 and 10 returns
    ''' False. A negative id passes the Count test, throws on indexing, and is caught, leaving both
    ''' texts blank.
    ''' </summary>
    Public Function getErrMsg(ByVal msgId As Integer, ByRef bereich As String, ByRef meldetext As String) As Boolean
        getErrMsg = False
        Try
            bereich = ""
            meldetext = ""

            If Not msgRows Is Nothing Then
                If msgRows.Count > msgId Then
                    Dim row As DataRow
                    row = msgRows(msgId)
                    Dim rpts As String = ""
                    Try
                        ' A missing or unreadable Bereich column leaves bereich blank but still
                        ' counts as found.
                        rpts = row.Item("Bereich").ToString
                    Catch ex As Exception
                        rpts = ""
                    End Try
                    bereich = rpts
                    Try
                        rpts = row.Item("Meldetext").ToString
                        If rpts <> "" Then
                            ' Sets res.resName to "PLCMsg" before translating, and leaves it set
                            ' after this call. An empty Meldetext is not translated.
                            res.resName = "PLCMsg"
                            rpts = res.resStr(rpts, clsResourceKeys.cellText)
                        End If
                    Catch ex As Exception
                        rpts = ""
                    End Try
                    meldetext = rpts
                    getErrMsg = True
                End If
            End If
        Catch ex As Exception
            bereich = ""
            meldetext = ""
        End Try
    End Function

End Class
