' Wraps the label reprint form and the label format form for COM callers. The constructor creates
' each form once, minimized and hidden, and keeps it in a field. The two Show methods forward to
' those same instances, and close shuts both down. Each public method catches its own exceptions
' and passes the message to ShowHint with a tag naming the step, so nothing reaches the caller.
Imports valroLix.modABTools

'LAYOUT MIT 16.09.19
''' <summary>
''' opens the label reprint and label format forms
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ProgId("valroLix.clsLabelFunc")>
Public Class clsLabelFunc

    ' Declarations
    ' *********************************
    Private fPrinting As frmPrinting
    Private fLblFormat As frmPrintformat

    ' Methods
    ' *********************************
    Public Sub New()

        ' Each form is built in its own Try, so a failure creating one still lets the other be
        ' created. A field that failed stays Nothing, and later calls on it end in the Catch of
        ' the calling method.
        Try
            fPrinting = New frmPrinting
            fPrinting.WindowState = FormWindowState.Minimized
            fPrinting.Hide()

        Catch ex As Exception
            ShowHint(ex.Message, "newFrmRePrinting", "Message from internal function:", True)
        End Try

        Try
            fLblFormat = New frmPrintformat
            fLblFormat.WindowState = FormWindowState.Minimized
            fLblFormat.Hide()

        Catch ex As Exception
            ShowHint(ex.Message, "newFrmLblFormat", "Message from internal function:", True)
        End Try

    End Sub

    Public Sub ShowRePrintLabelMnu(Optional ByVal applPath As String = Nothing,
                                   Optional ByVal comPLCWithVB6Struct As Boolean = False)

        Try

            fPrinting.ShowReprintMenue(applPath, comPLCWithVB6Struct)

        Catch ex As Exception
            ShowHint(ex.Message, "ShowRePrintLabelMnu", "Message from internal function:", True)
        End Try
    End Sub

    Public Sub ShowLabelFormatMnu(Optional ByVal applPath As String = Nothing)

        Try

            fLblFormat.ShowPrintformatMenue(applPath)

        Catch ex As Exception
            ShowHint(ex.Message, "ShowLabelFormatMnu", "Message from internal function:", True)
        End Try
    End Sub

    Public Sub close()
        ' Close forms
        ' ++++++++++++++++++++++++++++++++++++
        Try

            ' Every exception is swallowed here; if closing the reprint form throws, the format
            ' form is not closed.
            fPrinting.CloseForm()
            fLblFormat.CloseForm()

        Catch

        End Try

    End Sub

End Class
