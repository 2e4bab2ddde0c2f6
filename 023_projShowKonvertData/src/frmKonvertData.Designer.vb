<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKonvertData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKonvertData))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFormeln = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMacroliste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAktivOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuContextGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpInsertLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDeleteLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpCopyLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDeleteFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridL = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuContextGridL = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpInsertLineGridL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDeleteLineGridL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDeleteFilterGridL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpSelectExportLineGridL = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpExportLineGridL = New System.Windows.Forms.ToolStripMenuItem()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip1.SuspendLayout()
        Me.mnuContextGrid.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextGridL.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 473)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(814, 65)
        Me.Panel1.TabIndex = 45
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFormeln, Me.mnuMacroliste, Me.mnuAktivOnOff, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(814, 24)
        Me.MenuStrip1.TabIndex = 44
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFormeln
        '
        Me.mnuFormeln.Name = "mnuFormeln"
        Me.mnuFormeln.Size = New System.Drawing.Size(63, 20)
        Me.mnuFormeln.Text = "Formeln"
        '
        'mnuMacroliste
        '
        Me.mnuMacroliste.Name = "mnuMacroliste"
        Me.mnuMacroliste.Size = New System.Drawing.Size(74, 20)
        Me.mnuMacroliste.Text = "Macroliste"
        '
        'mnuAktivOnOff
        '
        Me.mnuAktivOnOff.Name = "mnuAktivOnOff"
        Me.mnuAktivOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuAktivOnOff.Size = New System.Drawing.Size(80, 20)
        Me.mnuAktivOnOff.Text = "Edit On/Off"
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
        Me.ImageList3.Images.SetKeyName(1, "NOK")
        Me.ImageList3.Images.SetKeyName(2, "OK")
        '
        'mnuContextGrid
        '
        Me.mnuContextGrid.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpInsertLine, Me.mnuPopUpDeleteLine, Me.mnuPopUpCopyLine, Me.mnuPopUpDeleteFilter})
        Me.mnuContextGrid.Name = "mnuContextGrid"
        Me.mnuContextGrid.Size = New System.Drawing.Size(137, 92)
        '
        'mnuPopUpInsertLine
        '
        Me.mnuPopUpInsertLine.Name = "mnuPopUpInsertLine"
        Me.mnuPopUpInsertLine.Size = New System.Drawing.Size(136, 22)
        Me.mnuPopUpInsertLine.Text = "Insert Line"
        '
        'mnuPopUpDeleteLine
        '
        Me.mnuPopUpDeleteLine.Name = "mnuPopUpDeleteLine"
        Me.mnuPopUpDeleteLine.Size = New System.Drawing.Size(136, 22)
        Me.mnuPopUpDeleteLine.Text = "Delete Line"
        '
        'mnuPopUpCopyLine
        '
        Me.mnuPopUpCopyLine.Name = "mnuPopUpCopyLine"
        Me.mnuPopUpCopyLine.Size = New System.Drawing.Size(136, 22)
        Me.mnuPopUpCopyLine.Text = "Copy Line"
        '
        'mnuPopUpDeleteFilter
        '
        Me.mnuPopUpDeleteFilter.Name = "mnuPopUpDeleteFilter"
        Me.mnuPopUpDeleteFilter.Size = New System.Drawing.Size(136, 22)
        Me.mnuPopUpDeleteFilter.Text = "Delete Filter"
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 450)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(814, 23)
        Me.lblSPS.TabIndex = 48
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridL)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grid)
        Me.SplitContainer1.Size = New System.Drawing.Size(814, 426)
        Me.SplitContainer1.SplitterDistance = 214
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 49
        '
        'gridL
        '
        Me.gridL.ContextMenuStrip = Me.mnuContextGridL
        Me.gridL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridL.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridL.Images.Add(CType(resources.GetObject("gridL.Images"), System.Drawing.Image))
        Me.gridL.Location = New System.Drawing.Point(0, 0)
        Me.gridL.Margin = New System.Windows.Forms.Padding(2)
        Me.gridL.Name = "gridL"
        Me.gridL.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridL.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridL.PreviewInfo.ZoomFactor = 75.0R
        Me.gridL.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
        Me.gridL.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridL.PrintInfo.PageSettings = CType(resources.GetObject("gridL.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridL.PropBag = resources.GetString("gridL.PropBag")
        Me.gridL.Size = New System.Drawing.Size(214, 426)
        Me.gridL.TabIndex = 48
        Me.gridL.UseCompatibleTextRendering = False
        '
        'mnuContextGridL
        '
        Me.mnuContextGridL.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextGridL.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpInsertLineGridL, Me.mnuPopUpDeleteLineGridL, Me.mnuPopUpDeleteFilterGridL, Me.mnuPopUpSelectExportLineGridL, Me.mnuPopUpExportLineGridL})
        Me.mnuContextGridL.Name = "mnuContextGrid"
        Me.mnuContextGridL.Size = New System.Drawing.Size(205, 114)
        '
        'mnuPopUpInsertLineGridL
        '
        Me.mnuPopUpInsertLineGridL.Name = "mnuPopUpInsertLineGridL"
        Me.mnuPopUpInsertLineGridL.Size = New System.Drawing.Size(204, 22)
        Me.mnuPopUpInsertLineGridL.Text = "Insert Line"
        '
        'mnuPopUpDeleteLineGridL
        '
        Me.mnuPopUpDeleteLineGridL.Name = "mnuPopUpDeleteLineGridL"
        Me.mnuPopUpDeleteLineGridL.Size = New System.Drawing.Size(204, 22)
        Me.mnuPopUpDeleteLineGridL.Text = "Delete Line"
        '
        'mnuPopUpDeleteFilterGridL
        '
        Me.mnuPopUpDeleteFilterGridL.Name = "mnuPopUpDeleteFilterGridL"
        Me.mnuPopUpDeleteFilterGridL.Size = New System.Drawing.Size(204, 22)
        Me.mnuPopUpDeleteFilterGridL.Text = "Delete Filter"
        '
        'mnuPopUpSelectExportLineGridL
        '
        Me.mnuPopUpSelectExportLineGridL.Name = "mnuPopUpSelectExportLineGridL"
        Me.mnuPopUpSelectExportLineGridL.Size = New System.Drawing.Size(204, 22)
        Me.mnuPopUpSelectExportLineGridL.Text = "Select Export Destination"
        '
        'mnuPopUpExportLineGridL
        '
        Me.mnuPopUpExportLineGridL.Name = "mnuPopUpExportLineGridL"
        Me.mnuPopUpExportLineGridL.Size = New System.Drawing.Size(204, 22)
        Me.mnuPopUpExportLineGridL.Text = "Export all Lines"
        '
        'grid
        '
        Me.grid.ContextMenuStrip = Me.mnuContextGrid
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 0)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        Me.grid.Size = New System.Drawing.Size(597, 426)
        Me.grid.TabIndex = 48
        Me.grid.UseCompatibleTextRendering = False
        '
        'frmKonvertData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(814, 538)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmKonvertData"
        Me.Text = "Konverter"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.mnuContextGrid.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextGridL.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents mnuContextGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpInsertLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDeleteLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormeln As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMacroliste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents mnuAktivOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridL As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuPopUpDeleteFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContextGridL As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpInsertLineGridL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDeleteLineGridL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDeleteFilterGridL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpCopyLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpExportLineGridL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpSelectExportLineGridL As System.Windows.Forms.ToolStripMenuItem
End Class
