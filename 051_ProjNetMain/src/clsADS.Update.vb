' Applies values coming from the PLC connection to the user interface, and writes Boolean or Int32
' arrays back into PLC symbols. doUpdate takes a connection record and branches on its connect
' type: it sets a control property (with special handling for text, captions, visibility, enable
' state, images and colors), raises the update event, calls a callback, or passes the record to
' the error list. A Nothing argument instead starts a connect attempt. The timer tick polls the
' connection state when not in cyclic mode, reports the state by event, and raises a reconnect
' event after a flagged reconnect once adsErr is clear. Write failures and exceptions go through
' adsErrOut, which can set the shared adsErr flag and stops logging once errCount passes 10.
Imports TwinCAT
Imports TwinCAT.Ads
Imports AxADSOCXLib
Imports ADSOCXLib

Partial Public Class clsADS


#Region "allg. Prozeduren"


#End Region

    ''' <summary>
    ''' Init Beschreiben der änderungen im kolUpdate in die TextBoxen/Edits usw
    ''' </summary> 
    Public Function doUpdate(ByVal cData As Object) As Int32
        ' The return value is set to 1 here and nothing else in this function changes it, so every
        ' branch returns 1.
        doUpdate = 1

        Try
            ' A Nothing argument means a connect request: Connect is called with the stored net id
            ' and port. A failure only sets adsErr and does not propagate.
            If cData Is Nothing Then
                Try
                    ads.Connect(adsNetId, adsPortNr)
                Catch ex As Exception
                    adsErr = True
                End Try
                Exit Function
            End If
        Catch
        End Try

        Try
            Dim data As clsAdsConnData

            ' Object is converted to clsAdsConnData by implicit conversion. Any other type throws,
            ' and the outer empty Catch ends the call without a message.
            data = cData
            If data Is Nothing Then
                cBuild.msgBoxComm("Error colUpdate....", True)
                Exit Try
            End If

            Try
                ' Returning here also keeps the ToString calls further down from being reached
                ' with a Nothing value.
                If data.data Is Nothing Then
                    ' wird gerufen wenn neu verbunden werden soll
                    Exit Function
                End If
            Catch
            End Try

            Try
                ' A history entry is written only when flagADSDebug is positive and the error list
                ' exists. Errors while building the text are swallowed so the update itself still
                ' runs.
                If flagADSDebug > 0 Then
                    If cErrorList IsNot Nothing Then cErrorList.addHistory("ADS Debug", "ADS-Update Refresh ID:" & data.key & "  Var:" & data.varName & " Res:" & data.resourceName & _
                            "  Ref:" & data.refresh & "  Data:'" & data.data.ToString & "'  Hdl:" & data.hdlConnect, 1)

                End If
            Catch
            End Try


            ' Each record is handled by exactly one branch. Types not listed here fall through
            ' without any action.
            Select Case data.connectType

                ' ******************************************************************'
                ' Update durch Control und Prop '
                ' hier wird anhand des PropName das Control gesetzt Zum Beispiel '
                ' Label1.Text = data.data '
                ' ******************************************************************

                Case clsAdsConnData.enumAdsConnectType.CallByName
                    If data.ctrl IsNot Nothing Then
                        Try

                            ' With an empty propName no property is set, and the Exit Try below
                            ' still ends the call.
                            If data.propName <> "" Then
                                Select Case data.propName

                                    Case "Text"
                                        ' The raw value goes through readLoc before the
                                        ' comparison. Text is assigned only when it differs, so a
                                        ' repeated value causes no property write.
                                        Dim newText As String = modLanguage.readLoc(data.data.ToString)
                                        If newText <> data.ctrl.Text Then
                                            data.ctrl.Text = newText
                                        End If

                                    Case "SplitCaption"
                                        Dim cap As String
                                        cap = modLanguage.readLoc(data.data.ToString)
                                        adsSetCaption(data.ctrl, cap)

                                    Case "Visible"
                                        Dim visible As Boolean
                                        ' The string form of the value is converted to Boolean by
                                        ' VB rules, so strings such as "True" or "False" work.
                                        ' Other text throws and is ignored by the surrounding
                                        ' Catch.
                                        visible = data.data.ToString
                                        If visible <> data.ctrl.Visible Then
                                            data.ctrl.Visible = visible
                                        End If
                                    Case "Enabled"
                                        ' A real Boolean sets Enabled directly. Any other type is
                                        ' passed as text to cUser.getEnabledAccess, whose result
                                        ' decides the enabled state.
                                        If data.data.GetType.Name = "Boolean" Then
                                            Dim enabled As Boolean
                                            enabled = data.data.ToString
                                            If enabled <> data.ctrl.Enabled Then
                                                data.ctrl.Enabled = enabled
                                            End If
                                        Else
                                            Dim enabled As Boolean
                                            enabled = cUser.getEnabledAccess(data.data.ToString)
                                            If enabled <> data.ctrl.Enabled Then
                                                data.ctrl.Enabled = enabled
                                            End If
                                        End If

                                    Case "Image"
                                        Dim pathPicture As String
                                        Dim checkPath As Boolean = False
                                        ' Image values are file names relative to the Bilder
                                        ' folder under appPath. An empty name or a file that does
                                        ' not exist leads to the clearing branch below.
                                        pathPicture = data.data.ToString
                                        If pathPicture <> "" Then
                                            pathPicture = appPath & "\Bilder\" & pathPicture
                                            If IO.File.Exists(pathPicture) Then
                                                checkPath = True
                                            End If
                                        End If
                                        If checkPath Then
                                            Try
                                                ' Tag holds the last path applied, so the file is
                                                ' loaded only when the path changes. The old image
                                                ' is read before the new one is set and disposed
                                                ' only afterwards, so the control never shows a
                                                ' disposed image.
                                                If pathPicture <> data.ctrl.Tag Then
                                                    Dim oldImg As IDisposable = TryCast(CallByName(data.ctrl, data.propName, CallType.Get), IDisposable)
                                                    CallByName(data.ctrl, data.propName, CallType.Set, Image.FromFile(pathPicture))
                                                    data.ctrl.Tag = pathPicture
                                                    If oldImg IsNot Nothing Then oldImg.Dispose()
                                                End If
                                            Catch ex As Exception
                                                ' After a failed load or set, Tag becomes "-1",
                                                ' which matches no real path, so the next update
                                                ' with the same value tries again.
                                                data.ctrl.Tag = "-1"
                                            End Try
                                        Else
                                            Try
                                                ' Without a usable file the property is set to
                                                ' Nothing and Tag takes the empty or missing path. A
                                                ' repeated identical value then does nothing, and a
                                                ' failure stores "-2".
                                                If pathPicture <> data.ctrl.Tag Then
                                                    Dim pic As Image = Nothing
                                                    CallByName(data.ctrl, data.propName, CallType.Set, pic)
                                                    data.ctrl.Tag = pathPicture
                                                End If
                                            Catch ex As Exception
                                                data.ctrl.Tag = "-2"
                                            End Try
                                        End If

                                    Case "BackColor"

                                        Try
                                            ' Only Int32 values are accepted, and zero leaves the
                                            ' color unchanged. Values 1 to 167 are cast to
                                            ' KnownColor and -1 gives Transparent. Anything else
                                            ' goes through ColorTranslator.FromWin32, which reads
                                            ' the low byte as red, so 255 gives pure red.
                                            If data.data.GetType.ToString = "System.Int32" Then
                                                Dim val As Integer = 0
                                                val = data.data
                                                If val <> 0 Then
                                                    Dim newColor As Color = Color.White
                                                    If (val >= 1 And val <= 167) Then
                                                        Dim knownCol As KnownColor = 0
                                                        knownCol = val
                                                        newColor = Color.FromKnownColor(knownCol)
                                                    Else
                                                        If val = -1 Then
                                                            newColor = Color.Transparent
                                                        Else
                                                            newColor = ColorTranslator.FromWin32(val)
                                                        End If
                                                    End If
                                                    If newColor <> data.ctrl.BackColor Then
                                                        data.ctrl.BackColor = newColor
                                                    End If
                                                End If
                                            Else
                                                cBuild.msgBoxComm("TypError colUpdate BackColor " & data.key & "  Var:" & data.varName & " => Typ " & data.data.GetType.ToString)
                                            End If
                                        Catch ex As Exception
                                            cBuild.msgBoxComm(ex, "Error colUpdate BackColor " & data.varName)
                                        End Try
                                        ' ctrl2 copies the first control's resulting back color,
                                        ' even when the value was zero or rejected.
                                        Try
                                            If data.ctrl2 IsNot Nothing Then
                                                data.ctrl2.BackColor = data.ctrl.BackColor
                                            End If
                                        Catch
                                        End Try

                                    ' Uses the same color mapping as BackColor. When the value is
                                    ' not zero, ForeColor is then recomputed from the new back
                                    ' color by modPublic.ContrastForeColor. The type error message
                                    ' here also reads "BackColor".
                                    Case "BackForeColor"
                                        Try
                                            If data.data.GetType.ToString = "System.Int32" Then
                                                Dim val As Integer = 0
                                                val = data.data
                                                If val <> 0 Then
                                                    Dim newColor As Color = Color.White
                                                    If (val >= 1 And val <= 167) Then
                                                        Dim knownCol As KnownColor = 0
                                                        knownCol = val
                                                        newColor = Color.FromKnownColor(knownCol)
                                                    Else
                                                        If val = -1 Then
                                                            newColor = Color.Transparent
                                                        Else
                                                            newColor = ColorTranslator.FromWin32(val)
                                                        End If
                                                    End If
                                                    If newColor <> data.ctrl.BackColor Then
                                                        data.ctrl.BackColor = newColor
                                                    End If
                                                    Try
                                                        data.ctrl.ForeColor = modPublic.ContrastForeColor(data.ctrl.BackColor)
                                                    Catch
                                                    End Try
                                                End If
                                            Else
                                                cBuild.msgBoxComm("TypError colUpdate BackColor " & data.key & "  Var:" & data.varName & " => Typ " & data.data.GetType.ToString)
                                            End If
                                        Catch ex As Exception
                                            cBuild.msgBoxComm(ex, "Error colUpdate BackColor " & data.varName)
                                        End Try


                                        ' ctrl2 copies both colors from the first control after
                                        ' the mapping above.
                                        Try
                                            If data.ctrl2 IsNot Nothing Then
                                                data.ctrl2.BackColor = data.ctrl.BackColor
                                                data.ctrl2.ForeColor = data.ctrl.ForeColor
                                            End If
                                        Catch
                                        End Try


                                    Case Else
                                        ' Any other property name is set by late binding with the
                                        ' raw value. An unknown property or a value of the wrong
                                        ' type throws and is ignored by the Catch around this
                                        ' Select.
                                        CallByName(data.ctrl, data.propName, CallType.Set, data.data)
                                End Select
                            End If
                        Catch
                        End Try
                        ' Exit Try leaves the outer block and so ends the call. Without a control,
                        ' this Case simply ends.
                        Exit Try
                    End If

                    ' ********************************************'
                    ' fire Event '
                    ' ********************************************

                Case clsAdsConnData.enumAdsConnectType.FireEvent
                    ' Subscribers of the update event get the user handle and the value; no
                    ' control is touched.
                    RaiseEvent update(data.UserUpdateHandle, data.data)
                    ' ********************************************'
                    ' callBack Event '
                    ' ********************************************

                Case clsAdsConnData.enumAdsConnectType.UpdateCallback
                    ' The callback runs synchronously on this call. An exception thrown inside it
                    ' is swallowed by the outer Catch.
                    data.callBack(data.UserUpdateHandle, data.data)
                    ' ********************************************'
                    ' callBack Event '
                    ' ********************************************
                Case clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
                    ' The Ex callback gets the Ex handle rather than UserUpdateHandle.
                    data.callBackEx(data.UserUpdateHandleEx, data.data)
                Case clsAdsConnData.enumAdsConnectType.None
                    ' Works like the CallByName case but without the special property names. Here
                    ' a failed set is reported, and that report is itself guarded so it cannot
                    ' throw out of the method.
                    If data.ctrl IsNot Nothing Then
                        If data.propName <> "" Then

                            Try
                                CallByName(data.ctrl, data.propName, CallType.Set, data.data)
                            Catch ex As Exception
                                Try
                                    cBuild.msgBoxComm(ex, "Error colUpdate Control:" & data.ctrl.Name & "  Prop:" & data.propName)
                                Catch
                                End Try
                            End Try
                        End If
                        Exit Try
                    End If
                    ' ********************************************'
                    ' Errorlist Update '
                    ' ********************************************'
                Case clsAdsConnData.enumAdsConnectType.PLCErr
                    ' Only records that carry table rows are passed to the error list; others are
                    ' ignored.
                    If data.tbRows IsNot Nothing Then
                        Try
                            cErrorList.update(data)
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error colUpdate Errorlist....")
                        End Try

                    End If
            End Select


        Catch
        End Try

    End Function

    ''' <summary>
    ''' Timer zum pollen der ADS Connect und Error Abfrage......
    ''' </summary> 
    Private Sub tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr.Tick
        ' The static flag blocks re-entry: a tick that arrives while an earlier one is still
        ' running is skipped. Every step below is wrapped in Try so the reset at the end is always
        ' reached.
        Static inTmr As Boolean = False
        ' stopTmr suspends all tick work without touching inTmr.
        If stopTmr Then Exit Sub
        If inTmr Then Exit Sub
        inTmr = True


        Try
            If isEnde Then
                logIt("ADS " & caller, "Anlage")
            End If
        Catch
        End Try
        Try

            ' The connection is tested here only when processing is not cyclic. When testAdsState
            ' returns True a reconnect is attempted, and an exception marks adsErr.
            If conZyklus = False Then
                ' nur bei NICHT zyklischer Verarbeitung
                Try

                    If testAdsState() Then
                        reConnect()
                    End If
                Catch ex As Exception
                    adsErr = True
                End Try
            End If
            ' The TwinCAT and PLC states are raised on every processed tick, whatever the mode.
            RaiseEvent TwinCATAdsState(TCState, PLCState)

        Catch
        End Try

        Try
            ' Flag löschen es hat ein reConnect stattgefunden....
            If flagReconnect Then
                If adsErr = False Then
                    RaiseEvent reConnectAds()
                    flagReconnect = False
                End If
            End If
        Catch
        End Try

        inTmr = False
    End Sub

    ''' <summary>
    ''' Error erfassen und setzen
    ''' </summary> 
    Private Sub adsErrOut(ByVal funcTxt As String, ByVal SPSVarName As String, ByVal symType As String, Optional ByVal e As Exception = Nothing)
        ' iserror is True when adsErr was False on entry, that is, for the first error after a
        ' clear state. It is passed on to msgBoxComm.
        Dim iserror As Boolean = False
        iserror = Not adsErr
        Try
            If e IsNot Nothing Then
                Dim errNumber As Integer = 0
                ' The error code is the second space-separated word of the exception message, read
                ' as hexadecimal. For example, a second word "745" gives 0x745 (1861). A word that
                ' is not hex throws, and the Catch skips the flagging.
                Dim sp() As String = e.Message.Split(" ")
                If sp.GetUpperBound(0) >= 1 Then
                    errNumber = Convert.ToInt32(sp(1), 16)
                    If errNumber > 0 Then
                        ' Only these code ranges and values set adsErr; other codes are just
                        ' logged. The debug message is written only on the change of adsErr from
                        ' False to True.
                        If errNumber <= &H1C Or errNumber >= &H745 Or errNumber = 1799 Or errNumber = &H70A Then
                            If adsErr = False Then
                                adsErr = True
                                If flagADSDebug > 0 Then
                                    cLog.msgBoxComm(caller & " ads communication Stoped because of error: 0x" & Hex(errNumber) & "  " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState, True, True)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch
        End Try

        Try


            ' The suffix names the connection. getAdsClientNetId is used when no explicit net id
            ' is set.
            Dim Id As String = "   "
            Try
                If adsNetId <> "" Then
                    Id &= adsNetId & ":" & adsPort
                Else
                    Id &= getAdsClientNetId() & ":" & adsPort
                End If
            Catch
            End Try
            ' Logging is capped: once errCount passes 10 this method writes nothing more. This
            ' method only ever increments errCount.
            If errCount > 10 Then Exit Sub
            errCount += 1
            ' Without an exception a text-only entry is logged; otherwise the exception is passed
            ' along with the same text.
            If e Is Nothing Then
                cLog.msgBoxComm(" Error " & funcTxt & " PLCVar:" & SPSVarName & "  Typ:" & symType & Id, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, iserror, True)
            Else
                cLog.msgBoxComm(e, " Error " & funcTxt & " PLCVar:" & SPSVarName & "  Typ:" & symType & Id, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, iserror, True)
            End If
        Catch

        End Try

    End Sub


#Region "write to plc"
    ''' <summary>
    ''' Schreibt ein Boolean-Array ab einem Offset an eine Variable in der SPS.
    ''' </summary> 
    Friend Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal offset As Int64, ByVal bool As Boolean(), Optional ByVal silent As Boolean = False) As Int64
        Dim sym As ITcAdsSymbol
        Dim symType As String = "ADST_VOID"
        ' Returns 1 when not running and on any failure, and 0 only after a successful write.
        WriteToPLC = 1
        If isRunning = False Then
            Exit Function
        End If

        Try
            If TwinCATVersion = 3 Then
                ' For TwinCAT 3, a name starting with "." gets GVLName in front, so ".x" becomes
                ' GVLName & ".x".
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If
            Try
                ' A failed lookup becomes Nothing so it is handled as "not found" below.
                sym = ads.ReadSymbolInfo(SPSVarName) ' Handle erzeugen
            Catch ex As Exception
                sym = Nothing
            End Try

            If sym Is Nothing Then
                ' silent skips the not-found log entry and still returns 1.
                If silent Then
                    Exit Function
                End If
                Dim errTxt As String = "Symbol not found ! Var:" & SPSVarName
                cLog.msgBoxComm(errTxt, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, flagLogAllSymbolNotFound)

                Exit Function
            End If
            Try
                ' Builds Datatype/Type/Size/Name for the error texts. A failure part way through
                ' keeps whatever text was already built.
                symType = sym.Datatype.ToString
                symType &= "/" & sym.Type.ToString
                symType &= "/" & sym.Size.ToString
                symType &= "/" & sym.Name.ToString

            Catch
            End Try

            ' This size check counts each Boolean as one byte. For example, with size 10 and
            ' offset 6, an array of 4 fits (10 >= 10) and is written, while an array of 5 is
            ' reported as OverWrite and returns 1.
            If sym.Size >= (bool.GetLongLength(0) + offset) Then
                ' The offset is added to the symbol's IndexOffset, so the write starts that many
                ' bytes inside the symbol.
                ads.WriteAny(sym.IndexGroup, sym.IndexOffset + offset, bool)
                WriteToPLC = 0
            Else
                adsErrOut("WriteBool() OverWrite SymSize:" & sym.Size & " Offset:" & offset & "/" & bool.GetLongLength(0), SPSVarName, symType.ToString)
                Exit Function
            End If
        Catch ex As Exception
            adsErrOut("WriteBool()", SPSVarName, symType.ToString, ex)
            Exit Function
        End Try
    End Function

    ''' <summary>
    '''  Schreibt ein Int32-Array ab einem Offset an eine Variable in der SPS.
    ''' </summary> 
    Friend Overridable Function WriteToPLC(ByVal SPSVarName As String, ByVal offset As Int64, ByVal int As Int32(), Optional ByVal silent As Boolean = False) As Int64


        Dim sym As ITcAdsSymbol
        Dim symType As String = "ADST_VOID"
        ' Follows the same flow as the Boolean overload (running check, GVL prefix, symbol lookup)
        ' and adds a datatype check. It returns 0 only after a write.
        WriteToPLC = 1
        If isRunning = False Then
            Exit Function
        End If



        Try
            If TwinCATVersion = 3 Then
                If SPSVarName.StartsWith(".") Then
                    SPSVarName = GVLName & SPSVarName
                End If
            End If
            Try
                sym = ads.ReadSymbolInfo(SPSVarName) ' Handle erzeugen
            Catch ex As Exception
                sym = Nothing
            End Try

            If sym Is Nothing Then
                If silent Then
                    Exit Function
                End If
                Dim errTxt As String = "Symbol not found ! Var:" & SPSVarName
                cLog.msgBoxComm(errTxt, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, False, flagLogAllSymbolNotFound)

                Exit Function
            End If
            Try
                symType = sym.Datatype.ToString
                symType &= "/" & sym.Type.ToString
                symType &= "/" & sym.Size.ToString
                symType &= "/" & sym.Name.ToString

            Catch
            End Try

            ' Like the Boolean overload, the array must fit into the symbol from offset on.
            If sym.Datatype = TwinCAT.Ads.AdsDatatypeId.ADST_INT32 Then
                ' Each Int32 counts as 4 bytes. For example, with size 16 and offset 4, three
                ' values need 12 + 4 = 16 and are written, while four values need 20 and are
                ' reported as OverWrite.
                If sym.Size >= (int.GetLongLength(0) * 4 + offset) Then
                    ads.WriteAny(sym.IndexGroup, sym.IndexOffset + offset, int)

                    WriteToPLC = 0
                Else
                    adsErrOut("WriteInt32() OverWrite", SPSVarName, symType.ToString)
                End If
            Else
                ' Symbols whose datatype is not ADST_INT32 are rejected without writing, and the
                ' function returns 1.
                adsErrOut("Wrong Type WriteInt32()", SPSVarName, symType.ToString)
            End If
        Catch ex As Exception
            adsErrOut("WriteInt32()", SPSVarName, symType.ToString, ex)
        End Try
    End Function

#End Region


End Class
