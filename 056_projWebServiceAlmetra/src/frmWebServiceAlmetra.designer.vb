<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWebServiceAlmetra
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWebServiceAlmetra))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnHint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblInfo = New System.Windows.Forms.ToolStripLabel()
        Me.lblHint = New System.Windows.Forms.ToolStripLabel()
        Me.btnLogMxService = New System.Windows.Forms.ToolStripButton()
        Me.tmrWriteMsg = New System.Windows.Forms.Timer(Me.components)
        Me.lsvLogs = New System.Windows.Forms.ListView()
        Me.colMsgDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colMachine = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colFunction = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colInformation = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MenuStrip.SuspendLayout
        Me.ToolStrip1.SuspendLayout
        Me.SuspendLayout
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuData, Me.mnuExit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(678, 24)
        Me.MenuStrip.TabIndex = 0
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVersion, Me.mnuExit2})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(50, 20)
        Me.mnuData.Text = "Daten"
        '
        'mnuVersion
        '
        Me.mnuVersion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSubVersion})
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(152, 22)
        Me.mnuVersion.Text = "Version"
        '
        'mnuSubVersion
        '
        Me.mnuSubVersion.Name = "mnuSubVersion"
        Me.mnuSubVersion.Size = New System.Drawing.Size(137, 22)
        Me.mnuSubVersion.Text = "Versionstext"
        '
        'mnuExit2
        '
        Me.mnuExit2.Image = CType(resources.GetObject("mnuExit2.Image"),System.Drawing.Image)
        Me.mnuExit2.Name = "mnuExit2"
        Me.mnuExit2.Size = New System.Drawing.Size(152, 22)
        Me.mnuExit2.Text = "Beenden"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(45, 20)
        Me.mnuExit.Text = "Ende"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnHint, Me.ToolStripSeparator2, Me.lblInfo, Me.lblHint, Me.btnLogMxService})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 326)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(678, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnHint
        '
        Me.btnHint.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnHint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnHint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnHint.Name = "btnHint"
        Me.btnHint.Size = New System.Drawing.Size(37, 22)
        Me.btnHint.Text = "State"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'lblInfo
        '
        Me.lblInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblInfo.Image = CType(resources.GetObject("lblInfo.Image"),System.Drawing.Image)
        Me.lblInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(44, 22)
        Me.lblInfo.Text = "Info"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHint
        '
        Me.lblHint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(0, 22)
        Me.lblHint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnLogMxService
        '
        Me.btnLogMxService.BackColor = System.Drawing.Color.Red
        Me.btnLogMxService.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnLogMxService.ForeColor = System.Drawing.Color.White
        Me.btnLogMxService.Image = CType(resources.GetObject("btnLogMxService.Image"),System.Drawing.Image)
        Me.btnLogMxService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLogMxService.Name = "btnLogMxService"
        Me.btnLogMxService.Size = New System.Drawing.Size(48, 22)
        Me.btnLogMxService.Text = "LogOff"
        '
        'tmrWriteMsg
        '
        Me.tmrWriteMsg.Enabled = true
        Me.tmrWriteMsg.Interval = 500
        '
        'lsvLogs
        '
        Me.lsvLogs.BackColor = System.Drawing.SystemColors.Control
        Me.lsvLogs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMsgDate, Me.colMachine, Me.colFunction, Me.colInformation})
        Me.lsvLogs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvLogs.Location = New System.Drawing.Point(0, 24)
        Me.lsvLogs.Name = "lsvLogs"
        Me.lsvLogs.Size = New System.Drawing.Size(678, 302)
        Me.lsvLogs.TabIndex = 2
        Me.lsvLogs.UseCompatibleStateImageBehavior = false
        Me.lsvLogs.View = System.Windows.Forms.View.Details
        '
        'colMsgDate
        '
        Me.colMsgDate.Text = "MsgDate"
        Me.colMsgDate.Width = 80
        '
        'colMachine
        '
        Me.colMachine.Text = "Machine"
        '
        'colFunction
        '
        Me.colFunction.Text = "Function"
        Me.colFunction.Width = 150
        '
        'colInformation
        '
        Me.colInformation.Text = "Information"
        Me.colInformation.Width = 25
        '
        'frmWebServiceAlmetra
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 351)
        Me.Controls.Add(Me.lsvLogs)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "frmWebServiceAlmetra"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Feedback-WebService (Almetra)"
        Me.MenuStrip.ResumeLayout(false)
        Me.MenuStrip.PerformLayout
        Me.ToolStrip1.ResumeLayout(false)
        Me.ToolStrip1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tmrWriteMsg As System.Windows.Forms.Timer
    Friend WithEvents lblHint As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lsvLogs As System.Windows.Forms.ListView
    Friend WithEvents colMsgDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFunction As System.Windows.Forms.ColumnHeader
    Friend WithEvents colInformation As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnHint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents colMachine As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnLogMxService As System.Windows.Forms.ToolStripButton

End Class
