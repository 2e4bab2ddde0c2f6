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

    ''' <summary>The web browser form opens through clsWebBrowser's ProgId.</summary>
    <Fact>
    Public Sub WebBrowserOpens()
        Env.Start()
        ShowComObject("valroLix.clsWebBrowser", "ShowWebBrowserMask", "frmWebbrowser")
        Assert.NotNull(Env.OpenForm("frmWebbrowser"))
    End Sub
End Class
