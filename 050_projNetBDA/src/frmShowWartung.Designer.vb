<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowWartung
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuTools = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetMax = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuspendLayout()
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Name = "grid"
        Me.grid.ReadOnly = True
        Me.grid.ContextMenuStrip = Me.mnuTools
        Me.mnuTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDone, Me.mnuSetMax, Me.mnuSetTime, Me.mnuInsTool, Me.mnuRefresh})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuDone.Name = "mnuDone"
        Me.mnuDone.Text = "Maintenance done"
        Me.mnuSetMax.Name = "mnuSetMax"
        Me.mnuSetMax.Text = "Set max counter"
        Me.mnuSetTime.Name = "mnuSetTime"
        Me.mnuSetTime.Text = "Set max treatment time"
        Me.mnuInsTool.Name = "mnuInsTool"
        Me.mnuInsTool.Text = "New tool"
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Text = "Refresh"
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.grid)
        Me.Name = "frmShowWartung"
        Me.Text = "Maintenance"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuTools As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetMax As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInsTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
End Class
