' Registers PLC variables for ADS change notifications and records each registration in the shared
' colConnect collection, keyed by resource name, "#" and connect ID. Each public entry point fills
' a clsAdsConnData with a connect type (PLCErr, FireEvent, UpdateCallback or UpdateCallbackEx), a
' conversion type and a refresh value, sets its callBackInvoke to doUpdate, and passes it to
' connectVar. connectVar replaces or adds the record and removes the key from colUpdate. It then
' resolves the symbol on AdsClient and chooses the .NET scalar or array type for
' AddDeviceNotificationEx. Every method returns 0 only when a notification handle was obtained,
' and 1 otherwise, including when office is set.
Imports TwinCAT.Ads

Partial Public Class AdsConnection
    '-------------------

    '-------------------------------

    Friend Function addErrConnect(ByVal VarName As String, ByVal strArg As String, ByVal connectId As String, ByVal tbRows As DataRowCollection, ByVal refId As String, ByVal minVal As Integer, ByVal maxVal As Integer, ByVal resName As String, ByVal convType As clsAdsConnData.enumAdsConvertType) As Long
        ' Builds a PLCErr registration that keeps the caller's DataRowCollection, reference ID,
        ' min/max range and conversion type on the record. When office is set it returns 1 without
        ' touching ADS. Any exception also leaves the result at 1 after it is logged through
        ' adsErrOut.
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As AdsDatatypeId = 0
        Dim ret As Long
        ret = 1
        If office Then Return 1
        Try

            ' Under TwinCAT 3, a name starting with "." is made absolute by prefixing GVLName; if
            ' GVLName were "GVL", ".alarm" would become "GVL.alarm". Names without a leading dot,
            ' and all names under other versions, pass through unchanged.
            If (TwinCATVersion = 3) Then
                If VarName.StartsWith(".") Then VarName = GVLName & VarName
            End If

            cAdsConnData.varName = VarName
            cAdsConnData.stringArg = strArg
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = tbRows
            cAdsConnData.refId = refId
            cAdsConnData.minVal = minVal
            cAdsConnData.maxVal = maxVal
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.PLCErr
            cAdsConnData.convertType = convType

            ' Both spellings are compared because under TwinCAT 3 the name has already been
            ' prefixed above, while under other versions it keeps its leading dot. This one array
            ' gets a refresh of 1 and every other error variable gets 200. connectVar only
            ' replaces values that are not above zero, so both values survive.
            If VarName = ".collect_msg_current_array" OrElse VarName = GVLName & ".collect_msg_current_array" Then
                cAdsConnData.refresh = 1
            Else
                cAdsConnData.refresh = 200
            End If


            cAdsConnData.resourceName = resName
            ' For resource "Res1" and connect ID "7" the key is "Res1#7". connectVar looks this
            ' key up, so reusing a connect ID within the same resource replaces the earlier
            ' registration instead of adding a second one.
            cAdsConnData.key = resName & "#" & connectId
            ' Every record built in this file gets doUpdate as callBackInvoke. Registrations
            ' differ only in connectType, conversion and the stored callback or handle.
            cAdsConnData.callBackInvoke = AddressOf doUpdate

            ret = connectVar(cAdsConnData)
        Catch ex As System.Exception

            adsErrOut("Connect " & VarName & "  Res:" & resName & "  Ref:" & refId, "", adsType.ToString, ex)

        End Try
        Return (ret)
    End Function

    ''' <summary>
    ''' Registers a FireEvent connection with no row table, reference or range. A refresh of 0 lets
    ''' connectVar substitute connectRefresh, or 200 if that is not above zero.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String) As Long
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As AdsDatatypeId = 0
        Dim ret As Long
        ret = 1

        If office Then Return 1

        Try
            If (TwinCATVersion = 3) Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = 0

            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId
            cAdsConnData.callBackInvoke = AddressOf doUpdate

            ret = connectVar(cAdsConnData)
        Catch ex As System.Exception

            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)

        End Try
        Return (ret)
    End Function
    ''' <summary>
    ''' Same as the four-argument FireEvent overload, except that showMsgBox is forwarded to
    ''' connectVar.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal showMsgBox As Boolean) As Long
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As AdsDatatypeId = 0
        Dim ret As Long
        ret = 1
        If office Then Return 1

        Try
            If (TwinCATVersion = 3) Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = 0

            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId
            cAdsConnData.callBackInvoke = AddressOf doUpdate

            ret = connectVar(cAdsConnData, showMsgBox)
        Catch ex As System.Exception

            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)

        End Try
        Return (ret)
    End Function
    ''' <summary>
    ''' FireEvent registration with a caller-chosen refresh. Inside connectVar, a value of 0 or
    ''' below still falls back to connectRefresh and then to 200.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal refresh As Integer) As Long
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As AdsDatatypeId = 0
        Dim ret As Long
        ret = 1
        If office Then Return 1

        Try
            If (TwinCATVersion = 3) Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = refresh

            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId
            cAdsConnData.callBackInvoke = AddressOf doUpdate

            ret = connectVar(cAdsConnData)
        Catch ex As System.Exception

            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)

        End Try
        Return (ret)
    End Function
    ''' <summary>
    ''' Combines the explicit refresh of the previous overload with the showMsgBox forwarding.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal refresh As Integer, ByVal showMsgBox As Boolean) As Long
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As AdsDatatypeId = 0
        Dim ret As Long
        ret = 1
        If office Then Return 1

        Try
            If (TwinCATVersion = 3) Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = refresh

            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId
            cAdsConnData.callBackInvoke = AddressOf doUpdate

            ret = connectVar(cAdsConnData, showMsgBox)
        Catch ex As System.Exception

            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)

        End Try
        Return (ret)
    End Function
    ''' <summary>
    ''' Registers an UpdateCallback connection: the caller's delegate goes into callBack next to the
    ''' integer UserUpdateHandle, and refresh 0 selects the default interval.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal callBack As UpdateCallback) As Long
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As AdsDatatypeId = 0
        Dim ret As Long
        ret = 1
        If office Then Return 1

        Try
            If (TwinCATVersion = 3) Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.UpdateCallback
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = 0
            cAdsConnData.resourceName = resName
            cAdsConnData.callBack = callBack

            cAdsConnData.key = resName & "#" & connectId
            cAdsConnData.callBackInvoke = AddressOf doUpdate

            ret = connectVar(cAdsConnData)
        Catch ex As System.Exception

            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)

        End Try
        Return (ret)
    End Function


    '-------------------------------------------------------------------------------------
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Object, ByVal resName As String, ByVal callBack As UpdateCallbackEx, Optional ByVal refresh As Integer = 0, Optional ByVal useBigType As Boolean = False) As Long
        ' Extended callback registration: the user handle may be any Object and is kept in
        ' UserUpdateHandleEx, and the delegate type is UpdateCallbackEx. Passing useBigType makes
        ' connectVar accept ADST_BIGTYPE symbols and read them as a Byte[] covering the whole
        ' symbol.
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As AdsDatatypeId = 0
        Dim ret As Long
        ret = 1
        If office Then Return 1

        Try
            If (TwinCATVersion = 3) Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandleEx = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = refresh
            cAdsConnData.resourceName = resName
            cAdsConnData.callBackEx = callBack
            cAdsConnData.useBigType = useBigType
            ' BigType overrides the None conversion set just above. Because convertType is then
            ' not None, connectVar passes tabSize, so the byte array length equals the symbol
            ' size.
            If useBigType Then
                cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.BigType
            End If

            cAdsConnData.key = resName & "#" & connectId
            cAdsConnData.callBackInvoke = AddressOf doUpdate

            ret = connectVar(cAdsConnData)
        Catch ex As System.Exception

            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)

        End Try
        Return (ret)
    End Function

    ''' <summary>
    ''' Success means a non-zero handle from AddDeviceNotificationEx. Office mode, cyclic-connect
    ''' mode, a stopped client, an unknown symbol, an unsupported type, a zero handle or an
    ''' exception all leave ret at 1. The Boolean refresh argument is only handed to terminate on a
    ''' replaced record and is unrelated to the refresh interval stored on clsAdsConnData.
    ''' </summary>
    Private Function connectVar(ByVal cAdsConnData As clsAdsConnData, Optional ByVal showMsgBox As Boolean = False, Optional ByVal refresh As Boolean = False) As Long
        Dim ret As Long
        Dim tabSize(0) As Integer
        Dim expTyp As System.Type
        Dim msg As String, msg1 As String, adsType As String
        Dim cAdsConnData1 As clsAdsConnData = Nothing
        Dim adsmsg As String = "   "
        Dim key1 As String = cAdsConnData.key
        Try
            ' adsmsg is appended to error messages to show the target addressed: adsNetId if set,
            ' otherwise the client's own net ID, followed by the port. If this throws, the
            ' three-space prefix is left as it is.
            If Not adsNetId = "" Then
                adsmsg = adsmsg & adsNetId & ":" & CStr(adsPort)
            Else
                adsmsg = adsmsg & getAdsClientNetId() & ":" & CStr(adsPort)
            End If
        Catch ex As System.Exception
        End Try

        ' expTyp and adsType start as void placeholders, so error text always has a value even if
        ' failure comes before the symbol is resolved.
        expTyp = System.Type.GetType("System.Void")
        Try
            tabSize(0) = 0
        Catch ex As System.Exception
        End Try

        adsType = "ADST_VOID"
        ret = 1
        If office Then Return 1
        Try
            'AddNotify

            Try
                'Wenn key1 existiert wird der Wert mit cAdsConnData1 überschrieben
                If colConnect.Contains(key1) Then
                    ' An existing record is reused rather than swapped out. Its old notification
                    ' is terminated and the new settings are copied into it, so the instance held
                    ' in colConnect stays the same object. A different resource name under the
                    ' same key means two resources share an ID; this is reported but not refused.
                    Try
                        cAdsConnData1 = colConnect.Item(key1)
                        If Not cAdsConnData1 Is Nothing Then
                            If Not cAdsConnData1.resourceName = cAdsConnData.resourceName Then
                                'Warn.... Two resources with identical connect IDs
                                Try
                                    msgboxComm("Double ConnectID defined! Resource: " & cAdsConnData1.resourceName & " and " & cAdsConnData.resourceName & "  have the same ID:" & key1, True)
                                Catch ex As System.Exception
                                End Try
                            End If
                            cAdsConnData1.terminate(AdsClient, refresh)
                            cAdsConnData.copyTo(cAdsConnData1)
                        End If
                    Catch ex As System.Exception
                    End Try
                Else
                    Try
                        ' New keys are added as given and read back, so from here on cAdsConnData1
                        ' is the stored instance in both branches.
                        colConnect.Add(cAdsConnData, key1)
                        cAdsConnData1 = colConnect.Item(key1)
                    Catch ex As System.Exception
                    End Try
                End If
            Catch ex As System.Exception
            End Try



            Try
                'entfernen aus ColUpdate
                If colUpdate.Contains(key1) Then
                    colUpdate.Remove(key1)
                    If flagADSDebug > 0 Then
                        Try
                        Catch ex As System.Exception
                        End Try
                    End If
                End If
            Catch ex As System.Exception
            End Try

            ' A refresh above zero is kept; otherwise connectRefresh is used, and if that is also
            ' not above zero, 200. For example, refresh 0 with connectRefresh 0 gives 200.
            If Not cAdsConnData1.refresh > 0 Then cAdsConnData1.refresh = connectRefresh
            If Not cAdsConnData1.refresh > 0 Then cAdsConnData1.refresh = 200

            ' In cyclic-connect mode, or when the client is not running, the record is stored with
            ' its refresh settled, but no notification is created and ret stays 1.
            If _cyclicConnect Then
                GoTo Exit0
            End If
            If Not Me.isRunning Then GoTo Exit0

            '----------------------
            Try
                ' A failed read is treated like a missing symbol: sym becomes Nothing and a
                ' message names the variable and the target.
                cAdsConnData1.sym = AdsClient.ReadSymbolInfo(cAdsConnData1.varName)
            Catch ex2 As Exception
                cAdsConnData1.sym = Nothing
            End Try
            If cAdsConnData1.sym Is Nothing Then

                msg = "Connect Symbol not found ! Var:" & cAdsConnData1.varName & adsmsg
                modMsg.msgboxComm(msg, True)
                GoTo Exit0
            End If

            Try
                ' adsType only gathers datatype, type, size and name for the error text in the
                ' outer catch. Each piece is appended separately, so a failure keeps whatever was
                ' built so far.
                adsType = cAdsConnData1.sym.Datatype.ToString
                adsType = adsType & "/" & cAdsConnData1.sym.Type.ToString
                adsType = adsType & "/" & cAdsConnData1.sym.Size.ToString
                adsType = adsType & "/" & cAdsConnData1.sym.Name.ToString
            Catch ex As System.Exception

            End Try

            ' The symbol size is used as the array length for array conversions and big types
            ' (a UInt32 array takes a quarter of it below).
            tabSize(0) = cAdsConnData1.sym.Size


            ' BoolArray and Uint32Array register on their own and leave through Exit0. Every other
            ' non-big type takes its .NET type from getTypeFromADSType.
            If Not cAdsConnData1.sym.Datatype = AdsDatatypeId.ADST_BIGTYPE Then
                If cAdsConnData1.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                    ' Boolean[] uses the byte size as its element count, so a 10-byte symbol is
                    ' read as 10 Booleans.
                    expTyp = System.Type.GetType("System.Boolean[]")

                    cAdsConnData1.hdlConnect = AdsClient.AddDeviceNotificationEx(cAdsConnData1.varName, AdsTransMode.OnChange, cAdsConnData1.refresh, 0, cAdsConnData1, expTyp, tabSize)
                    If Not cAdsConnData1.hdlConnect = 0 Then
                        ret = 0
                    Else
                        msg = "Error AddDeviceNotificationEx ! Var:" & cAdsConnData1.varName & " Type:" & cAdsConnData1.sym.Type & "= " & cAdsConnData1.sym.Datatype.ToString & adsmsg
                        modMsg.msgboxComm(msg, True)
                    End If

                    Try

                    Catch ex As System.Exception
                    End Try
                    GoTo Exit0
                End If

                If cAdsConnData1.convertType = clsAdsConnData.enumAdsConvertType.Uint32Array Then
                    expTyp = System.Type.GetType("System.UInt32[]")
                    ' Integer division counts whole 4-byte elements: a 16-byte symbol becomes a
                    ' UInt32 array of 4, and an 18-byte symbol also gives 4.
                    tabSize(0) = cAdsConnData1.sym.Size \ 4

                    cAdsConnData1.hdlConnect = AdsClient.AddDeviceNotificationEx(cAdsConnData1.varName, AdsTransMode.OnChange, cAdsConnData1.refresh, 0, cAdsConnData1, expTyp, tabSize)
                    If Not cAdsConnData1.hdlConnect = 0 Then
                        ret = 0
                    Else
                        msg = "Error AddDeviceNotificationEx ! Var:" & cAdsConnData1.varName & " Type:" & cAdsConnData1.sym.Type & "= " & cAdsConnData1.sym.Datatype.ToString & adsmsg
                        modMsg.msgboxComm(msg, True)
                    End If

                    Try

                    Catch ex As System.Exception
                    End Try
                    GoTo Exit0
                End If

                expTyp = getTypeFromADSType(cAdsConnData1.sym)

                ' A symbol whose type getTypeFromADSType cannot map is reported with its resource
                ' and connect ID, and no notification is created.
                If expTyp Is Nothing Then
                    msg = "Type not supported! ConnectVar:" & cAdsConnData1.varName & " Type:" & cAdsConnData1.sym.Type & "= " & cAdsConnData1.sym.Datatype.ToString & adsmsg
                    msg = msg & vbCrLf & "Resource:" & cAdsConnData1.resourceName & "/" & cAdsConnData1.connectID
                    modMsg.msgboxComm(msg, True)

                    GoTo Exit0
                End If

                ' Strings are switched to StringOneDim so they take the tabSize branch below.
                ' Their length is one less than the symbol size, so an 81-byte symbol gives 80.
                If cAdsConnData1.sym.Datatype = AdsDatatypeId.ADST_STRING Then          'String One Dim
                    cAdsConnData1.convertType = clsAdsConnData.enumAdsConvertType.StringOneDim
                    tabSize(0) = tabSize(0) - 1
                End If
            Else
                ' Big types are refused unless the caller asked for useBigType or the conversion
                ' is BoolArray. In the BoolArray case, tabSize stays at the full byte size.
                If Not cAdsConnData1.useBigType Then
                    If cAdsConnData1.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                        expTyp = System.Type.GetType("System.Boolean[]")
                    Else
                        msg = "Type not supported! ConnectVar:" & cAdsConnData1.varName & " Type:" & cAdsConnData1.sym.Type & "= " & cAdsConnData1.sym.Datatype.ToString & adsmsg
                        msg = msg & vbCrLf & "Resource:" & cAdsConnData1.resourceName & "/" & cAdsConnData1.connectID
                        modMsg.msgboxComm(msg, True)
                        GoTo Exit0
                    End If
                Else
                    expTyp = System.Type.GetType("System.Byte[]")
                End If
            End If

            ' Only the None conversion registers without an array length. BigType, StringOneDim
            ' and any conversion a PLCErr record carries pass tabSize.
            If cAdsConnData1.convertType = clsAdsConnData.enumAdsConvertType.None Then
                cAdsConnData1.hdlConnect = AdsClient.AddDeviceNotificationEx(cAdsConnData1.varName, AdsTransMode.OnChange, cAdsConnData1.refresh, 0, cAdsConnData1, expTyp)
            Else
                cAdsConnData1.hdlConnect = AdsClient.AddDeviceNotificationEx(cAdsConnData1.varName, AdsTransMode.OnChange, cAdsConnData1.refresh, 0, cAdsConnData1, expTyp, tabSize)
            End If
            ' A zero handle counts as failure: ret stays 1 and a message is shown.
            If Not cAdsConnData1.hdlConnect = 0 Then
                ret = 0
            Else
                msg = "Error AddDeviceNotificationEx ! Var:" & cAdsConnData1.varName & " Type:" & cAdsConnData1.sym.Type & "= " & cAdsConnData1.sym.Datatype.ToString & adsmsg
                modMsg.msgboxComm(msg, True)
            End If

        Catch ex As System.Exception
            ' The log entry carries the variable, the .NET type chosen so far and the key, and ret
            ' stays 1.
            adsErrOut("Connect " & cAdsConnData1.varName & "  Systemtype:" & expTyp.ToString & "  ConnectId:" & key1, "", adsType.ToString, ex)
        End Try
        Try

        Catch ex As System.Exception

        End Try

Exit0:
        ' Every GoTo Exit0 lands here, so the result reflects only whether a handle was stored in
        ' hdlConnect.
        Return ret
    End Function


End Class
