<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFormel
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
        Me.lblBBez = New System.Windows.Forms.Label()
        Me.lblBez = New System.Windows.Forms.Label()
        Me.lblWkz = New System.Windows.Forms.Label()
        Me.lblBWkz = New System.Windows.Forms.Label()
        Me.lblBnr = New System.Windows.Forms.Label()
        Me.lblBBnr = New System.Windows.Forms.Label()
        Me.lblSpalte = New System.Windows.Forms.Label()
        Me.lblBSpalte = New System.Windows.Forms.Label()
        Me.lblBFormelName = New System.Windows.Forms.Label()
        Me.cboFormelname = New System.Windows.Forms.ComboBox()
        Me.lblBFormel = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuEditFormel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNeueFormel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblProfil = New System.Windows.Forms.Label()
        Me.lblBProfil = New System.Windows.Forms.Label()
        Me.txtFormel = New System.Windows.Forms.TextBox()
        Me.lblErg = New System.Windows.Forms.Label()
        Me.lblBErg = New System.Windows.Forms.Label()
        Me.btnFormelOk = New System.Windows.Forms.Button()
        Me.btnFormelCancel = New System.Windows.Forms.Button()
        Me.lblParameter = New System.Windows.Forms.Label()
        Me.lblErr = New System.Windows.Forms.Label()
        Me.btnDelete1 = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.lblFound1 = New System.Windows.Forms.Label()
        Me.chkAllProfile = New System.Windows.Forms.CheckBox()
        Me.btnDelete2 = New System.Windows.Forms.Button()
        Me.lblFound2 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBBez
        '
        Me.lblBBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBBez.Location = New System.Drawing.Point(20, 83)
        Me.lblBBez.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBBez.Name = "lblBBez"
        Me.lblBBez.Size = New System.Drawing.Size(110, 20)
        Me.lblBBez.TabIndex = 0
        Me.lblBBez.Text = "Bezeichnung:"
        Me.lblBBez.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBez
        '
        Me.lblBez.AutoSize = True
        Me.lblBez.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBez.Location = New System.Drawing.Point(142, 83)
        Me.lblBez.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBez.Name = "lblBez"
        Me.lblBez.Size = New System.Drawing.Size(18, 20)
        Me.lblBez.TabIndex = 1
        Me.lblBez.Text = "1"
        '
        'lblWkz
        '
        Me.lblWkz.AutoSize = True
        Me.lblWkz.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWkz.Location = New System.Drawing.Point(142, 110)
        Me.lblWkz.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblWkz.Name = "lblWkz"
        Me.lblWkz.Size = New System.Drawing.Size(18, 20)
        Me.lblWkz.TabIndex = 3
        Me.lblWkz.Text = "1"
        '
        'lblBWkz
        '
        Me.lblBWkz.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBWkz.Location = New System.Drawing.Point(20, 110)
        Me.lblBWkz.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBWkz.Name = "lblBWkz"
        Me.lblBWkz.Size = New System.Drawing.Size(110, 20)
        Me.lblBWkz.TabIndex = 2
        Me.lblBWkz.Text = "Wkz:"
        Me.lblBWkz.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBnr
        '
        Me.lblBnr.AutoSize = True
        Me.lblBnr.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBnr.Location = New System.Drawing.Point(142, 141)
        Me.lblBnr.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBnr.Name = "lblBnr"
        Me.lblBnr.Size = New System.Drawing.Size(18, 20)
        Me.lblBnr.TabIndex = 5
        Me.lblBnr.Text = "1"
        '
        'lblBBnr
        '
        Me.lblBBnr.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBBnr.Location = New System.Drawing.Point(20, 141)
        Me.lblBBnr.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBBnr.Name = "lblBBnr"
        Me.lblBBnr.Size = New System.Drawing.Size(110, 20)
        Me.lblBBnr.TabIndex = 4
        Me.lblBBnr.Text = "BNr:"
        Me.lblBBnr.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSpalte
        '
        Me.lblSpalte.AutoSize = True
        Me.lblSpalte.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpalte.Location = New System.Drawing.Point(142, 174)
        Me.lblSpalte.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSpalte.Name = "lblSpalte"
        Me.lblSpalte.Size = New System.Drawing.Size(18, 20)
        Me.lblSpalte.TabIndex = 7
        Me.lblSpalte.Text = "1"
        '
        'lblBSpalte
        '
        Me.lblBSpalte.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBSpalte.Location = New System.Drawing.Point(20, 174)
        Me.lblBSpalte.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBSpalte.Name = "lblBSpalte"
        Me.lblBSpalte.Size = New System.Drawing.Size(110, 20)
        Me.lblBSpalte.TabIndex = 6
        Me.lblBSpalte.Text = "Spalte:"
        Me.lblBSpalte.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBFormelName
        '
        Me.lblBFormelName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBFormelName.Location = New System.Drawing.Point(20, 242)
        Me.lblBFormelName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBFormelName.Name = "lblBFormelName"
        Me.lblBFormelName.Size = New System.Drawing.Size(110, 20)
        Me.lblBFormelName.TabIndex = 8
        Me.lblBFormelName.Text = "Formelname:"
        Me.lblBFormelName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboFormelname
        '
        Me.cboFormelname.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboFormelname.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboFormelname.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFormelname.FormattingEnabled = True
        Me.cboFormelname.Location = New System.Drawing.Point(145, 239)
        Me.cboFormelname.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cboFormelname.Name = "cboFormelname"
        Me.cboFormelname.Size = New System.Drawing.Size(386, 28)
        Me.cboFormelname.TabIndex = 0
        '
        'lblBFormel
        '
        Me.lblBFormel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBFormel.Location = New System.Drawing.Point(20, 276)
        Me.lblBFormel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBFormel.Name = "lblBFormel"
        Me.lblBFormel.Size = New System.Drawing.Size(110, 20)
        Me.lblBFormel.TabIndex = 11
        Me.lblBFormel.Text = "Formel:"
        Me.lblBFormel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditFormel, Me.mnuNeueFormel, Me.mnuExit})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(678, 28)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuEditFormel
        '
        Me.mnuEditFormel.AccessibleName = "EditFormula"
        Me.mnuEditFormel.Image = My.Resources.Resources.EditFormula
        Me.mnuEditFormel.Name = "mnuEditFormel"
        Me.mnuEditFormel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEditFormel.Size = New System.Drawing.Size(99, 24)
        Me.mnuEditFormel.Text = "Edit Formel"
        '
        'mnuNeueFormel
        '
        Me.mnuNeueFormel.AccessibleName = "AddRow"
        Me.mnuNeueFormel.Image = My.Resources.Resources.AddRow
        Me.mnuNeueFormel.Name = "mnuNeueFormel"
        Me.mnuNeueFormel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNeueFormel.Size = New System.Drawing.Size(107, 24)
        Me.mnuNeueFormel.Text = "Neue Formel"
        '
        'mnuExit
        '
        Me.mnuExit.AccessibleName = "Ende"
        Me.mnuExit.Image = My.Resources.Resources._Exit
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(57, 24)
        Me.mnuExit.Text = "Exit"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(537, 91)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(106, 55)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(537, 174)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 55)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblProfil
        '
        Me.lblProfil.AutoSize = True
        Me.lblProfil.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProfil.Location = New System.Drawing.Point(142, 205)
        Me.lblProfil.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblProfil.Name = "lblProfil"
        Me.lblProfil.Size = New System.Drawing.Size(18, 20)
        Me.lblProfil.TabIndex = 17
        Me.lblProfil.Text = "1"
        '
        'lblBProfil
        '
        Me.lblBProfil.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBProfil.Location = New System.Drawing.Point(20, 205)
        Me.lblBProfil.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBProfil.Name = "lblBProfil"
        Me.lblBProfil.Size = New System.Drawing.Size(110, 20)
        Me.lblBProfil.TabIndex = 16
        Me.lblBProfil.Text = "Profil:"
        Me.lblBProfil.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFormel
        '
        Me.txtFormel.AcceptsTab = True
        Me.txtFormel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFormel.Location = New System.Drawing.Point(141, 275)
        Me.txtFormel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.txtFormel.Multiline = True
        Me.txtFormel.Name = "txtFormel"
        Me.txtFormel.Size = New System.Drawing.Size(390, 83)
        Me.txtFormel.TabIndex = 1
        Me.txtFormel.Text = "555"
        '
        'lblErg
        '
        Me.lblErg.AutoSize = True
        Me.lblErg.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErg.Location = New System.Drawing.Point(142, 368)
        Me.lblErg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblErg.Name = "lblErg"
        Me.lblErg.Size = New System.Drawing.Size(18, 20)
        Me.lblErg.TabIndex = 20
        Me.lblErg.Text = "1"
        '
        'lblBErg
        '
        Me.lblBErg.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBErg.Location = New System.Drawing.Point(20, 368)
        Me.lblBErg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBErg.Name = "lblBErg"
        Me.lblBErg.Size = New System.Drawing.Size(110, 20)
        Me.lblBErg.TabIndex = 19
        Me.lblBErg.Text = "Ergebnis:"
        Me.lblBErg.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnFormelOk
        '
        Me.btnFormelOk.Location = New System.Drawing.Point(537, 304)
        Me.btnFormelOk.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnFormelOk.Name = "btnFormelOk"
        Me.btnFormelOk.Size = New System.Drawing.Size(56, 20)
        Me.btnFormelOk.TabIndex = 2
        Me.btnFormelOk.Text = "OK"
        Me.btnFormelOk.UseVisualStyleBackColor = True
        '
        'btnFormelCancel
        '
        Me.btnFormelCancel.Location = New System.Drawing.Point(537, 328)
        Me.btnFormelCancel.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnFormelCancel.Name = "btnFormelCancel"
        Me.btnFormelCancel.Size = New System.Drawing.Size(56, 20)
        Me.btnFormelCancel.TabIndex = 3
        Me.btnFormelCancel.Text = "Cancel"
        Me.btnFormelCancel.UseVisualStyleBackColor = True
        '
        'lblParameter
        '
        Me.lblParameter.AutoSize = True
        Me.lblParameter.Location = New System.Drawing.Point(540, 360)
        Me.lblParameter.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblParameter.Name = "lblParameter"
        Me.lblParameter.Size = New System.Drawing.Size(113, 78)
        Me.lblParameter.TabIndex = 21
        Me.lblParameter.Text = "PH  =Profilehöhe" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "PB  =Profi" &
    "lebreite" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "UE  =Überschlag" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "@..." &
    "=Parameterwert" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "&&... =Bearbeitungsw" &
    "ert" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "$... =Kopfdatenwert"
        '
        'lblErr
        '
        Me.lblErr.AutoSize = True
        Me.lblErr.Location = New System.Drawing.Point(244, 375)
        Me.lblErr.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblErr.Name = "lblErr"
        Me.lblErr.Size = New System.Drawing.Size(0, 13)
        Me.lblErr.TabIndex = 22
        '
        'btnDelete1
        '
        Me.btnDelete1.Location = New System.Drawing.Point(82, 410)
        Me.btnDelete1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnDelete1.Name = "btnDelete1"
        Me.btnDelete1.Size = New System.Drawing.Size(47, 20)
        Me.btnDelete1.TabIndex = 23
        Me.btnDelete1.Text = "Delete"
        Me.btnDelete1.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(537, 279)
        Me.btnEdit.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(56, 20)
        Me.btnEdit.TabIndex = 24
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'lblFound1
        '
        Me.lblFound1.AutoSize = True
        Me.lblFound1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFound1.Location = New System.Drawing.Point(145, 411)
        Me.lblFound1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFound1.Name = "lblFound1"
        Me.lblFound1.Size = New System.Drawing.Size(16, 17)
        Me.lblFound1.TabIndex = 25
        Me.lblFound1.Text = "1"
        '
        'chkAllProfile
        '
        Me.chkAllProfile.AutoSize = True
        Me.chkAllProfile.Location = New System.Drawing.Point(537, 244)
        Me.chkAllProfile.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.chkAllProfile.Name = "chkAllProfile"
        Me.chkAllProfile.Size = New System.Drawing.Size(119, 17)
        Me.chkAllProfile.TabIndex = 26
        Me.chkAllProfile.Text = "Gültig für alle Profile"
        Me.chkAllProfile.UseVisualStyleBackColor = True
        '
        'btnDelete2
        '
        Me.btnDelete2.Location = New System.Drawing.Point(82, 434)
        Me.btnDelete2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.btnDelete2.Name = "btnDelete2"
        Me.btnDelete2.Size = New System.Drawing.Size(47, 20)
        Me.btnDelete2.TabIndex = 27
        Me.btnDelete2.Text = "Delete"
        Me.btnDelete2.UseVisualStyleBackColor = True
        '
        'lblFound2
        '
        Me.lblFound2.AutoSize = True
        Me.lblFound2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFound2.Location = New System.Drawing.Point(145, 435)
        Me.lblFound2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFound2.Name = "lblFound2"
        Me.lblFound2.Size = New System.Drawing.Size(16, 17)
        Me.lblFound2.TabIndex = 28
        Me.lblFound2.Text = "1"
        '
        'frmEditFormel
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 468)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lblFound2)
        Me.Controls.Add(Me.btnDelete2)
        Me.Controls.Add(Me.chkAllProfile)
        Me.Controls.Add(Me.lblFound1)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnDelete1)
        Me.Controls.Add(Me.lblErr)
        Me.Controls.Add(Me.lblParameter)
        Me.Controls.Add(Me.btnFormelCancel)
        Me.Controls.Add(Me.btnFormelOk)
        Me.Controls.Add(Me.lblErg)
        Me.Controls.Add(Me.lblBErg)
        Me.Controls.Add(Me.txtFormel)
        Me.Controls.Add(Me.lblProfil)
        Me.Controls.Add(Me.lblBProfil)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblBFormel)
        Me.Controls.Add(Me.cboFormelname)
        Me.Controls.Add(Me.lblBFormelName)
        Me.Controls.Add(Me.lblSpalte)
        Me.Controls.Add(Me.lblBSpalte)
        Me.Controls.Add(Me.lblBnr)
        Me.Controls.Add(Me.lblBBnr)
        Me.Controls.Add(Me.lblWkz)
        Me.Controls.Add(Me.lblBWkz)
        Me.Controls.Add(Me.lblBez)
        Me.Controls.Add(Me.lblBBez)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = "frmEditFormel"
        Me.Text = "Edit Formel"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBBez As Label
    Friend WithEvents lblBez As Label
    Friend WithEvents lblWkz As Label
    Friend WithEvents lblBWkz As Label
    Friend WithEvents lblBnr As Label
    Friend WithEvents lblBBnr As Label
    Friend WithEvents lblSpalte As Label
    Friend WithEvents lblBSpalte As Label
    Friend WithEvents lblBFormelName As Label
    Friend WithEvents cboFormelname As ComboBox
    Friend WithEvents lblBFormel As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents mnuEditFormel As ToolStripMenuItem
    Friend WithEvents lblProfil As Label
    Friend WithEvents lblBProfil As Label
    Friend WithEvents txtFormel As TextBox
    Friend WithEvents lblErg As Label
    Friend WithEvents lblBErg As Label
    Friend WithEvents btnFormelOk As Button
    Friend WithEvents btnFormelCancel As Button
    Friend WithEvents mnuNeueFormel As ToolStripMenuItem
    Friend WithEvents mnuExit As ToolStripMenuItem
    Friend WithEvents lblParameter As Label
    Friend WithEvents lblErr As Label
    Friend WithEvents btnDelete1 As Button
    Friend WithEvents btnEdit As Button
    Friend WithEvents lblFound1 As Label
    Friend WithEvents chkAllProfile As CheckBox
    Friend WithEvents btnDelete2 As Button
    Friend WithEvents lblFound2 As Label
End Class
