<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmResTools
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResTools))
        Me.MenueStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.progressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.tslactProjText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslActProjName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tabTools = New System.Windows.Forms.TabControl()
        Me.tabServerdaten = New System.Windows.Forms.TabPage()
        Me.pnlServerdaten = New System.Windows.Forms.Panel()
        Me.grpSrvAddData = New System.Windows.Forms.GroupBox()
        Me.grpSrvPathSelection = New System.Windows.Forms.GroupBox()
        Me.pnlInputPath = New System.Windows.Forms.Panel()
        Me.lblProdTargetPath = New System.Windows.Forms.Label()
        Me.lblProdBackupPath = New System.Windows.Forms.Label()
        Me.txtProdTargetPath = New System.Windows.Forms.TextBox()
        Me.txtProdBackupPath = New System.Windows.Forms.TextBox()
        Me.lblAppPath = New System.Windows.Forms.Label()
        Me.txtApplPath = New System.Windows.Forms.TextBox()
        Me.lblSrvConfigPath = New System.Windows.Forms.Label()
        Me.txtSrvConfigPath = New System.Windows.Forms.TextBox()
        Me.pnlSelPath = New System.Windows.Forms.Panel()
        Me.picSrvConfigPath = New System.Windows.Forms.PictureBox()
        Me.picProdTargetPath = New System.Windows.Forms.PictureBox()
        Me.picProdBackupPath = New System.Windows.Forms.PictureBox()
        Me.btnWriteRes_SrvD = New System.Windows.Forms.Button()
        Me.tabProfilKopf = New System.Windows.Forms.TabPage()
        Me.tabProfilkopfdaten = New System.Windows.Forms.TabControl()
        Me.tpProfilkopfdaten_All = New System.Windows.Forms.TabPage()
        Me.grpPrfkInputSettings = New System.Windows.Forms.GroupBox()
        Me.btnSetInputs_PrfK = New System.Windows.Forms.Button()
        Me.btnResetPageSettings = New System.Windows.Forms.Button()
        Me.grpPrfkBackColor = New System.Windows.Forms.GroupBox()
        Me.chkPrfkDelBackcolor = New System.Windows.Forms.CheckBox()
        Me.chkPrfkSetBackcolor = New System.Windows.Forms.CheckBox()
        Me.btnGetBackcolor_PrfK = New System.Windows.Forms.Button()
        Me.grpPrfkEnableSetting = New System.Windows.Forms.GroupBox()
        Me.chkPrfkSetEnable = New System.Windows.Forms.CheckBox()
        Me.chkPrfkStaff = New System.Windows.Forms.CheckBox()
        Me.chkPrfkChiefStaff = New System.Windows.Forms.CheckBox()
        Me.chkPrfkService = New System.Windows.Forms.CheckBox()
        Me.chkPrfkSupervisor = New System.Windows.Forms.CheckBox()
        Me.chkPrfkInVisible = New System.Windows.Forms.CheckBox()
        Me.btnWriteRes_PrfK = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ContextMenuProfilkopf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuProfilkopfParamToPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_All = New System.Windows.Forms.ToolStripMenuItem()
        Me.cMnuToPage_Ausblenden = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenueStrip.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.tabTools.SuspendLayout()
        Me.tabServerdaten.SuspendLayout()
        Me.pnlServerdaten.SuspendLayout()
        Me.grpSrvPathSelection.SuspendLayout()
        Me.pnlInputPath.SuspendLayout()
        Me.pnlSelPath.SuspendLayout()
        CType(Me.picSrvConfigPath, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picProdTargetPath, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picProdBackupPath, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabProfilKopf.SuspendLayout()
        Me.tabProfilkopfdaten.SuspendLayout()
        Me.grpPrfkInputSettings.SuspendLayout()
        Me.grpPrfkBackColor.SuspendLayout()
        Me.grpPrfkEnableSetting.SuspendLayout()
        Me.ContextMenuProfilkopf.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenueStrip
        '
        Me.MenueStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuViewSelection, Me.mnuExit})
        Me.MenueStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenueStrip.Name = "MenueStrip"
        Me.MenueStrip.Size = New System.Drawing.Size(772, 24)
        Me.MenueStrip.TabIndex = 0
        Me.MenueStrip.Text = "MenuStrip1"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit2})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuExit2
        '
        Me.mnuExit2.Image = CType(resources.GetObject("mnuExit2.Image"), System.Drawing.Image)
        Me.mnuExit2.Name = "mnuExit2"
        Me.mnuExit2.Size = New System.Drawing.Size(120, 22)
        Me.mnuExit2.Text = "Beenden"
        '
        'mnuViewSelection
        '
        Me.mnuViewSelection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh, Me.ToolStripSeparator1, Me.mnuHelp, Me.mnuVersion})
        Me.mnuViewSelection.Name = "mnuViewSelection"
        Me.mnuViewSelection.Size = New System.Drawing.Size(59, 20)
        Me.mnuViewSelection.Text = "Ansicht"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Image = CType(resources.GetObject("mnuRefresh.Image"), System.Drawing.Image)
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(142, 22)
        Me.mnuRefresh.Text = "Aktualisieren"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(139, 6)
        '
        'mnuHelp
        '
        Me.mnuHelp.Image = CType(resources.GetObject("mnuHelp.Image"), System.Drawing.Image)
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(142, 22)
        Me.mnuHelp.Text = "Hilfe"
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(142, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(137, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = "Exit"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 501)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(772, 65)
        Me.Panel1.TabIndex = 1
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.GripMargin = New System.Windows.Forms.Padding(2, 2, 10, 2)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInfo, Me.progressBar})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 452)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(772, 25)
        Me.ToolStrip2.TabIndex = 5
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'lblInfo
        '
        Me.lblInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblInfo.Image = CType(resources.GetObject("lblInfo.Image"), System.Drawing.Image)
        Me.lblInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(44, 22)
        Me.lblInfo.Text = "Info"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'progressBar
        '
        Me.progressBar.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.progressBar.AutoSize = False
        Me.progressBar.Margin = New System.Windows.Forms.Padding(1, 2, 10, 1)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(100, 17)
        Me.progressBar.Visible = False
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslactProjText, Me.tslActProjName, Me.ToolStripStatusLabel1})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 24)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(772, 37)
        Me.StatusStrip2.SizingGrip = False
        Me.StatusStrip2.TabIndex = 6
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'tslactProjText
        '
        Me.tslactProjText.Name = "tslactProjText"
        Me.tslactProjText.Size = New System.Drawing.Size(82, 32)
        Me.tslactProjText.Text = "actual Project:"
        Me.tslactProjText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tslActProjName
        '
        Me.tslActProjName.BackColor = System.Drawing.Color.White
        Me.tslActProjName.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.tslActProjName.Image = CType(resources.GetObject("tslActProjName.Image"), System.Drawing.Image)
        Me.tslActProjName.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tslActProjName.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tslActProjName.Name = "tslActProjName"
        Me.tslActProjName.Size = New System.Drawing.Size(675, 32)
        Me.tslActProjName.Spring = True
        Me.tslActProjName.Text = "actProjName"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 32)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 61)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tabTools)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(772, 391)
        Me.SplitContainer1.SplitterDistance = 257
        Me.SplitContainer1.TabIndex = 7
        '
        'tabTools
        '
        Me.tabTools.Controls.Add(Me.tabServerdaten)
        Me.tabTools.Controls.Add(Me.tabProfilKopf)
        Me.tabTools.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabTools.Location = New System.Drawing.Point(0, 0)
        Me.tabTools.Name = "tabTools"
        Me.tabTools.SelectedIndex = 0
        Me.tabTools.Size = New System.Drawing.Size(772, 391)
        Me.tabTools.TabIndex = 0
        '
        'tabServerdaten
        '
        Me.tabServerdaten.Controls.Add(Me.pnlServerdaten)
        Me.tabServerdaten.Controls.Add(Me.btnWriteRes_SrvD)
        Me.tabServerdaten.Location = New System.Drawing.Point(4, 22)
        Me.tabServerdaten.Name = "tabServerdaten"
        Me.tabServerdaten.Padding = New System.Windows.Forms.Padding(3)
        Me.tabServerdaten.Size = New System.Drawing.Size(764, 365)
        Me.tabServerdaten.TabIndex = 1
        Me.tabServerdaten.Text = "---"
        Me.tabServerdaten.UseVisualStyleBackColor = True
        '
        'pnlServerdaten
        '
        Me.pnlServerdaten.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlServerdaten.Controls.Add(Me.grpSrvAddData)
        Me.pnlServerdaten.Controls.Add(Me.grpSrvPathSelection)
        Me.pnlServerdaten.Location = New System.Drawing.Point(3, 3)
        Me.pnlServerdaten.Name = "pnlServerdaten"
        Me.pnlServerdaten.Size = New System.Drawing.Size(597, 359)
        Me.pnlServerdaten.TabIndex = 1
        Me.pnlServerdaten.Visible = False
        '
        'grpSrvAddData
        '
        Me.grpSrvAddData.Location = New System.Drawing.Point(5, 215)
        Me.grpSrvAddData.Name = "grpSrvAddData"
        Me.grpSrvAddData.Size = New System.Drawing.Size(310, 92)
        Me.grpSrvAddData.TabIndex = 15
        Me.grpSrvAddData.TabStop = False
        Me.grpSrvAddData.Text = "Zusätzliche Einstellungen"
        '
        'grpSrvPathSelection
        '
        Me.grpSrvPathSelection.Controls.Add(Me.pnlInputPath)
        Me.grpSrvPathSelection.Controls.Add(Me.pnlSelPath)
        Me.grpSrvPathSelection.Location = New System.Drawing.Point(5, 3)
        Me.grpSrvPathSelection.Name = "grpSrvPathSelection"
        Me.grpSrvPathSelection.Size = New System.Drawing.Size(316, 206)
        Me.grpSrvPathSelection.TabIndex = 14
        Me.grpSrvPathSelection.TabStop = False
        Me.grpSrvPathSelection.Text = "Pfadanwahlen"
        '
        'pnlInputPath
        '
        Me.pnlInputPath.BackColor = System.Drawing.Color.Transparent
        Me.pnlInputPath.Controls.Add(Me.lblProdTargetPath)
        Me.pnlInputPath.Controls.Add(Me.lblProdBackupPath)
        Me.pnlInputPath.Controls.Add(Me.txtProdTargetPath)
        Me.pnlInputPath.Controls.Add(Me.txtProdBackupPath)
        Me.pnlInputPath.Controls.Add(Me.lblAppPath)
        Me.pnlInputPath.Controls.Add(Me.txtApplPath)
        Me.pnlInputPath.Controls.Add(Me.lblSrvConfigPath)
        Me.pnlInputPath.Controls.Add(Me.txtSrvConfigPath)
        Me.pnlInputPath.Location = New System.Drawing.Point(6, 19)
        Me.pnlInputPath.Name = "pnlInputPath"
        Me.pnlInputPath.Size = New System.Drawing.Size(254, 181)
        Me.pnlInputPath.TabIndex = 14
        '
        'lblProdTargetPath
        '
        Me.lblProdTargetPath.AutoSize = True
        Me.lblProdTargetPath.Location = New System.Drawing.Point(0, 97)
        Me.lblProdTargetPath.Name = "lblProdTargetPath"
        Me.lblProdTargetPath.Size = New System.Drawing.Size(189, 13)
        Me.lblProdTargetPath.TabIndex = 15
        Me.lblProdTargetPath.Text = "Zielpfad Produktionsdaten (Maschine):"
        '
        'lblProdBackupPath
        '
        Me.lblProdBackupPath.AutoSize = True
        Me.lblProdBackupPath.Location = New System.Drawing.Point(0, 136)
        Me.lblProdBackupPath.Name = "lblProdBackupPath"
        Me.lblProdBackupPath.Size = New System.Drawing.Size(213, 13)
        Me.lblProdBackupPath.TabIndex = 13
        Me.lblProdBackupPath.Text = "Netzwerksicherungspfad Produktionsdaten:"
        '
        'txtProdTargetPath
        '
        Me.txtProdTargetPath.Location = New System.Drawing.Point(12, 113)
        Me.txtProdTargetPath.Name = "txtProdTargetPath"
        Me.txtProdTargetPath.Size = New System.Drawing.Size(230, 20)
        Me.txtProdTargetPath.TabIndex = 16
        '
        'txtProdBackupPath
        '
        Me.txtProdBackupPath.Location = New System.Drawing.Point(12, 152)
        Me.txtProdBackupPath.Name = "txtProdBackupPath"
        Me.txtProdBackupPath.Size = New System.Drawing.Size(230, 20)
        Me.txtProdBackupPath.TabIndex = 14
        '
        'lblAppPath
        '
        Me.lblAppPath.AutoSize = True
        Me.lblAppPath.Location = New System.Drawing.Point(0, 2)
        Me.lblAppPath.Name = "lblAppPath"
        Me.lblAppPath.Size = New System.Drawing.Size(88, 13)
        Me.lblAppPath.TabIndex = 9
        Me.lblAppPath.Text = "Applikationspfad:"
        '
        'txtApplPath
        '
        Me.txtApplPath.BackColor = System.Drawing.SystemColors.Info
        Me.txtApplPath.Enabled = False
        Me.txtApplPath.Location = New System.Drawing.Point(12, 18)
        Me.txtApplPath.Name = "txtApplPath"
        Me.txtApplPath.Size = New System.Drawing.Size(230, 20)
        Me.txtApplPath.TabIndex = 10
        '
        'lblSrvConfigPath
        '
        Me.lblSrvConfigPath.AutoSize = True
        Me.lblSrvConfigPath.Location = New System.Drawing.Point(0, 41)
        Me.lblSrvConfigPath.Name = "lblSrvConfigPath"
        Me.lblSrvConfigPath.Size = New System.Drawing.Size(128, 13)
        Me.lblSrvConfigPath.TabIndex = 11
        Me.lblSrvConfigPath.Text = "Serverkonfigurationspfad:"
        '
        'txtSrvConfigPath
        '
        Me.txtSrvConfigPath.Location = New System.Drawing.Point(12, 57)
        Me.txtSrvConfigPath.Name = "txtSrvConfigPath"
        Me.txtSrvConfigPath.Size = New System.Drawing.Size(230, 20)
        Me.txtSrvConfigPath.TabIndex = 12
        '
        'pnlSelPath
        '
        Me.pnlSelPath.Controls.Add(Me.picSrvConfigPath)
        Me.pnlSelPath.Controls.Add(Me.picProdTargetPath)
        Me.pnlSelPath.Controls.Add(Me.picProdBackupPath)
        Me.pnlSelPath.Location = New System.Drawing.Point(266, 19)
        Me.pnlSelPath.Name = "pnlSelPath"
        Me.pnlSelPath.Size = New System.Drawing.Size(45, 181)
        Me.pnlSelPath.TabIndex = 13
        '
        'picSrvConfigPath
        '
        Me.picSrvConfigPath.Image = CType(resources.GetObject("picSrvConfigPath.Image"), System.Drawing.Image)
        Me.picSrvConfigPath.Location = New System.Drawing.Point(3, 50)
        Me.picSrvConfigPath.Name = "picSrvConfigPath"
        Me.picSrvConfigPath.Size = New System.Drawing.Size(32, 32)
        Me.picSrvConfigPath.TabIndex = 6
        Me.picSrvConfigPath.TabStop = False
        '
        'picProdTargetPath
        '
        Me.picProdTargetPath.Image = CType(resources.GetObject("picProdTargetPath.Image"), System.Drawing.Image)
        Me.picProdTargetPath.Location = New System.Drawing.Point(3, 106)
        Me.picProdTargetPath.Name = "picProdTargetPath"
        Me.picProdTargetPath.Size = New System.Drawing.Size(32, 32)
        Me.picProdTargetPath.TabIndex = 9
        Me.picProdTargetPath.TabStop = False
        '
        'picProdBackupPath
        '
        Me.picProdBackupPath.Image = CType(resources.GetObject("picProdBackupPath.Image"), System.Drawing.Image)
        Me.picProdBackupPath.Location = New System.Drawing.Point(3, 145)
        Me.picProdBackupPath.Name = "picProdBackupPath"
        Me.picProdBackupPath.Size = New System.Drawing.Size(32, 32)
        Me.picProdBackupPath.TabIndex = 10
        Me.picProdBackupPath.TabStop = False
        '
        'btnWriteRes_SrvD
        '
        Me.btnWriteRes_SrvD.Location = New System.Drawing.Point(606, 321)
        Me.btnWriteRes_SrvD.Name = "btnWriteRes_SrvD"
        Me.btnWriteRes_SrvD.Size = New System.Drawing.Size(150, 35)
        Me.btnWriteRes_SrvD.TabIndex = 0
        Me.btnWriteRes_SrvD.Text = "Schreibe SrvConfig"
        Me.btnWriteRes_SrvD.UseVisualStyleBackColor = True
        Me.btnWriteRes_SrvD.Visible = False
        '
        'tabProfilKopf
        '
        Me.tabProfilKopf.BackColor = System.Drawing.SystemColors.Control
        Me.tabProfilKopf.Controls.Add(Me.tabProfilkopfdaten)
        Me.tabProfilKopf.Controls.Add(Me.grpPrfkInputSettings)
        Me.tabProfilKopf.Controls.Add(Me.btnWriteRes_PrfK)
        Me.tabProfilKopf.Location = New System.Drawing.Point(4, 22)
        Me.tabProfilKopf.Name = "tabProfilKopf"
        Me.tabProfilKopf.Padding = New System.Windows.Forms.Padding(3)
        Me.tabProfilKopf.Size = New System.Drawing.Size(764, 365)
        Me.tabProfilKopf.TabIndex = 0
        Me.tabProfilKopf.Text = "Profilkopf"
        '
        'tabProfilkopfdaten
        '
        Me.tabProfilkopfdaten.Controls.Add(Me.tpProfilkopfdaten_All)
        Me.tabProfilkopfdaten.Location = New System.Drawing.Point(3, 6)
        Me.tabProfilkopfdaten.Multiline = True
        Me.tabProfilkopfdaten.Name = "tabProfilkopfdaten"
        Me.tabProfilkopfdaten.SelectedIndex = 0
        Me.tabProfilkopfdaten.Size = New System.Drawing.Size(597, 350)
        Me.tabProfilkopfdaten.TabIndex = 3
        '
        'tpProfilkopfdaten_All
        '
        Me.tpProfilkopfdaten_All.Location = New System.Drawing.Point(4, 22)
        Me.tpProfilkopfdaten_All.Name = "tpProfilkopfdaten_All"
        Me.tpProfilkopfdaten_All.Padding = New System.Windows.Forms.Padding(3)
        Me.tpProfilkopfdaten_All.Size = New System.Drawing.Size(589, 324)
        Me.tpProfilkopfdaten_All.TabIndex = 0
        Me.tpProfilkopfdaten_All.Text = "Kopfdaten (All)"
        Me.tpProfilkopfdaten_All.UseVisualStyleBackColor = True
        '
        'grpPrfkInputSettings
        '
        Me.grpPrfkInputSettings.BackColor = System.Drawing.Color.Transparent
        Me.grpPrfkInputSettings.Controls.Add(Me.btnSetInputs_PrfK)
        Me.grpPrfkInputSettings.Controls.Add(Me.btnResetPageSettings)
        Me.grpPrfkInputSettings.Controls.Add(Me.grpPrfkBackColor)
        Me.grpPrfkInputSettings.Controls.Add(Me.grpPrfkEnableSetting)
        Me.grpPrfkInputSettings.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.grpPrfkInputSettings.Location = New System.Drawing.Point(606, 6)
        Me.grpPrfkInputSettings.Name = "grpPrfkInputSettings"
        Me.grpPrfkInputSettings.Size = New System.Drawing.Size(150, 309)
        Me.grpPrfkInputSettings.TabIndex = 2
        Me.grpPrfkInputSettings.TabStop = False
        Me.grpPrfkInputSettings.Text = "Einstellungsvorgaben"
        '
        'btnSetInputs_PrfK
        '
        Me.btnSetInputs_PrfK.Location = New System.Drawing.Point(11, 277)
        Me.btnSetInputs_PrfK.Name = "btnSetInputs_PrfK"
        Me.btnSetInputs_PrfK.Size = New System.Drawing.Size(128, 26)
        Me.btnSetInputs_PrfK.TabIndex = 0
        Me.btnSetInputs_PrfK.Text = "Setze Einstellungen"
        Me.btnSetInputs_PrfK.UseVisualStyleBackColor = True
        '
        'btnResetPageSettings
        '
        Me.btnResetPageSettings.BackColor = System.Drawing.Color.Red
        Me.btnResetPageSettings.Location = New System.Drawing.Point(11, 229)
        Me.btnResetPageSettings.Name = "btnResetPageSettings"
        Me.btnResetPageSettings.Size = New System.Drawing.Size(128, 26)
        Me.btnResetPageSettings.TabIndex = 4
        Me.btnResetPageSettings.Text = "Reset Einstellungen"
        Me.btnResetPageSettings.UseVisualStyleBackColor = False
        '
        'grpPrfkBackColor
        '
        Me.grpPrfkBackColor.Controls.Add(Me.chkPrfkDelBackcolor)
        Me.grpPrfkBackColor.Controls.Add(Me.chkPrfkSetBackcolor)
        Me.grpPrfkBackColor.Controls.Add(Me.btnGetBackcolor_PrfK)
        Me.grpPrfkBackColor.Location = New System.Drawing.Point(11, 140)
        Me.grpPrfkBackColor.Name = "grpPrfkBackColor"
        Me.grpPrfkBackColor.Size = New System.Drawing.Size(128, 83)
        Me.grpPrfkBackColor.TabIndex = 3
        Me.grpPrfkBackColor.TabStop = False
        Me.grpPrfkBackColor.Text = "Hintergrundfarbe"
        '
        'chkPrfkDelBackcolor
        '
        Me.chkPrfkDelBackcolor.AutoSize = True
        Me.chkPrfkDelBackcolor.Location = New System.Drawing.Point(13, 59)
        Me.chkPrfkDelBackcolor.Name = "chkPrfkDelBackcolor"
        Me.chkPrfkDelBackcolor.Size = New System.Drawing.Size(67, 17)
        Me.chkPrfkDelBackcolor.TabIndex = 5
        Me.chkPrfkDelBackcolor.Text = "Löschen"
        Me.chkPrfkDelBackcolor.UseVisualStyleBackColor = True
        '
        'chkPrfkSetBackcolor
        '
        Me.chkPrfkSetBackcolor.Location = New System.Drawing.Point(105, 0)
        Me.chkPrfkSetBackcolor.Name = "chkPrfkSetBackcolor"
        Me.chkPrfkSetBackcolor.Size = New System.Drawing.Size(15, 15)
        Me.chkPrfkSetBackcolor.TabIndex = 4
        Me.chkPrfkSetBackcolor.Text = "CheckBox1"
        Me.chkPrfkSetBackcolor.UseVisualStyleBackColor = True
        '
        'btnGetBackcolor_PrfK
        '
        Me.btnGetBackcolor_PrfK.Location = New System.Drawing.Point(13, 20)
        Me.btnGetBackcolor_PrfK.Name = "btnGetBackcolor_PrfK"
        Me.btnGetBackcolor_PrfK.Size = New System.Drawing.Size(100, 28)
        Me.btnGetBackcolor_PrfK.TabIndex = 0
        Me.btnGetBackcolor_PrfK.Text = "Hintergrund"
        Me.btnGetBackcolor_PrfK.UseVisualStyleBackColor = True
        '
        'grpPrfkEnableSetting
        '
        Me.grpPrfkEnableSetting.Controls.Add(Me.chkPrfkSetEnable)
        Me.grpPrfkEnableSetting.Controls.Add(Me.chkPrfkStaff)
        Me.grpPrfkEnableSetting.Controls.Add(Me.chkPrfkChiefStaff)
        Me.grpPrfkEnableSetting.Controls.Add(Me.chkPrfkService)
        Me.grpPrfkEnableSetting.Controls.Add(Me.chkPrfkSupervisor)
        Me.grpPrfkEnableSetting.Controls.Add(Me.chkPrfkInVisible)
        Me.grpPrfkEnableSetting.Location = New System.Drawing.Point(11, 24)
        Me.grpPrfkEnableSetting.Name = "grpPrfkEnableSetting"
        Me.grpPrfkEnableSetting.Size = New System.Drawing.Size(128, 110)
        Me.grpPrfkEnableSetting.TabIndex = 2
        Me.grpPrfkEnableSetting.TabStop = False
        Me.grpPrfkEnableSetting.Text = "Freigaben"
        '
        'chkPrfkSetEnable
        '
        Me.chkPrfkSetEnable.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkPrfkSetEnable.Location = New System.Drawing.Point(105, 0)
        Me.chkPrfkSetEnable.Name = "chkPrfkSetEnable"
        Me.chkPrfkSetEnable.Size = New System.Drawing.Size(15, 15)
        Me.chkPrfkSetEnable.TabIndex = 5
        Me.chkPrfkSetEnable.Text = "CheckBox1"
        Me.chkPrfkSetEnable.UseVisualStyleBackColor = True
        '
        'chkPrfkStaff
        '
        Me.chkPrfkStaff.AutoSize = True
        Me.chkPrfkStaff.Location = New System.Drawing.Point(17, 89)
        Me.chkPrfkStaff.Name = "chkPrfkStaff"
        Me.chkPrfkStaff.Size = New System.Drawing.Size(68, 17)
        Me.chkPrfkStaff.TabIndex = 4
        Me.chkPrfkStaff.Text = "Bediener"
        Me.chkPrfkStaff.UseVisualStyleBackColor = True
        '
        'chkPrfkChiefStaff
        '
        Me.chkPrfkChiefStaff.AutoSize = True
        Me.chkPrfkChiefStaff.Location = New System.Drawing.Point(17, 72)
        Me.chkPrfkChiefStaff.Name = "chkPrfkChiefStaff"
        Me.chkPrfkChiefStaff.Size = New System.Drawing.Size(60, 17)
        Me.chkPrfkChiefStaff.TabIndex = 3
        Me.chkPrfkChiefStaff.Text = "Meister"
        Me.chkPrfkChiefStaff.UseVisualStyleBackColor = True
        '
        'chkPrfkService
        '
        Me.chkPrfkService.AutoSize = True
        Me.chkPrfkService.Location = New System.Drawing.Point(17, 55)
        Me.chkPrfkService.Name = "chkPrfkService"
        Me.chkPrfkService.Size = New System.Drawing.Size(62, 17)
        Me.chkPrfkService.TabIndex = 2
        Me.chkPrfkService.Text = "Service"
        Me.chkPrfkService.UseVisualStyleBackColor = True
        '
        'chkPrfkSupervisor
        '
        Me.chkPrfkSupervisor.AutoSize = True
        Me.chkPrfkSupervisor.Location = New System.Drawing.Point(17, 38)
        Me.chkPrfkSupervisor.Name = "chkPrfkSupervisor"
        Me.chkPrfkSupervisor.Size = New System.Drawing.Size(76, 17)
        Me.chkPrfkSupervisor.TabIndex = 1
        Me.chkPrfkSupervisor.Text = "Supervisor"
        Me.chkPrfkSupervisor.UseVisualStyleBackColor = True
        '
        'chkPrfkInVisible
        '
        Me.chkPrfkInVisible.AutoSize = True
        Me.chkPrfkInVisible.Location = New System.Drawing.Point(17, 21)
        Me.chkPrfkInVisible.Name = "chkPrfkInVisible"
        Me.chkPrfkInVisible.Size = New System.Drawing.Size(77, 17)
        Me.chkPrfkInVisible.TabIndex = 0
        Me.chkPrfkInVisible.Text = "Unsichtbar"
        Me.chkPrfkInVisible.UseVisualStyleBackColor = True
        '
        'btnWriteRes_PrfK
        '
        Me.btnWriteRes_PrfK.Location = New System.Drawing.Point(606, 321)
        Me.btnWriteRes_PrfK.Name = "btnWriteRes_PrfK"
        Me.btnWriteRes_PrfK.Size = New System.Drawing.Size(150, 35)
        Me.btnWriteRes_PrfK.TabIndex = 1
        Me.btnWriteRes_PrfK.Text = "Schreibe Ressourcen"
        Me.btnWriteRes_PrfK.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(117, 89)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(441, 324)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ContextMenuProfilkopf
        '
        Me.ContextMenuProfilkopf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuProfilkopfParamToPage})
        Me.ContextMenuProfilkopf.Name = "ContextMenuProfilkopf"
        Me.ContextMenuProfilkopf.Size = New System.Drawing.Size(160, 26)
        '
        'cMnuProfilkopfParamToPage
        '
        Me.cMnuProfilkopfParamToPage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuToPage_1, Me.cMnuToPage_2, Me.cMnuToPage_3, Me.cMnuToPage_4, Me.cMnuToPage_5, Me.cMnuToPage_6, Me.cMnuToPage_7, Me.cMnuToPage_8, Me.cMnuToPage_9, Me.cMnuToPage_All, Me.cMnuToPage_Ausblenden})
        Me.cMnuProfilkopfParamToPage.Image = CType(resources.GetObject("cMnuProfilkopfParamToPage.Image"), System.Drawing.Image)
        Me.cMnuProfilkopfParamToPage.Name = "cMnuProfilkopfParamToPage"
        Me.cMnuProfilkopfParamToPage.Size = New System.Drawing.Size(159, 22)
        Me.cMnuProfilkopfParamToPage.Text = "Setze in  Bereich"
        Me.cMnuProfilkopfParamToPage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_1
        '
        Me.cMnuToPage_1.Name = "cMnuToPage_1"
        Me.cMnuToPage_1.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_1.Text = "1"
        Me.cMnuToPage_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_2
        '
        Me.cMnuToPage_2.Name = "cMnuToPage_2"
        Me.cMnuToPage_2.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_2.Text = "2"
        '
        'cMnuToPage_3
        '
        Me.cMnuToPage_3.Name = "cMnuToPage_3"
        Me.cMnuToPage_3.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_3.Text = "3"
        Me.cMnuToPage_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_4
        '
        Me.cMnuToPage_4.Name = "cMnuToPage_4"
        Me.cMnuToPage_4.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_4.Text = "4"
        Me.cMnuToPage_4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_5
        '
        Me.cMnuToPage_5.Name = "cMnuToPage_5"
        Me.cMnuToPage_5.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_5.Text = "5"
        Me.cMnuToPage_5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_6
        '
        Me.cMnuToPage_6.Name = "cMnuToPage_6"
        Me.cMnuToPage_6.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_6.Text = "6"
        Me.cMnuToPage_6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_7
        '
        Me.cMnuToPage_7.Name = "cMnuToPage_7"
        Me.cMnuToPage_7.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_7.Text = "7"
        Me.cMnuToPage_7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_8
        '
        Me.cMnuToPage_8.Name = "cMnuToPage_8"
        Me.cMnuToPage_8.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_8.Text = "8"
        Me.cMnuToPage_8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_9
        '
        Me.cMnuToPage_9.Name = "cMnuToPage_9"
        Me.cMnuToPage_9.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_9.Text = "9"
        Me.cMnuToPage_9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_All
        '
        Me.cMnuToPage_All.Name = "cMnuToPage_All"
        Me.cMnuToPage_All.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_All.Text = "in alle Bereiche"
        Me.cMnuToPage_All.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cMnuToPage_Ausblenden
        '
        Me.cMnuToPage_Ausblenden.Name = "cMnuToPage_Ausblenden"
        Me.cMnuToPage_Ausblenden.Size = New System.Drawing.Size(153, 22)
        Me.cMnuToPage_Ausblenden.Text = "Ausblenden"
        '
        'lblSPS
        '
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.Location = New System.Drawing.Point(0, 477)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(772, 24)
        Me.lblSPS.TabIndex = 8
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmResTools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 566)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenueStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenueStrip
        Me.Name = "frmResTools"
        Me.Text = "ResourceTools"
        Me.MenueStrip.ResumeLayout(False)
        Me.MenueStrip.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.tabTools.ResumeLayout(False)
        Me.tabServerdaten.ResumeLayout(False)
        Me.pnlServerdaten.ResumeLayout(False)
        Me.grpSrvPathSelection.ResumeLayout(False)
        Me.pnlInputPath.ResumeLayout(False)
        Me.pnlInputPath.PerformLayout()
        Me.pnlSelPath.ResumeLayout(False)
        CType(Me.picSrvConfigPath, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picProdTargetPath, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picProdBackupPath, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabProfilKopf.ResumeLayout(False)
        Me.tabProfilkopfdaten.ResumeLayout(False)
        Me.grpPrfkInputSettings.ResumeLayout(False)
        Me.grpPrfkBackColor.ResumeLayout(False)
        Me.grpPrfkBackColor.PerformLayout()
        Me.grpPrfkEnableSetting.ResumeLayout(False)
        Me.grpPrfkEnableSetting.PerformLayout()
        Me.ContextMenuProfilkopf.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenueStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents mnuViewSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents tslactProjText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslActProjName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents progressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tabTools As System.Windows.Forms.TabControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tabProfilKopf As System.Windows.Forms.TabPage
    Friend WithEvents tabProfilkopfdaten As System.Windows.Forms.TabControl
    Friend WithEvents grpPrfkInputSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnSetInputs_PrfK As System.Windows.Forms.Button
    Friend WithEvents btnWriteRes_PrfK As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tpProfilkopfdaten_All As System.Windows.Forms.TabPage
    Friend WithEvents ContextMenuProfilkopf As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuProfilkopfParamToPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuToPage_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpPrfkEnableSetting As System.Windows.Forms.GroupBox
    Friend WithEvents chkPrfkChiefStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrfkService As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrfkSupervisor As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrfkInVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrfkStaff As System.Windows.Forms.CheckBox
    Friend WithEvents grpPrfkBackColor As System.Windows.Forms.GroupBox
    Friend WithEvents chkPrfkSetEnable As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrfkSetBackcolor As System.Windows.Forms.CheckBox
    Friend WithEvents btnGetBackcolor_PrfK As System.Windows.Forms.Button
    Friend WithEvents tabServerdaten As System.Windows.Forms.TabPage
    Friend WithEvents lblSPS As System.Windows.Forms.Label
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkPrfkDelBackcolor As System.Windows.Forms.CheckBox
    Friend WithEvents cMnuToPage_Ausblenden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnResetPageSettings As System.Windows.Forms.Button
    Friend WithEvents pnlServerdaten As System.Windows.Forms.Panel
    Friend WithEvents btnWriteRes_SrvD As System.Windows.Forms.Button
    Friend WithEvents grpSrvPathSelection As System.Windows.Forms.GroupBox
    Friend WithEvents pnlSelPath As System.Windows.Forms.Panel
    Friend WithEvents picSrvConfigPath As System.Windows.Forms.PictureBox
    Friend WithEvents picProdTargetPath As System.Windows.Forms.PictureBox
    Friend WithEvents picProdBackupPath As System.Windows.Forms.PictureBox
    Friend WithEvents pnlInputPath As System.Windows.Forms.Panel
    Friend WithEvents lblProdTargetPath As System.Windows.Forms.Label
    Friend WithEvents lblProdBackupPath As System.Windows.Forms.Label
    Friend WithEvents txtProdTargetPath As System.Windows.Forms.TextBox
    Friend WithEvents txtProdBackupPath As System.Windows.Forms.TextBox
    Friend WithEvents lblAppPath As System.Windows.Forms.Label
    Friend WithEvents txtApplPath As System.Windows.Forms.TextBox
    Friend WithEvents lblSrvConfigPath As System.Windows.Forms.Label
    Friend WithEvents txtSrvConfigPath As System.Windows.Forms.TextBox
    Friend WithEvents grpSrvAddData As System.Windows.Forms.GroupBox

End Class
