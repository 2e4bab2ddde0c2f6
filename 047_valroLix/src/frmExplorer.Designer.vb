Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExplorer))
        Me.trvVerzeichnis = New System.Windows.Forms.TreeView()
        Me.ImageListWin7 = New System.Windows.Forms.ImageList(Me.components)
        Me.cMnuEditData = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuCopyToProd = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDeleteFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDelelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyToProd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyAllToProd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRelaeaseToProd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptiToProd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetBasePath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetTargetPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowFolders = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFolderUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowSrcPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowTrgPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.lblBack = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stlActualDir = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stlActualCall = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txtFind = New System.Windows.Forms.ToolStripTextBox()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.progressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridProductionFiles = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.UpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.fileBgWorker = New System.ComponentModel.BackgroundWorker()
        Me.ImageListBkhf = New System.Windows.Forms.ImageList(Me.components)
        Me.cMnuEditData.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridProductionFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trvVerzeichnis
        '
        Me.trvVerzeichnis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvVerzeichnis.ImageKey = "FolderClosed"
        Me.trvVerzeichnis.ImageList = Me.ImageListWin7
        Me.trvVerzeichnis.Location = New System.Drawing.Point(0, 0)
        Me.trvVerzeichnis.Name = "trvVerzeichnis"
        Me.trvVerzeichnis.SelectedImageKey = "FolderOpened"
        Me.trvVerzeichnis.ShowNodeToolTips = True
        Me.trvVerzeichnis.Size = New System.Drawing.Size(138, 351)
        Me.trvVerzeichnis.TabIndex = 119
        '
        'ImageListWin7
        '
        Me.ImageListWin7.ImageStream = CType(resources.GetObject("ImageListWin7.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListWin7.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListWin7.Images.SetKeyName(0, "FolderClosed")
        Me.ImageListWin7.Images.SetKeyName(1, "folderopened")
        Me.ImageListWin7.Images.SetKeyName(2, "Unkown")
        Me.ImageListWin7.Images.SetKeyName(3, "NoRootDirectory")
        Me.ImageListWin7.Images.SetKeyName(4, "Removable")
        Me.ImageListWin7.Images.SetKeyName(5, "Fixed")
        Me.ImageListWin7.Images.SetKeyName(6, "CDRom")
        Me.ImageListWin7.Images.SetKeyName(7, "Network")
        Me.ImageListWin7.Images.SetKeyName(8, "Ram")
        '
        'cMnuEditData
        '
        Me.cMnuEditData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuCopyToProd, Me.cMnuDeleteFilter, Me.cMnuDelete, Me.cMnuDelelectAll})
        Me.cMnuEditData.Name = "cMnuEditData"
        Me.cMnuEditData.Size = New System.Drawing.Size(252, 92)
        '
        'cMnuCopyToProd
        '
        Me.cMnuCopyToProd.Name = "cMnuCopyToProd"
        Me.cMnuCopyToProd.Size = New System.Drawing.Size(251, 22)
        Me.cMnuCopyToProd.Text = "Kopiere (Auswahl) zur Produktion"
        '
        'cMnuDeleteFilter
        '
        Me.cMnuDeleteFilter.Name = "cMnuDeleteFilter"
        Me.cMnuDeleteFilter.Size = New System.Drawing.Size(251, 22)
        Me.cMnuDeleteFilter.Text = "Lösche Filteranwahlen"
        '
        'cMnuDelete
        '
        Me.cMnuDelete.Name = "cMnuDelete"
        Me.cMnuDelete.Size = New System.Drawing.Size(251, 22)
        Me.cMnuDelete.Text = "Lösche Datei"
        '
        'cMnuDelelectAll
        '
        Me.cMnuDelelectAll.Name = "cMnuDelelectAll"
        Me.cMnuDelelectAll.Size = New System.Drawing.Size(251, 22)
        Me.cMnuDelelectAll.Text = "Alle abwählen"
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuViewSelection, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(772, 24)
        Me.MenuStrip.TabIndex = 120
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenFile, Me.mnuCopyToProd, Me.mnuCopyAllToProd, Me.mnuRelaeaseToProd, Me.mnuOptiToProd, Me.mnuDelete, Me.mnuVersion})
        Me.mnuFile.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(46, 20)
        Me.mnuFile.Text = "&Datei"
        '
        'mnuOpenFile
        '
        Me.mnuOpenFile.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuOpenFile.ImageTransparentColor = System.Drawing.Color.Black
        Me.mnuOpenFile.Name = "mnuOpenFile"
        Me.mnuOpenFile.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpenFile.Size = New System.Drawing.Size(251, 22)
        Me.mnuOpenFile.Text = "&Öffnen"
        '
        'mnuCopyToProd
        '
        Me.mnuCopyToProd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuCopyToProd.Name = "mnuCopyToProd"
        Me.mnuCopyToProd.Size = New System.Drawing.Size(251, 22)
        Me.mnuCopyToProd.Text = "Kopiere (Auswahl) zur Produktion"
        '
        'mnuCopyAllToProd
        '
        Me.mnuCopyAllToProd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuCopyAllToProd.Name = "mnuCopyAllToProd"
        Me.mnuCopyAllToProd.Size = New System.Drawing.Size(251, 22)
        Me.mnuCopyAllToProd.Text = "Kopiere alle zur Produktion"
        '
        'mnuRelaeaseToProd
        '
        Me.mnuRelaeaseToProd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuRelaeaseToProd.Name = "mnuRelaeaseToProd"
        Me.mnuRelaeaseToProd.Size = New System.Drawing.Size(251, 22)
        Me.mnuRelaeaseToProd.Text = "Freigabe zur Produktion"
        '
        'mnuOptiToProd
        '
        Me.mnuOptiToProd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuOptiToProd.Name = "mnuOptiToProd"
        Me.mnuOptiToProd.Size = New System.Drawing.Size(251, 22)
        Me.mnuOptiToProd.Text = "Optimiere zur Produktion"
        '
        'mnuDelete
        '
        Me.mnuDelete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(251, 22)
        Me.mnuDelete.Text = "Löschen"
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(251, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(136, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectAll, Me.mnuDeselectAll, Me.mnuDeleteFilter, Me.mnuSetBasePath, Me.mnuSetTargetPath})
        Me.mnuEdit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(75, 20)
        Me.mnuEdit.Text = "&Bearbeiten"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuSelectAll.Size = New System.Drawing.Size(197, 22)
        Me.mnuSelectAll.Text = "&Alle auswählen"
        '
        'mnuDeselectAll
        '
        Me.mnuDeselectAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDeselectAll.Name = "mnuDeselectAll"
        Me.mnuDeselectAll.Size = New System.Drawing.Size(197, 22)
        Me.mnuDeselectAll.Text = "Alle abwählen"
        '
        'mnuDeleteFilter
        '
        Me.mnuDeleteFilter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDeleteFilter.Name = "mnuDeleteFilter"
        Me.mnuDeleteFilter.Size = New System.Drawing.Size(197, 22)
        Me.mnuDeleteFilter.Text = "Lösche Filter"
        '
        'mnuSetBasePath
        '
        Me.mnuSetBasePath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSetBasePath.Name = "mnuSetBasePath"
        Me.mnuSetBasePath.Size = New System.Drawing.Size(197, 22)
        Me.mnuSetBasePath.Text = "Setze Basispfad"
        '
        'mnuSetTargetPath
        '
        Me.mnuSetTargetPath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSetTargetPath.Name = "mnuSetTargetPath"
        Me.mnuSetTargetPath.Size = New System.Drawing.Size(197, 22)
        Me.mnuSetTargetPath.Text = "Setze Zielpfad"
        '
        'mnuViewSelection
        '
        Me.mnuViewSelection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowFolders, Me.mnuRefresh, Me.mnuFolderUp, Me.mnuShowSrcPath, Me.mnuShowTrgPath})
        Me.mnuViewSelection.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewSelection.ImageTransparentColor = System.Drawing.Color.Red
        Me.mnuViewSelection.Name = "mnuViewSelection"
        Me.mnuViewSelection.Size = New System.Drawing.Size(59, 20)
        Me.mnuViewSelection.Text = "&Ansicht"
        '
        'mnuShowFolders
        '
        Me.mnuShowFolders.Checked = True
        Me.mnuShowFolders.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuShowFolders.Name = "mnuShowFolders"
        Me.mnuShowFolders.Size = New System.Drawing.Size(156, 22)
        Me.mnuShowFolders.Text = "&Ordner"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(156, 22)
        Me.mnuRefresh.Text = "Aktualisieren"
        '
        'mnuFolderUp
        '
        Me.mnuFolderUp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFolderUp.Name = "mnuFolderUp"
        Me.mnuFolderUp.Size = New System.Drawing.Size(156, 22)
        Me.mnuFolderUp.Text = "Ordner zurück"
        '
        'mnuShowSrcPath
        '
        Me.mnuShowSrcPath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuShowSrcPath.Name = "mnuShowSrcPath"
        Me.mnuShowSrcPath.Size = New System.Drawing.Size(156, 22)
        Me.mnuShowSrcPath.Text = "Zeige Basispfad"
        '
        'mnuShowTrgPath
        '
        Me.mnuShowTrgPath.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuShowTrgPath.Name = "mnuShowTrgPath"
        Me.mnuShowTrgPath.Size = New System.Drawing.Size(156, 22)
        Me.mnuShowTrgPath.Text = "Zeige Zielpfad"
        '
        'mnuExit
        '
        Me.mnuExit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 461)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(772, 65)
        Me.Panel1.TabIndex = 122
        '
        'StatusStrip2
        '
        Me.StatusStrip2.AutoSize = False
        Me.StatusStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.StatusStrip2.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblBack, Me.stlActualDir, Me.stlActualCall})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 24)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(772, 37)
        Me.StatusStrip2.SizingGrip = False
        Me.StatusStrip2.TabIndex = 125
        Me.StatusStrip2.Text = "StatusStrip3"
        '
        'lblBack
        '
        Me.lblBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.lblBack.Image = CType(resources.GetObject("lblBack.Image"), System.Drawing.Image)
        Me.lblBack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBack.Name = "lblBack"
        Me.lblBack.Size = New System.Drawing.Size(32, 32)
        Me.lblBack.Text = "test2"
        Me.lblBack.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBack.ToolTipText = "Back"
        '
        'stlActualDir
        '
        Me.stlActualDir.ActiveLinkColor = System.Drawing.Color.Blue
        Me.stlActualDir.BackColor = System.Drawing.Color.White
        Me.stlActualDir.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.stlActualDir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.stlActualDir.Image = CType(resources.GetObject("stlActualDir.Image"), System.Drawing.Image)
        Me.stlActualDir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.stlActualDir.Name = "stlActualDir"
        Me.stlActualDir.RightToLeftAutoMirrorImage = True
        Me.stlActualDir.Size = New System.Drawing.Size(633, 32)
        Me.stlActualDir.Spring = True
        Me.stlActualDir.Text = " aktDirectory"
        Me.stlActualDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.stlActualDir.ToolTipText = "actual Directory"
        '
        'stlActualCall
        '
        Me.stlActualCall.Image = CType(resources.GetObject("stlActualCall.Image"), System.Drawing.Image)
        Me.stlActualCall.Margin = New System.Windows.Forms.Padding(3, 3, 0, 2)
        Me.stlActualCall.Name = "stlActualCall"
        Me.stlActualCall.Size = New System.Drawing.Size(89, 32)
        Me.stlActualCall.Text = "Basispfad"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.txtFind, Me.lblInfo, Me.progressBar})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 412)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(772, 25)
        Me.ToolStrip1.TabIndex = 129
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Image = CType(resources.GetObject("ToolStripLabel1.Image"), System.Drawing.Image)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripLabel1.Text = "  "
        '
        'txtFind
        '
        Me.txtFind.AutoSize = False
        Me.txtFind.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(200, 21)
        Me.txtFind.ToolTipText = "Search file(s)"
        '
        'lblInfo
        '
        Me.lblInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblInfo.Image = CType(resources.GetObject("lblInfo.Image"), System.Drawing.Image)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(49, 22)
        Me.lblInfo.Text = "Infos"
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
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 61)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.trvVerzeichnis)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridProductionFiles)
        Me.SplitContainer1.Size = New System.Drawing.Size(772, 351)
        Me.SplitContainer1.SplitterDistance = 138
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 130
        '
        'gridProductionFiles
        '
        Me.gridProductionFiles.AllowColSelect = False
        Me.gridProductionFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.gridProductionFiles.ContextMenuStrip = Me.cMnuEditData
        Me.gridProductionFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridProductionFiles.FilterBar = True
        Me.gridProductionFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridProductionFiles.GroupByCaption = ""
        Me.gridProductionFiles.Images.Add(CType(resources.GetObject("gridProductionFiles.Images"), System.Drawing.Image))
        Me.gridProductionFiles.Location = New System.Drawing.Point(0, 0)
        Me.gridProductionFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.gridProductionFiles.Name = "gridProductionFiles"
        Me.gridProductionFiles.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridProductionFiles.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridProductionFiles.PreviewInfo.ZoomFactor = 75.0R
        Me.gridProductionFiles.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridProductionFiles.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridProductionFiles.PrintInfo.PageSettings = CType(resources.GetObject("gridProductionFiles.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridProductionFiles.RecordSelectorWidth = 16
        Me.gridProductionFiles.RowHeight = 17
        Me.gridProductionFiles.Size = New System.Drawing.Size(631, 351)
        Me.gridProductionFiles.TabIndex = 119
        Me.gridProductionFiles.Text = "C1TrueDBGrid1"
        Me.gridProductionFiles.UseCompatibleTextRendering = False
        Me.gridProductionFiles.PropBag = resources.GetString("gridProductionFiles.PropBag")
        '
        'lblSPS
        '
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.Location = New System.Drawing.Point(0, 437)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(772, 24)
        Me.lblSPS.TabIndex = 0
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'UpdateTimer
        '
        Me.UpdateTimer.Enabled = True
        Me.UpdateTimer.Interval = 500
        '
        'fileBgWorker
        '
        '
        'ImageListBkhf
        '
        Me.ImageListBkhf.ImageStream = CType(resources.GetObject("ImageListBkhf.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBkhf.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBkhf.Images.SetKeyName(0, "FolderClosed")
        Me.ImageListBkhf.Images.SetKeyName(1, "folderOpened")
        Me.ImageListBkhf.Images.SetKeyName(2, "Unkown")
        Me.ImageListBkhf.Images.SetKeyName(3, "NoRootDirectory")
        Me.ImageListBkhf.Images.SetKeyName(4, "Removable")
        Me.ImageListBkhf.Images.SetKeyName(5, "Fixed")
        Me.ImageListBkhf.Images.SetKeyName(6, "CDRom")
        Me.ImageListBkhf.Images.SetKeyName(7, "Network")
        Me.ImageListBkhf.Images.SetKeyName(8, "Ram")
        '
        'frmExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(772, 526)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmExplorer"
        Me.Text = "Ordner- und Datei-Browser"
        Me.cMnuEditData.ResumeLayout(False)
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridProductionFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents trvVerzeichnis As System.Windows.Forms.TreeView
    Friend WithEvents ImageListWin7 As System.Windows.Forms.ImageList
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSelection As System.Windows.Forms.ToolStripMenuItem

End Class
