''' <summary>
''' The tray host with its loader, as the program starts them: the form's Load creates the loader
''' by ProgId and its timer polls the production folder. The test host is not the program, so the
''' form's appPath is set to the tests' folder.
''' </summary>
Public Class XMLLoaderHostTests
    Implements IDisposable

    ''' <summary>
    ''' The settings file is written to this folder, and the form's appPath is set to it, so the
    ''' loader's ProdDat output lands here too; Dispose removes that output.
    ''' </summary>
    Private ReadOnly appPath As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' A unique folder under temp for each test instance. Only the tests that need it create it;
    ''' LoaderMessage_IsShown leaves it missing on purpose.
    ''' </summary>
    Private ReadOnly prod As String = Path.Combine(Path.GetTempPath(), "xlh" & Guid.NewGuid.ToString("N"))
    Private host As Form

    ''' <summary>
    ''' Runs after each test. It closes every open form and deletes both the production folder and
    ''' the ProdDat tree.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a snapshot, because closing a form changes Application.OpenForms while it
        ' is being enumerated.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            f.Close()
        Next
        If Directory.Exists(prod) Then Directory.Delete(prod, True)
        If Directory.Exists(Path.Combine(appPath, "ProdDat")) Then Directory.Delete(Path.Combine(appPath, "ProdDat"), True)
    End Sub

    ''' <summary>
    ''' Sets the refresh cycle to 100 and the production path to serverPath. The file is written
    ''' before the form is created and shown.
    ''' </summary>
    Private Sub startHost(serverPath As String)
        File.WriteAllText(Path.Combine(appPath, "ServerXMLProd.xcnf"),
            "<dataentry><ServerXMLProd><Setting>RefreshZyklus</Setting><Value>100</Value></ServerXMLProd>" &
            "<ServerXMLProd><Setting>ServerPathProd</Setting><Value>" & serverPath & "</Value></ServerXMLProd></dataentry>")
        ' Passing True lets Activator use a non-public constructor. The type is looked up by name
        ' in the loaded projNetXMLLoader assembly.
        host = CType(Activator.CreateInstance(Reflection.Assembly.Load("projNetXMLLoader").GetType("projNetXMLLoader.frmXMLLOader"), True), Form)
        ' appPath is set before Show, because Load runs at the first Show.
        host.GetType.GetField("appPath", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(host, appPath)
        host.Show()
    End Sub

    ''' <summary>
    ''' Looks for a property first, then a field, public or not. If the name is neither, GetField
    ''' returns Nothing and the call throws a NullReferenceException.
    ''' </summary>
    Private Shared Function member(obj As Object, name As String) As Object
        Const all As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim prop As Reflection.PropertyInfo = obj.GetType.GetProperty(name, all)
        If prop IsNot Nothing Then Return prop.GetValue(obj)
        Return obj.GetType.GetField(name, all).GetValue(obj)
    End Function

    ''' <summary>
    ''' The form's timers fire only while messages are pumped on this thread. This polls every 20 ms
    ''' for up to 10 s and returns one final check, so a condition met just at the limit still
    ''' counts.
    ''' </summary>
    Private Function pumpUntil(done As Func(Of Boolean)) As Boolean
        Dim till As Date = Now.AddSeconds(10)
        Do Until done() OrElse Now > till
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub ProductionFolder_JobIsHandedToTheLoader()
        Directory.CreateDirectory(prod)
        startHost(prod)
        File.Copy("job1.xml", Path.Combine(prod, "job1.xml"))

        Dim barFile As String = Path.Combine(appPath, "ProdDat", "Jobs", "job1", "Bars", "1.xml")
        Assert.True(pumpUntil(Function() File.Exists(barFile)))
        ' This is checked without waiting, once the Bars file exists.
        Assert.True(File.Exists(Path.Combine(appPath, "ProdDat", "Jobs", "job1", "Prints", "1.xml")))
        Assert.True(pumpUntil(Function() Not File.Exists(Path.Combine(prod, "job1.xml"))))
    End Sub

    <Fact>
    Public Sub LoaderMessage_IsShown()
        startHost(prod)
        ' Find(...)(0) throws if a frmMsg has no lblPrompt.
        Dim shown As Func(Of Boolean) = Function() Application.OpenForms.Cast(Of Form).Any(
            Function(f) f.GetType.Name = "frmMsg" AndAlso f.Controls.Find("lblPrompt", True)(0).Text.Contains(prod))
        Assert.True(pumpUntil(shown))
    End Sub

    <Fact>
    Public Sub EditSettings_SavedFolderIsPolled()
        startHost(prod)
        ' 051's event log cannot make its source here and says so in a message box: confirm it.
        Dim confirm As New Timer With {.Interval = 200, .Enabled = True}
        ' Message boxes shown during pumpUntil are closed every 200 ms.
        AddHandler confirm.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
                                         f.Close()
                                     Next
                                 End Sub
        CType(member(host, "mnuEdit"), ToolStripMenuItem).PerformClick()
        Dim editor As Form = Nothing
        Assert.True(pumpUntil(Function()
                                  editor = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "frmEditSettings")
                                  Return editor IsNot Nothing
                              End Function))

        ' The user changes the production folder in the editor and saves.
        Directory.CreateDirectory(prod)
        Dim cSet As Object = member(host, "cSet")
        ' cSet is typed Object, so this access is late-bound. Select(...)(0) throws if there is no
        ' ServerPathProd row.
        cSet.DataSource.Tables(cSet.DataMember).Select("Setting='ServerPathProd'")(0)("Value") = prod
        CType(member(editor, "mnuSave"), ToolStripMenuItem).PerformClick()
        File.Copy("job1.xml", Path.Combine(prod, "job1.xml"))

        Assert.True(pumpUntil(Function() File.Exists(Path.Combine(appPath, "ProdDat", "Jobs", "job1", "Bars", "1.xml"))))
        confirm.Dispose()
    End Sub
End Class
