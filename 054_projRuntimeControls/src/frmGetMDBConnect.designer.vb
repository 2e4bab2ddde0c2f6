<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetMDBConnect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGetMDBConnect))
        Me.lblMDB = New System.Windows.Forms.Label()
        Me.cboTable = New System.Windows.Forms.ComboBox()
        Me.lblTable = New System.Windows.Forms.Label()
        Me.lblColumn = New System.Windows.Forms.Label()
        Me.cboColumn = New System.Windows.Forms.ComboBox()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.cboLine = New System.Windows.Forms.ComboBox()
        Me.btnMDB = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblUpdateColumn = New System.Windows.Forms.Label()
        Me.cboUpdateColumn = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lblMDB
        '
        Me.lblMDB.AutoSize = True
        Me.lblMDB.Location = New System.Drawing.Point(46, 50)
        Me.lblMDB.Name = "lblMDB"
        Me.lblMDB.Size = New System.Drawing.Size(12, 17)
        Me.lblMDB.TabIndex = 0
        Me.lblMDB.Text = " "
        '
        'cboTable
        '
        Me.cboTable.FormattingEnabled = True
        Me.cboTable.Location = New System.Drawing.Point(161, 145)
        Me.cboTable.Name = "cboTable"
        Me.cboTable.Size = New System.Drawing.Size(334, 24)
        Me.cboTable.TabIndex = 1
        '
        'lblTable
        '
        Me.lblTable.AutoSize = True
        Me.lblTable.Location = New System.Drawing.Point(33, 148)
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Size = New System.Drawing.Size(48, 17)
        Me.lblTable.TabIndex = 2
        Me.lblTable.Text = "Table:"
        '
        'lblColumn
        '
        Me.lblColumn.AutoSize = True
        Me.lblColumn.Location = New System.Drawing.Point(33, 191)
        Me.lblColumn.Name = "lblColumn"
        Me.lblColumn.Size = New System.Drawing.Size(89, 17)
        Me.lblColumn.TabIndex = 4
        Me.lblColumn.Text = "Ref. Column:"
        '
        'cboColumn
        '
        Me.cboColumn.FormattingEnabled = True
        Me.cboColumn.Location = New System.Drawing.Point(161, 188)
        Me.cboColumn.Name = "cboColumn"
        Me.cboColumn.Size = New System.Drawing.Size(334, 24)
        Me.cboColumn.TabIndex = 3
        '
        'lblLine
        '
        Me.lblLine.AutoSize = True
        Me.lblLine.Location = New System.Drawing.Point(33, 241)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(69, 17)
        Me.lblLine.TabIndex = 6
        Me.lblLine.Text = "Ref. Line:"
        '
        'cboLine
        '
        Me.cboLine.FormattingEnabled = True
        Me.cboLine.Location = New System.Drawing.Point(161, 238)
        Me.cboLine.Name = "cboLine"
        Me.cboLine.Size = New System.Drawing.Size(334, 24)
        Me.cboLine.TabIndex = 5
        '
        'btnMDB
        '
        Me.btnMDB.Location = New System.Drawing.Point(514, 50)
        Me.btnMDB.Name = "btnMDB"
        Me.btnMDB.Size = New System.Drawing.Size(74, 50)
        Me.btnMDB.TabIndex = 7
        Me.btnMDB.Text = "MDB" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "......"
        Me.btnMDB.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(517, 287)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 59)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Image = Global.projRuntimeControls.My.Resources.Resources.OK
        Me.btnOK.Location = New System.Drawing.Point(626, 287)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 59)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblUpdateColumn
        '
        Me.lblUpdateColumn.AutoSize = True
        Me.lblUpdateColumn.Location = New System.Drawing.Point(33, 290)
        Me.lblUpdateColumn.Name = "lblUpdateColumn"
        Me.lblUpdateColumn.Size = New System.Drawing.Size(109, 17)
        Me.lblUpdateColumn.TabIndex = 16
        Me.lblUpdateColumn.Text = "Update Column:"
        '
        'cboUpdateColumn
        '
        Me.cboUpdateColumn.FormattingEnabled = True
        Me.cboUpdateColumn.Location = New System.Drawing.Point(161, 287)
        Me.cboUpdateColumn.Name = "cboUpdateColumn"
        Me.cboUpdateColumn.Size = New System.Drawing.Size(334, 24)
        Me.cboUpdateColumn.TabIndex = 15
        '
        'frmGetMDBConnect
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(735, 369)
        Me.Controls.Add(Me.lblUpdateColumn)
        Me.Controls.Add(Me.cboUpdateColumn)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnMDB)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.cboLine)
        Me.Controls.Add(Me.lblColumn)
        Me.Controls.Add(Me.cboColumn)
        Me.Controls.Add(Me.lblTable)
        Me.Controls.Add(Me.cboTable)
        Me.Controls.Add(Me.lblMDB)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmGetMDBConnect"
        Me.Text = "Get MDB Connect"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMDB As System.Windows.Forms.Label
    Friend WithEvents cboTable As System.Windows.Forms.ComboBox
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents lblColumn As System.Windows.Forms.Label
    Friend WithEvents cboColumn As System.Windows.Forms.ComboBox
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents cboLine As System.Windows.Forms.ComboBox
    Friend WithEvents btnMDB As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblUpdateColumn As System.Windows.Forms.Label
    Friend WithEvents cboUpdateColumn As System.Windows.Forms.ComboBox
End Class
