<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditProd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditProd))
        Dim Style1 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style2 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style9 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style10 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style11 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style12 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style13 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style3 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style4 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Dim Style5 As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridList = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridDropDown = New C1.Win.C1TrueDBGrid.C1TrueDBDropdown()
        Me.gridEdit = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDropDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 341)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(716, 65)
        Me.Panel1.TabIndex = 31
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(716, 24)
        Me.MenuStrip.TabIndex = 32
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridDropDown)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridEdit)
        Me.SplitContainer1.Size = New System.Drawing.Size(716, 294)
        Me.SplitContainer1.SplitterDistance = 189
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 34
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
        Me.gridList.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Display
        Me.gridList.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridList.PrintInfo.PageSettings = CType(resources.GetObject("gridList.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridList.Size = New System.Drawing.Size(716, 189)
        Me.gridList.TabIndex = 10
        Me.gridList.Text = "C1TrueDBGrid1"
        Me.gridList.UseCompatibleTextRendering = False
        Me.gridList.PropBag = resources.GetString("gridList.PropBag")
        '
        'gridDropDown
        '
        Me.gridDropDown.AllowColMove = True
        Me.gridDropDown.AllowColSelect = True
        Me.gridDropDown.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.IndividualRows
        Me.gridDropDown.AlternatingRows = False
        Me.gridDropDown.CaptionStyle = Style1
        Me.gridDropDown.ColumnCaptionHeight = 19
        Me.gridDropDown.ColumnFooterHeight = 19
        Me.gridDropDown.ColumnSelectorStyle = Style2
        Me.gridDropDown.EvenRowStyle = Style9
        Me.gridDropDown.FetchRowStyles = False
        Me.gridDropDown.FooterStyle = Style10
        Me.gridDropDown.HeadingStyle = Style11
        Me.gridDropDown.HighLightRowStyle = Style12
        Me.gridDropDown.Images.Add(CType(resources.GetObject("gridDropDown.Images"), System.Drawing.Image))
        Me.gridDropDown.Location = New System.Drawing.Point(166, 11)
        Me.gridDropDown.Margin = New System.Windows.Forms.Padding(2)
        Me.gridDropDown.Name = "gridDropDown"
        Me.gridDropDown.OddRowStyle = Style13
        Me.gridDropDown.RecordSelectorStyle = Style3
        Me.gridDropDown.RowDivider.Color = System.Drawing.Color.DarkGray
        Me.gridDropDown.RowDivider.Style = C1.Win.C1TrueDBGrid.LineStyleEnum.Single
        Me.gridDropDown.RowSelectorStyle = Style4
        Me.gridDropDown.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.gridDropDown.ScrollTips = False
        Me.gridDropDown.Size = New System.Drawing.Size(224, 122)
        Me.gridDropDown.Style = Style5
        Me.gridDropDown.TabIndex = 12
        Me.gridDropDown.Text = "C1TrueDBDropdown1"
        Me.gridDropDown.UseCompatibleTextRendering = False
        Me.gridDropDown.Visible = False
        Me.gridDropDown.PropBag = resources.GetString("gridDropDown.PropBag")
        '
        'gridEdit
        '
        Me.gridEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridEdit.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridEdit.Images.Add(CType(resources.GetObject("gridEdit.Images"), System.Drawing.Image))
        Me.gridEdit.Location = New System.Drawing.Point(0, 0)
        Me.gridEdit.Margin = New System.Windows.Forms.Padding(2)
        Me.gridEdit.Name = "gridEdit"
        Me.gridEdit.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridEdit.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridEdit.PreviewInfo.ZoomFactor = 75.0R
        Me.gridEdit.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Display
        Me.gridEdit.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridEdit.PrintInfo.PageSettings = CType(resources.GetObject("gridEdit.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridEdit.Size = New System.Drawing.Size(716, 102)
        Me.gridEdit.TabIndex = 11
        Me.gridEdit.Text = "C1TrueDBGrid1"
        Me.gridEdit.UseCompatibleTextRendering = False
        Me.gridEdit.PropBag = resources.GetString("gridEdit.PropBag")
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 318)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(716, 23)
        Me.lblSPS.TabIndex = 35
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'frmEditProd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(716, 406)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmEditProd"
        Me.Text = "Produktions Editor"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDropDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gridList As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridEdit As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridDropDown As C1.Win.C1TrueDBGrid.C1TrueDBDropdown
    Private WithEvents lblSPS As System.Windows.Forms.Label

End Class
