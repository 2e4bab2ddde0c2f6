<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRefresh
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRefresh))
        Me.iml = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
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
        Me.iml.Images.SetKeyName(16, "Einrichten")
        Me.iml.Images.SetKeyName(17, "folder_download")
        Me.iml.Images.SetKeyName(18, "Ende")
        '
        'frmRefresh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 267)
        Me.Name = "frmRefresh"
        Me.ShowInTaskbar = False
        Me.Text = "frmRefresh"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents iml As System.Windows.Forms.ImageList
End Class
