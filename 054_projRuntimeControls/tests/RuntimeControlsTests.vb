''' <summary>
''' The constructed screens as 051 reaches them: the connection builder over a copy of machine/, then
''' CreateObject("projRuntimeControls.clsConstruction"), which loads every FormConstruction-*.xcon.
''' </summary>
Public Class RuntimeControlsTests
    Private Shared WithEvents Zeitgeber As Timer

    ' Message boxes are answered with OK (their text goes to the test log).
    Private Shared Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Console.WriteLine("MessageBox: " & f.Text)
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    Private Shared Sub Warte(Optional ms As Integer = 1500)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    <Fact>
    Public Sub ShowsFormBuiltFromXcon()
        Dim m As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(m.FullName, "machine"))
            m = m.Parent
        End While
        Dim appPath As String = Path.Combine(Path.GetTempPath(), "projRuntimeControlsTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(appPath)
        Process.Start("cp", "-r " & Path.Combine(m.FullName, "machine", "System") & " " & Path.Combine(m.FullName, "machine", "LangRes") & " " & appPath).WaitForExit()
        Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
        Directory.SetCurrentDirectory(appPath)
        Zeitgeber = New Timer With {.Interval = 50}
        Zeitgeber.Start()
        Dim cBuild As New ProjNetMain.clsConnBuilder(appPath, "UnitView")
        cBuild.setOfficeVers = False

        Dim c As Object = CreateObject("projRuntimeControls.clsConstruction")
        Dim namen As Collection = c.formsCollection()
        Assert.Contains("Demo", namen.Cast(Of String)())

        c.showConstrForm("Demo")
        Warte()
        Dim frm As Form = Application.OpenForms.Cast(Of Form)().First(Function(f) f.Name = "Demo")
        ' unregistered: the demo path names the form as the demo version
        Assert.Contains("Demo Version", frm.Text)
        Dim lbl As Control = frm.Controls.Find("1", True).Single()
        Assert.IsAssignableFrom(Of Label)(lbl)
        Assert.Equal("Status", lbl.Text)
        c.close()
        Zeitgeber.Stop()
    End Sub
End Class
