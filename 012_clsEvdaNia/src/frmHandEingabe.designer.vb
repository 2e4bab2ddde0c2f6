<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHandEingabe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHandEingabe))
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuContextGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopySel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsertSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppendSel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsertNewLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppendNewLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextGrid.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.ContextMenuStrip = Me.mnuContextGrid
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 28)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        Me.grid.Size = New System.Drawing.Size(921, 492)
        Me.grid.TabIndex = 0
        '
        'mnuContextGrid
        '
        Me.mnuContextGrid.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelection, Me.mnuInsertNewLine, Me.mnuAppendNewLine})
        Me.mnuContextGrid.Name = "mnuContextGrid"
        Me.mnuContextGrid.Size = New System.Drawing.Size(166, 76)
        '
        'mnuSelection
        '
        Me.mnuSelection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopySel, Me.mnuDeleteSel, Me.mnuInsertSel, Me.mnuAppendSel})
        Me.mnuSelection.Name = "mnuSelection"
        Me.mnuSelection.Size = New System.Drawing.Size(165, 24)
        Me.mnuSelection.Text = "Selection"
        '
        'mnuCopySel
        '
        Me.mnuCopySel.Name = "mnuCopySel"
        Me.mnuCopySel.Size = New System.Drawing.Size(178, 24)
        Me.mnuCopySel.Text = "Copy"
        '
        'mnuDeleteSel
        '
        Me.mnuDeleteSel.Name = "mnuDeleteSel"
        Me.mnuDeleteSel.Size = New System.Drawing.Size(178, 24)
        Me.mnuDeleteSel.Text = "Delete"
        '
        'mnuInsertSel
        '
        Me.mnuInsertSel.Name = "mnuInsertSel"
        Me.mnuInsertSel.Size = New System.Drawing.Size(178, 24)
        Me.mnuInsertSel.Text = "Paste (insert)"
        '
        'mnuAppendSel
        '
        Me.mnuAppendSel.Name = "mnuAppendSel"
        Me.mnuAppendSel.Size = New System.Drawing.Size(178, 24)
        Me.mnuAppendSel.Text = "Paste (append)"
        '
        'mnuInsertNewLine
        '
        Me.mnuInsertNewLine.Name = "mnuInsertNewLine"
        Me.mnuInsertNewLine.Size = New System.Drawing.Size(165, 24)
        Me.mnuInsertNewLine.Text = "Insert New "
        '
        'mnuAppendNewLine
        '
        Me.mnuAppendNewLine.Name = "mnuAppendNewLine"
        Me.mnuAppendNewLine.Size = New System.Drawing.Size(165, 24)
        Me.mnuAppendNewLine.Text = "Append New"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(921, 28)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(54, 24)
        Me.mnuExit.Text = "Ende"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 520)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(921, 99)
        Me.Panel1.TabIndex = 2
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
        Me.ImageList3.Images.SetKeyName(40, "Show")
        '
        'frmHandEingabe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(921, 619)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmHandEingabe"
        Me.Text = "Handeingabe"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextGrid.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents mnuContextGrid As ContextMenuStrip
    Friend WithEvents mnuInsertNewLine As ToolStripMenuItem
    Friend WithEvents mnuAppendNewLine As ToolStripMenuItem
    Friend WithEvents mnuSelection As ToolStripMenuItem
    Friend WithEvents mnuCopySel As ToolStripMenuItem
    Friend WithEvents mnuDeleteSel As ToolStripMenuItem
    Friend WithEvents mnuInsertSel As ToolStripMenuItem
    Friend WithEvents mnuAppendSel As ToolStripMenuItem
End Class
