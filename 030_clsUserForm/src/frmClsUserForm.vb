' On load, the form attaches a clsFormRes instance to itself and shows a message passed through
' cApp.resStr via cApp.msgBoxComm; the errLine event from clsFormRes puts its message text into
' the caption.
Imports ProjNetMain
Public Class frmClsUserForm
    Private WithEvents cfrm As clsFormRes


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cfrm = New clsFormRes(Me, Me.Name, "Applikation", Nothing, Nothing, False, Nothing, "")
        ' cApp must already exist here, which the clsUserForm constructor ensures.
        Dim Meldung As String = cApp.resStr("Meine erste Form...")
        cApp.msgBoxComm(Meldung)
    End Sub

    Private Sub cfrm_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles cfrm.errLine
        Me.Text = e.meldetext
    End Sub

    Private Sub cfrm_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles cfrm.evUserFkt
        Dim Meldung As String = Me.Name
        If Me.Name = "" Then

        End If
    End Sub
End Class
