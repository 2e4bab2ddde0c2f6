<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKopfdaten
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKopfdaten))
        Me.mnuProfilListe = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBearbeitungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuEditFarben = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStahlkorrektur = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitMain = New System.Windows.Forms.SplitContainer()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuGridKopfContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyKopfWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelDeleteCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelDeleteKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelCalcWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelCalcKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFormelOrganize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelEinfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportExtern = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportKopfWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportGridKopfKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportGridKopfKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportGridKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.CtrlNetSlide1 = New projNetSlide.ctrlNetSlide()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip.SuspendLayout()
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuGridKopfContext.SuspendLayout()
        Me.SuspendLayout()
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
        'mnuSave
        '
        Me.mnuSave.AccessibleName = "Save"
        Me.mnuSave.Image = My.Resources.Resources.SaveData
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(63, 24)
        Me.mnuSave.Text = "Save"
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProfilListe, Me.mnuBearbeitungen, Me.mnuEditFarben, Me.mnuStahlkorrektur, Me.mnuEditOnOff, Me.mnuSave, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(752, 28)
        Me.MenuStrip.TabIndex = 26
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuEditFarben
        '
        Me.mnuEditFarben.AccessibleName = "ProfildatenEditFarbe"
        Me.mnuEditFarben.Image = My.Resources.Resources.ProfildatenEditFarbe
        Me.mnuEditFarben.Name = "mnuEditFarben"
        Me.mnuEditFarben.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuEditFarben.Size = New System.Drawing.Size(75, 24)
        Me.mnuEditFarben.Text = "Farben"
        '
        'mnuStahlkorrektur
        '
        Me.mnuStahlkorrektur.AccessibleName = "ProfildatenStahl"
        Me.mnuStahlkorrektur.Image = My.Resources.Resources.ProfildatenStahl
        Me.mnuStahlkorrektur.Name = "mnuStahlkorrektur"
        Me.mnuStahlkorrektur.Size = New System.Drawing.Size(113, 24)
        Me.mnuStahlkorrektur.Text = "Stahlkorrektur"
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
        Me.mnuExit.Size = New System.Drawing.Size(65, 24)
        Me.mnuExit.Text = "Ende"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 490)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(752, 65)
        Me.Panel1.TabIndex = 25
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
        Me.SplitMain.Size = New System.Drawing.Size(752, 439)
        Me.SplitMain.SplitterDistance = 638
        Me.SplitMain.SplitterWidth = 3
        Me.SplitMain.TabIndex = 30
        Me.SplitMain.TabStop = False
        '
        'grid
        '
        Me.grid.Caption = "Caption"
        Me.grid.ContextMenuStrip = Me.mnuGridKopfContext
        Me.grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted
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
        Me.grid.Size = New System.Drawing.Size(638, 439)
        Me.grid.TabIndex = 0
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'mnuGridKopfContext
        '
        Me.mnuGridKopfContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuGridKopfContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuFormel, Me.mnuExportExtern, Me.mnuImport, Me.mnuPopUpEditOnOff})
        Me.mnuGridKopfContext.Name = "mnuGridContext"
        Me.mnuGridKopfContext.Size = New System.Drawing.Size(140, 134)
        '
        'mnuCopy
        '
        Me.mnuCopy.AccessibleName = "FileCopy"
        Me.mnuCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyKopfWert, Me.mnuCopyKopfBearb, Me.mnuCopyKopf, Me.mnuCopyBearb})
        Me.mnuCopy.Image = My.Resources.Resources.FileCopy
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(139, 26)
        Me.mnuCopy.Text = "Kopiere "
        '
        'mnuCopyKopfWert
        '
        Me.mnuCopyKopfWert.AccessibleName = "Wert"
        Me.mnuCopyKopfWert.Image = My.Resources.Resources.Wert
        Me.mnuCopyKopfWert.Name = "mnuCopyKopfWert"
        Me.mnuCopyKopfWert.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyKopfWert.Text = "Wert"
        '
        'mnuCopyKopfBearb
        '
        Me.mnuCopyKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuCopyKopfBearb.Image = My.Resources.Resources.KopfBearb
        Me.mnuCopyKopfBearb.Name = "mnuCopyKopfBearb"
        Me.mnuCopyKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyKopfBearb.Text = "Alle Kopf- / Bearbeitungsdaten"
        '
        'mnuCopyKopf
        '
        Me.mnuCopyKopf.AccessibleName = "Kopf"
        Me.mnuCopyKopf.Image = My.Resources.Resources.Kopf
        Me.mnuCopyKopf.Name = "mnuCopyKopf"
        Me.mnuCopyKopf.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyKopf.Text = "Alle Kopfdaten"
        '
        'mnuCopyBearb
        '
        Me.mnuCopyBearb.AccessibleName = "Bearb"
        Me.mnuCopyBearb.Image = My.Resources.Resources.Bearb
        Me.mnuCopyBearb.Name = "mnuCopyBearb"
        Me.mnuCopyBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyBearb.Text = "Alle Bearbeitungsdaten"
        '
        'mnuFormel
        '
        Me.mnuFormel.AccessibleName = "Formel"
        Me.mnuFormel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFormelEdit, Me.mnuFormelDelete, Me.mnuFormelCalc, Me.mnuFormelOrganize, Me.mnuPopUpKopfFormelKopieren, Me.mnuPopUpKopfFormelEinfuegen})
        Me.mnuFormel.Image = My.Resources.Resources.Formel
        Me.mnuFormel.Name = "mnuFormel"
        Me.mnuFormel.Size = New System.Drawing.Size(139, 26)
        Me.mnuFormel.Text = "Formel"
        '
        'mnuFormelEdit
        '
        Me.mnuFormelEdit.AccessibleName = "EditRow"
        Me.mnuFormelEdit.Image = My.Resources.Resources.EditRow
        Me.mnuFormelEdit.Name = "mnuFormelEdit"
        Me.mnuFormelEdit.Size = New System.Drawing.Size(125, 22)
        Me.mnuFormelEdit.Text = "Edit"
        '
        'mnuFormelDelete
        '
        Me.mnuFormelDelete.AccessibleName = "DeleteRow"
        Me.mnuFormelDelete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFormelDeleteCell, Me.mnuFormelDeleteKopf})
        Me.mnuFormelDelete.Image = My.Resources.Resources.DeleteRow
        Me.mnuFormelDelete.Name = "mnuFormelDelete"
        Me.mnuFormelDelete.Size = New System.Drawing.Size(125, 22)
        Me.mnuFormelDelete.Text = "Delete"
        '
        'mnuFormelDeleteCell
        '
        Me.mnuFormelDeleteCell.AccessibleName = "Zelle"
        Me.mnuFormelDeleteCell.Image = My.Resources.Resources.Zelle
        Me.mnuFormelDeleteCell.Name = "mnuFormelDeleteCell"
        Me.mnuFormelDeleteCell.Size = New System.Drawing.Size(164, 22)
        Me.mnuFormelDeleteCell.Text = "Zellformel"
        '
        'mnuFormelDeleteKopf
        '
        Me.mnuFormelDeleteKopf.AccessibleName = "Kopf"
        Me.mnuFormelDeleteKopf.Image = My.Resources.Resources.Kopf
        Me.mnuFormelDeleteKopf.Name = "mnuFormelDeleteKopf"
        Me.mnuFormelDeleteKopf.Size = New System.Drawing.Size(164, 22)
        Me.mnuFormelDeleteKopf.Text = "Alle Kopfformeln"
        '
        'mnuFormelCalc
        '
        Me.mnuFormelCalc.AccessibleName = "Calculator"
        Me.mnuFormelCalc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFormelCalcWert, Me.mnuFormelCalcKopf})
        Me.mnuFormelCalc.Image = My.Resources.Resources.Calculator
        Me.mnuFormelCalc.Name = "mnuFormelCalc"
        Me.mnuFormelCalc.Size = New System.Drawing.Size(125, 22)
        Me.mnuFormelCalc.Text = "Kalkuliere"
        '
        'mnuFormelCalcWert
        '
        Me.mnuFormelCalcWert.AccessibleName = "Wert"
        Me.mnuFormelCalcWert.Image = My.Resources.Resources.Wert
        Me.mnuFormelCalcWert.Name = "mnuFormelCalcWert"
        Me.mnuFormelCalcWert.Size = New System.Drawing.Size(99, 22)
        Me.mnuFormelCalcWert.Text = "Wert"
        '
        'mnuFormelCalcKopf
        '
        Me.mnuFormelCalcKopf.AccessibleName = "Kopf"
        Me.mnuFormelCalcKopf.Image = My.Resources.Resources.Kopf
        Me.mnuFormelCalcKopf.Name = "mnuFormelCalcKopf"
        Me.mnuFormelCalcKopf.Size = New System.Drawing.Size(99, 22)
        Me.mnuFormelCalcKopf.Text = "Kopf"
        '
        'mnuFormelOrganize
        '
        Me.mnuFormelOrganize.AccessibleName = "Organize"
        Me.mnuFormelOrganize.Image = My.Resources.Resources.Organize
        Me.mnuFormelOrganize.Name = "mnuFormelOrganize"
        Me.mnuFormelOrganize.Size = New System.Drawing.Size(125, 22)
        Me.mnuFormelOrganize.Text = "Organize"
        '
        'mnuPopUpKopfFormelKopieren
        '
        Me.mnuPopUpKopfFormelKopieren.AccessibleName = "FileCopy"
        Me.mnuPopUpKopfFormelKopieren.Image = My.Resources.Resources.FileCopy
        Me.mnuPopUpKopfFormelKopieren.Name = "mnuPopUpKopfFormelKopieren"
        Me.mnuPopUpKopfFormelKopieren.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelKopieren.Text = "Kopieren"
        '
        'mnuPopUpKopfFormelEinfuegen
        '
        Me.mnuPopUpKopfFormelEinfuegen.AccessibleName = "Einfuegen"
        Me.mnuPopUpKopfFormelEinfuegen.Image = My.Resources.Resources.Einfuegen
        Me.mnuPopUpKopfFormelEinfuegen.Name = "mnuPopUpKopfFormelEinfuegen"
        Me.mnuPopUpKopfFormelEinfuegen.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelEinfuegen.Text = "Einfügen"
        '
        'mnuExportExtern
        '
        Me.mnuExportExtern.AccessibleName = "ExportData"
        Me.mnuExportExtern.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportKopfWert, Me.mnuExportGridKopfKopfBearb, Me.mnuExportGridKopfKopf, Me.mnuExportGridKopfBearb})
        Me.mnuExportExtern.Image = My.Resources.Resources.ExportData
        Me.mnuExportExtern.Name = "mnuExportExtern"
        Me.mnuExportExtern.Size = New System.Drawing.Size(139, 26)
        Me.mnuExportExtern.Text = "Export"
        '
        'mnuExportKopfWert
        '
        Me.mnuExportKopfWert.AccessibleName = "Wert"
        Me.mnuExportKopfWert.Image = My.Resources.Resources.Wert
        Me.mnuExportKopfWert.Name = "mnuExportKopfWert"
        Me.mnuExportKopfWert.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportKopfWert.Text = "Wert"
        '
        'mnuExportGridKopfKopfBearb
        '
        Me.mnuExportGridKopfKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuExportGridKopfKopfBearb.Image = My.Resources.Resources.KopfBearb
        Me.mnuExportGridKopfKopfBearb.Name = "mnuExportGridKopfKopfBearb"
        Me.mnuExportGridKopfKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportGridKopfKopfBearb.Text = "Alle Kopf- / Bearbeitungsdaten"
        '
        'mnuExportGridKopfKopf
        '
        Me.mnuExportGridKopfKopf.AccessibleName = "Kopf"
        Me.mnuExportGridKopfKopf.Image = My.Resources.Resources.Kopf
        Me.mnuExportGridKopfKopf.Name = "mnuExportGridKopfKopf"
        Me.mnuExportGridKopfKopf.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportGridKopfKopf.Text = "Alle Kopfdaten"
        '
        'mnuExportGridKopfBearb
        '
        Me.mnuExportGridKopfBearb.AccessibleName = "Bearb"
        Me.mnuExportGridKopfBearb.Image = My.Resources.Resources.Bearb
        Me.mnuExportGridKopfBearb.Name = "mnuExportGridKopfBearb"
        Me.mnuExportGridKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportGridKopfBearb.Text = "Alle Bearbeitungsdaten"
        '
        'mnuImport
        '
        Me.mnuImport.AccessibleName = "ImportData"
        Me.mnuImport.Image = My.Resources.Resources.ImportData
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(139, 26)
        Me.mnuImport.Text = "Import"
        '
        'mnuPopUpEditOnOff
        '
        Me.mnuPopUpEditOnOff.Name = "mnuPopUpEditOnOff"
        Me.mnuPopUpEditOnOff.Size = New System.Drawing.Size(139, 26)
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
        Me.CtrlNetSlide1.Size = New System.Drawing.Size(111, 439)
        Me.CtrlNetSlide1.TabIndex = 32
        Me.CtrlNetSlide1.TabStop = False
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 467)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(752, 23)
        Me.lblSPS.TabIndex = 31
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'frmKopfdaten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 555)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmKopfdaten"
        Me.Text = "Kopfdaten"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuGridKopfContext.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuProfilListe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBearbeitungen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SplitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents CtrlNetSlide1 As projNetSlide.ctrlNetSlide
    Friend WithEvents mnuGridKopfContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuExportExtern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportKopfWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportGridKopfKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportGridKopfKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportGridKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents mnuEditFarben As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyKopfWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyKopfBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyBearb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelCalc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelCalcWert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelCalcKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelDeleteCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelDeleteKopf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFormelOrganize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStahlkorrektur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelKopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpKopfFormelEinfuegen As System.Windows.Forms.ToolStripMenuItem
End Class
