<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListDir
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListDir))
        Me.grid = New System.Windows.Forms.DataGridView
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFilterText = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFilter = New System.Windows.Forms.ToolStripTextBox
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuInfoText = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnDelFilter = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.btnEnde = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnFreigabe = New System.Windows.Forms.Button
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Location = New System.Drawing.Point(0, 31)
        Me.grid.Name = "grid"
        Me.grid.RowTemplate.Height = 24
        Me.grid.Size = New System.Drawing.Size(785, 436)
        Me.grid.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFilterText, Me.mnuFilter, Me.mnuRefresh, Me.mnuInfo, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(785, 31)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFilterText
        '
        Me.mnuFilterText.Name = "mnuFilterText"
        Me.mnuFilterText.Size = New System.Drawing.Size(57, 27)
        Me.mnuFilterText.Text = "Filter:"
        '
        'mnuFilter
        '
        Me.mnuFilter.Name = "mnuFilter"
        Me.mnuFilter.Size = New System.Drawing.Size(100, 27)
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Image = My.Resources.Resources.power_restart
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(90, 27)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuInfo
        '
        Me.mnuInfo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuInfoText})
        Me.mnuInfo.Name = "mnuInfo"
        Me.mnuInfo.Size = New System.Drawing.Size(47, 27)
        Me.mnuInfo.Text = "Info"
        '
        'MnuInfoText
        '
        Me.MnuInfoText.Name = "MnuInfoText"
        Me.MnuInfoText.Size = New System.Drawing.Size(75, 26)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 27)
        Me.mnuExit.Text = "Exit"
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 1
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnRefresh)
        Me.Panel1.Controls.Add(Me.btnDelFilter)
        Me.Panel1.Controls.Add(Me.btnSelect)
        Me.Panel1.Controls.Add(Me.btnEnde)
        Me.Panel1.Controls.Add(Me.btnCopy)
        Me.Panel1.Controls.Add(Me.btnFreigabe)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 467)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(785, 70)
        Me.Panel1.TabIndex = 2
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefresh.Image = My.Resources.Resources.power_restart
        Me.btnRefresh.Location = New System.Drawing.Point(526, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(94, 68)
        Me.btnRefresh.TabIndex = 5
        Me.btnRefresh.Text = "F7 Refresh"
        Me.btnRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnDelFilter
        '
        Me.btnDelFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelFilter.BackColor = System.Drawing.SystemColors.Control
        Me.btnDelFilter.Image = CType(resources.GetObject("btnDelFilter.Image"), System.Drawing.Image)
        Me.btnDelFilter.Location = New System.Drawing.Point(433, 0)
        Me.btnDelFilter.Name = "btnDelFilter"
        Me.btnDelFilter.Size = New System.Drawing.Size(98, 68)
        Me.btnDelFilter.TabIndex = 4
        Me.btnDelFilter.Text = "F6 del. Filter"
        Me.btnDelFilter.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnDelFilter.UseVisualStyleBackColor = False
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelect.Image = CType(resources.GetObject("btnSelect.Image"), System.Drawing.Image)
        Me.btnSelect.Location = New System.Drawing.Point(343, 0)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(94, 68)
        Me.btnSelect.TabIndex = 3
        Me.btnSelect.Text = "F5 Select"
        Me.btnSelect.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnSelect.UseVisualStyleBackColor = False
        '
        'btnEnde
        '
        Me.btnEnde.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEnde.BackColor = System.Drawing.SystemColors.Control
        Me.btnEnde.Image = CType(resources.GetObject("btnEnde.Image"), System.Drawing.Image)
        Me.btnEnde.Location = New System.Drawing.Point(695, 0)
        Me.btnEnde.Name = "btnEnde"
        Me.btnEnde.Size = New System.Drawing.Size(90, 68)
        Me.btnEnde.TabIndex = 2
        Me.btnEnde.Text = "F12 Exit"
        Me.btnEnde.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnEnde.UseVisualStyleBackColor = False
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.BackColor = System.Drawing.SystemColors.Control
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.Location = New System.Drawing.Point(-4, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(90, 68)
        Me.btnCopy.TabIndex = 1
        Me.btnCopy.Text = "F1 Copy"
        Me.btnCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCopy.UseVisualStyleBackColor = False
        '
        'btnFreigabe
        '
        Me.btnFreigabe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFreigabe.BackColor = System.Drawing.SystemColors.Control
        Me.btnFreigabe.Image = CType(resources.GetObject("btnFreigabe.Image"), System.Drawing.Image)
        Me.btnFreigabe.Location = New System.Drawing.Point(83, 0)
        Me.btnFreigabe.Name = "btnFreigabe"
        Me.btnFreigabe.Size = New System.Drawing.Size(90, 68)
        Me.btnFreigabe.TabIndex = 0
        Me.btnFreigabe.Text = "F2 Copy + Release"
        Me.btnFreigabe.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnFreigabe.UseVisualStyleBackColor = False
        '
        'frmListDir
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(785, 537)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmListDir"
        Me.Text = "Jobs"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As System.Windows.Forms.DataGridView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFilterText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilter As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnFreigabe As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnEnde As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnDelFilter As System.Windows.Forms.Button
    Friend WithEvents mnuInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuInfoText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRefresh As System.Windows.Forms.Button

End Class
