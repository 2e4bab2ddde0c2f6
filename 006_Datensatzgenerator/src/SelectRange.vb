''' <summary>
''' Asks for the range of Quamevex numbers that cmdRange_Click places on the current part. The
''' bounds go to Variablen._QuamevexRangeMin and _QuamevexRangeMax, both included.
''' </summary>
Public Class SelectRange

    Private Sub SelectRange_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        nudVon.Value = _QuamevexRangeMin
        nudBis.Value = _QuamevexRangeMax
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        _QuamevexRangeMin = CInt(nudVon.Value)
        _QuamevexRangeMax = CInt(nudBis.Value)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
