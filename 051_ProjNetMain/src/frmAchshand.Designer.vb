<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAchshand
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAchshand))
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.MenuStrip = New System.Windows.Forms.MenuStrip()
    Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
    Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
    Me.lblSPS = New System.Windows.Forms.Label()
    Me.MenuStrip.SuspendLayout()
    CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Panel1
    '
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(0, 384)
    Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(812, 64)
    Me.Panel1.TabIndex = 7
    '
    'MenuStrip
    '
    Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
    Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip.Name = "MenuStrip"
    Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
    Me.MenuStrip.Size = New System.Drawing.Size(812, 24)
    Me.MenuStrip.TabIndex = 10
    Me.MenuStrip.Text = "MenuStrip1"
    '
    'mnuExit
    '
    Me.mnuExit.Name = "mnuExit"
    Me.mnuExit.Size = New System.Drawing.Size(45, 20)
    Me.mnuExit.Text = "Ende"
    '
    'grid
    '
    Me.grid.Caption = "Caption"
    Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grid.GroupByCaption = "Drag a column header here to group by that column"
    Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
    Me.grid.Location = New System.Drawing.Point(0, 24)
    Me.grid.Margin = New System.Windows.Forms.Padding(2)
    Me.grid.Name = "grid"
    Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
    Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
    Me.grid.PreviewInfo.ZoomFactor = 75.0R
    Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
    Me.grid.PrintInfo.MeasurementPrinterName = Nothing
    Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
    Me.grid.Size = New System.Drawing.Size(812, 337)
    Me.grid.TabIndex = 11
    Me.grid.Text = "C1TrueDBGrid1"
    Me.grid.UseCompatibleTextRendering = False
    Me.grid.PropBag = resources.GetString("grid.PropBag")
    '
    'lblSPS
    '
    Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
    Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
    Me.lblSPS.Location = New System.Drawing.Point(0, 361)
    Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblSPS.Name = "lblSPS"
    Me.lblSPS.Size = New System.Drawing.Size(812, 23)
    Me.lblSPS.TabIndex = 18
    Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'frmAchshand
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(812, 448)
    Me.Controls.Add(Me.grid)
    Me.Controls.Add(Me.lblSPS)
    Me.Controls.Add(Me.MenuStrip)
    Me.Controls.Add(Me.Panel1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.Margin = New System.Windows.Forms.Padding(2)
    Me.Name = "frmAchshand"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Achshand"
    Me.MenuStrip.ResumeLayout(False)
    Me.MenuStrip.PerformLayout()
    CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
  Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
  Private WithEvents lblSPS As System.Windows.Forms.Label
End Class
