' Monitors the TwinCAT ADS connection, polls PLC variables and pushes their values into UI
' controls, events or callbacks, and writes Boolean and Int32 arrays back to the PLC. pollingTask
' runs an endless loop: testAdsState checks the router and PLC state and decides on a reconnect,
' then each clsAdsConnData in colConnect is read and marshalled to the UI thread, where doUpdate
' applies the value. tmr_Tick repeats the state test on the UI side when cyclic connect is off and
' reports state and reconnect events. The shared adsErr flag gates reading, reporting and
' reconnecting throughout; adsErrOut raises it for selected ADS error codes and rate-limits
' messages.
Imports System.Drawing

Partial Public Class AdsConnection



    ''' <summary>
    ''' Returns True when a reconnect is needed: either the router runs but the client is not
    ''' connected, or the PLC is back in Run while adsErr is still set. This method only ever sets
    ''' adsErr, never clears it, so recovery relies on the reconnect path.
    ''' </summary>
    Private Function testAdsState() As Boolean
        Dim needReconnect As Boolean = False
        Dim stateTxt As String = ""
        testAdsState = False
        Try
            Try
                Dim routerState As TwinCAT.Ads.AmsRouterState = AdsClient.RouterState
                ' Both states start at Stop on every call and are only raised below, so a failure
                ' at any step leaves them at Stop or ERROR rather than a stale Run.
                TCState = enumADSState.Stop
                PLCState = enumADSState.Stop
                If routerState = TwinCAT.Ads.AmsRouterState.Start Then
                    TCState = enumADSState.Run
                    If Not AdsClient.IsConnected Then
                        adsErr = True
                        needReconnect = True
                        stateTxt = "ADS in run and not connected"
                    Else
                        Try
                            Dim plcStateInfo As TwinCAT.Ads.StateInfo
                            Dim readResult As TwinCAT.Ads.AdsErrorCode = AdsClient.TryReadState(plcStateInfo)
                            If readResult = TwinCAT.Ads.AdsErrorCode.NoError Then
                                Try
                                    ' Copies the PLC's own ADS state across enum types by
                                    ' underlying value; it is guarded separately because that
                                    ' value may not fit enumADSState.
                                    PLCState = plcStateInfo.AdsState
                                Catch ex As Exception
                                End Try
                                If Not (plcStateInfo.AdsState = TwinCAT.Ads.AdsState.Run) Then
                                    adsErr = True
                                    stateTxt = "PLC not in Run (ADS-State:" & plcStateInfo.AdsState.ToString & ")"
                                Else
                                    PLCState = enumADSState.Run
                                    ' The PLC is running again while the error flag is still set,
                                    ' so a reconnect is requested to resume reading.
                                    If adsErr Then needReconnect = True
                                    stateTxt = "PLC in Run (" & plcStateInfo.AdsState.ToString & ")"
                                End If
                            Else
                                PLCState = enumADSState.ERROR
                                adsErr = True
                                stateTxt = "PLC not in Run (TryRead:" & readResult.ToString & ")"
                            End If
                        Catch ex As Exception
                            adsErr = True
                            stateTxt = "Error TryRead: " & ex.Message
                        End Try
                    End If
                Else
                    adsErr = True
                    stateTxt = "Router not in Run (" & routerState.ToString & ")"
                End If
            Catch ex As Exception
                adsErr = True
                stateTxt = "Error read Router State: " & ex.Message
            End Try
        Catch ex As Exception
            adsErr = True
            stateTxt = "Error testAdsState:" & ex.Message
        End Try

        ' Builds the status text: on error it prefers adsConnectErr, set when the client could not
        ' be created, over the address and caller text.
        Try
            If adsErr Then
                If adsConnectErr = "" Then
                    adsRunningState = "NOK => " & caller & " " & adsAmsNetId & ":" & adsPortNr & "  " & stateTxt
                Else
                    adsRunningState = adsConnectErr & "  " & stateTxt
                End If
            Else
                adsRunningState = "OK => " & caller & " " & adsAmsNetId & ":" & adsPortNr & " System: " & TCState.ToString & "  PLC: " & PLCState.ToString & "  " & adsConnectErr & "  " & stateTxt
            End If
        Catch ex As Exception
        End Try
        Return needReconnect
    End Function

    ''' <summary>
    ''' Never returns, so it must run on its own thread; the client is created lazily once, and a
    ''' creation failure is shown but the loop still starts.
    ''' </summary>
    Private Sub pollingTask()
        Try
            If AdsClient Is Nothing Then AdsClient = New TwinCAT.Ads.TcAdsClient
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
            MsgBox(adsConnectErr, vbSystemModal, Nothing)
        End Try
        While (True)
            Try
                ' While in error the loop waits an extra second per cycle and skips all reads, so
                ' a lost PLC is retried about every 1.3 s instead of flooding it.
                If testAdsState() Then reConnect()
                If adsErr Then System.Threading.Thread.Sleep(1000)
            Catch ex As Exception
                adsErr = True
            End Try

            Try
                If adsErr <> True Then
                    Dim bufTag As Object
                    Dim result As Int64

                    bufTag = Nothing

                    result = 0

                    ' Each variable is read in turn with 20 ms between reads and 300 ms after the
                    ' whole list; with 10 entries a cycle takes roughly 10 × 20 + 300 = 500 ms
                    ' plus read time.
                    For Each obj As clsAdsConnData In colConnect
                        Try
                            ' Only a zero result counts as success; on any other result the entry
                            ' keeps its previous data and no UI update is sent.
                            result = ReadFromPLC(obj.varName, bufTag, True)
                            If result = 0 Then
                                obj.data = bufTag
                                ' Control.Invoke runs the callback on the UI thread and blocks
                                ' this loop until it has finished, so slow UI handlers lengthen
                                ' the polling cycle.
                                Dim MyArray(0) As Object
                                MyArray(0) = obj
                                If Not (rootForm Is Nothing) Then
                                    rootForm.Invoke(myCallbackInvoke, MyArray)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            System.Threading.Thread.Sleep(20)
                        Catch ex As Exception
                        End Try
                    Next
                End If

            Catch ex As Exception
            End Try
            Try
                System.Threading.Thread.Sleep(300)
            Catch ex As Exception
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Applies one polled value to its target according to connectType and always returns 1; every
    ''' exception is swallowed so one bad entry cannot stop the caller.
    ''' </summary>
    Public Function doUpdate(ByVal cData As Object) As Integer
        doUpdate = 1
        Try
            ' Passing Nothing is used as a connect request with adsNetId and adsPortNr instead of
            ' an update.
            If cData Is Nothing Then
                Try
                    AdsClient.Connect(adsNetId, adsPortNr)
                Catch ex As Exception
                    adsErr = True
                End Try
                Exit Function
            End If

            Try
                Dim obj As clsAdsConnData = CType(cData, clsAdsConnData)

                If obj Is Nothing Then
                    msgboxComm("Error colUpdate....", True)
                    Exit Function
                End If
                Try
                    ' Entries that have not been read yet carry no data and are skipped.
                    If obj.data Is Nothing Then Exit Function
                Catch ex As Exception
                End Try

                Select Case obj.connectType
                    Case clsAdsConnData.enumAdsConnectType.CallByName
                        If obj.ctrl Is Nothing Then Exit Function
                        Try
                            Dim methode As String
                            methode = obj.propName
                            If methode <> "" Then
                                Select Case methode
                                    Case "Text"
                                        Dim bufTxt As String
                                        bufTxt = obj.data.ToString
                                        ' Writes only when the text differs, so unchanged values
                                        ' trigger no property set.
                                        If bufTxt <> obj.ctrl.Text Then obj.ctrl.Text = bufTxt
                                    Case "Visible"
                                        Dim bufBool As Boolean
                                        ' The value goes through its string form, so "True",
                                        ' "False" or numeric strings such as "1" convert; anything
                                        ' else throws and is swallowed by the outer handler.
                                        bufBool = CType(obj.data.ToString, Boolean)
                                        If bufBool = obj.ctrl.Visible Then
                                        Else
                                            obj.ctrl.Visible = bufBool
                                        End If
                                    Case "Enabled"
                                        ' Only a real Boolean value is honoured; data of any other
                                        ' type disables the control.
                                        If obj.data.GetType.Name = "Boolean" Then
                                            Dim bufBool As Boolean
                                            bufBool = CType(obj.data.ToString, Boolean)
                                            If bufBool = obj.ctrl.Enabled Then
                                            Else
                                                obj.ctrl.Enabled = bufBool
                                            End If
                                        Else
                                            Dim bufBool As Boolean
                                            bufBool = False
                                            If bufBool = obj.ctrl.Enabled Then
                                            Else
                                                obj.ctrl.Enabled = bufBool
                                            End If
                                        End If
                                    Case "Image"
                                        Dim bufName As String = obj.data.ToString
                                        Dim okFlg As Boolean = False
                                        If bufName <> "" Then
                                            ' Image names are relative to the Bilder folder under
                                            ' appPath; a missing file is handled like an empty
                                            ' name and clears the image.
                                            bufName = appPath & "\Bilder\" & bufName
                                            If IO.File.Exists(bufName) Then okFlg = True
                                        End If

                                        If okFlg = True Then
                                            Try
                                                ' Tag holds the path last applied, so the same name
                                                ' on the next poll does nothing; for example,
                                                ' "a.png" twice loads the file once.
                                                Select Case bufName
                                                    Case obj.ctrl.Tag
                                                    Case Else
                                                        ' The previous image is fetched before the new one
                                                        ' is set and disposed only afterwards, so the
                                                        ' control never points at a disposed image.
                                                        Dim oldImg As IDisposable = TryCast(CallByName(obj.ctrl, obj.propName, CallType.Get), IDisposable)
                                                        CallByName(obj.ctrl, obj.propName, CallType.Set, System.Drawing.Image.FromFile(bufName))
                                                        obj.ctrl.Tag = bufName
                                                        If oldImg IsNot Nothing Then oldImg.Dispose()
                                                End Select
                                            Catch ex As Exception
                                                ' On a failed load Tag becomes "-1", which never
                                                ' equals a path, so the load is retried on the next
                                                ' update.
                                                obj.ctrl.Tag = "-1"
                                            End Try
                                        Else
                                            Try
                                                Select Case bufName
                                                    Case obj.ctrl.Tag
                                                    Case Else
                                                        Dim nullBmp As System.Drawing.Image = Nothing
                                                        CallByName(obj.ctrl, obj.propName, CallType.Set, nullBmp)
                                                        ' Recording the name after clearing lets repeated
                                                        ' missing names skip the clear; "-2" marks a failed
                                                        ' clear so it is retried.
                                                        obj.ctrl.Tag = bufName
                                                End Select
                                            Catch ex As Exception
                                                obj.ctrl.Tag = "-2"
                                            End Try
                                        End If
                                    Case "BackColor"
                                        Try
                                            ' Only boxed Int32 values are accepted; another
                                            ' numeric type such as a Short is reported as a type
                                            ' error, not converted.
                                            If obj.data.GetType.ToString = "System.Int32" Then
                                                Dim bufData As Integer = 0
                                                bufData = CType(obj.data, Integer)
                                                ' Zero leaves the colour unchanged; 1 to 167 is
                                                ' taken as a KnownColor value, -1 as Transparent,
                                                ' and any other number as a Win32 colour with red in
                                                ' the low byte, so 255 gives pure red.
                                                If bufData <> 0 Then
                                                    Dim newColor As Color = Color.White
                                                    If bufData >= 1 And bufData <= 167 Then
                                                        Dim aNewColor As KnownColor = Nothing
                                                        aNewColor = CType(bufData, KnownColor)
                                                        newColor = Color.FromKnownColor(aNewColor)
                                                    Else
                                                        If bufData = -1 Then
                                                            newColor = Color.Transparent
                                                        Else
                                                            newColor = ColorTranslator.FromWin32(bufData)
                                                        End If
                                                    End If
                                                    If newColor <> obj.ctrl.BackColor Then obj.ctrl.BackColor = newColor
                                                End If
                                            Else
                                                msgboxComm("TypError colUpdate BackColor " & obj.key & "  Var:" & obj.varName & " => Typ " & obj.data.GetType.ToString, True)
                                            End If
                                        Catch ex As Exception
                                            msgboxComm(ex, "Error colUpdate BackColor " & obj.varName, True)
                                        End Try
                                        Try
                                            ' The second control mirrors the first control's
                                            ' colour even when applying the new colour failed, so
                                            ' both stay in step.
                                            If obj.ctrl2 Is Nothing Then
                                            Else
                                                obj.ctrl2.BackColor = obj.ctrl.BackColor
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Case "BackForeColor"
                                        Try
                                            If obj.data.GetType.ToString = "System.Int32" Then
                                                Dim bufData As Integer = 0
                                                bufData = CType(obj.data, Integer)
                                                ' Same colour rules as BackColor; the fore colour is
                                                ' set from ContrastForeColor of the resulting back
                                                ' colour only when the value is non-zero.
                                                If bufData <> 0 Then
                                                    Dim newColor As Color = Color.White
                                                    If bufData >= 1 And bufData <= 167 Then
                                                        Dim aNewColor As KnownColor = Nothing
                                                        aNewColor = CType(bufData, KnownColor)
                                                        newColor = Color.FromKnownColor(aNewColor)
                                                    Else
                                                        If bufData = -1 Then
                                                            newColor = Color.Transparent
                                                        Else
                                                            newColor = ColorTranslator.FromWin32(bufData)
                                                        End If
                                                    End If
                                                    If newColor <> obj.ctrl.BackColor Then obj.ctrl.BackColor = newColor
                                                    Try
                                                        obj.ctrl.ForeColor = ContrastForeColor(obj.ctrl.BackColor)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            Else
                                                msgboxComm("TypError colUpdate BackColor " & obj.key & "  Var:" & obj.varName & " => Typ " & obj.data.GetType.ToString, True)
                                            End If
                                        Catch ex As Exception
                                            msgboxComm(ex, "Error colUpdate BackColor " & obj.varName, True)
                                        End Try
                                        Try
                                            ' Both colours are mirrored to the second control so
                                            ' it shows the same colour pair.
                                            If obj.ctrl2 Is Nothing Then
                                            Else
                                                obj.ctrl2.BackColor = obj.ctrl.BackColor
                                                obj.ctrl2.ForeColor = obj.ctrl.ForeColor
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Case Else
                                        ' Any other property name is set by late binding with the
                                        ' raw value; type mismatches fail silently via the
                                        ' surrounding handler.
                                        CallByName(obj.ctrl, obj.propName, CallType.Set, obj.data)
                                End Select
                            End If
                        Catch ex As Exception
                        End Try
                    Case clsAdsConnData.enumAdsConnectType.FireEvent
                        ' Event and callback modes pass the entry's user handle along with the
                        ' value, so one handler can serve many variables.
                        RaiseEvent update(obj.UserUpdateHandle, obj.data)
                    Case clsAdsConnData.enumAdsConnectType.UpdateCallback
                        obj.callBack(obj.UserUpdateHandle, obj.data)
                    Case clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
                        obj.callBackEx(obj.UserUpdateHandleEx, obj.data)
                    Case clsAdsConnData.enumAdsConnectType.None
                        ' Same late-bound set as the default case above, but a failure here is
                        ' reported with the control and property names.
                        If obj.ctrl Is Nothing Then Exit Function

                        If obj.propName <> "" Then
                            Try
                                CallByName(obj.ctrl, obj.propName, CallType.Set, obj.data)
                            Catch ex As Exception
                                Try
                                    msgboxComm(ex, "Error colUpdate Control:" & obj.ctrl.Name & "  Prop:" & obj.propName, True)
                                Catch ex2 As Exception
                                End Try
                            End Try
                        End If
                    Case clsAdsConnData.enumAdsConnectType.PLCErr
                        If obj.tbRows Is Nothing Then
                        Else
                        End If

                End Select

            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Runs on the UI thread; the static flag drops a tick that arrives while a previous tick is
    ''' still running, and stopTmr suspends all work.
    ''' </summary>
    Private Sub tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        Static _reentryGuard As Boolean = False
        If stopTmr Then Exit Sub
        If _reentryGuard Then Exit Sub
        _reentryGuard = True
        Try
            ' When cyclic connect is on, the state test is skipped here and the state event
            ' reports whatever values TCState and PLCState already hold.
            If _cyclicConnect Then
            Else
                Try
                    If testAdsState() Then reConnect()

                Catch ex As Exception
                    adsErr = True
                End Try
            End If
            RaiseEvent TwinCATAdsState(TCState, PLCState)
        Catch ex As Exception
        End Try
        Try
            ' A pending reconnect notification is raised only once the error flag is clear and
            ' then reset; while the error persists the flag stays set and is checked again on each
            ' tick.
            If flagReconnect Then
                If adsErr = True Then
                Else
                    RaiseEvent reConnectAds()
                    flagReconnect = False
                End If
            End If
        Catch ex As Exception
        End Try
        _reentryGuard = False
    End Sub

    ''' <summary>
    ''' The silent flag is taken from adsErr as it was on entry, before this call may raise it
    ''' below.
    ''' </summary>
    Private Sub adsErrOut(ByVal funcTxt As String, ByVal SPSVarName As String, ByVal symType As String, Optional ByVal e As Exception = Nothing)
        Dim silent As Boolean
        silent = Not adsErr
        Try
            If Not e Is Nothing Then
                Dim ErrorCode As Integer
                ErrorCode = 0

                Dim buf() As String
                ' The second word of the exception message is parsed as a hex error code; for a
                ' message whose second word is "0x745" this gives 1861, which is in the stopping
                ' range. A non-hex word throws and is ignored.
                buf = e.Message.Split(" "c)

                If buf.GetUpperBound(0) >= 1 Then
                    ErrorCode = Convert.ToInt32(buf(1), 16)
                    If ErrorCode > 0 Then
                        Select Case ErrorCode
                            ' Codes up to 28, from 1861 upward, and 1799 and 1802 set adsErr,
                            ' which halts reading in pollingTask until the state test recovers.
                            Case Is <= 28, Is >= 1861, 1799, 1802
                                If Not adsErr Then
                                    adsErr = True
                                    If flagADSDebug > 0 Then
                                        msgboxComm(caller & " ads communication Stoped because of error: 0x" & Hex(ErrorCode) & "  " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState, True)
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            Dim adsAdr As String = "   "
            Try
                ' The address shown uses the configured NetId, or the client's own NetId when none
                ' is configured.
                If adsNetId <> "" Then
                    adsAdr = adsAdr & adsNetId & ":" & adsPort
                Else
                    adsAdr = adsAdr & getAdsClientNetId() & ":" & adsPort
                End If
            Catch ex As Exception
            End Try

            ' At most 11 messages are shown: at errCount 10 one more is shown and the count
            ' becomes 11, then every later call returns early. This method only increments the
            ' counter.
            If errCount > 10 Then
                Exit Sub
            Else
                errCount = errCount + 1
            End If

            If e Is Nothing Then
                msgboxComm(" Error " & funcTxt & " PLCVar:" & SPSVarName & "  Typ:" & symType & adsAdr, silent)
            Else
                msgboxComm(e, " Error " & funcTxt & " PLCVar:" & SPSVarName & "  Typ:" & symType & adsAdr, silent)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes a Boolean array into a PLC symbol starting at a byte offset; it returns 0 on success
    ''' and 1 when not running, when the symbol is missing, or on an overflow or write error.
    ''' </summary>
    Friend Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal offset As Int64, ByVal bool() As System.Boolean, Optional ByVal silent As Boolean = False) As Int64
        Dim pSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim varType As String = "ADST_VOID"
        WriteToPLC = 1

        If isRunning = False Then Exit Function
        Try
            If TwinCATVersion = 3 Then
                ' For TwinCAT 3 a leading dot means a global variable, so ".bStart" becomes
                ' GVLName & ".bStart".
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            Try
                ' A failed symbol lookup is treated the same as a missing symbol, and silent
                ' suppresses the message.
                pSymbol = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                pSymbol = Nothing
            End Try
            If pSymbol Is Nothing Then
                If silent = True Then
                    Exit Function
                Else
                    msgboxComm("Symbol not found ! Var:" & SPSVarName, True)
                    Exit Function
                End If
            End If

            Try
                ' The type description is assembled only for error messages; the "ADST_VOID"
                ' default stays when the symbol info cannot be read.
                varType = pSymbol.Datatype.ToString
                varType = varType & "/" & pSymbol.Type.ToString
                varType = varType & "/" & pSymbol.Size.ToString
                varType = varType & "/" & pSymbol.Name.ToString
            Catch ex As Exception
            End Try

            ' One byte per Boolean is assumed: a 8-byte symbol takes 5 values at offset 3 (5 + 3 =
            ' 8) but rejects offset 4 (9 > 8).
            If pSymbol.Size >= (bool.GetLongLength(0) + offset) Then
                ' The offset is added to the symbol's index offset, so it is in bytes, not array
                ' elements.
                AdsClient.WriteAny(pSymbol.IndexGroup, pSymbol.IndexOffset + offset, bool)
                Return 0
            Else
                adsErrOut("WriteBool() OverWrite", SPSVarName, varType.ToString)
                Exit Function
            End If
        Catch ex As Exception
            adsErrOut("WriteBool()", SPSVarName, varType.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as the Boolean overload, with an additional check that the symbol's data type is
    ''' ADST_INT32.
    ''' </summary>
    Friend Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal offset As Int64, ByVal int() As System.Int32, Optional ByVal silent As Boolean = False) As Int64
        Dim pSymbol As TwinCAT.Ads.ITcAdsSymbol
        Dim varType As String = "ADST_VOID"
        WriteToPLC = 1


        If isRunning = False Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If

            Try
                pSymbol = AdsClient.ReadSymbolInfo(SPSVarName)
            Catch ex As Exception
                pSymbol = Nothing
            End Try
            If pSymbol Is Nothing Then
                If silent = True Then
                    Exit Function
                Else
                    msgboxComm("Symbol not found ! Var:" & SPSVarName, True)
                    Exit Function
                End If
            End If
            Try
                varType = pSymbol.Datatype.ToString
                varType = varType & "/" & pSymbol.Type.ToString
                varType = varType & "/" & pSymbol.Size.ToString
                varType = varType & "/" & pSymbol.Name.ToString
            Catch ex As Exception
            End Try

            If pSymbol.Datatype = TwinCAT.Ads.AdsDatatypeId.ADST_INT32 Then
                ' Four bytes per element: a 40-byte symbol takes 10 values at offset 0, but at
                ' offset 4 needs 44 bytes and is rejected.
                If pSymbol.Size >= (int.GetLongLength(0) * 4 + offset) Then
                    AdsClient.WriteAny(pSymbol.IndexGroup, pSymbol.IndexOffset + offset, int)
                    Return 0
                Else
                    adsErrOut("WriteInt32() OverWrite", SPSVarName, varType.ToString)
                End If
            Else
                ' A symbol with any other data type is reported and not written, leaving the
                ' return value at 1.
                adsErrOut("Wrong Type WriteInt32()", SPSVarName, varType.ToString)
            End If
        Catch ex As Exception
            adsErrOut("WriteInt32()", SPSVarName, varType.ToString, ex)
        End Try
    End Function
End Class
