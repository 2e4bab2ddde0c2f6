' Wraps one TwinCAT ADS client connection to a PLC for a named resource and tracks the router
' state, PLC state and error state of that connection. The constructor works out the AMS net id,
' the port and the cyclic mode from its arguments or from modConnBuilder settings. It then stops
' early in office or debug mode, or starts timers and a background polling thread for cyclic mode,
' or connects directly and reads the PLC state once. reNew tears down pending connections and the
' client, then restarts the timers and thread with fresh settings. getAdsClientNetId caches the
' client's own net id in a shared field and stores it in the application config.
Imports System.Threading
Imports TwinCAT.Ads
Imports System.Timers
Imports System.Configuration
Imports System.ComponentModel

Partial Public Class clsADS
#Region " Variablen"
    ''' <summary>Erzeuge Id für jede Ressource </summary>
    ''' <remarks>danach ist in cStatus[this] der Status hinterlegt</remarks>
    Private adsId As String = ""
    Private adsLog As Boolean = False
    ''' <summary>Ermittelt ads.RouterState</summary>
    Dim TCState As enumADSState
    ''' <summary>Ermittelt Zustand der Steuerung</summary>
    Dim PLCState As enumADSState

    ''' <summary>Aufgetreten Fehler in ads</summary>
    Friend Shared cStatus As New clsStatus
    Public Event update As updateEventHandler
    ''' <summary>Ermittelt Zustand der Steuerung</summary>
    Public Event TwinCATAdsState As TwinCATAdsStateEventHandler
    ''' <summary>Wenn ADS-Verbindung verloren wurde und wieder Verbunden ist</summary>
    ''' <remarks>z.B. Start der Steuerung</remarks>
    Public Event reConnectAds As reConnectAdsEventHandler
    ''' <summary>Invoke</summary>
    Dim myCallbackInvoke As CallbackInvoke
    ''' <summary>PLC-Status
    ''' </summary>
    Public adsRunningState As String = ""

    ''' <summary> Name der Ressource läuft immer parallel mit.</summary>
    Friend resourceName As String = ""

    ' Adsinstanz
    Dim adsConnectErr As String = ""
    Private WithEvents ads As TcAdsClient ' der Ads-Client der die Verbindung zur SPS bildet
    Dim WithEvents tmr As Windows.Forms.Timer ' Timer um einen Fehler in der SPS erkennen zu können
    Dim WithEvents tmrUpdate As Windows.Forms.Timer ' Taktet den aktuellen Update
    Dim adsErr As Boolean = True ' Fehlermerker, zeigt an, ob ein Fehler aufgetreten ist
    Dim adsState As AdsState ' der von der SPS gelesene Zustand, wird bei jedem Update aktualisiert
    Dim colUpdate As Collection  ' enthält die angeforderten aber noch nicht bearbeiteten Updates
    Dim colConnect As Collection   ' enthält die angeforderten Verbindungen
    ''' <summary>
    ''' Reset to 0 only when a connect finds the PLC in Run.
    ''' </summary>
    Dim errCount As Integer
    Dim adsPort As Integer
    Dim adsNetId As String = ""
    Dim stopTmr As Boolean
    ''' <summary>
    ''' Set True together with wasConnected and first = False, once the PLC has been reached in Run
    ''' state.
    ''' </summary>
    Dim flagReconnect As Boolean = False
    Dim stopUpdateTmr As Boolean
    Dim caller As String = ""
    ''' <summary>Id-Thread</summary>
    Dim th As Threading.Thread
    ''' <summary>Ist connect als Zyklus aktiv?</summary>
    Dim conZyklus As Boolean
    Dim delAktive As Boolean = False

    ''' <summary>Status des aktuellen read-Status</summary>
    ''' <remarks>Siehe auch enumStatusADSUpdate</remarks>
    Dim aktUpdate As clsAdsConnData = Nothing

    Private first As Boolean = True
    ''' <summary>
    ''' Also forced True by reNew whenever cyclic mode is restarted, whether or not a connection
    ''' exists yet.
    ''' </summary>
    Private wasConnected As Boolean = False

    ''' <summary>
    ''' Shared by every instance, so the first non-empty ClientNetID read by any instance is kept
    ''' and returned by all later calls.
    ''' </summary>
    Friend Shared globalAdsClientNetId As String = "" 'Wird beim ersten Connect eingetragen
#End Region

    ''' <summary>
    ''' Each step sits in its own Try block, so a failure in one step leaves the fields set by
    ''' earlier steps and does not stop the later ones. The order matters: the id, net id and port
    ''' are resolved before the mode decision uses them.
    ''' </summary>
    Public Sub New(Optional ByVal netId As String = "", Optional ByVal portNr As Short = 0, Optional ByVal resName As String = "", Optional ByVal connectZyklus As Boolean = False)
        Dim routerState As AmsRouterState
        resourceName = resName
        Try
            ' adsErr starts True, so the instance counts as faulted until a connect sees the PLC
            ' in Run.
            adsErr = True
            adsId = cStatus(Me)
        Catch ex As Exception
        End Try
        Try
            myCallbackInvoke = New CallbackInvoke(AddressOf doUpdate)
        Catch ex As Exception
        End Try
        Try
            caller = " " & adsId & "  " & resName & " "
        Catch ex As Exception
        End Try
        Try
            ' Worked case: connectZyklus False with a non-empty net id (passed in or from
            ' settings) still gives conZyklus True. The final And with settingConnectZyklus then
            ' decides. If that setting is False, cyclic mode is never used, whatever the
            ' arguments.
            conZyklus = connectZyklus
            adsNetId = netId
            If adsNetId = "" Then adsNetId = modConnBuilder.settingADSAmsNetId
            If adsNetId <> "" Then conZyklus = True
            conZyklus = conZyklus And modConnBuilder.settingConnectZyklus
        Catch ex As Exception
        End Try
        Try
            ' A port of 0 means "not given" and falls back to the configured plcRuntime port.
            If portNr = 0 Then
                adsPort = modConnBuilder.plcRuntime
            Else
                adsPort = portNr
            End If
        Catch ex As Exception
        End Try
        Try
            ' Office mode returns before any client, collection or timer is created, so ads stays
            ' Nothing and adsErr stays True.
            If modConnBuilder.office Then
                PLCState = enumADSState.DEBUG
                TCState = enumADSState.DEBUG
                RaiseEvent TwinCATAdsState(TCState, PLCState)
                adsErr = True
                adsRunningState = "Office Version"
                adsConnectErr = ""
                Return
            End If
        Catch ex As Exception
        End Try
        Try
            colUpdate = New Collection
            colConnect = New Collection
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
            ' Only the first init error is kept globally, because adsInitErr is written only while
            ' it is still empty.
            If modConnBuilder.adsInitErr = "" Then modConnBuilder.adsInitErr = adsConnectErr
        End Try
        Try
            ' Debug mode only creates the client. It neither connects nor starts timers, and
            ' returns either way.
            If modConnBuilder.flagDebug Then
                Try
                    ads = New TcAdsClient
                Catch ex As Exception
                    adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
                    modPublic.msgboxEx(adsConnectErr)
                End Try
                Return
            End If
        Catch ex As Exception
        End Try
        Try
            ' Cyclic mode starts both timers and the background polling thread, then returns
            ' before the direct connect below.
            If conZyklus Then
                tmrUpdate = New Windows.Forms.Timer
                tmrUpdate.Interval = 10
                tmrUpdate.Enabled = True
                tmr = New Windows.Forms.Timer
                tmr.Interval = 3000
                tmr.Enabled = True
                th = New Threading.Thread(AddressOf pollingTask)
                th.IsBackground = True
                th.Start()
                ' Blocks the constructor until ads is assigned, so the caller never receives an
                ' instance whose client is still Nothing.
                While ads Is Nothing
                End While
                Return
            End If
        Catch ex As Exception
        End Try
        Try
            ' Direct path: the client is created here, and a failure is shown to the user instead
            ' of being stored in adsInitErr.
            ads = New TcAdsClient
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
            modPublic.msgboxEx(adsConnectErr)
        End Try
        Try
            PLCState = enumADSState.Stop
            ' A connect is attempted only while the local AMS router reports Start. Otherwise
            ' TCState becomes Stop and no connection is made.
            routerState = ads.RouterState
            If routerState = AmsRouterState.Start Then
                TCState = enumADSState.Run
                If Not ads.IsConnected Then
                    Try
                        ' With a net id the connect goes to that target; without one,
                        ' Connect(port) targets the local system.
                        If adsNetId <> "" Then
                            ads.Connect(adsNetId, adsPort)
                        Else
                            ads.Connect(adsPort)
                        End If
                        Try
                            getAdsClientNetId()
                        Catch ex As Exception
                        End Try
                        Try
                            If ads.IsConnected Then
                                Dim stateInfo As StateInfo
                                ' TryReadState reports failure through its return code rather than
                                ' by throwing, so a read error lands in the Else branch with
                                ' PLCState ERROR.
                                Dim errCode As AdsErrorCode = ads.TryReadState(stateInfo)
                                If errCode = AdsErrorCode.NoError Then
                                    Try
                                        PLCState = stateInfo.AdsState
                                    Catch ex As Exception
                                    End Try
                                    ' Only a PLC in Run clears the error. A reachable PLC in Stop
                                    ' or Config keeps adsErr True, while PLCState still shows the
                                    ' state that was read.
                                    If stateInfo.AdsState = TwinCAT.Ads.AdsState.Run Then
                                        adsErr = False
                                        adsConnectErr = ""
                                        flagReconnect = True
                                        first = False
                                        wasConnected = True
                                        errCount = 0
                                    End If
                                Else
                                    PLCState = enumADSState.ERROR
                                    adsErr = True
                                End If
                            Else
                                PLCState = enumADSState.Stop
                            End If
                        Catch ex As Exception
                            adsErr = True
                        End Try
                    Catch ex As Exception
                        Try
                            adsConnectErr = "NOK => " & caller & " Error Connect: " & ex.Message & "  " & adsAmsNetId & ":" & adsPortNr
                            If modConnBuilder.adsInitErr = "" Then modConnBuilder.adsInitErr = adsConnectErr
                            ' The log box appears only if adsErr was not already set when the
                            ' connect failed.
                            If Not adsErr Then modLogdatei.cLog.msgBoxComm("ads.Connect Init Error:" & adsConnectErr, False, True)
                        Catch exLog As Exception
                        End Try
                        adsErr = True
                    End Try
                    Try
                        ' At ADS debug levels above 1, each connect attempt and its result are
                        ' written to the error history.
                        If modConnBuilder.flagADSDebug > 1 Then
                            Try
                                If modADS.cErrorList IsNot Nothing Then modADS.cErrorList.addHistory("ADS Debug", caller & " ads.Connect " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString(), 1)
                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Else
                TCState = enumADSState.Stop
            End If
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error new clsAds:" & ex.Message & adsAmsNetId & ":" & adsPortNr
            If modConnBuilder.adsInitErr = "" Then modConnBuilder.adsInitErr = adsConnectErr
            adsErr = True
        End Try
        Try
            ' Reports the router and PLC state found by the direct path; both keep their initial
            ' values if the router was not started.
            RaiseEvent TwinCATAdsState(TCState, PLCState)
        Catch ex As Exception
        End Try
        Try
            ' Direct connects also get the 10 ms update tick and the 3 s check tick, the same
            ' intervals cyclic mode uses.
            tmrUpdate = New Windows.Forms.Timer
            tmrUpdate.Interval = 10
            tmrUpdate.Enabled = True
            tmr = New Windows.Forms.Timer
            tmr.Interval = 3000
            tmr.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Re-targets an existing instance. It resolves the settings with the same rules as the
    ''' constructor, drops every queued and connected item, disposes the client, and restarts the
    ''' timers and thread.
    ''' </summary>
    Public Sub reNew(Optional ByVal netId As String = "", Optional ByVal portNr As Short = 0, Optional ByVal resName As String = "", Optional ByVal connectZyklus As Boolean = False)
        Dim connData As clsAdsConnData
        Try
            If resName <> "" Then caller = " " & adsId & "  " & resName & " "
        Catch ex As Exception
        End Try
        Try
            Try
                conZyklus = connectZyklus
                adsNetId = netId
                If adsNetId = "" Then adsNetId = modConnBuilder.settingADSAmsNetId
                If adsNetId <> "" Then conZyklus = True
                conZyklus = conZyklus And modConnBuilder.settingConnectZyklus
            Catch ex As Exception
            End Try
            Try
                If portNr = 0 Then
                    adsPort = modConnBuilder.plcRuntime
                Else
                    adsPort = portNr
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            ' Pending updates are discarded. Each connection is terminated against the still-live
            ' client before the client is disposed below, because terminate needs ads.
            colUpdate.Clear()
            For Each connData In colConnect
                If ads IsNot Nothing Then
                    Try
                        connData.terminate(ads, False)
                    Catch ex As Exception
                    End Try
                End If
                connData = Nothing
            Next
        Catch ex As Exception
        End Try
        Try
            colConnect.Clear()
            If ads IsNot Nothing Then
                If Not ads.Disposed Then ads.Dispose()
            End If
        Catch ex As Exception
        End Try
        Try
            ' Debug and office mode stop after the teardown, so no timers or thread are restarted
            ' for them.
            If modConnBuilder.flagDebug Or modConnBuilder.office Then Return
        Catch ex As Exception
        End Try
        Try
            ' Existing timers are reused and only re-enabled with the same 10 ms and 3000 ms
            ' intervals.
            If tmrUpdate Is Nothing Then tmrUpdate = New Windows.Forms.Timer
            tmrUpdate.Interval = 10
            tmrUpdate.Enabled = True
            If tmr Is Nothing Then tmr = New Windows.Forms.Timer
            tmr.Interval = 3000
            tmr.Enabled = True
        Catch ex As Exception
        End Try
        Try
            If conZyklus Then
                ' The polling thread is created once per instance and started only if it is not
                ' already running.
                If th Is Nothing Then th = New Threading.Thread(AddressOf pollingTask)
                wasConnected = True
                th.IsBackground = True
                If Not th.IsAlive Then th.Start()
            End If
        Catch ex As Exception
        End Try
        Try
            ' Marks the instance as faulted until the next connect finds the PLC in Run.
            adsErr = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads from the shared cStatus, so it reflects the common status object rather than a
    ''' per-instance copy. Any exception yields an empty string.
    ''' </summary>
    Public ReadOnly Property Status(Optional ByVal onlyError As Boolean = True) As String
        Get
            Try
                Return cStatus.Status(onlyError)
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached shared net id if one exists. Otherwise it reads ClientNetID from the
    ''' current client and caches the first non-empty value it finds.
    ''' </summary>
    Public Function getAdsClientNetId() As String
        Dim clientNetId As String = globalAdsClientNetId
        Try
            If clientNetId = "" AndAlso ads IsNot Nothing Then
                Dim newNetId As String = ""
                newNetId = ads.ClientNetID
                ' The second check on globalAdsClientNetId keeps the first stored value if another
                ' instance filled it in meanwhile.
                If newNetId <> "" And globalAdsClientNetId = "" Then
                    globalAdsClientNetId = newNetId
                    clientNetId = newNetId
                    Try
                        ' Stored in the exe's appSettings only when the configuration is not
                        ' external. The file is saved only when the key is missing or holds a
                        ' different value, so repeated calls do not rewrite it.
                        If Not modConnBuilder.externKonfig Then
                            Dim setting As KeyValueConfigurationElement = Nothing
                            Dim config As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
                            setting = config.AppSettings.Settings("ClientNetId")
                            If setting Is Nothing Then
                                config.AppSettings.Settings.Add("ClientNetId", newNetId)
                                config.Save()
                            Else
                                If setting.Value <> newNetId Then
                                    setting.Value = newNetId
                                    config.Save()
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
        ' Returns an empty string when nothing is cached and no client exists or the client
        ' reports no net id.
        Return clientNetId
    End Function
End Class
