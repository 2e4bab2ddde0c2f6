<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.cmdlesenmain = New System.Windows.Forms.Button
        Me.cmdeinlesensub = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.StatusBarText = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ScanDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.chkNoMessage = New System.Windows.Forms.ToolStripMenuItem
        Me.chkNoSQL = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTableInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.dgvHerstellerListe = New System.Windows.Forms.DataGridView
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.cmdAllNone = New System.Windows.Forms.Button
        Me.chkColumn = New System.Windows.Forms.CheckedListBox
        Me.dgvMain = New System.Windows.Forms.DataGridView
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel
        Me.ContextDGV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDGVMainFixieren = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDGVMainUnFix = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDGVMainMoveBeginning = New System.Windows.Forms.ToolStripMenuItem
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel12 = New System.Windows.Forms.TableLayoutPanel
        Me.grpIf = New GroupBoxSpecial
        Me.chkIf = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.cmbIfSpalte = New System.Windows.Forms.ComboBox
        Me.cmbIfOperator = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbIfVergleich = New System.Windows.Forms.ComboBox
        Me.GroupBoxSpecial2 = New GroupBoxSpecial
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdIfThen = New System.Windows.Forms.Button
        Me.cmbThenZielSpalte = New System.Windows.Forms.ComboBox
        Me.txtThenWert = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBoxSpecial3 = New GroupBoxSpecial
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.cmbOrBezugsSpalte = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdOr = New System.Windows.Forms.Button
        Me.cmbOrOperator = New System.Windows.Forms.ComboBox
        Me.txtOrWert = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbOrZielSpalte = New System.Windows.Forms.ComboBox
        Me.GroupBoxSpecial4 = New GroupBoxSpecial
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel
        Me.optNCAbfrage = New System.Windows.Forms.RadioButton
        Me.optHerstellerliste = New System.Windows.Forms.RadioButton
        Me.optProfilliste = New System.Windows.Forms.RadioButton
        Me.optNCParameter = New System.Windows.Forms.RadioButton
        Me.optBearbeitungsdaten = New System.Windows.Forms.RadioButton
        Me.optStahldaten = New System.Windows.Forms.RadioButton
        Me.GroupBoxSpecial5 = New GroupBoxSpecial
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel
        Me.Label9 = New System.Windows.Forms.Label
        Me.chkFilter3 = New System.Windows.Forms.CheckBox
        Me.chkFilter2 = New System.Windows.Forms.CheckBox
        Me.chkFilter1 = New System.Windows.Forms.CheckBox
        Me.lstFilter1_vergleich = New System.Windows.Forms.ComboBox
        Me.lstFilter2_vergleich = New System.Windows.Forms.ComboBox
        Me.lstFilter3_vergleich = New System.Windows.Forms.ComboBox
        Me.cmbFilter3_vergleich = New System.Windows.Forms.ComboBox
        Me.cmbFilter2_vergleich = New System.Windows.Forms.ComboBox
        Me.cmbFilter1_vergleich = New System.Windows.Forms.ComboBox
        Me.lstFilter1 = New System.Windows.Forms.ComboBox
        Me.lstFilter2 = New System.Windows.Forms.ComboBox
        Me.lstFilter3 = New System.Windows.Forms.ComboBox
        Me.chkFilter1Or = New System.Windows.Forms.CheckBox
        Me.chkFilter2Or = New System.Windows.Forms.CheckBox
        Me.chkFilter3Or = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.dgvHerstellerListe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.ContextDGV.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.MainLayout.SuspendLayout()
        Me.TableLayoutPanel12.SuspendLayout()
        Me.grpIf.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBoxSpecial2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.GroupBoxSpecial3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBoxSpecial4.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.GroupBoxSpecial5.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdlesenmain
        '
        Me.cmdlesenmain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdlesenmain.Location = New System.Drawing.Point(3, 3)
        Me.cmdlesenmain.Name = "cmdlesenmain"
        Me.cmdlesenmain.Size = New System.Drawing.Size(94, 23)
        Me.cmdlesenmain.TabIndex = 2
        Me.cmdlesenmain.Text = "Einlesen Main"
        Me.cmdlesenmain.UseVisualStyleBackColor = True
        '
        'cmdeinlesensub
        '
        Me.cmdeinlesensub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdeinlesensub.Location = New System.Drawing.Point(3, 3)
        Me.cmdeinlesensub.Name = "cmdeinlesensub"
        Me.cmdeinlesensub.Size = New System.Drawing.Size(94, 23)
        Me.cmdeinlesensub.TabIndex = 26
        Me.cmdeinlesensub.Text = "Einlesen Sub"
        Me.cmdeinlesensub.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBarText})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 708)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1008, 22)
        Me.StatusStrip1.TabIndex = 29
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusBarText
        '
        Me.StatusBarText.Name = "StatusBarText"
        Me.StatusBarText.Size = New System.Drawing.Size(993, 17)
        Me.StatusBarText.Spring = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 24)
        Me.MenuStrip1.TabIndex = 30
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScanDBToolStripMenuItem, Me.SelectDBToolStripMenuItem, Me.chkNoMessage, Me.chkNoSQL, Me.ToolStripSeparator1, Me.ExtrasToolStripMenuItem, Me.BeendenToolStripMenuItem})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.DateiToolStripMenuItem.Text = "Datei"
        '
        'ScanDBToolStripMenuItem
        '
        Me.ScanDBToolStripMenuItem.Name = "ScanDBToolStripMenuItem"
        Me.ScanDBToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ScanDBToolStripMenuItem.Text = "Scan DB"
        '
        'SelectDBToolStripMenuItem
        '
        Me.SelectDBToolStripMenuItem.Name = "SelectDBToolStripMenuItem"
        Me.SelectDBToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.SelectDBToolStripMenuItem.Text = "Select DB"
        '
        'chkNoMessage
        '
        Me.chkNoMessage.CheckOnClick = True
        Me.chkNoMessage.Name = "chkNoMessage"
        Me.chkNoMessage.Size = New System.Drawing.Size(166, 22)
        Me.chkNoMessage.Text = "keine Meldungen"
        '
        'chkNoSQL
        '
        Me.chkNoSQL.CheckOnClick = True
        Me.chkNoSQL.Name = "chkNoSQL"
        Me.chkNoSQL.Size = New System.Drawing.Size(166, 22)
        Me.chkNoSQL.Text = "kein SQL_String"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTableInfo})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'mnuTableInfo
        '
        Me.mnuTableInfo.Name = "mnuTableInfo"
        Me.mnuTableInfo.Size = New System.Drawing.Size(124, 22)
        Me.mnuTableInfo.Text = "TableInfo"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.7485!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.43713!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.75017!))
        Me.TableLayoutPanel2.Controls.Add(Me.grpIf, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBoxSpecial2, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBoxSpecial3, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 597)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1002, 84)
        Me.TableLayoutPanel2.TabIndex = 33
        '
        'dgvHerstellerListe
        '
        Me.dgvHerstellerListe.AllowUserToAddRows = False
        Me.dgvHerstellerListe.AllowUserToDeleteRows = False
        Me.dgvHerstellerListe.AllowUserToOrderColumns = True
        Me.dgvHerstellerListe.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHerstellerListe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvHerstellerListe.Location = New System.Drawing.Point(3, 38)
        Me.dgvHerstellerListe.MultiSelect = False
        Me.dgvHerstellerListe.Name = "dgvHerstellerListe"
        Me.dgvHerstellerListe.ReadOnly = True
        Me.dgvHerstellerListe.Size = New System.Drawing.Size(323, 387)
        Me.dgvHerstellerListe.TabIndex = 5
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.AutoScroll = True
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel8, 0, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 24)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 3
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(1008, 684)
        Me.TableLayoutPanel5.TabIndex = 34
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 163)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.MainLayout)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TableLayoutPanel6)
        Me.SplitContainer1.Size = New System.Drawing.Size(1002, 428)
        Me.SplitContainer1.SplitterDistance = 669
        Me.SplitContainer1.TabIndex = 0
        '
        'cmdAllNone
        '
        Me.cmdAllNone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdAllNone.Location = New System.Drawing.Point(566, 3)
        Me.cmdAllNone.Name = "cmdAllNone"
        Me.cmdAllNone.Size = New System.Drawing.Size(94, 23)
        Me.cmdAllNone.TabIndex = 4
        Me.cmdAllNone.Text = "All / None"
        Me.cmdAllNone.UseVisualStyleBackColor = True
        '
        'chkColumn
        '
        Me.chkColumn.CheckOnClick = True
        Me.chkColumn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkColumn.FormattingEnabled = True
        Me.chkColumn.HorizontalScrollbar = True
        Me.chkColumn.Location = New System.Drawing.Point(103, 3)
        Me.chkColumn.Name = "chkColumn"
        Me.chkColumn.Size = New System.Drawing.Size(457, 23)
        Me.chkColumn.TabIndex = 3
        '
        'dgvMain
        '
        Me.dgvMain.AllowUserToAddRows = False
        Me.dgvMain.AllowUserToDeleteRows = False
        Me.dgvMain.AllowUserToOrderColumns = True
        Me.dgvMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMain.Location = New System.Drawing.Point(3, 38)
        Me.dgvMain.MultiSelect = False
        Me.dgvMain.Name = "dgvMain"
        Me.dgvMain.Size = New System.Drawing.Size(663, 387)
        Me.dgvMain.TabIndex = 3
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.dgvHerstellerListe, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.TableLayoutPanel7, 0, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 2
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(329, 428)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.Controls.Add(Me.GroupBoxSpecial4, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.GroupBoxSpecial5, 1, 0)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(1002, 154)
        Me.TableLayoutPanel8.TabIndex = 1
        '
        'ContextDGV
        '
        Me.ContextDGV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDGVMainFixieren, Me.mnuDGVMainUnFix, Me.mnuDGVMainMoveBeginning})
        Me.ContextDGV.Name = "ContextDGV"
        Me.ContextDGV.Size = New System.Drawing.Size(219, 70)
        '
        'mnuDGVMainFixieren
        '
        Me.mnuDGVMainFixieren.Name = "mnuDGVMainFixieren"
        Me.mnuDGVMainFixieren.Size = New System.Drawing.Size(218, 22)
        Me.mnuDGVMainFixieren.Text = "Spalte fixieren"
        '
        'mnuDGVMainUnFix
        '
        Me.mnuDGVMainUnFix.Name = "mnuDGVMainUnFix"
        Me.mnuDGVMainUnFix.Size = New System.Drawing.Size(218, 22)
        Me.mnuDGVMainUnFix.Text = "Fixierung aufheben"
        '
        'mnuDGVMainMoveBeginning
        '
        Me.mnuDGVMainMoveBeginning.Name = "mnuDGVMainMoveBeginning"
        Me.mnuDGVMainMoveBeginning.Size = New System.Drawing.Size(218, 22)
        Me.mnuDGVMainMoveBeginning.Text = "Spalte nach vorne schieben"
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 2
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.cmdeinlesensub, 0, 0)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 1
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(323, 29)
        Me.TableLayoutPanel7.TabIndex = 6
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Controls.Add(Me.TableLayoutPanel12, 0, 0)
        Me.MainLayout.Controls.Add(Me.dgvMain, 0, 1)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Name = "MainLayout"
        Me.MainLayout.RowCount = 2
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Size = New System.Drawing.Size(669, 428)
        Me.MainLayout.TabIndex = 0
        '
        'TableLayoutPanel12
        '
        Me.TableLayoutPanel12.ColumnCount = 3
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel12.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel12.Controls.Add(Me.cmdAllNone, 2, 0)
        Me.TableLayoutPanel12.Controls.Add(Me.cmdlesenmain, 0, 0)
        Me.TableLayoutPanel12.Controls.Add(Me.chkColumn, 1, 0)
        Me.TableLayoutPanel12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel12.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel12.Name = "TableLayoutPanel12"
        Me.TableLayoutPanel12.RowCount = 1
        Me.TableLayoutPanel12.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel12.Size = New System.Drawing.Size(663, 29)
        Me.TableLayoutPanel12.TabIndex = 0
        '
        'grpIf
        '
        Me.grpIf.BackColor = System.Drawing.SystemColors.Control
        Me.grpIf.Controls.Add(Me.chkIf)
        Me.grpIf.Controls.Add(Me.TableLayoutPanel1)
        Me.grpIf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpIf.ForeColor = System.Drawing.Color.DarkOrange
        Me.grpIf.Location = New System.Drawing.Point(3, 3)
        Me.grpIf.MinimumSize = New System.Drawing.Size(200, 0)
        Me.grpIf.Name = "grpIf"
        Me.grpIf.Size = New System.Drawing.Size(252, 78)
        Me.grpIf.TabIndex = 31
        Me.grpIf.TabStop = False
        Me.grpIf.Text = "Wenn"
        '
        'chkIf
        '
        Me.chkIf.AutoSize = True
        Me.chkIf.Location = New System.Drawing.Point(231, 0)
        Me.chkIf.Name = "chkIf"
        Me.chkIf.Size = New System.Drawing.Size(15, 14)
        Me.chkIf.TabIndex = 1
        Me.chkIf.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cmbIfSpalte, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbIfOperator, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbIfVergleich, 2, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(246, 59)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'cmbIfSpalte
        '
        Me.cmbIfSpalte.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbIfSpalte.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbIfSpalte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbIfSpalte.Enabled = False
        Me.cmbIfSpalte.FormattingEnabled = True
        Me.cmbIfSpalte.Location = New System.Drawing.Point(3, 32)
        Me.cmbIfSpalte.Name = "cmbIfSpalte"
        Me.cmbIfSpalte.Size = New System.Drawing.Size(97, 21)
        Me.cmbIfSpalte.Sorted = True
        Me.cmbIfSpalte.TabIndex = 11
        '
        'cmbIfOperator
        '
        Me.cmbIfOperator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbIfOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIfOperator.FormattingEnabled = True
        Me.cmbIfOperator.Items.AddRange(New Object() {"=", ">", "<", ">=", "<="})
        Me.cmbIfOperator.Location = New System.Drawing.Point(106, 32)
        Me.cmbIfOperator.Name = "cmbIfOperator"
        Me.cmbIfOperator.Size = New System.Drawing.Size(34, 21)
        Me.cmbIfOperator.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(3, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Spalte"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(146, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Vergleichswert"
        '
        'cmbIfVergleich
        '
        Me.cmbIfVergleich.Enabled = False
        Me.cmbIfVergleich.FormattingEnabled = True
        Me.cmbIfVergleich.Location = New System.Drawing.Point(146, 32)
        Me.cmbIfVergleich.Name = "cmbIfVergleich"
        Me.cmbIfVergleich.Size = New System.Drawing.Size(97, 21)
        Me.cmbIfVergleich.Sorted = True
        Me.cmbIfVergleich.TabIndex = 30
        '
        'GroupBoxSpecial2
        '
        Me.GroupBoxSpecial2.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBoxSpecial2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxSpecial2.ForeColor = System.Drawing.Color.DarkOrange
        Me.GroupBoxSpecial2.Location = New System.Drawing.Point(261, 3)
        Me.GroupBoxSpecial2.Name = "GroupBoxSpecial2"
        Me.GroupBoxSpecial2.Size = New System.Drawing.Size(309, 78)
        Me.GroupBoxSpecial2.TabIndex = 32
        Me.GroupBoxSpecial2.TabStop = False
        Me.GroupBoxSpecial2.Text = "Dann WERT"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Label6, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.cmdIfThen, 2, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.cmbThenZielSpalte, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.txtThenWert, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label3, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(303, 59)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(3, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(105, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "Zielspalte"
        '
        'cmdIfThen
        '
        Me.cmdIfThen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdIfThen.ForeColor = System.Drawing.Color.Black
        Me.cmdIfThen.Location = New System.Drawing.Point(225, 32)
        Me.cmdIfThen.Name = "cmdIfThen"
        Me.cmdIfThen.Size = New System.Drawing.Size(75, 24)
        Me.cmdIfThen.TabIndex = 10
        Me.cmdIfThen.Text = "Ausführen"
        Me.cmdIfThen.UseVisualStyleBackColor = True
        '
        'cmbThenZielSpalte
        '
        Me.cmbThenZielSpalte.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbThenZielSpalte.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbThenZielSpalte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbThenZielSpalte.FormattingEnabled = True
        Me.cmbThenZielSpalte.Location = New System.Drawing.Point(3, 32)
        Me.cmbThenZielSpalte.Name = "cmbThenZielSpalte"
        Me.cmbThenZielSpalte.Size = New System.Drawing.Size(105, 21)
        Me.cmbThenZielSpalte.Sorted = True
        Me.cmbThenZielSpalte.TabIndex = 12
        '
        'txtThenWert
        '
        Me.txtThenWert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtThenWert.Location = New System.Drawing.Point(114, 32)
        Me.txtThenWert.Name = "txtThenWert"
        Me.txtThenWert.Size = New System.Drawing.Size(105, 20)
        Me.txtThenWert.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(114, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Wert"
        '
        'GroupBoxSpecial3
        '
        Me.GroupBoxSpecial3.Controls.Add(Me.TableLayoutPanel4)
        Me.GroupBoxSpecial3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxSpecial3.ForeColor = System.Drawing.Color.DarkOrange
        Me.GroupBoxSpecial3.Location = New System.Drawing.Point(576, 3)
        Me.GroupBoxSpecial3.Name = "GroupBoxSpecial3"
        Me.GroupBoxSpecial3.Size = New System.Drawing.Size(423, 78)
        Me.GroupBoxSpecial3.TabIndex = 33
        Me.GroupBoxSpecial3.TabStop = False
        Me.GroupBoxSpecial3.Text = "Oder Berechnung"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 5
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.cmbOrBezugsSpalte, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.cmdOr, 4, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbOrOperator, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.txtOrWert, 2, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Label5, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Label7, 3, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbOrZielSpalte, 3, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 2
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(417, 59)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'cmbOrBezugsSpalte
        '
        Me.cmbOrBezugsSpalte.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbOrBezugsSpalte.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbOrBezugsSpalte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbOrBezugsSpalte.FormattingEnabled = True
        Me.cmbOrBezugsSpalte.Location = New System.Drawing.Point(3, 32)
        Me.cmbOrBezugsSpalte.Name = "cmbOrBezugsSpalte"
        Me.cmbOrBezugsSpalte.Size = New System.Drawing.Size(93, 21)
        Me.cmbOrBezugsSpalte.Sorted = True
        Me.cmbOrBezugsSpalte.TabIndex = 33
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(3, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 13)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Bezugsspalte"
        '
        'cmdOr
        '
        Me.cmdOr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOr.ForeColor = System.Drawing.Color.Black
        Me.cmdOr.Location = New System.Drawing.Point(340, 32)
        Me.cmdOr.Name = "cmdOr"
        Me.cmdOr.Size = New System.Drawing.Size(74, 24)
        Me.cmdOr.TabIndex = 29
        Me.cmdOr.Text = "Ausführen"
        Me.cmdOr.UseVisualStyleBackColor = True
        '
        'cmbOrOperator
        '
        Me.cmbOrOperator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbOrOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrOperator.FormattingEnabled = True
        Me.cmbOrOperator.Items.AddRange(New Object() {"+", "-", "*", "/"})
        Me.cmbOrOperator.Location = New System.Drawing.Point(102, 32)
        Me.cmbOrOperator.Name = "cmbOrOperator"
        Me.cmbOrOperator.Size = New System.Drawing.Size(34, 21)
        Me.cmbOrOperator.TabIndex = 28
        '
        'txtOrWert
        '
        Me.txtOrWert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOrWert.Location = New System.Drawing.Point(142, 32)
        Me.txtOrWert.Name = "txtOrWert"
        Me.txtOrWert.Size = New System.Drawing.Size(93, 20)
        Me.txtOrWert.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(142, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Wert"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(241, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 13)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "Zielspalte"
        '
        'cmbOrZielSpalte
        '
        Me.cmbOrZielSpalte.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbOrZielSpalte.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbOrZielSpalte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbOrZielSpalte.FormattingEnabled = True
        Me.cmbOrZielSpalte.Location = New System.Drawing.Point(241, 32)
        Me.cmbOrZielSpalte.Name = "cmbOrZielSpalte"
        Me.cmbOrZielSpalte.Size = New System.Drawing.Size(93, 21)
        Me.cmbOrZielSpalte.Sorted = True
        Me.cmbOrZielSpalte.TabIndex = 32
        '
        'GroupBoxSpecial4
        '
        Me.GroupBoxSpecial4.Controls.Add(Me.TableLayoutPanel9)
        Me.GroupBoxSpecial4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxSpecial4.ForeColor = System.Drawing.Color.DarkOrange
        Me.GroupBoxSpecial4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBoxSpecial4.Name = "GroupBoxSpecial4"
        Me.GroupBoxSpecial4.Size = New System.Drawing.Size(154, 148)
        Me.GroupBoxSpecial4.TabIndex = 0
        Me.GroupBoxSpecial4.TabStop = False
        Me.GroupBoxSpecial4.Text = "Table"
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 1
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.optNCAbfrage, 0, 5)
        Me.TableLayoutPanel9.Controls.Add(Me.optHerstellerliste, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.optProfilliste, 0, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.optNCParameter, 0, 3)
        Me.TableLayoutPanel9.Controls.Add(Me.optBearbeitungsdaten, 0, 2)
        Me.TableLayoutPanel9.Controls.Add(Me.optStahldaten, 0, 4)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 6
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(148, 129)
        Me.TableLayoutPanel9.TabIndex = 0
        '
        'optNCAbfrage
        '
        Me.optNCAbfrage.AutoSize = True
        Me.optNCAbfrage.ForeColor = System.Drawing.Color.Black
        Me.optNCAbfrage.Location = New System.Drawing.Point(3, 108)
        Me.optNCAbfrage.Name = "optNCAbfrage"
        Me.optNCAbfrage.Size = New System.Drawing.Size(80, 17)
        Me.optNCAbfrage.TabIndex = 5
        Me.optNCAbfrage.Text = "NC-Abfrage"
        Me.optNCAbfrage.UseVisualStyleBackColor = True
        '
        'optHerstellerliste
        '
        Me.optHerstellerliste.AutoSize = True
        Me.optHerstellerliste.Checked = True
        Me.optHerstellerliste.ForeColor = System.Drawing.Color.Black
        Me.optHerstellerliste.Location = New System.Drawing.Point(3, 3)
        Me.optHerstellerliste.Name = "optHerstellerliste"
        Me.optHerstellerliste.Size = New System.Drawing.Size(87, 15)
        Me.optHerstellerliste.TabIndex = 0
        Me.optHerstellerliste.TabStop = True
        Me.optHerstellerliste.Text = "Herstellerliste"
        Me.optHerstellerliste.UseVisualStyleBackColor = True
        '
        'optProfilliste
        '
        Me.optProfilliste.AutoSize = True
        Me.optProfilliste.ForeColor = System.Drawing.Color.Black
        Me.optProfilliste.Location = New System.Drawing.Point(3, 24)
        Me.optProfilliste.Name = "optProfilliste"
        Me.optProfilliste.Size = New System.Drawing.Size(66, 15)
        Me.optProfilliste.TabIndex = 2
        Me.optProfilliste.Text = "Profilliste"
        Me.optProfilliste.UseVisualStyleBackColor = True
        '
        'optNCParameter
        '
        Me.optNCParameter.AutoSize = True
        Me.optNCParameter.ForeColor = System.Drawing.Color.Black
        Me.optNCParameter.Location = New System.Drawing.Point(3, 66)
        Me.optNCParameter.Name = "optNCParameter"
        Me.optNCParameter.Size = New System.Drawing.Size(91, 15)
        Me.optNCParameter.TabIndex = 4
        Me.optNCParameter.Text = "NC-Parameter"
        Me.optNCParameter.UseVisualStyleBackColor = True
        '
        'optBearbeitungsdaten
        '
        Me.optBearbeitungsdaten.AutoSize = True
        Me.optBearbeitungsdaten.ForeColor = System.Drawing.Color.Black
        Me.optBearbeitungsdaten.Location = New System.Drawing.Point(3, 45)
        Me.optBearbeitungsdaten.Name = "optBearbeitungsdaten"
        Me.optBearbeitungsdaten.Size = New System.Drawing.Size(114, 15)
        Me.optBearbeitungsdaten.TabIndex = 1
        Me.optBearbeitungsdaten.Text = "Bearbeitungsdaten"
        Me.optBearbeitungsdaten.UseVisualStyleBackColor = True
        '
        'optStahldaten
        '
        Me.optStahldaten.AutoSize = True
        Me.optStahldaten.ForeColor = System.Drawing.Color.Black
        Me.optStahldaten.Location = New System.Drawing.Point(3, 87)
        Me.optStahldaten.Name = "optStahldaten"
        Me.optStahldaten.Size = New System.Drawing.Size(76, 15)
        Me.optStahldaten.TabIndex = 3
        Me.optStahldaten.Text = "Stahldaten"
        Me.optStahldaten.UseVisualStyleBackColor = True
        '
        'GroupBoxSpecial5
        '
        Me.GroupBoxSpecial5.Controls.Add(Me.TableLayoutPanel10)
        Me.GroupBoxSpecial5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxSpecial5.ForeColor = System.Drawing.Color.DarkOrange
        Me.GroupBoxSpecial5.Location = New System.Drawing.Point(163, 3)
        Me.GroupBoxSpecial5.Name = "GroupBoxSpecial5"
        Me.GroupBoxSpecial5.Size = New System.Drawing.Size(836, 148)
        Me.GroupBoxSpecial5.TabIndex = 1
        Me.GroupBoxSpecial5.TabStop = False
        Me.GroupBoxSpecial5.Text = "Filter"
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 6
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel10.Controls.Add(Me.Label9, 1, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.chkFilter3, 0, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.chkFilter2, 0, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.chkFilter1, 0, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.lstFilter1_vergleich, 4, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.lstFilter2_vergleich, 4, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.lstFilter3_vergleich, 4, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.cmbFilter3_vergleich, 3, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.cmbFilter2_vergleich, 3, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.cmbFilter1_vergleich, 3, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.lstFilter1, 2, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.lstFilter2, 2, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.lstFilter3, 2, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.chkFilter1Or, 1, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.chkFilter2Or, 1, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.chkFilter3Or, 1, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.Label8, 0, 0)
        Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 5
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(830, 129)
        Me.TableLayoutPanel10.TabIndex = 27
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(43, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(94, 13)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "AND / OR"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'chkFilter3
        '
        Me.chkFilter3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.chkFilter3.AutoSize = True
        Me.chkFilter3.Location = New System.Drawing.Point(12, 78)
        Me.chkFilter3.Name = "chkFilter3"
        Me.chkFilter3.Size = New System.Drawing.Size(15, 19)
        Me.chkFilter3.TabIndex = 18
        Me.chkFilter3.UseVisualStyleBackColor = True
        '
        'chkFilter2
        '
        Me.chkFilter2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.chkFilter2.AutoSize = True
        Me.chkFilter2.Location = New System.Drawing.Point(12, 53)
        Me.chkFilter2.Name = "chkFilter2"
        Me.chkFilter2.Size = New System.Drawing.Size(15, 19)
        Me.chkFilter2.TabIndex = 19
        Me.chkFilter2.UseVisualStyleBackColor = True
        '
        'chkFilter1
        '
        Me.chkFilter1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.chkFilter1.AutoSize = True
        Me.chkFilter1.Location = New System.Drawing.Point(12, 28)
        Me.chkFilter1.Name = "chkFilter1"
        Me.chkFilter1.Size = New System.Drawing.Size(15, 19)
        Me.chkFilter1.TabIndex = 20
        Me.chkFilter1.UseVisualStyleBackColor = True
        '
        'lstFilter1_vergleich
        '
        Me.lstFilter1_vergleich.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFilter1_vergleich.FormattingEnabled = True
        Me.lstFilter1_vergleich.Location = New System.Drawing.Point(333, 28)
        Me.lstFilter1_vergleich.Name = "lstFilter1_vergleich"
        Me.lstFilter1_vergleich.Size = New System.Drawing.Size(144, 21)
        Me.lstFilter1_vergleich.Sorted = True
        Me.lstFilter1_vergleich.TabIndex = 21
        '
        'lstFilter2_vergleich
        '
        Me.lstFilter2_vergleich.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFilter2_vergleich.FormattingEnabled = True
        Me.lstFilter2_vergleich.Location = New System.Drawing.Point(333, 53)
        Me.lstFilter2_vergleich.Name = "lstFilter2_vergleich"
        Me.lstFilter2_vergleich.Size = New System.Drawing.Size(144, 21)
        Me.lstFilter2_vergleich.Sorted = True
        Me.lstFilter2_vergleich.TabIndex = 22
        '
        'lstFilter3_vergleich
        '
        Me.lstFilter3_vergleich.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFilter3_vergleich.FormattingEnabled = True
        Me.lstFilter3_vergleich.Location = New System.Drawing.Point(333, 78)
        Me.lstFilter3_vergleich.Name = "lstFilter3_vergleich"
        Me.lstFilter3_vergleich.Size = New System.Drawing.Size(144, 21)
        Me.lstFilter3_vergleich.Sorted = True
        Me.lstFilter3_vergleich.TabIndex = 23
        '
        'cmbFilter3_vergleich
        '
        Me.cmbFilter3_vergleich.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFilter3_vergleich.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilter3_vergleich.FormattingEnabled = True
        Me.cmbFilter3_vergleich.Items.AddRange(New Object() {"=", ">", "<", ">=", "<="})
        Me.cmbFilter3_vergleich.Location = New System.Drawing.Point(293, 78)
        Me.cmbFilter3_vergleich.Name = "cmbFilter3_vergleich"
        Me.cmbFilter3_vergleich.Size = New System.Drawing.Size(34, 21)
        Me.cmbFilter3_vergleich.TabIndex = 26
        '
        'cmbFilter2_vergleich
        '
        Me.cmbFilter2_vergleich.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFilter2_vergleich.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilter2_vergleich.FormattingEnabled = True
        Me.cmbFilter2_vergleich.Items.AddRange(New Object() {"=", ">", "<", ">=", "<="})
        Me.cmbFilter2_vergleich.Location = New System.Drawing.Point(293, 53)
        Me.cmbFilter2_vergleich.Name = "cmbFilter2_vergleich"
        Me.cmbFilter2_vergleich.Size = New System.Drawing.Size(34, 21)
        Me.cmbFilter2_vergleich.TabIndex = 25
        '
        'cmbFilter1_vergleich
        '
        Me.cmbFilter1_vergleich.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFilter1_vergleich.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilter1_vergleich.FormattingEnabled = True
        Me.cmbFilter1_vergleich.Items.AddRange(New Object() {"=", ">", "<", ">=", "<="})
        Me.cmbFilter1_vergleich.Location = New System.Drawing.Point(293, 28)
        Me.cmbFilter1_vergleich.Name = "cmbFilter1_vergleich"
        Me.cmbFilter1_vergleich.Size = New System.Drawing.Size(34, 21)
        Me.cmbFilter1_vergleich.TabIndex = 24
        '
        'lstFilter1
        '
        Me.lstFilter1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.lstFilter1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.lstFilter1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFilter1.FormattingEnabled = True
        Me.lstFilter1.Location = New System.Drawing.Point(143, 28)
        Me.lstFilter1.Name = "lstFilter1"
        Me.lstFilter1.Size = New System.Drawing.Size(144, 21)
        Me.lstFilter1.TabIndex = 28
        '
        'lstFilter2
        '
        Me.lstFilter2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.lstFilter2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.lstFilter2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFilter2.FormattingEnabled = True
        Me.lstFilter2.Location = New System.Drawing.Point(143, 53)
        Me.lstFilter2.Name = "lstFilter2"
        Me.lstFilter2.Size = New System.Drawing.Size(144, 21)
        Me.lstFilter2.Sorted = True
        Me.lstFilter2.TabIndex = 15
        '
        'lstFilter3
        '
        Me.lstFilter3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.lstFilter3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.lstFilter3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFilter3.FormattingEnabled = True
        Me.lstFilter3.Location = New System.Drawing.Point(143, 78)
        Me.lstFilter3.Name = "lstFilter3"
        Me.lstFilter3.Size = New System.Drawing.Size(144, 21)
        Me.lstFilter3.Sorted = True
        Me.lstFilter3.TabIndex = 16
        '
        'chkFilter1Or
        '
        Me.chkFilter1Or.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.chkFilter1Or.AutoSize = True
        Me.chkFilter1Or.Location = New System.Drawing.Point(82, 28)
        Me.chkFilter1Or.Name = "chkFilter1Or"
        Me.chkFilter1Or.Size = New System.Drawing.Size(15, 19)
        Me.chkFilter1Or.TabIndex = 29
        Me.chkFilter1Or.UseVisualStyleBackColor = True
        '
        'chkFilter2Or
        '
        Me.chkFilter2Or.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.chkFilter2Or.AutoSize = True
        Me.chkFilter2Or.Location = New System.Drawing.Point(82, 53)
        Me.chkFilter2Or.Name = "chkFilter2Or"
        Me.chkFilter2Or.Size = New System.Drawing.Size(15, 19)
        Me.chkFilter2Or.TabIndex = 30
        Me.chkFilter2Or.UseVisualStyleBackColor = True
        '
        'chkFilter3Or
        '
        Me.chkFilter3Or.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.chkFilter3Or.AutoSize = True
        Me.chkFilter3Or.Location = New System.Drawing.Point(82, 78)
        Me.chkFilter3Or.Name = "chkFilter3Or"
        Me.chkFilter3Or.Size = New System.Drawing.Size(15, 19)
        Me.chkFilter3Or.TabIndex = 31
        Me.chkFilter3Or.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(3, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(34, 13)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Aktiv"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1008, 730)
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(650, 440)
        Me.Name = "FormMain"
        Me.Text = "DatenbankEditor"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.dgvHerstellerListe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.ContextDGV.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.MainLayout.ResumeLayout(False)
        Me.TableLayoutPanel12.ResumeLayout(False)
        Me.grpIf.ResumeLayout(False)
        Me.grpIf.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBoxSpecial2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.GroupBoxSpecial3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.GroupBoxSpecial4.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel9.PerformLayout()
        Me.GroupBoxSpecial5.ResumeLayout(False)
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel10.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdlesenmain As System.Windows.Forms.Button
    Friend WithEvents cmdIfThen As System.Windows.Forms.Button
    Friend WithEvents lstFilter2 As System.Windows.Forms.ComboBox
    Friend WithEvents lstFilter3 As System.Windows.Forms.ComboBox
    Friend WithEvents chkFilter3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter1 As System.Windows.Forms.CheckBox
    Friend WithEvents lstFilter3_vergleich As System.Windows.Forms.ComboBox
    Friend WithEvents lstFilter2_vergleich As System.Windows.Forms.ComboBox
    Friend WithEvents lstFilter1_vergleich As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilter3_vergleich As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilter2_vergleich As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilter1_vergleich As System.Windows.Forms.ComboBox
    Friend WithEvents optNCParameter As System.Windows.Forms.RadioButton
    Friend WithEvents optStahldaten As System.Windows.Forms.RadioButton
    Friend WithEvents optProfilliste As System.Windows.Forms.RadioButton
    Friend WithEvents optBearbeitungsdaten As System.Windows.Forms.RadioButton
    Friend WithEvents optHerstellerliste As System.Windows.Forms.RadioButton
    Friend WithEvents cmdeinlesensub As System.Windows.Forms.Button
    Friend WithEvents optNCAbfrage As System.Windows.Forms.RadioButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanDBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectDBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTableInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBoxSpecial2 As GroupBoxSpecial
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtThenWert As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBoxSpecial3 As GroupBoxSpecial
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dgvHerstellerListe As System.Windows.Forms.DataGridView
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel8 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBoxSpecial4 As GroupBoxSpecial
    Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBoxSpecial5 As GroupBoxSpecial
    Friend WithEvents TableLayoutPanel10 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbThenZielSpalte As System.Windows.Forms.ComboBox
    Friend WithEvents txtOrWert As System.Windows.Forms.TextBox
    Friend WithEvents cmbOrOperator As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOr As System.Windows.Forms.Button
    Friend WithEvents StatusBarText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents dgvMain As System.Windows.Forms.DataGridView
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbOrZielSpalte As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrBezugsSpalte As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents grpIf As GroupBoxSpecial
    Friend WithEvents chkIf As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbIfSpalte As System.Windows.Forms.ComboBox
    Friend WithEvents cmbIfOperator As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbIfVergleich As System.Windows.Forms.ComboBox
    Friend WithEvents lstFilter1 As System.Windows.Forms.ComboBox
    Friend WithEvents chkNoMessage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkNoSQL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkFilter1Or As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter2Or As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilter3Or As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ContextDGV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDGVMainFixieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDGVMainUnFix As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDGVMainMoveBeginning As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkColumn As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdAllNone As System.Windows.Forms.Button
    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel12 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel

End Class
