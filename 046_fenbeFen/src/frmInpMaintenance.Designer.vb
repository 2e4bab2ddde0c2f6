<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInpMaintenance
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInpMaintenance))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuLoadData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveData = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridInpMaintenance = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cMnuInpTab = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuInpTabDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuInpTabNewEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuInpTabEditEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuInpTabCopyEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuInpTabSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuInpTabDelEntry = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuInpTabQuit = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.displPicture = New System.Windows.Forms.PictureBox()
        Me.displHelp = New System.Windows.Forms.WebBrowser()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.lblInputInfo = New System.Windows.Forms.ToolStripLabel()
        Me.lblLastCheck = New System.Windows.Forms.ToolStripLabel()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridInpMaintenance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMnuInpTab.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.displPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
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
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDelFilter, Me.ToolStripSeparator2, Me.mnuRefresh, Me.ToolStripSeparator5, Me.mnuLoadData, Me.mnuSaveData, Me.ToolStripSeparator1, Me.mnuVersion})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuDelFilter
        '
        Me.mnuDelFilter.Name = "mnuDelFilter"
        Me.mnuDelFilter.Size = New System.Drawing.Size(158, 22)
        Me.mnuDelFilter.Text = "Lösche Filter"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(155, 6)
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(158, 22)
        Me.mnuRefresh.Text = "Aktualisieren"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(155, 6)
        '
        'mnuLoadData
        '
        Me.mnuLoadData.Name = "mnuLoadData"
        Me.mnuLoadData.Size = New System.Drawing.Size(158, 22)
        Me.mnuLoadData.Text = "Lade Einträge"
        '
        'mnuSaveData
        '
        Me.mnuSaveData.Name = "mnuSaveData"
        Me.mnuSaveData.Size = New System.Drawing.Size(158, 22)
        Me.mnuSaveData.Text = "Sichere Einträge"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(155, 6)
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(158, 22)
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
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridInpMaintenance)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer1.Size = New System.Drawing.Size(772, 388)
        Me.SplitContainer1.SplitterDistance = 212
        Me.SplitContainer1.TabIndex = 5
        '
        'gridInpMaintenance
        '
        Me.gridInpMaintenance.AllowColMove = False
        Me.gridInpMaintenance.AllowColSelect = False
        Me.gridInpMaintenance.AllowFilter = False
        Me.gridInpMaintenance.AllowUpdate = False
        Me.gridInpMaintenance.AllowUpdateOnBlur = False
        Me.gridInpMaintenance.AlternatingRows = True
        Me.gridInpMaintenance.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridInpMaintenance.ContextMenuStrip = Me.cMnuInpTab
        Me.gridInpMaintenance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridInpMaintenance.FilterBar = True
        Me.gridInpMaintenance.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridInpMaintenance.Images.Add(CType(resources.GetObject("gridInpMaintenance.Images"), System.Drawing.Image))
        Me.gridInpMaintenance.Location = New System.Drawing.Point(0, 0)
        Me.gridInpMaintenance.Margin = New System.Windows.Forms.Padding(2)
        Me.gridInpMaintenance.MarqueeStyle = CType(3, C1.Win.C1TrueDBGrid.MarqueeEnum)
        Me.gridInpMaintenance.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridInpMaintenance.Name = "gridInpMaintenance"
        Me.gridInpMaintenance.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridInpMaintenance.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridInpMaintenance.PreviewInfo.ZoomFactor = 75.0R
        Me.gridInpMaintenance.PrintInfo.MeasurementDevice = CType(1, C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum)
        Me.gridInpMaintenance.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridInpMaintenance.PrintInfo.PageSettings = CType(resources.GetObject("gridInpMaintenance.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridInpMaintenance.Size = New System.Drawing.Size(772, 212)
        Me.gridInpMaintenance.TabIndex = 0
        Me.gridInpMaintenance.Text = "C1TrueDBGrid1"
        Me.gridInpMaintenance.UseCompatibleTextRendering = False
        Me.gridInpMaintenance.VisualStyle = CType(1, C1.Win.C1TrueDBGrid.VisualStyle)
        Me.gridInpMaintenance.PropBag = resources.GetString("gridInpMaintenance.PropBag")
        '
        'cMnuInpTab
        '
        Me.cMnuInpTab.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuInpTab.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuInpTabDelFilter, Me.cMnuInpTabNewEntry, Me.cMnuInpTabEditEntry, Me.cMnuInpTabCopyEntry, Me.cMnuInpTabSave, Me.cMnuInpTabDelEntry, Me.cMnuInpTabQuit})
        Me.cMnuInpTab.Name = "cMnuAdditionalTab"
        Me.cMnuInpTab.Size = New System.Drawing.Size(208, 158)
        '
        'cMnuInpTabDelFilter
        '
        Me.cMnuInpTabDelFilter.Name = "cMnuInpTabDelFilter"
        Me.cMnuInpTabDelFilter.Size = New System.Drawing.Size(207, 22)
        Me.cMnuInpTabDelFilter.Text = "Lösche Filter"
        '
        'cMnuInpTabNewEntry
        '
        Me.cMnuInpTabNewEntry.Name = "cMnuInpTabNewEntry"
        Me.cMnuInpTabNewEntry.Size = New System.Drawing.Size(207, 22)
        Me.cMnuInpTabNewEntry.Text = "Neuer Eintrag"
        '
        'cMnuInpTabEditEntry
        '
        Me.cMnuInpTabEditEntry.Name = "cMnuInpTabEditEntry"
        Me.cMnuInpTabEditEntry.Size = New System.Drawing.Size(207, 22)
        Me.cMnuInpTabEditEntry.Text = "Bearbeite Eintrag"
        '
        'cMnuInpTabCopyEntry
        '
        Me.cMnuInpTabCopyEntry.Name = "cMnuInpTabCopyEntry"
        Me.cMnuInpTabCopyEntry.Size = New System.Drawing.Size(207, 22)
        Me.cMnuInpTabCopyEntry.Text = "Kopiere Eintrag"
        '
        'cMnuInpTabSave
        '
        Me.cMnuInpTabSave.Name = "cMnuInpTabSave"
        Me.cMnuInpTabSave.Size = New System.Drawing.Size(207, 22)
        Me.cMnuInpTabSave.Text = "Sichere Eintäge"
        '
        'cMnuInpTabDelEntry
        '
        Me.cMnuInpTabDelEntry.Name = "cMnuInpTabDelEntry"
        Me.cMnuInpTabDelEntry.Size = New System.Drawing.Size(207, 22)
        Me.cMnuInpTabDelEntry.Text = "Lösche Eintrag"
        '
        'cMnuInpTabQuit
        '
        Me.cMnuInpTabQuit.Name = "cMnuInpTabQuit"
        Me.cMnuInpTabQuit.Size = New System.Drawing.Size(207, 22)
        Me.cMnuInpTabQuit.Text = "Quittiere Meldungszähler"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.displPicture)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.displHelp)
        Me.SplitContainer2.Size = New System.Drawing.Size(772, 147)
        Me.SplitContainer2.SplitterDistance = 256
        Me.SplitContainer2.TabIndex = 1
        '
        'displPicture
        '
        Me.displPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.displPicture.Location = New System.Drawing.Point(0, 0)
        Me.displPicture.Name = "displPicture"
        Me.displPicture.Size = New System.Drawing.Size(256, 147)
        Me.displPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.displPicture.TabIndex = 0
        Me.displPicture.TabStop = False
        '
        'displHelp
        '
        Me.displHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.displHelp.Location = New System.Drawing.Point(0, 0)
        Me.displHelp.MinimumSize = New System.Drawing.Size(20, 20)
        Me.displHelp.Name = "displHelp"
        Me.displHelp.Size = New System.Drawing.Size(512, 147)
        Me.displHelp.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInputInfo, Me.lblLastCheck})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(772, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'lblInputInfo
        '
        Me.lblInputInfo.Name = "lblInputInfo"
        Me.lblInputInfo.Size = New System.Drawing.Size(56, 22)
        Me.lblInputInfo.Text = "Inputinfo"
        '
        'lblLastCheck
        '
        Me.lblLastCheck.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblLastCheck.Name = "lblLastCheck"
        Me.lblLastCheck.Size = New System.Drawing.Size(64, 22)
        Me.lblLastCheck.Text = "CheckDate"
        Me.lblLastCheck.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 30000
        '
        'frmInpMaintenance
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
        Me.Name = "frmInpMaintenance"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wartungsanforderungen über Eingangskontrolle"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridInpMaintenance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMnuInpTab.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.displPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gridInpMaintenance As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cMnuInpTab As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuInpTabDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuInpTabDelEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents cMnuInpTabNewEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuInpTabEditEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuInpTabCopyEntry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cMnuInpTabSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoadData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents displPicture As System.Windows.Forms.PictureBox
    Friend WithEvents displHelp As System.Windows.Forms.WebBrowser
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblInputInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblLastCheck As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cMnuInpTabQuit As System.Windows.Forms.ToolStripMenuItem

End Class
