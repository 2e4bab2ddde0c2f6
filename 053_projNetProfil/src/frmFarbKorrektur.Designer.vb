<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFarbKorrektur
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFarbKorrektur))
        Me.mnuInsAllProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuProfilListe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBearbeitungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNeueFarbe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGridKopfContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpNeueFarbe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoescheZeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditBezeichnung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.CtrlNetSlide1 = New projNetSlide.ctrlNetSlide()
        Me.SplitMain = New System.Windows.Forms.SplitContainer()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip.SuspendLayout()
        Me.mnuGridKopfContext.SuspendLayout()
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuInsAllProfile
        '
        Me.mnuInsAllProfile.AccessibleName = "refresh"
        Me.mnuInsAllProfile.Image = My.Resources.Resources.refresh
        Me.mnuInsAllProfile.Name = "mnuInsAllProfile"
        Me.mnuInsAllProfile.Size = New System.Drawing.Size(279, 26)
        Me.mnuInsAllProfile.Text = "Aktualisiere alle Profile mit jeder Farbe"
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProfilListe, Me.mnuBearbeitungen, Me.mnuNeueFarbe, Me.mnuEditOnOff, Me.SaveToolStripMenuItem, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(663, 28)
        Me.MenuStrip.TabIndex = 32
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuProfilListe
        '
        Me.mnuProfilListe.AccessibleName = "ProfilListe"
        Me.mnuProfilListe.Image = My.Resources.Resources.ProfilListe
        Me.mnuProfilListe.Name = "mnuProfilListe"
        Me.mnuProfilListe.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuProfilListe.Size = New System.Drawing.Size(88, 24)
        Me.mnuProfilListe.Text = "Profilliste"
        '
        'mnuBearbeitungen
        '
        Me.mnuBearbeitungen.AccessibleName = "ProfildatenEditBearb"
        Me.mnuBearbeitungen.Image = My.Resources.Resources.ProfildatenEditBearb
        Me.mnuBearbeitungen.Name = "mnuBearbeitungen"
        Me.mnuBearbeitungen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.mnuBearbeitungen.Size = New System.Drawing.Size(116, 24)
        Me.mnuBearbeitungen.Text = "Bearbeitungen"
        '
        'mnuNeueFarbe
        '
        Me.mnuNeueFarbe.AccessibleName = "NeueFarbe"
        Me.mnuNeueFarbe.Image = My.Resources.Resources.NeueFarbe
        Me.mnuNeueFarbe.Name = "mnuNeueFarbe"
        Me.mnuNeueFarbe.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNeueFarbe.Size = New System.Drawing.Size(99, 24)
        Me.mnuNeueFarbe.Text = "Neue Farbe"
        '
        'mnuEditOnOff
        '
        Me.mnuEditOnOff.Name = "mnuEditOnOff"
        Me.mnuEditOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEditOnOff.Size = New System.Drawing.Size(80, 24)
        Me.mnuEditOnOff.Text = "Edit On/Off"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.AccessibleName = "Save"
        Me.SaveToolStripMenuItem.Image = My.Resources.Resources.SaveData
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(63, 24)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Image = My.Resources.Resources._Exit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(65, 24)
        Me.mnuExit.Text = "Ende"
        '
        'mnuGridKopfContext
        '
        Me.mnuGridKopfContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuGridKopfContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpNeueFarbe, Me.mnuInsAllProfile, Me.mnuLoescheZeile, Me.mnuEditBezeichnung, Me.mnuPopUpEditOnOff})
        Me.mnuGridKopfContext.Name = "mnuGridContext"
        Me.mnuGridKopfContext.Size = New System.Drawing.Size(280, 134)
        '
        'mnuPopUpNeueFarbe
        '
        Me.mnuPopUpNeueFarbe.AccessibleName = "NeueFarbe"
        Me.mnuPopUpNeueFarbe.Image = My.Resources.Resources.NeueFarbe
        Me.mnuPopUpNeueFarbe.Name = "mnuPopUpNeueFarbe"
        Me.mnuPopUpNeueFarbe.Size = New System.Drawing.Size(279, 26)
        Me.mnuPopUpNeueFarbe.Text = "Neue Farbe"
        '
        'mnuLoescheZeile
        '
        Me.mnuLoescheZeile.AccessibleName = "DeleteRow"
        Me.mnuLoescheZeile.Image = My.Resources.Resources.DeleteRow
        Me.mnuLoescheZeile.Name = "mnuLoescheZeile"
        Me.mnuLoescheZeile.Size = New System.Drawing.Size(279, 26)
        Me.mnuLoescheZeile.Text = "Lösche Zeile"
        '
        'mnuEditBezeichnung
        '
        Me.mnuEditBezeichnung.AccessibleName = "EditRow"
        Me.mnuEditBezeichnung.Image = My.Resources.Resources.EditRow
        Me.mnuEditBezeichnung.Name = "mnuEditBezeichnung"
        Me.mnuEditBezeichnung.Size = New System.Drawing.Size(279, 26)
        Me.mnuEditBezeichnung.Text = "Edit Bezeichnung"
        '
        'mnuPopUpEditOnOff
        '
        Me.mnuPopUpEditOnOff.Name = "mnuPopUpEditOnOff"
        Me.mnuPopUpEditOnOff.Size = New System.Drawing.Size(279, 26)
        Me.mnuPopUpEditOnOff.Text = "Edit On/Off"
        '
        'CtrlNetSlide1
        '
        Me.CtrlNetSlide1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlide1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtrlNetSlide1.Enabled = False
        Me.CtrlNetSlide1.FileName = Nothing
        Me.CtrlNetSlide1.Location = New System.Drawing.Point(0, 0)
        Me.CtrlNetSlide1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CtrlNetSlide1.Name = "CtrlNetSlide1"
        Me.CtrlNetSlide1.profilLage = CType(0, Short)
        Me.CtrlNetSlide1.Size = New System.Drawing.Size(26, 458)
        Me.CtrlNetSlide1.TabIndex = 32
        Me.CtrlNetSlide1.TabStop = False
        '
        'SplitMain
        '
        Me.SplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitMain.Location = New System.Drawing.Point(0, 28)
        Me.SplitMain.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitMain.Name = "SplitMain"
        '
        'SplitMain.Panel1
        '
        Me.SplitMain.Panel1.Controls.Add(Me.grid)
        '
        'SplitMain.Panel2
        '
        Me.SplitMain.Panel2.Controls.Add(Me.CtrlNetSlide1)
        Me.SplitMain.Size = New System.Drawing.Size(663, 458)
        Me.SplitMain.SplitterDistance = 634
        Me.SplitMain.SplitterWidth = 3
        Me.SplitMain.TabIndex = 34
        Me.SplitMain.TabStop = False
        '
        'grid
        '
        Me.grid.Caption = "Caption"
        Me.grid.ContextMenuStrip = Me.mnuGridKopfContext
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 0)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = CType(1, C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum)
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(634, 458)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 509)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(663, 65)
        Me.Panel1.TabIndex = 31
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 486)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(663, 23)
        Me.lblSPS.TabIndex = 35
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'frmFarbKorrektur
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 574)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmFarbKorrektur"
        Me.Text = "Farbkorrektur"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.mnuGridKopfContext.ResumeLayout(False)
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuInsAllProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuProfilListe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBearbeitungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGridKopfContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CtrlNetSlide1 As projNetSlide.ctrlNetSlide
    Friend WithEvents SplitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents mnuNeueFarbe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoescheZeile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditBezeichnung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpNeueFarbe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpEditOnOff As System.Windows.Forms.ToolStripMenuItem
End Class
