' Builds one subscription record (clsAdsConnData) per PLC variable and hands it to connectVar,
' which registers an on-change ADS device notification for it. Each addConnect overload and
' addErrConnect fills the record with the variable name, a key made of resource name and connect
' ID, a connect type that selects how updates are handled, a refresh value, and doUpdate as
' callBackInvoke. connectVar keeps one record per key in colConnect and removes any colUpdate
' entry under that key. It then reads the symbol, picks a .NET type and array length, and
' subscribes with the stored record as user data. Every method returns 1 unless a notification
' handle was obtained, in which case it returns 0.
Option Strict Off
Option Explicit On

Imports System
Imports TwinCAT.Ads
Imports System.Collections.Generic
Imports Microsoft.VisualBasic


Partial Public Class clsADS

    ''' <summary>
    ''' Binds a variable to controls: the record stores both controls and the property name with
    ''' connect type CallByName. A refresh of 0 (the default) is replaced in connectVar by
    ''' connectRefresh, or by 200 if that is also 0 or less.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal ctrl1 As System.Windows.Forms.Control, ByVal ctrl2 As System.Windows.Forms.Control, ByVal propName As String, ByVal resName As String, Optional ByVal refresh As Integer = 0) As Long
        Dim aData As New clsAdsConnData
        ' adsTp is only used in the error text and stays "ADST_VOID" here.
        Dim adsTp As String = "ADST_VOID"

        ' 1 is the failure result. It is returned unchanged in office mode and when an exception
        ' is caught before connectVar has assigned a result.
        addConnect = 1
        If office Then Exit Function

        Try
            ' Under TwinCAT 3, a name starting with "." is made global by prefixing GVLName. For
            ' example, ".speed" with GVLName "GVL" becomes "GVL.speed". Other names and other
            ' versions pass through unchanged.
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            aData.varName = varName
            aData.connectID = connectId
            aData.ctrl = ctrl1
            aData.ctrl2 = ctrl2
            aData.propName = propName
            aData.connectType = clsAdsConnData.enumAdsConnectType.CallByName
            aData.refresh = refresh
            aData.resourceName = resName
            ' The key joins resource and connect ID, e.g. resource "Main" and ID "7" give
            ' "Main#7". connectVar uses it as the colConnect and colUpdate key, so connecting
            ' again with the same key replaces the earlier subscription.
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addConnect = connectVar(aData)
        Catch ex As Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & _
                      "  Prop:" & propName & _
                      "  ConnectId:" & connectId, "", adsTp.ToString, ex)
        End Try
    End Function


    ''' <summary>
    ''' Connects a PLC error variable with connect type PLCErr. It stores the string argument, the
    ''' table rows, the reference ID, the min/max bounds and the convert type. In connectVar the
    ''' convert type decides the subscribed type: BoolArray and Uint32Array get array types, and
    ''' None uses the plain overload.
    ''' </summary>
    Friend Function addErrConnect(ByVal VarName As String, ByVal strArg As String, ByVal connectId As String, ByVal tbRows As System.Data.DataRowCollection, ByVal refId As String, ByVal minVal As Integer, ByVal maxVal As Integer, ByVal resName As String, ByVal convType As clsAdsConnData.enumAdsConvertType) As Long
        Dim aData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId

        addErrConnect = 1
        If office Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If VarName.StartsWith(".") Then
                    VarName = GVLName & VarName
                End If
            End If

            aData.varName = VarName
            aData.stringArg = strArg
            aData.connectID = connectId
            aData.tbRows = tbRows
            aData.refId = refId
            aData.minVal = minVal
            aData.maxVal = maxVal
            aData.connectType = clsAdsConnData.enumAdsConnectType.PLCErr
            aData.convertType = convType
            ' Only this variable, with or without its GVL prefix, is polled at refresh 1. All other
            ' error variables use 200.
            If VarName = ".collect_msg_current_array" OrElse VarName = GVLName & ".collect_msg_current_array" Then
                aData.refresh = 1
            Else
                aData.refresh = 200
            End If
            aData.resourceName = resName
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addErrConnect = connectVar(aData)
        Catch ex As Exception
            adsErrOut("Connect " & VarName & "  Res:" & resName & "  Ref:" & refId, "", adsType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Connects a variable for event firing (FireEvent) with an integer user handle and no
    ''' conversion. Refresh 0 lets connectVar choose the default, and showMsgBox defaults to False.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String) As Long
        Dim aData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId

        addConnect = 1
        If office Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If

            aData.varName = varName
            aData.connectID = connectId
            aData.tbRows = Nothing
            aData.refId = ""
            aData.UserUpdateHandle = UserUpdateHandle
            aData.minVal = 0
            aData.maxVal = 0
            aData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            aData.convertType = clsAdsConnData.enumAdsConvertType.None
            aData.refresh = 0
            aData.resourceName = resName
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addConnect = connectVar(aData)
        Catch ex As Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & _
                      "  ConnectId:" & connectId, "", adsType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Same as the FireEvent overload above, but showMsgBox is forwarded. connectVar uses it when
    ''' the symbol is missing or the notification cannot be added.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal showMsgBox As Boolean) As Long
        Dim aData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId

        addConnect = 1
        If office Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If

            aData.varName = varName
            aData.connectID = connectId
            aData.tbRows = Nothing
            aData.refId = ""
            aData.UserUpdateHandle = UserUpdateHandle
            aData.minVal = 0
            aData.maxVal = 0
            aData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            aData.convertType = clsAdsConnData.enumAdsConvertType.None
            aData.refresh = 0
            aData.resourceName = resName
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addConnect = connectVar(aData, showMsgBox)
        Catch ex As Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & _
                      "  ConnectId:" & connectId, "", adsType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' FireEvent connect with an explicit refresh; a value of 0 or less still falls back to the
    ''' default in connectVar.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal refresh As Integer) As Long
        Dim aData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId

        addConnect = 1
        If office Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If

            aData.varName = varName
            aData.connectID = connectId
            aData.tbRows = Nothing
            aData.refId = ""
            aData.UserUpdateHandle = UserUpdateHandle
            aData.minVal = 0
            aData.maxVal = 0
            aData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            aData.convertType = clsAdsConnData.enumAdsConvertType.None
            aData.refresh = refresh
            aData.resourceName = resName
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addConnect = connectVar(aData)
        Catch ex As Exception
            adsErrOut("Connect " & varName & _
                      "  Res:" & resName & _
                      "  ConnectId:" & connectId, "", adsType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' FireEvent connect with both an explicit refresh and the showMsgBox flag forwarded to
    ''' connectVar.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal refresh As Integer, ByVal showMsgBox As Boolean) As Long
        Dim aData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId

        addConnect = 1
        If office Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If

            aData.varName = varName
            aData.connectID = connectId
            aData.tbRows = Nothing
            aData.refId = ""
            aData.UserUpdateHandle = UserUpdateHandle
            aData.minVal = 0
            aData.maxVal = 0
            aData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            aData.convertType = clsAdsConnData.enumAdsConvertType.None
            aData.refresh = refresh
            aData.resourceName = resName
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addConnect = connectVar(aData, showMsgBox)
        Catch ex As Exception
            adsErrOut("Connect " & varName & _
                      "  Res:" & resName & _
                      "  ConnectId:" & connectId, "", adsType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Stores an UpdateCallback delegate in callBack and sets connect type UpdateCallback. Refresh
    ''' is fixed at 0, so connectVar always applies the default.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal callBack As clsADS.UpdateCallback) As Long
        Dim aData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId

        addConnect = 1
        If office Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If

            aData.varName = varName
            aData.connectID = connectId
            aData.tbRows = Nothing
            aData.refId = ""
            aData.UserUpdateHandle = UserUpdateHandle
            aData.minVal = 0
            aData.maxVal = 0
            aData.connectType = clsAdsConnData.enumAdsConnectType.UpdateCallback
            aData.convertType = clsAdsConnData.enumAdsConvertType.None
            aData.refresh = 0
            aData.resourceName = resName
            aData.callBack = callBack
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addConnect = connectVar(aData)
        Catch ex As Exception
            adsErrOut("Connect " & varName & _
                      "  Res:" & resName & _
                      "  ConnectId:" & connectId, "", adsType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Extended callback connect: the user handle is an Object stored in UserUpdateHandleEx, and
    ''' the delegate is an UpdateCallbackEx. useBigType allows ADST_BIGTYPE symbols to be subscribed
    ''' as Byte[] in connectVar.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Object, ByVal resName As String, ByVal callBack As clsADS.UpdateCallbackEx, Optional ByVal refresh As Integer = 0, Optional ByVal useBigType As Boolean = False) As Long
        Dim aData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId

        addConnect = 1
        If office Then Exit Function

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then
                    varName = GVLName & varName
                End If
            End If

            aData.varName = varName
            aData.connectID = connectId
            aData.tbRows = Nothing
            aData.refId = ""
            aData.UserUpdateHandleEx = UserUpdateHandle
            aData.minVal = 0
            aData.maxVal = 0
            aData.connectType = clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
            aData.convertType = clsAdsConnData.enumAdsConvertType.None
            aData.refresh = refresh
            aData.resourceName = resName
            aData.callBackEx = callBack
            aData.useBigType = useBigType
            ' Setting BigType makes convertType differ from None. connectVar then uses the
            ' overload that passes the array length (the symbol byte size) for every type with
            ' useBigType.
            If useBigType Then aData.convertType = clsAdsConnData.enumAdsConvertType.BigType
            aData.key = resName & "#" & connectId
            aData.callBackInvoke = AddressOf doUpdate

            addConnect = connectVar(aData)
        Catch ex As Exception
            adsErrOut("Connect " & varName & _
                      "  Res:" & resName & _
                      "  ConnectId:" & connectId, "", adsType.ToString, ex)
        End Try

    End Function

    ''' <summary>
    ''' Registers or re-registers the notification for one record. The optional refresh flag is only
    ''' passed to terminate when an existing key is replaced; it is not the polling interval. All
    ''' work after the colConnect step goes through cAdsConnDataOld, the instance held in
    ''' colConnect.
    ''' </summary>
    Private Function connectVar(ByVal cAdsConnData As clsAdsConnData, Optional ByVal showMsgBox As Boolean = False, Optional ByVal refresh As Boolean = False) As Long
        Dim adsType As System.Type
        Dim msg As String
        Dim arLen(0) As Integer
        Dim adsTp As String
        Dim cAdsConnDataOld As clsAdsConnData = Nothing
        Dim errAdd As String = "   "
        Dim key As String = cAdsConnData.key
        Try
            ' errAdd appends net ID and port to every log text. If the net ID lookup fails, the
            ' error is ignored and only the spaces remain.
            If adsNetId <> "" Then
                errAdd = errAdd & adsNetId & ":" & adsPort
            Else
                errAdd = errAdd & getAdsClientNetId() & ":" & adsPort
            End If
        Catch ex As Exception
        End Try

        ' Placeholders so the error texts still have a type and ADS type if a failure happens
        ' before the symbol is read.
        adsType = System.Type.GetType("System.Void")
        Try
            arLen(0) = 0
        Catch ex As Exception
        End Try
        adsTp = "ADST_VOID"


        connectVar = 1
        If office Then Exit Function

        Try
            Try
                ' For an existing key the stored instance is kept: its old notification is
                ' terminated, and the new values are copied into it. A different resource under
                ' the same key only produces a warning; the replacement still happens.
                If colConnect.Contains(key) Then
                    Try
                        cAdsConnDataOld = colConnect.Item(key)
                        If Not cAdsConnDataOld Is Nothing Then
                            If cAdsConnDataOld.resourceName <> cAdsConnData.resourceName Then
                                Try
                                    cBuild.msgBoxComm("Double ConnectID defined! Resource: " & _
                                    cAdsConnDataOld.resourceName & " and " & _
                                    cAdsConnData.resourceName & "  have the same ID:" & key, True)
                                Catch ex As Exception
                                End Try
                            End If
                            cAdsConnDataOld.terminate(ads, refresh)
                            cAdsConnData.copyTo(cAdsConnDataOld) 'neue Werte übernehmen
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        ' A new record is added and read back, so cAdsConnDataOld is the instance
                        ' held in colConnect in both branches.
                        colConnect.Add(cAdsConnData, key)
                        cAdsConnDataOld = colConnect.Item(key)
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            Try
                ' Any entry under the same key in colUpdate is removed before subscribing again.
                ' The debug history logs the old record's handle and data.
                If colUpdate.Contains(key) Then
                    colUpdate.Remove(key)
                    If flagADSDebug > 0 Then
                        Try
                            If Not cErrorList Is Nothing Then cErrorList.addHistory("ADS Debug", "ADS-Connect Remove Update ID:" & _
                            cAdsConnDataOld.key & "  Var:" & _
                            cAdsConnDataOld.varName & " " & _
                            cAdsConnDataOld.resourceName & "  Ref:" & _
                            cAdsConnDataOld.refresh & "  Data:'" & _
                            cAdsConnDataOld.data.ToString & "'  Hdl:" & _
                            cAdsConnDataOld.hdlConnect & _
                            errAdd, 1)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
            ' Refresh fallback chain: 0 with connectRefresh 50 gives 50, and 0 with connectRefresh
            ' 0 gives 200. A negative value is treated like 0.
            If cAdsConnDataOld.refresh <= 0 Then cAdsConnDataOld.refresh = connectRefresh
            If cAdsConnDataOld.refresh <= 0 Then cAdsConnDataOld.refresh = 200
            ' In these states the record stays stored in colConnect, but no notification is added,
            ' and the result stays 1.
            If conZyklus Then Exit Function
            If Not isRunning Then Exit Function
            Try
                ' Any failure reading the symbol is treated as "not found" and ends the call with
                ' result 1.
                cAdsConnDataOld.sym = ads.ReadSymbolInfo(cAdsConnDataOld.varName)
            Catch ex As Exception
                cAdsConnDataOld.sym = Nothing
            End Try
            If cAdsConnDataOld.sym Is Nothing Then
                msg = "Connect Symbol not found ! Var:" & cAdsConnDataOld.varName & errAdd
                ' The message box appears only when showMsgBox is set. flagLogAllSymbolNotFound is
                ' passed as the last argument.
                cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, showMsgBox, flagLogAllSymbolNotFound)
                Exit Function
            End If

            Try
                ' Builds "datatype/type/size/name" for the error text. A failure part way keeps
                ' whatever was built so far.
                adsTp = cAdsConnDataOld.sym.Datatype.ToString
                adsTp = adsTp & "/" & cAdsConnDataOld.sym.Type.ToString
                adsTp = adsTp & "/" & cAdsConnDataOld.sym.Size.ToString
                adsTp = adsTp & "/" & cAdsConnDataOld.sym.Name.ToString
            Catch ex As Exception
            End Try
            ' The default array length is the symbol's byte size. Some cases below change it; the
            ' others pass it unchanged.
            arLen(0) = cAdsConnDataOld.sym.Size
            If cAdsConnDataOld.sym.Datatype <> TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE Then
                ' BoolArray and Uint32Array subscribe here with the element count of the symbol as
                ' the array length and return at once, so getTypeFromADSType is never asked.
                If cAdsConnDataOld.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                    'Boolean*array*datatype
                    adsType = System.Type.GetType("System.Boolean[]")
                    ' The Boolean array length passed is the symbol's byte size, arLen(0)
                    ' unchanged.
                    cAdsConnDataOld.hdlConnect = ads.AddDeviceNotificationEx(cAdsConnDataOld.varName, _
                                        AdsTransMode.OnChange, _
                                        cAdsConnDataOld.refresh, _
                                        0, _
                                        cAdsConnDataOld, _
                                        adsType, _
                                        arLen)
                    ' A zero handle means AddDeviceNotificationEx failed. Only a non-zero handle
                    ' sets result 0.
                    If cAdsConnDataOld.hdlConnect <> 0 Then
                        connectVar = 0
                    Else
                        msg = "Error AddDeviceNotificationEx ! Var:" & cAdsConnDataOld.varName & " Type:" & cAdsConnDataOld.sym.Type & "= " & cAdsConnDataOld.sym.Datatype.ToString & errAdd
                        cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, showMsgBox, True)
                    End If
                    Try
                        If flagADSDebug > 0 Then
                            If Not cErrorList Is Nothing Then cErrorList.addHistory("ADS Debug", "ADS-Connect ID:" & _
                                cAdsConnDataOld.key & "  Var:" & _
                                cAdsConnDataOld.varName & " Res:" & cAdsConnDataOld.resourceName & "  Ref:" & _
                                cAdsConnDataOld.refresh & "  Hdl:" & _
                                cAdsConnDataOld.hdlConnect & _
                                errAdd, 1)
                        End If
                    Catch ex As Exception
                    End Try
                    Exit Function
                End If
                If cAdsConnDataOld.convertType = clsAdsConnData.enumAdsConvertType.Uint32Array Then
                    'Uint32*array*datatype
                    adsType = System.Type.GetType("System.UInt32[]")
                    ' Integer division by 4 bytes per UInt32: a 40-byte symbol gives 10 elements,
                    ' and 42 bytes also gives 10, with the remainder dropped.
                    arLen(0) = cAdsConnDataOld.sym.Size \ 4
                    cAdsConnDataOld.hdlConnect = ads.AddDeviceNotificationEx(cAdsConnDataOld.varName, _
                                        AdsTransMode.OnChange, _
                                        cAdsConnDataOld.refresh, _
                                        0, _
                                        cAdsConnDataOld, _
                                        adsType, _
                                        arLen)
                    If cAdsConnDataOld.hdlConnect <> 0 Then
                        connectVar = 0
                    Else
                        msg = "Error AddDeviceNotificationEx ! Var:" & cAdsConnDataOld.varName & " Type:" & cAdsConnDataOld.sym.Type & "= " & cAdsConnDataOld.sym.Datatype.ToString & errAdd
                        cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, showMsgBox, True)
                    End If
                    Try
                        If flagADSDebug > 0 Then
                            If Not cErrorList Is Nothing Then cErrorList.addHistory("ADS Debug", "ADS-Connect ID:" & _
                                cAdsConnDataOld.key & "  Var:" & _
                                cAdsConnDataOld.varName & " Res:" & cAdsConnDataOld.resourceName & "  Ref:" & _
                                cAdsConnDataOld.refresh & "  Hdl:" & _
                                cAdsConnDataOld.hdlConnect & _
                                errAdd, 1)
                        End If
                    Catch ex As Exception
                    End Try
                    Exit Function
                End If
                ' All other non-BIGTYPE symbols get their .NET type from getTypeFromADSType. An
                ' unsupported type always shows the message box (True), whatever showMsgBox says.
                adsType = modADS.getTypeFromADSType(cAdsConnDataOld.sym)
                If adsType Is Nothing Then
                    msg = "Type not supported! ConnectVar:" & cAdsConnDataOld.varName & " Type:" & cAdsConnDataOld.sym.Type & "= " & cAdsConnDataOld.sym.Datatype.ToString & errAdd
                    msg = msg & vbCrLf & "Resource:" & cAdsConnDataOld.resourceName & "/" & cAdsConnDataOld.connectID
                    cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, True, True)
                    Exit Function
                End If

                ' The one-byte cut drops the terminating null of an ADS string: an 81-byte symbol
                ' gives length 80. The convert type is overwritten to StringOneDim, so the arLen
                ' overload is used below.
                If cAdsConnDataOld.sym.Datatype = TwinCAT.Ads.AdsDatatypeId.ADST_STRING Then
                    'stringArray only one dim
                    cAdsConnDataOld.convertType = clsAdsConnData.enumAdsConvertType.StringOneDim
                    arLen(0) = arLen(0) - 1
                End If
            Else
                ' For ADST_BIGTYPE without useBigType, only BoolArray is accepted, with length
                ' equal to the byte size; anything else is logged and returns 1. With useBigType
                ' the raw bytes are subscribed as Byte[].
                If Not cAdsConnDataOld.useBigType Then
                    If cAdsConnDataOld.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                        adsType = System.Type.GetType("System.Boolean[]")
                    Else
                        msg = "Type not supported! ConnectVar:" & cAdsConnDataOld.varName & " Type:" & cAdsConnDataOld.sym.Type & "= " & cAdsConnDataOld.sym.Datatype.ToString & errAdd
                        msg = msg & vbCrLf & "Resource:" & cAdsConnDataOld.resourceName & "/" & cAdsConnDataOld.connectID
                        cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, True, True)
                        Exit Function
                    End If
                Else
                    adsType = System.Type.GetType("System.Byte[]")
                End If
            End If
            ' Only convert type None subscribes without an array length. Every other convert type,
            ' including StringOneDim, BigType and the error-connect types, passes arLen.
            If cAdsConnDataOld.convertType = clsAdsConnData.enumAdsConvertType.None Then
                cAdsConnDataOld.hdlConnect = ads.AddDeviceNotificationEx(cAdsConnDataOld.varName, _
                                                                         AdsTransMode.OnChange, _
                                                                         cAdsConnDataOld.refresh, _
                                                                         0, _
                                                                         cAdsConnDataOld, _
                                                                         adsType)
            Else
                cAdsConnDataOld.hdlConnect = ads.AddDeviceNotificationEx(cAdsConnDataOld.varName, _
                                                                         AdsTransMode.OnChange, _
                                                                         cAdsConnDataOld.refresh, _
                                                                         0, _
                                                                         cAdsConnDataOld, _
                                                                         adsType, _
                                                                         arLen)
            End If
            ' Same handle check as above: 0 is logged as a failed notification and leaves result
            ' 1.
            If cAdsConnDataOld.hdlConnect <> 0 Then
                connectVar = 0
            Else
                msg = "Error AddDeviceNotificationEx ! Var:" & cAdsConnDataOld.varName & " Type:" & cAdsConnDataOld.sym.Type & "= " & cAdsConnDataOld.sym.Datatype.ToString & errAdd
                cLog.msgBoxComm(msg, clsConnBuilder.enumLogEntry.ADSLog, EventLogEntryType.Error, 1, showMsgBox, True)
            End If
        Catch ex As Exception
            ' Any exception from the lookup or subscription steps is logged here, and the result
            ' stays 1.
            adsErrOut("Connect " & cAdsConnDataOld.varName & _
                  "  Systemtype:" & adsType.ToString & _
                  "  ConnectId:" & key, "", adsTp.ToString, ex)
        End Try
        ' Runs after both success and caught exceptions, but not after the early Exit Function
        ' paths above.
        Try
            If flagADSDebug > 0 Then
                If Not cErrorList Is Nothing Then cErrorList.addHistory("ADS Debug", "ADS-Connect ID:" & _
                                                       cAdsConnDataOld.key & "  Var:" & _
                                                       cAdsConnDataOld.varName & " Res:" & cAdsConnDataOld.resourceName & "  Ref:" & _
                                                       cAdsConnDataOld.refresh & "  Hdl:" & _
                                                       cAdsConnDataOld.hdlConnect & _
                                                       errAdd, 1)
            End If
        Catch ex As Exception
        End Try
    End Function
End Class
