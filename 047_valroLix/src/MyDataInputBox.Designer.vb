<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyDataInputBox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyDataInputBox))
        Me.cmbLabel2 = New System.Windows.Forms.ComboBox
        Me.cmbLabel1 = New System.Windows.Forms.ComboBox
        Me.cmbLabel0 = New System.Windows.Forms.ComboBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.MyLblLabel2 = New valroLix.MyTempLabel
        Me.MyLblLabel1 = New valroLix.MyTempLabel
        Me.MyLblLabel0 = New valroLix.MyTempLabel
        Me.MyLblCaption = New valroLix.MyTempLabel
        Me.MyLblLabel3 = New valroLix.MyTempLabel
        Me.cmbLabel3 = New System.Windows.Forms.ComboBox
        Me.gridSelectList = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.gridSelectList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbLabel2
        '
        Me.cmbLabel2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel2.FormattingEnabled = True
        Me.cmbLabel2.ItemHeight = 13
        Me.cmbLabel2.Location = New System.Drawing.Point(110, 121)
        Me.cmbLabel2.Name = "cmbLabel2"
        Me.cmbLabel2.Size = New System.Drawing.Size(356, 21)
        Me.cmbLabel2.TabIndex = 2
        '
        'cmbLabel1
        '
        Me.cmbLabel1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel1.FormattingEnabled = True
        Me.cmbLabel1.ItemHeight = 13
        Me.cmbLabel1.Location = New System.Drawing.Point(110, 86)
        Me.cmbLabel1.Name = "cmbLabel1"
        Me.cmbLabel1.Size = New System.Drawing.Size(356, 21)
        Me.cmbLabel1.TabIndex = 1
        '
        'cmbLabel0
        '
        Me.cmbLabel0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel0.FormattingEnabled = True
        Me.cmbLabel0.ItemHeight = 13
        Me.cmbLabel0.Location = New System.Drawing.Point(110, 46)
        Me.cmbLabel0.Name = "cmbLabel0"
        Me.cmbLabel0.Size = New System.Drawing.Size(356, 21)
        Me.cmbLabel0.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 194)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(485, 50)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel_Button.Location = New System.Drawing.Point(364, 7)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(114, 36)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK_Button.Location = New System.Drawing.Point(245, 7)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(113, 36)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'MyLblLabel2
        '
        Me.MyLblLabel2.AutoSize = True
        Me.MyLblLabel2.Location = New System.Drawing.Point(19, 124)
        Me.MyLblLabel2.Name = "MyLblLabel2"
        Me.MyLblLabel2.Size = New System.Drawing.Size(0, 13)
        Me.MyLblLabel2.TabIndex = 7
        '
        'MyLblLabel1
        '
        Me.MyLblLabel1.AutoSize = True
        Me.MyLblLabel1.Location = New System.Drawing.Point(19, 89)
        Me.MyLblLabel1.Name = "MyLblLabel1"
        Me.MyLblLabel1.Size = New System.Drawing.Size(0, 13)
        Me.MyLblLabel1.TabIndex = 6
        '
        'MyLblLabel0
        '
        Me.MyLblLabel0.AutoSize = True
        Me.MyLblLabel0.Location = New System.Drawing.Point(19, 49)
        Me.MyLblLabel0.Name = "MyLblLabel0"
        Me.MyLblLabel0.Size = New System.Drawing.Size(0, 13)
        Me.MyLblLabel0.TabIndex = 5
        '
        'MyLblCaption
        '
        Me.MyLblCaption.AutoSize = True
        Me.MyLblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyLblCaption.Location = New System.Drawing.Point(14, 14)
        Me.MyLblCaption.Name = "MyLblCaption"
        Me.MyLblCaption.Size = New System.Drawing.Size(54, 16)
        Me.MyLblCaption.TabIndex = 4
        Me.MyLblCaption.Text = "Caption"
        '
        'MyLblLabel3
        '
        Me.MyLblLabel3.AutoSize = True
        Me.MyLblLabel3.Location = New System.Drawing.Point(19, 159)
        Me.MyLblLabel3.Name = "MyLblLabel3"
        Me.MyLblLabel3.Size = New System.Drawing.Size(0, 13)
        Me.MyLblLabel3.TabIndex = 9
        '
        'cmbLabel3
        '
        Me.cmbLabel3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbLabel3.FormattingEnabled = True
        Me.cmbLabel3.ItemHeight = 13
        Me.cmbLabel3.Location = New System.Drawing.Point(110, 156)
        Me.cmbLabel3.Name = "cmbLabel3"
        Me.cmbLabel3.Size = New System.Drawing.Size(356, 21)
        Me.cmbLabel3.TabIndex = 3
        '
        'gridSelectList
        '
        Me.gridSelectList.AllowColMove = False
        Me.gridSelectList.AllowColSelect = False
        Me.gridSelectList.AllowFilter = False
        Me.gridSelectList.AllowSort = False
        Me.gridSelectList.AllowUpdate = False
        Me.gridSelectList.AllowUpdateOnBlur = False
        Me.gridSelectList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridSelectList.CaptionHeight = 20
        Me.gridSelectList.EditDropDown = False
        Me.gridSelectList.EmptyRows = True
        Me.gridSelectList.ExtendRightColumn = True
        Me.gridSelectList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridSelectList.GroupByCaption = "Drag a column header here to group by that column"
        Me.gridSelectList.Images.Add(CType(resources.GetObject("gridSelectList.Images"), System.Drawing.Image))
        Me.gridSelectList.Location = New System.Drawing.Point(110, 46)
        Me.gridSelectList.Margin = New System.Windows.Forms.Padding(2)
        Me.gridSelectList.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridSelectList.Name = "gridSelectList"
        Me.gridSelectList.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridSelectList.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridSelectList.PreviewInfo.ZoomFactor = 75
        Me.gridSelectList.PrintInfo.MeasurementDevice = C1.Win.C1TrueDBGrid.PrintInfo.MeasurementDeviceEnum.Screen
        Me.gridSelectList.PrintInfo.MeasurementPrinterName = Nothing
        Me.gridSelectList.PrintInfo.PageSettings = CType(resources.GetObject("gridSelectList.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridSelectList.RecordSelectorWidth = 16
        Me.gridSelectList.RowHeight = 15
        Me.gridSelectList.Size = New System.Drawing.Size(184, 41)
        Me.gridSelectList.TabIndex = 8
        Me.gridSelectList.Text = "C1TrueDBGrid1"
        Me.gridSelectList.UseCompatibleTextRendering = False
        Me.gridSelectList.Visible = False
        Me.gridSelectList.PropBag = resources.GetString("gridSelectList.PropBag")
        '
        'MyDataInputBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(485, 244)
        Me.Controls.Add(Me.gridSelectList)
        Me.Controls.Add(Me.MyLblLabel3)
        Me.Controls.Add(Me.MyLblLabel2)
        Me.Controls.Add(Me.MyLblLabel1)
        Me.Controls.Add(Me.MyLblLabel0)
        Me.Controls.Add(Me.MyLblCaption)
        Me.Controls.Add(Me.cmbLabel3)
        Me.Controls.Add(Me.cmbLabel2)
        Me.Controls.Add(Me.cmbLabel1)
        Me.Controls.Add(Me.cmbLabel0)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyDataInputBox"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MyDataInputBox"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.gridSelectList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MyLblLabel3 As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel2 As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel1 As valroLix.MyTempLabel
    Friend WithEvents MyLblLabel0 As valroLix.MyTempLabel
    Friend WithEvents MyLblCaption As valroLix.MyTempLabel
    Public WithEvents cmbLabel3 As System.Windows.Forms.ComboBox
    Public WithEvents cmbLabel2 As System.Windows.Forms.ComboBox
    Public WithEvents cmbLabel1 As System.Windows.Forms.ComboBox
    Public WithEvents cmbLabel0 As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Public WithEvents gridSelectList As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
