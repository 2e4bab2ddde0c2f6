<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditDropDown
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


    'hinzugefügt von der Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditDropDown))
        Me.cboField = New System.Windows.Forms.ComboBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.chkLanguage = New System.Windows.Forms.CheckBox()
        Me.lblField = New System.Windows.Forms.Label()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cboTranslate = New System.Windows.Forms.ComboBox()
        Me.lblTranslate = New System.Windows.Forms.Label()
        Me.btnWahl = New System.Windows.Forms.Button()
        Me.chkEdit = New System.Windows.Forms.CheckBox()
        Me.cboTable = New System.Windows.Forms.ComboBox()
        Me.lblTable = New System.Windows.Forms.Label()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboField
        '
        Me.cboField.FormattingEnabled = True
        Me.cboField.Location = New System.Drawing.Point(121, 172)
        Me.cboField.Margin = New System.Windows.Forms.Padding(2)
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(207, 21)
        Me.cboField.TabIndex = 19
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(133, 6)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(123, 38)
        Me.btnDelete.TabIndex = 18
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'chkLanguage
        '
        Me.chkLanguage.AutoSize = True
        Me.chkLanguage.Location = New System.Drawing.Point(121, 250)
        Me.chkLanguage.Margin = New System.Windows.Forms.Padding(2)
        Me.chkLanguage.Name = "chkLanguage"
        Me.chkLanguage.Size = New System.Drawing.Size(74, 17)
        Me.chkLanguage.TabIndex = 17
        Me.chkLanguage.Text = "Language"
        Me.chkLanguage.UseVisualStyleBackColor = True
        '
        'lblField
        '
        Me.lblField.AutoSize = True
        Me.lblField.Location = New System.Drawing.Point(85, 172)
        Me.lblField.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(32, 13)
        Me.lblField.TabIndex = 16
        Me.lblField.Text = "Field:"
        Me.lblField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(62, 74)
        Me.lblDatabase.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(56, 13)
        Me.lblDatabase.TabIndex = 15
        Me.lblDatabase.Text = "Database:"
        Me.lblDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(121, 79)
        Me.txtDatabase.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDatabase.Multiline = True
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(207, 54)
        Me.txtDatabase.TabIndex = 14
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(260, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(123, 38)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(53, 26)
        Me.lblInfo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(411, 22)
        Me.lblInfo.TabIndex = 20
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboTranslate
        '
        Me.cboTranslate.FormattingEnabled = True
        Me.cboTranslate.Location = New System.Drawing.Point(121, 197)
        Me.cboTranslate.Margin = New System.Windows.Forms.Padding(2)
        Me.cboTranslate.Name = "cboTranslate"
        Me.cboTranslate.Size = New System.Drawing.Size(207, 21)
        Me.cboTranslate.TabIndex = 22
        '
        'lblTranslate
        '
        Me.lblTranslate.AutoSize = True
        Me.lblTranslate.Location = New System.Drawing.Point(62, 199)
        Me.lblTranslate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTranslate.Name = "lblTranslate"
        Me.lblTranslate.Size = New System.Drawing.Size(54, 13)
        Me.lblTranslate.TabIndex = 21
        Me.lblTranslate.Text = "Translate:"
        Me.lblTranslate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnWahl
        '
        Me.btnWahl.Location = New System.Drawing.Point(346, 79)
        Me.btnWahl.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWahl.Name = "btnWahl"
        Me.btnWahl.Size = New System.Drawing.Size(40, 35)
        Me.btnWahl.TabIndex = 23
        Me.btnWahl.Text = "..."
        Me.btnWahl.UseVisualStyleBackColor = True
        '
        'chkEdit
        '
        Me.chkEdit.AutoSize = True
        Me.chkEdit.Location = New System.Drawing.Point(121, 228)
        Me.chkEdit.Margin = New System.Windows.Forms.Padding(2)
        Me.chkEdit.Name = "chkEdit"
        Me.chkEdit.Size = New System.Drawing.Size(86, 17)
        Me.chkEdit.TabIndex = 24
        Me.chkEdit.Text = "Edit On / Off"
        Me.chkEdit.UseVisualStyleBackColor = True
        '
        'cboTable
        '
        Me.cboTable.FormattingEnabled = True
        Me.cboTable.Location = New System.Drawing.Point(121, 137)
        Me.cboTable.Margin = New System.Windows.Forms.Padding(2)
        Me.cboTable.Name = "cboTable"
        Me.cboTable.Size = New System.Drawing.Size(207, 21)
        Me.cboTable.TabIndex = 26
        '
        'lblTable
        '
        Me.lblTable.AutoSize = True
        Me.lblTable.Location = New System.Drawing.Point(80, 137)
        Me.lblTable.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Size = New System.Drawing.Size(37, 13)
        Me.lblTable.TabIndex = 25
        Me.lblTable.Text = "Table:"
        Me.lblTable.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 4
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.Controls.Add(Me.btnOK, 2, 0)
        Me.panKeyLayout.Controls.Add(Me.btnDelete, 1, 0)
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 3, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 282)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(516, 50)
        Me.panKeyLayout.TabIndex = 45
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(387, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(123, 38)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmEditDropDown
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(516, 332)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.cboTable)
        Me.Controls.Add(Me.lblTable)
        Me.Controls.Add(Me.chkEdit)
        Me.Controls.Add(Me.btnWahl)
        Me.Controls.Add(Me.cboTranslate)
        Me.Controls.Add(Me.lblTranslate)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cboField)
        Me.Controls.Add(Me.chkLanguage)
        Me.Controls.Add(Me.lblField)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.txtDatabase)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditDropDown"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit DropDown"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents chkLanguage As System.Windows.Forms.CheckBox
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cboTranslate As System.Windows.Forms.ComboBox
    Friend WithEvents lblTranslate As System.Windows.Forms.Label
    Friend WithEvents btnWahl As System.Windows.Forms.Button
    Friend WithEvents chkEdit As System.Windows.Forms.CheckBox
    Friend WithEvents cboTable As System.Windows.Forms.ComboBox
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
