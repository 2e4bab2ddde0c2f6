<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRegister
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRegister))
        Me.lblApp = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblCall = New System.Windows.Forms.Label
        Me.lblSystemID = New System.Windows.Forms.Label
        Me.txtSystem = New System.Windows.Forms.TextBox
        Me.lblRegister = New System.Windows.Forms.Label
        Me.txtRegister = New System.Windows.Forms.TextBox
        Me.btnRegister = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnCopyID = New System.Windows.Forms.Button
        Me.lblMail = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'lblApp
        '
        Me.lblApp.AutoSize = True
        Me.lblApp.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblApp.ForeColor = System.Drawing.Color.Crimson
        Me.lblApp.Location = New System.Drawing.Point(171, 13)
        Me.lblApp.Name = "lblApp"
        Me.lblApp.Size = New System.Drawing.Size(270, 25)
        Me.lblApp.TabIndex = 0
        Me.lblApp.Text = "Application not  registered!"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(196, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(221, 25)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "You can register now!"
        '
        'lblCall
        '
        Me.lblCall.AutoSize = True
        Me.lblCall.Location = New System.Drawing.Point(217, 63)
        Me.lblCall.Name = "lblCall"
        Me.lblCall.Size = New System.Drawing.Size(170, 17)
        Me.lblCall.TabIndex = 2
        Me.lblCall.Text = "Call +00 (0)0000 000-000"
        '
        'lblSystemID
        '
        Me.lblSystemID.AutoSize = True
        Me.lblSystemID.Location = New System.Drawing.Point(84, 100)
        Me.lblSystemID.Name = "lblSystemID"
        Me.lblSystemID.Size = New System.Drawing.Size(75, 17)
        Me.lblSystemID.TabIndex = 3
        Me.lblSystemID.Text = "System ID:"
        '
        'txtSystem
        '
        Me.txtSystem.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSystem.Location = New System.Drawing.Point(23, 198)
        Me.txtSystem.Multiline = True
        Me.txtSystem.Name = "txtSystem"
        Me.txtSystem.ReadOnly = True
        Me.txtSystem.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSystem.Size = New System.Drawing.Size(592, 214)
        Me.txtSystem.TabIndex = 4
        Me.txtSystem.TabStop = False
        Me.txtSystem.WordWrap = False
        '
        'lblRegister
        '
        Me.lblRegister.AutoSize = True
        Me.lblRegister.Location = New System.Drawing.Point(43, 155)
        Me.lblRegister.Name = "lblRegister"
        Me.lblRegister.Size = New System.Drawing.Size(116, 17)
        Me.lblRegister.TabIndex = 5
        Me.lblRegister.Text = "Registration Key:"
        '
        'txtRegister
        '
        Me.txtRegister.Location = New System.Drawing.Point(156, 155)
        Me.txtRegister.Name = "txtRegister"
        Me.txtRegister.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtRegister.Size = New System.Drawing.Size(321, 22)
        Me.txtRegister.TabIndex = 0
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(517, 149)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(79, 34)
        Me.btnRegister.TabIndex = 2
        Me.btnRegister.Text = "Register"
        Me.btnRegister.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 4000
        '
        'btnCopyID
        '
        Me.btnCopyID.Location = New System.Drawing.Point(517, 109)
        Me.btnCopyID.Name = "btnCopyID"
        Me.btnCopyID.Size = New System.Drawing.Size(79, 31)
        Me.btnCopyID.TabIndex = 1
        Me.btnCopyID.Text = "Copy ID"
        Me.btnCopyID.UseVisualStyleBackColor = True
        '
        'lblMail
        '
        Me.lblMail.AutoSize = True
        Me.lblMail.Location = New System.Drawing.Point(207, 80)
        Me.lblMail.Name = "lblMail"
        Me.lblMail.Size = New System.Drawing.Size(190, 17)
        Me.lblMail.TabIndex = 10
        Me.lblMail.TabStop = True
        Me.lblMail.Text = "registration@vendor.example"
        '
        'frmRegister
        '
        Me.AcceptButton = Me.btnRegister
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 434)
        Me.Controls.Add(Me.lblMail)
        Me.Controls.Add(Me.btnCopyID)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.txtRegister)
        Me.Controls.Add(Me.lblRegister)
        Me.Controls.Add(Me.txtSystem)
        Me.Controls.Add(Me.lblSystemID)
        Me.Controls.Add(Me.lblCall)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblApp)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRegister"
        Me.Text = "Registration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblApp As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCall As System.Windows.Forms.Label
    Friend WithEvents lblSystemID As System.Windows.Forms.Label
    Friend WithEvents txtSystem As System.Windows.Forms.TextBox
    Friend WithEvents lblRegister As System.Windows.Forms.Label
    Friend WithEvents txtRegister As System.Windows.Forms.TextBox
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnCopyID As System.Windows.Forms.Button
    Friend WithEvents lblMail As System.Windows.Forms.LinkLabel
End Class
