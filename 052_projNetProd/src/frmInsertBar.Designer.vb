<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsertBar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInsertBar))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtRohl = New System.Windows.Forms.TextBox()
        Me.lblRohl = New System.Windows.Forms.Label()
        Me.lblProfil = New System.Windows.Forms.Label()
        Me.cboProf = New System.Windows.Forms.ComboBox()
        Me.lblTeil = New System.Windows.Forms.Label()
        Me.txtTeil = New System.Windows.Forms.TextBox()
        Me.chkAn = New System.Windows.Forms.CheckedListBox()
        Me.chkAb = New System.Windows.Forms.CheckedListBox()
        Me.txtAn = New System.Windows.Forms.TextBox()
        Me.txtAb = New System.Windows.Forms.TextBox()
        Me.lblAn = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboFarbe = New System.Windows.Forms.ComboBox()
        Me.lblFarbe = New System.Windows.Forms.Label()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.txtBez = New System.Windows.Forms.TextBox()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(406, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(130, 38)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(273, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(129, 38)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtRohl
        '
        Me.txtRohl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRohl.Location = New System.Drawing.Point(200, 29)
        Me.txtRohl.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtRohl.Name = "txtRohl"
        Me.txtRohl.Size = New System.Drawing.Size(149, 26)
        Me.txtRohl.TabIndex = 7
        '
        'lblRohl
        '
        Me.lblRohl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRohl.Location = New System.Drawing.Point(33, 27)
        Me.lblRohl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRohl.Name = "lblRohl"
        Me.lblRohl.Size = New System.Drawing.Size(163, 28)
        Me.lblRohl.TabIndex = 8
        Me.lblRohl.Text = "Rohlänge (mm):"
        Me.lblRohl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProfil
        '
        Me.lblProfil.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfil.Location = New System.Drawing.Point(33, 78)
        Me.lblProfil.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblProfil.Name = "lblProfil"
        Me.lblProfil.Size = New System.Drawing.Size(163, 19)
        Me.lblProfil.TabIndex = 9
        Me.lblProfil.Text = "Profilname:"
        Me.lblProfil.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboProf
        '
        Me.cboProf.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboProf.FormattingEnabled = True
        Me.cboProf.Location = New System.Drawing.Point(200, 74)
        Me.cboProf.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cboProf.Name = "cboProf"
        Me.cboProf.Size = New System.Drawing.Size(183, 28)
        Me.cboProf.TabIndex = 10
        '
        'lblTeil
        '
        Me.lblTeil.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTeil.Location = New System.Drawing.Point(105, 206)
        Me.lblTeil.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTeil.Name = "lblTeil"
        Me.lblTeil.Size = New System.Drawing.Size(163, 26)
        Me.lblTeil.TabIndex = 12
        Me.lblTeil.Text = "Teilelänge (mm):"
        Me.lblTeil.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTeil
        '
        Me.txtTeil.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTeil.Location = New System.Drawing.Point(272, 206)
        Me.txtTeil.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtTeil.Name = "txtTeil"
        Me.txtTeil.Size = New System.Drawing.Size(149, 26)
        Me.txtTeil.TabIndex = 11
        '
        'chkAn
        '
        Me.chkAn.CheckOnClick = True
        Me.chkAn.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAn.FormattingEnabled = True
        Me.chkAn.Items.AddRange(New Object() {"45", "90", "135"})
        Me.chkAn.Location = New System.Drawing.Point(154, 245)
        Me.chkAn.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.chkAn.Name = "chkAn"
        Me.chkAn.Size = New System.Drawing.Size(68, 52)
        Me.chkAn.TabIndex = 13
        '
        'chkAb
        '
        Me.chkAb.CheckOnClick = True
        Me.chkAb.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAb.FormattingEnabled = True
        Me.chkAb.Items.AddRange(New Object() {"45", "90", "135"})
        Me.chkAb.Location = New System.Drawing.Point(426, 245)
        Me.chkAb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.chkAb.Name = "chkAb"
        Me.chkAb.Size = New System.Drawing.Size(72, 52)
        Me.chkAb.TabIndex = 14
        '
        'txtAn
        '
        Me.txtAn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAn.Location = New System.Drawing.Point(154, 311)
        Me.txtAn.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtAn.Name = "txtAn"
        Me.txtAn.Size = New System.Drawing.Size(68, 26)
        Me.txtAn.TabIndex = 15
        '
        'txtAb
        '
        Me.txtAb.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAb.Location = New System.Drawing.Point(426, 311)
        Me.txtAb.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtAb.Name = "txtAb"
        Me.txtAb.Size = New System.Drawing.Size(68, 26)
        Me.txtAb.TabIndex = 16
        '
        'lblAn
        '
        Me.lblAn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAn.Location = New System.Drawing.Point(7, 245)
        Me.lblAn.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAn.Name = "lblAn"
        Me.lblAn.Size = New System.Drawing.Size(143, 26)
        Me.lblAn.TabIndex = 17
        Me.lblAn.Text = "Anschnitt Winkel:"
        Me.lblAn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(278, 245)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 26)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Abschnitt Winkel:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboFarbe
        '
        Me.cboFarbe.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFarbe.FormattingEnabled = True
        Me.cboFarbe.Location = New System.Drawing.Point(200, 109)
        Me.cboFarbe.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cboFarbe.Name = "cboFarbe"
        Me.cboFarbe.Size = New System.Drawing.Size(183, 28)
        Me.cboFarbe.TabIndex = 20
        '
        'lblFarbe
        '
        Me.lblFarbe.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFarbe.Location = New System.Drawing.Point(32, 113)
        Me.lblFarbe.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFarbe.Name = "lblFarbe"
        Me.lblFarbe.Size = New System.Drawing.Size(163, 19)
        Me.lblFarbe.TabIndex = 19
        Me.lblFarbe.Text = "Farbe:"
        Me.lblFarbe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBez
        '
        Me.lblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBez.Location = New System.Drawing.Point(32, 144)
        Me.lblBez.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(163, 26)
        Me.lblBez.TabIndex = 22
        Me.lblBez.Text = "Bezeichnung:"
        Me.lblBez.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtBez
        '
        Me.txtBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBez.Location = New System.Drawing.Point(199, 144)
        Me.txtBez.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtBez.Name = "txtBez"
        Me.txtBez.Size = New System.Drawing.Size(320, 26)
        Me.txtBez.TabIndex = 21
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
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 351)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(542, 50)
        Me.panKeyLayout.TabIndex = 45
        '
        'frmInsertBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(542, 401)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.txtBez)
        Me.Controls.Add(Me.cboFarbe)
        Me.Controls.Add(Me.lblFarbe)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAn)
        Me.Controls.Add(Me.txtAb)
        Me.Controls.Add(Me.txtAn)
        Me.Controls.Add(Me.chkAb)
        Me.Controls.Add(Me.chkAn)
        Me.Controls.Add(Me.lblTeil)
        Me.Controls.Add(Me.txtTeil)
        Me.Controls.Add(Me.cboProf)
        Me.Controls.Add(Me.lblProfil)
        Me.Controls.Add(Me.lblRohl)
        Me.Controls.Add(Me.txtRohl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsertBar"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stab anfügen"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtRohl As System.Windows.Forms.TextBox
    Friend WithEvents lblRohl As System.Windows.Forms.Label
    Friend WithEvents lblProfil As System.Windows.Forms.Label
    Friend WithEvents cboProf As System.Windows.Forms.ComboBox
    Friend WithEvents lblTeil As System.Windows.Forms.Label
    Friend WithEvents txtTeil As System.Windows.Forms.TextBox
    Friend WithEvents chkAn As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkAb As System.Windows.Forms.CheckedListBox
    Friend WithEvents txtAn As System.Windows.Forms.TextBox
    Friend WithEvents txtAb As System.Windows.Forms.TextBox
    Friend WithEvents lblAn As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboFarbe As System.Windows.Forms.ComboBox
    Friend WithEvents lblFarbe As System.Windows.Forms.Label
    Friend WithEvents lblBez As System.Windows.Forms.Label
    Friend WithEvents txtBez As System.Windows.Forms.TextBox
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
End Class
