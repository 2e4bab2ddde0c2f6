Public Module modFormRes

    Public Class FrmRes
        ''' <summary>
        ''' What a function button does when the mouse leaves it while pressed (clsFktButton.lostFocusAction):
        ''' 0 only releases it, above 0 the press is fired.
        ''' </summary>
        Public Enum LostFocusHandling As Short
            no = 0
            fire = 1
        End Enum
    End Class

End Module
