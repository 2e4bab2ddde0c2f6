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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStartup))
        Me.lblStart = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuAddStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRunStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSystem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCreateTWinCatStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCreateTaskleistenShortcut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCreateDesktopShortcut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteTWinCatStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.EditSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStop = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRestart = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuErrors = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.lstStartup = New System.Windows.Forms.ListBox
        Me.mnuContextLst = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpAddStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpInsertStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpDeleteStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPopUpMoveStartup = New System.Windows.Forms.ToolStripMenuItem
        Me.chkRepairProg = New System.Windows.Forms.CheckBox
        Me.chkAutoinstall = New System.Windows.Forms.CheckBox
        Me.chkActive = New System.Windows.Forms.CheckBox
        Me.chkTwinCATStartUp = New System.Windows.Forms.CheckBox
        Me.lblDelTage = New System.Windows.Forms.Label
        Me.txtDelTage = New System.Windows.Forms.TextBox
        Me.lblFormatDelTage = New System.Windows.Forms.Label
        Me.lblInfo = New System.Windows.Forms.Label
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.lblDelFunctions = New System.Windows.Forms.Label
        Me.stsInfo = New System.Windows.Forms.StatusStrip
        Me.stsLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.picLine = New System.Windows.Forms.PictureBox
        Me.MenuStrip1.SuspendLayout()
        Me.mnuContextLst.SuspendLayout()
        Me.stsInfo.SuspendLayout()
        CType(Me.picLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(17, 128)
        Me.lblStart.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(49, 13)
        Me.lblStart.TabIndex = 2
        Me.lblStart.Text = "Startups:"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AutoSize = False
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddStartup, Me.mnuSave, Me.mnuRunStartup, Me.mnuSystem, Me.EditSettingsToolStripMenuItem, Me.mnuStop, Me.mnuRestart, Me.mnuErrors, Me.mnuExit})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(695, 32)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuAddStartup
        '
        Me.mnuAddStartup.Image = Global.projAutostart.My.Resources.Resources.plus_orange
        Me.mnuAddStartup.Name = "mnuAddStartup"
        Me.mnuAddStartup.Size = New System.Drawing.Size(98, 28)
        Me.mnuAddStartup.Text = "Add Startup"
        '
        'mnuSave
        '
        Me.mnuSave.Image = Global.projAutostart.My.Resources.Resources.save
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(59, 28)
        Me.mnuSave.Text = "Save"
        '
        'mnuRunStartup
        '
        Me.mnuRunStartup.Image = Global.projAutostart.My.Resources.Resources.Autostart
        Me.mnuRunStartup.Name = "mnuRunStartup"
        Me.mnuRunStartup.Size = New System.Drawing.Size(97, 28)
        Me.mnuRunStartup.Text = "Run Startup"
        '
        'mnuSystem
        '
        Me.mnuSystem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCreateTWinCatStartup, Me.mnuCreateTaskleistenShortcut, Me.mnuCreateDesktopShortcut, Me.mnuDeleteTWinCatStartup})
        Me.mnuSystem.Image = Global.projAutostart.My.Resources.Resources.shortcut_overlay
        Me.mnuSystem.Name = "mnuSystem"
        Me.mnuSystem.Size = New System.Drawing.Size(88, 28)
        Me.mnuSystem.Text = "Shortcut's"
        '
        'mnuCreateTWinCatStartup
        '
        Me.mnuCreateTWinCatStartup.Name = "mnuCreateTWinCatStartup"
        Me.mnuCreateTWinCatStartup.Size = New System.Drawing.Size(216, 22)
        Me.mnuCreateTWinCatStartup.Text = "Create TWinCat Startup"
        '
        'mnuCreateTaskleistenShortcut
        '
        Me.mnuCreateTaskleistenShortcut.Name = "mnuCreateTaskleistenShortcut"
        Me.mnuCreateTaskleistenShortcut.Size = New System.Drawing.Size(216, 22)
        Me.mnuCreateTaskleistenShortcut.Text = "Create Taskleisten Shortcut"
        '
        'mnuCreateDesktopShortcut
        '
        Me.mnuCreateDesktopShortcut.Name = "mnuCreateDesktopShortcut"
        Me.mnuCreateDesktopShortcut.Size = New System.Drawing.Size(216, 22)
        Me.mnuCreateDesktopShortcut.Text = "Create Desktop Shortcut"
        '
        'mnuDeleteTWinCatStartup
        '
        Me.mnuDeleteTWinCatStartup.Name = "mnuDeleteTWinCatStartup"
        Me.mnuDeleteTWinCatStartup.Size = New System.Drawing.Size(216, 22)
        Me.mnuDeleteTWinCatStartup.Text = "Delete TWinCat Startup"
        '
        'EditSettingsToolStripMenuItem
        '
        Me.EditSettingsToolStripMenuItem.Image = Global.projAutostart.My.Resources.Resources.F__WINNT_system32_dllcache_shell32_dll34
        Me.EditSettingsToolStripMenuItem.Name = "EditSettingsToolStripMenuItem"
        Me.EditSettingsToolStripMenuItem.Size = New System.Drawing.Size(100, 28)
        Me.EditSettingsToolStripMenuItem.Text = "Edit Settings"
        '
        'mnuStop
        '
        Me.mnuStop.Image = Global.projAutostart.My.Resources.Resources.Windows_Close_Program
        Me.mnuStop.Name = "mnuStop"
        Me.mnuStop.Size = New System.Drawing.Size(59, 28)
        Me.mnuStop.Text = "Stop"
        '
        'mnuRestart
        '
        Me.mnuRestart.Image = Global.projAutostart.My.Resources.Resources.power_restart
        Me.mnuRestart.Name = "mnuRestart"
        Me.mnuRestart.Size = New System.Drawing.Size(71, 28)
        Me.mnuRestart.Text = "Restart"
        '
        'mnuErrors
        '
        Me.mnuErrors.Image = Global.projAutostart.My.Resources.Resources.symbol_error
        Me.mnuErrors.Name = "mnuErrors"
        Me.mnuErrors.Size = New System.Drawing.Size(65, 28)
        Me.mnuErrors.Text = "Errors"
        '
        'mnuExit
        '
        Me.mnuExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuExit.Image = Global.projAutostart.My.Resources.Resources._Exit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(53, 28)
        Me.mnuExit.Text = "Exit"
        '
        'lstStartup
        '
        Me.lstStartup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstStartup.ContextMenuStrip = Me.mnuContextLst
        Me.lstStartup.FormattingEnabled = True
        Me.lstStartup.Location = New System.Drawing.Point(20, 145)
        Me.lstStartup.Margin = New System.Windows.Forms.Padding(2)
        Me.lstStartup.Name = "lstStartup"
        Me.lstStartup.Size = New System.Drawing.Size(655, 290)
        Me.lstStartup.TabIndex = 5
        '
        'mnuContextLst
        '
        Me.mnuContextLst.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextLst.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpAddStartup, Me.mnuPopUpInsertStartup, Me.mnuPopUpDeleteStartup, Me.mnuPopUpMoveStartup})
        Me.mnuContextLst.Name = "mnuContextLst"
        Me.mnuContextLst.Size = New System.Drawing.Size(149, 92)
        '
        'mnuPopUpAddStartup
        '
        Me.mnuPopUpAddStartup.Name = "mnuPopUpAddStartup"
        Me.mnuPopUpAddStartup.Size = New System.Drawing.Size(148, 22)
        Me.mnuPopUpAddStartup.Text = "Add Startup"
        '
        'mnuPopUpInsertStartup
        '
        Me.mnuPopUpInsertStartup.Name = "mnuPopUpInsertStartup"
        Me.mnuPopUpInsertStartup.Size = New System.Drawing.Size(148, 22)
        Me.mnuPopUpInsertStartup.Text = "Insert Startup"
        '
        'mnuPopUpDeleteStartup
        '
        Me.mnuPopUpDeleteStartup.Name = "mnuPopUpDeleteStartup"
        Me.mnuPopUpDeleteStartup.Size = New System.Drawing.Size(148, 22)
        Me.mnuPopUpDeleteStartup.Text = "Delete Startup"
        '
        'mnuPopUpMoveStartup
        '
        Me.mnuPopUpMoveStartup.Name = "mnuPopUpMoveStartup"
        Me.mnuPopUpMoveStartup.Size = New System.Drawing.Size(148, 22)
        Me.mnuPopUpMoveStartup.Text = "Move Startup"
        '
        'chkRepairProg
        '
        Me.chkRepairProg.AutoSize = True
        Me.chkRepairProg.Location = New System.Drawing.Point(164, 39)
        Me.chkRepairProg.Margin = New System.Windows.Forms.Padding(2)
        Me.chkRepairProg.Name = "chkRepairProg"
        Me.chkRepairProg.Size = New System.Drawing.Size(120, 17)
        Me.chkRepairProg.TabIndex = 7
        Me.chkRepairProg.Text = "Compress Prog.mdb"
        Me.chkRepairProg.UseVisualStyleBackColor = True
        '
        'chkAutoinstall
        '
        Me.chkAutoinstall.AutoSize = True
        Me.chkAutoinstall.Location = New System.Drawing.Point(308, 39)
        Me.chkAutoinstall.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAutoinstall.Name = "chkAutoinstall"
        Me.chkAutoinstall.Size = New System.Drawing.Size(74, 17)
        Me.chkAutoinstall.TabIndex = 8
        Me.chkAutoinstall.Text = "Autoinstall"
        Me.chkAutoinstall.UseVisualStyleBackColor = True
        '
        'chkActive
        '
        Me.chkActive.AutoSize = True
        Me.chkActive.Location = New System.Drawing.Point(20, 39)
        Me.chkActive.Margin = New System.Windows.Forms.Padding(2)
        Me.chkActive.Name = "chkActive"
        Me.chkActive.Size = New System.Drawing.Size(98, 17)
        Me.chkActive.TabIndex = 9
        Me.chkActive.Text = "StartUp On/Off"
        Me.chkActive.UseVisualStyleBackColor = True
        '
        'chkTwinCATStartUp
        '
        Me.chkTwinCATStartUp.AutoSize = True
        Me.chkTwinCATStartUp.Location = New System.Drawing.Point(452, 39)
        Me.chkTwinCATStartUp.Margin = New System.Windows.Forms.Padding(2)
        Me.chkTwinCATStartUp.Name = "chkTwinCATStartUp"
        Me.chkTwinCATStartUp.Size = New System.Drawing.Size(140, 17)
        Me.chkTwinCATStartUp.TabIndex = 10
        Me.chkTwinCATStartUp.Text = "TwinCAT StartUp exist's"
        Me.chkTwinCATStartUp.UseVisualStyleBackColor = True
        '
        'lblDelTage
        '
        Me.lblDelTage.AutoSize = True
        Me.lblDelTage.Location = New System.Drawing.Point(111, 72)
        Me.lblDelTage.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDelTage.Name = "lblDelTage"
        Me.lblDelTage.Size = New System.Drawing.Size(172, 13)
        Me.lblDelTage.TabIndex = 11
        Me.lblDelTage.Text = "- Auto. Löschung prog.mdb (Tage):"
        '
        'txtDelTage
        '
        Me.txtDelTage.Location = New System.Drawing.Point(287, 69)
        Me.txtDelTage.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDelTage.Name = "txtDelTage"
        Me.txtDelTage.Size = New System.Drawing.Size(55, 20)
        Me.txtDelTage.TabIndex = 12
        '
        'lblFormatDelTage
        '
        Me.lblFormatDelTage.AutoSize = True
        Me.lblFormatDelTage.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblFormatDelTage.Location = New System.Drawing.Point(343, 72)
        Me.lblFormatDelTage.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFormatDelTage.Name = "lblFormatDelTage"
        Me.lblFormatDelTage.Size = New System.Drawing.Size(139, 13)
        Me.lblFormatDelTage.TabIndex = 13
        Me.lblFormatDelTage.Text = "(Format: LadeDatum#Fertig)"
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(111, 94)
        Me.lblInfo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(13, 39)
        Me.lblInfo.TabIndex = 14
        Me.lblInfo.Text = "1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 2000
        '
        'lblDelFunctions
        '
        Me.lblDelFunctions.AutoSize = True
        Me.lblDelFunctions.Location = New System.Drawing.Point(17, 73)
        Me.lblDelFunctions.Name = "lblDelFunctions"
        Me.lblDelFunctions.Size = New System.Drawing.Size(89, 13)
        Me.lblDelFunctions.TabIndex = 15
        Me.lblDelFunctions.Text = "Löschfunktionen:"
        '
        'stsInfo
        '
        Me.stsInfo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stsLabel})
        Me.stsInfo.Location = New System.Drawing.Point(0, 444)
        Me.stsInfo.Name = "stsInfo"
        Me.stsInfo.Size = New System.Drawing.Size(695, 22)
        Me.stsInfo.TabIndex = 16
        Me.stsInfo.Text = "StatusStrip1"
        '
        'stsLabel
        '
        Me.stsLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stsLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.stsLabel.Name = "stsLabel"
        Me.stsLabel.Size = New System.Drawing.Size(680, 17)
        Me.stsLabel.Spring = True
        Me.stsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picLine
        '
        Me.picLine.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.picLine.Location = New System.Drawing.Point(0, 62)
        Me.picLine.Name = "picLine"
        Me.picLine.Size = New System.Drawing.Size(691, 1)
        Me.picLine.TabIndex = 17
        Me.picLine.TabStop = False
        '
        'frmStartup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(695, 466)
        Me.Controls.Add(Me.picLine)
        Me.Controls.Add(Me.stsInfo)
        Me.Controls.Add(Me.lblDelFunctions)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblFormatDelTage)
        Me.Controls.Add(Me.txtDelTage)
        Me.Controls.Add(Me.lblDelTage)
        Me.Controls.Add(Me.chkTwinCATStartUp)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.chkAutoinstall)
        Me.Controls.Add(Me.chkRepairProg)
        Me.Controls.Add(Me.lstStartup)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmStartup"
        Me.Text = "Startup"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.mnuContextLst.ResumeLayout(False)
        Me.stsInfo.ResumeLayout(False)
        Me.stsInfo.PerformLayout()
        CType(Me.picLine, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents mnuSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateTWinCatStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateTaskleistenShortcut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteTWinCatStartup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateDesktopShortcut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkTwinCATStartUp As System.Windows.Forms.CheckBox
    Friend WithEvents lblDelTage As System.Windows.Forms.Label
    Friend WithEvents txtDelTage As System.Windows.Forms.TextBox
    Friend WithEvents lblFormatDelTage As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents EditSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRestart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuErrors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents lblDelFunctions As System.Windows.Forms.Label
    Friend WithEvents stsInfo As System.Windows.Forms.StatusStrip
    Friend WithEvents stsLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents picLine As System.Windows.Forms.PictureBox
End Class
