<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditUserRights
#Region "Windows Form Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditUserRights))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.clbRights = New System.Windows.Forms.CheckedListBox
        Me.btnDel = New System.Windows.Forms.Button
        Me.chkInvisible = New System.Windows.Forms.CheckBox
        Me.lblRest = New System.Windows.Forms.Label
        Me.txtPlcVar = New System.Windows.Forms.TextBox
        Me.lblPlcVar = New System.Windows.Forms.Label
        Me.chkSetToAll = New System.Windows.Forms.CheckBox
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel
        Me.panPlcVar = New System.Windows.Forms.Panel
        Me.panKeyLayout.SuspendLayout()
        Me.panPlcVar.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(297, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 38)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(200, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(93, 38)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'clbRights
        '
        Me.clbRights.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.clbRights.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.clbRights.CheckOnClick = True
        Me.clbRights.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clbRights.FormattingEnabled = True
        Me.clbRights.Items.AddRange(New Object() {"Invisible", "No Rights", "Supervisor", "Service ", "Chief staff", "Machine staff", "Guest"})
        Me.clbRights.Location = New System.Drawing.Point(98, 44)
        Me.clbRights.Margin = New System.Windows.Forms.Padding(0)
        Me.clbRights.Name = "clbRights"
        Me.clbRights.Size = New System.Drawing.Size(169, 126)
        Me.clbRights.TabIndex = 6
        Me.clbRights.TabStop = False
        Me.clbRights.ThreeDCheckBoxes = True
        '
        'btnDel
        '
        Me.btnDel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDel.Location = New System.Drawing.Point(103, 6)
        Me.btnDel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(93, 38)
        Me.btnDel.TabIndex = 2
        Me.btnDel.Text = "Delete"
        Me.btnDel.UseVisualStyleBackColor = True
        '
        'chkInvisible
        '
        Me.chkInvisible.AutoSize = True
        Me.chkInvisible.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.chkInvisible.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkInvisible.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkInvisible.Location = New System.Drawing.Point(98, 18)
        Me.chkInvisible.Margin = New System.Windows.Forms.Padding(1)
        Me.chkInvisible.Name = "chkInvisible"
        Me.chkInvisible.Size = New System.Drawing.Size(92, 22)
        Me.chkInvisible.TabIndex = 8
        Me.chkInvisible.TabStop = False
        Me.chkInvisible.Text = "Invisible"
        Me.chkInvisible.UseVisualStyleBackColor = False
        '
        'lblRest
        '
        Me.lblRest.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRest.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblRest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRest.Location = New System.Drawing.Point(0, 211)
        Me.lblRest.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRest.Name = "lblRest"
        Me.lblRest.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRest.Size = New System.Drawing.Size(398, 17)
        Me.lblRest.TabIndex = 9
        '
        'txtPlcVar
        '
        Me.txtPlcVar.Location = New System.Drawing.Point(98, 5)
        Me.txtPlcVar.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPlcVar.Name = "txtPlcVar"
        Me.txtPlcVar.Size = New System.Drawing.Size(294, 20)
        Me.txtPlcVar.TabIndex = 11
        '
        'lblPlcVar
        '
        Me.lblPlcVar.AutoSize = True
        Me.lblPlcVar.Location = New System.Drawing.Point(3, 8)
        Me.lblPlcVar.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPlcVar.Name = "lblPlcVar"
        Me.lblPlcVar.Size = New System.Drawing.Size(91, 13)
        Me.lblPlcVar.TabIndex = 10
        Me.lblPlcVar.Text = "PLC-Var Enabled:"
        Me.lblPlcVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkSetToAll
        '
        Me.chkSetToAll.AutoSize = True
        Me.chkSetToAll.BackColor = System.Drawing.Color.Transparent
        Me.chkSetToAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetToAll.Location = New System.Drawing.Point(288, 18)
        Me.chkSetToAll.Name = "chkSetToAll"
        Me.chkSetToAll.Size = New System.Drawing.Size(88, 21)
        Me.chkSetToAll.TabIndex = 12
        Me.chkSetToAll.Text = "SetToAll"
        Me.chkSetToAll.UseVisualStyleBackColor = False
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 4
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.Controls.Add(Me.btnDel, 1, 0)
        Me.panKeyLayout.Controls.Add(Me.btnOK, 2, 0)
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 3, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 228)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(398, 50)
        Me.panKeyLayout.TabIndex = 41
        '
        'panPlcVar
        '
        Me.panPlcVar.Controls.Add(Me.txtPlcVar)
        Me.panPlcVar.Controls.Add(Me.lblPlcVar)
        Me.panPlcVar.Location = New System.Drawing.Point(0, 173)
        Me.panPlcVar.Name = "panPlcVar"
        Me.panPlcVar.Size = New System.Drawing.Size(398, 31)
        Me.panPlcVar.TabIndex = 42
        '
        'frmEditUserRights
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(398, 278)
        Me.Controls.Add(Me.lblRest)
        Me.Controls.Add(Me.panPlcVar)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.chkSetToAll)
        Me.Controls.Add(Me.chkInvisible)
        Me.Controls.Add(Me.clbRights)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditUserRights"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit UserRights"
        Me.panKeyLayout.ResumeLayout(False)
        Me.panPlcVar.ResumeLayout(False)
        Me.panPlcVar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents clbRights As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents chkInvisible As System.Windows.Forms.CheckBox
    Friend WithEvents lblRest As System.Windows.Forms.Label
    Friend WithEvents txtPlcVar As System.Windows.Forms.TextBox
    Friend WithEvents lblPlcVar As System.Windows.Forms.Label
    Friend WithEvents chkSetToAll As System.Windows.Forms.CheckBox
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panPlcVar As System.Windows.Forms.Panel
#End Region 
End Class
