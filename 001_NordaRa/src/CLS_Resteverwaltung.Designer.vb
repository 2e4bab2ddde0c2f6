<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CLS_Resteverwaltung
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CLS_Resteverwaltung))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TSL_Profil = New System.Windows.Forms.ToolStripLabel()
        Me.TSC_Profil = New System.Windows.Forms.ToolStripComboBox()
        Me.TSL_Farbe = New System.Windows.Forms.ToolStripLabel()
        Me.TSC_Farbe = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSB_Refresh = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Add = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Delete = New System.Windows.Forms.ToolStripButton()
        Me.TSB_Edit = New System.Windows.Forms.ToolStripButton()
        Me.TSB_VerplanungAufheben = New System.Windows.Forms.ToolStripButton()
        Me.DGV = New System.Windows.Forms.DataGridView()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSL_Profil, Me.TSC_Profil, Me.TSL_Farbe, Me.TSC_Farbe, Me.ToolStripSeparator1, Me.TSB_Refresh, Me.TSB_Add, Me.TSB_Delete, Me.TSB_Edit, Me.TSB_VerplanungAufheben})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(465, 31)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSL_Profil
        '
        Me.TSL_Profil.Name = "TSL_Profil"
        Me.TSL_Profil.Size = New System.Drawing.Size(35, 28)
        Me.TSL_Profil.Text = "Profil"
        '
        'TSC_Profil
        '
        Me.TSC_Profil.AutoSize = False
        Me.TSC_Profil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSC_Profil.DropDownWidth = 300
        Me.TSC_Profil.Name = "TSC_Profil"
        Me.TSC_Profil.Size = New System.Drawing.Size(111, 23)
        '
        'TSL_Farbe
        '
        Me.TSL_Farbe.Name = "TSL_Farbe"
        Me.TSL_Farbe.Size = New System.Drawing.Size(36, 28)
        Me.TSL_Farbe.Text = "Farbe"
        '
        'TSC_Farbe
        '
        Me.TSC_Farbe.AutoSize = False
        Me.TSC_Farbe.DropDownWidth = 100
        Me.TSC_Farbe.Name = "TSC_Farbe"
        Me.TSC_Farbe.Size = New System.Drawing.Size(60, 23)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'TSB_Refresh
        '
        Me.TSB_Refresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Refresh.Image = CType(resources.GetObject("TSB_Refresh.Image"), System.Drawing.Image)
        Me.TSB_Refresh.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSB_Refresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Refresh.Name = "TSB_Refresh"
        Me.TSB_Refresh.Size = New System.Drawing.Size(28, 28)
        Me.TSB_Refresh.Text = "Rest hinzufügen"
        '
        'TSB_Add
        '
        Me.TSB_Add.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Add.Image = CType(resources.GetObject("TSB_Add.Image"), System.Drawing.Image)
        Me.TSB_Add.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSB_Add.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Add.Name = "TSB_Add"
        Me.TSB_Add.Size = New System.Drawing.Size(28, 28)
        Me.TSB_Add.Text = "Rest hinzufügen"
        '
        'TSB_Delete
        '
        Me.TSB_Delete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Delete.Image = CType(resources.GetObject("TSB_Delete.Image"), System.Drawing.Image)
        Me.TSB_Delete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSB_Delete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Delete.Name = "TSB_Delete"
        Me.TSB_Delete.Size = New System.Drawing.Size(28, 28)
        Me.TSB_Delete.Text = "Rest löschen"
        '
        'TSB_Edit
        '
        Me.TSB_Edit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Edit.Image = CType(resources.GetObject("TSB_Edit.Image"), System.Drawing.Image)
        Me.TSB_Edit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSB_Edit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Edit.Name = "TSB_Edit"
        Me.TSB_Edit.Size = New System.Drawing.Size(28, 28)
        Me.TSB_Edit.Text = "Rest Edit"
        '
        'TSB_VerplanungAufheben
        '
        Me.TSB_VerplanungAufheben.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_VerplanungAufheben.Enabled = False
        Me.TSB_VerplanungAufheben.Image = CType(resources.GetObject("TSB_VerplanungAufheben.Image"), System.Drawing.Image)
        Me.TSB_VerplanungAufheben.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSB_VerplanungAufheben.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_VerplanungAufheben.Name = "TSB_VerplanungAufheben"
        Me.TSB_VerplanungAufheben.Size = New System.Drawing.Size(28, 28)
        Me.TSB_VerplanungAufheben.Text = "Rest Edit"
        '
        'DGV
        '
        Me.DGV.AllowUserToAddRows = False
        Me.DGV.AllowUserToDeleteRows = False
        Me.DGV.AllowUserToResizeRows = False
        Me.DGV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGV.Location = New System.Drawing.Point(3, 34)
        Me.DGV.Name = "DGV"
        Me.DGV.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV.Size = New System.Drawing.Size(459, 239)
        Me.DGV.TabIndex = 4
        '
        'CLS_Resteverwaltung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DGV)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "CLS_Resteverwaltung"
        Me.Size = New System.Drawing.Size(465, 276)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TSL_Profil As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSC_Profil As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSL_Farbe As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSC_Farbe As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents DGV As System.Windows.Forms.DataGridView
    Friend WithEvents TSB_Add As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Delete As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Edit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Refresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_VerplanungAufheben As System.Windows.Forms.ToolStripButton

End Class
