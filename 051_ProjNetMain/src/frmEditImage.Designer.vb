<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditImage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditImage))
        Me.btnSelectImage = New System.Windows.Forms.Button()
        Me.lblPlcVar = New System.Windows.Forms.Label()
        Me.txtPlcVar = New System.Windows.Forms.TextBox()
        Me.btnImage = New System.Windows.Forms.Button()
        Me.btnDelImg = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtImageSize = New System.Windows.Forms.TextBox()
        Me.lblImageSize = New System.Windows.Forms.Label()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.cboDefImages = New System.Windows.Forms.ComboBox()
        Me.lblDefIcons = New System.Windows.Forms.Label()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelectImage
        '
        Me.btnSelectImage.Location = New System.Drawing.Point(291, 97)
        Me.btnSelectImage.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectImage.Name = "btnSelectImage"
        Me.btnSelectImage.Size = New System.Drawing.Size(94, 40)
        Me.btnSelectImage.TabIndex = 3
        Me.btnSelectImage.Text = "Image"
        Me.btnSelectImage.UseVisualStyleBackColor = True
        '
        'lblPlcVar
        '
        Me.lblPlcVar.AutoSize = True
        Me.lblPlcVar.Location = New System.Drawing.Point(16, 15)
        Me.lblPlcVar.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPlcVar.Name = "lblPlcVar"
        Me.lblPlcVar.Size = New System.Drawing.Size(81, 13)
        Me.lblPlcVar.TabIndex = 1
        Me.lblPlcVar.Text = "PLC-Var Image:"
        '
        'txtPlcVar
        '
        Me.txtPlcVar.Location = New System.Drawing.Point(100, 12)
        Me.txtPlcVar.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPlcVar.Name = "txtPlcVar"
        Me.txtPlcVar.Size = New System.Drawing.Size(285, 20)
        Me.txtPlcVar.TabIndex = 2
        '
        'btnImage
        '
        Me.btnImage.Location = New System.Drawing.Point(55, 97)
        Me.btnImage.Margin = New System.Windows.Forms.Padding(2)
        Me.btnImage.Name = "btnImage"
        Me.btnImage.Size = New System.Drawing.Size(188, 145)
        Me.btnImage.TabIndex = 3
        Me.btnImage.TabStop = False
        Me.btnImage.UseVisualStyleBackColor = True
        '
        'btnDelImg
        '
        Me.btnDelImg.Location = New System.Drawing.Point(291, 150)
        Me.btnDelImg.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDelImg.Name = "btnDelImg"
        Me.btnDelImg.Size = New System.Drawing.Size(94, 40)
        Me.btnDelImg.TabIndex = 4
        Me.btnDelImg.Text = "Delete Image"
        Me.btnDelImg.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOk.Location = New System.Drawing.Point(246, 6)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(116, 38)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(366, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(117, 38)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtImageSize
        '
        Me.txtImageSize.Location = New System.Drawing.Point(388, 216)
        Me.txtImageSize.Margin = New System.Windows.Forms.Padding(2)
        Me.txtImageSize.Name = "txtImageSize"
        Me.txtImageSize.Size = New System.Drawing.Size(84, 20)
        Me.txtImageSize.TabIndex = 5
        '
        'lblImageSize
        '
        Me.lblImageSize.AutoSize = True
        Me.lblImageSize.Location = New System.Drawing.Point(292, 216)
        Me.lblImageSize.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblImageSize.Name = "lblImageSize"
        Me.lblImageSize.Size = New System.Drawing.Size(81, 13)
        Me.lblImageSize.TabIndex = 6
        Me.lblImageSize.Text = "Image size (32):"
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
        Me.panKeyLayout.Controls.Add(Me.btnOk, 1, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 247)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(489, 50)
        Me.panKeyLayout.TabIndex = 44
        '
        'cboDefImages
        '
        Me.cboDefImages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefImages.FormattingEnabled = True
        Me.cboDefImages.Location = New System.Drawing.Point(100, 51)
        Me.cboDefImages.Name = "cboDefImages"
        Me.cboDefImages.Size = New System.Drawing.Size(284, 21)
        Me.cboDefImages.TabIndex = 45
        '
        'lblDefIcons
        '
        Me.lblDefIcons.AutoSize = True
        Me.lblDefIcons.Location = New System.Drawing.Point(16, 54)
        Me.lblDefIcons.Name = "lblDefIcons"
        Me.lblDefIcons.Size = New System.Drawing.Size(76, 13)
        Me.lblDefIcons.TabIndex = 46
        Me.lblDefIcons.Text = "Default Image:"
        '
        'frmEditImage
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(489, 297)
        Me.Controls.Add(Me.lblDefIcons)
        Me.Controls.Add(Me.cboDefImages)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.lblImageSize)
        Me.Controls.Add(Me.txtImageSize)
        Me.Controls.Add(Me.btnDelImg)
        Me.Controls.Add(Me.btnImage)
        Me.Controls.Add(Me.txtPlcVar)
        Me.Controls.Add(Me.lblPlcVar)
        Me.Controls.Add(Me.btnSelectImage)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditImage"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Get Image"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelectImage As System.Windows.Forms.Button
    Friend WithEvents lblPlcVar As System.Windows.Forms.Label
    Friend WithEvents txtPlcVar As System.Windows.Forms.TextBox
    Friend WithEvents btnImage As System.Windows.Forms.Button
    Friend WithEvents btnDelImg As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtImageSize As System.Windows.Forms.TextBox
    Friend WithEvents lblImageSize As System.Windows.Forms.Label
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cboDefImages As System.Windows.Forms.ComboBox
    Friend WithEvents lblDefIcons As System.Windows.Forms.Label
End Class
