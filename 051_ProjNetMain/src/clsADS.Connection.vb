' Keeps an ADS client connected to a TwinCAT router and PLC and keeps the registered variables in
' colConnect (clsAdsConnData entries keyed by their key) in step with it. A polling loop checks
' router and PLC state, rebuilds the client through reConnect when asked, and reads every
' variable, handing each value to rootForm through Invoke. Change notifications from the client
' queue entries in colUpdate and start tmrUpdate, while readErrConnect queues at most one polled
' entry at a time. Shared flags gate the work: office and adsErr make several methods return at
' once, and first and wasConnected steer reConnect. close releases the thread, status
' registration, timers, handles and client, in that order.
Imports TwinCAT.Ads

Partial Public Class clsADS


    ''' <summary>
    ''' Each teardown step has its own Try, so a failure in one step still lets the later ones run.
    ''' The stop flags are raised before anything is released.
    ''' </summary>
    Public Sub close()
        Dim aktData As clsAdsConnData
        stopTmr = True
        stopUpdateTmr = True
        Try
            If Not th Is Nothing Then
                th.Abort()
                th = Nothing
            End If
        Catch ex As Exception
        End Try
        ' A non-empty adsId marks a registration with cStatus. Clearing it lets a second close
        ' call skip this step.
        Try
            If adsId <> "" Then
                cStatus.close(adsId)
                adsId = ""
            End If
        Catch ex As Exception
        End Try
        Try
            If Not tmr Is Nothing Then
                tmr.Enabled = False
                tmr.Stop()
                tmr = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            If Not tmrUpdate Is Nothing Then
                tmrUpdate.Enabled = False
                tmrUpdate.Stop()
                tmrUpdate = Nothing
            End If
        Catch ex As Exception

        End Try
        ' Pending updates are dropped before the handles are released, so nothing queued still
        ' points at an entry being terminated. Handles are released only while a client exists.
        Try
            colUpdate.Clear()
            For Each aktData In colConnect
                If Not ads Is Nothing Then
                    Try
                        aktData.terminate(ads, False)
                    Catch ex As Exception

                    End Try
                End If
                aktData = Nothing
            Next
        Catch ex As Exception
        End Try
        ' The Disposed check keeps a repeated close from disposing the client twice.
        Try
            colConnect.Clear()
            If Not ads Is Nothing Then
                If Not ads.Disposed Then
                    ads.Dispose()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Matching keys are collected first and removed in a second loop, because removing from
    ''' colConnect inside its own For Each would break the enumeration. An empty ResourceName
    ''' matches every entry. Example: with entries A (resource "R1") and B (resource "R2"),
    ''' close("R1") terminates A, removes it from colConnect and drops it from colUpdate if it was
    ''' queued, and leaves B untouched.
    ''' </summary>
    Public Overridable Sub close(ByVal ResourceName As String)
        Dim Key As String
        Dim aktData As clsAdsConnData
        Dim col As Collection
        col = New Collection
        If office Then
            Exit Sub
        End If
        Try
            For Each aktData In colConnect
                If aktData.resourceName = ResourceName Or ResourceName = "" Then
                    Try
                        If Not ads Is Nothing Then
                            aktData.terminate(ads, False)
                        End If
                    Catch ex As Exception

                    End Try
                    col.Add(aktData.key)
                End If
            Next
            For Each Key In col
                Try
                    ' Each removal has its own Try, so a key that is already gone does not stop
                    ' the removal of the rest.
                    colConnect.Remove(Key)
                Catch ex As Exception

                End Try
                Try
                    If colUpdate.Contains(Key) Then
                        colUpdate.Remove(Key)
                    End If
                Catch ex As Exception

                End Try
            Next
            aktData = Nothing
        Catch ex As Exception

        End Try
        Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' All matching handles are released in the first loop before any is re-created by connectVar
    ''' in the second. An empty resName refreshes every entry. Nothing is done in the office build
    ''' or while adsErr is set.
    ''' </summary>
    Public Sub refreshConnect(ByVal resName As String)
        Dim cData As clsAdsConnData
        If office Then
            Exit Sub
        End If
        If adsErr Then
            Exit Sub
        End If
        Try
            ' The start of the refresh is logged only when debug output is enabled.
            If flagADSDebug > 0 Then
                cLog.msgBoxComm(caller & " ads start refreshConnect " & Me.adsAmsNetId & ":" & Me.adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, True, True)
            End If
        Catch ex As Exception

        End Try
        Try
            For Each cData In colConnect
                Try
                    If resName <> "" Then
                        If cData.resourceName = resName Then
                            cData.terminate(ads, False)
                        End If
                    Else
                        cData.terminate(ads, False)
                    End If
                Catch ex As Exception

                End Try
            Next
            For Each cData In colConnect
                Try
                    If resName <> "" Then
                        If cData.resourceName = resName Then
                            Me.connectVar(cData, False, False)
                        End If
                    Else
                        Me.connectVar(cData, False, False)
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Works like refreshConnect for all entries, but passes True to terminate and as the third
    ''' argument of connectVar. There is no Try per entry, so the first entry that throws ends the
    ''' loop it is in for every later entry.
    ''' </summary>
    Friend Sub refreshErrConnect()
        Dim cData As clsAdsConnData
        If office Then
            Exit Sub
        End If
        If adsErr Then
            Exit Sub
        End If
        Try
            If flagADSDebug > 0 Then
                cLog.msgBoxComm(caller & " ads start refreshConnect " & Me.adsAmsNetId & ":" & Me.adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, True, True)
            End If
        Catch ex As Exception

        End Try
        Try
            For Each cData In colConnect
                cData.terminate(ads, True)
            Next
            For Each cData In colConnect
                Me.connectVar(cData, False, True)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads one variable per call, taking the entries in turn through the Static id, which keeps
    ''' its value between calls. Example: with three entries, successive calls read entries 1, 2, 3,
    ''' 1. A call returns early when nothing is registered or when colUpdate already holds a pending
    ''' entry.
    ''' </summary>
    Friend Sub readErrConnect()
        Static id As Integer = 1
        Dim cData As clsAdsConnData = Nothing
        If office Then
            Exit Sub
        End If
        If adsErr Then
            Exit Sub
        End If
        Try
            If colConnect.Count = 0 Then
                Exit Sub
            End If
            If colUpdate.Count > 0 Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' id is reset once it passes the count, which also covers entries removed since the
            ' last call. Collection indexes start at 1.
            If id > colConnect.Count Then
                id = 1
            End If
            cData = Nothing
            cData = colConnect(id)
            If Not cData Is Nothing Then
                Dim value As Object = Nothing
                Dim res As Long = ReadFromPLC(cData.varName, value, True)
                ' A successful read (res = 0) stores the value. The entry is queued only when
                ' colUpdate is empty and aktUpdate is Nothing, so this path never queues more than
                ' one entry.
                If res = 0 Then
                    cData.data = value
                    If colUpdate.Count = 0 Then
                        If aktUpdate Is Nothing Then
                            colUpdate.Add(cData, cData.key)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        ' id advances even after a failed read, so one failing variable cannot hold up the others.
        id = id + 1
    End Sub
    ''' <summary>
    ''' Releases every handle and disposes the client, then connects a usable client to adsNetId, or
    ''' to the local router when that is empty, and reads the PLC state. adsErr is cleared and
    ''' wasConnected set only when the PLC reports Run, and only then is every entry registered
    ''' again with connectVar. The start is always logged on the first attempt; after that it is
    ''' logged only in debug mode.
    ''' </summary>
    Private Sub reConnect()

        If office Then
            Exit Sub
        End If
        Try
            If Not first Then
                If flagADSDebug > 0 Then
                    cLog.msgBoxComm(caller & " ads start reConnect " & Me.adsAmsNetId & ":" & Me.adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, True, True)
                End If
            Else
                cLog.msgBoxComm(caller & " ads start reConnect " & Me.adsAmsNetId & ":" & Me.adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, False, True)
            End If
        Catch ex As Exception
        End Try
        Try
            For Each cData As clsAdsConnData In colConnect
                Try
                    cData.terminate(ads, False)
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
                If Not rootForm Is Nothing Then
                    If rootForm.InvokeRequired Or conZyklus Then
                        Try

                            ' The client is replaced here after an earlier connection succeeded;
                            ' otherwise the disposed client is replaced just before Connect.
                            If wasConnected Then
                                Try
                                    ads = Nothing
                                Catch ex As Exception

                                End Try
                                ads = New TwinCAT.Ads.TcAdsClient()
                                wasConnected = False
                            End If
                        Catch ex As Exception
                            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & Me.adsAmsNetId & ":" & Me.adsPortNr
                        End Try
                    End If
                End If
                ' The client disposed above cannot connect again (before a first success, or
                ' without rootForm, it was not replaced): a new one takes its place. With an empty
                ' net id, only the port is given and the client connects through the local router.
                If ads.Disposed Then ads = New TwinCAT.Ads.TcAdsClient()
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
                        Dim plcStateInfo As StateInfo
                        Dim res As AdsErrorCode
                        ' TryReadState returns an error code instead of throwing, and 0 means
                        ' success.
                        res = ads.TryReadState(plcStateInfo)
                        If res = 0 Then
                            Try
                                PLCState = plcStateInfo.AdsState
                            Catch ex As Exception

                            End Try
                            ' A PLC state other than Run leaves adsErr as it was. Since
                            ' pollingTask calls this method only while adsErr is set, the polling
                            ' loop keeps testing and retrying.
                            If plcStateInfo.AdsState = AdsState.Run Then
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
                ' Only the first failure text is kept in adsInitErr. The message box appears only
                ' when adsErr was still clear, so a loop retrying every second does not show the
                ' same message again and again.
                Try
                    adsConnectErr = "NOK => " & caller & "Error reConnect: " & ex.Message & "  " & adsAmsNetId & ":" & adsPortNr
                    If adsInitErr = "" Then
                        adsInitErr = adsConnectErr
                    End If
                    If Not adsErr Then
                        cLog.msgBoxComm("ads.Connect Init Error:" & adsConnectErr, False, True)
                    End If
                Catch ex3 As Exception
                End Try
                adsErr = True
            End Try

            ' No entry is registered again while the connection or the PLC state is in error.
            If adsErr Then
                Exit Sub
            End If
            For Each cData As clsAdsConnData In colConnect
                Try
                    Me.connectVar(cData, False, False)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The office build always reports not running and sets adsErr. Otherwise the result is simply
    ''' the inverse of adsErr.
    ''' </summary>
    Friend Property isRunning() As Boolean
        Get
            Dim fText As String = ""
            If office Then
                adsRunningState = "Office Version"
                adsErr = True
                Return False
            End If
            Return Not adsErr
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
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
    Public ReadOnly Property adsAmsNetId() As String

        Get
            ' An empty adsNetId means the local router is used, so the client's own net id is
            ' reported.
            If adsNetId = "" Then
                Return getAdsClientNetId()
            Else
                Return adsNetId
            End If
        End Get

    End Property
    Public ReadOnly Property defaultAdsAmsNetId() As String
        Get
            ' A configured net id takes priority; otherwise the client's own net id is the
            ' default.
            If settingADSAmsNetId <> "" Then
                Return settingADSAmsNetId
            Else
                Return getAdsClientNetId()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Stores the notified value on the clsAdsConnData carried in UserData and moves that entry to
    ''' the end of colUpdate. An existing key is removed first because Collection.Add throws on a
    ''' duplicate key. Example: if entry K is notified twice before the update timer runs, the
    ''' second call removes K and adds it again, so colUpdate holds K once with the newest value.
    ''' When delAktive is set, the entry taken out also becomes aktUpdate.
    ''' </summary>
    Private Sub ads_AdsNotificationEx(ByVal sender As Object, ByVal e As AdsNotificationExEventArgs) Handles ads.AdsNotificationEx
        Dim key As String = ""
        Dim data As clsAdsConnData
        Try
            data = CType(e.UserData, clsAdsConnData)
            key = data.key
            data.data = e.Value
            If colUpdate.Contains(key) Then
                colUpdate.Remove(key)
                If delAktive Then
                    aktUpdate = data
                End If
                If flagADSDebug > 0 Then
                    Try
                        If Not cErrorList Is Nothing Then
                            cErrorList.addHistory("ADS Debug", "ADS-Update Remove ID:" & data.key &
                                                "  Var:" & data.varName & " " & data.resourceName &
                                                "  Ref:" & data.refresh & "  Data:'" &
                                                data.data.ToString & "'  Hdl:" & data.hdlConnect, 1)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
            colUpdate.Add(data, key)
            tmrUpdate.Start()
            ' Every notification is logged only at debug level 2 or higher; the removal above is
            ' logged from level 1.
            If flagADSDebug > 1 Then
                Try
                    If Not cErrorList Is Nothing Then
                        cErrorList.addHistory("ADS Debug", "ADS-Update Notification ID:" & data.key & "  Var:" &
                            data.varName & " " & data.resourceName & "  Ref:" & data.refresh & "  Data:'" &
                            data.data.ToString & "'  Hdl:" & data.hdlConnect, 1)
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ads_AdsStateChanged(ByVal sender As Object, ByVal e As AdsStateChangedEventArgs) Handles ads.AdsStateChanged
        Try
            ' adsErr simply follows whether the new state is Run, and the event reports the router
            ' and PLC states together.
            If e.State.AdsState <> AdsState.Run Then adsErr = True Else adsErr = False
            adsState = e.State.AdsState
        Catch ex As Exception
            adsErr = True
        End Try
        Try
            PLCState = e.State.AdsState
            RaiseEvent TwinCATAdsState(TCState, PLCState)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ads_AdsSymbolVersionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ads.AdsSymbolVersionChanged
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any router state other than Start sets adsErr and marks both states as Stop. A return to
    ''' Start only marks the router as running and leaves adsErr set, so recovery goes through
    ''' testAdsState and reConnect.
    ''' </summary>
    Private Sub ads_AmsRouterNotification(ByVal sender As Object, ByVal e As AmsRouterNotificationEventArgs) Handles ads.AmsRouterNotification
        Try
            If e.State <> AmsRouterState.Start Then adsErr = True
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
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when reConnect is needed: the router is running but the client is not
    ''' connected, or the PLC is in Run while adsErr is still set from an earlier failure. Both
    ''' states are reset to Stop first and raised as each check passes. Example: router Start,
    ''' client connected, TryReadState gives 0 with Run, and adsErr is True, so the result is True
    ''' and adsErr stays set until reConnect clears it.
    ''' </summary>
    Private Function testAdsState() As Boolean
        Dim reconnected As Boolean = False
        Dim Info As String = ""
        testAdsState = False
        Try
            Try
                Dim adsrs As AmsRouterState = ads.RouterState
                TCState = enumADSState.Stop
                PLCState = enumADSState.Stop
                If adsrs = AmsRouterState.Start Then
                    TCState = enumADSState.Run
                    If Not ads.IsConnected Then
                        adsErr = True
                        reconnected = True
                        Info = "ADS in run and not connected"
                    Else
                        Try
                            Dim plcStateInfo As StateInfo
                            Dim res As AdsErrorCode
                            res = ads.TryReadState(plcStateInfo)
                            If res = 0 Then
                                Try
                                    PLCState = plcStateInfo.AdsState
                                Catch ex As Exception

                                End Try
                                ' A PLC that is not in Run sets adsErr but does not ask for a
                                ' reconnect. Once it is back in Run, the adsErr branch below asks
                                ' for one.
                                If plcStateInfo.AdsState <> AdsState.Run Then

                                    adsErr = True
                                    Info = "PLC not in Run (ADS-State:" & plcStateInfo.AdsState.ToString & ")"
                                Else
                                    PLCState = enumADSState.Run
                                    If adsErr Then
                                        reconnected = True
                                    End If
                                    Info = "PLC in Run (" & plcStateInfo.AdsState.ToString & ")"
                                End If
                            Else
                                PLCState = enumADSState.ERROR
                                adsErr = True
                                Info = "PLC not in Run (TryRead:" & res.ToString & ")"
                            End If
                        Catch ex As Exception
                            adsErr = True
                            Info = "Error TryRead: " & ex.Message
                        End Try
                    End If
                Else
                    adsErr = True
                    Info = "Router not in Run (" & adsrs.ToString & ")"
                End If
            Catch ex As Exception
                adsErr = True
                Info = "Error read Router State: " & ex.Message
            End Try
        Catch ex As Exception
            adsErr = True
            Info = "Error testAdsState:" & ex.Message
        End Try
        Try

            ' adsRunningState is rebuilt on every test. When a connect error text exists, it takes
            ' the place of the standard error prefix.
            If Not adsErr Then

                adsRunningState = "OK => " & caller & " " & adsAmsNetId & ":" & adsPortNr & " System: " &
                        TCState.ToString & "  PLC: " & PLCState.ToString & "  " &
                        adsConnectErr & "  " & Info
            Else
                If adsConnectErr = "" Then
                    adsRunningState = "NOK => " & caller & " " & adsAmsNetId & ":" & adsPortNr & "  " & Info
                Else
                    adsRunningState = adsConnectErr & "  " & Info
                End If
            End If
        Catch ex As Exception

        End Try
        testAdsState = reconnected
    End Function

    ''' <summary>
    ''' Runs an endless cycle: test the state, reconnect if asked, and wait 1 s while in error. When
    ''' there is no error, each variable is read and passed on, with 20 ms between variables and 300
    ''' ms between cycles. Example: ten variables take at least 10 × 20 + 300 = 500 ms per cycle,
    ''' plus the reads and the Invoke calls. The loop has no exit condition of its own.
    ''' </summary>
    Private Sub pollingTask()
        Dim data As clsAdsConnData
        Try
            ' The client is created only if none exists yet. Failure is reported in adsConnectErr
            ' and shown through msgboxEx.
            If ads Is Nothing Then
                ads = New TwinCAT.Ads.TcAdsClient()
            End If
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & Me.adsAmsNetId & ":" & Me.adsPortNr
            msgboxEx(adsConnectErr)
        End Try
        Do
            Try
                If testAdsState() Then
                    reConnect()
                End If
                If adsErr Then
                    Threading.Thread.Sleep(1000)
                End If
            Catch ex As Exception
                adsErr = True
            End Try
            Try
                If adsErr = False Then

                    Dim cError As String = ""
                    Dim value As Object = Nothing
                    Dim res As Long = 0
                    For Each data In colConnect
                        Try

                            res = ReadFromPLC(data.varName, value, True)
                            If res = 0 Then
                                data.data = value
                                ' Invoke takes its arguments as an object array, so the entry is
                                ' wrapped in a one-element array for myCallbackInvoke.
                                Dim par(0) As Object
                                par(0) = data
                                If Not rootForm Is Nothing Then
                                    rootForm.Invoke(myCallbackInvoke, par)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            Threading.Thread.Sleep(20)
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Catch ex As Exception

            End Try
            Try
                Threading.Thread.Sleep(300)
            Catch ex As Exception

            End Try
        Loop
    End Sub

End Class
