<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParser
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
        Me.grpPropertys = New System.Windows.Forms.GroupBox()
        Me.chkMan = New System.Windows.Forms.CheckBox()
        Me.chkWatch = New System.Windows.Forms.CheckBox()
        Me.chkLoc = New System.Windows.Forms.CheckBox()
        Me.chkMsg = New System.Windows.Forms.CheckBox()
        Me.chkCdata = New System.Windows.Forms.CheckBox()
        Me.chkMdata = New System.Windows.Forms.CheckBox()
        Me.btnScan = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkListbox = New System.Windows.Forms.CheckedListBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnAll = New System.Windows.Forms.Button()
        Me.chkDebug = New System.Windows.Forms.CheckBox()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.lblTextPath = New System.Windows.Forms.Label()
        Me.btnDelMsgTask = New System.Windows.Forms.Button()
        Me.grpPropertys.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPropertys
        '
        Me.grpPropertys.Controls.Add(Me.chkMan)
        Me.grpPropertys.Controls.Add(Me.chkWatch)
        Me.grpPropertys.Controls.Add(Me.chkLoc)
        Me.grpPropertys.Controls.Add(Me.chkMsg)
        Me.grpPropertys.Controls.Add(Me.chkCdata)
        Me.grpPropertys.Controls.Add(Me.chkMdata)
        Me.grpPropertys.Location = New System.Drawing.Point(36, 284)
        Me.grpPropertys.Name = "grpPropertys"
        Me.grpPropertys.Size = New System.Drawing.Size(287, 128)
        Me.grpPropertys.TabIndex = 6
        Me.grpPropertys.TabStop = False
        Me.grpPropertys.Text = "Scan Propertys"
        '
        'chkMan
        '
        Me.chkMan.AutoSize = True
        Me.chkMan.Location = New System.Drawing.Point(113, 40)
        Me.chkMan.Name = "chkMan"
        Me.chkMan.Size = New System.Drawing.Size(60, 21)
        Me.chkMan.TabIndex = 4
        Me.chkMan.Text = "MAN"
        Me.chkMan.UseVisualStyleBackColor = True
        '
        'chkWatch
        '
        Me.chkWatch.AutoSize = True
        Me.chkWatch.Location = New System.Drawing.Point(202, 67)
        Me.chkWatch.Name = "chkWatch"
        Me.chkWatch.Size = New System.Drawing.Size(70, 21)
        Me.chkWatch.TabIndex = 7
        Me.chkWatch.Text = "Watch"
        Me.chkWatch.UseVisualStyleBackColor = True
        '
        'chkLoc
        '
        Me.chkLoc.AutoSize = True
        Me.chkLoc.Location = New System.Drawing.Point(202, 40)
        Me.chkLoc.Name = "chkLoc"
        Me.chkLoc.Size = New System.Drawing.Size(58, 21)
        Me.chkLoc.TabIndex = 6
        Me.chkLoc.Text = "LOC"
        Me.chkLoc.UseVisualStyleBackColor = True
        '
        'chkMsg
        '
        Me.chkMsg.AutoSize = True
        Me.chkMsg.Location = New System.Drawing.Point(112, 67)
        Me.chkMsg.Name = "chkMsg"
        Me.chkMsg.Size = New System.Drawing.Size(61, 21)
        Me.chkMsg.TabIndex = 5
        Me.chkMsg.Text = "MSG"
        Me.chkMsg.UseVisualStyleBackColor = True
        '
        'chkCdata
        '
        Me.chkCdata.AutoSize = True
        Me.chkCdata.Location = New System.Drawing.Point(15, 67)
        Me.chkCdata.Name = "chkCdata"
        Me.chkCdata.Size = New System.Drawing.Size(69, 21)
        Me.chkCdata.TabIndex = 3
        Me.chkCdata.Text = "CData"
        Me.chkCdata.UseVisualStyleBackColor = True
        '
        'chkMdata
        '
        Me.chkMdata.AutoSize = True
        Me.chkMdata.Location = New System.Drawing.Point(15, 40)
        Me.chkMdata.Name = "chkMdata"
        Me.chkMdata.Size = New System.Drawing.Size(71, 21)
        Me.chkMdata.TabIndex = 2
        Me.chkMdata.Text = "MData"
        Me.chkMdata.UseVisualStyleBackColor = True
        '
        'btnScan
        '
        Me.btnScan.Location = New System.Drawing.Point(572, 284)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(119, 49)
        Me.btnScan.TabIndex = 0
        Me.btnScan.Text = "SCAN"
        Me.btnScan.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(572, 351)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(119, 49)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkListbox
        '
        Me.chkListbox.CheckOnClick = True
        Me.chkListbox.FormattingEnabled = True
        Me.chkListbox.Location = New System.Drawing.Point(36, 60)
        Me.chkListbox.Name = "chkListbox"
        Me.chkListbox.Size = New System.Drawing.Size(443, 208)
        Me.chkListbox.TabIndex = 7
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(329, 362)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(68, 27)
        Me.btnClear.TabIndex = 8
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnAll
        '
        Me.btnAll.Location = New System.Drawing.Point(329, 318)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(68, 27)
        Me.btnAll.TabIndex = 9
        Me.btnAll.Text = "All"
        Me.btnAll.UseVisualStyleBackColor = True
        '
        'chkDebug
        '
        Me.chkDebug.AutoSize = True
        Me.chkDebug.Location = New System.Drawing.Point(347, 426)
        Me.chkDebug.Name = "chkDebug"
        Me.chkDebug.Size = New System.Drawing.Size(118, 21)
        Me.chkDebug.TabIndex = 10
        Me.chkDebug.Text = "Debug On/Off"
        Me.chkDebug.UseVisualStyleBackColor = True
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(80, 21)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(0, 17)
        Me.lblPath.TabIndex = 11
        '
        'lblTextPath
        '
        Me.lblTextPath.AutoSize = True
        Me.lblTextPath.Location = New System.Drawing.Point(33, 21)
        Me.lblTextPath.Name = "lblTextPath"
        Me.lblTextPath.Size = New System.Drawing.Size(41, 17)
        Me.lblTextPath.TabIndex = 12
        Me.lblTextPath.Text = "Path:"
        '
        'btnDelMsgTask
        '
        Me.btnDelMsgTask.Location = New System.Drawing.Point(51, 411)
        Me.btnDelMsgTask.Name = "btnDelMsgTask"
        Me.btnDelMsgTask.Size = New System.Drawing.Size(204, 45)
        Me.btnDelMsgTask.TabIndex = 13
        Me.btnDelMsgTask.Text = "Delete / Generate empty MSG-Task"
        Me.btnDelMsgTask.UseVisualStyleBackColor = True
        '
        'frmParser
        '
        Me.AcceptButton = Me.btnScan
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(727, 468)
        Me.Controls.Add(Me.btnDelMsgTask)
        Me.Controls.Add(Me.lblTextPath)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.chkDebug)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.chkListbox)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.grpPropertys)
        Me.KeyPreview = True
        Me.Name = "frmParser"
        Me.Text = "TPY Parser"
        Me.grpPropertys.ResumeLayout(False)
        Me.grpPropertys.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpPropertys As System.Windows.Forms.GroupBox
    Friend WithEvents chkMan As System.Windows.Forms.CheckBox
    Friend WithEvents chkWatch As System.Windows.Forms.CheckBox
    Friend WithEvents chkLoc As System.Windows.Forms.CheckBox
    Friend WithEvents chkMsg As System.Windows.Forms.CheckBox
    Friend WithEvents chkCdata As System.Windows.Forms.CheckBox
    Friend WithEvents chkMdata As System.Windows.Forms.CheckBox
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkListbox As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnAll As System.Windows.Forms.Button
    Friend WithEvents chkDebug As System.Windows.Forms.CheckBox
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents lblTextPath As System.Windows.Forms.Label
    Friend WithEvents btnDelMsgTask As System.Windows.Forms.Button
End Class
