<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CLS_PlcVarLoader
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CLS_PlcVarLoader))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CMB_Filenames = New System.Windows.Forms.ComboBox()
        Me.BTN_Such_SPS = New System.Windows.Forms.Button()
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.BTN_Abbruch = New System.Windows.Forms.Button()
        Me.TB_SeletedName = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.Location = New System.Drawing.Point(12, 29)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(668, 391)
        Me.TreeView1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "SPS-Projekt"
        '
        'CMB_Filenames
        '
        Me.CMB_Filenames.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMB_Filenames.FormattingEnabled = True
        Me.CMB_Filenames.Location = New System.Drawing.Point(79, 2)
        Me.CMB_Filenames.Name = "CMB_Filenames"
        Me.CMB_Filenames.Size = New System.Drawing.Size(563, 21)
        Me.CMB_Filenames.TabIndex = 2
        '
        'BTN_Such_SPS
        '
        Me.BTN_Such_SPS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_Such_SPS.Location = New System.Drawing.Point(648, 2)
        Me.BTN_Such_SPS.Name = "BTN_Such_SPS"
        Me.BTN_Such_SPS.Size = New System.Drawing.Size(32, 21)
        Me.BTN_Such_SPS.TabIndex = 3
        Me.BTN_Such_SPS.Text = "..."
        Me.BTN_Such_SPS.UseVisualStyleBackColor = True
        '
        'BTN_OK
        '
        Me.BTN_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_OK.Location = New System.Drawing.Point(12, 426)
        Me.BTN_OK.Name = "BTN_OK"
        Me.BTN_OK.Size = New System.Drawing.Size(118, 34)
        Me.BTN_OK.TabIndex = 4
        Me.BTN_OK.Text = "OK"
        Me.BTN_OK.UseVisualStyleBackColor = True
        '
        'BTN_Abbruch
        '
        Me.BTN_Abbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_Abbruch.Location = New System.Drawing.Point(562, 426)
        Me.BTN_Abbruch.Name = "BTN_Abbruch"
        Me.BTN_Abbruch.Size = New System.Drawing.Size(118, 34)
        Me.BTN_Abbruch.TabIndex = 5
        Me.BTN_Abbruch.Text = "Abbruch"
        Me.BTN_Abbruch.UseVisualStyleBackColor = True
        '
        'TB_SeletedName
        '
        Me.TB_SeletedName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_SeletedName.Location = New System.Drawing.Point(136, 433)
        Me.TB_SeletedName.Name = "TB_SeletedName"
        Me.TB_SeletedName.Size = New System.Drawing.Size(420, 20)
        Me.TB_SeletedName.TabIndex = 6
        '
        'CLS_PlcVarLoader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 465)
        Me.Controls.Add(Me.TB_SeletedName)
        Me.Controls.Add(Me.BTN_Abbruch)
        Me.Controls.Add(Me.BTN_OK)
        Me.Controls.Add(Me.BTN_Such_SPS)
        Me.Controls.Add(Me.CMB_Filenames)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TreeView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CLS_SYRINEX_PlcVarLoader"
        Me.ShowInTaskbar = False
        Me.Text = "CLS_SYRINEX_PlcVarloader"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CMB_Filenames As System.Windows.Forms.ComboBox
    Friend WithEvents BTN_Such_SPS As System.Windows.Forms.Button
    Friend WithEvents BTN_OK As System.Windows.Forms.Button
    Friend WithEvents BTN_Abbruch As System.Windows.Forms.Button
    Friend WithEvents TB_SeletedName As System.Windows.Forms.TextBox
End Class
