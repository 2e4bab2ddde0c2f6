Imports System.Reflection

Public Class RightsTests
    ''' <summary>
    ''' A right set on a control of the open machine screen as Admin (system menu Resource → the control's UserRights
    ''' button → frmEditUserRights, only Supervisor) follows the later logins: locked for the operator, open for Admin.
    ''' </summary>
    <Fact>
    Public Sub AControlsRightFollowsTheLogin()
        Dim f = StartTests.Maschine()
        Dim knopf = f.Controls.Find("btnF05", True).First
        Dim loeschen As Boolean
        Dim setze = Sub()
                        ProjNetMain.modUserList.cUser.login("Admin", "admin")
                        Antwort = Function(d)
                                      Dim u = TryCast(d, ProjNetMain.frmEditUserRights)
                                      If u Is Nothing Then Return False
                                      Antwort = Nothing
                                      u.clbRights.SetItemChecked(1, True)
                                      If loeschen Then u.btnDel.PerformClick() Else u.btnOK.PerformClick()
                                      Return True
                                  End Function
                        StartTests.SystemMenu(f, "Resource").PerformClick()
                        Dim e = Application.OpenForms.OfType(Of ProjNetMain.frmEditFrmRes).First(Function(x) x.Visible)
                        Dim r = Enumerable.Range(0, e.grid.Rows.Count).First(Function(i) Convert.ToString(e.grid(i, "Name")) = "btnF05")
                        e.grid.Row = r
                        GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(e.grid, {New DataGridViewCellEventArgs(e.grid.Columns.IndexOf("UserRights"), r)})
                        e.Close()
                        Antwort = Nothing
                    End Sub
        Try
            setze()
            ProjNetMain.modUserList.cUser.autoLogin()
            Assert.False(knopf.Enabled)
            ProjNetMain.modUserList.cUser.login("Admin", "admin")
            Assert.True(knopf.Enabled)
        Finally
            ' The right is taken off again for the other tests on this screen.
            loeschen = True
            setze()
            ProjNetMain.modUserList.cUser.autoLogin()
        End Try
    End Sub
End Class
