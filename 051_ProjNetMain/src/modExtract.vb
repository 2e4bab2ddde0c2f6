''' <summary>
''' Unpacks the cabinet files of the run-time set-up (vb6 run-time) with the Windows expand tool.
''' </summary>
Module modExtract
    Friend Sub ExtractCABFile(ByVal cabFile As String, ByVal destDir As String)
        Dim p As Process = Process.Start(New ProcessStartInfo("expand", """" & cabFile & """ -F:* """ & destDir & """") With {.UseShellExecute = False, .CreateNoWindow = True})
        p.WaitForExit()
    End Sub
End Module
