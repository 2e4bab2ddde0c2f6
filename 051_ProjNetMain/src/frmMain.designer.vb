Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    '         Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    '         Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Style1 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style2 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style3 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style4 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style5 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style16 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim Style6 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style7 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style8 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Dim Style9 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.mnuMaschdat = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMaschkonst = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSPSHand = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSPSError = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWatch = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMeldungen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAnlagenstatus = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTeileverfolgung = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAchshand = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNCIKanal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCNC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuVisibleOnOff = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tmr = New System.Windows.Forms.Timer(Me.components)
        Me.lblSPS = New System.Windows.Forms.Label
        Me.flex = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.SplitMain = New System.Windows.Forms.SplitContainer
        Me.SplitGridPic = New System.Windows.Forms.SplitContainer
        Me.TabMain = New System.Windows.Forms.TabControl
        Me.TabPageMaschdat = New System.Windows.Forms.TabPage
        Me.gridDrop = New C1.Win.C1TrueDBGrid.C1TrueDBDropdown
        Me.grid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.mnuContextGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpEditOnOff = New System.Windows.Forms.ToolStripMenuItem
        Me.TabPageMaschkonst = New System.Windows.Forms.TabPage
        Me.TabPageSPSHand = New System.Windows.Forms.TabPage
        Me.mnuContextTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuContextTreeDelSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuContextExportSelection = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuContextImportDataFromMedia = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip.SuspendLayout()
        CType(Me.flex, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        CType(Me.SplitGridPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitGridPic.Panel1.SuspendLayout()
        Me.SplitGridPic.SuspendLayout()
        Me.TabMain.SuspendLayout()
        Me.TabPageMaschdat.SuspendLayout()
        CType(Me.gridDrop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextGrid.SuspendLayout()
        Me.mnuContextTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMaschdat, Me.mnuMaschkonst, Me.mnuSPSHand, Me.mnuSPSError, Me.mnuWatch, Me.mnuMeldungen, Me.mnuAnlagenstatus, Me.mnuTeileverfolgung, Me.mnuAchshand, Me.mnuNCIKanal, Me.mnuCNC, Me.mnuEditOnOff, Me.mnuVisibleOnOff, Me.mnuExit})
        Me.MenuStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(650, 23)
        Me.MenuStrip.TabIndex = 1
        Me.MenuStrip.Text = "MenuStrip"
        '
        'mnuMaschdat
        '
        Me.mnuMaschdat.Name = "mnuMaschdat"
        Me.mnuMaschdat.Size = New System.Drawing.Size(71, 19)
        Me.mnuMaschdat.Text = "Maschdat"
        '
        'mnuMaschkonst
        '
        Me.mnuMaschkonst.Name = "mnuMaschkonst"
        Me.mnuMaschkonst.Size = New System.Drawing.Size(84, 19)
        Me.mnuMaschkonst.Text = "MaschKonst"
        '
        'mnuSPSHand
        '
        Me.mnuSPSHand.Name = "mnuSPSHand"
        Me.mnuSPSHand.Size = New System.Drawing.Size(67, 19)
        Me.mnuSPSHand.Text = "SPSHand"
        '
        'mnuSPSError
        '
        Me.mnuSPSError.Name = "mnuSPSError"
        Me.mnuSPSError.Size = New System.Drawing.Size(70, 19)
        Me.mnuSPSError.Text = "SPSFehler"
        '
        'mnuWatch
        '
        Me.mnuWatch.Name = "mnuWatch"
        Me.mnuWatch.Size = New System.Drawing.Size(53, 19)
        Me.mnuWatch.Text = "Watch"
        '
        'mnuMeldungen
        '
        Me.mnuMeldungen.Name = "mnuMeldungen"
        Me.mnuMeldungen.Size = New System.Drawing.Size(80, 19)
        Me.mnuMeldungen.Text = "Meldungen"
        '
        'mnuAnlagenstatus
        '
        Me.mnuAnlagenstatus.Name = "mnuAnlagenstatus"
        Me.mnuAnlagenstatus.Size = New System.Drawing.Size(94, 19)
        Me.mnuAnlagenstatus.Text = "Anlagenstatus"
        Me.mnuAnlagenstatus.Visible = False
        '
        'mnuTeileverfolgung
        '
        Me.mnuTeileverfolgung.Name = "mnuTeileverfolgung"
        Me.mnuTeileverfolgung.Size = New System.Drawing.Size(101, 19)
        Me.mnuTeileverfolgung.Text = "Teileverfolgung"
        Me.mnuTeileverfolgung.Visible = False
        '
        'mnuAchshand
        '
        Me.mnuAchshand.Name = "mnuAchshand"
        Me.mnuAchshand.Size = New System.Drawing.Size(79, 19)
        Me.mnuAchshand.Text = "Achs-Hand"
        Me.mnuAchshand.Visible = False
        '
        'mnuNCIKanal
        '
        Me.mnuNCIKanal.AccessibleName = "NCI"
        Me.mnuNCIKanal.Name = "mnuNCIKanal"
        Me.mnuNCIKanal.Size = New System.Drawing.Size(39, 19)
        Me.mnuNCIKanal.Text = "NCI"
        Me.mnuNCIKanal.Visible = False
        '
        'mnuCNC
        '
        Me.mnuCNC.AccessibleName = "CNC"
        Me.mnuCNC.Name = "mnuCNC"
        Me.mnuCNC.Size = New System.Drawing.Size(44, 19)
        Me.mnuCNC.Text = "CNC"
        Me.mnuCNC.Visible = False
        '
        'mnuEditOnOff
        '
        Me.mnuEditOnOff.Name = "mnuEditOnOff"
        Me.mnuEditOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEditOnOff.Size = New System.Drawing.Size(80, 19)
        Me.mnuEditOnOff.Text = "Edit On/Off"
        '
        'mnuVisibleOnOff
        '
        Me.mnuVisibleOnOff.Name = "mnuVisibleOnOff"
        Me.mnuVisibleOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuVisibleOnOff.Size = New System.Drawing.Size(94, 19)
        Me.mnuVisibleOnOff.Text = "Visible On/Off"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 19)
        Me.mnuExit.Text = "Ende"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 365)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(650, 67)
        Me.Panel1.TabIndex = 4
        '
        'tmr
        '
        Me.tmr.Enabled = True
        Me.tmr.Interval = 200
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 342)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(650, 23)
        Me.lblSPS.TabIndex = 9
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'flex
        '
        Me.flex.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.flex.AllowEditing = False
        Me.flex.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.flex.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flex.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.flex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flex.Location = New System.Drawing.Point(0, 0)
        Me.flex.Margin = New System.Windows.Forms.Padding(2)
        Me.flex.Name = "flex"
        Me.flex.Rows.DefaultSize = 32
        Me.flex.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.flex.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.flex.ShowCellLabels = True
        Me.flex.ShowCursor = True
        Me.flex.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.flex.ShowThemedHeaders = C1.Win.C1FlexGrid.ShowThemedHeadersEnum.Both
        Me.flex.Size = New System.Drawing.Size(252, 319)
        Me.flex.TabIndex = 8
        '
        'SplitMain
        '
        Me.SplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitMain.Location = New System.Drawing.Point(0, 23)
        Me.SplitMain.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitMain.Name = "SplitMain"
        '
        'SplitMain.Panel1
        '
        Me.SplitMain.Panel1.Controls.Add(Me.flex)
        Me.SplitMain.Panel1MinSize = 0
        '
        'SplitMain.Panel2
        '
        Me.SplitMain.Panel2.Controls.Add(Me.SplitGridPic)
        Me.SplitMain.Size = New System.Drawing.Size(650, 319)
        Me.SplitMain.SplitterDistance = 252
        Me.SplitMain.SplitterWidth = 3
        Me.SplitMain.TabIndex = 11
        Me.SplitMain.TabStop = False
        '
        'SplitGridPic
        '
        Me.SplitGridPic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitGridPic.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitGridPic.Location = New System.Drawing.Point(0, 0)
        Me.SplitGridPic.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitGridPic.Name = "SplitGridPic"
        '
        'SplitGridPic.Panel1
        '
        Me.SplitGridPic.Panel1.Controls.Add(Me.TabMain)
        Me.SplitGridPic.Size = New System.Drawing.Size(395, 319)
        Me.SplitGridPic.SplitterDistance = 367
        Me.SplitGridPic.SplitterWidth = 3
        Me.SplitGridPic.TabIndex = 8
        Me.SplitGridPic.TabStop = False
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TabPageMaschdat)
        Me.TabMain.Controls.Add(Me.TabPageMaschkonst)
        Me.TabMain.Controls.Add(Me.TabPageSPSHand)
        Me.TabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabMain.Location = New System.Drawing.Point(0, 0)
        Me.TabMain.Margin = New System.Windows.Forms.Padding(2)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(367, 319)
        Me.TabMain.TabIndex = 0
        Me.TabMain.TabStop = False
        '
        'TabPageMaschdat
        '
        Me.TabPageMaschdat.BackColor = System.Drawing.Color.Transparent
        Me.TabPageMaschdat.Controls.Add(Me.gridDrop)
        Me.TabPageMaschdat.Controls.Add(Me.grid1)
        Me.TabPageMaschdat.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPageMaschdat.Location = New System.Drawing.Point(4, 22)
        Me.TabPageMaschdat.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageMaschdat.Name = "TabPageMaschdat"
        Me.TabPageMaschdat.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageMaschdat.Size = New System.Drawing.Size(359, 293)
        Me.TabPageMaschdat.TabIndex = 0
        Me.TabPageMaschdat.Text = "Maschinendaten"
        '
        'gridDrop
        '
        Me.gridDrop.AllowColMove = True
        Me.gridDrop.AllowColSelect = True
        Me.gridDrop.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.AllRows
        Me.gridDrop.AlternatingRows = False
        Me.gridDrop.CaptionHeight = 17
        Me.gridDrop.CaptionStyle = Style1
        Me.gridDrop.ColumnCaptionHeight = 19
        Me.gridDrop.ColumnFooterHeight = 19
        Me.gridDrop.ColumnSelectorStyle = Style2
        Me.gridDrop.EvenRowStyle = Style3
        Me.gridDrop.FetchRowStyles = False
        Me.gridDrop.FooterStyle = Style4
        Me.gridDrop.HeadingStyle = Style5
        Me.gridDrop.HighLightRowStyle = Style16
        Me.gridDrop.Images.Add(CType(resources.GetObject("gridDrop.Images"), System.Drawing.Image))
        Me.gridDrop.Location = New System.Drawing.Point(24, 111)
        Me.gridDrop.Margin = New System.Windows.Forms.Padding(2)
        Me.gridDrop.Name = "gridDrop"
        Me.gridDrop.OddRowStyle = Style6
        Me.gridDrop.RecordSelectorStyle = Style7
        Me.gridDrop.RowDivider.Color = System.Drawing.Color.DarkGray
        Me.gridDrop.RowDivider.Style = C1.Win.C1TrueDBGrid.LineStyleEnum.Single
        Me.gridDrop.RowHeight = 15
        Me.gridDrop.RowSelectorStyle = Style8
        Me.gridDrop.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.gridDrop.ScrollTips = False
        Me.gridDrop.Size = New System.Drawing.Size(312, 134)
        Me.gridDrop.Style = Style9
        Me.gridDrop.TabIndex = 10
        Me.gridDrop.Text = "DropDown"
        Me.gridDrop.UseCompatibleTextRendering = False
        Me.gridDrop.Visible = False
        Me.gridDrop.PropBag = resources.GetString("gridDrop.PropBag")
        '
        'grid1
        '
        Me.grid1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.grid1.Caption = "Caption"
        Me.grid1.CaptionHeight = 17
        Me.grid1.ContextMenuStrip = Me.mnuContextGrid
        Me.grid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid1.Images.Add(CType(resources.GetObject("grid1.Images"), System.Drawing.Image))
        Me.grid1.Location = New System.Drawing.Point(2, 2)
        Me.grid1.Margin = New System.Windows.Forms.Padding(2)
        Me.grid1.Name = "grid1"
        Me.grid1.PictureCurrentRow = CType(resources.GetObject("grid1.PictureCurrentRow"), System.Drawing.Image)
        Me.grid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid1.PreviewInfo.ZoomFactor = 75.0R
        Me.grid1.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.grid1.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid1.PrintInfo.PageSettings = CType(resources.GetObject("grid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid1.RowHeight = 15
        Me.grid1.Size = New System.Drawing.Size(355, 289)
        Me.grid1.TabIndex = 9
        Me.grid1.Text = "C1TrueDBGrid1"
        Me.grid1.UseCompatibleTextRendering = False
        Me.grid1.PropBag = resources.GetString("grid1.PropBag")
        '
        'mnuContextGrid
        '
        Me.mnuContextGrid.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpEditOnOff})
        Me.mnuContextGrid.Name = "mnuContextGrid"
        Me.mnuContextGrid.Size = New System.Drawing.Size(136, 26)
        '
        'mnuPopUpEditOnOff
        '
        Me.mnuPopUpEditOnOff.Name = "mnuPopUpEditOnOff"
        Me.mnuPopUpEditOnOff.Size = New System.Drawing.Size(135, 22)
        Me.mnuPopUpEditOnOff.Text = "Edit On/Off"
        '
        'TabPageMaschkonst
        '
        Me.TabPageMaschkonst.Location = New System.Drawing.Point(4, 22)
        Me.TabPageMaschkonst.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageMaschkonst.Name = "TabPageMaschkonst"
        Me.TabPageMaschkonst.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageMaschkonst.Size = New System.Drawing.Size(359, 293)
        Me.TabPageMaschkonst.TabIndex = 1
        Me.TabPageMaschkonst.Text = "Konstanten"
        '
        'TabPageSPSHand
        '
        Me.TabPageSPSHand.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSPSHand.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageSPSHand.Name = "TabPageSPSHand"
        Me.TabPageSPSHand.Size = New System.Drawing.Size(359, 293)
        Me.TabPageSPSHand.TabIndex = 2
        Me.TabPageSPSHand.Text = "SPSHand"
        '
        'mnuContextTree
        '
        Me.mnuContextTree.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuContextTreeDelSelect, Me.mnuContextExportSelection, Me.mnuContextImportDataFromMedia})
        Me.mnuContextTree.Name = "mnuContextTree"
        Me.mnuContextTree.Size = New System.Drawing.Size(203, 70)
        '
        'mnuContextTreeDelSelect
        '
        Me.mnuContextTreeDelSelect.Name = "mnuContextTreeDelSelect"
        Me.mnuContextTreeDelSelect.Size = New System.Drawing.Size(202, 22)
        Me.mnuContextTreeDelSelect.Text = "Delete Selection"
        '
        'mnuContextExportSelection
        '
        Me.mnuContextExportSelection.Name = "mnuContextExportSelection"
        Me.mnuContextExportSelection.Size = New System.Drawing.Size(202, 22)
        Me.mnuContextExportSelection.Text = "Export selected Data"
        '
        'mnuContextImportDataFromMedia
        '
        Me.mnuContextImportDataFromMedia.Name = "mnuContextImportDataFromMedia"
        Me.mnuContextImportDataFromMedia.Size = New System.Drawing.Size(202, 22)
        Me.mnuContextImportDataFromMedia.Text = "Import Data from Media"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 432)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Maschine"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        CType(Me.flex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.ResumeLayout(False)
        Me.SplitGridPic.Panel1.ResumeLayout(False)
        CType(Me.SplitGridPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitGridPic.ResumeLayout(False)
        Me.TabMain.ResumeLayout(False)
        Me.TabPageMaschdat.ResumeLayout(False)
        CType(Me.gridDrop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextGrid.ResumeLayout(False)
        Me.mnuContextTree.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuMaschdat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMaschkonst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSPSHand As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSPSError As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tmr As System.Windows.Forms.Timer
    Friend WithEvents mnuMeldungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAnlagenstatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeileverfolgung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAchshand As System.Windows.Forms.ToolStripMenuItem

End Class
