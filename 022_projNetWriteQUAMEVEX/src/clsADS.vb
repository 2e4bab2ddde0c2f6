' Wraps one TwinCAT ADS client connection to a PLC target and reports its router and PLC state.
' The constructor resolves the AMS net id and port, then takes one of three paths: office mode
' reports DEBUG, polling mode starts a background thread and two WinForms timers, and otherwise it
' creates and connects the client itself, reads the PLC state and raises TwinCATAdsState. reNew
' tears down the current client and its registered connection entries, then restarts the timers
' and polling with new parameters; close stops the thread and timers, releases the status
' registration and disposes the client. The shared cStatus and globalAdsClientNetId are common to
' all instances. Almost every step has its own Try block with an empty handler, so a failing step
' lets the following steps run.
Option Explicit On
Imports TwinCAT.Ads
Imports System.Net.Mail
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports System.ComponentModel

Partial Public Class clsADS

    ''' <summary>
    ''' Only released here, in close, which calls its close method before the ADS client is
    ''' disposed.
    ''' </summary>
    Private cXMLDataSvr As clsXMLDataSvr

    ''' <summary>
    ''' Assigned from cStatus(Me) in the constructor and emptied in close, so a second close skips
    ''' cStatus.close.
    ''' </summary>
    Private adsId As String = ""
    Private adsLog As Boolean = False

    ' beim ADS-State event
    Private TCState As enumADSState
    ''' <summary>
    ''' TCState follows the ADS router state and PLCState the PLC's own AdsState; the two are always
    ''' passed together to TwinCATAdsState.
    ''' </summary>
    Private PLCState As enumADSState

    ' neuer ADS-State
    Public Event TwinCATAdsState As TwinCATAdsStateEventHandler

    ' update polling 
    Public adsRunningState As String = ""

    ' name of Target resourceADS
    Friend resourceName As String = ""

    ' ADS server messages
    Private adsConnectErr As String = ""

    ' ADS server object
    Private WithEvents ads As TwinCAT.Ads.TcAdsClient

    ' ADS polling Timer
    Private WithEvents tmr As System.Windows.Forms.Timer
    ''' <summary>
    ''' tmr runs at 3000 ms and tmrUpdate at 10 ms; reNew reuses existing instances, while the
    ''' constructor always creates new ones.
    ''' </summary>
    Private WithEvents tmrUpdate As System.Windows.Forms.Timer

    ' flag for server error
    Private adsErr As Boolean = True

    ' Ads State is wrong
    Private adsState As TwinCAT.Ads.AdsState 

    ' Daten Update Datenhandler
    Private colUpdate As Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' Shared by every instance, so the ids it hands out and the Status text cover all clsADS
    ''' objects together.
    ''' </summary>
    Friend Shared cStatus As New clsStatus
    ''' <summary>
    ''' Once this is non-empty, getAdsClientNetId returns it to every instance without querying
    ''' their clients.
    ''' </summary>
    Friend Shared globalAdsClientNetId As String = ""

    ' Daten Update Datenhandler
    Private colConnect As Microsoft.VisualBasic.Collection

    Private errCount As Integer

    ' Port Nummer 
    Private adsPort As Integer

    ' TwinCat Server Name
    Private adsNetId As String = ""

    ' Polling Stop
    Private stopTmr As Boolean

    ''' <summary>
    ''' Set only when the constructor finds the PLC in Run.
    ''' </summary>
    Private flagReconnect As Boolean = False
    Private stopUpdateTmr As Boolean

    ' Callback
    Private myCallbackInvoke As CallbackInvoke

    ' Name des Aufrufers für Adressierung der Daten
    Private caller As String = ""

    ' Thread  für Polling
    Private th As Thread

    ''' <summary>
    ''' Forced to True whenever a net id is known, whether it was passed in or came from
    ''' settingADSAmsNetId.
    ''' </summary>
    Private conZyklus As Boolean

    Private delAktive As Boolean = False

    Private aktUpdate As clsAdsConnData = Nothing


    Private first As Boolean = True
    ''' <summary>
    ''' Set when the PLC reports Run in the constructor, and also when reNew starts polling.
    ''' </summary>
    Private wasConnected As Boolean = False

    Public Event update As updateEventHandler

    Public Event reConnectAds As reConnectAdsEventHandler
    ''' <summary>
    ''' Reinitialises an existing instance. Entries are terminated and the client is disposed before
    ''' the new parameters take effect, but the client is not recreated here.
    ''' </summary>
    Public Sub reNew(Optional ByVal netId As String = "", Optional ByVal portNr As Short = 0,
                     Optional ByVal resName As String = "", Optional ByVal connectZyklus As Boolean = False)

        Try
            ' With an empty resName the previous caller text is kept, including its old resource
            ' name.
            If resName <> "" Then caller = " " & adsId & "  " & resName & " "
        Catch ex As Exception
        End Try


        Try
            conZyklus = connectZyklus
            ' Example: netId "" with a non-empty settingADSAmsNetId still ends with polling
            ' switched on.
            adsNetId = netId
            ' Wenn kein Parameter vorhanden, suche globales Setting ADSAmsNetId
            If adsNetId = "" Then adsNetId = settingADSAmsNetId

            If adsNetId <> "" Then
                ' Polling Flag muß auf true bevor auf ads zugegriffen wird
                ' pollingtast liest sonst auf das ads netzt direkt zu
                conZyklus = True
            End If

        Catch ex As Exception
        End Try

        Try
            ' A port of 0 means "not given" and selects the default plcRuntime.
            If portNr = 0 Then
                adsPort = plcRuntime
            Else
                adsPort = portNr
            End If

        Catch ex As Exception
        End Try


        Try
            ' Each registered entry is terminated against the still-live client, so this loop must
            ' run before ads.Dispose below.
            colUpdate.Clear()

            For Each zw As clsAdsConnData In colConnect
                If Not ads Is Nothing Then
                    Try
                        zw.terminate(ads, False)
                    Catch
                    End Try
                End If
                ' Clearing the loop variable does not remove the entry; colConnect.Clear below
                ' empties the collection.
                zw = Nothing
            Next
        Catch
        End Try


        Try
            colConnect.Clear()
            If Not ads Is Nothing Then
                If Not ads.Disposed Then
                    ads.Dispose()
                End If
            End If
        Catch
        End Try

        Try
            ' In debug or office mode, reNew stops after the teardown and starts no timers and no
            ' thread.
            If flagDebug Or office Then Exit Sub
        Catch
        End Try


        Try
            If tmrUpdate Is Nothing Then tmrUpdate = New System.Windows.Forms.Timer
            tmrUpdate.Interval = 10
            tmrUpdate.Enabled = True
            If tmr Is Nothing Then tmr = New System.Windows.Forms.Timer
            tmr.Interval = 3000
            tmr.Enabled = True
        Catch
        End Try

        ' Polling starten
        Try
            ' An existing thread object is reused, and a thread that is still alive keeps running
            ' instead of being started again.
            If conZyklus Then
                ' Thread und Timer erzeugen
                If th Is Nothing Then th = New Thread(New ThreadStart(AddressOf pollingTask))
                wasConnected = True
                th.IsBackground = True
                ' Thread starten
                If Not th.IsAlive Then th.Start()
            End If
        Catch
        End Try

        Try
            ' The renewed connection counts as erroneous until something else clears the flag.
            adsErr = True
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Builds the connection. In polling mode it does not return until another thread has assigned
    ''' ads.
    ''' </summary>
    Public Sub New(Optional ByVal netId As String = "", Optional ByVal portNr As Short = 0,
                    Optional ByVal resName As String = "", Optional ByVal connectZyklus As Boolean = False)

        Dim ClientState As TwinCAT.Ads.AmsRouterState
        Dim zw(0) As Boolean

        resourceName = resName

        Try
            adsErr = True

            ' The shared status object's default indexer registers this instance and returns its
            ' id string.
            adsId = cStatus(Me)

        Catch ex As Exception

        End Try

        Try
            ' Binds the callback to doUpdate so it can be invoked later.
            myCallbackInvoke = AddressOf doUpdate
        Catch ex As Exception

        End Try

        Try
            caller = " " & adsId & "  " & resName & " "
        Catch ex As Exception

        End Try

        Try
            conZyklus = connectZyklus
            adsNetId = netId

            ' Wenn kein Parameter vorhanden, suche globales Setting ADSAmsNetId
            If adsNetId = "" Then adsNetId = settingADSAmsNetId

            If adsNetId <> "" Then
                ' Polling Flag muß auf true bevor auf ads zugegriffen wird
                ' pollingtast liest sonst auf das ads netzt direkt zu
                conZyklus = True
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

        Try
            ' Office mode exits before the collections are created, so colUpdate and colConnect
            ' stay Nothing; the Clear calls in reNew and close then throw inside their Try blocks.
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

        Try
            colUpdate = New Microsoft.VisualBasic.Collection
            colConnect = New Microsoft.VisualBasic.Collection
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
            If adsInitErr = "" Then adsInitErr = adsConnectErr
        End Try

        Try
            ' Debug mode only creates an unconnected client and leaves; no timers, thread or state
            ' event.
            If flagDebug Then
                Try
                    ads = New TwinCAT.Ads.TcAdsClient
                Catch ex As Exception
                    adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
                    MsgBox(adsConnectErr, MsgBoxStyle.SystemModal)
                End Try

                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ' Polling mode hands the connection work to pollingTask and never reaches the direct
            ' connect below.
            If conZyklus Then
                ' Thread und Timer erzeugen
                tmrUpdate = New System.Windows.Forms.Timer
                tmrUpdate.Interval = 10
                tmrUpdate.Enabled = True

                tmr = New System.Windows.Forms.Timer
                tmr.Interval = 3000
                tmr.Enabled = True

                th = New Thread(New ThreadStart(AddressOf pollingTask))
                th.IsBackground = True
                ' Thread starten
                th.Start()

                ' Auf Client warten 
                While ads Is Nothing
                End While
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ' Direct path. A non-empty adsNetId forces polling mode above, so here adsNetId is
            ' normally empty and Connect is called with the port only.
            ads = New TwinCAT.Ads.TcAdsClient
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error create TwinCAT.Ads.TcAdsClient: " & ex.Message & adsAmsNetId & ":" & adsPortNr
            MsgBox(adsConnectErr, MsgBoxStyle.SystemModal)
        End Try

        ' Versuch ob ads polling auf Target gestartet werden kann
        ' neue Verbindung zum Target
        ' Bei Fehler => kein Target gestartet oder kein Netzverkehr möglich


        Try
            ' PLCState starts at Stop, and only a successful state read below changes it.
            PLCState = enumADSState.Stop
            ClientState = ads.RouterState
            ' When the router is not in Start, no connection is attempted and TCState becomes
            ' Stop.
            If ClientState = TwinCAT.Ads.AmsRouterState.Start Then

                TCState = enumADSState.Run
                If Not ads.IsConnected Then
                    'Connect to the ADS VIRTUAL_PLC
                    Try
                        If adsNetId <> "" Then
                            'OK establish the connection to a remote host
                            ads.Connect(adsNetId, adsPort)
                        Else
                            ads.Connect(adsPort)
                        End If


                        ' Called for its side effect of recording the client net id in the shared
                        ' field; its return value is ignored.
                        Try
                            'Route to Beckhoff PLC forced. "RemoteConnect" still not working
                            Me.getAdsClientNetId()
                        Catch
                        End Try


                        Try
                            If ads.IsConnected Then
                                Dim routerState As TwinCAT.Ads.StateInfo
                                Dim ret As TwinCAT.Ads.AdsErrorCode

                                ' read routerstate from Beckhoff PLC 
                                ret = ads.TryReadState(routerState)
                                If ret = TwinCAT.Ads.AdsErrorCode.NoError Then

                                    Try
                                        PLCState = routerState.AdsState
                                    Catch ex As Exception
                                    End Try

                                    ' Only Run clears adsErr. A reachable PLC in any other state
                                    ' leaves adsErr True, with PLCState holding that state.
                                    If routerState.AdsState = TwinCAT.Ads.AdsState.Run Then
                                        adsErr = False
                                        adsConnectErr = ""
                                        flagReconnect = True
                                        first = False
                                        wasConnected = True
                                    End If


                                Else
                                    ' A failed state read is reported as ERROR, even though the
                                    ' connection itself succeeded.
                                    PLCState = enumADSState.ERROR
                                    adsErr = True
                                End If

                            Else
                                ' Keine Verbindung zu Beckhoff
                                PLCState = enumADSState.Stop
                            End If
                        Catch ex As Exception
                            adsErr = True
                        End Try

                    Catch ex As Exception
                        Try
                            adsErr = True
                            adsConnectErr = "NOK => " & caller & " Error Connect: " & ex.Message & "  " & adsAmsNetId & ":" & adsPortNr

                            ' adsInitErr keeps only the first init error reported by any instance.
                            If adsInitErr = "" Then adsInitErr = adsConnectErr

                            msgboxComm("ads.Connect Init Error:" & adsConnectErr, False)
                        Catch
                        End Try
                    End Try

                    Try
                        If flagADSDebug > 1 Then
                            Try
                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Else
                ' Routerstatus of TwinCAT-IO is invalid
                TCState = enumADSState.Stop
            End If
        Catch ex As Exception
            adsConnectErr = "NOK => " & caller & " Error new clsAds:" & ex.Message & adsAmsNetId & ":" & adsPortNr
            If adsInitErr = "" Then adsInitErr = adsConnectErr
            adsErr = True
        End Try

        Try
            ' Raised once, with whatever TCState and PLCState the steps above produced.
            RaiseEvent TwinCATAdsState(TCState, PLCState)
        Catch ex As Exception
        End Try


        ' Polling timer update neue Status in die Pipe
        ' erst nach dem raiseevent starten, sonst wird Objektvariable noch nicht gesetzt
        Try
            ' New timers are created here, after the state event, as the comment above requires.
            tmrUpdate = New System.Windows.Forms.Timer
            tmrUpdate.Interval = 10
            tmrUpdate.Enabled = True

            ' Polling timer prüft alles
            tmr = New System.Windows.Forms.Timer
            tmr.Interval = 3000
            tmr.Enabled = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Delegates to the shared cStatus and returns an empty string if that throws; onlyError
    ''' defaults to True.
    ''' </summary>
    Public ReadOnly Property Status(Optional ByVal onlyError As Boolean = True) As String
        Get
            Try
                Return cStatus.Status(onlyError)
            Catch
            End Try
            Return ""
        End Get
    End Property


    ' Naamlich am Targetname. Ermittle den verbundenen AdsClient
    Public Function getAdsClientNetId() As String

        ' The result is preset to the shared value, so each early exit below returns it.
        getAdsClientNetId = globalAdsClientNetId

        Try
            If getAdsClientNetId <> "" Then Exit Function
            If ads Is Nothing Then Exit Function
            Dim zw As String = ""
            zw = ads.ClientNetID
            ' Die globale Propertie globalAdsClientNetId wird gesetzt, wenn noch kein Target gestartet ist
            ' d.H. am Anfang wird für das 1. Target port 800 actuell verbunden 
            If zw <> "" And globalAdsClientNetId = "" Then
                globalAdsClientNetId = zw
                getAdsClientNetId = zw
            End If

        Catch
        End Try
    End Function

    ''' <summary>
    ''' Shutdown order: stop flags, polling thread, status registration, timers, entry teardown, XML
    ''' server, and finally client disposal.
    ''' </summary>
    Public Sub close()

        ' The stop flags are set first, before the thread and timers are stopped.
        stopTmr = True
        stopUpdateTmr = True

        ' Stoppe Polling-Thread
        Try
            If th IsNot Nothing Then
                th.Abort()
                th = Nothing
            End If
        Catch ex As Exception
        End Try

        ' Meldung für closeSession
        Try
            If adsId <> "" Then
                ' Releases this instance's registration in the shared status object.
                cStatus.close(adsId)
                adsId = ""
            End If
        Catch ex As Exception
        End Try

        ' Stoppe Timer
        Try
            If tmr IsNot Nothing Then
                tmr.Enabled = False
                tmr.Stop()
                tmr = Nothing
            End If
        Catch ex As Exception
        End Try

        Try
            If tmrUpdate IsNot Nothing Then
                tmrUpdate.Enabled = False
                tmrUpdate.Stop()
                tmrUpdate = Nothing
            End If
        Catch ex As Exception
        End Try

        ' Same entry teardown as in reNew, done while ads is still undisposed.
        Try
            colUpdate.Clear()

            For Each zw As clsAdsConnData In colConnect
                If Not ads Is Nothing Then
                    Try
                        zw.terminate(ads, False)
                    Catch
                    End Try
                End If
                zw = Nothing
            Next
        Catch
        End Try

        Try
            If cXMLDataSvr IsNot Nothing Then
                cXMLDataSvr.close()
                cXMLDataSvr = Nothing
            End If
        Catch
        End Try

        Try
            colConnect.Clear()
            ' ads is not set to Nothing, so a later reNew or close sees Disposed and skips the
            ' second Dispose.
            If Not ads Is Nothing Then
                If Not ads.Disposed Then
                    ads.Dispose()
                End If
            End If

        Catch
        End Try
    End Sub

End Class
