' Manages one TwinCAT ADS client and the PLC variables attached to it. reNew picks the target net
' id and port and tears down the old client and variable entries. It then starts the update and
' poll timers and, for cyclic connection, a background polling thread, and finally sets adsErr.
' reConnect rebuilds and connects the client and reads the PLC state; only when the PLC is in Run
' does it clear adsErr and reattach every entry of colConnect through connectVar. Notification
' callbacks store new values and queue the entry in colUpdate under its key, while state and
' router callbacks set adsErr whenever TwinCAT or the PLC leaves running. refreshConnect,
' refreshErrConnect and readErrConnect all return at once while adsErr is set.
Imports TwinCAT.Ads

Partial Public Class AdsConnection

    ''' <summary>
    ''' Last ADS state reported by the AdsStateChanged handler.
    ''' </summary>
    Private adsState As AdsState


    ''' <summary>
    ''' An empty netId falls back to settingADSAmsNetId, and any non-empty result forces cyclic
    ''' connection on, so connectZyklus only counts when both ids are empty. A portNr of 0 selects
    ''' plcRuntime. Example: reNew("", 0) with an empty setting leaves adsNetId empty,
    ''' _cyclicConnect False and adsPort equal to plcRuntime.
    ''' </summary>
    Public Sub reNew(ByVal Optional netId As String = "", ByVal Optional portNr As Short = 0, ByVal Optional resName As String = "", ByVal Optional connectZyklus As Boolean = False)
        Dim rConnect As clsAdsConnData

        Try
            ' The caller prefix is put in front of the debug and error messages built later in
            ' reConnect and the refresh methods.
            If resName <> "" Then caller = " " & adsId & "  " & resName & " "
        Catch ex As Exception
        End Try
        Try
            Try
                _cyclicConnect = connectZyklus
                adsNetId = netId
                If adsNetId = "" Then adsNetId = settingADSAmsNetId
                If adsNetId <> "" Then
                    _cyclicConnect = True
                End If
            Catch ex As Exception
            End Try
            Try
                If portNr = 0 Then
                    adsPort = plcRuntime
                Else
                    adsPort = portNr
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
        Try
            ' Pending updates are dropped first, so nothing queued for an entry refers to a
            ' connection that is about to be terminated.
            colUpdate.Clear()
            For Each rConnect In colConnect
                If Not AdsClient Is Nothing Then
                    Try
                        rConnect.terminate(AdsClient)
                    Catch ex As Exception

                    End Try

                End If
                ' This only clears the loop variable; the entries stay in colConnect until the
                ' Clear below.
                rConnect = Nothing
            Next
        Catch ex As Exception
        End Try
        Try
            ' After this no variables are registered, so every variable must be connected again
            ' after reNew.
            colConnect.Clear()
            If Not AdsClient Is Nothing Then
                If Not AdsClient.Disposed Then
                    AdsClient.Dispose()

                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' In debug or office mode the method stops here: no timers and no polling thread are
            ' started, and adsErr keeps its old value.
            If flagDebug Or office Then Exit Sub
        Catch ex As Exception
        End Try
        Try
            ' Existing timers are reused; the update timer ticks every 10 ms and the poll timer
            ' every 3 s.
            If tmrUpdate Is Nothing Then tmrUpdate = New Windows.Forms.Timer
            tmrUpdate.Interval = 10
            tmrUpdate.Enabled = True
            If PollTimer Is Nothing Then PollTimer = New Windows.Forms.Timer
            PollTimer.Interval = 3000
            PollTimer.Enabled = True
        Catch ex As Exception
        End Try

        ' Verbindungen zu PLC
        Try
            If _cyclicConnect Then
                'Task für Datenabgleich Plc <>Server Zyklisch
                If _pollingThread Is Nothing Then
                    ' The thread object is created once and kept; Start is skipped while it is
                    ' still running.
                    _pollingThread = New Threading.Thread(AddressOf pollingTask)
                End If
                ' With wasConnected set, the next reConnect on the cyclic path replaces the client
                ' with a new TcAdsClient.
                wasConnected = True
                ' As a background thread it does not keep the process alive at exit.
                _pollingThread.IsBackground = True
                If Not _pollingThread.IsAlive Then
                    _pollingThread.Start()
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' Marks the connection as not ready, so the refresh and read methods do nothing until
            ' reConnect sees the PLC in Run.
            adsErr = True
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property Status(Optional onlyError As Boolean = True) As String
        Get
            Try
                ' Any exception from cStatus yields an empty string instead.
                Return cStatus.Status(onlyError)
            Catch ex As Exception
            End Try
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached globalAdsClientNetId if it is set. Otherwise it reads ClientNetID from
    ''' the current client and caches the first non-empty value; with no client and no cache it
    ''' returns "".
    ''' </summary>
    Public Function getAdsClientNetId() As String
        getAdsClientNetId = globalAdsClientNetId

        Try
            If getAdsClientNetId <> "" Then Exit Function

            If AdsClient Is Nothing Then Exit Function
            'Ermittle den Lokalen AMS Net Id
            Dim temp As String = ""
            temp = AdsClient.ClientNetID
            If temp <> "" And globalAdsClientNetId = "" Then
                globalAdsClientNetId = temp
                getAdsClientNetId = temp
            End If
        Catch
        End Try
    End Function


    Public Sub close()

        ' Both stop flags are raised before any resource is released.
        stopTmr = True
        stopUpdateTmr = True
        Dim rConnect As clsAdsConnData
        ' Verbindungen zu PLC abbauen
        'Threads für Polling stoppen
        Try
            If Not _pollingThread Is Nothing Then
                _pollingThread.Abort()
                ' The reference is dropped so that a later reNew creates a fresh thread instead of
                ' reusing the aborted one.
                _pollingThread = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If adsId <> "" Then
                cStatus.close(adsId)
                ' Clearing adsId makes a second close skip cStatus.close.
                adsId = ""
            End If
        Catch ex As Exception
        End Try
        'Timer für Zyklus anhalten
        Try
            If Not PollTimer Is Nothing Then
                PollTimer.Enabled = False
                PollTimer.Stop()
                ' Setting the timers to Nothing makes reNew create new ones.
                PollTimer = Nothing
            End If
        Catch
        End Try
        Try
            If Not tmrUpdate Is Nothing Then
                tmrUpdate.Enabled = False
                tmrUpdate.Stop()
                tmrUpdate = Nothing
            End If
        Catch
        End Try

        'Alle Verbindungen als Terminate => Speichern der "laufenden Werte" => nicht mehr "Update-senden"
        Try
            colUpdate.Clear()
            For Each rConnect In colConnect
                If Not AdsClient Is Nothing Then
                    Try
                        rConnect.terminate(AdsClient)
                    Catch ex As Exception

                    End Try

                End If
                rConnect = Nothing
            Next
        Catch ex As Exception
        End Try
        Try
            If Not cXMLDataSvr Is Nothing Then
                cXMLDataSvr.close()
                ' Unlike reNew, close also shuts down the XML data server.
                cXMLDataSvr = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            colConnect.Clear()
            If Not AdsClient Is Nothing Then
                If Not AdsClient.Disposed Then
                    AdsClient.Dispose()

                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Terminates every entry whose resourceName matches resName, or all entries when resName is
    ''' "", and removes them from colConnect and colUpdate. The client and the timers stay alive.
    ''' Keys are gathered in buf and removed after the loop, because removing items from a
    ''' Collection while For Each enumerates it breaks the enumeration.
    ''' </summary>
    Public Overridable Sub close(ByVal resName As String)
        Dim rConnect As clsAdsConnData
        Dim buf As New Collection
        If office Then Exit Sub
        Try


            For Each rConnect In colConnect
                If rConnect.resourceName = resName Or resName = "" Then
                    Try
                        If Not AdsClient Is Nothing Then rConnect.terminate(AdsClient)
                    Catch ex2 As Exception
                    End Try
                    ' The key is the one both colConnect and colUpdate store the entry under, so
                    ' it removes the entry from each.
                    buf.Add(rConnect.key)
                End If
            Next
            For Each t As String In buf
                Try
                    colConnect.Remove(t)
                Catch
                End Try
                Try
                    If colUpdate.Contains(t) Then colUpdate.Remove(t)
                Catch
                End Try
            Next
            rConnect = Nothing
        Catch
        End Try
        Try
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Works in two passes, terminating every matching entry before any is reconnected. Each entry
    ''' has its own Try, so one failing entry does not stop the rest. An empty resName selects all
    ''' entries.
    ''' </summary>
    Public Sub refreshConnect(ByVal resName As String)
        If office Then Exit Sub

        If adsErr Then
            Exit Sub
        End If
        Dim rConnect As clsAdsConnData
        Try
            If flagADSDebug > 0 Then msgboxComm(caller & " ads start refreshConnect " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, True)
        Catch
        End Try
        Try
            For Each rConnect In colConnect
                Try
                    If resName <> "" Then
                        If rConnect.resourceName = resName Then
                            rConnect.terminate(AdsClient)
                        End If
                    Else
                        rConnect.terminate(AdsClient)
                    End If
                Catch
                End Try
            Next

            For Each rConnect In colConnect
                Try
                    If resName <> "" Then
                        If rConnect.resourceName = resName Then
                            connectVar(rConnect)
                        End If
                    Else
                        connectVar(rConnect)
                    End If
                Catch
                End Try
            Next

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Re-registers all entries, passing the extra flags to terminate and connectVar. There is no
    ''' per-entry Try here, so the first exception ends the pass and leaves the remaining entries
    ''' untouched.
    ''' </summary>
    Friend Sub refreshErrConnect()
        If office Then Exit Sub

        If adsErr Then
            Exit Sub
        End If
        Dim rConnect As clsAdsConnData
        Try
            If flagADSDebug > 0 Then msgboxComm(caller & " ads start refreshConnect " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, True)
        Catch
        End Try
        Try
            For Each rConnect In colConnect
                rConnect.terminate(AdsClient, True)
            Next
            For Each rConnect In colConnect
                connectVar(rConnect, False, True)
            Next

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reads one entry per call, in round robin. The Static counter survives between calls and
    ''' Collection indexes start at 1. Example: with 3 entries the counter runs 1, 2, 3; at 4 it is
    ''' reset to 1.
    ''' </summary>
    Friend Sub readErrConnect()
        Static _pollCount As Integer = 1
        Dim rConnect As clsAdsConnData
        If office Then Exit Sub
        If adsErr Then
            Exit Sub
        End If
        Try
            If colConnect.Count = 0 Then Exit Sub
            ' The read is skipped while any update is still queued, so polling never competes with
            ' pending notifications.
            If colUpdate.Count <> 0 Then Exit Sub
        Catch
        End Try

        Try
            If _pollCount > colConnect.Count Then _pollCount = 1
            rConnect = Nothing
            rConnect = colConnect.Item(_pollCount)
            If Not rConnect Is Nothing Then
                Dim data As Object = Nothing
                ' A return value of 0 is treated as success; only then is the value stored and the
                ' entry queued.
                Dim err = ReadFromPLC(rConnect.varName, data, True)
                If err = 0 Then
                    rConnect.data = data
                    ' The entry is queued only when nothing is pending and no aktUpdate is in
                    ' progress.
                    If colUpdate.Count = 0 Then
                        If aktUpdate Is Nothing Then
                            colUpdate.Add(rConnect, rConnect.key)
                        End If
                    End If
                End If
            End If
        Catch
        End Try
        ' The counter moves on even when the read failed, so one failing variable cannot stall the
        ' cycle.
        _pollCount = _pollCount + 1
    End Sub

    ''' <summary>
    ''' Terminates all entries, disposes the old client and connects a new or the existing client.
    ''' It then reads the PLC state, and only on Run clears the error flags and reconnects every
    ''' variable.
    ''' </summary>
    Private Sub reConnect()
        If office Then Exit Sub
        Dim rConnect As clsAdsConnData

        Try
            ' The first attempt always reports; later attempts report only when ADS debugging is
            ' on.
            If Not first Then
                If flagADSDebug > 0 Then
                    msgboxComm(caller & " ads start reConnect " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, True)
                End If
            Else
                msgboxComm(caller & " ads start reConnect " & adsAmsNetId & ":" & adsPortNr & "  " & adsRunningState & "  Error:" & adsErr.ToString, False)
            End If
        Catch
        End Try

        Try
            ' Connected neu verbinden
            For Each rConnect In colConnect
                Try
                    rConnect.terminate(AdsClient)
                Catch
                End Try
            Next
            ' Alte Verbindung zu PLC abbauen
            Try
                ' The old client is disposed before a replacement is created, so the notification
                ' registrations of the old one end.
                If Not AdsClient.Disposed Then AdsClient.Dispose()
            Catch

            End Try
            Try
                If Not rootForm Is Nothing Then
                    ' The client is rebuilt here after a connection reached Run; otherwise the
                    ' disposed client is replaced just before Connect.
                    If rootForm.InvokeRequired Or _cyclicConnect Then
                        ' reorganisieren letzte Verbindung zu PLC
                        Try
                            If wasConnected Then
                                Try
                                    AdsClient = Nothing
                                Catch
                                End Try
                                AdsClient = New TcAdsClient

                                ' Cleared here. It is set again once Run is reached.
                                wasConnected = False
                            End If
                        Catch ex As Exception
                            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
                        End Try
                    End If
                End If
                If AdsClient.Disposed Then AdsClient = New TcAdsClient
                ' With no explicit net id, the client connects to the port on the local router.
                If adsNetId <> "" Then
                    AdsClient.Connect(adsNetId, adsPort)
                Else
                    AdsClient.Connect(adsPort)
                End If
                Try
                    getAdsClientNetId()
                Catch ex As Exception

                End Try
                Try
                    ' Only Run clears adsErr. A readable state other than Run updates PLCState but
                    ' leaves adsErr as it was, and a failed TryReadState sets ERROR.
                    If AdsClient.IsConnected Then
                        Dim state As StateInfo
                        Dim ret = AdsClient.TryReadState(state)
                        If ret = 0 Then
                            Try
                                PLCState = state.AdsState
                            Catch
                            End Try

                            If state.AdsState = AdsState.Run Then
                                adsErr = False
                                adsConnectErr = ""
                                flagReconnect = True
                                first = False
                                ' wasConnected makes the next reConnect rebuild the client instead
                                ' of reusing this one.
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


                'Reconnect bei adsErr
            Catch ex As Exception
                Try
                    adsErr = True
                    adsConnectErr = "NOK => " & caller & "Error reConnect: " & ex.Message & "  " & adsAmsNetId & ":" & adsPortNr
                    ' adsInitErr keeps the first connect error only; later errors change
                    ' adsConnectErr alone.
                    If adsInitErr = "" Then adsInitErr = adsConnectErr
                    msgboxComm("ads.Connect Init Error:" & adsConnectErr)
                Catch
                End Try
            End Try
            ' Variables are attached only after the PLC has been confirmed in Run.
            If adsErr Then Exit Sub
            For Each rConnect In colConnect
                Try
                    connectVar(rConnect)
                Catch ex2 As Exception
                End Try
            Next

        Catch
        End Try

    End Sub


    ''' <summary>
    ''' In office mode the getter sets the state text and adsErr and returns False; otherwise the
    ''' result is the inverse of adsErr. The setter ignores its value.
    ''' </summary>
    Friend Property isRunning() As Boolean
        Get
            ' Lesen des Status der Steuerung
            Dim act As String = ""
            If office Then
                adsRunningState = "Office Version"
                adsErr = True
                isRunning = False
                Exit Property
            Else
                Return Not adsErr
            End If
        End Get
        Set(ByVal Value As Boolean)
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
            ' An explicit target net id takes precedence over the local client net id.
            If adsNetId = "" Then
                Return getAdsClientNetId()
            Else
                Return adsNetId
            End If
        End Get
    End Property
    Public ReadOnly Property defaultAdsAmsNetId() As String
        Get
            ' The configured setting takes precedence, with the local client net id as the
            ' fallback.
            If settingADSAmsNetId <> "" Then
                Return settingADSAmsNetId
            Else
                Return getAdsClientNetId()
            End If
        End Get
    End Property


    ''' <summary>
    ''' The handler overwrites the entry's data with the notified value. It removes any queued
    ''' update with the same key and adds the entry again, so colUpdate holds at most one update per
    ''' key, the newest last. Example: two notifications for key A before a tick leave a count of 1.
    ''' When delAktive is set, the replaced entry is kept in aktUpdate.
    ''' </summary>
    Private Sub ads_AdsNotificationEx(ByVal sender As Object, ByVal e As AdsNotificationExEventArgs) Handles AdsClient.AdsNotificationEx
        'Update ist Asynchron und erfolgt aus einem eigenen Thread, Abgleich mit Datenhaltung muss über Collection erfolgen
        Dim rConnect As clsAdsConnData
        Dim key As String = ""
        Try
            rConnect = e.UserData
            key = rConnect.key
            rConnect.data = e.Value
            If colUpdate.Contains(key) Then
                colUpdate.Remove(key)
                If delAktive Then aktUpdate = rConnect
                If flagADSDebug > 0 Then
                    Try
                    Catch
                    End Try

                End If

            End If
            colUpdate.Add(rConnect, key)

            ' Starting the update timer makes the queued entries get processed on its next tick.
            tmrUpdate.Start()
            If flagADSDebug > 1 Then
                Try
                Catch
                End Try

            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub ads_AdsStateChanged(ByVal sender As Object, ByVal e As AdsStateChangedEventArgs) Handles AdsClient.AdsStateChanged
        'PLC-Status
        'generiert eine Meldung und setzt adsErr bei Operation ungleich Ads-Run 
        Try
            ' Any state other than Run sets adsErr, which then blocks the refresh and read
            ' methods.
            If e.State.AdsState <> AdsState.Run Then
                adsErr = True
            End If
            adsState = e.State.AdsState

        Catch ex As Exception
            adsErr = True
        End Try
        Try
            PLCState = e.State.AdsState
            ' Subscribers get the router state together with the new PLC state.
            RaiseEvent TwinCATAdsState(TCState, PLCState)
        Catch
        End Try

    End Sub

    Private Sub ads_AdsSymbolVersionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdsClient.AdsSymbolVersionChanged
        Try
        Catch
        End Try

    End Sub

    Private Sub ads_AmsRouterNotification(ByVal sender As Object, ByVal e As AmsRouterNotificationEventArgs) Handles AdsClient.AmsRouterNotification
        'TWINCAT-Status
        Try
            ' The router being anywhere but Start sets adsErr and reports both TwinCAT and the PLC
            ' as stopped.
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
        Catch
        End Try

    End Sub

End Class
