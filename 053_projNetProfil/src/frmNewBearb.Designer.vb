<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewBearb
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
        Me.lblUpr = New System.Windows.Forms.Label
        Me.txtID = New System.Windows.Forms.TextBox
        Me.txtBez = New System.Windows.Forms.TextBox
        Me.lblBez = New System.Windows.Forms.Label
        Me.lblID = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnInsert = New System.Windows.Forms.Button
        Me.cboUpr = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'lblUpr
        '
        Me.lblUpr.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpr.Location = New System.Drawing.Point(30, 198)
        Me.lblUpr.Name = "lblUpr"
        Me.lblUpr.Size = New System.Drawing.Size(152, 25)
        Me.lblUpr.TabIndex = 28
        Me.lblUpr.Text = "Upr:"
        Me.lblUpr.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtID
        '
        Me.txtID.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtID.Location = New System.Drawing.Point(213, 96)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(216, 30)
        Me.txtID.TabIndex = 0
        '
        'txtBez
        '
        Me.txtBez.AcceptsTab = True
        Me.txtBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBez.Location = New System.Drawing.Point(213, 146)
        Me.txtBez.Multiline = True
        Me.txtBez.Name = "txtBez"
        Me.txtBez.Size = New System.Drawing.Size(216, 34)
        Me.txtBez.TabIndex = 1
        '
        'lblBez
        '
        Me.lblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBez.Location = New System.Drawing.Point(30, 149)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(152, 25)
        Me.lblBez.TabIndex = 27
        Me.lblBez.Text = "Bezeichnung:"
        Me.lblBez.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblID
        '
        Me.lblID.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblID.Location = New System.Drawing.Point(25, 96)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(157, 25)
        Me.lblID.TabIndex = 26
        Me.lblID.Text = "IDBearbeitung:"
        Me.lblID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(473, 162)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 50)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInsert
        '
        Me.btnInsert.Location = New System.Drawing.Point(473, 29)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(103, 50)
        Me.btnInsert.TabIndex = 3
        Me.btnInsert.Text = "OK"
        Me.btnInsert.UseVisualStyleBackColor = True
        '
        'cboUpr
        '
        Me.cboUpr.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUpr.FormattingEnabled = True
        Me.cboUpr.Location = New System.Drawing.Point(213, 190)
        Me.cboUpr.Name = "cboUpr"
        Me.cboUpr.Size = New System.Drawing.Size(216, 33)
        Me.cboUpr.TabIndex = 2
        '
        'frmNewBearb
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 253)
        Me.Controls.Add(Me.cboUpr)
        Me.Controls.Add(Me.lblUpr)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.txtBez)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInsert)
        Me.KeyPreview = True
        Me.Name = "frmNewBearb"
        Me.Text = "Neue Bearbeitung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblUpr As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents txtBez As System.Windows.Forms.TextBox
    Friend WithEvents lblBez As System.Windows.Forms.Label
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents cboUpr As System.Windows.Forms.ComboBox
End Class
