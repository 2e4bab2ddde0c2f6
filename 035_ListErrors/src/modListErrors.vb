''' <summary>
''' Built once, in projAutostart beside frmListErrors that calls it; ListErrors starts that form.
''' </summary>
Public Module modListErrors


    Friend Enum enumLogEntry
        None = 0
        UserLog = 1
        SystemLog = 2
        ApplicationLog = 3
        ADSLog = 4
        NCLog = 5
        PLCLog = 6
        ResourceLog = 7
        ExternLog = 8
    End Enum
    Public fListErrors As frmListErrors
    Public Declare Auto Function GetAsyncKeyState Lib "user32.dll" _
(ByVal nVirtKey As System.Windows.Forms.Keys) As Short
    Public sDir As String = ""
    Public dDir As String = ""


    ''' <summary>
    ''' Builds a fresh DataSet holding one empty LogDateiTable and hands it back through ds. On
    ''' error it still returns the table, which may not be attached to ds.
    ''' </summary>
    Friend Function addConnTable(ByRef ds As DataSet, Optional ByVal stringDate As Boolean = False) As DataTable
        Dim t As New DataTable
        Dim col As DataColumn
        Try
            ds = New DataSet

            t = New DataTable("LogDateiTable")

            col = New DataColumn("Nr", Type.GetType("System.UInt32") _
           )
            t.Columns.Add(col)

            col = New DataColumn("LogType", Type.GetType("System.UInt32") _
           )
            t.Columns.Add(col)

            ' The caller chooses whether Time holds DateTime values or plain strings.
            If stringDate Then
                col = New DataColumn("Time", Type.GetType("System.String") _
               )
            Else
                col = New DataColumn("Time", Type.GetType("System.DateTime") _
               )
            End If
            t.Columns.Add(col)

            col = New DataColumn("Protocol")
            t.Columns.Add(col)

            col = New DataColumn("Source")
            t.Columns.Add(col)

            col = New DataColumn("Message")
            t.Columns.Add(col)

            col = New DataColumn("Detail")
            t.Columns.Add(col)

            col = New DataColumn("User")
            t.Columns.Add(col)

            col = New DataColumn("EntryType")
            t.Columns.Add(col)

            col = New DataColumn("Entry")
            t.Columns.Add(col)

            ds.Tables.Add(t)
            Return t
        Catch ex As Exception
            MsgBox("Error adTable: " + ex.ToString, _
                   MsgBoxStyle.SystemModal)
        End Try
        Return t
    End Function

    ''' <summary>
    ''' Fills r from one event entry by cutting text between tag pairs in its message. Any exception
    ''' leaves r with only the fields set so far, and the caller still adds it.
    ''' </summary>
    Friend Sub addRow(ByVal EventSource As String, ByVal r As DataRow, ByVal row As Long, ByVal s As EventLogEntry, ByRef appSource As String)
        Dim uname As String = ""
        Dim area As String = ""
        Dim subsource As String = ""
        Dim msg As String = ""
        Dim detail As String = ""
        Dim strstart, strlänge As Integer
        Dim Entry_Typ As String = ""
        Dim noNewSource As Boolean = False
        ' lese User
        Try
            ' Cleared for every entry, so it only reflects the current one.
            appSource = ""
            msg = s.Message
            If s.Message.Length > 0 Then

                ' lese User
                strstart = s.Message.IndexOf("<User>")
                If strstart >= 0 Then
                    ' Example: "<User>ab</User>" gives start 0+6=6 and close tag at 8, so length 2
                    ' yields "ab".
                    strstart = strstart + 6
                    strlänge = s.Message.IndexOf("</User>")
                    ' An empty tag, or a close tag ahead of the open tag, leaves the field empty.
                    If strlänge > strstart Then
                        strlänge = strlänge - strstart
                        uname = s.Message.Substring(strstart, strlänge)
                    End If
                End If

                ' lese Area
                strstart = s.Message.IndexOf("<Area>")
                If strstart >= 0 Then
                    strstart = strstart + 6
                    strlänge = s.Message.IndexOf("</Area>")
                    If strlänge > strstart Then
                        strlänge = strlänge - strstart
                        area = s.Message.Substring(strstart, strlänge)
                    End If
                    ' The "proj" prefix check is case-sensitive.
                    If area.StartsWith("proj") Then
                        area = area.Substring(4)
                    End If
                End If

                ' lese MSG
                strstart = s.Message.IndexOf("<Msg>")
                If strstart >= 0 Then
                    strstart = strstart + 5
                    strlänge = s.Message.IndexOf("</Msg>")
                    If strlänge > strstart Then
                        strlänge = strlänge - strstart
                        msg = s.Message.Substring(strstart, strlänge)
                    Else
                        msg = "See Detail!"
                    End If
                Else
                    ' Without a Msg tag, everything after "</User>" (7 chars) becomes the message.
                    ' Without either tag the whole message is kept.
                    strlänge = s.Message.IndexOf("</User>")
                    If strlänge > 0 Then
                        msg = s.Message.Substring(strlänge + 7)
                    End If
                End If

                ' lese Detail
                strstart = s.Message.IndexOf("<Detail>")
                If strstart >= 0 Then
                    strstart = strstart + 8
                    strlänge = s.Message.IndexOf("</Detail>")
                    If strlänge > strstart Then
                        strlänge = strlänge - strstart
                        detail = s.Message.Substring(strstart, strlänge)
                    End If
                End If

            End If

            r("Nr") = row
            subsource = s.Source
            Dim upperSource As String = subsource.ToUpper
            Entry_Typ = "-System-"
            ' For this source, the application name is taken from the user field when it starts
            ' with "SERVER ". Text before " / " in the message wins when found at index 1 to 19.
            If upperSource = "VBRUNTIME" Then
                If uname.ToUpper.StartsWith("SERVER ") Then
                    subsource = uname
                    Entry_Typ = subsource
                    appSource = subsource
                End If
                strstart = msg.IndexOf(" / ")
                If strstart > 0 And strstart < 20 Then
                    subsource = msg.Substring(0, strstart)
                    Entry_Typ = subsource
                    appSource = subsource
                End If
            End If
            ' PROJ and PROG sources keep their own name. Everything else is labelled "-System-".
            If upperSource.StartsWith("PROJ") Then
                Entry_Typ = subsource
                appSource = subsource
            End If
            If upperSource.StartsWith("PROG") Then
                Entry_Typ = subsource
                appSource = subsource
            End If


            r("Protocol") = EventSource
            r("Source") = subsource
            r("Time") = s.TimeGenerated
            r("User") = uname
            r("Message") = msg.Trim
            r("Detail") = detail.Trim
            r("EntryType") = Entry_Typ
            r("LogType") = s.EntryType

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gathers every log, numbers the rows newest first and writes the DataSet as XML named by the
    ''' current time. Given a day (exportDailyEvents), only that day's entries are written, to a file
    ''' named by the day, yyyyMMdd.ev. Returns True when the file was written.
    ''' </summary>
    Public Function exportEvents(Optional ByVal day As String = "") As Boolean
        Dim eventsSources As New Collection
        Dim i As Integer
        Dim regValue As String = ""
        Dim dt As DataTable = Nothing
        Dim ds As DataSet = Nothing
        Dim dirToExport As String = "c:\EventExports"
        Dim dv As DataView
        Dim cp As New clsProgress(Nothing)

        Try
            ' A failure here is ignored, and the later write then fails.
            If Not (IO.Directory.Exists(dirToExport)) Then
                IO.Directory.CreateDirectory(dirToExport)
            End If
        Catch ex As Exception
        End Try

        Try
            ' Quelle aktualisieren
            Dim SubKey As String = "SYSTEM\CurrentControlSet\Services\EventLog"
            Dim regSubkeys As String()
            Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SubKey)
                regSubkeys = regKey.GetSubKeyNames()
            End Using
            For i = 0 To regSubkeys.Length - 1
                regValue = regSubkeys(i)
                ' Keying the collection by name stops a log from being read twice.
                If Not eventsSources.Contains(regValue) Then
                    eventsSources.Add(regValue, regValue)
                End If
            Next

            ' Application and System are added explicitly in case the registry list lacks them.
            regValue = "Application"
            If Not eventsSources.Contains(regValue) Then
                eventsSources.Add(regValue, regValue)
            End If
            regValue = "System"
            If Not eventsSources.Contains(regValue) Then
                eventsSources.Add(regValue, regValue)
            End If
        Catch ex As Exception
            ' The registry is unreadable, so only the two standard logs are tried.
            Try
                regValue = "Application"
                eventsSources.Add(regValue, regValue)
                regValue = "System"
                eventsSources.Add(regValue, regValue)

            Catch ex2 As Exception
            End Try
        End Try

        Try
            dt = addConnTable(ds)
            ' Laden aller Meldungen in eine Liste
            For Each regValue In eventsSources
                Try
                    ' A log that throws is read once more before being skipped.
                    GetAllEvents(dt, regValue, cp)
                Catch ex As Exception
                    Try
                        GetAllEvents(dt, regValue, cp)
                    Catch ex2 As Exception
                    End Try
                End Try
            Next
            ' Sort List
            dv = dt.DefaultView
            ' The view does not reorder the table rows, so the written XML keeps insertion order.
            ' Only the renumbered Nr carries the time order.
            dv.Sort = "Time DESC"

            Try
                Dim i1 As Integer = 1
                For Each rView As DataRowView In dv
                    ' Replaces the per-log numbers with one sequence over all logs, where 1 is the
                    ' newest entry.
                    rView("Nr") = i1
                    i1 += 1
                Next
            Catch ex As Exception
            End Try

            If day <> "" Then
                Dim d As Date = CDate(day).Date
                For Each r As DataRow In dt.Select()
                    If CDate(r("Time")).Date <> d Then r.Delete()
                Next
                dt.AcceptChanges()
                ds.WriteXml(dirToExport + "\" + Format(d, "yyyyMMdd") + ".ev")
                exportEvents = True
                Exit Try
            End If

            ' Copy all protocolls
            ds.WriteXml(dirToExport + "\" + Format(Now, "yyyyMMdd-HHmmss") + ".ev")
            exportEvents = True

        Catch ex As Exception
            MsgBox("Error exportEvents : " + ex.ToString, MsgBoxStyle.SystemModal)
        End Try

        Try
            ' Kept in its own Try so a close failure cannot escape the export.
            cp.close()
            cp = Nothing
        Catch ex As Exception
        End Try

    End Function


    Friend Sub GetAllEvents(ByVal t As DataTable, ByVal Eventsource As String, ByVal cp As clsProgress)

        Dim evLog As EventLog = Nothing
        Try
            Dim r As DataRow
            Dim ii As Long
            Dim source As String
            evLog = New EventLog(Eventsource)
            Dim aktEintragszahl As Integer = 0
            Dim s As EventLogEntry
            Dim appSource As String = ""

            Try
                ' Counting entries fails without sufficient rights; the log is then skipped after
                ' a message.
                aktEintragszahl = evLog.Entries.Count - 1
            Catch ex As Exception
                MsgBox("Error read Event Protocoll :" + Eventsource + vbCrLf + "Please run your process as Administrator !", MsgBoxStyle.SystemModal)
                Exit Sub
            End Try
            cp.text = "Read Protokoll: " + Eventsource
            cp.refresh()

            ii = 1
            ' Walks indexes from Count-1 down to 0, so each log is read newest first.
            While aktEintragszahl >= 0
                s = evLog.Entries.Item(aktEintragszahl)
                aktEintragszahl -= 1
                source = s.Source.ToUpper
                r = t.NewRow
                addRow(Eventsource, r, ii, s, appSource)

                t.Rows.Add(r)
                ii += 1
                cp.text = Eventsource & " Read Msg= " & ii & " from " & evLog.Entries.Count
                source = ""
            End While
            Try
                evLog.Close()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox("Error getAllEvents : " + ex.ToString, MsgBoxStyle.SystemModal)
        Finally
            Try
                If evLog IsNot Nothing Then evLog.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when the identity or role check throws.
    ''' </summary>
    Private Function isAdmin() As Boolean
        Dim retVal As Boolean = False
        Try
            Dim identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
            Dim principal As New System.Security.Principal.WindowsPrincipal(identity)
            retVal = principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
        Catch ex As Exception

        End Try
        Return retVal

    End Function


    ''' <summary>
    ''' Exports the entries of one day (a date string, e.g. yesterday's short date) to yyyyMMdd.ev.
    ''' </summary>
    Public Sub exportDailyEvents(ByVal day As String)
        Try
            exportEvents(day)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the event list, or brings the open one to the front. A file (.ev or a Windows XML
    ''' export) is imported in place of reading the local logs.
    ''' </summary>
    Public Sub showErrors(ByVal owner As Form, ByVal file As String)
        Try
            sDir = file
            If fListErrors Is Nothing Then
                ' Load reads sDir: empty reads the logs, else the file is imported.
                fListErrors = New frmListErrors
                fListErrors.Show(owner)
            Else
                fListErrors.WindowState = FormWindowState.Normal
                fListErrors.BringToFront()
                If file <> "" Then fListErrors.importEV(file)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears every event log of this computer; a log that cannot be cleared is left as it is.
    ''' </summary>
    Public Sub deleteAllEvents()
        For Each l As EventLog In EventLog.GetEventLogs()
            Try
                l.Clear()
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Fills User, Message and Detail of r from the tags of an imported event text, as addRow does
    ''' for a local entry; a text without tags leaves r as it is. A provider named proj* or prog*
    ''' becomes the entry type.
    ''' </summary>
    Friend Sub addRowText(ByVal text As String, ByVal r As DataRow)
        Try
            Dim tagText = Function(tag As String) As String
                              Dim a As Integer = text.IndexOf("<" & tag & ">")
                              If a < 0 Then Return Nothing
                              a += tag.Length + 2
                              Dim b As Integer = text.IndexOf("</" & tag & ">")
                              If b > a Then Return text.Substring(a, b - a)
                              Return ""
                          End Function
            Dim v As String
            v = tagText("User")
            If v IsNot Nothing Then r("User") = v
            v = tagText("Msg")
            If v IsNot Nothing Then r("Message") = IIf(v = "", "See Detail!", v.Trim)
            v = tagText("Detail")
            If v IsNot Nothing Then r("Detail") = v.Trim
            Dim src As String = r("Source").ToString
            If src.ToUpper.StartsWith("PROJ") Or src.ToUpper.StartsWith("PROG") Then
                r("EntryType") = src
            End If
        Catch ex As Exception
        End Try
    End Sub

End Module
