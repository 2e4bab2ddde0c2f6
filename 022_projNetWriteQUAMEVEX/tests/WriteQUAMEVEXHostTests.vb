Imports TwinCAT.Ads

''' <summary>
''' A module of the tray host as its form starts one for each *.bcnf: the QUAMEVEX.bcnf shipped in
''' machine/ (copied beside the tests), its writer created by ProgId, watching the PLC trigger
''' (stand-in PLC at port 851 with the request structure of plc.tpy). The test host is not the
''' program, so appPath is set to the tests' folder.
''' </summary>
Public Class WriteQUAMEVEXHostTests
    Implements IDisposable

    Private ReadOnly appPath As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly plc As New TcAdsClient()
    Private ReadOnly cModule As Object
    Private ReadOnly bcnf As String
    Private ReadOnly bcnfText As String

    Public Sub New()
        PlcRuntime.LoadTpy(Path.Combine(appPath, "plc.tpy"), "", 851)
        plc.Connect(851)
        plc.WriteSymbol("MAIN.QUAMEVEX.bRequest", False, False)
        plc.WriteSymbol("MAIN.QUAMEVEX.sJob", "job1", False)
        plc.WriteSymbol("MAIN.QUAMEVEX.nBar", 1, False)
        Dim bars As String = Path.Combine(appPath, "ProdDat", "Jobs", "job1", "Bars")
        Directory.CreateDirectory(bars)
        File.WriteAllText(Path.Combine(bars, "1.xml"), "<dataentry><Bar><BarNo>1</BarNo><Length>6000</Length></Bar></dataentry>")
        bcnf = Path.Combine(appPath, "QUAMEVEX.bcnf")
        bcnfText = File.ReadAllText(bcnf)
        Dim host As Reflection.Assembly = Reflection.Assembly.Load("projNetWriteQUAMEVEX")
        host.GetType("projNetWriteQUAMEVEX.modPublic").GetField("appPath", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, appPath)
        cModule = startModule()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CallByName(cModule, "CloseIt", CallType.Method)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            f.Close()
        Next
        plc.Dispose()
        PlcRuntime.Reset()
        File.WriteAllText(bcnf, bcnfText)
        Directory.Delete(Path.Combine(appPath, "ProdDat"), True)
    End Sub

    Private Shared Function member(obj As Object, name As String) As Object
        Const all As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Return obj.GetType.GetProperty(name, all).GetValue(obj)
    End Function

    Private Function pumpUntil(done As Func(Of Boolean)) As Boolean
        Dim till As Date = Now.AddSeconds(10)
        Do Until done() OrElse Now > till
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    Private Function plcValue(name As String) As String
        Dim sym As ITcAdsSymbol = plc.ReadSymbolInfo(name)
        If sym Is Nothing Then Return Nothing
        Return plc.ReadSymbol(sym).ToString
    End Function

    <Fact>
    Public Sub Trigger_WritesRequestedBarAndResetsTrigger()
        plc.WriteSymbol("MAIN.QUAMEVEX.bRequest", True, False)

        Assert.True(pumpUntil(Function() plcValue("MAIN.QUAMEVEX.bRequest") = "False"))
        Assert.Equal("6000", plcValue("MAIN.QUAMEVEX.Bar.Length"))
    End Sub

    <Fact>
    Public Sub Trigger_ForMissingBar_ShowsWriterMessageAndResetsTrigger()
        plc.WriteSymbol("MAIN.QUAMEVEX.nBar", 2, False)
        plc.WriteSymbol("MAIN.QUAMEVEX.bRequest", True, False)

        Assert.True(pumpUntil(Function() plcValue("MAIN.QUAMEVEX.bRequest") = "False"))
        Assert.Equal("0", plcValue("MAIN.QUAMEVEX.Bar.Length"))
        Assert.True(pumpUntil(Function() Application.OpenForms.Cast(Of Form).Any(
            Function(f) f.GetType.Name = "frmMsg" AndAlso f.Controls.Find("lblPrompt", True)(0).Text.Contains("job1 bar 2"))))
    End Sub

    Private Function startModule() As Object
        Dim host As Reflection.Assembly = Reflection.Assembly.Load("projNetWriteQUAMEVEX")
        Return Activator.CreateInstance(host.GetType("projNetWriteQUAMEVEX.clsModule"), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing,
            New Object() {CreateObject("projWriteQUAMEVEX.clsWriteQUAMEVEX"), bcnf}, Nothing)
    End Function

    ''' <summary>
    ''' The user opens the module's settings editor, gives one setting a new value and saves. 051's event log cannot make its
    ''' source here and says so in a message box: the returned timer confirms it until the test disposes it.
    ''' </summary>
    Private Function saveSetting(setting As String, value As String) As Timer
        Dim confirm As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler confirm.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
                                         f.Close()
                                     Next
                                 End Sub
        CallByName(cModule, "editConfig", CallType.Method)
        Dim editor As Form = Nothing
        Assert.True(pumpUntil(Function()
                                  editor = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "frmEditSettings")
                                  Return editor IsNot Nothing
                              End Function))
        Dim cSet As Object = member(cModule, "cSet")
        cSet.DataSource.Tables(cSet.DataMember).Select("Setting='" & setting & "'")(0)("Value") = value
        CType(member(editor, "mnuSave"), ToolStripMenuItem).PerformClick()
        Return confirm
    End Function

    <Fact>
    Public Sub Trigger_PlcInRunOnlyAfterTheStart_IsAnswered()
        ' The program is started (its tray form is the root form) while the PLC is still stopped.
        Dim rootForm As Reflection.FieldInfo = Reflection.Assembly.Load("projNetWriteQUAMEVEX").GetType("projNetWriteQUAMEVEX.modADS").GetField("rootForm", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        CallByName(cModule, "CloseIt", CallType.Method)
        rootForm.SetValue(Nothing, New Form)
        PlcRuntime.SetState("", 851, AdsState.Stop)
        Dim late As Object = startModule()
        Try
            PlcRuntime.SetState("", 851, AdsState.Run)
            plc.WriteSymbol("MAIN.QUAMEVEX.bRequest", True, False)

            Assert.True(pumpUntil(Function() plcValue("MAIN.QUAMEVEX.bRequest") = "False"))
            Assert.Equal("6000", plcValue("MAIN.QUAMEVEX.Bar.Length"))
        Finally
            CallByName(late, "CloseIt", CallType.Method)
            rootForm.SetValue(Nothing, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub EditConfig_SavedDataVariableIsWritten()
        ' The user points the module at another PLC structure and saves.
        Dim confirm As Timer = saveSetting("DataVar", "MAIN.QUAMEVEX.Bar2")
        plc.WriteSymbol("MAIN.QUAMEVEX.bRequest", True, False)

        Assert.True(pumpUntil(Function() plcValue("MAIN.QUAMEVEX.Bar2.Length") = "6000"))
        confirm.Dispose()
    End Sub

    <Fact>
    Public Sub EditConfig_SavedRuntimePortIsWatched()
        ' A second PLC runtime on port 852 asks for the same bar.
        PlcRuntime.LoadTpy(Path.Combine(appPath, "plc.tpy"), "", 852)
        Dim plc852 As New TcAdsClient()
        plc852.Connect(852)
        plc852.WriteSymbol("MAIN.QUAMEVEX.sJob", "job1", False)
        plc852.WriteSymbol("MAIN.QUAMEVEX.nBar", 1, False)
        ' The user points the module at the runtime on port 852 and saves.
        Dim confirm As Timer = saveSetting("Runtime", "852")
        plc852.WriteSymbol("MAIN.QUAMEVEX.bRequest", True, False)

        Assert.True(pumpUntil(Function() plc852.ReadSymbol(plc852.ReadSymbolInfo("MAIN.QUAMEVEX.bRequest")).ToString = "False"))
        Assert.Equal("6000", plc852.ReadSymbol(plc852.ReadSymbolInfo("MAIN.QUAMEVEX.Bar.Length")).ToString)
        confirm.Dispose()
        plc852.Dispose()
    End Sub

    <Fact>
    Public Sub WriteToPLC_SignedByteAndEightByteBigType_AreWritten()
        ' A SINT of the PLC takes a negative value, an LTIME (a big type of 8 bytes) an integer.
        Dim tpy As String = Path.Combine(Path.GetTempPath(), "projNetWriteQUAMEVEX.Tests.sint.tpy")
        File.WriteAllText(tpy, "<PlcProjectInfo><Symbols><Symbol><Name>MAIN.nTemp</Name><Type>SINT</Type><IGroup>16448</IGroup><IOffset>200</IOffset><BitSize>8</BitSize></Symbol><Symbol><Name>MAIN.tRun</Name><Type>LTIME</Type><IGroup>16448</IGroup><IOffset>208</IOffset><BitSize>64</BitSize></Symbol></Symbols></PlcProjectInfo>")
        PlcRuntime.LoadTpy(tpy, "", 851)
        Dim cAds As New projNetWriteQUAMEVEX.clsADS("", 851, "test", False)
        Dim bRequest As Boolean
        Assert.True(pumpUntil(Function() cAds.ReadFromPLC("MAIN.QUAMEVEX.bRequest", bRequest, True) = 0))
        Assert.Equal(0L, cAds.WriteToPLC("MAIN.nTemp", -5, True))
        Assert.Equal("-5", plcValue("MAIN.nTemp"))
        Dim v As Object = Nothing, typName As String = "", size As Integer
        Assert.Equal(0L, cAds.ReadFromPLC("MAIN.nTemp", v, True))
        Assert.Equal(-5, CInt(v))
        cAds.getSymbol("MAIN.nTemp", typName, size)
        Assert.Equal("SByte", typName)
        Assert.Equal(0L, cAds.WriteToPLC("MAIN.tRun", 5000, True))
        Assert.Equal(5000L, plc.ReadSymbol("MAIN.tRun", GetType(Long), False))
        cAds.close()
    End Sub
End Class
