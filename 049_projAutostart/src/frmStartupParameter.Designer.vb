<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartupParameter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStartupParameter))
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblParameter = New System.Windows.Forms.Label
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.txtPara = New System.Windows.Forms.TextBox
        Me.btnFile = New System.Windows.Forms.Button
        Me.btnParameter = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.chkCheckRunning = New System.Windows.Forms.CheckBox
        Me.chkRestartOff = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.Location = New System.Drawing.Point(86, 47)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(34, 17)
        Me.lblFile.TabIndex = 0
        Me.lblFile.Text = "File:"
        '
        'lblParameter
        '
        Me.lblParameter.AutoSize = True
        Me.lblParameter.Location = New System.Drawing.Point(42, 113)
        Me.lblParameter.Name = "lblParameter"
        Me.lblParameter.Size = New System.Drawing.Size(78, 17)
        Me.lblParameter.TabIndex = 1
        Me.lblParameter.Text = "Parameter:"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(126, 47)
        Me.txtFile.Multiline = True
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(430, 58)
        Me.txtFile.TabIndex = 2
        '
        'txtPara
        '
        Me.txtPara.Location = New System.Drawing.Point(126, 113)
        Me.txtPara.Multiline = True
        Me.txtPara.Name = "txtPara"
        Me.txtPara.Size = New System.Drawing.Size(430, 58)
        Me.txtPara.TabIndex = 3
        '
        'btnFile
        '
        Me.btnFile.Location = New System.Drawing.Point(608, 47)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(71, 49)
        Me.btnFile.TabIndex = 4
        Me.btnFile.Text = "..."
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'btnParameter
        '
        Me.btnParameter.Location = New System.Drawing.Point(608, 113)
        Me.btnParameter.Name = "btnParameter"
        Me.btnParameter.Size = New System.Drawing.Size(71, 49)
        Me.btnParameter.TabIndex = 5
        Me.btnParameter.Text = "..."
        Me.btnParameter.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(735, 101)
        Me.btnCancel.MinimumSize = New System.Drawing.Size(70, 70)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(127, 70)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Abbruch"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(735, 31)
        Me.btnSave.MinimumSize = New System.Drawing.Size(70, 70)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(127, 71)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "OK"
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'chkCheckRunning
        '
        Me.chkCheckRunning.AutoSize = True
        Me.chkCheckRunning.Location = New System.Drawing.Point(126, 12)
        Me.chkCheckRunning.Name = "chkCheckRunning"
        Me.chkCheckRunning.Size = New System.Drawing.Size(126, 21)
        Me.chkCheckRunning.TabIndex = 8
        Me.chkCheckRunning.Text = "Check Running"
        Me.chkCheckRunning.UseVisualStyleBackColor = True
        '
        'chkRestartOff
        '
        Me.chkRestartOff.AutoSize = True
        Me.chkRestartOff.Location = New System.Drawing.Point(348, 12)
        Me.chkRestartOff.Name = "chkRestartOff"
        Me.chkRestartOff.Size = New System.Drawing.Size(99, 21)
        Me.chkRestartOff.TabIndex = 9
        Me.chkRestartOff.Text = "Restart Off"
        Me.chkRestartOff.UseVisualStyleBackColor = True
        '
        'frmStartupParameter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(909, 218)
        Me.Controls.Add(Me.chkRestartOff)
        Me.Controls.Add(Me.chkCheckRunning)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnParameter)
        Me.Controls.Add(Me.btnFile)
        Me.Controls.Add(Me.txtPara)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblParameter)
        Me.Controls.Add(Me.lblFile)
        Me.Name = "frmStartupParameter"
        Me.Text = "Startup Parameter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblParameter As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents txtPara As System.Windows.Forms.TextBox
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents btnParameter As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chkCheckRunning As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestartOff As System.Windows.Forms.CheckBox
End Class
