<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInputBox))
        Me.PanButton = New System.Windows.Forms.Panel()
        Me.btnFunc5 = New System.Windows.Forms.Button()
        Me.btnFunc4 = New System.Windows.Forms.Button()
        Me.btnFunc3 = New System.Windows.Forms.Button()
        Me.btnFunc2 = New System.Windows.Forms.Button()
        Me.btnFunc1 = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.PanOK = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.lblPending = New System.Windows.Forms.Label()
        Me.PanMsg = New System.Windows.Forms.Panel()
        Me.lblMsg = New System.Windows.Forms.Label()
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
        Me.PanButton.SuspendLayout()
        Me.PanOK.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.PanMsg.SuspendLayout()
        Me.PanInput.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanButton
        '
        Me.PanButton.Controls.Add(Me.btnFunc5)
        Me.PanButton.Controls.Add(Me.btnFunc4)
        Me.PanButton.Controls.Add(Me.btnFunc3)
        Me.PanButton.Controls.Add(Me.btnFunc2)
        Me.PanButton.Controls.Add(Me.btnFunc1)
        Me.PanButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanButton.Location = New System.Drawing.Point(0, 446)
        Me.PanButton.Name = "PanButton"
        Me.PanButton.Size = New System.Drawing.Size(662, 109)
        Me.PanButton.TabIndex = 20
        '
        'btnFunc5
        '
        Me.btnFunc5.BackColor = System.Drawing.Color.LavenderBlush
        Me.btnFunc5.Location = New System.Drawing.Point(529, 18)
        Me.btnFunc5.Name = "btnFunc5"
        Me.btnFunc5.Size = New System.Drawing.Size(120, 72)
        Me.btnFunc5.TabIndex = 18
        Me.btnFunc5.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnFunc5.UseVisualStyleBackColor = False
        '
        'btnFunc4
        '
        Me.btnFunc4.BackColor = System.Drawing.Color.Cornsilk
        Me.btnFunc4.Location = New System.Drawing.Point(400, 18)
        Me.btnFunc4.Name = "btnFunc4"
        Me.btnFunc4.Size = New System.Drawing.Size(120, 72)
        Me.btnFunc4.TabIndex = 17
        Me.btnFunc4.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnFunc4.UseVisualStyleBackColor = False
        '
        'btnFunc3
        '
        Me.btnFunc3.BackColor = System.Drawing.Color.MistyRose
        Me.btnFunc3.Location = New System.Drawing.Point(271, 18)
        Me.btnFunc3.Name = "btnFunc3"
        Me.btnFunc3.Size = New System.Drawing.Size(120, 72)
        Me.btnFunc3.TabIndex = 16
        Me.btnFunc3.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnFunc3.UseVisualStyleBackColor = False
        '
        'btnFunc2
        '
        Me.btnFunc2.BackColor = System.Drawing.Color.LightCyan
        Me.btnFunc2.Location = New System.Drawing.Point(142, 18)
        Me.btnFunc2.Name = "btnFunc2"
        Me.btnFunc2.Size = New System.Drawing.Size(120, 72)
        Me.btnFunc2.TabIndex = 15
        Me.btnFunc2.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnFunc2.UseVisualStyleBackColor = False
        '
        'btnFunc1
        '
        Me.btnFunc1.BackColor = System.Drawing.Color.Beige
        Me.btnFunc1.Location = New System.Drawing.Point(12, 18)
        Me.btnFunc1.Name = "btnFunc1"
        Me.btnFunc1.Size = New System.Drawing.Size(120, 72)
        Me.btnFunc1.TabIndex = 14
        Me.btnFunc1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnFunc1.UseVisualStyleBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(417, 10)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(109, 62)
        Me.btnHelp.TabIndex = 5
        Me.btnHelp.Text = "Help"
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(87, 10)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(129, 62)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'PanOK
        '
        Me.PanOK.Controls.Add(Me.btnHelp)
        Me.PanOK.Controls.Add(Me.btnOK)
        Me.PanOK.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanOK.Location = New System.Drawing.Point(0, 555)
        Me.PanOK.Name = "PanOK"
        Me.PanOK.Size = New System.Drawing.Size(662, 82)
        Me.PanOK.TabIndex = 18
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1500
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuDelete.Size = New System.Drawing.Size(65, 24)
        Me.mnuDelete.Text = "Delete"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDelete})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(662, 28)
        Me.MenuStrip1.TabIndex = 17
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'lblSource
        '
        Me.lblSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.Location = New System.Drawing.Point(41, 6)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(531, 43)
        Me.lblSource.TabIndex = 7
        Me.lblSource.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPending
        '
        Me.lblPending.ForeColor = System.Drawing.Color.Red
        Me.lblPending.Location = New System.Drawing.Point(46, 51)
        Me.lblPending.Name = "lblPending"
        Me.lblPending.Size = New System.Drawing.Size(526, 26)
        Me.lblPending.TabIndex = 9
        Me.lblPending.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanMsg
        '
        Me.PanMsg.Controls.Add(Me.lblPending)
        Me.PanMsg.Controls.Add(Me.lblMsg)
        Me.PanMsg.Controls.Add(Me.lblSource)
        Me.PanMsg.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanMsg.Location = New System.Drawing.Point(0, 28)
        Me.PanMsg.Name = "PanMsg"
        Me.PanMsg.Size = New System.Drawing.Size(662, 241)
        Me.PanMsg.TabIndex = 19
        '
        'lblMsg
        '
        Me.lblMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.Location = New System.Drawing.Point(63, 77)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(519, 154)
        Me.lblMsg.TabIndex = 11
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PanInput
        '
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
        Me.PanInput.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanInput.Location = New System.Drawing.Point(0, 269)
        Me.PanInput.Name = "PanInput"
        Me.PanInput.Size = New System.Drawing.Size(662, 177)
        Me.PanInput.TabIndex = 21
        '
        'txtInput5
        '
        Me.txtInput5.FormattingEnabled = True
        Me.txtInput5.Location = New System.Drawing.Point(365, 145)
        Me.txtInput5.Name = "txtInput5"
        Me.txtInput5.Size = New System.Drawing.Size(244, 24)
        Me.txtInput5.TabIndex = 27
        '
        'txtInput4
        '
        Me.txtInput4.FormattingEnabled = True
        Me.txtInput4.Location = New System.Drawing.Point(365, 113)
        Me.txtInput4.Name = "txtInput4"
        Me.txtInput4.Size = New System.Drawing.Size(244, 24)
        Me.txtInput4.TabIndex = 26
        '
        'txtInput3
        '
        Me.txtInput3.FormattingEnabled = True
        Me.txtInput3.Location = New System.Drawing.Point(365, 81)
        Me.txtInput3.Name = "txtInput3"
        Me.txtInput3.Size = New System.Drawing.Size(244, 24)
        Me.txtInput3.TabIndex = 25
        '
        'txtInput2
        '
        Me.txtInput2.FormattingEnabled = True
        Me.txtInput2.Location = New System.Drawing.Point(365, 49)
        Me.txtInput2.Name = "txtInput2"
        Me.txtInput2.Size = New System.Drawing.Size(244, 24)
        Me.txtInput2.TabIndex = 24
        '
        'txtInput1
        '
        Me.txtInput1.FormattingEnabled = True
        Me.txtInput1.Location = New System.Drawing.Point(365, 18)
        Me.txtInput1.Name = "txtInput1"
        Me.txtInput1.Size = New System.Drawing.Size(244, 24)
        Me.txtInput1.TabIndex = 23
        '
        'lblInput5
        '
        Me.lblInput5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput5.Location = New System.Drawing.Point(55, 145)
        Me.lblInput5.Name = "lblInput5"
        Me.lblInput5.Size = New System.Drawing.Size(305, 22)
        Me.lblInput5.TabIndex = 22
        Me.lblInput5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput4
        '
        Me.lblInput4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput4.Location = New System.Drawing.Point(55, 113)
        Me.lblInput4.Name = "lblInput4"
        Me.lblInput4.Size = New System.Drawing.Size(305, 22)
        Me.lblInput4.TabIndex = 20
        Me.lblInput4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput3
        '
        Me.lblInput3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput3.Location = New System.Drawing.Point(55, 81)
        Me.lblInput3.Name = "lblInput3"
        Me.lblInput3.Size = New System.Drawing.Size(305, 22)
        Me.lblInput3.TabIndex = 18
        Me.lblInput3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput2
        '
        Me.lblInput2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput2.Location = New System.Drawing.Point(55, 49)
        Me.lblInput2.Name = "lblInput2"
        Me.lblInput2.Size = New System.Drawing.Size(305, 22)
        Me.lblInput2.TabIndex = 17
        Me.lblInput2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblInput1
        '
        Me.lblInput1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput1.Location = New System.Drawing.Point(54, 18)
        Me.lblInput1.Name = "lblInput1"
        Me.lblInput1.Size = New System.Drawing.Size(305, 22)
        Me.lblInput1.TabIndex = 16
        Me.lblInput1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmInputBox
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(662, 643)
        Me.Controls.Add(Me.PanOK)
        Me.Controls.Add(Me.PanButton)
        Me.Controls.Add(Me.PanInput)
        Me.Controls.Add(Me.PanMsg)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmInputBox"
        Me.Text = "Eingabe"
        Me.PanButton.ResumeLayout(False)
        Me.PanOK.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.PanMsg.ResumeLayout(False)
        Me.PanInput.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanButton As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents PanOK As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents lblPending As System.Windows.Forms.Label
    Friend WithEvents PanMsg As System.Windows.Forms.Panel
    Friend WithEvents PanInput As System.Windows.Forms.Panel
    Friend WithEvents lblInput3 As System.Windows.Forms.Label
    Friend WithEvents lblInput2 As System.Windows.Forms.Label
    Friend WithEvents lblInput1 As System.Windows.Forms.Label
    Friend WithEvents lblInput5 As System.Windows.Forms.Label
    Friend WithEvents lblInput4 As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents btnFunc5 As System.Windows.Forms.Button
    Friend WithEvents btnFunc4 As System.Windows.Forms.Button
    Friend WithEvents btnFunc3 As System.Windows.Forms.Button
    Friend WithEvents btnFunc2 As System.Windows.Forms.Button
    Friend WithEvents btnFunc1 As System.Windows.Forms.Button
    Friend WithEvents txtInput1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtInput5 As System.Windows.Forms.ComboBox
    Friend WithEvents txtInput4 As System.Windows.Forms.ComboBox
    Friend WithEvents txtInput3 As System.Windows.Forms.ComboBox
    Friend WithEvents txtInput2 As System.Windows.Forms.ComboBox
End Class
