' Central error and message reporting. The exception overload joins the optional text and the
' exception into one string and hands it to the string overload. That overload appends a
' timestamped line to Autostart.dat, passes the text to cMsg when fmsg is True, and writes an
' Application event log entry through writeEvent. The log file is trimmed to its newest lines on
' the first call in the process. Each step sits in its own Try, so a failing file, cMsg or event
' log call does not stop the others or reach the caller.
Option Explicit On 
Option Strict On
Imports System.Text
Module modMsg
    Friend sDays As String = "Day(s)"
    Friend sRunning As String = "running"
    Friend sFreeZero As String = "Free & Zero Paged"
    Friend sMemUse As String = "% Memory in use"


    ''' <summary>
    ''' Passing the built String with True selects the string overload, so an exception is logged
    ''' with the Error event type.
    ''' </summary>
    Friend Sub msgboxComm(ByVal exp As System.Exception, Optional ByVal msg As String = "")
        Try
            If cMsg Is Nothing Then cMsg = New clsMsg
        Catch : End Try
        Try
            Dim StrMessage As String = ""
            If msg <> "" Then
                StrMessage = msg & vbNewLine & exp.ToString
            Else
                StrMessage = exp.ToString
            End If
            msgboxComm(StrMessage, True)
        Catch
        End Try
    End Sub

    Friend Sub msgboxComm(ByVal msg As String, Optional ByVal fmsg As Boolean = True)
        ' Static, so the trim below is tried only on the first call in the process; it is set to
        ' True even when the trim throws, so a failing file is not retried.
        Static logLoesch As Boolean = False
        Dim strPath As String = Application.StartupPath
        Dim strFile As String = ""

        Try
            If cMsg Is Nothing Then cMsg = New clsMsg
        Catch : End Try
        If IO.Directory.Exists(strPath & "\System") Then strPath &= "\System"
        strFile = strPath & "\" & "Autostart" & ".dat"
        Dim lMaxLines As Integer = 10000
        Try
            If logLoesch = False Then
                If IO.File.Exists(strFile) = True Then
                    Dim arrLines() As String = IO.File.ReadAllLines(strFile)
                    Dim line As StringBuilder = New StringBuilder
                    If arrLines.Length > lMaxLines Then
                        ' Keeps lMaxLines + 1 lines: with 12000 lines the upper bound is 11999,
                        ' and the loop copies indices 1999 to 11999, which is 10001 lines.
                        For i = arrLines.GetUpperBound(0) - lMaxLines To arrLines.GetUpperBound(0)
                            line.AppendLine(arrLines(i))
                        Next
                        IO.File.WriteAllText(strFile, line.ToString)
                    End If
                End If
                logLoesch = True
            End If
        Catch ex As Exception
            logLoesch = True
        End Try
        Try : IO.File.AppendAllText(strFile, Now.ToString & "   " & msg & vbNewLine) : Catch : End Try
        Try
            If fmsg = True Then cMsg.add(msg, "", 0)
        Catch : End Try
        Try
            If fmsg = True Then writeEvent(msg, EventLogEntryType.Error) Else writeEvent(msg, EventLogEntryType.Information)
        Catch : End Try
    End Sub


    Friend Sub writeEvent(ByVal msg As String, ByVal evl As System.Diagnostics.EventLogEntryType)
        Try
            Dim strMsg As String = ""
            If Not (EventLog.SourceExists(My.Application.Info.Title)) Then
                EventLog.CreateEventSource(My.Application.Info.Title, "Application")
            End If
            Const separator As String = "  "
            strMsg &= "<User>Autostart</User>" & separator
            strMsg &= "<Area>Autostart</Area>" & separator

            strMsg &= "<Msg>Autostart / " & msg & "</Msg>" & separator
            strMsg &= "<Date>" & DateValue("" & Now) & "</Date>" & separator
            strMsg &= "<Time>" & TimeValue("" & Now) & "</Time>" & separator
            ' Keeps the text below the event log's size limit for one entry; anything past 30000
            ' characters is dropped.
            If strMsg.Length > 30000 Then strMsg = strMsg.Substring(0, 30000) & "..."
            System.Diagnostics.EventLog.WriteEntry(My.Application.Info.Title, strMsg, evl, 0, 0)
        Catch : End Try
    End Sub

End Module
