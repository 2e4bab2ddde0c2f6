''' <summary>
''' Issues timestamps that never run backwards: while the clock is behind the last one issued, each
''' call adds one second to it.
''' </summary>
Module Mod_GetSBZFreigabeDate

    Private _lastSBZFreigabeDate As Date
    Public Function GetSBZFreigabeDate() As Date
        If Date.Now < _lastSBZFreigabeDate Then
            _lastSBZFreigabeDate = _lastSBZFreigabeDate.AddSeconds(1)
        Else
            _lastSBZFreigabeDate = Date.Now
        End If
        Return _lastSBZFreigabeDate
    End Function

End Module
