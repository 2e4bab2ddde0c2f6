<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImageViewer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImageViewer))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.picToFirst = New System.Windows.Forms.PictureBox()
        Me.picToEnd = New System.Windows.Forms.PictureBox()
        Me.picDown = New System.Windows.Forms.PictureBox()
        Me.picUp = New System.Windows.Forms.PictureBox()
        Me.cmbSelect = New System.Windows.Forms.ComboBox()
        Me.grpPic = New System.Windows.Forms.GroupBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.grpWin = New System.Windows.Forms.GroupBox()
        Me.lblWinPic = New System.Windows.Forms.Label()
        Me.lblWin16 = New System.Windows.Forms.Label()
        Me.lblWin32 = New System.Windows.Forms.Label()
        Me.picWin16 = New System.Windows.Forms.PictureBox()
        Me.picWin32 = New System.Windows.Forms.PictureBox()
        Me.picWin = New System.Windows.Forms.PictureBox()
        Me.grpBkf = New System.Windows.Forms.GroupBox()
        Me.lblBkfPic = New System.Windows.Forms.Label()
        Me.lblBkf48 = New System.Windows.Forms.Label()
        Me.picBkf48 = New System.Windows.Forms.PictureBox()
        Me.lblBkf16 = New System.Windows.Forms.Label()
        Me.lblBkf32 = New System.Windows.Forms.Label()
        Me.picBkf16 = New System.Windows.Forms.PictureBox()
        Me.picBkf32 = New System.Windows.Forms.PictureBox()
        Me.picBkf = New System.Windows.Forms.PictureBox()
        Me.ListViewWin7 = New System.Windows.Forms.ListView()
        Me.ListViewBkf = New System.Windows.Forms.ListView()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.picToFirst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picToEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPic.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.grpWin.SuspendLayout()
        CType(Me.picWin16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWin32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBkf.SuspendLayout()
        CType(Me.picBkf48, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBkf16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBkf32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBkf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picToFirst)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picToEnd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picDown)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picUp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmbSelect)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grpPic)
        Me.SplitContainer1.Size = New System.Drawing.Size(546, 309)
        Me.SplitContainer1.SplitterDistance = 43
        Me.SplitContainer1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(421, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(113, 24)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Kacheln"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'picToFirst
        '
        Me.picToFirst.Image = CType(resources.GetObject("picToFirst.Image"), System.Drawing.Image)
        Me.picToFirst.Location = New System.Drawing.Point(382, 12)
        Me.picToFirst.Name = "picToFirst"
        Me.picToFirst.Size = New System.Drawing.Size(33, 24)
        Me.picToFirst.TabIndex = 4
        Me.picToFirst.TabStop = False
        '
        'picToEnd
        '
        Me.picToEnd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picToEnd.Image = CType(resources.GetObject("picToEnd.Image"), System.Drawing.Image)
        Me.picToEnd.Location = New System.Drawing.Point(295, 12)
        Me.picToEnd.Name = "picToEnd"
        Me.picToEnd.Size = New System.Drawing.Size(39, 24)
        Me.picToEnd.TabIndex = 3
        Me.picToEnd.TabStop = False
        '
        'picDown
        '
        Me.picDown.Image = CType(resources.GetObject("picDown.Image"), System.Drawing.Image)
        Me.picDown.Location = New System.Drawing.Point(340, 12)
        Me.picDown.Name = "picDown"
        Me.picDown.Size = New System.Drawing.Size(36, 24)
        Me.picDown.TabIndex = 2
        Me.picDown.TabStop = False
        '
        'picUp
        '
        Me.picUp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picUp.Image = CType(resources.GetObject("picUp.Image"), System.Drawing.Image)
        Me.picUp.Location = New System.Drawing.Point(250, 12)
        Me.picUp.Name = "picUp"
        Me.picUp.Size = New System.Drawing.Size(39, 24)
        Me.picUp.TabIndex = 1
        Me.picUp.TabStop = False
        '
        'cmbSelect
        '
        Me.cmbSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelect.FormattingEnabled = True
        Me.cmbSelect.Location = New System.Drawing.Point(22, 12)
        Me.cmbSelect.Name = "cmbSelect"
        Me.cmbSelect.Size = New System.Drawing.Size(222, 21)
        Me.cmbSelect.TabIndex = 0
        '
        'grpPic
        '
        Me.grpPic.Controls.Add(Me.SplitContainer2)
        Me.grpPic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPic.Location = New System.Drawing.Point(0, 0)
        Me.grpPic.Name = "grpPic"
        Me.grpPic.Size = New System.Drawing.Size(546, 262)
        Me.grpPic.TabIndex = 1
        Me.grpPic.TabStop = False
        Me.grpPic.Text = "BasePic: "
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 16)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.grpWin)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.grpBkf)
        Me.SplitContainer2.Size = New System.Drawing.Size(540, 243)
        Me.SplitContainer2.SplitterDistance = 267
        Me.SplitContainer2.TabIndex = 0
        '
        'grpWin
        '
        Me.grpWin.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.grpWin.Controls.Add(Me.ListViewWin7)
        Me.grpWin.Controls.Add(Me.lblWinPic)
        Me.grpWin.Controls.Add(Me.lblWin16)
        Me.grpWin.Controls.Add(Me.lblWin32)
        Me.grpWin.Controls.Add(Me.picWin16)
        Me.grpWin.Controls.Add(Me.picWin32)
        Me.grpWin.Controls.Add(Me.picWin)
        Me.grpWin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpWin.Location = New System.Drawing.Point(0, 0)
        Me.grpWin.Margin = New System.Windows.Forms.Padding(6)
        Me.grpWin.Name = "grpWin"
        Me.grpWin.Size = New System.Drawing.Size(267, 243)
        Me.grpWin.TabIndex = 1
        Me.grpWin.TabStop = False
        Me.grpWin.Text = "Windows-Colored"
        '
        'lblWinPic
        '
        Me.lblWinPic.AutoSize = True
        Me.lblWinPic.Location = New System.Drawing.Point(135, 127)
        Me.lblWinPic.Name = "lblWinPic"
        Me.lblWinPic.Size = New System.Drawing.Size(0, 13)
        Me.lblWinPic.TabIndex = 5
        '
        'lblWin16
        '
        Me.lblWin16.AutoSize = True
        Me.lblWin16.Location = New System.Drawing.Point(86, 211)
        Me.lblWin16.Name = "lblWin16"
        Me.lblWin16.Size = New System.Drawing.Size(42, 13)
        Me.lblWin16.TabIndex = 4
        Me.lblWin16.Text = "16 x 16"
        '
        'lblWin32
        '
        Me.lblWin32.AutoSize = True
        Me.lblWin32.Location = New System.Drawing.Point(15, 211)
        Me.lblWin32.Name = "lblWin32"
        Me.lblWin32.Size = New System.Drawing.Size(42, 13)
        Me.lblWin32.TabIndex = 3
        Me.lblWin32.Text = "32 x 32"
        '
        'picWin16
        '
        Me.picWin16.Location = New System.Drawing.Point(99, 192)
        Me.picWin16.Name = "picWin16"
        Me.picWin16.Size = New System.Drawing.Size(16, 16)
        Me.picWin16.TabIndex = 2
        Me.picWin16.TabStop = False
        '
        'picWin32
        '
        Me.picWin32.Location = New System.Drawing.Point(19, 176)
        Me.picWin32.Name = "picWin32"
        Me.picWin32.Size = New System.Drawing.Size(32, 32)
        Me.picWin32.TabIndex = 1
        Me.picWin32.TabStop = False
        '
        'picWin
        '
        Me.picWin.Location = New System.Drawing.Point(19, 40)
        Me.picWin.Name = "picWin"
        Me.picWin.Size = New System.Drawing.Size(100, 100)
        Me.picWin.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picWin.TabIndex = 0
        Me.picWin.TabStop = False
        '
        'grpBkf
        '
        Me.grpBkf.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.grpBkf.Controls.Add(Me.ListViewBkf)
        Me.grpBkf.Controls.Add(Me.lblBkfPic)
        Me.grpBkf.Controls.Add(Me.lblBkf48)
        Me.grpBkf.Controls.Add(Me.picBkf48)
        Me.grpBkf.Controls.Add(Me.lblBkf16)
        Me.grpBkf.Controls.Add(Me.lblBkf32)
        Me.grpBkf.Controls.Add(Me.picBkf16)
        Me.grpBkf.Controls.Add(Me.picBkf32)
        Me.grpBkf.Controls.Add(Me.picBkf)
        Me.grpBkf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBkf.Location = New System.Drawing.Point(0, 0)
        Me.grpBkf.Margin = New System.Windows.Forms.Padding(6)
        Me.grpBkf.Name = "grpBkf"
        Me.grpBkf.Size = New System.Drawing.Size(269, 243)
        Me.grpBkf.TabIndex = 2
        Me.grpBkf.TabStop = False
        Me.grpBkf.Text = "Privalix-Gray"
        '
        'lblBkfPic
        '
        Me.lblBkfPic.AutoSize = True
        Me.lblBkfPic.Location = New System.Drawing.Point(164, 127)
        Me.lblBkfPic.Name = "lblBkfPic"
        Me.lblBkfPic.Size = New System.Drawing.Size(0, 13)
        Me.lblBkfPic.TabIndex = 11
        '
        'lblBkf48
        '
        Me.lblBkf48.AutoSize = True
        Me.lblBkf48.Location = New System.Drawing.Point(48, 211)
        Me.lblBkf48.Name = "lblBkf48"
        Me.lblBkf48.Size = New System.Drawing.Size(42, 13)
        Me.lblBkf48.TabIndex = 10
        Me.lblBkf48.Text = "48 x 48"
        '
        'picBkf48
        '
        Me.picBkf48.Location = New System.Drawing.Point(43, 160)
        Me.picBkf48.Name = "picBkf48"
        Me.picBkf48.Size = New System.Drawing.Size(48, 48)
        Me.picBkf48.TabIndex = 9
        Me.picBkf48.TabStop = False
        '
        'lblBkf16
        '
        Me.lblBkf16.AutoSize = True
        Me.lblBkf16.Location = New System.Drawing.Point(154, 211)
        Me.lblBkf16.Name = "lblBkf16"
        Me.lblBkf16.Size = New System.Drawing.Size(42, 13)
        Me.lblBkf16.TabIndex = 8
        Me.lblBkf16.Text = "16 x 16"
        '
        'lblBkf32
        '
        Me.lblBkf32.AutoSize = True
        Me.lblBkf32.Location = New System.Drawing.Point(110, 211)
        Me.lblBkf32.Name = "lblBkf32"
        Me.lblBkf32.Size = New System.Drawing.Size(42, 13)
        Me.lblBkf32.TabIndex = 7
        Me.lblBkf32.Text = "32 x 32"
        '
        'picBkf16
        '
        Me.picBkf16.Location = New System.Drawing.Point(167, 192)
        Me.picBkf16.Name = "picBkf16"
        Me.picBkf16.Size = New System.Drawing.Size(16, 16)
        Me.picBkf16.TabIndex = 6
        Me.picBkf16.TabStop = False
        '
        'picBkf32
        '
        Me.picBkf32.Location = New System.Drawing.Point(114, 176)
        Me.picBkf32.Name = "picBkf32"
        Me.picBkf32.Size = New System.Drawing.Size(32, 32)
        Me.picBkf32.TabIndex = 5
        Me.picBkf32.TabStop = False
        '
        'picBkf
        '
        Me.picBkf.Location = New System.Drawing.Point(43, 40)
        Me.picBkf.Name = "picBkf"
        Me.picBkf.Size = New System.Drawing.Size(100, 100)
        Me.picBkf.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBkf.TabIndex = 1
        Me.picBkf.TabStop = False
        '
        'ListViewWin7
        '
        Me.ListViewWin7.Location = New System.Drawing.Point(220, 86)
        Me.ListViewWin7.Name = "ListViewWin7"
        Me.ListViewWin7.Size = New System.Drawing.Size(41, 38)
        Me.ListViewWin7.TabIndex = 8
        Me.ListViewWin7.UseCompatibleStateImageBehavior = False
        Me.ListViewWin7.Visible = False
        '
        'ListViewBkf
        '
        Me.ListViewBkf.Location = New System.Drawing.Point(218, 86)
        Me.ListViewBkf.Name = "ListViewBkf"
        Me.ListViewBkf.Size = New System.Drawing.Size(41, 38)
        Me.ListViewBkf.TabIndex = 13
        Me.ListViewBkf.UseCompatibleStateImageBehavior = False
        Me.ListViewBkf.Visible = False
        '
        'frmImageViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(546, 309)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmImageViewer"
        Me.Text = "ImageViewer"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.picToFirst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picToEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPic.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.grpWin.ResumeLayout(False)
        Me.grpWin.PerformLayout()
        CType(Me.picWin16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWin32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBkf.ResumeLayout(False)
        Me.grpBkf.PerformLayout()
        CType(Me.picBkf48, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBkf16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBkf32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBkf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cmbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents picWin As System.Windows.Forms.PictureBox
    Friend WithEvents picBkf As System.Windows.Forms.PictureBox
    Friend WithEvents grpPic As System.Windows.Forms.GroupBox
    Friend WithEvents grpWin As System.Windows.Forms.GroupBox
    Friend WithEvents grpBkf As System.Windows.Forms.GroupBox
    Friend WithEvents lblWin16 As System.Windows.Forms.Label
    Friend WithEvents lblWin32 As System.Windows.Forms.Label
    Friend WithEvents picWin16 As System.Windows.Forms.PictureBox
    Friend WithEvents picWin32 As System.Windows.Forms.PictureBox
    Friend WithEvents lblBkf48 As System.Windows.Forms.Label
    Friend WithEvents picBkf48 As System.Windows.Forms.PictureBox
    Friend WithEvents lblBkf16 As System.Windows.Forms.Label
    Friend WithEvents lblBkf32 As System.Windows.Forms.Label
    Friend WithEvents picBkf16 As System.Windows.Forms.PictureBox
    Friend WithEvents picBkf32 As System.Windows.Forms.PictureBox
    Friend WithEvents lblWinPic As System.Windows.Forms.Label
    Friend WithEvents lblBkfPic As System.Windows.Forms.Label
    Friend WithEvents picDown As System.Windows.Forms.PictureBox
    Friend WithEvents picUp As System.Windows.Forms.PictureBox
    Friend WithEvents picToFirst As System.Windows.Forms.PictureBox
    Friend WithEvents picToEnd As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ListViewWin7 As System.Windows.Forms.ListView
    Friend WithEvents ListViewBkf As System.Windows.Forms.ListView

End Class
