' Applies queued PLC updates to controls and callbacks, and moves PLC symbol data to and from XML
' through the XML data service. A timer takes at most one entry per tick, either a pending
' aktUpdate or the oldest colUpdate entry. It then dispatches by connection type to a control
' property, the Update event, a callback or the error list. Most read and write functions need
' cXMLDataSvr set and isRunning true, pass the shared adsNetId and adsPort, and return 0 or the
' service result on success and 1 otherwise. The nested clsStatus keeps a numbered registry of
' clsADS instances for status text.
Imports TwinCAT
Imports TwinCAT.Ads
Imports System.IO

Partial Public Class clsADS


    Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Dim ux As clsAdsConnData
        Dim sopt As String
        Dim i As Integer = 0
        ' stopUpdateTmr skips ticks without stopping the timer, so processing resumes as soon as
        ' the flag is cleared.
        If stopUpdateTmr Then Exit Sub
        Try
            i = colUpdate.Count
            ' The count is checked again after stopping, so an entry added between the first check
            ' and Stop restarts the timer instead of waiting in a stopped queue.
            If colUpdate.Count = 0 Then
                tmrUpdate.Stop()
                If colUpdate.Count = 0 Then Exit Sub
                tmrUpdate.Start()
            End If
            If i > 2 Then i = 2
            ux = Nothing
            ' colUpdate is a 1-based Collection, so item 1 is the oldest entry. delAktive is true
            ' only while that entry is read and removed. Each failure is swallowed, so an empty
            ' queue leaves ux Nothing.
            If aktUpdate Is Nothing Then
            delAktive = True
            Try
                ux = colUpdate.Item(1)
            Catch ex As Exception
            End Try
            Try
                colUpdate.Remove(1)
            Catch ex As Exception
            End Try
            delAktive = False
            End If
            ' If an aktUpdate is pending, it is processed in this tick and the oldest queue entry
            ' stays queued for a later tick. It is then cleared so that it runs only once.
            If ux Is Nothing AndAlso aktUpdate IsNot Nothing Then
                ux = aktUpdate
                aktUpdate = Nothing
            End If
            If ux IsNot Nothing Then
                Try
                    ' The entry has already left the queue, so an entry without data is dropped
                    ' for good.
                    If ux.data Is Nothing Then Exit Sub
                Catch ex As Exception
                End Try
                Try
                    ' Debug history is written only when flagADSDebug is positive. Any failure
                    ' while building the line, such as null data, is ignored.
                    If flagADSDebug > 0 Then
                        If cErrorList IsNot Nothing Then cErrorList.addHistory("ADS Debug", "ADS-Update Refresh ID:" & ux.key & "  Var:" & ux.varName & " Res:" & ux.resourceName & "  Ref:" & ux.refresh & "  Data:'" & ux.data.ToString() & "'  Hdl:" & ux.hdlConnect, 1)
                    End If
                Catch ex As Exception
                End Try
                ' The connection type decides where the value goes: a named control property, the
                ' Update event, one of two callback forms, a plain property set, or the error
                ' list.
                Select Case ux.connectType
                    Case clsAdsConnData.enumAdsConnectType.CallByName
                        If ux.ctrl IsNot Nothing Then
                            Try
                                If Not (ux.propName = "") Then

                                    Select Case ux.propName
                                        Case "Text"
                                            ' The data is passed as a string through readLoc
                                            ' before it becomes the control text.
                                            ux.ctrl.Text = readLoc(ux.data.ToString())
                                        Case "SplitCaption"
                                            sopt = readLoc(ux.data.ToString())
                                            Call adsSetCaption(ux.ctrl, sopt)
                                        Case "Visible"
                                            ' CBool on the string accepts "True"/"False" and
                                            ' numeric text, so "0" hides the control and "1" shows
                                            ' it. Other text throws, and the outer catch swallows
                                            ' it.
                                            ux.ctrl.Visible = CBool(ux.data.ToString())

                                        Case "Enabled"

                                            ' Non-Boolean data, such as a number or a name, is
                                            ' handed as a string to cUser.getEnabledAccess, which
                                            ' decides the Enabled state. Boolean data is used
                                            ' directly.
                                            If Not ux.data.GetType().Name = "Boolean" Then
                                                ux.ctrl.Enabled = cUser.getEnabledAccess(ux.data.ToString())
                                            Else
                                                ux.ctrl.Enabled = CBool(ux.data.ToString())
                                            End If

                                        Case "Image"
                                            sopt = ux.data.ToString()
                                            ' The data is a file name relative to the Bilder
                                            ' folder under appPath.
                                            sopt = appPath & "\Bilder\" & sopt
                                            If IO.File.Exists(sopt) Then
                                                Try
                                                    ' The current image is fetched before the new one is
                                                    ' assigned. It is disposed only after the control
                                                    ' holds the replacement, so the control never shows
                                                    ' a disposed image.
                                                    Dim oldImg As IDisposable = TryCast(CallByName(ux.ctrl, ux.propName, CallType.Get), IDisposable)
                                                    CallByName(ux.ctrl, ux.propName, CallType.Set, Drawing.Image.FromFile(sopt))
                                                    If oldImg IsNot Nothing Then oldImg.Dispose()
                                                Catch ex As Exception
                                                End Try
                                            Else

                                                Try
                                                    ' When the file is missing, the property is set to
                                                    ' Nothing, which clears the picture.
                                                    Dim igx As Drawing.Image = Nothing
                                                    CallByName(ux.ctrl, ux.propName, CallType.Set, igx)
                                                Catch ex As Exception
                                                End Try
                                            End If

                                        Case "BackColor"
                                            Try
                                                ' Only Int32 data is accepted. A value of 0 leaves
                                                ' the color unchanged. Values 1 to 167 are cast to
                                                ' KnownColor, and -1 means Transparent. Any other
                                                ' value is read as a Win32 color, so 255 gives red
                                                ' because the low byte is the red part.
                                                If ux.data.GetType().ToString() = "System.Int32" Then
                                                    Dim i32 As Int32 = 0
                                                    i32 = ux.data
                                                    If Not i32 = 0 Then
                                                        If i32 >= 1 And i32 <= 167 Then
                                                            Dim kc As KnownColor = Nothing
                                                            kc = i32
                                                            ux.ctrl.BackColor = Color.FromKnownColor(kc)
                                                        Else
                                                            If i32 = -1 Then
                                                                ux.ctrl.BackColor = Color.Transparent
                                                            Else
                                                                ux.ctrl.BackColor = ColorTranslator.FromWin32(i32)
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    ' Other data types are reported with key, variable
                                                    ' and type name, and the color stays as it was.
                                                    cBuild.msgBoxComm("TypError colUpdate BackColor " & ux.key & "  Var:" & ux.varName & " => Typ " & ux.data.GetType().ToString())
                                                End If
                                            Catch ex As Exception
                                                cBuild.msgBoxComm(ex, "Error colUpdate BackColor " & ux.varName)
                                            End Try
                                            Try
                                                ' ctrl2 mirrors the final color of ctrl, including
                                                ' when ctrl kept its old color.
                                                If Not ux.ctrl2 Is Nothing Then
                                                    ux.ctrl2.BackColor = ux.ctrl.BackColor
                                                End If
                                            Catch ex As Exception
                                            End Try

                                        ' Same color decoding as BackColor. The text color is also
                                        ' recomputed with ContrastForeColor, but only when the
                                        ' value is nonzero.
                                        Case "BackForeColor"
                                            Try
                                                If ux.data.GetType().ToString() = "System.Int32" Then
                                                    Dim i32 As Int32 = 0
                                                    i32 = ux.data
                                                    If Not i32 = 0 Then
                                                        If i32 >= 1 And i32 <= 167 Then
                                                            Dim kc As KnownColor = Nothing
                                                            kc = i32
                                                            ux.ctrl.BackColor = Color.FromKnownColor(kc)
                                                        Else
                                                            If i32 = -1 Then
                                                                ux.ctrl.BackColor = Color.Transparent
                                                            Else
                                                                ux.ctrl.BackColor = ColorTranslator.FromWin32(i32)
                                                            End If
                                                        End If
                                                        Try
                                                            ux.ctrl.ForeColor = ContrastForeColor(ux.ctrl.BackColor)
                                                        Catch ex As Exception

                                                        End Try
                                                    End If
                                                Else
                                                    cBuild.msgBoxComm("TypError colUpdate BackColor " & ux.key & "  Var:" & ux.varName & " => Typ " & ux.data.GetType().ToString())
                                                End If
                                            Catch ex As Exception
                                                cBuild.msgBoxComm(ex, "Error colUpdate BackColor " & ux.varName)
                                            End Try
                                            Try
                                                ' ctrl2 receives both colors from ctrl, so the pair
                                                ' always shows the same colors.
                                                If Not ux.ctrl2 Is Nothing Then
                                                    ux.ctrl2.BackColor = ux.ctrl.BackColor
                                                    ux.ctrl2.ForeColor = ux.ctrl.ForeColor
                                                End If
                                            Catch ex As Exception
                                            End Try

                                        Case Else
                                            ' Any other property name is set by late binding with
                                            ' the raw data. A wrong name or type fails silently
                                            ' through the outer catch.
                                            CallByName(ux.ctrl, ux.propName, CallType.Set, ux.data)
                                    End Select
                                End If
                            Catch nex As Exception
                            End Try
                            Exit Sub
                        End If
                    Case clsAdsConnData.enumAdsConnectType.FireEvent
                        ' Subscribers receive the entry's integer user handle together with the
                        ' data.
                        RaiseEvent Update(ux.UserUpdateHandle, ux.data)
                    Case clsAdsConnData.enumAdsConnectType.UpdateCallback
                        ' The callback's integer return value is ignored, as it is for the Ex form
                        ' below, which passes an object handle.
                        ux.callBack.Invoke(ux.UserUpdateHandle, ux.data)
                    Case clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
                        ux.callBackEx.Invoke(ux.UserUpdateHandleEx, ux.data)
                    Case clsAdsConnData.enumAdsConnectType.None
                        If ux.ctrl IsNot Nothing Then
                            If Not (ux.propName = "") Then
                                Try
                                    ' Unlike CallByName above, this sets the property with no
                                    ' special cases, and errors are reported with the control and
                                    ' property name.
                                    CallByName(ux.ctrl, ux.propName, CallType.Set, ux.data)
                                Catch nex As Exception
                                    Try
                                        cBuild.msgBoxComm(nex, "Error colUpdate Control:" & ux.ctrl.Name & "  Prop:" & ux.propName)
                                    Catch ex As Exception
                                    End Try
                                End Try
                            End If
                            Exit Sub
                        End If
                    Case clsAdsConnData.enumAdsConnectType.PLCErr
                        ' Entries without tbRows are skipped. Otherwise the whole entry is passed
                        ' to the error list.
                        If ux.tbRows IsNot Nothing Then
                            Try
                                cErrorList.update(ux)
                            Catch ex As Exception
                                cBuild.msgBoxComm(ex, "Error colUpdate Errorlist....")
                            End Try
                        End If
                End Select
            Else
                ' Reached when the queue gave no entry and no aktUpdate was pending.
                cBuild.msgBoxComm("Error colUpdate....", True)
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Does nothing when office is set. Otherwise each connection is terminated with ads and False,
    ''' then both the connection list and the update queue are emptied. A failure in one termination
    ''' skips the rest of the loop and the connection clear, but the queue is still cleared.
    ''' </summary>
    Public Sub Clear()
        If office Then Exit Sub
        Dim cr As clsAdsConnData
        Try
            For Each cr In colConnect
                cr.terminate(ads, False)
                cr = Nothing
            Next
            colConnect.Clear()
        Catch ex As Exception
        End Try
        Try
            colUpdate.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the server's result, or 1 when nothing was written. Failures are also reported as
    ''' messages.
    ''' </summary>
    Public Function writeDataSet(ByVal plc As String, ByVal ds As DataSet, ByVal xpath As String, ByVal table As String) As Long
        Dim lg As Long = 1
        Try
            If Not cXMLDataSvr Is Nothing Then
                If isRunning Then

                    If Not plc = "" Then
                        Dim w As String = plc
                        ' The table name comes from the last dotted segment with any index
                        ' removed. For plc "MAIN.stRec[3]", sa1 is "stRec[3]" and the table
                        ' becomes "stRec". An empty xpath then becomes "/stRec[3]", so the service
                        ' gets "/dataentry/stRec[3]".
                        Dim sA() As String = plc.Split(".")
                        Dim sa1 As String = sA(sA.GetUpperBound(0))
                        w = sa1
                        If w.Contains("[") Then
                            sA = w.Split("[")
                            w = sA(0)
                        End If
                        If xpath = "" Then
                            ' Tables(0) must exist. If it does not, the exception is reported and
                            ' 1 is returned.
                            ds.Tables(0).TableName = w
                            xpath = "/" & sa1
                        Else
                            ds.Tables(0).TableName = w
                        End If
                        ' IgnoreOrder is set on the shared service object before every write, so
                        ' it stays true for later calls too.
                        cXMLDataSvr.IgnoreOrder = True
                        lg = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, ds.GetXml(), "/dataentry" & xpath, True)

                    Else
                        cLog.msgBoxComm("WriteXmlToSymbol: No PLC connect defined !")
                    End If

                End If
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error writeDataSet:", True)
        End Try
        Return lg
    End Function

    Public Function writeXmlToSymbol(ByVal plc As String, ByVal sXml As String, ByVal sXPath As String, Optional ByVal showError As Boolean = True) As Long
        Dim lg As Long = 1
        Try
            If Not cXMLDataSvr Is Nothing Then
                If isRunning Then
                    If Not plc = "" Then
                        cXMLDataSvr.IgnoreOrder = True
                        ' A name starting with "~" sends an empty symbol name and an empty XPath
                        ' to the service, and the given plc and sXPath are not used.
                        If plc.StartsWith("~") Then
                            lg = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, "", sXml, "", showError)
                        Else
                            lg = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, sXml, sXPath, showError)
                        End If
                    Else
                        cLog.msgBoxComm("writeXmlToSymbol: No PLC connect defined !")
                    End If

                End If
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error writeXmlToSymbol:", True)
        End Try
        Return lg
    End Function

    Public Function writeXmlToSymbol(ByVal plc As String, ByVal sXml As String, ByVal sXPath As String, ByVal xmlFile As String, Optional ByVal showError As Boolean = True) As Long
        Dim lg As Long = 1
        Try
            If Not cXMLDataSvr Is Nothing Then
                If isRunning Then
                    If Not plc = "" Then
                        cXMLDataSvr.IgnoreOrder = True
                        ' This overload passes the name through unchanged, including names
                        ' starting with "~".
                        lg = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, sXml, sXPath, showError)

                    Else
                        cLog.msgBoxComm("writeXmlToSymbol: No PLC connect defined !")
                    End If

                End If
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error writeXmlToSymbol:", True)
        End Try
        Return lg
    End Function

    Public Function writeSymbolToDataSet(ByVal plc As String, ByRef DS As DataSet) As Long
        On Error Resume Next
        writeSymbolToDataSet = 1

        ' DS is always replaced with a new "dataentry" DataSet, so the caller's previous set is
        ' lost even when reading fails.
        DS = New DataSet("dataentry")

        Dim sxml As String = ""
        ' A nonzero result from writeSymbolToXML returns 1 and leaves the empty DataSet.
        If writeSymbolToXML(plc, sxml) = 0 Then
            Dim sr As StringReader = New StringReader(sxml)
            If Not sxml = "" Then
                DS.ReadXml(sr)
            Else
                DS = New DataSet("dataentry")
                cLog.msgBoxComm("Error writeSymbolToXML from PLC-Variable:" & plc & " => No Data read!" & vbCrLf & "  " & sxml)
            End If
            ' Under Resume Next, a ReadXml failure shows up only in Err. The DataSet is then reset
            ' to an empty one and 1 is returned.
            If Err.Number <> 0 Then
                cLog.msgBoxComm("Error Load DataSet HEX:" & Hex(Err.Number) & vbCrLf & sxml & "  /  " & Err.Description)
                DS = New DataSet("dataentry")
            Else
                writeSymbolToDataSet = 0
            End If
        Else
            Exit Function
        End If

    End Function
    Public Function writeSymbolToFile(ByVal plc As String, ByVal file As String, Optional ByVal xPath As String = "") As Long
        On Error Resume Next
        writeSymbolToFile = 1

        Dim xml As String = ""

        If writeSymbolToXML(plc, xml, xPath) = 0 Then
            ' Deleting first makes the append produce a file that holds only this XML.
            Err.Clear()
            IO.File.Delete(file)
            IO.File.AppendAllText(file, xml)
            ' Returns 0 only when neither the delete nor the append raised an error.
            If Err.Number = 0 Then writeSymbolToFile = 0
        Else
            Exit Function
        End If

    End Function

    Public Function writeSymbolDataToFile(ByVal plc As String, ByVal file As String) As Long
        On Error Resume Next
        writeSymbolDataToFile = 1

        If cXMLDataSvr Is Nothing Then
            Exit Function
        Else
            If Not isRunning Then
                Exit Function
            End If
        End If
        Err.Clear()
        cXMLDataSvr.IgnoreOrder = True
        ' The service writes the file itself, and its result is returned. If the call raises, the
        ' assignment is skipped and the result stays 1.
        writeSymbolDataToFile = cXMLDataSvr.WriteSymbolToXmlFile(adsNetId, adsPort, plc, file, "", False)
        If Err.Number <> 0 Then
            cLog.msgBoxComm("Error writeSymbolDataToFile: " & Err.Description)
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Reads a symbol as XML and wraps it in elements rebuilt from the dotted name. The parent
    ''' segments always become nested elements. The last segment becomes an element too when it
    ''' holds an index.
    ''' </summary>
    Public Function writeSymbolToXML(ByVal plc As String, ByRef sXml As String, Optional ByVal xPath As String = "") As Long
        On Error Resume Next
        writeSymbolToXML = 1
        Dim sa() As String
        Dim fg, vg, ug, wG As String
        Dim apos As Integer
        Dim i, u As Integer
        If cXMLDataSvr Is Nothing Then
            Exit Function
        Else
            If Not isRunning Then
                Exit Function
            End If
        End If

        If Not plc = "" Then
            Err.Clear()
            sXml = ""
            Dim xpaths As String

            xpaths = ""
            sa = plc.Split(".")
            xpaths = sa(sa.GetUpperBound(0))

            ' Only the last segment's index is checked here. With an index, i includes the last
            ' segment in the wrapper. The read is first tried at "/dataentry" and, if empty, again
            ' at "/dataentry/" plus the name before "[".
            If xpaths.Contains("[") Then
                i = sa.GetUpperBound(0)
                sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry", True)
                If sXml = "" Then
                    Dim asA() As String
                    asA = xpaths.Split("[")
                    xpaths = asA(0)
                    Err.Clear()
                    sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry/" & xpaths, False)
                End If
            Else
                ' Without an index, the last segment is left out of the wrapper, and an explicit
                ' xPath replaces the element name used in the service XPath.
                i = sa.GetUpperBound(0) - 1
                If Not xPath = "" Then xpaths = xPath
                sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry/" & xpaths, False)
            End If
            ' Any service error blanks sXml and returns 1. An empty but error-free result is still
            ' wrapped and returns 0 after a message.
            If Not Err.Number = 0 Then
                cLog.msgBoxComm("Error TcXmlDataSrv HEX:" & Hex(Err.Number) & " PLCVar:" & plc & "  " & Err.Description)
                sXml = ""
            Else
                If sXml = "" Then cLog.msgBoxComm("Error TcXmlDataSrv.WriteSymbolToXml: No Symboldata written! PLCVar:" & plc, False, True)
                fg = "<dataentry>"
                wG = "</dataentry>"

                ' A leading dot, as in ".gVar", gives an empty first segment. It becomes a Global.
                ' element, and u starts at 1 to skip it. Otherwise u keeps its default 0.
                If sa(0) = "" Then
                    fg = fg & "<Global.>"
                    wG = "</Global.>" & wG
                    u = 1
                End If


                For u = u To i

                    ' For "aRec[2]", apos is 4, Val reads 2, and the element becomes <aRec
                    ' index="2">. For "a[1][2]", each bracket adds another nested <a> with its own
                    ' index. A "[" at position 0 is not treated as an index.
                    apos = sa(u).IndexOf("[")
                    vg = ""
                    ug = sa(u)
                    If apos > 0 Then
                        vg = " index=""" & Val(sa(u).Substring(apos + 1)) & """"
                        ug = sa(u).Substring(0, apos)
                        fg = fg & "<" & ug & vg & ">"
                        wG = "</" & ug & ">" & wG
                        apos = sa(u).IndexOf("[", apos + 1)
                        Do While apos > 0
                            vg = " index=""" & Val(sa(u).Substring(apos + 1)) & """"
                            fg = fg & "<" & ug & vg & ">"
                            wG = "</" & ug & ">" & wG
                            apos = sa(u).IndexOf("[", apos + 1)
                        Loop
                    Else
                        fg = fg & "<" & ug & vg & ">"
                        wG = "</" & ug & ">" & wG
                    End If

                Next
                ' The service's own dataentry tags are removed so the rebuilt wrapper supplies the
                ' only root.
                sXml = sXml.Replace("<dataentry>", "")
                sXml = sXml.Replace("</dataentry>", "")
                sXml = fg & vbCrLf & sXml & wG
                writeSymbolToXML = 0
            End If
        Else
            cLog.msgBoxComm("Error WriteXml: PLC Variable is Null !")

        End If

    End Function
    ''' <summary>
    ''' The net id and port parameters hide the class fields of the same names. When no service is
    ''' set, nothing is written and 0 is returned. An exception returns 1.
    ''' </summary>
    Public Function WriteXmlFileToSymbol(ByVal adsNetId As String, ByVal adsPort As Integer, ByVal sSymName As String, ByVal sXmlFile As String, ByVal sXPath As String) As Long
        Dim lRetVal As Long = 0
        Try
            If cXMLDataSvr Is Nothing Then
            Else

                lRetVal = cXMLDataSvr.WriteXmlFileToSymbol(adsNetId, adsPort, sSymName, sXmlFile, sXPath)
            End If
        Catch ex As Exception
            Try
                lRetVal = 1
                cLog.msgBoxComm(ex, "Error WriteXmlFileToSymbol:", True)
            Catch nex As Exception
                lRetVal = 1
            End Try
        End Try
        Return lRetVal
    End Function
    Friend Function LoadXMLToDataSet(ByVal DS As DataSet, ByVal xml As String) As Long
        Dim lg As Long = 1
        Try
            Dim sr As StringReader = New StringReader(xml)
            ' An existing DataSet is reset, dropping its tables and schema before reading, so a
            ' failed read leaves it empty. Returns 0 on success, 1 on any failure.
            If DS Is Nothing Then DS = New DataSet() Else DS.Reset()
            DS.ReadXml(sr)
            lg = 0
        Catch ex As Exception
            lg = 1
        End Try
        Return lg
    End Function

    ''' <summary>
    ''' Registry of clsADS instances keyed by a counter string. Keys only grow and are never reused,
    ''' so the same instance added twice gets two keys.
    ''' </summary>
    Friend Class clsStatus
        Friend colStatus As New Collection

        Dim id As Integer = 0

        ''' <summary>
        ''' Reading this default property registers the instance as a side effect and returns its
        ''' new key. The key is returned even if the add fails.
        ''' </summary>
        Default Friend ReadOnly Property addCls(ByVal c As clsADS) As String
            Get
                Try
                    id += 1
                    colStatus.Add(c, id.ToString)
                Catch ex As Exception
                End Try
                Try
                    If flagADSDebug > 0 Then
                        logIt("ADS Start ID: " & id & "  " & c.resourceName & " (" & colStatus.Count.ToString & ")", "ADS")
                    End If

                Catch ex As Exception
                End Try

                Return id.ToString
            End Get
        End Property

        ''' <summary>
        ''' Unknown keys are ignored. The resource name is read only for the log line before the
        ''' entry is removed.
        ''' </summary>
        Friend Sub close(ByVal id As String)
            Try
                If colStatus.Contains(id) Then
                    Dim ch As String = ""
                    Try
                        Dim c1 As clsADS = colStatus.Item(id)
                        ch = c1.resourceName
                        c1 = Nothing
                    Catch ex As Exception
                    End Try
                    colStatus.Remove(id)
                    Try
                        If flagADSDebug > 0 Then
                            logIt("ADS Ende ID: " & id & "  " & ch & " (" & colStatus.Count.ToString & ")", "ADS")
                        End If

                    Catch ex As Exception
                    End Try


                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Builds one adsRunningState line per instance. With onlyError, only instances with
        ''' connect error text or adsErr set are listed. An empty registry gives "".
        ''' </summary>
        Public Function Status(Optional ByVal onlyError As Boolean = True) As String
            Dim sopt As String = ""
            Try
                If colStatus.Count > 0 Then
                    For Each c1 As clsADS In colStatus
                        If onlyError Then
                            If Not c1.adsConnectErr = "" Or c1.adsErr Then
                                sopt = sopt & c1.adsRunningState & vbCrLf
                            End If
                        Else
                            sopt = sopt & c1.adsRunningState & vbCrLf
                        End If

                    Next
                End If
            Catch ex As Exception
            End Try
            Return sopt
        End Function

    End Class

    Friend Delegate Function CallbackInvoke(ByVal c As Object) As Integer
    Public Delegate Sub TwinCATAdsStateEventHandler(ByVal TwinCATState As enumADSState, ByVal PLCState As enumADSState)
    ''' <summary>
    ''' Used by the UpdateCallback connection type with the entry's integer handle, while the Ex
    ''' form below takes an object handle.
    ''' </summary>
    Public Delegate Function UpdateCallback(ByVal userHandle As Integer, ByVal data As Object) As Integer
    Public Delegate Function UpdateCallbackEx(ByVal userHandle As Object, ByVal data As Object) As Integer
End Class
