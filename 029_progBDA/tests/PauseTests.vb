Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' The pause switches as progBDA's MyApplication takes them (first start and a later start of the
''' single instance), on a machine with its PLC: TwinCAT 3 as ProjNetMain detects it, the PLC stand-in
''' on port 851 booted with the shipped Maschine.tpy, which holds the BDA block GVL.productionConfig.
''' </summary>
Public Class PauseTests

    <Fact>
    Public Sub PauseSwitchesReachThePlc()
        Dim machine = Path.Combine(Path.GetTempPath(), "progBDATests", Guid.NewGuid.ToString("N"))
        StartTests.copyDir(Path.Combine(StartTests.repoDir(), "machine"), machine)
        Process.Start("ln", "-s System " & Path.Combine(machine, "system")).WaitForExit()
        Directory.SetCurrentDirectory(machine)
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
        Directory.CreateDirectory("c:\twincat")
        TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
        Dim plc As New TwinCAT.Ads.TcAdsClient()
        plc.Connect(851)
        ' Message boxes are answered with OK.
        Dim antworten As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler antworten.Tick, Sub()
                                       For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                                           If f.GetType().Name.Contains("MessageBox") Then f.DialogResult = Windows.Forms.DialogResult.OK
                                       Next
                                   End Sub
        antworten.Start()
        ' The builder on the machine folder, as the program makes it when started from there.
        Dim cBuild As New ProjNetMain.clsConnBuilder(machine, "")

        Dim t = GetType(progBDA.frmStart).Assembly.GetType("progBDA.My.MyApplication")
        Dim app = Activator.CreateInstance(t)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        t.GetMethod("MyApplication_Startup", flags).Invoke(app, {app, New StartupEventArgs(New ReadOnlyCollection(Of String)({"/PauseStart"}))})
        Assert.True(CBool(plc.ReadSymbol("GVL.productionConfig.PauseStart", GetType(Boolean), False)))
        Assert.False(CBool(plc.ReadSymbol("GVL.productionConfig.PauseStop", GetType(Boolean), False)))
        t.GetMethod("MyApplication_StartupNextInstance", flags).Invoke(app, {app, New StartupNextInstanceEventArgs(New ReadOnlyCollection(Of String)({"/PauseStop"}), False)})
        Assert.False(CBool(plc.ReadSymbol("GVL.productionConfig.PauseStart", GetType(Boolean), False)))
        Assert.True(CBool(plc.ReadSymbol("GVL.productionConfig.PauseStop", GetType(Boolean), False)))
    End Sub
End Class
