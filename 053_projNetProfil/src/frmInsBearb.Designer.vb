<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsBearb
    Inherits System.Windows.Forms.Form

    'Überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsBearb))
        Me.mnuContext = New System.Windows.Forms.MenuStrip()
        Me.mnuSuche = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextSuche = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuDeselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVisibleOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuContextGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEditBearbeitungsmacro = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditStdParam = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.CtrlNetSlideBearb = New projNetSlide.ctrlNetSlide()
        Me.lblBearb = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.mnuContext.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuContext
        '
        Me.mnuContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSuche, Me.mnuTextSuche, Me.mnuDeselectAll, Me.mnuEditOnOff, Me.mnuVisibleOnOff, Me.mnuExit})
        Me.mnuContext.Location = New System.Drawing.Point(0, 0)
        Me.mnuContext.Name = "mnuContext"
        Me.mnuContext.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.mnuContext.Size = New System.Drawing.Size(746, 28)
        Me.mnuContext.TabIndex = 7
        '
        'mnuSuche
        '
        Me.mnuSuche.AccessibleName = "Suche"
        Me.mnuSuche.Image = My.Resources.Resources.Suche
        Me.mnuSuche.Name = "mnuSuche"
        Me.mnuSuche.Size = New System.Drawing.Size(74, 24)
        Me.mnuSuche.Text = "Suche:"
        '
        'mnuTextSuche
        '
        Me.mnuTextSuche.Name = "mnuTextSuche"
        Me.mnuTextSuche.Size = New System.Drawing.Size(76, 24)
        '
        'mnuDeselectAll
        '
        Me.mnuDeselectAll.AccessibleName = "DeselectAll"
        Me.mnuDeselectAll.Image = My.Resources.Resources.DeselectAll
        Me.mnuDeselectAll.Name = "mnuDeselectAll"
        Me.mnuDeselectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuDeselectAll.Size = New System.Drawing.Size(103, 24)
        Me.mnuDeselectAll.Text = "Wähle keine"
        '
        'mnuEditOnOff
        '
        Me.mnuEditOnOff.Name = "mnuEditOnOff"
        Me.mnuEditOnOff.ShortcutKeyDisplayString = ""
        Me.mnuEditOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEditOnOff.Size = New System.Drawing.Size(80, 24)
        Me.mnuEditOnOff.Text = "Edit On/Off"
        '
        'mnuVisibleOnOff
        '
        Me.mnuVisibleOnOff.Name = "mnuVisibleOnOff"
        Me.mnuVisibleOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.mnuVisibleOnOff.Size = New System.Drawing.Size(94, 24)
        Me.mnuVisibleOnOff.Text = "Visible On/Off"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Image = My.Resources.Resources._Exit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(57, 24)
        Me.mnuExit.Text = "Exit"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 28)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grid)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblInfo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtrlNetSlideBearb)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblBearb)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(746, 529)
        Me.SplitContainer1.SplitterDistance = 529
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 8
        Me.SplitContainer1.TabStop = False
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
        Me.grid.Size = New System.Drawing.Size(529, 529)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'mnuContextGrid
        '
        Me.mnuContextGrid.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditBearbeitungsmacro, Me.mnuEditStdParam, Me.mnuPopUpEditOnOff})
        Me.mnuContextGrid.Name = "mnuContextGrid"
        Me.mnuContextGrid.Size = New System.Drawing.Size(178, 82)
        '
        'mnuEditBearbeitungsmacro
        '
        Me.mnuEditBearbeitungsmacro.AccessibleName = "MacroEdit"
        Me.mnuEditBearbeitungsmacro.Image = CType(resources.GetObject("mnuEditBearbeitungsmacro.Image"), System.Drawing.Image)
        Me.mnuEditBearbeitungsmacro.Name = "mnuEditBearbeitungsmacro"
        Me.mnuEditBearbeitungsmacro.Size = New System.Drawing.Size(177, 26)
        Me.mnuEditBearbeitungsmacro.Text = "Edit Macroliste"
        '
        'mnuEditStdParam
        '
        Me.mnuEditStdParam.AccessibleName = "EditRow"
        Me.mnuEditStdParam.Image = CType(resources.GetObject("mnuEditStdParam.Image"), System.Drawing.Image)
        Me.mnuEditStdParam.Name = "mnuEditStdParam"
        Me.mnuEditStdParam.Size = New System.Drawing.Size(177, 26)
        Me.mnuEditStdParam.Text = "Edit Std-Parameter"
        '
        'mnuPopUpEditOnOff
        '
        Me.mnuPopUpEditOnOff.Name = "mnuPopUpEditOnOff"
        Me.mnuPopUpEditOnOff.Size = New System.Drawing.Size(177, 26)
        Me.mnuPopUpEditOnOff.Text = "Edit On/Off"
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblInfo.Location = New System.Drawing.Point(2, 431)
        Me.lblInfo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(220, 91)
        Me.lblInfo.TabIndex = 33
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CtrlNetSlideBearb
        '
        Me.CtrlNetSlideBearb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtrlNetSlideBearb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlideBearb.Enabled = False
        Me.CtrlNetSlideBearb.FileName = Nothing
        Me.CtrlNetSlideBearb.Location = New System.Drawing.Point(2, 112)
        Me.CtrlNetSlideBearb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CtrlNetSlideBearb.Name = "CtrlNetSlideBearb"
        Me.CtrlNetSlideBearb.profilLage = CType(0, Short)
        Me.CtrlNetSlideBearb.Size = New System.Drawing.Size(220, 198)
        Me.CtrlNetSlideBearb.TabIndex = 32
        Me.CtrlNetSlideBearb.TabStop = False
        '
        'lblBearb
        '
        Me.lblBearb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBearb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBearb.ForeColor = System.Drawing.Color.Red
        Me.lblBearb.Location = New System.Drawing.Point(14, 8)
        Me.lblBearb.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBearb.Name = "lblBearb"
        Me.lblBearb.Size = New System.Drawing.Size(191, 102)
        Me.lblBearb.TabIndex = 3
        Me.lblBearb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblBearb.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(34, 371)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(52, 57)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 57)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Abbruch"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(34, 314)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSave.MinimumSize = New System.Drawing.Size(52, 57)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(95, 58)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "OK"
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'frmInsBearb
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(746, 557)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.mnuContext)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmInsBearb"
        Me.Text = "Bitte Bearbeitung wählen,  Wkz und BNr eingeben...."
        Me.mnuContext.ResumeLayout(False)
        Me.mnuContext.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextGrid.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuContext As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSuche As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTextSuche As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mnuDeselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblBearb As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents mnuContextGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuEditStdParam As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CtrlNetSlideBearb As projNetSlide.ctrlNetSlide
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents mnuVisibleOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditBearbeitungsmacro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpEditOnOff As System.Windows.Forms.ToolStripMenuItem
End Class
