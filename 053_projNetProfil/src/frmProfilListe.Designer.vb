<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfilListe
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProfilListe))
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuKopfdaten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBearbeitungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFarben = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStahlkorrektur = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSuche = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTextSuche = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuLoescheFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitMain = New System.Windows.Forms.SplitContainer()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuGridContext = New System.Windows.Forms.ContextMenuStrip()
        Me.mnuNeuesProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLöscheProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenameProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenameHersteller = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopiere = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelCalcProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelCalcAlleProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelOrganizeProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMacroeditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.CtrlNetSlide1 = New projNetSlide.ctrlNetSlide()
        Me.tmrRefresh = New System.Windows.Forms.Timer()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip()
        Me.MenuStrip.SuspendLayout()
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuGridContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 23)
        Me.mnuExit.Text = "Ende"
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuKopfdaten, Me.mnuBearbeitungen, Me.mnuEditFarben, Me.mnuStahlkorrektur, Me.mnuRefresh, Me.mnuEditOnOff, Me.mnuSuche, Me.mnuTextSuche, Me.mnuLoescheFilter, Me.mnuSave, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(787, 27)
        Me.MenuStrip.TabIndex = 22
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuKopfdaten
        '
        Me.mnuKopfdaten.AccessibleName = "ProfildatenEditKopf"
        Me.mnuKopfdaten.Name = "mnuKopfdaten"
        Me.mnuKopfdaten.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuKopfdaten.Size = New System.Drawing.Size(74, 23)
        Me.mnuKopfdaten.Text = "Kopfdaten"
        '
        'mnuBearbeitungen
        '
        Me.mnuBearbeitungen.AccessibleName = "ProfildatenEditBearb"
        Me.mnuBearbeitungen.Name = "mnuBearbeitungen"
        Me.mnuBearbeitungen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.mnuBearbeitungen.Size = New System.Drawing.Size(96, 23)
        Me.mnuBearbeitungen.Text = "Bearbeitungen"
        '
        'mnuEditFarben
        '
        Me.mnuEditFarben.AccessibleName = "ProfildatenEditFarbe"
        Me.mnuEditFarben.Name = "mnuEditFarben"
        Me.mnuEditFarben.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuEditFarben.Size = New System.Drawing.Size(55, 23)
        Me.mnuEditFarben.Text = "Farben"
        '
        'mnuStahlkorrektur
        '
        Me.mnuStahlkorrektur.AccessibleName = "ProfildatenStahl"
        Me.mnuStahlkorrektur.Name = "mnuStahlkorrektur"
        Me.mnuStahlkorrektur.Size = New System.Drawing.Size(93, 23)
        Me.mnuStahlkorrektur.Text = "Stahlkorrektur"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.AccessibleName = "refresh"
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuRefresh.Size = New System.Drawing.Size(58, 23)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuEditOnOff
        '
        Me.mnuEditOnOff.Name = "mnuEditOnOff"
        Me.mnuEditOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEditOnOff.Size = New System.Drawing.Size(80, 23)
        Me.mnuEditOnOff.Text = "Edit On/Off"
        '
        'mnuSuche
        '
        Me.mnuSuche.AccessibleName = "Suche"
        Me.mnuSuche.Name = "mnuSuche"
        Me.mnuSuche.Size = New System.Drawing.Size(54, 23)
        Me.mnuSuche.Text = "Suche:"
        '
        'mnuTextSuche
        '
        Me.mnuTextSuche.Name = "mnuTextSuche"
        Me.mnuTextSuche.Size = New System.Drawing.Size(76, 23)
        '
        'mnuLoescheFilter
        '
        Me.mnuLoescheFilter.AccessibleName = "LoescheFilter"
        Me.mnuLoescheFilter.Name = "mnuLoescheFilter"
        Me.mnuLoescheFilter.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuLoescheFilter.Size = New System.Drawing.Size(85, 23)
        Me.mnuLoescheFilter.Text = "Lösche Filter"
        '
        'mnuSave
        '
        Me.mnuSave.AccessibleName = "Save"
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(43, 23)
        Me.mnuSave.Text = "Save"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 622)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(787, 65)
        Me.Panel1.TabIndex = 21
        '
        'SplitMain
        '
        Me.SplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitMain.Location = New System.Drawing.Point(0, 27)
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
        Me.SplitMain.Size = New System.Drawing.Size(787, 572)
        Me.SplitMain.SplitterDistance = 758
        Me.SplitMain.SplitterWidth = 3
        Me.SplitMain.TabIndex = 34
        Me.SplitMain.TabStop = False
        '
        'grid
        '
        Me.grid.Caption = "Caption"
        Me.grid.ContextMenuStrip = Me.mnuGridContext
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
        Me.grid.Size = New System.Drawing.Size(758, 572)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'mnuGridContext
        '
        Me.mnuGridContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuGridContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNeuesProfil, Me.mnuLöscheProfil, Me.mnuRenameProfil, Me.mnuRenameHersteller, Me.mnuKopiere, Me.mnuExport, Me.mnuImport, Me.mnuFormel, Me.mnuMacroeditor, Me.mnuPopUpEditOnOff})
        Me.mnuGridContext.Name = "mnuGridContext"
        Me.mnuGridContext.Size = New System.Drawing.Size(167, 224)
        '
        'mnuNeuesProfil
        '
        Me.mnuNeuesProfil.AccessibleName = "NeuesProfil"
        Me.mnuNeuesProfil.Name = "mnuNeuesProfil"
        Me.mnuNeuesProfil.Size = New System.Drawing.Size(166, 22)
        Me.mnuNeuesProfil.Text = "Neues Profil"
        '
        'mnuLöscheProfil
        '
        Me.mnuLöscheProfil.AccessibleName = "DeleteRow"
        Me.mnuLöscheProfil.Name = "mnuLöscheProfil"
        Me.mnuLöscheProfil.Size = New System.Drawing.Size(166, 22)
        Me.mnuLöscheProfil.Text = "Lösche Profil"
        '
        'mnuRenameProfil
        '
        Me.mnuRenameProfil.AccessibleName = "Rename"
        Me.mnuRenameProfil.Name = "mnuRenameProfil"
        Me.mnuRenameProfil.Size = New System.Drawing.Size(166, 22)
        Me.mnuRenameProfil.Text = "Rename Profil"
        '
        'mnuRenameHersteller
        '
        Me.mnuRenameHersteller.AccessibleName = "EditRow"
        Me.mnuRenameHersteller.Name = "mnuRenameHersteller"
        Me.mnuRenameHersteller.Size = New System.Drawing.Size(166, 22)
        Me.mnuRenameHersteller.Text = "Editiere Hersteller"
        '
        'mnuKopiere
        '
        Me.mnuKopiere.AccessibleName = "FileCopy"
        Me.mnuKopiere.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyKopfBearb, Me.mnuCopyKopf, Me.mnuCopyBearb})
        Me.mnuKopiere.Name = "mnuKopiere"
        Me.mnuKopiere.Size = New System.Drawing.Size(166, 22)
        Me.mnuKopiere.Text = "Kopiere"
        '
        'mnuCopyKopfBearb
        '
        Me.mnuCopyKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuCopyKopfBearb.Image = CType(resources.GetObject("mnuCopyKopfBearb.Image"), System.Drawing.Image)
        Me.mnuCopyKopfBearb.Name = "mnuCopyKopfBearb"
        Me.mnuCopyKopfBearb.Size = New System.Drawing.Size(214, 22)
        Me.mnuCopyKopfBearb.Text = "Kopf- / Bearbeitungsdaten"
        '
        'mnuCopyKopf
        '
        Me.mnuCopyKopf.AccessibleName = "Kopf"
        Me.mnuCopyKopf.Image = CType(resources.GetObject("mnuCopyKopf.Image"), System.Drawing.Image)
        Me.mnuCopyKopf.Name = "mnuCopyKopf"
        Me.mnuCopyKopf.Size = New System.Drawing.Size(214, 22)
        Me.mnuCopyKopf.Text = "Kopfdaten"
        '
        'mnuCopyBearb
        '
        Me.mnuCopyBearb.AccessibleName = "Bearb"
        Me.mnuCopyBearb.Image = CType(resources.GetObject("mnuCopyBearb.Image"), System.Drawing.Image)
        Me.mnuCopyBearb.Name = "mnuCopyBearb"
        Me.mnuCopyBearb.Size = New System.Drawing.Size(214, 22)
        Me.mnuCopyBearb.Text = "Bearbeitungsdaten"
        '
        'mnuExport
        '
        Me.mnuExport.AccessibleName = "ExportData"
        Me.mnuExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportKopfBearb, Me.mnuExportKopf, Me.mnuExportBearb})
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(166, 22)
        Me.mnuExport.Text = "Export"
        '
        'mnuExportKopfBearb
        '
        Me.mnuExportKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuExportKopfBearb.Image = CType(resources.GetObject("mnuExportKopfBearb.Image"), System.Drawing.Image)
        Me.mnuExportKopfBearb.Name = "mnuExportKopfBearb"
        Me.mnuExportKopfBearb.Size = New System.Drawing.Size(214, 22)
        Me.mnuExportKopfBearb.Text = "Kopf- / Bearbeitungsdaten"
        '
        'mnuExportKopf
        '
        Me.mnuExportKopf.AccessibleName = "Kopf"
        Me.mnuExportKopf.Image = CType(resources.GetObject("mnuExportKopf.Image"), System.Drawing.Image)
        Me.mnuExportKopf.Name = "mnuExportKopf"
        Me.mnuExportKopf.Size = New System.Drawing.Size(214, 22)
        Me.mnuExportKopf.Text = "Kopfdaten"
        '
        'mnuExportBearb
        '
        Me.mnuExportBearb.AccessibleName = "Bearb"
        Me.mnuExportBearb.Image = CType(resources.GetObject("mnuExportBearb.Image"), System.Drawing.Image)
        Me.mnuExportBearb.Name = "mnuExportBearb"
        Me.mnuExportBearb.Size = New System.Drawing.Size(214, 22)
        Me.mnuExportBearb.Text = "Bearbeitungsdaten"
        '
        'mnuImport
        '
        Me.mnuImport.AccessibleName = "ImportData"
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(166, 22)
        Me.mnuImport.Text = "Import"
        '
        'mnuFormel
        '
        Me.mnuFormel.AccessibleName = "Formel"
        Me.mnuFormel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFormelCalcProfil, Me.mnuFormelCalcAlleProfile, Me.mnuFormelOrganizeProfil})
        Me.mnuFormel.Name = "mnuFormel"
        Me.mnuFormel.Size = New System.Drawing.Size(166, 22)
        Me.mnuFormel.Text = "Formel"
        '
        'mnuFormelCalcProfil
        '
        Me.mnuFormelCalcProfil.AccessibleName = "CalcProfil"
        Me.mnuFormelCalcProfil.Image = My.Resources.Resources.CalcProfil
        Me.mnuFormelCalcProfil.Name = "mnuFormelCalcProfil"
        Me.mnuFormelCalcProfil.Size = New System.Drawing.Size(183, 22)
        Me.mnuFormelCalcProfil.Text = "Kalkuliere Profil"
        '
        'mnuFormelCalcAlleProfile
        '
        Me.mnuFormelCalcAlleProfile.AccessibleName = "CalcAllProfil"
        Me.mnuFormelCalcAlleProfile.Image = My.Resources.Resources.CalcAllProfil
        Me.mnuFormelCalcAlleProfile.Name = "mnuFormelCalcAlleProfile"
        Me.mnuFormelCalcAlleProfile.Size = New System.Drawing.Size(183, 22)
        Me.mnuFormelCalcAlleProfile.Text = "Kalkuliere alle Profile"
        '
        'mnuFormelOrganizeProfil
        '
        Me.mnuFormelOrganizeProfil.AccessibleName = "Organize"
        Me.mnuFormelOrganizeProfil.Image = My.Resources.Resources.Organize
        Me.mnuFormelOrganizeProfil.Name = "mnuFormelOrganizeProfil"
        Me.mnuFormelOrganizeProfil.Size = New System.Drawing.Size(183, 22)
        Me.mnuFormelOrganizeProfil.Text = "Organize"
        '
        'mnuMacroeditor
        '
        Me.mnuMacroeditor.AccessibleName = "MacroEdit"
        Me.mnuMacroeditor.Name = "mnuMacroeditor"
        Me.mnuMacroeditor.Size = New System.Drawing.Size(166, 22)
        Me.mnuMacroeditor.Text = "Macroeditor"
        '
        'mnuPopUpEditOnOff
        '
        Me.mnuPopUpEditOnOff.Name = "mnuPopUpEditOnOff"
        Me.mnuPopUpEditOnOff.Size = New System.Drawing.Size(166, 22)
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
        Me.CtrlNetSlide1.Size = New System.Drawing.Size(26, 572)
        Me.CtrlNetSlide1.TabIndex = 30
        Me.CtrlNetSlide1.TabStop = False
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 1000
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 599)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(787, 23)
        Me.lblSPS.TabIndex = 35
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'frmProfilListe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(787, 687)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmProfilListe"
        Me.Text = "ProfilListe"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuGridContext.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents Panel1 As Panel
    Friend WithEvents mnuSave As ToolStripMenuItem
    Friend WithEvents mnuKopfdaten As ToolStripMenuItem
    Friend WithEvents mnuBearbeitungen As ToolStripMenuItem
    Friend WithEvents SplitMain As SplitContainer
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents CtrlNetSlide1 As projNetSlide.ctrlNetSlide
    Friend WithEvents mnuGridContext As ContextMenuStrip
    Friend WithEvents mnuNeuesProfil As ToolStripMenuItem
    Friend WithEvents mnuRenameHersteller As ToolStripMenuItem
    Friend WithEvents mnuImport As ToolStripMenuItem
    Friend WithEvents mnuExport As ToolStripMenuItem
    Friend WithEvents mnuLöscheProfil As ToolStripMenuItem
    Friend WithEvents mnuExportKopfBearb As ToolStripMenuItem
    Friend WithEvents mnuExportKopf As ToolStripMenuItem
    Friend WithEvents mnuExportBearb As ToolStripMenuItem
    Friend WithEvents tmrRefresh As Timer
    Friend WithEvents mnuRefresh As ToolStripMenuItem
    Private WithEvents lblSPS As Label
    Friend WithEvents mnuEditFarben As ToolStripMenuItem
    Friend WithEvents mnuKopiere As ToolStripMenuItem
    Friend WithEvents mnuCopyKopf As ToolStripMenuItem
    Friend WithEvents mnuCopyBearb As ToolStripMenuItem
    Friend WithEvents mnuCopyKopfBearb As ToolStripMenuItem
    Friend WithEvents mnuFormel As ToolStripMenuItem
    Friend WithEvents mnuFormelCalcProfil As ToolStripMenuItem
    Friend WithEvents mnuFormelCalcAlleProfile As ToolStripMenuItem
    Friend WithEvents mnuFormelOrganizeProfil As ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As ToolStripMenuItem
    Friend WithEvents mnuRenameProfil As ToolStripMenuItem
    Friend WithEvents mnuMacroeditor As ToolStripMenuItem
    Friend WithEvents mnuPopUpEditOnOff As ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents mnuSuche As ToolStripMenuItem
    Friend WithEvents mnuTextSuche As ToolStripTextBox
    Friend WithEvents mnuLoescheFilter As ToolStripMenuItem
    Friend WithEvents mnuStahlkorrektur As ToolStripMenuItem
End Class
