''' <summary>
''' Info-Fenster: Titel, Version, Copyright, Firma und Beschreibung aus den Assembly-Angaben.
''' </summary>
Public Class AboutBox_Appl
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The labels and the description box are filled in Load from the assembly's information.
    ''' WithEvents lets btn_OK_Click bind through Handles.
    ''' </summary>
    Friend WithEvents lbl_Product As System.Windows.Forms.Label
    Friend WithEvents lbl_Version As System.Windows.Forms.Label
    Friend WithEvents lbl_Copyright As System.Windows.Forms.Label
    Friend WithEvents lbl_Company As System.Windows.Forms.Label
    Friend WithEvents txt_Description As System.Windows.Forms.TextBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button

    ''' <summary>
    ''' The layout is built in code: four labels 24 pixels apart, a read-only multiline description
    ''' and an OK button.
    ''' </summary>
    Public Sub New()
        lbl_Product = New System.Windows.Forms.Label() With {.Location = New Point(12, 12), .Size = New Size(360, 20)}
        lbl_Version = New System.Windows.Forms.Label() With {.Location = New Point(12, 36), .Size = New Size(360, 20)}
        lbl_Copyright = New System.Windows.Forms.Label() With {.Location = New Point(12, 60), .Size = New Size(360, 20)}
        lbl_Company = New System.Windows.Forms.Label() With {.Location = New Point(12, 84), .Size = New Size(360, 20)}
        txt_Description = New System.Windows.Forms.TextBox() With {.Location = New Point(12, 110), .Size = New Size(360, 80), .Multiline = True, .ReadOnly = True}
        ' With this DialogResult set, clicking OK closes a box opened with ShowDialog; the Click
        ' handler also closes one that was opened with Show.
        btn_OK = New System.Windows.Forms.Button() With {.Location = New Point(297, 200), .Text = "&OK", .DialogResult = System.Windows.Forms.DialogResult.OK}
        Me.Controls.AddRange(New System.Windows.Forms.Control() {lbl_Product, lbl_Version, lbl_Copyright, lbl_Company, txt_Description, btn_OK})
        ' With OK as both the accept and the cancel button, Enter and Esc both close the box as
        ' OK.
        Me.AcceptButton = btn_OK
        Me.CancelButton = btn_OK
        Me.ClientSize = New Size(384, 235)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        ' CenterParent only takes effect when the box is shown with ShowDialog.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub

    ''' <summary>
    ''' If Title is empty, the title falls back to the assembly name with its last dotted part
    ''' removed, for example an AssemblyName of Tool.Setup gives "Info Tool".
    ''' </summary>
    Private Sub AboutBox_Appl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ApplicationTitle As String
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("Info {0}", ApplicationTitle)
        Me.lbl_Product.Text = My.Application.Info.ProductName
        Me.lbl_Version.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.lbl_Copyright.Text = My.Application.Info.Copyright
        Me.lbl_Company.Text = My.Application.Info.CompanyName
        Me.txt_Description.Text = My.Application.Info.Description
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.Close()
    End Sub

End Class
