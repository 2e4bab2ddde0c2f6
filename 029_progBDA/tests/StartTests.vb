''' <summary>
''' progBDA as the README starts it: from a copy of the machine folder, with one switch. Each switch
''' opens its BDA window, whose layout (LangRes\Form\BDA\&lt;form&gt;.xfrm) the resource layer then writes;
''' the tray program keeps running.
''' </summary>
Public Class StartTests

    Friend Shared Function repoDir() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return d.FullName
    End Function

    Friend Shared Sub copyDir(src As String, trg As String)
        Directory.CreateDirectory(trg)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(trg, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(src)
            If Path.GetFileName(d) <> "schema" AndAlso (File.GetAttributes(d) And FileAttributes.ReparsePoint) = 0 Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>
    ''' Starts progBDA.exe with the switches on a fresh copy of the machine folder (machine Nothing) or on the given one,
    ''' under an X server of its own or on the given display.
    ''' </summary>
    Private Shared Function starte(schalter As String, ByRef machine As String, Optional display As String = Nothing) As Process
        If machine Is Nothing Then
            machine = Path.Combine(Path.GetTempPath(), "progBDATests", Guid.NewGuid.ToString("N"))
            copyDir(Path.Combine(repoDir(), "machine"), machine)
            Process.Start("ln", "-s System " & Path.Combine(machine, "system")).WaitForExit()
        End If
        Dim exe = Path.Combine(repoDir(), "029_progBDA", "src", "bin", "Debug", "net48", "progBDA.exe") & " " & schalter
        Dim psi As New ProcessStartInfo(If(display Is Nothing, "xvfb-run", "mono"), If(display Is Nothing, "-a -s ""-screen 0 1280x1024x24 -noreset"" mono " & exe, exe)) With {
            .WorkingDirectory = machine, .UseShellExecute = False}
        If display IsNot Nothing Then psi.EnvironmentVariables("DISPLAY") = display
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' The event log the program writes (the builder's start and its errors), as files in the machine copy.
        psi.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & Path.Combine(machine, "EventLog")
        ' A HOME without Mono's registry, so without the TwinCAT key that other tests make: the office version, as in
        ' TwinCAT mode the start first warns that the number group separator is no space, in a box nothing answers here.
        psi.EnvironmentVariables("HOME") = machine
        Return Process.Start(psi)
    End Function

    <Theory>
    <InlineData("/showBDA", "frmBDAStart")>
    <InlineData("/showWartung", "frmShowWartungChart")>
    <InlineData("/editUserReason", "frmEditUserReasons")>
    <InlineData("/getUserReason", "frmGetUserReason")>
    Public Sub SwitchOpensItsWindow(schalter As String, form As String)
        Dim machine As String = Nothing
        Using p = starte(schalter, machine)
            Dim layout = Path.Combine(machine, "LangRes", "Form", "BDA", form & ".xfrm")
            Dim ende As Date = Now.AddSeconds(60)
            While Not File.Exists(layout) AndAlso Not p.HasExited AndAlso Now < ende
                Threading.Thread.Sleep(200)
            End While
            Dim laeuft As Boolean = Not p.HasExited
            If laeuft Then
                Process.Start("pkill", "-P " & p.Id).WaitForExit()
                p.WaitForExit(5000)
            End If
            Assert.True(File.Exists(layout), layout)
            Assert.True(laeuft)
            ' The builder created the plug-ins that the shared settings start early (EarlyInit1..3Class) by their ProgIds.
            Dim log = String.Join(vbLf, Directory.GetFiles(Path.Combine(machine, "EventLog"), "*.log", SearchOption.AllDirectories).Select(Function(f) File.ReadAllText(f)))
            Assert.Contains("ConBuilder startet", log)
            Assert.DoesNotContain("Error Create Object", log)
        End Using
    End Sub

    ''' <summary>
    ''' /Ende on the first start: the switch before it opens its window, then the start form closes at Load and
    ''' the program ends.
    ''' </summary>
    <Fact>
    Public Sub EndeRunsTheSwitchesThenEndsTheProgram()
        Dim machine As String = Nothing
        Using p = starte("/showBDA /Ende", machine)
            Dim ended = p.WaitForExit(60000)
            If Not ended Then Process.Start("pkill", "-P " & p.Id).WaitForExit()
            Assert.True(ended)
            Assert.True(File.Exists(Path.Combine(machine, "LangRes", "Form", "BDA", "frmBDAStart.xfrm")))
        End Using
    End Sub

    ''' <summary>
    ''' /Stop from a later start ends the running copy with its BDA windows open, on a desktop whose tray shows the
    ''' program's icon (Tray): the first start and each later start open their window, then /Stop closes the start form.
    ''' </summary>
    <Fact>
    Public Sub StopEndsTheProgramWithItsWindowsOpen()
        Dim machine As String = Nothing
        Dim fenster As New Dictionary(Of String, String) From {
            {"/showBDA", "frmBDAStart"}, {"/showWartung", "frmShowWartungChart"}, {"/getUserReason", "frmGetUserReason"}, {"/editUserReason", "frmEditUserReasons"}}
        Using tray As New Tray(), p = starte("/showBDA", machine, tray.Display)
            For Each s In fenster.Keys
                If s <> "/showBDA" Then starte(s, machine, tray.Display).WaitForExit(60000)
                Dim bis As Date = Now.AddSeconds(60)
                While Not File.Exists(Path.Combine(machine, "LangRes", "Form", "BDA", fenster(s) & ".xfrm")) AndAlso Not p.HasExited AndAlso Now < bis
                    Threading.Thread.Sleep(200)
                End While
            Next
            Dim offen = fenster.Values.All(Function(f) File.Exists(Path.Combine(machine, "LangRes", "Form", "BDA", f & ".xfrm")))
            starte("/Stop", machine, tray.Display).WaitForExit(60000)
            Dim code = tray.EndeCode(p)
            Assert.True(offen)
            Assert.Equal(0, code)
        End Using
    End Sub
End Class
