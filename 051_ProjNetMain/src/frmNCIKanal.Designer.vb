<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNCIKanal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNCIKanal))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuAnzeige1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboKanal1 = New System.Windows.Forms.ToolStripComboBox()
        Me.mnuAnzeige2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboKanal2 = New System.Windows.Forms.ToolStripComboBox()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitKanal = New System.Windows.Forms.SplitContainer()
        Me.gridKanal1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ContextMenuKanal1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuKanal1Info = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal1LadeNCProgramm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal1StartInterpreter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal1Reset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal1Stop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal1Retry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal1Skip = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal1Wiederanlauf = New System.Windows.Forms.ToolStripMenuItem()
        Me.gridKanal2 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ContextMenuKanal2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuKanal2Info = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal2LadeNCProgramm = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal2StartInterpreter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal2Reset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal2Stop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal2Retry = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal2Skip = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKanal2Wiederanlauf = New System.Windows.Forms.ToolStripMenuItem()
        Me.splitRPara = New System.Windows.Forms.SplitContainer()
        Me.gridRPara1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridRPara2 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.MenuStrip.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitKanal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitKanal.Panel1.SuspendLayout()
        Me.splitKanal.Panel2.SuspendLayout()
        Me.splitKanal.SuspendLayout()
        CType(Me.gridKanal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuKanal1.SuspendLayout()
        CType(Me.gridKanal2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuKanal2.SuspendLayout()
        CType(Me.splitRPara, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRPara.Panel1.SuspendLayout()
        Me.splitRPara.Panel2.SuspendLayout()
        Me.splitRPara.SuspendLayout()
        CType(Me.gridRPara1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridRPara2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnzeige1, Me.cboKanal1, Me.mnuAnzeige2, Me.cboKanal2, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(888, 27)
        Me.MenuStrip.TabIndex = 20
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuAnzeige1
        '
        Me.mnuAnzeige1.Name = "mnuAnzeige1"
        Me.mnuAnzeige1.Size = New System.Drawing.Size(73, 23)
        Me.mnuAnzeige1.Text = "Anzeige 1:"
        '
        'cboKanal1
        '
        Me.cboKanal1.Name = "cboKanal1"
        Me.cboKanal1.Size = New System.Drawing.Size(92, 23)
        '
        'mnuAnzeige2
        '
        Me.mnuAnzeige2.Name = "mnuAnzeige2"
        Me.mnuAnzeige2.Size = New System.Drawing.Size(73, 23)
        Me.mnuAnzeige2.Text = "Anzeige 2:"
        '
        'cboKanal2
        '
        Me.cboKanal2.Name = "cboKanal2"
        Me.cboKanal2.Size = New System.Drawing.Size(92, 23)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 23)
        Me.mnuExit.Text = "Ende"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 529)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(888, 64)
        Me.Panel1.TabIndex = 19
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 506)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(888, 23)
        Me.lblSPS.TabIndex = 22
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 27)
        Me.splitMain.Margin = New System.Windows.Forms.Padding(2)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.splitKanal)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.splitRPara)
        Me.splitMain.Size = New System.Drawing.Size(888, 479)
        Me.splitMain.SplitterDistance = 574
        Me.splitMain.SplitterWidth = 3
        Me.splitMain.TabIndex = 23
        '
        'splitKanal
        '
        Me.splitKanal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitKanal.Location = New System.Drawing.Point(0, 0)
        Me.splitKanal.Margin = New System.Windows.Forms.Padding(2)
        Me.splitKanal.Name = "splitKanal"
        Me.splitKanal.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitKanal.Panel1
        '
        Me.splitKanal.Panel1.Controls.Add(Me.gridKanal1)
        '
        'splitKanal.Panel2
        '
        Me.splitKanal.Panel2.Controls.Add(Me.gridKanal2)
        Me.splitKanal.Size = New System.Drawing.Size(574, 479)
        Me.splitKanal.SplitterDistance = 327
        Me.splitKanal.SplitterWidth = 3
        Me.splitKanal.TabIndex = 0
        '
        'gridKanal1
        '
        Me.gridKanal1.Caption = "Caption"
        Me.gridKanal1.ContextMenuStrip = Me.ContextMenuKanal1
        Me.gridKanal1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridKanal1.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridKanal1.Images.Add(CType(resources.GetObject("gridKanal1.Images"), System.Drawing.Image))
        Me.gridKanal1.Location = New System.Drawing.Point(0, 0)
        Me.gridKanal1.Margin = New System.Windows.Forms.Padding(2)
        Me.gridKanal1.Name = "gridKanal1"
        Me.gridKanal1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridKanal1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridKanal1.PreviewInfo.ZoomFactor = 75.0R
        Me.gridKanal1.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridKanal1.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridKanal1.PrintInfo.PageSettings = CType(resources.GetObject("gridKanal1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridKanal1.Size = New System.Drawing.Size(574, 327)
        Me.gridKanal1.TabIndex = 12
        Me.gridKanal1.Text = "C1TrueDBGrid1"
        Me.gridKanal1.UseCompatibleTextRendering = False
        Me.gridKanal1.PropBag = resources.GetString("gridKanal1.PropBag")
        '
        'ContextMenuKanal1
        '
        Me.ContextMenuKanal1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuKanal1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuKanal1Info, Me.mnuKanal1LadeNCProgramm, Me.mnuKanal1StartInterpreter, Me.mnuKanal1Reset, Me.mnuKanal1Stop, Me.mnuKanal1Retry, Me.mnuKanal1Skip, Me.mnuKanal1Wiederanlauf})
        Me.ContextMenuKanal1.Name = "ContextMenuKanal1"
        Me.ContextMenuKanal1.Size = New System.Drawing.Size(180, 180)
        '
        'mnuKanal1Info
        '
        Me.mnuKanal1Info.Name = "mnuKanal1Info"
        Me.mnuKanal1Info.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1Info.Text = " "
        '
        'mnuKanal1LadeNCProgramm
        '
        Me.mnuKanal1LadeNCProgramm.Name = "mnuKanal1LadeNCProgramm"
        Me.mnuKanal1LadeNCProgramm.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1LadeNCProgramm.Text = "Lade NC Programm"
        '
        'mnuKanal1StartInterpreter
        '
        Me.mnuKanal1StartInterpreter.Name = "mnuKanal1StartInterpreter"
        Me.mnuKanal1StartInterpreter.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1StartInterpreter.Text = "Start Interpreter"
        '
        'mnuKanal1Reset
        '
        Me.mnuKanal1Reset.Name = "mnuKanal1Reset"
        Me.mnuKanal1Reset.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1Reset.Text = "Reset"
        '
        'mnuKanal1Stop
        '
        Me.mnuKanal1Stop.Name = "mnuKanal1Stop"
        Me.mnuKanal1Stop.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1Stop.Text = "Stop"
        '
        'mnuKanal1Retry
        '
        Me.mnuKanal1Retry.Name = "mnuKanal1Retry"
        Me.mnuKanal1Retry.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1Retry.Text = "Retry"
        '
        'mnuKanal1Skip
        '
        Me.mnuKanal1Skip.Name = "mnuKanal1Skip"
        Me.mnuKanal1Skip.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1Skip.Text = "Skip"
        '
        'mnuKanal1Wiederanlauf
        '
        Me.mnuKanal1Wiederanlauf.Name = "mnuKanal1Wiederanlauf"
        Me.mnuKanal1Wiederanlauf.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal1Wiederanlauf.Text = "Wiederanlauf"
        '
        'gridKanal2
        '
        Me.gridKanal2.Caption = "Caption"
        Me.gridKanal2.ContextMenuStrip = Me.ContextMenuKanal2
        Me.gridKanal2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridKanal2.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridKanal2.Images.Add(CType(resources.GetObject("gridKanal2.Images"), System.Drawing.Image))
        Me.gridKanal2.Location = New System.Drawing.Point(0, 0)
        Me.gridKanal2.Margin = New System.Windows.Forms.Padding(2)
        Me.gridKanal2.Name = "gridKanal2"
        Me.gridKanal2.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridKanal2.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridKanal2.PreviewInfo.ZoomFactor = 75.0R
        Me.gridKanal2.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridKanal2.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridKanal2.PrintInfo.PageSettings = CType(resources.GetObject("gridKanal2.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridKanal2.Size = New System.Drawing.Size(574, 149)
        Me.gridKanal2.TabIndex = 12
        Me.gridKanal2.Text = "C1TrueDBGrid1"
        Me.gridKanal2.UseCompatibleTextRendering = False
        Me.gridKanal2.PropBag = resources.GetString("gridKanal2.PropBag")
        '
        'ContextMenuKanal2
        '
        Me.ContextMenuKanal2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuKanal2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuKanal2Info, Me.mnuKanal2LadeNCProgramm, Me.mnuKanal2StartInterpreter, Me.mnuKanal2Reset, Me.mnuKanal2Stop, Me.mnuKanal2Retry, Me.mnuKanal2Skip, Me.mnuKanal2Wiederanlauf})
        Me.ContextMenuKanal2.Name = "ContextMenuKanal2"
        Me.ContextMenuKanal2.Size = New System.Drawing.Size(180, 180)
        '
        'mnuKanal2Info
        '
        Me.mnuKanal2Info.Name = "mnuKanal2Info"
        Me.mnuKanal2Info.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2Info.Text = " "
        '
        'mnuKanal2LadeNCProgramm
        '
        Me.mnuKanal2LadeNCProgramm.Name = "mnuKanal2LadeNCProgramm"
        Me.mnuKanal2LadeNCProgramm.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2LadeNCProgramm.Text = "Lade NC Programm"
        '
        'mnuKanal2StartInterpreter
        '
        Me.mnuKanal2StartInterpreter.Name = "mnuKanal2StartInterpreter"
        Me.mnuKanal2StartInterpreter.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2StartInterpreter.Text = "Start Interpreter"
        '
        'mnuKanal2Reset
        '
        Me.mnuKanal2Reset.Name = "mnuKanal2Reset"
        Me.mnuKanal2Reset.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2Reset.Text = "Reset"
        '
        'mnuKanal2Stop
        '
        Me.mnuKanal2Stop.Name = "mnuKanal2Stop"
        Me.mnuKanal2Stop.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2Stop.Text = "Stop"
        '
        'mnuKanal2Retry
        '
        Me.mnuKanal2Retry.Name = "mnuKanal2Retry"
        Me.mnuKanal2Retry.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2Retry.Text = "Retry"
        '
        'mnuKanal2Skip
        '
        Me.mnuKanal2Skip.Name = "mnuKanal2Skip"
        Me.mnuKanal2Skip.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2Skip.Text = "Skip"
        '
        'mnuKanal2Wiederanlauf
        '
        Me.mnuKanal2Wiederanlauf.Name = "mnuKanal2Wiederanlauf"
        Me.mnuKanal2Wiederanlauf.Size = New System.Drawing.Size(179, 22)
        Me.mnuKanal2Wiederanlauf.Text = "Wiederanlauf"
        '
        'splitRPara
        '
        Me.splitRPara.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitRPara.Location = New System.Drawing.Point(0, 0)
        Me.splitRPara.Margin = New System.Windows.Forms.Padding(2)
        Me.splitRPara.Name = "splitRPara"
        Me.splitRPara.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitRPara.Panel1
        '
        Me.splitRPara.Panel1.Controls.Add(Me.gridRPara1)
        '
        'splitRPara.Panel2
        '
        Me.splitRPara.Panel2.Controls.Add(Me.gridRPara2)
        Me.splitRPara.Size = New System.Drawing.Size(311, 479)
        Me.splitRPara.SplitterDistance = 329
        Me.splitRPara.SplitterWidth = 3
        Me.splitRPara.TabIndex = 0
        '
        'gridRPara1
        '
        Me.gridRPara1.Caption = "Caption"
        Me.gridRPara1.ContextMenuStrip = Me.ContextMenuKanal1
        Me.gridRPara1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridRPara1.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridRPara1.Images.Add(CType(resources.GetObject("gridRPara1.Images"), System.Drawing.Image))
        Me.gridRPara1.Location = New System.Drawing.Point(0, 0)
        Me.gridRPara1.Margin = New System.Windows.Forms.Padding(2)
        Me.gridRPara1.Name = "gridRPara1"
        Me.gridRPara1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridRPara1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridRPara1.PreviewInfo.ZoomFactor = 75.0R
        Me.gridRPara1.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridRPara1.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridRPara1.PrintInfo.PageSettings = CType(resources.GetObject("gridRPara1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridRPara1.Size = New System.Drawing.Size(311, 329)
        Me.gridRPara1.TabIndex = 12
        Me.gridRPara1.Text = "C1TrueDBGrid1"
        Me.gridRPara1.UseCompatibleTextRendering = False
        Me.gridRPara1.PropBag = resources.GetString("gridRPara1.PropBag")
        '
        'gridRPara2
        '
        Me.gridRPara2.Caption = "Caption"
        Me.gridRPara2.ContextMenuStrip = Me.ContextMenuKanal2
        Me.gridRPara2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridRPara2.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridRPara2.Images.Add(CType(resources.GetObject("gridRPara2.Images"), System.Drawing.Image))
        Me.gridRPara2.Location = New System.Drawing.Point(0, 0)
        Me.gridRPara2.Margin = New System.Windows.Forms.Padding(2)
        Me.gridRPara2.Name = "gridRPara2"
        Me.gridRPara2.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridRPara2.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridRPara2.PreviewInfo.ZoomFactor = 75.0R
        Me.gridRPara2.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridRPara2.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridRPara2.PrintInfo.PageSettings = CType(resources.GetObject("gridRPara2.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridRPara2.Size = New System.Drawing.Size(311, 147)
        Me.gridRPara2.TabIndex = 12
        Me.gridRPara2.Text = "C1TrueDBGrid1"
        Me.gridRPara2.UseCompatibleTextRendering = False
        Me.gridRPara2.PropBag = resources.GetString("gridRPara2.PropBag")
        '
        'frmNCIKanal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 593)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmNCIKanal"
        Me.Text = "NCI"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.splitKanal.Panel1.ResumeLayout(False)
        Me.splitKanal.Panel2.ResumeLayout(False)
        CType(Me.splitKanal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitKanal.ResumeLayout(False)
        CType(Me.gridKanal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuKanal1.ResumeLayout(False)
        CType(Me.gridKanal2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuKanal2.ResumeLayout(False)
        Me.splitRPara.Panel1.ResumeLayout(False)
        Me.splitRPara.Panel2.ResumeLayout(False)
        CType(Me.splitRPara, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRPara.ResumeLayout(False)
        CType(Me.gridRPara1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridRPara2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents splitKanal As System.Windows.Forms.SplitContainer
    Friend WithEvents splitRPara As System.Windows.Forms.SplitContainer
    Friend WithEvents gridKanal1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridKanal2 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridRPara1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridRPara2 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuAnzeige1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboKanal1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents mnuAnzeige2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cboKanal2 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ContextMenuKanal1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuKanal1StartInterpreter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal1Stop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal1Reset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal1LadeNCProgramm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal1Retry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal1Skip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal1Wiederanlauf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuKanal2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuKanal2LadeNCProgramm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal2StartInterpreter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal2Reset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal2Stop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal2Retry As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal2Skip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal2Wiederanlauf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal1Info As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKanal2Info As System.Windows.Forms.ToolStripMenuItem

End Class
