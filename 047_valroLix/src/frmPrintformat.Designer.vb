<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintformat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintformat))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportFormat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportFromProdFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImportFromDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTestPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDownload = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridFormatFiles = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cMnuEditData = New System.Windows.Forms.ContextMenuStrip()
        Me.cMnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.lblFormatFile = New System.Windows.Forms.ToolStripLabel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.txtFormat = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.lblFormatIdent = New System.Windows.Forms.ToolStripLabel()
        Me.txtFormatIdent = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblFormatTyp = New System.Windows.Forms.ToolStripLabel()
        Me.cmbFormatTyp = New System.Windows.Forms.ToolStripComboBox()
        Me.lblFormatArt = New System.Windows.Forms.ToolStripLabel()
        Me.cmbFormatArt = New System.Windows.Forms.ToolStripComboBox()
        Me.txtFormatHelp = New System.Windows.Forms.TextBox()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.MenuStrip.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridFormatFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cMnuEditData.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 461)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(772, 65)
        Me.Panel1.TabIndex = 0
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuRefresh, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(772, 24)
        Me.MenuStrip.TabIndex = 1
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuImport, Me.mnuSave, Me.mnuSaveAs, Me.ToolStripSeparator3, Me.mnuDelete, Me.ToolStripSeparator6, Me.mnuTestPrint, Me.mnuDownload, Me.ToolStripSeparator1, Me.mnuVersion})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuNew
        '
        Me.mnuNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Size = New System.Drawing.Size(155, 22)
        Me.mnuNew.Text = "Neu"
        '
        'mnuImport
        '
        Me.mnuImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportFormat, Me.mnuImportFromProdFile, Me.mnuImportFromDB})
        Me.mnuImport.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(155, 22)
        Me.mnuImport.Text = "Import"
        '
        'mnuImportFormat
        '
        Me.mnuImportFormat.Image = CType(resources.GetObject("mnuImportFormat.Image"), System.Drawing.Image)
        Me.mnuImportFormat.Name = "mnuImportFormat"
        Me.mnuImportFormat.Size = New System.Drawing.Size(152, 22)
        Me.mnuImportFormat.Text = "Formatvorlage"
        '
        'mnuImportFromProdFile
        '
        Me.mnuImportFromProdFile.Image = CType(resources.GetObject("mnuImportFromProdFile.Image"), System.Drawing.Image)
        Me.mnuImportFromProdFile.Name = "mnuImportFromProdFile"
        Me.mnuImportFromProdFile.Size = New System.Drawing.Size(152, 22)
        Me.mnuImportFromProdFile.Text = "aus Datei"
        '
        'mnuImportFromDB
        '
        Me.mnuImportFromDB.Image = CType(resources.GetObject("mnuImportFromDB.Image"), System.Drawing.Image)
        Me.mnuImportFromDB.Name = "mnuImportFromDB"
        Me.mnuImportFromDB.Size = New System.Drawing.Size(152, 22)
        Me.mnuImportFromDB.Text = "aus Datenbank"
        '
        'mnuSave
        '
        Me.mnuSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(155, 22)
        Me.mnuSave.Text = "Speichern"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(155, 22)
        Me.mnuSaveAs.Text = "Speichern als ..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(152, 6)
        '
        'mnuDelete
        '
        Me.mnuDelete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(155, 22)
        Me.mnuDelete.Text = "Löschen"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(152, 6)
        '
        'mnuTestPrint
        '
        Me.mnuTestPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuTestPrint.Name = "mnuTestPrint"
        Me.mnuTestPrint.Size = New System.Drawing.Size(155, 22)
        Me.mnuTestPrint.Text = "Testdruck"
        '
        'mnuDownload
        '
        Me.mnuDownload.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDownload.Name = "mnuDownload"
        Me.mnuDownload.Size = New System.Drawing.Size(155, 22)
        Me.mnuDownload.Text = "Download"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(152, 6)
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(155, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(136, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(87, 20)
        Me.mnuRefresh.Text = "Aktualisieren"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip2.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInfo})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 412)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(772, 25)
        Me.ToolStrip2.TabIndex = 4
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'lblInfo
        '
        Me.lblInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblInfo.Image = CType(resources.GetObject("lblInfo.Image"), System.Drawing.Image)
        Me.lblInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(48, 22)
        Me.lblInfo.Text = "Info"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridFormatFiles)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ToolStrip3)
        Me.SplitContainer1.Panel1MinSize = 200
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(772, 388)
        Me.SplitContainer1.SplitterDistance = 253
        Me.SplitContainer1.TabIndex = 5
        '
        'gridFormatFiles
        '
        Me.gridFormatFiles.AllowColSelect = False
        Me.gridFormatFiles.AllowUpdate = False
        Me.gridFormatFiles.ContextMenuStrip = Me.cMnuEditData
        Me.gridFormatFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridFormatFiles.GroupByCaption = ""
        Me.gridFormatFiles.Images.Add(CType(resources.GetObject("gridFormatFiles.Images"), System.Drawing.Image))
        Me.gridFormatFiles.Location = New System.Drawing.Point(0, 25)
        Me.gridFormatFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.gridFormatFiles.Name = "gridFormatFiles"
        Me.gridFormatFiles.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridFormatFiles.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridFormatFiles.PreviewInfo.ZoomFactor = 75.0R
        Me.gridFormatFiles.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.gridFormatFiles.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridFormatFiles.PrintInfo.PageSettings = CType(resources.GetObject("gridFormatFiles.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridFormatFiles.RecordSelectorWidth = 16
        Me.gridFormatFiles.RowHeight = 22
        Me.gridFormatFiles.Size = New System.Drawing.Size(253, 363)
        Me.gridFormatFiles.TabIndex = 120
        Me.gridFormatFiles.Text = "C1TrueDBGrid1"
        Me.gridFormatFiles.UseCompatibleTextRendering = False
        Me.gridFormatFiles.PropBag = resources.GetString("gridFormatFiles.PropBag")
        '
        'cMnuEditData
        '
        Me.cMnuEditData.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cMnuEditData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuDelete})
        Me.cMnuEditData.Name = "cMnuEditData"
        Me.cMnuEditData.Size = New System.Drawing.Size(119, 26)
        '
        'cMnuDelete
        '
        Me.cMnuDelete.Name = "cMnuDelete"
        Me.cMnuDelete.Size = New System.Drawing.Size(118, 22)
        Me.cMnuDelete.Text = "Löschen"
        '
        'ToolStrip3
        '
        Me.ToolStrip3.BackColor = System.Drawing.Color.LightSkyBlue
        Me.ToolStrip3.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblFormatFile})
        Me.ToolStrip3.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip3.Size = New System.Drawing.Size(253, 25)
        Me.ToolStrip3.TabIndex = 4
        Me.ToolStrip3.Text = "ToolStrip3"
        '
        'lblFormatFile
        '
        Me.lblFormatFile.Name = "lblFormatFile"
        Me.lblFormatFile.Size = New System.Drawing.Size(84, 22)
        Me.lblFormatFile.Text = "Formatdateien"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtFormat)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.ToolStrip1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.txtFormatHelp)
        Me.SplitContainer2.Size = New System.Drawing.Size(515, 388)
        Me.SplitContainer2.SplitterDistance = 308
        Me.SplitContainer2.TabIndex = 0
        '
        'txtFormat
        '
        Me.txtFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormat.Location = New System.Drawing.Point(0, 25)
        Me.txtFormat.Multiline = True
        Me.txtFormat.Name = "txtFormat"
        Me.txtFormat.Size = New System.Drawing.Size(511, 259)
        Me.txtFormat.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtComment)
        Me.Panel2.Controls.Add(Me.lblComment)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 284)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(511, 20)
        Me.Panel2.TabIndex = 4
        '
        'txtComment
        '
        Me.txtComment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtComment.Location = New System.Drawing.Point(63, 0)
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(448, 20)
        Me.txtComment.TabIndex = 1
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblComment.Location = New System.Drawing.Point(0, 0)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(63, 13)
        Me.lblComment.TabIndex = 0
        Me.lblComment.Text = "Kommentar:"
        Me.lblComment.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblFormatIdent, Me.txtFormatIdent, Me.ToolStripSeparator5, Me.lblFormatTyp, Me.cmbFormatTyp, Me.lblFormatArt, Me.cmbFormatArt})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(511, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'lblFormatIdent
        '
        Me.lblFormatIdent.Name = "lblFormatIdent"
        Me.lblFormatIdent.Size = New System.Drawing.Size(37, 22)
        Me.lblFormatIdent.Text = "Ident:"
        '
        'txtFormatIdent
        '
        Me.txtFormatIdent.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.txtFormatIdent.Name = "txtFormatIdent"
        Me.txtFormatIdent.Size = New System.Drawing.Size(100, 25)
        ' Mono's tool strip gives the hosted TextBox no width of its own (0, not drawn): its minimum keeps the 100.
        Me.txtFormatIdent.TextBox.MinimumSize = New System.Drawing.Size(100, 0)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'lblFormatTyp
        '
        Me.lblFormatTyp.Name = "lblFormatTyp"
        Me.lblFormatTyp.Size = New System.Drawing.Size(29, 22)
        Me.lblFormatTyp.Text = "Typ:"
        '
        'cmbFormatTyp
        '
        Me.cmbFormatTyp.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.cmbFormatTyp.Items.AddRange(New Object() {"Anyone", "Intermec", "Imaje", "Sato", "Zebra", "Laser"})
        Me.cmbFormatTyp.Name = "cmbFormatTyp"
        Me.cmbFormatTyp.Size = New System.Drawing.Size(121, 25)
        '
        'lblFormatArt
        '
        Me.lblFormatArt.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblFormatArt.Name = "lblFormatArt"
        Me.lblFormatArt.Size = New System.Drawing.Size(26, 22)
        Me.lblFormatArt.Text = "Art:"
        '
        'cmbFormatArt
        '
        Me.cmbFormatArt.Name = "cmbFormatArt"
        Me.cmbFormatArt.Size = New System.Drawing.Size(121, 25)
        '
        'txtFormatHelp
        '
        Me.txtFormatHelp.BackColor = System.Drawing.SystemColors.Info
        Me.txtFormatHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFormatHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormatHelp.Location = New System.Drawing.Point(0, 0)
        Me.txtFormatHelp.Multiline = True
        Me.txtFormatHelp.Name = "txtFormatHelp"
        Me.txtFormatHelp.ReadOnly = True
        Me.txtFormatHelp.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFormatHelp.Size = New System.Drawing.Size(511, 72)
        Me.txtFormatHelp.TabIndex = 0
        Me.txtFormatHelp.TabStop = False
        '
        'lblSPS
        '
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.Location = New System.Drawing.Point(0, 437)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(772, 24)
        Me.lblSPS.TabIndex = 0
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmPrintformat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 526)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPrintformat"
        Me.Text = "Etikettenformat"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridFormatFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cMnuEditData.ResumeLayout(False)
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip As MenuStrip
    Friend WithEvents mnuExit As ToolStripMenuItem
    Friend WithEvents mnuData As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents lblInfo As ToolStripLabel
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Panel1 As Panel
    Friend WithEvents mnuNew As ToolStripMenuItem
    Friend WithEvents mnuSave As ToolStripMenuItem
    Friend WithEvents mnuSaveAs As ToolStripMenuItem
    Friend WithEvents mnuDelete As ToolStripMenuItem
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents lblFormatIdent As ToolStripLabel
    Friend WithEvents txtFormatIdent As ToolStripTextBox
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents lblFormatTyp As ToolStripLabel
    Friend WithEvents cmbFormatTyp As ToolStripComboBox
    Friend WithEvents txtFormatHelp As TextBox
    Friend WithEvents ToolStrip3 As ToolStrip
    Friend WithEvents lblFormatFile As ToolStripLabel
    Friend WithEvents txtFormat As TextBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents txtComment As TextBox
    Friend WithEvents lblComment As Label
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents mnuTestPrint As ToolStripMenuItem
    Friend WithEvents mnuDownload As ToolStripMenuItem
    Friend WithEvents mnuImport As ToolStripMenuItem
    Friend WithEvents mnuImportFormat As ToolStripMenuItem
    Friend WithEvents mnuImportFromProdFile As ToolStripMenuItem
    Friend WithEvents mnuImportFromDB As ToolStripMenuItem
    Friend WithEvents cMnuEditData As ContextMenuStrip
    Friend WithEvents cMnuDelete As ToolStripMenuItem
    Friend WithEvents lblSPS As Label
    Friend WithEvents gridFormatFiles As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuRefresh As ToolStripMenuItem
    Friend WithEvents lblFormatArt As ToolStripLabel
    Friend WithEvents cmbFormatArt As ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents mnuVersion As ToolStripMenuItem
    Friend WithEvents mnuSubVersion As ToolStripMenuItem
End Class
