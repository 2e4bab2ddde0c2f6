<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainConstruction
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainConstruction))
        Me.mnuStripMain = New System.Windows.Forms.MenuStrip
        Me.mnuEnde = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDemo = New System.Windows.Forms.ToolStripMenuItem
        Me.panPic = New System.Windows.Forms.Panel
        Me.panFkt = New System.Windows.Forms.Panel
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.mnuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuStripMain
        '
        Me.mnuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEnde, Me.mnuDemo})
        Me.mnuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuStripMain.Name = "mnuStripMain"
        Me.mnuStripMain.Size = New System.Drawing.Size(913, 26)
        Me.mnuStripMain.TabIndex = 0
        Me.mnuStripMain.Text = "MenuStrip1"
        '
        'mnuEnde
        '
        Me.mnuEnde.Name = "mnuEnde"
        Me.mnuEnde.Size = New System.Drawing.Size(52, 22)
        Me.mnuEnde.Text = "Ende"
        '
        'mnuDemo
        '
        Me.mnuDemo.Name = "mnuDemo"
        Me.mnuDemo.Size = New System.Drawing.Size(433, 22)
        Me.mnuDemo.Text = " Demo Version Privalix Automation ! " & Global.Microsoft.VisualBasic.ChrW(9) & " " & Global.Microsoft.VisualBasic.ChrW(9) & "Registration not found !"
        '
        'panPic
        '
        Me.panPic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panPic.Location = New System.Drawing.Point(0, 26)
        Me.panPic.Name = "panPic"
        Me.panPic.Size = New System.Drawing.Size(913, 493)
        Me.panPic.TabIndex = 3
        '
        'panFkt
        '
        Me.panFkt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFkt.Location = New System.Drawing.Point(0, 519)
        Me.panFkt.Name = "panFkt"
        Me.panFkt.Size = New System.Drawing.Size(913, 85)
        Me.panFkt.TabIndex = 4
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 1000
        '
        'frmMainConstruction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(913, 604)
        Me.Controls.Add(Me.panPic)
        Me.Controls.Add(Me.panFkt)
        Me.Controls.Add(Me.mnuStripMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuStripMain
        Me.Name = "frmMainConstruction"
        Me.mnuStripMain.ResumeLayout(False)
        Me.mnuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuEnde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panPic As System.Windows.Forms.Panel
    Friend WithEvents panFkt As System.Windows.Forms.Panel
    Friend WithEvents mnuDemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
End Class
