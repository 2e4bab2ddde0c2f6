<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgBox))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpDetail = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopUpPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.panMsg = New System.Windows.Forms.Panel()
        Me.picMsg = New System.Windows.Forms.PictureBox()
        Me.txtMsg = New System.Windows.Forms.TextBox()
        Me.lblPending = New System.Windows.Forms.Label()
        Me.panFkt = New System.Windows.Forms.Panel()
        Me.grpFunction = New System.Windows.Forms.GroupBox()
        Me.btnFunc5 = New System.Windows.Forms.Button()
        Me.btnFunc4 = New System.Windows.Forms.Button()
        Me.btnFunc3 = New System.Windows.Forms.Button()
        Me.btnFunc2 = New System.Windows.Forms.Button()
        Me.btnFunc1 = New System.Windows.Forms.Button()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.MenuStrip1.SuspendLayout()
        Me.mnuPopUp.SuspendLayout()
        Me.panMsg.SuspendLayout()
        CType(Me.picMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panFkt.SuspendLayout()
        Me.grpFunction.SuspendLayout()
        Me.panKeyLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.mnuDetail, Me.PrintToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(461, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'mnuDetail
        '
        Me.mnuDetail.Name = "mnuDetail"
        Me.mnuDetail.Size = New System.Drawing.Size(49, 20)
        Me.mnuDetail.Text = "Detail"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.PrintToolStripMenuItem.Text = "Print"
        Me.PrintToolStripMenuItem.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1500
        '
        'mnuPopUp
        '
        Me.mnuPopUp.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpDelete, Me.mnuPopUpDetail, Me.mnuPopUpCopy, Me.mnuPopUpPrint})
        Me.mnuPopUp.Name = "ContextMenuStrip1"
        Me.mnuPopUp.Size = New System.Drawing.Size(108, 92)
        '
        'mnuPopUpDelete
        '
        Me.mnuPopUpDelete.Name = "mnuPopUpDelete"
        Me.mnuPopUpDelete.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpDelete.Text = "Delete"
        '
        'mnuPopUpDetail
        '
        Me.mnuPopUpDetail.Name = "mnuPopUpDetail"
        Me.mnuPopUpDetail.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpDetail.Text = "Detail"
        '
        'mnuPopUpCopy
        '
        Me.mnuPopUpCopy.Name = "mnuPopUpCopy"
        Me.mnuPopUpCopy.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpCopy.Text = "Copy"
        '
        'mnuPopUpPrint
        '
        Me.mnuPopUpPrint.Name = "mnuPopUpPrint"
        Me.mnuPopUpPrint.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpPrint.Text = "Print"
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(345, 6)
        Me.btnHelp.Margin = New System.Windows.Forms.Padding(2)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(110, 38)
        Me.btnHelp.TabIndex = 5
        Me.btnHelp.Text = "Help"
        Me.btnHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(232, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(109, 38)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblSource
        '
        Me.lblSource.ContextMenuStrip = Me.mnuPopUp
        Me.lblSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.Location = New System.Drawing.Point(31, 5)
        Me.lblSource.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(398, 35)
        Me.lblSource.TabIndex = 7
        Me.lblSource.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMsg
        '
        Me.lblMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMsg.ContextMenuStrip = Me.mnuPopUp
        Me.lblMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.Location = New System.Drawing.Point(31, 73)
        Me.lblMsg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(398, 203)
        Me.lblMsg.TabIndex = 8
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panMsg
        '
        Me.panMsg.ContextMenuStrip = Me.mnuPopUp
        Me.panMsg.Controls.Add(Me.picMsg)
        Me.panMsg.Controls.Add(Me.txtMsg)
        Me.panMsg.Controls.Add(Me.lblPending)
        Me.panMsg.Controls.Add(Me.lblMsg)
        Me.panMsg.Controls.Add(Me.lblSource)
        Me.panMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMsg.Location = New System.Drawing.Point(0, 24)
        Me.panMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.panMsg.Name = "panMsg"
        Me.panMsg.Size = New System.Drawing.Size(461, 294)
        Me.panMsg.TabIndex = 8
        '
        'picMsg
        '
        Me.picMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMsg.Location = New System.Drawing.Point(2, 65)
        Me.picMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.picMsg.Name = "picMsg"
        Me.picMsg.Size = New System.Drawing.Size(461, 6)
        Me.picMsg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picMsg.TabIndex = 11
        Me.picMsg.TabStop = False
        '
        'txtMsg
        '
        Me.txtMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMsg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMsg.Location = New System.Drawing.Point(34, 76)
        Me.txtMsg.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMsg.Multiline = True
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMsg.Size = New System.Drawing.Size(412, 200)
        Me.txtMsg.TabIndex = 10
        Me.txtMsg.TabStop = False
        Me.txtMsg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtMsg.Visible = False
        '
        'lblPending
        '
        Me.lblPending.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPending.ForeColor = System.Drawing.Color.Red
        Me.lblPending.Location = New System.Drawing.Point(34, 41)
        Me.lblPending.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPending.Name = "lblPending"
        Me.lblPending.Size = New System.Drawing.Size(394, 21)
        Me.lblPending.TabIndex = 9
        Me.lblPending.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panFkt
        '
        Me.panFkt.ContextMenuStrip = Me.mnuPopUp
        Me.panFkt.Controls.Add(Me.grpFunction)
        Me.panFkt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panFkt.Location = New System.Drawing.Point(0, 318)
        Me.panFkt.Margin = New System.Windows.Forms.Padding(2)
        Me.panFkt.Name = "panFkt"
        Me.panFkt.Size = New System.Drawing.Size(461, 89)
        Me.panFkt.TabIndex = 16
        '
        'grpFunction
        '
        Me.grpFunction.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFunction.Controls.Add(Me.btnFunc5)
        Me.grpFunction.Controls.Add(Me.btnFunc4)
        Me.grpFunction.Controls.Add(Me.btnFunc3)
        Me.grpFunction.Controls.Add(Me.btnFunc2)
        Me.grpFunction.Controls.Add(Me.btnFunc1)
        Me.grpFunction.Location = New System.Drawing.Point(24, 6)
        Me.grpFunction.Margin = New System.Windows.Forms.Padding(2)
        Me.grpFunction.Name = "grpFunction"
        Me.grpFunction.Padding = New System.Windows.Forms.Padding(2)
        Me.grpFunction.Size = New System.Drawing.Size(413, 78)
        Me.grpFunction.TabIndex = 12
        Me.grpFunction.TabStop = False
        Me.grpFunction.Text = "Function"
        '
        'btnFunc5
        '
        Me.btnFunc5.BackColor = System.Drawing.Color.LavenderBlush
        Me.btnFunc5.Location = New System.Drawing.Point(327, 15)
        Me.btnFunc5.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc5.Name = "btnFunc5"
        Me.btnFunc5.Size = New System.Drawing.Size(74, 58)
        Me.btnFunc5.TabIndex = 13
        Me.btnFunc5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFunc5.UseVisualStyleBackColor = False
        '
        'btnFunc4
        '
        Me.btnFunc4.BackColor = System.Drawing.Color.Cornsilk
        Me.btnFunc4.Location = New System.Drawing.Point(248, 15)
        Me.btnFunc4.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc4.Name = "btnFunc4"
        Me.btnFunc4.Size = New System.Drawing.Size(74, 58)
        Me.btnFunc4.TabIndex = 12
        Me.btnFunc4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFunc4.UseVisualStyleBackColor = False
        '
        'btnFunc3
        '
        Me.btnFunc3.BackColor = System.Drawing.Color.MistyRose
        Me.btnFunc3.Location = New System.Drawing.Point(170, 15)
        Me.btnFunc3.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc3.Name = "btnFunc3"
        Me.btnFunc3.Size = New System.Drawing.Size(74, 58)
        Me.btnFunc3.TabIndex = 11
        Me.btnFunc3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFunc3.UseVisualStyleBackColor = False
        '
        'btnFunc2
        '
        Me.btnFunc2.BackColor = System.Drawing.Color.LightCyan
        Me.btnFunc2.Location = New System.Drawing.Point(91, 15)
        Me.btnFunc2.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc2.Name = "btnFunc2"
        Me.btnFunc2.Size = New System.Drawing.Size(74, 58)
        Me.btnFunc2.TabIndex = 10
        Me.btnFunc2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFunc2.UseVisualStyleBackColor = False
        '
        'btnFunc1
        '
        Me.btnFunc1.BackColor = System.Drawing.Color.Beige
        Me.btnFunc1.Location = New System.Drawing.Point(11, 15)
        Me.btnFunc1.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFunc1.Name = "btnFunc1"
        Me.btnFunc1.Size = New System.Drawing.Size(74, 58)
        Me.btnFunc1.TabIndex = 9
        Me.btnFunc1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFunc1.UseVisualStyleBackColor = False
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 3
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.panKeyLayout.Controls.Add(Me.btnHelp, 2, 0)
        Me.panKeyLayout.Controls.Add(Me.btnOK, 1, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 407)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(461, 50)
        Me.panKeyLayout.TabIndex = 41
        '
        'frmMsgBox
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(461, 457)
        Me.Controls.Add(Me.panMsg)
        Me.Controls.Add(Me.panFkt)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "frmMsgBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MsgBox"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.mnuPopUp.ResumeLayout(False)
        Me.panMsg.ResumeLayout(False)
        Me.panMsg.PerformLayout()
        CType(Me.picMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panFkt.ResumeLayout(False)
        Me.grpFunction.ResumeLayout(False)
        Me.panKeyLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents panMsg As System.Windows.Forms.Panel
    Friend WithEvents lblPending As System.Windows.Forms.Label
    Friend WithEvents panFkt As System.Windows.Forms.Panel
    Friend WithEvents grpFunction As System.Windows.Forms.GroupBox
    Friend WithEvents btnFunc5 As System.Windows.Forms.Button
    Friend WithEvents btnFunc4 As System.Windows.Forms.Button
    Friend WithEvents btnFunc3 As System.Windows.Forms.Button
    Friend WithEvents btnFunc2 As System.Windows.Forms.Button
    Friend WithEvents btnFunc1 As System.Windows.Forms.Button
    Friend WithEvents mnuDetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDetail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopUpCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtMsg As System.Windows.Forms.TextBox
    Friend WithEvents picMsg As System.Windows.Forms.PictureBox
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
End Class
