<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerfolgung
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVerfolgung))
        Me.mnuPopUpVerf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuInitPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsTeil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpFrei1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpFrei2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpFrei3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpFrei4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpFrei5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.mnuPopUpVerf.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuPopUpVerf
        '
        Me.mnuPopUpVerf.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuPopUpVerf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInitPos, Me.mnuInsTeil, Me.mnuPopUpFrei1, Me.mnuPopUpFrei2, Me.mnuPopUpFrei3, Me.mnuPopUpFrei4, Me.mnuPopUpFrei5})
        Me.mnuPopUpVerf.Name = "mnuPopUpVerf"
        Me.mnuPopUpVerf.Size = New System.Drawing.Size(158, 158)
        '
        'mnuInitPos
        '
        Me.mnuInitPos.Name = "mnuInitPos"
        Me.mnuInitPos.Size = New System.Drawing.Size(157, 22)
        Me.mnuInitPos.Text = "Lösche Position"
        '
        'mnuInsTeil
        '
        Me.mnuInsTeil.Name = "mnuInsTeil"
        Me.mnuInsTeil.Size = New System.Drawing.Size(157, 22)
        Me.mnuInsTeil.Text = "Teil einfügen"
        '
        'mnuPopUpFrei1
        '
        Me.mnuPopUpFrei1.Name = "mnuPopUpFrei1"
        Me.mnuPopUpFrei1.Size = New System.Drawing.Size(157, 22)
        Me.mnuPopUpFrei1.Visible = False
        '
        'mnuPopUpFrei2
        '
        Me.mnuPopUpFrei2.Name = "mnuPopUpFrei2"
        Me.mnuPopUpFrei2.Size = New System.Drawing.Size(157, 22)
        Me.mnuPopUpFrei2.Visible = False
        '
        'mnuPopUpFrei3
        '
        Me.mnuPopUpFrei3.Name = "mnuPopUpFrei3"
        Me.mnuPopUpFrei3.Size = New System.Drawing.Size(157, 22)
        Me.mnuPopUpFrei3.Visible = False
        '
        'mnuPopUpFrei4
        '
        Me.mnuPopUpFrei4.Name = "mnuPopUpFrei4"
        Me.mnuPopUpFrei4.Size = New System.Drawing.Size(157, 22)
        Me.mnuPopUpFrei4.Visible = False
        '
        'mnuPopUpFrei5
        '
        Me.mnuPopUpFrei5.Name = "mnuPopUpFrei5"
        Me.mnuPopUpFrei5.Size = New System.Drawing.Size(157, 22)
        Me.mnuPopUpFrei5.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 438)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(610, 65)
        Me.Panel1.TabIndex = 17
        '
        'grid
        '
        Me.grid.Caption = "Caption"
        Me.grid.ContextMenuStrip = Me.mnuPopUpVerf
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 24)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(610, 414)
        Me.grid.TabIndex = 21
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(610, 24)
        Me.MenuStrip.TabIndex = 18
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 415)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(610, 23)
        Me.lblSPS.TabIndex = 22
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmVerfolgung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(610, 503)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmVerfolgung"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Verfolgung"
        Me.mnuPopUpVerf.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents mnuPopUpVerf As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuInsTeil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInitPos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuPopUpFrei1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpFrei2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpFrei3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpFrei4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpFrei5 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblSPS As System.Windows.Forms.Label
End Class
