<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccessData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccessData))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuEnde = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer8 = New System.Windows.Forms.SplitContainer()
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TabProd = New System.Windows.Forms.TabPage()
        Me.PanelGrid = New System.Windows.Forms.Panel()
        Me.SplitContainer9 = New System.Windows.Forms.SplitContainer()
        Me.gridList = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.SplitContainer10 = New System.Windows.Forms.SplitContainer()
        Me.lblFilter4 = New System.Windows.Forms.Label()
        Me.lblFilter3 = New System.Windows.Forms.Label()
        Me.lblFilter2 = New System.Windows.Forms.Label()
        Me.lblFilter1 = New System.Windows.Forms.Label()
        Me.txtFilter4 = New System.Windows.Forms.TextBox()
        Me.txtFilter3 = New System.Windows.Forms.TextBox()
        Me.txtFilter2 = New System.Windows.Forms.TextBox()
        Me.txtFilter1 = New System.Windows.Forms.TextBox()
        Me.child3 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.child2 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.child1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        CType(Me.SplitContainer8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer8.Panel1.SuspendLayout()
        Me.SplitContainer8.SuspendLayout()
        Me.TabMain.SuspendLayout()
        Me.TabProd.SuspendLayout()
        Me.PanelGrid.SuspendLayout()
        CType(Me.SplitContainer9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer9.Panel1.SuspendLayout()
        Me.SplitContainer9.Panel2.SuspendLayout()
        Me.SplitContainer9.SuspendLayout()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer10.Panel1.SuspendLayout()
        Me.SplitContainer10.Panel2.SuspendLayout()
        Me.SplitContainer10.SuspendLayout()
        CType(Me.child3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.child2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.child1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEnde})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1003, 24)
        Me.MenuStrip1.TabIndex = 40
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuEnde
        '
        Me.mnuEnde.Name = "mnuEnde"
        Me.mnuEnde.Size = New System.Drawing.Size(45, 20)
        Me.mnuEnde.Text = "Ende"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 645)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1003, 65)
        Me.Panel1.TabIndex = 41
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1Collapsed = True
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer7)
        Me.SplitContainer1.Size = New System.Drawing.Size(1003, 598)
        Me.SplitContainer1.SplitterDistance = 108
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 44
        Me.SplitContainer1.TabStop = False
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer7.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer7.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer7.Name = "SplitContainer7"
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1Collapsed = True
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.SplitContainer8)
        Me.SplitContainer7.Size = New System.Drawing.Size(1003, 598)
        Me.SplitContainer7.SplitterDistance = 105
        Me.SplitContainer7.SplitterWidth = 3
        Me.SplitContainer7.TabIndex = 0
        Me.SplitContainer7.TabStop = False
        '
        'SplitContainer8
        '
        Me.SplitContainer8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer8.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer8.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer8.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer8.Name = "SplitContainer8"
        '
        'SplitContainer8.Panel1
        '
        Me.SplitContainer8.Panel1.Controls.Add(Me.TabMain)
        Me.SplitContainer8.Panel2Collapsed = True
        Me.SplitContainer8.Size = New System.Drawing.Size(1003, 598)
        Me.SplitContainer8.SplitterDistance = 978
        Me.SplitContainer8.SplitterWidth = 3
        Me.SplitContainer8.TabIndex = 0
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TabProd)
        Me.TabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabMain.Location = New System.Drawing.Point(0, 0)
        Me.TabMain.Margin = New System.Windows.Forms.Padding(2)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(1003, 598)
        Me.TabMain.TabIndex = 0
        '
        'TabProd
        '
        Me.TabProd.Controls.Add(Me.PanelGrid)
        Me.TabProd.Location = New System.Drawing.Point(4, 22)
        Me.TabProd.Margin = New System.Windows.Forms.Padding(2)
        Me.TabProd.Name = "TabProd"
        Me.TabProd.Padding = New System.Windows.Forms.Padding(2)
        Me.TabProd.Size = New System.Drawing.Size(995, 572)
        Me.TabProd.TabIndex = 1
        Me.TabProd.Text = "Produktionsdaten"
        Me.TabProd.UseVisualStyleBackColor = True
        '
        'PanelGrid
        '
        Me.PanelGrid.Controls.Add(Me.SplitContainer9)
        Me.PanelGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelGrid.Location = New System.Drawing.Point(2, 2)
        Me.PanelGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.PanelGrid.Name = "PanelGrid"
        Me.PanelGrid.Size = New System.Drawing.Size(991, 568)
        Me.PanelGrid.TabIndex = 2
        '
        'SplitContainer9
        '
        Me.SplitContainer9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer9.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer9.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer9.Name = "SplitContainer9"
        '
        'SplitContainer9.Panel1
        '
        Me.SplitContainer9.Panel1.Controls.Add(Me.gridList)
        '
        'SplitContainer9.Panel2
        '
        Me.SplitContainer9.Panel2.Controls.Add(Me.SplitContainer10)
        Me.SplitContainer9.Size = New System.Drawing.Size(991, 568)
        Me.SplitContainer9.SplitterDistance = 118
        Me.SplitContainer9.SplitterWidth = 3
        Me.SplitContainer9.TabIndex = 0
        Me.SplitContainer9.TabStop = False
        '
        'gridList
        '
        Me.gridList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridList.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridList.Images.Add(CType(resources.GetObject("gridList.Images"), System.Drawing.Image))
        Me.gridList.Location = New System.Drawing.Point(0, 0)
        Me.gridList.Margin = New System.Windows.Forms.Padding(2)
        Me.gridList.Name = "gridList"
        Me.gridList.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridList.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridList.PreviewInfo.ZoomFactor = 75.0R
        Me.gridList.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.CurrentPrinter
        Me.gridList.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridList.PrintInfo.PageSettings = CType(resources.GetObject("gridList.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridList.Size = New System.Drawing.Size(118, 568)
        Me.gridList.TabIndex = 0
        Me.gridList.Text = "C1TrueDBGrid1"
        Me.gridList.UseCompatibleTextRendering = False
        Me.gridList.PropBag = resources.GetString("gridList.PropBag")
        '
        'SplitContainer10
        '
        Me.SplitContainer10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer10.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer10.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer10.Name = "SplitContainer10"
        Me.SplitContainer10.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer10.Panel1
        '
        Me.SplitContainer10.Panel1.Controls.Add(Me.lblFilter4)
        Me.SplitContainer10.Panel1.Controls.Add(Me.lblFilter3)
        Me.SplitContainer10.Panel1.Controls.Add(Me.lblFilter2)
        Me.SplitContainer10.Panel1.Controls.Add(Me.lblFilter1)
        Me.SplitContainer10.Panel1.Controls.Add(Me.txtFilter4)
        Me.SplitContainer10.Panel1.Controls.Add(Me.txtFilter3)
        Me.SplitContainer10.Panel1.Controls.Add(Me.txtFilter2)
        Me.SplitContainer10.Panel1.Controls.Add(Me.txtFilter1)
        '
        'SplitContainer10.Panel2
        '
        Me.SplitContainer10.Panel2.Controls.Add(Me.child3)
        Me.SplitContainer10.Panel2.Controls.Add(Me.child2)
        Me.SplitContainer10.Panel2.Controls.Add(Me.child1)
        Me.SplitContainer10.Panel2.Controls.Add(Me.grid)
        Me.SplitContainer10.Size = New System.Drawing.Size(870, 568)
        Me.SplitContainer10.SplitterDistance = 42
        Me.SplitContainer10.SplitterWidth = 3
        Me.SplitContainer10.TabIndex = 0
        Me.SplitContainer10.TabStop = False
        '
        'lblFilter4
        '
        Me.lblFilter4.Location = New System.Drawing.Point(491, 10)
        Me.lblFilter4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFilter4.Name = "lblFilter4"
        Me.lblFilter4.Size = New System.Drawing.Size(76, 18)
        Me.lblFilter4.TabIndex = 8
        Me.lblFilter4.Text = "Filter4:"
        Me.lblFilter4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFilter3
        '
        Me.lblFilter3.Location = New System.Drawing.Point(329, 10)
        Me.lblFilter3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFilter3.Name = "lblFilter3"
        Me.lblFilter3.Size = New System.Drawing.Size(76, 18)
        Me.lblFilter3.TabIndex = 7
        Me.lblFilter3.Text = "Filter3:"
        Me.lblFilter3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFilter2
        '
        Me.lblFilter2.Location = New System.Drawing.Point(167, 10)
        Me.lblFilter2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFilter2.Name = "lblFilter2"
        Me.lblFilter2.Size = New System.Drawing.Size(76, 18)
        Me.lblFilter2.TabIndex = 6
        Me.lblFilter2.Text = "Filter2:"
        Me.lblFilter2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFilter1
        '
        Me.lblFilter1.Location = New System.Drawing.Point(2, 10)
        Me.lblFilter1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFilter1.Name = "lblFilter1"
        Me.lblFilter1.Size = New System.Drawing.Size(79, 18)
        Me.lblFilter1.TabIndex = 5
        Me.lblFilter1.Text = "Filter1:"
        Me.lblFilter1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFilter4
        '
        Me.txtFilter4.Location = New System.Drawing.Point(567, 7)
        Me.txtFilter4.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFilter4.Name = "txtFilter4"
        Me.txtFilter4.Size = New System.Drawing.Size(82, 20)
        Me.txtFilter4.TabIndex = 4
        '
        'txtFilter3
        '
        Me.txtFilter3.Location = New System.Drawing.Point(405, 7)
        Me.txtFilter3.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFilter3.Name = "txtFilter3"
        Me.txtFilter3.Size = New System.Drawing.Size(82, 20)
        Me.txtFilter3.TabIndex = 3
        '
        'txtFilter2
        '
        Me.txtFilter2.Location = New System.Drawing.Point(243, 7)
        Me.txtFilter2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFilter2.Name = "txtFilter2"
        Me.txtFilter2.Size = New System.Drawing.Size(82, 20)
        Me.txtFilter2.TabIndex = 2
        '
        'txtFilter1
        '
        Me.txtFilter1.Location = New System.Drawing.Point(81, 7)
        Me.txtFilter1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFilter1.Name = "txtFilter1"
        Me.txtFilter1.Size = New System.Drawing.Size(82, 20)
        Me.txtFilter1.TabIndex = 0
        '
        'child3
        '
        Me.child3.GroupByCaption = "Drag a column header here to group by that column"
        Me.child3.Images.Add(CType(resources.GetObject("child3.Images"), System.Drawing.Image))
        Me.child3.Location = New System.Drawing.Point(56, 26)
        Me.child3.Margin = New System.Windows.Forms.Padding(2)
        Me.child3.Name = "child3"
        Me.child3.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.child3.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.child3.PreviewInfo.ZoomFactor = 75.0R
        Me.child3.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.CurrentPrinter
        Me.child3.PrintInfo.MeasurementPrinterName = Nothing
        Me.child3.PrintInfo.PageSettings = CType(resources.GetObject("child3.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.child3.Size = New System.Drawing.Size(379, 160)
        Me.child3.TabIndex = 11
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
        Me.child2.Location = New System.Drawing.Point(2, 110)
        Me.child2.Margin = New System.Windows.Forms.Padding(2)
        Me.child2.Name = "child2"
        Me.child2.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.child2.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.child2.PreviewInfo.ZoomFactor = 75.0R
        Me.child2.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.CurrentPrinter
        Me.child2.PrintInfo.MeasurementPrinterName = Nothing
        Me.child2.PrintInfo.PageSettings = CType(resources.GetObject("child2.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.child2.Size = New System.Drawing.Size(421, 212)
        Me.child2.TabIndex = 10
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
        Me.child1.Location = New System.Drawing.Point(19, 59)
        Me.child1.Margin = New System.Windows.Forms.Padding(2)
        Me.child1.Name = "child1"
        Me.child1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.child1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.child1.PreviewInfo.ZoomFactor = 75.0R
        Me.child1.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.CurrentPrinter
        Me.child1.PrintInfo.MeasurementPrinterName = Nothing
        Me.child1.PrintInfo.PageSettings = CType(resources.GetObject("child1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.child1.Size = New System.Drawing.Size(395, 177)
        Me.child1.TabIndex = 9
        Me.child1.TabStop = False
        Me.child1.Text = "C1TrueDBGrid1"
        Me.child1.UseCompatibleTextRendering = False
        Me.child1.PropBag = resources.GetString("child1.PropBag")
        '
        'grid
        '
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 0)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.CurrentPrinter
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(870, 523)
        Me.grid.TabIndex = 8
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
        Me.lblSPS.Location = New System.Drawing.Point(0, 622)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(1003, 23)
        Me.lblSPS.TabIndex = 45
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAccessData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1003, 710)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmAccessData"
        Me.Text = "StorageData"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer7.ResumeLayout(False)
        Me.SplitContainer8.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer8.ResumeLayout(False)
        Me.TabMain.ResumeLayout(False)
        Me.TabProd.ResumeLayout(False)
        Me.PanelGrid.ResumeLayout(False)
        Me.SplitContainer9.Panel1.ResumeLayout(False)
        Me.SplitContainer9.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer9.ResumeLayout(False)
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer10.Panel1.ResumeLayout(False)
        Me.SplitContainer10.Panel1.PerformLayout()
        Me.SplitContainer10.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer10.ResumeLayout(False)
        CType(Me.child3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.child2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.child1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuEnde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer8 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabMain As System.Windows.Forms.TabControl
    Friend WithEvents TabProd As System.Windows.Forms.TabPage
    Friend WithEvents PanelGrid As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer9 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridList As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents SplitContainer10 As System.Windows.Forms.SplitContainer
    Friend WithEvents child3 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents child2 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents child1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents txtFilter4 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter3 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFilter1 As System.Windows.Forms.TextBox
    Friend WithEvents lblFilter4 As System.Windows.Forms.Label
    Friend WithEvents lblFilter3 As System.Windows.Forms.Label
    Friend WithEvents lblFilter2 As System.Windows.Forms.Label
    Friend WithEvents lblFilter1 As System.Windows.Forms.Label
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
