' Refreshes the form's production overview for one day by reading a machine's production log over
' OleDb. initData picks the database for the selected machine from dicMachine and opens or reuses
' the shared conn. When the database changed or a refresh asked for it, it rebuilds the day, week,
' month and year dictionaries from the distinct MsgDate values. It then builds the shared aktWhere
' filter from the chosen day, shift, user, machine and area, and every later query appends it.
' Status rows become chart series and running totals, and dsAnz gets tool, ReCut and bar tables
' plus an "Allgemein" summary. Only when work is not busy are the date picker, chart and grids
' updated; cursor, old-dataset cleanup and export are handled at ende, and only when useWorker is
' 0.
Imports System.Data.OleDb
Imports System.Globalization

Partial Friend Class frmBDAStart
	Inherits System.Windows.Forms.Form
    Private initDataRuns As Boolean                             ' läuft initData schon?
    Private openedDbPath As String = ""                  ' Pfad der zuletzt geöffneten Datenbank
    ''' <summary>
    ''' The initDataRuns guard makes a call that arrives during a run return at once. Every path
    ''' after the guard ends at the ende label, which clears the guard again: the early Exit Try,
    ''' the jump after a failed open, and the normal end. Most steps sit in their own Try, so one
    ''' failing query only sets anzErr. The remaining steps then run with whatever tables dsAnz
    ''' holds.
    ''' </summary>
    Sub initData()

        If initDataRuns = True Then Exit Sub
        initDataRuns = True
        Dim row As DataRow
        Dim sqlSelect As String
        Dim minDatum As DateTime
        Dim aktDatum As DateTime
        Dim d, t, akMaxDay, dd As DateTime
        Dim autoZeit, fehlZeit, pauseZeit, begrFehlzeit, stopZeit As Integer
        Dim tempt, timeAuto, timeStop As Double
        Dim sTemp As String

        Dim ix, lastIndex As Integer
        Dim diffSec, diffSecStop As Integer
        Dim ges As Integer
        Dim maxVal As Double
        Dim usr As String
        Dim pieceCounter, gesamtteile, diff As Integer
        Dim diffstuecke As Double
        Dim gesBarlen, gesPartlen, gesRestlen, gesWastelen As Integer
        Dim anzstaebe, anz As Integer
        Dim setMinMax As Boolean = False
        Dim first As Boolean = False
        Dim mSch As modBDA.clsSchichtzeit = Nothing
        Dim hasPause As Boolean
        Dim testNew As Boolean
        Dim check As Integer

        Try
            ' prgValue records the current stage, counting up through the run, and is set back to
            ' 0 once the data tables are built.
            prgValue = 1
            ' A flagRefresh of 1 forces the date dictionaries to be rebuilt further down through
            ' setMinMax. The flag is reset to 0 right after, so each request is honoured by a
            ' single run.
            check = flagRefresh
            Select Case check
                Case 1
                    setMinMax = True
                Case Else
            End Select
        Catch ex As Exception
            anzErr = ex.ToString
        End Try
        Try
            ' The wait cursor is only set when useWorker is 0. ende restores the default cursor
            ' under the same condition.
            If useWorker = 0 Then
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            End If
        Catch ex As Exception
            anzErr = ex.ToString
        End Try
        flagRefresh = 0
        Try
            ' With no machine selected, the date dictionaries are always rebuilt. The database is
            ' then looked up in this order: the configured connection string,
            ' appPath\ProductionLog.mdb, then appPath\System\ProductionLog.mdb.
            If (aktMachine = "") Then
                setMinMax = True
                If dicMachine.Count = 0 Then
                    modBDA.aktmPath = ""
                    If modBDA.BDAConnectionString <> "" Then
                        sTemp = modBDA.BDAConnectionString
                        modBDA.aktmPath = sTemp
                    Else
                        ' dicMachine is still empty at the second file check, so the System
                        ' subfolder path replaces the first one whenever both files exist.
                        sTemp = modBDA.appPath & "\ProductionLog.mdb"
                        If System.IO.File.Exists(sTemp) Then
                            modBDA.aktmPath = sTemp
                        End If
                        If dicMachine.Count = 0 Then
                            sTemp = modBDA.appPath & "\" & "System\ProductionLog.mdb"
                            If System.IO.File.Exists(sTemp) Then
                                modBDA.aktmPath = sTemp
                            End If
                        End If
                    End If
                    ' A found database is registered as machine "Local" with index 0 in both
                    ' dictionaries. zyklusTakt comes from slot 0 of the machine values and falls
                    ' back to slot 0 of the settings when that is 0.
                    If modBDA.aktmPath <> "" Then
                        aktMachine = "Local"
                        modBDA.zyklusTakt = modBDA.zyklusTaktMachine(0)
                        If modBDA.zyklusTakt = 0 Then
                            modBDA.zyklusTakt = modBDA.zyklusTaktSettings(0)
                        End If
                        dicMachine.Add(aktMachine, modBDA.aktmPath)
                        dicIndex.Add(aktMachine, 0)
                    End If
                Else
                    ' With machines configured but none selected, the first key is taken. The
                    ' cycle value here is read from slot 0, not through dicIndex.
                    modBDA.aktmPath = ""
                    aktMachine = dicMachine.Keys(0)
                    modBDA.zyklusTakt = modBDA.zyklusTaktMachine(0)
                    If modBDA.zyklusTakt = 0 Then
                        modBDA.zyklusTakt = modBDA.zyklusTaktSettings(0)
                    End If
                    If dicMachine.Keys.Contains(aktMachine) = True Then
                        sTemp = dicMachine(aktMachine)
                        modBDA.aktmPath = sTemp
                    End If
                End If
            Else
                ' For a selected machine, dicIndex gives its slot in the per-machine cycle arrays.
                ' A 0 in zyklusTaktMachine falls back to the zyklusTaktSettings value of the same
                ' slot.
                modBDA.aktmPath = ""
                If dicMachine.Keys.Contains(aktMachine) = True Then
                    sTemp = dicMachine(aktMachine).Trim
                    modBDA.zyklusTakt = modBDA.zyklusTaktMachine(dicIndex(aktMachine))
                    If modBDA.zyklusTakt = 0 Then
                        modBDA.zyklusTakt = modBDA.zyklusTaktSettings(dicIndex(aktMachine))
                    End If
                    ' The trimmed dicMachine entry is read three ways. Text starting with PROVIDER
                    ' is kept as a full connection string, and text ending in .MDB is a file path.
                    ' Anything else is treated as a folder holding productionlog.mdb, so "D:\Log"
                    ' becomes "D:\Log\productionlog.mdb". An unknown machine name clears both
                    ' aktMachine and the path.
                    If sTemp.ToUpper.StartsWith("PROVIDER") Then
                        modBDA.aktmPath = sTemp
                    Else
                        If sTemp.ToUpper.EndsWith(".MDB") Then
                            modBDA.aktmPath = sTemp
                        Else
                            modBDA.aktmPath = sTemp & "\productionlog.mdb"
                        End If
                    End If
                Else
                    aktMachine = ""
                    modBDA.aktmPath = ""
                End If
            End If

            ' With no usable path, Exit Try leaves the outer block and continues at ende. No
            ' connection is opened or closed, and the grids keep their previous contents.
            If modBDA.aktmPath = "" Then
                Exit Try
            End If

            Try
                ' When the path differs from the one stored in openedDbPath after the last successful open,
                ' the old connection is closed and the date lists are rebuilt from the new
                ' database.
                If openedDbPath <> modBDA.aktmPath Then
                    Try
                        ' Errors while closing are recorded but otherwise ignored, since conn is
                        ' dropped and rebuilt just below either way.
                        If conn IsNot Nothing Then
                            conn.Close()
                        End If
                        conn = Nothing
                    Catch ex As Exception
                        anzErr = ex.ToString
                    End Try
                    ' A different database means the cached date dictionaries describe the old
                    ' one, so setMinMax forces them to be rebuilt.
                    setMinMax = True
                    flagNewDB = True
                End If
                ' A new connection is created when none exists, or when an earlier failed open
                ' left one with an empty connection string.
                If conn Is Nothing Then
                    conn = New OleDbConnection(modBDA.getConnStr(modBDA.aktmPath))
                Else
                    If conn.ConnectionString = "" Then
                        conn = New OleDbConnection(modBDA.getConnStr(modBDA.aktmPath))
                    End If
                End If
                ' openedDbPath is written only after the open succeeds. A later run compares
                ' against it to detect a change of database.
                If conn.ConnectionString <> "" Then
                    If conn.State <> ConnectionState.Open Then
                        conn.Open()
                    End If
                    openedDbPath = modBDA.aktmPath
                End If

            Catch ex As Exception
                ' After a failed open, openedDbPath is cleared and conn gets an empty connection string. The
                ' next run then sees a new path, builds a fresh connection and reloads the date
                ' lists. This run jumps straight to ende.
                openedDbPath = ""
                Try
                    ' Errors raised while showing the message box are swallowed so the connection
                    ' reset below still runs.
                    app.msgBoxComm(ex, "Error open Database! " & vbCrLf & modBDA.aktmPath)
                Catch ex1 As Exception

                End Try
                Try
                    ' The blank connection marks the failed state. The creation step above and the
                    ' empty-string check after the open both test for it.
                    conn = New OleDbConnection()
                    conn.ConnectionString = ""
                Catch ex1 As Exception
                    anzErr = ex1.ToString
                End Try
                GoTo ende
            End Try
            Try
                ' Slots 23 and 24 of lstr receive the localized words for one day and several
                ' days; a failure to load them is ignored.
                lstr(23) = app.resStr("Day")
                lstr(24) = app.resStr("Days")
            Catch ex As Exception
            End Try

            ' An empty connection string here means no database could be used. Every grid binding
            ' and the chart are cleared, the title shows the error, and Exit Try leaves for ende.
            If (conn.ConnectionString = "") Then
                Try
                    openedDbPath = ""
                    gMeld.DataSource = Nothing
                    gProd.DataSource = Nothing
                    gProdStat.DataSource = Nothing
                    gPieceReady.DataSource = Nothing
                    gTool.DataSource = Nothing
                    gToollist.DataSource = Nothing
                    gAllg.DataSource = Nothing
                    c1Chart1.Reset()
                    c1Chart1.ResetText()
                    delGridRes()
                    Me.Text = "BDA: Error open Database!"
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                Exit Try
            End If

            ' The previous dataset stays referenced in oldDsAnz while a fresh dsAnz is built for
            ' this run. ende clears and releases it only when useWorker is 0.
            oldDsAnz = Nothing
            If Not (dsAnz Is Nothing) Then
                oldDsAnz = dsAnz
            End If
            dsAnz = New DataSet("Tagesuebersicht")


            prgValue = 2
            ' Rebuilding starts by clearing the result grids and resetting newBDA and hasBars
            ' before testNewBda runs. Then the four dictionaries are emptied; each maps a day,
            ' week, month or year label to a MsgDate range condition.
            If setMinMax = True Then
                Try
                    delGridRes()
                    fBDASum.delGridRes()
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                newBDA = False
                hasBars = False
                testNewBda()
                dicDay.Clear()
                dicWoche.Clear()
                dicMonat.Clear()
                dicJahr.Clear()


                If dsMsgDate Is Nothing Then
                    dsMsgDate = New DataSet("MsgDate")
                End If
                ' Grouping by MsgDate with this ordering yields each logged date once, in
                ' ascending order. So the first row holds the earliest date and the last row the
                ' latest.
                sqlSelect = "Select MsgDate from productionLog Where (MsgDate is Not Null) Group By MsgDate Order By MsgDate"

                Try
                    adapMsgDate = New OleDbDataAdapter(sqlSelect, conn)
                    ' The old table is removed first because Fill adds rows to an existing table
                    ' of the same name. The same remove-then-fill pattern is used for every dsAnz
                    ' table below.
                    If dsMsgDate.Tables.Contains("MsgDate") Then
                        dsMsgDate.Tables.Remove("MsgDate")
                    End If
                    adapMsgDate.Fill(dsMsgDate, "MsgDate")
                    If (dsMsgDate.Tables("MsgDate").Rows.Count > 0) Then
                        Try
                            ' The picker limits serve as defaults, so aktMinDate and aktMaxDate
                            ' still hold a usable range if the rows below cannot be parsed.
                            aktMinDate = DateTimePicker.MinimumDateTime
                            aktMaxDate = DateTimePicker.MaximumDateTime
                        Catch ex As Exception
                            anzErr = ex.ToString
                        End Try
                        Try
                            anz = dsMsgDate.Tables("MsgDate").Rows.Count
                        Catch ex As Exception
                            anz = 0
                            anzErr = ex.ToString
                        End Try
                        Try
                            row = dsMsgDate.Tables("MsgDate").Rows.Item(0)
                            aktMinDate = DateTime.Parse(row.Item("MsgDate").ToString)
                            row = dsMsgDate.Tables("MsgDate").Rows.Item(anz - 1)
                            aktMaxDate = DateTime.Parse(row.Item("MsgDate").ToString)
                        Catch ex As Exception
                            anzErr = ex.ToString
                            ' The retry reads the last row first. That way aktMaxDate is still set
                            ' even when the earliest row is the one that fails to parse.
                            Try
                                row = dsMsgDate.Tables("MsgDate").Rows.Item(anz - 1)
                                aktMaxDate = DateTime.Parse(row.Item("MsgDate").ToString)
                                row = dsMsgDate.Tables("MsgDate").Rows.Item(0)
                                aktMinDate = DateTime.Parse(row.Item("MsgDate").ToString)
                            Catch ex1 As Exception
                                anzErr = ex1.ToString
                            End Try
                        End Try
                        Try
                            ' aktSetDate becomes the latest logged date, or today's date when that
                            ' row cannot be parsed.
                            row = dsMsgDate.Tables("MsgDate").Rows.Item(anz - 1)
                            aktSetDate = DateTime.Parse(row.Item("MsgDate").ToString)
                        Catch ex As Exception
                            anzErr = ex.ToString
                            Try
                                aktSetDate = DateTime.Parse(Now.Date.ToString)
                            Catch ex1 As Exception
                                anzErr = ex1.ToString
                            End Try
                        End Try

                        Try
                            If anz > 0 Then
                                sTemp = ""
                                Dim arrDates As Array = Array.CreateInstance(aktDate.GetType, anz)
                                arrDates.Initialize()
                                ' From here anz is reused as the row counter. It only advances for
                                ' a row processed without error, because a failing row jumps to
                                ' its Catch before the increment.
                                anz = 0
                                ' dd and akMaxDay start in the future as markers. dd is a year
                                ' ahead, so the first row whose year differs from next year's
                                ' opens the year branch. akMaxDay is a month ahead and drives the
                                ' month-change test.
                                akMaxDay = Now.AddMonths(1)
                                dd = Now.AddYears(1)
                                For Each row In dsMsgDate.Tables("MsgDate").Rows
                                    Try
                                        aktDatum = DateTime.Parse(row.Item("MsgDate"))
                                        sTemp = Format(aktDatum, "yyyy MM dd")
                                        ' dicDay maps a sortable "yyyy MM dd" key to the raw
                                        ' MsgDate text. A duplicate key throws, and the Catch
                                        ' below then skips the rest of that row, including the
                                        ' counter.
                                        dicDay.Add(sTemp, row.Item("MsgDate").ToString)
                                        arrDates(anz) = aktDatum.ToShortDateString
                                        ' Week keys combine the row's year with a week number
                                        ' counted from 1 January, with weeks starting on Sunday.
                                        ' Only the first date seen for a key defines its range.
                                        sTemp = aktDatum.Year & " KW " & DatePart(DateInterval.WeekOfYear, aktDatum, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                                        If dicWoche.Keys.Contains(sTemp) = False Then
                                            d = aktDatum
                                            t = aktDatum
                                            ' This steps back to Sunday: a Wednesday (3) moves
                                            ' back 3 days. A Sunday (0) is not moved, so every
                                            ' range runs Sunday to Saturday.
                                            If (aktDatum.DayOfWeek > DayOfWeek.Sunday) Then
                                                diff = CInt(aktDatum.DayOfWeek)
                                                t = aktDatum.AddDays(-diff)
                                            End If
                                            ' The range ends on the Saturday, six days after the
                                            ' Sunday. It uses one of three date literal forms:
                                            ' quoted year/month/day on SQL Server with flagDT 0,
                                            ' quoted day.month.year on other SQL Server settings,
                                            ' and #year/month/day# for the Access database.
                                            d = t.AddDays(6)
                                            If flagSqlServer = True Then
                                                If flagDT = 0 Then
                                                    sqlSelect = "(MsgDate BETWEEN '" & t.Year & "/" & t.Month & "/" & t.Day & "' and '" & d.Year & "/" & d.Month & "/" & d.Day & "')"
                                                Else
                                                    sqlSelect = "(MsgDate BETWEEN '" & t.Day & "." & t.Month & "." & t.Year & "' and '" & d.Day & "." & d.Month & "." & d.Year & "')"
                                                End If
                                            Else
                                                sqlSelect = "(MsgDate BETWEEN #" & t.Year & "/" & t.Month & "/" & t.Day & "# and #" & d.Year & "/" & d.Month & "/" & d.Day & "#)"
                                            End If
                                            dicWoche.Add(sTemp, sqlSelect)
                                        End If
                                        ' dd keeps the last date that opened a year, so this
                                        ' branch runs on the first row of each new year. It adds
                                        ' the full-year range and also the month entry. That
                                        ' covers consecutive rows that share a month number but
                                        ' not a year, which the month test below cannot see.
                                        If dd.Year <> aktDatum.Year Then
                                            sTemp = aktDatum.Year
                                            If dicJahr.Keys.Contains(sTemp) = False Then
                                                If flagSqlServer = True Then
                                                    If flagDT = 0 Then
                                                        sqlSelect = "(MsgDate BETWEEN '" & aktDatum.Year & "/1/1' and '" & aktDatum.Year & "/12/31')"
                                                    Else
                                                        sqlSelect = "(MsgDate BETWEEN '1.1." & aktDatum.Year & "' and '31.12." & aktDatum.Year & "')"
                                                    End If
                                                Else
                                                    sqlSelect = "(MsgDate BETWEEN #" & aktDatum.Year & "/1/1# and #" & aktDatum.Year & "/12/31#)"
                                                End If
                                                dicJahr.Add(sTemp, sqlSelect)
                                                dd = aktDatum
                                            End If
                                            ' Month keys are the year plus the culture's full
                                            ' month name, so the same month in different years
                                            ' gets separate entries.
                                            sTemp = aktDatum.Year & " " & Format(aktDatum, "MMMM")
                                            If dicMonat.Keys.Contains(sTemp) = False Then
                                                ' The last day comes from the first of the month
                                                ' plus one month minus one day. For February of a
                                                ' non-leap year that is 1 March minus one day, so
                                                ' the range ends on day 28.
                                                t = DateTime.Parse(aktDatum.Year & "/" & aktDatum.Month & "/1")
                                                d = t.AddMonths(1)
                                                d = d.AddDays(-1)
                                                If flagSqlServer = True Then
                                                    If flagDT = 0 Then
                                                        sqlSelect = "(MsgDate BETWEEN '" & aktDatum.Year & "/" & aktDatum.Month & "/1' and '" & aktDatum.Year & "/" & aktDatum.Month & "/" & d.Day & "')"
                                                    Else
                                                        sqlSelect = "(MsgDate BETWEEN '1." & aktDatum.Month & "." & aktDatum.Year & "' and '" & d.Day & "." & aktDatum.Month & "." & aktDatum.Year & "')"
                                                    End If
                                                Else
                                                    sqlSelect = "(MsgDate BETWEEN #" & aktDatum.Year & "/" & aktDatum.Month & "/1# and #" & aktDatum.Year & "/" & aktDatum.Month & "/" & d.Day & "#)"
                                                End If
                                                dicMonat.Add(sTemp, sqlSelect)
                                            End If
                                            dd = aktDatum
                                        End If
                                        ' Only the month number is compared. Because dates arrive
                                        ' in ascending order, a change of month number marks a new
                                        ' month within the same year.
                                        If akMaxDay.Month <> aktDatum.Month Then
                                            sTemp = aktDatum.Year & " " & Format(aktDatum, "MMMM")
                                            If dicMonat.Keys.Contains(sTemp) = False Then
                                                t = DateTime.Parse(aktDatum.Year & "/" & aktDatum.Month & "/1")
                                                d = t.AddMonths(1)
                                                d = d.AddDays(-1)
                                                If flagSqlServer = True Then
                                                    If flagDT = 0 Then
                                                        sqlSelect = "(MsgDate BETWEEN '" & aktDatum.Year & "/" & aktDatum.Month & "/1' and '" & aktDatum.Year & "/" & aktDatum.Month & "/" & d.Day & "')"
                                                    Else
                                                        sqlSelect = "(MsgDate BETWEEN '1." & aktDatum.Month & "." & aktDatum.Year & "' and '" & d.Day & "." & aktDatum.Month & "." & aktDatum.Year & "')"
                                                    End If
                                                Else
                                                    sqlSelect = "(MsgDate BETWEEN #" & aktDatum.Year & "/" & aktDatum.Month & "/1# and #" & aktDatum.Year & "/" & aktDatum.Month & "/" & d.Day & "#)"
                                                End If
                                                dicMonat.Add(sTemp, sqlSelect)
                                            End If
                                            ' akMaxDay now holds the row that opened the current
                                            ' month, so the next change of month number opens the
                                            ' next entry.
                                            akMaxDay = aktDatum
                                        End If
                                        anz = anz + 1
                                    Catch ex As Exception
                                        anzErr = ex.ToString
                                    End Try
                                Next
                            End If
                        Catch ex As Exception
                            anzErr = ex.ToString
                        End Try
                    End If
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
            End If
            'MaschineDaten


            prgValue = 3
            Try
                ' dsFilter is created on the first run and reused by later runs.
                If (dsFilter Is Nothing) Then dsFilter = New DataSet("Filter")
            Catch ex As Exception
                anzErr = ex.ToString
            End Try

            Try

                ' aktWhere and aktGroup are rebuilt on every run and appended as text to the
                ' queries below. Every table loaded here therefore shares the same day and
                ' filters.
                aktWhere = ""
                aktGroup = ""
                Dim aktDay As DateTime = aktDate
                first = False
                mSch = Nothing
                ' A shift found in colSchichtAddDay switches to the shift-aware filter by setting
                ' first to True. A shift with dayChange ends on the following day, so aktDay moves
                ' one day past aktDate.
                If sSchicht <> "" Then
                    If colSchichtAddDay.Contains(sSchicht) Then
                        Try
                            mSch = colSchichtAddDay.Item(sSchicht)
                            If mSch.dayChange = True Then
                                aktDay = aktDay.AddDays(1)
                            End If
                            first = True
                        Catch eex As Exception

                        End Try
                    End If
                End If
                If first = True Then
                    ' On SQL Server this branch matches only the date. The ShiftNo condition is
                    ' added further down.
                    If flagSqlServer = True Then
                        If flagDT = 0 Then
                            aktWhere = " MsgDate='" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day & "'"
                        Else
                            aktWhere = " MsgDate='" & aktDate.Day & "." & aktDate.Month & "." & aktDate.Year & "'"
                        End If
                    Else
                        ' The Access filter joins two alternatives. The first takes rows of this
                        ' shift number from start hour anfang on aktDate, or up to end hour ende
                        ' on aktDay. The second takes rows of any shift number between
                        ' konfigAnfang and konfigEnde, counted in minutes since midnight. With
                        ' dayChange, konfigAnfang 1320 and konfigEnde 360, that is aktDate from
                        ' 22:00 or aktDay until 06:00.
                        aktWhere = "(("
                        aktWhere &= " ((MsgDate=#" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day
                        aktWhere &= "# and DatePart(""h"",[MsgTime]) >= " & mSch.anfang & ")"
                        aktWhere &= " or  (MsgDate=#" & aktDay.Year & "/" & aktDay.Month & "/" & aktDay.Day & "# and DatePart(""h"",[MsgTime]) <= " & mSch.ende & ")) "
                        aktWhere &= " and ShiftNo=" & CLng(Val(sSchicht)) & ") or ("
                        aktWhere &= " ((MsgDate=#" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day
                        aktWhere &= "# and DateDiff(""n"",""00:00:00"",[MsgTime]) >= " & mSch.konfigAnfang & ")"
                        ' With dayChange, the two day parts are joined by or. Without it, aktDay
                        ' equals aktDate, and and narrows that single day to the window between
                        ' the two minute values.
                        If mSch.dayChange = True Then
                            aktWhere &= " or "
                        Else
                            aktWhere &= " and"
                        End If
                        aktWhere &= " (MsgDate=#" & aktDay.Year & "/" & aktDay.Month & "/" & aktDay.Day & "# and DateDiff(""n"",""00:00:00"",[MsgTime]) <= " & mSch.konfigEnde & ")) "
                        aktWhere &= " ))"
                    End If
                Else
                    If flagSqlServer = True Then
                        If flagDT = 0 Then
                            aktWhere = " MsgDate='" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day & "'"
                        Else
                            aktWhere = " MsgDate='" & aktDate.Day & "." & aktDate.Month & "." & aktDate.Year & "'"
                        End If
                    Else
                        aktWhere = " MsgDate=#" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day & "#"
                    End If
                End If

                If sBediener <> "" Then
                    ' Text filters double any single quote so the value stays inside its SQL
                    ' literal. Each filter also appends its column name to aktGroup, prefixed with
                    ' a comma.
                    aktWhere = aktWhere & " and UserName='" & sBediener.Replace("'", "''") & "'"
                    aktGroup &= " ,UserName "
                End If
                ' The Access shift filter already contains ShiftNo, so the plain condition is
                ' added only when that filter was not built or on SQL Server. Val turns a
                ' non-numeric shift text into 0, which gives ShiftNo=0.
                If sSchicht <> "" And (first = False Or flagSqlServer = True) Then
                    aktWhere = aktWhere & " and ShiftNo=" & CLng(Val(sSchicht))
                End If
                If sSchicht <> "" Then
                    aktGroup &= " ,ShiftNo "
                End If

                If sMachine <> "" Then
                    aktWhere = aktWhere & " and Machine='" & sMachine.Replace("'", "''") & "'"
                    aktGroup &= " ,Machine "
                End If
                If sArea <> "" Then
                    aktWhere = aktWhere & " and Area='" & sArea.Replace("'", "''") & "'"
                    aktGroup &= " ,Area "
                End If
            Catch ex As Exception
            End Try

            Try
                ' insAllSelects and insAllPlcMsg are called after aktWhere and aktGroup are set
                ' and before the status query, each in its own Try.
                insAllSelects()
            Catch ex As Exception
                anzErr = ex.ToString
            End Try
            prgValue = 4
            Try
                insAllPlcMsg()
            Catch ex As Exception
                anzErr = ex.ToString
            End Try
            prgValue = 5

            Try
                ' Only production status and user fault messages are read, ordered by date and
                ' time. The chart points below are appended in row order, so this order becomes
                ' the order of the series.
                sqlSelect = "Select * from productionLog where (LogType='ProductionStatusMsg' or LogType='UserFaultMsg') " & " AND " & aktWhere
                sqlSelect = sqlSelect & " Order By MsgDate,MsgTime"
                adapProdStat = New OleDbDataAdapter(sqlSelect, conn)
                If dsAnz.Tables.Contains("ProdStatus") Then
                    dsAnz.Tables.Remove("ProdStatus")
                End If
                adapProdStat.Fill(dsAnz, "ProdStatus")
            Catch ex As Exception
                anzErr = ex.ToString
                If modBDA.flagErr > 0 Then
                    app.msgBoxComm(ex)
                End If
            End Try
            prgValue = 6

            Try
                ' arrd holds the chart times, arrAutom the matching values, and arrMsg the
                ' ProdStatus row index behind each point. All three are cleared together and grow
                ' in step.
                arrd.Clear()
                arrAutom.Clear()
                arrMsg.Clear()
                Dim automVal As Double = 0.0
                lastIndex = 0
                hasPause = False
                sTeile = app.resStr("Teile")
                sBars = app.resStr("Stäbe")
                ' A day without status rows gets a single point at aktDate, or at the current time
                ' if that fails, with value 0 and row index 0.
                If dsAnz.Tables("ProdStatus").Rows.Count = 0 Then
                    Try
                        arrd.Add(DateTime.Parse(aktDate))
                    Catch ex As Exception
                        Try
                            arrd.Add(DateTime.Parse(Now))
                        Catch ex1 As Exception
                            anzErr = ex1.ToString
                        End Try
                    End Try
                    arrAutom.Add(0.0)
                    arrMsg.Add(0)
                Else
                    row = dsAnz.Tables("ProdStatus").Rows(0)
                    t = CDate(row.Item("MsgTime"))
                    ' tempt is the message time as fractional hours: 08:30:00 gives 8 + 30/60 =
                    ' 8.5.
                    tempt = t.Hour + (t.Minute / 60) + (t.Second / 3600)
                    Try
                        ' The duration columns are read as seconds and divided by 3600 into hours.
                        ' A stop longer than one hour is treated as 0 here.
                        timeAuto = CDbl(row.Item("AutomaticDuration") / 3600)
                    Catch ex As Exception
                        timeAuto = 0
                    End Try
                    Try
                        timeStop = CDbl(row.Item("StopDuration") / 3600)
                    Catch ex As Exception
                        timeStop = 0
                    End Try
                    If timeStop > 1 Then
                        timeStop = 0
                    End If
                    If newBDA = True Then
                        t = aktDate.AddHours(tempt)
                    Else
                        t = aktDate.AddHours(tempt - timeAuto - timeStop)
                    End If
                    Try
                        hasPause = True
                        ' Pause and reasoned times are summed and listed only when the table has
                        ' both the PauseDuration and ReasonedDuration columns.
                        If row.Table.Columns.Contains("PauseDuration") = False Then
                            hasPause = False
                        End If
                        If row.Table.Columns.Contains("ReasonedDuration") = False Then
                            hasPause = False
                        End If
                    Catch ex As Exception
                        anzErr = ex.ToString
                    End Try

                End If
                ' All totals count seconds, as read from the duration columns. ges sums
                ' PieceCounter across the status rows.
                stopZeit = 0
                autoZeit = 0
                fehlZeit = 0
                pauseZeit = 0
                begrFehlzeit = 0
                ges = 0
                testNew = True
                t = Now
                ix = 0
                ' minDatum starts at the earliest date, so the first clamp in the older-format
                ' branch never moves a point.
                minDatum = CDate("0001/1/1")
                Try
                    For Each row In dsAnz.Tables("ProdStatus").Rows
                        Try
                            ' AutomaticDuration adds to autoZeit in seconds and sets timeAuto in
                            ' hours. A conversion error sets both timeAuto and diffSec to 0 for
                            ' this row.
                            diffSec = Val(row.Item("AutomaticDuration"))
                            autoZeit = autoZeit + diffSec
                            timeAuto = diffSec / 3600
                        Catch ex As Exception
                            timeAuto = 0
                            diffSec = 0
                        End Try
                        Try
                            ' aktDatum combines the date and time columns. If parsing fails,
                            ' aktDatum and t keep their values from the previous row.
                            aktDatum = DateTime.Parse(row.Item("MsgDate") & " " & row.Item("MsgTime"))
                            t = CDate(row.Item("MsgTime"))
                        Catch ex As Exception
                            anzErr = ex.ToString
                        End Try
                        tempt = t.Hour + (t.Minute / 60) + (t.Second / 3600)
                        maxVal = 0
                        Try
                            Try
                                diffSecStop = Val(row.Item("StopDuration"))
                                stopZeit = stopZeit + diffSecStop
                                timeStop = diffSecStop / 3600
                            Catch ex As Exception
                                timeStop = 0
                                diffSecStop = 0
                            End Try
                            Try
                                ' A FaultDuration value that cannot be added is skipped without
                                ' recording an error.
                                fehlZeit = fehlZeit + row.Item("FaultDuration")
                            Catch ex As Exception

                            End Try
                            Try
                                Try
                                    pieceCounter = CInt(row.Item("PieceCounter"))
                                Catch ex As Exception
                                    pieceCounter = 0
                                End Try
                                ges += pieceCounter
                                ' maxVal is pieces times zyklusTakt as a share of the automatic
                                ' seconds, in percent, with a floor of 5. With 10 pieces,
                                ' zyklusTakt 30 and 600 automatic seconds it is 10 * 100 * 30 /
                                ' 600 = 50.
                                diffstuecke = CInt(pieceCounter * diffSec)

                                If diffstuecke > 0 Then
                                    maxVal = (pieceCounter * 100 * zyklusTakt) / CDbl(diffSec)
                                    If maxVal < 5 Then maxVal = 5
                                Else
                                    ' A row without pieces gets 1 in the newer format, but any
                                    ' automatic time sets 5 instead. An older-format row with
                                    ' neither keeps 0 and adds no chart points.
                                    If newBDA = True Then
                                        maxVal = 1
                                    End If
                                    If diffSec > 0 Then
                                        maxVal = 5
                                    End If
                                End If

                            Catch ex As Exception
                                anzErr = ex.ToString
                            End Try

                        Catch ex As Exception
                            anzErr = ex.ToString
                            timeAuto = 0
                            diffSec = 0
                            timeStop = 0
                            diffstuecke = 0
                            maxVal = 0
                        End Try

                        ' In the newer format each row adds a step. The previous level repeats at
                        ' the message time, and the new level, capped at maxAxisAutom, starts one
                        ' second later. arrMsg records the previous and the current row index for
                        ' those two points.
                        If maxVal > 0 Then
                            If newBDA = True Then
                                arrMsg.Add(lastIndex)
                                arrMsg.Add(ix)
                                t = aktDatum.AddHours(0)
                                arrAutom.Add(automVal)
                                arrd.Add(t)
                                If maxVal > modBDA.maxAxisAutom Then
                                    maxVal = modBDA.maxAxisAutom
                                End If
                                arrAutom.Add(maxVal)
                                t = t.AddSeconds(1)
                                arrd.Add(t)
                                automVal = maxVal
                            Else

                                ' The older format draws each row as five points: baseline 3 at
                                ' the start of the stop, baseline 3 where automatic time begins,
                                ' the rate one second later, the rate at the message time, and
                                ' baseline 3 one second after that. A 10:00:00 message with 0.5 h
                                ' automatic and 0.25 h stop time gives 09:15:00, 09:30:00,
                                ' 09:30:01, 10:00:00 and 10:00:01.
                                If maxVal > modBDA.maxAxisAutom Then
                                    maxVal = modBDA.maxAxisAutom
                                End If
                                arrMsg.Add(ix)
                                arrMsg.Add(ix)
                                arrMsg.Add(ix)
                                arrMsg.Add(ix)
                                arrMsg.Add(ix)
                                t = aktDatum.AddHours(-(timeAuto + timeStop))
                                ' minDatum stops a block from starting before the previous block
                                ' ended. Any point earlier than one second after the last written
                                ' point is moved up to that time.
                                If minDatum > t Then
                                    t = minDatum
                                End If
                                arrAutom.Add(3.0)
                                arrd.Add(t)
                                minDatum = t.AddSeconds(1)
                                ' With no automatic time, the rise is placed one second after the
                                ' first baseline point instead of at an earlier computed time.
                                If timeAuto = 0 Then
                                    t = t.AddSeconds(1)
                                Else
                                    t = aktDatum.AddHours(-timeAuto)
                                End If
                                If minDatum > t Then
                                    t = minDatum
                                End If
                                arrAutom.Add(3.0)
                                arrd.Add(t)
                                t = t.AddSeconds(1)
                                arrAutom.Add(maxVal)
                                arrd.Add(t)
                                ' If the rise already lies at or after the message time, the top
                                ' point goes one second later, so the times keep increasing.
                                If t < aktDatum Then
                                    t = aktDatum
                                Else
                                    t = t.AddSeconds(1)
                                End If
                                arrAutom.Add(maxVal)
                                arrd.Add(t)
                                t = t.AddSeconds(1)
                                arrAutom.Add(3.0)
                                arrd.Add(t)
                                minDatum = t.AddSeconds(1)
                            End If
                        End If

                        ' Pause and reasoned durations are only summed when both columns exist; a
                        ' value that cannot be added is skipped.
                        If hasPause = True Then
                            Try
                                pauseZeit = pauseZeit + row.Item("PauseDuration")
                            Catch ex As Exception

                            End Try
                            Try
                                begrFehlzeit = begrFehlzeit + row.Item("ReasonedDuration")
                            Catch ex As Exception

                            End Try
                        End If
                        ' Only after the first row is a stop total above 3600 seconds dropped to
                        ' 0.
                        If testNew = True Then
                            testNew = False
                            If stopZeit > 3600 Then
                                stopZeit = 0
                            End If
                        End If
                        ' lastIndex keeps the previous row index, which the newer-format step
                        ' records alongside the current one.
                        lastIndex = ix
                        ix = ix + 1

                    Next
                Catch ex As Exception
                    ' A failure inside the loop discards all three series and the time totals, so
                    ' no partial chart or sums remain.
                    anzErr = ex.ToString
                    arrd.Clear()
                    arrAutom.Clear()
                    arrMsg.Clear()
                    stopZeit = 0
                    autoZeit = 0
                    fehlZeit = 0
                    pauseZeit = 0
                    begrFehlzeit = 0
                End Try
            Catch ex As Exception
                anzErr = ex.ToString
                arrd.Clear()
                arrAutom.Clear()
                stopZeit = 0
                autoZeit = 0
                fehlZeit = 0
                pauseZeit = 0
                begrFehlzeit = 0
            End Try


            prgValue = 7
            prgValue = 8
            'ToolReady
            If flagProdZahlen = "Tool" Then
                ' Tool mode reads the whole ToolReady table without aktWhere. Percent is the
                ' counter as a share of its maximum, rounded, or 0 when no maximum is set: 450 of
                ' 500 gives 90. Rows are sorted by that percentage, highest first, then by tool
                ' number.
                Try
                    sqlSelect = "SELECT " & _
                        "ToolReady.Machine, " & _
                        "ToolReady.Area, " & _
                        "ToolReady.ToolNo, " & _
                        "ToolReady.ToolDescription, " & _
                        "ToolReady.TreatmentNo, " & _
                        "ToolReady.TreatmentDescription, " & _
                        "ToolReady.TreatmentCounter, " & _
                        "ToolReady.MaxTreatmentCounter, " & _
                        "ToolReady.TreatmentTime, " & _
                        "ToolReady.MaxTreatmentTime, " & _
                        "ToolReady.MaxTreatmentCounter-ToolReady.TreatmentCounter AS DiffCounter, " & _
                        "MaxTreatmentTime-TreatmentTime AS DiffTime , " & _
                         "Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0) AS [Percent] " & _
    " From ToolReady " & _
     "GROUP BY ToolReady.Machine, " & _
        "ToolReady.Area, " & _
        "ToolReady.ToolNo, " & _
        "ToolReady.ToolDescription, " & _
        "ToolReady.TreatmentNo, " & _
        "ToolReady.TreatmentDescription, " & _
        "ToolReady.TreatmentCounter, " & _
        "ToolReady.MaxTreatmentCounter, " & _
        "ToolReady.TreatmentTime, " & _
        "ToolReady.MaxTreatmentTime, " & _
        "ToolReady.MaxTreatmentCounter-ToolReady.TreatmentCounter, " & _
        "MaxTreatmentTime-TreatmentTime, " & _
        "Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0)" & _
" ORDER BY Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0) DESC, " & _
        "ToolReady.ToolNo;"

                    adapProdTool = New OleDbDataAdapter(sqlSelect, conn)
                    If dsAnz.Tables.Contains("ProdTool") Then
                        dsAnz.Tables.Remove("ProdTool")
                    End If
                    adapProdTool.Fill(dsAnz, "ProdTool")
                Catch ex As Exception
                    anzErr = ex.ToString
                    If modBDA.flagErr > 0 Then
                        app.msgBoxComm(ex)
                    End If

                End Try
            End If
            prgValue = 9
            ' Toollist mode sums counters and times per user, shift, machine, area, tool and
            ' treatment for the filtered day. On SQL Server both flagDT variants build the same
            ' text, taking descriptions with FIRST_VALUE per tool.
            If flagProdZahlen = "Toollist" Then
                Try
                    If flagSqlServer = True Then
                        If flagDT = 0 Then
                            sqlSelect = "Select " & _
                            "UserName, " & _
                        "ShiftNo, " & _
                        "Machine, " & _
                        "Area, " & _
                        "ToolNo, " & _
                        "FIRST_VALUE(ToolDescription) OVER (PARTITION BY ToolNo ORDER BY ToolDescription) ToolDescription, " & _
                         "TreatmentNo, " & _
                         "FIRST_VALUE(TreatmentDescription)  OVER (PARTITION BY ToolNo ORDER BY TreatmentDescription) TreatmentDescription, " & _
                         "Sum(ToolReadyList.TreatmentCounter) AS TreatmentCounter, " & _
                         "Sum(ToolReadyList.TreatmentTime) AS TreatmentTime " & _
            "From toolReadyList where " & aktWhere
                        Else
                            sqlSelect = "Select " & _
                         "UserName, " & _
                    "ShiftNo, " & _
                    "Machine, " & _
                    "Area, " & _
                    "ToolNo, " & _
                    "FIRST_VALUE(ToolDescription) OVER (PARTITION BY ToolNo ORDER BY ToolDescription) ToolDescription, " & _
                     "TreatmentNo, " & _
                     "FIRST_VALUE(TreatmentDescription)  OVER (PARTITION BY ToolNo ORDER BY TreatmentDescription) TreatmentDescription, " & _
                     "Sum(ToolReadyList.TreatmentCounter) AS TreatmentCounter, " & _
                     "Sum(ToolReadyList.TreatmentTime) AS TreatmentTime " & _
        "From toolReadyList where " & aktWhere
                        End If
                    Else
                        sqlSelect = "Select " & _
                        "UserName, " & _
                        "ShiftNo, " & _
                        "Machine, " & _
                        "Area, " & _
                        "ToolNo, " & _
                        "First(ToolReadyList.ToolDescription) AS ToolDescription, " & _
                        "TreatmentNo, " & _
                        "First(ToolReadyList.TreatmentDescription) AS TreatmentDescription, " & _
                        "Sum(ToolReadyList.TreatmentCounter) AS TreatmentCounter, " & _
                        "Sum(ToolReadyList.TreatmentTime) AS TreatmentTime " & _
              "From toolReadyList where " & aktWhere
                    End If
                    ' SQL Server must also group by the description columns because they are
                    ' selected outside an aggregate. Access takes them through First and groups
                    ' without them.
                    If flagSqlServer = True Then
                        sqlSelect = sqlSelect & " GROUP BY " & _
                        "toolReadyList.UserName, " & _
                        "toolReadyList.ShiftNo, " & _
                        "toolReadyList.Machine, " & _
                        "toolReadyList.Area, " & _
                        "toolReadyList.ToolNo, " & _
                        "toolReadyList.ToolDescription, " & _
                        "toolReadyList.TreatmentNo, " & _
                        "toolReadyList.TreatmentDescription"
                    Else
                        sqlSelect = sqlSelect & " GROUP BY " & _
                        "toolReadyList.UserName, " & _
                        "toolReadyList.ShiftNo, " & _
                        "toolReadyList.Machine, " & _
                        "toolReadyList.Area, " & _
                        "toolReadyList.ToolNo, " & _
                        "toolReadyList.TreatmentNo"
                    End If
                    ' Rows are ordered by the summed treatment counter, highest first.
                    sqlSelect = sqlSelect & " ORDER BY " & _
                         " Sum(toolReadyList.TreatmentCounter) DESC;"
                    adapProdToollist = New OleDbDataAdapter(sqlSelect, conn)
                    If dsAnz.Tables.Contains("ProdToollist") Then
                        dsAnz.Tables.Remove("ProdToollist")
                    End If
                    adapProdToollist.Fill(dsAnz, "ProdToollist")
                Catch ex As Exception
                    anzErr = ex.ToString
                    If modBDA.flagErr > 0 Then
                        app.msgBoxComm(ex)
                    End If
                End Try
            End If
            prgValue = 10
            Try
                ' showPieceReady and showBarReady run in separate Try blocks, so a failure in one
                ' does not stop the other or the totals below.
                showPieceReady(False)
            Catch ex As Exception
                anzErr = ex.ToString
            End Try
            prgValue = 11
            Try
                showBarReady()
            Catch ex As Exception
                anzErr = ex.ToString
            End Try

            Try
                gesRestlen = 0
                gesWastelen = 0
                gesBarlen = 0
                gesPartlen = 0
                anzstaebe = 0
                gesamtteile = 0
                anz = 0


                ' Totals are taken from whatever Prod table dsAnz holds at this point. Each column
                ' is added in its own Try, so a value that cannot be added skips only that column.
                If dsAnz.Tables.Contains("Prod") Then
                    Try
                        For Each row In dsAnz.Tables("Prod").Rows
                            Try
                                gesamtteile = gesamtteile + row.Item("Pieces")
                            Catch ex As Exception

                            End Try
                            Try
                                gesRestlen = gesRestlen + row.Item("Restlength")
                            Catch ex As Exception

                            End Try
                            Try
                                gesWastelen = gesWastelen + row.Item("Wastelength")
                            Catch ex As Exception

                            End Try
                            Try
                                gesPartlen = gesPartlen + row.Item("Piecelength")
                            Catch ex As Exception

                            End Try
                            Try
                                gesBarlen = gesBarlen + row.Item("Barlength")
                            Catch ex As Exception

                            End Try
                            ' A row whose Bars value cannot be added still counts as one bar, so
                            ' anzstaebe equals the row count when the column is missing.
                            Try
                                anzstaebe = anzstaebe + row.Item("Bars")
                            Catch ex As Exception
                                anzstaebe = anzstaebe + 1
                            End Try
                        Next
                    Catch ex As Exception
                        anzErr = ex.ToString
                    End Try

                End If

            Catch ex As Exception
                anzErr = ex.ToString
                gesamtteile = 0
                gesRestlen = 0
                gesWastelen = 0
                gesPartlen = 0
                gesBarlen = 0
                anz = 0
                anzstaebe = 0
            End Try
            prgValue = 12

            Try
                anz = 0
                Try
                    ' The ReCut count sums the pieces of BarReady rows whose Job starts with ReCut
                    ' for the filtered day.
                    sqlSelect = "SELECT Sum(BarReady.Pieces) AS Pieces FROM BarReady " & _
                " Where BarReady.Job Like 'ReCut%' and " & aktWhere
                    adapTmp = New OleDbDataAdapter(sqlSelect, conn)
                    If dsAnz.Tables.Contains("ReCut") Then
                        dsAnz.Tables.Remove("ReCut")
                    End If
                    adapTmp.Fill(dsAnz, "ReCut")
                Catch ex As Exception
                    anzErr = ex.ToString
                    If modBDA.flagErr > 0 Then
                        app.msgBoxComm(ex)
                    End If
                End Try
                ' If the fill failed and no ReCut table exists, this lookup throws, and the outer
                ' Catch sets the count to 0.
                If dsAnz.Tables("ReCut").Rows.Count > 0 Then
                    ' The table was filled as ReCut. A DataSet looks up table names ignoring case
                    ' when only one table matches, so Recut finds it.
                    row = dsAnz.Tables("Recut").Rows.Item(0)
                    Try
                        Dim tempCnt As Integer = 0
                        Try
                            tempCnt = CInt(row.Item("Pieces"))
                        Catch ex As Exception
                        End Try
                        anz = anz + tempCnt
                    Catch ex As Exception
                        anzErr = ex.ToString
                    End Try
                End If
            Catch ex As Exception
                anzErr = ex.ToString
                anz = 0
            End Try
            prgValue = 13
            Try
                ' t and d start as the same instant. If neither bar query yields a time, the
                ' production span below is 0, and the fallback to automatic plus stop time
                ' applies.
                t = Now
                d = t
                ersterStab = DateTime.MinValue
                letzterStab = DateTime.MinValue
                Try
                    ' Grouping by MsgTime with the minimum date and sorting ascending puts the
                    ' earliest bar in the first row. A failure here is also shown through
                    ' msgBoxComm, unlike the second query.
                    sqlSelect = "SELECT Min(BarReady.MsgDate) AS MsgDateMin, BarReady.MsgTime FROM BarReady " & _
                                "Where" & aktWhere & _
                                " GROUP BY BarReady.MsgTime" & _
                                " ORDER BY Min(BarReady.MsgDate),BarReady.MsgTime"
                    adapTmp = New OleDbDataAdapter(sqlSelect, conn)
                    If dsAnz.Tables.Contains("ErsterStab") Then
                        dsAnz.Tables.Remove("ErsterStab")
                    End If
                    adapTmp.Fill(dsAnz, "ErsterStab")
                    If dsAnz.Tables("ErsterStab").Rows.Count > 0 Then
                        row = dsAnz.Tables("ErsterStab").Rows.Item(0)
                        Try
                            t = CDate(row.Item("MsgDateMin") & " " & row.Item("MsgTime"))
                            ersterStab = t
                        Catch ex As Exception
                            t = Now
                        End Try
                    End If
                Catch ex As Exception
                    anzErr = ex.ToString
                    app.msgBoxComm(anzErr)
                    t = Now
                End Try


                Try
                    sqlSelect = "SELECT Max(BarReady.MsgDate) AS MsgDateMax, BarReady.MsgTime FROM BarReady " & _
                            "Where " & aktWhere & _
                            " GROUP BY BarReady.MsgTime" & _
                            " ORDER BY Max(BarReady.MsgDate), BarReady.MsgTime"

                    adapTmp = New OleDbDataAdapter(sqlSelect, conn)
                    If dsAnz.Tables.Contains("LetzterStab") Then
                        dsAnz.Tables.Remove("LetzterStab")
                    End If
                    adapTmp.Fill(dsAnz, "LetzterStab")
                    If dsAnz.Tables("LetzterStab").Rows.Count > 0 Then
                        ' The second query sorts the same way, so its last row holds the latest
                        ' bar.
                        row = dsAnz.Tables("LetzterStab").Rows.Item(dsAnz.Tables("LetzterStab").Rows.Count - 1)
                        Try
                            d = CDate(row.Item("MsgDateMax") & " " & row.Item("MsgTime"))
                            letzterStab = d
                        Catch ex As Exception
                            d = Now
                        End Try
                    End If
                Catch ex As Exception
                    anzErr = ex.ToString
                    d = Now
                End Try
            Catch ex As Exception
                anzErr = ex.ToString
                t = Now
                d = t
            End Try
            prgValue = 14
            ' When the Prod table gave no pieces, the total falls back to the PieceCounter sum of
            ' the status rows.
            If gesamtteile = 0 Then
                gesamtteile = ges
            End If


            Try
                ' fertigungsdauer is the span in seconds from the first to the last bar. A span of
                ' 0, including the case with no bars, falls back to automatic plus stop time.
                fertigungsdauer = DateDiff("s", t, d)
            Catch ex As Exception
                fertigungsdauer = 0
            End Try
            If fertigungsdauer = 0 Then
                fertigungsdauer = autoZeit + stopZeit
            End If
            Try
                If dsAnz.Tables.Contains("Allgemein") Then
                    dsAnz.Tables.Remove("Allgemein")
                End If
                ' Allgemein is a label and value table rebuilt on every run. Both columns are
                ' added without a type, which makes them string columns, so numbers are stored as
                ' their text.
                Me.t = New DataTable("Allgemein")
                dsAnz.Tables.Add(Me.t)
                Me.t = dsAnz.Tables("Allgemein")
                Me.t.Columns.Add("Bezeichnung")
                Me.t.Columns.Add("Wert")

                Try
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Datum:")
                    ' The date row shows the culture's shortest weekday name before the short
                    ' date.
                    r.Item("Wert") = CultureInfo.CurrentCulture.DateTimeFormat.ShortestDayNames(aktDate.DayOfWeek) & " " & aktDate.ToShortDateString
                    Me.t.Rows.Add(r)
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                Try
                    ' The first and last logged dates are listed only when the day's piece total
                    ' is 0.
                    If gesamtteile = 0 Then
                        r = Me.t.NewRow()
                        r.Item("Bezeichnung") = app.resStr("Erster Eintrag:")
                        r.Item("Wert") = CultureInfo.CurrentCulture.DateTimeFormat.ShortestDayNames(aktMinDate.DayOfWeek) & " " & aktMinDate.ToShortDateString
                        Me.t.Rows.Add(r)
                        r = Me.t.NewRow()
                        r.Item("Bezeichnung") = app.resStr("Letzter Eintrag:")
                        r.Item("Wert") = CultureInfo.CurrentCulture.DateTimeFormat.ShortestDayNames(aktMaxDate.DayOfWeek) & " " & aktMaxDate.ToShortDateString
                        Me.t.Rows.Add(r)
                    End If
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                If anzstaebe > 0 Then
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Erster Stab:")
                    Try
                        ' ersterStab was reset to MinValue, which is what Nothing means for a
                        ' DateTime. A day with no first bar therefore shows "--", and the field is
                        ' then set to the current time.
                        If ersterStab = Nothing Then
                            r.Item("Wert") = "--"
                            ersterStab = Now
                        Else
                            ' With a shift from colSchichtAddDay, first is True and the date is
                            ' shown before the time; otherwise only HH:mm is shown.
                            If first = True Then
                                r.Item("Wert") = ersterStab.ToShortDateString & " " & Format(ersterStab, "HH:mm")
                            Else
                                r.Item("Wert") = Format(ersterStab, "HH:mm")
                            End If
                        End If
                    Catch ex As Exception
                        anzErr = ex.ToString
                        r.Item("Wert") = "--"
                        ersterStab = Now
                    End Try
                    Me.t.Rows.Add(r)
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Letzter Stab:")
                    Try
                        ' The last-bar row follows the same rules as the first-bar row, including
                        ' the reset to the current time when no bar was found.
                        If letzterStab = Nothing Then
                            r.Item("Wert") = "--"
                            letzterStab = Now
                        Else
                            If first = True Then
                                r.Item("Wert") = letzterStab.ToShortDateString & " " & Format(letzterStab, "HH:mm")
                            Else
                                r.Item("Wert") = Format(letzterStab, "HH:mm")
                            End If
                        End If
                    Catch ex As Exception
                        anzErr = ex.ToString
                        r.Item("Wert") = "--"
                        letzterStab = Now
                    End Try
                    Me.t.Rows.Add(r)
                End If
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Fertigungs Dauer:")
                Try
                    ' formatDuration receives the seconds computed above. A formatting error shows
                    ' "0" for the two span rows and "--" for the other time rows.
                    r.Item("Wert") = formatDuration(fertigungsdauer)
                Catch ex As Exception
                    anzErr = ex.ToString
                    r.Item("Wert") = "0"
                End Try

                Me.t.Rows.Add(r)
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Ges. Prod. Dauer:")
                Try
                    r.Item("Wert") = formatDuration(autoZeit + stopZeit)
                Catch ex As Exception
                    anzErr = ex.ToString
                    r.Item("Wert") = "0"
                End Try
                Me.t.Rows.Add(r)
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Autom. Zeit:")
                Try
                    r.Item("Wert") = formatDuration(autoZeit)
                Catch ex As Exception
                    anzErr = ex.ToString
                    r.Item("Wert") = "--"
                End Try

                Me.t.Rows.Add(r)
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Fehl Zeit:")
                Try
                    r.Item("Wert") = formatDuration(fehlZeit)
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
                If hasPause = True Then
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Begr. Fehl Zeit:")
                    Try
                        r.Item("Wert") = formatDuration(begrFehlzeit)
                    Catch ex As Exception
                        r.Item("Wert") = "--"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Pausen Zeit:")
                    Try
                        r.Item("Wert") = formatDuration(pauseZeit)
                    Catch ex As Exception
                        r.Item("Wert") = "--"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                End If
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Stop Zeit:")
                Try
                    r.Item("Wert") = formatDuration(stopZeit)
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Warte Zeit Bedienung:")
                Try
                    r.Item("Wert") = formatDuration(wzb)
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
                If anzstaebe > 0 Then
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Ges. Anzahl Stäbe:")
                    Try
                        ' The bar count is filled only when the production span is positive;
                        ' otherwise the row is added with an empty value.
                        If fertigungsdauer > 0 Then
                            r.Item("Wert") = anzstaebe
                        End If
                    Catch ex As Exception
                        r.Item("Wert") = "0"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                End If


                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Ges. Anzahl Teile:")
                Try
                    r.Item("Wert") = gesamtteile
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
                ' anzTeile keeps the piece total shown in this table.
                anzTeile = gesamtteile
                ' tempt is the time base for the per-bar and per-piece rows. In production mode it
                ' is the bar span when positive, otherwise automatic time. Every other mode uses
                ' automatic time.
                Select Case flagZeitbasis
                    Case enumZeitbasis.produktion
                        If fertigungsdauer > 0 Then
                            tempt = fertigungsdauer
                        Else
                            tempt = autoZeit
                        End If
                    Case Else
                        If fehlZeit > wzb Then
                            tempt = autoZeit
                        Else
                            tempt = autoZeit
                        End If
                End Select
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Ges. Anzahl ReCut's:")
                Try
                    r.Item("Wert") = anz
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
                If anzstaebe > 0 Then
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Zeit/Stab:")
                    Try
                        If anzstaebe > 0 Then
                            ' Convert.ToInt32 rounds halves to even: 3600 s over 8 bars gives 450
                            ' sec, and 9 s over 2 pieces gives 4 sec.
                            r.Item("Wert") = Convert.ToInt32(tempt / anzstaebe) & " sec"
                        Else
                            r.Item("Wert") = "--"
                        End If
                    Catch ex As Exception
                        r.Item("Wert") = "--"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                End If
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Zeit/Teil:")
                Try
                    If gesamtteile = 0 Then
                        r.Item("Wert") = "--"
                    Else
                        ' A piece total of 0 shows "--" instead of dividing.
                        r.Item("Wert") = Convert.ToInt32(tempt / gesamtteile) & " sec"
                    End If
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
                If anzstaebe > 0 Then
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Ges.Rohlänge:")
                    Try
                        ' Lengths are divided by 1000 and labelled m, with the same half-to-even
                        ' rounding, so 12500 shows as 12 m. These four rows appear only when bars
                        ' were counted.
                        r.Item("Wert") = "" & Convert.ToInt32(gesBarlen / 1000) & " m"
                    Catch ex As Exception
                        r.Item("Wert") = "--"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Ges.Teilelänge:")
                    Try
                        r.Item("Wert") = "" & Convert.ToInt32(gesPartlen / 1000) & " m"
                    Catch ex As Exception
                        r.Item("Wert") = "--"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Ges.Restlänge:")
                    Try
                        r.Item("Wert") = "" & Convert.ToInt32(gesRestlen / 1000) & " m"
                    Catch ex As Exception
                        r.Item("Wert") = "--"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                    r = Me.t.NewRow()
                    r.Item("Bezeichnung") = app.resStr("Ges.Abfalllänge:")
                    Try
                        r.Item("Wert") = "" & Convert.ToInt32(gesWastelen / 1000) & " m"
                    Catch ex As Exception
                        r.Item("Wert") = "--"
                        anzErr = ex.ToString
                    End Try
                    Me.t.Rows.Add(r)
                End If
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Bediener:")
                Try
                    sTemp = ""
                    ' The user, shift, machine and area rows list every entry of their collection,
                    ' each preceded by a space.
                    For Each usr In colUser
                        sTemp = sTemp & " " & usr
                    Next
                    r.Item("Wert") = sTemp
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)

                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Schicht:")
                Try
                    sTemp = ""
                    For Each usr In colShift
                        sTemp = sTemp & " " & usr
                    Next
                    r.Item("Wert") = sTemp
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)

                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Maschine:")
                Try
                    sTemp = ""
                    For Each usr In colMaschine
                        sTemp = sTemp & " " & usr
                    Next
                    r.Item("Wert") = sTemp
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
                r = Me.t.NewRow()
                r.Item("Bezeichnung") = app.resStr("Bereich:")
                Try
                    sTemp = ""
                    For Each usr In colArea
                        sTemp = sTemp & " " & usr
                    Next
                    r.Item("Wert") = sTemp
                Catch ex As Exception
                    r.Item("Wert") = "--"
                    anzErr = ex.ToString
                End Try
                Me.t.Rows.Add(r)
            Catch ex As Exception
                anzErr = ex.ToString
            End Try
            prgValue = 0
            ' While work reports busy, the picker, chart and grids are left alone. The results
            ' stay only in dsAnz and the shared fields.
            If work.IsBusy = False Then
                Try
                    ' The picker's upper limit becomes now. A failed first attempt is tried once
                    ' more.
                    dtDate.MaxDate = Now
                Catch ex As Exception
                    Try
                        dtDate.MaxDate = Now
                    Catch ex1 As Exception

                    End Try
                End Try

                Try
                    ' The lower limit is the earliest logged date. If that value is rejected, two
                    ' years back is used instead.
                    dtDate.MinDate = aktMinDate
                Catch ex As Exception
                    Try
                        dtDate.MinDate = Now.AddYears(-2)
                    Catch ex1 As Exception

                    End Try
                End Try

                Try
                    ' An error in InitChart also skips copyDataIn, and nothing is recorded.
                    InitChart()
                    copyDataIn()

                Catch ex As Exception

                End Try
                Try
                    ' Each grid is refreshed from the dsAnz table of the given name. The summary,
                    ' status and message grids are refreshed in every mode.
                    refreshGrid(gAllg, gResAllg, "Allgemein", True)
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                Try
                    refreshGrid(gProdStat, gResProdStat, "ProdStatus", True)
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                Try
                    refreshGrid(gMeld, gResMeld, "Meldungen", True)
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                Try
                    ' flagProdZahlen selects which of the four production grids is shown and
                    ' refreshed. An empty value counts as the parts view Prod.
                    If flagProdZahlen = "Teile" Or flagProdZahlen = "" Then
                        gProd.Visible = True
                        gTool.Visible = False
                        gToollist.Visible = False
                        gPieceReady.Visible = False
                        Try
                            refreshGrid(gProd, gResProd, "Prod", True)
                        Catch ex As Exception

                        End Try
                    End If
                    If flagProdZahlen = "Tool" Then
                        gProd.Visible = False
                        gTool.Visible = True
                        gToollist.Visible = False
                        gPieceReady.Visible = False
                        Try
                            refreshGrid(gTool, gResTool, "ProdTool", True)
                        Catch ex As Exception

                        End Try
                    End If
                    If flagProdZahlen = "Toollist" Then
                        gProd.Visible = False
                        gTool.Visible = False
                        gToollist.Visible = True
                        gPieceReady.Visible = False
                        Try
                            refreshGrid(gToollist, gResToolList, "ProdToollist", True)
                        Catch ex As Exception

                        End Try
                    End If
                    If flagProdZahlen = "PieceReady" Then
                        gProd.Visible = False
                        gTool.Visible = False
                        gToollist.Visible = False
                        gPieceReady.Visible = True
                        Try
                            refreshGrid(gPieceReady, gResPieceReady, "PieceReady", True)
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
                Try
                    ' Captions are reloaded through app.resStr on every run, so they follow the
                    ' current language resources.
                    gAllg.Caption = app.resStr("Übersicht")
                    gProd.Caption = app.resStr("Produktionszahlen")
                    gProdStat.Caption = app.resStr("Produktionszeiten")
                    gMeld.Caption = app.resStr("Meldungen")
                    gToollist.Caption = app.resStr("Bearbeitungszahlen")
                    gTool.Caption = app.resStr("Wartungszahlen")
                    gPieceReady.Caption = app.resStr("Teilezahlen")
                Catch ex As Exception
                    anzErr = ex.ToString
                End Try
            End If
            Try
                ' The connection is closed after each run. The next run reopens it, because
                ' openedDbPath still matches and the connection string is kept.
                conn.Close()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            anzErr = ex.ToString
        End Try
ende:
        ' The guard is cleared on every path that passed it, including the jump here after a
        ' failed open.
        initDataRuns = False
        Try
            If useWorker = 0 Then
                ' The previous dataset is cleared and released only when useWorker is 0, together
                ' with restoring the cursor.
                If Not (oldDsAnz Is Nothing) Then
                    oldDsAnz.Clear()
                    oldDsAnz = Nothing
                End If
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
        Catch ex As Exception

        End Try
        Try
            If useWorker = 0 Then
                ' A doExport of 2 is reset to 0 without exporting. Any other positive value clicks
                ' the Excel export menu item after the load.
                If doExport = 2 Then
                    doExport = 0
                End If
                If doExport > 0 Then
                    mnuExportToExcel.PerformClick()
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub
End Class
