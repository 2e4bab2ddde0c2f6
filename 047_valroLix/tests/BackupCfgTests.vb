Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Xunit

Public Class BackupCfgTests
    ''' <summary>
    ''' The backup configuration opens through its ProgId with the project's batch list; a batch
    ''' runs its backup program with the pseudo variables filled, and its end is reported.
    ''' </summary>
    <Fact>
    Public Sub ListsBatchesAndRunsOneWithItsArguments()
        Dim p As String = Env.Start()
        Dim bak As String = Path.Combine(p, "BackupLocal")
        Directory.CreateDirectory(bak)
        Directory.CreateDirectory(Path.Combine(p, "Backup"))
        File.WriteAllText(Path.Combine(p, "Backup", "BackupConfig.xml"),
            "<BackupConfig><BackupProg Code=""WINZIP"" ExePath=""/bin/cp"" CfgExt="""" CmdLine=""-p"" CmdEdit="""" />" &
            "<Batch Ident=""DAILY"" Group=""Daten"" Descr=""Sicherung"" Cmd=""%args %pAppl/JOBS/A100.xml %pBLoc/%proj.xml"" Type=""WINZIP"" /></BackupConfig>")

        Dim f As Object = ShowComObject("valroLix.frmBackupCfg", "ShowBackupConfigMenue")
        Assert.True(CType(f, Form).Visible)
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "gridBackupBatches")
        Assert.Equal(1, grid.RowCount)

        Ctl(Of TextBox)(f, "txtLocalPath").Text = bak
        Ctl(Of TextBox)(f, "txtProjNumber").Text = "P1"
        f.ShellExcecuteBatch("", "Sicherung")
        Env.WarteAuf(Function() File.Exists(Path.Combine(bak, "P1.xml")) AndAlso Ctl(Of ToolStripLabel)(f, "lblInfo").Text.Contains("Sicherung"))
        Assert.True(File.Exists(Path.Combine(bak, "P1.xml")))
        Assert.Contains("Sicherung", Ctl(Of ToolStripLabel)(f, "lblInfo").Text)
    End Sub

    ''' <summary>
    ''' A new batch call gets a unique ident made from its description and is written to the
    ''' project's configuration file.
    ''' </summary>
    <Fact>
    Public Sub NewBatchIsWrittenWithUniqueIdent()
        Dim p As String = Env.Start()
        Dim f As Object = ShowComObject("valroLix.frmBackupCfg", "ShowBackupConfigMenue")
        Invoke(f, "writeBatchToBackupXML", p, "Daten", "Neu Sicherung", "x", "WINZIP", "")
        Invoke(f, "writeBatchToBackupXML", p, "Daten", "Neu Sicherung 2", "x", "WINZIP", "NEU_SICHERUNG")
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(p, "Backup", "BackupConfig.xml"))
        Dim idents = doc.SelectNodes("//Batch/@Ident").Cast(Of XmlNode).Select(Function(n) n.Value).ToList()
        Assert.Contains("NEU_SICHERUNG", idents)
        Assert.Contains("NEU_SICHERUNG (1)", idents)
    End Sub

    ''' <summary>
    ''' F4 on a machine without the Windows Task Scheduler: the TimeManagement tab takes the code's path for a
    ''' scheduler it can't reach (its hint) and the program goes on, with nothing left that ends it in a finalizer.
    ''' </summary>
    <Fact>
    Public Sub WithoutTaskSchedulerTheTimeTabHintsAndTheProgramGoesOn()
        Env.Start()
        Dim f As Object = ShowComObject("valroLix.frmBackupCfg", "ShowBackupConfigMenue")
        Ctl(Of TabControl)(f, "tabBackup").SelectedIndex = 3
        Dim hinweis As Func(Of Boolean) = Function() Application.OpenForms.Cast(Of Form)().Any(Function(q) q.Name = "MyQuestionBox" AndAlso q.Visible AndAlso q.Controls.Find("lb1", True).Any(Function(l) l.Text.Contains("Task Scheduler")))
        Env.WarteAuf(hinweis)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Env.Warte()
        Assert.True(hinweis())
        Assert.True(CType(f, Form).Visible)
    End Sub

    ''' <summary>
    ''' Writing the configuration with a one-character project number rewrites the PBACKUP job file's
    ''' archive name with the number and its prefix.
    ''' </summary>
    <Fact>
    Public Sub WriteConfigWithAOneCharacterProjectNumberRewritesTheJobFile()
        Dim p As String = Env.Start()
        Directory.CreateDirectory(Path.Combine(p, "Backup"))
        File.WriteAllText(Path.Combine(p, "Backup", "BackupConfig.xml"),
            "<BackupConfig><BackupProg Code=""PBACKUP"" ExePath=""/bin/cp"" CfgExt=""svr"" CmdLine="""" CmdEdit="""" /></BackupConfig>")
        File.WriteAllText(Path.Combine(p, "Backup", "Daily.svr"), "ZipName=-AT1#Full" & vbCrLf)
        Dim f As Object = ShowComObject("valroLix.frmBackupCfg", "ShowBackupConfigMenue")
        Ctl(Of TextBox)(f, "txtLocalPath").Text = Path.Combine(p, "BackupLocal")
        Ctl(Of TextBox)(f, "txtProjNumber").Text = "7"
        Click(f, "mnuWriteConfig")
        Assert.Contains("ZipName=AT7#Full", File.ReadAllText(Path.Combine(p, "Backup", "Daily.svr")))
    End Sub
End Class
