' Defines the ADS client class's state values and delegates, a record for each variable binding, a
' pool of ADS clients, and a store of per-key target settings. A binding record holds everything
' one connection needs: the symbol, the target controls, the callbacks and the notification handle
' that terminate releases. The pool hands out one clsADS for each "<netId>#<port>" key, creating
' it on the first request and falling back to its default client when a lookup fails. The settings
' store maps a key to a net id, a runtime number and a variable name, and turns the runtime into
' an ADS port. One of the pool's lookups reads that store first, so a key resolves to settings,
' then to a port, then to a pooled client.
Option Strict Off
Option Explicit On
Imports TwinCAT.Ads
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Configuration
Imports ProjTpyParser
Partial Public Class clsADS

    ''' <summary>
    ''' Members take values from 0 in declaration order, so INVALID is 0 and Run is 5. The bracketed
    ''' names are VB keywords that had to be escaped to be used as members.
    ''' </summary>
    Public Enum enumADSState
        INVALID
        IDLE
        RESET
        INIT
        Start
        Run
        [Stop]
        SAVECFG
        LOADCFG
        POWERFAILURE
        POWERGOOD
        [ERROR]
        SHUTDOWN
        [SUSPEND]
        [RESUME]
        CONFIG
        RECONFIG
        DEBUG
    End Enum

    Public Delegate Sub reConnectAdsEventHandler()
    ''' <summary>
    ''' Receives the caller's own update handle along with the new value, so one handler can serve
    ''' several bindings and tell them apart.
    ''' </summary>
    Public Delegate Sub updateEventHandler(ByVal UserUpdateHandle As Integer, ByVal data As Object)
