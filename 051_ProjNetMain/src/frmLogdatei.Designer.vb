<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogdatei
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogdatei))
        Me.gridLogdatei = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLevelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterHinweis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterWarning = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilterError = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBereichsFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBereichComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.mnuMessageFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMessageFilterTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuDetailFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDetailFilterTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.gridLogdatei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gridLogdatei
        '
        Me.gridLogdatei.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
        Me.gridLogdatei.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridLogdatei.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridLogdatei.Images.Add(CType(resources.GetObject("gridLogdatei.Images"), System.Drawing.Image))
        Me.gridLogdatei.Location = New System.Drawing.Point(0, 32)
        Me.gridLogdatei.Name = "gridLogdatei"
        Me.gridLogdatei.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridLogdatei.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridLogdatei.PreviewInfo.ZoomFactor = 75.0R
        Me.gridLogdatei.PrintInfo.PageSettings = CType(resources.GetObject("gridLogdatei.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridLogdatei.Size = New System.Drawing.Size(1245, 804)
        Me.gridLogdatei.TabIndex = 0
        Me.gridLogdatei.Text = "C1TrueDBGrid1"
        Me.gridLogdatei.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Silver
        Me.gridLogdatei.PropBag = resources.GetString("gridLogdatei.PropBag")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh, Me.mnuHistory, Me.mnuLevelFilter, Me.mnuBereichsFilter, Me.mnuBereichComboBox, Me.mnuMessageFilter, Me.mnuMessageFilterTextBox, Me.mnuDetailFilter, Me.mnuDetailFilterTextBox, Me.mnuExport, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1245, 32)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(201, 28)
        Me.mnuRefresh.Text = "Refresh (Show Current Log)"
        '
        'mnuHistory
        '
        Me.mnuHistory.Name = "mnuHistory"
        Me.mnuHistory.Size = New System.Drawing.Size(137, 28)
        Me.mnuHistory.Text = "Show History Log"
        '
        'mnuLevelFilter
        '
        Me.mnuLevelFilter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFilterHinweis, Me.mnuFilterWarning, Me.mnuFilterError})
        Me.mnuLevelFilter.Name = "mnuLevelFilter"
        Me.mnuLevelFilter.Size = New System.Drawing.Size(92, 28)
        Me.mnuLevelFilter.Text = "Level Filter"
        '
        'mnuFilterHinweis
        '
        Me.mnuFilterHinweis.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.mnuFilterHinweis.Name = "mnuFilterHinweis"
        Me.mnuFilterHinweis.Size = New System.Drawing.Size(134, 24)
        Me.mnuFilterHinweis.Text = "Hinweis"
        '
        'mnuFilterWarning
        '
        Me.mnuFilterWarning.Name = "mnuFilterWarning"
        Me.mnuFilterWarning.Size = New System.Drawing.Size(134, 24)
        Me.mnuFilterWarning.Text = "Warning"
        '
        'mnuFilterError
        '
        Me.mnuFilterError.Name = "mnuFilterError"
        Me.mnuFilterError.Size = New System.Drawing.Size(134, 24)
        Me.mnuFilterError.Text = "Error"
        '
        'mnuBereichsFilter
        '
        Me.mnuBereichsFilter.Name = "mnuBereichsFilter"
        Me.mnuBereichsFilter.Size = New System.Drawing.Size(116, 28)
        Me.mnuBereichsFilter.Text = "Bereichs Filter:"
        '
        'mnuBereichComboBox
        '
        Me.mnuBereichComboBox.DropDownWidth = 300
        Me.mnuBereichComboBox.Items.AddRange(New Object() {"Alle Bereiche", "UserLog", "SystemLog", "ApplicationLog", "ADSLog", "NCLog", "PLCLog", "ResourceLog", "ExternLog"})
        Me.mnuBereichComboBox.Name = "mnuBereichComboBox"
        Me.mnuBereichComboBox.Size = New System.Drawing.Size(121, 28)
        '
        'mnuMessageFilter
        '
        Me.mnuMessageFilter.Name = "mnuMessageFilter"
        Me.mnuMessageFilter.Size = New System.Drawing.Size(119, 28)
        Me.mnuMessageFilter.Text = "Message Filter:"
        '
        'mnuMessageFilterTextBox
        '
        Me.mnuMessageFilterTextBox.Name = "mnuMessageFilterTextBox"
        Me.mnuMessageFilterTextBox.Size = New System.Drawing.Size(100, 28)
        '
        'mnuDetailFilter
        '
        Me.mnuDetailFilter.Name = "mnuDetailFilter"
        Me.mnuDetailFilter.Size = New System.Drawing.Size(101, 28)
        Me.mnuDetailFilter.Text = "Detail Filter:"
        '
        'mnuDetailFilterTextBox
        '
        Me.mnuDetailFilterTextBox.Name = "mnuDetailFilterTextBox"
        Me.mnuDetailFilterTextBox.Size = New System.Drawing.Size(100, 28)
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(64, 28)
        Me.mnuExport.Text = "Export"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 28)
        Me.mnuExit.Text = "Exit"
        '
        'frmLogdatei
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1245, 836)
        Me.Controls.Add(Me.gridLogdatei)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmLogdatei"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Logdatei"
        CType(Me.gridLogdatei, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridLogdatei As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLevelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilterHinweis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilterWarning As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilterError As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMessageFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMessageFilterTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mnuDetailFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDetailFilterTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mnuBereichsFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBereichComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
End Class
