Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyResourceInputBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyResourceInputBox))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Copy_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.pbGetFileName = New System.Windows.Forms.PictureBox()
        Me.cmbLabel0 = New System.Windows.Forms.ComboBox()
        Me.cmbLabel2 = New System.Windows.Forms.ComboBox()
        Me.cmbLabel3 = New System.Windows.Forms.ComboBox()
        Me.cmbLabel1 = New System.Windows.Forms.ComboBox()
        Me.cmbLabel4 = New System.Windows.Forms.ComboBox()
        Me.cmbGetParameter = New System.Windows.Forms.ComboBox()
        Me.cmbLabel5 = New System.Windows.Forms.ComboBox()
        Me.MyLblLabel5 = New valroLix.MyTempLabel()
        Me.MyLblLabel4 = New valroLix.MyTempLabel()
        Me.MyLblLabel3 = New valroLix.MyTempLabel()
        Me.MyLblLabel2 = New valroLix.MyTempLabel()
        Me.MyLblLabel1 = New valroLix.MyTempLabel()
        Me.MyLblLabel0 = New valroLix.MyTempLabel()
        Me.MyLblCaption = New valroLix.MyTempLabel()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pbGetFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.Controls.Add(Me.Copy_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 292)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(554, 50)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Copy_Button
        '
        Me.Copy_Button.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Copy_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Copy_Button.Location = New System.Drawing.Point(189, 7)
        Me.Copy_Button.Name = "Copy_Button"
        Me.Copy_Button.Size = New System.Drawing.Size(176, 36)
        Me.Copy_Button.TabIndex = 14
        Me.Copy_Button.Text = "Kopie"
        Me.Copy_Button.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.Location = New System.Drawing.Point(7, 7)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(176, 36)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(371, 7)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(176, 36)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'pbGetFileName
        '
        Me.pbGetFileName.BackColor = System.Drawing.Color.Transparent
        Me.pbGetFileName.Image = CType(resources.GetObject("pbGetFileName.Image"), System.Drawing.Image)
        Me.pbGetFileName.Location = New System.Drawing.Point(509, 60)
        Me.pbGetFileName.Name = "pbGetFileName"
        Me.pbGetFileName.Size = New System.Drawing.Size(32, 32)
        Me.pbGetFileName.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbGetFileName.TabIndex = 6
        Me.pbGetFileName.TabStop = False
        '
        'cmbLabel0
        '
        Me.cmbLabel0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel0.FormattingEnabled = True
        Me.cmbLabel0.Location = New System.Drawing.Point(128, 60)
        Me.cmbLabel0.Name = "cmbLabel0"
        Me.cmbLabel0.Size = New System.Drawing.Size(356, 21)
        Me.cmbLabel0.TabIndex = 11
        '
        'cmbLabel2
        '
        Me.cmbLabel2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel2.FormattingEnabled = True
        Me.cmbLabel2.Location = New System.Drawing.Point(128, 140)
        Me.cmbLabel2.Name = "cmbLabel2"
        Me.cmbLabel2.Size = New System.Drawing.Size(355, 21)
        Me.cmbLabel2.TabIndex = 13
        '
        'cmbLabel3
        '
        Me.cmbLabel3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel3.FormattingEnabled = True
        Me.cmbLabel3.Location = New System.Drawing.Point(128, 180)
        Me.cmbLabel3.Name = "cmbLabel3"
        Me.cmbLabel3.Size = New System.Drawing.Size(356, 21)
        Me.cmbLabel3.TabIndex = 14
        '
        'cmbLabel1
        '
        Me.cmbLabel1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel1.FormattingEnabled = True
        Me.cmbLabel1.Location = New System.Drawing.Point(128, 100)
        Me.cmbLabel1.Name = "cmbLabel1"
        Me.cmbLabel1.Size = New System.Drawing.Size(356, 21)
        Me.cmbLabel1.TabIndex = 12
        '
        'cmbLabel4
        '
        Me.cmbLabel4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel4.FormattingEnabled = True
        Me.cmbLabel4.Location = New System.Drawing.Point(128, 220)
        Me.cmbLabel4.Name = "cmbLabel4"
        Me.cmbLabel4.Size = New System.Drawing.Size(80, 21)
        Me.cmbLabel4.TabIndex = 15
        '
        'cmbGetParameter
        '
        Me.cmbGetParameter.FormattingEnabled = True
        Me.cmbGetParameter.Location = New System.Drawing.Point(128, 140)
        Me.cmbGetParameter.Name = "cmbGetParameter"
        Me.cmbGetParameter.Size = New System.Drawing.Size(372, 21)
        Me.cmbGetParameter.TabIndex = 16
        '
        'cmbLabel5
        '
        Me.cmbLabel5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel5.FormattingEnabled = True
        Me.cmbLabel5.Location = New System.Drawing.Point(128, 260)
        Me.cmbLabel5.Name = "cmbLabel5"
        Me.cmbLabel5.Size = New System.Drawing.Size(237, 21)
        Me.cmbLabel5.TabIndex = 23
        '
        'MyLblLabel5
        '
        Me.MyLblLabel5.AutoSize = True
        Me.MyLblLabel5.Location = New System.Drawing.Point(17, 263)
        Me.MyLblLabel5.Name = "MyLblLabel5"
        Me.MyLblLabel5.Size = New System.Drawing.Size(34, 13)
        Me.MyLblLabel5.TabIndex = 24
        Me.MyLblLabel5.Text = "Ident:"
        Me.MyLblLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyLblLabel4
        '
        Me.MyLblLabel4.AutoSize = True
        Me.MyLblLabel4.Location = New System.Drawing.Point(15, 223)
        Me.MyLblLabel4.Name = "MyLblLabel4"
        Me.MyLblLabel4.Size = New System.Drawing.Size(56, 13)
        Me.MyLblLabel4.TabIndex = 22
        Me.MyLblLabel4.Text = "Extension:"
        Me.MyLblLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyLblLabel3
        '
        Me.MyLblLabel3.AutoSize = True
        Me.MyLblLabel3.Location = New System.Drawing.Point(15, 183)
        Me.MyLblLabel3.Name = "MyLblLabel3"
        Me.MyLblLabel3.Size = New System.Drawing.Size(28, 13)
        Me.MyLblLabel3.TabIndex = 21
        Me.MyLblLabel3.Text = "Typ:"
        Me.MyLblLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyLblLabel2
        '
        Me.MyLblLabel2.AutoSize = True
        Me.MyLblLabel2.Location = New System.Drawing.Point(15, 143)
        Me.MyLblLabel2.Name = "MyLblLabel2"
        Me.MyLblLabel2.Size = New System.Drawing.Size(58, 13)
        Me.MyLblLabel2.TabIndex = 20
        Me.MyLblLabel2.Text = "Parameter:"
        Me.MyLblLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyLblLabel1
        '
        Me.MyLblLabel1.AutoSize = True
        Me.MyLblLabel1.Location = New System.Drawing.Point(15, 103)
        Me.MyLblLabel1.Name = "MyLblLabel1"
        Me.MyLblLabel1.Size = New System.Drawing.Size(75, 13)
        Me.MyLblLabel1.TabIndex = 19
        Me.MyLblLabel1.Text = "Beschreibung:"
        Me.MyLblLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyLblLabel0
        '
        Me.MyLblLabel0.AutoSize = True
        Me.MyLblLabel0.Location = New System.Drawing.Point(15, 63)
        Me.MyLblLabel0.Name = "MyLblLabel0"
        Me.MyLblLabel0.Size = New System.Drawing.Size(42, 13)
        Me.MyLblLabel0.TabIndex = 18
        Me.MyLblLabel0.Text = "Gruppe"
        Me.MyLblLabel0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyLblCaption
        '
        Me.MyLblCaption.AutoSize = True
        Me.MyLblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyLblCaption.Location = New System.Drawing.Point(12, 22)
        Me.MyLblCaption.Name = "MyLblCaption"
        Me.MyLblCaption.Size = New System.Drawing.Size(72, 16)
        Me.MyLblCaption.TabIndex = 17
        Me.MyLblCaption.Text = "MyCaption"
        '
        'MyResourceInputBox
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(554, 342)
        Me.Controls.Add(Me.MyLblLabel5)
        Me.Controls.Add(Me.cmbLabel5)
        Me.Controls.Add(Me.MyLblLabel4)
        Me.Controls.Add(Me.MyLblLabel3)
        Me.Controls.Add(Me.MyLblLabel2)
        Me.Controls.Add(Me.MyLblLabel1)
        Me.Controls.Add(Me.MyLblLabel0)
        Me.Controls.Add(Me.MyLblCaption)
        Me.Controls.Add(Me.cmbLabel4)
        Me.Controls.Add(Me.cmbLabel1)
        Me.Controls.Add(Me.cmbLabel3)
        Me.Controls.Add(Me.cmbLabel2)
        Me.Controls.Add(Me.cmbLabel0)
        Me.Controls.Add(Me.pbGetFileName)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.cmbGetParameter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyResourceInputBox"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MyInputBox"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.pbGetFileName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents pbGetFileName As System.Windows.Forms.PictureBox
    Friend WithEvents cmbLabel0 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLabel2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLabel3 As System.Windows.Forms.ComboBox
    Friend WithEvents Copy_Button As System.Windows.Forms.Button
    Friend WithEvents cmbLabel1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLabel4 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGetParameter As System.Windows.Forms.ComboBox
    Friend WithEvents MyLblCaption As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel0 As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel1 As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel2 As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel3 As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel4 As valroLix.MyTempLabel
    Friend WithEvents cmbLabel5 As System.Windows.Forms.ComboBox
    Friend WithEvents MyLblLabel5 As valroLix.MyTempLabel

End Class
