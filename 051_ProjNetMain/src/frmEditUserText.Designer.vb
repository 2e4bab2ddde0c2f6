<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditUserText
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditUserText))
        Me.txtPLCVar = New System.Windows.Forms.TextBox
        Me.lblPLCVar = New System.Windows.Forms.Label
        Me.txtUserText = New System.Windows.Forms.TextBox
        Me.lblUserText = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.txtFontSize = New System.Windows.Forms.TextBox
        Me.lblFontSize = New System.Windows.Forms.Label
        Me.lblMaxProd = New System.Windows.Forms.Label
        Me.txtMaxProp = New System.Windows.Forms.TextBox
        Me.cboLanguage = New System.Windows.Forms.ComboBox
        Me.lblTranslate = New System.Windows.Forms.Label
        Me.txtTranslate = New System.Windows.Forms.TextBox
        Me.btnSetTranslation = New System.Windows.Forms.Button
        Me.chkCellTranslation = New System.Windows.Forms.CheckBox
        Me.cboAlignCol = New System.Windows.Forms.ComboBox
        Me.lblAlignCol = New System.Windows.Forms.Label
        Me.lblWrap = New System.Windows.Forms.Label
        Me.cboWrap = New System.Windows.Forms.ComboBox
        Me.lblTrimming = New System.Windows.Forms.Label
        Me.cboTrimming = New System.Windows.Forms.ComboBox
        Me.panTranslate = New System.Windows.Forms.Panel
        Me.lblDisplformat = New System.Windows.Forms.Label
        Me.cboDisplformat = New System.Windows.Forms.ComboBox
        Me.panAlignCol = New System.Windows.Forms.Panel
        Me.panWrap = New System.Windows.Forms.Panel
        Me.panTrimming = New System.Windows.Forms.Panel
        Me.panDisplformat = New System.Windows.Forms.Panel
        Me.panMaxProp = New System.Windows.Forms.Panel
        Me.panKeyLayout = New System.Windows.Forms.TableLayoutPanel
        Me.panPlcVar = New System.Windows.Forms.Panel
        Me.panFont = New System.Windows.Forms.Panel
        Me.panTranslate.SuspendLayout()
        Me.panAlignCol.SuspendLayout()
        Me.panWrap.SuspendLayout()
        Me.panTrimming.SuspendLayout()
        Me.panDisplformat.SuspendLayout()
        Me.panMaxProp.SuspendLayout()
        Me.panKeyLayout.SuspendLayout()
        Me.panPlcVar.SuspendLayout()
        Me.panFont.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPLCVar
        '
        Me.txtPLCVar.Location = New System.Drawing.Point(101, 5)
        Me.txtPLCVar.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPLCVar.Name = "txtPLCVar"
        Me.txtPLCVar.Size = New System.Drawing.Size(183, 20)
        Me.txtPLCVar.TabIndex = 12
        '
        'lblPLCVar
        '
        Me.lblPLCVar.AutoSize = True
        Me.lblPLCVar.Location = New System.Drawing.Point(20, 8)
        Me.lblPLCVar.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPLCVar.Name = "lblPLCVar"
        Me.lblPLCVar.Size = New System.Drawing.Size(71, 13)
        Me.lblPLCVar.TabIndex = 11
        Me.lblPLCVar.Text = "PLC-Variable:"
        Me.lblPLCVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUserText
        '
        Me.txtUserText.Location = New System.Drawing.Point(111, 24)
        Me.txtUserText.Margin = New System.Windows.Forms.Padding(2)
        Me.txtUserText.Multiline = True
        Me.txtUserText.Name = "txtUserText"
        Me.txtUserText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtUserText.Size = New System.Drawing.Size(317, 38)
        Me.txtUserText.TabIndex = 14
        '
        'lblUserText
        '
        Me.lblUserText.AutoSize = True
        Me.lblUserText.Location = New System.Drawing.Point(18, 27)
        Me.lblUserText.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblUserText.Name = "lblUserText"
        Me.lblUserText.Size = New System.Drawing.Size(71, 13)
        Me.lblUserText.TabIndex = 13
        Me.lblUserText.Text = "German Text:"
        Me.lblUserText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.Location = New System.Drawing.Point(330, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 38)
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOK.Location = New System.Drawing.Point(222, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(104, 38)
        Me.btnOK.TabIndex = 15
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtFontSize
        '
        Me.txtFontSize.Location = New System.Drawing.Point(101, 5)
        Me.txtFontSize.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFontSize.Name = "txtFontSize"
        Me.txtFontSize.Size = New System.Drawing.Size(94, 20)
        Me.txtFontSize.TabIndex = 18
        '
        'lblFontSize
        '
        Me.lblFontSize.AutoSize = True
        Me.lblFontSize.Location = New System.Drawing.Point(37, 8)
        Me.lblFontSize.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(54, 13)
        Me.lblFontSize.TabIndex = 17
        Me.lblFontSize.Text = "Font Size:"
        Me.lblFontSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMaxProd
        '
        Me.lblMaxProd.AutoSize = True
        Me.lblMaxProd.Location = New System.Drawing.Point(32, 8)
        Me.lblMaxProd.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMaxProd.Name = "lblMaxProd"
        Me.lblMaxProd.Size = New System.Drawing.Size(59, 13)
        Me.lblMaxProd.TabIndex = 19
        Me.lblMaxProd.Text = "Maximized:"
        Me.lblMaxProd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxProp
        '
        Me.txtMaxProp.Location = New System.Drawing.Point(101, 5)
        Me.txtMaxProp.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMaxProp.Name = "txtMaxProp"
        Me.txtMaxProp.Size = New System.Drawing.Size(94, 20)
        Me.txtMaxProp.TabIndex = 20
        '
        'cboLanguage
        '
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(100, 6)
        Me.cboLanguage.Margin = New System.Windows.Forms.Padding(2)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(108, 21)
        Me.cboLanguage.TabIndex = 21
        '
        'lblTranslate
        '
        Me.lblTranslate.AutoSize = True
        Me.lblTranslate.Location = New System.Drawing.Point(36, 9)
        Me.lblTranslate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTranslate.Name = "lblTranslate"
        Me.lblTranslate.Size = New System.Drawing.Size(54, 13)
        Me.lblTranslate.TabIndex = 22
        Me.lblTranslate.Text = "Translate:"
        Me.lblTranslate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTranslate
        '
        Me.txtTranslate.Location = New System.Drawing.Point(99, 31)
        Me.txtTranslate.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTranslate.Multiline = True
        Me.txtTranslate.Name = "txtTranslate"
        Me.txtTranslate.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtTranslate.Size = New System.Drawing.Size(183, 38)
        Me.txtTranslate.TabIndex = 23
        '
        'btnSetTranslation
        '
        Me.btnSetTranslation.Location = New System.Drawing.Point(308, 42)
        Me.btnSetTranslation.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSetTranslation.Name = "btnSetTranslation"
        Me.btnSetTranslation.Size = New System.Drawing.Size(98, 27)
        Me.btnSetTranslation.TabIndex = 24
        Me.btnSetTranslation.Text = "Set Translation"
        Me.btnSetTranslation.UseVisualStyleBackColor = True
        '
        'chkCellTranslation
        '
        Me.chkCellTranslation.AutoSize = True
        Me.chkCellTranslation.Location = New System.Drawing.Point(245, 8)
        Me.chkCellTranslation.Margin = New System.Windows.Forms.Padding(2)
        Me.chkCellTranslation.Name = "chkCellTranslation"
        Me.chkCellTranslation.Size = New System.Drawing.Size(126, 17)
        Me.chkCellTranslation.TabIndex = 26
        Me.chkCellTranslation.Text = "Translate Cell On/Off"
        Me.chkCellTranslation.UseVisualStyleBackColor = True
        '
        'cboAlignCol
        '
        Me.cboAlignCol.FormattingEnabled = True
        Me.cboAlignCol.Location = New System.Drawing.Point(101, 5)
        Me.cboAlignCol.Margin = New System.Windows.Forms.Padding(2)
        Me.cboAlignCol.Name = "cboAlignCol"
        Me.cboAlignCol.Size = New System.Drawing.Size(182, 21)
        Me.cboAlignCol.TabIndex = 27
        '
        'lblAlignCol
        '
        Me.lblAlignCol.AutoSize = True
        Me.lblAlignCol.Location = New System.Drawing.Point(58, 8)
        Me.lblAlignCol.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAlignCol.Name = "lblAlignCol"
        Me.lblAlignCol.Size = New System.Drawing.Size(33, 13)
        Me.lblAlignCol.TabIndex = 28
        Me.lblAlignCol.Text = "Align:"
        Me.lblAlignCol.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWrap
        '
        Me.lblWrap.AutoSize = True
        Me.lblWrap.Location = New System.Drawing.Point(55, 7)
        Me.lblWrap.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblWrap.Name = "lblWrap"
        Me.lblWrap.Size = New System.Drawing.Size(36, 13)
        Me.lblWrap.TabIndex = 30
        Me.lblWrap.Text = "Wrap:"
        Me.lblWrap.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboWrap
        '
        Me.cboWrap.FormattingEnabled = True
        Me.cboWrap.Location = New System.Drawing.Point(101, 4)
        Me.cboWrap.Margin = New System.Windows.Forms.Padding(2)
        Me.cboWrap.Name = "cboWrap"
        Me.cboWrap.Size = New System.Drawing.Size(182, 21)
        Me.cboWrap.TabIndex = 29
        '
        'lblTrimming
        '
        Me.lblTrimming.AutoSize = True
        Me.lblTrimming.Location = New System.Drawing.Point(39, 10)
        Me.lblTrimming.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTrimming.Name = "lblTrimming"
        Me.lblTrimming.Size = New System.Drawing.Size(52, 13)
        Me.lblTrimming.TabIndex = 32
        Me.lblTrimming.Text = "Trimming:"
        Me.lblTrimming.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTrimming
        '
        Me.cboTrimming.FormattingEnabled = True
        Me.cboTrimming.Location = New System.Drawing.Point(101, 7)
        Me.cboTrimming.Margin = New System.Windows.Forms.Padding(2)
        Me.cboTrimming.Name = "cboTrimming"
        Me.cboTrimming.Size = New System.Drawing.Size(182, 21)
        Me.cboTrimming.TabIndex = 31
        '
        'panTranslate
        '
        Me.panTranslate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panTranslate.Controls.Add(Me.txtTranslate)
        Me.panTranslate.Controls.Add(Me.cboLanguage)
        Me.panTranslate.Controls.Add(Me.lblTranslate)
        Me.panTranslate.Controls.Add(Me.btnSetTranslation)
        Me.panTranslate.Controls.Add(Me.chkCellTranslation)
        Me.panTranslate.Location = New System.Drawing.Point(10, 321)
        Me.panTranslate.Margin = New System.Windows.Forms.Padding(2)
        Me.panTranslate.Name = "panTranslate"
        Me.panTranslate.Size = New System.Drawing.Size(420, 80)
        Me.panTranslate.TabIndex = 33
        '
        'lblDisplformat
        '
        Me.lblDisplformat.AutoSize = True
        Me.lblDisplformat.Location = New System.Drawing.Point(35, 7)
        Me.lblDisplformat.Name = "lblDisplformat"
        Me.lblDisplformat.Size = New System.Drawing.Size(42, 13)
        Me.lblDisplformat.TabIndex = 34
        Me.lblDisplformat.Text = "Format:"
        Me.lblDisplformat.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboDisplformat
        '
        Me.cboDisplformat.FormattingEnabled = True
        Me.cboDisplformat.Location = New System.Drawing.Point(101, 4)
        Me.cboDisplformat.Margin = New System.Windows.Forms.Padding(2)
        Me.cboDisplformat.Name = "cboDisplformat"
        Me.cboDisplformat.Size = New System.Drawing.Size(182, 21)
        Me.cboDisplformat.TabIndex = 35
        '
        'panAlignCol
        '
        Me.panAlignCol.Controls.Add(Me.cboAlignCol)
        Me.panAlignCol.Controls.Add(Me.lblAlignCol)
        Me.panAlignCol.Location = New System.Drawing.Point(10, 178)
        Me.panAlignCol.Name = "panAlignCol"
        Me.panAlignCol.Size = New System.Drawing.Size(420, 30)
        Me.panAlignCol.TabIndex = 36
        '
        'panWrap
        '
        Me.panWrap.Controls.Add(Me.cboWrap)
        Me.panWrap.Controls.Add(Me.lblWrap)
        Me.panWrap.Location = New System.Drawing.Point(10, 214)
        Me.panWrap.Name = "panWrap"
        Me.panWrap.Size = New System.Drawing.Size(420, 30)
        Me.panWrap.TabIndex = 37
        '
        'panTrimming
        '
        Me.panTrimming.Controls.Add(Me.cboTrimming)
        Me.panTrimming.Controls.Add(Me.lblTrimming)
        Me.panTrimming.Location = New System.Drawing.Point(10, 250)
        Me.panTrimming.Name = "panTrimming"
        Me.panTrimming.Size = New System.Drawing.Size(420, 30)
        Me.panTrimming.TabIndex = 38
        '
        'panDisplformat
        '
        Me.panDisplformat.Controls.Add(Me.cboDisplformat)
        Me.panDisplformat.Controls.Add(Me.lblDisplformat)
        Me.panDisplformat.Location = New System.Drawing.Point(10, 286)
        Me.panDisplformat.Name = "panDisplformat"
        Me.panDisplformat.Size = New System.Drawing.Size(420, 30)
        Me.panDisplformat.TabIndex = 38
        '
        'panMaxProp
        '
        Me.panMaxProp.Controls.Add(Me.txtMaxProp)
        Me.panMaxProp.Controls.Add(Me.lblMaxProd)
        Me.panMaxProp.Location = New System.Drawing.Point(10, 142)
        Me.panMaxProp.Name = "panMaxProp"
        Me.panMaxProp.Size = New System.Drawing.Size(420, 30)
        Me.panMaxProp.TabIndex = 39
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
        Me.panKeyLayout.Location = New System.Drawing.Point(0, 411)
        Me.panKeyLayout.Name = "panKeyLayout"
        Me.panKeyLayout.Padding = New System.Windows.Forms.Padding(4)
        Me.panKeyLayout.RowCount = 1
        Me.panKeyLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panKeyLayout.Size = New System.Drawing.Size(440, 50)
        Me.panKeyLayout.TabIndex = 40
        '
        'panPlcVar
        '
        Me.panPlcVar.Controls.Add(Me.txtPLCVar)
        Me.panPlcVar.Controls.Add(Me.lblPLCVar)
        Me.panPlcVar.Location = New System.Drawing.Point(10, 70)
        Me.panPlcVar.Name = "panPlcVar"
        Me.panPlcVar.Size = New System.Drawing.Size(420, 30)
        Me.panPlcVar.TabIndex = 41
        '
        'panFont
        '
        Me.panFont.Controls.Add(Me.txtFontSize)
        Me.panFont.Controls.Add(Me.lblFontSize)
        Me.panFont.Location = New System.Drawing.Point(10, 106)
        Me.panFont.Name = "panFont"
        Me.panFont.Size = New System.Drawing.Size(420, 30)
        Me.panFont.TabIndex = 42
        '
        'frmEditUserText
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(440, 461)
        Me.Controls.Add(Me.panFont)
        Me.Controls.Add(Me.panPlcVar)
        Me.Controls.Add(Me.panKeyLayout)
        Me.Controls.Add(Me.panMaxProp)
        Me.Controls.Add(Me.panDisplformat)
        Me.Controls.Add(Me.panTrimming)
        Me.Controls.Add(Me.panWrap)
        Me.Controls.Add(Me.panAlignCol)
        Me.Controls.Add(Me.txtUserText)
        Me.Controls.Add(Me.lblUserText)
        Me.Controls.Add(Me.panTranslate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditUserText"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "UserText Eingabe"
        Me.panTranslate.ResumeLayout(False)
        Me.panTranslate.PerformLayout()
        Me.panAlignCol.ResumeLayout(False)
        Me.panAlignCol.PerformLayout()
        Me.panWrap.ResumeLayout(False)
        Me.panWrap.PerformLayout()
        Me.panTrimming.ResumeLayout(False)
        Me.panTrimming.PerformLayout()
        Me.panDisplformat.ResumeLayout(False)
        Me.panDisplformat.PerformLayout()
        Me.panMaxProp.ResumeLayout(False)
        Me.panMaxProp.PerformLayout()
        Me.panKeyLayout.ResumeLayout(False)
        Me.panPlcVar.ResumeLayout(False)
        Me.panPlcVar.PerformLayout()
        Me.panFont.ResumeLayout(False)
        Me.panFont.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPLCVar As System.Windows.Forms.TextBox
    Friend WithEvents lblPLCVar As System.Windows.Forms.Label
    Friend WithEvents txtUserText As System.Windows.Forms.TextBox
    Friend WithEvents lblUserText As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtFontSize As System.Windows.Forms.TextBox
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents lblMaxProd As System.Windows.Forms.Label
    Friend WithEvents txtMaxProp As System.Windows.Forms.TextBox
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblTranslate As System.Windows.Forms.Label
    Friend WithEvents txtTranslate As System.Windows.Forms.TextBox
    Friend WithEvents btnSetTranslation As System.Windows.Forms.Button
    Friend WithEvents chkCellTranslation As System.Windows.Forms.CheckBox
    Friend WithEvents cboAlignCol As System.Windows.Forms.ComboBox
    Friend WithEvents lblAlignCol As System.Windows.Forms.Label
    Friend WithEvents lblWrap As System.Windows.Forms.Label
    Friend WithEvents cboWrap As System.Windows.Forms.ComboBox
    Friend WithEvents lblTrimming As System.Windows.Forms.Label
    Friend WithEvents cboTrimming As System.Windows.Forms.ComboBox
    Friend WithEvents panTranslate As System.Windows.Forms.Panel
    Friend WithEvents lblDisplformat As System.Windows.Forms.Label
    Friend WithEvents cboDisplformat As System.Windows.Forms.ComboBox
    Friend WithEvents panAlignCol As System.Windows.Forms.Panel
    Friend WithEvents panWrap As System.Windows.Forms.Panel
    Friend WithEvents panTrimming As System.Windows.Forms.Panel
    Friend WithEvents panDisplformat As System.Windows.Forms.Panel
    Friend WithEvents panMaxProp As System.Windows.Forms.Panel
    Friend WithEvents panKeyLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents panPlcVar As System.Windows.Forms.Panel
    Friend WithEvents panFont As System.Windows.Forms.Panel
End Class