End Class

    ''' <summary>
    ''' Holds one PLC variable binding: what to read (varName, sym, type, arrayLen), where the value
    ''' goes (controls, propName, tbRows, callbacks) and the live notification handle. The data and
    ''' lastData fields keep the current value and the previous one.
    ''' </summary>
    Friend Class clsAdsConnData
        Public varName As String
        Public stringArg As String
        Public ctrl As System.Windows.Forms.Control
        Public ctrl2 As System.Windows.Forms.Control
        Public propName As String
        Public type As Type
        Public arrayLen As Integer
        Public sym As ITcAdsSymbol
        Public convertType As enumAdsConvertType
        Public hdlConnect As Integer
        Public data As Object
        Public lastData As Object
        ''' <summary>
        ''' Starts at 200 for every new binding unless the caller overrides it.
        ''' </summary>
        Public refresh As Integer = 200
        Public tbRows As System.Data.DataRowCollection
        Public refId As String
        ''' <summary>
        ''' Both bounds start at -1 for every new binding.
        ''' </summary>
        Public minVal As Integer = -1
        Public maxVal As Integer = -1
        Public connectType As enumAdsConnectType
        Public connectID As String
        Public UserUpdateHandle As Integer
        Public UserUpdateHandleEx As Object
        Public resourceName As String
        Public useBigType As Boolean = False
        Public key As String

        ''' <summary>
        ''' Three callback slots sit beside connectType, whose enum below names matching update
        ''' modes.
        ''' </summary>
        Public callBackInvoke As clsADS.CallbackInvoke
        Public callBack As clsADS.UpdateCallback
        Public callBackEx As clsADS.UpdateCallbackEx
        Public Enum enumAdsConnectType
            None = 0
            CallByName = 1
            PLCErr = 2
            FireEvent = 3
            UpdateCallback = 4
            UpdateCallbackEx = 5
        End Enum

        Friend Enum enumAdsConvertType
            None = 0
            StringOneDim
            BoolArray
            StringArray
            BigType
            Int32Array
            Uint32Array
        End Enum

        ''' <summary>
        ''' Makes a shallow copy: controls, the symbol, data and the callbacks are shared by
        ''' reference with the original, not duplicated. Returns Nothing if any assignment throws.
        ''' </summary>
        Public Function clone() As clsAdsConnData
            Try
                Dim ret As New clsAdsConnData
                ret.varName = varName
                ret.stringArg = stringArg
                ret.ctrl = ctrl
                ret.ctrl2 = ctrl2
                ret.propName = propName
                ret.type = type
                ret.arrayLen = arrayLen
                ret.sym = sym
                ret.hdlConnect = hdlConnect
                ret.data = data
                ret.lastData = lastData
                ret.refresh = refresh
                ret.tbRows = tbRows
                ret.refId = refId
                ret.minVal = minVal
                ret.maxVal = maxVal
                ret.connectType = connectType
                ret.connectID = connectID
                ret.UserUpdateHandle = UserUpdateHandle
                ret.UserUpdateHandleEx = UserUpdateHandleEx
                ret.resourceName = resourceName
                ret.useBigType = useBigType
                ret.callBack = callBack
                ret.callBackEx = callBackEx
                ret.callBackInvoke = callBackInvoke
                ret.key = key
                clone = ret
            Catch ex As Exception
                clone = Nothing
            End Try
        End Function
        ''' <summary>
        ''' Writes the same fields into an existing record instead of creating one. An exception,
        ''' for example when des is Nothing, is swallowed, so the caller gets no signal.
        ''' </summary>
        Public Sub copyTo(des As clsAdsConnData)
            Try
                des.varName = varName
                des.stringArg = stringArg
                des.ctrl = ctrl
                des.ctrl2 = ctrl2
                des.propName = propName
                des.type = type
                des.arrayLen = arrayLen
                des.sym = sym
                des.hdlConnect = hdlConnect
                des.data = data
                des.lastData = lastData
                des.refresh = refresh
                des.tbRows = tbRows
                des.refId = refId
                des.minVal = minVal
                des.maxVal = maxVal
                des.connectType = connectType
                des.connectID = connectID
                des.UserUpdateHandle = UserUpdateHandle
                des.UserUpdateHandleEx = UserUpdateHandleEx
                des.resourceName = resourceName
                des.useBigType = useBigType
                des.callBack = callBack
                des.callBackEx = callBackEx
                des.callBackInvoke = callBackInvoke
                des.key = key
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Clears the values and releases the notification. With refresh True, lastData survives,
        ''' so a reconnect can still compare a new value with the old one. When the client is
        ''' missing or disposed, the method returns early and hdlConnect keeps its old value.
        ''' </summary>
        Public Sub terminate(ads As TwinCAT.Ads.TcAdsClient, Optional refresh As Boolean = False)
            Try
                If Not refresh Then lastData = Nothing
                data = Nothing
                If (ads Is Nothing) Then Return
                If (ads.Disposed) Then Return
                ' The handle is a notification handle. It is deleted, and then zeroed so a second
                ' terminate does nothing.
                If hdlConnect <> 0 Then
                    ads.DeleteDeviceNotification(hdlConnect)
                    hdlConnect = 0
                End If
            Catch ex As Exception
                ' Zeroes the handle even if the delete threw, so the record never keeps a handle
                ' that may already be gone.
                hdlConnect = 0
            End Try
        End Sub

        ''' <summary>
        ''' Starts type as System.Void rather than Nothing, so code that reads type never sees a
        ''' null reference.
        ''' </summary>
        Public Sub New()
            type = Type.GetType("System.Void")
            convertType = enumAdsConvertType.None
        End Sub
    End Class
    ''' <summary>
    ''' Pools ADS clients by "&lt;netId&gt;#&lt;port&gt;" so callers aiming at the same target share
    ''' one connection. The local system is always stored with an empty net id.
    ''' </summary>
    Public Class clsAdsCtrl

        ''' <summary>
        ''' A VB Collection is keyed by string, and the lookups below use Contains and its indexer
        ''' on those keys.
        ''' </summary>
        Private colAds As New Collection
        Public cAds As clsADS
        ''' <summary>
        ''' Supplies the numeric suffix of each new client's name and goes up by one after each
        ''' creation.
        ''' </summary>
        Private id As Int16 = 1
        Private conZyklus As Boolean = True
        Private resName As String = "ADS"
        Public Sub New(Optional ByVal resourceName As String = "")
            Try
                If resourceName <> "" Then resName = resourceName
            Catch ex As Exception

            End Try
            Try
                ' Builds the default client with an empty net id and port 0, then keys it by the
                ' port it reports. If it reports 851, for example, the key is "#851". A failure
                ' here is swallowed and leaves cAds as Nothing.
                cAds = New clsADS("", 0, resName & "-" & CInt(id), conZyklus)
                colAds.Add(cAds, "#" & CStr(cAds.adsPortNr))
                id = id + 1
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Port 0 means the default client's port. For example, port 801 with no entry yet creates
        ''' clsADS("", 801, "ADS-2") under key "#801". Later calls with 801 return that same
        ''' instance.
        ''' </summary>
        Default Public ReadOnly Property item(ByVal port As Int16) As clsADS
            Get
                Dim ret As clsADS = Nothing
                Dim netId As String = ""
                Try
                    Dim key As String = ""
                    netId = ""
                    If port = 0 Then port = cAds.adsPortNr
                    key = netId & "#" & CStr(port)

                    If colAds.Contains(key) Then
                        ret = colAds(key)
                    Else
                        colAds.Add(New clsADS(netId, port, resName & "-" & CStr(id), conZyklus), key)
                        id = id + 1
                        ret = colAds(key)
                    End If
                Catch ex As Exception
                    ' Any failure, including cAds being Nothing, returns the default client
                    ' instead of throwing.
                    ret = cAds
                End Try
                item = ret
            End Get
        End Property
        ''' <summary>
        ''' Port 0 forces the local target, whatever netId was passed. A netId equal to the local
        ''' client's own net id is blanked, so the local target is stored under the same
        ''' "#&lt;port&gt;" key that the port-only lookup uses.
        ''' </summary>
        Default Public ReadOnly Property item(ByVal netId As String, ByVal port As Int16) As clsADS
            Get
                Dim ret As clsADS = Nothing
                Try
                    Dim key As String = ""
                    If port = 0 Then
                        netId = ""
                        port = cAds.adsPortNr
                    End If
                    If netId <> "" Then
                        If netId = cAds.getAdsClientNetId Then
                            netId = ""
                        End If
                    End If
                    key = netId & "#" & CStr(port)

                    If colAds.Contains(key) Then
                        ret = colAds(key)
                    Else
                        colAds.Add(New clsADS(netId, port, resName & "-" & CStr(id), conZyklus), key)
                        id = id + 1
                        ret = colAds(key)
                    End If


                Catch ex As Exception
                    ret = cAds
                End Try
                item = ret
            End Get
        End Property
        ''' <summary>
        ''' Resolves the target from the settings store using the key id, with setGlobal True so an
        ''' unknown key falls back to the global entry. When neither the key nor the global entry
        ''' gives a net id or runtime, the default client's net id and port are used.
        ''' </summary>
        Default Public ReadOnly Property item(ByVal cAdsProp As clsADSPropertys, ByVal id As Int32) As clsADS
            Get
                Dim ret As clsADS = Nothing
                Try
                    Dim key As String = ""
                    Dim NetId As String = ""
                    Dim Runtime As String = ""
                    Dim Port As Int16 = 0
                    cAdsProp.settings(id.ToString(), NetId, Runtime, True)
                    If NetId = "" And Runtime = "" Then
                        NetId = cAds.adsAmsNetId
                        Port = cAds.adsPortNr
                    Else
                        ' The runtime text is mapped to a port number through adsPort, using the
                        ' global entry when settings fell back to it. With a net id and an empty
                        ' runtime, Port stays 0, and the key becomes "<netId>#0".
                        If Runtime <> "" Then Port = If(cAdsProp.exist(id.ToString()), cAdsProp.adsPort(id.ToString()), cAdsProp.adsPort(""))
                    End If
                    key = NetId & "#" & CStr(Port)
                    If colAds.Contains(key) Then
                        ret = colAds(key)
                    Else
                        ' Clients created through this lookup are named "Dyn-Forms-" plus the key
                        ' number, unlike the resName-based names used by the other lookups.
                        colAds.Add(New clsADS(NetId, Port, "Dyn-Forms-" & CStr(id), conZyklus), key)
                        id = id + 1
                        ret = colAds(key)
                    End If
                Catch ex As Exception
                    ret = cAds
                End Try
                Return ret
            End Get
        End Property
        ''' <summary>
        ''' Each client is closed in its own Try, so one failing close does not stop the rest. Once
        ''' the pool is cleared, later lookups create new clients, while cAds still refers to the
        ''' closed default one.
        ''' </summary>
        Public Sub close()
            Try

                For Each a As clsADS In colAds
                    Try
                        a.close()
                        a = Nothing
                    Catch ex As Exception
                    End Try
                Next
                colAds.Clear()
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Passes the setting to every pooled client. The only Try is outside the loop, so an
        ''' exception stops the clients that have not been reached yet.
        ''' </summary>
        Public Sub close(ByVal setting As String)
            Try
                For Each a As clsADS In colAds
                    a.close(setting)
                Next

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Loops the same way as close(setting), so a throwing client also skips the ones after it.
        ''' </summary>
        Public Sub refreshConnect(ByVal setting As String)
            Try
                For Each a As clsADS In colAds
                    a.refreshConnect(setting)
                Next

            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Stores target settings per key: the net id, the runtime, the raw
    ''' "&lt;netId&gt;#&lt;runtime&gt;" text and a variable name. The empty key addresses a separate
    ''' global entry rather than the dictionary.
    ''' </summary>
    Public Class clsADSPropertys
        Private Class clsAdsPropVal
            Friend vRuntime As String = ""
            Friend vNetId As String = ""
            Friend vADS As String = ""
            Friend vVarName As String = ""
            Friend vkey As String = ""
        End Class

        ''' <summary>
        ''' This defaults to the TwinCAT version in use and selects the port family in adsPort. Any
        ''' value other than 2 uses the 85x ports.
        ''' </summary>
        Private vTWINCatVersion As Short = 2
        ' TwinCAT 2 and 3 version
        Private dic As System.Collections.Generic.Dictionary(Of String, clsAdsPropVal)
        ''' <summary>
        ''' The global entry, used for an empty key and, in settings, as the fallback for unknown
        ''' keys when setGlobal is True.
        ''' </summary>
        Private cGlobalAdsPropVal As clsAdsPropVal
        ''' <summary>
        ''' Takes the version from modConnBuilder, so adsPort follows the version configured there
        ''' unless the other constructor or the property sets it.
        ''' </summary>
        Public Sub New()
            Try
                dic = New System.Collections.Generic.Dictionary(Of String, clsAdsPropVal)
                cGlobalAdsPropVal = New clsAdsPropVal
                vTWINCatVersion = modConnBuilder.TwinCATVersion
            Catch ex As Exception
            End Try
        End Sub
        Public Sub New(ByVal TWINCatVersion As Short)
            Try
                dic = New System.Collections.Generic.Dictionary(Of String, clsAdsPropVal)
                cGlobalAdsPropVal = New clsAdsPropVal
                vTWINCatVersion = TWINCatVersion
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>Splits "&lt;netId&gt;#&lt;runtime&gt;" as add does; without a '#' both stay empty.</summary>
        Public Sub split(ByVal sADS As String, ByRef Netid As String, ByRef Runtime As String)
            ' Only the first two segments count: "a#b#c" gives Netid "a" and Runtime "b", and the
            ' rest is ignored.
            Dim xx() As String = sADS.Split("#"c)
            Netid = "" : Runtime = ""
            If xx.Length >= 2 Then Netid = xx(0) : Runtime = xx(1)
        End Sub
        ''' <summary>
        ''' An empty key replaces the global entry. Any other key drops its old entry first and adds
        ''' a new one only when sADS or varName is non-empty, so add(key, "", "") just deletes the
        ''' key. When sADS has no '#', the net id, runtime and raw text are blanked, but varName is
        ''' kept.
        ''' </summary>
        Public Sub add(ByVal key As String, ByVal sADS As String, ByVal varName As String)
            Try
                Dim v As clsAdsPropVal = Nothing
                If key = "" Then
                    cGlobalAdsPropVal = New clsAdsPropVal
                    v = cGlobalAdsPropVal
                Else
                    If dic.ContainsKey(key) Then dic.Remove(key)
                    If sADS <> "" Or varName <> "" Then
                        v = New clsAdsPropVal
                        dic.Add(key, v)
                    End If
                End If
                If v IsNot Nothing Then
                    v.vADS = sADS
                    v.vVarName = varName
                    Dim xx() As String = sADS.Split("#"c)
                    If xx.Length < 2 Then
                        v.vNetId = ""
                        v.vRuntime = ""
                        v.vADS = ""
                    Else
                        v.vNetId = xx(0)
                        v.vRuntime = xx(1)
                    End If
                End If

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Both outputs are reset first, so a caller never sees earlier values. A key that exists
        ''' but holds no net id or runtime returns empty values and does not fall back to the global
        ''' entry. Only a key that is missing falls back, and only when setGlobal is True.
        ''' </summary>
        Friend Sub settings(ByVal propName As String, ByRef Netid As String, ByRef Runtime As String, Optional ByVal setGlobal As Boolean = False)
            Dim cc As String = ""
            Netid = ""
            Runtime = ""
            If propName <> "" Then
                If dic.ContainsKey(propName) Then
                    If dic(propName).vNetId <> "" Or dic(propName).vRuntime <> "" Then
                        Netid = dic(propName).vNetId
                        Runtime = dic(propName).vRuntime
                    End If
                Else
                    If setGlobal Then
                        If cGlobalAdsPropVal.vNetId <> "" Or cGlobalAdsPropVal.vRuntime <> "" Then
                            Netid = cGlobalAdsPropVal.vNetId
                            Runtime = cGlobalAdsPropVal.vRuntime
                        End If
                    End If
                End If
            Else
                If cGlobalAdsPropVal.vNetId <> "" Or cGlobalAdsPropVal.vRuntime <> "" Then
                    Netid = cGlobalAdsPropVal.vNetId
                    Runtime = cGlobalAdsPropVal.vRuntime
                End If
            End If

        End Sub
        ''' <summary>
        ''' True only when the entry, or the global entry for an empty key, has a net id or a
        ''' runtime. A key that exists with only a variable name counts as absent.
        ''' </summary>
        Default Friend ReadOnly Property exist(ByVal propName As String) As Boolean
            Get
                Dim cc As String = ""
                If propName <> "" Then
                    If dic.ContainsKey(propName) Then
                        If dic(propName).vNetId <> "" Or dic(propName).vRuntime <> "" Then
                            exist = True
                            Exit Property
                        End If
                    End If
                Else
                    If cGlobalAdsPropVal.vNetId <> "" Or cGlobalAdsPropVal.vRuntime <> "" Then
                        exist = True
                        Exit Property
                    End If
                End If
                exist = False
            End Get
        End Property
        Friend ReadOnly Property adsNetId(ByVal propName As String) As String
            Get
                Dim cc As String = ""
                If propName <> "" Then
                    If dic.ContainsKey(propName) Then
                        cc = dic(propName).vNetId

                    End If
                Else
                    cc = cGlobalAdsPropVal.vNetId
                End If
                adsNetId = cc
            End Get
        End Property

        ''' <summary>
        ''' Parses the runtime text with Val, which reads a leading number: "2" gives 2, and text
        ''' with no leading digits gives 0. A missing key reads as "0". A value too large for Short
        ''' makes the conversion throw, and the getter then returns 0.
        ''' </summary>
        Friend ReadOnly Property adsRuntime(ByVal propName As String) As Short
            Get
                Try
                    Dim cc As String = ""
                    If propName <> "" Then
                        If dic.ContainsKey(propName) Then
                            cc = dic(propName).vRuntime
                        Else
                            cc = CStr(0)
                        End If
                    Else
                        cc = cGlobalAdsPropVal.vRuntime
                    End If
                    If cc <> "" Then
                        adsRuntime = Val(cc)
                    Else
                        adsRuntime = 0
                    End If
                    Exit Property
                Catch ex As Exception
                End Try
                adsRuntime = 0
            End Get
        End Property
        ''' <summary>
        ''' Maps runtime text to an ADS port. Under version 2, runtimes 1 to 4 give 801, 811, 821
        ''' and 831. Any other version gives 851 to 855 for runtimes 1 to 5. Empty, missing or
        ''' unlisted text gives the first runtime's port, so runtime "3" under TwinCAT 3 yields 853
        ''' and "9" yields 851.
        ''' </summary>
        Friend ReadOnly Property adsPort(ByVal propName As String) As Short
            Get
                Dim cc As String = ""
                If propName <> "" Then
                    If dic.ContainsKey(propName) Then
                        cc = dic(propName).vRuntime

                    Else
                        cc = ""
                    End If
                Else
                    cc = cGlobalAdsPropVal.vRuntime
                End If
                If cc <> "" Then
                    Select Case cc
                        Case "1"
                            If vTWINCatVersion = 2 Then
                                adsPort = 801
                            Else
                                adsPort = 851
                            End If
                            Exit Property
                        Case "2"
                            If vTWINCatVersion = 2 Then
                                adsPort = 811
                            Else
                                adsPort = 852
                            End If
                            Exit Property
                        Case "3"
                            If vTWINCatVersion = 2 Then
                                adsPort = 821
                            Else
                                adsPort = 853
                            End If
                            Exit Property
                        Case "4"
                            If vTWINCatVersion = 2 Then
                                adsPort = 831
                            Else
                                adsPort = 854
                            End If
                            Exit Property
                        Case "5"
                            If vTWINCatVersion = 2 Then
                                adsPort = 801
                            Else
                                adsPort = 855
                            End If
                            Exit Property
                    End Select
                Else
                    If vTWINCatVersion = 2 Then
                        adsPort = 801
                    Else
                        adsPort = 851
                    End If
                    Exit Property
                End If
                If vTWINCatVersion = 2 Then
                    adsPort = 801
                Else
                    adsPort = 851
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns an empty string for an unknown key. The variable name is stored even when the
        ''' target text has no '#'.
        ''' </summary>
        Public ReadOnly Property varName(ByVal propName As String) As String
            Get
                Dim cc As String = ""
                If propName <> "" Then
                    If dic.ContainsKey(propName) Then
                        cc = dic(propName).vVarName

                    End If
                Else
                    cc = cGlobalAdsPropVal.vVarName
                End If
                varName = cc
            End Get
        End Property

        ''' <summary>
        ''' Changing this affects only later adsPort results. Ports already used to key pooled
        ''' clients stay as they are.
        ''' </summary>
        Public Property TWINCatVersion() As Short
            Get
                TWINCatVersion = vTWINCatVersion
            End Get
            Set(ByVal Value As Short)
                vTWINCatVersion = Value
            End Set
        End Property
    End Class
