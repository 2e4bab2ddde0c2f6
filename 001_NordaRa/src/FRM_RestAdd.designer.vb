<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_RestAdd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_RestAdd))
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.BTN_Abbruch = New System.Windows.Forms.Button()
        Me.LB_Profil = New System.Windows.Forms.Label()
        Me.LB_Farbe = New System.Windows.Forms.Label()
        Me.DGV = New System.Windows.Forms.DataGridView()
        Me.TB_Profil = New System.Windows.Forms.TextBox()
        Me.TB_Farbe = New System.Windows.Forms.TextBox()
        Me.Laengen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BTN_OK
        '
        Me.BTN_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_OK.Location = New System.Drawing.Point(12, 308)
        Me.BTN_OK.Name = "BTN_OK"
        Me.BTN_OK.Size = New System.Drawing.Size(93, 38)
        Me.BTN_OK.TabIndex = 0
        Me.BTN_OK.Text = "OK"
        Me.BTN_OK.UseVisualStyleBackColor = True
        '
        'BTN_Abbruch
        '
        Me.BTN_Abbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_Abbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_Abbruch.Location = New System.Drawing.Point(259, 308)
        Me.BTN_Abbruch.Name = "BTN_Abbruch"
        Me.BTN_Abbruch.Size = New System.Drawing.Size(93, 38)
        Me.BTN_Abbruch.TabIndex = 1
        Me.BTN_Abbruch.Text = "Abbruch"
        Me.BTN_Abbruch.UseVisualStyleBackColor = True
        '
        'LB_Profil
        '
        Me.LB_Profil.AutoSize = True
        Me.LB_Profil.Location = New System.Drawing.Point(12, 9)
        Me.LB_Profil.Name = "LB_Profil"
        Me.LB_Profil.Size = New System.Drawing.Size(30, 13)
        Me.LB_Profil.TabIndex = 2
        Me.LB_Profil.Text = "Profil"
        '
        'LB_Farbe
        '
        Me.LB_Farbe.AutoSize = True
        Me.LB_Farbe.Location = New System.Drawing.Point(12, 49)
        Me.LB_Farbe.Name = "LB_Farbe"
        Me.LB_Farbe.Size = New System.Drawing.Size(34, 13)
        Me.LB_Farbe.TabIndex = 4
        Me.LB_Farbe.Text = "Farbe"
        '
        'DGV
        '
        Me.DGV.AllowUserToResizeColumns = False
        Me.DGV.AllowUserToResizeRows = False
        Me.DGV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Laengen})
        Me.DGV.Location = New System.Drawing.Point(12, 92)
        Me.DGV.Name = "DGV"
        Me.DGV.Size = New System.Drawing.Size(340, 210)
        Me.DGV.TabIndex = 0
        '
        'TB_Profil
        '
        Me.TB_Profil.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_Profil.Location = New System.Drawing.Point(12, 25)
        Me.TB_Profil.Name = "TB_Profil"
        Me.TB_Profil.ReadOnly = True
        Me.TB_Profil.Size = New System.Drawing.Size(340, 20)
        Me.TB_Profil.TabIndex = 7
        '
        'TB_Farbe
        '
        Me.TB_Farbe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TB_Farbe.Location = New System.Drawing.Point(12, 66)
        Me.TB_Farbe.Name = "TB_Farbe"
        Me.TB_Farbe.ReadOnly = True
        Me.TB_Farbe.Size = New System.Drawing.Size(340, 20)
        Me.TB_Farbe.TabIndex = 8
        '
        'Laengen
        '
        Me.Laengen.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Laengen.HeaderText = "Längen"
        Me.Laengen.Name = "Laengen"
        '
        'FRM_RestAdd
        '
        Me.AcceptButton = Me.BTN_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTN_Abbruch
        Me.ClientSize = New System.Drawing.Size(364, 358)
        Me.Controls.Add(Me.TB_Farbe)
        Me.Controls.Add(Me.TB_Profil)
        Me.Controls.Add(Me.DGV)
        Me.Controls.Add(Me.LB_Farbe)
        Me.Controls.Add(Me.LB_Profil)
        Me.Controls.Add(Me.BTN_Abbruch)
        Me.Controls.Add(Me.BTN_OK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_RestAdd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rest hinzufügen"
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BTN_OK As System.Windows.Forms.Button
    Friend WithEvents BTN_Abbruch As System.Windows.Forms.Button
    Friend WithEvents LB_Profil As System.Windows.Forms.Label
    Friend WithEvents LB_Farbe As System.Windows.Forms.Label
    Friend WithEvents DGV As System.Windows.Forms.DataGridView
    Friend WithEvents TB_Profil As System.Windows.Forms.TextBox
    Friend WithEvents TB_Farbe As System.Windows.Forms.TextBox
    Friend WithEvents Laengen As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
