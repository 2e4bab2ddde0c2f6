Partial Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBearbeitungen))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuProfilliste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopfdaten = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFarbkorrektur = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStahlkorrektur = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoescheFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGridParaContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEditParameter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoescheParameter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStdParameter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStdParaErgaenzen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpErgaenzeStdParameterBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpErgaenzeStdParameterProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpErgaenzeStdParameterAllProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStdParaAngleichen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStdParaAngleichenBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStdParaAngleichenProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpStdParaAngleichenAllProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuParaCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyParamWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyAllParamWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelDeleteCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelDeleteZeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelDeleteAllBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelDeleteAllKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelDeleteProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelDeleteAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelCalcCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelCalcZeile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelCalcAllBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelCalcAllKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelCalcProfilAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelCalcProfilKomplettAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelOrganize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpParaFormelEinfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportPara = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportParamWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportAllParamWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuParaImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateAllZusatzbemerkung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuParaEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGridKopfContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuKopfCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopfCopyWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopfCopyKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopfCopyKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopfCopyAllBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelDeleteCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelDeleteKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelCalcCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelCalcKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelCalcKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelOrganuze = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfFormelEinfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpKopfExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportKopfWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportGridKopfKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportGridKopfKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportGridKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopfImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKopfEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGridBearbContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNeueBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNeueEinzelbearbeitung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDupliziereEinzelbearbeitung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDupliziereEinzelbearbeitungMitPara = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAendereKontur = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoescheBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpEditUPR = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyAllBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelEditSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelDeleteCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelDeleteRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelDeleteBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelDeleteKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelDeleteAllesVonDiesemProfil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelDeleteAlles = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelCalcCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelCalcRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelCalcAllBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelCalcKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelCalcBearbKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelCalcAllProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbFormelOrganize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpFormelKopieren = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpFormelEinfuegen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportBearbWert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportBearbeitung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportKopfBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportKopf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportBearb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBearbImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMacroeditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpBearbDelFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitMain = New System.Windows.Forms.SplitContainer()
        Me.SplitKopf = New System.Windows.Forms.SplitContainer()
        Me.gridKopf = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.SplitProfilBild = New System.Windows.Forms.SplitContainer()
        Me.CtrlNetSlideProfil = New projNetSlide.ctrlNetSlide()
        Me.SplitProfilBildBearb = New System.Windows.Forms.SplitContainer()
        Me.CtrlNetSlideBearb = New projNetSlide.ctrlNetSlide()
        Me.CtrlNetSlideInfo = New projNetSlide.ctrlNetSlide()
        Me.SplitGrind = New System.Windows.Forms.SplitContainer()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.SplitParam = New System.Windows.Forms.SplitContainer()
        Me.gridPara = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.CtrlNetSlideNC = New projNetSlide.ctrlNetSlide()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.mnuGridParaContext.SuspendLayout()
        Me.mnuGridKopfContext.SuspendLayout()
        Me.mnuGridBearbContext.SuspendLayout()
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        CType(Me.SplitKopf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitKopf.Panel1.SuspendLayout()
        Me.SplitKopf.Panel2.SuspendLayout()
        Me.SplitKopf.SuspendLayout()
        CType(Me.gridKopf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitProfilBild, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitProfilBild.Panel1.SuspendLayout()
        Me.SplitProfilBild.Panel2.SuspendLayout()
        Me.SplitProfilBild.SuspendLayout()
        CType(Me.SplitProfilBildBearb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitProfilBildBearb.Panel1.SuspendLayout()
        Me.SplitProfilBildBearb.Panel2.SuspendLayout()
        Me.SplitProfilBildBearb.SuspendLayout()
        CType(Me.SplitGrind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitGrind.Panel1.SuspendLayout()
        Me.SplitGrind.Panel2.SuspendLayout()
        Me.SplitGrind.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitParam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitParam.Panel1.SuspendLayout()
        Me.SplitParam.Panel2.SuspendLayout()
        Me.SplitParam.SuspendLayout()
        CType(Me.gridPara, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 450)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(654, 65)
        Me.Panel1.TabIndex = 25
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 24)
        Me.mnuExit.Text = "Ende"
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProfilliste, Me.mnuKopfdaten, Me.mnuFarbkorrektur, Me.mnuStahlkorrektur, Me.mnuEditOnOff, Me.mnuLoescheFilter, Me.mnuSave, Me.mnuRefresh, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(654, 28)
        Me.MenuStrip.TabIndex = 26
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuProfilliste
        '
        Me.mnuProfilliste.AccessibleName = "ProfilListe"
        Me.mnuProfilliste.Image = CType(resources.GetObject("mnuProfilliste.Image"), System.Drawing.Image)
        Me.mnuProfilliste.Name = "mnuProfilliste"
        Me.mnuProfilliste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuProfilliste.Size = New System.Drawing.Size(88, 24)
        Me.mnuProfilliste.Text = "Profilliste"
        '
        'mnuKopfdaten
        '
        Me.mnuKopfdaten.AccessibleName = "ProfildatenEditKopf"
        Me.mnuKopfdaten.Image = CType(resources.GetObject("mnuKopfdaten.Image"), System.Drawing.Image)
        Me.mnuKopfdaten.Name = "mnuKopfdaten"
        Me.mnuKopfdaten.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuKopfdaten.Size = New System.Drawing.Size(94, 24)
        Me.mnuKopfdaten.Text = "Kopfdaten"
        '
        'mnuFarbkorrektur
        '
        Me.mnuFarbkorrektur.AccessibleName = "ProfildatenEditFarbe"
        Me.mnuFarbkorrektur.Image = CType(resources.GetObject("mnuFarbkorrektur.Image"), System.Drawing.Image)
        Me.mnuFarbkorrektur.Name = "mnuFarbkorrektur"
        Me.mnuFarbkorrektur.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuFarbkorrektur.Size = New System.Drawing.Size(110, 24)
        Me.mnuFarbkorrektur.Text = "Farbkorrektur"
        '
        'mnuStahlkorrektur
        '
        Me.mnuStahlkorrektur.AccessibleName = "ProfildatenStahl"
        Me.mnuStahlkorrektur.Image = CType(resources.GetObject("mnuStahlkorrektur.Image"), System.Drawing.Image)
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
        'mnuLoescheFilter
        '
        Me.mnuLoescheFilter.AccessibleName = "LoescheFilter"
        Me.mnuLoescheFilter.Image = CType(resources.GetObject("mnuLoescheFilter.Image"), System.Drawing.Image)
        Me.mnuLoescheFilter.Name = "mnuLoescheFilter"
        Me.mnuLoescheFilter.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.mnuLoescheFilter.Size = New System.Drawing.Size(105, 24)
        Me.mnuLoescheFilter.Text = "Lösche Filter"
        '
        'mnuSave
        '
        Me.mnuSave.AccessibleName = "Save"
        Me.mnuSave.Image = CType(resources.GetObject("mnuSave.Image"), System.Drawing.Image)
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(63, 24)
        Me.mnuSave.Text = "Save"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.AccessibleName = "refresh"
        Me.mnuRefresh.Image = CType(resources.GetObject("mnuRefresh.Image"), System.Drawing.Image)
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(78, 24)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuGridParaContext
        '
        Me.mnuGridParaContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuGridParaContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditParameter, Me.mnuLoescheParameter, Me.mnuPopUpStdParameter, Me.mnuParaCopy, Me.mnuPopUpParaFormel, Me.mnuExportPara, Me.mnuParaImport, Me.mnuUpdateAllZusatzbemerkung, Me.mnuParaEditOnOff})
        Me.mnuGridParaContext.Name = "mnuGridContext"
        Me.mnuGridParaContext.Size = New System.Drawing.Size(216, 238)
        '
        'mnuEditParameter
        '
        Me.mnuEditParameter.Image = CType(resources.GetObject("mnuEditParameter.Image"), System.Drawing.Image)
        Me.mnuEditParameter.Name = "mnuEditParameter"
        Me.mnuEditParameter.Size = New System.Drawing.Size(215, 26)
        Me.mnuEditParameter.Text = "Edit Parameter"
        '
        'mnuLoescheParameter
        '
        Me.mnuLoescheParameter.Image = CType(resources.GetObject("mnuLoescheParameter.Image"), System.Drawing.Image)
        Me.mnuLoescheParameter.Name = "mnuLoescheParameter"
        Me.mnuLoescheParameter.Size = New System.Drawing.Size(215, 26)
        Me.mnuLoescheParameter.Text = "Lösche Parameter"
        '
        'mnuPopUpStdParameter
        '
        Me.mnuPopUpStdParameter.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpStdParaErgaenzen, Me.mnuPopUpStdParaAngleichen})
        Me.mnuPopUpStdParameter.Image = CType(resources.GetObject("mnuPopUpStdParameter.Image"), System.Drawing.Image)
        Me.mnuPopUpStdParameter.Name = "mnuPopUpStdParameter"
        Me.mnuPopUpStdParameter.Size = New System.Drawing.Size(215, 26)
        Me.mnuPopUpStdParameter.Text = "Std-Parameter"
        '
        'mnuPopUpStdParaErgaenzen
        '
        Me.mnuPopUpStdParaErgaenzen.AccessibleName = "AddRow"
        Me.mnuPopUpStdParaErgaenzen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpErgaenzeStdParameterBearb, Me.mnuPopUpErgaenzeStdParameterProfil, Me.mnuPopUpErgaenzeStdParameterAllProfil})
        Me.mnuPopUpStdParaErgaenzen.Name = "mnuPopUpStdParaErgaenzen"
        Me.mnuPopUpStdParaErgaenzen.Size = New System.Drawing.Size(132, 22)
        Me.mnuPopUpStdParaErgaenzen.Text = "ergänzen"
        '
        'mnuPopUpErgaenzeStdParameterBearb
        '
        Me.mnuPopUpErgaenzeStdParameterBearb.Name = "mnuPopUpErgaenzeStdParameterBearb"
        Me.mnuPopUpErgaenzeStdParameterBearb.Size = New System.Drawing.Size(182, 22)
        Me.mnuPopUpErgaenzeStdParameterBearb.Text = "aktuelle Bearbeitung"
        '
        'mnuPopUpErgaenzeStdParameterProfil
        '
        Me.mnuPopUpErgaenzeStdParameterProfil.Name = "mnuPopUpErgaenzeStdParameterProfil"
        Me.mnuPopUpErgaenzeStdParameterProfil.Size = New System.Drawing.Size(182, 22)
        Me.mnuPopUpErgaenzeStdParameterProfil.Text = "aktuelles Profil"
        '
        'mnuPopUpErgaenzeStdParameterAllProfil
        '
        Me.mnuPopUpErgaenzeStdParameterAllProfil.Name = "mnuPopUpErgaenzeStdParameterAllProfil"
        Me.mnuPopUpErgaenzeStdParameterAllProfil.Size = New System.Drawing.Size(182, 22)
        Me.mnuPopUpErgaenzeStdParameterAllProfil.Text = "alle Profile"
        '
        'mnuPopUpStdParaAngleichen
        '
        Me.mnuPopUpStdParaAngleichen.AccessibleName = "Organize"
        Me.mnuPopUpStdParaAngleichen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpStdParaAngleichenBearb, Me.mnuPopUpStdParaAngleichenProfil, Me.mnuPopUpStdParaAngleichenAllProfil})
        Me.mnuPopUpStdParaAngleichen.Name = "mnuPopUpStdParaAngleichen"
        Me.mnuPopUpStdParaAngleichen.Size = New System.Drawing.Size(132, 22)
        Me.mnuPopUpStdParaAngleichen.Text = "angleichen"
        '
        'mnuPopUpStdParaAngleichenBearb
        '
        Me.mnuPopUpStdParaAngleichenBearb.AccessibleName = "Bearb"
        Me.mnuPopUpStdParaAngleichenBearb.Name = "mnuPopUpStdParaAngleichenBearb"
        Me.mnuPopUpStdParaAngleichenBearb.Size = New System.Drawing.Size(182, 22)
        Me.mnuPopUpStdParaAngleichenBearb.Text = "aktuelle Bearbeitung"
        '
        'mnuPopUpStdParaAngleichenProfil
        '
        Me.mnuPopUpStdParaAngleichenProfil.AccessibleName = "Profildaten"
        Me.mnuPopUpStdParaAngleichenProfil.Name = "mnuPopUpStdParaAngleichenProfil"
        Me.mnuPopUpStdParaAngleichenProfil.Size = New System.Drawing.Size(182, 22)
        Me.mnuPopUpStdParaAngleichenProfil.Text = "aktuelles Profil"
        '
        'mnuPopUpStdParaAngleichenAllProfil
        '
        Me.mnuPopUpStdParaAngleichenAllProfil.AccessibleName = "Profildaten"
        Me.mnuPopUpStdParaAngleichenAllProfil.Name = "mnuPopUpStdParaAngleichenAllProfil"
        Me.mnuPopUpStdParaAngleichenAllProfil.Size = New System.Drawing.Size(182, 22)
        Me.mnuPopUpStdParaAngleichenAllProfil.Text = "alle Profile"
        '
        'mnuParaCopy
        '
        Me.mnuParaCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyParamWert, Me.mnuCopyAllParamWert})
        Me.mnuParaCopy.Image = CType(resources.GetObject("mnuParaCopy.Image"), System.Drawing.Image)
        Me.mnuParaCopy.Name = "mnuParaCopy"
        Me.mnuParaCopy.Size = New System.Drawing.Size(215, 26)
        Me.mnuParaCopy.Text = "Kopiere"
        '
        'mnuCopyParamWert
        '
        Me.mnuCopyParamWert.AccessibleName = "Wert"
        Me.mnuCopyParamWert.Name = "mnuCopyParamWert"
        Me.mnuCopyParamWert.Size = New System.Drawing.Size(128, 22)
        Me.mnuCopyParamWert.Text = "Wert"
        '
        'mnuCopyAllParamWert
        '
        Me.mnuCopyAllParamWert.AccessibleName = "Wert"
        Me.mnuCopyAllParamWert.Name = "mnuCopyAllParamWert"
        Me.mnuCopyAllParamWert.Size = New System.Drawing.Size(128, 22)
        Me.mnuCopyAllParamWert.Text = "Alle Werte"
        '
        'mnuPopUpParaFormel
        '
        Me.mnuPopUpParaFormel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpParaFormelEdit, Me.mnuPopUpParaFormelDelete, Me.mnuPopUpParaFormelCalc, Me.mnuPopUpParaFormelOrganize, Me.mnuPopUpParaFormelKopieren, Me.mnuPopUpParaFormelEinfuegen})
        Me.mnuPopUpParaFormel.Image = CType(resources.GetObject("mnuPopUpParaFormel.Image"), System.Drawing.Image)
        Me.mnuPopUpParaFormel.Name = "mnuPopUpParaFormel"
        Me.mnuPopUpParaFormel.Size = New System.Drawing.Size(215, 26)
        Me.mnuPopUpParaFormel.Text = "Formel"
        '
        'mnuPopUpParaFormelEdit
        '
        Me.mnuPopUpParaFormelEdit.AccessibleName = "edit"
        Me.mnuPopUpParaFormelEdit.Name = "mnuPopUpParaFormelEdit"
        Me.mnuPopUpParaFormelEdit.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpParaFormelEdit.Text = "Edit"
        '
        'mnuPopUpParaFormelDelete
        '
        Me.mnuPopUpParaFormelDelete.AccessibleName = "delete"
        Me.mnuPopUpParaFormelDelete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpParaFormelDeleteCell, Me.mnuPopUpParaFormelDeleteZeile, Me.mnuPopUpParaFormelDeleteAllBearb, Me.mnuPopUpParaFormelDeleteAllKopf, Me.mnuPopUpParaFormelDeleteProfil, Me.mnuPopUpParaFormelDeleteAll})
        Me.mnuPopUpParaFormelDelete.Name = "mnuPopUpParaFormelDelete"
        Me.mnuPopUpParaFormelDelete.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpParaFormelDelete.Text = "Delete"
        '
        'mnuPopUpParaFormelDeleteCell
        '
        Me.mnuPopUpParaFormelDeleteCell.Name = "mnuPopUpParaFormelDeleteCell"
        Me.mnuPopUpParaFormelDeleteCell.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpParaFormelDeleteCell.Text = "Zellformel"
        '
        'mnuPopUpParaFormelDeleteZeile
        '
        Me.mnuPopUpParaFormelDeleteZeile.Name = "mnuPopUpParaFormelDeleteZeile"
        Me.mnuPopUpParaFormelDeleteZeile.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpParaFormelDeleteZeile.Text = "Alle Formeln dieser Zeile"
        '
        'mnuPopUpParaFormelDeleteAllBearb
        '
        Me.mnuPopUpParaFormelDeleteAllBearb.Name = "mnuPopUpParaFormelDeleteAllBearb"
        Me.mnuPopUpParaFormelDeleteAllBearb.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpParaFormelDeleteAllBearb.Text = "Alle Formeln aller Bearbeitungen"
        '
        'mnuPopUpParaFormelDeleteAllKopf
        '
        Me.mnuPopUpParaFormelDeleteAllKopf.Name = "mnuPopUpParaFormelDeleteAllKopf"
        Me.mnuPopUpParaFormelDeleteAllKopf.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpParaFormelDeleteAllKopf.Text = "Alle Kopfformeln"
        '
        'mnuPopUpParaFormelDeleteProfil
        '
        Me.mnuPopUpParaFormelDeleteProfil.Name = "mnuPopUpParaFormelDeleteProfil"
        Me.mnuPopUpParaFormelDeleteProfil.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpParaFormelDeleteProfil.Text = "Komplett alle Formeln von diesem Profil"
        '
        'mnuPopUpParaFormelDeleteAll
        '
        Me.mnuPopUpParaFormelDeleteAll.Name = "mnuPopUpParaFormelDeleteAll"
        Me.mnuPopUpParaFormelDeleteAll.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpParaFormelDeleteAll.Text = "Komplett alle Formeln  aller Profile / Bearbeitungen / Kopfdaten"
        '
        'mnuPopUpParaFormelCalc
        '
        Me.mnuPopUpParaFormelCalc.AccessibleName = "Calculator"
        Me.mnuPopUpParaFormelCalc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpParaFormelCalcCell, Me.mnuPopUpParaFormelCalcZeile, Me.mnuPopUpParaFormelCalcAllBearb, Me.mnuPopUpParaFormelCalcAllKopf, Me.mnuPopUpParaFormelCalcProfilAll, Me.mnuPopUpParaFormelCalcProfilKomplettAll})
        Me.mnuPopUpParaFormelCalc.Name = "mnuPopUpParaFormelCalc"
        Me.mnuPopUpParaFormelCalc.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpParaFormelCalc.Text = "Kalkuliere"
        '
        'mnuPopUpParaFormelCalcCell
        '
        Me.mnuPopUpParaFormelCalcCell.Name = "mnuPopUpParaFormelCalcCell"
        Me.mnuPopUpParaFormelCalcCell.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpParaFormelCalcCell.Text = "Zellformel"
        '
        'mnuPopUpParaFormelCalcZeile
        '
        Me.mnuPopUpParaFormelCalcZeile.Name = "mnuPopUpParaFormelCalcZeile"
        Me.mnuPopUpParaFormelCalcZeile.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpParaFormelCalcZeile.Text = "Alle Formeln dieser Zeile"
        '
        'mnuPopUpParaFormelCalcAllBearb
        '
        Me.mnuPopUpParaFormelCalcAllBearb.Name = "mnuPopUpParaFormelCalcAllBearb"
        Me.mnuPopUpParaFormelCalcAllBearb.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpParaFormelCalcAllBearb.Text = "Alle Formeln von allen Bearbeitungen"
        '
        'mnuPopUpParaFormelCalcAllKopf
        '
        Me.mnuPopUpParaFormelCalcAllKopf.Name = "mnuPopUpParaFormelCalcAllKopf"
        Me.mnuPopUpParaFormelCalcAllKopf.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpParaFormelCalcAllKopf.Text = "Alle Kopfformeln"
        '
        'mnuPopUpParaFormelCalcProfilAll
        '
        Me.mnuPopUpParaFormelCalcProfilAll.Name = "mnuPopUpParaFormelCalcProfilAll"
        Me.mnuPopUpParaFormelCalcProfilAll.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpParaFormelCalcProfilAll.Text = "Alle Formeln aller Bearbeitungen u. Kopfdaten"
        '
        'mnuPopUpParaFormelCalcProfilKomplettAll
        '
        Me.mnuPopUpParaFormelCalcProfilKomplettAll.Name = "mnuPopUpParaFormelCalcProfilKomplettAll"
        Me.mnuPopUpParaFormelCalcProfilKomplettAll.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpParaFormelCalcProfilKomplettAll.Text = "Komplett aller Profile"
        '
        'mnuPopUpParaFormelOrganize
        '
        Me.mnuPopUpParaFormelOrganize.AccessibleName = "Organize"
        Me.mnuPopUpParaFormelOrganize.Name = "mnuPopUpParaFormelOrganize"
        Me.mnuPopUpParaFormelOrganize.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpParaFormelOrganize.Text = "Organize"
        '
        'mnuPopUpParaFormelKopieren
        '
        Me.mnuPopUpParaFormelKopieren.AccessibleName = "FileCopy"
        Me.mnuPopUpParaFormelKopieren.Name = "mnuPopUpParaFormelKopieren"
        Me.mnuPopUpParaFormelKopieren.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpParaFormelKopieren.Text = "Kopieren"
        '
        'mnuPopUpParaFormelEinfuegen
        '
        Me.mnuPopUpParaFormelEinfuegen.AccessibleName = "Einfuegen"
        Me.mnuPopUpParaFormelEinfuegen.Name = "mnuPopUpParaFormelEinfuegen"
        Me.mnuPopUpParaFormelEinfuegen.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpParaFormelEinfuegen.Text = "Einfügen"
        '
        'mnuExportPara
        '
        Me.mnuExportPara.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportParamWert, Me.mnuExportAllParamWert})
        Me.mnuExportPara.Image = CType(resources.GetObject("mnuExportPara.Image"), System.Drawing.Image)
        Me.mnuExportPara.Name = "mnuExportPara"
        Me.mnuExportPara.Size = New System.Drawing.Size(215, 26)
        Me.mnuExportPara.Text = "Export"
        '
        'mnuExportParamWert
        '
        Me.mnuExportParamWert.AccessibleName = "Wert"
        Me.mnuExportParamWert.Name = "mnuExportParamWert"
        Me.mnuExportParamWert.Size = New System.Drawing.Size(128, 22)
        Me.mnuExportParamWert.Text = "Wert"
        '
        'mnuExportAllParamWert
        '
        Me.mnuExportAllParamWert.AccessibleName = "Wert"
        Me.mnuExportAllParamWert.Name = "mnuExportAllParamWert"
        Me.mnuExportAllParamWert.Size = New System.Drawing.Size(128, 22)
        Me.mnuExportAllParamWert.Text = "Alle Werte"
        '
        'mnuParaImport
        '
        Me.mnuParaImport.Image = CType(resources.GetObject("mnuParaImport.Image"), System.Drawing.Image)
        Me.mnuParaImport.Name = "mnuParaImport"
        Me.mnuParaImport.Size = New System.Drawing.Size(215, 26)
        Me.mnuParaImport.Text = "Import"
        '
        'mnuUpdateAllZusatzbemerkung
        '
        Me.mnuUpdateAllZusatzbemerkung.Image = CType(resources.GetObject("mnuUpdateAllZusatzbemerkung.Image"), System.Drawing.Image)
        Me.mnuUpdateAllZusatzbemerkung.Name = "mnuUpdateAllZusatzbemerkung"
        Me.mnuUpdateAllZusatzbemerkung.Size = New System.Drawing.Size(215, 26)
        Me.mnuUpdateAllZusatzbemerkung.Text = "Refresh Zusatzbemerkung"
        '
        'mnuParaEditOnOff
        '
        Me.mnuParaEditOnOff.Name = "mnuParaEditOnOff"
        Me.mnuParaEditOnOff.Size = New System.Drawing.Size(215, 26)
        Me.mnuParaEditOnOff.Text = "Edit On/Off"
        '
        'mnuGridKopfContext
        '
        Me.mnuGridKopfContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuGridKopfContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuKopfCopy, Me.mnuPopUpKopfFormel, Me.mnuPopUpKopfExport, Me.mnuKopfImport, Me.mnuKopfEditOnOff})
        Me.mnuGridKopfContext.Name = "mnuGridContext"
        Me.mnuGridKopfContext.Size = New System.Drawing.Size(140, 134)
        '
        'mnuKopfCopy
        '
        Me.mnuKopfCopy.AccessibleName = "FileCopy"
        Me.mnuKopfCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuKopfCopyWert, Me.mnuKopfCopyKopfBearb, Me.mnuKopfCopyKopf, Me.mnuKopfCopyAllBearb})
        Me.mnuKopfCopy.Image = CType(resources.GetObject("mnuKopfCopy.Image"), System.Drawing.Image)
        Me.mnuKopfCopy.Name = "mnuKopfCopy"
        Me.mnuKopfCopy.Size = New System.Drawing.Size(139, 26)
        Me.mnuKopfCopy.Text = "Kopiere"
        '
        'mnuKopfCopyWert
        '
        Me.mnuKopfCopyWert.AccessibleName = "Wert"
        Me.mnuKopfCopyWert.Image = CType(resources.GetObject("mnuKopfCopyWert.Image"), System.Drawing.Image)
        Me.mnuKopfCopyWert.Name = "mnuKopfCopyWert"
        Me.mnuKopfCopyWert.Size = New System.Drawing.Size(237, 22)
        Me.mnuKopfCopyWert.Text = "Wert"
        '
        'mnuKopfCopyKopfBearb
        '
        Me.mnuKopfCopyKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuKopfCopyKopfBearb.Image = CType(resources.GetObject("mnuKopfCopyKopfBearb.Image"), System.Drawing.Image)
        Me.mnuKopfCopyKopfBearb.Name = "mnuKopfCopyKopfBearb"
        Me.mnuKopfCopyKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuKopfCopyKopfBearb.Text = "Alle Kopf- / Bearbeitungsdaten"
        '
        'mnuKopfCopyKopf
        '
        Me.mnuKopfCopyKopf.AccessibleName = "Kopf"
        Me.mnuKopfCopyKopf.Image = CType(resources.GetObject("mnuKopfCopyKopf.Image"), System.Drawing.Image)
        Me.mnuKopfCopyKopf.Name = "mnuKopfCopyKopf"
        Me.mnuKopfCopyKopf.Size = New System.Drawing.Size(237, 22)
        Me.mnuKopfCopyKopf.Text = "Alle Kopfdaten"
        '
        'mnuKopfCopyAllBearb
        '
        Me.mnuKopfCopyAllBearb.AccessibleName = "Bearb"
        Me.mnuKopfCopyAllBearb.Image = CType(resources.GetObject("mnuKopfCopyAllBearb.Image"), System.Drawing.Image)
        Me.mnuKopfCopyAllBearb.Name = "mnuKopfCopyAllBearb"
        Me.mnuKopfCopyAllBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuKopfCopyAllBearb.Text = "Alle Bearbeitungsdaten"
        '
        'mnuPopUpKopfFormel
        '
        Me.mnuPopUpKopfFormel.AccessibleName = "Formel"
        Me.mnuPopUpKopfFormel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpKopfFormelEdit, Me.mnuPopUpKopfFormelDelete, Me.mnuPopUpKopfFormelCalc, Me.mnuPopUpKopfFormelOrganuze, Me.mnuPopUpKopfFormelKopieren, Me.mnuPopUpKopfFormelEinfuegen})
        Me.mnuPopUpKopfFormel.Image = CType(resources.GetObject("mnuPopUpKopfFormel.Image"), System.Drawing.Image)
        Me.mnuPopUpKopfFormel.Name = "mnuPopUpKopfFormel"
        Me.mnuPopUpKopfFormel.Size = New System.Drawing.Size(139, 26)
        Me.mnuPopUpKopfFormel.Text = "Formel"
        '
        'mnuPopUpKopfFormelEdit
        '
        Me.mnuPopUpKopfFormelEdit.AccessibleName = "edit"
        Me.mnuPopUpKopfFormelEdit.Name = "mnuPopUpKopfFormelEdit"
        Me.mnuPopUpKopfFormelEdit.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelEdit.Text = "Edit"
        '
        'mnuPopUpKopfFormelDelete
        '
        Me.mnuPopUpKopfFormelDelete.AccessibleName = "delete"
        Me.mnuPopUpKopfFormelDelete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpKopfFormelDeleteCell, Me.mnuPopUpKopfFormelDeleteKopf})
        Me.mnuPopUpKopfFormelDelete.Name = "mnuPopUpKopfFormelDelete"
        Me.mnuPopUpKopfFormelDelete.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelDelete.Text = "Delete"
        '
        'mnuPopUpKopfFormelDeleteCell
        '
        Me.mnuPopUpKopfFormelDeleteCell.AccessibleName = "Zelle"
        Me.mnuPopUpKopfFormelDeleteCell.Name = "mnuPopUpKopfFormelDeleteCell"
        Me.mnuPopUpKopfFormelDeleteCell.Size = New System.Drawing.Size(164, 22)
        Me.mnuPopUpKopfFormelDeleteCell.Text = "Zellformel"
        '
        'mnuPopUpKopfFormelDeleteKopf
        '
        Me.mnuPopUpKopfFormelDeleteKopf.AccessibleName = "Kopf"
        Me.mnuPopUpKopfFormelDeleteKopf.Name = "mnuPopUpKopfFormelDeleteKopf"
        Me.mnuPopUpKopfFormelDeleteKopf.Size = New System.Drawing.Size(164, 22)
        Me.mnuPopUpKopfFormelDeleteKopf.Text = "Alle Kopfformeln"
        '
        'mnuPopUpKopfFormelCalc
        '
        Me.mnuPopUpKopfFormelCalc.AccessibleName = "Calculator"
        Me.mnuPopUpKopfFormelCalc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpKopfFormelCalcCell, Me.mnuPopUpKopfFormelCalcKopf, Me.mnuPopUpKopfFormelCalcKopfBearb})
        Me.mnuPopUpKopfFormelCalc.Name = "mnuPopUpKopfFormelCalc"
        Me.mnuPopUpKopfFormelCalc.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelCalc.Text = "Kalkuliere"
        '
        'mnuPopUpKopfFormelCalcCell
        '
        Me.mnuPopUpKopfFormelCalcCell.AccessibleName = "Zelle"
        Me.mnuPopUpKopfFormelCalcCell.Name = "mnuPopUpKopfFormelCalcCell"
        Me.mnuPopUpKopfFormelCalcCell.Size = New System.Drawing.Size(254, 22)
        Me.mnuPopUpKopfFormelCalcCell.Text = "Zelle"
        '
        'mnuPopUpKopfFormelCalcKopf
        '
        Me.mnuPopUpKopfFormelCalcKopf.AccessibleName = "Kopf"
        Me.mnuPopUpKopfFormelCalcKopf.Name = "mnuPopUpKopfFormelCalcKopf"
        Me.mnuPopUpKopfFormelCalcKopf.Size = New System.Drawing.Size(254, 22)
        Me.mnuPopUpKopfFormelCalcKopf.Text = "Alle Kopfformeln"
        '
        'mnuPopUpKopfFormelCalcKopfBearb
        '
        Me.mnuPopUpKopfFormelCalcKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuPopUpKopfFormelCalcKopfBearb.Name = "mnuPopUpKopfFormelCalcKopfBearb"
        Me.mnuPopUpKopfFormelCalcKopfBearb.Size = New System.Drawing.Size(254, 22)
        Me.mnuPopUpKopfFormelCalcKopfBearb.Text = "Alle Kopf- u. Bearbeitungsformeln"
        '
        'mnuPopUpKopfFormelOrganuze
        '
        Me.mnuPopUpKopfFormelOrganuze.AccessibleName = "Organize"
        Me.mnuPopUpKopfFormelOrganuze.Name = "mnuPopUpKopfFormelOrganuze"
        Me.mnuPopUpKopfFormelOrganuze.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelOrganuze.Text = "Organize"
        '
        'mnuPopUpKopfFormelKopieren
        '
        Me.mnuPopUpKopfFormelKopieren.AccessibleName = "FileCopy"
        Me.mnuPopUpKopfFormelKopieren.Name = "mnuPopUpKopfFormelKopieren"
        Me.mnuPopUpKopfFormelKopieren.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelKopieren.Text = "Kopieren"
        '
        'mnuPopUpKopfFormelEinfuegen
        '
        Me.mnuPopUpKopfFormelEinfuegen.AccessibleName = "Einfuegen"
        Me.mnuPopUpKopfFormelEinfuegen.Name = "mnuPopUpKopfFormelEinfuegen"
        Me.mnuPopUpKopfFormelEinfuegen.Size = New System.Drawing.Size(125, 22)
        Me.mnuPopUpKopfFormelEinfuegen.Text = "Einfügen"
        '
        'mnuPopUpKopfExport
        '
        Me.mnuPopUpKopfExport.AccessibleName = "ExportData"
        Me.mnuPopUpKopfExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportKopfWert, Me.mnuExportGridKopfKopfBearb, Me.mnuExportGridKopfKopf, Me.mnuExportGridKopfBearb})
        Me.mnuPopUpKopfExport.Image = CType(resources.GetObject("mnuPopUpKopfExport.Image"), System.Drawing.Image)
        Me.mnuPopUpKopfExport.Name = "mnuPopUpKopfExport"
        Me.mnuPopUpKopfExport.Size = New System.Drawing.Size(139, 26)
        Me.mnuPopUpKopfExport.Text = "Export"
        '
        'mnuExportKopfWert
        '
        Me.mnuExportKopfWert.AccessibleName = "Wert"
        Me.mnuExportKopfWert.Name = "mnuExportKopfWert"
        Me.mnuExportKopfWert.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportKopfWert.Text = "Wert"
        '
        'mnuExportGridKopfKopfBearb
        '
        Me.mnuExportGridKopfKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuExportGridKopfKopfBearb.Name = "mnuExportGridKopfKopfBearb"
        Me.mnuExportGridKopfKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportGridKopfKopfBearb.Text = "Alle Kopf- / Bearbeitungsdaten"
        '
        'mnuExportGridKopfKopf
        '
        Me.mnuExportGridKopfKopf.AccessibleName = "Kopf"
        Me.mnuExportGridKopfKopf.Name = "mnuExportGridKopfKopf"
        Me.mnuExportGridKopfKopf.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportGridKopfKopf.Text = "Alle Kopfdaten"
        '
        'mnuExportGridKopfBearb
        '
        Me.mnuExportGridKopfBearb.AccessibleName = "Bearb"
        Me.mnuExportGridKopfBearb.Name = "mnuExportGridKopfBearb"
        Me.mnuExportGridKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportGridKopfBearb.Text = "Alle Bearbeitungsdaten"
        '
        'mnuKopfImport
        '
        Me.mnuKopfImport.AccessibleName = "ImportData"
        Me.mnuKopfImport.Image = CType(resources.GetObject("mnuKopfImport.Image"), System.Drawing.Image)
        Me.mnuKopfImport.Name = "mnuKopfImport"
        Me.mnuKopfImport.Size = New System.Drawing.Size(139, 26)
        Me.mnuKopfImport.Text = "Import"
        '
        'mnuKopfEditOnOff
        '
        Me.mnuKopfEditOnOff.Name = "mnuKopfEditOnOff"
        Me.mnuKopfEditOnOff.Size = New System.Drawing.Size(139, 26)
        Me.mnuKopfEditOnOff.Text = "Edit On/Off"
        '
        'mnuGridBearbContext
        '
        Me.mnuGridBearbContext.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuGridBearbContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNeueBearb, Me.mnuNeueEinzelbearbeitung, Me.mnuDupliziereEinzelbearbeitung, Me.mnuDupliziereEinzelbearbeitungMitPara, Me.mnuAendereKontur, Me.mnuLoescheBearb, Me.mnuPopUpEditUPR, Me.mnuCopy, Me.mnuPopUpBearbFormel, Me.mnuExport, Me.mnuBearbImport, Me.mnuMacroeditor, Me.mnuPopUpBearbDelFilter, Me.mnuPopUpEditOnOff})
        Me.mnuGridBearbContext.Name = "mnuGridContext"
        Me.mnuGridBearbContext.Size = New System.Drawing.Size(284, 368)
        '
        'mnuNeueBearb
        '
        Me.mnuNeueBearb.AccessibleName = "AddRow"
        Me.mnuNeueBearb.Image = CType(resources.GetObject("mnuNeueBearb.Image"), System.Drawing.Image)
        Me.mnuNeueBearb.Name = "mnuNeueBearb"
        Me.mnuNeueBearb.Size = New System.Drawing.Size(283, 26)
        Me.mnuNeueBearb.Text = "Neue Bearbeitung"
        '
        'mnuNeueEinzelbearbeitung
        '
        Me.mnuNeueEinzelbearbeitung.AccessibleName = "AddRow"
        Me.mnuNeueEinzelbearbeitung.Image = CType(resources.GetObject("mnuNeueEinzelbearbeitung.Image"), System.Drawing.Image)
        Me.mnuNeueEinzelbearbeitung.Name = "mnuNeueEinzelbearbeitung"
        Me.mnuNeueEinzelbearbeitung.Size = New System.Drawing.Size(283, 26)
        Me.mnuNeueEinzelbearbeitung.Text = "Neue Kontur"
        '
        'mnuDupliziereEinzelbearbeitung
        '
        Me.mnuDupliziereEinzelbearbeitung.AccessibleName = "FileCopy"
        Me.mnuDupliziereEinzelbearbeitung.Image = CType(resources.GetObject("mnuDupliziereEinzelbearbeitung.Image"), System.Drawing.Image)
        Me.mnuDupliziereEinzelbearbeitung.Name = "mnuDupliziereEinzelbearbeitung"
        Me.mnuDupliziereEinzelbearbeitung.Size = New System.Drawing.Size(283, 26)
        Me.mnuDupliziereEinzelbearbeitung.Text = "Dupliziere Kontur"
        '
        'mnuDupliziereEinzelbearbeitungMitPara
        '
        Me.mnuDupliziereEinzelbearbeitungMitPara.AccessibleName = "FileCopy"
        Me.mnuDupliziereEinzelbearbeitungMitPara.Image = CType(resources.GetObject("mnuDupliziereEinzelbearbeitungMitPara.Image"), System.Drawing.Image)
        Me.mnuDupliziereEinzelbearbeitungMitPara.Name = "mnuDupliziereEinzelbearbeitungMitPara"
        Me.mnuDupliziereEinzelbearbeitungMitPara.Size = New System.Drawing.Size(283, 26)
        Me.mnuDupliziereEinzelbearbeitungMitPara.Text = "Dupliziere Kontur mit Parameterwerten"
        '
        'mnuAendereKontur
        '
        Me.mnuAendereKontur.AccessibleName = "EditRow"
        Me.mnuAendereKontur.Image = CType(resources.GetObject("mnuAendereKontur.Image"), System.Drawing.Image)
        Me.mnuAendereKontur.Name = "mnuAendereKontur"
        Me.mnuAendereKontur.Size = New System.Drawing.Size(283, 26)
        Me.mnuAendereKontur.Text = "Ändere Kontur"
        '
        'mnuLoescheBearb
        '
        Me.mnuLoescheBearb.AccessibleName = "DeleteRow"
        Me.mnuLoescheBearb.Image = CType(resources.GetObject("mnuLoescheBearb.Image"), System.Drawing.Image)
        Me.mnuLoescheBearb.Name = "mnuLoescheBearb"
        Me.mnuLoescheBearb.Size = New System.Drawing.Size(283, 26)
        Me.mnuLoescheBearb.Text = "Lösche Bearbeitung"
        '
        'mnuPopUpEditUPR
        '
        Me.mnuPopUpEditUPR.AccessibleName = "EditRow"
        Me.mnuPopUpEditUPR.Image = CType(resources.GetObject("mnuPopUpEditUPR.Image"), System.Drawing.Image)
        Me.mnuPopUpEditUPR.Name = "mnuPopUpEditUPR"
        Me.mnuPopUpEditUPR.Size = New System.Drawing.Size(283, 26)
        Me.mnuPopUpEditUPR.Text = "Edit UPR"
        '
        'mnuCopy
        '
        Me.mnuCopy.AccessibleName = "FileCopy"
        Me.mnuCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyWert, Me.mnuCopyBearb, Me.mnuCopyKopfBearb, Me.mnuCopyKopf, Me.mnuCopyAllBearb})
        Me.mnuCopy.Image = CType(resources.GetObject("mnuCopy.Image"), System.Drawing.Image)
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(283, 26)
        Me.mnuCopy.Text = "Kopiere"
        '
        'mnuCopyWert
        '
        Me.mnuCopyWert.AccessibleName = "Wert"
        Me.mnuCopyWert.Name = "mnuCopyWert"
        Me.mnuCopyWert.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyWert.Text = "Wert"
        '
        'mnuCopyBearb
        '
        Me.mnuCopyBearb.AccessibleName = "Bearb"
        Me.mnuCopyBearb.Name = "mnuCopyBearb"
        Me.mnuCopyBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyBearb.Text = "Bearbeitung"
        '
        'mnuCopyKopfBearb
        '
        Me.mnuCopyKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuCopyKopfBearb.Name = "mnuCopyKopfBearb"
        Me.mnuCopyKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyKopfBearb.Text = "Alle Kopf- / Bearbeitungsdaten"
        '
        'mnuCopyKopf
        '
        Me.mnuCopyKopf.AccessibleName = "Kopf"
        Me.mnuCopyKopf.Name = "mnuCopyKopf"
        Me.mnuCopyKopf.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyKopf.Text = "Alle Kopfdaten"
        '
        'mnuCopyAllBearb
        '
        Me.mnuCopyAllBearb.AccessibleName = "Bearb"
        Me.mnuCopyAllBearb.Name = "mnuCopyAllBearb"
        Me.mnuCopyAllBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuCopyAllBearb.Text = "Alle Bearbeitungsdaten"
        '
        'mnuPopUpBearbFormel
        '
        Me.mnuPopUpBearbFormel.AccessibleName = "Formel"
        Me.mnuPopUpBearbFormel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpBearbFormelEdit, Me.mnuPopUpBearbFormelEditSelect, Me.mnuPopUpBearbFormelDelete, Me.mnuPopUpBearbFormelCalc, Me.mnuPopUpBearbFormelOrganize, Me.mnuPopUpFormelKopieren, Me.mnuPopUpFormelEinfuegen})
        Me.mnuPopUpBearbFormel.Image = CType(resources.GetObject("mnuPopUpBearbFormel.Image"), System.Drawing.Image)
        Me.mnuPopUpBearbFormel.Name = "mnuPopUpBearbFormel"
        Me.mnuPopUpBearbFormel.Size = New System.Drawing.Size(283, 26)
        Me.mnuPopUpBearbFormel.Text = "Formel"
        '
        'mnuPopUpBearbFormelEdit
        '
        Me.mnuPopUpBearbFormelEdit.AccessibleName = "edit"
        Me.mnuPopUpBearbFormelEdit.Name = "mnuPopUpBearbFormelEdit"
        Me.mnuPopUpBearbFormelEdit.Size = New System.Drawing.Size(128, 22)
        Me.mnuPopUpBearbFormelEdit.Text = "Edit"
        '
        'mnuPopUpBearbFormelEditSelect
        '
        Me.mnuPopUpBearbFormelEditSelect.AccessibleName = "select"
        Me.mnuPopUpBearbFormelEditSelect.Name = "mnuPopUpBearbFormelEditSelect"
        Me.mnuPopUpBearbFormelEditSelect.Size = New System.Drawing.Size(128, 22)
        Me.mnuPopUpBearbFormelEditSelect.Text = "Edit Select"
        '
        'mnuPopUpBearbFormelDelete
        '
        Me.mnuPopUpBearbFormelDelete.AccessibleName = "delete"
        Me.mnuPopUpBearbFormelDelete.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpBearbFormelDeleteCell, Me.mnuPopUpBearbFormelDeleteRow, Me.mnuPopUpBearbFormelDeleteBearb, Me.mnuPopUpBearbFormelDeleteKopf, Me.mnuPopUpBearbFormelDeleteAllesVonDiesemProfil, Me.mnuPopUpBearbFormelDeleteAlles})
        Me.mnuPopUpBearbFormelDelete.Name = "mnuPopUpBearbFormelDelete"
        Me.mnuPopUpBearbFormelDelete.Size = New System.Drawing.Size(128, 22)
        Me.mnuPopUpBearbFormelDelete.Text = "Delete"
        '
        'mnuPopUpBearbFormelDeleteCell
        '
        Me.mnuPopUpBearbFormelDeleteCell.AccessibleName = "Zelle"
        Me.mnuPopUpBearbFormelDeleteCell.Name = "mnuPopUpBearbFormelDeleteCell"
        Me.mnuPopUpBearbFormelDeleteCell.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpBearbFormelDeleteCell.Text = "Zellformel"
        '
        'mnuPopUpBearbFormelDeleteRow
        '
        Me.mnuPopUpBearbFormelDeleteRow.AccessibleName = "DeleteRow"
        Me.mnuPopUpBearbFormelDeleteRow.Name = "mnuPopUpBearbFormelDeleteRow"
        Me.mnuPopUpBearbFormelDeleteRow.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpBearbFormelDeleteRow.Text = "Alle Formeln dieser Zeile"
        '
        'mnuPopUpBearbFormelDeleteBearb
        '
        Me.mnuPopUpBearbFormelDeleteBearb.AccessibleName = "Bearb"
        Me.mnuPopUpBearbFormelDeleteBearb.Name = "mnuPopUpBearbFormelDeleteBearb"
        Me.mnuPopUpBearbFormelDeleteBearb.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpBearbFormelDeleteBearb.Text = "Alle Formeln aller Bearbeitungen"
        '
        'mnuPopUpBearbFormelDeleteKopf
        '
        Me.mnuPopUpBearbFormelDeleteKopf.AccessibleName = "Kopf"
        Me.mnuPopUpBearbFormelDeleteKopf.Name = "mnuPopUpBearbFormelDeleteKopf"
        Me.mnuPopUpBearbFormelDeleteKopf.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpBearbFormelDeleteKopf.Text = "Alle Kopfformeln"
        '
        'mnuPopUpBearbFormelDeleteAllesVonDiesemProfil
        '
        Me.mnuPopUpBearbFormelDeleteAllesVonDiesemProfil.AccessibleName = "Profildaten"
        Me.mnuPopUpBearbFormelDeleteAllesVonDiesemProfil.Name = "mnuPopUpBearbFormelDeleteAllesVonDiesemProfil"
        Me.mnuPopUpBearbFormelDeleteAllesVonDiesemProfil.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpBearbFormelDeleteAllesVonDiesemProfil.Text = "Koplett alle Formeln von diesem Profil"
        '
        'mnuPopUpBearbFormelDeleteAlles
        '
        Me.mnuPopUpBearbFormelDeleteAlles.AccessibleName = "delete"
        Me.mnuPopUpBearbFormelDeleteAlles.Name = "mnuPopUpBearbFormelDeleteAlles"
        Me.mnuPopUpBearbFormelDeleteAlles.Size = New System.Drawing.Size(410, 22)
        Me.mnuPopUpBearbFormelDeleteAlles.Text = "Komplett alle Formeln  aller Profile / Bearbeitungen / Kopfdaten"
        '
        'mnuPopUpBearbFormelCalc
        '
        Me.mnuPopUpBearbFormelCalc.AccessibleName = "Calculator"
        Me.mnuPopUpBearbFormelCalc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpBearbFormelCalcCell, Me.mnuPopUpBearbFormelCalcRow, Me.mnuPopUpBearbFormelCalcAllBearb, Me.mnuPopUpBearbFormelCalcKopf, Me.mnuPopUpBearbFormelCalcBearbKopf, Me.mnuPopUpBearbFormelCalcAllProfile})
        Me.mnuPopUpBearbFormelCalc.Name = "mnuPopUpBearbFormelCalc"
        Me.mnuPopUpBearbFormelCalc.Size = New System.Drawing.Size(128, 22)
        Me.mnuPopUpBearbFormelCalc.Text = "Kalkuliere"
        '
        'mnuPopUpBearbFormelCalcCell
        '
        Me.mnuPopUpBearbFormelCalcCell.AccessibleName = "Zelle"
        Me.mnuPopUpBearbFormelCalcCell.Name = "mnuPopUpBearbFormelCalcCell"
        Me.mnuPopUpBearbFormelCalcCell.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpBearbFormelCalcCell.Text = "Zellformel"
        '
        'mnuPopUpBearbFormelCalcRow
        '
        Me.mnuPopUpBearbFormelCalcRow.AccessibleName = "AddRow"
        Me.mnuPopUpBearbFormelCalcRow.Name = "mnuPopUpBearbFormelCalcRow"
        Me.mnuPopUpBearbFormelCalcRow.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpBearbFormelCalcRow.Text = "Alle Formeln dieser Zeile"
        '
        'mnuPopUpBearbFormelCalcAllBearb
        '
        Me.mnuPopUpBearbFormelCalcAllBearb.AccessibleName = "Bearb"
        Me.mnuPopUpBearbFormelCalcAllBearb.Name = "mnuPopUpBearbFormelCalcAllBearb"
        Me.mnuPopUpBearbFormelCalcAllBearb.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpBearbFormelCalcAllBearb.Text = "Alle Formeln von allen Bearbeitungen"
        '
        'mnuPopUpBearbFormelCalcKopf
        '
        Me.mnuPopUpBearbFormelCalcKopf.AccessibleName = "Kopf"
        Me.mnuPopUpBearbFormelCalcKopf.Name = "mnuPopUpBearbFormelCalcKopf"
        Me.mnuPopUpBearbFormelCalcKopf.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpBearbFormelCalcKopf.Text = "Alle Kopfformeln"
        '
        'mnuPopUpBearbFormelCalcBearbKopf
        '
        Me.mnuPopUpBearbFormelCalcBearbKopf.AccessibleName = "KopfBearb"
        Me.mnuPopUpBearbFormelCalcBearbKopf.Name = "mnuPopUpBearbFormelCalcBearbKopf"
        Me.mnuPopUpBearbFormelCalcBearbKopf.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpBearbFormelCalcBearbKopf.Text = "Alle Formeln aller Bearbeitungen u. Kopfdaten"
        '
        'mnuPopUpBearbFormelCalcAllProfile
        '
        Me.mnuPopUpBearbFormelCalcAllProfile.AccessibleName = "Profildaten"
        Me.mnuPopUpBearbFormelCalcAllProfile.Name = "mnuPopUpBearbFormelCalcAllProfile"
        Me.mnuPopUpBearbFormelCalcAllProfile.Size = New System.Drawing.Size(317, 22)
        Me.mnuPopUpBearbFormelCalcAllProfile.Text = "Komplett aller Profile"
        '
        'mnuPopUpBearbFormelOrganize
        '
        Me.mnuPopUpBearbFormelOrganize.AccessibleName = "Organize"
        Me.mnuPopUpBearbFormelOrganize.Name = "mnuPopUpBearbFormelOrganize"
        Me.mnuPopUpBearbFormelOrganize.Size = New System.Drawing.Size(128, 22)
        Me.mnuPopUpBearbFormelOrganize.Text = "Organize"
        '
        'mnuPopUpFormelKopieren
        '
        Me.mnuPopUpFormelKopieren.AccessibleName = "FileCopy"
        Me.mnuPopUpFormelKopieren.Name = "mnuPopUpFormelKopieren"
        Me.mnuPopUpFormelKopieren.Size = New System.Drawing.Size(128, 22)
        Me.mnuPopUpFormelKopieren.Text = "Kopieren"
        '
        'mnuPopUpFormelEinfuegen
        '
        Me.mnuPopUpFormelEinfuegen.AccessibleName = "Einfuegen"
        Me.mnuPopUpFormelEinfuegen.Name = "mnuPopUpFormelEinfuegen"
        Me.mnuPopUpFormelEinfuegen.Size = New System.Drawing.Size(128, 22)
        Me.mnuPopUpFormelEinfuegen.Text = "Einfügen"
        '
        'mnuExport
        '
        Me.mnuExport.AccessibleName = "ExportData"
        Me.mnuExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExportBearbWert, Me.mnuExportBearbeitung, Me.mnuExportKopfBearb, Me.mnuExportKopf, Me.mnuExportBearb})
        Me.mnuExport.Image = CType(resources.GetObject("mnuExport.Image"), System.Drawing.Image)
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(283, 26)
        Me.mnuExport.Text = "Export"
        '
        'mnuExportBearbWert
        '
        Me.mnuExportBearbWert.AccessibleName = "Wert"
        Me.mnuExportBearbWert.Name = "mnuExportBearbWert"
        Me.mnuExportBearbWert.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportBearbWert.Text = "Wert"
        '
        'mnuExportBearbeitung
        '
        Me.mnuExportBearbeitung.AccessibleName = "Bearb"
        Me.mnuExportBearbeitung.Name = "mnuExportBearbeitung"
        Me.mnuExportBearbeitung.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportBearbeitung.Text = "Bearbeitung"
        '
        'mnuExportKopfBearb
        '
        Me.mnuExportKopfBearb.AccessibleName = "KopfBearb"
        Me.mnuExportKopfBearb.Name = "mnuExportKopfBearb"
        Me.mnuExportKopfBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportKopfBearb.Text = "Alle Kopf- / Bearbeitungsdaten"
        '
        'mnuExportKopf
        '
        Me.mnuExportKopf.AccessibleName = "Kopf"
        Me.mnuExportKopf.Name = "mnuExportKopf"
        Me.mnuExportKopf.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportKopf.Text = "Alle Kopfdaten"
        '
        'mnuExportBearb
        '
        Me.mnuExportBearb.AccessibleName = "Bearb"
        Me.mnuExportBearb.Name = "mnuExportBearb"
        Me.mnuExportBearb.Size = New System.Drawing.Size(237, 22)
        Me.mnuExportBearb.Text = "Alle Bearbeitungsdaten"
        '
        'mnuBearbImport
        '
        Me.mnuBearbImport.AccessibleName = "ImportData"
        Me.mnuBearbImport.Image = CType(resources.GetObject("mnuBearbImport.Image"), System.Drawing.Image)
        Me.mnuBearbImport.Name = "mnuBearbImport"
        Me.mnuBearbImport.Size = New System.Drawing.Size(283, 26)
        Me.mnuBearbImport.Text = "Import"
        '
        'mnuMacroeditor
        '
        Me.mnuMacroeditor.AccessibleName = "MacroEdit"
        Me.mnuMacroeditor.Image = CType(resources.GetObject("mnuMacroeditor.Image"), System.Drawing.Image)
        Me.mnuMacroeditor.Name = "mnuMacroeditor"
        Me.mnuMacroeditor.Size = New System.Drawing.Size(283, 26)
        Me.mnuMacroeditor.Text = "Macroeditor"
        '
        'mnuPopUpBearbDelFilter
        '
        Me.mnuPopUpBearbDelFilter.AccessibleName = "LoescheFilter"
        Me.mnuPopUpBearbDelFilter.Image = CType(resources.GetObject("mnuPopUpBearbDelFilter.Image"), System.Drawing.Image)
        Me.mnuPopUpBearbDelFilter.Name = "mnuPopUpBearbDelFilter"
        Me.mnuPopUpBearbDelFilter.Size = New System.Drawing.Size(283, 26)
        Me.mnuPopUpBearbDelFilter.Text = "Lösche Filter"
        '
        'mnuPopUpEditOnOff
        '
        Me.mnuPopUpEditOnOff.Name = "mnuPopUpEditOnOff"
        Me.mnuPopUpEditOnOff.Size = New System.Drawing.Size(283, 26)
        Me.mnuPopUpEditOnOff.Text = "Edit On/Off"
        '
        'SplitMain
        '
        Me.SplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitMain.Location = New System.Drawing.Point(0, 28)
        Me.SplitMain.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitMain.Name = "SplitMain"
        Me.SplitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitMain.Panel1
        '
        Me.SplitMain.Panel1.Controls.Add(Me.SplitKopf)
        '
        'SplitMain.Panel2
        '
        Me.SplitMain.Panel2.Controls.Add(Me.SplitGrind)
        Me.SplitMain.Size = New System.Drawing.Size(654, 399)
        Me.SplitMain.SplitterDistance = 122
        Me.SplitMain.SplitterWidth = 3
        Me.SplitMain.TabIndex = 30
        Me.SplitMain.TabStop = False
        '
        'SplitKopf
        '
        Me.SplitKopf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitKopf.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitKopf.Location = New System.Drawing.Point(0, 0)
        Me.SplitKopf.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitKopf.Name = "SplitKopf"
        '
        'SplitKopf.Panel1
        '
        Me.SplitKopf.Panel1.Controls.Add(Me.gridKopf)
        '
        'SplitKopf.Panel2
        '
        Me.SplitKopf.Panel2.Controls.Add(Me.SplitProfilBild)
        Me.SplitKopf.Size = New System.Drawing.Size(654, 122)
        Me.SplitKopf.SplitterDistance = 349
        Me.SplitKopf.SplitterWidth = 3
        Me.SplitKopf.TabIndex = 0
        Me.SplitKopf.TabStop = False
        '
        'gridKopf
        '
        Me.gridKopf.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridKopf.Caption = "Caption"
        Me.gridKopf.ContextMenuStrip = Me.mnuGridKopfContext
        Me.gridKopf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridKopf.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridKopf.Images.Add(CType(resources.GetObject("gridKopf.Images"), System.Drawing.Image))
        Me.gridKopf.Location = New System.Drawing.Point(0, 0)
        Me.gridKopf.Margin = New System.Windows.Forms.Padding(2)
        Me.gridKopf.Name = "gridKopf"
        '
        '
        '
        Me.gridKopf.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridKopf.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridKopf.PreviewInfo.ZoomFactor = 75
        Me.gridKopf.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridKopf.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridKopf.PrintInfo.PageSettings = CType(resources.GetObject("gridKopf.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridKopf.Size = New System.Drawing.Size(349, 122)
        Me.gridKopf.TabIndex = 0
        Me.gridKopf.Text = "C1TrueDBGrid1"
        Me.gridKopf.UseCompatibleTextRendering = False
        Me.gridKopf.PropBag = resources.GetString("gridKopf.PropBag")
        '
        'SplitProfilBild
        '
        Me.SplitProfilBild.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitProfilBild.Location = New System.Drawing.Point(0, 0)
        Me.SplitProfilBild.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitProfilBild.Name = "SplitProfilBild"
        '
        'SplitProfilBild.Panel1
        '
        Me.SplitProfilBild.Panel1.Controls.Add(Me.CtrlNetSlideProfil)
        '
        'SplitProfilBild.Panel2
        '
        Me.SplitProfilBild.Panel2.Controls.Add(Me.SplitProfilBildBearb)
        Me.SplitProfilBild.Size = New System.Drawing.Size(302, 122)
        Me.SplitProfilBild.SplitterDistance = 146
        Me.SplitProfilBild.SplitterWidth = 3
        Me.SplitProfilBild.TabIndex = 0
        Me.SplitProfilBild.TabStop = False
        '
        'CtrlNetSlideProfil
        '
        Me.CtrlNetSlideProfil.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlideProfil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtrlNetSlideProfil.Enabled = False
        Me.CtrlNetSlideProfil.FileName = Nothing
        Me.CtrlNetSlideProfil.Location = New System.Drawing.Point(0, 0)
        Me.CtrlNetSlideProfil.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CtrlNetSlideProfil.Name = "CtrlNetSlideProfil"
        Me.CtrlNetSlideProfil.profilLage = CType(0, Short)
        Me.CtrlNetSlideProfil.Size = New System.Drawing.Size(146, 122)
        Me.CtrlNetSlideProfil.TabIndex = 32
        Me.CtrlNetSlideProfil.TabStop = False
        '
        'SplitProfilBildBearb
        '
        Me.SplitProfilBildBearb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitProfilBildBearb.Location = New System.Drawing.Point(0, 0)
        Me.SplitProfilBildBearb.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitProfilBildBearb.Name = "SplitProfilBildBearb"
        '
        'SplitProfilBildBearb.Panel1
        '
        Me.SplitProfilBildBearb.Panel1.Controls.Add(Me.CtrlNetSlideBearb)
        '
        'SplitProfilBildBearb.Panel2
        '
        Me.SplitProfilBildBearb.Panel2.Controls.Add(Me.CtrlNetSlideInfo)
        Me.SplitProfilBildBearb.Size = New System.Drawing.Size(153, 122)
        Me.SplitProfilBildBearb.SplitterDistance = 124
        Me.SplitProfilBildBearb.SplitterWidth = 3
        Me.SplitProfilBildBearb.TabIndex = 0
        '
        'CtrlNetSlideBearb
        '
        Me.CtrlNetSlideBearb.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlideBearb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtrlNetSlideBearb.Enabled = False
        Me.CtrlNetSlideBearb.FileName = Nothing
        Me.CtrlNetSlideBearb.Location = New System.Drawing.Point(0, 0)
        Me.CtrlNetSlideBearb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CtrlNetSlideBearb.Name = "CtrlNetSlideBearb"
        Me.CtrlNetSlideBearb.profilLage = CType(0, Short)
        Me.CtrlNetSlideBearb.Size = New System.Drawing.Size(124, 122)
        Me.CtrlNetSlideBearb.TabIndex = 32
        Me.CtrlNetSlideBearb.TabStop = False
        '
        'CtrlNetSlideInfo
        '
        Me.CtrlNetSlideInfo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlideInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtrlNetSlideInfo.Enabled = False
        Me.CtrlNetSlideInfo.FileName = Nothing
        Me.CtrlNetSlideInfo.Location = New System.Drawing.Point(0, 0)
        Me.CtrlNetSlideInfo.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CtrlNetSlideInfo.Name = "CtrlNetSlideInfo"
        Me.CtrlNetSlideInfo.profilLage = CType(0, Short)
        Me.CtrlNetSlideInfo.Size = New System.Drawing.Size(26, 122)
        Me.CtrlNetSlideInfo.TabIndex = 33
        Me.CtrlNetSlideInfo.TabStop = False
        '
        'SplitGrind
        '
        Me.SplitGrind.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitGrind.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitGrind.Location = New System.Drawing.Point(0, 0)
        Me.SplitGrind.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitGrind.Name = "SplitGrind"
        '
        'SplitGrind.Panel1
        '
        Me.SplitGrind.Panel1.Controls.Add(Me.grid)
        '
        'SplitGrind.Panel2
        '
        Me.SplitGrind.Panel2.Controls.Add(Me.SplitParam)
        Me.SplitGrind.Size = New System.Drawing.Size(654, 274)
        Me.SplitGrind.SplitterDistance = 333
        Me.SplitGrind.SplitterWidth = 3
        Me.SplitGrind.TabIndex = 0
        Me.SplitGrind.TabStop = False
        '
        'grid
        '
        Me.grid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grid.Caption = "Caption"
        Me.grid.ContextMenuStrip = Me.mnuGridBearbContext
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 0)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        '
        '
        '
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(333, 274)
        Me.grid.TabIndex = 1
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'SplitParam
        '
        Me.SplitParam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitParam.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitParam.Location = New System.Drawing.Point(0, 0)
        Me.SplitParam.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitParam.Name = "SplitParam"
        Me.SplitParam.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitParam.Panel1
        '
        Me.SplitParam.Panel1.Controls.Add(Me.gridPara)
        '
        'SplitParam.Panel2
        '
        Me.SplitParam.Panel2.Controls.Add(Me.CtrlNetSlideNC)
        Me.SplitParam.Size = New System.Drawing.Size(318, 274)
        Me.SplitParam.SplitterDistance = 213
        Me.SplitParam.SplitterWidth = 3
        Me.SplitParam.TabIndex = 0
        Me.SplitParam.TabStop = False
        '
        'gridPara
        '
        Me.gridPara.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridPara.Caption = "Caption"
        Me.gridPara.ContextMenuStrip = Me.mnuGridParaContext
        Me.gridPara.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPara.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridPara.Images.Add(CType(resources.GetObject("gridPara.Images"), System.Drawing.Image))
        Me.gridPara.Location = New System.Drawing.Point(0, 0)
        Me.gridPara.Margin = New System.Windows.Forms.Padding(2)
        Me.gridPara.Name = "gridPara"
        '
        '
        '
        Me.gridPara.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridPara.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridPara.PreviewInfo.ZoomFactor = 75
        Me.gridPara.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridPara.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridPara.PrintInfo.PageSettings = CType(resources.GetObject("gridPara.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridPara.Size = New System.Drawing.Size(318, 213)
        Me.gridPara.TabIndex = 2
        Me.gridPara.Text = "C1TrueDBGrid1"
        Me.gridPara.UseCompatibleTextRendering = False
        Me.gridPara.PropBag = resources.GetString("gridPara.PropBag")
        '
        'CtrlNetSlideNC
        '
        Me.CtrlNetSlideNC.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CtrlNetSlideNC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtrlNetSlideNC.Enabled = False
        Me.CtrlNetSlideNC.FileName = Nothing
        Me.CtrlNetSlideNC.Location = New System.Drawing.Point(0, 0)
        Me.CtrlNetSlideNC.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CtrlNetSlideNC.Name = "CtrlNetSlideNC"
        Me.CtrlNetSlideNC.profilLage = CType(0, Short)
        Me.CtrlNetSlideNC.Size = New System.Drawing.Size(318, 58)
        Me.CtrlNetSlideNC.TabIndex = 33
        Me.CtrlNetSlideNC.TabStop = False
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 427)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(654, 23)
        Me.lblSPS.TabIndex = 31
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.ShowAlways = True
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Enabled = True
        Me.tmrRefresh.Interval = 1000
        '
        'frmBearbeitungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(654, 515)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmBearbeitungen"
        Me.Text = "Bearbeitungen"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.mnuGridParaContext.ResumeLayout(False)
        Me.mnuGridKopfContext.ResumeLayout(False)
        Me.mnuGridBearbContext.ResumeLayout(False)
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        CType(Me.SplitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitMain.ResumeLayout(False)
        Me.SplitKopf.Panel1.ResumeLayout(False)
        Me.SplitKopf.Panel2.ResumeLayout(False)
        CType(Me.SplitKopf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitKopf.ResumeLayout(False)
        CType(Me.gridKopf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitProfilBild.Panel1.ResumeLayout(False)
        Me.SplitProfilBild.Panel2.ResumeLayout(False)
        CType(Me.SplitProfilBild, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitProfilBild.ResumeLayout(False)
        Me.SplitProfilBildBearb.Panel1.ResumeLayout(False)
        Me.SplitProfilBildBearb.Panel2.ResumeLayout(False)
        CType(Me.SplitProfilBildBearb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitProfilBildBearb.ResumeLayout(False)
        Me.SplitGrind.Panel1.ResumeLayout(False)
        Me.SplitGrind.Panel2.ResumeLayout(False)
        CType(Me.SplitGrind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitGrind.ResumeLayout(False)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitParam.Panel1.ResumeLayout(False)
        Me.SplitParam.Panel2.ResumeLayout(False)
        CType(Me.SplitParam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitParam.ResumeLayout(False)
        CType(Me.gridPara, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
