<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The external display as ProjNetMain opens it when the project setting ExtAnzeigeOnOff is 1, on a
''' copy of machine/ with the part list on the PLC stand-in.
''' </summary>
Public Class NetAnzeigeTests
    Private Shared appPath As String
    Private Shared client As TwinCAT.Ads.TcAdsClient
    Private Shared WithEvents Zeitgeber As Timer
    Private Shared frm As Form

    Private Shared Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Console.WriteLine("MessageBox: " & If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    Private Shared Function Start() As Form
        If frm Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "projNetAnzeigeTests", Guid.NewGuid.ToString("N"))
            Dim m As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While Not Directory.Exists(Path.Combine(m.FullName, "machine"))
                m = m.Parent
            End While
            Directory.CreateDirectory(appPath)
            Process.Start("cp", "-r " & Path.Combine(m.FullName, "machine", "System") & " " & appPath).WaitForExit()
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            Directory.SetCurrentDirectory(appPath)
            Dim xse As String = Path.Combine(appPath, "System", "ProjectSettings.xse")
            ' TwinCAT 3 as the builder detects it (registry key, folder c:\twincat, the shipped setting; GVL "." keeps the
            ' names as they are); otherwise it runs as the office version, which reads nothing from the PLC.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
            Directory.CreateDirectory("c:\twincat")
            File.WriteAllText(xse, File.ReadAllText(xse).Replace("</dataentry>",
                "  <ProjectSettings index=""9""><Setting>ExtAnzeigeOnOff</Setting><Value>1</Value></ProjectSettings>" & vbLf &
                "  <ProjectSettings index=""11""><Setting>TwinCAT3-GVL</Setting><Value>.</Value></ProjectSettings>" & vbLf & "</dataentry>"))
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", 851)
            TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
            client = New TwinCAT.Ads.TcAdsClient()
            client.Connect(851)
            ' header: 2 rows shown, 2 columns of 30 and 70 percent; then one "#"-separated row each
            Dim liste As String() = {"2#2#30#70", "A1#~1:10:12~Rahmen~ oben", "A2#Fluegel", "A3#Pfosten", "", "", "", "", "", ""}
            client.WriteSymbol(".BauteilListe", liste, False)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            Dim cBuild As New ProjNetMain.clsConnBuilder(appPath, "")
            Assert.True(WarteAuf(Function() Application.OpenForms.OfType(Of projNetAnzeige.frmExtAnzeige).Any()))
            frm = Application.OpenForms.OfType(Of projNetAnzeige.frmExtAnzeige).Single
        End If
        Return frm
    End Function

    ''' <summary>Waits (pumping messages) until the condition holds or 20 s have passed.</summary>
    Private Shared Function WarteAuf(bis As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(20)
        While Not bis() AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return bis()
    End Function

    <Fact>
    Public Sub MarkupFormatsTheSegmentAfterATag()
        Start()
        Dim rtf As New RichTextBox
        GetType(projNetAnzeige.frmExtAnzeige).Assembly.GetType("projNetAnzeige.modNetAnzeige").GetMethod("fillRTF").Invoke(Nothing, {"A~1:10:12~Rahmen~B", rtf, False})
        Assert.Equal("ARahmenB", rtf.Text.TrimEnd())
        ' inside the segment (Mono's RichTextBox puts the format one character late)
        rtf.Select(3, 2)
        Assert.True(rtf.SelectionFont.Bold)
        rtf.Select(0, 1)
        Assert.False(rtf.SelectionFont.Bold)
    End Sub

    <Fact>
    Public Sub ClickOnARowWritesItToThePlc()
        Dim f = Start()
        Dim ct As New Label With {.Tag = "1"}
        f.GetType().GetMethod("ct_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {ct, EventArgs.Empty})
        Assert.Equal(2S, CShort(client.ReadSymbol(".selectBauteilListe", GetType(Short), False)))
    End Sub

    <Fact>
    Public Sub ClickAfterScrollingWritesTheRowShown()
        Dim f = Start()
        Dim taste = f.GetType().GetMethod("frmExtAnzeige_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        taste.Invoke(f, {f, New KeyEventArgs(Keys.Down)})
        Try
            ' the second row shown is now the list's third
            Dim ct As New Label With {.Tag = "1"}
            f.GetType().GetMethod("ct_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {ct, EventArgs.Empty})
            Assert.Equal(3S, CShort(client.ReadSymbol(".selectBauteilListe", GetType(Short), False)))
        Finally
            taste.Invoke(f, {f, New KeyEventArgs(Keys.Up)})
        End Try
    End Sub
End Class
