''' <summary>
''' Sorter compartments that the parts of a generated dataset are put into, counted on from the
''' current compartment and trolley in Variablen (_SortHauptfach, _SortNebenfach, _SortWagen).
''' With the numbering "1,2,3,4" the compartments run 1 up to txtMaxFächer; with "11,12,13,14" the
''' tens are the main compartment and the units the sub-compartment 1 to 4 (11, 12, 13, 14, 21, ...).
''' When the last compartment is passed, counting starts again on the next trolley.
''' </summary>
Public Class SortiererFach

    Public Function Fachnummer() As String
        Return CStr(_SortHauptfach + _SortNebenfach)
    End Function

    Public Function WagenNr() As String
        Return CStr(_SortWagen)
    End Function

    Public Sub Count_Up()
        If Form1.chkNummernTyp11.Checked Then
            _SortNebenfach += 1
            If _SortNebenfach > 4 Then
                _SortNebenfach = 1
                _SortHauptfach += 10
            End If
        Else
            _SortNebenfach = 0
            _SortHauptfach += 1
        End If
        If _SortHauptfach + _SortNebenfach > Val(Form1.txtMaxFächer.Text) Then
            _Anfang()
            _SortWagen += 1
        End If
        _Anzeigen()
    End Sub

    ''' <summary>
    ''' Back to the first compartment of trolley 1.
    ''' </summary>
    Public Sub reset()
        _Anfang()
        _SortWagen = 1
        _Anzeigen()
    End Sub

    Private Sub _Anfang()
        If Form1.chkNummernTyp11.Checked Then
            _SortHauptfach = 10
            _SortNebenfach = 1
        Else
            _SortHauptfach = 1
            _SortNebenfach = 0
        End If
    End Sub

    Private Sub _Anzeigen()
        Form1.txtFachNr.Text = Fachnummer()
        Form1.txtWagenNr.Text = WagenNr()
    End Sub

End Class
