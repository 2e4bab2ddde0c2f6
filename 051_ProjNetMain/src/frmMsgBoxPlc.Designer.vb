<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgBoxPlc
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents grpFunction As System.Windows.Forms.GroupBox
	Friend WithEvents btnFunc4 As System.Windows.Forms.Button
	Friend WithEvents btnFunc3 As System.Windows.Forms.Button
	Friend WithEvents btnFunc2 As System.Windows.Forms.Button
	Friend WithEvents btnFunc1 As System.Windows.Forms.Button
	Friend WithEvents btnFunc0 As System.Windows.Forms.Button
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents lblMsg As System.Windows.Forms.Label
	Friend WithEvents lblSource As System.Windows.Forms.Label
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents mnuPopUpPrint As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents PanInput As System.Windows.Forms.Panel
	Friend WithEvents txtInput5 As System.Windows.Forms.ComboBox
	Friend WithEvents txtInput4 As System.Windows.Forms.ComboBox
	Friend WithEvents txtInput3 As System.Windows.Forms.ComboBox
	Friend WithEvents txtInput2 As System.Windows.Forms.ComboBox
	Friend WithEvents txtInput1 As System.Windows.Forms.ComboBox
	Friend WithEvents lblInput5 As System.Windows.Forms.Label
	Friend WithEvents lblInput4 As System.Windows.Forms.Label
	Friend WithEvents lblInput3 As System.Windows.Forms.Label
	Friend WithEvents lblInput2 As System.Windows.Forms.Label
	Friend WithEvents lblInput1 As System.Windows.Forms.Label
	Friend WithEvents picMsg As System.Windows.Forms.PictureBox
	Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgBoxPlc))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.grpFunction = New System.Windows.Forms.GroupBox()
        Me.btnFunc4 = New System.Windows.Forms.Button()
        Me.btnFunc3 = New System.Windows.Forms.Button()
        Me.btnFunc2 = New System.Windows.Forms.Button()
        Me.btnFunc1 = New System.Windows.Forms.Button()
        Me.btnFunc0 = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.picMsg = New System.Windows.Forms.PictureBox()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PanInput = New System.Windows.Forms.Panel()
        Me.txtInput5 = New System.Windows.Forms.ComboBox()
        Me.txtInput4 = New System.Windows.Forms.ComboBox()
        Me.txtInput3 = New System.Windows.Forms.ComboBox()
        Me.txtInput2 = New System.Windows.Forms.ComboBox()
        Me.txtInput1 = New System.Windows.Forms.ComboBox()
        Me.lblInput5 = New System.Windows.Forms.Label()
        Me.lblInput4 = New System.Windows.Forms.Label()
        Me.lblInput3 = New System.Windows.Forms.Label()
        Me.lblInput2 = New System.Windows.Forms.Label()
        Me.lblInput1 = New System.Windows.Forms.Label()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.grpFunction.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.picMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanInput.SuspendLayout()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(400, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.PrintToolStripMenuItem.Text = "Print"
        Me.PrintToolStripMenuItem.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpPrint})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(100, 26)
        '
        'mnuPopUpPrint
        '
        Me.mnuPopUpPrint.Name = "mnuPopUpPrint"
        Me.mnuPopUpPrint.Size = New System.Drawing.Size(99, 22)
        Me.mnuPopUpPrint.Text = "Print"
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(300, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 38)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHelp.Location = New System.Drawing.Point(6, 6)
        Me.btnHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(94, 38)
        Me.btnHelp.TabIndex = 14
        Me.btnHelp.Text = "Help"
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(202, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(94, 38)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Panel2.Controls.Add(Me.grpFunction)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 440)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(400, 80)
        Me.Panel2.TabIndex = 14
        '
        'grpFunction
        '
        Me.grpFunction.Controls.Add(Me.btnFunc4)
        Me.grpFunction.Controls.Add(Me.btnFunc3)
        Me.grpFunction.Controls.Add(Me.btnFunc2)
        Me.grpFunction.Controls.Add(Me.btnFunc1)
        Me.grpFunction.Controls.Add(Me.btnFunc0)
        Me.grpFunction.Location = New System.Drawing.Point(20, 13)
        Me.grpFunction.Margin = New System.Windows.Forms.Padding(2)
        Me.grpFunction.Name = "grpFunction"
        Me.grpFunction.Padding = New System.Windows.Forms.Padding(2)
        Me.grpFunction.Size = New System.Drawing.Size(356, 67)
        Me.grpFunction.TabIndex = 12
        Me.grpFunction.TabStop = False
        Me.grpFunction.Text = "Function"
        '
        'btnFunc4
        '
        Me.btnFunc4.BackColor = System.Drawing.Color.LavenderBlush
        Me.btnFunc4.Location = New System.Drawing.Point(286, 15)
        Me.btnFunc4.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc4.Name = "btnFunc4"
        Me.btnFunc4.Size = New System.Drawing.Size(64, 48)
        Me.btnFunc4.TabIndex = 13
        Me.btnFunc4.UseVisualStyleBackColor = False
        '
        'btnFunc3
        '
        Me.btnFunc3.BackColor = System.Drawing.Color.Cornsilk
        Me.btnFunc3.Location = New System.Drawing.Point(216, 15)
        Me.btnFunc3.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc3.Name = "btnFunc3"
        Me.btnFunc3.Size = New System.Drawing.Size(66, 48)
        Me.btnFunc3.TabIndex = 12
        Me.btnFunc3.UseVisualStyleBackColor = False
        '
        'btnFunc2
        '
        Me.btnFunc2.BackColor = System.Drawing.Color.MistyRose
        Me.btnFunc2.Location = New System.Drawing.Point(144, 15)
        Me.btnFunc2.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc2.Name = "btnFunc2"
        Me.btnFunc2.Size = New System.Drawing.Size(68, 48)
        Me.btnFunc2.TabIndex = 11
        Me.btnFunc2.UseVisualStyleBackColor = False
        '
        'btnFunc1
        '
        Me.btnFunc1.BackColor = System.Drawing.Color.LightCyan
        Me.btnFunc1.Location = New System.Drawing.Point(73, 15)
        Me.btnFunc1.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc1.Name = "btnFunc1"
        Me.btnFunc1.Size = New System.Drawing.Size(67, 48)
        Me.btnFunc1.TabIndex = 10
        Me.btnFunc1.UseVisualStyleBackColor = False
        '
        'btnFunc0
        '
        Me.btnFunc0.BackColor = System.Drawing.Color.Beige
        Me.btnFunc0.Location = New System.Drawing.Point(4, 15)
        Me.btnFunc0.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc0.Name = "btnFunc0"
        Me.btnFunc0.Size = New System.Drawing.Size(64, 48)
        Me.btnFunc0.TabIndex = 9
        Me.btnFunc0.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.picMsg)
        Me.Panel3.Controls.Add(Me.lblMsg)
        Me.Panel3.Controls.Add(Me.lblSource)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 24)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(400, 263)
        Me.Panel3.TabIndex = 15
        '
        'picMsg
        '
        Me.picMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picMsg.Location = New System.Drawing.Point(2, 228)
        Me.picMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.picMsg.Name = "picMsg"
        Me.picMsg.Size = New System.Drawing.Size(396, 27)
        Me.picMsg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picMsg.TabIndex = 14
        Me.picMsg.TabStop = False
        Me.picMsg.Visible = False
        '
        'lblMsg
        '
        Me.lblMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblMsg.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lblMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.Location = New System.Drawing.Point(4, 11)
        Me.lblMsg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(396, 246)
        Me.lblMsg.TabIndex = 12
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSource
        '
        Me.lblSource.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lblSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.Location = New System.Drawing.Point(2, 11)
        Me.lblSource.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(398, 35)
        Me.lblSource.TabIndex = 11
        Me.lblSource.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSource.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1500
        '
        'PanInput
        '
        Me.PanInput.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PanInput.Controls.Add(Me.txtInput5)
        Me.PanInput.Controls.Add(Me.txtInput4)
        Me.PanInput.Controls.Add(Me.txtInput3)
        Me.PanInput.Controls.Add(Me.txtInput2)
        Me.PanInput.Controls.Add(Me.txtInput1)
        Me.PanInput.Controls.Add(Me.lblInput5)
        Me.PanInput.Controls.Add(Me.lblInput4)
        Me.PanInput.Controls.Add(Me.lblInput3)
        Me.PanInput.Controls.Add(Me.lblInput2)
        Me.PanInput.Controls.Add(Me.lblInput1)
        Me.PanInput.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanInput.Location = New System.Drawing.Point(0, 287)
        Me.PanInput.Margin = New System.Windows.Forms.Padding(2)
        Me.PanInput.Name = "PanInput"
        Me.PanInput.Size = New System.Drawing.Size(400, 153)
        Me.PanInput.TabIndex = 22
        '
        'txtInput5
        '
        Me.txtInput5.FormattingEnabled = True
        Me.txtInput5.Location = New System.Drawing.Point(230, 111)
        Me.txtInput5.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInput5.Name = "txtInput5"
        Me.txtInput5.Size = New System.Drawing.Size(142, 21)
        Me.txtInput5.TabIndex = 27
        '
        'txtInput4
        '
        Me.txtInput4.FormattingEnabled = True
        Me.txtInput4.Location = New System.Drawing.Point(230, 85)
        Me.txtInput4.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInput4.Name = "txtInput4"
        Me.txtInput4.Size = New System.Drawing.Size(142, 21)
        Me.txtInput4.TabIndex = 26
        '
        'txtInput3
        '
        Me.txtInput3.FormattingEnabled = True
        Me.txtInput3.Location = New System.Drawing.Point(230, 59)
        Me.txtInput3.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInput3.Name = "txtInput3"
        Me.txtInput3.Size = New System.Drawing.Size(142, 21)
        Me.txtInput3.TabIndex = 25
        '
        'txtInput2
        '
        Me.txtInput2.FormattingEnabled = True
        Me.txtInput2.Location = New System.Drawing.Point(230, 33)
        Me.txtInput2.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInput2.Name = "txtInput2"
        Me.txtInput2.Size = New System.Drawing.Size(142, 21)
        Me.txtInput2.TabIndex = 24
        '
        'txtInput1
        '
        Me.txtInput1.FormattingEnabled = True
        Me.txtInput1.Location = New System.Drawing.Point(230, 8)
        Me.txtInput1.Margin = New System.Windows.Forms.Padding(2)
        Me.txtInput1.Name = "txtInput1"
        Me.txtInput1.Size = New System.Drawing.Size(142, 21)
        Me.txtInput1.TabIndex = 23
        '
        'lblInput5
        '
        Me.lblInput5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput5.Location = New System.Drawing.Point(25, 111)
        Me.lblInput5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInput5.Name = "lblInput5"
        Me.lblInput5.Size = New System.Drawing.Size(201, 18)
        Me.lblInput5.TabIndex = 22
        Me.lblInput5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput4
        '
        Me.lblInput4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput4.Location = New System.Drawing.Point(25, 85)
        Me.lblInput4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInput4.Name = "lblInput4"
        Me.lblInput4.Size = New System.Drawing.Size(201, 18)
        Me.lblInput4.TabIndex = 20
        Me.lblInput4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput3
        '
        Me.lblInput3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput3.Location = New System.Drawing.Point(25, 59)
        Me.lblInput3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInput3.Name = "lblInput3"
        Me.lblInput3.Size = New System.Drawing.Size(201, 18)
        Me.lblInput3.TabIndex = 18
        Me.lblInput3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput2
        '
        Me.lblInput2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput2.Location = New System.Drawing.Point(25, 33)
        Me.lblInput2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInput2.Name = "lblInput2"
        Me.lblInput2.Size = New System.Drawing.Size(201, 18)
        Me.lblInput2.TabIndex = 17
        Me.lblInput2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput1
        '
        Me.lblInput1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput1.Location = New System.Drawing.Point(24, 8)
        Me.lblInput1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInput1.Name = "lblInput1"
        Me.lblInput1.Size = New System.Drawing.Size(201, 18)
        Me.lblInput1.TabIndex = 16
        Me.lblInput1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 4
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.Controls.Add(Me.btnHelp, 0, 0)
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 3, 0)
        Me.panKeyLayout.Controls.Add(Me.btnOK, 2, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 520)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(400, 50)
        Me.panKeyLayout.TabIndex = 41
        '
        'frmMsgBoxPlc
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(400, 570)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.PanInput)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "frmMsgBoxPlc"
        Me.Text = "PLC Msg"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.grpFunction.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.picMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanInput.ResumeLayout(False)
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
