<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditUserFkt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditUserFkt))
        Me.cboFkt = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblFkt = New System.Windows.Forms.Label()
        Me.lblSubFunktion = New System.Windows.Forms.Label()
        Me.cboSubFkt = New System.Windows.Forms.ComboBox()
        Me.btnOpenDir = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.txtParameter = New System.Windows.Forms.TextBox()
        Me.lblParameter = New System.Windows.Forms.Label()
        Me.chkEarlyInit = New System.Windows.Forms.CheckBox()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboFkt
        '
        Me.cboFkt.FormattingEnabled = True
        Me.cboFkt.Location = New System.Drawing.Point(94, 30)
        Me.cboFkt.Margin = New System.Windows.Forms.Padding(2)
        Me.cboFkt.Name = "cboFkt"
        Me.cboFkt.Size = New System.Drawing.Size(210, 21)
        Me.cboFkt.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(210, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(98, 38)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(312, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(98, 38)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblFkt
        '
        Me.lblFkt.AutoSize = True
        Me.lblFkt.Location = New System.Drawing.Point(33, 36)
        Me.lblFkt.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFkt.Name = "lblFkt"
        Me.lblFkt.Size = New System.Drawing.Size(51, 13)
        Me.lblFkt.TabIndex = 3
        Me.lblFkt.Text = "Function:"
        '
        'lblSubFunktion
        '
        Me.lblSubFunktion.AutoSize = True
        Me.lblSubFunktion.Location = New System.Drawing.Point(17, 74)
        Me.lblSubFunktion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSubFunktion.Name = "lblSubFunktion"
        Me.lblSubFunktion.Size = New System.Drawing.Size(67, 13)
        Me.lblSubFunktion.TabIndex = 5
        Me.lblSubFunktion.Text = "Subfunction:"
        '
        'cboSubFkt
        '
        Me.cboSubFkt.FormattingEnabled = True
        Me.cboSubFkt.Location = New System.Drawing.Point(94, 72)
        Me.cboSubFkt.Margin = New System.Windows.Forms.Padding(2)
        Me.cboSubFkt.Name = "cboSubFkt"
        Me.cboSubFkt.Size = New System.Drawing.Size(210, 21)
        Me.cboSubFkt.TabIndex = 4
        '
        'btnOpenDir
        '
        Me.btnOpenDir.Location = New System.Drawing.Point(320, 108)
        Me.btnOpenDir.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenDir.Name = "btnOpenDir"
        Me.btnOpenDir.Size = New System.Drawing.Size(34, 30)
        Me.btnOpenDir.TabIndex = 6
        Me.btnOpenDir.Text = "..."
        Me.btnOpenDir.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDelete.Location = New System.Drawing.Point(108, 6)
        Me.btnDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(98, 38)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(52, 116)
        Me.lblPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(32, 13)
        Me.lblPath.TabIndex = 9
        Me.lblPath.Text = "Path:"
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(94, 114)
        Me.txtPath.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(210, 20)
        Me.txtPath.TabIndex = 10
        '
        'txtParameter
        '
        Me.txtParameter.Location = New System.Drawing.Point(94, 154)
        Me.txtParameter.Margin = New System.Windows.Forms.Padding(2)
        Me.txtParameter.Name = "txtParameter"
        Me.txtParameter.Size = New System.Drawing.Size(210, 20)
        Me.txtParameter.TabIndex = 12
        '
        'lblParameter
        '
        Me.lblParameter.AutoSize = True
        Me.lblParameter.Location = New System.Drawing.Point(24, 154)
        Me.lblParameter.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblParameter.Name = "lblParameter"
        Me.lblParameter.Size = New System.Drawing.Size(58, 13)
        Me.lblParameter.TabIndex = 11
        Me.lblParameter.Text = "Parameter:"
        '
        'chkEarlyInit
        '
        Me.chkEarlyInit.AutoSize = True
        Me.chkEarlyInit.Location = New System.Drawing.Point(94, 192)
        Me.chkEarlyInit.Margin = New System.Windows.Forms.Padding(2)
        Me.chkEarlyInit.Name = "chkEarlyInit"
        Me.chkEarlyInit.Size = New System.Drawing.Size(97, 17)
        Me.chkEarlyInit.TabIndex = 13
        Me.chkEarlyInit.Text = "Early Initialising"
        Me.chkEarlyInit.UseVisualStyleBackColor = True
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 4
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 3, 0)
        Me.panKeyLayout.Controls.Add(Me.btnOK, 2, 0)
        Me.panKeyLayout.Controls.Add(Me.btnDelete, 1, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 222)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(416, 50)
        Me.panKeyLayout.TabIndex = 42
        '
        'frmEditUserFkt
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(416, 272)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.chkEarlyInit)
        Me.Controls.Add(Me.txtParameter)
        Me.Controls.Add(Me.lblParameter)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.btnOpenDir)
        Me.Controls.Add(Me.lblSubFunktion)
        Me.Controls.Add(Me.cboSubFkt)
        Me.Controls.Add(Me.lblFkt)
        Me.Controls.Add(Me.cboFkt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditUserFkt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmEditUserFkt"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboFkt As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblFkt As System.Windows.Forms.Label
    Friend WithEvents lblSubFunktion As System.Windows.Forms.Label
    Friend WithEvents cboSubFkt As System.Windows.Forms.ComboBox
    Friend WithEvents btnOpenDir As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents txtParameter As System.Windows.Forms.TextBox
    Friend WithEvents lblParameter As System.Windows.Forms.Label
    Friend WithEvents chkEarlyInit As System.Windows.Forms.CheckBox
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
End Class
