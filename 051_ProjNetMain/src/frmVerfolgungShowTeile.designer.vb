<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerfolgungShowTeile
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVerfolgungShowTeile))
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpVerf = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuInitPos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsTeil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoescheTeil = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProduktionsdatenanzeige = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuWriteUserXML = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditOnOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.flex = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblSPS = New System.Windows.Forms.Label()
        Me.mnuPopUpVerf.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        CType(Me.flex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(54, 24)
        Me.mnuExit.Text = "Ende"
        '
        'mnuPopUpVerf
        '
        Me.mnuPopUpVerf.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuPopUpVerf.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInitPos, Me.mnuInsTeil, Me.mnuLoescheTeil, Me.mnuProduktionsdatenanzeige})
        Me.mnuPopUpVerf.Name = "mnuPopUpVerf"
        Me.mnuPopUpVerf.Size = New System.Drawing.Size(247, 100)
        '
        'mnuInitPos
        '
        Me.mnuInitPos.Name = "mnuInitPos"
        Me.mnuInitPos.Size = New System.Drawing.Size(246, 24)
        Me.mnuInitPos.Text = "Lösche Position"
        '
        'mnuInsTeil
        '
        Me.mnuInsTeil.Name = "mnuInsTeil"
        Me.mnuInsTeil.Size = New System.Drawing.Size(246, 24)
        Me.mnuInsTeil.Text = "Teil einfügen"
        '
        'mnuLoescheTeil
        '
        Me.mnuLoescheTeil.Name = "mnuLoescheTeil"
        Me.mnuLoescheTeil.Size = New System.Drawing.Size(246, 24)
        Me.mnuLoescheTeil.Text = "Lösche Teil"
        '
        'mnuProduktionsdatenanzeige
        '
        Me.mnuProduktionsdatenanzeige.Name = "mnuProduktionsdatenanzeige"
        Me.mnuProduktionsdatenanzeige.Size = New System.Drawing.Size(246, 24)
        Me.mnuProduktionsdatenanzeige.Text = "Produktionsdatenanzeige"
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWriteUserXML, Me.mnuEditOnOff, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(1130, 28)
        Me.MenuStrip.TabIndex = 23
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuWriteUserXML
        '
        Me.mnuWriteUserXML.Name = "mnuWriteUserXML"
        Me.mnuWriteUserXML.Size = New System.Drawing.Size(123, 24)
        Me.mnuWriteUserXML.Text = "Write User XML"
        Me.mnuWriteUserXML.Visible = False
        '
        'mnuEditOnOff
        '
        Me.mnuEditOnOff.Name = "mnuEditOnOff"
        Me.mnuEditOnOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEditOnOff.Size = New System.Drawing.Size(97, 24)
        Me.mnuEditOnOff.Text = "Edit On/Off"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 793)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1130, 80)
        Me.Panel1.TabIndex = 22
        '
        'flex
        '
        Me.flex.AllowFiltering = True
        Me.flex.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill
        Me.flex.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.flex.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.BothUniform
        Me.flex.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
        Me.flex.AutoResize = True
        Me.flex.ColumnInfo = "0,0,0,0,0,126,Columns:"
        Me.flex.ContextMenuStrip = Me.mnuPopUpVerf
        Me.flex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flex.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.flex.Location = New System.Drawing.Point(0, 28)
        Me.flex.Name = "flex"
        Me.flex.Rows.Count = 0
        Me.flex.Rows.DefaultSize = 21
        Me.flex.Rows.Fixed = 0
        Me.flex.Size = New System.Drawing.Size(1130, 765)
        Me.flex.StyleInfo = resources.GetString("flex.StyleInfo")
        Me.flex.TabIndex = 27
        Me.flex.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'lblSPS
        '
        Me.lblSPS.BackColor = System.Drawing.Color.OrangeRed
        Me.lblSPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSPS.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblSPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSPS.ForeColor = System.Drawing.Color.Yellow
        Me.lblSPS.Location = New System.Drawing.Point(0, 765)
        Me.lblSPS.Name = "lblSPS"
        Me.lblSPS.Size = New System.Drawing.Size(1130, 28)
        Me.lblSPS.TabIndex = 28
        Me.lblSPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmVerfolgungShowTeile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1130, 873)
        Me.Controls.Add(Me.lblSPS)
        Me.Controls.Add(Me.flex)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.Name = "frmVerfolgungShowTeile"
        Me.Text = "Position"
        Me.mnuPopUpVerf.ResumeLayout(False)
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        CType(Me.flex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpVerf As ContextMenuStrip
    Friend WithEvents mnuInitPos As ToolStripMenuItem
    Friend WithEvents mnuInsTeil As ToolStripMenuItem
    Friend WithEvents MenuStrip As MenuStrip
    Friend WithEvents Panel1 As Panel
    Friend WithEvents flex As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents mnuLoescheTeil As ToolStripMenuItem
    Friend WithEvents mnuWriteUserXML As ToolStripMenuItem
    Private WithEvents lblSPS As Label
    Friend WithEvents mnuEditOnOff As ToolStripMenuItem
    Friend WithEvents mnuProduktionsdatenanzeige As ToolStripMenuItem
End Class
