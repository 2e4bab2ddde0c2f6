' Dispatches ADS values queued for the user interface and moves PLC symbol data to and from XML. A
' timer handler takes one pending entry per tick, either the held-back aktUpdate or the head of
' the 1-based colUpdate collection. It then delivers the entry's value to a control property, an
' event or a callback, depending on its connect type. A nested registry class tracks live
' connections and reports their running state, and Clear tears down connection entries and the
' update queue. Most XML methods lazily create the shared cXMLDataSvr, do nothing unless isRunning
' is set, and start from a result of 1, while writeSymbolToXML wraps the server's output in
' elements that rebuild the dotted symbol path, which the DataSet and file readers reuse.
Imports TwinCAT.Ads
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Drawing
Partial Public Class AdsConnection

    ''' <summary>
    ''' Numeric ADS device states from INVALID (0) to DEBUG (17); the state event handler reports
    ''' one value for the TwinCAT system and one for the PLC.
    ''' </summary>
    Public Enum enumADSState As Integer
        INVALID = 0
        IDLE = 1
        RESET = 2
        INIT = 3
        Start = 4
        Run = 5
        [Stop] = 6
        SAVECFG = 7
        LOADCFG = 8
        POWERFAILURE = 9
        POWERGOOD = 10
        [ERROR] = 11
        SHUTDOWN = 12
        SUSPEND = 13
        [RESUME] = 14
        CONFIG = 15
        RECONFIG = 16
        DEBUG = 17
    End Enum

    Friend Delegate Function CallbackInvoke(ByVal c As Object) As Integer
    Public Delegate Sub TwinCATAdsStateEventHandler(ByVal TwinCATState As enumADSState, ByVal PLCState As enumADSState)
    ''' <summary>
    ''' Target for UpdateCallback entries; the tick handler passes the entry's integer
    ''' UserUpdateHandle and the new value.
    ''' </summary>
    Public Delegate Function UpdateCallback(ByVal userHandle As Integer, ByVal data As Object) As Integer
    ''' <summary>
    ''' Same as UpdateCallback but with an object handle (UserUpdateHandleEx), so the receiver can
    ''' identify the target by any object instead of an integer.
    ''' </summary>
    Public Delegate Function UpdateCallbackEx(ByVal userHandle As Object, ByVal data As Object) As Integer
    Public Delegate Sub reConnectAdsEventHandler()
    Public Delegate Sub showMsgBoxCommEventHandler(ByVal Msg As String)
    ''' <summary>
    ''' Matches the arguments raised for FireEvent entries: the integer handle plus the value.
    ''' </summary>
    Public Delegate Sub updateEventHandler(ByVal UserUpdateHandle As Integer, ByVal data As Object)

#Region "Component Event Declarations"

#End Region 'Component Event Declarations
#Region "Member Variables"
#End Region 'Member Variables

#Region "Methods"

    ''' <summary>
    ''' Delivers at most one queued value per tick, so a burst of updates is drained over several
    ''' ticks. While stopUpdateTmr is set, ticks return at once but the timer keeps running.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Dim cnt As Integer = 0
        If stopUpdateTmr Then Exit Sub
        Try
            cnt = colUpdate.Count
            ' With an empty queue the timer is stopped, and the count is checked again right
            ' after; if an entry arrived in between, the timer is restarted so that entry is not
            ' stranded. If the queue stays empty, the handler returns with the timer stopped, so
            ' queued values only flow once the timer is started again.
            If colUpdate.Count = 0 Then
                tmrUpdate.Stop()
                If colUpdate.Count = 0 Then Exit Sub
                tmrUpdate.Start()
            End If
            If cnt > 2 Then cnt = 2
            Dim conn As clsAdsConnData = Nothing
            ' delAktive is raised only while the head entry is read and removed. Errors from
            ' reading or removing an already emptied collection are swallowed and leave conn as
            ' Nothing.
            If aktUpdate Is Nothing Then
            delAktive = True
            Try
                conn = colUpdate(1)
            Catch ex As Exception
            End Try

            Try
                colUpdate.Remove(1)
            Catch ex As Exception

            End Try
            delAktive = False
            End If

            ' A pending aktUpdate takes precedence, and the oldest queue entry then stays queued for
            ' a later tick.
            If conn Is Nothing AndAlso aktUpdate IsNot Nothing Then
                conn = aktUpdate
                aktUpdate = Nothing
            End If
            If conn IsNot Nothing Then
                Try
                    ' An entry without data is dropped, because it has already left the queue (or
                    ' aktUpdate) and nothing retries it.
                    If conn.DATA Is Nothing Then Exit Sub
                Catch ex As Exception

                End Try
                Try
                Catch ex As Exception

                End Try
                ' The connect type chooses the delivery: property writes by name, the update
                ' event, one of two callback delegates, or a plain property set.
                Select Case conn.connectType
                    Case clsAdsConnData.enumAdsConnectType.CallByName
                        If conn.ctrl IsNot Nothing Then

                            ' Failures not handled by an inner Try below are silently swallowed
                            ' here, so a bad value or missing property leaves the control
                            ' unchanged.
                            Try
                                If conn.propName <> "" Then
                                    Select Case conn.propName
                                        Case "Text"
                                            conn.ctrl.Text = conn.DATA.ToString
                                        Case "Visible"
                                            ' The text is converted back to Boolean by late
                                            ' binding; text that does not convert throws and is
                                            ' ignored.
                                            conn.ctrl.Visible = conn.DATA.ToString
                                        Case "Enabled"
                                            ' Only a real Boolean is applied; data of any other
                                            ' type disables the control rather than guessing a
                                            ' truth value.
                                            If conn.DATA.GetType.Name = "Boolean" Then
                                                conn.ctrl.Enabled = conn.DATA.ToString
                                            Else
                                                conn.ctrl.Enabled = False
                                            End If
                                        Case "Image"
                                            ' The data is a file name relative to the Bilder
                                            ' folder under appPath, e.g. "pump.png" becomes
                                            ' appPath & "\Bilder\pump.png".
                                            Dim sData As String = conn.DATA.ToString
                                            sData = appPath & "\Bilder\" & sData

                                            If File.Exists(sData) Then
                                                Try
                                                    ' Image.FromFile keeps the file locked while the
                                                    ' image is in use, so the replaced image is disposed.
                                                    Dim oldImg As IDisposable = TryCast(CallByName(conn.ctrl, conn.propName, CallType.Get), IDisposable)
                                                    CallByName(conn.ctrl, conn.propName, CallType.Set, Image.FromFile(sData))
                                                    If oldImg IsNot Nothing Then oldImg.Dispose()
                                                Catch ex As Exception

                                                End Try
                                            Else
                                                ' A missing file clears the picture by setting the
                                                ' property to Nothing instead of keeping the
                                                ' previous image.
                                                Try
                                                    Dim img As Image = Nothing

                                                    CallByName(conn.ctrl, conn.propName, CallType.Set, img)
                                                Catch ex As Exception

                                                End Try

                                            End If

                                        Case "BackColor"
                                            Try
                                                ' Only Int32 data is read as a color; any other type
                                                ' is reported through msgboxComm and leaves the
                                                ' color unchanged.
                                                If conn.DATA.GetType.ToString = "System.Int32" Then
                                                    Dim clr As Integer = 0
                                                    clr = conn.DATA
                                                    ' 0 leaves the color as it is. 1 to 167 are taken as
                                                    ' KnownColor values, -1 means Transparent, and any
                                                    ' other value is read as a Win32 COLORREF with red
                                                    ' in the low byte. So 255 gives pure red and 65280
                                                    ' pure green.
                                                    If clr <> 0 Then

                                                        If clr >= 1 And clr <= 167 Then
                                                            Dim clrIndex As KnownColor = 0
                                                            clrIndex = clr
                                                            conn.ctrl.BackColor = Color.FromKnownColor(clrIndex)
                                                        Else
                                                            If clr = -1 Then
                                                                conn.ctrl.BackColor = Color.Transparent
                                                            Else
                                                                conn.ctrl.BackColor = ColorTranslator.FromWin32(clr)
                                                            End If
                                                        End If

                                                    End If
                                                Else
                                                    modMsg.msgboxComm("TypError colUpdate BackColor " & conn.key & "  Var:" & conn.varName & " => Typ " & conn.DATA.GetType.ToString, True)
                                                End If

                                            Catch ex As Exception
                                                modMsg.msgboxComm(ex, "Error colUpdate BackColor " & conn.varName, True)
                                            End Try
                                            Try
                                                ' A second control, when present, is kept in step.
                                                ' It copies the resulting BackColor even if decoding
                                                ' above failed, in which case it gets the old color.
                                                If conn.ctrl2 IsNot Nothing Then
                                                    conn.ctrl2.BackColor = conn.ctrl.BackColor
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        ' Same color decoding as BackColor, followed by a
                                        ' foreground color computed by modADS.ContrastForeColor
                                        ' from the new background; ctrl2 receives both colors.
                                        Case "BackForeColor"
                                            Try
                                                If conn.DATA.GetType.ToString = "System.Int32" Then
                                                    Dim clr As Integer = 0
                                                    clr = conn.DATA
                                                    If clr <> 0 Then
                                                        If clr >= 1 And clr <= 167 Then
                                                            Dim clrIndex As KnownColor = 0
                                                            clrIndex = clr
                                                            conn.ctrl.BackColor = Color.FromKnownColor(clrIndex)
                                                        Else
                                                            If clr = -1 Then
                                                                conn.ctrl.BackColor = Color.Transparent
                                                            Else
                                                                conn.ctrl.BackColor = ColorTranslator.FromWin32(clr)
                                                            End If
                                                        End If
                                                        Try
                                                            conn.ctrl.ForeColor = modADS.ContrastForeColor(conn.ctrl.BackColor)
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                Else
                                                    modMsg.msgboxComm("TypError colUpdate BackColor " & conn.key & "  Var:" & conn.varName & " => Typ " & conn.DATA.GetType.ToString, True)
                                                End If
                                            Catch ex As Exception
                                                modMsg.msgboxComm(ex, "Error colUpdate BackColor " & conn.varName, True)
                                            End Try
                                            Try
                                                If conn.ctrl2 IsNot Nothing Then
                                                    conn.ctrl2.BackColor = conn.ctrl.BackColor
                                                    conn.ctrl2.ForeColor = conn.ctrl.ForeColor
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        ' Any other property name is set through CallByName, so
                                        ' DATA must already convert to that property's type.
                                        Case Else
                                            CallByName(conn.ctrl, conn.propName, CallType.Set, conn.DATA)
                                    End Select
                                End If

                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End If
                    Case clsAdsConnData.enumAdsConnectType.FireEvent
                        ' Handle and value are passed through unchanged, leaving their meaning to
                        ' the event's subscribers.
                        RaiseEvent update(conn.UserUpdateHandle, conn.DATA)

                    Case clsAdsConnData.enumAdsConnectType.UpdateCallback
                        ' An exception thrown by a callback ends this tick through the outer Catch
                        ' without a message; later ticks continue normally.
                        conn.callBack.Invoke(conn.UserUpdateHandle, conn.DATA)

                    Case clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
                        conn.callBackEx.Invoke(conn.UserUpdateHandleEx, conn.DATA)

                    Case clsAdsConnData.enumAdsConnectType.None
                        ' Unlike the CallByName branch, a failed set here is reported with the
                        ' control and property name instead of being ignored.
                        If conn.ctrl IsNot Nothing Then
                            If conn.propName <> "" Then
                                Try
                                    CallByName(conn.ctrl, conn.propName, CallType.Set, conn.DATA)
                                Catch ex2 As Exception
                                    Try
                                        modMsg.msgboxComm(ex2, "Error colUpdate Control:" & conn.ctrl.Name & "  Prop:" & conn.propName, True)
                                    Catch ex As Exception

                                    End Try
                                End Try
                            End If
                            Exit Sub
                        End If
                    Case clsAdsConnData.enumAdsConnectType.PLCErr
                        If conn.tbRows IsNot Nothing Then

                        End If


                End Select
            Else
                ' Reached when neither aktUpdate nor the queue head supplied an entry, for
                ' instance when the head could not be read.
                modMsg.msgboxComm("Error colUpdate....", True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Registry of live AdsConnection instances, each stored under a string key made from a running
    ''' counter, so ids are not reused within one registry.
    ''' </summary>
    Friend Class clsStatus

        Friend colStatus As New Collection

        Dim id As Integer = 0


        ''' <summary>
        ''' Reading this property has a side effect: each read increments id, registers c under the
        ''' new key and returns that key. The caller later hands the key to close.
        ''' </summary>
        Friend ReadOnly Property addCls(ByVal c As AdsConnection) As String
            Get
                Try
                    id += 1
                    colStatus.Add(c, id.ToString)
                Catch ex As Exception

                End Try
                Try
                    If modADS.flagADSDebug > 0 Then
                        logIt("ADS Start ID: " & id & "  " & c.resourceName & " (" & colStatus.Count & ")")
                    End If
                Catch ex As Exception
                End Try
                Return id.ToString
            End Get
        End Property
        ''' <summary>
        ''' Unknown ids are ignored. The resource name is captured before removal so the debug log
        ''' can still name the connection.
        ''' </summary>
        Friend Sub close(ByVal id As String)
            Try
                If colStatus.Contains(id) Then

                    Dim resName As String = ""
                    Try
                        Dim c As AdsConnection = colStatus.Item(id)
                        resName = c.resourceName
                        c = Nothing

                    Catch ex As Exception

                    End Try
                    colStatus.Remove(id)
                    Try
                        If modADS.flagADSDebug > 0 Then
                            logIt("ADS Ende ID: " & id & "  " & resName & " (" & colStatus.Count & ")")
                        End If
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception

            End Try



        End Sub
        ''' <summary>
        ''' Builds one line of adsRunningState per registered connection. With onlyError (the
        ''' default), only connections with a non-empty adsConnectErr or with adsErr set are listed,
        ''' and an empty registry yields an empty string.
        ''' </summary>
        Public Function Status(Optional ByVal onlyError As Boolean = True) As String
            Status = ""
            Try


                If colStatus.Count > 0 Then
                    For Each a As AdsConnection In colStatus
                        If onlyError Then
                            If a.adsConnectErr <> "" Or a.adsErr = True Then
                                Status &= a.adsRunningState & ControlChars.NewLine
                            End If
                        Else
                            Status &= a.adsRunningState & ControlChars.NewLine
                        End If
                    Next

                End If
            Catch ex As Exception

            End Try

        End Function
    End Class

    ''' <summary>
    ''' Does nothing in office mode. Otherwise each connection entry is terminated against AdsClient
    ''' before both collections are emptied. An exception during termination skips the remaining
    ''' entries and the colConnect clear, but the queue is still cleared by its own Try.
    ''' </summary>
    Public Sub Clear()
        If modADS.office Then Exit Sub

        Try
            For Each c As clsAdsConnData In colConnect
                c.terminate(AdsClient, False)
                c = Nothing
            Next
            colConnect.Clear()

        Catch ex As Exception

        End Try
        Try
            colUpdate.Clear()

        Catch ex As Exception

        End Try

    End Sub

    'lesen und schreiben von Objekten

    'Write ADO Objects

    Public Function writeDataSet(ByVal plc As String, ByVal ds As DataSet, ByVal xpath As String, ByVal table As String) As Long
        ' rc starts at 1, so every early exit and every caught error reports failure; only the
        ' server's return code replaces it.
        Dim rc As Long = 1
        Try
            If cXMLDataSvr Is Nothing Then cXMLDataSvr = New clsXMLDataSvr
            If cXMLDataSvr Is Nothing Then Return rc
            If isRunning = False Then Return rc
            If plc <> "" Then
                Dim p As String = plc
                ' Table name and default path come from the last dotted segment. For example, plc
                ' "MAIN.stRecipe[3]" gives t "stRecipe[3]" and table name "stRecipe", and without
                ' an xpath the target becomes "/dataentry/stRecipe[3]".
                Dim a() As String = plc.Split(".")

                Dim t As String = a(a.GetUpperBound(0))
                p = t
                If p.Contains("[") Then
                    a = p.Split("[")
                    p = a(0)
                End If
                If xpath = "" Then
                    ds.Tables(0).TableName = p
                    xpath = "/" & t
                Else
                    ' ds must hold at least one table; otherwise Tables(0) throws and the error is
                    ' reported with rc left at 1.
                    ds.Tables(0).TableName = p

                End If
                ' IgnoreOrder is set before each write because every method here shares the same
                ' server instance.
                cXMLDataSvr.IgnoreOrder = True
                rc = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, ds.GetXml, "/dataentry" & xpath, True)

            Else
                modMsg.msgboxComm("WriteXmlToSymbol: No PLC connect defined !", True)

            End If
        Catch ex As Exception
            modMsg.msgboxComm(ex, "Error writeDataSet:", True)
        End Try
        Return rc
    End Function

    Public Function writeXmlToSymbol(ByVal plc As String, ByVal sXml As String, ByVal sXPath As String) As Long
        Dim rc As Long = 1
        Try
            If cXMLDataSvr Is Nothing Then cXMLDataSvr = New clsXMLDataSvr
            If cXMLDataSvr Is Nothing Then Return rc
            If isRunning = False Then Return rc
            If plc <> "" Then
                cXMLDataSvr.IgnoreOrder = True
                ' A symbol name starting with "~" sends the XML with empty symbol and path
                ' arguments to the server.
                If plc.StartsWith("~") Then
                    rc = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, "", sXml, "", True)
                Else
                    rc = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, sXml, sXPath, True)
                End If

            Else
                modMsg.msgboxComm("writeXmlToSymbol: No PLC connect defined !", True)

            End If
        Catch ex As Exception
            modMsg.msgboxComm(ex, "Error writeXmlToSymbol:", True)
        End Try
        Return rc
    End Function

    ''' <summary>
    ''' Performs the same write as the three-argument overload, but without the "~" special case.
    ''' </summary>
    Public Function writeXmlToSymbol(ByVal plc As String, ByVal sXml As String, ByVal sXPath As String, ByVal xmlFile As String) As Long
        Dim rc As Long = 1
        Try
            If cXMLDataSvr Is Nothing Then cXMLDataSvr = New clsXMLDataSvr
            If cXMLDataSvr Is Nothing Then Return rc
            If isRunning = False Then Return rc
            If plc <> "" Then
                cXMLDataSvr.IgnoreOrder = True
                rc = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, sXml, sXPath, True)
            Else
                modMsg.msgboxComm("writeXmlToSymbol: No PLC connect defined !", True)

            End If
        Catch ex As Exception
            modMsg.msgboxComm(ex, "Error writeXmlToSymbol:", True)
        End Try
        Return rc
    End Function

    'Read ADO Objects
    Public Function writeSymbolToDataSet(ByVal plc As String, ByRef DS As DataSet) As Long
        ' Under On Error Resume Next nothing throws, and success is judged from Err.Number after
        ' parsing. DS is always replaced by a fresh DataSet named "dataentry", so the caller's
        ' previous contents are discarded.
        On Error Resume Next
        writeSymbolToDataSet = 1
        DS = New DataSet("dataentry")

        Dim sXml As String = ""

        If writeSymbolToXML(plc, sXml) = 0 Then
            Dim r As New StringReader(sXml)
            If sXml <> "" Then
                ' DTD processing is ignored and no XmlResolver is set, so loading the PLC XML
                ' fetches no external resources.
                DS.ReadXml(XmlReader.Create(r, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}))
            Else
                DS = New DataSet("dataentry")
                modMsg.msgboxComm("Error writeSymbolToXML from PLC-Variable:" & plc & " => No Data read!" & ControlChars.NewLine & "  " & sXml, True)
            End If
            ' A parse error resets DS to an empty DataSet and leaves the result at 1.
            If Err.Number Then
                modMsg.msgboxComm("Error Load DataSet HEX:" & Hex(Err.Number) & ControlChars.NewLine & sXml & "  /  " & Err.Description, True)
                DS = New DataSet("dataentry")
            Else
                writeSymbolToDataSet = 0

            End If
        Else
        End If

    End Function

    ''' <summary>
    ''' The file receives the same wrapped XML that writeSymbolToXML produces; xPath is passed
    ''' through to it.
    ''' </summary>
    Public Function writeSymbolToFile(ByVal plc As String, ByVal file As String, Optional ByVal xPath As String = "") As Long
        On Error Resume Next
        writeSymbolToFile = 1

        Dim sXml As String = ""

        If writeSymbolToXML(plc, sXml, xPath) = 0 Then
            ' Delete then append overwrites the file; File.Delete does not fail on a missing file.
            Err.Clear()
            System.IO.File.Delete(file)
            System.IO.File.AppendAllText(file, sXml)
            If Err.Number = 0 Then writeSymbolToFile = 0

        Else
        End If

    End Function

    ''' <summary>
    ''' Unlike writeSymbolToFile, the server writes the file itself, so it holds the server's output
    ''' without the path wrapper. The server's return code becomes the result, and if the call
    ''' throws the result stays 1.
    ''' </summary>
    Public Function writeSymbolDataToFile(ByVal plc As String, ByVal file As String) As Long
        On Error Resume Next
        writeSymbolDataToFile = 1
        If cXMLDataSvr Is Nothing Then cXMLDataSvr = New clsXMLDataSvr
        If cXMLDataSvr Is Nothing Then Exit Function
        If isRunning = False Then Exit Function
        Err.Clear()
        cXMLDataSvr.IgnoreOrder = True
        writeSymbolDataToFile = cXMLDataSvr.WriteSymbolToXmlFile(adsNetId, adsPort, plc, file, "", False)

        If Err.Number Then
            msgboxComm("Error writeSymbolDataToFile: " & Err.Description, True)

        Else
        End If

    End Function
    ''' <summary>
    ''' Reads a PLC symbol as XML and wraps it in elements that rebuild the dotted symbol path under
    ''' one dataentry root. Returns 0 only when the server calls raised no error.
    ''' </summary>
    Public Function writeSymbolToXML(ByVal plc As String, ByRef sXml As String, Optional ByVal xPath As String = "") As Long
        On Error Resume Next
        writeSymbolToXML = 1
        If cXMLDataSvr Is Nothing Then cXMLDataSvr = New clsXMLDataSvr
        If cXMLDataSvr Is Nothing Then Exit Function
        If isRunning = False Then Exit Function

        If plc <> "" Then

            Err.Clear()
            sXml = ""

            Dim indexOrder As Integer

            Dim wVar As String = ""
            ' erg marks the last path segment that gets a wrapper element.
            Dim pA() As String = plc.Split(".")

            wVar = pA(pA.GetUpperBound(0))
            Dim erg As Integer

            ' For an array element as the last segment, the whole path is requested first. If that
            ' returns nothing, the array name without its index is used as the XPath, with the
            ' last flag set to False. The last segment is then part of the wrapper, because erg is
            ' the upper bound.
            If wVar.Contains("[") = True Then
                erg = pA.GetUpperBound(0)
                sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry", True)
                If sXml = "" Then
                    Dim pB() As String = wVar.Split("[")
                    wVar = pB(0)
                    Err.Clear()
                    sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry/" & wVar, False)
                End If

            Else
                ' For a plain last segment, the wrapper covers only the segments before it. A
                ' non-empty xPath replaces the segment name in the requested path.
                erg = pA.GetUpperBound(0) - 1
                If xPath <> "" Then wVar = xPath
                sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry/" & wVar, False)
            End If

            ' On a server error, the message shows the hex error number, sXml is emptied and the
            ' result stays 1.
            If Err.Number Then
                msgboxComm("Error TcXmlDataSrv HEX:" & Hex(Err.Number) & " PLCVar:" & plc & "  " & Err.Description, True)
                sXml = ""

            Else
                Dim sVor As String = "<dataentry>"
                Dim sNac As String = "</dataentry>"
                ' A leading dot leaves pA(0) empty. That case opens a "Global." element and starts
                ' the loop after the empty segment.
                If pA(0) = "" Then
                    sVor &= "<Global.>"
                    sNac = "</Global." & ">" & sNac
                    indexOrder = 1
                End If
                ' Each segment opens an element and prepends its closing tag, so closers come out
                ' in reverse order. For example, "MAIN.fb.arr[2]" opens <dataentry><MAIN><fb><arr
                ' index="2">, and "arr[2][5]" opens two arr elements with indexes 2 and 5, since
                ' Val reads digits up to the first "]". A "[" at position 0 counts as no index.
                For i As Integer = indexOrder To erg
                    Dim iCnt As Integer = pA(i).IndexOf("[")
                    Dim aIndex As String = ""
                    Dim vName As String = pA(i)
                    If iCnt > 0 Then
                        aIndex = " index=" & Chr(34) & Val(pA(i).Substring(iCnt + 1)) & Chr(34)
                        vName = pA(i).Substring(0, iCnt)
                        sVor = sVor & "<" & vName & aIndex & ">"
                        sNac = "</" & vName & ">" & sNac
                        iCnt = pA(i).IndexOf("[", iCnt + 1)
                        While iCnt > 0
                            aIndex = " index=" & Chr(34) & Val(pA(i).Substring(iCnt + 1)) & Chr(34)
                            sVor = sVor & "<" & vName & aIndex & ">"
                            sNac = "</" & vName & ">" & sNac
                            iCnt = pA(i).IndexOf("[", iCnt + 1)
                        End While
                    Else
                        sVor = sVor & "<" & vName & aIndex & ">"
                        sNac = "</" & vName & ">" & sNac

                    End If
                Next
                ' The server's own dataentry tags are removed so that only the wrapper's root
                ' remains. For example, "MAIN.stData" becomes <dataentry><MAIN>, a newline, the
                ' server content, then </MAIN></dataentry>.
                sXml = sXml.Replace("<dataentry>", "")
                sXml = sXml.Replace("</dataentry>", "")
                sXml = sVor & ControlChars.NewLine & sXml & sNac

                'sxml mit Varname verarbeiten.
                writeSymbolToXML = 0

            End If
        Else
            msgboxComm("Error WriteXml: PLC Variable is Null !", True)
        End If

    End Function

    ''' <summary>
    ''' Uses the NetId and port passed in rather than the connection's own fields, and does not
    ''' check isRunning. A server exception yields 1 with a message, and the message call is itself
    ''' guarded so a failing report still returns 1.
    ''' </summary>
    Public Function WriteXmlFileToSymbol(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal sXmlFile As String, ByVal sXPath As String) As Long
        WriteXmlFileToSymbol = 0
        Try
            If cXMLDataSvr Is Nothing Then cXMLDataSvr = New clsXMLDataSvr
            If cXMLDataSvr Is Nothing Then Exit Function
        Catch ex As Exception

        End Try

        Try
            WriteXmlFileToSymbol = cXMLDataSvr.WriteXmlFileToSymbol(adsNetId, adsPort, sSymName, sXmlFile, sXPath)
        Catch ex As Exception
            Try
                WriteXmlFileToSymbol = 1
                modMsg.msgboxComm(ex, "Error WriteXmlFileToSymbol:", True)
            Catch ee As Exception
                WriteXmlFileToSymbol = 1

            End Try

        End Try

    End Function

    ''' <summary>
    ''' Parses xml into the given DataSet with DTDs ignored and no resolver. Returns 0 on success
    ''' and 1 on any parse error.
    ''' </summary>
    Friend Function LoadXMLToDataSet(ByVal DS As DataSet, ByVal xml As String) As Long
        LoadXMLToDataSet = 1

        Try
            Dim r As New StringReader(xml)
            If DS Is Nothing Then DS = New DataSet()
            DS.ReadXml(XmlReader.Create(r, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing}))
            LoadXMLToDataSet = 0

        Catch ex As Exception
            LoadXMLToDataSet = 1

        End Try
    End Function
#End Region 'Methods
End Class
