' On load, the form binds a clsFormRes instance like frmClsUserForm and shows its own resStr
' message via cApp.
Imports ProjNetMain
Public Class frmZeigeDieZweiteForm
    Private WithEvents cfrm As clsFormRes

    Private Sub frmZeigeDieZweiteForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cfrm = New clsFormRes(Me, Me.Name, "Applikation", Nothing, Nothing, False, Nothing, "")
        Dim Meldung As String = cApp.resStr("Meine zweite Form...")
        cApp.msgBoxComm(Meldung)
    End Sub
End Class
