<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectRange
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblVon = New System.Windows.Forms.Label()
        Me.lblBis = New System.Windows.Forms.Label()
        Me.nudVon = New System.Windows.Forms.NumericUpDown()
        Me.nudBis = New System.Windows.Forms.NumericUpDown()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        CType(Me.nudVon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblVon
        '
        Me.lblVon.AutoSize = True
        Me.lblVon.Location = New System.Drawing.Point(12, 15)
        Me.lblVon.Name = "lblVon"
        Me.lblVon.Text = "Quamevex von"
        '
        'lblBis
        '
        Me.lblBis.AutoSize = True
        Me.lblBis.Location = New System.Drawing.Point(12, 45)
        Me.lblBis.Name = "lblBis"
        Me.lblBis.Text = "Quamevex bis"
        '
        'nudVon
        '
        Me.nudVon.Location = New System.Drawing.Point(120, 12)
        Me.nudVon.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudVon.Name = "nudVon"
        Me.nudVon.Size = New System.Drawing.Size(100, 20)
        Me.nudVon.TabIndex = 0
        '
        'nudBis
        '
        Me.nudBis.Location = New System.Drawing.Point(120, 42)
        Me.nudBis.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudBis.Name = "nudBis"
        Me.nudBis.Size = New System.Drawing.Size(100, 20)
        Me.nudBis.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(39, 78)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(85, 25)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbrechen.Location = New System.Drawing.Point(135, 78)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(85, 25)
        Me.cmdAbbrechen.TabIndex = 3
        Me.cmdAbbrechen.Text = "Abbrechen"
        '
        'SelectRange
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdAbbrechen
        Me.ClientSize = New System.Drawing.Size(234, 115)
        Me.Controls.Add(Me.lblVon)
        Me.Controls.Add(Me.lblBis)
        Me.Controls.Add(Me.nudVon)
        Me.Controls.Add(Me.nudBis)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectRange"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Quamevex Bereich"
        CType(Me.nudVon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblVon As System.Windows.Forms.Label
    Friend WithEvents lblBis As System.Windows.Forms.Label
    Friend WithEvents nudVon As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBis As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
End Class
