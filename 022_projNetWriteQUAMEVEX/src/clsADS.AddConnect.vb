' Registers PLC variables for change notifications over TwinCAT ADS. Each addConnect or
' addErrConnect overload fills a new clsAdsConnData with the variable name, ids, limits, callback
' style and refresh value. It builds the key as resName & "#" & connectId, points callBackInvoke
' at doUpdate and hands the object to connectVar. connectVar stores the entry in colConnect under
' that key, reusing and terminating an entry that already has the key, and drops the key from
' colUpdate. It then reads the symbol through ads and requests an OnChange device notification
' with a .NET type chosen from the symbol and the convert type. Every function returns 1 unless a
' notification handle was obtained, and does nothing while office is True.
Option Strict Off
Option Explicit On
Imports System.Runtime.CompilerServices
Imports TwinCAT.Ads
Imports System.Runtime.InteropServices


Partial Public Class clsADS

    '   Return value   :   0. no error 
    '                   :   %H1. function Call results in error
    'Date           : 4.2.2011
    Friend Function addErrConnect(ByVal VarName As String, ByVal strArg As String, ByVal connectId As String, ByVal tbRows As DataRowCollection, ByVal refId As String, ByVal minVal As Integer, ByVal maxVal As Integer, ByVal resName As String, ByVal convType As clsAdsConnData.enumAdsConvertType) As Long

        ' Builds a PLCErr connection that also carries a string argument, a row collection, a
        ' reference id, a min/max range and the caller's convert type, then registers it through
        ' connectVar. Returns connectVar's result, or 1 when office is True or an exception is
        ' caught and reported through adsErrOut.
        Dim cAdsConnData As New clsAdsConnData
        ' Only used in the error text of the catch block, where it still holds the enum's default
        ' value because no symbol is read in this method.
        Dim adsType As TwinCAT.Ads.AdsDatatypeId = Nothing

        ' Preset to failure, so every early exit or caught exception returns 1; only connectVar
        ' can turn it into 0.
        addErrConnect = 1

        If office Then
            Exit Function
        End If

        Try
            ' For TwinCAT 3 a name that starts with a dot gets GVLName in front: with GVLName
            ' "GVL", ".motor_speed" becomes "GVL.motor_speed". Names without the leading dot pass
            ' unchanged.
            If TwinCATVersion = 3 Then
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


            ' Tested after the prefix step, which is why both spellings appear: under TwinCAT 3
            ' ".collect_msg_current_array" has already become GVLName &
            ' ".collect_msg_current_array". That variable gets a refresh of 1 and every other
            ' error variable gets 200; connectVar keeps any positive value as it is.
            If VarName = ".collect_msg_current_array" OrElse VarName = GVLName & ".collect_msg_current_array" Then
                cAdsConnData.refresh = 1
            Else
                cAdsConnData.refresh = 200
            End If
            cAdsConnData.resourceName = resName
            ' The key joins resource name and connect id, e.g. "Pump1" and "Err3" give
            ' "Pump1#Err3". connectVar uses it as the key in colConnect and colUpdate, so calling
            ' again with the same pair replaces the earlier connection.
            cAdsConnData.key = resName & "#" & connectId

            ' Every overload in this file sets doUpdate here; what differs between them is
            ' connectType and the callback fields.
            cAdsConnData.callBackInvoke = AddressOf doUpdate
            addErrConnect = connectVar(cAdsConnData)
        Catch ex As System.Exception
            ' The message carries variable, resource and reference id so the failing call can be
            ' located; the return value stays 1.
            adsErrOut("Connect " & VarName & "  Res:" & resName & "  Ref:" & refId, "", adsType.ToString, ex)
        End Try

    End Function

    'Return value   :   0. no error 
    '                   :   %H1. function Call results in error
    'Date           : 17.4.2009
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String,
                          ByVal UserUpdateHandle As Integer, ByVal resName As String) As Long

        ' Plain FireEvent connection with no rows, an empty reference id, a zero range and no
        ' conversion. A refresh of 0 leaves the interval to connectVar, which takes connectRefresh
        ' or, if that is not positive, 200.
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId = Nothing

        addConnect = 1

        If office Then
            Exit Function
        End If

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0

            'Type of connect defines callback type
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = 0
            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId

            cAdsConnData.callBackInvoke = AddressOf doUpdate
            addConnect = connectVar(cAdsConnData)
        Catch ex As System.Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)   'ERR_ADSADDCONNECT
        End Try

    End Function

    ''' <summary>
    ''' Same as the four-argument FireEvent overload, except that showMsgBox is passed on to
    ''' connectVar.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String,
                          ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal showMsgBox As Boolean) As Long

        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId = Nothing

        addConnect = 1

        If office Then
            Exit Function
        End If

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0

            'Type of connect defines callback type
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = 0
            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId

            cAdsConnData.callBackInvoke = AddressOf doUpdate
            addConnect = connectVar(cAdsConnData, showMsgBox)
        Catch ex As System.Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)   'ERR_ADSADDCONNECT
        End Try

    End Function

    'Create connectID to enable write connection to TwinCAT. There is just one write connection possible.
    'So different sources (while events) may not share same connectID.
    '   Return value   :   0. no error 
    '                   :   %H1. function Call results in error
    'Date           : 17.4.2009
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String,
                          ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal refresh As Integer) As Long

        ' FireEvent overload with an explicit refresh interval. A value of 0 or below still falls
        ' back inside connectVar: refresh -5 with connectRefresh 0 ends as 200.
        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId = Nothing

        addConnect = 1

        If office Then
            Exit Function
        End If

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0

            'Type of connect defines callback type
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = refresh
            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId

            cAdsConnData.callBackInvoke = AddressOf doUpdate
            addConnect = connectVar(cAdsConnData)
        Catch ex As System.Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)   'ERR_ADSADDCONNECT
        End Try

    End Function

    ''' <summary>
    ''' Combines the explicit refresh of the previous overload with the showMsgBox argument;
    ''' everything else is identical.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String,
                          ByVal UserUpdateHandle As Integer, ByVal resName As String, ByVal refresh As Integer, ByVal showMsgBox As Boolean) As Long

        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId = Nothing

        addConnect = 1

        If office Then
            Exit Function
        End If

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0

            'Type of connect defines callback type
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.FireEvent
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = refresh
            cAdsConnData.resourceName = resName
            cAdsConnData.key = resName & "#" & connectId

            cAdsConnData.callBackInvoke = AddressOf doUpdate
            addConnect = connectVar(cAdsConnData, showMsgBox)
        Catch ex As System.Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)   'ERR_ADSADDCONNECT
        End Try

    End Function

    ''' <summary>
    ''' Registers an UpdateCallback connection: the caller's delegate goes into callBack beside the
    ''' integer handle. refresh is fixed at 0, so the interval always comes from connectRefresh or
    ''' the 200 default.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Integer,
                          ByVal resName As String, ByVal callBack As UpdateCallback) As Long

        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId = Nothing

        addConnect = 1

        If office Then
            Exit Function
        End If

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandle = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0

            'Type of connect defines callback type
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.UpdateCallback
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = 0
            cAdsConnData.resourceName = resName
            cAdsConnData.callBack = callBack
            cAdsConnData.key = resName & "#" & connectId

            cAdsConnData.callBackInvoke = AddressOf doUpdate
            addConnect = connectVar(cAdsConnData)
        Catch ex As System.Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)   'ERR_ADSADDCONNECT
        End Try

    End Function

    ''' <summary>
    ''' Extended callback overload: the handle is an Object stored in UserUpdateHandleEx and the
    ''' delegate goes into callBackEx. useBigType True makes connectVar pass the symbol size as the
    ''' extra notification argument and, for an ADST_BIGTYPE symbol, request a Byte[] instead of
    ''' rejecting it.
    ''' </summary>
    Public Overridable Function addConnect(ByVal varName As String, ByVal connectId As String, ByVal UserUpdateHandle As Object, ByVal resName As String, ByVal callBack As UpdateCallbackEx, Optional ByVal refresh As Integer = 0, Optional ByVal useBigType As Boolean = False) As Long


        Dim cAdsConnData As New clsAdsConnData
        Dim adsType As TwinCAT.Ads.AdsDatatypeId = Nothing

        addConnect = 1

        If office Then
            Exit Function
        End If

        Try
            If TwinCATVersion = 3 Then
                If varName.StartsWith(".") Then varName = GVLName & varName
            End If

            cAdsConnData.varName = varName
            cAdsConnData.connectID = connectId
            cAdsConnData.tbRows = Nothing
            cAdsConnData.refId = ""
            cAdsConnData.UserUpdateHandleEx = UserUpdateHandle
            cAdsConnData.minVal = 0
            cAdsConnData.maxVal = 0

            'Type of connect defines callback type
            cAdsConnData.connectType = clsAdsConnData.enumAdsConnectType.UpdateCallbackEx
            cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.None
            cAdsConnData.refresh = refresh
            cAdsConnData.resourceName = resName
            cAdsConnData.callBackEx = callBack
            cAdsConnData.useBigType = useBigType
            ' Overrides the None set just above. With useBigType False the connection keeps no
            ' conversion, so connectVar calls AddDeviceNotificationEx without the size argument
            ' unless the symbol turns out to be a string.
            If useBigType = True Then
                cAdsConnData.convertType = clsAdsConnData.enumAdsConvertType.BigType
            End If
            cAdsConnData.key = resName & "#" & connectId

            cAdsConnData.callBackInvoke = AddressOf doUpdate
            addConnect = connectVar(cAdsConnData)
        Catch ex As System.Exception
            adsErrOut("Connect " & varName & "  Res:" & resName & "  ConnectId:" & connectId, "", adsType.ToString, ex)   'ERR_ADSADDCONNECT
        End Try

    End Function


    ''' <summary>
    ''' Stores or refreshes the entry in colConnect, then creates the ADS notification. Returns 0
    ''' only when AddDeviceNotificationEx gives a non-zero handle; a missing symbol, an unsupported
    ''' type or a zero handle produces a message through msgboxComm and returns 1. The Boolean
    ''' refresh parameter is only passed on to terminate.
    ''' </summary>
    Private Function connectVar(cAdsConnData As clsAdsConnData, Optional ByVal showMsgBox As Boolean = False, Optional ByVal refresh As Boolean = False) As Long

        Dim refresh1 As Integer()
        ReDim refresh1(0)
        Dim systemtype As System.Type
        Dim key1 As String
        Dim myClsConnection As clsAdsConnData = Nothing
        ' Suffix appended to error messages: three spaces, then NetId:port taken from adsNetId or,
        ' when that is empty, from getAdsClientNetId. If that lookup throws, only the spaces
        ' remain.
        Dim strAdsClient As String = "   "
        Dim strConnectId As String = cAdsConnData.key

        Try
            If adsNetId <> "" Then
                strAdsClient = strAdsClient & adsNetId & ":" & adsPort
            Else
                strAdsClient = strAdsClient & getAdsClientNetId() & ":" & adsPort
            End If
        Catch ex As Exception

        End Try

        ' Start values that let the final catch always print a type; System.Void and "ADST_VOID"
        ' stand until a symbol has been read.
        systemtype = System.Type.GetType("System.Void")
        Try
            refresh1(0) = 0
        Catch
        End Try
        Dim adsType As String = "ADST_VOID"

        connectVar = 1

        If office Then
            Exit Function
        End If

        Try     'ERR_ADSCONNECTVAR
            Try
                'Add to Colection
                If colConnect.Contains(strConnectId) Then
                    Try
                        ' An entry with this key already exists. A differing resource name is
                        ' reported as a double connect id, the old notification is ended with
                        ' terminate, and copyTo is called with the stored object as target. From
                        ' here on the stored instance, not cAdsConnData, receives the symbol and
                        ' the handle.
                        myClsConnection = CType(colConnect(strConnectId), clsAdsConnData)
                        If Not myClsConnection Is Nothing Then
                            If myClsConnection.resourceName <> cAdsConnData.resourceName Then
                                Try
                                    msgboxComm("Double ConnectID defined! Resource: " & myClsConnection.resourceName & " and " & cAdsConnData.resourceName & "  have the same ID:" & strConnectId, True)
                                Catch ex As Exception
                                End Try
                            End If
                            myClsConnection.terminate(ads, refresh)
                            cAdsConnData.copyTo(myClsConnection)
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        ' First use of this key: the new object is added and then read back, so in
                        ' both branches myClsConnection refers to the instance held in colConnect.
                        colConnect.Add(cAdsConnData, strConnectId, Nothing, Nothing)
                        myClsConnection = CType(colConnect(strConnectId), clsAdsConnData)
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            'Sort connect to sort out none event connect
            'New Connects are not delivering an answer when symbol read - so sort it out
            Try
                ' Removed on every call, even when the symbol lookup below fails, so a reconnected
                ' key never keeps its old colUpdate entry.
                If colUpdate.Contains(strConnectId) Then
                    colUpdate.Remove(strConnectId)
                End If
            Catch ex As Exception
            End Try

            'Add Connection to Notification array to connect to Twincat PLC
            If (myClsConnection.refresh <= 0) Then myClsConnection.refresh = connectRefresh
            ' Interval chain: the caller's value, else connectRefresh, else 200. For example,
            ' refresh 0 with connectRefresh 50 gives 50, and with connectRefresh 0 it gives 200.
            If (myClsConnection.refresh <= 0) Then myClsConnection.refresh = 200
            ' These exits come after the entry is stored. With conZyklus True or isRunning False
            ' the connection stays in colConnect with its interval set but with no symbol or
            ' handle, and 1 is returned.
            If conZyklus = True Then Exit Function
            If isRunning = False Then Exit Function
            Try
                ' A lookup that throws is treated the same as a symbol that is not found; both are
                ' reported with the variable name and the client suffix.
                myClsConnection.sym = ads.ReadSymbolInfo(myClsConnection.varName)
            Catch
                myClsConnection.sym = Nothing
            End Try
            If myClsConnection.sym Is Nothing Then
                key1 = "Connect Symbol not found ! Var:" & myClsConnection.varName & strAdsClient
                msgboxComm(key1, True)
                Exit Function
            Else
                Try
                    ' Builds a Datatype/Type/Size/Name text that only the final error handler
                    ' uses.
                    adsType = myClsConnection.sym.Datatype.ToString
                    adsType = adsType & "/" & myClsConnection.sym.Type.ToString
                    adsType = adsType & "/" & myClsConnection.sym.Size.ToString
                    adsType = adsType & "/" & myClsConnection.sym.Name.ToString
                Catch ex As Exception
                End Try

                ' sym.Size in bytes is the extra argument passed to AddDeviceNotificationEx for
                ' the array, string and big-type conversions (a UInt32 array takes a quarter).
                refresh1(0) = myClsConnection.sym.Size
                ' There are three routes for non-BIGTYPE symbols. BoolArray and Uint32Array
                ' register right here and return at once. Any other conversion gets its type from
                ' getTypeFromADSType and falls through to the common registration below.
                ' ADST_BIGTYPE symbols take the Else branch.
                If myClsConnection.sym.Datatype <> TwinCAT.Ads.AdsDatatypeId.ADST_BIGTYPE Then
                    If myClsConnection.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                        systemtype = System.Type.GetType("System.Boolean[]")
                        myClsConnection.hdlConnect = ads.AddDeviceNotificationEx(myClsConnection.varName,
                            TwinCAT.Ads.AdsTransMode.OnChange, myClsConnection.refresh, 0, myClsConnection, systemtype, refresh1)
                        If myClsConnection.hdlConnect <> 0 Then
                            connectVar = 0
                        Else
                            key1 = "Error AddDeviceNotificationEx ! Var:" & myClsConnection.varName & " Type:" & myClsConnection.sym.Type & "= " & myClsConnection.sym.Datatype.ToString & strAdsClient
                            msgboxComm(key1, True)
                        End If
                        Exit Function

                    ElseIf myClsConnection.convertType = clsAdsConnData.enumAdsConvertType.Uint32Array Then
                        systemtype = System.Type.GetType("System.UInt32[]")
                        ' Integer division by four gives the element count, e.g. a 40-byte symbol
                        ' is read as 10 elements.
                        refresh1(0) = myClsConnection.sym.Size \ 4
                        myClsConnection.hdlConnect = ads.AddDeviceNotificationEx(myClsConnection.varName,
                            TwinCAT.Ads.AdsTransMode.OnChange, myClsConnection.refresh, 0, myClsConnection, systemtype, refresh1)
                        If myClsConnection.hdlConnect <> 0 Then
                            connectVar = 0
                        Else
                            key1 = "Error AddDeviceNotificationEx ! Var:" & myClsConnection.varName & " Type:" & myClsConnection.sym.Type & "= " & myClsConnection.sym.Datatype.ToString & strAdsClient
                            msgboxComm(key1, True)
                        End If
                        Exit Function
                    Else
                        systemtype = getTypeFromADSType(myClsConnection.sym)
                        ' Nothing from getTypeFromADSType means the symbol's type has no mapping.
                        ' The message adds resource and connect id so the registering caller can
                        ' be found.
                        If systemtype Is Nothing Then
                            key1 = "Type not supported! ConnectVar:" & myClsConnection.varName & " Type:" & myClsConnection.sym.Type & "= " & myClsConnection.sym.Datatype.ToString & strAdsClient
                            key1 = key1 & vbNewLine & "Resource:" & myClsConnection.resourceName & "/" & myClsConnection.connectID
                            msgboxComm(key1, True)
                            Exit Function
                        End If
                        ' String symbols are forced to StringOneDim, which also moves them onto
                        ' the call with the extra argument below. That argument is one less than
                        ' the byte size, e.g. 81 becomes 80.
                        If myClsConnection.sym.Datatype = TwinCAT.Ads.AdsDatatypeId.ADST_STRING Then
                            myClsConnection.convertType = clsAdsConnData.enumAdsConvertType.StringOneDim
                            refresh1(0) = refresh1(0) - 1
                        End If
                    End If
                Else
                    ' A BIGTYPE symbol is accepted only as Boolean[] when BoolArray was requested,
                    ' or as raw Byte[] when useBigType is set; anything else is rejected as
                    ' unsupported.
                    If myClsConnection.useBigType = False Then
                        If myClsConnection.convertType = clsAdsConnData.enumAdsConvertType.BoolArray Then
                            systemtype = System.Type.GetType("System.Boolean[]")
                        Else
                            key1 = "Type not supported! ConnectVar:" & myClsConnection.varName & " Type:" & myClsConnection.sym.Type & "= " & myClsConnection.sym.Datatype.ToString & strAdsClient
                            key1 = key1 & vbNewLine & "Resource:" & myClsConnection.resourceName & "/" & myClsConnection.connectID
                            msgboxComm(key1, True)
                            Exit Function
                        End If
                    Else
                        systemtype = System.Type.GetType("System.Byte[]")
                    End If
                End If

                ' Only convertType None uses the overload without the extra argument. Every
                ' conversion that reaches this point passes refresh1 with the size computed above,
                ' including BoolArray on a BIGTYPE symbol, BigType and StringOneDim.
                If myClsConnection.convertType = clsAdsConnData.enumAdsConvertType.None Then
                    myClsConnection.hdlConnect = ads.AddDeviceNotificationEx(myClsConnection.varName, TwinCAT.Ads.AdsTransMode.OnChange, myClsConnection.refresh, 0, myClsConnection, systemtype)
                Else
                    myClsConnection.hdlConnect = ads.AddDeviceNotificationEx(myClsConnection.varName, TwinCAT.Ads.AdsTransMode.OnChange, myClsConnection.refresh, 0, myClsConnection, systemtype, refresh1)
                End If

                ' A zero handle is the failure signal; the message names variable, type and client
                ' suffix.
                If myClsConnection.hdlConnect <> 0 Then
                    connectVar = 0
                Else
                    key1 = "Error AddDeviceNotificationEx ! Var:" & myClsConnection.varName & " Type:" & myClsConnection.sym.Type & "= " & myClsConnection.sym.Datatype.ToString & strAdsClient
                    msgboxComm(key1, True)
                End If
            End If  'ERR_ADSCONNECTVAR
        Catch ex As System.Exception
            ' Reports through adsErrOut together with the type text built earlier; connectVar's
            ' result stays 1.
            adsErrOut("Connect " & myClsConnection.varName & "  Systemtype:" & systemtype.ToString & "  ConnectId:" & strConnectId, "", adsType.ToString, ex)   'ERR_ADSCONNECTVAR
        End Try

    End Function

End Class
