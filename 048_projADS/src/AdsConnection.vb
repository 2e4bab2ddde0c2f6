' Builds a TwinCAT ADS connection object. The constructor resolves the TwinCAT version and the PLC
' runtime port, registers the instance in a status list shared by all instances, and then takes
' one of four paths. In office mode it only reports a DEBUG state, and in debug mode it only
' creates the ADS client. In cyclic mode it starts two form timers and a background polling thread
' and waits for that thread to create the client; otherwise it connects directly, reads the PLC
' state and starts the same timers. Results land in the error flag, the state fields and the error
' text, and the states are reported through an event.
Imports TwinCAT.Ads
Imports System.Runtime.InteropServices

Partial Public Class AdsConnection

#Region " CstatusList 1 for all instances of AdsConnection "
    ''' <summary>
    ''' Shared by every instance; the constructor registers each new connection here and keeps the
    ''' returned id.
    ''' </summary>
    Friend Shared cStatus As New clsStatus
#End Region

#Region " global Vars "
    Friend Shared globalAdsClientNetId As String = ""
    Private cXMLDataSvr As clsXMLDataSvr
    ''' <summary>
    ''' Id returned by cStatus.addCls; it is also part of the caller prefix used in the error texts.
    ''' </summary>
    Private adsId As String = ""
#End Region

#Region " Setting Vars "
    Private adsLog As Boolean = False
#End Region

#Region " Status Vars "
    Private TCState As enumADSState
    Private PLCState As enumADSState
    Public adsRunningState As String = ""
#End Region


#Region " Events "
    Public Event showMsgBoxComm As showMsgBoxCommEventHandler
    Public Event update As updateEventHandler
    Public Event TwinCATAdsState As TwinCATAdsStateEventHandler
    Public Event reConnectAds As reConnectAdsEventHandler
    Dim myCallbackInvoke As CallbackInvoke
#End Region

#Region " private Vars "
    Friend resourceName As String = ""
    Private adsConnectErr As String = ""

    Private WithEvents AdsClient As TcAdsClient
    Private WithEvents PollTimer As System.Windows.Forms.Timer
    Private WithEvents tmrUpdate As System.Windows.Forms.Timer
    ''' <summary>
    ''' Starts True and is cleared only when a direct connect reads the PLC in Run; office mode and
    ''' every failure path keep it or set it True.
    ''' </summary>
    Private adsErr As Boolean = True
    Private currentAdsState As AdsState
    ''' <summary>
    ''' Both collections are created only when the constructor gets past the office check.
    ''' </summary>
    Private colUpdate As Collection
    Private colConnect As Collection

    Private errCount As Integer
    Private adsPort As Integer
    Private adsNetId As String = ""
    Private stopTmr As Boolean
    Private flagReconnect As Boolean = False
    Private stopUpdateTmr As Boolean
    Private caller As String = ""
    Private _pollingThread As System.Threading.Thread
    Private _cyclicConnect As Boolean
    Private delAktive As Boolean = False
    Dim aktUpdate As clsAdsConnData = Nothing
    Dim first As Boolean = True
    Dim wasConnected As Boolean = False
