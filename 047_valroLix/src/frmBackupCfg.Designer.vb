Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBackupCfg))
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("BackupBatch", System.Windows.Forms.HorizontalAlignment.Left)
        Me.MenueStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCallBackupPrg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCallWindowsTaskManager = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCallWindowsEventViewer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuWriteConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuNewBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCallBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditBefehlsCmd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSetLocalBAKPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetNetBAKPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTakeProjPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.progressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.tslActProjText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslActProjName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsTakeProjPath = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tabBackup = New valroLix.MyTempTabControl()
        Me.tabFavorite = New System.Windows.Forms.TabPage()
        Me.tabCall = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.gridBackupBatches = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cMnuStripBatches = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuNewBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuEditBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuEditBefehlsCfg = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuAddQuickCall = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuCallBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToggleExpand = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsHeaderFiles = New System.Windows.Forms.ToolStrip()
        Me.lblFileHeader = New System.Windows.Forms.ToolStripLabel()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.lvBackupInfo = New System.Windows.Forms.ListView()
        Me.colTxtHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTxtInfo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.grpFavorites = New System.Windows.Forms.GroupBox()
        Me.cMnuStripFavorits = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuDelQuickCall = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabCfgPath = New System.Windows.Forms.TabPage()
        Me.grpSpecPath = New System.Windows.Forms.GroupBox()
        Me.txtSpecPath = New System.Windows.Forms.TextBox()
        Me.btnGetSpecPath = New System.Windows.Forms.Button()
        Me.grpBackupData = New System.Windows.Forms.GroupBox()
        Me.gridBackupProgs = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cMnuStripBackupEntrys = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuNewBAKProg = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuEditBAKProg = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDeleteBAKProg = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblBatchPath = New System.Windows.Forms.Label()
        Me.txtBatchPath = New System.Windows.Forms.TextBox()
        Me.btnGetProjNumber = New System.Windows.Forms.Button()
        Me.lblBackupProgs = New System.Windows.Forms.Label()
        Me.txtProjNumber = New System.Windows.Forms.TextBox()
        Me.lblProjNumber = New System.Windows.Forms.Label()
        Me.grpNetPath = New System.Windows.Forms.GroupBox()
        Me.txtNetPath = New System.Windows.Forms.TextBox()
        Me.btnGetNetPath = New System.Windows.Forms.Button()
        Me.grpLocalPath = New System.Windows.Forms.GroupBox()
        Me.btnGetLocalPath = New System.Windows.Forms.Button()
        Me.txtLocalPath = New System.Windows.Forms.TextBox()
        Me.tabCfgTime = New System.Windows.Forms.TabPage()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.grpTimeManageInput = New System.Windows.Forms.GroupBox()
        Me.cmbTaskRunAs = New System.Windows.Forms.ComboBox()
        Me.lblTaskName = New System.Windows.Forms.Label()
        Me.grpWeekly = New System.Windows.Forms.GroupBox()
        Me.lblTimeWeeklyAt = New System.Windows.Forms.Label()
        Me.chkSunday = New System.Windows.Forms.CheckBox()
        Me.chkFriday = New System.Windows.Forms.CheckBox()
        Me.chkWednesday = New System.Windows.Forms.CheckBox()
        Me.chkSaturday = New System.Windows.Forms.CheckBox()
        Me.chkThursday = New System.Windows.Forms.CheckBox()
        Me.chkTuesday = New System.Windows.Forms.CheckBox()
        Me.chkMonday = New System.Windows.Forms.CheckBox()
        Me.dtpWeekly = New System.Windows.Forms.DateTimePicker()
        Me.txtTaskName = New System.Windows.Forms.TextBox()
        Me.grpIntervall = New System.Windows.Forms.GroupBox()
        Me.rbMonthly = New System.Windows.Forms.RadioButton()
        Me.rbWeekly = New System.Windows.Forms.RadioButton()
        Me.rbDaily = New System.Windows.Forms.RadioButton()
        Me.grpDaily = New System.Windows.Forms.GroupBox()
        Me.lblTimeDailyAt = New System.Windows.Forms.Label()
        Me.dtpDaily = New System.Windows.Forms.DateTimePicker()
        Me.grpMonthly = New System.Windows.Forms.GroupBox()
        Me.lblTimeMonthlyAt = New System.Windows.Forms.Label()
        Me.lblDayAt = New System.Windows.Forms.Label()
        Me.dtpMonthly = New System.Windows.Forms.DateTimePicker()
        Me.nupMonthly = New System.Windows.Forms.NumericUpDown()
        Me.btnWriteToScheduler = New System.Windows.Forms.Button()
        Me.gridTimerTasks = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cMnuStripTasks = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuStartTask = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDeleteTask = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsTimerTasks = New System.Windows.Forms.ToolStrip()
        Me.lblTimerTasks = New System.Windows.Forms.ToolStripLabel()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenueStrip.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.tabBackup.SuspendLayout()
        Me.tabCall.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.gridBackupBatches, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMnuStripBatches.SuspendLayout()
        Me.tsHeaderFiles.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.cMnuStripFavorits.SuspendLayout()
        Me.tabCfgPath.SuspendLayout()
        Me.grpSpecPath.SuspendLayout()
        Me.grpBackupData.SuspendLayout()
        CType(Me.gridBackupProgs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMnuStripBackupEntrys.SuspendLayout()
        Me.grpNetPath.SuspendLayout()
        Me.grpLocalPath.SuspendLayout()
        Me.tabCfgTime.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.grpTimeManageInput.SuspendLayout()
        Me.grpWeekly.SuspendLayout()
        Me.grpIntervall.SuspendLayout()
        Me.grpDaily.SuspendLayout()
        Me.grpMonthly.SuspendLayout()
        CType(Me.nupMonthly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridTimerTasks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMnuStripTasks.SuspendLayout()
        Me.tsTimerTasks.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenueStrip
        '
        Me.MenueStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenueStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuEdit, Me.mnuRefresh, Me.mnuExit})
        Me.MenueStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenueStrip.Name = "MenueStrip"
        Me.MenueStrip.Size = New System.Drawing.Size(952, 24)
        Me.MenueStrip.TabIndex = 0
        Me.MenueStrip.Text = "MenuStrip1"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCallBackupPrg, Me.mnuCallWindowsTaskManager, Me.mnuCallWindowsEventViewer, Me.ToolStripSeparator3, Me.mnuWriteConfig, Me.ToolStripSeparator5, Me.mnuNewBatch, Me.mnuCallBatch, Me.mnuDelete, Me.ToolStripSeparator1, Me.mnuVersion})
        Me.mnuData.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuCallBackupPrg
        '
        Me.mnuCallBackupPrg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuCallBackupPrg.Name = "mnuCallBackupPrg"
        Me.mnuCallBackupPrg.Size = New System.Drawing.Size(197, 22)
        Me.mnuCallBackupPrg.Text = "Start Backupprogramm"
        '
        'mnuCallWindowsTaskManager
        '
        Me.mnuCallWindowsTaskManager.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuCallWindowsTaskManager.Name = "mnuCallWindowsTaskManager"
        Me.mnuCallWindowsTaskManager.Size = New System.Drawing.Size(197, 22)
        Me.mnuCallWindowsTaskManager.Text = "WindowsTaskManager"
        '
        'mnuCallWindowsEventViewer
        '
        Me.mnuCallWindowsEventViewer.Name = "mnuCallWindowsEventViewer"
        Me.mnuCallWindowsEventViewer.Size = New System.Drawing.Size(197, 22)
        Me.mnuCallWindowsEventViewer.Text = "Windows EventViewer"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(194, 6)
        '
        'mnuWriteConfig
        '
        Me.mnuWriteConfig.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuWriteConfig.Name = "mnuWriteConfig"
        Me.mnuWriteConfig.Size = New System.Drawing.Size(197, 22)
        Me.mnuWriteConfig.Text = "Schreibe Konfiguration"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(194, 6)
        '
        'mnuNewBatch
        '
        Me.mnuNewBatch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuNewBatch.Name = "mnuNewBatch"
        Me.mnuNewBatch.Size = New System.Drawing.Size(197, 22)
        Me.mnuNewBatch.Text = "Neues Batch erstellen"
        '
        'mnuCallBatch
        '
        Me.mnuCallBatch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuCallBatch.Name = "mnuCallBatch"
        Me.mnuCallBatch.Size = New System.Drawing.Size(197, 22)
        Me.mnuCallBatch.Text = "Batch ausführen"
        '
        'mnuDelete
        '
        Me.mnuDelete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(197, 22)
        Me.mnuDelete.Text = "Lösche Batch"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(194, 6)
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(197, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.Image = CType(resources.GetObject("mnuSubVersion.Image"), System.Drawing.Image)
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(136, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditBatch, Me.mnuEditBefehlsCmd, Me.mnuDeleteBatch, Me.ToolStripSeparator4, Me.mnuSetLocalBAKPath, Me.mnuSetNetBAKPath, Me.ToolStripSeparator8, Me.mnuTakeProjPath})
        Me.mnuEdit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(75, 20)
        Me.mnuEdit.Text = "Bearbeiten"
        '
        'mnuEditBatch
        '
        Me.mnuEditBatch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditBatch.Name = "mnuEditBatch"
        Me.mnuEditBatch.Size = New System.Drawing.Size(265, 22)
        Me.mnuEditBatch.Text = "Bearbeite Batch"
        '
        'mnuEditBefehlsCmd
        '
        Me.mnuEditBefehlsCmd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEditBefehlsCmd.Name = "mnuEditBefehlsCmd"
        Me.mnuEditBefehlsCmd.Size = New System.Drawing.Size(265, 22)
        Me.mnuEditBefehlsCmd.Text = "Bearbeite Batchbefehl"
        '
        'mnuDeleteBatch
        '
        Me.mnuDeleteBatch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDeleteBatch.Name = "mnuDeleteBatch"
        Me.mnuDeleteBatch.Size = New System.Drawing.Size(265, 22)
        Me.mnuDeleteBatch.Text = "Lösche Batch"
        Me.mnuDeleteBatch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(262, 6)
        '
        'mnuSetLocalBAKPath
        '
        Me.mnuSetLocalBAKPath.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.mnuSetLocalBAKPath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSetLocalBAKPath.Name = "mnuSetLocalBAKPath"
        Me.mnuSetLocalBAKPath.Size = New System.Drawing.Size(265, 22)
        Me.mnuSetLocalBAKPath.Text = "Setze lokalen Sicherungspfad"
        '
        'mnuSetNetBAKPath
        '
        Me.mnuSetNetBAKPath.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.mnuSetNetBAKPath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSetNetBAKPath.Name = "mnuSetNetBAKPath"
        Me.mnuSetNetBAKPath.Size = New System.Drawing.Size(265, 22)
        Me.mnuSetNetBAKPath.Text = "Setze Netzwerksicherungspfad"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(262, 6)
        '
        'mnuTakeProjPath
        '
        Me.mnuTakeProjPath.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.mnuTakeProjPath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuTakeProjPath.Name = "mnuTakeProjPath"
        Me.mnuTakeProjPath.Size = New System.Drawing.Size(265, 22)
        Me.mnuTakeProjPath.Text = "Übernehme Projekt in Konfiguration"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(87, 20)
        Me.mnuRefresh.Text = "Aktualisieren"
        '
        'mnuExit
        '
        Me.mnuExit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = LOCFRMRESFKEY_EXIT
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 501)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(952, 65)
        Me.Panel1.TabIndex = 1
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.GripMargin = New System.Windows.Forms.Padding(2, 2, 10, 2)
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInfo, Me.progressBar})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 452)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(952, 25)
        Me.ToolStrip2.TabIndex = 5
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'lblInfo
        '
        Me.lblInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblInfo.Image = CType(resources.GetObject("lblInfo.Image"), System.Drawing.Image)
        Me.lblInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(48, 22)
        Me.lblInfo.Text = "Info"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'progressBar
        '
        Me.progressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.progressBar.AutoSize = False
        Me.progressBar.Margin = New System.Windows.Forms.Padding(1, 2, 10, 1)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(100, 17)
        Me.progressBar.Visible = False
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslActProjText, Me.tslActProjName, Me.ToolStripStatusLabel1, Me.tsTakeProjPath, Me.ToolStripStatusLabel2})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 24)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(952, 42)
        Me.StatusStrip2.SizingGrip = False
        Me.StatusStrip2.TabIndex = 6
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'tslActProjText
        '
        Me.tslActProjText.Name = "tslActProjText"
        Me.tslActProjText.Size = New System.Drawing.Size(82, 37)
        Me.tslActProjText.Text = "actual Project:"
        Me.tslActProjText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tslActProjName
        '
        Me.tslActProjName.BackColor = System.Drawing.Color.White
        Me.tslActProjName.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.tslActProjName.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.tslActProjName.Image = CType(resources.GetObject("tslActProjName.Image"), System.Drawing.Image)
        Me.tslActProjName.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tslActProjName.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tslActProjName.Name = "tslActProjName"
        Me.tslActProjName.Size = New System.Drawing.Size(813, 37)
        Me.tslActProjName.Spring = True
        Me.tslActProjName.Text = "actProjName"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 37)
        '
        'tsTakeProjPath
        '
        Me.tsTakeProjPath.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTakeProjPath.Image = CType(resources.GetObject("tsTakeProjPath.Image"), System.Drawing.Image)
        Me.tsTakeProjPath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsTakeProjPath.Margin = New System.Windows.Forms.Padding(5)
        Me.tsTakeProjPath.Name = "tsTakeProjPath"
        Me.tsTakeProjPath.Size = New System.Drawing.Size(32, 32)
        Me.tsTakeProjPath.Text = "ToolStripStatusLabel2"
        Me.tsTakeProjPath.ToolTipText = "Get projectnumber from pathname"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 37)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 66)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tabBackup)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(952, 386)
        Me.SplitContainer1.SplitterDistance = 257
        Me.SplitContainer1.TabIndex = 7
        '
        'tabBackup
        '
        Me.tabBackup.AllwaysAllTabPages = False
        Me.tabBackup.Controls.Add(Me.tabFavorite)
        Me.tabBackup.Controls.Add(Me.tabCall)
        Me.tabBackup.Controls.Add(Me.tabCfgPath)
        Me.tabBackup.Controls.Add(Me.tabCfgTime)
        Me.tabBackup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabBackup.Location = New System.Drawing.Point(0, 0)
        Me.tabBackup.Name = "tabBackup"
        Me.tabBackup.SelectedIndex = 0
        Me.tabBackup.Size = New System.Drawing.Size(952, 386)
        Me.tabBackup.TabIndex = 0
        '
        'tabFavorite
        '
        Me.tabFavorite.Location = New System.Drawing.Point(4, 22)
        Me.tabFavorite.Name = "tabFavorite"
        Me.tabFavorite.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFavorite.Size = New System.Drawing.Size(944, 360)
        Me.tabFavorite.TabIndex = 3
        Me.tabFavorite.Text = "Favoriten"
        Me.tabFavorite.UseVisualStyleBackColor = True
        '
        'tabCall
        '
        Me.tabCall.BackColor = System.Drawing.SystemColors.Control
        Me.tabCall.Controls.Add(Me.SplitContainer2)
        Me.tabCall.Location = New System.Drawing.Point(4, 22)
        Me.tabCall.Name = "tabCall"
        Me.tabCall.Size = New System.Drawing.Size(944, 360)
        Me.tabCall.TabIndex = 2
        Me.tabCall.Text = "Call"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.gridBackupBatches)
        Me.SplitContainer2.Panel1.Controls.Add(Me.tsHeaderFiles)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.SystemColors.Info
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer2.Size = New System.Drawing.Size(944, 360)
        Me.SplitContainer2.SplitterDistance = 313
        Me.SplitContainer2.TabIndex = 0
        '
        'gridBackupBatches
        '
        Me.gridBackupBatches.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridBackupBatches.ContextMenuStrip = Me.cMnuStripBatches
        Me.gridBackupBatches.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridBackupBatches.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridBackupBatches.Images.Add(CType(resources.GetObject("gridBackupBatches.Images"), System.Drawing.Image))
        Me.gridBackupBatches.Location = New System.Drawing.Point(0, 25)
        Me.gridBackupBatches.Margin = New System.Windows.Forms.Padding(2)
        Me.gridBackupBatches.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBackupBatches.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBackupBatches.Name = "gridBackupBatches"
        Me.gridBackupBatches.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBackupBatches.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBackupBatches.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBackupBatches.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridBackupBatches.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridBackupBatches.PrintInfo.PageSettings = CType(resources.GetObject("gridBackupBatches.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBackupBatches.RecordSelectorWidth = 16
        Me.gridBackupBatches.Size = New System.Drawing.Size(313, 335)
        Me.gridBackupBatches.TabIndex = 7
        Me.gridBackupBatches.Text = "C1TrueDBGrid1"
        Me.gridBackupBatches.UseCompatibleTextRendering = False
        Me.gridBackupBatches.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
        Me.gridBackupBatches.PropBag = resources.GetString("gridBackupBatches.PropBag")
        '
        'cMnuStripBatches
        '
        Me.cMnuStripBatches.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuStripBatches.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuNewBatch, Me.cMnuEditBatch, Me.cMnuEditBefehlsCfg, Me.cMnuDelete, Me.cMnuAddQuickCall, Me.cMnuCallBatch, Me.cMnuToggleExpand})
        Me.cMnuStripBatches.Name = "cMnuStripBatches"
        Me.cMnuStripBatches.Size = New System.Drawing.Size(204, 158)
        '
        'cMnuNewBatch
        '
        Me.cMnuNewBatch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuNewBatch.Name = "cMnuNewBatch"
        Me.cMnuNewBatch.Size = New System.Drawing.Size(203, 22)
        Me.cMnuNewBatch.Text = "Neues Batch"
        '
        'cMnuEditBatch
        '
        Me.cMnuEditBatch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuEditBatch.Name = "cMnuEditBatch"
        Me.cMnuEditBatch.Size = New System.Drawing.Size(203, 22)
        Me.cMnuEditBatch.Text = "Bearbeite Batchaufruf"
        '
        'cMnuEditBefehlsCfg
        '
        Me.cMnuEditBefehlsCfg.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuEditBefehlsCfg.Name = "cMnuEditBefehlsCfg"
        Me.cMnuEditBefehlsCfg.Size = New System.Drawing.Size(203, 22)
        Me.cMnuEditBefehlsCfg.Text = "Bearbeite Batchbefehl"
        '
        'cMnuDelete
        '
        Me.cMnuDelete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuDelete.Name = "cMnuDelete"
        Me.cMnuDelete.Size = New System.Drawing.Size(203, 22)
        Me.cMnuDelete.Text = "Lösche Batch"
        '
        'cMnuAddQuickCall
        '
        Me.cMnuAddQuickCall.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuAddQuickCall.Name = "cMnuAddQuickCall"
        Me.cMnuAddQuickCall.Size = New System.Drawing.Size(203, 22)
        Me.cMnuAddQuickCall.Text = "Zu Favoriten hinzufügen"
        '
        'cMnuCallBatch
        '
        Me.cMnuCallBatch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuCallBatch.Name = "cMnuCallBatch"
        Me.cMnuCallBatch.Size = New System.Drawing.Size(203, 22)
        Me.cMnuCallBatch.Text = "Batch ausführen"
        '
        'cMnuToggleExpand
        '
        Me.cMnuToggleExpand.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuToggleExpand.Name = "cMnuToggleExpand"
        Me.cMnuToggleExpand.Size = New System.Drawing.Size(203, 22)
        Me.cMnuToggleExpand.Text = "Wechsel Unteransicht"
        '
        'tsHeaderFiles
        '
        Me.tsHeaderFiles.BackColor = System.Drawing.Color.LightSkyBlue
        Me.tsHeaderFiles.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsHeaderFiles.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblFileHeader})
        Me.tsHeaderFiles.Location = New System.Drawing.Point(0, 0)
        Me.tsHeaderFiles.Name = "tsHeaderFiles"
        Me.tsHeaderFiles.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsHeaderFiles.Size = New System.Drawing.Size(313, 25)
        Me.tsHeaderFiles.TabIndex = 0
        Me.tsHeaderFiles.Text = "ToolStrip1"
        '
        'lblFileHeader
        '
        Me.lblFileHeader.Name = "lblFileHeader"
        Me.lblFileHeader.Size = New System.Drawing.Size(87, 22)
        Me.lblFileHeader.Text = "BackupBatches"
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.lvBackupInfo)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer5.Panel2.Controls.Add(Me.grpFavorites)
        Me.SplitContainer5.Panel2MinSize = 100
        Me.SplitContainer5.Size = New System.Drawing.Size(627, 360)
        Me.SplitContainer5.SplitterDistance = 363
        Me.SplitContainer5.TabIndex = 14
        '
        'lvBackupInfo
        '
        Me.lvBackupInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lvBackupInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTxtHeader, Me.colTxtInfo})
        Me.lvBackupInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvBackupInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvBackupInfo.GridLines = True
        ListViewGroup1.Header = "BackupBatch"
        ListViewGroup1.Name = "BackupBatch"
        Me.lvBackupInfo.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
        Me.lvBackupInfo.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvBackupInfo.Location = New System.Drawing.Point(0, 0)
        Me.lvBackupInfo.Margin = New System.Windows.Forms.Padding(15)
        Me.lvBackupInfo.MultiSelect = False
        Me.lvBackupInfo.Name = "lvBackupInfo"
        Me.lvBackupInfo.Size = New System.Drawing.Size(363, 360)
        Me.lvBackupInfo.TabIndex = 20
        Me.lvBackupInfo.TabStop = False
        Me.lvBackupInfo.UseCompatibleStateImageBehavior = False
        Me.lvBackupInfo.View = System.Windows.Forms.View.Details
        '
        'colTxtHeader
        '
        Me.colTxtHeader.Text = ""
        '
        'colTxtInfo
        '
        Me.colTxtInfo.Text = ""
        '
        'grpFavorites
        '
        Me.grpFavorites.ContextMenuStrip = Me.cMnuStripFavorits
        Me.grpFavorites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpFavorites.Location = New System.Drawing.Point(0, 0)
        Me.grpFavorites.Name = "grpFavorites"
        Me.grpFavorites.Size = New System.Drawing.Size(260, 360)
        Me.grpFavorites.TabIndex = 0
        Me.grpFavorites.TabStop = False
        Me.grpFavorites.Text = "Favoriten"
        '
        'cMnuStripFavorits
        '
        Me.cMnuStripFavorits.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuStripFavorits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuDelQuickCall})
        Me.cMnuStripFavorits.Name = "ContextMenuStrip1"
        Me.cMnuStripFavorits.Size = New System.Drawing.Size(155, 30)
        '
        'cMnuDelQuickCall
        '
        Me.cMnuDelQuickCall.Image = CType(resources.GetObject("cMnuDelQuickCall.Image"), System.Drawing.Image)
        Me.cMnuDelQuickCall.Name = "cMnuDelQuickCall"
        Me.cMnuDelQuickCall.Size = New System.Drawing.Size(154, 26)
        Me.cMnuDelQuickCall.Text = "Lösche Favorit"
        '
        'tabCfgPath
        '
        Me.tabCfgPath.BackColor = System.Drawing.SystemColors.Control
        Me.tabCfgPath.Controls.Add(Me.grpSpecPath)
        Me.tabCfgPath.Controls.Add(Me.grpBackupData)
        Me.tabCfgPath.Controls.Add(Me.grpNetPath)
        Me.tabCfgPath.Controls.Add(Me.grpLocalPath)
        Me.tabCfgPath.Location = New System.Drawing.Point(4, 22)
        Me.tabCfgPath.Name = "tabCfgPath"
        Me.tabCfgPath.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCfgPath.Size = New System.Drawing.Size(944, 360)
        Me.tabCfgPath.TabIndex = 0
        Me.tabCfgPath.Text = "Config"
        '
        'grpSpecPath
        '
        Me.grpSpecPath.Controls.Add(Me.txtSpecPath)
        Me.grpSpecPath.Controls.Add(Me.btnGetSpecPath)
        Me.grpSpecPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSpecPath.Location = New System.Drawing.Point(8, 328)
        Me.grpSpecPath.Name = "grpSpecPath"
        Me.grpSpecPath.Size = New System.Drawing.Size(748, 60)
        Me.grpSpecPath.TabIndex = 3
        Me.grpSpecPath.TabStop = False
        Me.grpSpecPath.Text = "Spezialpfad"
        '
        'txtSpecPath
        '
        Me.txtSpecPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSpecPath.Location = New System.Drawing.Point(172, 19)
        Me.txtSpecPath.Name = "txtSpecPath"
        Me.txtSpecPath.Size = New System.Drawing.Size(553, 26)
        Me.txtSpecPath.TabIndex = 2
        '
        'btnGetSpecPath
        '
        Me.btnGetSpecPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetSpecPath.Location = New System.Drawing.Point(9, 19)
        Me.btnGetSpecPath.Name = "btnGetSpecPath"
        Me.btnGetSpecPath.Size = New System.Drawing.Size(115, 28)
        Me.btnGetSpecPath.TabIndex = 0
        Me.btnGetSpecPath.Text = "Setzen"
        Me.btnGetSpecPath.UseVisualStyleBackColor = True
        '
        'grpBackupData
        '
        Me.grpBackupData.Controls.Add(Me.gridBackupProgs)
        Me.grpBackupData.Controls.Add(Me.lblBatchPath)
        Me.grpBackupData.Controls.Add(Me.txtBatchPath)
        Me.grpBackupData.Controls.Add(Me.btnGetProjNumber)
        Me.grpBackupData.Controls.Add(Me.lblBackupProgs)
        Me.grpBackupData.Controls.Add(Me.txtProjNumber)
        Me.grpBackupData.Controls.Add(Me.lblProjNumber)
        Me.grpBackupData.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBackupData.Location = New System.Drawing.Point(8, 6)
        Me.grpBackupData.Name = "grpBackupData"
        Me.grpBackupData.Size = New System.Drawing.Size(748, 184)
        Me.grpBackupData.TabIndex = 2
        Me.grpBackupData.TabStop = False
        Me.grpBackupData.Text = "Backup "
        '
        'gridBackupProgs
        '
        Me.gridBackupProgs.AllowColMove = False
        Me.gridBackupProgs.AllowColSelect = False
        Me.gridBackupProgs.AllowFilter = False
        Me.gridBackupProgs.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridBackupProgs.AllowUpdate = False
        Me.gridBackupProgs.AllowUpdateOnBlur = False
        Me.gridBackupProgs.AlternatingRows = True
        Me.gridBackupProgs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridBackupProgs.CaptionHeight = 17
        Me.gridBackupProgs.ContextMenuStrip = Me.cMnuStripBackupEntrys
        Me.gridBackupProgs.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridBackupProgs.Images.Add(CType(resources.GetObject("gridBackupProgs.Images"), System.Drawing.Image))
        Me.gridBackupProgs.Location = New System.Drawing.Point(172, 55)
        Me.gridBackupProgs.Margin = New System.Windows.Forms.Padding(2)
        Me.gridBackupProgs.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBackupProgs.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBackupProgs.Name = "gridBackupProgs"
        Me.gridBackupProgs.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBackupProgs.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBackupProgs.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBackupProgs.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridBackupProgs.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridBackupProgs.PrintInfo.PageSettings = CType(resources.GetObject("gridBackupProgs.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBackupProgs.RecordSelectorWidth = 16
        Me.gridBackupProgs.RowHeight = 20
        Me.gridBackupProgs.Size = New System.Drawing.Size(552, 80)
        Me.gridBackupProgs.TabIndex = 5
        Me.gridBackupProgs.Text = "C1TrueDBGrid1"
        Me.gridBackupProgs.UseCompatibleTextRendering = False
        Me.gridBackupProgs.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
        Me.gridBackupProgs.PropBag = resources.GetString("gridBackupProgs.PropBag")
        '
        'cMnuStripBackupEntrys
        '
        Me.cMnuStripBackupEntrys.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuStripBackupEntrys.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuNewBAKProg, Me.cMnuEditBAKProg, Me.cMnuDeleteBAKProg})
        Me.cMnuStripBackupEntrys.Name = "ContextMenuStrip2"
        Me.cMnuStripBackupEntrys.Size = New System.Drawing.Size(207, 82)
        '
        'cMnuNewBAKProg
        '
        Me.cMnuNewBAKProg.Image = CType(resources.GetObject("cMnuNewBAKProg.Image"), System.Drawing.Image)
        Me.cMnuNewBAKProg.Name = "cMnuNewBAKProg"
        Me.cMnuNewBAKProg.Size = New System.Drawing.Size(206, 26)
        Me.cMnuNewBAKProg.Text = "Neuer Backupeintrag"
        Me.cMnuNewBAKProg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuEditBAKProg
        '
        Me.cMnuEditBAKProg.Image = CType(resources.GetObject("cMnuEditBAKProg.Image"), System.Drawing.Image)
        Me.cMnuEditBAKProg.Name = "cMnuEditBAKProg"
        Me.cMnuEditBAKProg.Size = New System.Drawing.Size(206, 26)
        Me.cMnuEditBAKProg.Text = "Bearbeite Backupeintrag"
        Me.cMnuEditBAKProg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuDeleteBAKProg
        '
        Me.cMnuDeleteBAKProg.Image = CType(resources.GetObject("cMnuDeleteBAKProg.Image"), System.Drawing.Image)
        Me.cMnuDeleteBAKProg.Name = "cMnuDeleteBAKProg"
        Me.cMnuDeleteBAKProg.Size = New System.Drawing.Size(206, 26)
        Me.cMnuDeleteBAKProg.Text = "Lösche Backupeintrag"
        Me.cMnuDeleteBAKProg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBatchPath
        '
        Me.lblBatchPath.AutoSize = True
        Me.lblBatchPath.Location = New System.Drawing.Point(12, 155)
        Me.lblBatchPath.Name = "lblBatchPath"
        Me.lblBatchPath.Size = New System.Drawing.Size(72, 17)
        Me.lblBatchPath.TabIndex = 12
        Me.lblBatchPath.Text = "Batchpfad"
        '
        'txtBatchPath
        '
        Me.txtBatchPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBatchPath.Location = New System.Drawing.Point(172, 152)
        Me.txtBatchPath.Name = "txtBatchPath"
        Me.txtBatchPath.Size = New System.Drawing.Size(555, 26)
        Me.txtBatchPath.TabIndex = 11
        '
        'btnGetProjNumber
        '
        Me.btnGetProjNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetProjNumber.Location = New System.Drawing.Point(445, 22)
        Me.btnGetProjNumber.Name = "btnGetProjNumber"
        Me.btnGetProjNumber.Size = New System.Drawing.Size(279, 28)
        Me.btnGetProjNumber.TabIndex = 9
        Me.btnGetProjNumber.Text = "Setze Projektnummer aus Projektpfad"
        Me.btnGetProjNumber.UseVisualStyleBackColor = True
        '
        'lblBackupProgs
        '
        Me.lblBackupProgs.AutoSize = True
        Me.lblBackupProgs.Location = New System.Drawing.Point(8, 55)
        Me.lblBackupProgs.Name = "lblBackupProgs"
        Me.lblBackupProgs.Size = New System.Drawing.Size(127, 17)
        Me.lblBackupProgs.TabIndex = 8
        Me.lblBackupProgs.Text = "Backupprogramme"
        '
        'txtProjNumber
        '
        Me.txtProjNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProjNumber.Location = New System.Drawing.Point(172, 24)
        Me.txtProjNumber.Name = "txtProjNumber"
        Me.txtProjNumber.Size = New System.Drawing.Size(250, 26)
        Me.txtProjNumber.TabIndex = 1
        '
        'lblProjNumber
        '
        Me.lblProjNumber.AutoSize = True
        Me.lblProjNumber.Location = New System.Drawing.Point(8, 27)
        Me.lblProjNumber.Name = "lblProjNumber"
        Me.lblProjNumber.Size = New System.Drawing.Size(103, 17)
        Me.lblProjNumber.TabIndex = 0
        Me.lblProjNumber.Text = "Projektnummer"
        '
        'grpNetPath
        '
        Me.grpNetPath.Controls.Add(Me.txtNetPath)
        Me.grpNetPath.Controls.Add(Me.btnGetNetPath)
        Me.grpNetPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpNetPath.Location = New System.Drawing.Point(8, 262)
        Me.grpNetPath.Name = "grpNetPath"
        Me.grpNetPath.Size = New System.Drawing.Size(748, 60)
        Me.grpNetPath.TabIndex = 1
        Me.grpNetPath.TabStop = False
        Me.grpNetPath.Text = "Netzwerkpfad"
        '
        'txtNetPath
        '
        Me.txtNetPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNetPath.Location = New System.Drawing.Point(172, 19)
        Me.txtNetPath.Name = "txtNetPath"
        Me.txtNetPath.Size = New System.Drawing.Size(553, 26)
        Me.txtNetPath.TabIndex = 2
        '
        'btnGetNetPath
        '
        Me.btnGetNetPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetNetPath.Location = New System.Drawing.Point(9, 19)
        Me.btnGetNetPath.Name = "btnGetNetPath"
        Me.btnGetNetPath.Size = New System.Drawing.Size(115, 28)
        Me.btnGetNetPath.TabIndex = 0
        Me.btnGetNetPath.Text = "Setzen"
        Me.btnGetNetPath.UseVisualStyleBackColor = True
        '
        'grpLocalPath
        '
        Me.grpLocalPath.Controls.Add(Me.btnGetLocalPath)
        Me.grpLocalPath.Controls.Add(Me.txtLocalPath)
        Me.grpLocalPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpLocalPath.Location = New System.Drawing.Point(8, 196)
        Me.grpLocalPath.Name = "grpLocalPath"
        Me.grpLocalPath.Size = New System.Drawing.Size(748, 60)
        Me.grpLocalPath.TabIndex = 0
        Me.grpLocalPath.TabStop = False
        Me.grpLocalPath.Text = "Lokaler Pfad"
        '
        'btnGetLocalPath
        '
        Me.btnGetLocalPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetLocalPath.Location = New System.Drawing.Point(13, 19)
        Me.btnGetLocalPath.Name = "btnGetLocalPath"
        Me.btnGetLocalPath.Size = New System.Drawing.Size(113, 28)
        Me.btnGetLocalPath.TabIndex = 3
        Me.btnGetLocalPath.Text = "Setzen"
        Me.btnGetLocalPath.UseVisualStyleBackColor = True
        '
        'txtLocalPath
        '
        Me.txtLocalPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLocalPath.Location = New System.Drawing.Point(172, 19)
        Me.txtLocalPath.Name = "txtLocalPath"
        Me.txtLocalPath.Size = New System.Drawing.Size(555, 26)
        Me.txtLocalPath.TabIndex = 0
        '
        'tabCfgTime
        '
        Me.tabCfgTime.BackColor = System.Drawing.SystemColors.Control
        Me.tabCfgTime.Controls.Add(Me.SplitContainer3)
        Me.tabCfgTime.Location = New System.Drawing.Point(4, 22)
        Me.tabCfgTime.Name = "tabCfgTime"
        Me.tabCfgTime.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCfgTime.Size = New System.Drawing.Size(944, 360)
        Me.tabCfgTime.TabIndex = 1
        Me.tabCfgTime.Text = "TimeManagement"
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer4)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.gridTimerTasks)
        Me.SplitContainer3.Panel2.Controls.Add(Me.tsTimerTasks)
        Me.SplitContainer3.Size = New System.Drawing.Size(938, 354)
        Me.SplitContainer3.SplitterDistance = 245
        Me.SplitContainer3.TabIndex = 6
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.grpTimeManageInput)
        Me.SplitContainer4.Panel2.Controls.Add(Me.btnWriteToScheduler)
        Me.SplitContainer4.Size = New System.Drawing.Size(938, 245)
        Me.SplitContainer4.SplitterDistance = 181
        Me.SplitContainer4.TabIndex = 0
        '
        'grpTimeManageInput
        '
        Me.grpTimeManageInput.Controls.Add(Me.cmbTaskRunAs)
        Me.grpTimeManageInput.Controls.Add(Me.lblTaskName)
        Me.grpTimeManageInput.Controls.Add(Me.grpWeekly)
        Me.grpTimeManageInput.Controls.Add(Me.txtTaskName)
        Me.grpTimeManageInput.Controls.Add(Me.grpIntervall)
        Me.grpTimeManageInput.Controls.Add(Me.grpDaily)
        Me.grpTimeManageInput.Controls.Add(Me.grpMonthly)
        Me.grpTimeManageInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTimeManageInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpTimeManageInput.Location = New System.Drawing.Point(0, 0)
        Me.grpTimeManageInput.Name = "grpTimeManageInput"
        Me.grpTimeManageInput.Size = New System.Drawing.Size(753, 197)
        Me.grpTimeManageInput.TabIndex = 7
        Me.grpTimeManageInput.TabStop = False
        Me.grpTimeManageInput.Text = "Zeitvorgaben"
        '
        'cmbTaskRunAs
        '
        Me.cmbTaskRunAs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTaskRunAs.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTaskRunAs.FormattingEnabled = True
        Me.cmbTaskRunAs.Location = New System.Drawing.Point(544, 23)
        Me.cmbTaskRunAs.Name = "cmbTaskRunAs"
        Me.cmbTaskRunAs.Size = New System.Drawing.Size(314, 24)
        Me.cmbTaskRunAs.TabIndex = 7
        '
        'lblTaskName
        '
        Me.lblTaskName.AutoSize = True
        Me.lblTaskName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskName.Location = New System.Drawing.Point(10, 26)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(157, 20)
        Me.lblTaskName.TabIndex = 6
        Me.lblTaskName.Text = "Zeittaskbezeichnung"
        '
        'grpWeekly
        '
        Me.grpWeekly.Controls.Add(Me.lblTimeWeeklyAt)
        Me.grpWeekly.Controls.Add(Me.chkSunday)
        Me.grpWeekly.Controls.Add(Me.chkFriday)
        Me.grpWeekly.Controls.Add(Me.chkWednesday)
        Me.grpWeekly.Controls.Add(Me.chkSaturday)
        Me.grpWeekly.Controls.Add(Me.chkThursday)
        Me.grpWeekly.Controls.Add(Me.chkTuesday)
        Me.grpWeekly.Controls.Add(Me.chkMonday)
        Me.grpWeekly.Controls.Add(Me.dtpWeekly)
        Me.grpWeekly.Location = New System.Drawing.Point(14, 175)
        Me.grpWeekly.Name = "grpWeekly"
        Me.grpWeekly.Size = New System.Drawing.Size(700, 76)
        Me.grpWeekly.TabIndex = 3
        Me.grpWeekly.TabStop = False
        Me.grpWeekly.Text = "Wöchentlich"
        '
        'lblTimeWeeklyAt
        '
        Me.lblTimeWeeklyAt.AutoSize = True
        Me.lblTimeWeeklyAt.Location = New System.Drawing.Point(19, 46)
        Me.lblTimeWeeklyAt.Name = "lblTimeWeeklyAt"
        Me.lblTimeWeeklyAt.Size = New System.Drawing.Size(38, 20)
        Me.lblTimeWeeklyAt.TabIndex = 11
        Me.lblTimeWeeklyAt.Text = "Um:"
        '
        'chkSunday
        '
        Me.chkSunday.AutoSize = True
        Me.chkSunday.Location = New System.Drawing.Point(619, 19)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(89, 24)
        Me.chkSunday.TabIndex = 10
        Me.chkSunday.Text = "Sonntag"
        Me.chkSunday.UseVisualStyleBackColor = True
        '
        'chkFriday
        '
        Me.chkFriday.AutoSize = True
        Me.chkFriday.Location = New System.Drawing.Point(427, 19)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(78, 24)
        Me.chkFriday.TabIndex = 9
        Me.chkFriday.Text = "Freitag"
        Me.chkFriday.UseVisualStyleBackColor = True
        '
        'chkWednesday
        '
        Me.chkWednesday.AutoSize = True
        Me.chkWednesday.Location = New System.Drawing.Point(220, 19)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(91, 24)
        Me.chkWednesday.TabIndex = 8
        Me.chkWednesday.Text = "Mittwoch"
        Me.chkWednesday.UseVisualStyleBackColor = True
        '
        'chkSaturday
        '
        Me.chkSaturday.AutoSize = True
        Me.chkSaturday.Location = New System.Drawing.Point(519, 19)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(92, 24)
        Me.chkSaturday.TabIndex = 7
        Me.chkSaturday.Text = "Samstag"
        Me.chkSaturday.UseVisualStyleBackColor = True
        '
        'chkThursday
        '
        Me.chkThursday.AutoSize = True
        Me.chkThursday.Location = New System.Drawing.Point(320, 19)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(112, 24)
        Me.chkThursday.TabIndex = 6
        Me.chkThursday.Text = "Donnerstag"
        Me.chkThursday.UseVisualStyleBackColor = True
        '
        'chkTuesday
        '
        Me.chkTuesday.AutoSize = True
        Me.chkTuesday.Location = New System.Drawing.Point(120, 19)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(92, 24)
        Me.chkTuesday.TabIndex = 5
        Me.chkTuesday.Text = "Dienstag"
        Me.chkTuesday.UseVisualStyleBackColor = True
        '
        'chkMonday
        '
        Me.chkMonday.AutoSize = True
        Me.chkMonday.Location = New System.Drawing.Point(20, 19)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(86, 24)
        Me.chkMonday.TabIndex = 4
        Me.chkMonday.Text = "Montag "
        Me.chkMonday.UseVisualStyleBackColor = True
        '
        'dtpWeekly
        '
        Me.dtpWeekly.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpWeekly.Location = New System.Drawing.Point(55, 42)
        Me.dtpWeekly.Name = "dtpWeekly"
        Me.dtpWeekly.ShowUpDown = True
        Me.dtpWeekly.Size = New System.Drawing.Size(79, 26)
        Me.dtpWeekly.TabIndex = 3
        '
        'txtTaskName
        '
        Me.txtTaskName.Location = New System.Drawing.Point(195, 23)
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.Size = New System.Drawing.Size(337, 26)
        Me.txtTaskName.TabIndex = 5
        '
        'grpIntervall
        '
        Me.grpIntervall.Controls.Add(Me.rbMonthly)
        Me.grpIntervall.Controls.Add(Me.rbWeekly)
        Me.grpIntervall.Controls.Add(Me.rbDaily)
        Me.grpIntervall.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpIntervall.Location = New System.Drawing.Point(13, 49)
        Me.grpIntervall.Name = "grpIntervall"
        Me.grpIntervall.Size = New System.Drawing.Size(439, 53)
        Me.grpIntervall.TabIndex = 0
        Me.grpIntervall.TabStop = False
        Me.grpIntervall.Text = "Intervall"
        '
        'rbMonthly
        '
        Me.rbMonthly.AutoSize = True
        Me.rbMonthly.Location = New System.Drawing.Point(290, 21)
        Me.rbMonthly.Name = "rbMonthly"
        Me.rbMonthly.Size = New System.Drawing.Size(95, 24)
        Me.rbMonthly.TabIndex = 2
        Me.rbMonthly.Text = "monatlich"
        Me.rbMonthly.UseVisualStyleBackColor = True
        '
        'rbWeekly
        '
        Me.rbWeekly.AutoSize = True
        Me.rbWeekly.Location = New System.Drawing.Point(139, 21)
        Me.rbWeekly.Name = "rbWeekly"
        Me.rbWeekly.Size = New System.Drawing.Size(110, 24)
        Me.rbWeekly.TabIndex = 1
        Me.rbWeekly.Text = "wöchentlich"
        Me.rbWeekly.UseVisualStyleBackColor = True
        '
        'rbDaily
        '
        Me.rbDaily.AutoSize = True
        Me.rbDaily.Checked = True
        Me.rbDaily.Location = New System.Drawing.Point(16, 21)
        Me.rbDaily.Name = "rbDaily"
        Me.rbDaily.Size = New System.Drawing.Size(76, 24)
        Me.rbDaily.TabIndex = 0
        Me.rbDaily.TabStop = True
        Me.rbDaily.Text = "tägllich"
        Me.rbDaily.UseVisualStyleBackColor = True
        '
        'grpDaily
        '
        Me.grpDaily.Controls.Add(Me.lblTimeDailyAt)
        Me.grpDaily.Controls.Add(Me.dtpDaily)
        Me.grpDaily.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDaily.Location = New System.Drawing.Point(13, 108)
        Me.grpDaily.Name = "grpDaily"
        Me.grpDaily.Size = New System.Drawing.Size(172, 60)
        Me.grpDaily.TabIndex = 2
        Me.grpDaily.TabStop = False
        Me.grpDaily.Text = "Täglich"
        '
        'lblTimeDailyAt
        '
        Me.lblTimeDailyAt.AutoSize = True
        Me.lblTimeDailyAt.Location = New System.Drawing.Point(10, 23)
        Me.lblTimeDailyAt.Name = "lblTimeDailyAt"
        Me.lblTimeDailyAt.Size = New System.Drawing.Size(38, 20)
        Me.lblTimeDailyAt.TabIndex = 3
        Me.lblTimeDailyAt.Text = "Um:"
        '
        'dtpDaily
        '
        Me.dtpDaily.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpDaily.Location = New System.Drawing.Point(55, 19)
        Me.dtpDaily.Name = "dtpDaily"
        Me.dtpDaily.ShowUpDown = True
        Me.dtpDaily.Size = New System.Drawing.Size(86, 26)
        Me.dtpDaily.TabIndex = 2
        '
        'grpMonthly
        '
        Me.grpMonthly.Controls.Add(Me.lblTimeMonthlyAt)
        Me.grpMonthly.Controls.Add(Me.lblDayAt)
        Me.grpMonthly.Controls.Add(Me.dtpMonthly)
        Me.grpMonthly.Controls.Add(Me.nupMonthly)
        Me.grpMonthly.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMonthly.Location = New System.Drawing.Point(195, 108)
        Me.grpMonthly.Name = "grpMonthly"
        Me.grpMonthly.Size = New System.Drawing.Size(172, 82)
        Me.grpMonthly.TabIndex = 1
        Me.grpMonthly.TabStop = False
        Me.grpMonthly.Text = "Monatlich"
        '
        'lblTimeMonthlyAt
        '
        Me.lblTimeMonthlyAt.AutoSize = True
        Me.lblTimeMonthlyAt.Location = New System.Drawing.Point(10, 51)
        Me.lblTimeMonthlyAt.Name = "lblTimeMonthlyAt"
        Me.lblTimeMonthlyAt.Size = New System.Drawing.Size(38, 20)
        Me.lblTimeMonthlyAt.TabIndex = 3
        Me.lblTimeMonthlyAt.Text = "Um:"
        '
        'lblDayAt
        '
        Me.lblDayAt.AutoSize = True
        Me.lblDayAt.Location = New System.Drawing.Point(10, 21)
        Me.lblDayAt.Name = "lblDayAt"
        Me.lblDayAt.Size = New System.Drawing.Size(37, 20)
        Me.lblDayAt.TabIndex = 2
        Me.lblDayAt.Text = "Am:"
        '
        'dtpMonthly
        '
        Me.dtpMonthly.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpMonthly.Location = New System.Drawing.Point(55, 47)
        Me.dtpMonthly.Name = "dtpMonthly"
        Me.dtpMonthly.ShowUpDown = True
        Me.dtpMonthly.Size = New System.Drawing.Size(84, 26)
        Me.dtpMonthly.TabIndex = 1
        '
        'nupMonthly
        '
        Me.nupMonthly.Location = New System.Drawing.Point(55, 19)
        Me.nupMonthly.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nupMonthly.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupMonthly.Name = "nupMonthly"
        Me.nupMonthly.Size = New System.Drawing.Size(44, 26)
        Me.nupMonthly.TabIndex = 0
        Me.nupMonthly.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnWriteToScheduler
        '
        Me.btnWriteToScheduler.BackColor = System.Drawing.SystemColors.ControlDark
        Me.btnWriteToScheduler.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnWriteToScheduler.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWriteToScheduler.Location = New System.Drawing.Point(0, 197)
        Me.btnWriteToScheduler.Name = "btnWriteToScheduler"
        Me.btnWriteToScheduler.Size = New System.Drawing.Size(753, 48)
        Me.btnWriteToScheduler.TabIndex = 4
        Me.btnWriteToScheduler.Text = "Schreibe Zeittask"
        Me.btnWriteToScheduler.UseVisualStyleBackColor = False
        '
        'gridTimerTasks
        '
        Me.gridTimerTasks.AllowColMove = False
        Me.gridTimerTasks.AllowColSelect = False
        Me.gridTimerTasks.AllowFilter = False
        Me.gridTimerTasks.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridTimerTasks.AllowUpdate = False
        Me.gridTimerTasks.AllowUpdateOnBlur = False
        Me.gridTimerTasks.AlternatingRows = True
        Me.gridTimerTasks.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridTimerTasks.CaptionHeight = 17
        Me.gridTimerTasks.ContextMenuStrip = Me.cMnuStripTasks
        Me.gridTimerTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridTimerTasks.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridTimerTasks.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridTimerTasks.Images.Add(CType(resources.GetObject("gridTimerTasks.Images"), System.Drawing.Image))
        Me.gridTimerTasks.Location = New System.Drawing.Point(0, 25)
        Me.gridTimerTasks.Margin = New System.Windows.Forms.Padding(2)
        Me.gridTimerTasks.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridTimerTasks.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridTimerTasks.Name = "gridTimerTasks"
        Me.gridTimerTasks.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridTimerTasks.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridTimerTasks.PreviewInfo.ZoomFactor = 75.0R
        Me.gridTimerTasks.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridTimerTasks.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridTimerTasks.PrintInfo.PageSettings = CType(resources.GetObject("gridTimerTasks.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridTimerTasks.RecordSelectorWidth = 16
        Me.gridTimerTasks.RowHeight = 15
        Me.gridTimerTasks.Size = New System.Drawing.Size(938, 80)
        Me.gridTimerTasks.TabIndex = 4
        Me.gridTimerTasks.Text = "C1TrueDBGrid1"
        Me.gridTimerTasks.UseCompatibleTextRendering = False
        Me.gridTimerTasks.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
        Me.gridTimerTasks.PropBag = resources.GetString("gridTimerTasks.PropBag")
        '
        'cMnuStripTasks
        '
        Me.cMnuStripTasks.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuStripTasks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuStartTask, Me.cMnuDeleteTask})
        Me.cMnuStripTasks.Name = "ContextMenuStrip2"
        Me.cMnuStripTasks.Size = New System.Drawing.Size(151, 48)
        '
        'cMnuStartTask
        '
        Me.cMnuStartTask.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuStartTask.Name = "cMnuStartTask"
        Me.cMnuStartTask.Size = New System.Drawing.Size(150, 22)
        Me.cMnuStartTask.Text = "Starte Task(s) "
        '
        'cMnuDeleteTask
        '
        Me.cMnuDeleteTask.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cMnuDeleteTask.Name = "cMnuDeleteTask"
        Me.cMnuDeleteTask.Size = New System.Drawing.Size(150, 22)
        Me.cMnuDeleteTask.Text = "Lösche Task(s)"
        '
        'tsTimerTasks
        '
        Me.tsTimerTasks.BackColor = System.Drawing.Color.LightSkyBlue
        Me.tsTimerTasks.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsTimerTasks.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblTimerTasks})
        Me.tsTimerTasks.Location = New System.Drawing.Point(0, 0)
        Me.tsTimerTasks.Name = "tsTimerTasks"
        Me.tsTimerTasks.Size = New System.Drawing.Size(938, 25)
        Me.tsTimerTasks.TabIndex = 0
        '
        'lblTimerTasks
        '
        Me.lblTimerTasks.Name = "lblTimerTasks"
        Me.lblTimerTasks.Size = New System.Drawing.Size(85, 22)
        Me.lblTimerTasks.Text = "Geplante Tasks"
        '
        'lblSPS
        '
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.Location = New System.Drawing.Point(0, 477)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(952, 24)
        Me.lblSPS.TabIndex = 0
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmBackupCfg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(952, 566)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenueStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenueStrip
        Me.Name = "frmBackupCfg"
        Me.Text = "Backupfunktions"
        Me.MenueStrip.ResumeLayout(False)
        Me.MenueStrip.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.tabBackup.ResumeLayout(False)
        Me.tabCall.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.gridBackupBatches, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMnuStripBatches.ResumeLayout(False)
        Me.tsHeaderFiles.ResumeLayout(False)
        Me.tsHeaderFiles.PerformLayout()
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        Me.cMnuStripFavorits.ResumeLayout(False)
        Me.tabCfgPath.ResumeLayout(False)
        Me.grpSpecPath.ResumeLayout(False)
        Me.grpSpecPath.PerformLayout()
        Me.grpBackupData.ResumeLayout(False)
        Me.grpBackupData.PerformLayout()
        CType(Me.gridBackupProgs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMnuStripBackupEntrys.ResumeLayout(False)
        Me.grpNetPath.ResumeLayout(False)
        Me.grpNetPath.PerformLayout()
        Me.grpLocalPath.ResumeLayout(False)
        Me.grpLocalPath.PerformLayout()
        Me.tabCfgTime.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.grpTimeManageInput.ResumeLayout(False)
        Me.grpTimeManageInput.PerformLayout()
        Me.grpWeekly.ResumeLayout(False)
        Me.grpWeekly.PerformLayout()
        Me.grpIntervall.ResumeLayout(False)
        Me.grpIntervall.PerformLayout()
        Me.grpDaily.ResumeLayout(False)
        Me.grpDaily.PerformLayout()
        Me.grpMonthly.ResumeLayout(False)
        Me.grpMonthly.PerformLayout()
        CType(Me.nupMonthly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridTimerTasks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMnuStripTasks.ResumeLayout(False)
        Me.tsTimerTasks.ResumeLayout(False)
        Me.tsTimerTasks.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
