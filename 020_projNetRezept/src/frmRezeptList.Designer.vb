<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRezeptList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRezeptList))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenerateMaster = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefreshAllFromMaster = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grid1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuCopyRezept = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewRezept = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEdit, Me.mnuSystem, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(694, 26)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuEdit
        '
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(43, 22)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuSystem
        '
        Me.mnuSystem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditOnOff, Me.mnuCopyRezept, Me.mnuNewRezept, Me.mnuGenerateMaster, Me.mnuRefreshAllFromMaster, Me.mnuRefresh})
        Me.mnuSystem.Name = "mnuSystem"
        Me.mnuSystem.Size = New System.Drawing.Size(69, 22)
        Me.mnuSystem.Text = "System"
        '
        'mnuEditOnOff
        '
        Me.mnuEditOnOff.Name = "mnuEditOnOff"
        Me.mnuEditOnOff.Size = New System.Drawing.Size(230, 22)
        Me.mnuEditOnOff.Text = "Edit On/Off"
        '
        'mnuGenerateMaster
        '
        Me.mnuGenerateMaster.Name = "mnuGenerateMaster"
        Me.mnuGenerateMaster.Size = New System.Drawing.Size(230, 22)
        Me.mnuGenerateMaster.Text = "Generate Master"
        '
        'mnuRefreshAllFromMaster
        '
        Me.mnuRefreshAllFromMaster.Name = "mnuRefreshAllFromMaster"
        Me.mnuRefreshAllFromMaster.Size = New System.Drawing.Size(230, 22)
        Me.mnuRefreshAllFromMaster.Text = "Refresh All from Master"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        Me.mnuRefresh.Size = New System.Drawing.Size(230, 22)
        Me.mnuRefresh.Text = "Refresh"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(43, 22)
        Me.mnuExit.Text = "Exit"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 493)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(694, 70)
        Me.Panel1.TabIndex = 2
        '
        'grid1
        '
        Me.grid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid1.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid1.Images.Add(CType(resources.GetObject("grid1.Images"), System.Drawing.Image))
        Me.grid1.Location = New System.Drawing.Point(0, 26)
        Me.grid1.Name = "grid1"
        Me.grid1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid1.PreviewInfo.ZoomFactor = 75
        Me.grid1.PrintInfo.PageSettings = CType(resources.GetObject("grid1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid1.Size = New System.Drawing.Size(694, 467)
        Me.grid1.TabIndex = 3
        Me.grid1.Text = "C1TrueDBGrid1"
        Me.grid1.PropBag = resources.GetString("grid1.PropBag")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "edit")
        Me.ImageList1.Images.SetKeyName(1, "Refresh")
        Me.ImageList1.Images.SetKeyName(2, "Ende")
        Me.ImageList1.Images.SetKeyName(3, "Del")
        Me.ImageList1.Images.SetKeyName(4, "Rezepte")
        Me.ImageList1.Images.SetKeyName(5, "Download")
        Me.ImageList1.Images.SetKeyName(6, "LoadProd")
        '
        'mnuCopyRezept
        '
        Me.mnuCopyRezept.Name = "mnuCopyRezept"
        Me.mnuCopyRezept.Size = New System.Drawing.Size(230, 22)
        Me.mnuCopyRezept.Text = "Copy Rezept"
        '
        'mnuNewRezept
        '
        Me.mnuNewRezept.Name = "mnuNewRezept"
        Me.mnuNewRezept.Size = New System.Drawing.Size(230, 22)
        Me.mnuNewRezept.Text = "New Rezept"
        '
        'frmRezeptList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(694, 563)
        Me.Controls.Add(Me.grid1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmRezeptList"
        Me.Text = "Rezeptliste"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerateMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefreshAllFromMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents mnuCopyRezept As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewRezept As System.Windows.Forms.ToolStripMenuItem
End Class
