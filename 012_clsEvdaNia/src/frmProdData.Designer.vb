<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProdData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProdData))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuCommissionFiltern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuJobFilter = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tmrShowLevel = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCommissionFiltern, Me.mnuJobFilter, Me.mnuRefresh, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1105, 31)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuCommissionFiltern
        '
        Me.mnuCommissionFiltern.Name = "mnuCommissionFiltern"
        Me.mnuCommissionFiltern.Size = New System.Drawing.Size(83, 27)
        Me.mnuCommissionFiltern.Text = "Los Filter:"
        '
        'mnuJobFilter
        '
        Me.mnuJobFilter.Name = "mnuJobFilter"
        Me.mnuJobFilter.Size = New System.Drawing.Size(100, 27)
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(70, 27)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 27)
        Me.mnuExit.Text = "Exit"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 430)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1105, 80)
        Me.Panel1.TabIndex = 41
        '
        'grid
        '
        Me.grid.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Location = New System.Drawing.Point(0, 31)
        Me.grid.Name = "grid"
        Me.grid.Rows.DefaultSize = 21
        Me.grid.Size = New System.Drawing.Size(1105, 371)
        Me.grid.TabIndex = 43
        '
        'tmrShowLevel
        '
        Me.tmrShowLevel.Interval = 1
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "HFTSETBIT")
        Me.ImageList3.Images.SetKeyName(1, "Table")
        Me.ImageList3.Images.SetKeyName(2, "Folder")
        Me.ImageList3.Images.SetKeyName(3, "FolderBlue")
        Me.ImageList3.Images.SetKeyName(4, "FolderYellow")
        Me.ImageList3.Images.SetKeyName(5, "AchsMinFast")
        Me.ImageList3.Images.SetKeyName(6, "AchsMinSlow")
        Me.ImageList3.Images.SetKeyName(7, "AchsMaxSlow")
        Me.ImageList3.Images.SetKeyName(8, "AchsMaxFast")
        Me.ImageList3.Images.SetKeyName(9, "AchsStart")
        Me.ImageList3.Images.SetKeyName(10, "AchsStop")
        Me.ImageList3.Images.SetKeyName(11, "AchsReset")
        Me.ImageList3.Images.SetKeyName(12, "AchsEichen")
        Me.ImageList3.Images.SetKeyName(13, "Ende")
        Me.ImageList3.Images.SetKeyName(14, "Freigabe0")
        Me.ImageList3.Images.SetKeyName(15, "Stop")
        Me.ImageList3.Images.SetKeyName(16, "Starttext")
        Me.ImageList3.Images.SetKeyName(17, "GrPos")
        Me.ImageList3.Images.SetKeyName(18, "Ein")
        Me.ImageList3.Images.SetKeyName(19, "Start")
        Me.ImageList3.Images.SetKeyName(20, "Autom")
        Me.ImageList3.Images.SetKeyName(21, "StepEinAus")
        Me.ImageList3.Images.SetKeyName(22, "StepWeiter")
        Me.ImageList3.Images.SetKeyName(23, "PageDown")
        Me.ImageList3.Images.SetKeyName(24, "PageUp")
        Me.ImageList3.Images.SetKeyName(25, "WARTUNGDONE")
        Me.ImageList3.Images.SetKeyName(26, "MAXCOUNTER")
        Me.ImageList3.Images.SetKeyName(27, "MAXTIME")
        Me.ImageList3.Images.SetKeyName(28, "SORTTOOLNO")
        Me.ImageList3.Images.SetKeyName(29, "SORTWARTUNG")
        Me.ImageList3.Images.SetKeyName(30, "NEWMAINT")
        Me.ImageList3.Images.SetKeyName(31, "PGUP")
        Me.ImageList3.Images.SetKeyName(32, "PGDOWN")
        Me.ImageList3.Images.SetKeyName(33, "button")
        Me.ImageList3.Images.SetKeyName(34, "PauseStart")
        Me.ImageList3.Images.SetKeyName(35, "PauseStop")
        Me.ImageList3.Images.SetKeyName(36, "Wartung")
        Me.ImageList3.Images.SetKeyName(37, "PLUS")
        Me.ImageList3.Images.SetKeyName(38, "Load")
        Me.ImageList3.Images.SetKeyName(39, "Save")
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 402)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(1105, 28)
        Me.lblSPS.TabIndex = 44
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'frmProdData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1105, 510)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmProdData"
        Me.Text = "Data"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents mnuJobFilter As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mnuCommissionFiltern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrShowLevel As System.Windows.Forms.Timer
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblSPS As System.Windows.Forms.Label
End Class
