<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserList))
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuNewUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetAutostart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStartUpPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStartUpPathSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStartUpPathDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 28)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(624, 367)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Blue
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewUser, Me.mnuEditUser, Me.mnuDeleteUser, Me.mnuSave, Me.mnuSetAutostart, Me.mnuStartUpPath, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(624, 28)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuNewUser
        '
        Me.mnuNewUser.Name = "mnuNewUser"
        Me.mnuNewUser.Size = New System.Drawing.Size(84, 24)
        Me.mnuNewUser.Text = "New User"
        '
        'mnuEditUser
        '
        Me.mnuEditUser.Name = "mnuEditUser"
        Me.mnuEditUser.Size = New System.Drawing.Size(80, 24)
        Me.mnuEditUser.Text = "Edit User"
        '
        'mnuDeleteUser
        '
        Me.mnuDeleteUser.Name = "mnuDeleteUser"
        Me.mnuDeleteUser.Size = New System.Drawing.Size(98, 24)
        Me.mnuDeleteUser.Text = "Delete User"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(52, 24)
        Me.mnuSave.Text = "Save"
        '
        'mnuSetAutostart
        '
        Me.mnuSetAutostart.Name = "mnuSetAutostart"
        Me.mnuSetAutostart.Size = New System.Drawing.Size(107, 24)
        Me.mnuSetAutostart.Text = "Set Autostart"
        '
        'mnuStartUpPath
        '
        Me.mnuStartUpPath.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStartUpPathSet, Me.mnuStartUpPathDelete})
        Me.mnuStartUpPath.Name = "mnuStartUpPath"
        Me.mnuStartUpPath.Size = New System.Drawing.Size(99, 24)
        Me.mnuStartUpPath.Text = "StartUpPath"
        '
        'mnuStartUpPathSet
        '
        Me.mnuStartUpPathSet.Name = "mnuStartUpPathSet"
        Me.mnuStartUpPathSet.Size = New System.Drawing.Size(181, 26)
        Me.mnuStartUpPathSet.Text = "Set"
        '
        'mnuStartUpPathDelete
        '
        Me.mnuStartUpPathDelete.Name = "mnuStartUpPathDelete"
        Me.mnuStartUpPathDelete.Size = New System.Drawing.Size(181, 26)
        Me.mnuStartUpPathDelete.Text = "Delete"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 24)
        Me.mnuExit.Text = "Exit"
        '
        'frmUserList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 395)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmUserList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "UserList"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSetAutostart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStartUpPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStartUpPathSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStartUpPathDelete As System.Windows.Forms.ToolStripMenuItem
End Class
