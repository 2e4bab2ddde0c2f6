<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewStdPara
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
        Me.txtBez = New System.Windows.Forms.TextBox()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.lblPara = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.txtPara = New System.Windows.Forms.TextBox()
        Me.txtDim = New System.Windows.Forms.TextBox()
        Me.lblDim = New System.Windows.Forms.Label()
        Me.txtIDPara = New System.Windows.Forms.TextBox()
        Me.lblIDPara = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtBez
        '
        Me.txtBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBez.Location = New System.Drawing.Point(238, 127)
        Me.txtBez.Name = "txtBez"
        Me.txtBez.Size = New System.Drawing.Size(216, 30)
        Me.txtBez.TabIndex = 1
        Me.txtBez.Visible = False
        '
        'lblBez
        '
        Me.lblBez.AutoSize = True
        Me.lblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBez.Location = New System.Drawing.Point(75, 132)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(132, 25)
        Me.lblBez.TabIndex = 18
        Me.lblBez.Text = "Bezeichnung:"
        Me.lblBez.Visible = False
        '
        'lblPara
        '
        Me.lblPara.AutoSize = True
        Me.lblPara.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPara.Location = New System.Drawing.Point(50, 79)
        Me.lblPara.Name = "lblPara"
        Me.lblPara.Size = New System.Drawing.Size(157, 25)
        Me.lblPara.TabIndex = 17
        Me.lblPara.Text = "Parametername:"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(485, 169)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 50)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInsert
        '
        Me.btnInsert.Location = New System.Drawing.Point(485, 36)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(103, 50)
        Me.btnInsert.TabIndex = 3
        Me.btnInsert.Text = "OK"
        Me.btnInsert.UseVisualStyleBackColor = True
        '
        'txtPara
        '
        Me.txtPara.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPara.Location = New System.Drawing.Point(238, 79)
        Me.txtPara.Name = "txtPara"
        Me.txtPara.Size = New System.Drawing.Size(216, 30)
        Me.txtPara.TabIndex = 0
        '
        'txtDim
        '
        Me.txtDim.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDim.Location = New System.Drawing.Point(238, 176)
        Me.txtDim.Name = "txtDim"
        Me.txtDim.Size = New System.Drawing.Size(216, 30)
        Me.txtDim.TabIndex = 2
        '
        'lblDim
        '
        Me.lblDim.AutoSize = True
        Me.lblDim.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDim.Location = New System.Drawing.Point(97, 179)
        Me.lblDim.Name = "lblDim"
        Me.lblDim.Size = New System.Drawing.Size(110, 25)
        Me.lblDim.TabIndex = 20
        Me.lblDim.Text = "Dimension:"
        '
        'txtIDPara
        '
        Me.txtIDPara.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIDPara.Location = New System.Drawing.Point(238, 32)
        Me.txtIDPara.Name = "txtIDPara"
        Me.txtIDPara.Size = New System.Drawing.Size(216, 30)
        Me.txtIDPara.TabIndex = 21
        '
        'lblIDPara
        '
        Me.lblIDPara.AutoSize = True
        Me.lblIDPara.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIDPara.Location = New System.Drawing.Point(26, 32)
        Me.lblIDPara.Name = "lblIDPara"
        Me.lblIDPara.Size = New System.Drawing.Size(181, 25)
        Me.lblIDPara.TabIndex = 22
        Me.lblIDPara.Text = "ID Parametername:"
        '
        'frmNewStdPara
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(613, 270)
        Me.Controls.Add(Me.txtIDPara)
        Me.Controls.Add(Me.lblIDPara)
        Me.Controls.Add(Me.txtDim)
        Me.Controls.Add(Me.lblDim)
        Me.Controls.Add(Me.txtPara)
        Me.Controls.Add(Me.txtBez)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.lblPara)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInsert)
        Me.KeyPreview = True
        Me.Name = "frmNewStdPara"
        Me.Text = "Neuer Std-Parameter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBez As System.Windows.Forms.TextBox
    Friend WithEvents lblBez As System.Windows.Forms.Label
    Friend WithEvents lblPara As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents txtPara As System.Windows.Forms.TextBox
    Friend WithEvents txtDim As System.Windows.Forms.TextBox
    Friend WithEvents lblDim As System.Windows.Forms.Label
    Friend WithEvents txtIDPara As System.Windows.Forms.TextBox
    Friend WithEvents lblIDPara As System.Windows.Forms.Label

End Class
