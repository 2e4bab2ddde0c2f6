<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.txtSource = New System.Windows.Forms.TextBox()
        Me.lblDest = New System.Windows.Forms.Label()
        Me.txtDest = New System.Windows.Forms.TextBox()
        Me.btnDest = New System.Windows.Forms.Button()
        Me.optCopy = New System.Windows.Forms.RadioButton()
        Me.optMove = New System.Windows.Forms.RadioButton()
        Me.chkDuration = New System.Windows.Forms.CheckBox()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.pBar = New System.Windows.Forms.ProgressBar()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblSource.Location = New System.Drawing.Point(12, 15)
        Me.lblSource.Size = New System.Drawing.Size(90, 20)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Text = "Source"
        Me.txtSource.Location = New System.Drawing.Point(108, 12)
        Me.txtSource.Size = New System.Drawing.Size(380, 20)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.ReadOnly = True
        Me.lblDest.Location = New System.Drawing.Point(12, 41)
        Me.lblDest.Size = New System.Drawing.Size(90, 20)
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Text = "Destination"
        Me.txtDest.Location = New System.Drawing.Point(108, 38)
        Me.txtDest.Size = New System.Drawing.Size(350, 20)
        Me.txtDest.Name = "txtDest"
        Me.btnDest.Location = New System.Drawing.Point(462, 37)
        Me.btnDest.Size = New System.Drawing.Size(26, 22)
        Me.btnDest.Name = "btnDest"
        Me.btnDest.Text = "..."
        Me.optCopy.Location = New System.Drawing.Point(108, 66)
        Me.optCopy.Size = New System.Drawing.Size(100, 20)
        Me.optCopy.Name = "optCopy"
        Me.optCopy.Text = "Copy"
        Me.optCopy.Checked = True
        Me.optMove.Location = New System.Drawing.Point(214, 66)
        Me.optMove.Size = New System.Drawing.Size(100, 20)
        Me.optMove.Name = "optMove"
        Me.optMove.Text = "Move"
        Me.chkDuration.Location = New System.Drawing.Point(12, 94)
        Me.chkDuration.Size = New System.Drawing.Size(90, 20)
        Me.chkDuration.Name = "chkDuration"
        Me.chkDuration.Text = "Period"
        Me.dtpStart.Location = New System.Drawing.Point(108, 92)
        Me.dtpStart.Size = New System.Drawing.Size(185, 20)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Enabled = False
        Me.dtpEnd.Location = New System.Drawing.Point(303, 92)
        Me.dtpEnd.Size = New System.Drawing.Size(185, 20)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Enabled = False
        Me.pBar.Location = New System.Drawing.Point(12, 124)
        Me.pBar.Size = New System.Drawing.Size(476, 16)
        Me.pBar.Name = "pBar"
        Me.pBar.Maximum = 100
        Me.pBar.Visible = False
        Me.btnStart.Location = New System.Drawing.Point(302, 150)
        Me.btnStart.Size = New System.Drawing.Size(90, 26)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Text = "Start"
        Me.btnClose.Location = New System.Drawing.Point(398, 150)
        Me.btnClose.Size = New System.Drawing.Size(90, 26)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Text = "Stop / Close"
        Me.ClientSize = New System.Drawing.Size(500, 186)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSource, Me.txtSource, Me.lblDest, Me.txtDest, Me.btnDest, Me.optCopy, Me.optMove, Me.chkDuration, Me.dtpStart, Me.dtpEnd, Me.pBar, Me.btnStart, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmExport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export MDB"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents lblDest As System.Windows.Forms.Label
    Friend WithEvents txtDest As System.Windows.Forms.TextBox
    Friend WithEvents btnDest As System.Windows.Forms.Button
    Friend WithEvents optCopy As System.Windows.Forms.RadioButton
    Friend WithEvents optMove As System.Windows.Forms.RadioButton
    Friend WithEvents chkDuration As System.Windows.Forms.CheckBox
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents pBar As System.Windows.Forms.ProgressBar
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
