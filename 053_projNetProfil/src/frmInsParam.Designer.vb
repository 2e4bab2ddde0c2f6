<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsParam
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsParam))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.CtrlNetSlideBearb = New projNetSlide.ctrlNetSlide()
        Me.lblBearb = New System.Windows.Forms.Label()
        Me.btnStd = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.mnuContextStdPara = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuStdParaNeu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStdParaDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStdParaRenameID = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStdParaRenameName = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenameBezeichnung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextSuche = New System.Windows.Forms.ToolStripTextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuSuche = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextStdPara.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtrlNetSlideBearb)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblBearb)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnStd)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOK)
        Me.SplitContainer1.Size = New System.Drawing.Size(752, 552)
        Me.SplitContainer1.SplitterDistance = 612
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 4
        Me.SplitContainer1.TabStop = False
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
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.PrinterMeasurement
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(612, 552)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'CtrlNetSlideBearb
        '
        Me.CtrlNetSlideBearb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtrlNetSlideBearb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlideBearb.Enabled = False
        Me.CtrlNetSlideBearb.FileName = Nothing
        Me.CtrlNetSlideBearb.Location = New System.Drawing.Point(-2, 131)
        Me.CtrlNetSlideBearb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CtrlNetSlideBearb.Name = "CtrlNetSlideBearb"
        Me.CtrlNetSlideBearb.profilLage = CType(0, Short)
        Me.CtrlNetSlideBearb.Size = New System.Drawing.Size(141, 187)
        Me.CtrlNetSlideBearb.TabIndex = 33
        Me.CtrlNetSlideBearb.TabStop = False
        '
        'lblBearb
        '
        Me.lblBearb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBearb.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBearb.ForeColor = System.Drawing.Color.Red
        Me.lblBearb.Location = New System.Drawing.Point(20, 15)
        Me.lblBearb.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBearb.Name = "lblBearb"
        Me.lblBearb.Size = New System.Drawing.Size(106, 102)
        Me.lblBearb.TabIndex = 3
        Me.lblBearb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnStd
        '
        Me.btnStd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStd.Image = CType(resources.GetObject("btnStd.Image"), System.Drawing.Image)
        Me.btnStd.Location = New System.Drawing.Point(12, 557)
        Me.btnStd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStd.Name = "btnStd"
        Me.btnStd.Size = New System.Drawing.Size(95, 67)
        Me.btnStd.TabIndex = 2
        Me.btnStd.Text = "Definiere als Standard"
        Me.btnStd.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnStd.UseVisualStyleBackColor = True
        Me.btnStd.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(10, 453)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(52, 57)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 57)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Abbruch"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(10, 387)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.MinimumSize = New System.Drawing.Size(52, 57)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(95, 57)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'mnuContextStdPara
        '
        Me.mnuContextStdPara.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextStdPara.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStdParaNeu, Me.mnuStdParaDel, Me.mnuStdParaRenameID, Me.mnuStdParaRenameName, Me.mnuRenameBezeichnung, Me.mnuPopUpEditOnOff})
        Me.mnuContextStdPara.Name = "ContextMenuStrip1"
        Me.mnuContextStdPara.Size = New System.Drawing.Size(193, 160)
        '
        'mnuStdParaNeu
        '
        Me.mnuStdParaNeu.AccessibleName = "AddRow"
        Me.mnuStdParaNeu.Image = My.Resources.Resources.AddRow
        Me.mnuStdParaNeu.Name = "mnuStdParaNeu"
        Me.mnuStdParaNeu.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuStdParaNeu.Size = New System.Drawing.Size(192, 26)
        Me.mnuStdParaNeu.Text = "Neu"
        '
        'mnuStdParaDel
        '
        Me.mnuStdParaDel.AccessibleName = "DeleteRow"
        Me.mnuStdParaDel.Image = My.Resources.Resources.DeleteRow
        Me.mnuStdParaDel.Name = "mnuStdParaDel"
        Me.mnuStdParaDel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuStdParaDel.Size = New System.Drawing.Size(192, 26)
        Me.mnuStdParaDel.Text = "Löschen"
        '
        'mnuStdParaRenameID
        '
        Me.mnuStdParaRenameID.AccessibleName = "Rename"
        Me.mnuStdParaRenameID.Image = My.Resources.Resources.Rename
        Me.mnuStdParaRenameID.Name = "mnuStdParaRenameID"
        Me.mnuStdParaRenameID.Size = New System.Drawing.Size(192, 26)
        Me.mnuStdParaRenameID.Text = "Rename ID"
        '
        'mnuStdParaRenameName
        '
        Me.mnuStdParaRenameName.AccessibleName = "Rename"
        Me.mnuStdParaRenameName.Image = My.Resources.Resources.Rename
        Me.mnuStdParaRenameName.Name = "mnuStdParaRenameName"
        Me.mnuStdParaRenameName.Size = New System.Drawing.Size(192, 26)
        Me.mnuStdParaRenameName.Text = "Rename Name"
        '
        'mnuRenameBezeichnung
        '
        Me.mnuRenameBezeichnung.AccessibleName = "Rename"
        Me.mnuRenameBezeichnung.Image = My.Resources.Resources.Rename
        Me.mnuRenameBezeichnung.Name = "mnuRenameBezeichnung"
        Me.mnuRenameBezeichnung.Size = New System.Drawing.Size(192, 26)
        Me.mnuRenameBezeichnung.Text = "Rename Bezeichnung"
        '
        'mnuPopUpEditOnOff
        '
        Me.mnuPopUpEditOnOff.Name = "mnuPopUpEditOnOff"
        Me.mnuPopUpEditOnOff.Size = New System.Drawing.Size(192, 26)
        Me.mnuPopUpEditOnOff.Text = "Edit On/Off"
        '
        'mnuTextSuche
        '
        Me.mnuTextSuche.Name = "mnuTextSuche"
        Me.mnuTextSuche.Size = New System.Drawing.Size(76, 24)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSuche, Me.mnuTextSuche, Me.DeselectAll, Me.mnuEditOnOff, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(752, 28)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuSuche
        '
        Me.mnuSuche.AccessibleName = "Suche"
        Me.mnuSuche.Image = My.Resources.Resources.Suche
        Me.mnuSuche.Name = "mnuSuche"
        Me.mnuSuche.Size = New System.Drawing.Size(74, 24)
        Me.mnuSuche.Text = "Suche:"
        '
        'DeselectAll
        '
        Me.DeselectAll.AccessibleName = "DeselectAll"
        Me.DeselectAll.Image = My.Resources.Resources.DeselectAll
        Me.DeselectAll.Name = "DeselectAll"
        Me.DeselectAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.DeselectAll.Size = New System.Drawing.Size(103, 24)
        Me.DeselectAll.Text = "Wähle keine"
        '
        'mnuEditOnOff
        '
        Me.mnuEditOnOff.Name = "mnuEditOnOff"
        Me.mnuEditOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEditOnOff.Size = New System.Drawing.Size(80, 24)
        Me.mnuEditOnOff.Text = "Edit On/Off"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Image = My.Resources.Resources._Exit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(57, 24)
        Me.mnuExit.Text = "Exit"
        '
        'frmInsParam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 580)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmInsParam"
        Me.Text = "Bitte Parameter wählen..."
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextStdPara.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents mnuTextSuche As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSuche As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnStd As System.Windows.Forms.Button
    Friend WithEvents lblBearb As System.Windows.Forms.Label
    Friend WithEvents CtrlNetSlideBearb As projNetSlide.ctrlNetSlide
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContextStdPara As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuStdParaNeu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStdParaDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStdParaRenameName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStdParaRenameID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRenameBezeichnung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpEditOnOff As System.Windows.Forms.ToolStripMenuItem
End Class
