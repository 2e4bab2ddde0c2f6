' Drives a worker object reached only through late binding. A 1-second timer polls a PLC trigger
' variable over ADS, and an ADS update on handle 1 carrying True does the same job. Either path
' calls readIt, which runs the worker's doRead and then writes False back to the trigger.
' doReconnect makes the next readIt call connectEx first; it is set at start-up, on reConnect and
' on the ADS reconnect event. Saving the settings triggers reConnect, which reloads connectVar,
' netId and runtime from the worker and rebuilds the ADS client.
Imports TwinCAT.Ads

Friend Class clsModule
    Private WithEvents cSet As clsMySettings
    Public cnfPath As String
    Private WithEvents cAds As clsADS
    Private cWriteQUAMEVEX As Object
    Private doReconnect As Boolean
    Public connectVar As String

    Private WithEvents tmrRefresh As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Each stage has its own Try, so a failure shows a message box and the later stages still run.
    ''' </summary>
    Public Sub New(ByVal cWriteQUAMEVEX As Object, ByVal cnfFile As String)
        Try
            Me.cWriteQUAMEVEX = cWriteQUAMEVEX
            cnfPath = cnfFile
        Catch ex As Exception
            MsgBox("Error initialise DLL WriteQUAMEVEX!" & vbNewLine & ex.ToString)
        End Try
        Try
            cSet = New clsMySettings(appPath, cnfPath)
        Catch ex As Exception
            MsgBox("Error initialise DLL WriteQUAMEVEX!" & vbNewLine & ex.ToString)
        End Try
        Try
            eventSource = cWriteQUAMEVEX.eventSource
            cWriteQUAMEVEX.initIt(appPath, cnfPath)
            connectVar = cWriteQUAMEVEX.connectVar
            netId = cWriteQUAMEVEX.netId
            runtime = cWriteQUAMEVEX.runtime

            tmrRefresh.Interval = 1000
            tmrRefresh.Enabled = True
            doReconnect = True

            Try
                If cAds Is Nothing Then
                    cAds = New clsADS(netId, runtime, eventSource, False)
                End If
                ' With an empty connectVar nothing is registered, and the timer skips the read.
                If connectVar <> "" Then
                    cAds.addConnect(connectVar, "1", 1, eventSource, 1)
                End If
            Catch ex As Exception
                MsgBox("Error initialise ADS-DLL (WriteQUAMEVEX)!" & vbNewLine & ex.ToString)
            End Try

        Catch ex As Exception
            MsgBox("Error initialise DLL WriteQUAMEVEX!" & vbNewLine & ex.ToString)
        End Try
        Try
            tmrRefresh.Interval = 1000
            tmrRefresh.Enabled = True
        Catch ex As Exception
        End Try


    End Sub
    Public Sub editConfig()
        Try
            cSet.edit()
        Catch ex As Exception
            msgboxComm("Error edit: " & vbNewLine & ex.ToString, True)
        End Try
    End Sub

    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        ' Keeps a tick from starting while an earlier one is still running.
        Static doInside As Boolean = False
        Try
            If cWriteQUAMEVEX Is Nothing Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        If doInside = True Then
            Exit Sub
        End If
        doInside = True
        Try
            Dim wasRead As Boolean = False
            If connectVar <> "" Then
                cAds.ReadFromPLC(connectVar, wasRead, True)
                If wasRead = True Then
                    readIt()
                End If
            End If
        Catch ex As Exception
        End Try


        Try
            ' Reads Error until it returns an empty string and shows each message, so several
            ' errors can be shown in a single tick.
            Do
                Dim val As String = cWriteQUAMEVEX.Error
                If val = "" Then
                    Exit Do
                End If
                msgboxComm(val, True)
            Loop
        Catch ex As Exception

        End Try
        doInside = False
    End Sub
    ''' <summary>
    ''' Stops the timer first, so no tick touches the client or the worker while they are released.
    ''' Each release has its own Try, so one failure does not skip the rest.
    ''' </summary>
    Public Sub CloseIt()
        Try
            tmrRefresh.Enabled = False
        Catch ex As Exception
        End Try
        Try
            If Not cAds Is Nothing Then
                cAds.close()
                cAds = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If Not cWriteQUAMEVEX Is Nothing Then
                cWriteQUAMEVEX.closeIt()
                cWriteQUAMEVEX = Nothing
            End If
        Catch ex As Exception
        End Try
        Try
            If Not cSet Is Nothing Then
                cSet.close()
                cSet = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub cSet_SettingsSaved() Handles cSet.SettingsSaved
        Try
            reConnect()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub reConnect()
        doReconnect = True
        Try
            If cAds Is Nothing Then
                cAds = New clsADS(netId, runtime, eventSource, False)
            End If
            ' Closes the old client's connections for eventSource before the worker reconnects.
            cAds.close(eventSource)
        Catch ex As Exception
        End Try
        Try
            cWriteQUAMEVEX.reConnect()
        Catch ex As Exception
            msgboxComm("Error reConnect: " & vbNewLine & ex.ToString, True)
        End Try
        Try
            connectVar = cWriteQUAMEVEX.connectVar
            netId = cWriteQUAMEVEX.netId
            runtime = cWriteQUAMEVEX.runtime
            Try
                If Not cAds Is Nothing Then cAds.close()
                cAds = New clsADS(netId, runtime, eventSource, False)
                If connectVar <> "" Then
                    cAds.addConnect(connectVar, "1", 1, eventSource, 1)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only handle 1 is handled. data is converted to Boolean late-bound, so a value that cannot be
    ''' converted raises an error, which is swallowed.
    ''' </summary>
    Private Sub cAds_update(ByVal UserUpdateHandle As Integer, ByVal data As Object) Handles cAds.update
        Try
            If UserUpdateHandle = 1 Then
                If data Then
                    readIt()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub readIt()
        ' Uses its own flag, separate from the timer's, because both the tick and cAds_update call
        ' readIt.
        Static doInside As Boolean = False
        If doInside = True Then
            Exit Sub
        End If
        doInside = True
        Try
            ' doReconnect is cleared only after connectEx returns, so a throwing connectEx is
            ' retried on the next read.
            If doReconnect = True Then
                cWriteQUAMEVEX.connectEx()
                doReconnect = False
            End If
            cWriteQUAMEVEX.doRead()
            ' If doRead throws, this write is skipped and the trigger keeps its value.
            cAds.WriteToPLC(connectVar, False, False)
        Catch ex As Exception
        End Try
        doInside = False
    End Sub

    ''' <summary>
    ''' Only sets the flag; connectEx runs on the next readIt.
    ''' </summary>
    Private Sub cAds_reConnectAds() Handles cAds.reConnectAds
        doReconnect = True
    End Sub
End Class
