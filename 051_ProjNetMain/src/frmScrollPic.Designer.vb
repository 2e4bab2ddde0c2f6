<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScrollPic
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScrollPic))
        Me.panPic = New System.Windows.Forms.Panel()
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpAutosize = New System.Windows.Forms.ToolStripMenuItem()
        Me.panPic.SuspendLayout()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'panPic
        '
        Me.panPic.Controls.Add(Me.pic)
        Me.panPic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panPic.Location = New System.Drawing.Point(0, 0)
        Me.panPic.Name = "panPic"
        Me.panPic.Size = New System.Drawing.Size(704, 649)
        Me.panPic.TabIndex = 0
        '
        'pic
        '
        Me.pic.ContextMenuStrip = Me.ContextMenuStrip1
        Me.pic.Location = New System.Drawing.Point(0, 0)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(704, 649)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpZoom, Me.mnuPopUpAutosize})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(142, 56)
        '
        'mnuPopUpZoom
        '
        Me.mnuPopUpZoom.Name = "mnuPopUpZoom"
        Me.mnuPopUpZoom.Size = New System.Drawing.Size(141, 26)
        Me.mnuPopUpZoom.Text = "Zoom"
        '
        'mnuPopUpAutosize
        '
        Me.mnuPopUpAutosize.Name = "mnuPopUpAutosize"
        Me.mnuPopUpAutosize.Size = New System.Drawing.Size(141, 26)
        Me.mnuPopUpAutosize.Text = "Autosize"
        '
        'frmScrollPic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 649)
        Me.Controls.Add(Me.panPic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmScrollPic"
        Me.panPic.ResumeLayout(False)
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panPic As System.Windows.Forms.Panel
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpAutosize As System.Windows.Forms.ToolStripMenuItem
End Class
