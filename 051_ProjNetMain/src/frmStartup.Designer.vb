<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartup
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
        Me.lblStart = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuAddStartup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRunStartup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.lstStartup = New System.Windows.Forms.ListBox()
        Me.mnuContextLst = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpAddStartup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpInsertStartup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDeleteStartup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpMoveStartup = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkRepairProg = New System.Windows.Forms.CheckBox()
        Me.chkAutoinstall = New System.Windows.Forms.CheckBox()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1.SuspendLayout()
        Me.mnuContextLst.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(24, 91)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(65, 17)
        Me.lblStart.TabIndex = 2
        Me.lblStart.Text = "Startups:"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddStartup, Me.mnuSave, Me.mnuRunStartup, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(914, 28)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuAddStartup
        '
        Me.mnuAddStartup.Name = "mnuAddStartup"
        Me.mnuAddStartup.Size = New System.Drawing.Size(101, 24)
        Me.mnuAddStartup.Text = "Add Startup"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(52, 24)
        Me.mnuSave.Text = "Save"
        '
        'mnuRunStartup
        '
        Me.mnuRunStartup.Name = "mnuRunStartup"
        Me.mnuRunStartup.Size = New System.Drawing.Size(98, 24)
        Me.mnuRunStartup.Text = "Run Startup"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 24)
        Me.mnuExit.Text = "Exit"
        '
        'lstStartup
        '
        Me.lstStartup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstStartup.ContextMenuStrip = Me.mnuContextLst
        Me.lstStartup.FormattingEnabled = True
        Me.lstStartup.ItemHeight = 16
        Me.lstStartup.Location = New System.Drawing.Point(27, 120)
        Me.lstStartup.Name = "lstStartup"
        Me.lstStartup.Size = New System.Drawing.Size(860, 436)
        Me.lstStartup.TabIndex = 5
        '
        'mnuContextLst
        '
        Me.mnuContextLst.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpAddStartup, Me.mnuPopUpInsertStartup, Me.mnuPopUpDeleteStartup, Me.mnuPopUpMoveStartup})
        Me.mnuContextLst.Name = "mnuContextLst"
        Me.mnuContextLst.Size = New System.Drawing.Size(175, 100)
        '
        'mnuPopUpAddStartup
        '
        Me.mnuPopUpAddStartup.Name = "mnuPopUpAddStartup"
        Me.mnuPopUpAddStartup.Size = New System.Drawing.Size(174, 24)
        Me.mnuPopUpAddStartup.Text = "Add Startup"
        '
        'mnuPopUpInsertStartup
        '
        Me.mnuPopUpInsertStartup.Name = "mnuPopUpInsertStartup"
        Me.mnuPopUpInsertStartup.Size = New System.Drawing.Size(174, 24)
        Me.mnuPopUpInsertStartup.Text = "Insert Startup"
        '
        'mnuPopUpDeleteStartup
        '
        Me.mnuPopUpDeleteStartup.Name = "mnuPopUpDeleteStartup"
        Me.mnuPopUpDeleteStartup.Size = New System.Drawing.Size(174, 24)
        Me.mnuPopUpDeleteStartup.Text = "Delete Startup"
        '
        'mnuPopUpMoveStartup
        '
        Me.mnuPopUpMoveStartup.Name = "mnuPopUpMoveStartup"
        Me.mnuPopUpMoveStartup.Size = New System.Drawing.Size(174, 24)
        Me.mnuPopUpMoveStartup.Text = "Move Startup"
        '
        'chkRepairProg
        '
        Me.chkRepairProg.AutoSize = True
        Me.chkRepairProg.Location = New System.Drawing.Point(219, 56)
        Me.chkRepairProg.Name = "chkRepairProg"
        Me.chkRepairProg.Size = New System.Drawing.Size(158, 21)
        Me.chkRepairProg.TabIndex = 7
        Me.chkRepairProg.Text = "Compress Prog.mdb"
        Me.chkRepairProg.UseVisualStyleBackColor = True
        '
        'chkAutoinstall
        '
        Me.chkAutoinstall.AutoSize = True
        Me.chkAutoinstall.Location = New System.Drawing.Point(464, 56)
        Me.chkAutoinstall.Name = "chkAutoinstall"
        Me.chkAutoinstall.Size = New System.Drawing.Size(95, 21)
        Me.chkAutoinstall.TabIndex = 8
        Me.chkAutoinstall.Text = "Autoinstall"
        Me.chkAutoinstall.UseVisualStyleBackColor = True
        '
        'chkActive
        '
        Me.chkActive.AutoSize = True
        Me.chkActive.Location = New System.Drawing.Point(27, 56)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(114, 21)
        Me.chkActive.TabIndex = 9
        Me.chkActive.Text = "Active On/Off"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'frmStartup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(914, 573)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.chkAutoinstall)
        Me.Controls.Add(Me.chkRepairProg)
        Me.Controls.Add(Me.lstStartup)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmStartup"
        Me.Text = "Startup"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.mnuContextLst.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstStartup As System.Windows.Forms.ListBox
    Friend WithEvents mnuContextLst As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpAddStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpInsertStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDeleteStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpMoveStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkRepairProg As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoinstall As System.Windows.Forms.CheckBox
    Friend WithEvents mnuRunStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
End Class
