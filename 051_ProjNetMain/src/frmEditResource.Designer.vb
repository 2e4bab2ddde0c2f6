<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditResource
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditResource))
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip()
        Me.mnuTranslateCell = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTranslateAllEmpty = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReTranslateAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteAllResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteUnusedResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReImportResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.gridExport = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.C1FlexGrid1 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAllEmptyResourcesToExcelxls = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAllEmptyFilteredResources = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExportFilteredToExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAllResourcesToExcelxls = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromMDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFromExcelXLS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLanguageResource = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateNewLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateDBString = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.lblFilterSymbol = New System.Windows.Forms.ToolStripLabel()
        Me.txtFilterArea = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterAreaVal = New System.Windows.Forms.ToolStripTextBox()
        Me.txtFilterKey = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterKeyVal = New System.Windows.Forms.ToolStripTextBox()
        Me.txtFilterGerman = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterGermanVal = New System.Windows.Forms.ToolStripTextBox()
        Me.mnuDeleteFilter = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPopUp.SuspendLayout()
        CType(Me.gridExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.ContextMenuStrip = Me.mnuPopUp
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 49)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(872, 618)
        Me.grid.TabIndex = 1
        Me.grid.Text = "C1TrueDBGrid1"
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'mnuPopUp
        '
        Me.mnuPopUp.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTranslateCell, Me.mnuTranslateAllEmpty, Me.mnuReTranslateAll, Me.mnuDeleteRow, Me.mnuDeleteSelection, Me.mnuDeleteAllResources, Me.mnuDeleteUnusedResources, Me.mnuReImportResources})
        Me.mnuPopUp.Name = "mnuPopUp"
        Me.mnuPopUp.Size = New System.Drawing.Size(207, 180)
        '
        'mnuTranslateCell
        '
        Me.mnuTranslateCell.Name = "mnuTranslateCell"
        Me.mnuTranslateCell.Size = New System.Drawing.Size(206, 22)
        Me.mnuTranslateCell.Text = "Translate Cell"
        '
        'mnuTranslateAllEmpty
        '
        Me.mnuTranslateAllEmpty.Name = "mnuTranslateAllEmpty"
        Me.mnuTranslateAllEmpty.Size = New System.Drawing.Size(206, 22)
        Me.mnuTranslateAllEmpty.Text = "Translate All Empty"
        '
        'mnuReTranslateAll
        '
        Me.mnuReTranslateAll.Name = "mnuReTranslateAll"
        Me.mnuReTranslateAll.Size = New System.Drawing.Size(206, 22)
        Me.mnuReTranslateAll.Text = "ReTranslate All"
        '
        'mnuDeleteRow
        '
        Me.mnuDeleteRow.Name = "mnuDeleteRow"
        Me.mnuDeleteRow.Size = New System.Drawing.Size(206, 22)
        Me.mnuDeleteRow.Text = "Delete Row"
        '
        'mnuDeleteSelection
        '
        Me.mnuDeleteSelection.Name = "mnuDeleteSelection"
        Me.mnuDeleteSelection.Size = New System.Drawing.Size(206, 22)
        Me.mnuDeleteSelection.Text = "Delete Selection"
        '
        'mnuDeleteAllResources
        '
        Me.mnuDeleteAllResources.Name = "mnuDeleteAllResources"
        Me.mnuDeleteAllResources.Size = New System.Drawing.Size(206, 22)
        Me.mnuDeleteAllResources.Text = "Delete All Resources"
        '
        'mnuDeleteUnusedResources
        '
        Me.mnuDeleteUnusedResources.Name = "mnuDeleteUnusedResources"
        Me.mnuDeleteUnusedResources.Size = New System.Drawing.Size(206, 22)
        Me.mnuDeleteUnusedResources.Text = "Delete Unused Resources"
        '
        'mnuReImportResources
        '
        Me.mnuReImportResources.Name = "mnuReImportResources"
        Me.mnuReImportResources.Size = New System.Drawing.Size(206, 22)
        Me.mnuReImportResources.Text = "Re-Import Resources"
        '
        'gridExport
        '
        Me.gridExport.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridExport.Images.Add(CType(resources.GetObject("gridExport.Images"), System.Drawing.Image))
        Me.gridExport.Location = New System.Drawing.Point(109, 146)
        Me.gridExport.Margin = New System.Windows.Forms.Padding(2)
        Me.gridExport.Name = "gridExport"
        Me.gridExport.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridExport.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridExport.PreviewInfo.ZoomFactor = 75.0R
        Me.gridExport.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
        Me.gridExport.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridExport.PrintInfo.PageSettings = CType(resources.GetObject("gridExport.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridExport.Size = New System.Drawing.Size(48, 35)
        Me.gridExport.TabIndex = 2
        Me.gridExport.Text = "C1TrueDBGrid1"
        Me.gridExport.UseCompatibleTextRendering = False
        Me.gridExport.Visible = False
        Me.gridExport.PropBag = resources.GetString("gridExport.PropBag")
        '
        'C1FlexGrid1
        '
        Me.C1FlexGrid1.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.C1FlexGrid1.Location = New System.Drawing.Point(207, 136)
        Me.C1FlexGrid1.Margin = New System.Windows.Forms.Padding(2)
        Me.C1FlexGrid1.Name = "C1FlexGrid1"
        Me.C1FlexGrid1.Rows.DefaultSize = 21
        Me.C1FlexGrid1.Size = New System.Drawing.Size(80, 45)
        Me.C1FlexGrid1.TabIndex = 3
        Me.C1FlexGrid1.Visible = False
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuSave.Size = New System.Drawing.Size(43, 20)
        Me.mnuSave.Text = "Save"
        '
        'mnuExport
        '
        Me.mnuExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAllEmptyResourcesToExcelxls, Me.mnuAllEmptyFilteredResources, Me.mnuExportFilteredToExcel, Me.mnuAllResourcesToExcelxls})
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(52, 20)
        Me.mnuExport.Text = "Export"
        '
        'mnuAllEmptyResourcesToExcelxls
        '
        Me.mnuAllEmptyResourcesToExcelxls.Name = "mnuAllEmptyResourcesToExcelxls"
        Me.mnuAllEmptyResourcesToExcelxls.Size = New System.Drawing.Size(281, 22)
        Me.mnuAllEmptyResourcesToExcelxls.Text = "all empty Resources to Excel .xls"
        '
        'mnuAllEmptyFilteredResources
        '
        Me.mnuAllEmptyFilteredResources.Name = "mnuAllEmptyFilteredResources"
        Me.mnuAllEmptyFilteredResources.Size = New System.Drawing.Size(281, 22)
        Me.mnuAllEmptyFilteredResources.Text = "all empty filtered Resources to Excel .xls"
        '
        'mnuExportFilteredToExcel
        '
        Me.mnuExportFilteredToExcel.Name = "mnuExportFilteredToExcel"
        Me.mnuExportFilteredToExcel.Size = New System.Drawing.Size(281, 22)
        Me.mnuExportFilteredToExcel.Text = "all filtered Resources to Excel .xls"
        '
        'mnuAllResourcesToExcelxls
        '
        Me.mnuAllResourcesToExcelxls.Name = "mnuAllResourcesToExcelxls"
        Me.mnuAllResourcesToExcelxls.Size = New System.Drawing.Size(281, 22)
        Me.mnuAllResourcesToExcelxls.Text = "all Resources to Excel .xls"
        '
        'mnuImport
        '
        Me.mnuImport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportFromMDB, Me.ImportFromExcelXLS})
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(55, 20)
        Me.mnuImport.Text = "Import"
        '
        'ImportFromMDB
        '
        Me.ImportFromMDB.Name = "ImportFromMDB"
        Me.ImportFromMDB.Size = New System.Drawing.Size(150, 22)
        Me.ImportFromMDB.Text = "From .MDB"
        '
        'ImportFromExcelXLS
        '
        Me.ImportFromExcelXLS.Name = "ImportFromExcelXLS"
        Me.ImportFromExcelXLS.Size = New System.Drawing.Size(150, 22)
        Me.ImportFromExcelXLS.Text = "From Excel .xls"
        '
        'mnuLanguageResource
        '
        Me.mnuLanguageResource.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenerateNewLanguage, Me.mnuGenerateDBString, Me.mnuDeleteLanguage})
        Me.mnuLanguageResource.Name = "mnuLanguageResource"
        Me.mnuLanguageResource.Size = New System.Drawing.Size(71, 20)
        Me.mnuLanguageResource.Text = "Language"
        '
        'mnuGenerateNewLanguage
        '
        Me.mnuGenerateNewLanguage.Name = "mnuGenerateNewLanguage"
        Me.mnuGenerateNewLanguage.Size = New System.Drawing.Size(201, 22)
        Me.mnuGenerateNewLanguage.Text = "Generate new Language"
        '
        'mnuGenerateDBString
        '
        Me.mnuGenerateDBString.Name = "mnuGenerateDBString"
        Me.mnuGenerateDBString.Size = New System.Drawing.Size(201, 22)
        Me.mnuGenerateDBString.Text = "Generate MDB Strings"
        '
        'mnuDeleteLanguage
        '
        Me.mnuDeleteLanguage.Name = "mnuDeleteLanguage"
        Me.mnuDeleteLanguage.Size = New System.Drawing.Size(201, 22)
        Me.mnuDeleteLanguage.Text = "Delete Language"
        '
        'mnuExit
        '
        Me.mnuExit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(37, 20)
        Me.mnuExit.Text = "Exit"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSave, Me.mnuExport, Me.mnuImport, Me.mnuLanguageResource, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(872, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblFilterSymbol, Me.txtFilterArea, Me.FilterAreaVal, Me.txtFilterKey, Me.FilterKeyVal, Me.txtFilterGerman, Me.FilterGermanVal, Me.mnuDeleteFilter})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(872, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'lblFilterSymbol
        '
        Me.lblFilterSymbol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.lblFilterSymbol.Name = "lblFilterSymbol"
        Me.lblFilterSymbol.Size = New System.Drawing.Size(0, 22)
        Me.lblFilterSymbol.Text = "ToolStripLabel1"
        '
        'txtFilterArea
        '
        Me.txtFilterArea.Name = "txtFilterArea"
        Me.txtFilterArea.Size = New System.Drawing.Size(75, 25)
        Me.txtFilterArea.Text = "Filter Area:"
        '
        'FilterAreaVal
        '
        Me.FilterAreaVal.BackColor = System.Drawing.SystemColors.Window
        Me.FilterAreaVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilterAreaVal.Name = "FilterAreaVal"
        Me.FilterAreaVal.Size = New System.Drawing.Size(175, 25)
        '
        'txtFilterKey
        '
        Me.txtFilterKey.Name = "txtFilterKey"
        Me.txtFilterKey.Size = New System.Drawing.Size(70, 25)
        Me.txtFilterKey.Text = "Filter Key:"
        '
        'FilterKeyVal
        '
        Me.FilterKeyVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilterKeyVal.Name = "FilterKeyVal"
        Me.FilterKeyVal.Size = New System.Drawing.Size(175, 25)
        '
        'txtFilterGerman
        '
        Me.txtFilterGerman.Name = "txtFilterGerman"
        Me.txtFilterGerman.Size = New System.Drawing.Size(93, 25)
        Me.txtFilterGerman.Text = "Filter German:"
        '
        'FilterGermanVal
        '
        Me.FilterGermanVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilterGermanVal.Name = "FilterGermanVal"
        Me.FilterGermanVal.Size = New System.Drawing.Size(175, 25)
        '
        'mnuDeleteFilter
        '
        Me.mnuDeleteFilter.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuDeleteFilter.Name = "mnuDeleteFilter"
        Me.mnuDeleteFilter.Size = New System.Drawing.Size(81, 25)
        Me.mnuDeleteFilter.Text = "Delete Filter"
        '
        'frmEditResource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(872, 667)
        Me.Controls.Add(Me.C1FlexGrid1)
        Me.Controls.Add(Me.gridExport)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmEditResource"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Resource"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPopUp.ResumeLayout(False)
        CType(Me.gridExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1FlexGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid


    Friend WithEvents gridExport As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Friend WithEvents C1FlexGrid1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExportFilteredToExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportFromMDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportFromExcelXLS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguageResource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateNewLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateDBString As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTranslateCell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTranslateAllEmpty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReTranslateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteAllResources As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteUnusedResources As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReImportResources As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllEmptyResourcesToExcelxls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllResourcesToExcelxls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAllEmptyFilteredResources As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents txtFilterArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterAreaVal As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents txtFilterKey As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterKeyVal As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents txtFilterGerman As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterGermanVal As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents mnuDeleteFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblFilterSymbol As System.Windows.Forms.ToolStripLabel
End Class
