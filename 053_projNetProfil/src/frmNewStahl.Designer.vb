<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewStahl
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
        Me.txtBez = New System.Windows.Forms.TextBox()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.txtStahlname = New System.Windows.Forms.TextBox()
        Me.lblStahlname = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInsAll = New System.Windows.Forms.Button()
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtBez
        '
        Me.txtBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBez.Location = New System.Drawing.Point(191, 156)
        Me.txtBez.Name = "txtBez"
        Me.txtBez.Size = New System.Drawing.Size(216, 30)
        Me.txtBez.TabIndex = 7
        '
        'lblBez
        '
        Me.lblBez.AutoSize = True
        Me.lblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBez.Location = New System.Drawing.Point(25, 161)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(132, 25)
        Me.lblBez.TabIndex = 12
        Me.lblBez.Text = "Bezeichnung:"
        '
        'txtStahlname
        '
        Me.txtStahlname.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStahlname.Location = New System.Drawing.Point(191, 106)
        Me.txtStahlname.Name = "txtStahlname"
        Me.txtStahlname.Size = New System.Drawing.Size(216, 30)
        Me.txtStahlname.TabIndex = 6
        '
        'lblStahlname
        '
        Me.lblStahlname.AutoSize = True
        Me.lblStahlname.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStahlname.Location = New System.Drawing.Point(45, 106)
        Me.lblStahlname.Name = "lblStahlname"
        Me.lblStahlname.Size = New System.Drawing.Size(112, 25)
        Me.lblStahlname.TabIndex = 9
        Me.lblStahlname.Text = "Stahlname:"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(451, 174)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 50)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInsAll
        '
        Me.btnInsAll.Location = New System.Drawing.Point(451, 106)
        Me.btnInsAll.Name = "btnInsAll"
        Me.btnInsAll.Size = New System.Drawing.Size(103, 50)
        Me.btnInsAll.TabIndex = 10
        Me.btnInsAll.Text = "Insert in all Profiles"
        Me.btnInsAll.UseVisualStyleBackColor = True
        '
        'btnInsert
        '
        Me.btnInsert.Location = New System.Drawing.Point(451, 41)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(103, 50)
        Me.btnInsert.TabIndex = 8
        Me.btnInsert.Text = "Insert"
        Me.btnInsert.UseVisualStyleBackColor = True
        '
        'frmNewStahl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(579, 264)
        Me.Controls.Add(Me.txtBez)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.txtStahlname)
        Me.Controls.Add(Me.lblStahlname)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInsAll)
        Me.Controls.Add(Me.btnInsert)
        Me.Name = "frmNewStahl"
        Me.Text = "Neue Stahlkorrektur"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBez As System.Windows.Forms.TextBox
    Friend WithEvents lblBez As System.Windows.Forms.Label
    Friend WithEvents txtStahlname As System.Windows.Forms.TextBox
    Friend WithEvents lblStahlname As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInsAll As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
End Class
