<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PrintserverPCXEinrichten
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_PrintserverPCXEinrichten))
        Me.LB_Dateiname = New System.Windows.Forms.Label()
        Me.TB_LastFile = New System.Windows.Forms.TextBox()
        Me.LB_X = New System.Windows.Forms.Label()
        Me.NUD_X = New System.Windows.Forms.NumericUpDown()
        Me.NUD_Y = New System.Windows.Forms.NumericUpDown()
        Me.LB_Y = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.BTN_Abbruch = New System.Windows.Forms.Button()
        CType(Me.NUD_X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LB_Dateiname
        '
        Me.LB_Dateiname.AutoSize = True
        Me.LB_Dateiname.Location = New System.Drawing.Point(12, 9)
        Me.LB_Dateiname.Name = "LB_Dateiname"
        Me.LB_Dateiname.Size = New System.Drawing.Size(129, 13)
        Me.LB_Dateiname.TabIndex = 0
        Me.LB_Dateiname.Text = "Dateiname des Testbildes"
        '
        'TB_LastFile
        '
        Me.TB_LastFile.Location = New System.Drawing.Point(15, 25)
        Me.TB_LastFile.Name = "TB_LastFile"
        Me.TB_LastFile.Size = New System.Drawing.Size(483, 20)
        Me.TB_LastFile.TabIndex = 1
        '
        'LB_X
        '
        Me.LB_X.AutoSize = True
        Me.LB_X.Location = New System.Drawing.Point(12, 48)
        Me.LB_X.Name = "LB_X"
        Me.LB_X.Size = New System.Drawing.Size(14, 13)
        Me.LB_X.TabIndex = 2
        Me.LB_X.Text = "X"
        '
        'NUD_X
        '
        Me.NUD_X.Location = New System.Drawing.Point(15, 64)
        Me.NUD_X.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NUD_X.Name = "NUD_X"
        Me.NUD_X.Size = New System.Drawing.Size(157, 20)
        Me.NUD_X.TabIndex = 3
        '
        'NUD_Y
        '
        Me.NUD_Y.Location = New System.Drawing.Point(178, 64)
        Me.NUD_Y.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NUD_Y.Name = "NUD_Y"
        Me.NUD_Y.Size = New System.Drawing.Size(157, 20)
        Me.NUD_Y.TabIndex = 5
        '
        'LB_Y
        '
        Me.LB_Y.AutoSize = True
        Me.LB_Y.Location = New System.Drawing.Point(175, 48)
        Me.LB_Y.Name = "LB_Y"
        Me.LB_Y.Size = New System.Drawing.Size(14, 13)
        Me.LB_Y.TabIndex = 4
        Me.LB_Y.Text = "Y"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(15, 90)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(483, 285)
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'BTN_OK
        '
        Me.BTN_OK.Location = New System.Drawing.Point(15, 381)
        Me.BTN_OK.Name = "BTN_OK"
        Me.BTN_OK.Size = New System.Drawing.Size(88, 42)
        Me.BTN_OK.TabIndex = 13
        Me.BTN_OK.Text = "OK"
        Me.BTN_OK.UseVisualStyleBackColor = True
        '
        'BTN_Abbruch
        '
        Me.BTN_Abbruch.Location = New System.Drawing.Point(410, 381)
        Me.BTN_Abbruch.Name = "BTN_Abbruch"
        Me.BTN_Abbruch.Size = New System.Drawing.Size(88, 42)
        Me.BTN_Abbruch.TabIndex = 14
        Me.BTN_Abbruch.Text = "Abbruch"
        Me.BTN_Abbruch.UseVisualStyleBackColor = True
        '
        'FRM_PrintserverPCXEinrichten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 435)
        Me.Controls.Add(Me.BTN_Abbruch)
        Me.Controls.Add(Me.BTN_OK)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.NUD_Y)
        Me.Controls.Add(Me.LB_Y)
        Me.Controls.Add(Me.NUD_X)
        Me.Controls.Add(Me.LB_X)
        Me.Controls.Add(Me.TB_LastFile)
        Me.Controls.Add(Me.LB_Dateiname)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_PrintserverPCXEinrichten"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FRM_PrintserverPCXEinrichten"
        CType(Me.NUD_X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LB_Dateiname As System.Windows.Forms.Label
    Friend WithEvents TB_LastFile As System.Windows.Forms.TextBox
    Friend WithEvents LB_X As System.Windows.Forms.Label
    Friend WithEvents NUD_X As System.Windows.Forms.NumericUpDown
    Friend WithEvents NUD_Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents LB_Y As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents BTN_OK As System.Windows.Forms.Button
    Friend WithEvents BTN_Abbruch As System.Windows.Forms.Button
End Class
