<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNachfertigung
    Inherits System.Windows.Forms.Form

    'Die Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNachfertigung))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.child3 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.child2 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.child1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridWahl = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ContextMenuWahl = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpAddSelectedRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpXMLDateiNachladen = New System.Windows.Forms.ToolStripMenuItem()
        Me.gridNachf = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ContextMenuNachf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpGenNachf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDelNachfZeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuDeleteFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteNachfZeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelWahl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNachf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDateiNeuLaden = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblSPS = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.child3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.child2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.child1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridWahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuWahl.SuspendLayout()
        CType(Me.gridNachf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuNachf.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 477)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(655, 65)
        Me.Panel1.TabIndex = 42
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 28)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridNachf)
        Me.SplitContainer1.Size = New System.Drawing.Size(655, 426)
        Me.SplitContainer1.SplitterDistance = 397
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 44
        Me.SplitContainer1.TabStop = False
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.child3)
        Me.SplitContainer2.Panel2.Controls.Add(Me.child2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.child1)
        Me.SplitContainer2.Panel2.Controls.Add(Me.gridWahl)
        Me.SplitContainer2.Size = New System.Drawing.Size(655, 397)
        Me.SplitContainer2.SplitterDistance = 33
        Me.SplitContainer2.SplitterWidth = 3
        Me.SplitContainer2.TabIndex = 0
        Me.SplitContainer2.TabStop = False
        '
        'child3
        '
        Me.child3.GroupByCaption = "Drag a column header here to group by that column"
        Me.child3.Images.Add(CType(resources.GetObject("child3.Images"), System.Drawing.Image))
        Me.child3.Location = New System.Drawing.Point(54, 41)
        Me.child3.Margin = New System.Windows.Forms.Padding(2)
        Me.child3.Name = "child3"
        Me.child3.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.child3.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.child3.PreviewInfo.ZoomFactor = 75.0R
        Me.child3.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.child3.PrintInfo.MeasurementPrinterName = Nothing
        Me.child3.PrintInfo.PageSettings = CType(resources.GetObject("child3.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.child3.Size = New System.Drawing.Size(546, 160)
        Me.child3.TabIndex = 12
        Me.child3.TabStop = False
        Me.child3.Text = "C1TrueDBGrid1"
        Me.child3.UseCompatibleTextRendering = False
        Me.child3.PropBag = resources.GetString("child3.PropBag")
        '
        'child2
        '
        Me.child2.ChildGrid = Me.child3
        Me.child2.GroupByCaption = "Drag a column header here to group by that column"
        Me.child2.Images.Add(CType(resources.GetObject("child2.Images"), System.Drawing.Image))
        Me.child2.Location = New System.Drawing.Point(97, 67)
        Me.child2.Margin = New System.Windows.Forms.Padding(2)
        Me.child2.Name = "child2"
        Me.child2.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.child2.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.child2.PreviewInfo.ZoomFactor = 75.0R
        Me.child2.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.child2.PrintInfo.MeasurementPrinterName = Nothing
        Me.child2.PrintInfo.PageSettings = CType(resources.GetObject("child2.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.child2.Size = New System.Drawing.Size(480, 212)
        Me.child2.TabIndex = 11
        Me.child2.TabStop = False
        Me.child2.Text = "C1TrueDBGrid1"
        Me.child2.UseCompatibleTextRendering = False
        Me.child2.PropBag = resources.GetString("child2.PropBag")
        '
        'child1
        '
        Me.child1.ChildGrid = Me.child2
        Me.child1.GroupByCaption = "Drag a column header here to group by that column"
        Me.child1.Images.Add(CType(resources.GetObject("child1.Images"), System.Drawing.Image))
        Me.child1.Location = New System.Drawing.Point(86, 66)
        Me.child1.Margin = New System.Windows.Forms.Padding(2)
        Me.child1.Name = "child1"
        Me.child1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.child1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.child1.PreviewInfo.ZoomFactor = 75.0R
        Me.child1.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.child1.PrintInfo.MeasurementPrinterName = Nothing
        Me.child1.PrintInfo.PageSettings = CType(resources.GetObject("child1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.child1.Size = New System.Drawing.Size(479, 177)
        Me.child1.TabIndex = 10
        Me.child1.TabStop = False
        Me.child1.Text = "C1TrueDBGrid1"
        Me.child1.UseCompatibleTextRendering = False
        Me.child1.PropBag = resources.GetString("child1.PropBag")
        '
        'gridWahl
        '
        Me.gridWahl.AlternatingRows = True
        Me.gridWahl.ChildGrid = Me.child1
        Me.gridWahl.ContextMenuStrip = Me.ContextMenuWahl
        Me.gridWahl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridWahl.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridWahl.Images.Add(CType(resources.GetObject("gridWahl.Images"), System.Drawing.Image))
        Me.gridWahl.Location = New System.Drawing.Point(0, 0)
        Me.gridWahl.Margin = New System.Windows.Forms.Padding(2)
        Me.gridWahl.Name = "gridWahl"
        Me.gridWahl.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridWahl.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridWahl.PreviewInfo.ZoomFactor = 75.0R
        Me.gridWahl.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridWahl.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridWahl.PrintInfo.PageSettings = CType(resources.GetObject("gridWahl.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridWahl.Size = New System.Drawing.Size(655, 361)
        Me.gridWahl.TabIndex = 9
        Me.gridWahl.Text = "C1TrueDBGrid1"
        Me.gridWahl.UseCompatibleTextRendering = False
        Me.gridWahl.PropBag = resources.GetString("gridWahl.PropBag")
        '
        'ContextMenuWahl
        '
        Me.ContextMenuWahl.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuWahl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpAddSelectedRow, Me.mnuPopUpDelFilter, Me.mnuPopUpXMLDateiNachladen})
        Me.ContextMenuWahl.Name = "ContextMenuWahl"
        Me.ContextMenuWahl.Size = New System.Drawing.Size(189, 70)
        '
        'mnuPopUpAddSelectedRow
        '
        Me.mnuPopUpAddSelectedRow.AccessibleName = "AddRow"
        Me.mnuPopUpAddSelectedRow.Name = "mnuPopUpAddSelectedRow"
        Me.mnuPopUpAddSelectedRow.Size = New System.Drawing.Size(188, 22)
        Me.mnuPopUpAddSelectedRow.Text = "Add Selected Row"
        '
        'mnuPopUpDelFilter
        '
        Me.mnuPopUpDelFilter.AccessibleName = "LoescheFilter"
        Me.mnuPopUpDelFilter.Name = "mnuPopUpDelFilter"
        Me.mnuPopUpDelFilter.Size = New System.Drawing.Size(188, 22)
        Me.mnuPopUpDelFilter.Text = "Delete Filter"
        '
        'mnuPopUpXMLDateiNachladen
        '
        Me.mnuPopUpXMLDateiNachladen.AccessibleName = "LadeAuftrag"
        Me.mnuPopUpXMLDateiNachladen.Name = "mnuPopUpXMLDateiNachladen"
        Me.mnuPopUpXMLDateiNachladen.Size = New System.Drawing.Size(188, 22)
        Me.mnuPopUpXMLDateiNachladen.Text = "XML-Datei nachladen"
        '
        'gridNachf
        '
        Me.gridNachf.ContextMenuStrip = Me.ContextMenuNachf
        Me.gridNachf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridNachf.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridNachf.Images.Add(CType(resources.GetObject("gridNachf.Images"), System.Drawing.Image))
        Me.gridNachf.Location = New System.Drawing.Point(0, 0)
        Me.gridNachf.Margin = New System.Windows.Forms.Padding(2)
        Me.gridNachf.Name = "gridNachf"
        Me.gridNachf.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridNachf.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridNachf.PreviewInfo.ZoomFactor = 75.0R
        Me.gridNachf.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridNachf.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridNachf.PrintInfo.PageSettings = CType(resources.GetObject("gridNachf.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridNachf.Size = New System.Drawing.Size(655, 26)
        Me.gridNachf.TabIndex = 10
        Me.gridNachf.Text = "C1TrueDBGrid1"
        Me.gridNachf.UseCompatibleTextRendering = False
        Me.gridNachf.PropBag = resources.GetString("gridNachf.PropBag")
        '
        'ContextMenuNachf
        '
        Me.ContextMenuNachf.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuNachf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpGenNachf, Me.mnuPopUpDelNachfZeile})
        Me.ContextMenuNachf.Name = "ContextMenuNachf"
        Me.ContextMenuNachf.Size = New System.Drawing.Size(202, 48)
        '
        'mnuPopUpGenNachf
        '
        Me.mnuPopUpGenNachf.AccessibleName = "GenerateJob"
        Me.mnuPopUpGenNachf.Name = "mnuPopUpGenNachf"
        Me.mnuPopUpGenNachf.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopUpGenNachf.Text = "Generate Nachfertigung"
        '
        'mnuPopUpDelNachfZeile
        '
        Me.mnuPopUpDelNachfZeile.AccessibleName = "DeleteRow"
        Me.mnuPopUpDelNachfZeile.Name = "mnuPopUpDelNachfZeile"
        Me.mnuPopUpDelNachfZeile.Size = New System.Drawing.Size(201, 22)
        Me.mnuPopUpDelNachfZeile.Text = "Delete Zeile"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteFilter, Me.mnuDeleteNachfZeile, Me.mnuDelWahl, Me.mnuAddSelect, Me.mnuNachf, Me.mnuDateiNeuLaden, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(655, 28)
        Me.MenuStrip1.TabIndex = 45
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuDeleteFilter
        '
        Me.mnuDeleteFilter.AccessibleName = "LoescheFilter"
        Me.mnuDeleteFilter.Name = "mnuDeleteFilter"
        Me.mnuDeleteFilter.Size = New System.Drawing.Size(81, 24)
        Me.mnuDeleteFilter.Text = "Delete Filter"
        '
        'mnuDeleteNachfZeile
        '
        Me.mnuDeleteNachfZeile.AccessibleName = "DeleteRow"
        Me.mnuDeleteNachfZeile.Name = "mnuDeleteNachfZeile"
        Me.mnuDeleteNachfZeile.Size = New System.Drawing.Size(118, 24)
        Me.mnuDeleteNachfZeile.Text = "Delete Nachf. Zeile"
        '
        'mnuDelWahl
        '
        Me.mnuDelWahl.AccessibleName = "NachfertigungDelete"
        Me.mnuDelWahl.Name = "mnuDelWahl"
        Me.mnuDelWahl.Size = New System.Drawing.Size(132, 24)
        Me.mnuDelWahl.Text = "Delete Nachfertigung"
        '
        'mnuAddSelect
        '
        Me.mnuAddSelect.AccessibleName = "AddRow"
        Me.mnuAddSelect.Name = "mnuAddSelect"
        Me.mnuAddSelect.Size = New System.Drawing.Size(119, 24)
        Me.mnuAddSelect.Text = "Add Selected Rows"
        '
        'mnuNachf
        '
        Me.mnuNachf.AccessibleName = "GenerateJob"
        Me.mnuNachf.Name = "mnuNachf"
        Me.mnuNachf.Size = New System.Drawing.Size(146, 24)
        Me.mnuNachf.Text = "Generate Nachfertigung"
        '
        'mnuDateiNeuLaden
        '
        Me.mnuDateiNeuLaden.AccessibleName = "LadeAuftrag"
        Me.mnuDateiNeuLaden.Image = CType(resources.GetObject("mnuDateiNeuLaden.Image"), System.Drawing.Image)
        Me.mnuDateiNeuLaden.Name = "mnuDateiNeuLaden"
        Me.mnuDateiNeuLaden.Size = New System.Drawing.Size(150, 24)
        Me.mnuDateiNeuLaden.Text = "XML-Datei neu laden"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 24)
        Me.mnuExit.Text = "Ende"
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 454)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(655, 23)
        Me.lblSPS.TabIndex = 46
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'frmNachfertigung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(655, 542)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmNachfertigung"
        Me.Text = "Nachfertigung"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.child3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.child2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.child1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridWahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuWahl.ResumeLayout(False)
        CType(Me.gridNachf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuNachf.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridWahl As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridNachf As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuAddSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNachf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelWahl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteNachfZeile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuWahl As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpAddSelectedRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuNachf As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpGenNachf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDelNachfZeile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents child3 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents child2 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents child1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents mnuDateiNeuLaden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpXMLDateiNachladen As System.Windows.Forms.ToolStripMenuItem
End Class
