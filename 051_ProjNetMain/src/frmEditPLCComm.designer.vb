<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditPLCComm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditPLCComm))
        Me.ConnGrid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGeneratePrimaryKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportAndConvert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.C1TrueDBGrid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        CType(Me.ConnGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.C1TrueDBGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConnGrid
        '
        Me.ConnGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConnGrid.GroupByCaption = "Drag a column header here to group by that column"
        Me.ConnGrid.Images.Add(CType(resources.GetObject("ConnGrid.Images"), System.Drawing.Image))
        Me.ConnGrid.Location = New System.Drawing.Point(0, 24)
        Me.ConnGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.ConnGrid.Name = "ConnGrid"
        Me.ConnGrid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.ConnGrid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.ConnGrid.PreviewInfo.ZoomFactor = 75.0R
        Me.ConnGrid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.ConnGrid.PrintInfo.MeasurementPrinterName = Nothing
        Me.ConnGrid.PrintInfo.PageSettings = CType(resources.GetObject("ConnGrid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.ConnGrid.Size = New System.Drawing.Size(916, 583)
        Me.ConnGrid.TabIndex = 0
        Me.ConnGrid.Text = "C1TrueDBGrid1"
        Me.ConnGrid.UseCompatibleTextRendering = False
        Me.ConnGrid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Black
        Me.ConnGrid.PropBag = resources.GetString("ConnGrid.PropBag")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSave, Me.mnuGeneratePrimaryKey, Me.mnuImportAndConvert, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(916, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(43, 20)
        Me.mnuSave.Text = "Save"
        '
        'mnuGeneratePrimaryKey
        '
        Me.mnuGeneratePrimaryKey.Name = "mnuGeneratePrimaryKey"
        Me.mnuGeneratePrimaryKey.Size = New System.Drawing.Size(132, 20)
        Me.mnuGeneratePrimaryKey.Text = "Generate Primary Key"
        '
        'mnuImportAndConvert
        '
        Me.mnuImportAndConvert.Name = "mnuImportAndConvert"
        Me.mnuImportAndConvert.Size = New System.Drawing.Size(123, 20)
        Me.mnuImportAndConvert.Text = "Import and Convert"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = "Exit"
        '
        'C1TrueDBGrid1
        '
        Me.C1TrueDBGrid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.C1TrueDBGrid1.Images.Add(CType(resources.GetObject("C1TrueDBGrid1.Images"), System.Drawing.Image))
        Me.C1TrueDBGrid1.Location = New System.Drawing.Point(86, 117)
        Me.C1TrueDBGrid1.Margin = New System.Windows.Forms.Padding(2)
        Me.C1TrueDBGrid1.Name = "C1TrueDBGrid1"
        Me.C1TrueDBGrid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.C1TrueDBGrid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.C1TrueDBGrid1.PreviewInfo.ZoomFactor = 75.0R
        Me.C1TrueDBGrid1.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.C1TrueDBGrid1.PrintInfo.MeasurementPrinterName = Nothing
        Me.C1TrueDBGrid1.PrintInfo.PageSettings = CType(resources.GetObject("C1TrueDBGrid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.C1TrueDBGrid1.Size = New System.Drawing.Size(119, 107)
        Me.C1TrueDBGrid1.TabIndex = 2
        Me.C1TrueDBGrid1.Text = "C1TrueDBGrid1"
        Me.C1TrueDBGrid1.UseCompatibleTextRendering = False
        Me.C1TrueDBGrid1.Visible = False
        Me.C1TrueDBGrid1.PropBag = resources.GetString("C1TrueDBGrid1.PropBag")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(407, 0)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(95, 19)
        Me.ProgressBar1.TabIndex = 3
        '
        'frmEditPLCComm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(916, 607)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.C1TrueDBGrid1)
        Me.Controls.Add(Me.ConnGrid)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmEditPLCComm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PLC-Communication"
        CType(Me.ConnGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.C1TrueDBGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ConnGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents C1TrueDBGrid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuGeneratePrimaryKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportAndConvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
