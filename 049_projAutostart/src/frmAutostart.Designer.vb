<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutostart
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutostart))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuNotify = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.EndeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunStartupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRestart = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuShowErrors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportErrors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportErrors = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCompressDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.mnuNotify.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.mnuNotify
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Visible = True
        '
        'mnuNotify
        '
        Me.mnuNotify.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuNotify.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInfo, Me.EndeToolStripMenuItem, Me.CloseToolStripMenuItem, Me.ToolStripMenuItem2, Me.ShowConfigurationToolStripMenuItem, Me.RunStartupToolStripMenuItem, Me.ToolStripSeparator1, Me.mnuStop, Me.mnuRestart, Me.ToolStripSeparator2, Me.mnuShowErrors, Me.mnuExportErrors, Me.mnuImportErrors, Me.ToolStripSeparator3, Me.mnuCompressDatabase})
        Me.mnuNotify.Name = "ContextMenuStrip1"
        Me.mnuNotify.Size = New System.Drawing.Size(185, 334)
        '
        'mnuInfo
        '
        Me.mnuInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppPath})
        Me.mnuInfo.Name = "mnuInfo"
        Me.mnuInfo.Size = New System.Drawing.Size(184, 26)
        Me.mnuInfo.Text = "---"
        '
        'mnuAppPath
        '
        Me.mnuAppPath.Name = "mnuAppPath"
        Me.mnuAppPath.Size = New System.Drawing.Size(180, 22)
        Me.mnuAppPath.Text = "ApplcationPath"
        '
        'EndeToolStripMenuItem
        '
        Me.EndeToolStripMenuItem.Image = My.Resources.Resources._Exit
        Me.EndeToolStripMenuItem.Name = "EndeToolStripMenuItem"
        Me.EndeToolStripMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.EndeToolStripMenuItem.Text = "Ende"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Image = My.Resources.Resources.Back_2
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(184, 26)
        Me.ToolStripMenuItem2.Text = " "
        '
        'ShowConfigurationToolStripMenuItem
        '
        Me.ShowConfigurationToolStripMenuItem.Image = My.Resources.Resources.F__WINNT_system32_dllcache_shell32_dll34
        Me.ShowConfigurationToolStripMenuItem.Name = "ShowConfigurationToolStripMenuItem"
        Me.ShowConfigurationToolStripMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.ShowConfigurationToolStripMenuItem.Text = "Show Configuration"
        '
        'RunStartupToolStripMenuItem
        '
        Me.RunStartupToolStripMenuItem.Image = My.Resources.Resources.Autostart
        Me.RunStartupToolStripMenuItem.Name = "RunStartupToolStripMenuItem"
        Me.RunStartupToolStripMenuItem.Size = New System.Drawing.Size(184, 26)
        Me.RunStartupToolStripMenuItem.Text = "Run Startup"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(181, 6)
        '
        'mnuStop
        '
        Me.mnuStop.Image = My.Resources.Resources.Windows_Close_Program
        Me.mnuStop.Name = "mnuStop"
        Me.mnuStop.Size = New System.Drawing.Size(184, 26)
        Me.mnuStop.Text = "Stop Application"
        '
        'mnuRestart
        '
        Me.mnuRestart.Image = My.Resources.Resources.power_restart
        Me.mnuRestart.Name = "mnuRestart"
        Me.mnuRestart.Size = New System.Drawing.Size(184, 26)
        Me.mnuRestart.Text = "Restart Application"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(181, 6)
        '
        'mnuShowErrors
        '
        Me.mnuShowErrors.Image = My.Resources.Resources.symbol_error
        Me.mnuShowErrors.Name = "mnuShowErrors"
        Me.mnuShowErrors.Size = New System.Drawing.Size(184, 26)
        Me.mnuShowErrors.Text = "Show Errors"
        '
        'mnuExportErrors
        '
        Me.mnuExportErrors.Image = My.Resources.Resources.document_export
        Me.mnuExportErrors.Name = "mnuExportErrors"
        Me.mnuExportErrors.Size = New System.Drawing.Size(184, 26)
        Me.mnuExportErrors.Text = "Export Errors"
        '
        'mnuImportErrors
        '
        Me.mnuImportErrors.Image = My.Resources.Resources.import
        Me.mnuImportErrors.Name = "mnuImportErrors"
        Me.mnuImportErrors.Size = New System.Drawing.Size(184, 26)
        Me.mnuImportErrors.Text = "Import Errors"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(181, 6)
        '
        'mnuCompressDatabase
        '
        Me.mnuCompressDatabase.Image = My.Resources.Resources.compress
        Me.mnuCompressDatabase.Name = "mnuCompressDatabase"
        Me.mnuCompressDatabase.Size = New System.Drawing.Size(184, 26)
        Me.mnuCompressDatabase.Text = "Compress Database"
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 2000
        '
        'frmAutostart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 210)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmAutostart"
        Me.Text = "Form1"
        Me.mnuNotify.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuNotify As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RunStartupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents EndeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRestart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowErrors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportErrors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuImportErrors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCompressDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppPath As System.Windows.Forms.ToolStripMenuItem
End Class
