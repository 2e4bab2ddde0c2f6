''' <summary>
''' Public entry of the MX02 web-service feedback for the launcher (019): one frmWebServiceAlmetra,
''' which keeps watching the PLC while hidden, shown again on every call.
''' </summary>
Public Class clsWebServiceAlmetra
    Private fWebService As frmWebServiceAlmetra

    Public Sub New()
        fWebService = New frmWebServiceAlmetra
    End Sub

    Public Sub ShowDataMenu(Optional ByVal showMaximized As Boolean = False)
        fWebService.ShowMenue(showMaximized)
    End Sub
End Class
