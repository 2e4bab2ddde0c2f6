<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKonvertMacros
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKonvertMacros))
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuContextGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpInsertLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDeleteLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblSPS = New System.Windows.Forms.Label()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextGrid.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.ContextMenuStrip = Me.mnuContextGrid
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 24)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Display
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        Me.grid.Size = New System.Drawing.Size(768, 378)
        Me.grid.TabIndex = 51
        Me.grid.UseCompatibleTextRendering = False
        '
        'mnuContextGrid
        '
        Me.mnuContextGrid.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpInsertLine, Me.mnuPopUpDeleteLine})
        Me.mnuContextGrid.Name = "mnuContextGrid"
        Me.mnuContextGrid.Size = New System.Drawing.Size(133, 48)
        '
        'mnuPopUpInsertLine
        '
        Me.mnuPopUpInsertLine.Name = "mnuPopUpInsertLine"
        Me.mnuPopUpInsertLine.Size = New System.Drawing.Size(132, 22)
        Me.mnuPopUpInsertLine.Text = "Insert Line"
        '
        'mnuPopUpDeleteLine
        '
        Me.mnuPopUpDeleteLine.Name = "mnuPopUpDeleteLine"
        Me.mnuPopUpDeleteLine.Size = New System.Drawing.Size(132, 22)
        Me.mnuPopUpDeleteLine.Text = "Delete Line"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 425)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(768, 65)
        Me.Panel1.TabIndex = 49
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(768, 24)
        Me.MenuStrip1.TabIndex = 48
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = "Exit"
        '
        'ImageList3
        '
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList3.Images.SetKeyName(0, "Exit")
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 402)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(768, 23)
        Me.lblSPS.TabIndex = 52
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'frmKonvertMacros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(768, 490)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmKonvertMacros"
        Me.Text = "Macros"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextGrid.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuContextGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpInsertLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDeleteLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Private WithEvents lblSPS As System.Windows.Forms.Label
End Class
