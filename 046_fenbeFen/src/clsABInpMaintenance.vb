''' <summary>
''' Public entry of the input maintenance for the launcher (019): one frmInpMaintenance, which
''' keeps counting while hidden, shown again on every call.
''' </summary>
Public Class clsABInpMaintenance
    Private fInpMaintenance As frmInpMaintenance

    Public Sub New()
        fInpMaintenance = New frmInpMaintenance
    End Sub

    Public Sub ShowDataMenu(Optional ByVal showMaximized As Boolean = False)
        fInpMaintenance.ShowMenue(Nothing, showMaximized)
    End Sub
End Class
