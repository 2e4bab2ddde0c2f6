<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXMLLOader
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmXMLLOader))
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.mnuNotify = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEnde = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRestart = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuNotify.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 1000
        '
        'mnuNotify
        '
        Me.mnuNotify.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuNotify.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEnde, Me.mnuClose, Me.mnuInfo, Me.ToolStripSeparator1, Me.mnuEdit, Me.mnuRestart})
        Me.mnuNotify.Name = "ContextMenuStrip1"
        Me.mnuNotify.Size = New System.Drawing.Size(182, 168)
        '
        'mnuEnde
        '
        Me.mnuEnde.Image = Global.projNetXMLLoader.My.Resources.Resources._Exit
        Me.mnuEnde.Name = "mnuEnde"
        Me.mnuEnde.Size = New System.Drawing.Size(181, 26)
        Me.mnuEnde.Text = "Ende"
        '
        'mnuClose
        '
        Me.mnuClose.Image = Global.projNetXMLLoader.My.Resources.Resources.Back_2
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(181, 26)
        Me.mnuClose.Text = "Close"
        '
        'mnuInfo
        '
        Me.mnuInfo.Name = "mnuInfo"
        Me.mnuInfo.Size = New System.Drawing.Size(181, 26)
        Me.mnuInfo.Text = " "
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(178, 6)
        '
        'mnuEdit
        '
        Me.mnuEdit.Image = Global.projNetXMLLoader.My.Resources.Resources.xml
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(181, 26)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuRestart
        '
        Me.mnuRestart.Image = Global.projNetXMLLoader.My.Resources.Resources.power_restart
        Me.mnuRestart.Name = "mnuRestart"
        Me.mnuRestart.Size = New System.Drawing.Size(181, 26)
        Me.mnuRestart.Text = "Restart"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.mnuNotify
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "XML-Loader"
        Me.NotifyIcon1.Visible = True
        '
        'frmXMLLOader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(282, 253)
        Me.Name = "frmXMLLOader"
        Me.Text = "Form1"
        Me.TopMost = True
        Me.mnuNotify.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents mnuNotify As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEnde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRestart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon

End Class
