<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExport))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSuche = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextSuche = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuNeuesProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.chkExpFarbe = New System.Windows.Forms.CheckBox()
        Me.chkExpStahl = New System.Windows.Forms.CheckBox()
        Me.btnSaveEdit = New System.Windows.Forms.Button()
        Me.CtrlNetSlideBearb = New projNetSlide.ctrlNetSlide()
        Me.lblSel = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.chkExpBearb = New System.Windows.Forms.CheckBox()
        Me.chkExpFormel = New System.Windows.Forms.CheckBox()
        Me.chkCalcFormel = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectAll, Me.mnuDeselectAll, Me.mnuSuche, Me.mnuTextSuche, Me.mnuNeuesProfil, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(850, 31)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.AccessibleName = "SelectAll"
        Me.mnuSelectAll.Image = My.Resources.Resources.SelectAll
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.Size = New System.Drawing.Size(110, 27)
        Me.mnuSelectAll.Text = "Wähle alle"
        '
        'mnuDeselectAll
        '
        Me.mnuDeselectAll.AccessibleName = "DeselectAll"
        Me.mnuDeselectAll.Image = My.Resources.Resources.DeselectAll
        Me.mnuDeselectAll.Name = "mnuDeselectAll"
        Me.mnuDeselectAll.Size = New System.Drawing.Size(121, 27)
        Me.mnuDeselectAll.Text = "Wähle keine"
        '
        'mnuSuche
        '
        Me.mnuSuche.AccessibleName = "Suche"
        Me.mnuSuche.Image = My.Resources.Resources.Suche
        Me.mnuSuche.Name = "mnuSuche"
        Me.mnuSuche.Size = New System.Drawing.Size(83, 27)
        Me.mnuSuche.Text = "Suche:"
        '
        'mnuTextSuche
        '
        Me.mnuTextSuche.Name = "mnuTextSuche"
        Me.mnuTextSuche.Size = New System.Drawing.Size(100, 27)
        '
        'mnuNeuesProfil
        '
        Me.mnuNeuesProfil.AccessibleName = "NeuesProfil"
        Me.mnuNeuesProfil.Image = My.Resources.Resources.NeuesProfil
        Me.mnuNeuesProfil.Name = "mnuNeuesProfil"
        Me.mnuNeuesProfil.Size = New System.Drawing.Size(121, 27)
        Me.mnuNeuesProfil.Text = "Neues Profil"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Image = My.Resources.Resources._Exit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(65, 27)
        Me.mnuExit.Text = "Exit"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 31)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grid)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkExpFarbe)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkExpStahl)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnSaveEdit)
        Me.SplitContainer1.Panel2.Controls.Add(Me.CtrlNetSlideBearb)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblSel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblInfo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkExpBearb)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkExpFormel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkCalcFormel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnSave)
        Me.SplitContainer1.Size = New System.Drawing.Size(850, 631)
        Me.SplitContainer1.SplitterDistance = 605
        Me.SplitContainer1.TabIndex = 2
        Me.SplitContainer1.TabStop = False
        '
        'grid
        '
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 0)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(605, 631)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'chkExpFarbe
        '
        Me.chkExpFarbe.AutoSize = True
        Me.chkExpFarbe.Location = New System.Drawing.Point(124, 74)
        Me.chkExpFarbe.Name = "chkExpFarbe"
        Me.chkExpFarbe.Size = New System.Drawing.Size(111, 21)
        Me.chkExpFarbe.TabIndex = 35
        Me.chkExpFarbe.Text = "Export Farbe"
        Me.chkExpFarbe.UseVisualStyleBackColor = True
        '
        'chkExpStahl
        '
        Me.chkExpStahl.AutoSize = True
        Me.chkExpStahl.Location = New System.Drawing.Point(124, 101)
        Me.chkExpStahl.Name = "chkExpStahl"
        Me.chkExpStahl.Size = New System.Drawing.Size(106, 21)
        Me.chkExpStahl.TabIndex = 36
        Me.chkExpStahl.Text = "Export Stahl"
        Me.chkExpStahl.UseVisualStyleBackColor = True
        '
        'btnSaveEdit
        '
        Me.btnSaveEdit.Image = CType(resources.GetObject("btnSaveEdit.Image"), System.Drawing.Image)
        Me.btnSaveEdit.Location = New System.Drawing.Point(124, 0)
        Me.btnSaveEdit.MinimumSize = New System.Drawing.Size(70, 70)
        Me.btnSaveEdit.Name = "btnSaveEdit"
        Me.btnSaveEdit.Size = New System.Drawing.Size(105, 70)
        Me.btnSaveEdit.TabIndex = 34
        Me.btnSaveEdit.Text = "Speichern" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Edit new"
        Me.btnSaveEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnSaveEdit.UseVisualStyleBackColor = True
        '
        'CtrlNetSlideBearb
        '
        Me.CtrlNetSlideBearb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtrlNetSlideBearb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlideBearb.Enabled = False
        Me.CtrlNetSlideBearb.FileName = Nothing
        Me.CtrlNetSlideBearb.Location = New System.Drawing.Point(2, 127)
        Me.CtrlNetSlideBearb.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CtrlNetSlideBearb.Name = "CtrlNetSlideBearb"
        Me.CtrlNetSlideBearb.profilLage = CType(0, Short)
        Me.CtrlNetSlideBearb.Size = New System.Drawing.Size(236, 150)
        Me.CtrlNetSlideBearb.TabIndex = 33
        Me.CtrlNetSlideBearb.TabStop = False
        '
        'lblSel
        '
        Me.lblSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSel.Location = New System.Drawing.Point(2, 456)
        Me.lblSel.Name = "lblSel"
        Me.lblSel.Size = New System.Drawing.Size(236, 175)
        Me.lblSel.TabIndex = 6
        Me.lblSel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.Location = New System.Drawing.Point(3, 279)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(235, 99)
        Me.lblInfo.TabIndex = 5
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkExpBearb
        '
        Me.chkExpBearb.AutoSize = True
        Me.chkExpBearb.Location = New System.Drawing.Point(6, 74)
        Me.chkExpBearb.Name = "chkExpBearb"
        Me.chkExpBearb.Size = New System.Drawing.Size(112, 21)
        Me.chkExpBearb.TabIndex = 2
        Me.chkExpBearb.Text = "Export Werte"
        Me.chkExpBearb.UseVisualStyleBackColor = True
        '
        'chkExpFormel
        '
        Me.chkExpFormel.AutoSize = True
        Me.chkExpFormel.Location = New System.Drawing.Point(6, 101)
        Me.chkExpFormel.Name = "chkExpFormel"
        Me.chkExpFormel.Size = New System.Drawing.Size(117, 21)
        Me.chkExpFormel.TabIndex = 3
        Me.chkExpFormel.Text = "Export Formel"
        Me.chkExpFormel.ThreeState = True
        Me.chkExpFormel.UseVisualStyleBackColor = True
        '
        'chkCalcFormel
        '
        Me.chkCalcFormel.AutoSize = True
        Me.chkCalcFormel.Location = New System.Drawing.Point(38, 128)
        Me.chkCalcFormel.Name = "chkCalcFormel"
        Me.chkCalcFormel.Size = New System.Drawing.Size(108, 21)
        Me.chkCalcFormel.TabIndex = 2
        Me.chkCalcFormel.Text = "Calc. Formel"
        Me.chkCalcFormel.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(28, 381)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(70, 70)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(127, 70)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Abbruch"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(13, 0)
        Me.btnSave.MinimumSize = New System.Drawing.Size(70, 70)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 70)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Speichern"
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'frmExport
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(850, 662)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmExport"
        Me.Text = "Bitte Ziel(e) auswählen und Speichern..."
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents mnuSuche As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTextSuche As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents chkExpFormel As System.Windows.Forms.CheckBox
    Friend WithEvents chkCalcFormel As System.Windows.Forms.CheckBox
    Friend WithEvents chkExpBearb As System.Windows.Forms.CheckBox
    Friend WithEvents mnuNeuesProfil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblSel As System.Windows.Forms.Label
    Friend WithEvents CtrlNetSlideBearb As projNetSlide.ctrlNetSlide
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSaveEdit As System.Windows.Forms.Button
    Friend WithEvents chkExpFarbe As System.Windows.Forms.CheckBox
    Friend WithEvents chkExpStahl As System.Windows.Forms.CheckBox
End Class
