Partial Class frmEditConvertData
	Inherits System.Windows.Forms.Form

	'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
	'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
	'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditConvertData))
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.MenuStrip = New System.Windows.Forms.MenuStrip()
		Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuDelFilter = New System.Windows.Forms.ToolStripMenuItem()
		Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
		Me.mnuServiceTab = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuMacroNameTab = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuFormelTab = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
		Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
		Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
		Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
		Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
		Me.gridConvertData = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.cMnuConvData = New System.Windows.Forms.ContextMenuStrip()
		Me.cMnuConvDataDelFilter = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuConvDataDelLine = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuConvDataDelAll = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuConvDataAddNew = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuConvDataCopyToBearb = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuConvDataCopyToAVBearb = New System.Windows.Forms.ToolStripMenuItem()
		Me.lblSPS = New System.Windows.Forms.Label()
		Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
		Me.gridMacroName = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.cMnuAdditionalTab = New System.Windows.Forms.ContextMenuStrip()
		Me.cMnuAdditionalTabDelFilter = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalTabDelKonvert = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalTabDelFormel = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalTabDelMacroName = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalAddMacro = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalRenMacro = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalCopyMacro = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalNewFormel = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalRenFormel = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAdditionalCopyFormel = New System.Windows.Forms.ToolStripMenuItem()
		Me.gridFormeln = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.gridProfile = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.cMnuProfile = New System.Windows.Forms.ContextMenuStrip()
		Me.cMnuProfilDelFilter = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuProfilDelLine = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuProfilAddNew = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuProfilRename = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuProfileCopy = New System.Windows.Forms.ToolStripMenuItem()
		Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
		Me.gridAVBearb = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
		Me.cMnuAVBearb = New System.Windows.Forms.ContextMenuStrip()
		Me.cMnuAVBearbDelFilter = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAVBearbDelLine = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAVBearbAddNew = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAVBearbRename = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAVBearbCopy = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAVBearbCopyToProfile = New System.Windows.Forms.ToolStripMenuItem()
		Me.cMnuAVBearbCopyToSelect = New System.Windows.Forms.ToolStripMenuItem()
		Me.tmrRefresh = New System.Windows.Forms.Timer()
		Me.MenuStrip.SuspendLayout()
		Me.ToolStrip2.SuspendLayout()
		CType(Me.gridConvertData, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.cMnuConvData.SuspendLayout()
		CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SplitContainer1.Panel1.SuspendLayout()
		Me.SplitContainer1.Panel2.SuspendLayout()
		Me.SplitContainer1.SuspendLayout()
		CType(Me.gridMacroName, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.cMnuAdditionalTab.SuspendLayout()
		CType(Me.gridFormeln, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gridProfile, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.cMnuProfile.SuspendLayout()
		CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SplitContainer2.Panel1.SuspendLayout()
		Me.SplitContainer2.Panel2.SuspendLayout()
		Me.SplitContainer2.SuspendLayout()
		CType(Me.gridAVBearb, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.cMnuAVBearb.SuspendLayout()
		Me.SuspendLayout()
		'
		'Panel1
		'
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.Panel1.Location = New System.Drawing.Point(0, 461)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(772, 65)
		Me.Panel1.TabIndex = 0
		'
		'MenuStrip
		'
		Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuEditOnOff, Me.mnuExit})
		Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
		Me.MenuStrip.Name = "MenuStrip"
		Me.MenuStrip.Size = New System.Drawing.Size(772, 24)
		Me.MenuStrip.TabIndex = 2
		Me.MenuStrip.Text = "MenuStrip1"
		'
		'mnuData
		'
		Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDelFilter, Me.ToolStripSeparator2, Me.mnuServiceTab, Me.mnuMacroNameTab, Me.mnuFormelTab, Me.mnuRefresh, Me.ToolStripSeparator5, Me.mnuVersion})
		Me.mnuData.Name = "mnuData"
		Me.mnuData.Size = New System.Drawing.Size(50, 20)
		Me.mnuData.Text = "Daten"
		'
		'mnuDelFilter
		'
		Me.mnuDelFilter.Name = "mnuDelFilter"
		Me.mnuDelFilter.Size = New System.Drawing.Size(193, 22)
		Me.mnuDelFilter.Text = "Lösche Filter"
		'
		'ToolStripSeparator2
		'
		Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
		Me.ToolStripSeparator2.Size = New System.Drawing.Size(190, 6)
		'
		'mnuServiceTab
		'
		Me.mnuServiceTab.Name = "mnuServiceTab"
		Me.mnuServiceTab.Size = New System.Drawing.Size(193, 22)
		Me.mnuServiceTab.Text = "Servicetabelle"
		'
		'mnuMacroNameTab
		'
		Me.mnuMacroNameTab.Name = "mnuMacroNameTab"
		Me.mnuMacroNameTab.Size = New System.Drawing.Size(193, 22)
		Me.mnuMacroNameTab.Text = "Makrokonvertertabelle"
		'
		'mnuFormelTab
		'
		Me.mnuFormelTab.Name = "mnuFormelTab"
		Me.mnuFormelTab.Size = New System.Drawing.Size(193, 22)
		Me.mnuFormelTab.Text = "Formeltabelle"
		'
		'mnuRefresh
		'
		Me.mnuRefresh.Name = "mnuRefresh"
		Me.mnuRefresh.Size = New System.Drawing.Size(193, 22)
		Me.mnuRefresh.Text = "Aktualisieren"
		'
		'ToolStripSeparator5
		'
		Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
		Me.ToolStripSeparator5.Size = New System.Drawing.Size(190, 6)
		'
		'mnuVersion
		'
		Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
		Me.mnuVersion.Name = "mnuVersion"
		Me.mnuVersion.Size = New System.Drawing.Size(193, 22)
		Me.mnuVersion.Text = "Version"
		'
		'mnuSubVersion
		'
		Me.mnuSubVersion.Image = CType(resources.GetObject("mnuSubVersion.Image"), System.Drawing.Image)
		Me.mnuSubVersion.Name = "mnuSubVersion"
		Me.mnuSubVersion.Size = New System.Drawing.Size(136, 22)
		Me.mnuSubVersion.Text = "Versionstext"
		'
		'mnuEditOnOff
		'
		Me.mnuEditOnOff.Name = "mnuEditOnOff"
		Me.mnuEditOnOff.Size = New System.Drawing.Size(80, 20)
		Me.mnuEditOnOff.Text = "Edit On/Off"
		'
		'mnuExit
		'
		Me.mnuExit.Name = "mnuExit"
		Me.mnuExit.Size = New System.Drawing.Size(45, 20)
		Me.mnuExit.Text = "Ende"
		'
		'ToolStrip2
		'
		Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInfo})
		Me.ToolStrip2.Location = New System.Drawing.Point(0, 412)
		Me.ToolStrip2.Name = "ToolStrip2"
		Me.ToolStrip2.Size = New System.Drawing.Size(772, 25)
		Me.ToolStrip2.TabIndex = 3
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
		'gridConvertData
		'
		Me.gridConvertData.AllowColMove = False
		Me.gridConvertData.AllowColSelect = False
		Me.gridConvertData.AllowFilter = False
		Me.gridConvertData.AllowUpdate = False
		Me.gridConvertData.AllowUpdateOnBlur = False
		Me.gridConvertData.AlternatingRows = True
		Me.gridConvertData.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.gridConvertData.ContextMenuStrip = Me.cMnuConvData
		Me.gridConvertData.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gridConvertData.FilterBar = True
		Me.gridConvertData.GroupByCaption = "Drag a column header here to group by that column"
		Me.gridConvertData.Images.Add(CType(resources.GetObject("gridConvertData.Images"), System.Drawing.Image))
		Me.gridConvertData.Location = New System.Drawing.Point(0, 0)
		Me.gridConvertData.Margin = New System.Windows.Forms.Padding(2)
		Me.gridConvertData.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.gridConvertData.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.gridConvertData.Name = "gridConvertData"
		Me.gridConvertData.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.gridConvertData.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.gridConvertData.PreviewInfo.ZoomFactor = 75.0R
		Me.gridConvertData.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
		Me.gridConvertData.PrintInfo.MeasurementPrinterName = Nothing
		Me.gridConvertData.PrintInfo.PageSettings = CType(resources.GetObject("gridConvertData.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.gridConvertData.Size = New System.Drawing.Size(339, 388)
		Me.gridConvertData.TabIndex = 0
		Me.gridConvertData.Text = "C1TrueDBGrid1"
		Me.gridConvertData.UseCompatibleTextRendering = False
		Me.gridConvertData.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
		Me.gridConvertData.PropBag = resources.GetString("gridConvertData.PropBag")
		'
		'cMnuConvData
		'
		Me.cMnuConvData.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.cMnuConvData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuConvDataDelFilter, Me.cMnuConvDataDelLine, Me.cMnuConvDataDelAll, Me.cMnuConvDataAddNew, Me.cMnuConvDataCopyToBearb, Me.cMnuConvDataCopyToAVBearb})
		Me.cMnuConvData.Name = "cMnuConvData"
		Me.cMnuConvData.Size = New System.Drawing.Size(271, 136)
		'
		'cMnuConvDataDelFilter
		'
		Me.cMnuConvDataDelFilter.Name = "cMnuConvDataDelFilter"
		Me.cMnuConvDataDelFilter.Size = New System.Drawing.Size(270, 22)
		Me.cMnuConvDataDelFilter.Text = "Lösche Filter"
		'
		'cMnuConvDataDelLine
		'
		Me.cMnuConvDataDelLine.Name = "cMnuConvDataDelLine"
		Me.cMnuConvDataDelLine.Size = New System.Drawing.Size(270, 22)
		Me.cMnuConvDataDelLine.Text = "Lösche Bearbeitung"
		'
		'cMnuConvDataDelAll
		'
		Me.cMnuConvDataDelAll.Name = "cMnuConvDataDelAll"
		Me.cMnuConvDataDelAll.Size = New System.Drawing.Size(270, 22)
		Me.cMnuConvDataDelAll.Text = "Lösche alle Maschinenbearbeitungen"
		'
		'cMnuConvDataAddNew
		'
		Me.cMnuConvDataAddNew.Name = "cMnuConvDataAddNew"
		Me.cMnuConvDataAddNew.Size = New System.Drawing.Size(270, 22)
		Me.cMnuConvDataAddNew.Text = "Neue Bearbeitung"
		'
		'cMnuConvDataCopyToBearb
		'
		Me.cMnuConvDataCopyToBearb.Name = "cMnuConvDataCopyToBearb"
		Me.cMnuConvDataCopyToBearb.Size = New System.Drawing.Size(270, 22)
		Me.cMnuConvDataCopyToBearb.Text = "Kopie Bearbeitung"
		'
		'cMnuConvDataCopyToAVBearb
		'
		Me.cMnuConvDataCopyToAVBearb.Name = "cMnuConvDataCopyToAVBearb"
		Me.cMnuConvDataCopyToAVBearb.Size = New System.Drawing.Size(270, 22)
		Me.cMnuConvDataCopyToAVBearb.Text = "Kopie zu neuer AV-Bearbeitung"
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
		'SplitContainer1
		'
		Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
		Me.SplitContainer1.Name = "SplitContainer1"
		'
		'SplitContainer1.Panel1
		'
		Me.SplitContainer1.Panel1.Controls.Add(Me.gridMacroName)
		Me.SplitContainer1.Panel1.Controls.Add(Me.gridFormeln)
		Me.SplitContainer1.Panel1.Controls.Add(Me.gridProfile)
		'
		'SplitContainer1.Panel2
		'
		Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
		Me.SplitContainer1.Size = New System.Drawing.Size(772, 388)
		Me.SplitContainer1.SplitterDistance = 256
		Me.SplitContainer1.TabIndex = 5
		'
		'gridMacroName
		'
		Me.gridMacroName.AllowColMove = False
		Me.gridMacroName.AllowColSelect = False
		Me.gridMacroName.AllowFilter = False
		Me.gridMacroName.AllowUpdate = False
		Me.gridMacroName.AllowUpdateOnBlur = False
		Me.gridMacroName.AlternatingRows = True
		Me.gridMacroName.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.gridMacroName.ContextMenuStrip = Me.cMnuAdditionalTab
		Me.gridMacroName.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gridMacroName.FilterBar = True
		Me.gridMacroName.GroupByCaption = "Drag a column header here to group by that column"
		Me.gridMacroName.Images.Add(CType(resources.GetObject("gridMacroName.Images"), System.Drawing.Image))
		Me.gridMacroName.Location = New System.Drawing.Point(0, 0)
		Me.gridMacroName.Margin = New System.Windows.Forms.Padding(2)
		Me.gridMacroName.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.gridMacroName.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.gridMacroName.Name = "gridMacroName"
		Me.gridMacroName.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.gridMacroName.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.gridMacroName.PreviewInfo.ZoomFactor = 75.0R
		Me.gridMacroName.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
		Me.gridMacroName.PrintInfo.MeasurementPrinterName = Nothing
		Me.gridMacroName.PrintInfo.PageSettings = CType(resources.GetObject("gridMacroName.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.gridMacroName.Size = New System.Drawing.Size(256, 388)
		Me.gridMacroName.TabIndex = 4
		Me.gridMacroName.Text = "C1TrueDBGrid1"
		Me.gridMacroName.UseCompatibleTextRendering = False
		Me.gridMacroName.Visible = False
		Me.gridMacroName.PropBag = resources.GetString("gridMacroName.PropBag")
		'
		'cMnuAdditionalTab
		'
		Me.cMnuAdditionalTab.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.cMnuAdditionalTab.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuAdditionalTabDelFilter, Me.cMnuAdditionalTabDelKonvert, Me.cMnuAdditionalTabDelFormel, Me.cMnuAdditionalTabDelMacroName, Me.cMnuAdditionalAddMacro, Me.cMnuAdditionalRenMacro, Me.cMnuAdditionalCopyMacro, Me.cMnuAdditionalNewFormel, Me.cMnuAdditionalRenFormel, Me.cMnuAdditionalCopyFormel})
		Me.cMnuAdditionalTab.Name = "cMnuAdditionalTab"
		Me.cMnuAdditionalTab.Size = New System.Drawing.Size(271, 224)
		'
		'cMnuAdditionalTabDelFilter
		'
		Me.cMnuAdditionalTabDelFilter.Name = "cMnuAdditionalTabDelFilter"
		Me.cMnuAdditionalTabDelFilter.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalTabDelFilter.Text = "Lösche Filter"
		'
		'cMnuAdditionalTabDelKonvert
		'
		Me.cMnuAdditionalTabDelKonvert.Name = "cMnuAdditionalTabDelKonvert"
		Me.cMnuAdditionalTabDelKonvert.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalTabDelKonvert.Text = "Lösche alle Maschinenbearbeitungen"
		'
		'cMnuAdditionalTabDelFormel
		'
		Me.cMnuAdditionalTabDelFormel.Name = "cMnuAdditionalTabDelFormel"
		Me.cMnuAdditionalTabDelFormel.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalTabDelFormel.Text = "Lösche Formel"
		'
		'cMnuAdditionalTabDelMacroName
		'
		Me.cMnuAdditionalTabDelMacroName.Name = "cMnuAdditionalTabDelMacroName"
		Me.cMnuAdditionalTabDelMacroName.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalTabDelMacroName.Text = "Lösche Markroname"
		'
		'cMnuAdditionalAddMacro
		'
		Me.cMnuAdditionalAddMacro.Name = "cMnuAdditionalAddMacro"
		Me.cMnuAdditionalAddMacro.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalAddMacro.Text = "Neues Makro"
		'
		'cMnuAdditionalRenMacro
		'
		Me.cMnuAdditionalRenMacro.Name = "cMnuAdditionalRenMacro"
		Me.cMnuAdditionalRenMacro.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalRenMacro.Text = "Umbenennen Makro"
		'
		'cMnuAdditionalCopyMacro
		'
		Me.cMnuAdditionalCopyMacro.Name = "cMnuAdditionalCopyMacro"
		Me.cMnuAdditionalCopyMacro.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalCopyMacro.Text = "Kopie Makro"
		'
		'cMnuAdditionalNewFormel
		'
		Me.cMnuAdditionalNewFormel.Name = "cMnuAdditionalNewFormel"
		Me.cMnuAdditionalNewFormel.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalNewFormel.Text = "Neue Formel"
		'
		'cMnuAdditionalRenFormel
		'
		Me.cMnuAdditionalRenFormel.Name = "cMnuAdditionalRenFormel"
		Me.cMnuAdditionalRenFormel.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalRenFormel.Text = "Umbenennen Formel"
		'
		'cMnuAdditionalCopyFormel
		'
		Me.cMnuAdditionalCopyFormel.Name = "cMnuAdditionalCopyFormel"
		Me.cMnuAdditionalCopyFormel.Size = New System.Drawing.Size(270, 22)
		Me.cMnuAdditionalCopyFormel.Text = "Kopie Formel"
		'
		'gridFormeln
		'
		Me.gridFormeln.AllowColMove = False
		Me.gridFormeln.AllowColSelect = False
		Me.gridFormeln.AllowFilter = False
		Me.gridFormeln.AllowUpdate = False
		Me.gridFormeln.AllowUpdateOnBlur = False
		Me.gridFormeln.AlternatingRows = True
		Me.gridFormeln.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.gridFormeln.ContextMenuStrip = Me.cMnuAdditionalTab
		Me.gridFormeln.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gridFormeln.FilterBar = True
		Me.gridFormeln.GroupByCaption = "Drag a column header here to group by that column"
		Me.gridFormeln.Images.Add(CType(resources.GetObject("gridFormeln.Images"), System.Drawing.Image))
		Me.gridFormeln.Location = New System.Drawing.Point(0, 0)
		Me.gridFormeln.Margin = New System.Windows.Forms.Padding(2)
		Me.gridFormeln.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.gridFormeln.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.gridFormeln.Name = "gridFormeln"
		Me.gridFormeln.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.gridFormeln.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.gridFormeln.PreviewInfo.ZoomFactor = 75.0R
		Me.gridFormeln.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
		Me.gridFormeln.PrintInfo.MeasurementPrinterName = Nothing
		Me.gridFormeln.PrintInfo.PageSettings = CType(resources.GetObject("gridFormeln.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.gridFormeln.Size = New System.Drawing.Size(256, 388)
		Me.gridFormeln.TabIndex = 0
		Me.gridFormeln.Text = "C1TrueDBGrid1"
		Me.gridFormeln.UseCompatibleTextRendering = False
		Me.gridFormeln.Visible = False
		Me.gridFormeln.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
		Me.gridFormeln.PropBag = resources.GetString("gridFormeln.PropBag")
		'
		'gridProfile
		'
		Me.gridProfile.AllowColMove = False
		Me.gridProfile.AllowColSelect = False
		Me.gridProfile.AllowFilter = False
		Me.gridProfile.AllowUpdate = False
		Me.gridProfile.AllowUpdateOnBlur = False
		Me.gridProfile.AlternatingRows = True
		Me.gridProfile.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.gridProfile.ContextMenuStrip = Me.cMnuProfile
		Me.gridProfile.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gridProfile.FilterBar = True
		Me.gridProfile.GroupByCaption = "Drag a column header here to group by that column"
		Me.gridProfile.Images.Add(CType(resources.GetObject("gridProfile.Images"), System.Drawing.Image))
		Me.gridProfile.Location = New System.Drawing.Point(0, 0)
		Me.gridProfile.Margin = New System.Windows.Forms.Padding(2)
		Me.gridProfile.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.gridProfile.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.gridProfile.Name = "gridProfile"
		Me.gridProfile.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.gridProfile.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.gridProfile.PreviewInfo.ZoomFactor = 75.0R
		Me.gridProfile.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
		Me.gridProfile.PrintInfo.MeasurementPrinterName = Nothing
		Me.gridProfile.PrintInfo.PageSettings = CType(resources.GetObject("gridProfile.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.gridProfile.Size = New System.Drawing.Size(256, 388)
		Me.gridProfile.TabIndex = 3
		Me.gridProfile.Text = "C1TrueDBGrid1"
		Me.gridProfile.UseCompatibleTextRendering = False
		Me.gridProfile.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
		Me.gridProfile.PropBag = resources.GetString("gridProfile.PropBag")
		'
		'cMnuProfile
		'
		Me.cMnuProfile.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.cMnuProfile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuProfilDelFilter, Me.cMnuProfilDelLine, Me.cMnuProfilAddNew, Me.cMnuProfilRename, Me.cMnuProfileCopy})
		Me.cMnuProfile.Name = "cMnuProfile"
		Me.cMnuProfile.Size = New System.Drawing.Size(178, 114)
		'
		'cMnuProfilDelFilter
		'
		Me.cMnuProfilDelFilter.Name = "cMnuProfilDelFilter"
		Me.cMnuProfilDelFilter.Size = New System.Drawing.Size(177, 22)
		Me.cMnuProfilDelFilter.Text = "Lösche Filter"
		'
		'cMnuProfilDelLine
		'
		Me.cMnuProfilDelLine.Name = "cMnuProfilDelLine"
		Me.cMnuProfilDelLine.Size = New System.Drawing.Size(177, 22)
		Me.cMnuProfilDelLine.Text = "Lösche Profil"
		'
		'cMnuProfilAddNew
		'
		Me.cMnuProfilAddNew.Name = "cMnuProfilAddNew"
		Me.cMnuProfilAddNew.Size = New System.Drawing.Size(177, 22)
		Me.cMnuProfilAddNew.Text = "Neues Profil"
		'
		'cMnuProfilRename
		'
		Me.cMnuProfilRename.Name = "cMnuProfilRename"
		Me.cMnuProfilRename.Size = New System.Drawing.Size(177, 22)
		Me.cMnuProfilRename.Text = "Umbenennen Profil"
		'
		'cMnuProfileCopy
		'
		Me.cMnuProfileCopy.Name = "cMnuProfileCopy"
		Me.cMnuProfileCopy.Size = New System.Drawing.Size(177, 22)
		Me.cMnuProfileCopy.Text = "Kopie Profil"
		'
		'SplitContainer2
		'
		Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
		Me.SplitContainer2.Name = "SplitContainer2"
		'
		'SplitContainer2.Panel1
		'
		Me.SplitContainer2.Panel1.Controls.Add(Me.gridAVBearb)
		'
		'SplitContainer2.Panel2
		'
		Me.SplitContainer2.Panel2.Controls.Add(Me.gridConvertData)
		Me.SplitContainer2.Size = New System.Drawing.Size(512, 388)
		Me.SplitContainer2.SplitterDistance = 169
		Me.SplitContainer2.TabIndex = 0
		'
		'gridAVBearb
		'
		Me.gridAVBearb.AllowColMove = False
		Me.gridAVBearb.AllowColSelect = False
		Me.gridAVBearb.AllowFilter = False
		Me.gridAVBearb.AllowUpdate = False
		Me.gridAVBearb.AllowUpdateOnBlur = False
		Me.gridAVBearb.AlternatingRows = True
		Me.gridAVBearb.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.gridAVBearb.ContextMenuStrip = Me.cMnuAVBearb
		Me.gridAVBearb.Dock = System.Windows.Forms.DockStyle.Fill
		Me.gridAVBearb.FilterBar = True
		Me.gridAVBearb.GroupByCaption = "Drag a column header here to group by that column"
		Me.gridAVBearb.Images.Add(CType(resources.GetObject("gridAVBearb.Images"), System.Drawing.Image))
		Me.gridAVBearb.Location = New System.Drawing.Point(0, 0)
		Me.gridAVBearb.Margin = New System.Windows.Forms.Padding(2)
		Me.gridAVBearb.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
		Me.gridAVBearb.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
		Me.gridAVBearb.Name = "gridAVBearb"
		Me.gridAVBearb.PreviewInfo.Location = New System.Drawing.Point(0, 0)
		Me.gridAVBearb.PreviewInfo.Size = New System.Drawing.Size(0, 0)
		Me.gridAVBearb.PreviewInfo.ZoomFactor = 75.0R
		Me.gridAVBearb.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
		Me.gridAVBearb.PrintInfo.MeasurementPrinterName = Nothing
		Me.gridAVBearb.PrintInfo.PageSettings = CType(resources.GetObject("gridAVBearb.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
		Me.gridAVBearb.Size = New System.Drawing.Size(169, 388)
		Me.gridAVBearb.TabIndex = 0
		Me.gridAVBearb.Text = "C1TrueDBGrid1"
		Me.gridAVBearb.UseCompatibleTextRendering = False
		Me.gridAVBearb.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
		Me.gridAVBearb.PropBag = resources.GetString("gridAVBearb.PropBag")
		'
		'cMnuAVBearb
		'
		Me.cMnuAVBearb.ImageScalingSize = New System.Drawing.Size(20, 20)
		Me.cMnuAVBearb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuAVBearbDelFilter, Me.cMnuAVBearbDelLine, Me.cMnuAVBearbAddNew, Me.cMnuAVBearbRename, Me.cMnuAVBearbCopy, Me.cMnuAVBearbCopyToProfile, Me.cMnuAVBearbCopyToSelect})
		Me.cMnuAVBearb.Name = "cMnuAVBearb"
		Me.cMnuAVBearb.Size = New System.Drawing.Size(233, 158)
		'
		'cMnuAVBearbDelFilter
		'
		Me.cMnuAVBearbDelFilter.Name = "cMnuAVBearbDelFilter"
		Me.cMnuAVBearbDelFilter.Size = New System.Drawing.Size(232, 22)
		Me.cMnuAVBearbDelFilter.Text = "Lösche Filter"
		'
		'cMnuAVBearbDelLine
		'
		Me.cMnuAVBearbDelLine.Name = "cMnuAVBearbDelLine"
		Me.cMnuAVBearbDelLine.Size = New System.Drawing.Size(232, 22)
		Me.cMnuAVBearbDelLine.Text = "Lösche AV-Bearbeitung"
		'
		'cMnuAVBearbAddNew
		'
		Me.cMnuAVBearbAddNew.Name = "cMnuAVBearbAddNew"
		Me.cMnuAVBearbAddNew.Size = New System.Drawing.Size(232, 22)
		Me.cMnuAVBearbAddNew.Text = "Neue AV-Bearbeitung"
		'
		'cMnuAVBearbRename
		'
		Me.cMnuAVBearbRename.Name = "cMnuAVBearbRename"
		Me.cMnuAVBearbRename.Size = New System.Drawing.Size(232, 22)
		Me.cMnuAVBearbRename.Text = "Umbenennen AV-Bearbeitung"
		'
		'cMnuAVBearbCopy
		'
		Me.cMnuAVBearbCopy.Name = "cMnuAVBearbCopy"
		Me.cMnuAVBearbCopy.Size = New System.Drawing.Size(232, 22)
		Me.cMnuAVBearbCopy.Text = "Kopie AV-Bearbeitung"
		'
		'cMnuAVBearbCopyToProfile
		'
		Me.cMnuAVBearbCopyToProfile.Name = "cMnuAVBearbCopyToProfile"
		Me.cMnuAVBearbCopyToProfile.Size = New System.Drawing.Size(232, 22)
		Me.cMnuAVBearbCopyToProfile.Text = "Kopie zu Profil"
		'
		'cMnuAVBearbCopyToSelect
		'
		Me.cMnuAVBearbCopyToSelect.Name = "cMnuAVBearbCopyToSelect"
		Me.cMnuAVBearbCopyToSelect.Size = New System.Drawing.Size(232, 22)
		Me.cMnuAVBearbCopyToSelect.Text = "Kopie zur Profilauswahl"
		'
		'tmrRefresh
		'
		Me.tmrRefresh.Interval = 250
		'
		'frmEditConvertData
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(772, 526)
		Me.Controls.Add(Me.SplitContainer1)
		Me.Controls.Add(Me.ToolStrip2)
		Me.Controls.Add(Me.lblSPS)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.MenuStrip)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Name = "frmEditConvertData"
		Me.Text = "Edit Konvertierungsdaten"
		Me.MenuStrip.ResumeLayout(False)
		Me.MenuStrip.PerformLayout()
		Me.ToolStrip2.ResumeLayout(False)
		Me.ToolStrip2.PerformLayout()
		CType(Me.gridConvertData, System.ComponentModel.ISupportInitialize).EndInit()
		Me.cMnuConvData.ResumeLayout(False)
		Me.SplitContainer1.Panel1.ResumeLayout(False)
		Me.SplitContainer1.Panel2.ResumeLayout(False)
		CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SplitContainer1.ResumeLayout(False)
		CType(Me.gridMacroName, System.ComponentModel.ISupportInitialize).EndInit()
		Me.cMnuAdditionalTab.ResumeLayout(False)
		CType(Me.gridFormeln, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gridProfile, System.ComponentModel.ISupportInitialize).EndInit()
		Me.cMnuProfile.ResumeLayout(False)
		Me.SplitContainer2.Panel1.ResumeLayout(False)
		Me.SplitContainer2.Panel2.ResumeLayout(False)
		CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.SplitContainer2.ResumeLayout(False)
		CType(Me.gridAVBearb, System.ComponentModel.ISupportInitialize).EndInit()
		Me.cMnuAVBearb.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
