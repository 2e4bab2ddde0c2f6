' Applies values coming from the ADS link to WinForms controls or hands them on to events and
' callbacks, watches the connection on a timer, reports ADS errors, and writes Boolean or Int32
' arrays into PLC symbols. doUpdate is driven by a clsAdsConnData record whose connectType selects
' how its data is delivered, and a Nothing argument turns the call into a connect attempt.
' tmr_Tick and adsErrOut share the adsErr flag: adsErrOut raises it for certain error codes, and
' tmr_Tick raises reConnectAds only once it is clear again. The WriteToPLC overloads resolve the
' symbol first, check that the array fits and report failures through adsErrOut.
Imports TwinCAT.Ads

Partial Public Class clsADS


    ''' <summary>
    ''' The result is set to 1 at the start and not changed anywhere below, so callers get the same
    ''' value from every exit path.
    ''' </summary>
    Public Function doUpdate(ByVal cData As Object) As Int32
        doUpdate = 1
        Try
            ' A Nothing argument carries no data and is used as a request to (re)connect with the
            ' stored net id and port. A failed connect only raises adsErr, which tmr_Tick and
            ' adsErrOut then observe.
            If cData Is Nothing Then
                Try
                    ads.Connect(Me.adsNetId, Me.adsPortNr)
                Catch ex As Exception
                    Me.adsErr = True
                End Try
                Exit Function
            End If
        Catch ex As Exception
        End Try

        Try
            ' This is an implicit conversion, so an argument of any other type throws here and is
            ' swallowed by the outer Catch, leaving the call without effect.
            Dim adsData As clsAdsConnData = cData
            If adsData Is Nothing Then
                msgboxComm("Error colUpdate....", True)
                Exit Function
            End If
            Try
                ' A record without data is ignored, so none of the branches below need to handle a
                ' Nothing value.
                If adsData.data Is Nothing Then Exit Function
            Catch ex As Exception
            End Try

            Try
            Catch ex As Exception
            End Try

            ' connectType decides the delivery. CallByName and None write to a control property,
            ' FireEvent raises update, and the two callback kinds call the stored delegate with
            ' their own handle.
            Select Case adsData.connectType
                Case clsAdsConnData.enumAdsConnectType.CallByName
                    If Not adsData.ctrl Is Nothing Then
                        Try
                            If adsData.propName <> "" Then
                                Select Case adsData.propName
                                    Case "Text"
                                        Dim adsValue As String = ""
                                        If adsValue <> adsData.ctrl.Text Then adsData.ctrl.Text = adsValue
                                    Case "Visible"
                                        ' The value is converted through its string form, so a
                                        ' Boolean arrives as "True" or "False" before conversion
                                        ' back. Comparing with the current value first avoids
                                        ' needless property writes and repaints.
                                        Dim adsValue As Boolean = adsData.data.ToString
                                        If adsValue <> adsData.ctrl.Visible Then adsData.ctrl.Visible = adsValue
                                    Case "Enabled"
                                        ' Only a real Boolean can enable the control. Data of any
                                        ' other type always disables it.
                                        If adsData.data.GetType().Name = "Boolean" Then
                                            Dim adsValue As Boolean = adsData.data.ToString
                                            If adsValue <> adsData.ctrl.Enabled Then adsData.ctrl.Enabled = adsValue
                                        Else
                                            Dim adsValue As Boolean = False
                                            If adsValue <> adsData.ctrl.Enabled Then adsData.ctrl.Enabled = adsValue
                                        End If
                                    Case "Image"
                                        Dim adsValue As String = adsData.data.ToString
                                        Dim workVar As Boolean = False
                                        ' An empty name is never prefixed, so it always ends in
                                        ' the branch that clears the image. A name is looked up
                                        ' under the Bilder folder beneath appPath.
                                        If adsValue <> "" Then
                                            adsValue = appPath & "\Bilder\" & adsValue
                                            If IO.File.Exists(adsValue) Then
                                                workVar = True
                                            End If
                                        End If
                                        If workVar = True Then
                                            Try
                                                ' Tag remembers the last applied path, so an
                                                ' unchanged path does not reload the file on every
                                                ' update.
                                                Select Case adsValue
                                                    Case adsData.ctrl.Tag
                                                        ' alt Image gleich neuem lassen
                                                    Case Else
                                                        ' The old image is fetched before the new one is set
                                                        ' and disposed only afterwards, so the control never
                                                        ' holds a disposed image.
                                                        Dim oldImg As IDisposable = TryCast(CallByName(adsData.ctrl, adsData.propName, CallType.Get), IDisposable)
                                                        CallByName(adsData.ctrl, adsData.propName, CallType.Set, Image.FromFile(adsValue))
                                                        adsData.ctrl.Tag = adsValue
                                                        If oldImg IsNot Nothing Then oldImg.Dispose()
                                                End Select
                                            Catch ex As Exception
                                                ' If loading fails, Tag becomes a value that no path
                                                ' can match, so the next update with the same name
                                                ' tries the file again.
                                                adsData.ctrl.Tag = "-1"
                                            End Try
                                        Else
                                            Try
                                                Select Case adsValue
                                                    Case adsData.ctrl.Tag
                                                        ' alt Image gleich neuem lassen
                                                    Case Else
                                                        Dim bild As Image = Nothing
                                                        CallByName(adsData.ctrl, adsData.propName, CallType.Set, bild)
                                                        ' Storing the missing or empty name in Tag means
                                                        ' repeated updates with the same name do not clear
                                                        ' the image again.
                                                        adsData.ctrl.Tag = adsValue
                                                End Select
                                            Catch ex As Exception
                                                adsData.ctrl.Tag = "-2"
                                            End Try
                                        End If
                                    Case "BackColor"
                                        Try
                                            ' Only Int32 data is accepted. Any other type produces
                                            ' a type message naming the key, variable and actual
                                            ' type.
                                            If adsData.data.GetType().ToString = "System.Int32" Then
                                                Dim myCol As Int32 = 0
                                                myCol = adsData.data
                                                ' A value of 0 leaves the colour unchanged. Values 1
                                                ' to 167 are taken as KnownColor enumeration values,
                                                ' and -1 gives Transparent. Anything else is read as
                                                ' a Win32 colour with red in the low byte: 16711680
                                                ' (0x00FF0000) gives blue, and 255 gives red. Values
                                                ' from 1 to 167 never reach FromWin32, so 100
                                                ' selects a KnownColor rather than a dark red.
                                                If myCol <> 0 Then
                                                    Dim c As Color = Color.White
                                                    If myCol >= 1 And myCol <= 167 Then
                                                        c = Color.FromKnownColor(myCol)
                                                    Else
                                                        If myCol = -1 Then
                                                            c = Color.Transparent
                                                        Else
                                                            c = ColorTranslator.FromWin32(myCol)
                                                        End If
                                                    End If
                                                    If c <> adsData.ctrl.BackColor Then adsData.ctrl.BackColor = c
                                                End If
                                            Else
                                                msgboxComm("TypError colUpdate BackColor " & adsData.key & "  Var:" & adsData.varName & " => Typ " & adsData.data.GetType().ToString, True)
                                            End If
                                        Catch ex As Exception
                                            msgboxComm(ex, "Error colUpdate BackColor " & adsData.varName)
                                        End Try
                                        Try
                                            ' ctrl2 always copies ctrl's colour afterwards, even
                                            ' when the colour was not changed or the conversion
                                            ' failed.
                                            If Not adsData.ctrl2 Is Nothing Then adsData.ctrl2.BackColor = adsData.ctrl.BackColor
                                        Catch ex As Exception
                                        End Try
                                    Case "BackForeColor"
                                        Try
                                            If adsData.data.GetType().ToString = "System.Int32" Then
                                                Dim myCol As Int32 = 0
                                                myCol = adsData.data
                                                ' The colour is decoded exactly as in the BackColor
                                                ' case. In addition, the fore colour is recomputed
                                                ' by ContrastForeColor from the resulting back
                                                ' colour whenever the value is not 0.
                                                If myCol <> 0 Then
                                                    Dim c As Color = Color.White
                                                    If myCol >= 1 And myCol <= 167 Then
                                                        c = Color.FromKnownColor(myCol)
                                                    Else
                                                        If myCol = -1 Then
                                                            c = Color.Transparent
                                                        Else
                                                            c = ColorTranslator.FromWin32(myCol)
                                                        End If
                                                    End If
                                                    If c <> adsData.ctrl.BackColor Then adsData.ctrl.BackColor = c
                                                    Try
                                                        adsData.ctrl.ForeColor = ContrastForeColor(adsData.ctrl.BackColor)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            Else
                                                msgboxComm("TypError colUpdate BackColor " & adsData.key & "  Var:" & adsData.varName & " => Typ " & adsData.data.GetType().ToString, True)
                                            End If
                                        Catch ex As Exception
                                            msgboxComm(ex, "Error colUpdate BackColor " & adsData.varName)
                                        End Try
                                        Try
                                            ' The second control copies both colours from the
                                            ' first, so the pair always looks the same.
                                            If Not adsData.ctrl2 Is Nothing Then
                                                adsData.ctrl2.BackColor = adsData.ctrl.BackColor
                                                adsData.ctrl2.ForeColor = adsData.ctrl.ForeColor
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Case Else
                                        ' Any other property name is set late-bound with the raw
                                        ' data. Failures, such as a type mismatch, are swallowed
                                        ' by the surrounding Catch.
                                        CallByName(adsData.ctrl, adsData.propName, CallType.Set, adsData.data)
                                End Select
                            End If
                        Catch ex As Exception
                        End Try
                        Exit Function
                    End If
                Case clsAdsConnData.enumAdsConnectType.FireEvent
                    RaiseEvent update(adsData.UserUpdateHandle, adsData.data)
                Case clsAdsConnData.enumAdsConnectType.UpdateCallback
                    adsData.callBack(adsData.UserUpdateHandle, adsData.data)
                Case clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
                    adsData.callBackEx(adsData.UserUpdateHandleEx, adsData.data)
                Case clsAdsConnData.enumAdsConnectType.None
                    If Not adsData.ctrl Is Nothing Then
                        If adsData.propName <> "" Then
                            Try
                                ' Unlike the CallByName branch, this generic set reports a failure
                                ' and names the control and the property.
                                CallByName(adsData.ctrl, adsData.propName, CallType.Set, adsData.data)
                            Catch exSub As Exception
                                Try
                                    msgboxComm(exSub, "Error colUpdate Control:" & adsData.ctrl.Name & "  Prop:" & adsData.propName)
                                Catch ex As Exception
                                End Try
                            End Try
                        End If
                        Exit Function
                    End If
                Case clsAdsConnData.enumAdsConnectType.PLCErr
                    If Not adsData.tbRows Is Nothing Then
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Function

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        ' Static keeps this flag across ticks on this instance, so a tick arriving while the
        ' previous one still runs returns at once.
        Static isRunning As Boolean ' Semaphore um Doppel Aufruf der Funktion zu vermeiden
        ' This check comes before the flag is set, so stopping the timer never leaves isRunning
        ' stuck at True.
        If Me.stopTmr Then Exit Sub
        If isRunning Then
            Exit Sub
        Else
            isRunning = True
        End If
        Try
            If Not Me.conZyklus Then ' konZyklusAn entspricht enable Boolen nicht
                Try
                    ' The state is only polled when conZyklus is off. A True result from
                    ' testAdsState triggers reConnect, and an exception marks the link as failed.
                    If testAdsState() Then
                        reConnect()
                    End If
                Catch ex As Exception
                    Me.adsErr = True
                End Try
            End If
            ' The state event fires on every tick that gets this far, whether or not a reconnect
            ' happened.
            RaiseEvent TwinCATAdsState(TCState, PLCState)
        Catch ex As Exception
        End Try
        Try
            ' A pending reconnect is announced only after adsErr has been cleared, and only once,
            ' because the flag is reset right after the event.
            If Me.flagReconnect Then
                If Not Me.adsErr Then
                    RaiseEvent reConnectAds()
                    Me.flagReconnect = False
                End If
            End If
        Catch ex As Exception
        End Try
        ' Both blocks above swallow their exceptions, so this reset is always reached once the
        ' flag has been set.
        isRunning = False
    End Sub

    Private Sub adsErrOut(ByVal funcTxt As String, SPSVarName As String, symType As String, Optional e As Exception = Nothing)
        Try
            If Not e Is Nothing Then
                Dim errCode As Integer = 0
                ' The error code is taken as hexadecimal from the second space-separated word of
                ' the message. For example, a second word 0x70A parses to 1802. A message with
                ' fewer than two words skips the check, and a word that is not hex throws into the
                ' Catch below, so the message is still reported.
                Dim errTeil() As String = e.Message.Split(" ")
                If (errTeil.GetUpperBound(0) < 1) Then
                Else
                    errCode = Convert.ToInt32(errTeil(1), 16)
                    If errCode > 0 Then
                        If errCode <= 28 Or errCode >= 1861 Or _
                            errCode = 1799 Or errCode = 1802 Then ' Fehler Para Out off range// timmeout//Server not connected // connection Lost // adsComment.....
                            ' adsErr is set only on the change from False to True, so the debug
                            ' message appears once per failure rather than once per error.
                            If Not Me.adsErr Then
                                Me.adsErr = True
                                If flagADSDebug > 0 Then
                                    msgboxComm(caller & " ads communication Stoped because of error: 0x" & Hex(errCode) & "  " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState, True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            Dim tcv As String = "   "
            Try
                ' The address in the message uses the configured net id, or the client's own net
                ' id when none is set.
                If adsNetId <> "" Then
                    tcv &= adsNetId & ":" & adsPort
                Else
                    tcv &= getAdsClientNetId() & ":" & adsPort
                End If
            Catch ex2 As Exception
            End Try
            ' After errCount has gone past 10, errors are no longer shown. Nothing in this code
            ' resets the counter, so later errors stay silent.
            If Me.errCount > 10 Then
                Exit Sub
            Else
                Me.errCount += 1
            End If
            If e Is Nothing Then
                msgboxComm(" Error " & funcTxt & " PLCVar:" & SPSVarName & "  Typ:" & symType & tcv, True)
            Else
                msgboxComm(e, " Error " & funcTxt & " PLCVar:" & SPSVarName & "  Typ:" & symType & tcv)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 only when the write was issued. Every other outcome, including isRunning being
    ''' off, returns 1.
    ''' </summary>
    Friend Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal offset As Long, ByVal bool() As Boolean, Optional ByVal silent As Boolean = False) As Long
        Dim symInfo As ITcAdsSymbol
        Dim symType As String = "ADST_VOID"
        WriteToPLC = 1
        If isRunning Then
            Try
                ' On TwinCAT 3 a name starting with a dot is put under GVLName, so ".bStart"
                ' becomes GVLName & ".bStart".
                If TwinCATVersion = 3 Then
                    If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
                End If
                Try
                    ' A failed lookup is treated like a missing symbol. With silent set, the call
                    ' returns 1 without any message.
                    symInfo = ads.ReadSymbolInfo(SPSVarName)
                Catch ex As Exception
                    symInfo = Nothing
                End Try
                If symInfo Is Nothing Then
                    If silent Then Exit Function
                    Dim msgTxt As String = "Symbol not found ! Var:" & SPSVarName
                    msgboxComm(msgTxt, True)
                    Exit Function
                End If
                Try
                    ' The text is built step by step as Datatype/Type/Size/Name, so if a later
                    ' part throws, the parts already added still appear in error messages.
                    symType = symInfo.Datatype.ToString
                    symType = symType & "/" & symInfo.Type.ToString
                    symType = symType & "/" & symInfo.Size.ToString
                    symType = symType & "/" & symInfo.Name.ToString
                Catch ex As Exception
                End Try
                ' Each Boolean counts as one byte, and offset is in bytes. A 10-byte symbol at
                ' offset 4 takes 6 values (10 >= 6 + 4) and refuses 7. Unlike the Int32 overload,
                ' the symbol's data type is not checked.
                If symInfo.Size >= bool.GetLongLength(0) + offset Then
                    ' The write goes straight to the symbol's index group and offset, moved on by
                    ' the byte offset, so no handle is created.
                    ads.WriteAny(symInfo.IndexGroup, symInfo.IndexOffset + offset, bool)
                    WriteToPLC = 0
                Else
                    adsErrOut("WriteBool() OverWrite", SPSVarName, symType.ToString, Nothing)
                    Exit Function
                End If
            Catch ex As Exception
                ' Exceptions from the write go to adsErrOut, which may raise adsErr depending on
                ' the parsed code.
                adsErrOut("WriteBool()", SPSVarName, symType.ToString, ex)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes an Int32 array into a symbol at a byte offset and returns 0 only on success.
    ''' As in the Boolean overload, the array must fit into the symbol from offset on.
    ''' </summary>
    Friend Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal offset As Long, ByVal int() As Integer, Optional ByVal silent As Boolean = False) As Long
        ' The flow matches the Boolean overload: prefixing, lookup, the silent option and the type
        ' text all behave the same.
        Dim symInfo As ITcAdsSymbol
        Dim symType As String = "ADST_VOID"
        WriteToPLC = 1
        If isRunning Then
            Try
                If TwinCATVersion = 3 Then
                    If SPSVarName.StartsWith(".") Then SPSVarName = GVLName & SPSVarName
                End If
                Try
                    symInfo = ads.ReadSymbolInfo(SPSVarName)
                Catch ex As Exception
                    symInfo = Nothing
                End Try
                If symInfo Is Nothing Then
                    If silent Then Exit Function
                    Dim msgTxt As String = "Symbol not found ! Var:" & SPSVarName
                    msgboxComm(msgTxt, True)
                    Exit Function
                End If
                Try
                    symType = symInfo.Datatype.ToString
                    symType = symType & "/" & symInfo.Type.ToString
                    symType = symType & "/" & symInfo.Size.ToString
                    symType = symType & "/" & symInfo.Name.ToString
                Catch ex As Exception
                End Try
                ' The symbol must report ADST_INT32. Any other type is refused before anything is
                ' written, and the reason is passed to adsErrOut.
                If symInfo.Datatype = AdsDatatypeId.ADST_INT32 Then
                    ' Each element takes 4 bytes and offset stays in bytes. A 40-byte symbol at
                    ' offset 8 takes 8 elements (32 + 8 = 40), but not 9.
                    If symInfo.Size >= int.GetLongLength(0) * 4 + offset Then
                        ads.WriteAny(symInfo.IndexGroup, symInfo.IndexOffset + offset, int)
                        WriteToPLC = 0
                    Else
                        adsErrOut("WriteInt32() OverWrite", SPSVarName, symType.ToString, Nothing)
                    End If
                Else
                    adsErrOut("Wrong Type WriteInt32()", SPSVarName, symType.ToString, Nothing)
                End If
            Catch ex As Exception
                ' As with Boolean writes, exceptions are reported through adsErrOut together with
                ' the collected type text, and the result stays 1.
                adsErrOut("WriteInt32()", SPSVarName, symType.ToString, ex)
            End Try
        End If
    End Function

End Class
