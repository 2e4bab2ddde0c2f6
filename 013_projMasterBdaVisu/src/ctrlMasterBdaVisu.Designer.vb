<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlMasterBdaVisu
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim ChartArea7 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend7 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint7 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 0.0R)
        Dim DataPoint8 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 0.0R)
        Dim DataPoint9 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 0.0R)
        Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim ChartArea8 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim ChartArea9 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend8 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Legend9 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series8 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title4 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title5 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title6 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim ChartArea12 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim ChartArea13 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend12 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Legend13 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series10 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint10 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, "0,0")
        Dim Series11 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint11 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 0.0R)
        Dim Series12 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataPoint12 As System.Windows.Forms.DataVisualization.Charting.DataPoint = New System.Windows.Forms.DataVisualization.Charting.DataPoint(0.0R, 0.0R)
        Dim Title7 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title8 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title9 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlMasterBdaVisu))
        Me.pnlBdaVisu = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chartAutomatik = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chartBarInfo = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.chartTimings = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnCallBdaTables = New System.Windows.Forms.Button()
        Me.btnCallMaintenanceTable = New System.Windows.Forms.Button()
        Me.tblLayoutAddButtoms = New System.Windows.Forms.TableLayoutPanel()
        Me.btnPauseStart = New System.Windows.Forms.Button()
        Me.btnPauseStop = New System.Windows.Forms.Button()
        Me.btnReason = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Splitter50 = New System.Windows.Forms.Splitter()
        Me.Splitter51 = New System.Windows.Forms.Splitter()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.taskbarBda_Refresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.taskBarBda_Signalinfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.taskBarBda_Userinfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblBdaHint = New System.Windows.Forms.Label()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.lvTiming = New projMasterBdaVisu.MyListView()
        Me.ColumnHeader1 = (CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader))
        Me.ColumnHeader2 = (CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader))
        Me.ColumnHeader3 = (CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader))
        Me.lvUserData = New projMasterBdaVisu.MyListView()
        Me.ColumnHeader4 = (CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader))
        Me.ColumnHeader5 = (CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader))
        Me.ColumnHeader6 = (CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader))
        Me.pnlBdaVisu.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.chartAutomatik, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.chartBarInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.chartTimings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.tblLayoutAddButtoms.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBdaVisu
        '
        Me.pnlBdaVisu.BackColor = System.Drawing.Color.Transparent
        Me.pnlBdaVisu.Controls.Add(Me.Panel1)
        Me.pnlBdaVisu.Controls.Add(Me.Panel2)
        Me.pnlBdaVisu.Controls.Add(Me.Panel3)
        Me.pnlBdaVisu.Controls.Add(Me.Panel4)
        Me.pnlBdaVisu.Controls.Add(Me.Panel5)
        Me.pnlBdaVisu.Controls.Add(Me.ToolStrip1)
        Me.pnlBdaVisu.Controls.Add(Me.lblBdaHint)
        Me.pnlBdaVisu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBdaVisu.Location = New System.Drawing.Point(0, 0)
        Me.pnlBdaVisu.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlBdaVisu.Name = "pnlBdaVisu"
        Me.pnlBdaVisu.Size = New System.Drawing.Size(793, 519)
        Me.pnlBdaVisu.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chartAutomatik)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Location = New System.Drawing.Point(12, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(151, 246)
        Me.Panel1.TabIndex = 6
        '
        'chartAutomatik
        '
        Me.chartAutomatik.BackColor = System.Drawing.Color.Transparent
        Me.chartAutomatik.BorderSkin.PageColor = System.Drawing.Color.Transparent
        ChartArea7.Area3DStyle.Enable3D = True
        ChartArea7.Area3DStyle.LightStyle = System.Windows.Forms.DataVisualization.Charting.LightStyle.Realistic
        ChartArea7.Area3DStyle.Rotation = 180
        ChartArea7.BackColor = System.Drawing.Color.Transparent
        ChartArea7.BorderColor = System.Drawing.Color.Empty
        ChartArea7.Name = "Area1"
        Me.chartAutomatik.ChartAreas.Add(ChartArea7)
        Me.chartAutomatik.Dock = System.Windows.Forms.DockStyle.Fill
        Legend7.BackColor = System.Drawing.Color.Transparent
        Legend7.DockedToChartArea = "Area1"
        Legend7.IsDockedInsideChartArea = False
        Legend7.Name = "Legend1"
        Me.chartAutomatik.Legends.Add(Legend7)
        Me.chartAutomatik.Location = New System.Drawing.Point(0, 0)
        Me.chartAutomatik.Name = "chartAutomatik"
        Series7.ChartArea = "Area1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Pie
        Series7.Legend = "Legend1"
        Series7.Name = "ProdTime"
        DataPoint7.BorderColor = System.Drawing.Color.Empty
        DataPoint7.Color = System.Drawing.Color.Lime
        DataPoint7.LegendText = "Automatikzeit"
        DataPoint8.BorderColor = System.Drawing.Color.Empty
        DataPoint8.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        DataPoint8.LegendText = "Fehlzeit"
        DataPoint9.BorderColor = System.Drawing.Color.Empty
        DataPoint9.Color = System.Drawing.Color.Red
        DataPoint9.LegendText = "Stoppzeit"
        Series7.Points.Add(DataPoint7)
        Series7.Points.Add(DataPoint8)
        Series7.Points.Add(DataPoint9)
        Me.chartAutomatik.Series.Add(Series7)
        Me.chartAutomatik.Size = New System.Drawing.Size(149, 246)
        Me.chartAutomatik.TabIndex = 0
        Me.chartAutomatik.Text = "Automatikzeit"
        Title1.Alignment = System.Drawing.ContentAlignment.TopLeft
        Title1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Title1.Name = "Title0"
        Title1.Text = "Automatik"
        Me.chartAutomatik.Titles.Add(Title1)
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(149, 0)
        Me.Splitter1.Margin = New System.Windows.Forms.Padding(2, 40, 2, 40)
        Me.Splitter1.MinSize = 2
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(2, 246)
        Me.Splitter1.TabIndex = 10
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chartBarInfo)
        Me.Panel2.Controls.Add(Me.Splitter2)
        Me.Panel2.Location = New System.Drawing.Point(236, 30)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(151, 486)
        Me.Panel2.TabIndex = 7
        '
        'chartBarInfo
        '
        Me.chartBarInfo.BackColor = System.Drawing.Color.Transparent
        Me.chartBarInfo.BorderSkin.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.DashDotDot
        Me.chartBarInfo.BorderSkin.PageColor = System.Drawing.Color.Transparent
        ChartArea8.AlignmentOrientation = CType((System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Vertical Or System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Horizontal), System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations)
        ChartArea8.Area3DStyle.Enable3D = True
        ChartArea8.Area3DStyle.Rotation = 180
        ChartArea8.BackColor = System.Drawing.Color.Transparent
        ChartArea8.Name = "Area1"
        ChartArea9.Area3DStyle.Enable3D = True
        ChartArea9.Area3DStyle.Rotation = 180
        ChartArea9.BackColor = System.Drawing.Color.Transparent
        ChartArea9.Name = "Area2"
        Me.chartBarInfo.ChartAreas.Add(ChartArea8)
        Me.chartBarInfo.ChartAreas.Add(ChartArea9)
        Me.chartBarInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Legend8.BackColor = System.Drawing.Color.Transparent
        Legend8.DockedToChartArea = "Area1"
        Legend8.IsDockedInsideChartArea = False
        Legend8.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Column
        Legend8.Name = "Legend1"
        Legend9.BackColor = System.Drawing.Color.Transparent
        Legend9.DockedToChartArea = "Area2"
        Legend9.IsDockedInsideChartArea = False
        Legend9.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Column
        Legend9.Name = "Legend2"
        Me.chartBarInfo.Legends.Add(Legend8)
        Me.chartBarInfo.Legends.Add(Legend9)
        Me.chartBarInfo.Location = New System.Drawing.Point(0, 0)
        Me.chartBarInfo.Name = "chartBarInfo"
        Series8.ChartArea = "Area1"
        Series8.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Pie
        Series8.Legend = "Legend1"
        Series8.Name = "BarInfo"
        Series9.ChartArea = "Area2"
        Series9.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Pie
        Series9.Legend = "Legend2"
        Series9.Name = "JobInfo"
        Me.chartBarInfo.Series.Add(Series8)
        Me.chartBarInfo.Series.Add(Series9)
        Me.chartBarInfo.Size = New System.Drawing.Size(149, 486)
        Me.chartBarInfo.TabIndex = 1
        Me.chartBarInfo.Text = "Produktionszeit"
        Title4.Alignment = System.Drawing.ContentAlignment.TopLeft
        Title4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Title4.Name = "Title0"
        Title4.Text = "Produktionsinformation"
        Title5.Alignment = System.Drawing.ContentAlignment.TopLeft
        Title5.DockedToChartArea = "Area1"
        Title5.Name = "Title1"
        Title5.Text = "Profilaufteilung"
        Title6.Alignment = System.Drawing.ContentAlignment.TopLeft
        Title6.DockedToChartArea = "Area2"
        Title6.Name = "Title2"
        Title6.Text = "Auftragsaufteilung"
        Me.chartBarInfo.Titles.Add(Title4)
        Me.chartBarInfo.Titles.Add(Title5)
        Me.chartBarInfo.Titles.Add(Title6)
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Splitter2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter2.Location = New System.Drawing.Point(149, 0)
        Me.Splitter2.Margin = New System.Windows.Forms.Padding(2, 40, 2, 40)
        Me.Splitter2.MinSize = 2
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(2, 486)
        Me.Splitter2.TabIndex = 9
        Me.Splitter2.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chartTimings)
        Me.Panel3.Controls.Add(Me.Splitter3)
        Me.Panel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel3.Location = New System.Drawing.Point(445, 30)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(151, 489)
        Me.Panel3.TabIndex = 8
        '
        'chartTimings
        '
        Me.chartTimings.BackColor = System.Drawing.Color.Transparent
        ChartArea12.AxisX.LabelStyle.ForeColor = System.Drawing.Color.Transparent
        ChartArea12.AxisY.MajorGrid.LineColor = System.Drawing.Color.DarkGray
        ChartArea12.AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea12.AxisY.MajorTickMark.Enabled = False
        ChartArea12.AxisY.Maximum = 50.0R
        ChartArea12.Name = "Area1"
        ChartArea13.AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea13.Name = "Area2"
        Me.chartTimings.ChartAreas.Add(ChartArea12)
        Me.chartTimings.ChartAreas.Add(ChartArea13)
        Me.chartTimings.Dock = System.Windows.Forms.DockStyle.Fill
        Legend12.BackColor = System.Drawing.Color.Transparent
        Legend12.DockedToChartArea = "Area1"
        Legend12.IsDockedInsideChartArea = False
        Legend12.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Column
        Legend12.Name = "Legend1"
        Legend13.BackColor = System.Drawing.Color.Transparent
        Legend13.DockedToChartArea = "Area2"
        Legend13.IsDockedInsideChartArea = False
        Legend13.Name = "Legend2"
        Me.chartTimings.Legends.Add(Legend12)
        Me.chartTimings.Legends.Add(Legend13)
        Me.chartTimings.Location = New System.Drawing.Point(0, 0)
        Me.chartTimings.Name = "chartTimings"
        Me.chartTimings.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Series10.BorderColor = System.Drawing.Color.Silver
        Series10.ChartArea = "Area1"
        Series10.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.StackedBar
        Series10.Legend = "Legend1"
        Series10.Name = "Series1"
        DataPoint10.Color = System.Drawing.Color.Lime
        Series10.Points.Add(DataPoint10)
        Series10.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.UInt32
        Series10.YValuesPerPoint = 2
        Series11.ChartArea = "Area1"
        Series11.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bar
        Series11.Legend = "Legend1"
        Series11.Name = "Series11"
        DataPoint11.Color = System.Drawing.SystemColors.ScrollBar
        Series11.Points.Add(DataPoint11)
        Series11.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.UInt32
        Series12.ChartArea = "Area1"
        Series12.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bar
        Series12.Legend = "Legend1"
        Series12.Name = "Series12"
        Series12.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.UInt32
        Series13.ChartArea = "Area2"
        Series13.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Bar
        Series13.Legend = "Legend2"
        Series13.Name = "Series2"
        Series13.Points.Add(DataPoint12)
        Series13.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.UInt32
        Me.chartTimings.Series.Add(Series10)
        Me.chartTimings.Series.Add(Series11)
        Me.chartTimings.Series.Add(Series12)
        Me.chartTimings.Series.Add(Series13)
        Me.chartTimings.Size = New System.Drawing.Size(149, 489)
        Me.chartTimings.TabIndex = 0
        Me.chartTimings.Text = "Zyluszeiten"
        Title7.Alignment = System.Drawing.ContentAlignment.TopLeft
        Title7.DockedToChartArea = "Area1"
        Title7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Title7.IsDockedInsideChartArea = False
        Title7.Name = "Title0"
        Title7.Text = "Zykluszeiten"
        Title8.Alignment = System.Drawing.ContentAlignment.TopLeft
        Title8.DockedToChartArea = "Area1"
        Title8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Title8.IsDockedInsideChartArea = False
        Title8.Name = "Title1"
        Title8.Text = "Maschinentakt "
        Title9.Alignment = System.Drawing.ContentAlignment.TopLeft
        Title9.DockedToChartArea = "Area2"
        Title9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Title9.IsDockedInsideChartArea = False
        Title9.Name = "Title2"
        Title9.Text = "Titel3"
        Me.chartTimings.Titles.Add(Title7)
        Me.chartTimings.Titles.Add(Title8)
        Me.chartTimings.Titles.Add(Title9)
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Splitter3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter3.Location = New System.Drawing.Point(149, 0)
        Me.Splitter3.Margin = New System.Windows.Forms.Padding(2, 40, 2, 40)
        Me.Splitter3.MinSize = 2
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(2, 489)
        Me.Splitter3.TabIndex = 10
        Me.Splitter3.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lvTiming)
        Me.Panel4.Controls.Add(Me.btnCallBdaTables)
        Me.Panel4.Controls.Add(Me.btnCallMaintenanceTable)
        Me.Panel4.Controls.Add(Me.tblLayoutAddButtoms)
        Me.Panel4.Location = New System.Drawing.Point(620, 30)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(151, 486)
        Me.Panel4.TabIndex = 13
        '
        'btnCallBdaTables
        '
        Me.btnCallBdaTables.AutoSize = True
        Me.btnCallBdaTables.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCallBdaTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCallBdaTables.Location = New System.Drawing.Point(0, 366)
        Me.btnCallBdaTables.Name = "btnCallBdaTables"
        Me.btnCallBdaTables.Size = New System.Drawing.Size(151, 40)
        Me.btnCallBdaTables.TabIndex = 0
        Me.btnCallBdaTables.Text = "Anzeige BDA-Tabellen"
        Me.btnCallBdaTables.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCallBdaTables.UseVisualStyleBackColor = True
        '
        'btnCallMaintenanceTable
        '
        Me.btnCallMaintenanceTable.AutoSize = True
        Me.btnCallMaintenanceTable.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCallMaintenanceTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCallMaintenanceTable.Location = New System.Drawing.Point(0, 406)
        Me.btnCallMaintenanceTable.Name = "btnCallMaintenanceTable"
        Me.btnCallMaintenanceTable.Size = New System.Drawing.Size(151, 40)
        Me.btnCallMaintenanceTable.TabIndex = 2
        Me.btnCallMaintenanceTable.Text = "Visualisierung Wartungen"
        Me.btnCallMaintenanceTable.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCallMaintenanceTable.UseVisualStyleBackColor = True
        '
        'tblLayoutAddButtoms
        '
        Me.tblLayoutAddButtoms.ColumnCount = 3
        Me.tblLayoutAddButtoms.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tblLayoutAddButtoms.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tblLayoutAddButtoms.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tblLayoutAddButtoms.Controls.Add(Me.btnPauseStart, 0, 0)
        Me.tblLayoutAddButtoms.Controls.Add(Me.btnPauseStop, 1, 0)
        Me.tblLayoutAddButtoms.Controls.Add(Me.btnReason, 2, 0)
        Me.tblLayoutAddButtoms.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tblLayoutAddButtoms.Location = New System.Drawing.Point(0, 446)
        Me.tblLayoutAddButtoms.Name = "tblLayoutAddButtoms"
        Me.tblLayoutAddButtoms.RowCount = 1
        Me.tblLayoutAddButtoms.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLayoutAddButtoms.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tblLayoutAddButtoms.Size = New System.Drawing.Size(151, 40)
        Me.tblLayoutAddButtoms.TabIndex = 3
        '
        'btnPauseStart
        '
        Me.btnPauseStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPauseStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPauseStart.Location = New System.Drawing.Point(0, 0)
        Me.btnPauseStart.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPauseStart.MaximumSize = New System.Drawing.Size(0, 60)
        Me.btnPauseStart.Name = "btnPauseStart"
        Me.btnPauseStart.Size = New System.Drawing.Size(50, 40)
        Me.btnPauseStart.TabIndex = 0
        Me.btnPauseStart.Text = "Pause Start"
        Me.btnPauseStart.UseVisualStyleBackColor = True
        '
        'btnPauseStop
        '
        Me.btnPauseStop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPauseStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPauseStop.Location = New System.Drawing.Point(50, 0)
        Me.btnPauseStop.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPauseStop.MaximumSize = New System.Drawing.Size(0, 60)
        Me.btnPauseStop.Name = "btnPauseStop"
        Me.btnPauseStop.Size = New System.Drawing.Size(50, 40)
        Me.btnPauseStop.TabIndex = 1
        Me.btnPauseStop.Text = "Pause Stop"
        Me.btnPauseStop.UseVisualStyleBackColor = True
        '
        'btnReason
        '
        Me.btnReason.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnReason.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReason.Location = New System.Drawing.Point(100, 0)
        Me.btnReason.Margin = New System.Windows.Forms.Padding(0)
        Me.btnReason.MaximumSize = New System.Drawing.Size(0, 60)
        Me.btnReason.Name = "btnReason"
        Me.btnReason.Size = New System.Drawing.Size(51, 40)
        Me.btnReason.TabIndex = 2
        Me.btnReason.Text = "Begründung"
        Me.btnReason.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lvUserData)
        Me.Panel5.Controls.Add(Me.Splitter50)
        Me.Panel5.Controls.Add(Me.Splitter51)
        Me.Panel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel5.Location = New System.Drawing.Point(12, 304)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(139, 193)
        Me.Panel5.TabIndex = 9
        '
        'Splitter50
        '
        Me.Splitter50.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Splitter50.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter50.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter50.Enabled = False
        Me.Splitter50.Location = New System.Drawing.Point(137, 2)
        Me.Splitter50.Margin = New System.Windows.Forms.Padding(2, 40, 2, 40)
        Me.Splitter50.MinSize = 2
        Me.Splitter50.Name = "Splitter50"
        Me.Splitter50.Size = New System.Drawing.Size(2, 191)
        Me.Splitter50.TabIndex = 11
        Me.Splitter50.TabStop = False
        '
        'Splitter51
        '
        Me.Splitter51.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Splitter51.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter51.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter51.Location = New System.Drawing.Point(0, 0)
        Me.Splitter51.Margin = New System.Windows.Forms.Padding(40, 2, 40, 2)
        Me.Splitter51.MinSize = 2
        Me.Splitter51.Name = "Splitter51"
        Me.Splitter51.Size = New System.Drawing.Size(139, 2)
        Me.Splitter51.TabIndex = 12
        Me.Splitter51.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.taskbarBda_Refresh, Me.ToolStripSeparator4, Me.taskBarBda_Signalinfo, Me.ToolStripSeparator2, Me.taskBarBda_Userinfo, Me.ToolStripSeparator3})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Margin = New System.Windows.Forms.Padding(10)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(793, 28)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'taskbarBda_Refresh
        '
        Me.taskbarBda_Refresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.taskbarBda_Refresh.Image = CType(resources.GetObject("taskbarBda_Refresh.Image"), System.Drawing.Image)
        Me.taskbarBda_Refresh.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.taskbarBda_Refresh.Name = "taskbarBda_Refresh"
        Me.taskbarBda_Refresh.Size = New System.Drawing.Size(24, 25)
        Me.taskbarBda_Refresh.Text = "Refresh"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 28)
        '
        'taskBarBda_Signalinfo
        '
        Me.taskBarBda_Signalinfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.taskBarBda_Signalinfo.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.taskBarBda_Signalinfo.ForeColor = System.Drawing.Color.White
        Me.taskBarBda_Signalinfo.Image = CType(resources.GetObject("taskBarBda_Signalinfo.Image"), System.Drawing.Image)
        Me.taskBarBda_Signalinfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.taskBarBda_Signalinfo.Name = "taskBarBda_Signalinfo"
        Me.taskBarBda_Signalinfo.Size = New System.Drawing.Size(57, 25)
        Me.taskBarBda_Signalinfo.Text = "Signal"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 28)
        '
        'taskBarBda_Userinfo
        '
        Me.taskBarBda_Userinfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.taskBarBda_Userinfo.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.taskBarBda_Userinfo.Image = CType(resources.GetObject("taskBarBda_Userinfo.Image"), System.Drawing.Image)
        Me.taskBarBda_Userinfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.taskBarBda_Userinfo.Name = "taskBarBda_Userinfo"
        Me.taskBarBda_Userinfo.Size = New System.Drawing.Size(46, 25)
        Me.taskBarBda_Userinfo.Text = "User"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 28)
        '
        'lblBdaHint
        '
        Me.lblBdaHint.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBdaHint.AutoSize = True
        Me.lblBdaHint.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBdaHint.Location = New System.Drawing.Point(183, 257)
        Me.lblBdaHint.Name = "lblBdaHint"
        Me.lblBdaHint.Size = New System.Drawing.Size(106, 18)
        Me.lblBdaHint.TabIndex = 11
        Me.lblBdaHint.Text = "BDA-Hinweis"
        Me.lblBdaHint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 2000
        '
        'lvTiming
        '
        Me.lvTiming.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvTiming.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvTiming.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvTiming.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvTiming.Location = New System.Drawing.Point(0, 0)
        Me.lvTiming.MultiSelect = False
        Me.lvTiming.Name = "lvTiming"
        Me.lvTiming.Size = New System.Drawing.Size(151, 366)
        Me.lvTiming.TabIndex = 4
        Me.lvTiming.UseCompatibleStateImageBehavior = False
        Me.lvTiming.View = System.Windows.Forms.View.Details
        '
        'lvUserData
        '
        Me.lvUserData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvUserData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvUserData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvUserData.FullRowSelect = True
        Me.lvUserData.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvUserData.Location = New System.Drawing.Point(0, 2)
        Me.lvUserData.MultiSelect = False
        Me.lvUserData.Name = "lvUserData"
        Me.lvUserData.Size = New System.Drawing.Size(137, 191)
        Me.lvUserData.TabIndex = 14
        Me.lvUserData.UseCompatibleStateImageBehavior = False
        Me.lvUserData.View = System.Windows.Forms.View.Details
        '
        'ctrlMasterBdaVisu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.pnlBdaVisu)
        Me.Name = "ctrlMasterBdaVisu"
        Me.Size = New System.Drawing.Size(793, 519)
        Me.pnlBdaVisu.ResumeLayout(False)
        Me.pnlBdaVisu.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.chartAutomatik, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.chartBarInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.chartTimings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.tblLayoutAddButtoms.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBdaVisu As System.Windows.Forms.Panel
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents taskBarBda_Signalinfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents taskBarBda_Userinfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chartAutomatik As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents chartBarInfo As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Splitter50 As System.Windows.Forms.Splitter
    Friend WithEvents btnCallBdaTables As System.Windows.Forms.Button
    Friend WithEvents Splitter51 As System.Windows.Forms.Splitter
    Friend WithEvents taskbarBda_Refresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblBdaHint As System.Windows.Forms.Label
    Protected WithEvents chartTimings As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents tblLayoutAddButtoms As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnPauseStart As System.Windows.Forms.Button
    Friend WithEvents btnPauseStop As System.Windows.Forms.Button
    Friend WithEvents btnReason As System.Windows.Forms.Button
    Friend WithEvents btnCallMaintenanceTable As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lvUserData As projMasterBdaVisu.MyListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvTiming As projMasterBdaVisu.MyListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader

End Class
