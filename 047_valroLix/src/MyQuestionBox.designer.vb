<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyQuestionBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyQuestionBox))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Yes_Button = New System.Windows.Forms.Button()
        Me.No_Button = New System.Windows.Forms.Button()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.tmrToDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.MyLblCaption = New valroLix.MyTempLabel()
        Me.picInfotext = New System.Windows.Forms.PictureBox()
        Me.picQuestionmark = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.picInfotext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picQuestionmark, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Yes_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.No_Button, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 112)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(464, 50)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(311, 7)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(146, 36)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'Yes_Button
        '
        Me.Yes_Button.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Yes_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Yes_Button.Location = New System.Drawing.Point(7, 7)
        Me.Yes_Button.Name = "Yes_Button"
        Me.Yes_Button.Size = New System.Drawing.Size(146, 36)
        Me.Yes_Button.TabIndex = 0
        Me.Yes_Button.Text = "Ja"
        '
        'No_Button
        '
        Me.No_Button.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.No_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.No_Button.Location = New System.Drawing.Point(159, 7)
        Me.No_Button.Name = "No_Button"
        Me.No_Button.Size = New System.Drawing.Size(146, 36)
        Me.No_Button.TabIndex = 14
        Me.No_Button.Text = "Nein"
        Me.No_Button.UseVisualStyleBackColor = True
        '
        'pnlOptions
        '
        Me.pnlOptions.AutoSize = True
        Me.pnlOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlOptions.Location = New System.Drawing.Point(75, 50)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(46, 22)
        Me.pnlOptions.TabIndex = 6
        '
        'tmrToDisplay
        '
        Me.tmrToDisplay.Interval = 1000
        '
        'MyLblCaption
        '
        Me.MyLblCaption.AutoSize = True
        Me.MyLblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyLblCaption.Location = New System.Drawing.Point(70, 21)
        Me.MyLblCaption.Name = "MyLblCaption"
        Me.MyLblCaption.Size = New System.Drawing.Size(59, 18)
        Me.MyLblCaption.TabIndex = 7
        Me.MyLblCaption.Text = "Caption"
        '
        'picInfotext
        '
        Me.picInfotext.Image = CType(resources.GetObject("picInfotext.Image"), System.Drawing.Image)
        Me.picInfotext.InitialImage = CType(resources.GetObject("picInfotext.InitialImage"), System.Drawing.Image)
        Me.picInfotext.Location = New System.Drawing.Point(12, 12)
        Me.picInfotext.Name = "picInfotext"
        Me.picInfotext.Size = New System.Drawing.Size(41, 40)
        Me.picInfotext.TabIndex = 8
        Me.picInfotext.TabStop = False
        Me.picInfotext.Visible = False
        '
        'picQuestionmark
        '
        Me.picQuestionmark.Image = CType(resources.GetObject("picQuestionmark.Image"), System.Drawing.Image)
        Me.picQuestionmark.InitialImage = CType(resources.GetObject("picQuestionmark.InitialImage"), System.Drawing.Image)
        Me.picQuestionmark.Location = New System.Drawing.Point(12, 12)
        Me.picQuestionmark.Name = "picQuestionmark"
        Me.picQuestionmark.Size = New System.Drawing.Size(41, 40)
        Me.picQuestionmark.TabIndex = 1
        Me.picQuestionmark.TabStop = False
        '
        'MyQuestionBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(464, 162)
        Me.Controls.Add(Me.picInfotext)
        Me.Controls.Add(Me.MyLblCaption)
        Me.Controls.Add(Me.pnlOptions)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.picQuestionmark)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(50, 200)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyQuestionBox"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MyQuestionBox"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.picInfotext, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picQuestionmark, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picQuestionmark As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents No_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Yes_Button As System.Windows.Forms.Button
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents MyLblCaption As MyTempLabel
    Friend WithEvents picInfotext As System.Windows.Forms.PictureBox
    Friend WithEvents tmrToDisplay As System.Windows.Forms.Timer
End Class
