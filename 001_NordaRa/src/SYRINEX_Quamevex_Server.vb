''' <summary>
''' Watches the controller's request triggers over ADS and works through queued requests one at a
''' time on a background thread.
''' </summary>
Public Class SYRINEX_Quamevex_Server
    Private WithEvents _Ads As CLS_Ads
    Private _JobList As New List(Of CLS_QUAMEVEX_Server_Puffer)
    Private _DataServerTask As New Threading.Thread(AddressOf DataServerTask)

    Public Sub New()
        Try
            initApp()
            'Ads starten
            _Ads = New CLS_Ads(Settings.ADS_NetID, Settings.ADS_Port)
            _Ads.ADS_Connect()
            ' UserData carries a five-character "Stab:" or "Teil:" prefix plus the structure name.
            ' The handler strips the prefix to get the variable base name.
            _Ads.AddDeviceNotificationEx(Settings.QUAMEVEX_TestStruktur & Settings.QUAMEVEX_Anf_Trigger, TwinCAT.Ads.AdsTransMode.OnChange, 0, 0, "Stab:" & Settings.QUAMEVEX_TestStruktur, GetType(Boolean))
            _Ads.AddDeviceNotificationEx(Settings.QUAMEVEX_TestStruktur2 & Settings.QUAMEVEX_Anf_Trigger, TwinCAT.Ads.AdsTransMode.OnChange, 0, 0, "Teil:" & Settings.QUAMEVEX_TestStruktur2, GetType(Boolean))
            ' If the queue is empty the thread ends after a single pass. New requests start a
            ' fresh thread when the old one is no longer alive.
            _DataServerTask.Start()
            Notifyer.AddNotify(Texte("SYRINEX_Quamevex_Server"), Texte("SYRINEX_Quamevex_Server Version {0} gestartet!", GetVersionFromResource), False, False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub _ADS_AdsNotificationEx(ByVal sender As Object, ByVal e As TwinCAT.Ads.AdsNotificationExEventArgs) Handles _Ads.AdsNotificationEx

        ' Only a trigger changing to True queues work. The False written back after processing is
        ' ignored here.
        If e.UserData.ToString.StartsWith("Stab:") AndAlso CBool(e.Value) Then
            _JobList.Add(New CLS_QUAMEVEX_Server_Puffer(_Ads, e.UserData.ToString.Substring(5), CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Stab))
            If _DataServerTask.IsAlive = False Then
                _DataServerTask = New Threading.Thread(AddressOf DataServerTask)
                _DataServerTask.Start()
            End If
        ElseIf e.UserData.ToString.StartsWith("Teil:") AndAlso CBool(e.Value) Then
            _JobList.Add(New CLS_QUAMEVEX_Server_Puffer(_Ads, e.UserData.ToString.Substring(5), CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Teil))
            If _DataServerTask.IsAlive = False Then
                _DataServerTask = New Threading.Thread(AddressOf DataServerTask)
                _DataServerTask.Start()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works on the oldest job first and removes it only after DoWork returns. The loop ends once
    ''' the queue is empty.
    ''' </summary>
    Private Sub DataServerTask()
        Try
            Do
                If _JobList.Count > 0 Then
                    _JobList(0).DoWork()
                    _JobList.RemoveAt(0)
                End If
            Loop While _JobList.Count <> 0
        Catch ex As Exception
        End Try
    End Sub

End Class
