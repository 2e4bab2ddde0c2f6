<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFlexProdanzeige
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
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.mnuJobFilter = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblErr = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuNodePlus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNodeMinus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCommissionFiltern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrShowLevel = New System.Windows.Forms.Timer(Me.components)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Location = New System.Drawing.Point(0, 31)
        Me.grid.Name = "grid"
        Me.grid.Rows.DefaultSize = 21
        Me.grid.Size = New System.Drawing.Size(1120, 549)
        Me.grid.TabIndex = 47
        '
        'mnuJobFilter
        '
        Me.mnuJobFilter.Name = "mnuJobFilter"
        Me.mnuJobFilter.Size = New System.Drawing.Size(100, 27)
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Image = Global.projNetProd.My.Resources.Resources.Ende
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(65, 27)
        Me.mnuExit.Text = "Exit"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblErr})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 580)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1120, 22)
        Me.StatusStrip1.TabIndex = 46
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblErr
        '
        Me.lblErr.Name = "lblErr"
        Me.lblErr.Size = New System.Drawing.Size(0, 17)
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 602)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1120, 80)
        Me.Panel1.TabIndex = 45
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNodePlus, Me.mnuNodeMinus, Me.mnuCommissionFiltern, Me.mnuJobFilter, Me.mnuRefresh, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1120, 31)
        Me.MenuStrip1.TabIndex = 44
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuNodePlus
        '
        Me.mnuNodePlus.Name = "mnuNodePlus"
        Me.mnuNodePlus.Size = New System.Drawing.Size(41, 27)
        Me.mnuNodePlus.Text = "++"
        '
        'mnuNodeMinus
        '
        Me.mnuNodeMinus.Name = "mnuNodeMinus"
        Me.mnuNodeMinus.Size = New System.Drawing.Size(33, 27)
        Me.mnuNodeMinus.Text = "--"
        '
        'mnuCommissionFiltern
        '
        Me.mnuCommissionFiltern.AccessibleName = "Filter"
        Me.mnuCommissionFiltern.Image = Global.projNetProd.My.Resources.Resources.Filter
        Me.mnuCommissionFiltern.Name = "mnuCommissionFiltern"
        Me.mnuCommissionFiltern.Size = New System.Drawing.Size(103, 27)
        Me.mnuCommissionFiltern.Text = "Los Filter:"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.AccessibleName = "refresh"
        Me.mnuRefresh.Image = Global.projNetProd.My.Resources.Resources.mnuRefresh
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(90, 27)
        Me.mnuRefresh.Text = "Refresh"
        '
        'tmrShowLevel
        '
        Me.tmrShowLevel.Interval = 1
        '
        'frmFlexProdanzeige
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1120, 682)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "frmFlexProdanzeige"
        Me.Text = "Prodanzeige"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents mnuCommissionFiltern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuJobFilter As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblErr As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tmrShowLevel As System.Windows.Forms.Timer
    Friend WithEvents mnuNodePlus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNodeMinus As System.Windows.Forms.ToolStripMenuItem


End Class
