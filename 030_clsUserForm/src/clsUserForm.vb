' COM-registered entry point: construction makes sure the shared cApp exists, and two methods each
' open a new form non-modally.
Imports ProjNetMain
''' <summary>
''' Klasse zum Anzeigen von Forms
''' </summary>
<System.Runtime.InteropServices.ProgId("clsUserForm.clsUserForm")>
Public Class clsUserForm
    Public Sub New()
        Try
            ' An existing cApp is kept, so every instance reuses the same one.
            If (cApp Is Nothing) Then cApp = New clsAppData
        Catch ex As Exception

        End Try
    End Sub
    Public Sub zeigeDieForm()
        Dim frmZeigeForm As New frmClsUserForm
        frmZeigeForm.Show()
    End Sub
    Public Sub zeigeDieZweiteForm()
        Dim frmZeigeForm As New frmZeigeDieZweiteForm
        frmZeigeForm.Show()
    End Sub
End Class
