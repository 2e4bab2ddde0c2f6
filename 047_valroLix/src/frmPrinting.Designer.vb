<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrinting
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrinting))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTrgReprint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuUseData = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuPrintThisLabel = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuCopyThisEtkLabelFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.lblTargetPrinter = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridPieces = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cMnuSelectData = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuOptiGridSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuSaveVisbleColumns = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabLabelData = New valroLix.MyTempTabControl()
        Me.TabEtkData = New System.Windows.Forms.TabPage()
        Me.tabEtkDataSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.txtEtkLabel = New System.Windows.Forms.TextBox()
        Me.webEtkLabel = New System.Windows.Forms.WebBrowser()
        Me.TabInkData = New System.Windows.Forms.TabPage()
        Me.tabInkDataSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.txtInkLabel = New System.Windows.Forms.TextBox()
        Me.webInkLabel = New System.Windows.Forms.WebBrowser()
        Me.TabPrnData1 = New System.Windows.Forms.TabPage()
        Me.tabPrnData1SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.txtPrnData1 = New System.Windows.Forms.TextBox()
        Me.webPrnData1 = New System.Windows.Forms.WebBrowser()
        Me.TabPrnData2 = New System.Windows.Forms.TabPage()
        Me.tabPrnData2SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.txtPrnData2 = New System.Windows.Forms.TextBox()
        Me.webPrnData2 = New System.Windows.Forms.WebBrowser()
        Me.TabPrnData3 = New System.Windows.Forms.TabPage()
        Me.tabPrnData3SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.txtPrnData3 = New System.Windows.Forms.TextBox()
        Me.webPrnData3 = New System.Windows.Forms.WebBrowser()
        Me.lblLabelData = New valroLix.MyTempLabel()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip.SuspendLayout()
        Me.cMnuUseData.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridPieces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMnuSelectData.SuspendLayout()
        Me.TabLabelData.SuspendLayout()
        Me.TabEtkData.SuspendLayout()
        CType(Me.tabEtkDataSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabEtkDataSplitContainer.Panel1.SuspendLayout()
        Me.tabEtkDataSplitContainer.Panel2.SuspendLayout()
        Me.tabEtkDataSplitContainer.SuspendLayout()
        Me.TabInkData.SuspendLayout()
        CType(Me.tabInkDataSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabInkDataSplitContainer.Panel1.SuspendLayout()
        Me.tabInkDataSplitContainer.Panel2.SuspendLayout()
        Me.tabInkDataSplitContainer.SuspendLayout()
        Me.TabPrnData1.SuspendLayout()
        CType(Me.tabPrnData1SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPrnData1SplitContainer.Panel1.SuspendLayout()
        Me.tabPrnData1SplitContainer.Panel2.SuspendLayout()
        Me.tabPrnData1SplitContainer.SuspendLayout()
        Me.TabPrnData2.SuspendLayout()
        CType(Me.tabPrnData2SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPrnData2SplitContainer.Panel1.SuspendLayout()
        Me.tabPrnData2SplitContainer.Panel2.SuspendLayout()
        Me.tabPrnData2SplitContainer.SuspendLayout()
        Me.TabPrnData3.SuspendLayout()
        CType(Me.tabPrnData3SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPrnData3SplitContainer.Panel1.SuspendLayout()
        Me.tabPrnData3SplitContainer.Panel2.SuspendLayout()
        Me.tabPrnData3SplitContainer.SuspendLayout()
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
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuRefresh, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(772, 24)
        Me.MenuStrip.TabIndex = 1
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTrgReprint, Me.ToolStripSeparator3, Me.mnuDelFilter, Me.ToolStripSeparator1, Me.mnuVersion})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuTrgReprint
        '
        Me.mnuTrgReprint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuTrgReprint.Name = "mnuTrgReprint"
        Me.mnuTrgReprint.Size = New System.Drawing.Size(176, 22)
        Me.mnuTrgReprint.Text = "Anwahl Zieldrucker"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(173, 6)
        '
        'mnuDelFilter
        '
        Me.mnuDelFilter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDelFilter.Name = "mnuDelFilter"
        Me.mnuDelFilter.Size = New System.Drawing.Size(176, 22)
        Me.mnuDelFilter.Text = "Lösche Filter"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(173, 6)
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(176, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(136, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(87, 20)
        Me.mnuRefresh.Text = "Aktualisieren"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'cMnuUseData
        '
        Me.cMnuUseData.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuUseData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuPrintThisLabel, Me.cMnuCopyThisEtkLabelFormat})
        Me.cMnuUseData.Name = "cMnuUseData1"
        Me.cMnuUseData.Size = New System.Drawing.Size(184, 48)
        '
        'cMnuPrintThisLabel
        '
        Me.cMnuPrintThisLabel.Name = "cMnuPrintThisLabel"
        Me.cMnuPrintThisLabel.Size = New System.Drawing.Size(183, 22)
        Me.cMnuPrintThisLabel.Text = "drucke dieses Etikett"
        '
        'cMnuCopyThisEtkLabelFormat
        '
        Me.cMnuCopyThisEtkLabelFormat.Name = "cMnuCopyThisEtkLabelFormat"
        Me.cMnuCopyThisEtkLabelFormat.Size = New System.Drawing.Size(183, 22)
        Me.cMnuCopyThisEtkLabelFormat.Text = "kopiere Druckformat"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblTargetPrinter, Me.ToolStripSeparator7, Me.lblInfo})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 412)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(772, 25)
        Me.ToolStrip2.TabIndex = 4
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'lblTargetPrinter
        '
        Me.lblTargetPrinter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblTargetPrinter.Name = "lblTargetPrinter"
        Me.lblTargetPrinter.Size = New System.Drawing.Size(0, 22)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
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
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridPieces)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabLabelData)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblLabelData)
        Me.SplitContainer1.Size = New System.Drawing.Size(772, 388)
        Me.SplitContainer1.SplitterDistance = 124
        Me.SplitContainer1.TabIndex = 5
        '
        'gridPieces
        '
        Me.gridPieces.AllowColMove = False
        Me.gridPieces.AllowColSelect = False
        Me.gridPieces.AllowFilter = False
        Me.gridPieces.AllowUpdate = False
        Me.gridPieces.AllowUpdateOnBlur = False
        Me.gridPieces.AlternatingRows = True
        Me.gridPieces.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.gridPieces.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridPieces.ContextMenuStrip = Me.cMnuSelectData
        Me.gridPieces.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPieces.FilterBar = True
        Me.gridPieces.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gridPieces.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridPieces.Images.Add(CType(resources.GetObject("gridPieces.Images"), System.Drawing.Image))
        Me.gridPieces.Location = New System.Drawing.Point(0, 0)
        Me.gridPieces.Margin = New System.Windows.Forms.Padding(2)
        Me.gridPieces.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridPieces.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridPieces.Name = "gridPieces"
        Me.gridPieces.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridPieces.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridPieces.PreviewInfo.ZoomFactor = 75.0R
        Me.gridPieces.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridPieces.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridPieces.PrintInfo.PageSettings = CType(resources.GetObject("gridPieces.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridPieces.RecordSelectorWidth = 16
        Me.gridPieces.RowHeight = 17
        Me.gridPieces.Size = New System.Drawing.Size(768, 120)
        Me.gridPieces.TabIndex = 2
        Me.gridPieces.Text = "C1TrueDBGrid1"
        Me.gridPieces.UseCompatibleTextRendering = False
        Me.gridPieces.PropBag = resources.GetString("gridPieces.PropBag")
        '
        'cMnuSelectData
        '
        Me.cMnuSelectData.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuSelectData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuOptiGridSize, Me.cMnuSaveVisbleColumns, Me.cMnuDelFilter})
        Me.cMnuSelectData.Name = "ContextMenuStrip3"
        Me.cMnuSelectData.Size = New System.Drawing.Size(219, 70)
        '
        'cMnuOptiGridSize
        '
        Me.cMnuOptiGridSize.Name = "cMnuOptiGridSize"
        Me.cMnuOptiGridSize.Size = New System.Drawing.Size(218, 22)
        Me.cMnuOptiGridSize.Text = "Spaltenbreite optimieren"
        '
        'cMnuSaveVisbleColumns
        '
        Me.cMnuSaveVisbleColumns.Name = "cMnuSaveVisbleColumns"
        Me.cMnuSaveVisbleColumns.Size = New System.Drawing.Size(218, 22)
        Me.cMnuSaveVisbleColumns.Text = "Speichere sichtbare Spalten"
        '
        'cMnuDelFilter
        '
        Me.cMnuDelFilter.BackColor = System.Drawing.SystemColors.Control
        Me.cMnuDelFilter.Name = "cMnuDelFilter"
        Me.cMnuDelFilter.Size = New System.Drawing.Size(218, 22)
        Me.cMnuDelFilter.Text = "Lösche Filter"
        '
        'TabLabelData
        '
        Me.TabLabelData.AllwaysAllTabPages = True
        Me.TabLabelData.ContextMenuStrip = Me.cMnuUseData
        Me.TabLabelData.Controls.Add(Me.TabEtkData)
        Me.TabLabelData.Controls.Add(Me.TabInkData)
        Me.TabLabelData.Controls.Add(Me.TabPrnData1)
        Me.TabLabelData.Controls.Add(Me.TabPrnData2)
        Me.TabLabelData.Controls.Add(Me.TabPrnData3)
        Me.TabLabelData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabLabelData.ItemSize = New System.Drawing.Size(81, 18)
        Me.TabLabelData.Location = New System.Drawing.Point(0, 26)
        Me.TabLabelData.Name = "TabLabelData"
        Me.TabLabelData.SelectedIndex = 0
        Me.TabLabelData.Size = New System.Drawing.Size(768, 230)
        Me.TabLabelData.TabIndex = 1
        '
        'TabEtkData
        '
        Me.TabEtkData.Controls.Add(Me.tabEtkDataSplitContainer)
        Me.TabEtkData.Location = New System.Drawing.Point(4, 22)
        Me.TabEtkData.Name = "TabEtkData"
        Me.TabEtkData.Padding = New System.Windows.Forms.Padding(3)
        Me.TabEtkData.Size = New System.Drawing.Size(760, 204)
        Me.TabEtkData.TabIndex = 1
        Me.TabEtkData.Text = "Etikettendaten"
        '
        'tabEtkDataSplitContainer
        '
        Me.tabEtkDataSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabEtkDataSplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.tabEtkDataSplitContainer.Name = "tabEtkDataSplitContainer"
        '
        'tabEtkDataSplitContainer.Panel1
        '
        Me.tabEtkDataSplitContainer.Panel1.Controls.Add(Me.txtEtkLabel)
        '
        'tabEtkDataSplitContainer.Panel2
        '
        Me.tabEtkDataSplitContainer.Panel2.Controls.Add(Me.webEtkLabel)
        Me.tabEtkDataSplitContainer.Size = New System.Drawing.Size(754, 198)
        Me.tabEtkDataSplitContainer.SplitterDistance = 371
        Me.tabEtkDataSplitContainer.TabIndex = 2
        '
        'txtEtkLabel
        '
        Me.txtEtkLabel.ContextMenuStrip = Me.cMnuUseData
        Me.txtEtkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtEtkLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEtkLabel.Location = New System.Drawing.Point(0, 0)
        Me.txtEtkLabel.Multiline = True
        Me.txtEtkLabel.Name = "txtEtkLabel"
        Me.txtEtkLabel.ReadOnly = True
        Me.txtEtkLabel.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtEtkLabel.Size = New System.Drawing.Size(371, 198)
        Me.txtEtkLabel.TabIndex = 0
        '
        'webEtkLabel
        '
        Me.webEtkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webEtkLabel.Location = New System.Drawing.Point(0, 0)
        Me.webEtkLabel.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webEtkLabel.Name = "webEtkLabel"
        Me.webEtkLabel.Size = New System.Drawing.Size(379, 198)
        Me.webEtkLabel.TabIndex = 1
        '
        'TabInkData
        '
        Me.TabInkData.Controls.Add(Me.tabInkDataSplitContainer)
        Me.TabInkData.Location = New System.Drawing.Point(4, 22)
        Me.TabInkData.Name = "TabInkData"
        Me.TabInkData.Size = New System.Drawing.Size(760, 204)
        Me.TabInkData.TabIndex = 5
        Me.TabInkData.Text = "Tintendruckdaten"
        '
        'tabInkDataSplitContainer
        '
        Me.tabInkDataSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabInkDataSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.tabInkDataSplitContainer.Name = "tabInkDataSplitContainer"
        '
        'tabInkDataSplitContainer.Panel1
        '
        Me.tabInkDataSplitContainer.Panel1.Controls.Add(Me.txtInkLabel)
        '
        'tabInkDataSplitContainer.Panel2
        '
        Me.tabInkDataSplitContainer.Panel2.Controls.Add(Me.webInkLabel)
        Me.tabInkDataSplitContainer.Size = New System.Drawing.Size(760, 204)
        Me.tabInkDataSplitContainer.SplitterDistance = 389
        Me.tabInkDataSplitContainer.TabIndex = 1
        '
        'txtInkLabel
        '
        Me.txtInkLabel.ContextMenuStrip = Me.cMnuUseData
        Me.txtInkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtInkLabel.Enabled = False
        Me.txtInkLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtInkLabel.Location = New System.Drawing.Point(0, 0)
        Me.txtInkLabel.Multiline = True
        Me.txtInkLabel.Name = "txtInkLabel"
        Me.txtInkLabel.ReadOnly = True
        Me.txtInkLabel.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtInkLabel.Size = New System.Drawing.Size(389, 204)
        Me.txtInkLabel.TabIndex = 0
        '
        'webInkLabel
        '
        Me.webInkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webInkLabel.Location = New System.Drawing.Point(0, 0)
        Me.webInkLabel.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webInkLabel.Name = "webInkLabel"
        Me.webInkLabel.Size = New System.Drawing.Size(367, 204)
        Me.webInkLabel.TabIndex = 0
        '
        'TabPrnData1
        '
        Me.TabPrnData1.Controls.Add(Me.tabPrnData1SplitContainer)
        Me.TabPrnData1.Location = New System.Drawing.Point(4, 22)
        Me.TabPrnData1.Name = "TabPrnData1"
        Me.TabPrnData1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPrnData1.Size = New System.Drawing.Size(760, 204)
        Me.TabPrnData1.TabIndex = 1
        Me.TabPrnData1.Text = "Druckdaten 1"
        '
        'tabPrnData1SplitContainer
        '
        Me.tabPrnData1SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPrnData1SplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.tabPrnData1SplitContainer.Name = "tabPrnData1SplitContainer"
        '
        'tabPrnData1SplitContainer.Panel1
        '
        Me.tabPrnData1SplitContainer.Panel1.Controls.Add(Me.txtPrnData1)
        '
        'tabPrnData1SplitContainer.Panel2
        '
        Me.tabPrnData1SplitContainer.Panel2.Controls.Add(Me.webPrnData1)
        Me.tabPrnData1SplitContainer.Size = New System.Drawing.Size(754, 198)
        Me.tabPrnData1SplitContainer.SplitterDistance = 362
        Me.tabPrnData1SplitContainer.TabIndex = 2
        '
        'txtPrnData1
        '
        Me.txtPrnData1.ContextMenuStrip = Me.cMnuUseData
        Me.txtPrnData1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPrnData1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrnData1.Location = New System.Drawing.Point(0, 0)
        Me.txtPrnData1.Multiline = True
        Me.txtPrnData1.Name = "txtPrnData1"
        Me.txtPrnData1.ReadOnly = True
        Me.txtPrnData1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPrnData1.Size = New System.Drawing.Size(362, 198)
        Me.txtPrnData1.TabIndex = 1
        '
        'webPrnData1
        '
        Me.webPrnData1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webPrnData1.Location = New System.Drawing.Point(0, 0)
        Me.webPrnData1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webPrnData1.Name = "webPrnData1"
        Me.webPrnData1.Size = New System.Drawing.Size(388, 198)
        Me.webPrnData1.TabIndex = 0
        '
        'TabPrnData2
        '
        Me.TabPrnData2.Controls.Add(Me.tabPrnData2SplitContainer)
        Me.TabPrnData2.Location = New System.Drawing.Point(4, 22)
        Me.TabPrnData2.Name = "TabPrnData2"
        Me.TabPrnData2.Size = New System.Drawing.Size(760, 204)
        Me.TabPrnData2.TabIndex = 2
        Me.TabPrnData2.Text = "Druckdaten 2"
        '
        'tabPrnData2SplitContainer
        '
        Me.tabPrnData2SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPrnData2SplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.tabPrnData2SplitContainer.Name = "tabPrnData2SplitContainer"
        '
        'tabPrnData2SplitContainer.Panel1
        '
        Me.tabPrnData2SplitContainer.Panel1.Controls.Add(Me.txtPrnData2)
        '
        'tabPrnData2SplitContainer.Panel2
        '
        Me.tabPrnData2SplitContainer.Panel2.Controls.Add(Me.webPrnData2)
        Me.tabPrnData2SplitContainer.Size = New System.Drawing.Size(760, 204)
        Me.tabPrnData2SplitContainer.SplitterDistance = 380
        Me.tabPrnData2SplitContainer.TabIndex = 2
        '
        'txtPrnData2
        '
        Me.txtPrnData2.ContextMenuStrip = Me.cMnuUseData
        Me.txtPrnData2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPrnData2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrnData2.Location = New System.Drawing.Point(0, 0)
        Me.txtPrnData2.Multiline = True
        Me.txtPrnData2.Name = "txtPrnData2"
        Me.txtPrnData2.ReadOnly = True
        Me.txtPrnData2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPrnData2.Size = New System.Drawing.Size(380, 204)
        Me.txtPrnData2.TabIndex = 1
        '
        'webPrnData2
        '
        Me.webPrnData2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webPrnData2.Location = New System.Drawing.Point(0, 0)
        Me.webPrnData2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webPrnData2.Name = "webPrnData2"
        Me.webPrnData2.Size = New System.Drawing.Size(376, 204)
        Me.webPrnData2.TabIndex = 0
        '
        'TabPrnData3
        '
        Me.TabPrnData3.Controls.Add(Me.tabPrnData3SplitContainer)
        Me.TabPrnData3.Location = New System.Drawing.Point(4, 22)
        Me.TabPrnData3.Name = "TabPrnData3"
        Me.TabPrnData3.Size = New System.Drawing.Size(760, 204)
        Me.TabPrnData3.TabIndex = 3
        Me.TabPrnData3.Text = "Druckdaten 3"
        '
        'tabPrnData3SplitContainer
        '
        Me.tabPrnData3SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPrnData3SplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.tabPrnData3SplitContainer.Name = "tabPrnData3SplitContainer"
        '
        'tabPrnData3SplitContainer.Panel1
        '
        Me.tabPrnData3SplitContainer.Panel1.Controls.Add(Me.txtPrnData3)
        '
        'tabPrnData3SplitContainer.Panel2
        '
        Me.tabPrnData3SplitContainer.Panel2.Controls.Add(Me.webPrnData3)
        Me.tabPrnData3SplitContainer.Size = New System.Drawing.Size(760, 204)
        Me.tabPrnData3SplitContainer.SplitterDistance = 373
        Me.tabPrnData3SplitContainer.TabIndex = 2
        '
        'txtPrnData3
        '
        Me.txtPrnData3.ContextMenuStrip = Me.cMnuUseData
        Me.txtPrnData3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPrnData3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrnData3.Location = New System.Drawing.Point(0, 0)
        Me.txtPrnData3.Multiline = True
        Me.txtPrnData3.Name = "txtPrnData3"
        Me.txtPrnData3.ReadOnly = True
        Me.txtPrnData3.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPrnData3.Size = New System.Drawing.Size(373, 204)
        Me.txtPrnData3.TabIndex = 1
        '
        'webPrnData3
        '
        Me.webPrnData3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webPrnData3.Location = New System.Drawing.Point(0, 0)
        Me.webPrnData3.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webPrnData3.Name = "webPrnData3"
        Me.webPrnData3.Size = New System.Drawing.Size(383, 204)
        Me.webPrnData3.TabIndex = 0
        '
        'lblLabelData
        '
        Me.lblLabelData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLabelData.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLabelData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabelData.Location = New System.Drawing.Point(0, 0)
        Me.lblLabelData.MinimumSize = New System.Drawing.Size(2, 23)
        Me.lblLabelData.Name = "lblLabelData"
        Me.lblLabelData.Padding = New System.Windows.Forms.Padding(4)
        Me.lblLabelData.Size = New System.Drawing.Size(768, 26)
        Me.lblLabelData.TabIndex = 1
        Me.lblLabelData.Text = "LabelData"
        Me.lblLabelData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'frmPrinting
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
        Me.Name = "frmPrinting"
        Me.Text = "Etikettennachdruck"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.cMnuUseData.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridPieces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMnuSelectData.ResumeLayout(False)
        Me.TabLabelData.ResumeLayout(False)
        Me.TabEtkData.ResumeLayout(False)
        Me.tabEtkDataSplitContainer.Panel1.ResumeLayout(False)
        Me.tabEtkDataSplitContainer.Panel1.PerformLayout()
        Me.tabEtkDataSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.tabEtkDataSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabEtkDataSplitContainer.ResumeLayout(False)
        Me.TabInkData.ResumeLayout(False)
        Me.tabInkDataSplitContainer.Panel1.ResumeLayout(False)
        Me.tabInkDataSplitContainer.Panel1.PerformLayout()
        Me.tabInkDataSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.tabInkDataSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabInkDataSplitContainer.ResumeLayout(False)
        Me.TabPrnData1.ResumeLayout(False)
        Me.tabPrnData1SplitContainer.Panel1.ResumeLayout(False)
        Me.tabPrnData1SplitContainer.Panel1.PerformLayout()
        Me.tabPrnData1SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.tabPrnData1SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPrnData1SplitContainer.ResumeLayout(False)
        Me.TabPrnData2.ResumeLayout(False)
        Me.tabPrnData2SplitContainer.Panel1.ResumeLayout(False)
        Me.tabPrnData2SplitContainer.Panel1.PerformLayout()
        Me.tabPrnData2SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.tabPrnData2SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPrnData2SplitContainer.ResumeLayout(False)
        Me.TabPrnData3.ResumeLayout(False)
        Me.tabPrnData3SplitContainer.Panel1.ResumeLayout(False)
        Me.tabPrnData3SplitContainer.Panel1.PerformLayout()
        Me.tabPrnData3SplitContainer.Panel2.ResumeLayout(False)
        CType(Me.tabPrnData3SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPrnData3SplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuUseData As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrgReprint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridPieces As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblTargetPrinter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cMnuPrintThisLabel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuCopyThisEtkLabelFormat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents cMnuSelectData As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblLabelData As MyTempLabel
    Friend WithEvents cMnuOptiGridSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuSaveVisbleColumns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabEtkData As System.Windows.Forms.TabPage
    Friend WithEvents tabEtkDataSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents txtEtkLabel As System.Windows.Forms.TextBox
    Friend WithEvents webEtkLabel As System.Windows.Forms.WebBrowser
    Friend WithEvents TabInkData As System.Windows.Forms.TabPage
    Friend WithEvents tabInkDataSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents txtInkLabel As System.Windows.Forms.TextBox
    Friend WithEvents webInkLabel As System.Windows.Forms.WebBrowser
    Friend WithEvents TabLabelData As valroLix.MyTempTabControl
    Friend WithEvents TabPrnData1 As System.Windows.Forms.TabPage
    Friend WithEvents tabPrnData1SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents txtPrnData1 As System.Windows.Forms.TextBox
    Friend WithEvents webPrnData1 As System.Windows.Forms.WebBrowser
    Friend WithEvents TabPrnData2 As System.Windows.Forms.TabPage
    Friend WithEvents tabPrnData2SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents txtPrnData2 As System.Windows.Forms.TextBox
    Friend WithEvents webPrnData2 As System.Windows.Forms.WebBrowser
    Friend WithEvents TabPrnData3 As System.Windows.Forms.TabPage
    Friend WithEvents tabPrnData3SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents txtPrnData3 As System.Windows.Forms.TextBox
    Friend WithEvents webPrnData3 As System.Windows.Forms.WebBrowser
End Class
