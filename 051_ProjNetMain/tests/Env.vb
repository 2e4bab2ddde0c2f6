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
            ' The machine's PLC: the variables of the sample connection files.
            File.WriteAllText(Path.Combine(appPath, "test.tpy"), "<PlcProjectInfo><Symbols>" &
                "<Symbol><Name>MAIN.Speed</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>0</IOffset><BitSize>32</BitSize></Symbol>" &
                "<Symbol><Name>MAIN.Accel</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>4</IOffset><BitSize>32</BitSize></Symbol>" &
                                "<Symbol><Name>.GlobalDataRequest</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>8</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>.GlobalDataChanged</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>9</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>.GlobalDataResponse</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>10</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>.GlobalDataReadRequest</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>11</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>.GlobalDataReadResponse</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>12</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>GVL.collect_msg_current_array</Name><Type>ARRAY [0..9] OF UDINT</Type><IGroup>16448</IGroup><IOffset>16</IOffset><BitSize>320</BitSize></Symbol>" &
                "<Symbol><Name>MAIN.bPumpe</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>56</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>MAIN.bLicht</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>57</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>MAIN.bDosieren</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>58</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>MAIN.bFreigabe</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>59</IOffset><BitSize>8</BitSize></Symbol>" &
                "<Symbol><Name>MAIN.nMenge</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>60</IOffset><BitSize>32</BitSize></Symbol>" &
                "<Symbol><Name>MAIN.nSpeed</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>64</IOffset><BitSize>32</BitSize></Symbol>" &
                "</Symbols></PlcProjectInfo>")
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(appPath, "test.tpy"), "", 851)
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
