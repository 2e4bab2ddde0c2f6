<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyMessageBox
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.B1 = New System.Windows.Forms.Button()
        Me.B3 = New System.Windows.Forms.Button()
        Me.B2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(511, 105)
        Me.Label1.TabIndex = 0
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'B1
        '
        Me.B1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B1.Location = New System.Drawing.Point(12, 117)
        Me.B1.Name = "B1"
        Me.B1.Size = New System.Drawing.Size(113, 42)
        Me.B1.TabIndex = 1
        Me.B1.Text = "B1"
        Me.B1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.B1.UseVisualStyleBackColor = True
        '
        'B3
        '
        Me.B3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B3.Location = New System.Drawing.Point(410, 117)
        Me.B3.Name = "B3"
        Me.B3.Size = New System.Drawing.Size(113, 42)
        Me.B3.TabIndex = 2
        Me.B3.Text = "B3"
        Me.B3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.B3.UseVisualStyleBackColor = True
        '
        'B2
        '
        Me.B2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.B2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.B2.Location = New System.Drawing.Point(206, 117)
        Me.B2.Name = "B2"
        Me.B2.Size = New System.Drawing.Size(113, 42)
        Me.B2.TabIndex = 3
        Me.B2.Text = "B2"
        Me.B2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.B2.UseVisualStyleBackColor = True
        '
        'MyMessageBox
        '
        Me.AcceptButton = Me.B1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B3
        Me.ClientSize = New System.Drawing.Size(535, 171)
        Me.Controls.Add(Me.B2)
        Me.Controls.Add(Me.B3)
        Me.Controls.Add(Me.B1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "MyMessageBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MyMessageBox"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents B1 As System.Windows.Forms.Button
    Friend WithEvents B3 As System.Windows.Forms.Button
    Friend WithEvents B2 As System.Windows.Forms.Button
End Class
