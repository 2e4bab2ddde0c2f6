<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditGridFont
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditGridFont))
        Me.txtFontSize = New System.Windows.Forms.TextBox()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtCapFontSize = New System.Windows.Forms.TextBox()
        Me.lblCapFontSize = New System.Windows.Forms.Label()
        Me.txtCapFont = New System.Windows.Forms.TextBox()
        Me.lblCapFont = New System.Windows.Forms.Label()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFontSize
        '
        Me.txtFontSize.Location = New System.Drawing.Point(152, 18)
        Me.txtFontSize.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFontSize.Name = "txtFontSize"
        Me.txtFontSize.Size = New System.Drawing.Size(94, 20)
        Me.txtFontSize.TabIndex = 22
        '
        'lblFontSize
        '
        Me.lblFontSize.AutoSize = True
        Me.lblFontSize.Location = New System.Drawing.Point(84, 18)
        Me.lblFontSize.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(54, 13)
        Me.lblFontSize.TabIndex = 21
        Me.lblFontSize.Text = "Font Size:"
        Me.lblFontSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(235, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(111, 38)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(122, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(109, 38)
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtCapFontSize
        '
        Me.txtCapFontSize.Location = New System.Drawing.Point(152, 55)
        Me.txtCapFontSize.Margin = New System.Windows.Forms.Padding(2)
        Me.txtCapFontSize.Name = "txtCapFontSize"
        Me.txtCapFontSize.Size = New System.Drawing.Size(94, 20)
        Me.txtCapFontSize.TabIndex = 24
        '
        'lblCapFontSize
        '
        Me.lblCapFontSize.AutoSize = True
        Me.lblCapFontSize.Location = New System.Drawing.Point(45, 55)
        Me.lblCapFontSize.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCapFontSize.Name = "lblCapFontSize"
        Me.lblCapFontSize.Size = New System.Drawing.Size(93, 13)
        Me.lblCapFontSize.TabIndex = 23
        Me.lblCapFontSize.Text = "Caption Font Size:"
        Me.lblCapFontSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCapFont
        '
        Me.txtCapFont.Location = New System.Drawing.Point(152, 92)
        Me.txtCapFont.Margin = New System.Windows.Forms.Padding(2)
        Me.txtCapFont.Name = "txtCapFont"
        Me.txtCapFont.Size = New System.Drawing.Size(94, 20)
        Me.txtCapFont.TabIndex = 26
        '
        'lblCapFont
        '
        Me.lblCapFont.AutoSize = True
        Me.lblCapFont.Location = New System.Drawing.Point(63, 92)
        Me.lblCapFont.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCapFont.Name = "lblCapFont"
        Me.lblCapFont.Size = New System.Drawing.Size(74, 13)
        Me.lblCapFont.TabIndex = 25
        Me.lblCapFont.Text = "Caption Lines:"
        Me.lblCapFont.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 3
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 2, 0)
        Me.panKeyLayout.Controls.Add(Me.btnOK, 1, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 134)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(352, 50)
        Me.panKeyLayout.TabIndex = 45
        '
        'frmEditGridFont
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(352, 184)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.txtCapFont)
        Me.Controls.Add(Me.lblCapFont)
        Me.Controls.Add(Me.txtCapFontSize)
        Me.Controls.Add(Me.lblCapFontSize)
        Me.Controls.Add(Me.txtFontSize)
        Me.Controls.Add(Me.lblFontSize)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditGridFont"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Font"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtFontSize As System.Windows.Forms.TextBox
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtCapFontSize As System.Windows.Forms.TextBox
    Friend WithEvents lblCapFontSize As System.Windows.Forms.Label
    Friend WithEvents txtCapFont As System.Windows.Forms.TextBox
    Friend WithEvents lblCapFont As System.Windows.Forms.Label
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
End Class
