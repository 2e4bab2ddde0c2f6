<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewColor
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
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.btnInsAll = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblFarbe = New System.Windows.Forms.Label()
        Me.txtColor = New System.Windows.Forms.TextBox()
        Me.txtBez = New System.Windows.Forms.TextBox()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnInsert
        '
        Me.btnInsert.Location = New System.Drawing.Point(441, 12)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(103, 50)
        Me.btnInsert.TabIndex = 2
        Me.btnInsert.Text = "Insert"
        Me.btnInsert.UseVisualStyleBackColor = True
        '
        'btnInsAll
        '
        Me.btnInsAll.Location = New System.Drawing.Point(441, 77)
        Me.btnInsAll.Name = "btnInsAll"
        Me.btnInsAll.Size = New System.Drawing.Size(103, 50)
        Me.btnInsAll.TabIndex = 3
        Me.btnInsAll.Text = "Insert in all Profiles"
        Me.btnInsAll.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(441, 145)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 50)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblFarbe
        '
        Me.lblFarbe.AutoSize = True
        Me.lblFarbe.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFarbe.Location = New System.Drawing.Point(78, 82)
        Me.lblFarbe.Name = "lblFarbe"
        Me.lblFarbe.Size = New System.Drawing.Size(69, 25)
        Me.lblFarbe.TabIndex = 3
        Me.lblFarbe.Text = "Farbe:"
        '
        'txtColor
        '
        Me.txtColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColor.Location = New System.Drawing.Point(181, 77)
        Me.txtColor.Name = "txtColor"
        Me.txtColor.Size = New System.Drawing.Size(216, 30)
        Me.txtColor.TabIndex = 0
        '
        'txtBez
        '
        Me.txtBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBez.Location = New System.Drawing.Point(181, 127)
        Me.txtBez.Name = "txtBez"
        Me.txtBez.Size = New System.Drawing.Size(216, 30)
        Me.txtBez.TabIndex = 1
        '
        'lblBez
        '
        Me.lblBez.AutoSize = True
        Me.lblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBez.Location = New System.Drawing.Point(15, 132)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(132, 25)
        Me.lblBez.TabIndex = 5
        Me.lblBez.Text = "Bezeichnung:"
        '
        'frmNewColor
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 208)
        Me.Controls.Add(Me.txtBez)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.txtColor)
        Me.Controls.Add(Me.lblFarbe)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInsAll)
        Me.Controls.Add(Me.btnInsert)
        Me.KeyPreview = True
        Me.Name = "frmNewColor"
        Me.Text = "Neue Farbe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents btnInsAll As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblFarbe As System.Windows.Forms.Label
    Friend WithEvents txtColor As System.Windows.Forms.TextBox
    Friend WithEvents txtBez As System.Windows.Forms.TextBox
    Friend WithEvents lblBez As System.Windows.Forms.Label
End Class
