''' <summary>
''' The resource tools as the program joins them: the main screen's key F7 carries the user function
''' "Shell~SetCalledObject~dalleRiaResTools.clsABResTools", so loading the screen makes the program create
''' the class by its ProgId and hand the key over; clicking it opens the tools.
''' </summary>
Public Class ResToolsTests

    Private Shared Function Feld(Of T)(f As Form, name As String) As T
        Dim fi = f.GetType().GetField("_" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi Is Nothing Then fi = f.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return CType(fi.GetValue(f), T)
    End Function

    Private Shared Function Oeffne() As Form
        Env.Start()
        Env.Taste("btnF07")
        Dim f As Form = Env.OpenForm("frmResTools")
        Assert.NotNull(f)
        Return f
    End Function

    ''' <summary>
    ''' Writing the server data rewrites the paths of every *.xcnf file in the chosen folder: server path
    ''' from the production target, client and NC paths from the program's folder, the backup switch off
    ''' without a backup path; other lines stay.
    ''' </summary>
    <Fact>
    Public Sub WriteServerDataRewritesTheXcnfPaths()
        Dim f As Form = Oeffne()
        Dim cnf As String = Path.Combine(Env.appPath, "XmlDataSrv")
        Feld(Of TextBox)(f, "txtSrvConfigPath").Text = cnf
        Feld(Of TextBox)(f, "txtProdTargetPath").Text = "D:\Prod"
        Feld(Of TextBox)(f, "txtProdBackupPath").Text = ""
        f.GetType().GetMethod("btnWriteRes_SrvD_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, New Object() {Feld(Of Button)(f, "btnWriteRes_SrvD"), EventArgs.Empty})
        Dim zeilen As String() = File.ReadAllLines(Path.Combine(cnf, "TcXmlDataSrv.xcnf"))
        Dim app As String = Feld(Of TextBox)(f, "txtApplPath").Text
        Assert.Equal({"""ServerPath"",""D:\Prod""", """ClientPath"",""" & app & """", """NC-DatenPfad"",""" & app & "\NCDaten""",
                      """XML-Parse"",""C:\Backup\Prod""", """ServerBackup"",0", """RefreshCycle"",1000"}, zeilen)
    End Sub

    ''' <summary>
    ''' On the profile-header tab, a field with no stored page (Profilname) moved to page 1 from the context
    ''' menu gets that page: the tab "Bereich: 1" is added and stays.
    ''' </summary>
    <Fact>
    Public Sub FieldWithoutPageMovedToPageOne()
        Dim f As Form = Oeffne()
        Feld(Of TabControl)(f, "tabTools").SelectedIndex = 1
        Env.Warte()
        Feld(Of dalleRiaResTools.frmResTools.clsProfilKopfDatalist)(f, "profilkopfdaten").TDBDataView.SelectedRows.Add(0)
        Feld(Of ToolStripMenuItem)(f, "cMnuToPage_1").PerformClick()
        Env.Warte()
        Assert.Contains("Bereich: 1", Feld(Of TabControl)(f, "tabProfilkopfdaten").TabPages.Cast(Of TabPage).Select(Function(p) p.Text))
    End Sub
End Class
