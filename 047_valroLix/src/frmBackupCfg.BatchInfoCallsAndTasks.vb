' Shows what a selected backup batch contains, and starts or schedules it, for the backup
' configuration form. The two loaders read a batch definition, either a key=value text file or an
' event-log query XML file, and pass each finding to batchInfoShow under an info label id.
' shellExcecuteEdit and the call handlers take the current row of gridBackupBatches, or the
' focused favorites button, and launch either the configured backup program or notepad; the shared
' Edit process and the aktEditCall flag limit this to one launch. addTask builds a Windows Task
' Scheduler definition from the daily, weekly or monthly controls and registers it, and
' deleteTasks removes the selected tasks. Both pick the target folder by aktTaskSchedulerVersion
' and then reload the task grid through getTasksFromScheduler.
Imports System.ComponentModel
Imports System.Xml
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Imports Microsoft.Win32

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Program type key looked up in addTask; when a program of this type is configured and the
    ''' arguments still contain %sDate or %sTime, the scheduled action runs this helper with the
    ''' real program path as its first argument.
    ''' </summary>
    Private Const BACKUPTYP_HELPER As String = "BACKUPHELPER"

    ''' <summary>
    ''' Reads the file line by line and shows the recognised keys. aktCounter tracks sections: it
    ''' starts at 0, [GLOBAL] sets it to 1 and [DIR000] sets it to 2, so SOURCE lines are shown only
    ''' after a [DIR000] header. The first such SOURCE raises the counter to 3 and later SOURCE
    ''' lines are shown as well, until a [GLOBAL] header resets it.
    ''' </summary>
    Private Sub loadBatchPBackupFile(ByVal path As String, ByVal fileName As String)
        Dim aktCounter As Integer
        Try
            Dim strm As System.IO.StreamReader = Nothing
            Dim aktLine As String
            Dim aktComponents() As String
            Try
                Dim remark As String
                strm = New System.IO.StreamReader(path & "\" & fileName)
                aktLine = strm.ReadLine
                Do Until aktLine Is Nothing
                    ' Splitting on every '=' keeps only the text between the first and second '='.
                    ' For example, "DESTINATION=D:\a=b" shows "D:\a". Keys are matched
                    ' case-insensitively through ToUpper, while values keep their case.
                    aktComponents = aktLine.Split(CChar("="))
                    If aktComponents.Count >= 1 Then
                        Select Case aktComponents(0).ToUpper
                            Case "PROGRAM"
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_TYPE, aktComponents(1))
                            Case "VERSION"
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_PRGVERSION, aktComponents(1))
                            Case "NOTE"
                                ' Surrounding '#' characters are stripped from the note; the
                                ' stripped text is passed to cBase.resStr both as the text and
                                ' inside the "~user.txt~BackupNote~" key.
                                remark = aktComponents(1).Replace("#", "")
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_NOTE, cBase.resStr(remark, "~user.txt~BackupNote~" & remark).Trim)
                            Case "DESTINATION"
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_DEST, aktComponents(1))
                            Case "ZIPNAME"
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_ZIPNAME, aktComponents(1))
                            Case "SOURCE"
                                If aktCounter = 2 Then
                                    batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, aktComponents(1))
                                    aktCounter += 1
                                ElseIf aktCounter > 2 Then
                                    batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, aktComponents(1))
                                End If
                            Case "LASTBACKUP"
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_LASTBAK, aktComponents(1))
                            ' Section headers have no '=', so the whole line is component 0 and is
                            ' compared as a unit; a header with trailing blanks does not match.
                            Case "[DIR000]"
                                aktCounter = 2
                            Case "[GLOBAL]"
                                aktCounter = 1
                            Case "[CLEANUP]"
                                ' The [CLEANUP] header has no value of its own, so the header text
                                ' itself is shown as the note.
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_NOTE, aktComponents(0))
                            Case "DIRECTORY"
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, aktComponents(1))
                            Case "DATE"
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_LASTBAK, aktComponents(1))
                        End Select
                    End If

                    aktLine = strm.ReadLine
                Loop
            Catch fnfex As IO.FileNotFoundException
                ' The full path is wrapped in '#' inside the message and the message is split on
                ' '#', so the path appears on a line of its own. A message such as File
                ' "C:\p\x.ini" missing gives three error lines: File, C:\p\x.ini, and missing,
                ' with double quotes removed. If the path does not occur in the message, the whole
                ' message is shown as one line.
                aktLine = (path & "\" & fileName).Trim
                aktLine = fnfex.Message.Replace(aktLine, "#" & aktLine & "#")
                aktComponents = aktLine.Split(CChar("#"))
                ' aktCounter is reused here as the index over the message parts; Split returns at
                ' least one element, so the first pass of the Do loop always has a part to show.
                aktCounter = 0
                Do
                    batchInfoShow(LOCAL_TEXTID.LBLINFO_ERR, aktComponents(aktCounter).Replace("""", ""))
                    aktCounter += 1
                Loop Until aktCounter >= aktComponents.Length

            Catch ex As Exception
                batchInfoShow(LOCAL_TEXTID.LBLINFO_ERR, ex.Message)
            Finally
                ' strm stays Nothing when opening the file failed, so it is only closed when the
                ' open succeeded; closing happens on both normal and error paths.
                If strm IsNot Nothing Then
                    strm.Close()
                End If
            End Try
        Catch ex As Exception
            ' Reached only for failures outside the inner handlers, for example while showing the
            ' error lines themselves.
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:9>")
        End Try
    End Sub

    ''' <summary>
    ''' Two XML layouts are accepted. In a QueryList, the first Query element's path attribute names
    ''' the log and its text content becomes the single log type. In a Simple block, the child
    ''' elements channel, relativetimeinfo, fromdate/todate, source and level fill the local
    ''' settings. After either layout the summary lines and the destination are shown.
    ''' </summary>
    Private Sub loadBatchBackupEventLogFile(ByVal path As String, ByVal fileName As String)
        Try
            Dim done As Boolean
            Dim aktLogFile As String
            Dim aktLogLevel As String
            Dim aktLogTyp() As String
            Dim relativeTimeInfo As Boolean
            Dim fromToDate As Boolean

            done = False
            aktLogFile = ""
            aktLogLevel = ""
            aktLogTyp = Nothing
            relativeTimeInfo = False
            fromToDate = False

            ' With XmlResolver set to Nothing, the reader resolves no external DTDs or entities
            ' while parsing the file.
            Dim reader As XmlReader = New XmlTextReader(path & "\" & fileName) With {.XmlResolver = Nothing}

            Try
                ' done ends both the outer and the inner loop once the first Query or Simple block
                ' is handled, so any later content in the file is not read.
                Do While reader.Read() And Not done = True
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            Select Case reader.Name.ToLower
                                Case "querylist"
                                    Do While reader.Read() And Not done = True
                                        Select Case reader.NodeType
                                            Case XmlNodeType.Element
                                                ' Only the path attribute is used; id is matched but
                                                ' its value is not stored.
                                                If reader.Name.ToLower = "query" Then
                                                    If reader.AttributeCount > 0 Then
                                                        'erste Version: ID und Path als Attribute abgebildet
                                                        Do While reader.MoveToNextAttribute()
                                                            Select Case reader.Name.ToLower
                                                                Case "id"
                                                                Case "path"
                                                                    aktLogFile = reader.Value.ToString.Trim
                                                            End Select
                                                        Loop
                                                    End If

                                                    If reader.AttributeCount > 0 Then
                                                        'zweite Version: Path als Attribute und Suchtext als Element abgebildet
                                                        Do While reader.MoveToNextAttribute()
                                                            Select Case reader.Name.ToLower
                                                                Case "path"
                                                                    aktLogFile = reader.Value.ToString.Trim
                                                            End Select
                                                        Loop
                                                    End If
                                                    ' After the attribute loop the reader is still on
                                                    ' the Query element's attributes; Read moves to its
                                                    ' content. For <Query Path="x">Security</Query> this
                                                    ' gives aktLogTyp = {"Security"}.
                                                    reader.Read()
                                                    aktLogTyp = New String() {reader.Value.ToString.Trim}
                                                    done = True
                                                End If
                                        End Select
                                    Loop

                                Case "simple"
                                    ' On the first pass the reader is still on <simple> itself,
                                    ' which falls into Case Else and is stepped over. Each
                                    ' ReadElementContentAsString consumes one child element
                                    ' including its end tag. The loop stops at the first
                                    ' end-element node, normally </simple>.
                                    Do
                                        Select Case reader.Name.ToLower
                                            Case "channel"
                                                aktLogFile = reader.ReadElementContentAsString.Trim
                                            Case "relativetimeinfo"
                                                relativeTimeInfo = True
                                                reader.ReadElementContentAsString()
                                            Case "fromdate", "todate"
                                                fromToDate = True
                                                reader.ReadElementContentAsString()
                                            Case "source"
                                                ' Trim runs before Split, so items keep their inner
                                                ' blanks: "Application, System" gives "Application"
                                                ' and " System".
                                                aktLogTyp = reader.ReadElementContentAsString.Trim.Split(CChar(","))
                                            Case "level"
                                                aktLogLevel = reader.ReadElementContentAsString.Trim
                                            Case Else
                                                reader.Read()

                                        End Select
                                    Loop Until reader.NodeType = XmlNodeType.EndElement
                                    done = True
                            End Select
                    End Select
                Loop
                ' These lines are shown even when neither layout was found, in which case the log
                ' name after "Protokoll: " is empty.
                batchInfoShow(LOCAL_TEXTID.LBLINFO_TYPE, "BackupEventLog")
                batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, "Protokoll: " & aktLogFile)
                ' When both relative time and from/to dates are present, only SelectByTime is
                ' shown.
                If relativeTimeInfo Then
                    batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, "SelectByTime")

                ElseIf fromToDate Then
                    batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, "SelectByDate")

                End If
                If aktLogLevel.Length > 0 Then
                    batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, "SelectLevel: " & aktLogLevel)
                End If
                If aktLogTyp IsNot Nothing Then
                    If aktLogTyp.Length > 0 Then
                        ' Types are listed six per line, and continuation lines start with nine
                        ' blanks. For example, eight types give "LogTypSelect: t1 … t6" and then a
                        ' line with t7 and t8, followed by an empty separator line.
                        Dim aktCount As Integer = 0
                        Dim txt As String = "LogTypSelect:"
                        For Each logType As String In aktLogTyp
                            If aktCount >= 6 Then
                                batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, txt)
                                txt = "         "
                                aktCount = 0
                            End If
                            txt &= " " & logType
                            aktCount += 1
                        Next
                        ' A continuation line holding only blanks, as when the remaining types are
                        ' empty strings, is not shown.
                        If txt.Trim.Length > 0 Then
                            batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, txt)
                        End If
                        batchInfoShow(LOCAL_TEXTID.LBLINFO_SRC, "")
                    End If
                End If

                ' The default output pattern is shown unless the event-log backup program's
                ' configured command line contains /OUTPUTFILE=.
                Dim backupProgID As Integer = getBackupProgExeID(BACKUPTYP_BACKUPEVL)
                Dim aktDest As String = "OldLogFiles\EventLog-yyyyMMdd#HH#mm#ss#fff.evtx"
                If backupProgID >= 0 Then
                    'ermitteln des aktuellen /OUTPUTFILE 
                    Dim aktArgs As String = ""
                    aktArgs = getBackupProgData(backupProgID, Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE))
                    If aktArgs.ToUpper.Contains("/OUTPUTFILE=") Then
                        ' The search is case-insensitive, and 12 is the length of "/OUTPUTFILE=".
                        ' For "/X /OUTPUTFILE=D:\Logs\ev.evtx /Y", the value runs from just after
                        ' the '=' to the next blank, giving D:\Logs\ev.evtx. A value containing a
                        ' blank is cut at that blank; with no later blank the value runs to the
                        ' end.
                        Dim anfangPos As Integer = aktArgs.ToUpper.IndexOf("/OUTPUTFILE=")
                        Dim endPos As Integer = aktArgs.IndexOf(" ", anfangPos)
                        If endPos < 0 Then
                            endPos = aktArgs.Length
                        End If
                        aktDest = aktArgs.Substring(anfangPos + 12, endPos - (anfangPos + 12))
                    End If
                End If
                batchInfoShow(LOCAL_TEXTID.LBLINFO_DEST, aktDest)

            Catch ex As Exception

            Finally
                ' Closes the XML reader on both the success and the error path.
                reader.Close()
            End Try

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:10>")
        End Try
    End Sub

    ''' <summary>
    ''' Launches a program for the given batch type. For a BAT-coded program, notepad opens the file
    ''' stored in the exe path column. Otherwise that program runs, with arguments from getArguments
    ''' when withArgs is True. fileName must be non-empty for anything to happen. Edit is created
    ''' once and reused, and aktEditCall is set after a start and not reset here, so later calls
    ''' start nothing.
    ''' </summary>
    Private Sub shellExcecuteEdit(ByVal bakTyp As String, ByVal fileName As String, _
                                  Optional ByVal path As String = "", Optional ByVal withArgs As Boolean = True)
        Try
            If fileName IsNot Nothing Then
                If fileName.Length > 0 Then
                    If Edit Is Nothing Then
                        Edit = New Process
                    End If

                    Dim backupProgID As Integer = getBackupProgExeID(bakTyp)
                    If path.Length = 0 Then
                        path = tslActProjName.Text & "\" & txtBatchPath.Text
                    End If

                    ' A type without a configured program (id below 0) starts nothing.
                    If Not aktEditCall AndAlso backupProgID >= 0 Then
                        ' With EnableRaisingEvents set, the Process object raises its Exited event
                        ' when the started program ends.
                        Edit.EnableRaisingEvents = True
                        ' Without the shell, FileName must be an executable, which is why a batch
                        ' file is opened by passing it to notepad as an argument.
                        Edit.StartInfo.UseShellExecute = False
                        If getBackupProgData(backupProgID, Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)).ToUpper = BACKUPTYP_BAT Then
                            Edit.StartInfo.FileName = "notepad.exe"
                            Edit.StartInfo.Arguments = getBackupProgData(backupProgID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH))
                        Else
                            Edit.StartInfo.FileName = getBackupProgData(backupProgID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH))
                            If withArgs Then
                                Edit.StartInfo.Arguments = getArguments(fileName, backupProgID, True, True)
                            End If
                        End If
                        Edit.Start()
                        aktEditCall = True
                    End If
                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:10>")
        End Try
    End Sub

    ''' <summary>
    ''' When the call-batch menu item is enabled, runs the selected grid row's batch, found by its
    ''' description under the project's batch folder. Otherwise, on the first tab, runs the favorite
    ''' whose button has focus.
    ''' </summary>
    Private Sub callSelectedBatch()
        Try
            If mnuCallBatch.Enabled Then
                With gridBackupBatches
                    ' A negative bookmark for the current row is treated as no row selected.
                    If Not .RowBookmark(.Row) < 0 Then
                        Select Case CStr(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row)).ToUpper()
                            Case BACKUPTYP_PERSBACKUP

                            Case Else

                        End Select
                        ShellExcecuteBatch(tslActProjName.Text & "\" & txtBatchPath.Text, CStr(gridBackupBatches.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row)), False)
                    End If
                End With
            Else
                If tabBackup.SelectedIndex = 0 Then
                    ' Tab: Wunschanrufe
                    If colQuickCalls.Count > 0 Then
                        If grpFavorites.Controls.Count > 0 Then
                            ' aktIndex is 1-based because colQuickCalls.Item is addressed from 1;
                            ' button k-1 maps to favorite k. With three buttons and the second
                            ' focused, aktIndex is 2; with none focused the loop ends at 4 and
                            ' falls back to favorite 1.
                            Dim haben As Integer = grpFavorites.Controls.Count
                            Dim aktIndex As Integer = 1

                            While aktIndex <= haben
                                If grpFavorites.Controls(aktIndex - 1).Focused Then
                                    Exit While
                                End If

                                aktIndex += 1
                            End While

                            If aktIndex > grpFavorites.Controls.Count Then
                                aktIndex = 1
                            End If

                            ' The chosen favorite's position is kept in the form field
                            ' aktQuickCall as well as used for the call.
                            aktQuickCall = aktIndex
                            Dim quickCall As clsQuickCallData = colQuickCalls.Item(aktQuickCall)
                            ShellExcecuteBatch("", quickCall.Descr, False)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Personal-backup rows open their backup program with the row's command as the file argument;
    ''' every other type is edited in the list through editBatchInList.
    ''' </summary>
    Private Sub callEditCmdCfg()
        Try
            With gridBackupBatches
                If Not .RowBookmark(.Row) < 0 Then
                    Select Case CStr(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row)).ToUpper()
                        Case BACKUPTYP_PERSBACKUP
                            shellExcecuteEdit(CStr(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row)), CStr(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).CellText(.Row)), "", True)

                        Case Else
                            editBatchInList()

                    End Select
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the backup program for the selected row's type without arguments; "Dummy" only
    ''' satisfies shellExcecuteEdit's non-empty file name check.
    ''' </summary>
    Private Sub callSelectedBackupProg()
        Try
            If mnuCallBackupPrg.Enabled Then
                With gridBackupBatches
                    If Not .RowBookmark(.Row) < 0 Then
                        Dim backupTyp As String = CStr(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row))
                        shellExcecuteEdit(backupTyp, "Dummy", "", False)
                    End If
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates a scheduled task for the batch whose description equals cmdName. The steps are: find
    ''' the row, fix the task name, confirm, build the trigger and the action, register, then reload
    ''' the task grid. Nothing happens for an empty name or an unknown description.
    ''' </summary>
    Private Sub addTask(ByVal cmdName As String, Optional ByVal path As String = "")
        Try
            If cmdName IsNot Nothing Then
                If cmdName.Trim.Length > 0 Then
                    ' Single quotes are doubled for the DataTable filter expression: Nightly 'A'
                    ' becomes Nightly ''A''. Only the first matching row is used.
                    Dim hrow As DataRow() = dtBackupBatchList.Select(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR) & "='" & cmdName.Replace("'", "''") & "'")
                    If hrow.Count > 0 Then
                        Dim question As String

                        ' 1. Taskname festlegen
                        Dim taskName As String = txtTaskName.Text
                        ' The default name is the description with '.' and ':' replaced by '-',
                        ' for example "Save 1.2 at 10:00" becomes "Save 1-2 at 10-00". A typed
                        ' name is used as entered.
                        If txtTaskName.Text.Length = 0 Then
                            taskName = CStr(hrow(0)(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)))
                            taskName = taskName.Replace(".", "-")
                            taskName = taskName.Replace(":", "-")
                        End If

                        ' 2. Vorbereitung leeres Task, danach zwei unterschiedliche Vorgehensweisen
                        ' 3. Routine spezifisch JOB/BAT (BACKUPBAT)

                        Dim helperProgID As Integer = getBackupProgExeID(BACKUPTYP_HELPER)
                        Dim backupProgID As Integer = getBackupProgExeID(CStr(hrow(0)(Local_Text(LOCAL_TEXTID.COLBATCH_TYP))))
                        question = getResText(LOCAL_TEXTID.QUEST_TASK, Nothing)
                        ' The first replacement inserts the indented description followed by a new
                        ' "%s ", which the second replacement fills with the chosen interval. A
                        ' template "Create %s?" becomes "Create <description> %s ?" and then
                        ' "Create <description> Daily ?".
                        question = question.Replace("%s", (getIdentedText(CStr(hrow(0)(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR))), 5) & "%s "))
                        If rbDaily.Checked Then
                            question = question.Replace("%s", rbDaily.Text)
                        ElseIf rbWeekly.Checked Then
                            question = question.Replace("%s", rbWeekly.Text)
                        Else
                            question = question.Replace("%s", rbMonthly.Text)
                        End If

                        Dim answer As DialogResult = questionAndAnswer(cBase, question, Nothing, getResText(LOCAL_TEXTID.HEADERTASKS_TEXT, Nothing), Nothing, Nothing)
                        ' Any answer other than Yes leaves the scheduler and txtTaskName
                        ' unchanged.
                        If answer = Windows.Forms.DialogResult.Yes Then

                            If path.Length = 0 Then
                                path = tslActProjName.Text & "\" & txtBatchPath.Text
                            End If

                            Dim ts As Microsoft.Win32.TaskScheduler.TaskService = newTaskService()
                            Dim tt As Microsoft.Win32.TaskScheduler.TaskDefinition
                            Dim dtt As New Microsoft.Win32.TaskScheduler.TimeTrigger
                            Dim aktPrivalixTaskIndex As Integer = 0

                            ' With scheduler version 2 the task is stored in the subfolder found
                            ' by getTaskPrivalixFolderIndex. Otherwise it goes to the root folder,
                            ' and the principal settings below are not applied.
                            If aktTaskSchedulerVersion = 2 Then
                                aktPrivalixTaskIndex = getTaskPrivalixFolderIndex()
                            End If
                            tt = ts.NewTask

                            tt.RegistrationInfo.Description = Application.ProductName & " > " & hrow(0)(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR))

                            If aktTaskSchedulerVersion = 2 Then
                                ' The combo index selects the logon type; any other index,
                                ' including -1 when nothing is selected, falls back to the
                                ' interactive token.
                                Select Case cmbTaskRunAs.SelectedIndex
                                    Case 0
                                        tt.Principal.LogonType = TaskScheduler.TaskLogonType.InteractiveToken
                                    Case 1
                                        tt.Principal.LogonType = TaskScheduler.TaskLogonType.InteractiveTokenOrPassword
                                    Case 2
                                        tt.Principal.LogonType = TaskScheduler.TaskLogonType.S4U
                                    Case 3
                                        tt.Principal.LogonType = TaskScheduler.TaskLogonType.ServiceAccount
                                    Case Else
                                        tt.Principal.LogonType = TaskScheduler.TaskLogonType.InteractiveToken
                                End Select
                            End If

                            ' Startzeit und Ausführungszeit festlegen (wann/wie oft)
                            If rbDaily.Checked Then
                                Dim settings As New Microsoft.Win32.TaskScheduler.DailyTrigger()
                                settings.DaysInterval = CShort(1)
                                settings.StartBoundary = dtpDaily.Value
                                tt.Triggers.Add(settings)

                            ElseIf rbWeekly.Checked Then
                                Dim settings As New Microsoft.Win32.TaskScheduler.WeeklyTrigger()
                                settings.WeeksInterval = CShort(1)
                                ' The day mask starts empty. Monday is assigned and later days are
                                ' ORed in, so Monday and Friday checked gives Monday Or Friday.
                                settings.DaysOfWeek = 0
                                If chkMonday.Checked Then
                                    settings.DaysOfWeek = TaskScheduler.DaysOfTheWeek.Monday
                                End If
                                If chkTuesday.Checked Then
                                    settings.DaysOfWeek = settings.DaysOfWeek Or TaskScheduler.DaysOfTheWeek.Tuesday
                                End If
                                If chkWednesday.Checked Then
                                    settings.DaysOfWeek = settings.DaysOfWeek Or TaskScheduler.DaysOfTheWeek.Wednesday
                                End If
                                If chkThursday.Checked Then
                                    settings.DaysOfWeek = settings.DaysOfWeek Or TaskScheduler.DaysOfTheWeek.Thursday
                                End If
                                If chkFriday.Checked Then
                                    settings.DaysOfWeek = settings.DaysOfWeek Or TaskScheduler.DaysOfTheWeek.Friday
                                End If
                                If chkSaturday.Checked Then
                                    settings.DaysOfWeek = settings.DaysOfWeek Or TaskScheduler.DaysOfTheWeek.Saturday
                                End If
                                If chkSunday.Checked Then
                                    settings.DaysOfWeek = settings.DaysOfWeek Or TaskScheduler.DaysOfTheWeek.Sunday
                                End If
                                ' With no day checked, the task is scheduled for Wednesday.
                                If settings.DaysOfWeek = 0 Then
                                    settings.DaysOfWeek = settings.DaysOfWeek Or TaskScheduler.DaysOfTheWeek.Wednesday
                                End If
                                settings.StartBoundary = dtpWeekly.Value
                                tt.Triggers.Add(settings)

                            ElseIf rbMonthly.Checked Then
                                ' All twelve months are set, and the day list is replaced by the
                                ' single value from nupMonthly. A value of 15 runs the task on the
                                ' 15th of every month from the date and time in dtpMonthly.
                                Dim settings As New Microsoft.Win32.TaskScheduler.MonthlyTrigger(1)
                                Dim theDays(0) As Integer
                                settings.MonthsOfYear = (TaskScheduler.MonthsOfTheYear.January Or TaskScheduler.MonthsOfTheYear.February Or TaskScheduler.MonthsOfTheYear.March Or TaskScheduler.MonthsOfTheYear.April Or _
                                                         TaskScheduler.MonthsOfTheYear.May Or TaskScheduler.MonthsOfTheYear.June Or TaskScheduler.MonthsOfTheYear.July Or TaskScheduler.MonthsOfTheYear.August Or _
                                                         TaskScheduler.MonthsOfTheYear.September Or TaskScheduler.MonthsOfTheYear.October Or TaskScheduler.MonthsOfTheYear.November Or TaskScheduler.MonthsOfTheYear.December)
                                theDays(0) = Convert.ToInt32(nupMonthly.Value)
                                settings.DaysOfMonth = theDays
                                settings.StartBoundary = dtpMonthly.Value
                                tt.Triggers.Add(settings)
                            End If

                            Dim ctArguments As String
                            ' The last argument to getArguments is True only when no helper
                            ' program is configured.
                            ctArguments = getArguments(CStr(hrow(0)(Local_Text(LOCAL_TEXTID.COLBATCH_CMD))), backupProgID, False, helperProgID < 0)
                            ' When the helper exists and a %sDate or %sTime placeholder remains,
                            ' the helper becomes the executable and the quoted backup program path
                            ' plus its arguments become the helper's arguments. Otherwise the
                            ' backup program is run directly.
                            If helperProgID >= 0 AndAlso (ctArguments.Contains("%sDate") OrElse ctArguments.Contains("%sTime")) Then
                                tt.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(getBackupProgData(helperProgID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)), _
                                                                            ControlChars.Quote & getBackupProgData(backupProgID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)) & ControlChars.Quote & " " & ctArguments, Nothing))
                            Else
                                tt.Actions.Add(New Microsoft.Win32.TaskScheduler.ExecAction(getBackupProgData(backupProgID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)), ctArguments, Nothing))
                            End If
                            If aktTaskSchedulerVersion = 2 Then
                                ' The task is registered under taskName in the subfolder whose
                                ' index was found earlier.
                                ts.RootFolder.SubFolders(aktPrivalixTaskIndex).RegisterTaskDefinition(taskName, tt)
                            Else
                                ts.RootFolder.RegisterTaskDefinition(taskName, tt)
                            End If

                            ' The grid reload and the clearing of the name happen only after a
                            ' successful registration; on an exception the typed name stays in
                            ' place.
                            getTasksFromScheduler("")
                            txtTaskName.Text = ""
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:11>")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the tasks selected in gridTimerTasks after a confirmation that lists their
    ''' descriptions, then reports the deletion to the user log and reloads the grid.
    ''' </summary>
    Private Sub deleteTasks()
        Try
            With gridTimerTasks
                If .RowCount > 0 And .SelectedRows.Count > 0 Then
                    Dim question As String
                    Dim zeile As String

                    question = getResText(LOCAL_TEXTID.QUEST_DEL, Nothing)
                    zeile = vbCrLf & vbCrLf
                    For Each aktRow As Integer In .SelectedRows
                        ' Each selected description goes on its own line indented by five blanks;
                        ' the same text is reused in the final log message.
                        zeile &= Space(5) & .Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(aktRow) & vbCrLf & "  "
                    Next
                    question = question.Replace("%s", zeile & vbCrLf)

                    Dim answer As DialogResult = questionAndAnswer(cBase, question, Nothing, getResText(LOCAL_TEXTID.HEADERTASKS_TEXT, Nothing), Nothing, Nothing)
                    If answer = Windows.Forms.DialogResult.Yes Then
                        Dim aktRow As Integer = 0
                        Dim ts As Microsoft.Win32.TaskScheduler.TaskService = newTaskService()
                        Dim aktPrivalixTaskIndex As Integer

                        If aktTaskSchedulerVersion = 2 Then
                            aktPrivalixTaskIndex = getTaskPrivalixFolderIndex()
                        End If

                        ' Same folder rule as in addTask. A task that no longer exists is passed
                        ' over; any other failure (deletion denied) is reported and the grid reloaded.
                        For Each aktRow In .SelectedRows
                            If aktTaskSchedulerVersion = 2 Then
                                ts.RootFolder.SubFolders(aktPrivalixTaskIndex).DeleteTask(.Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(aktRow), False)
                            Else
                                ts.RootFolder.DeleteTask(.Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(aktRow), False)
                            End If
                        Next
                        ' The logged message lists every selected name, including any that were
                        ' passed over because they no longer existed.
                        cBase.msgBoxComm(getResText(LOCAL_TEXTID.DONE_DEL, Nothing) & "-" & getResText(LOCAL_TEXTID.HEADERTASKS_TEXT, Nothing) & " " & zeile, clsConnBuilder.enumLogEntry.UserLog, EventLogEntryType.Information, False)

                        getTasksFromScheduler("")

                    End If
                End If
            End With
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:12>")
            ' Reloading after a failure makes the grid show the tasks that remain, including those
            ' deleted before the error.
            getTasksFromScheduler("")
        End Try
    End Sub

End Class
