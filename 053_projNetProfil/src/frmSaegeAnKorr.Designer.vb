<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaegeAnKorr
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaegeAnKorr))
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.mnuContextGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpInsertLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDeleteLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFormeln = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMacroliste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAktivOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblSPS = New System.Windows.Forms.Label()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextGrid.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.ContextMenuStrip = Me.mnuContextGrid
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.GroupByCaption = "Drag a column header here to group by that column"
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(0, 28)
        Me.grid.Margin = New System.Windows.Forms.Padding(2)
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Printer
        Me.grid.PrintInfo.MeasurementPrinterName = Nothing
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.Size = New System.Drawing.Size(757, 516)
        Me.grid.TabIndex = 51
        Me.grid.UseCompatibleTextRendering = False
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        '
        'mnuContextGrid
        '
        Me.mnuContextGrid.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuContextGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpInsertLine, Me.mnuPopUpDeleteLine})
        Me.mnuContextGrid.Name = "mnuContextGrid"
        Me.mnuContextGrid.Size = New System.Drawing.Size(137, 56)
        '
        'mnuPopUpInsertLine
        '
        Me.mnuPopUpInsertLine.AccessibleName = "Einfuegen"
        Me.mnuPopUpInsertLine.Image = My.Resources.Resources.Einfuegen
        Me.mnuPopUpInsertLine.Name = "mnuPopUpInsertLine"
        Me.mnuPopUpInsertLine.Size = New System.Drawing.Size(136, 26)
        Me.mnuPopUpInsertLine.Text = "Insert Line"
        '
        'mnuPopUpDeleteLine
        '
        Me.mnuPopUpDeleteLine.AccessibleName = "DeleteRow"
        Me.mnuPopUpDeleteLine.Image = My.Resources.Resources.DeleteRow
        Me.mnuPopUpDeleteLine.Name = "mnuPopUpDeleteLine"
        Me.mnuPopUpDeleteLine.Size = New System.Drawing.Size(136, 26)
        Me.mnuPopUpDeleteLine.Text = "Delete Line"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 544)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(757, 65)
        Me.Panel1.TabIndex = 50
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFormeln, Me.mnuMacroliste, Me.mnuAktivOnOff, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(757, 28)
        Me.MenuStrip1.TabIndex = 49
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFormeln
        '
        Me.mnuFormeln.AccessibleName = "Formel"
        Me.mnuFormeln.Image = My.Resources.Resources.Formel
        Me.mnuFormeln.Name = "mnuFormeln"
        Me.mnuFormeln.Size = New System.Drawing.Size(83, 24)
        Me.mnuFormeln.Text = "Formeln"
        '
        'mnuMacroliste
        '
        Me.mnuMacroliste.AccessibleName = "MacroEdit"
        Me.mnuMacroliste.Image = My.Resources.Resources.MacroEdit
        Me.mnuMacroliste.Name = "mnuMacroliste"
        Me.mnuMacroliste.Size = New System.Drawing.Size(94, 24)
        Me.mnuMacroliste.Text = "Macroliste"
        '
        'mnuAktivOnOff
        '
        Me.mnuAktivOnOff.Name = "mnuAktivOnOff"
        Me.mnuAktivOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuAktivOnOff.Size = New System.Drawing.Size(80, 24)
        Me.mnuAktivOnOff.Text = "Edit On/Off"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Image = My.Resources.Resources.EditRow
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(57, 24)
        Me.mnuExit.Text = "Exit"
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 521)
        Me.lblSPS.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(757, 23)
        Me.lblSPS.TabIndex = 52
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSPS.Visible = False
        '
        'frmSaegeAnKorr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(757, 609)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmSaegeAnKorr"
        Me.Text = "Säge Anschnittkorrektur"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextGrid.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents mnuContextGrid As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpInsertLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDeleteLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFormeln As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMacroliste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAktivOnOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lblSPS As System.Windows.Forms.Label
End Class
