<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReorderJob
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReorderJob))
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuDeleteFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDelAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenJob = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpAddSelectedRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuWahl = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gridWahl = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuWahl.SuspendLayout()
        CType(Me.gridWahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 558)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(848, 23)
        Me.lblSPS.TabIndex = 50
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteFilter, Me.mnuDelAll, Me.mnuAddSelect, Me.mnuGenJob, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(848, 24)
        Me.MenuStrip1.TabIndex = 49
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuDeleteFilter
        '
        Me.mnuDeleteFilter.AccessibleName = "LoescheFilter"
        Me.mnuDeleteFilter.Name = "mnuDeleteFilter"
        Me.mnuDeleteFilter.Size = New System.Drawing.Size(81, 20)
        Me.mnuDeleteFilter.Text = "Delete Filter"
        '
        'mnuDelAll
        '
        Me.mnuDelAll.AccessibleName = "JobsDelete"
        Me.mnuDelAll.Name = "mnuDelAll"
        Me.mnuDelAll.Size = New System.Drawing.Size(67, 20)
        Me.mnuDelAll.Text = "Delete all"
        '
        'mnuAddSelect
        '
        Me.mnuAddSelect.AccessibleName = "AddSelection"
        Me.mnuAddSelect.Name = "mnuAddSelect"
        Me.mnuAddSelect.Size = New System.Drawing.Size(92, 20)
        Me.mnuAddSelect.Text = "Add Selection"
        '
        'mnuGenJob
        '
        Me.mnuGenJob.AccessibleName = "GenerateJob"
        Me.mnuGenJob.Name = "mnuGenJob"
        Me.mnuGenJob.Size = New System.Drawing.Size(87, 20)
        Me.mnuGenJob.Text = "Generate Job"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'mnuPopUpDelFilter
        '
        Me.mnuPopUpDelFilter.AccessibleName = "LoescheFilter"
        Me.mnuPopUpDelFilter.Image = My.Resources.Resources.mnuDeleteFilter
        Me.mnuPopUpDelFilter.Name = "mnuPopUpDelFilter"
        Me.mnuPopUpDelFilter.Size = New System.Drawing.Size(151, 26)
        Me.mnuPopUpDelFilter.Text = "Delete Filter"
        '
        'mnuPopUpAddSelectedRow
        '
        Me.mnuPopUpAddSelectedRow.AccessibleName = "AddSelection"
        Me.mnuPopUpAddSelectedRow.Image = My.Resources.Resources.AddSelection
        Me.mnuPopUpAddSelectedRow.Name = "mnuPopUpAddSelectedRow"
        Me.mnuPopUpAddSelectedRow.Size = New System.Drawing.Size(151, 26)
        Me.mnuPopUpAddSelectedRow.Text = "Add Selection"
        '
        'ContextMenuWahl
        '
        Me.ContextMenuWahl.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuWahl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpAddSelectedRow, Me.mnuPopUpDelFilter})
        Me.ContextMenuWahl.Name = "ContextMenuWahl"
        Me.ContextMenuWahl.Size = New System.Drawing.Size(152, 56)
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 581)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(848, 65)
        Me.Panel1.TabIndex = 47
        '
        'gridWahl
        '
        Me.gridWahl.ContextMenuStrip = Me.ContextMenuWahl
        Me.gridWahl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridWahl.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridWahl.Images.Add(CType(resources.GetObject("gridWahl.Images"), System.Drawing.Image))
        Me.gridWahl.Location = New System.Drawing.Point(0, 24)
        Me.gridWahl.Margin = New System.Windows.Forms.Padding(2)
        Me.gridWahl.Name = "gridWahl"
        Me.gridWahl.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridWahl.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridWahl.PreviewInfo.ZoomFactor = 75.0R
        Me.gridWahl.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridWahl.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridWahl.PrintInfo.PageSettings = CType(resources.GetObject("gridWahl.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridWahl.Size = New System.Drawing.Size(848, 534)
        Me.gridWahl.TabIndex = 51
        Me.gridWahl.Text = "C1TrueDBGrid1"
        Me.gridWahl.UseCompatibleTextRendering = False
        Me.gridWahl.PropBag = resources.GetString("gridWahl.PropBag")
        '
        'frmReorderJob
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(848, 646)
        Me.Controls.Add(Me.gridWahl)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmReorderJob"
        Me.Text = "Zusammenfassung nicht freigegebener Daten zu neuen Losen"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuWahl.ResumeLayout(False)
        CType(Me.gridWahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuPopUpDelFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpAddSelectedRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuWahl As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents gridWahl As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