#End Region


    Public Sub New(applicationPath As String, Optional useTwinCATVersion As Int16 = -1, Optional netId As String = "", Optional portNr As Int16 = 0, Optional resName As String = "", Optional connectZyklus As Boolean = False)

        'Settings
        resourceName = resName

        'Global variables
        appPath = applicationPath
        TwinCATVersion = useTwinCATVersion 'is -1 in modul, 2 (default TC2.11), 3 (TwinCAT 3) or 0 Office version (no PLC access)

        Try
            cAds = Me
        Catch ex As Exception
        End Try

        'Set or get TwinCATVersion if it's not already set 
        Try
            ' -1 means the caller left the version open; 2 is set first so it stays if
            ' getSystemType throws, otherwise the version it reports replaces it.
            If useTwinCATVersion = -1 Then '-1 not already set (called from new)
                TwinCATVersion = 2 'set default
                Dim adsVers As Int16 = 0
                Dim clrVers As Int16 = 0


                Try
                    getSystemType(adsVers, clrVers) 'get version or leave 2
                    TwinCATVersion = adsVers
                Catch ex As Exception
                End Try

            End If

        Catch ex As Exception
        End Try


        'Set plc runtime port configure with project type
        Try
            ' Normalizes plcRuntime into an ADS port. The codes 0, 1, 11 and 801 give 801; 2, 12
            ' and 811 give 811; 3, 13 and 821 give 821; 831 stays 831. With TwinCAT 3 these become
            ' 851, 852, 853 and 854, so 12 with TwinCATVersion 3 gives 852. Ports 851 to 855 are
            ' kept as they are, and any other value falls back to 801, or 851 with TwinCAT 3.
            Select Case plcRuntime
                ' -2 and -1 select office mode, which forces TwinCATVersion to 0 and makes the
                ' constructor return before any client is built.
                Case -2
                    plcRuntime = 801
                    office = True
                    TwinCATVersion = 0
                    Exit Try
                Case -1
                    plcRuntime = 801
                    office = True
                    TwinCATVersion = 0
                    Exit Try
                Case 0 'ungültig
                    plcRuntime = 801
                    If TwinCATVersion = 3 Then plcRuntime = 851
                Case 1 'ungültig
                    plcRuntime = 801
                    If TwinCATVersion = 3 Then plcRuntime = 851
                Case 2 'nicht CFG
                    plcRuntime = 811
                    If TwinCATVersion = 3 Then plcRuntime = 852
                Case 3 'nicht CFG
                    plcRuntime = 821
                    If TwinCATVersion = 3 Then plcRuntime = 853
                Case 11 'CFG
                    plcRuntime = 801
                    If TwinCATVersion = 3 Then plcRuntime = 851
                Case 12 'CFG
                    plcRuntime = 811
                    If TwinCATVersion = 3 Then plcRuntime = 852
                Case 13 'CFG
                    plcRuntime = 821
                    If TwinCATVersion = 3 Then plcRuntime = 853
                Case 801 'nicht CFG
                    plcRuntime = 801
                    If TwinCATVersion = 3 Then plcRuntime = 851
                Case 811 'nicht CFG
                    plcRuntime = 811
                    If TwinCATVersion = 3 Then plcRuntime = 852
                Case 821
                    plcRuntime = 821
                    If TwinCATVersion = 3 Then plcRuntime = 853
                Case 831
                    plcRuntime = 831
                    If TwinCATVersion = 3 Then plcRuntime = 854
                Case 851 'systemtype 3 => version 3.0
                    plcRuntime = 851
                Case 852
                    plcRuntime = 852
                Case 853
                    plcRuntime = 853
                Case 854
                    plcRuntime = 854
                Case 855 'systemtype 3 => version 3.1
                    plcRuntime = 855
                Case Else
                    plcRuntime = 801
                    If TwinCATVersion = 3 Then plcRuntime = 851
            End Select
        Catch ex As Exception
        End Try


        'Init Ads and Status 
        Try
            adsErr = True
            ' Registration happens before the office check, so an office instance gets an id as
            ' well.
            adsId = cStatus.addCls(Me)
        Catch ex As Exception
        End Try

        Try
            ' doUpdate is wrapped in a delegate so it can be invoked through CallbackInvoke.
            myCallbackInvoke = AddressOf doUpdate
        Catch ex As Exception
        End Try


        Try
            ' Prefix that marks this instance in the error texts below; with id 3 and resource
            ' Main it reads " 3  Main ".
            caller = " " & adsId & "  " & resName & " "
        Catch ex As Exception
        End Try

        'connect zyclus
        Try
            ' Cyclic connect is forced whenever a net id is known, either passed in or taken from
            ' settingADSAmsNetId when netId is empty.
            _cyclicConnect = connectZyklus
            adsNetId = netId
            If adsNetId = "" Then adsNetId = settingADSAmsNetId
            If adsNetId <> "" Then _cyclicConnect = True 'auch Zyklus erzwingen
        Catch ex As Exception
        End Try

        'Set ADS Port
        Try
            ' A port of 0 means use the normalized plcRuntime, so an instance with TwinCAT 3 and
            ' runtime code 2 connects to 852.
            If portNr = 0 Then
                adsPort = plcRuntime
            Else
                adsPort = portNr
            End If
        Catch ex As Exception
        End Try


        '----------------------------------------------------------------------------
        'Return if Office Version
        '----------------------------------------------------------------------------
        Try
            ' Office mode reports DEBUG for both states and leaves before the collections, the
            ' client and the timers exist, so later code cannot rely on them being set.
            If office Then
                PLCState = enumADSState.DEBUG
                TCState = enumADSState.DEBUG
                RaiseEvent TwinCATAdsState(TCState, PLCState)
                adsErr = True
                adsRunningState = "Office Version"
                adsConnectErr = ""
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        '----------------------------------------------------------------------------

        Try
            colUpdate = New Collection
            colConnect = New Collection
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
            ' Only the first error is kept in adsInitErr; later errors do not overwrite it.
            If adsInitErr = "" Then adsInitErr = adsConnectErr
        End Try

        '===================================================================================================================================        
        'Debug Fall
        '===================================================================================================================================
        Try
            ' In debug mode the client is created but never connected, and no timers start.
            If flagDebug Then
                Try
                    AdsClient = New TcAdsClient()
                Catch ex As Exception
                    adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
                    MsgBox(adsConnectErr, MsgBoxStyle.SystemModal)
                End Try
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        '===================================================================================================================================        
        'Normal Fall
        '===================================================================================================================================        

        '--------------------------------------------------------------------------------------------
        'Connection Zyklus
        '--------------------------------------------------------------------------------------------
        Try

            ' The update timer ticks every 10 ms and the poll timer every 3 s; the polling thread
            ' is a background thread, so it does not keep the process alive.
            If _cyclicConnect Then
                tmrUpdate = New System.Windows.Forms.Timer
                tmrUpdate.Interval = 10
                tmrUpdate.Enabled = True

                PollTimer = New System.Windows.Forms.Timer
                PollTimer.Interval = 3000
                PollTimer.Enabled = True

                _pollingThread = New Threading.Thread(AddressOf pollingTask)
                _pollingThread.IsBackground = True
                _pollingThread.Start()

                ' Busy wait that blocks the constructor until pollingTask has assigned AdsClient;
                ' the loop has no timeout.
                While AdsClient Is Nothing
                    'do nothing, wait until AdsClient is created in pollingTask()
                End While
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        '--------------------------------------------------------------------------------------------

        'Build TwinCAT.Ads.TcAdsClient()
        Try
            ' If creation fails, the MsgBox is shown and the next block then fails on
            ' AdsClient.RouterState, so its handler records the error text and sets adsErr.
            AdsClient = New TcAdsClient()
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
            MsgBox(adsConnectErr, MsgBoxStyle.SystemModal)
        End Try

        'Get RouterState and PLC Runtime State
        Try

            ' PLCState defaults to Stop, so it reports Stop unless a successful or failed state
            ' read below sets it otherwise.
            PLCState = enumADSState.Stop

            Dim routState = AdsClient.RouterState
            ' A connect is only tried when the router is started; otherwise TCState is Stop.
            If routState = AmsRouterState.Start Then
                TCState = enumADSState.Run

                'get and report the state of the PLC 
                If Not (AdsClient.IsConnected) Then

                    Try
                        ' A known net id targets that router; without one the local system is used
                        ' on adsPort.
                        If adsNetId <> "" Then
                            AdsClient.Connect(adsNetId, adsPort)
                        Else
                            AdsClient.Connect(adsPort)
                        End If

                        'initialisieren 
                        Try
                            getAdsClientNetId()
                        Catch ex As Exception

                        End Try


                        Try
                            If AdsClient.IsConnected Then
                                Dim plcStateInfo As StateInfo
                                ' TryReadState returns an error code instead of throwing; 0 means
                                ' the state in plcStateInfo is valid.
                                Dim errorStatus = AdsClient.TryReadState(plcStateInfo)

                                If (errorStatus = 0) Then    ' < No error occured		
                                    Try
                                        PLCState = plcStateInfo.AdsState

                                    Catch ex As Exception

                                    End Try
                                    ' Only Run counts as connected. These flags mark the first
                                    ' connect as done and reset errCount; any other state leaves
                                    ' adsErr True.
                                    If plcStateInfo.AdsState = AdsState.Run Then    ' < The PLC runtime is 'Running'		

                                        adsErr = False
                                        adsConnectErr = ""
                                        flagReconnect = True
                                        first = False
                                        wasConnected = True
                                        errCount = 0
                                    End If
                                Else ' error ==> PLC Runtime system is no running: so netIdClient is not defined
                                    ' A failed read means the runtime could not be queried, so the
                                    ' PLC is reported as ERROR.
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
                            ' A connect failure shows a message through msgboxComm but does not
                            ' stop the constructor, so the state event and the timers below still
                            ' run.
                            adsErr = True 'maybe without raise next flagLoop try to connect
                            adsConnectErr = "NOK => " & caller & " Error Connect: " & ex.Message & "  " & adsAmsNetId & ":" & adsPortNr
                            If adsInitErr = "" Then adsInitErr = adsConnectErr
                            msgboxComm("ads.Connect Init Error:" & adsConnectErr, False)
                        Catch
                        End Try
                    End Try

                End If
            Else
                TCState = enumADSState.Stop
            End If

        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error new clsAds:" & ex.Message & adsAmsNetId & ":" & adsPortNr
            If adsInitErr = "" Then adsInitErr = adsConnectErr
            adsErr = True
        End Try

        'Event fire
        Try
            ' Reports the states found above; the timers are started afterwards on every normal
            ' path, even after an error.
            RaiseEvent TwinCATAdsState(TCState, PLCState)
        Catch ex As Exception
        End Try


        Try
            tmrUpdate = New System.Windows.Forms.Timer
            tmrUpdate.Interval = 10
            tmrUpdate.Enabled = True

            PollTimer = New System.Windows.Forms.Timer
            PollTimer.Interval = 3000
            PollTimer.Enabled = True

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Set or Get depending the type of plc
    ''' </summary>
    Public Property GVLName As String
        Get
            Return modADS.GVLName
        End Get
        Set(value As String)
            ' A single dot stands for no GVL prefix and is stored as an empty string.
            If value = "." Then
                modADS.GVLName = ""
            Else
                modADS.GVLName = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' show the Msg in the Gui-Thread
    ''' </summary>
    ''' <param name="msg">msg</param>
    ''' <remarks></remarks>
    Friend Sub RaiseMsgboxComm(msg As String)
        ' Exceptions from event handlers are swallowed, so a failing subscriber cannot break the
        ' caller.
        Try
            RaiseEvent showMsgBoxComm(msg)
        Catch ex As Exception
        End Try
    End Sub

End Class
