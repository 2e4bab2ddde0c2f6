<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Me.components = New System.ComponentModel.Container()
        Me.cmdschließen = New System.Windows.Forms.Button()
        Me.dgvstahldaten = New System.Windows.Forms.DataGridView()
        Me.DataSet1 = New Datensatzgenerator.DataSet1()
        Me.DataSet1BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.StahldatenBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        CType(Me.dgvstahldaten, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet1BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StahldatenBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdschließen
        '
        Me.cmdschließen.Location = New System.Drawing.Point(12, 12)
        Me.cmdschließen.Name = "cmdschließen"
        Me.cmdschließen.Size = New System.Drawing.Size(75, 23)
        Me.cmdschließen.TabIndex = 0
        Me.cmdschließen.Text = "Schließen"
        Me.cmdschließen.UseVisualStyleBackColor = True
        '
        'dgvstahldaten
        '
        Me.dgvstahldaten.AllowUserToAddRows = False
        Me.dgvstahldaten.AllowUserToDeleteRows = False
        Me.dgvstahldaten.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvstahldaten.Location = New System.Drawing.Point(12, 52)
        Me.dgvstahldaten.Name = "dgvstahldaten"
        Me.dgvstahldaten.Size = New System.Drawing.Size(992, 640)
        Me.dgvstahldaten.TabIndex = 1
        '
        'DataSet1
        '
        Me.DataSet1.DataSetName = "DataSet1"
        Me.DataSet1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'DataSet1BindingSource
        '
        Me.DataSet1BindingSource.DataSource = Me.DataSet1
        Me.DataSet1BindingSource.Position = 0
        '
        'StahldatenBindingSource
        '
        Me.StahldatenBindingSource.DataMember = "Stahldaten"
        Me.StahldatenBindingSource.DataSource = Me.DataSet1BindingSource
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Items.AddRange(New Object() {"(Alle)", "(Keine)"})
        Me.CheckedListBox1.Location = New System.Drawing.Point(93, 12)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(327, 34)
        Me.CheckedListBox1.TabIndex = 2
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1016, 714)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.dgvstahldaten)
        Me.Controls.Add(Me.cmdschließen)
        Me.Name = "Form2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stahldaten"
        CType(Me.dgvstahldaten, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet1BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StahldatenBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdschließen As System.Windows.Forms.Button
    Friend WithEvents dgvstahldaten As System.Windows.Forms.DataGridView
    Friend WithEvents DataSet1 As Datensatzgenerator.DataSet1
    Friend WithEvents DataSet1BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents StahldatenBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
End Class
