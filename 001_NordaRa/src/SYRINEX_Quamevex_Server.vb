''' <summary>
''' Turns rising PLC trigger notifications from two ADS structures into queued
''' CLS_QUAMEVEX_Server_Puffer jobs, tagged Stab or Teil. One background thread drains the queue in
''' arrival order, running DoWork on the head job and removing it only afterwards. _JobList and
''' _WorkerRunning are shared by the notification callback and the worker, and are touched only
''' inside SyncLock _JobList, so at most one worker is alive at a time.
''' </summary>
Public Class SYRINEX_Quamevex_Server
    Private WithEvents _Ads As CLS_Ads
    Private _JobList As New List(Of CLS_QUAMEVEX_Server_Puffer)
    ''' <summary>
    ''' A .NET Thread can be started only once, so this first object serves the constructor and
    ''' AddJob creates a fresh one for each later run.
    ''' </summary>
    Private _DataServerTask As New Threading.Thread(AddressOf DataServerTask)
    Private _WorkerRunning As Boolean

    Public Sub New()
        Try
            initApp()
            'Ads starten
            _Ads = New CLS_Ads(Settings.ADS_NetID, Settings.ADS_Port)
            _Ads.ADS_Connect()
            ' The user data is the prefix plus the structure name, and the handler strips the
            ' five-character prefix: "Stab:" & name gives back name as the job's variable path.
            _Ads.AddDeviceNotificationEx(Settings.QUAMEVEX_TestStruktur & Settings.QUAMEVEX_Anf_Trigger, TwinCAT.Ads.AdsTransMode.OnChange, 0, 0, "Stab:" & Settings.QUAMEVEX_TestStruktur, GetType(Boolean))
            _Ads.AddDeviceNotificationEx(Settings.QUAMEVEX_TestStruktur2 & Settings.QUAMEVEX_Anf_Trigger, TwinCAT.Ads.AdsTransMode.OnChange, 0, 0, "Teil:" & Settings.QUAMEVEX_TestStruktur2, GetType(Boolean))
            ' If the queue is empty the thread ends after a single pass. New requests start a
            ' fresh thread when no worker is running.
            SyncLock _JobList
                If Not _WorkerRunning Then
                    _WorkerRunning = True
                    _DataServerTask.Start()
                End If
            End SyncLock
            Notifyer.AddNotify(Texte("SYRINEX_Quamevex_Server"), Texte("SYRINEX_Quamevex_Server Version {0} gestartet!", GetVersionFromResource), False, False)
        Catch ex As Exception
            Notifyer.AddNotify(Texte("SYRINEX_Quamevex_Server"), ex.Message, True, True)
        End Try
    End Sub

    Private Sub _ADS_AdsNotificationEx(ByVal sender As Object, ByVal e As TwinCAT.Ads.AdsNotificationExEventArgs) Handles _Ads.AdsNotificationEx

        ' Only a True value queues work, so the False change caused when a job resets its trigger
        ' is ignored.
        If e.UserData.ToString.StartsWith("Stab:") AndAlso CBool(e.Value) Then
            AddJob(e.UserData.ToString.Substring(5), CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Stab)
        ElseIf e.UserData.ToString.StartsWith("Teil:") AndAlso CBool(e.Value) Then
            AddJob(e.UserData.ToString.Substring(5), CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Teil)
        End If

    End Sub

    ''' <summary>
    ''' Queues a request and starts a worker thread when none is running.
    ''' </summary>
    Private Sub AddJob(ByVal struktur As String, ByVal type As CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type)
        SyncLock _JobList
            _JobList.Add(New CLS_QUAMEVEX_Server_Puffer(_Ads, struktur, type))
            If Not _WorkerRunning Then
                _WorkerRunning = True
                _DataServerTask = New Threading.Thread(AddressOf DataServerTask)
                _DataServerTask.Start()
            End If
        End SyncLock
    End Sub

    Private Sub DataServerTask()
        Dim job As CLS_QUAMEVEX_Server_Puffer
        Do
            SyncLock _JobList
                ' The flag is cleared under the same lock that AddJob checks, so a job added just
                ' after this check still gets a new worker.
                If _JobList.Count = 0 Then
                    _WorkerRunning = False
                    Exit Do
                End If
                job = _JobList(0)
            End SyncLock
            Try
                job.DoWork()
            Catch ex As Exception
                Notifyer.AddNotify(Texte("SYRINEX_Quamevex_Server"), ex.Message, False, False)
            End Try
            SyncLock _JobList
                _JobList.RemoveAt(0)
            End SyncLock
        Loop
    End Sub

End Class
