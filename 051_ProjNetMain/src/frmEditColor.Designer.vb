<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditColor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditColor))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cboColor = New System.Windows.Forms.ComboBox()
        Me.btnColor = New System.Windows.Forms.Button()
        Me.lblAktColor = New System.Windows.Forms.Label()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.lblPLCVar = New System.Windows.Forms.Label()
        Me.txtPLCVar = New System.Windows.Forms.TextBox()
        Me.btnDeleteColor = New System.Windows.Forms.Button()
        Me.txtDezimalColor = New System.Windows.Forms.TextBox()
        Me.lblDezimalColor = New System.Windows.Forms.Label()
        Me.lblHexWert = New System.Windows.Forms.Label()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.panColorDef = New System.Windows.Forms.TableLayoutPanel()
        Me.panFarbwert = New System.Windows.Forms.TableLayoutPanel()
        Me.panKeyLayout.SuspendLayout()
        Me.panColorDef.SuspendLayout()
        Me.panFarbwert.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(125, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(111, 38)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(240, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 38)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cboColor
        '
        Me.cboColor.FormattingEnabled = True
        Me.cboColor.Location = New System.Drawing.Point(132, 19)
        Me.cboColor.Margin = New System.Windows.Forms.Padding(2)
        Me.cboColor.Name = "cboColor"
        Me.cboColor.Size = New System.Drawing.Size(197, 21)
        Me.cboColor.TabIndex = 2
        '
        'btnColor
        '
        Me.btnColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnColor.Location = New System.Drawing.Point(2, 2)
        Me.btnColor.Margin = New System.Windows.Forms.Padding(2)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(147, 32)
        Me.btnColor.TabIndex = 3
        Me.btnColor.Text = "Define Color"
        Me.btnColor.UseVisualStyleBackColor = True
        '
        'lblAktColor
        '
        Me.lblAktColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAktColor.Location = New System.Drawing.Point(27, 141)
        Me.lblAktColor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAktColor.Name = "lblAktColor"
        Me.lblAktColor.Size = New System.Drawing.Size(302, 30)
        Me.lblAktColor.TabIndex = 5
        Me.lblAktColor.Text = "Color"
        Me.lblAktColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(24, 22)
        Me.lblColor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(104, 13)
        Me.lblColor.TabIndex = 6
        Me.lblColor.Text = "Select System Color:"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPLCVar
        '
        Me.lblPLCVar.AutoSize = True
        Me.lblPLCVar.Location = New System.Drawing.Point(24, 193)
        Me.lblPLCVar.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPLCVar.Name = "lblPLCVar"
        Me.lblPLCVar.Size = New System.Drawing.Size(71, 13)
        Me.lblPLCVar.TabIndex = 7
        Me.lblPLCVar.Text = "PLC-Variable:"
        Me.lblPLCVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPLCVar
        '
        Me.txtPLCVar.Location = New System.Drawing.Point(27, 208)
        Me.txtPLCVar.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPLCVar.Multiline = True
        Me.txtPLCVar.Name = "txtPLCVar"
        Me.txtPLCVar.Size = New System.Drawing.Size(302, 53)
        Me.txtPLCVar.TabIndex = 10
        '
        'btnDeleteColor
        '
        Me.btnDeleteColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDeleteColor.Location = New System.Drawing.Point(153, 2)
        Me.btnDeleteColor.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeleteColor.Name = "btnDeleteColor"
        Me.btnDeleteColor.Size = New System.Drawing.Size(147, 32)
        Me.btnDeleteColor.TabIndex = 11
        Me.btnDeleteColor.Text = "Delete Color"
        Me.btnDeleteColor.UseVisualStyleBackColor = True
        '
        'txtDezimalColor
        '
        Me.txtDezimalColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtDezimalColor.Location = New System.Drawing.Point(2, 6)
        Me.txtDezimalColor.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDezimalColor.Name = "txtDezimalColor"
        Me.txtDezimalColor.Size = New System.Drawing.Size(90, 20)
        Me.txtDezimalColor.TabIndex = 12
        '
        'lblDezimalColor
        '
        Me.lblDezimalColor.AutoSize = True
        Me.lblDezimalColor.Location = New System.Drawing.Point(74, 108)
        Me.lblDezimalColor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDezimalColor.Name = "lblDezimalColor"
        Me.lblDezimalColor.Size = New System.Drawing.Size(54, 13)
        Me.lblDezimalColor.TabIndex = 13
        Me.lblDezimalColor.Text = "Farbwert :"
        Me.lblDezimalColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHexWert
        '
        Me.lblHexWert.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblHexWert.AutoSize = True
        Me.lblHexWert.Location = New System.Drawing.Point(99, 6)
        Me.lblHexWert.Margin = New System.Windows.Forms.Padding(2)
        Me.lblHexWert.Name = "lblHexWert"
        Me.lblHexWert.Size = New System.Drawing.Size(0, 16)
        Me.lblHexWert.TabIndex = 14
        Me.lblHexWert.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 281)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(358, 50)
        Me.panKeyLayout.TabIndex = 45
        '
        'panColorDef
        '
        Me.panColorDef.ColumnCount = 2
        Me.panColorDef.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panColorDef.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panColorDef.Controls.Add(Me.btnColor, 0, 0)
        Me.panColorDef.Controls.Add(Me.btnDeleteColor, 1, 0)
        Me.panColorDef.Location = New System.Drawing.Point(27, 55)
        Me.panColorDef.Name = "panColorDef"
        Me.panColorDef.RowCount = 1
        Me.panColorDef.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panColorDef.Size = New System.Drawing.Size(302, 36)
        Me.panColorDef.TabIndex = 46
        '
        'panFarbwert
        '
        Me.panFarbwert.ColumnCount = 2
        Me.panFarbwert.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panFarbwert.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panFarbwert.Controls.Add(Me.txtDezimalColor, 0, 0)
        Me.panFarbwert.Controls.Add(Me.lblHexWert, 1, 0)
        Me.panFarbwert.Location = New System.Drawing.Point(132, 97)
        Me.panFarbwert.Margin = New System.Windows.Forms.Padding(0)
        Me.panFarbwert.Name = "panFarbwert"
        Me.panFarbwert.Padding = New System.Windows.Forms.Padding(0, 4, 4, 4)
        Me.panFarbwert.RowCount = 1
        Me.panFarbwert.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panFarbwert.Size = New System.Drawing.Size(198, 28)
        Me.panFarbwert.TabIndex = 47
        '
        'frmEditColor
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(358, 331)
        Me.Controls.Add(Me.panFarbwert)
        Me.Controls.Add(Me.panColorDef)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.lblDezimalColor)
        Me.Controls.Add(Me.txtPLCVar)
        Me.Controls.Add(Me.lblPLCVar)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.lblAktColor)
        Me.Controls.Add(Me.cboColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditColor"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Color Dialog"
        Me.panKeyLayout.ResumeLayout(False)
        Me.panColorDef.ResumeLayout(False)
        Me.panFarbwert.ResumeLayout(False)
        Me.panFarbwert.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cboColor As System.Windows.Forms.ComboBox
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents lblAktColor As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblPLCVar As System.Windows.Forms.Label
    Friend WithEvents txtPLCVar As System.Windows.Forms.TextBox
    Friend WithEvents btnDeleteColor As System.Windows.Forms.Button
    Friend WithEvents txtDezimalColor As System.Windows.Forms.TextBox
    Friend WithEvents lblDezimalColor As System.Windows.Forms.Label
    Friend WithEvents lblHexWert As System.Windows.Forms.Label
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panColorDef As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panFarbwert As System.Windows.Forms.TableLayoutPanel
End Class
