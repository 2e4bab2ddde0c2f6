<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFrmRes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditFrmRes))
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPlcComm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDynForms = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPLC = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateMaschdatFromPLCVariable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateMaschkonstFromPLCVariable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanMaschdatPropertys = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanMaschKonstPropertys = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanManualPropertys = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanMsgPropertys = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanLOCPropertys = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanWATCHPropertys = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuScanAllPropertys = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteMSGTask = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLanguageResource = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSoftwareupdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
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
        Me.grid.Size = New System.Drawing.Size(916, 531)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSave, Me.mnuGrid, Me.mnuSettings, Me.mnuPlcComm, Me.mnuDynForms, Me.mnuPLC, Me.mnuLanguageResource, Me.mnuSoftwareupdate, Me.mnuExit})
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
        'mnuGrid
        '
        Me.mnuGrid.Name = "mnuGrid"
        Me.mnuGrid.Size = New System.Drawing.Size(41, 20)
        Me.mnuGrid.Text = "Grid"
        '
        'mnuSettings
        '
        Me.mnuSettings.Name = "mnuSettings"
        Me.mnuSettings.Size = New System.Drawing.Size(61, 20)
        Me.mnuSettings.Text = "Settings"
        '
        'mnuPlcComm
        '
        Me.mnuPlcComm.Name = "mnuPlcComm"
        Me.mnuPlcComm.Size = New System.Drawing.Size(130, 20)
        Me.mnuPlcComm.Text = "PLC Communication"
        '
        'mnuDynForms
        '
        Me.mnuDynForms.Name = "mnuDynForms"
        Me.mnuDynForms.Size = New System.Drawing.Size(76, 20)
        Me.mnuDynForms.Text = "Dyn.Forms"
        '
        'mnuPLC
        '
        Me.mnuPLC.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenerateMaschdatFromPLCVariable, Me.mnuGenerateMaschkonstFromPLCVariable, Me.mnuScanMaschdatPropertys, Me.mnuScanMaschKonstPropertys, Me.mnuScanManualPropertys, Me.mnuScanMsgPropertys, Me.mnuScanLOCPropertys, Me.mnuScanWATCHPropertys, Me.mnuScanAllPropertys, Me.mnuDeleteMSGTask})
        Me.mnuPLC.Name = "mnuPLC"
        Me.mnuPLC.Size = New System.Drawing.Size(40, 20)
        Me.mnuPLC.Text = "PLC"
        '
        'mnuGenerateMaschdatFromPLCVariable
        '
        Me.mnuGenerateMaschdatFromPLCVariable.Name = "mnuGenerateMaschdatFromPLCVariable"
        Me.mnuGenerateMaschdatFromPLCVariable.Size = New System.Drawing.Size(287, 22)
        Me.mnuGenerateMaschdatFromPLCVariable.Text = "Generate Maschdat from PLC-Variable"
        '
        'mnuGenerateMaschkonstFromPLCVariable
        '
        Me.mnuGenerateMaschkonstFromPLCVariable.Name = "mnuGenerateMaschkonstFromPLCVariable"
        Me.mnuGenerateMaschkonstFromPLCVariable.Size = New System.Drawing.Size(287, 22)
        Me.mnuGenerateMaschkonstFromPLCVariable.Text = "Generate Maschkonst from PLC-Variable"
        '
        'mnuScanMaschdatPropertys
        '
        Me.mnuScanMaschdatPropertys.Name = "mnuScanMaschdatPropertys"
        Me.mnuScanMaschdatPropertys.Size = New System.Drawing.Size(287, 22)
        Me.mnuScanMaschdatPropertys.Text = "Scan Maschdat property's"
        '
        'mnuScanMaschKonstPropertys
        '
        Me.mnuScanMaschKonstPropertys.Name = "mnuScanMaschKonstPropertys"
        Me.mnuScanMaschKonstPropertys.Size = New System.Drawing.Size(287, 22)
        Me.mnuScanMaschKonstPropertys.Text = "Scan MaschKonst property's"
        '
        'mnuScanManualPropertys
        '
        Me.mnuScanManualPropertys.Name = "mnuScanManualPropertys"
        Me.mnuScanManualPropertys.Size = New System.Drawing.Size(287, 22)
        Me.mnuScanManualPropertys.Text = "Scan Manual property's"
        '
        'mnuScanMsgPropertys
        '
        Me.mnuScanMsgPropertys.Name = "mnuScanMsgPropertys"
        Me.mnuScanMsgPropertys.Size = New System.Drawing.Size(287, 22)
        Me.mnuScanMsgPropertys.Text = "Scan Msg property's"
        '
        'mnuScanLOCPropertys
        '
        Me.mnuScanLOCPropertys.Name = "mnuScanLOCPropertys"
        Me.mnuScanLOCPropertys.Size = New System.Drawing.Size(287, 22)
        Me.mnuScanLOCPropertys.Text = "Scan LOC property's"
        '
        'mnuScanWATCHPropertys
        '
        Me.mnuScanWATCHPropertys.Name = "mnuScanWATCHPropertys"
        Me.mnuScanWATCHPropertys.Size = New System.Drawing.Size(287, 22)
        Me.mnuScanWATCHPropertys.Text = "Scan WATCH property's"
        '
        'mnuScanAllPropertys
        '
        Me.mnuScanAllPropertys.Name = "mnuScanAllPropertys"
        Me.mnuScanAllPropertys.Size = New System.Drawing.Size(287, 22)
        Me.mnuScanAllPropertys.Text = "Scan All property's"
        '
        'mnuDeleteMSGTask
        '
        Me.mnuDeleteMSGTask.Name = "mnuDeleteMSGTask"
        Me.mnuDeleteMSGTask.Size = New System.Drawing.Size(287, 22)
        Me.mnuDeleteMSGTask.Text = "Delete MSG Task"
        '
        'mnuLanguageResource
        '
        Me.mnuLanguageResource.Name = "mnuLanguageResource"
        Me.mnuLanguageResource.Size = New System.Drawing.Size(152, 20)
        Me.mnuLanguageResource.Text = "Edit Language Resourcen"
        '
        'mnuSoftwareupdate
        '
        Me.mnuSoftwareupdate.Name = "mnuSoftwareupdate"
        Me.mnuSoftwareupdate.Size = New System.Drawing.Size(102, 20)
        Me.mnuSoftwareupdate.Text = "Softwareupdate"
        Me.mnuSoftwareupdate.Visible = False
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = "Exit"
        '
        'frmEditFrmRes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(916, 555)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmEditFrmRes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Form Resource"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPlcComm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDynForms As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPLC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateMaschdatFromPLCVariable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateMaschkonstFromPLCVariable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanMaschdatPropertys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanMaschKonstPropertys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanManualPropertys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanMsgPropertys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanLOCPropertys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteMSGTask As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanWATCHPropertys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuScanAllPropertys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageResource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSoftwareupdate As System.Windows.Forms.ToolStripMenuItem
End Class
