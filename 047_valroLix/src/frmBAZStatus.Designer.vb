<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBAZStatus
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBAZStatus))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoadConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptiGridSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowPLCVar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridStationen = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cMnuEditTable = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuInsertRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuDeleteRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridStationen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMnuEditTable.SuspendLayout()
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
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuViewSelection, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(772, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLoadConfig, Me.mnuScanConfig, Me.mnuSaveConfig, Me.ToolStripSeparator2, Me.mnuVersion})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuLoadConfig
        '
        Me.mnuLoadConfig.Name = "mnuLoadConfig"
        Me.mnuLoadConfig.Size = New System.Drawing.Size(180, 22)
        Me.mnuLoadConfig.Text = "Laden"
        '
        'mnuScanConfig
        '
        Me.mnuScanConfig.Name = "mnuScanConfig"
        Me.mnuScanConfig.Size = New System.Drawing.Size(180, 22)
        Me.mnuScanConfig.Text = "Scan Konfiguration"
        '
        'mnuSaveConfig
        '
        Me.mnuSaveConfig.Name = "mnuSaveConfig"
        Me.mnuSaveConfig.Size = New System.Drawing.Size(180, 22)
        Me.mnuSaveConfig.Text = "Speichern"
        '
        'mnuViewSelection
        '
        Me.mnuViewSelection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh, Me.mnuOptiGridSize, Me.mnuShowPLCVar, Me.ToolStripSeparator1})
        Me.mnuViewSelection.Name = "mnuViewSelection"
        Me.mnuViewSelection.Size = New System.Drawing.Size(59, 20)
        Me.mnuViewSelection.Text = "Ansicht"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(204, 22)
        Me.mnuRefresh.Text = "Alktualisieren"
        '
        'mnuOptiGridSize
        '
        Me.mnuOptiGridSize.Name = "mnuOptiGridSize"
        Me.mnuOptiGridSize.Size = New System.Drawing.Size(204, 22)
        Me.mnuOptiGridSize.Text = "Spaltenbreite optimieren"
        '
        'mnuShowPLCVar
        '
        Me.mnuShowPLCVar.Name = "mnuShowPLCVar"
        Me.mnuShowPLCVar.Size = New System.Drawing.Size(204, 22)
        Me.mnuShowPLCVar.Text = "SPS-Verknüpfung"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(201, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInfo})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 412)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(772, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'lblInfo
        '
        Me.lblInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblInfo.Image = CType(resources.GetObject("lblInfo.Image"), System.Drawing.Image)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(44, 22)
        Me.lblInfo.Text = "Info"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(772, 25)
        Me.ToolStrip2.TabIndex = 4
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 49)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridStationen)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelRight)
        Me.SplitContainer1.Size = New System.Drawing.Size(772, 363)
        Me.SplitContainer1.SplitterDistance = 672
        Me.SplitContainer1.TabIndex = 5
        '
        'gridStationen
        '
        Me.gridStationen.AllowColMove = False
        Me.gridStationen.AllowFilter = False
        Me.gridStationen.AllowSort = False
        Me.gridStationen.AlternatingRows = True
        Me.gridStationen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridStationen.ContextMenuStrip = Me.cMnuEditTable
        Me.gridStationen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridStationen.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridStationen.Images.Add(CType(resources.GetObject("gridStationen.Images"), System.Drawing.Image))
        Me.gridStationen.Location = New System.Drawing.Point(0, 0)
        Me.gridStationen.Margin = New System.Windows.Forms.Padding(2)
        Me.gridStationen.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        Me.gridStationen.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridStationen.Name = "gridStationen"
        Me.gridStationen.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridStationen.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridStationen.PreviewInfo.ZoomFactor = 75.0R
        Me.gridStationen.PrintInfo.PageSettings = CType(resources.GetObject("gridStationen.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridStationen.RowHeight = 30
        Me.gridStationen.Size = New System.Drawing.Size(672, 363)
        Me.gridStationen.TabIndex = 3
        Me.gridStationen.Text = "C1TrueDBGrid1"
        Me.gridStationen.UseCompatibleTextRendering = False
        Me.gridStationen.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.System
        Me.gridStationen.PropBag = resources.GetString("gridStationen.PropBag")
        '
        'cMnuEditTable
        '
        Me.cMnuEditTable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuInsertRow, Me.cMnuDeleteRow})
        Me.cMnuEditTable.Name = "cMnuEditTable"
        Me.cMnuEditTable.Size = New System.Drawing.Size(143, 48)
        '
        'cMnuInsertRow
        '
        Me.cMnuInsertRow.Enabled = False
        Me.cMnuInsertRow.Image = CType(resources.GetObject("cMnuInsertRow.Image"), System.Drawing.Image)
        Me.cMnuInsertRow.Name = "cMnuInsertRow"
        Me.cMnuInsertRow.Size = New System.Drawing.Size(142, 22)
        Me.cMnuInsertRow.Text = "Einfüge Zeile"
        '
        'cMnuDeleteRow
        '
        Me.cMnuDeleteRow.Enabled = False
        Me.cMnuDeleteRow.Image = CType(resources.GetObject("cMnuDeleteRow.Image"), System.Drawing.Image)
        Me.cMnuDeleteRow.Name = "cMnuDeleteRow"
        Me.cMnuDeleteRow.Size = New System.Drawing.Size(142, 22)
        Me.cMnuDeleteRow.Text = "Lösche Zeile"
        '
        'PanelRight
        '
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRight.Location = New System.Drawing.Point(0, 0)
        Me.PanelRight.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(96, 363)
        Me.PanelRight.TabIndex = 1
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
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(180, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.Image = CType(resources.GetObject("mnuSubVersion.Image"), System.Drawing.Image)
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(180, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(177, 6)
        '
        'frmBAZStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 526)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmBAZStatus"
        Me.Text = "Anlagenstatus"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridStationen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMnuEditTable.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gridStationen As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuShowPLCVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents mnuLoadConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuEditTable As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuInsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuDeleteRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents mnuOptiGridSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
End Class
