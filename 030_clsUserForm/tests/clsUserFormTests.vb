Public Class clsUserFormTests

    ''' <summary>
    ''' The main screen's keys F6 and Shift+F6 carry "Shell~ShowCOMObject~clsUserForm.clsUserForm~zeigeDieForm"
    ''' and "...~zeigeDieZweiteForm": the program creates the class by its ProgId and calls the method the
    ''' parameter names; each shows its form.
    ''' </summary>
    <Fact>
    Public Sub MainScreenKeysShowBothForms()
        Env.Start()
        Env.Taste("btnF06")
        Assert.NotNull(Env.OpenForm("frmClsUserForm"))
        Env.Taste("btnShftF06")
        Assert.NotNull(Env.OpenForm("frmZeigeDieZweiteForm"))
    End Sub
End Class
