' Keeps a TwinCAT ADS client connected to a PLC and keeps a set of registered variables
' (colConnect) flowing to the rest of the program. pollingTask runs an endless loop. In it,
' testAdsState checks router and PLC state and decides whether reConnect must rebuild the client
' and re-register every entry through connectVar; while no error is flagged, the loop reads each
' variable and hands it to rootForm through myCallbackInvoke. Change notifications arrive in
' ads_AdsNotificationEx, which queues the entry in colUpdate under its key. The shared adsErr flag
' is set by the state handlers and on failures, and reConnect clears it once the PLC reports Run.
' Most entry points return at once while office is set.
Imports TwinCAT.Ads

Partial Public Class clsADS

    ''' <summary>
    ''' Unregisters the entries whose resourceName matches, or every entry when ResourceName is
    ''' empty. Each one is terminated on the live client, then its key is dropped from both
    ''' colConnect and colUpdate so it no longer waits in the update queue.
    ''' </summary>
    Overridable Sub close(ByVal ResourceName As String)
        Dim data As clsAdsConnData
        Dim deleteKey As String
        Dim colDel As New Collection

        If office Then
            Exit Sub
        End If

        Try
            For Each data In colConnect
                If data.resourceName = ResourceName Or ResourceName = "" Then
                    Try
                        ' Terminate is skipped when no client exists, but the entry is still
                        ' removed.
                        If Not ads Is Nothing Then
                            data.terminate(ads, False)
                        End If
                    Catch ex As Exception

                    End Try
                    ' Keys are collected here and removed in the second loop, so colConnect is not
                    ' changed while it is being walked.
                    colDel.Add(data.key)
                End If
            Next
            For Each deleteKey In colDel
                Try
                    colConnect.Remove(deleteKey)
                Catch ex As Exception

                End Try

                Try
                    ' Checked with Contains first because Collection.Remove throws for a key that
                    ' is not present.
                    If colUpdate.Contains(deleteKey) Then
                        colUpdate.Remove(deleteKey)
                    End If
                Catch ex As Exception

                End Try
            Next
            data = Nothing
        Catch ex As Exception

        End Try

        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' disconnect all data and connect them again
    ''' </summary>
    Public Sub refreshConnect(ByVal resName As String)
        Dim data As clsAdsConnData

        If office Then Exit Sub

        ' Nothing is refreshed while adsErr is set; in that state re-registration happens through
        ' reConnect when pollingTask calls it.
        If adsErr Then
            Exit Sub
        End If

        Try
            If flagADSDebug > 0 Then
                msgboxComm(caller + " ads start refreshConnect " + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr) + "  " + Me.adsRunningState + "  Error:" + Me.adsErr.ToString, True)
            End If
        Catch ex As Exception

        End Try

        ' All selected entries are terminated before any is connected again, so the two passes
        ' must stay separate; an empty resName selects every entry. Each entry has its own Try, so
        ' one failure does not stop the others.
        Try
            '''''Kündigen und Verbinden
            For Each data In colConnect
                Try
                    If resName <> "" Then
                        If data.resourceName = resName Then
                            data.terminate(ads, False)
                        End If
                    Else
                        data.terminate(ads, False)
                    End If
                Catch ex As Exception

                End Try
            Next

            For Each data In colConnect
                Try
                    If resName <> "" Then
                        If data.resourceName = resName Then
                            connectVar(data, False, False)
                        End If
                    Else
                        connectVar(data, False, False)
                    End If
                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' refresh Connect if Error
    ''' </summary>
    Friend Sub refreshErrConnect()
        Dim data As clsAdsConnData

        If office Then Exit Sub
        If adsErr Then Exit Sub

        Try
            If flagADSDebug > 0 Then
                msgboxComm(caller + " ads start refreshConnect " + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr) + "  " + Me.adsRunningState + "  Error:" + Me.adsErr.ToString, True)
            End If
        Catch ex As Exception

        End Try

        ' Same two-pass order as refreshConnect, but always for every entry and with True passed
        ' to terminate and connectVar. There is no per-entry Try here, so an exception on one
        ' entry ends the rest of this block.
        Try
            '''''Kündigen und Verbinden
            For Each data In colConnect
                data.terminate(ads, True)
            Next

            For Each data In colConnect
                connectVar(data, False, True)
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' read one connected variable per call and queue it for update
    ''' </summary>
    Friend Sub readErrConnect()
        ' Static, so the position survives between calls and entries are visited round robin, one
        ' per call; Collection indexes start at 1.
        Static readIndex As Integer = 1
        Dim data As clsAdsConnData

        If office Then Exit Sub
        If adsErr Then Exit Sub

        Try
            If colConnect.Count = 0 Then Exit Sub
            ' Reads only into an empty queue, so this method never adds to pending updates.
            If colUpdate.Count <> 0 Then Exit Sub
        Catch ex As Exception

        End Try

        Try
            ' Wraps the index. Example: with 3 entries, successive calls read 1, 2, 3; then
            ' readIndex is 4 and resets to 1. This also covers Count shrinking after close.
            If readIndex > colConnect.Count Then readIndex = 1
            data = Nothing
            data = colConnect(readIndex)
            If Not data Is Nothing Then
                Dim val As Object = Nothing
                Dim myErr As Long = ReadFromPLC(data.varName, val, True)
                If myErr = 0 Then
                    data.data = val
                    ' The entry is queued only if nothing else is queued and no update is in
                    ' progress in aktUpdate.
                    If colUpdate.Count = 0 Then
                        If aktUpdate Is Nothing Then
                            colUpdate.Add(data, data.key)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        ' The index advances even when the read fails, so one failing variable does not block the
        ' others; the early exits above leave it unchanged.
        readIndex += 1
    End Sub
    Private Sub reConnect()
        Dim aktData As clsAdsConnData

        '''Alle Daten wieder anmelden
        If office Then Exit Sub
        If rootForm Is Nothing Then
            'dieses unheilvolle System hat kein root form:
            Exit Sub
        End If

        errCount = 0
        Try
            ' Until the first successful Run, the start message is always sent with False;
            ' afterwards it is sent only when flagADSDebug is set, and with True.
            If Not first Then
                If flagADSDebug > 0 Then
                    msgboxComm(caller + " ads start reConnect " + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr) + "  " + Me.adsRunningState + "  Error:" + Me.adsErr.ToString, True)
                End If
            Else
                msgboxComm(caller + " ads start reConnect " + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr) + "  " + Me.adsRunningState + "  Error:" + Me.adsErr.ToString, False)
            End If
        Catch ex As Exception

        End Try

        Try
            ' Every entry is terminated on the old client before that client is disposed, since
            ' connectVar later registers them again on the client that is connected below.
            For Each aktData In colConnect
                Try
                    aktData.terminate(ads, False)
                Catch ex As Exception

                End Try
            Next

            Try
                If Not ads.Disposed Then
                    ads.Dispose()
                End If
            Catch ex As Exception

            End Try

            Try
                ' Both branches create a new client when the old one is disposed, and both connect
                ' the same way. This branch also rebuilds when wasConnected is set; creation
                ' failure only records adsConnectErr and Connect is still attempted.
                If rootForm.InvokeRequired Or conZyklus Then
                    ''On old computer rootForm.InvokeRequired did not work
                    Try
                        ' The client is rebuilt if the previous attempt reached Run or the old
                        ' client has been disposed.
                        If wasConnected Or ads.Disposed Then
                            Try
                                ads = Nothing
                            Catch ex As Exception

                            End Try

                            ads = New TwinCAT.Ads.TcAdsClient
                            wasConnected = False
                        End If
                    Catch ex As Exception
                        adsConnectErr = "NOK => " + caller + " Error create TwinCAT.Ads.TcAdsClient: " + ex.Message + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr)
                    End Try
                    ' An empty adsNetId means connecting by port alone, on the local system.
                    If adsNetId <> "" Then
                        ads.Connect(adsNetId, adsPort)
                    Else
                        ads.Connect(adsPort)
                    End If
                Else
                    If ads.Disposed Then
                        ads = New TwinCAT.Ads.TcAdsClient
                        wasConnected = False
                    End If
                    If adsNetId <> "" Then
                        ads.Connect(adsNetId, adsPort)
                    Else
                        ads.Connect(adsPort)
                    End If
                End If
                Try
                    getAdsClientNetId()
                Catch ex As Exception

                End Try

                Try
                    If ads.IsConnected Then
                        Dim aState As TwinCAT.Ads.StateInfo
                        Dim myErr As AdsErrorCode

                        myErr = ads.TryReadState(aState)
                        If myErr = AdsErrorCode.NoError Then
                            Try
                                PLCState = aState.AdsState
                            Catch ex As Exception

                            End Try

                            ' Only a PLC in Run clears adsErr and the connect error and marks the
                            ' connection as established. Any other state leaves adsErr unchanged,
                            ' so the next testAdsState pass decides again.
                            If aState.AdsState = TwinCAT.Ads.AdsState.Run Then
                                adsErr = False
                                adsConnectErr = ""
                                flagReconnect = True
                                first = False
                                wasConnected = True
                            End If
                        Else
                            PLCState = enumADSState.ERROR
                            adsErr = True
                        End If
                    Else
                        ' Not connected only records Stop; adsErr is not changed here.
                        PLCState = enumADSState.Stop
                    End If
                Catch ex As Exception
                    adsErr = True
                End Try
            Catch ex As Exception
                Try
                    adsErr = True
                    adsConnectErr = "NOK => " + caller + "Error reConnect: " + ex.Message + "  " + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr)
                    ' adsInitErr keeps the text of the first failure; later failures only replace
                    ' adsConnectErr.
                    If adsInitErr = "" Then
                        adsInitErr = adsConnectErr
                    End If
                    msgboxComm("ads.Connect Init Error:" + adsConnectErr, False)
                Catch
                End Try

            End Try

            ' Variables are re-registered only after the Run check succeeded; otherwise a later
            ' polling cycle can call reConnect again.
            If adsErr Then
                Exit Sub
            End If
            For Each aktData In colConnect
                Try
                    connectVar(aktData, False, False)
                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reports Not adsErr; the setter ignores its value.
    ''' </summary>
    Friend Property isRunning() As Boolean
        Get
            Dim erg As Boolean
            Dim debugtext As String = ""

            ' In the office build the getter also forces adsErr and sets adsRunningState, so
            ' anything that checks adsErr sees an error.
            If office Then
                'notwendig bei Office Version
                adsRunningState = "Office Version"
                adsErr = True
                Return False
            End If

            erg = Not adsErr
            Return erg
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    '''<summary> 
    ''' ADS port of the connection
    '''</summary>
    Public ReadOnly Property adsPortNr() As Integer
        Get
            Return adsPort
        End Get
    End Property
    Public ReadOnly Property defaultAdsPortNr() As Integer
        Get
            Return plcRuntime
        End Get
    End Property
    '''<summary> 
    ''' AMS net id of the connection
    '''</summary>
    Public ReadOnly Property adsAmsNetId() As String
        Get
            ' Without a configured net id, the local client's id is reported, matching the
            ' port-only Connect in reConnect.
            If adsNetId = "" Then
                Return getAdsClientNetId()
            Else
                Return adsNetId
            End If
        End Get
    End Property
    '''<summary> 
    ''' AMS net id from the settings or of the local client
    '''</summary>
    Public ReadOnly Property defaultAdsAmsNetId() As String
        Get
            ' A net id from the settings wins; otherwise the local client's id is used.
            If settingADSAmsNetId <> "" Then
                Return settingADSAmsNetId
            Else
                Return getAdsClientNetId()
            End If
        End Get
    End Property

    ''' <summary>
    ''' e.UserData carries the clsAdsConnData whose variable changed; its value is stored before the
    ''' entry is queued.
    ''' </summary>
    Private Sub ads_AdsNotificationEx(ByVal sender As Object, ByVal e As TwinCAT.Ads.AdsNotificationExEventArgs) Handles ads.AdsNotificationEx
        Dim deleteKey As String = ""

        Try
            Dim data As clsAdsConnData
            data = e.UserData
            deleteKey = data.key
            data.data = e.Value
            ' A key that is already queued is removed and added again, because Collection.Add
            ' throws on a duplicate key. The queue thus holds one entry per variable, with its
            ' newest value, moved to the end. When delAktive is set, the re-queued entry is also
            ' kept in aktUpdate.
            If colUpdate.Contains(deleteKey) Then
                colUpdate.Remove(deleteKey)
                If delAktive Then
                    aktUpdate = data
                End If
                If flagADSDebug > 0 Then
                    Try
                    Catch

                    End Try
                End If
            End If
            colUpdate.Add(data, deleteKey)
            ' Started on every notification, so a queued entry never waits for the timer to be
            ' enabled elsewhere.
            tmrUpdate.Start()

            If flagADSDebug > 1 Then
                Try
                Catch

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ads_AdsStateChanged(ByVal sender As System.Object, ByVal e As TwinCAT.Ads.AdsStateChangedEventArgs) Handles ads.AdsStateChanged
        Try
            ' A state other than Run flags an error, but Run does not clear it; clearing is left
            ' to reConnect.
            If e.State.AdsState <> TwinCAT.Ads.AdsState.Run Then
                adsErr = True
            End If
            adsState = e.State.AdsState
        Catch ex As Exception
            adsErr = True
        End Try

        Try
            PLCState = e.State.AdsState
            ' Listeners receive the last router state in TCState together with the new PLC state.
            RaiseEvent TwinCATAdsState(TCState, PLCState)
            'andere Seiten informieren
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ads_AdsSymbolVersionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ads.AdsSymbolVersionChanged
        Try
            ' A new symbol version is available
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ads_AmsRouterNotification(ByVal sender As System.Object, ByVal e As TwinCAT.Ads.AmsRouterNotificationEventArgs) Handles ads.AmsRouterNotification
        Try
            ' Any router state other than Start flags an error and marks both system and PLC as
            ' stopped before listeners are informed.
            If e.State <> AmsRouterState.Start Then
                adsErr = True
            End If
        Catch ex As Exception
            adsErr = True
        End Try

        Try

            If e.State = AmsRouterState.Start Then
                TCState = enumADSState.Run
            Else
                TCState = enumADSState.Stop
                PLCState = enumADSState.Stop
            End If
            RaiseEvent TwinCATAdsState(TCState, PLCState)
            'andere Seiten informieren
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when pollingTask should call reConnect. That happens when the router runs but
    ''' the client is not connected, or when the PLC is in Run while adsErr is still set. If the
    ''' router or PLC is not running, the method only flags adsErr and returns False, so the client
    ''' is not rebuilt until the system is up.
    ''' </summary>
    Private Function testAdsState() As Boolean
        Dim erg As Boolean
        Dim reconnect As Boolean
        Dim debugText As String

        reconnect = False
        debugText = ""
        erg = False

        Try
            Dim MyState As AmsRouterState
            Dim myErr As AdsErrorCode

            Try
                MyState = ads.RouterState
            Catch ex As Exception
                TCState = enumADSState.Stop
                PLCState = enumADSState.Stop
            End Try

            If MyState = TwinCAT.Ads.AmsRouterState.Start Then
                TCState = enumADSState.Run
                If Not (ads.IsConnected) Then
                    adsErr = True
                    reconnect = True
                    debugText = "ADS in run and not connected"
                Else
                    Try
                        Dim aState As TwinCAT.Ads.StateInfo

                        myErr = ads.TryReadState(aState)
                        If myErr = AdsErrorCode.NoError Then
                            Try
                                PLCState = aState.AdsState
                            Catch ex As Exception

                            End Try

                            If (aState.AdsState <> TwinCAT.Ads.AdsState.Run) Then
                                adsErr = True
                                debugText = "PLC not in Run (ADS-State:" + aState.AdsState.ToString + ")"
                            Else
                                PLCState = enumADSState.Run
                                ' Example: after a PLC stop adsErr is True. Once the router is
                                ' Start, the client is connected and TryReadState returns Run,
                                ' reconnect becomes True, and reConnect then clears adsErr.
                                If adsErr Then
                                    reconnect = True
                                End If
                                debugText = "PLC in Run (" + aState.AdsState.ToString + ")"
                            End If
                        Else
                            PLCState = enumADSState.ERROR
                            adsErr = True
                            debugText = "PLC not in Run (TryRead:" + myErr.ToString + ")"
                        End If
                    Catch ex As Exception
                        adsErr = True
                        debugText = "Error TryRead: " + ex.Message
                    End Try
                End If
            Else
                adsErr = True
                debugText = "Router not in Run (" + MyState.ToString + ")"
            End If
        Catch ex As Exception
            adsErr = True
            debugText = "Error read Router State: " + ex.Message
        End Try
        Try
            ' adsRunningState is rebuilt on every call as readable status text. It shows NOK with
            ' the connect error or address and the reason, or OK with system and PLC state.
            If adsErr Then
                If adsConnectErr = "" Then
                    adsRunningState = "NOK => " + caller + " " + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr) + "  " + debugText
                Else
                    adsRunningState = adsConnectErr + "  " + debugText

                End If
            Else
                adsRunningState = "OK => " + caller + " " + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr) + " System: " + TCState.ToString + "  PLC: " + PLCState.ToString _
                         + "  " + adsConnectErr + "  " + debugText
            End If
        Catch

        End Try

        Return reconnect
    End Function
    ''' <summary>
    ''' Never returns, so calling it occupies the calling thread for good. A client is created here
    ''' only if none exists yet; reConnect replaces it later as needed.
    ''' </summary>
    Private Sub pollingTask()
        Try
            If ads Is Nothing Then
                ads = New TwinCAT.Ads.TcAdsClient
            End If
        Catch ex As Exception
            adsConnectErr = "NOK => " + caller + " Error create TwinCAT.Ads.TcAdsClient: " + ex.Message + Me.adsAmsNetId + ":" + CStr(Me.adsPortNr)
            MsgBox(adsConnectErr, MsgBoxStyle.SystemModal)
        End Try
        Do While True
            Try
                If testAdsState() Then
                    reConnect()
                End If
                ' An error adds 1 s to the 300 ms at the end of the loop, so failed checks repeat
                ' about every 1.3 s plus the time testAdsState takes.
                If adsErr Then
                    System.Threading.Thread.Sleep(1000)
                End If
            Catch ex As Exception
                adsErr = True
            End Try
            Try
                If Not adsErr Then
                    Dim caption As String = ""
                    Dim data As clsAdsConnData
                    Dim val As Object = Nothing
                    Dim myErr As Long = 0

                    ' Every variable is read in turn, whether or not notifications arrive. With 10
                    ' entries, one pass takes at least 10 × 20 ms + 300 ms = 500 ms plus the read
                    ' times.
                    For Each data In colConnect
                        Try
                            ''alle anschauen
                            myErr = ReadFromPLC(data.varName, val, True)
                            If myErr = 0 Then
                                data.data = val
                                If Not rootForm Is Nothing Then
                                    ' Invoke blocks until rootForm's thread has run
                                    ' myCallbackInvoke for this entry, so a busy UI slows the
                                    ' polling.
                                    rootForm.Invoke(myCallbackInvoke, data)
                                End If
                                ''end update
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            System.Threading.Thread.Sleep(20)   ''wait  between 2 telegrams
                        Catch
                        End Try

                    Next
                End If
                ''end out loop
            Catch ex As Exception

            End Try
            Try
                System.Threading.Thread.Sleep(300)
            Catch
            End Try

        Loop

    End Sub

End Class
