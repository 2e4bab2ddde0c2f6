Imports System
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStart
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.iml = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuNotify = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "BDA"
        Me.NotifyIcon1.Visible = True
        '
        'iml
        '
        Me.iml.ImageStream = CType(resources.GetObject("iml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml.TransparentColor = System.Drawing.Color.Transparent
        Me.iml.Images.SetKeyName(0, "Bearbeitung.ico")
        Me.iml.Images.SetKeyName(1, "BDE")
        Me.iml.Images.SetKeyName(2, "Close")
        Me.iml.Images.SetKeyName(3, "Nachf")
        Me.iml.Images.SetKeyName(4, "EventViewer.")
        Me.iml.Images.SetKeyName(5, "Machine")
        Me.iml.Images.SetKeyName(6, "Profil")
        Me.iml.Images.SetKeyName(7, "Prod")
        Me.iml.Images.SetKeyName(8, "Reset")
        Me.iml.Images.SetKeyName(9, "Save")
        Me.iml.Images.SetKeyName(10, "Start")
        Me.iml.Images.SetKeyName(11, "Tool")
        Me.iml.Images.SetKeyName(12, "Cancel")
        Me.iml.Images.SetKeyName(13, "Exit")
        Me.iml.Images.SetKeyName(14, "BDA")
        Me.iml.Images.SetKeyName(15, "Application")
        Me.iml.Images.SetKeyName(16, "EDITUSERREASON")
        Me.iml.Images.SetKeyName(17, "GETUSERREASON")
        Me.iml.Images.SetKeyName(18, "WARTUNG")
        Me.iml.Images.SetKeyName(19, "PauseStart")
        Me.iml.Images.SetKeyName(20, "PauseStop")
        '
        'mnuNotify
        '
        Me.mnuNotify.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuNotify.Name = "mnuNotify"
        Me.mnuNotify.Size = New System.Drawing.Size(61, 4)
        '
        'frmStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 267)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmStart"
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents iml As System.Windows.Forms.ImageList
    Friend WithEvents mnuNotify As System.Windows.Forms.ContextMenuStrip

End Class
