Public Class clsUserFormTests

    ''' <summary>
    ''' The "Shell~ShowCOMObject~clsUserForm.clsUserForm~zeigeDieForm" user function: the program creates
    ''' the class by its ProgId and calls the method its parameter names; each shows its form.
    ''' </summary>
    <Fact>
    Public Sub ShowCOMObjectShowsBothForms()
        Env.Start()
        Dim obj As Object = CreateObject("CLSUSERFORM.CLSUSERFORM")
        Assert.IsType(Of Global.clsUserForm.clsUserForm)(obj)
        CallByName(obj, "zeigeDieForm", CallType.Method)
        Env.Warte()
        Assert.NotNull(Env.OpenForm("frmClsUserForm"))
        CallByName(obj, "zeigeDieZweiteForm", CallType.Method)
        Env.Warte()
        Assert.NotNull(Env.OpenForm("frmZeigeDieZweiteForm"))
    End Sub
End Class
