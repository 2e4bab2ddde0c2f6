''' <summary>
''' Reports a message in two separate steps: when fmsg is set it is first raised through
''' cAds.RaiseMsgboxComm, then it is written to the Windows Application event log as tag-delimited
''' text. The exception overload builds the text and hands it to the string overload, and every
''' failure is swallowed.
''' </summary>
Module modMsg
    Friend Sub msgboxComm(ByVal exp As Exception, Optional ByVal msg As String = "", Optional ByVal fmsg As Boolean = True)
        Try
            Dim s As String = ""
            If msg <> "" Then
                s = msg & vbCrLf & exp.ToString
            Else
                s = exp.ToString
            End If
            msgboxComm(s, fmsg)
        Catch ex As Exception
            'trap errors
        End Try
    End Sub
    Friend Sub msgboxComm(ByVal msg As String, Optional ByVal fmsg As Boolean = True)
        Static fermo As Boolean = False
        Dim msgcoda As String = ""
        Try
            ' This has its own Try so that a failure while raising still lets the event log write
            ' below run.
            If fmsg Then cAds.RaiseMsgboxComm(msg)
        Catch ex As Exception
            'mi limito a fare il try
        End Try

        Try
            Dim strpk As String = ""
            Dim Sorg As String = My.Application.Info.Title
            If Not EventLog.SourceExists(My.Application.Info.Title) Then EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            ' The fallback "ADS" only feeds the tags, because the source check above already used
            ' the raw title.
            If Sorg = "" Then Sorg = "ADS"
            strpk = strpk & "<User>" & Sorg & "</User>  "
            strpk = strpk & "<Area>" & Sorg & "</Area>  "
            strpk = strpk & "<Msg>" & Sorg & " / " & msg & "</Msg>  "
            strpk = strpk & "<Date>" & DateValue(Now) & "</Date>  "
            strpk = strpk & "<Time>" & TimeValue(Now) & "</Time>  "
            ' Entries longer than 30000 characters are cut and marked with "...", which keeps them
            ' within the event log's size limit.
            If strpk.Length > 30000 Then strpk = strpk.Substring(0, 30000) & "..."
            ' fmsg also sets the entry type: True gives Error and False gives Information.
            If fmsg Then
                EventLog.WriteEntry(My.Application.Info.Title, strpk, EventLogEntryType.Error, 0, 0)

            Else
                EventLog.WriteEntry(My.Application.Info.Title, strpk, EventLogEntryType.Information, 0, 0)
            End If
        Catch ex As Exception
            'mi limito a fare il try
        End Try



    End Sub

End Module
