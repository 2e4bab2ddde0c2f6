' Drains a queue of pending PLC value updates on a timer tick and applies each one to its target:
' a control property, a raised event or a user callback. A tick handles one item, and a pending
' aktUpdate is taken in place of the front of colUpdate, so the timer interval sets how fast the
' UI follows the PLC. Clear terminates the connections and empties both collections. clsStatus
' keeps a numbered registry of live clsADS instances for logging and error summaries. The XML
' helpers move data between PLC symbols and XML text, files or DataSets through a cXMLDataSvr that
' is created on first use and shared by later calls.
Imports TwinCAT.Ads
Imports System.Threading
Imports System.Data
Imports System.IO
Imports System.Drawing

Partial Public Class clsADS

#Region "tmr - Update"

    ''' <summary>
    ''' Handles one queued update per tick. The body sits in a Try with an empty Catch. An error
    ''' while applying an entry therefore drops that entry silently, because it has already been
    ''' removed from the queue.
    ''' </summary>
    Private Sub tmrUpdate_Tick(sender As Object, e As EventArgs) Handles tmrUpdate.Tick
        Dim c As clsAdsConnData
        Dim bmp As String
        Dim i As Integer = 0

        ' stopUpdateTmr pauses processing without stopping the timer, so queued entries stay in
        ' colUpdate until the flag is cleared.
        If stopUpdateTmr Then Exit Sub
        Try
            i = colUpdate.Count
            ' With an empty queue the timer is stopped. The second Count check catches an entry
            ' added between the first check and Stop, and restarts the timer for it. If the queue
            ' is still empty the tick ends here with the timer stopped, and nothing in this method
            ' starts it again.
            If colUpdate.Count = 0 Then
                tmrUpdate.Stop()
                If colUpdate.Count = 0 Then Exit Sub
                tmrUpdate.Start()
            End If
            If i > 2 Then
                i = 2
            End If

            c = Nothing
            ' colUpdate is read from index 1, its front entry, which is then removed. delAktive is
            ' True only for the span of this read-and-remove. A failed read or remove is ignored
            ' and leaves c as Nothing.
            If aktUpdate Is Nothing Then
            delAktive = True
            Try
                c = colUpdate(1)
            Catch ex As Exception

            End Try
            Try
                colUpdate.Remove(1)
            Catch ex As Exception

            End Try
            delAktive = False
            End If
            ' aktUpdate takes precedence, and the oldest queue entry then stays queued for a later
            ' tick. aktUpdate is cleared so that it is applied only once.
            If c Is Nothing AndAlso aktUpdate IsNot Nothing Then
                c = aktUpdate
                aktUpdate = Nothing
            End If

            If c IsNot Nothing Then
                Try
                    ' An entry without data is dropped. It is already out of the queue, and the
                    ' tick ends without applying anything.
                    If c.data Is Nothing Then Exit Sub
                Catch ex As Exception

                End Try
                Try

                Catch ex As Exception

                End Try

                ' connectType chooses how the value is delivered: written to a control property,
                ' raised as the update event, or passed to one of the two callback delegates.
                Select Case c.connectType
                    Case clsAdsConnData.enumAdsConnectType.CallByName
                        If c.ctrl IsNot Nothing Then
                            Try
                                ' A few property names get conversions of their own, and any other
                                ' name is set by late binding with the raw value. An empty
                                ' propName means nothing is written.
                                If c.propName <> "" Then
                                    Select Case c.propName
                                        Case "Text"
                                            c.ctrl.Text = c.data.ToString
                                        Case "Visible"
                                            ' CBool on the string form accepts "True" and "False"
                                            ' as well as numeric text such as "0" or "1". Other
                                            ' text throws, and the surrounding Try swallows the
                                            ' error.
                                            c.ctrl.Visible = CBool(c.data.ToString)
                                        Case "Enabled"
                                            ' Only a real Boolean can enable the control. Any
                                            ' other data type, even the string "True", disables
                                            ' it.
                                            If c.data.GetType.Name = "Boolean" Then
                                                c.ctrl.Enabled = CBool(c.data.ToString)
                                            Else
                                                c.ctrl.Enabled = False
                                            End If
                                        Case "Image"
                                            ' The value is a file name relative to the Bilder
                                            ' folder under appPath: data "valve.png" loads
                                            ' appPath\Bilder\valve.png. A missing file clears the
                                            ' image.
                                            bmp = c.data.ToString
                                            bmp = appPath & "\Bilder\" & bmp
                                            If System.IO.File.Exists(bmp) Then
                                                Try
                                                    ' The old image is fetched before the new one is set
                                                    ' and is disposed only afterwards, so the control
                                                    ' never holds a disposed image. Image.FromFile keeps
                                                    ' the file open until the new image is itself
                                                    ' disposed.
                                                    Dim oldImg As IDisposable = TryCast(CallByName(c.ctrl, c.propName, CallType.Get), IDisposable)
                                                    CallByName(c.ctrl, c.propName, CallType.Set, Image.FromFile(bmp))
                                                    If oldImg IsNot Nothing Then oldImg.Dispose()
                                                Catch ex As Exception

                                                End Try
                                            Else
                                                Try
                                                    Dim tmpImg As Image = Nothing
                                                    CallByName(c.ctrl, c.propName, CallType.Set, tmpImg)
                                                Catch ex As Exception

                                                End Try
                                            End If
                                        Case "BackColor"
                                            Try
                                                ' A code of 0 leaves the colour unchanged, and 1 to
                                                ' 167 is taken as a KnownColor value. -1 means
                                                ' Transparent, and any other integer is read as a
                                                ' Win32 colour: 255 gives pure red through
                                                ' ColorTranslator.FromWin32. Non-Int32 data is
                                                ' reported as a type error instead.
                                                If c.data.GetType.ToString = "System.Int32" Then
                                                    Dim iColor As Integer = 0
                                                    iColor = CInt(c.data)
                                                    If iColor <> 0 Then
                                                        If iColor >= 1 And iColor <= 167 Then
                                                            Dim ic As KnownColor = 0
                                                            ic = iColor
                                                            c.ctrl.BackColor = Color.FromKnownColor(ic)
                                                        Else
                                                            If iColor = -1 Then
                                                                c.ctrl.BackColor = System.Drawing.Color.Transparent
                                                            Else
                                                                c.ctrl.BackColor = ColorTranslator.FromWin32(iColor)
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    msgboxComm("TypError colUpdate BackColor " & c.key & "  Var:" & c.varName & " => Typ " & c.data.GetType.ToString, True)
                                                End If
                                            Catch ex As Exception
                                                msgboxComm(ex, "Error colUpdate BackColor " & c.varName)
                                            End Try
                                            ' ctrl2 takes the first control's back colour
                                            ' afterwards, even when the code was 0 or the
                                            ' conversion failed and the first control kept its old
                                            ' colour.
                                            Try
                                                If c.ctrl2 IsNot Nothing Then
                                                    c.ctrl2.BackColor = c.ctrl.BackColor
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        ' Uses the same colour codes as BackColor. After a
                                        ' non-zero code the fore colour is also recalculated from
                                        ' the new back colour by ContrastForeColor, and both
                                        ' colours are copied to ctrl2.
                                        Case "BackForeColor"
                                            Try
                                                If c.data.GetType.ToString = "System.Int32" Then
                                                    Dim iColor As Integer = 0
                                                    iColor = CInt(c.data)
                                                    If iColor <> 0 Then
                                                        If iColor >= 1 And iColor <= 167 Then
                                                            Dim ic As KnownColor = 0
                                                            ic = iColor
                                                            c.ctrl.BackColor = Color.FromKnownColor(ic)
                                                        Else
                                                            If iColor = -1 Then
                                                                c.ctrl.BackColor = System.Drawing.Color.Transparent
                                                            Else
                                                                c.ctrl.BackColor = ColorTranslator.FromWin32(iColor)
                                                            End If
                                                        End If
                                                        Try
                                                            c.ctrl.ForeColor = ContrastForeColor(c.ctrl.BackColor)
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                Else
                                                    msgboxComm("TypError colUpdate BackColor " & c.key & "  Var:" & c.varName & " => Typ " & c.data.GetType.ToString, True)
                                                End If
                                            Catch ex As Exception
                                                msgboxComm(ex, "Error colUpdate BackColor " & c.varName)
                                            End Try
                                            Try
                                                If c.ctrl2 IsNot Nothing Then
                                                    c.ctrl2.BackColor = c.ctrl.BackColor
                                                    c.ctrl2.ForeColor = c.ctrl.ForeColor
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        Case Else
                                            ' The data is passed unchanged, so its type must
                                            ' already suit the property. A mismatch throws, and
                                            ' the surrounding Try ignores it.
                                            CallByName(c.ctrl, c.propName, CallType.Set, c.data)
                                    End Select
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Case clsAdsConnData.enumAdsConnectType.FireEvent
                        RaiseEvent update(c.UserUpdateHandle, c.data)
                    ' The two callback kinds differ in their handle: UserUpdateHandle for
                    ' UpdateCallback, and UserUpdateHandleEx as an Object for UpdateCallbackEx.
                    ' Their Integer results are discarded.
                    Case clsAdsConnData.enumAdsConnectType.UpdateCallback
                        c.callBack(c.UserUpdateHandle, c.data)
                    Case clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
                        c.callBackEx(c.UserUpdateHandleEx, c.data)
                    ' Writes the raw value by late binding, as the CallByName Case Else does.
                    ' Here, though, a failure is reported through msgboxComm with the control and
                    ' property names.
                    Case clsAdsConnData.enumAdsConnectType.None
                        If c.ctrl IsNot Nothing Then
                            If c.propName <> "" Then
                                Try
                                    CallByName(c.ctrl, c.propName, CallType.Set, c.data)
                                Catch ex As Exception
                                    Try
                                        msgboxComm(ex, "Error colUpdate Control:" & c.ctrl.Name & "  Prop:" & c.propName)
                                    Catch ex1 As Exception

                                    End Try
                                End Try
                            End If
                        End If
                    Case clsAdsConnData.enumAdsConnectType.PLCErr
                        If c.tbRows IsNot Nothing Then
                        End If
                End Select
            Else
                ' Reached when no aktUpdate was pending and the front of the queue could not be
                ' read.
                msgboxComm("Error colUpdate....", True)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Terminates every connection in colConnect against the shared ads client, then empties
    ''' colConnect and the pending update queue. When office is set, nothing is cleared. The queue
    ''' is cleared in its own Try, so a failure while terminating connections still leaves no stale
    ''' updates behind.
    ''' </summary>
    Public Sub Clear()
        If office Then Exit Sub
        Dim c As clsAdsConnData
        Try
            For Each c In colConnect
                c.terminate(ads, False)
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

    ''' <summary>
    ''' Numbered registry of clsADS instances. Each is keyed by the string form of an increasing
    ''' counter and is used for start and end logging and for collecting running states.
    ''' </summary>
    Friend Class clsStatus

        Friend colStatus As New Collection
        Private id As Integer = 0

        ''' <summary>
        ''' Reading this default property registers c as a side effect. The counter is incremented
        ''' first, so ids start at "1" and are not reused within one clsStatus. The new id is
        ''' returned, even if Add fails, for a later close call.
        ''' </summary>
        Friend Default ReadOnly Property addCls(ByVal c As clsADS) As String
            Get
                Try
                    id += 1
                    colStatus.Add(c, id.ToString)
                Catch ex As Exception

                End Try

                Try
                    If flagADSDebug > 0 Then
                        logIt("ADS Start ID: " & id & "  " & c.resourceName & " (" & colStatus.Count & ")")
                    End If
                Catch ex As Exception

                End Try
                Return id.ToString
            End Get
        End Property

        ''' <summary>
        ''' Removes the instance registered under id, and unknown ids are ignored. The resource name
        ''' is read before removal so the closing log line can still name it.
        ''' </summary>
        Friend Sub close(ByVal id As String)

            Try
                If colStatus.Contains(id) Then
                    Dim resourceName As String = ""
                    Try
                        Dim c As clsADS = colStatus(id)
                        resourceName = c.resourceName
                        c = Nothing
                    Catch ex As Exception

                    End Try
                    colStatus.Remove(id)
                    Try
                        If flagADSDebug > 0 Then
                            logIt("ADS Ende ID: " & id & "  " & resourceName & " (" & colStatus.Count & ")")
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds one line per registered instance from adsRunningState, separated by CR LF. With
        ''' onlyError True, the default, only instances with a non-empty adsConnectErr or with
        ''' adsErr set are listed. An empty registry, or one with no errors, yields "".
        ''' </summary>
        Public Function Status(Optional ByVal onlyError As Boolean = True) As String
            Status = ""
            Try
                If colStatus.Count > 0 Then
                    For Each c As clsADS In colStatus
                        With c
                            If onlyError Then
                                If .adsConnectErr <> "" Or .adsErr Then
                                    Status = Status & .adsRunningState & vbCrLf
                                End If
                            Else
                                Status = Status & .adsRunningState & vbCrLf
                            End If
                        End With
                    Next
                End If
            Catch ex As Exception

            End Try

        End Function

    End Class

#Region "WriteXML"

    ''' <summary>
    ''' Writes a DataSet's XML into a PLC symbol. The last dotted part of plc names the first table
    ''' and, when xpath is empty, the XPath: "MAIN.stRecipe[3]" gives table "stRecipe" and XPath
    ''' "/dataentry/stRecipe[3]". The result is 1 unless the server call runs, in which case its
    ''' result is returned. ds needs at least one table; otherwise the error is reported and 1 is
    ''' returned.
    ''' </summary>
    Public Function writeDataSet(plc As String, ds As DataSet, xpath As String, table As String) As Long
        Dim ret As Long = 1
        Try
            If cXMLDataSvr Is Nothing Then
                cXMLDataSvr = New clsXMLDataSvr
            End If
            If cXMLDataSvr Is Nothing = False Then
                If isRunning = True Then
                    If plc <> "" Then
                        Dim varName As String = plc
                        Dim ts As String
                        Dim sp As String()
                        sp = plc.Split(".")
                        ts = sp(sp.GetUpperBound(0))
                        varName = ts
                        If varName.Contains("[") Then
                            sp = varName.Split("[")
                            varName = sp(0)
                        End If
                        If xpath = "" Then
                            ds.Tables(0).TableName = varName
                            xpath = "/" & ts
                        Else
                            ds.Tables(0).TableName = varName
                        End If
                        cXMLDataSvr.IgnoreOrder = True
                        ret = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, ds.GetXml, "/dataentry" & xpath, True)

                    Else
                        msgboxComm("WriteXmlToSymbol: No PLC connect defined !", True)
                    End If
                End If
            End If
        Catch ex As Exception
            msgboxComm(ex, "Error writeDataSet:")
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Sends XML text to a symbol at the given XPath. When plc starts with "~", an empty symbol
    ''' name and an empty XPath are passed instead. The result is 1 when isRunning is False or plc
    ''' is empty, and otherwise the server's result.
    ''' </summary>
    Public Function writeXmlToSymbol(plc As String, sXml As String, sXPath As String) As Long
        Dim ret As Long = 1

        Try
            If cXMLDataSvr Is Nothing Then
                cXMLDataSvr = New clsXMLDataSvr
            End If
            If cXMLDataSvr Is Nothing = False Then
                If isRunning = True Then
                    If plc <> "" Then
                        cXMLDataSvr.IgnoreOrder = True
                        If plc.StartsWith("~") Then
                            ret = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, "", sXml, "", True)
                        Else
                            ret = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, sXml, sXPath, True)
                        End If
                    Else
                        msgboxComm("writeXmlToSymbol: No PLC connect defined !", True)
                    End If
                End If
            End If
        Catch ex As Exception
            msgboxComm(ex, "Error writeXmlToSymbol:")
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Does the same as the three-argument overload, without the "~" handling.
    ''' </summary>
    Public Function writeXmlToSymbol(plc As String, sXml As String, sXPath As String, xmlFile As String) As Long
        Dim ret As Long = 1

        Try
            If cXMLDataSvr Is Nothing Then
                cXMLDataSvr = New clsXMLDataSvr
            End If
            If cXMLDataSvr Is Nothing = False Then
                If isRunning = True Then
                    If plc <> "" Then
                        cXMLDataSvr.IgnoreOrder = True
                        ret = cXMLDataSvr.WriteXmlToSymbol(adsNetId, adsPort, plc, sXml, sXPath, True)
                    Else
                        msgboxComm("writeXmlToSymbol: No PLC connect defined !", True)
                    End If
                End If
            End If
        Catch ex As Exception
            msgboxComm(ex, "Error writeXmlToSymbol:")
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Reads plc into a fresh DataSet named "dataentry" and points the caller's reference at it.
    ''' Under On Error Resume Next, a ReadXml failure shows only in Err afterwards; DS is then reset
    ''' to an empty DataSet and 1 is returned. If reading the symbol fails, DS stays an empty
    ''' DataSet and 1 is returned.
    ''' </summary>
    Public Function writeSymbolToDataSet(plc As String, ByRef DS As DataSet) As Long
        On Error Resume Next
        writeSymbolToDataSet = 1

        DS = New DataSet("dataentry")
        Dim xml As String = ""
        If writeSymbolToXML(plc, xml) = 0 Then
            Dim sr As New StringReader(xml)
            ' Empty XML gives an empty DataSet and a message. If no error is pending, 0 is still
            ' returned.
            If xml <> "" Then
                DS.ReadXml(sr)
            Else
                DS = New DataSet("dataentry")
                msgboxComm("Error writeSymbolToXML from PLC-Variable:" & plc & " => No Data read!" & vbCrLf & "  " & xml, True)
            End If
            If Err.Number Then
                msgboxComm("Error Load DataSet HEX:" & Hex(Err.Number) & vbCrLf & xml & "  /  " & Err.Description, True)
                DS = New DataSet("dataentry")
            Else
                writeSymbolToDataSet = 0
            End If
        Else
        End If

    End Function

    ''' <summary>
    ''' Saves the symbol's wrapped XML to file and overwrites it: Delete, which does not fail for a
    ''' missing file, followed by AppendAllText gives a fresh file. Err is cleared first, so only
    ''' these two writes decide the result, and 0 means both succeeded.
    ''' </summary>
    Public Function writeSymbolToFile(plc As String, file As String, Optional xPath As String = "") As Long
        On Error Resume Next
        writeSymbolToFile = 1

        Dim xml As String = ""
        If writeSymbolToXML(plc, xml, xPath) = 0 Then
            Err.Clear()
            System.IO.File.Delete(file)
            System.IO.File.AppendAllText(file, xml)
            If Err.Number = 0 Then writeSymbolToFile = 0
        Else
        End If

    End Function

    ''' <summary>
    ''' Lets the server write the symbol to file directly, without the parent wrapping that
    ''' writeSymbolToXML adds. The server's return value is passed through, and 1 is returned if the
    ''' server object is missing or isRunning is False.
    ''' </summary>
    Public Function writeSymbolDataToFile(plc As String, file As String) As Long
        On Error Resume Next
        writeSymbolDataToFile = 1

        If cXMLDataSvr Is Nothing Then
            cXMLDataSvr = New clsXMLDataSvr
        End If
        If cXMLDataSvr Is Nothing Then
            Exit Function
        Else
            If isRunning = True Then

            Else
                Exit Function
            End If
        End If

        Err.Clear()
        cXMLDataSvr.IgnoreOrder = True
        writeSymbolDataToFile = cXMLDataSvr.WriteSymbolToXmlFile(adsNetId, adsPort, plc, file, "", False)
        If Err.Number Then
            msgboxComm("Error writeSymbolDataToFile: " & Err.Description, True)
        Else
        End If

    End Function

    ''' <summary>
    ''' Reads a symbol as XML and wraps it in elements for its parent path, so the text carries the
    ''' symbol's position. On success sXml starts with &lt;dataentry&gt; and 0 is returned. On an
    ''' error sXml is "" and 1 is returned, and an empty plc only shows a message.
    ''' </summary>
    Public Function writeSymbolToXML(plc As String, ByRef sXml As String, Optional xPath As String = "") As Long
        On Error Resume Next
        writeSymbolToXML = 1

        If cXMLDataSvr Is Nothing Then
            cXMLDataSvr = New clsXMLDataSvr
        End If
        If cXMLDataSvr Is Nothing Then
            Exit Function
        Else
            If isRunning = True Then

            Else
                Exit Function
            End If
        End If

        Dim sp As String()
        Dim sXmlCr As String
        Dim sXmlCr2 As String
        Dim i As Integer
        Dim n As Integer

        If plc <> "" Then
            Err.Clear()
            sXml = ""
            Dim addVarName As String = ""
            sp = plc.Split(".")
            addVarName = sp(sp.GetUpperBound(0))
            ' An indexed last part is first read with XPath "/dataentry". If that yields nothing,
            ' it is retried with the bare name, e.g. "/dataentry/arr" for "arr[2]". Here n
            ' includes the last part, so it is wrapped too; for plain names n stops one short.
            If addVarName.Contains("[") Then
                n = sp.GetUpperBound(0)
                sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry", True)
                If sXml = "" Then
                    Dim sp2 As String() = addVarName.Split("[")
                    addVarName = sp2(0)
                    Err.Clear()
                    sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry/" & addVarName, False)
                End If
            Else
                ' For a non-indexed symbol, a non-empty xPath replaces the last name in the
                ' requested XPath. Without one, "MAIN.stA.fB" gives n = 1 and the XPath
                ' "/dataentry/fB".
                n = sp.GetUpperBound(0) - 1
                If xPath <> "" Then
                    addVarName = xPath
                End If
                sXml = cXMLDataSvr.WriteSymbolToXml(adsNetId, adsPort, plc, "/dataentry/" & addVarName, False)
            End If
            If Err.Number Then
                msgboxComm("Error TcXmlDataSrv HEX:" & Hex(Err.Number) & " PLCVar:" & plc & "  " & Err.Description, True)
                sXml = ""
            Else
                ' Opening tags are appended in path order and closing tags prepended, so they nest
                ' correctly. For "MAIN.stA.fB" the wrapper is <dataentry><MAIN><stA> ...
                ' </stA></MAIN></dataentry>.
                sXmlCr = "<dataentry>"
                sXmlCr2 = "</dataentry>"
                ' A leading dot leaves sp(0) empty, so a <Global.> element is added and the loop
                ' starts at 1 instead of the default 0 of i. For ".gVar", n is 0 and only the
                ' dataentry and Global. wrappers are added.
                If sp(0) = "" Then
                    sXmlCr = sXmlCr & "<Global.>"
                    sXmlCr2 = "</Global.>" & sXmlCr2
                    i = 1
                End If
                For i = i To n
                    Dim ipos As Integer = sp(i).IndexOf("[")
                    Dim subItm As String = ""
                    Dim xName As String = sp(i)
                    ' Each bracket becomes one nested element with an index attribute, and Val
                    ' reads its leading number: "arr[1][2]" yields <arr index="1"><arr index="2">.
                    ' A bracket at position 0 is not read as an index.
                    If ipos > 0 Then
                        subItm = " index=""" & Val(sp(i).Substring(ipos + 1)) & """"
                        xName = sp(i).Substring(0, ipos)
                        sXmlCr = sXmlCr & "<" & xName & subItm & ">"
                        sXmlCr2 = "</" & xName & ">" & sXmlCr2
                        ipos = sp(i).IndexOf("[", ipos + 1)
                        Do While ipos > 0
                            subItm = " index=""" & Val(sp(i).Substring(ipos + 1)) & """"
                            sXmlCr = sXmlCr & "<" & xName & subItm & ">"
                            sXmlCr2 = "</" & xName & ">" & sXmlCr2
                            ipos = sp(i).IndexOf("[", ipos + 1)
                        Loop
                    Else
                        sXmlCr = sXmlCr & "<" & xName & subItm & ">"
                        sXmlCr2 = "</" & xName & ">" & sXmlCr2
                    End If
                Next
                ' The server's own dataentry tags are stripped, so the content sits inside the
                ' rebuilt wrapper, which carries the only dataentry root.
                sXml = sXml.Replace("<dataentry>", "")
                sXml = sXml.Replace("</dataentry>", "")
                sXml = sXmlCr & vbCrLf & sXml & sXmlCr2
                writeSymbolToXML = 0
            End If
        Else
            msgboxComm("Error WriteXml: PLC Variable is Null !", True)
        End If
    End Function

    ''' <summary>
    ''' This writer uses the net id and port passed in, which hide the class's adsNetId and adsPort,
    ''' and it does not check isRunning. A thrown error gives 1 and a message; otherwise the
    ''' server's result is returned.
    ''' </summary>
    Public Function WriteXmlFileToSymbol(adsNetId As String, adsPort As Integer, sSymName As String, sXmlFile As String, sXPath As String) As Long
        Dim ret As Long = 0
        Try
            If cXMLDataSvr Is Nothing Then
                cXMLDataSvr = New clsXMLDataSvr
            End If
            If cXMLDataSvr Is Nothing Then
                Exit Function
            End If
        Catch ex As Exception

        End Try
        Try
            ret = cXMLDataSvr.WriteXmlFileToSymbol(adsNetId, adsPort, sSymName, sXmlFile, sXPath)
        Catch ex As Exception
            Try
                ret = 1
                msgboxComm(ex, "Error WriteXmlFileToSymbol:")
            Catch ex1 As Exception
                ret = 1
            End Try
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Fills the DataSet with the parsed XML. Reset first drops existing tables and data, so
    ''' nothing from earlier loads is merged in. Returns 0 on success and 1 if parsing fails.
    ''' </summary>
    Friend Function LoadXMLToDataSet(ByVal DS As DataSet, xml As String) As Long
        Dim ret As Long = 1
        Dim sr As StringReader
        Try
            sr = New StringReader(xml)
            If DS Is Nothing Then DS = New DataSet Else DS.Reset()
            DS.ReadXml(sr)
            ret = 0
        Catch ex As Exception
            ret = 1
        End Try
        Return ret
    End Function

#End Region

    Friend Delegate Function CallbackInvoke(ByVal c As Object) As Integer
    Public Delegate Sub TwinCATAdsStateEventHandler(ByVal TwinCATState As enumADSState, ByVal PLCState As enumADSState)
    ''' <summary>
    ''' These are the signatures invoked for UpdateCallback and UpdateCallbackEx entries by the
    ''' update timer; the Ex form takes its handle as an Object.
    ''' </summary>
    Public Delegate Function UpdateCallback(ByVal userHandle As Integer, ByVal data As Object) As Integer
    Public Delegate Function UpdateCallbackEx(ByVal userHandle As Object, ByVal data As Object) As Integer

    ''' <summary>
    ''' The values are explicit, so a numeric state code converts directly to a member, e.g. 5 to
    ''' Run and 6 to Stop.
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

    Public Delegate Sub reConnectAdsEventHandler()
    ''' <summary>
    ''' Has the same parameters as the update event raised for FireEvent entries: the entry's
    ''' UserUpdateHandle and its data.
    ''' </summary>
    Public Delegate Sub updateEventHandler(ByVal UserUpdateHandle As Integer, ByVal data As Object)

End Class
