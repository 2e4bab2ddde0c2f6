<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetPLCConn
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGetPLCConn))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtPLCVar = New System.Windows.Forms.TextBox()
        Me.lblPLCVar = New System.Windows.Forms.Label()
        Me.lblField = New System.Windows.Forms.Label()
        Me.chkLanguage = New System.Windows.Forms.CheckBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.lblConnectionText = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.cboField = New System.Windows.Forms.ComboBox()
        Me.lstConn = New System.Windows.Forms.CheckedListBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblXMLFile = New System.Windows.Forms.Label()
        Me.txtXMLFile = New System.Windows.Forms.TextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(286, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(136, 38)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtPLCVar
        '
        Me.txtPLCVar.Location = New System.Drawing.Point(160, 196)
        Me.txtPLCVar.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPLCVar.Name = "txtPLCVar"
        Me.txtPLCVar.Size = New System.Drawing.Size(207, 20)
        Me.txtPLCVar.TabIndex = 1
        '
        'lblPLCVar
        '
        Me.lblPLCVar.AutoSize = True
        Me.lblPLCVar.Location = New System.Drawing.Point(70, 196)
        Me.lblPLCVar.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPLCVar.Name = "lblPLCVar"
        Me.lblPLCVar.Size = New System.Drawing.Size(71, 13)
        Me.lblPLCVar.TabIndex = 3
        Me.lblPLCVar.Text = "PLC Variable:"
        Me.lblPLCVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblField
        '
        Me.lblField.AutoSize = True
        Me.lblField.Location = New System.Drawing.Point(110, 237)
        Me.lblField.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(32, 13)
        Me.lblField.TabIndex = 4
        Me.lblField.Text = "Field:"
        Me.lblField.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkLanguage
        '
        Me.chkLanguage.AutoSize = True
        Me.chkLanguage.Location = New System.Drawing.Point(160, 280)
        Me.chkLanguage.Margin = New System.Windows.Forms.Padding(2)
        Me.chkLanguage.Name = "chkLanguage"
        Me.chkLanguage.Size = New System.Drawing.Size(74, 17)
        Me.chkLanguage.TabIndex = 6
        Me.chkLanguage.Text = "Language"
        Me.chkLanguage.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(438, 196)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(80, 39)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Add Connection"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'lblConnectionText
        '
        Me.lblConnectionText.AutoSize = True
        Me.lblConnectionText.Location = New System.Drawing.Point(34, 116)
        Me.lblConnectionText.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblConnectionText.Name = "lblConnectionText"
        Me.lblConnectionText.Size = New System.Drawing.Size(64, 13)
        Me.lblConnectionText.TabIndex = 9
        Me.lblConnectionText.Text = "Connection:"
        Me.lblConnectionText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(438, 300)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 39)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cboField
        '
        Me.cboField.FormattingEnabled = True
        Me.cboField.Location = New System.Drawing.Point(160, 237)
        Me.cboField.Margin = New System.Windows.Forms.Padding(2)
        Me.cboField.Name = "cboField"
        Me.cboField.Size = New System.Drawing.Size(207, 21)
        Me.cboField.TabIndex = 12
        '
        'lstConn
        '
        Me.lstConn.FormattingEnabled = True
        Me.lstConn.Location = New System.Drawing.Point(99, 102)
        Me.lstConn.Margin = New System.Windows.Forms.Padding(2)
        Me.lstConn.Name = "lstConn"
        Me.lstConn.Size = New System.Drawing.Size(419, 64)
        Me.lstConn.TabIndex = 13
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(28, 21)
        Me.lblInfo.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(510, 60)
        Me.lblInfo.TabIndex = 14
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblXMLFile
        '
        Me.lblXMLFile.AutoSize = True
        Me.lblXMLFile.Location = New System.Drawing.Point(70, 319)
        Me.lblXMLFile.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblXMLFile.Name = "lblXMLFile"
        Me.lblXMLFile.Size = New System.Drawing.Size(77, 13)
        Me.lblXMLFile.TabIndex = 16
        Me.lblXMLFile.Text = "XML Filename:"
        Me.lblXMLFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtXMLFile
        '
        Me.txtXMLFile.Location = New System.Drawing.Point(160, 319)
        Me.txtXMLFile.Margin = New System.Windows.Forms.Padding(2)
        Me.txtXMLFile.Name = "txtXMLFile"
        Me.txtXMLFile.Size = New System.Drawing.Size(207, 20)
        Me.txtXMLFile.TabIndex = 15
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(438, 246)
        Me.btnUpdate.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(80, 39)
        Me.btnUpdate.TabIndex = 17
        Me.btnUpdate.Text = "Update Connection"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 3
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 2, 0)
        Me.panKeyLayout.Controls.Add(Me.btnOK, 1, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 360)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(568, 50)
        Me.panKeyLayout.TabIndex = 44
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(426, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(136, 38)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmGetPLCConn
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(568, 410)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.lblXMLFile)
        Me.Controls.Add(Me.txtXMLFile)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lstConn)
        Me.Controls.Add(Me.cboField)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lblConnectionText)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.chkLanguage)
        Me.Controls.Add(Me.lblField)
        Me.Controls.Add(Me.lblPLCVar)
        Me.Controls.Add(Me.txtPLCVar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGetPLCConn"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PLC Connection"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtPLCVar As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCVar As System.Windows.Forms.Label
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents chkLanguage As System.Windows.Forms.CheckBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents lblConnectionText As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents lstConn As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblXMLFile As System.Windows.Forms.Label
    Friend WithEvents txtXMLFile As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
