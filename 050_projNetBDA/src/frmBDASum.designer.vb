Partial Class frmBDASum
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBDASum))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintChart = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintFormular = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintUebersicht = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintMeldungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintProduktionszeiten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrintProduktionszahlen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProduktionsanzeige = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeProduktionszahlen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeGroupJob = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeGroupProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeGroupColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeTeilezahlen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeileanzeigeGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeileanzeigeGroupJob = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeileanzeigeGroupProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeileanzeigeGroupColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeileanzeigeGroupCommission = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTeileanzeigeGroupDesignation = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeBearbeitungszahlen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProdanzeigeWartungszahlen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMeldungenSummiert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportToExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportToMDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitMain = New System.Windows.Forms.SplitContainer()
        Me.SplitProdzahlen = New System.Windows.Forms.SplitContainer()
        Me.SplitAuswahl = New System.Windows.Forms.SplitContainer()
        Me.cboWahl = New System.Windows.Forms.ComboBox()
        Me.cboArea = New System.Windows.Forms.ComboBox()
        Me.lblArea = New System.Windows.Forms.Label()
        Me.cboMachine = New System.Windows.Forms.ComboBox()
        Me.lblMaschine = New System.Windows.Forms.Label()
        Me.cboSchicht = New System.Windows.Forms.ComboBox()
        Me.cboBediener = New System.Windows.Forms.ComboBox()
        Me.lblSchicht = New System.Windows.Forms.Label()
        Me.lblBediener = New System.Windows.Forms.Label()
        Me.lblDatum = New System.Windows.Forms.Label()
        Me.gAllg = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.SplitMeldungen = New System.Windows.Forms.SplitContainer()
        Me.SplitTopLeft = New System.Windows.Forms.SplitContainer()
        Me.gMeld = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gProdStat = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.SplitProduktionzeiten = New System.Windows.Forms.SplitContainer()
        Me.gPieceReady = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gTool = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gToollist = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gProd = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.c1Chart1 = New C1.Win.C1Chart.C1Chart()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.C1SuperTooltip1 = New C1.Win.C1SuperTooltip.C1SuperTooltip(Me.components)
        Me.mnuContextChart = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Scale11ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale15ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale110ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale120ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale150ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale1100ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        CType(Me.SplitProdzahlen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitProdzahlen.Panel1.SuspendLayout()
        Me.SplitProdzahlen.SuspendLayout()
        CType(Me.SplitAuswahl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitAuswahl.Panel1.SuspendLayout()
        Me.SplitAuswahl.Panel2.SuspendLayout()
        Me.SplitAuswahl.SuspendLayout()
        CType(Me.gAllg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitMeldungen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMeldungen.Panel1.SuspendLayout()
        Me.SplitMeldungen.Panel2.SuspendLayout()
        Me.SplitMeldungen.SuspendLayout()
        CType(Me.SplitTopLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitTopLeft.Panel1.SuspendLayout()
        Me.SplitTopLeft.Panel2.SuspendLayout()
        Me.SplitTopLeft.SuspendLayout()
        CType(Me.gMeld, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gProdStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitProduktionzeiten, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitProduktionzeiten.Panel1.SuspendLayout()
        Me.SplitProduktionzeiten.Panel2.SuspendLayout()
        Me.SplitProduktionzeiten.SuspendLayout()
        CType(Me.gPieceReady, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gTool, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gToollist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gProd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextChart.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint, Me.mnuRefresh, Me.mnuProduktionsanzeige, Me.mnuExport, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(908, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuPrint
        '
        Me.mnuPrint.AccessibleName = "Drucken"
        Me.mnuPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintChart, Me.mnuPrintFormular, Me.mnuPrintUebersicht, Me.mnuPrintMeldungen, Me.mnuPrintProduktionszeiten, Me.mnuPrintProduktionszahlen})
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(44, 20)
        Me.mnuPrint.Text = "Print"
        '
        'mnuPrintChart
        '
        Me.mnuPrintChart.AccessibleName = "Chart"
        Me.mnuPrintChart.Name = "mnuPrintChart"
        Me.mnuPrintChart.Size = New System.Drawing.Size(240, 22)
        Me.mnuPrintChart.Text = "Print Chart"
        '
        'mnuPrintFormular
        '
        Me.mnuPrintFormular.AccessibleName = "FormFilling"
        Me.mnuPrintFormular.Name = "mnuPrintFormular"
        Me.mnuPrintFormular.Size = New System.Drawing.Size(240, 22)
        Me.mnuPrintFormular.Text = "Print Formular"
        '
        'mnuPrintUebersicht
        '
        Me.mnuPrintUebersicht.AccessibleName = "ViewDetails"
        Me.mnuPrintUebersicht.Name = "mnuPrintUebersicht"
        Me.mnuPrintUebersicht.Size = New System.Drawing.Size(240, 22)
        Me.mnuPrintUebersicht.Text = "Print Tabelle Übersicht"
        '
        'mnuPrintMeldungen
        '
        Me.mnuPrintMeldungen.AccessibleName = "Meldungen"
        Me.mnuPrintMeldungen.Name = "mnuPrintMeldungen"
        Me.mnuPrintMeldungen.Size = New System.Drawing.Size(240, 22)
        Me.mnuPrintMeldungen.Text = "Print Tabelle Meldungen"
        '
        'mnuPrintProduktionszeiten
        '
        Me.mnuPrintProduktionszeiten.AccessibleName = "MaxTime"
        Me.mnuPrintProduktionszeiten.Name = "mnuPrintProduktionszeiten"
        Me.mnuPrintProduktionszeiten.Size = New System.Drawing.Size(240, 22)
        Me.mnuPrintProduktionszeiten.Text = "Print Tabelle Produktionszeiten"
        '
        'mnuPrintProduktionszahlen
        '
        Me.mnuPrintProduktionszahlen.AccessibleName = "MaxCounter"
        Me.mnuPrintProduktionszahlen.Name = "mnuPrintProduktionszahlen"
        Me.mnuPrintProduktionszahlen.Size = New System.Drawing.Size(240, 22)
        Me.mnuPrintProduktionszahlen.Text = "Print Tabelle Produktionszahlen"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.AccessibleName = "refresh"
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(58, 20)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuProduktionsanzeige
        '
        Me.mnuProduktionsanzeige.AccessibleName = "Produktionsdaten"
        Me.mnuProduktionsanzeige.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProdanzeigeProduktionszahlen, Me.mnuProdanzeigeTeilezahlen, Me.mnuProdanzeigeBearbeitungszahlen, Me.mnuProdanzeigeWartungszahlen, Me.mnuMeldungenSummiert})
        Me.mnuProduktionsanzeige.Name = "mnuProduktionsanzeige"
        Me.mnuProduktionsanzeige.Size = New System.Drawing.Size(123, 20)
        Me.mnuProduktionsanzeige.Text = "Produktionsanzeige"
        '
        'mnuProdanzeigeProduktionszahlen
        '
        Me.mnuProdanzeigeProduktionszahlen.AccessibleName = "ProduktionsdatenZahlen"
        Me.mnuProdanzeigeProduktionszahlen.Checked = Global.projNetBDA.My.MySettings.Default.SumViewProductionCounts
        Me.mnuProdanzeigeProduktionszahlen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProdanzeigeGroup})
        Me.mnuProdanzeigeProduktionszahlen.Name = "mnuProdanzeigeProduktionszahlen"
        Me.mnuProdanzeigeProduktionszahlen.Size = New System.Drawing.Size(189, 22)
        Me.mnuProdanzeigeProduktionszahlen.Text = "Produktionszahlen"
        '
        'mnuProdanzeigeGroup
        '
        Me.mnuProdanzeigeGroup.Checked = Global.projNetBDA.My.MySettings.Default.SumViewGroupedProduction
        Me.mnuProdanzeigeGroup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProdanzeigeGroupJob, Me.mnuProdanzeigeGroupProfile, Me.mnuProdanzeigeGroupColor})
        Me.mnuProdanzeigeGroup.Name = "mnuProdanzeigeGroup"
        Me.mnuProdanzeigeGroup.Size = New System.Drawing.Size(180, 22)
        Me.mnuProdanzeigeGroup.Text = "Group"
        '
        'mnuProdanzeigeGroupJob
        '
        Me.mnuProdanzeigeGroupJob.Checked = Global.projNetBDA.My.MySettings.Default.SumViewProductionGroupedByJob
        Me.mnuProdanzeigeGroupJob.Name = "mnuProdanzeigeGroupJob"
        Me.mnuProdanzeigeGroupJob.Size = New System.Drawing.Size(180, 22)
        Me.mnuProdanzeigeGroupJob.Text = "Job"
        '
        'mnuProdanzeigeGroupProfile
        '
        Me.mnuProdanzeigeGroupProfile.Checked = Global.projNetBDA.My.MySettings.Default.SumViewProductionGroupedByProfile
        Me.mnuProdanzeigeGroupProfile.Name = "mnuProdanzeigeGroupProfile"
        Me.mnuProdanzeigeGroupProfile.Size = New System.Drawing.Size(180, 22)
        Me.mnuProdanzeigeGroupProfile.Text = "Profile"
        '
        'mnuProdanzeigeGroupColor
        '
        Me.mnuProdanzeigeGroupColor.Checked = Global.projNetBDA.My.MySettings.Default.SumViewProductionGroupedByColor
        Me.mnuProdanzeigeGroupColor.Name = "mnuProdanzeigeGroupColor"
        Me.mnuProdanzeigeGroupColor.Size = New System.Drawing.Size(180, 22)
        Me.mnuProdanzeigeGroupColor.Text = "Color"
        '
        'mnuProdanzeigeTeilezahlen
        '
        Me.mnuProdanzeigeTeilezahlen.AccessibleName = "TeileZahlen"
        Me.mnuProdanzeigeTeilezahlen.Checked = Global.projNetBDA.My.MySettings.Default.SumViewPieceCounts
        Me.mnuProdanzeigeTeilezahlen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTeileanzeigeGroup})
        Me.mnuProdanzeigeTeilezahlen.Name = "mnuProdanzeigeTeilezahlen"
        Me.mnuProdanzeigeTeilezahlen.Size = New System.Drawing.Size(189, 22)
        Me.mnuProdanzeigeTeilezahlen.Text = "Teilezahlen"
        '
        'mnuTeileanzeigeGroup
        '
        Me.mnuTeileanzeigeGroup.Checked = Global.projNetBDA.My.MySettings.Default.SumViewGroupedPieces
        Me.mnuTeileanzeigeGroup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTeileanzeigeGroupJob, Me.mnuTeileanzeigeGroupProfil, Me.mnuTeileanzeigeGroupColor, Me.mnuTeileanzeigeGroupCommission, Me.mnuTeileanzeigeGroupDesignation})
        Me.mnuTeileanzeigeGroup.Name = "mnuTeileanzeigeGroup"
        Me.mnuTeileanzeigeGroup.Size = New System.Drawing.Size(180, 22)
        Me.mnuTeileanzeigeGroup.Text = "Group"
        '
        'mnuTeileanzeigeGroupJob
        '
        Me.mnuTeileanzeigeGroupJob.Checked = Global.projNetBDA.My.MySettings.Default.SumViewPiecesGroupedByJob
        Me.mnuTeileanzeigeGroupJob.Name = "mnuTeileanzeigeGroupJob"
        Me.mnuTeileanzeigeGroupJob.Size = New System.Drawing.Size(180, 22)
        Me.mnuTeileanzeigeGroupJob.Text = "Job"
        '
        'mnuTeileanzeigeGroupProfil
        '
        Me.mnuTeileanzeigeGroupProfil.Checked = Global.projNetBDA.My.MySettings.Default.SumViewPiecesGroupedByProfile
        Me.mnuTeileanzeigeGroupProfil.Name = "mnuTeileanzeigeGroupProfil"
        Me.mnuTeileanzeigeGroupProfil.Size = New System.Drawing.Size(180, 22)
        Me.mnuTeileanzeigeGroupProfil.Text = "Profile"
        '
        'mnuTeileanzeigeGroupColor
        '
        Me.mnuTeileanzeigeGroupColor.Checked = Global.projNetBDA.My.MySettings.Default.SumViewPiecesGroupedByColor
        Me.mnuTeileanzeigeGroupColor.Name = "mnuTeileanzeigeGroupColor"
        Me.mnuTeileanzeigeGroupColor.Size = New System.Drawing.Size(180, 22)
        Me.mnuTeileanzeigeGroupColor.Text = "Color"
        '
        'mnuTeileanzeigeGroupCommission
        '
        Me.mnuTeileanzeigeGroupCommission.Checked = Global.projNetBDA.My.MySettings.Default.SumViewPiecesGroupedByCommission
        Me.mnuTeileanzeigeGroupCommission.Name = "mnuTeileanzeigeGroupCommission"
        Me.mnuTeileanzeigeGroupCommission.Size = New System.Drawing.Size(180, 22)
        Me.mnuTeileanzeigeGroupCommission.Text = "Commission"
        '
        'mnuTeileanzeigeGroupDesignation
        '
        Me.mnuTeileanzeigeGroupDesignation.Checked = Global.projNetBDA.My.MySettings.Default.SumViewPiecesGroupedByDesignation
        Me.mnuTeileanzeigeGroupDesignation.Name = "mnuTeileanzeigeGroupDesignation"
        Me.mnuTeileanzeigeGroupDesignation.Size = New System.Drawing.Size(180, 22)
        Me.mnuTeileanzeigeGroupDesignation.Text = "Designation"
        '
        'mnuProdanzeigeBearbeitungszahlen
        '
        Me.mnuProdanzeigeBearbeitungszahlen.AccessibleName = "BearbeitungsZahlen"
        Me.mnuProdanzeigeBearbeitungszahlen.Checked = Global.projNetBDA.My.MySettings.Default.SumViewWordorderCounts
        Me.mnuProdanzeigeBearbeitungszahlen.Name = "mnuProdanzeigeBearbeitungszahlen"
        Me.mnuProdanzeigeBearbeitungszahlen.Size = New System.Drawing.Size(189, 22)
        Me.mnuProdanzeigeBearbeitungszahlen.Text = "Bearbeitungszahlen"
        '
        'mnuProdanzeigeWartungszahlen
        '
        Me.mnuProdanzeigeWartungszahlen.AccessibleName = "WartungsZahlen"
        Me.mnuProdanzeigeWartungszahlen.Checked = Global.projNetBDA.My.MySettings.Default.SumViewMaintenanceCounts
        Me.mnuProdanzeigeWartungszahlen.Name = "mnuProdanzeigeWartungszahlen"
        Me.mnuProdanzeigeWartungszahlen.Size = New System.Drawing.Size(189, 22)
        Me.mnuProdanzeigeWartungszahlen.Text = "Wartungszahlen"
        '
        'mnuMeldungenSummiert
        '
        Me.mnuMeldungenSummiert.AccessibleName = "MeldeSummen"
        Me.mnuMeldungenSummiert.Checked = Global.projNetBDA.My.MySettings.Default.SumViewSummedMessages
        Me.mnuMeldungenSummiert.Name = "mnuMeldungenSummiert"
        Me.mnuMeldungenSummiert.Size = New System.Drawing.Size(189, 22)
        Me.mnuMeldungenSummiert.Text = "Meldungen summiert"
        '
        'mnuExport
        '
        Me.mnuExport.AccessibleName = "ExportData1"
        Me.mnuExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportToExcel, Me.mnuExportToMDB})
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(52, 20)
        Me.mnuExport.Text = "Export"
        '
        'mnuExportToExcel
        '
        Me.mnuExportToExcel.AccessibleName = "Excel"
        Me.mnuExportToExcel.Name = "mnuExportToExcel"
        Me.mnuExportToExcel.Size = New System.Drawing.Size(114, 22)
        Me.mnuExportToExcel.Text = "to Excel"
        '
        'mnuExportToMDB
        '
        Me.mnuExportToMDB.AccessibleName = "Mdb"
        Me.mnuExportToMDB.Name = "mnuExportToMDB"
        Me.mnuExportToMDB.Size = New System.Drawing.Size(114, 22)
        Me.mnuExportToMDB.Text = "to MDB"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = "Exit"
        '
        'SplitMain
        '
        Me.SplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitMain.Location = New System.Drawing.Point(0, 24)
        Me.SplitMain.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitMain.Name = "SplitMain"
        '
        'SplitMain.Panel1
        '
        Me.SplitMain.Panel1.Controls.Add(Me.SplitProdzahlen)
        '
        'SplitMain.Panel2
        '
        Me.SplitMain.Panel2.Controls.Add(Me.SplitMeldungen)
        Me.SplitMain.Size = New System.Drawing.Size(908, 567)
        Me.SplitMain.SplitterDistance = 324
        Me.SplitMain.SplitterWidth = 3
        Me.SplitMain.TabIndex = 15
        '
        'SplitProdzahlen
        '
        Me.SplitProdzahlen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitProdzahlen.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitProdzahlen.Location = New System.Drawing.Point(0, 0)
        Me.SplitProdzahlen.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitProdzahlen.Name = "SplitProdzahlen"
        Me.SplitProdzahlen.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitProdzahlen.Panel1
        '
        Me.SplitProdzahlen.Panel1.Controls.Add(Me.SplitAuswahl)
        Me.SplitProdzahlen.Size = New System.Drawing.Size(324, 567)
        Me.SplitProdzahlen.SplitterDistance = 539
        Me.SplitProdzahlen.SplitterWidth = 3
        Me.SplitProdzahlen.TabIndex = 0
        '
        'SplitAuswahl
        '
        Me.SplitAuswahl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitAuswahl.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitAuswahl.Location = New System.Drawing.Point(0, 0)
        Me.SplitAuswahl.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitAuswahl.Name = "SplitAuswahl"
        Me.SplitAuswahl.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitAuswahl.Panel1
        '
        Me.SplitAuswahl.Panel1.Controls.Add(Me.cboWahl)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.cboArea)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.lblArea)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.cboMachine)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.lblMaschine)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.cboSchicht)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.cboBediener)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.lblSchicht)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.lblBediener)
        Me.SplitAuswahl.Panel1.Controls.Add(Me.lblDatum)
        '
        'SplitAuswahl.Panel2
        '
        Me.SplitAuswahl.Panel2.Controls.Add(Me.gAllg)
        Me.SplitAuswahl.Size = New System.Drawing.Size(324, 539)
        Me.SplitAuswahl.SplitterDistance = 171
        Me.SplitAuswahl.SplitterWidth = 3
        Me.SplitAuswahl.TabIndex = 0
        '
        'cboWahl
        '
        Me.cboWahl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboWahl.FormattingEnabled = True
        Me.cboWahl.Location = New System.Drawing.Point(76, 11)
        Me.cboWahl.Margin = New System.Windows.Forms.Padding(2)
        Me.cboWahl.Name = "cboWahl"
        Me.cboWahl.Size = New System.Drawing.Size(157, 25)
        Me.cboWahl.TabIndex = 16
        '
        'cboArea
        '
        Me.cboArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArea.FormattingEnabled = True
        Me.cboArea.Location = New System.Drawing.Point(76, 111)
        Me.cboArea.Margin = New System.Windows.Forms.Padding(2)
        Me.cboArea.Name = "cboArea"
        Me.cboArea.Size = New System.Drawing.Size(156, 21)
        Me.cboArea.TabIndex = 15
        '
        'lblArea
        '
        Me.lblArea.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblArea.Location = New System.Drawing.Point(2, 115)
        Me.lblArea.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblArea.Name = "lblArea"
        Me.lblArea.Size = New System.Drawing.Size(69, 16)
        Me.lblArea.TabIndex = 14
        Me.lblArea.Text = "Bereich:"
        Me.lblArea.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboMachine
        '
        Me.cboMachine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMachine.FormattingEnabled = True
        Me.cboMachine.Location = New System.Drawing.Point(76, 87)
        Me.cboMachine.Margin = New System.Windows.Forms.Padding(2)
        Me.cboMachine.Name = "cboMachine"
        Me.cboMachine.Size = New System.Drawing.Size(156, 21)
        Me.cboMachine.TabIndex = 13
        '
        'lblMaschine
        '
        Me.lblMaschine.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaschine.Location = New System.Drawing.Point(2, 90)
        Me.lblMaschine.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMaschine.Name = "lblMaschine"
        Me.lblMaschine.Size = New System.Drawing.Size(69, 16)
        Me.lblMaschine.TabIndex = 12
        Me.lblMaschine.Text = "Maschine:"
        Me.lblMaschine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSchicht
        '
        Me.cboSchicht.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSchicht.FormattingEnabled = True
        Me.cboSchicht.Location = New System.Drawing.Point(76, 63)
        Me.cboSchicht.Margin = New System.Windows.Forms.Padding(2)
        Me.cboSchicht.Name = "cboSchicht"
        Me.cboSchicht.Size = New System.Drawing.Size(156, 21)
        Me.cboSchicht.TabIndex = 11
        '
        'cboBediener
        '
        Me.cboBediener.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBediener.FormattingEnabled = True
        Me.cboBediener.Location = New System.Drawing.Point(76, 38)
        Me.cboBediener.Margin = New System.Windows.Forms.Padding(2)
        Me.cboBediener.Name = "cboBediener"
        Me.cboBediener.Size = New System.Drawing.Size(156, 21)
        Me.cboBediener.TabIndex = 10
        '
        'lblSchicht
        '
        Me.lblSchicht.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSchicht.Location = New System.Drawing.Point(9, 66)
        Me.lblSchicht.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSchicht.Name = "lblSchicht"
        Me.lblSchicht.Size = New System.Drawing.Size(62, 16)
        Me.lblSchicht.TabIndex = 9
        Me.lblSchicht.Text = "Schicht:"
        Me.lblSchicht.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBediener
        '
        Me.lblBediener.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBediener.Location = New System.Drawing.Point(1, 38)
        Me.lblBediener.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBediener.Name = "lblBediener"
        Me.lblBediener.Size = New System.Drawing.Size(70, 16)
        Me.lblBediener.TabIndex = 8
        Me.lblBediener.Text = "Bediener:"
        Me.lblBediener.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDatum
        '
        Me.lblDatum.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatum.Location = New System.Drawing.Point(14, 11)
        Me.lblDatum.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDatum.Name = "lblDatum"
        Me.lblDatum.Size = New System.Drawing.Size(58, 22)
        Me.lblDatum.TabIndex = 7
        Me.lblDatum.Text = "Datum:"
        Me.lblDatum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gAllg
        '
        Me.gAllg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gAllg.Caption = "Übersicht"
        Me.gAllg.CaptionHeight = 17
        Me.gAllg.ColumnHeaders = False
        Me.gAllg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gAllg.ExposeCellMode = C1.Win.C1TrueDBGrid.ExposeCellModeEnum.ScrollNever
        Me.gAllg.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Flat
        Me.gAllg.GroupByCaption = "Drag a column header here to group by that column"
        Me.gAllg.Images.Add(CType(resources.GetObject("gAllg.Images"), System.Drawing.Image))
        Me.gAllg.Location = New System.Drawing.Point(0, 0)
        Me.gAllg.Margin = New System.Windows.Forms.Padding(2)
        Me.gAllg.Name = "gAllg"
        Me.gAllg.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gAllg.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gAllg.PreviewInfo.ZoomFactor = 75.0R
        Me.gAllg.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gAllg.PrintInfo.MeasurementPrinterName = Nothing
        Me.gAllg.PrintInfo.PageSettings = CType(resources.GetObject("gAllg.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gAllg.RecordSelectors = False
        Me.gAllg.RowHeight = 20
        Me.gAllg.Size = New System.Drawing.Size(324, 365)
        Me.gAllg.TabIndex = 2
        Me.gAllg.Text = "C1TrueDBGrid1"
        Me.gAllg.UseCompatibleTextRendering = False
        Me.gAllg.PropBag = resources.GetString("gAllg.PropBag")
        '
        'SplitMeldungen
        '
        Me.SplitMeldungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMeldungen.Location = New System.Drawing.Point(0, 0)
        Me.SplitMeldungen.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitMeldungen.Name = "SplitMeldungen"
        Me.SplitMeldungen.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitMeldungen.Panel1
        '
        Me.SplitMeldungen.Panel1.Controls.Add(Me.SplitTopLeft)
        '
        'SplitMeldungen.Panel2
        '
        Me.SplitMeldungen.Panel2.Controls.Add(Me.SplitProduktionzeiten)
        Me.SplitMeldungen.Size = New System.Drawing.Size(581, 567)
        Me.SplitMeldungen.SplitterDistance = 145
        Me.SplitMeldungen.SplitterWidth = 3
        Me.SplitMeldungen.TabIndex = 0
        '
        'SplitTopLeft
        '
        Me.SplitTopLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitTopLeft.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitTopLeft.Location = New System.Drawing.Point(0, 0)
        Me.SplitTopLeft.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitTopLeft.Name = "SplitTopLeft"
        '
        'SplitTopLeft.Panel1
        '
        Me.SplitTopLeft.Panel1.Controls.Add(Me.gMeld)
        '
        'SplitTopLeft.Panel2
        '
        Me.SplitTopLeft.Panel2.Controls.Add(Me.gProdStat)
        Me.SplitTopLeft.Size = New System.Drawing.Size(581, 145)
        Me.SplitTopLeft.SplitterDistance = 431
        Me.SplitTopLeft.SplitterWidth = 3
        Me.SplitTopLeft.TabIndex = 0
        '
        'gMeld
        '
        Me.gMeld.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gMeld.Caption = "Meldungen"
        Me.gMeld.CaptionHeight = 17
        Me.gMeld.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gMeld.ExtendRightColumn = True
        Me.gMeld.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Flat
        Me.gMeld.GroupByCaption = "Drag a column header here to group by that column"
        Me.gMeld.Images.Add(CType(resources.GetObject("gMeld.Images"), System.Drawing.Image))
        Me.gMeld.Location = New System.Drawing.Point(0, 0)
        Me.gMeld.Margin = New System.Windows.Forms.Padding(2)
        Me.gMeld.Name = "gMeld"
        Me.gMeld.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gMeld.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gMeld.PreviewInfo.ZoomFactor = 75.0R
        Me.gMeld.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gMeld.PrintInfo.MeasurementPrinterName = Nothing
        Me.gMeld.PrintInfo.PageSettings = CType(resources.GetObject("gMeld.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gMeld.RecordSelectors = False
        Me.gMeld.RowHeight = 20
        Me.gMeld.Size = New System.Drawing.Size(431, 145)
        Me.gMeld.TabIndex = 4
        Me.gMeld.Text = "C1TrueDBGrid1"
        Me.gMeld.UseCompatibleTextRendering = False
        Me.gMeld.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Blue
        Me.gMeld.PropBag = resources.GetString("gMeld.PropBag")
        '
        'gProdStat
        '
        Me.gProdStat.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gProdStat.Caption = "Produktionszeiten"
        Me.gProdStat.CaptionHeight = 17
        Me.gProdStat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gProdStat.ExtendRightColumn = True
        Me.gProdStat.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Flat
        Me.gProdStat.GroupByCaption = "Drag a column header here to group by that column"
        Me.gProdStat.Images.Add(CType(resources.GetObject("gProdStat.Images"), System.Drawing.Image))
        Me.gProdStat.Location = New System.Drawing.Point(0, 0)
        Me.gProdStat.Margin = New System.Windows.Forms.Padding(2)
        Me.gProdStat.Name = "gProdStat"
        Me.gProdStat.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gProdStat.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gProdStat.PreviewInfo.ZoomFactor = 75.0R
        Me.gProdStat.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gProdStat.PrintInfo.MeasurementPrinterName = Nothing
        Me.gProdStat.PrintInfo.PageSettings = CType(resources.GetObject("gProdStat.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gProdStat.RecordSelectors = False
        Me.gProdStat.RowHeight = 20
        Me.gProdStat.Size = New System.Drawing.Size(147, 145)
        Me.gProdStat.TabIndex = 8
        Me.gProdStat.Text = "C1TrueDBGrid1"
        Me.gProdStat.UseCompatibleTextRendering = False
        Me.gProdStat.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Silver
        Me.gProdStat.PropBag = resources.GetString("gProdStat.PropBag")
        '
        'SplitProduktionzeiten
        '
        Me.SplitProduktionzeiten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitProduktionzeiten.Location = New System.Drawing.Point(0, 0)
        Me.SplitProduktionzeiten.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitProduktionzeiten.Name = "SplitProduktionzeiten"
        Me.SplitProduktionzeiten.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitProduktionzeiten.Panel1
        '
        Me.SplitProduktionzeiten.Panel1.Controls.Add(Me.gPieceReady)
        Me.SplitProduktionzeiten.Panel1.Controls.Add(Me.gTool)
        Me.SplitProduktionzeiten.Panel1.Controls.Add(Me.gToollist)
        Me.SplitProduktionzeiten.Panel1.Controls.Add(Me.gProd)
        '
        'SplitProduktionzeiten.Panel2
        '
        Me.SplitProduktionzeiten.Panel2.Controls.Add(Me.c1Chart1)
        Me.SplitProduktionzeiten.Size = New System.Drawing.Size(581, 419)
        Me.SplitProduktionzeiten.SplitterDistance = 151
        Me.SplitProduktionzeiten.SplitterWidth = 3
        Me.SplitProduktionzeiten.TabIndex = 0
        '
        'gPieceReady
        '
        Me.gPieceReady.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gPieceReady.Caption = "Wartungszahlen"
        Me.gPieceReady.CaptionHeight = 17
        Me.gPieceReady.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gPieceReady.ExtendRightColumn = True
        Me.gPieceReady.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Flat
        Me.gPieceReady.GroupByCaption = "Drag a column header here to group by that column"
        Me.gPieceReady.Images.Add(CType(resources.GetObject("gPieceReady.Images"), System.Drawing.Image))
        Me.gPieceReady.Location = New System.Drawing.Point(0, 0)
        Me.gPieceReady.Margin = New System.Windows.Forms.Padding(2)
        Me.gPieceReady.Name = "gPieceReady"
        Me.gPieceReady.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gPieceReady.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gPieceReady.PreviewInfo.ZoomFactor = 75.0R
        Me.gPieceReady.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gPieceReady.PrintInfo.MeasurementPrinterName = Nothing
        Me.gPieceReady.PrintInfo.PageSettings = CType(resources.GetObject("gPieceReady.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gPieceReady.RecordSelectors = False
        Me.gPieceReady.RowHeight = 20
        Me.gPieceReady.Size = New System.Drawing.Size(581, 151)
        Me.gPieceReady.TabIndex = 18
        Me.gPieceReady.Text = "C1TrueDBGrid1"
        Me.gPieceReady.UseCompatibleTextRendering = False
        Me.gPieceReady.Visible = False
        Me.gPieceReady.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Black
        Me.gPieceReady.PropBag = resources.GetString("gPieceReady.PropBag")
        '
        'gTool
        '
        Me.gTool.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gTool.Caption = "Wartungszahlen"
        Me.gTool.CaptionHeight = 17
        Me.gTool.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gTool.ExtendRightColumn = True
        Me.gTool.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Flat
        Me.gTool.GroupByCaption = "Drag a column header here to group by that column"
        Me.gTool.Images.Add(CType(resources.GetObject("gTool.Images"), System.Drawing.Image))
        Me.gTool.Location = New System.Drawing.Point(0, 0)
        Me.gTool.Margin = New System.Windows.Forms.Padding(2)
        Me.gTool.Name = "gTool"
        Me.gTool.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gTool.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gTool.PreviewInfo.ZoomFactor = 75.0R
        Me.gTool.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gTool.PrintInfo.MeasurementPrinterName = Nothing
        Me.gTool.PrintInfo.PageSettings = CType(resources.GetObject("gTool.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gTool.RecordSelectors = False
        Me.gTool.RowHeight = 20
        Me.gTool.Size = New System.Drawing.Size(581, 151)
        Me.gTool.TabIndex = 17
        Me.gTool.Text = "C1TrueDBGrid1"
        Me.gTool.UseCompatibleTextRendering = False
        Me.gTool.Visible = False
        Me.gTool.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Black
        Me.gTool.PropBag = resources.GetString("gTool.PropBag")
        '
        'gToollist
        '
        Me.gToollist.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gToollist.Caption = "Bearbeitungszahlen"
        Me.gToollist.CaptionHeight = 17
        Me.gToollist.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gToollist.ExtendRightColumn = True
        Me.gToollist.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Flat
        Me.gToollist.GroupByCaption = "Drag a column header here to group by that column"
        Me.gToollist.Images.Add(CType(resources.GetObject("gToollist.Images"), System.Drawing.Image))
        Me.gToollist.Location = New System.Drawing.Point(0, 0)
        Me.gToollist.Margin = New System.Windows.Forms.Padding(2)
        Me.gToollist.Name = "gToollist"
        Me.gToollist.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gToollist.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gToollist.PreviewInfo.ZoomFactor = 75.0R
        Me.gToollist.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gToollist.PrintInfo.MeasurementPrinterName = Nothing
        Me.gToollist.PrintInfo.PageSettings = CType(resources.GetObject("gToollist.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gToollist.RecordSelectors = False
        Me.gToollist.RowHeight = 20
        Me.gToollist.Size = New System.Drawing.Size(581, 151)
        Me.gToollist.TabIndex = 16
        Me.gToollist.Text = "C1TrueDBGrid1"
        Me.gToollist.UseCompatibleTextRendering = False
        Me.gToollist.Visible = False
        Me.gToollist.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Black
        Me.gToollist.PropBag = resources.GetString("gToollist.PropBag")
        '
        'gProd
        '
        Me.gProd.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gProd.Caption = "Produktionszahlen"
        Me.gProd.CaptionHeight = 17
        Me.gProd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gProd.ExtendRightColumn = True
        Me.gProd.FlatStyle = C1.Win.C1TrueDBGrid.FlatModeEnum.Flat
        Me.gProd.GroupByCaption = "Drag a column header here to group by that column"
        Me.gProd.Images.Add(CType(resources.GetObject("gProd.Images"), System.Drawing.Image))
        Me.gProd.Location = New System.Drawing.Point(0, 0)
        Me.gProd.Margin = New System.Windows.Forms.Padding(2)
        Me.gProd.Name = "gProd"
        Me.gProd.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gProd.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gProd.PreviewInfo.ZoomFactor = 75.0R
        Me.gProd.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gProd.PrintInfo.MeasurementPrinterName = Nothing
        Me.gProd.PrintInfo.PageSettings = CType(resources.GetObject("gProd.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gProd.RecordSelectors = False
        Me.gProd.RowHeight = 20
        Me.gProd.Size = New System.Drawing.Size(581, 151)
        Me.gProd.TabIndex = 13
        Me.gProd.Text = "C1TrueDBGrid1"
        Me.gProd.UseCompatibleTextRendering = False
        Me.gProd.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Black
        Me.gProd.PropBag = resources.GetString("gProd.PropBag")
        '
        'c1Chart1
        '
        Me.c1Chart1.AutoScroll = True
        Me.c1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.c1Chart1.Margin = New System.Windows.Forms.Padding(2)
        Me.c1Chart1.Name = "c1Chart1"
        Me.c1Chart1.PropBag = resources.GetString("c1Chart1.PropBag")
        Me.c1Chart1.Size = New System.Drawing.Size(581, 265)
        Me.c1Chart1.TabIndex = 9
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'C1SuperTooltip1
        '
        Me.C1SuperTooltip1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.C1SuperTooltip1.RightToLeft = System.Windows.Forms.RightToLeft.Inherit
        '
        'mnuContextChart
        '
        Me.mnuContextChart.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Scale11ToolStripMenuItem, Me.Scale12ToolStripMenuItem, Me.Scale15ToolStripMenuItem, Me.Scale110ToolStripMenuItem, Me.Scale120ToolStripMenuItem, Me.Scale150ToolStripMenuItem, Me.Scale1100ToolStripMenuItem})
        Me.mnuContextChart.Name = "mnuContextChart"
        Me.mnuContextChart.Size = New System.Drawing.Size(160, 158)
        '
        'Scale11ToolStripMenuItem
        '
        Me.Scale11ToolStripMenuItem.AccessibleName = "ZoomOneByOne"
        Me.Scale11ToolStripMenuItem.Name = "Scale11ToolStripMenuItem"
        Me.Scale11ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Scale11ToolStripMenuItem.Text = "Scalierung 1:1"
        '
        'Scale12ToolStripMenuItem
        '
        Me.Scale12ToolStripMenuItem.Name = "Scale12ToolStripMenuItem"
        Me.Scale12ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Scale12ToolStripMenuItem.Text = "Scalierung 1:2"
        '
        'Scale15ToolStripMenuItem
        '
        Me.Scale15ToolStripMenuItem.Name = "Scale15ToolStripMenuItem"
        Me.Scale15ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Scale15ToolStripMenuItem.Text = "Scalierung 1:5"
        '
        'Scale110ToolStripMenuItem
        '
        Me.Scale110ToolStripMenuItem.Name = "Scale110ToolStripMenuItem"
        Me.Scale110ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Scale110ToolStripMenuItem.Text = "Scalierung 1:10"
        '
        'Scale120ToolStripMenuItem
        '
        Me.Scale120ToolStripMenuItem.Name = "Scale120ToolStripMenuItem"
        Me.Scale120ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Scale120ToolStripMenuItem.Text = "Scalierung 1:20"
        '
        'Scale150ToolStripMenuItem
        '
        Me.Scale150ToolStripMenuItem.Name = "Scale150ToolStripMenuItem"
        Me.Scale150ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Scale150ToolStripMenuItem.Text = "Scalierung 1:50"
        '
        'Scale1100ToolStripMenuItem
        '
        Me.Scale1100ToolStripMenuItem.Name = "Scale1100ToolStripMenuItem"
        Me.Scale1100ToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.Scale1100ToolStripMenuItem.Text = "Scalierung 1:100"
        '
        'frmBDASum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(908, 591)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmBDASum"
        Me.Text = "Übersicht"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.ResumeLayout(False)
        Me.SplitProdzahlen.Panel1.ResumeLayout(False)
        CType(Me.SplitProdzahlen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitProdzahlen.ResumeLayout(False)
        Me.SplitAuswahl.Panel1.ResumeLayout(False)
        Me.SplitAuswahl.Panel2.ResumeLayout(False)
        CType(Me.SplitAuswahl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitAuswahl.ResumeLayout(False)
        CType(Me.gAllg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMeldungen.Panel1.ResumeLayout(False)
        Me.SplitMeldungen.Panel2.ResumeLayout(False)
        CType(Me.SplitMeldungen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMeldungen.ResumeLayout(False)
        Me.SplitTopLeft.Panel1.ResumeLayout(False)
        Me.SplitTopLeft.Panel2.ResumeLayout(False)
        CType(Me.SplitTopLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitTopLeft.ResumeLayout(False)
        CType(Me.gMeld, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gProdStat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitProduktionzeiten.Panel1.ResumeLayout(False)
        Me.SplitProduktionzeiten.Panel2.ResumeLayout(False)
        CType(Me.SplitProduktionzeiten, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitProduktionzeiten.ResumeLayout(False)
        CType(Me.gPieceReady, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gTool, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gToollist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gProd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextChart.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
