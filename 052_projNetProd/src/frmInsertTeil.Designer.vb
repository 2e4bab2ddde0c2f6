<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsertTeil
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsertTeil))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAn = New System.Windows.Forms.Label()
        Me.txtAb = New System.Windows.Forms.TextBox()
        Me.txtAn = New System.Windows.Forms.TextBox()
        Me.chkAb = New System.Windows.Forms.CheckedListBox()
        Me.chkAn = New System.Windows.Forms.CheckedListBox()
        Me.lblTeil = New System.Windows.Forms.Label()
        Me.txtTeil = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.txtBez = New System.Windows.Forms.TextBox()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(291, 100)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 26)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Abschnitt Winkel:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAn
        '
        Me.lblAn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAn.Location = New System.Drawing.Point(20, 100)
        Me.lblAn.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAn.Name = "lblAn"
        Me.lblAn.Size = New System.Drawing.Size(143, 26)
        Me.lblAn.TabIndex = 27
        Me.lblAn.Text = "Anschnitt Winkel:"
        Me.lblAn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAb
        '
        Me.txtAb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAb.Location = New System.Drawing.Point(443, 165)
        Me.txtAb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtAb.Name = "txtAb"
        Me.txtAb.Size = New System.Drawing.Size(72, 26)
        Me.txtAb.TabIndex = 26
        '
        'txtAn
        '
        Me.txtAn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAn.Location = New System.Drawing.Point(167, 165)
        Me.txtAn.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtAn.Name = "txtAn"
        Me.txtAn.Size = New System.Drawing.Size(68, 26)
        Me.txtAn.TabIndex = 25
        '
        'chkAb
        '
        Me.chkAb.CheckOnClick = True
        Me.chkAb.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAb.FormattingEnabled = True
        Me.chkAb.Items.AddRange(New Object() {"45", "90", "135"})
        Me.chkAb.Location = New System.Drawing.Point(443, 100)
        Me.chkAb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.chkAb.Name = "chkAb"
        Me.chkAb.Size = New System.Drawing.Size(72, 52)
        Me.chkAb.TabIndex = 24
        '
        'chkAn
        '
        Me.chkAn.CheckOnClick = True
        Me.chkAn.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAn.FormattingEnabled = True
        Me.chkAn.Items.AddRange(New Object() {"45", "90", "135"})
        Me.chkAn.Location = New System.Drawing.Point(167, 100)
        Me.chkAn.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.chkAn.Name = "chkAn"
        Me.chkAn.Size = New System.Drawing.Size(68, 52)
        Me.chkAn.TabIndex = 23
        '
        'lblTeil
        '
        Me.lblTeil.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTeil.Location = New System.Drawing.Point(118, 61)
        Me.lblTeil.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTeil.Name = "lblTeil"
        Me.lblTeil.Size = New System.Drawing.Size(163, 26)
        Me.lblTeil.TabIndex = 22
        Me.lblTeil.Text = "Teilelänge (mm):"
        Me.lblTeil.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTeil
        '
        Me.txtTeil.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTeil.Location = New System.Drawing.Point(285, 61)
        Me.txtTeil.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtTeil.Name = "txtTeil"
        Me.txtTeil.Size = New System.Drawing.Size(149, 26)
        Me.txtTeil.TabIndex = 21
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(478, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(155, 38)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(321, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(153, 38)
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblBez
        '
        Me.lblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBez.Location = New System.Drawing.Point(118, 12)
        Me.lblBez.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(163, 23)
        Me.lblBez.TabIndex = 30
        Me.lblBez.Text = "Bezeichnung:"
        Me.lblBez.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBez
        '
        Me.txtBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBez.Location = New System.Drawing.Point(285, 10)
        Me.txtBez.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtBez.Name = "txtBez"
        Me.txtBez.Size = New System.Drawing.Size(320, 26)
        Me.txtBez.TabIndex = 29
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 3
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.panKeyLayout.Controls.Add(Me.btnOK, 1, 0)
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 2, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 213)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(639, 50)
        Me.panKeyLayout.TabIndex = 45
        '
        'frmInsertTeil
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(639, 263)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.txtBez)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAn)
        Me.Controls.Add(Me.txtAb)
        Me.Controls.Add(Me.txtAn)
        Me.Controls.Add(Me.chkAb)
        Me.Controls.Add(Me.chkAn)
        Me.Controls.Add(Me.lblTeil)
        Me.Controls.Add(Me.txtTeil)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsertTeil"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Teil einfügen"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblAn As System.Windows.Forms.Label
    Friend WithEvents txtAb As System.Windows.Forms.TextBox
    Friend WithEvents txtAn As System.Windows.Forms.TextBox
    Friend WithEvents chkAb As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkAn As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblTeil As System.Windows.Forms.Label
    Friend WithEvents txtTeil As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblBez As System.Windows.Forms.Label
    Friend WithEvents txtBez As System.Windows.Forms.TextBox
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
End Class
