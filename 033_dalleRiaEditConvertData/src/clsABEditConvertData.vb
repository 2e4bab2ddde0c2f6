''' <summary>
''' Entry class the program creates (019 progNetMS: New, ShowDataMenu, close; or by its ProgId): it
''' creates the conversion data editor and shows or closes it.
''' </summary>
<System.Runtime.InteropServices.ProgId("dalleRiaEditConvertData.clsABEditConvertData")>
Public Class clsABEditConvertData
    Private fEditConvertData As frmEditConvertData

    Public Sub New()
        fEditConvertData = New frmEditConvertData
    End Sub

    Public Sub ShowDataMenu(Optional ByVal showMaximized As Boolean = False)
        fEditConvertData.ShowMenue(Nothing, "", "", showMaximized)
    End Sub

    Public Sub close()
        fEditConvertData.CloseForm()
    End Sub
End Class
