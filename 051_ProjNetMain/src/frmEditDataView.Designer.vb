<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditDataView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditDataView))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblDataViewText = New System.Windows.Forms.Label
        Me.cboDataView = New System.Windows.Forms.ComboBox
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(291, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 38)
        Me.btnCancel.TabIndex = 20
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(196, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(91, 38)
        Me.btnOK.TabIndex = 19
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblDataViewText
        '
        Me.lblDataViewText.AutoSize = True
        Me.lblDataViewText.Location = New System.Drawing.Point(21, 34)
        Me.lblDataViewText.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDataViewText.Name = "lblDataViewText"
        Me.lblDataViewText.Size = New System.Drawing.Size(56, 13)
        Me.lblDataViewText.TabIndex = 17
        Me.lblDataViewText.Text = "DataView:"
        Me.lblDataViewText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboDataView
        '
        Me.cboDataView.FormattingEnabled = True
        Me.cboDataView.Location = New System.Drawing.Point(94, 34)
        Me.cboDataView.Margin = New System.Windows.Forms.Padding(2)
        Me.cboDataView.Name = "cboDataView"
        Me.cboDataView.Size = New System.Drawing.Size(226, 21)
        Me.cboDataView.TabIndex = 21
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 3
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 2, 0)
        Me.panKeyLayout.Controls.Add(Me.btnOK, 1, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 81)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(389, 50)
        Me.panKeyLayout.TabIndex = 45
        '
        'frmEditDataView
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(389, 131)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.cboDataView)
        Me.Controls.Add(Me.lblDataViewText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditDataView"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Grid DataView"
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblDataViewText As System.Windows.Forms.Label
    Friend WithEvents cboDataView As System.Windows.Forms.ComboBox
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel

End Class
