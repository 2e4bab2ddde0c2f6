' Reports messages to the shared cMsg object and to the Windows Application event log, and saves a
' form's on-screen image as a PNG that is then printed. The exception overload turns its input
' into text and hands it to the string overload. That overload creates cMsg the first time it is
' needed. Every step sits in its own Try block, so a failure in one does not stop the others and
' nothing is thrown back to the caller.
Imports System.Drawing.Imaging
Imports System.IO


Module modMsg
    Friend cMsg As clsMsg
#Region "Message / Screen"
    ''' <summary>
    ''' Joins the caption and the full exception text. For example, msg "Save failed" gives "Save
    ''' failed", a line break, then exp.ToString(). It always passes fmsg True, so the text also
    ''' goes to cMsg and is logged as an Error.
    ''' </summary>
    Friend Sub msgboxComm(ByVal exp As Exception, Optional ByVal msg As String = "")
        Try
            If cMsg Is Nothing Then
                cMsg = New clsMsg
            End If
        Catch ex As Exception

        End Try
        Try
            Dim msgstr As String = ""
            If msg <> "" Then
                msgstr = msg & vbNewLine & exp.ToString()
            Else
                msgstr = exp.ToString()
            End If
            msgboxComm(msgstr, True)
        Catch ex As Exception

        End Try
    End Sub


#Disable Warning BC41000 ' XML-Kommentar fehlt für den Sprachelementbezeichner
    ''' <summary>
    ''' When fmsg is True, the text goes to cMsg and is logged as an Error; when it is False, it is
    ''' written to the event log only, as Information.
    ''' </summary>
    Friend Sub msgboxComm(ByVal msg As String, Optional ByVal fmsg As Boolean = True)
#Enable Warning BC41000 ' XML-Kommentar fehlt für den Sprachelementbezeichner
        Static msgInit As Boolean = False
        Dim frmMain As String = System.Windows.Forms.Application.StartupPath
        Dim frmActive As String = ""
        Try
            If cMsg Is Nothing Then
                cMsg = New clsMsg
            End If
        Catch ex As Exception

        End Try
        Try
            If fmsg Then
                cMsg.add(msg, "", 0)
            End If
        Catch ex As Exception

        End Try
        Try
            Dim event_log_test_str As String = ""

            'Wenn Source exists
            If EventLog.SourceExists(My.Application.Info.Title) = False Then
                ' Registering a new event source needs administrator rights. Without them, this
                ' call throws, and the catch below skips the log entry.
                EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If


            ' User and Area are always "Autostart", the message is prefixed with "Autostart / ",
            ' and the date and time go into separate tags.
            event_log_test_str &= "<User>" & "Autostart" & "</User>  "
            event_log_test_str &= "<Area>" & "Autostart" & "</Area>  "

            event_log_test_str &= "<Msg>" & "Autostart / " & msg & "</Msg>  "

            event_log_test_str &= "<Date>" & DateValue(Now) & "</Date>  "
            event_log_test_str &= "<Time>" & TimeValue(Now) & "</Time>  "
            If fmsg Then
                EventLog.WriteEntry(My.Application.Info.Title, event_log_test_str, EventLogEntryType.Error, 0, 0S)
            Else
                EventLog.WriteEntry(My.Application.Info.Title, event_log_test_str, EventLogEntryType.Information, 0, 0S)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates Bilder\ScreenCapture under the startup folder if it is missing, saves the capture
    ''' there and prints it. Any failure is swallowed, and Finally disposes whichever graphics
    ''' objects were created.
    ''' </summary>
    Friend Sub CaptureScreen(ByVal frmMain As Form, Optional ByVal overwrite As Boolean = True)
        Dim gr As Graphics = Nothing
        Dim bmp As Bitmap = Nothing
        Dim g1 As Graphics = Nothing
        Try
            Dim strPath As String = ""

            gr = frmMain.CreateGraphics()
            Dim frmSize As Size = frmMain.Size
            strPath = System.Windows.Forms.Application.StartupPath & "\Bilder"
            If Not Directory.Exists(strPath) Then
                Directory.CreateDirectory(strPath)
            End If
            strPath &= "\ScreenCapture"
            If Not Directory.Exists(strPath) Then
                Directory.CreateDirectory(strPath)
            End If


            ' The form's Graphics only sets the bitmap's resolution. CopyFromScreen copies
            ' whatever is visible at the form's Location, including any windows covering it.
            bmp = New Bitmap(frmSize.Width, frmSize.Height, gr)
            g1 = Graphics.FromImage(bmp)
            g1.CopyFromScreen(frmMain.Location.X, frmMain.Location.Y, 0, 0, frmSize)

            Dim filename As String

            If Not Directory.Exists(strPath) Then
                Directory.CreateDirectory(strPath)
            End If


            ' With overwrite set, each call replaces <FormName>.Png. Otherwise a timestamp down to
            ' the second is added to the name.
            If overwrite Then
                filename = strPath & "\" & frmMain.Name & ".Png"
                If File.Exists(filename) Then
                    File.Delete(filename)
                End If
            Else
                filename = strPath & "\" & frmMain.Name & "-" & Format(Now, "yyyy#MM#dd-HH#mm#ss") & ".Png"
                If File.Exists(filename) Then
                    File.Delete(filename)
                End If
            End If
            bmp.Save(filename, ImageFormat.Png)

            Dim psi As New System.Diagnostics.ProcessStartInfo()
            ' The shell's print verb sends the PNG to the application registered for that file
            ' type, with its window hidden. Verbs only work with UseShellExecute set.
            psi.Verb = "print"
            psi.WindowStyle = ProcessWindowStyle.Hidden
            psi.FileName = filename
            psi.UseShellExecute = True
            System.Diagnostics.Process.Start(psi)
        Catch ex As Exception

        Finally
            If g1 IsNot Nothing Then g1.Dispose()
            If bmp IsNot Nothing Then bmp.Dispose()
            If gr IsNot Nothing Then gr.Dispose()
        End Try


    End Sub

#End Region

End Module
