' The program keeps its state in modules (appPath, resources, user functions), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The running program as its host starts it: a copy of the sample machine folder and the connection
''' builder over it. Message boxes are answered with OK by a timer and their texts kept.
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend appPath As String
    Friend ReadOnly Meldungen As New List(Of String)
    Private WithEvents Zeitgeber As Timer

    Friend Function Start() As String
        If cBuild Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "PluginTests", Guid.NewGuid.ToString("N"))
            copyDir(machineDir(), appPath)
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            Directory.SetCurrentDirectory(appPath)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
        End If
        Return appPath
    End Function

    Friend Sub Warte(Optional ms As Integer = 300)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Shows the running program's main screen (051 frmMain, through the builder) and presses its function
    ''' key of the given name as the mouse does; the shipped LangRes\Form\System\Default.xfrm gives the keys
    ''' their user functions.
    ''' </summary>
    Friend Function Taste(name As String) As Button
        cBuild.showMachine()
        Warte()
        Dim b As Button = Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "frmMain").Controls.Find(name, True).OfType(Of Button)().First()
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        b.GetType().GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {m})
        b.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {EventArgs.Empty})
        b.GetType().GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {m})
        Warte()
        Return b
    End Function

    Friend Function OpenForm(name As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = name AndAlso f.Visible)
    End Function

    Friend Function machineDir() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return Path.Combine(d.FullName, "machine")
    End Function

    Private Sub copyDir(src As String, trg As String)
        Directory.CreateDirectory(trg)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(trg, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(src)
            If Path.GetFileName(d) <> "schema" AndAlso Path.GetFileName(d) <> "system" Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub

    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub
End Module
