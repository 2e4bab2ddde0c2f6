<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class clsShowPLCVars
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(clsShowPLCVars))
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.flex = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.mnuPopUpContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUp1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUp2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUp3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUp4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUp5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.flex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPopUpContext.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 1000
        '
        'flex
        '
        Me.flex.AllowFiltering = True
        Me.flex.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
        Me.flex.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.flex.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.BothUniform
        Me.flex.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
        Me.flex.AutoResize = True
        Me.flex.ColumnInfo = "0,0,0,0,0,126,Columns:"
        Me.flex.ContextMenuStrip = Me.mnuPopUpContext
        Me.flex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flex.Location = New System.Drawing.Point(0, 0)
        Me.flex.Name = "flex"
        Me.flex.Rows.Count = 0
        Me.flex.Rows.DefaultSize = 19
        Me.flex.Rows.Fixed = 0
        Me.flex.Size = New System.Drawing.Size(932, 599)
        Me.flex.StyleInfo = resources.GetString("flex.StyleInfo")
        Me.flex.TabIndex = 44
        '
        'mnuPopUpContext
        '
        Me.mnuPopUpContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUp1, Me.mnuPopUp2, Me.mnuPopUp3, Me.mnuPopUp4, Me.mnuPopUp5})
        Me.mnuPopUpContext.Name = "mnuPopUpContext"
        Me.mnuPopUpContext.Size = New System.Drawing.Size(70, 114)
        '
        'mnuPopUp1
        '
        Me.mnuPopUp1.Name = "mnuPopUp1"
        Me.mnuPopUp1.Size = New System.Drawing.Size(69, 22)
        '
        'mnuPopUp2
        '
        Me.mnuPopUp2.Name = "mnuPopUp2"
        Me.mnuPopUp2.Size = New System.Drawing.Size(69, 22)
        '
        'mnuPopUp3
        '
        Me.mnuPopUp3.Name = "mnuPopUp3"
        Me.mnuPopUp3.Size = New System.Drawing.Size(69, 22)
        '
        'mnuPopUp4
        '
        Me.mnuPopUp4.Name = "mnuPopUp4"
        Me.mnuPopUp4.Size = New System.Drawing.Size(69, 22)
        '
        'mnuPopUp5
        '
        Me.mnuPopUp5.Name = "mnuPopUp5"
        Me.mnuPopUp5.Size = New System.Drawing.Size(69, 22)
        '
        'grid
        '
        Me.grid.ContextMenuStrip = Me.mnuPopUpContext
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(168, 145)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(379, 286)
        Me.grid.TabIndex = 45
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "GRID")
        Me.ImageList1.Images.SetKeyName(1, "EMPTY")
        '
        'clsShowPLCVars
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.flex)
        Me.Name = "clsShowPLCVars"
        Me.Size = New System.Drawing.Size(932, 599)
        CType(Me.flex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPopUpContext.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents flex As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuPopUpContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUp1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUp2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUp3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUp4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUp5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

End Class
