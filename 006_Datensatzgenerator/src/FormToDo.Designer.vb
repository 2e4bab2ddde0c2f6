<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormToDo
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
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.cmdNeu = New System.Windows.Forms.ToolStripButton()
        Me.cmdErledigt = New System.Windows.Forms.ToolStripButton()
        Me.cmdExcelExport = New System.Windows.Forms.ToolStripButton()
        Me.cmdExcelImport = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgvToDo = New System.Windows.Forms.DataGridView()
        Me.dgvNotiz = New System.Windows.Forms.DataGridView()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvToDo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvNotiz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdNeu, Me.cmdErledigt, Me.cmdExcelExport, Me.cmdExcelImport})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(784, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'cmdNeu
        '
        Me.cmdNeu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdNeu.Name = "cmdNeu"
        Me.cmdNeu.Text = "Neu"
        '
        'cmdErledigt
        '
        Me.cmdErledigt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdErledigt.Name = "cmdErledigt"
        Me.cmdErledigt.Text = "Erledigt"
        '
        'cmdExcelExport
        '
        Me.cmdExcelExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdExcelExport.Name = "cmdExcelExport"
        Me.cmdExcelExport.Text = "Excel Export"
        '
        'cmdExcelImport
        '
        Me.cmdExcelImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdExcelImport.Name = "cmdExcelImport"
        Me.cmdExcelImport.Text = "Excel Import"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvToDo)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvNotiz)
        Me.SplitContainer1.Size = New System.Drawing.Size(784, 436)
        Me.SplitContainer1.SplitterDistance = 290
        Me.SplitContainer1.TabIndex = 1
        '
        'dgvToDo
        '
        Me.dgvToDo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvToDo.Location = New System.Drawing.Point(0, 0)
        Me.dgvToDo.Name = "dgvToDo"
        Me.dgvToDo.TabIndex = 0
        '
        'dgvNotiz
        '
        Me.dgvNotiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvNotiz.Location = New System.Drawing.Point(0, 0)
        Me.dgvNotiz.Name = "dgvNotiz"
        Me.dgvNotiz.TabIndex = 0
        '
        'FormToDo
        '
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "FormToDo"
        Me.Text = "ToDo"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvToDo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvNotiz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdNeu As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdErledigt As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdExcelExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdExcelImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvToDo As System.Windows.Forms.DataGridView
    Friend WithEvents dgvNotiz As System.Windows.Forms.DataGridView
End Class
