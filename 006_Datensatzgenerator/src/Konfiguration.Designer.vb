<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Konfiguration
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
        Me.lblATName = New System.Windows.Forms.Label()
        Me.txtATName = New System.Windows.Forms.TextBox()
        Me.lblPfadDatenbank = New System.Windows.Forms.Label()
        Me.txtPfadDatenbank = New System.Windows.Forms.TextBox()
        Me.lblPfadDatensatz = New System.Windows.Forms.Label()
        Me.txtPfadDatensatz = New System.Windows.Forms.TextBox()
        Me.lblPfadProd = New System.Windows.Forms.Label()
        Me.txtPfadProd = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblATName
        '
        Me.lblATName.AutoSize = True
        Me.lblATName.Location = New System.Drawing.Point(12, 18)
        Me.lblATName.Name = "lblATName"
        Me.lblATName.Text = "Projektpfad"
        '
        'txtATName
        '
        Me.txtATName.Location = New System.Drawing.Point(120, 15)
        Me.txtATName.Name = "txtATName"
        Me.txtATName.Size = New System.Drawing.Size(400, 20)
        Me.txtATName.TabIndex = 0
        '
        'lblPfadDatenbank
        '
        Me.lblPfadDatenbank.AutoSize = True
        Me.lblPfadDatenbank.Location = New System.Drawing.Point(12, 48)
        Me.lblPfadDatenbank.Name = "lblPfadDatenbank"
        Me.lblPfadDatenbank.Text = "Profildatenbank"
        '
        'txtPfadDatenbank
        '
        Me.txtPfadDatenbank.Location = New System.Drawing.Point(120, 45)
        Me.txtPfadDatenbank.Name = "txtPfadDatenbank"
        Me.txtPfadDatenbank.Size = New System.Drawing.Size(400, 20)
        Me.txtPfadDatenbank.TabIndex = 1
        '
        'lblPfadDatensatz
        '
        Me.lblPfadDatensatz.AutoSize = True
        Me.lblPfadDatensatz.Location = New System.Drawing.Point(12, 78)
        Me.lblPfadDatensatz.Name = "lblPfadDatensatz"
        Me.lblPfadDatensatz.Text = "Datensatz"
        '
        'txtPfadDatensatz
        '
        Me.txtPfadDatensatz.Location = New System.Drawing.Point(120, 75)
        Me.txtPfadDatensatz.Name = "txtPfadDatensatz"
        Me.txtPfadDatensatz.Size = New System.Drawing.Size(400, 20)
        Me.txtPfadDatensatz.TabIndex = 2
        '
        'lblPfadProd
        '
        Me.lblPfadProd.AutoSize = True
        Me.lblPfadProd.Location = New System.Drawing.Point(12, 108)
        Me.lblPfadProd.Name = "lblPfadProd"
        Me.lblPfadProd.Text = "Prod"
        '
        'txtPfadProd
        '
        Me.txtPfadProd.Location = New System.Drawing.Point(120, 105)
        Me.txtPfadProd.Name = "txtPfadProd"
        Me.txtPfadProd.Size = New System.Drawing.Size(400, 20)
        Me.txtPfadProd.TabIndex = 3
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(339, 138)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(85, 25)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdAbbrechen.Location = New System.Drawing.Point(435, 138)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(85, 25)
        Me.cmdAbbrechen.TabIndex = 5
        Me.cmdAbbrechen.Text = "Abbrechen"
        '
        'Konfiguration
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdAbbrechen
        Me.ClientSize = New System.Drawing.Size(534, 175)
        Me.Controls.Add(Me.lblATName)
        Me.Controls.Add(Me.txtATName)
        Me.Controls.Add(Me.lblPfadDatenbank)
        Me.Controls.Add(Me.txtPfadDatenbank)
        Me.Controls.Add(Me.lblPfadDatensatz)
        Me.Controls.Add(Me.txtPfadDatensatz)
        Me.Controls.Add(Me.lblPfadProd)
        Me.Controls.Add(Me.txtPfadProd)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Konfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Konfiguration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblATName As System.Windows.Forms.Label
    Friend WithEvents txtATName As System.Windows.Forms.TextBox
    Friend WithEvents lblPfadDatenbank As System.Windows.Forms.Label
    Friend WithEvents txtPfadDatenbank As System.Windows.Forms.TextBox
    Friend WithEvents lblPfadDatensatz As System.Windows.Forms.Label
    Friend WithEvents txtPfadDatensatz As System.Windows.Forms.TextBox
    Friend WithEvents lblPfadProd As System.Windows.Forms.Label
    Friend WithEvents txtPfadProd As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
End Class
