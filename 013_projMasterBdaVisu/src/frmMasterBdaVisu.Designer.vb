<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMasterBdaVisu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMasterBdaVisu))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.CtrlMasterBdaVisu1 = New projMasterBdaVisu.ctrlMasterBdaVisu
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(707, 24)
        Me.MenuStrip.TabIndex = 3
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh, Me.ToolStripSeparator5, Me.mnuVersion})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Image = CType(resources.GetObject("mnuRefresh.Image"), System.Drawing.Image)
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(180, 22)
        Me.mnuRefresh.Text = "Aktualisieren"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(177, 6)
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(180, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.Image = CType(resources.GetObject("mnuSubVersion.Image"), System.Drawing.Image)
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(136, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'CtrlMasterBdaVisu1
        '
        Me.CtrlMasterBdaVisu1.AutoSize = True
        Me.CtrlMasterBdaVisu1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtrlMasterBdaVisu1.Location = New System.Drawing.Point(0, 24)
        Me.CtrlMasterBdaVisu1.Name = "CtrlMasterBdaVisu1"
        Me.CtrlMasterBdaVisu1.Size = New System.Drawing.Size(707, 448)
        Me.CtrlMasterBdaVisu1.TabIndex = 4
        '
        'frmMasterBdaVisu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 472)
        Me.Controls.Add(Me.CtrlMasterBdaVisu1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Name = "frmMasterBdaVisu"
        Me.Text = "frmMasterBdaVisu"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CtrlMasterBdaVisu1 As projMasterBdaVisu.ctrlMasterBdaVisu
End Class
