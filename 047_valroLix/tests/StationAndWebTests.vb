Imports System.Windows.Forms
Imports Xunit

Public Class StationAndWebTests
    ''' <summary>The machine station status opens through its ProgId.</summary>
    <Fact>
    Public Sub StationStatusOpens()
        Env.Start()
        ShowComObject("valroLix.frmBAZStatus", "ShowBAZStatusMenue")
        Assert.NotNull(Env.OpenForm("frmBAZStatus"))
    End Sub

    ''' <summary>
    ''' The web browser form opens through clsWebBrowser's ProgId. Mono's WebBrowser has no engine here (its
    ''' Document is Nothing): the page set-up takes the code's error path, its message &lt;IWEBB: 20&gt;.
    ''' </summary>
    <Fact>
    Public Sub WebBrowserOpens()
        Env.Start()
        ShowComObject("valroLix.clsWebBrowser", "ShowWebBrowserMask", "frmWebbrowser")
        Assert.NotNull(Env.OpenForm("frmWebbrowser"))
        ' The program's message window shows the pending messages one after another; each is answered with OK.
        Dim texte As New List(Of String)
        Env.WarteAuf(Function()
                         Dim box As Form = Env.OpenForm("frmMsgBox")
                         If box Is Nothing Then Return False
                         texte.Add(box.Controls.Find("lblMsg", True)(0).Text)
                         CType(box.Controls.Find("btnOK", True)(0), Button).PerformClick()
                         Return texte.Last.Contains("<IWEBB: 20>")
                     End Function)
        Assert.Contains(texte, Function(t) t.Contains("<IWEBB: 20>"))
        Assert.NotNull(Env.OpenForm("frmWebbrowser"))
    End Sub
End Class
