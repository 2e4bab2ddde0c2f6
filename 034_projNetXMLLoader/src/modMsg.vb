''' <summary>
''' Sends error and status text to the shared cMsg store, which is created on first use, and to the
''' Windows Application event log under the program's title. The exception overload turns an
''' exception plus optional context into text and passes it to the string overload. CaptureScreen
''' saves a PNG of a form's screen area and sends it to the shell print verb. Each step catches its
''' own failures, so none of these calls throws.
''' </summary>
Friend Module modMsg
    Friend cMsg As clsMsg

    Friend Sub msgboxComm(ByVal exp As Exception, Optional ByVal msg As String = "")
        Try
            If cMsg Is Nothing Then cMsg = New clsMsg
        Catch ex As Exception

        End Try

        Try
            Dim wrk As String = ""
            ' Context text goes on its own line above the exception's full ToString output (type,
            ' message, stack).
            If msg <> "" Then
                wrk = msg & vbCrLf & exp.ToString
            Else
                wrk = exp.ToString
            End If
            msgboxComm(wrk)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With fmsg True the message is stored in cMsg and logged as Error; with False it skips cMsg
    ''' and is logged as Information.
    ''' </summary>
    Friend Sub msgboxComm(ByVal msg As String, Optional ByVal fmsg As Boolean = True)
        Static mHandled As Boolean
        Dim path As String = Application.StartupPath
        Dim name As String = ""
        Try
            If cMsg Is Nothing Then cMsg = New clsMsg
        Catch ex As Exception

        End Try

        Try
            If fmsg Then cMsg.add(msg, "", 0)
        Catch
        End Try

        Try
            Dim entry As String = ""
            ' Creating the source usually needs administrative rights; if that fails, the Catch
            ' drops the log entry silently.
            If Not System.Diagnostics.EventLog.SourceExists(My.Application.Info.Title) Then System.Diagnostics.EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            entry &= "<User>Autostart</User>  "
            entry &= "<Area>Autostart</Area>  "
            ' Tag-like fields keep the entry readable; User and Area are fixed to Autostart.
            entry &= "<Msg>Autostart / " & msg & "</Msg>  "
            entry &= "<Date>" & DateValue(Now) & "</Date>  "
            entry &= "<Time>" & TimeValue(Now) & "</Time>  "
            If fmsg Then
                System.Diagnostics.EventLog.WriteEntry(My.Application.Info.Title, entry, EventLogEntryType.Error, 0, 0S)
            Else
                System.Diagnostics.EventLog.WriteEntry(My.Application.Info.Title, entry, EventLogEntryType.Information, 0, 0S)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub CaptureScreen(ByVal frmMain As Form, Optional ByVal overwrite As Boolean = True)

        Try
            ' Create a graphics object from defined part of the screen
            Dim ctlImage As Bitmap
            Dim path As String = ""
            Dim grf As Graphics = frmMain.CreateGraphics
            Dim Area As Size = frmMain.Size
            path = Application.StartupPath & "\Bilder"
            If Not IO.Directory.Exists(path) Then IO.Directory.CreateDirectory(path)
            path = path & "\ScreenCapture"
            If Not IO.Directory.Exists(path) Then IO.Directory.CreateDirectory(path)
            ' Create a image from ScreenGraphics
            ctlImage = New Bitmap(Area.Width, Area.Height, grf)
            ' Copy screen from actual control position
            Dim screenGraphics As Graphics = Graphics.FromImage(ctlImage)
            ' Copies the screen rectangle at the form's outer bounds, so any window overlapping
            ' the form is captured as well.
            screenGraphics.CopyFromScreen(frmMain.Location.X, frmMain.Location.Y, 0, 0, Area)
            screenGraphics.Dispose()
            grf.Dispose()
            ' Check if path exists
            If Not IO.Directory.Exists(path) Then IO.Directory.CreateDirectory(path)
            Dim fpath As String
            If overwrite = True Then
                ' Fixed name per form, so each capture replaces the last one.
                fpath = path & "\" & frmMain.Name & ".Png"
                ' Delete old file
                If IO.File.Exists(fpath) Then IO.File.Delete(fpath)
            Else
                ' The timestamped name keeps every capture; # is not a date specifier, so it is
                ' copied literally as a separator.
                fpath = path & "\" & frmMain.Name & "-" & Format(Now, "yyyy#MM#dd-HH#mm#ss") & ".Png"
                If IO.File.Exists(fpath) Then IO.File.Delete(fpath)
            End If
            ctlImage.Save(fpath, Imaging.ImageFormat.Png)
            ctlImage.Dispose()
            Dim pi As New ProcessStartInfo
            ' The print verb hands the PNG to the application registered to print it, with that
            ' window hidden.
            pi.Verb = "print"
            pi.WindowStyle = ProcessWindowStyle.Hidden
            pi.FileName = fpath
            pi.UseShellExecute = True
            Process.Start(pi)
        Catch
        End Try

    End Sub
End Module
