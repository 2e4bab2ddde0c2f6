''' <summary>
''' The running program as 019 starts it: a copy of the sample machine folder, the connection builder
''' over it in PLC mode (TwinCAT 3, PLC stand-in on port 851), message boxes answered and kept by the timer
''' of the shared Env (023's, without its Start).
''' </summary>
Partial Friend Module Env
    Friend client As TwinCAT.Ads.TcAdsClient
    Private startUp As ProjNetMain.clsStartup

    ''' <summary>The folder copy; the test adds its own connection files before Start.</summary>
    Friend Function Folder() As String
        If appPath Is Nothing Then Kopie()
        Return appPath
    End Function

    Friend Function Start() As ProjNetMain.clsConnBuilder
        ZeitgeberHier()
        If cBuild Is Nothing Then
            Folder()
            Directory.SetCurrentDirectory(appPath)
            ' TwinCAT 3 as the builder detects it (registry key, the folder c:\twincat made in the working
            ' folder, the shipped setting): the clients talk to the PLC stand-in on port 851.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
            Directory.CreateDirectory("c:\twincat")
            File.WriteAllText(Path.Combine(appPath, "System", "ProjectSettings.xse"), File.ReadAllText(Path.Combine(appPath, "System", "ProjectSettings.xse")).Replace("</dataentry>",
                "  <ProjectSettings index=""10""><Setting>NCI-OnOff</Setting><Value>1</Value></ProjectSettings>" & vbLf & "</dataentry>"))
            ' The machine's PLC as the stand-in boots it from the working folder (another test may have booted it first).
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(appPath, "Maschine.tpy"), "", 851)
            TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
            client = New TwinCAT.Ads.TcAdsClient()
            client.Connect(851)
            ProjNetMain.modConnBuilder.cStartUp = Nothing
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            startUp = ProjNetMain.modConnBuilder.cStartUp
        End If
        ' The unit tests of ProjNetMainTests point the module's appPath and start-up list at folders of their own.
        ProjNetMain.modPublic.appPath = appPath
        ProjNetMain.modConnBuilder.cStartUp = startUp
        Return cBuild
    End Function
End Module
