<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnlagenstatus
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grid = New System.Windows.Forms.DataGridView()
        Me.panButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.cboStation = New System.Windows.Forms.ComboBox()
        Me.btnGrPos = New System.Windows.Forms.Button()
        Me.btnAuto = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnStepEinAus = New System.Windows.Forms.Button()
        Me.btnStepWeiter = New System.Windows.Forms.Button()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.AllowUserToAddRows = False
        Me.grid.AllowUserToDeleteRows = False
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Name = "grid"
        Me.grid.ReadOnly = True
        Me.grid.RowHeadersVisible = False
        Me.grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'panButtons
        '
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Height = 46
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Controls.Add(Me.cboStation)
        Me.panButtons.Controls.Add(Me.btnGrPos)
        Me.panButtons.Controls.Add(Me.btnAuto)
        Me.panButtons.Controls.Add(Me.btnStop)
        Me.panButtons.Controls.Add(Me.btnStepEinAus)
        Me.panButtons.Controls.Add(Me.btnStepWeiter)
        '
        'cboStation
        '
        Me.cboStation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStation.Name = "cboStation"
        Me.cboStation.Size = New System.Drawing.Size(150, 21)
        '
        'btnGrPos
        '
        Me.btnGrPos.Name = "btnGrPos"
        Me.btnGrPos.Size = New System.Drawing.Size(110, 36)
        Me.btnGrPos.Text = "Grundstellung"
        '
        'btnAuto
        '
        Me.btnAuto.Name = "btnAuto"
        Me.btnAuto.Size = New System.Drawing.Size(110, 36)
        Me.btnAuto.Text = "Automatik"
        '
        'btnStop
        '
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(110, 36)
        Me.btnStop.Text = "Stop"
        '
        'btnStepEinAus
        '
        Me.btnStepEinAus.Name = "btnStepEinAus"
        Me.btnStepEinAus.Size = New System.Drawing.Size(110, 36)
        Me.btnStepEinAus.Text = "Schritt Ein/Aus"
        '
        'btnStepWeiter
        '
        Me.btnStepWeiter.Name = "btnStepWeiter"
        Me.btnStepWeiter.Size = New System.Drawing.Size(110, 36)
        Me.btnStepWeiter.Text = "Schritt weiter"
        '
        'frmAnlagenstatus
        '
        Me.ClientSize = New System.Drawing.Size(800, 400)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.panButtons)
        Me.Name = "frmAnlagenstatus"
        Me.Text = "Anlagenstatus"
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents grid As System.Windows.Forms.DataGridView
    Friend WithEvents panButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cboStation As System.Windows.Forms.ComboBox
    Friend WithEvents btnGrPos As System.Windows.Forms.Button
    Friend WithEvents btnAuto As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnStepEinAus As System.Windows.Forms.Button
    Friend WithEvents btnStepWeiter As System.Windows.Forms.Button
End Class
