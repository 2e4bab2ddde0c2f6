<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditUser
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
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UsernameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditUser))
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UsernameTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.PasswordTextboxReplay = New System.Windows.Forms.TextBox()
        Me.PasswordLabelReplay = New System.Windows.Forms.Label()
        Me.lblMember = New System.Windows.Forms.Label()
        Me.LanguageTextBox = New System.Windows.Forms.TextBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.clbRights = New System.Windows.Forms.CheckedListBox()
        Me.MemberTextBox = New System.Windows.Forms.TextBox()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.chkHideSys = New System.Windows.Forms.CheckBox()
        Me.chkLockResize = New System.Windows.Forms.CheckBox()
        Me.chkAutoStart = New System.Windows.Forms.CheckBox()
        Me.cboUser = New System.Windows.Forms.ComboBox()
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.panPassword = New System.Windows.Forms.Panel()
        Me.panPasswordReplay = New System.Windows.Forms.Panel()
        Me.panMember = New System.Windows.Forms.Panel()
        Me.panLanguage = New System.Windows.Forms.Panel()
        Me.panGroup2 = New System.Windows.Forms.Panel()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panKeyLayout.SuspendLayout()
        Me.panPassword.SuspendLayout()
        Me.panPasswordReplay.SuspendLayout()
        Me.panMember.SuspendLayout()
        Me.panLanguage.SuspendLayout()
        Me.panGroup2.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Image = CType(resources.GetObject("LogoPictureBox.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.LogoPictureBox.Margin = New System.Windows.Forms.Padding(2)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(124, 161)
        Me.LogoPictureBox.TabIndex = 0
        Me.LogoPictureBox.TabStop = False
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Location = New System.Drawing.Point(129, 18)
        Me.UsernameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(165, 19)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "&User name"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Location = New System.Drawing.Point(0, 0)
        Me.PasswordLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(165, 19)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "&Password"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsernameTextBox
        '
        Me.UsernameTextBox.Location = New System.Drawing.Point(130, 36)
        Me.UsernameTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UsernameTextBox.Name = "UsernameTextBox"
        Me.UsernameTextBox.Size = New System.Drawing.Size(166, 20)
        Me.UsernameTextBox.TabIndex = 1
        Me.UsernameTextBox.TabStop = False
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(6, 20)
        Me.PasswordTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(160, 20)
        Me.PasswordTextBox.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(189, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(87, 38)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(280, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(89, 38)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        '
        'PasswordTextboxReplay
        '
        Me.PasswordTextboxReplay.Location = New System.Drawing.Point(7, 20)
        Me.PasswordTextboxReplay.Margin = New System.Windows.Forms.Padding(2)
        Me.PasswordTextboxReplay.Name = "PasswordTextboxReplay"
        Me.PasswordTextboxReplay.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextboxReplay.Size = New System.Drawing.Size(160, 20)
        Me.PasswordTextboxReplay.TabIndex = 2
        '
        'PasswordLabelReplay
        '
        Me.PasswordLabelReplay.Location = New System.Drawing.Point(0, -2)
        Me.PasswordLabelReplay.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PasswordLabelReplay.Name = "PasswordLabelReplay"
        Me.PasswordLabelReplay.Size = New System.Drawing.Size(165, 19)
        Me.PasswordLabelReplay.TabIndex = 6
        Me.PasswordLabelReplay.Text = "&Password Replay"
        Me.PasswordLabelReplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMember
        '
        Me.lblMember.Location = New System.Drawing.Point(-1, 3)
        Me.lblMember.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMember.Name = "lblMember"
        Me.lblMember.Size = New System.Drawing.Size(81, 19)
        Me.lblMember.TabIndex = 8
        Me.lblMember.Text = "&Member"
        Me.lblMember.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LanguageTextBox
        '
        Me.LanguageTextBox.Location = New System.Drawing.Point(91, 6)
        Me.LanguageTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.LanguageTextBox.Name = "LanguageTextBox"
        Me.LanguageTextBox.Size = New System.Drawing.Size(138, 20)
        Me.LanguageTextBox.TabIndex = 4
        Me.LanguageTextBox.TabStop = False
        Me.LanguageTextBox.Visible = False
        '
        'lblLanguage
        '
        Me.lblLanguage.Location = New System.Drawing.Point(-1, 6)
        Me.lblLanguage.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(59, 19)
        Me.lblLanguage.TabIndex = 10
        Me.lblLanguage.Text = "&Language"
        Me.lblLanguage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'clbRights
        '
        Me.clbRights.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.clbRights.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.clbRights.CheckOnClick = True
        Me.clbRights.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clbRights.FormattingEnabled = True
        Me.clbRights.Items.AddRange(New Object() {"Guest", "Supervisor", "Service ", "Chief staff", "Machine staff"})
        Me.clbRights.Location = New System.Drawing.Point(12, 27)
        Me.clbRights.Margin = New System.Windows.Forms.Padding(2)
        Me.clbRights.Name = "clbRights"
        Me.clbRights.Size = New System.Drawing.Size(182, 90)
        Me.clbRights.TabIndex = 3
        Me.clbRights.ThreeDCheckBoxes = True
        '
        'MemberTextBox
        '
        Me.MemberTextBox.Location = New System.Drawing.Point(115, 2)
        Me.MemberTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.MemberTextBox.Name = "MemberTextBox"
        Me.MemberTextBox.Size = New System.Drawing.Size(100, 20)
        Me.MemberTextBox.TabIndex = 14
        Me.MemberTextBox.TabStop = False
        Me.MemberTextBox.Visible = False
        '
        'cboLanguage
        '
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(7, 30)
        Me.cboLanguage.Margin = New System.Windows.Forms.Padding(2)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(222, 21)
        Me.cboLanguage.TabIndex = 4
        '
        'chkHideSys
        '
        Me.chkHideSys.AutoSize = True
        Me.chkHideSys.Location = New System.Drawing.Point(19, 202)
        Me.chkHideSys.Margin = New System.Windows.Forms.Padding(2)
        Me.chkHideSys.Name = "chkHideSys"
        Me.chkHideSys.Size = New System.Drawing.Size(85, 17)
        Me.chkHideSys.TabIndex = 16
        Me.chkHideSys.TabStop = False
        Me.chkHideSys.Text = "Hide System"
        Me.chkHideSys.UseVisualStyleBackColor = True
        '
        'chkLockResize
        '
        Me.chkLockResize.AutoSize = True
        Me.chkLockResize.Location = New System.Drawing.Point(19, 231)
        Me.chkLockResize.Margin = New System.Windows.Forms.Padding(2)
        Me.chkLockResize.Name = "chkLockResize"
        Me.chkLockResize.Size = New System.Drawing.Size(85, 17)
        Me.chkLockResize.TabIndex = 17
        Me.chkLockResize.TabStop = False
        Me.chkLockResize.Text = "Lock Resize"
        Me.chkLockResize.UseVisualStyleBackColor = True
        '
        'chkAutoStart
        '
        Me.chkAutoStart.AutoSize = True
        Me.chkAutoStart.Location = New System.Drawing.Point(6, 2)
        Me.chkAutoStart.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAutoStart.Name = "chkAutoStart"
        Me.chkAutoStart.Size = New System.Drawing.Size(104, 17)
        Me.chkAutoStart.TabIndex = 18
        Me.chkAutoStart.TabStop = False
        Me.chkAutoStart.Text = "Autostart On/Off"
        Me.chkAutoStart.ThreeState = True
        Me.chkAutoStart.UseVisualStyleBackColor = True
        '
        'cboUser
        '
        Me.cboUser.FormattingEnabled = True
        Me.cboUser.Location = New System.Drawing.Point(130, 36)
        Me.cboUser.Margin = New System.Windows.Forms.Padding(2)
        Me.cboUser.Name = "cboUser"
        Me.cboUser.Size = New System.Drawing.Size(228, 21)
        Me.cboUser.TabIndex = 19
        '
        'panKeyLayout
        '
        Me.panKeyLayout.BackColor = System.Drawing.SystemColors.Control
        Me.panKeyLayout.ColumnCount = 3
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.panKeyLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.panKeyLayout.Controls.Add(Me.btnOK, 1, 0)
        Me.panKeyLayout.Controls.Add(Me.btnCancel, 2, 0)
        Me.panKeyLayout.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 375)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(375, 50)
        Me.panKeyLayout.TabIndex = 42
        '
        'panPassword
        '
        Me.panPassword.Controls.Add(Me.PasswordLabel)
        Me.panPassword.Controls.Add(Me.PasswordTextBox)
        Me.panPassword.Controls.Add(Me.chkAutoStart)
        Me.panPassword.Location = New System.Drawing.Point(130, 62)
        Me.panPassword.Name = "panPassword"
        Me.panPassword.Size = New System.Drawing.Size(239, 42)
        Me.panPassword.TabIndex = 43
        '
        'panPasswordReplay
        '
        Me.panPasswordReplay.Controls.Add(Me.PasswordLabelReplay)
        Me.panPasswordReplay.Controls.Add(Me.PasswordTextboxReplay)
        Me.panPasswordReplay.Location = New System.Drawing.Point(130, 112)
        Me.panPasswordReplay.Name = "panPasswordReplay"
        Me.panPasswordReplay.Size = New System.Drawing.Size(240, 49)
        Me.panPasswordReplay.TabIndex = 44
        '
        'panMember
        '
        Me.panMember.Controls.Add(Me.lblMember)
        Me.panMember.Controls.Add(Me.MemberTextBox)
        Me.panMember.Location = New System.Drawing.Point(6, 0)
        Me.panMember.Name = "panMember"
        Me.panMember.Size = New System.Drawing.Size(240, 24)
        Me.panMember.TabIndex = 45
        '
        'panLanguage
        '
        Me.panLanguage.Controls.Add(Me.lblLanguage)
        Me.panLanguage.Controls.Add(Me.LanguageTextBox)
        Me.panLanguage.Controls.Add(Me.cboLanguage)
        Me.panLanguage.Location = New System.Drawing.Point(6, 122)
        Me.panLanguage.Name = "panLanguage"
        Me.panLanguage.Size = New System.Drawing.Size(240, 60)
        Me.panLanguage.TabIndex = 46
        '
        'panGroup2
        '
        Me.panGroup2.Controls.Add(Me.clbRights)
        Me.panGroup2.Controls.Add(Me.panLanguage)
        Me.panGroup2.Controls.Add(Me.panMember)
        Me.panGroup2.Location = New System.Drawing.Point(124, 167)
        Me.panGroup2.Name = "panGroup2"
        Me.panGroup2.Size = New System.Drawing.Size(251, 185)
        Me.panGroup2.TabIndex = 47
        '
        'frmEditUser
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(375, 425)
        Me.Controls.Add(Me.panGroup2)
        Me.Controls.Add(Me.panPasswordReplay)
        Me.Controls.Add(Me.panPassword)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.cboUser)
        Me.Controls.Add(Me.chkLockResize)
        Me.Controls.Add(Me.chkHideSys)
        Me.Controls.Add(Me.UsernameTextBox)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditUser"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "User"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panKeyLayout.ResumeLayout(False)
        Me.panPassword.ResumeLayout(False)
        Me.panPassword.PerformLayout()
        Me.panPasswordReplay.ResumeLayout(False)
        Me.panPasswordReplay.PerformLayout()
        Me.panMember.ResumeLayout(False)
        Me.panMember.PerformLayout()
        Me.panLanguage.ResumeLayout(False)
        Me.panLanguage.PerformLayout()
        Me.panGroup2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PasswordTextboxReplay As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabelReplay As System.Windows.Forms.Label
    Friend WithEvents lblMember As System.Windows.Forms.Label
    Friend WithEvents LanguageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents clbRights As System.Windows.Forms.CheckedListBox
    Friend WithEvents MemberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents chkHideSys As System.Windows.Forms.CheckBox
    Friend WithEvents chkLockResize As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents cboUser As System.Windows.Forms.ComboBox
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panPassword As System.Windows.Forms.Panel
    Friend WithEvents panPasswordReplay As System.Windows.Forms.Panel
    Friend WithEvents panMember As System.Windows.Forms.Panel
    Friend WithEvents panLanguage As System.Windows.Forms.Panel
    Friend WithEvents panGroup2 As System.Windows.Forms.Panel
End Class
