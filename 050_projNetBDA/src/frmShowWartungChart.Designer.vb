<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowWartungChart
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.mnuChart = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDone = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuspendLayout()
        Me.chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chart.Name = "chart"
        Me.chart.ContextMenuStrip = Me.mnuChart
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblInfo.Height = 24
        Me.lblInfo.Name = "lblInfo"
        Me.mnuChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDone, Me.mnuInsTool, Me.mnuTable})
        Me.mnuChart.Name = "mnuChart"
        Me.mnuDone.Name = "mnuDone"
        Me.mnuDone.Text = "Maintenance done"
        Me.mnuInsTool.Name = "mnuInsTool"
        Me.mnuInsTool.Text = "New tool"
        Me.mnuTable.Name = "mnuTable"
        Me.mnuTable.Text = "Table"
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.chart)
        Me.Controls.Add(Me.lblInfo)
        Me.Name = "frmShowWartungChart"
        Me.Text = "Maintenance"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents mnuChart As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInsTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTable As System.Windows.Forms.ToolStripMenuItem
End Class
