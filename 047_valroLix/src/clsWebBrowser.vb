''' <summary>
''' Exposes a hidden browser form under a COM ProgId, creating it minimized and hidden, then showing
''' it with optional path, page and flag arguments and closing it; construction and show errors go
''' to ShowHint, close errors are discarded.
''' </summary>
<System.Runtime.InteropServices.ProgId("valroLix.clsWebBrowser")>
Public Class clsWebBrowser

    Private fWebBrowser As frmWebbrowser

#Region "Constructor"

    Public Sub New()
        Try
            fWebBrowser = New frmWebbrowser()
            ' Minimized and hidden so nothing appears until ShowWebBrowserMask is called.
            fWebBrowser.WindowState = FormWindowState.Minimized
            fWebBrowser.Hide()
        Catch ex As Exception
            ShowHint(ex.Message, "newFrmWebBrowser", "Message from internal function:", True)
        End Try
    End Sub
#End Region

#Region "Methods"

    Public Sub ShowWebBrowserMask(Optional applPath As String = Nothing, Optional ByVal webSide As String = "", Optional ByVal withPlcReq As Boolean = False)
        Try
            fWebBrowser.ShowWebBrowser(applPath, webSide, withPlcReq)
        Catch ex As Exception
            ShowHint(ex.Message, "ShowWebBrowserMask", "Message from internal function:", True)
        End Try
    End Sub

    Public Sub close()
        ' If construction failed, fWebBrowser is Nothing; the resulting exception is swallowed
        ' here.
        Try
            fWebBrowser.CloseForm()
        Catch
        End Try
    End Sub

#End Region

End Class
