' Tracks tool maintenance in the ToolReady table of the production log database. tmrWartung is the
' periodic entry point. On its first call it shows every due maintenance message, and it repeats
' them every wartungsMsgIntervall minutes. It also handles one-off requests passed through the
' registry via msgTreatmLog, and once per calendar day it calls addWartungsDay to advance the rows
' kept per day. showWartungMsg builds one message box per due row, whose button opens the
' maintenance chart through openWartungChart, and insWartungMsg writes a ProductionLog entry for a
' tool change or a completed maintenance.
Option Explicit On

Imports System.Windows.Forms

Module modWartung

    ''' <summary>
    ''' Lists every ToolReady row with its remaining counter (DiffCounter), remaining time
    ''' (DiffTime) and the share of the counter used, rounded to a whole percent. For example, a
    ''' counter of 45 with a max of 60 gives 75. A max counter of 0 yields Percent 0. Grouping on
    ''' every selected column merges identical rows, and rows sort by the unrounded percent, highest
    ''' first, then by ToolNo.
    ''' </summary>
    Friend Const sqlSortToolReady As String = "" _
            & "SELECT ToolReady.Machine, ToolReady.Area, ToolReady.ToolNo, ToolReady.ToolDescription, " _
            & "ToolReady.TreatmentNo, ToolReady.TreatmentDescription, ToolReady.TreatmentCounter, " _
            & "ToolReady.MaxTreatmentCounter, ToolReady.TreatmentTime, ToolReady.MaxTreatmentTime, " _
            & "ToolReady.MaxTreatmentCounter-ToolReady.TreatmentCounter AS DiffCounter, " _
            & "MaxTreatmentTime-TreatmentTime AS DiffTime , " _
            & "Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0) AS Percent " _
            & "From ToolReady GROUP BY ToolReady.Machine, ToolReady.Area, " _
            & "ToolReady.ToolNo, ToolReady.ToolDescription, ToolReady.TreatmentNo, " _
            & "ToolReady.TreatmentDescription, ToolReady.TreatmentCounter, ToolReady.MaxTreatmentCounter, " _
            & "ToolReady.TreatmentTime, ToolReady.MaxTreatmentTime, " _
            & "ToolReady.MaxTreatmentCounter-ToolReady.TreatmentCounter, MaxTreatmentTime-TreatmentTime, " _
            & "Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0) " _
            & "ORDER BY IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0) DESC, " _
            & "ToolReady.ToolNo;"

    Friend Sub tmrWartung()
        ' Static keeps the time of the last display across calls. It stays Nothing only until the
        ' first call, which is how the first run is detected.
        Static lastWartungMsg As Object

        Try
            Dim DiffMin As Long

            If lastWartungMsg = Nothing Then
                lastWartungMsg = Now()
                Dim WarnInfo As String

                WarnInfo = app.resStr(" tool treatments left before Maintenance!")
                WarnInfo = app.resStr("Tool:")
                WarnInfo = app.resStr("Maintenance for Tool No:")
                WarnInfo = app.resStr("should be done please!")

                ' The inner Try keeps a failing first display from skipping the interval check and
                ' msgTreatmLog below.
                Try
                    showWartungMsg()
                Catch ex As Exception
                End Try
            End If

            ' These are the minutes since the last display. For example, last shown at 10:00, now
            ' 10:31 and an interval of 30 give 31 >= 30, so the messages are shown again and the
            ' timer restarts at 10:31. An interval of 0 or less turns off repeats.
            DiffMin = DateDiff("n", lastWartungMsg, Now())

            If wartungsMsgIntervall > 0 Then
                If DiffMin >= wartungsMsgIntervall Then
                    lastWartungMsg = Now()
                    showWartungMsg()
                End If
            End If

            ' The registry requests are polled on every tick, independent of the display interval.
            msgTreatmLog()
        Catch ex As Exception
        End Try

        ' This sits in a separate Try so the day rollover still runs when messaging failed.
        Try
            Dim letzterDerTages As String
            letzterDerTages = CStr(clsBDA.letzterWartungsTag)
            ' The stored day is compared as a yyyy.MM.dd string. When it differs, the new day is
            ' stored before addWartungsDay runs, so a given stored day triggers the increment only
            ' once.
            If letzterDerTages <> Format(Now(), "yyyy.MM.dd") Then
                letzterDerTages = Format(Now(), "yyyy.MM.dd")
                clsBDA.setLetzterWartungsTag(letzterDerTages)

                addWartungsDay()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With toolNo 0, all due rows are shown. Otherwise only the given tool/treatment pair is
    ''' shown, and only if it is due. Errors are suppressed throughout, and only the connection open
    ''' and the query are checked.
    ''' </summary>
    Friend Sub showWartungMsg(Optional ByVal toolNo As Long = 0, Optional ByVal treatmNo As Long = 0)
        On Error Resume Next

        Dim strSQL, msgTitle, msgText, dbName As String
        Dim flagVisible As Boolean = False
        Dim flagFirstloop As Boolean = True
        Dim fieldVisibleExist As Boolean = False

        If flagMachineVersion <= 0 Then
            'nicht möglich das das zweite programm in die DB schreibt (z.B._oneToDo)
            Exit Sub
        End If

        Err.Clear()

        Dim connWartung As New ADODB.Connection
        dbName = appPath & "\System\ProductionLog.mdb"
        ' A non-empty BDAConnectionString replaces the local ProductionLog.mdb path. getConnStr
        ' builds the ADO connection string from either one.
        If BDAConnectionString <> "" Then dbName = BDAConnectionString
        connWartung.ConnectionString = getConnStr(dbName)
        connWartung.Open()

        If Err.Number <> 0 Then
            Exit Sub
        End If

        Dim rsWartung As New ADODB.Recordset

        If toolNo = 0 Then
            ' A row is due when its counter reached its max, or its time reached its max, with
            ' that max above 0. A max of 0 disables that limit. For example, a counter of 60 with
            ' a max of 60 is due, but with a max of 0 it is never due by counter.
            strSQL = "Select * from ToolReady where (((TreatmentCounter >= MaxTreatmentCounter) and (MaxTreatmentCounter > 0)) or ((TreatmentTime >= MaxTreatmentTime) and (MaxTreatmentTime > 0))) order by ToolNo,TreatmentNo desc;"
        Else
            strSQL = "Select * from ToolReady where (((TreatmentCounter >= MaxTreatmentCounter) and (MaxTreatmentCounter > 0)) or ((TreatmentTime >= MaxTreatmentTime) and (MaxTreatmentTime > 0))) and (ToolNO=" & toolNo & " and TreatmentNo=" & treatmNo & ");"
        End If
        rsWartung.Open(strSQL, connWartung)

        If Err.Number <> 0 Then
            app.msgBoxComm("Error generating Maitenance Messages: " & vbNewLine & Err.Description)
        Else
            If Not rsWartung.BOF Then rsWartung.MoveFirst()
            Do Until rsWartung.EOF
                ' The Visible column is looked for only on the first row, since every row has the
                ' same columns. Without that column, every due row is shown.
                If flagFirstloop Then
                    For Each f1 As ADODB.Field In rsWartung.Fields
                        If f1.Name.ToUpper() = "VISIBLE" Then
                            fieldVisibleExist = True
                        End If
                    Next
                    flagFirstloop = False
                End If
                flagVisible = True
                If fieldVisibleExist Then
                    flagVisible = CBool(rsWartung.Fields("Visible").Value)
                End If
                If flagVisible Then
                    msgTitle = app.resStr("Maintenance for Tool No:")
                    msgText = app.resStr("should be done please!")
                    Dim msgInfo As New ProjNetMain.clsMsgBoxFunc
                    ' The second button, labelled Wartung, calls openWartungChart and closes the
                    ' box.
                    msgInfo.fkt2Callback = AddressOf openWartungChart
                    msgInfo.fkt2Prompt = "Wartung"
                    msgInfo.fkt2Image = fRefresh.ImgFkt.Images("Wartung32.png")
                    msgInfo.fkt2CloseAfterPress = True
                    msgInfo.OKButtonMappingFkt1 = True
                    ' The help file defaults to <ToolNo>.pdf, and a HelpFile value of "-1" means
                    ' the same default. Any other non-empty value names a file in the same folder.
                    ' For example, ToolNo 12 with an empty HelpFile gives ...\HelpFile\12.pdf. A
                    ' file that does not exist clears the entry.
                    msgInfo.helpFile = app.appPath & "\Bilder\Wartung\HelpFile\" & rsWartung.Fields("ToolNo").Value & ".pdf"
                    Dim testValue As String = ""
                    testValue = CStr(rsWartung.Fields("HelpFile").Value)
                    If testValue <> "" Then
                        If testValue = "-1" Then
                            msgInfo.helpFile = app.appPath & "\Bilder\Wartung\HelpFile\" & rsWartung.Fields("ToolNo").Value & ".pdf"
                        Else
                            msgInfo.helpFile = app.appPath & "\Bilder\Wartung\HelpFile\" & testValue
                        End If
                    End If
                    If Not System.IO.File.Exists(msgInfo.helpFile) Then
                        msgInfo.helpFile = ""
                    End If
                    ' The picture follows the same rule as the help file, with <ToolNo>.jpg as the
                    ' default and ToolPicture as the override column.
                    msgInfo.msgPicture = app.appPath & "\Bilder\Wartung\ToolPicture\" & rsWartung.Fields("ToolNo").Value & ".jpg"
                    Dim testPicture As String = ""
                    testPicture = CStr(rsWartung.Fields("ToolPicture").Value)
                    If testPicture <> "" Then
                        If testPicture = "-1" Then
                            msgInfo.msgPicture = app.appPath & "\Bilder\Wartung\ToolPicture\" & rsWartung.Fields("ToolNo").Value & ".jpg"
                        Else
                            msgInfo.msgPicture = app.appPath & "\Bilder\Wartung\ToolPicture\" & testPicture
                        End If
                    End If
                    If Not System.IO.File.Exists(msgInfo.msgPicture) Then
                        msgInfo.msgPicture = ""
                    End If
                    Err.Clear()
                    app.msgBoxComm(msgTitle & " " & rsWartung.Fields("ToolNo").Value & vbNewLine & "(" & rsWartung.Fields("ToolDescription").Value & ")" & vbNewLine & msgText, msgInfo)
                End If
                Err.Clear()
                rsWartung.MoveNext()
            Loop
        End If
        rsWartung.Close()
        connWartung.Close()
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Used as the message box callback; it always returns 0.
    ''' </summary>
    Private Function openWartungChart() As Integer
        Dim result As Integer = 0
        Try
            ' showFrm may throw when the form is already open, and that exception is ignored.
            fShowWartungChart.showWartung(False)
            Try
                app.showFrm(fShowWartungChart, "")
            Catch ex As Exception
                'nur wenn das Formular nicht schon offen ist
            End Try
            ' Setting TopMost and then clearing it brings the chart to the front without pinning
            ' it above other windows.
            fShowWartungChart.TopMost = True
            fShowWartungChart.TopMost = False
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Handles requests stored in the registry value ProdStat-Server/RunOnce. Entries are separated
    ''' by '#', and each entry is split on '-'. The second and third parts are the tool and
    ''' treatment numbers, and the first part is ignored. For example, "a-12-3#a-7-0" calls
    ''' showWartungMsg(12,3) and then showWartungMsg(7,0).
    ''' </summary>
    Private Sub msgTreatmLog()
        On Error Resume Next

        If flagMachineVersion <= 0 Then
            'nicht möglich das das zweite programm in die DB schreibt (z.B._oneToDo)
            Exit Sub
        End If

        Dim regisIn As String = ""
        regisIn = modRegistry.readOptionRegistry("ProdStat-Server", "RunOnce")
        If regisIn <> "" Then

            ' The value is cleared before processing, so each stored request is handled at most
            ' once even if showing it fails.
            modRegistry.writeOptionRegistry("ProdStat-Server", "RunOnce", "")
            Dim toolAndTreatm As String()
            Dim oneTool As String()

            toolAndTreatm = Split(regisIn, "#")
            Dim i As Integer
            For i = 0 To toolAndTreatm.GetUpperBound(0)
                If toolAndTreatm(i) <> "" Then
                    oneTool = Split(toolAndTreatm(i), "-")
                    ' Entries with fewer than three parts are skipped.
                    If oneTool.GetUpperBound(0) < 2 Then
                        Continue For
                    End If
                    ' Val returns 0 for non-numeric text, and a tool number of 0 makes
                    ' showWartungMsg show all due rows instead of one.
                    showWartungMsg(CLng(Val(oneTool(1))), CLng(Val(oneTool(2))))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Rows with TreatmentNo -1 are advanced once per day. TreatmentTime grows by 864000 and
    ''' TreatmentCounter by 1. For example, time 0 and counter 4 become 864000 and 5. The database
    ''' is always opened at the local ProductionLog.mdb path.
    ''' </summary>
    Private Sub addWartungsDay()
        On Error Resume Next
        Err.Clear()

        Dim db As DAO.Database
        Dim rs1 As DAO.Recordset
        Dim checkFeld As Long
        Dim strSQL As String
        Dim dbEngine As New DAO.DBEngine
        db = dbEngine.OpenDatabase(appPath & "\System\ProductionLog.mdb")
        If Err.Number <> 0 Then
            Exit Sub
        End If

        rs1 = Nothing

        strSQL = "Select * from ToolReady where TreatmentNo=-1;"

        rs1 = db.OpenRecordset(strSQL)
        If Err.Number <> 0 Then
            app.msgBoxComm("Error generating Maitenance Messages: " & vbNewLine & Err.Description)
        Else
            If Not rs1.BOF Then rs1.MoveFirst()
            Do Until rs1.EOF
                rs1.Edit()

                checkFeld = 0
                ' Resetting to 0 first matters under On Error Resume Next. If the field cannot be
                ' converted, for example when it is Null, the value stays 0, so the written result
                ' becomes 864000 (or 1 for the counter) rather than a leftover value.
                checkFeld = CLng(rs1.Fields("TreatmentTime").Value)
                checkFeld += (1440 * 60 * 10) '=> 10 Days
                rs1.Fields("TreatmentTime").Value = checkFeld

                checkFeld = 0
                checkFeld = CLng(rs1.Fields("TreatmentCounter").Value)
                checkFeld += 1
                rs1.Fields("TreatmentCounter").Value = checkFeld
                rs1.Update()
                rs1.MoveNext()
            Loop
        End If
        rs1.Close()
        db.Close()
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Logs a change for one tool/treatment pair. A treatment number of -1 or below is logged as
    ''' MaintenanceDoneMsg, anything else as ToolChanged. A tool number of 0 is ignored.
    ''' </summary>
    Friend Sub insWartungMsg(toolNo As Long, treatmNo As Long)
        On Error Resume Next
        If toolNo = 0 Then
            Exit Sub
        End If
        Err.Clear()

        Dim db As DAO.Database
        Dim rsWartung As DAO.Recordset
        Dim rsLog As DAO.Recordset
        Dim strSQL As String
        Dim dbEngine As New DAO.DBEngine

        db = dbEngine.OpenDatabase(appPath & "\System\ProductionLog.mdb")

        If Err.Number <> 0 Then
            Exit Sub
        End If

        rsWartung = Nothing
        rsLog = Nothing

        strSQL = "Select * from ToolReady where (ToolNO=" & toolNo & " and TreatmentNo=" & treatmNo & ");"

        rsWartung = db.OpenRecordset(strSQL)
        If Err.Number <> 0 Then
            app.msgBoxComm("Error generating Maitenance Messages: " & vbNewLine & Err.Description)
        Else
            ' MoveFirst on an empty recordset raises an error that On Error Resume Next ignores.
            ' The EOF-and-BOF test then detects that the pair does not exist, and nothing is
            ' logged.
            rsWartung.MoveFirst()
            If rsWartung.EOF And rsWartung.BOF Then
                rsWartung.Close()
                db.Close()
                Exit Sub
            End If

            strSQL = "Select * from ProductionLog"
            Err.Clear()
            rsLog = db.OpenRecordset(strSQL)
            If Err.Number <> 0 Then
                app.msgBoxComm("Error generating Maitenance Messages: " & vbNewLine & Err.Description)
            Else
                rsLog.AddNew()
                ' Date and time are stored as text in the system's short date and short time
                ' formats.
                rsLog.Fields("MsgDate").Value = Format(Now(), "Short Date")
                rsLog.Fields("MsgTime").Value = Format(Now(), "Short Time")
                rsLog.Fields("UserName").Value = app.getCurrendUserName()
                rsLog.Fields("ShiftNo").Value = app.getCurrendShiftNr
                rsLog.Fields("Machine").Value = rsWartung.Fields("Machine").Value
                rsLog.Fields("Area").Value = rsWartung.Fields("Area").Value
                If treatmNo <= -1 Then
                    rsLog.Fields("LogType").Value = "MaintenanceDoneMsg"
                Else
                    rsLog.Fields("LogType").Value = "ToolChanged"
                End If
                rsLog.Fields("MsgType").Value = "1"
                rsLog.Fields("MsgID").Value = toolNo
                rsLog.Fields("MsgText").Value = rsWartung.Fields("ToolDescription").Value
                rsLog.Fields("MsgDescription").Value = rsWartung.Fields("TreatmentDescription").Value
                ' If the Counter field cannot be set, the counter value is written at the front of
                ' MsgText instead.
                Err.Clear()
                rsLog.Fields("Counter").Value = rsWartung.Fields("TreatmentCounter").Value
                If Err.Number <> 0 Then
                    rsLog.Fields("MsgText").Value = "Init Counter value: " & rsWartung.Fields("TreatmentCounter").Value & " / " & rsLog.Fields("MsgText").Value
                End If

                Dim wDiffTimeinSec As Long
                Dim sqlWAktTime As Object = Nothing
                ' When DeleteDate compares equal to Nothing, it is set to now and saved, so that
                ' logging records a Duration near 0. Duration is the number of seconds since
                ' DeleteDate, clamped to 0. For example, 08:00:00 to 08:05:30 gives 330.
                sqlWAktTime = rsWartung.Fields("DeleteDate").Value
                If sqlWAktTime = Nothing Then
                    sqlWAktTime = Now()
                    rsWartung.Edit()
                    rsWartung.Fields("DeleteDate").Value = sqlWAktTime
                    rsWartung.Update()
                End If

                wDiffTimeinSec = 0
                wDiffTimeinSec = DateDiff("s", sqlWAktTime, Now)
                If wDiffTimeinSec < 0 Then wDiffTimeinSec = 0
                rsLog.Fields("Duration").Value = wDiffTimeinSec

                rsLog.Update()
            End If
        End If

        rsWartung.Close()
        rsLog.Close()
        db.Close()
        Err.Clear()
    End Sub

End Module
