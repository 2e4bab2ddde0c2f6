''' <summary>
''' The running program as 019 starts it (the shared Start of 023's test Env), with TwinCAT 3 on the PLC stand-in
''' and the application data object.
''' </summary>
Partial Friend Module Env
    Friend cApp As ProjNetMain.clsAppData

    Private Sub Vorbereiten()
        ' TwinCAT 3 as the builder detects it (registry key, folder c:\twincat, the shipped setting): clients talk to the PLC stand-in on port 851.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
        Directory.CreateDirectory("c:\twincat")
        For Each port As Integer In {801, 851}
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", port)
            TwinCAT.Ads.PlcRuntime.SetState("", port, TwinCAT.Ads.AdsState.Run)
        Next
    End Sub

    Private Sub Gestartet()
        cApp = New ProjNetMain.clsAppData
    End Sub
End Module
