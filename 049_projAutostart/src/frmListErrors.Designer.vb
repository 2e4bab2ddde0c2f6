<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListErrors
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListErrors))
        Me.grid = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShowError = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteCurrendViewedRows = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetSelDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGoToMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelFilterScrollToMark = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProtokoll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetDay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToday = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBereich = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTypfilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTypfilterAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTypfilterInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTypfilterWarn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTypfilterError = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSuccessAudit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFailureAudit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilter = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScrollToSelectionOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteAllEvents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.iml = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid.ContextMenuStrip = Me.ContextMenuStrip1
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Location = New System.Drawing.Point(0, 52)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.RowTemplate.Height = 24
        Me.grid.Size = New System.Drawing.Size(736, 496)
        Me.grid.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuShowError, Me.mnuExportSelection, Me.mnuDeleteCurrendViewedRows, Me.mnuSelection})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(220, 114)
        '
        'mnuCopy
        '
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(219, 22)
        Me.mnuCopy.Text = "Copy"
        '
        'mnuShowError
        '
        Me.mnuShowError.Name = "mnuShowError"
        Me.mnuShowError.Size = New System.Drawing.Size(219, 22)
        Me.mnuShowError.Text = "Show Cell"
        '
        'mnuExportSelection
        '
        Me.mnuExportSelection.Name = "mnuExportSelection"
        Me.mnuExportSelection.Size = New System.Drawing.Size(219, 22)
        Me.mnuExportSelection.Text = "Export Selection"
        '
        'mnuDeleteCurrendViewedRows
        '
        Me.mnuDeleteCurrendViewedRows.Name = "mnuDeleteCurrendViewedRows"
        Me.mnuDeleteCurrendViewedRows.Size = New System.Drawing.Size(219, 22)
        Me.mnuDeleteCurrendViewedRows.Text = "Delete currend viewed rows"
        '
        'mnuSelection
        '
        Me.mnuSelection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetSel, Me.mnuSetSelDelFilter, Me.mnuGoToMark, Me.mnuDelFilterScrollToMark})
        Me.mnuSelection.Name = "mnuSelection"
        Me.mnuSelection.Size = New System.Drawing.Size(219, 22)
        Me.mnuSelection.Text = "Selection"
        '
        'mnuSetSel
        '
        Me.mnuSetSel.Name = "mnuSetSel"
        Me.mnuSetSel.Size = New System.Drawing.Size(285, 22)
        Me.mnuSetSel.Text = "Setze Markierung"
        '
        'mnuSetSelDelFilter
        '
        Me.mnuSetSelDelFilter.Name = "mnuSetSelDelFilter"
        Me.mnuSetSelDelFilter.Size = New System.Drawing.Size(285, 22)
        Me.mnuSetSelDelFilter.Text = "Setze Markierung und lösche Filter"
        '
        'mnuGoToMark
        '
        Me.mnuGoToMark.Name = "mnuGoToMark"
        Me.mnuGoToMark.Size = New System.Drawing.Size(285, 22)
        Me.mnuGoToMark.Text = "Springe zu Markierung"
        '
        'mnuDelFilterScrollToMark
        '
        Me.mnuDelFilterScrollToMark.Name = "mnuDelFilterScrollToMark"
        Me.mnuDelFilterScrollToMark.Size = New System.Drawing.Size(285, 22)
        Me.mnuDelFilterScrollToMark.Text = "Lösche Filter und springe zu Markierung"
        '
        'mnuMain
        '
        Me.mnuMain.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh, Me.mnuProtokoll, Me.mnuSetDay, Me.mnuToday, Me.mnuSource, Me.mnuBereich, Me.mnuTypfilter, Me.mnuFilterText, Me.mnuFilter, Me.mnuDelFilter, Me.mnuScrollToSelectionOnOff, Me.mnuExport, Me.mnuImport, Me.mnuDeleteAllEvents, Me.mnuExit})
        Me.mnuMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.mnuMain.Size = New System.Drawing.Size(736, 52)
        Me.mnuMain.TabIndex = 1
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Image = My.Resources.Resources.power_restart
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(78, 24)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuProtokoll
        '
        Me.mnuProtokoll.Name = "mnuProtokoll"
        Me.mnuProtokoll.Size = New System.Drawing.Size(67, 19)
        Me.mnuProtokoll.Text = "Protokoll"
        '
        'mnuSetDay
        '
        Me.mnuSetDay.Image = My.Resources.Resources.calendar
        Me.mnuSetDay.Name = "mnuSetDay"
        Me.mnuSetDay.Size = New System.Drawing.Size(78, 24)
        Me.mnuSetDay.Text = "Set Day"
        '
        'mnuToday
        '
        Me.mnuToday.Name = "mnuToday"
        Me.mnuToday.Size = New System.Drawing.Size(51, 19)
        Me.mnuToday.Text = "Today"
        '
        'mnuSource
        '
        Me.mnuSource.Name = "mnuSource"
        Me.mnuSource.Size = New System.Drawing.Size(70, 19)
        Me.mnuSource.Text = "Sourcelist"
        '
        'mnuBereich
        '
        Me.mnuBereich.Name = "mnuBereich"
        Me.mnuBereich.Size = New System.Drawing.Size(87, 19)
        Me.mnuBereich.Text = "Bereichsfilter"
        '
        'mnuTypfilter
        '
        Me.mnuTypfilter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTypfilterAll, Me.mnuTypfilterInfo, Me.mnuTypfilterWarn, Me.mnuTypfilterError, Me.mnuSuccessAudit, Me.mnuFailureAudit})
        Me.mnuTypfilter.Name = "mnuTypfilter"
        Me.mnuTypfilter.Size = New System.Drawing.Size(62, 19)
        Me.mnuTypfilter.Text = "Typfilter"
        '
        'mnuTypfilterAll
        '
        Me.mnuTypfilterAll.Name = "mnuTypfilterAll"
        Me.mnuTypfilterAll.Size = New System.Drawing.Size(147, 22)
        Me.mnuTypfilterAll.Text = "All"
        Me.mnuTypfilterAll.ToolTipText = "List all Message Types"
        '
        'mnuTypfilterInfo
        '
        Me.mnuTypfilterInfo.BackgroundImage = My.Resources.Resources.symbol_information
        Me.mnuTypfilterInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.mnuTypfilterInfo.Name = "mnuTypfilterInfo"
        Me.mnuTypfilterInfo.Size = New System.Drawing.Size(147, 22)
        Me.mnuTypfilterInfo.ToolTipText = "Information"
        '
        'mnuTypfilterWarn
        '
        Me.mnuTypfilterWarn.BackgroundImage = My.Resources.Resources.warning__2_
        Me.mnuTypfilterWarn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.mnuTypfilterWarn.Name = "mnuTypfilterWarn"
        Me.mnuTypfilterWarn.Size = New System.Drawing.Size(147, 22)
        Me.mnuTypfilterWarn.ToolTipText = "Warning"
        '
        'mnuTypfilterError
        '
        Me.mnuTypfilterError.BackgroundImage = My.Resources.Resources.symbol_error
        Me.mnuTypfilterError.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.mnuTypfilterError.Name = "mnuTypfilterError"
        Me.mnuTypfilterError.Size = New System.Drawing.Size(147, 22)
        Me.mnuTypfilterError.ToolTipText = "Error"
        '
        'mnuSuccessAudit
        '
        Me.mnuSuccessAudit.Name = "mnuSuccessAudit"
        Me.mnuSuccessAudit.Size = New System.Drawing.Size(147, 22)
        Me.mnuSuccessAudit.Text = "Success Audit"
        '
        'mnuFailureAudit
        '
        Me.mnuFailureAudit.Name = "mnuFailureAudit"
        Me.mnuFailureAudit.Size = New System.Drawing.Size(147, 22)
        Me.mnuFailureAudit.Text = "Failure Audit"
        '
        'mnuFilterText
        '
        Me.mnuFilterText.Name = "mnuFilterText"
        Me.mnuFilterText.Size = New System.Drawing.Size(97, 19)
        Me.mnuFilterText.Text = "Message Filter:"
        '
        'mnuFilter
        '
        Me.mnuFilter.Name = "mnuFilter"
        Me.mnuFilter.Size = New System.Drawing.Size(76, 23)
        '
        'mnuDelFilter
        '
        Me.mnuDelFilter.Image = My.Resources.Resources.deletered
        Me.mnuDelFilter.Name = "mnuDelFilter"
        Me.mnuDelFilter.Size = New System.Drawing.Size(101, 24)
        Me.mnuDelFilter.Text = "Delete Filter"
        '
        'mnuScrollToSelectionOnOff
        '
        Me.mnuScrollToSelectionOnOff.Name = "mnuScrollToSelectionOnOff"
        Me.mnuScrollToSelectionOnOff.Size = New System.Drawing.Size(154, 19)
        Me.mnuScrollToSelectionOnOff.Text = "Scroll to Selection On/Off"
        Me.mnuScrollToSelectionOnOff.Visible = False
        '
        'mnuExport
        '
        Me.mnuExport.Image = My.Resources.Resources.document_export
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(72, 24)
        Me.mnuExport.Text = "Export"
        '
        'mnuImport
        '
        Me.mnuImport.Image = My.Resources.Resources.import
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(75, 24)
        Me.mnuImport.Text = "Import"
        '
        'mnuDeleteAllEvents
        '
        Me.mnuDeleteAllEvents.Image = My.Resources.Resources.F01_AlleFertigenDaten
        Me.mnuDeleteAllEvents.Name = "mnuDeleteAllEvents"
        Me.mnuDeleteAllEvents.Size = New System.Drawing.Size(126, 24)
        Me.mnuDeleteAllEvents.Text = "Delete All Events"
        '
        'mnuExit
        '
        Me.mnuExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuExit.Image = My.Resources.Resources._Exit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(57, 24)
        Me.mnuExit.Text = "Exit"
        '
        'iml
        '
        Me.iml.ImageStream = CType(resources.GetObject("iml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml.TransparentColor = System.Drawing.Color.Transparent
        Me.iml.Images.SetKeyName(0, "OK1")
        Me.iml.Images.SetKeyName(1, "WARNING")
        Me.iml.Images.SetKeyName(2, "INFO")
        Me.iml.Images.SetKeyName(3, "ERR")
        Me.iml.Images.SetKeyName(4, "WARN")
        Me.iml.Images.SetKeyName(5, "AUDITOK")
        Me.iml.Images.SetKeyName(6, "AUDITERR")
        Me.iml.Images.SetKeyName(7, "NULL")
        Me.iml.Images.SetKeyName(8, "OK")
        '
        'frmListErrors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(736, 548)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.mnuMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuMain
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmListErrors"
        Me.Text = "Jobs"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As System.Windows.Forms.DataGridView
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFilterText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilter As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBereich As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents iml As System.Windows.Forms.ImageList
    Friend WithEvents mnuToday As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuShowError As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetDay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTypfilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTypfilterAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTypfilterInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTypfilterWarn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTypfilterError As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSuccessAudit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFailureAudit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProtokoll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteAllEvents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScrollToSelectionOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteCurrendViewedRows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGoToMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelFilterScrollToMark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetSelDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As ToolStripMenuItem
End Class
