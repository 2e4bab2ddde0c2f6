<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_OptimierungenBenutzteResteAnzeigen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_OptimierungenBenutzteResteAnzeigen))
        Me.BTN_OK = New System.Windows.Forms.Button()
        Me.BTN_Abbruch = New System.Windows.Forms.Button()
        Me.TV = New System.Windows.Forms.TreeView()
        Me.BTN_Ohne = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'BTN_OK
        '
        Me.BTN_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_OK.Location = New System.Drawing.Point(12, 312)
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
        Me.BTN_Abbruch.Location = New System.Drawing.Point(479, 312)
        Me.BTN_Abbruch.Name = "BTN_Abbruch"
        Me.BTN_Abbruch.Size = New System.Drawing.Size(93, 38)
        Me.BTN_Abbruch.TabIndex = 1
        Me.BTN_Abbruch.Text = "Abbruch"
        Me.BTN_Abbruch.UseVisualStyleBackColor = True
        '
        'TV
        '
        Me.TV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TV.ImageIndex = 0
        Me.TV.ImageList = Me.ImageList1
        Me.TV.Location = New System.Drawing.Point(12, 12)
        Me.TV.Name = "TV"
        Me.TV.SelectedImageIndex = 0
        Me.TV.Size = New System.Drawing.Size(560, 294)
        Me.TV.TabIndex = 2
        '
        'BTN_Ohne
        '
        Me.BTN_Ohne.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_Ohne.Location = New System.Drawing.Point(111, 312)
        Me.BTN_Ohne.Name = "BTN_Ohne"
        Me.BTN_Ohne.Size = New System.Drawing.Size(177, 38)
        Me.BTN_Ohne.TabIndex = 3
        Me.BTN_Ohne.Text = "Ohne Optimierung fortsetzen"
        Me.BTN_Ohne.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "profil_Flügel.png")
        Me.ImageList1.Images.SetKeyName(1, "Teil.png")
        Me.ImageList1.Images.SetKeyName(2, "delete2.png")
        Me.ImageList1.Images.SetKeyName(3, "profil_Flügel_delete.png")
        '
        'FRM_OptimierungenBenutzteResteAnzeigen
        '
        Me.AcceptButton = Me.BTN_OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTN_Abbruch
        Me.ClientSize = New System.Drawing.Size(584, 362)
        Me.Controls.Add(Me.BTN_Ohne)
        Me.Controls.Add(Me.TV)
        Me.Controls.Add(Me.BTN_Abbruch)
        Me.Controls.Add(Me.BTN_OK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_OptimierungenBenutzteResteAnzeigen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FRM_ResteBenutzungAnzeige"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BTN_OK As System.Windows.Forms.Button
    Friend WithEvents BTN_Abbruch As System.Windows.Forms.Button
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents BTN_Ohne As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
