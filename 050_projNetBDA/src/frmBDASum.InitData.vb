' Loads the BDA production summary for the current filter. It opens the OleDb database named by
' aktmPath, runs a series of queries against productionLog, ToolReady, toolReadyList and BarReady
' into one fresh DataSet, and binds the result tables to the form's grids. Along the way it
' accumulates duration, piece, bar and length totals, builds the parallel arrd, arrAutom and
' arrMsg series for the production chart, and writes a label/value overview table from those
' totals. The operator, shift, machine and area comboboxes narrow the message, status and
' tool-list queries on top of aktSql. initDataRuns allows only one run at a time, and
' flagFirstTime keeps the form hidden until the first load has finished.
Imports ProjNetMain.modMain
Imports ProjNetMain.ProjNet
Imports C1.Win.C1Chart
Imports C1.C1Excel


Partial Friend Class frmBDASum
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True from just after the guard check until the initDataEnde label, so a call that arrives
    ''' while a load is still running returns at once instead of rebuilding the DataSet underneath
    ''' it.
    ''' </summary>
    Private initDataRuns As Boolean                           ' läuft initData schon?

#Region "BDA Daten auflisten"

    ''' <summary>
    ''' Rebuilds every grid, the overview table and the chart data from scratch; nothing is queried
    ''' unless aktSql is non-empty. Almost every step has its own Try block, so a failed query
    ''' leaves its grid or total empty or zero and the remaining steps still run.
    ''' </summary>
    Public Sub initData()

        Dim cSqlStr As String, drFilter As DataRow, dr As DataRow
        Dim von As DateTime, bis As DateTime, prevTime As DateTime
        Dim chartStartTime As DateTime
        Dim chartEndTime As DateTime
        Dim anzPieceReady As Integer

        ' Running totals in seconds, summed over the ProdStatus and Meldungen rows and later
        ' passed to formatDuration for the overview table.
        Dim gesAnzFault As Integer
        Dim gesAnzStop As Integer
        Dim gesAnzAutom As Integer
        Dim gesAnzPause As Integer
        Dim gesAnzReasonFault As Integer
        Dim gesAnzMeldung As Integer

        Dim anzahlStunden As Double
        Dim anzahlMinuten As Double

        Dim anzReCut As Integer
        Dim chartZeiten As Integer
        Dim vorletzeMsgId As Integer

        Dim usr As String
        Dim bOld As Boolean
        Dim anzPieceInside As Double
        Dim gesamtWert As Double
        Dim tmpAutom As Integer

        ' Totals summed from the Prod table; the four lengths are divided by 1000 and labelled in
        ' metres for display.
        Dim ges_Restlaenge As Integer
        Dim ges_Wastelength As Integer
        Dim ges_Piecelength As Integer
        Dim ges_Barlength As Integer
        Dim ges_Bars As Integer

        ' The flag is checked before it is set, so a second caller leaves without touching it;
        ' every path after the next line reaches initDataEnde, which clears the flag again.
        If initDataRuns Then Exit Sub
        initDataRuns = True ' Programm läuft bereits

        Dim nr As Integer
        Dim tmpDauer As Double

        Dim s As String

        Try
            Try
                Cursor = Cursors.WaitCursor
            Catch ex As Exception

            End Try
            ' On the very first load the form stays hidden and the fBDA cursor shows busy until
            ' the end block makes the form visible.
            If flagFirstTime Then
                Visible = False
                fBDA.Cursor = Cursors.WaitCursor
            End If
        Catch ex As Exception

        End Try


        Try
            'Sub Filter bauen, falls Filter aktiv!
            If aktSql <> "" Then
                ' With a filter but no database path there is nothing to query, so control jumps
                ' straight to the cleanup at initDataEnde.
                If aktmPath = "" Then GoTo initDataEnde
                Try
                    ' A new connection is created on each run and stored in conn, which every
                    ' adapter below uses.
                    conn = New OleDb.OleDbConnection(getConnStr(aktmPath))
                    If conn.State <> Data.ConnectionState.Open Then
                        conn.Open()
                    End If
                Catch ex As Exception
                    ' When the database cannot be opened, all grids are unbound and the chart is
                    ' reset so no data from a previous run stays on screen; then the load ends.
                    Try
                        app.msgBoxComm("Error open Database! " & vbCrLf & aktmPath)
                        gMeld.DataSource = Nothing
                        gProd.DataSource = Nothing
                        gProdStat.DataSource = Nothing
                        gAllg.DataSource = Nothing
                        gTool.DataSource = Nothing
                        gToollist.DataSource = Nothing
                        gPieceReady.DataSource = Nothing
                        c1Chart1.Reset()
                        c1Chart1.ResetText()
                        Text = "BDA: Error open Database!"
                        delGridRes()
                    Catch ex2 As Exception

                    End Try


                    GoTo initDataEnde
                End Try

                testNewBda()
                ' A new DataSet per run means each Fill below creates its table fresh. A table
                ' whose query fails is absent, so ds.Tables with that name returns Nothing and the
                ' code that reads it falls into its Catch.
                ds = New DataSet("Tagesuebersicht")

                Try
                    ' These collections are keyed by the value itself, so Contains is a quick
                    ' duplicate check and each distinct user, shift, machine or area is kept once,
                    ' in first-seen order.
                    colUser = New Collection
                    colShift = New Collection
                    colMaschine = New Collection
                    colArea = New Collection

                    ' Grouping by all four columns returns one row per distinct combination within
                    ' aktSql, and the loop below splits those rows into the four collections.
                    cSqlStr = "Select UserName, ShiftNo, Machine, Area from productionLog " & _
                    "Where " & aktSql & "  Group By UserName, ShiftNo, Machine, Area "

                    adapFilter = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                    dsFilter = New DataSet("Heute")
                    adapFilter.Fill(dsFilter, "Heute")

                    For Each drFilter In dsFilter.Tables("Heute").Rows
                        Try
                            ' Converting a DBNull field to a String throws, so the Catch drops the
                            ' rest of that row. The order of the checks matters: a null UserName
                            ' also skips that row's machine, area and shift.
                            s = drFilter.Item("UserName")
                            If s <> "" Then
                                If Not colUser.Contains(s) Then
                                    colUser.Add(s, s)
                                End If
                            End If
                            s = drFilter.Item("Machine")
                            If s <> "" Then
                                If Not colMaschine.Contains(s) Then
                                    colMaschine.Add(s, s)
                                End If
                            End If
                            s = drFilter.Item("Area")
                            If s <> "" Then
                                If Not colArea.Contains(s) Then
                                    colArea.Add(s, s)
                                End If
                            End If
                            ' ShiftNo goes through ToString, so a null becomes empty text and is
                            ' skipped instead of throwing.
                            s = drFilter.Item("ShiftNo").ToString
                            If s <> "" Then
                                If Not colShift.Contains(s) Then
                                    colShift.Add(s, s)
                                End If
                            End If
                        Catch ex As Exception

                        End Try


                    Next

                    ' Shifts from colSchichtKonfig are appended after those found in the data, so
                    ' the shift list includes configured shifts even when no row used them.
                    For Each s In colSchichtKonfig
                        If Not colShift.Contains(s) Then
                            colShift.Add(s, s)
                        End If
                    Next

                Catch ex As Exception
                    If flagErr > 0 Then
                        app.msgBoxComm(ex)
                    End If

                End Try
                Try
                    Dim sBuf As String = ""
                    Dim sOrderBy As String = ""
                    'messages
                    If Not mnuMeldungenSummiert.Checked Then
                        cSqlStr = "Select * from productionLog " & _
                                              "Where Duration>0 and LogType='PLCMsg' and " & aktSql & whereMsgId
                    Else
                        sBuf = aktSql & whereMsgId
                        If spanne = enumZeitSpanne.woche Then
                            cSqlStr = "Select MsgDate, Area, MsgText, MsgId, Sum(Duration) AS Duration From ProductionLog "
                            sOrderBy &= " Group By MsgDate, Area, MsgText, MsgId, LogType "
                        Else
                            cSqlStr = "Select Area, MsgText, MsgId, Sum(Duration) AS Duration From ProductionLog "
                            sOrderBy &= " Group By Area, MsgText, MsgId, LogType "
                        End If
                        ' HAVING keeps only groups whose summed Duration is positive and whose
                        ' LogType is PLCMsg; it can test LogType because LogType is in both GROUP
                        ' BY lists.
                        sOrderBy &= " HAVING((((Sum(ProductionLog.Duration)) > 0)) and LogType='PLCMsg')"
                    End If

                    If cboBediener.Text <> "" Then
                        ' Single quotes in the text are doubled so the value stays inside its SQL
                        ' string literal.
                        sBuf &= " and UserName='" & Replace(cboBediener.Text, "'", "''") & "'"
                    End If
                    Dim sSchicht As String = cboSchicht.Text
                    If sSchicht <> "" Then
                        ' Only the first character of the shift text is used, and it is compared
                        ' unquoted. A text starting with 2 gives ShiftNo=2, so the text has to
                        ' begin with a digit to form a valid condition.
                        sSchicht = sSchicht.Substring(0, 1)
                    End If
                    If sSchicht <> "" Then
                        sBuf &= " and ShiftNo=" & sSchicht
                    End If
                    If cboMachine.Text <> "" Then
                        sBuf &= " and Machine='" & Replace(cboMachine.Text, "'", "''") & "'"
                    End If
                    If cboArea.Text <> "" Then
                        sBuf &= " and Area='" & Replace(cboArea.Text, "'", "''") & "'"
                    End If

                    If Not mnuMeldungenSummiert.Checked Then
                        cSqlStr &= sBuf & " Order By MsgDate, MsgTime"
                    Else
                        If spanne = enumZeitSpanne.woche Then
                            ' The week view orders by date first so each day's messages stay
                            ' together; otherwise rows are ordered by message id and area.
                            cSqlStr &= " Where " & sBuf & sOrderBy & " ORDER BY MsgDate, MsgId, Area;"
                        Else
                            cSqlStr &= " Where " & sBuf & sOrderBy & " ORDER BY MsgId, Area;"
                        End If
                    End If
                    adapMsg = New OleDb.OleDbDataAdapter(cSqlStr, conn)


                    adapMsg.Fill(ds, "Meldungen")
                    ' The grid binds to the whole DataSet and picks its table through DataMember.
                    gMeld.DataSource = ds
                    gMeld.DataMember = "Meldungen"
                Catch ex As Exception
                    Try
                        ' Fallback when the first message query fails: all PLCMsg rows within
                        ' aktSql in time order, without the Duration, whereMsgId and combobox
                        ' restrictions and without summing.
                        cSqlStr = "Select * from productionLog " & _
                                      "Where LogType='PLCMsg' AND " & aktSql & " Order By MsgDate, MsgTime"

                        adapMsg = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                        adapMsg.Fill(ds, "Meldungen")

                        gMeld.DataSource = ds
                        gMeld.DataMember = "Meldungen"
                    Catch ex2 As Exception
                        If flagErr > 0 Then
                            app.msgBoxComm(ex2)
                        End If

                    End Try
                End Try

                Try
                    gesAnzMeldung = 0

                    ' Sums Duration over whatever Meldungen holds, summed or not, to give the
                    ' waiting time shown later. Rows whose Duration cannot be added are skipped.
                    ' If there is no Meldungen table, the loop throws and the total is set back to
                    ' 0.
                    For Each dr In ds.Tables("Meldungen").Rows
                        Try
                            gesAnzMeldung = gesAnzMeldung + dr.Item("Duration") 'sekunden
                        Catch ex As Exception

                        End Try


                    Next

                Catch ex As Exception
                    gesAnzMeldung = 0
                End Try

                ' Produktion Status
                Try
                    ' Status rows include both ProductionStatusMsg and UserFaultMsg and get the
                    ' same four combobox restrictions as the message query. They are ordered by
                    ' date and time so the chart loop below walks them chronologically.
                    cSqlStr = "Select * from productionLog " & _
                    "where (LogType='ProductionStatusMsg' or LogType='UserFaultMsg') AND " & aktSql


                    If cboBediener.Text <> "" Then
                        cSqlStr = cSqlStr & " and UserName='" & Replace(cboBediener.Text, "'", "''") & "'"
                    End If
                    Dim sSchicht As String = cboSchicht.Text
                    If sSchicht <> "" Then
                        sSchicht = sSchicht.Substring(0, 1)
                    End If
                    If sSchicht <> "" Then
                        cSqlStr = cSqlStr & " and ShiftNo=" & sSchicht
                    End If
                    If cboMachine.Text <> "" Then
                        cSqlStr = cSqlStr & " and Machine='" & Replace(cboMachine.Text, "'", "''") & "'"
                    End If
                    If cboArea.Text <> "" Then
                        cSqlStr = cSqlStr & " and Area='" & Replace(cboArea.Text, "'", "''") & "'"
                    End If


                    cSqlStr = cSqlStr & " Order By MsgDate, MsgTime"

                    ' If this Fill fails, there is no ProdStatus table, and the row count check
                    ' below throws into the outer Catch, which clears the chart series and totals.
                    adapProdStat = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                    adapProdStat.Fill(ds, "ProdStatus")

                    gProdStat.DataSource = ds
                    gProdStat.DataMember = "ProdStatus"

                Catch ex As Exception
                    If flagErr > 0 Then
                        app.msgBoxComm(ex)
                    End If
                End Try
                ' ProdStatus Chart!
                Try
                    ' The series are cleared before rebuilding. Each branch below adds the same
                    ' number of entries to arrd, arrAutom and arrMsg, so their positions stay
                    ' aligned.
                    arrd.Clear()
                    arrAutom.Clear()
                    arrMsg.Clear()
                    sTeile = app.resStr("Teile")
                    sBars = app.resStr("Stäbe")

                    ' Neue Chart Darstellung melden/y-achse aufbauen!
                    Dim flagStartTimeUsed As Boolean
                    bOld = False
                    ' With no status rows, the chart still gets one point with value 0 at aktDate,
                    ' or at the current time if aktDate does not parse.
                    If ds.Tables("ProdStatus").Rows.Count = 0 Then
                        Try
                            arrd.Add(DateTime.Parse(aktDate)) ' DBAccess für Date!
                        Catch ex As Exception
                            Try
                                arrd.Add(DateTime.Parse(Now))
                            Catch exd As Exception

                            End Try

                        End Try


                        arrAutom.Add(0.0)
                        arrMsg.Add(0)
                    Else
                        dr = ds.Tables("ProdStatus").Rows(0)
                        ' The first row gives a reference start: its timestamp minus the automatic
                        ' and stop durations converted to hours, unless newBDA is set. Example:
                        ' AutomaticDuration 1800 and StopDuration 900 give 0.5 and 0.25, so von
                        ' moves back 45 minutes.
                        von = DateTime.Parse(dr.Item("MsgDate") & " " & dr.Item("MsgTime"))
                        Try

                            tmpAutom = Val(dr.Item("AutomaticDuration"))
                            anzahlStunden = tmpAutom / 3600
                            nr = Val(dr.Item("StopDuration"))
                            anzahlMinuten = nr / 3600

                        Catch ex As Exception
                            anzahlStunden = 0.0
                            tmpAutom = 0
                            nr = 0
                            anzahlMinuten = 0.0
                        End Try

                        ' anzahlMinuten above 1 means StopDuration above 3600 seconds, and such a
                        ' stop is left out of the start shift.
                        If anzahlMinuten > 1 Then
                            anzahlMinuten = 0.0
                            nr = 0
                        End If

                        ' ab dann erst klappt es wieder!
                        If newBDA Then
                            von = von.AddHours(0.0)
                        Else
                            von = von.AddHours(-anzahlStunden - anzahlMinuten)
                        End If
                        Try
                            ' bOld is true only when the status table has both PauseDuration and
                            ' ReasonedDuration columns. It decides whether pause and reasoned
                            ' fault times are summed in the loop and shown in the overview.
                            bOld = True
                            If Not dr.Table.Columns.Contains("PauseDuration") Then
                                bOld = False
                            End If
                            If Not dr.Table.Columns.Contains("ReasonedDuration") Then
                                bOld = False
                            End If
                        Catch ex As Exception

                        End Try


                    End If


                    chartZeiten = 0

                    Dim pw As Integer

                    gesamtWert = 0.0
                    gesAnzAutom = 0
                    gesAnzStop = 0
                    gesAnzReasonFault = 0
                    gesAnzPause = 0
                    gesAnzFault = 0
                    flagStartTimeUsed = False
                    vorletzeMsgId = 0

                    ' prevTime starts at the earliest date so the first record's points are never
                    ' moved. After that it holds one second past the last point written, which
                    ' keeps chart times increasing across records.
                    prevTime = CDate("0001/1/1")
                    Try
                        For Each dr In ds.Tables("ProdStatus").Rows

                            ' bis is this record's timestamp, which the chart treats as the end of
                            ' the interval the record reports.
                            bis = DateTime.Parse(dr.Item("MsgDate") & " " & dr.Item("MsgTime"))

                            anzPieceInside = 0.0
                            Try
                                Try
                                    ' Each record's raw seconds go into the totals, while
                                    ' anzahlStunden and anzahlMinuten hold the same values in
                                    ' hours for the time arithmetic below. The Catch sets zero
                                    ' when a field cannot be read.
                                    tmpAutom = Val(dr.Item("AutomaticDuration"))
                                    gesAnzAutom = gesAnzAutom + tmpAutom
                                    anzahlStunden = tmpAutom / 3600
                                Catch ex As Exception
                                    tmpAutom = 0
                                    anzahlStunden = 0.0
                                End Try
                                Try
                                    nr = Val(dr.Item("StopDuration"))
                                    gesAnzStop = gesAnzStop + nr
                                    anzahlMinuten = nr / 3600
                                Catch ex As Exception
                                    anzahlMinuten = 0.0
                                End Try

                                Try
                                    ' FaultDuration is added directly; a DBNull or a missing
                                    ' column throws, and that record then adds no fault time.
                                    gesAnzFault = gesAnzFault + dr.Item("FaultDuration")
                                Catch ex As Exception

                                End Try
                                Try
                                    Try
                                        pw = CInt(dr.Item("PieceCounter"))
                                    Catch ex As Exception
                                        pw = 0
                                    End Try

                                    ' The chart value is PieceCounter times 100 times zyklusTakt,
                                    ' divided by the automatic seconds, raised to at least 5 and
                                    ' later capped at maxAxisAutom. Example with zyklusTakt 2: 90
                                    ' pieces in 600 s give 90*100*2/600 = 30. A record without
                                    ' pieces or automatic time gets no value in the older format;
                                    ' with newBDA it gets 1, or 5 when automatic time exists.
                                    tmpDauer = pw * tmpAutom
                                    If tmpDauer > 0.0 And tmpAutom > 0 Then
                                        anzPieceInside = dr.Item("PieceCounter") * 100 * zyklusTakt / tmpAutom
                                        If anzPieceInside < 5.0 Then anzPieceInside = 5.0
                                    Else
                                        If newBDA Then
                                            anzPieceInside = 1.0
                                            If tmpAutom > 0 Then
                                                anzPieceInside = 5.0
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    tmpDauer = 0.0
                                    anzPieceInside = 0.0
                                End Try
                            Catch ex As Exception
                                anzahlStunden = 0.0
                                anzahlMinuten = 0.0
                                tmpDauer = 0.0
                            End Try

                            ' Only records with a positive value add chart points, but chartZeiten
                            ' counts every record, so the index stored in arrMsg is the record's
                            ' position in ProdStatus.
                            If anzPieceInside > 0.0 Then
                                If anzPieceInside > maxAxisAutom Then
                                    anzPieceInside = maxAxisAutom
                                End If
                                If newBDA Then
                                    ' newBDA draws a step: a point at bis with the previous level,
                                    ' then one second later a point with the new value. That new
                                    ' value becomes the level carried into the next step. arrMsg
                                    ' gets the previous and the current record index, one for each
                                    ' point.
                                    arrMsg.Add(vorletzeMsgId) ' Zusatzinfo!!!
                                    arrMsg.Add(chartZeiten)

                                    von = bis.AddHours(0.0)
                                    arrAutom.Add(gesamtWert)
                                    arrd.Add(von)

                                    If anzPieceInside > maxAxisAutom Then
                                        anzPieceInside = maxAxisAutom
                                    End If
                                    arrAutom.Add(anzPieceInside)
                                    von = von.AddSeconds(1)
                                    arrd.Add(von)

                                    gesamtWert = anzPieceInside
                                Else
                                    If anzPieceInside > maxAxisAutom Then anzPieceInside = maxAxisAutom
                                    ' The older format writes five points per record, each tagged
                                    ' with the same record index.
                                    arrMsg.Add(chartZeiten)
                                    arrMsg.Add(chartZeiten)
                                    arrMsg.Add(chartZeiten)
                                    arrMsg.Add(chartZeiten)
                                    arrMsg.Add(chartZeiten)

                                    ' Trace for bis 10:00:00, 1800 s automatic and 600 s stop:
                                    ' level 3.0 at 09:20:00 and again at 09:30:00, then the value
                                    ' at 09:30:01 and at 10:00:00, then back to 3.0 at 10:00:01,
                                    ' leaving prevTime at 10:00:02. Each time is clamped to
                                    ' prevTime, so overlapping records never make the series run
                                    ' backwards.
                                    von = bis.AddHours(-(anzahlStunden + anzahlMinuten)) 'am Ende der Produktion nach unten gehen
                                    If prevTime > von Then von = prevTime
                                    arrAutom.Add(3.0)
                                    arrd.Add(von)

                                    prevTime = von.AddSeconds(1)
                                    ' Without automatic time, the second 3.0 point sits one second
                                    ' after the first instead of at the start of automatic
                                    ' running.
                                    If anzahlStunden = 0 Then '! nicht prod
                                        von = von.AddSeconds(1)
                                    Else
                                        von = bis.AddHours(-anzahlStunden) ' Uhrzeit der Gesamtzeit + 1 sec keine automatik!
                                    End If
                                    If prevTime > von Then
                                        von = prevTime
                                    End If
                                    arrAutom.Add(3.0)
                                    arrd.Add(von)

                                    von = von.AddSeconds(1) 'durch 3 gibt einen diff = 1 weil danach +1
                                    arrAutom.Add(anzPieceInside) 'soviel gehen in Produktion -auch wenn nicht prod!!
                                    arrd.Add(von)
                                    ' If the running time has already reached or passed bis, the
                                    ' end of the plateau is set one second later instead of moving
                                    ' back to bis.
                                    If von < bis Then ' von größer z.B. bei Tests! oder 1 sec.
                                        von = bis
                                    Else
                                        von = von.AddSeconds(1)
                                    End If

                                    arrAutom.Add(anzPieceInside)
                                    arrd.Add(von)
                                    von = von.AddSeconds(1) 'durch 3 gibt einen diff = 1 weil danach +1
                                    arrAutom.Add(3.0)
                                    arrd.Add(von)
                                    prevTime = von.AddSeconds(1)
                                End If



                                ' Remembered so the next newBDA step can tag its first point with
                                ' this record's index.
                                vorletzeMsgId = chartZeiten
                            End If
                            ' Pause and reasoned fault times are summed only when the status table
                            ' has those columns.
                            If bOld Then
                                Try
                                    gesAnzPause = gesAnzPause + dr.Item("PauseDuration")
                                Catch ex As Exception

                                End Try

                                Try
                                    gesAnzReasonFault = gesAnzReasonFault + dr.Item("ReasonedDuration")
                                Catch ex As Exception

                                End Try

                            End If

                            ' Runs once, on the first record: a stop total over one hour at that
                            ' point is dropped, so that stop does not count toward the stop and
                            ' production totals.
                            If Not flagStartTimeUsed Then
                                flagStartTimeUsed = True
                                If gesAnzStop > 3600 Then gesAnzStop = 0 'bedienung in der Nacht
                            End If
                            chartZeiten = chartZeiten + 1

                        Next
                    Catch ex As Exception
                        ' Any failure inside the loop discards the partial chart and every total,
                        ' so the chart never shows a series that ends partway.
                        arrd.Clear()
                        arrAutom.Clear()
                        arrMsg.Clear()
                        gesAnzAutom = 0
                        gesAnzStop = 0
                        gesAnzFault = 0
                        gesAnzPause = 0
                        gesAnzReasonFault = 0
                    End Try
                Catch ex As Exception
                    arrd.Clear()
                    arrAutom.Clear()
                    gesAnzAutom = 0
                    gesAnzStop = 0
                    gesAnzFault = 0
                    gesAnzPause = 0
                    gesAnzReasonFault = 0
                End Try


                ' Maintenance view: reads all ToolReady rows, independent of aktSql and the
                ' comboboxes, with remaining counter and time and a rounded usage percentage that
                ' is 0 when no maximum is set. Example: a counter of 750 against 1000 gives 75.
                ' Rows are sorted by that percentage descending, then by tool number.
                If flagProdZahlen = "Tool" Then
                    Try
                        cSqlStr = "SELECT ToolReady.Machine, ToolReady.Area, " & _
                            "ToolReady.ToolNo, ToolReady.ToolDescription, " & _
                            "ToolReady.TreatmentNo, ToolReady.TreatmentDescription, " & _
                            "ToolReady.TreatmentCounter, ToolReady.MaxTreatmentCounter, " & _
                            "ToolReady.TreatmentTime, ToolReady.MaxTreatmentTime, " & _
                            "ToolReady.MaxTreatmentCounter-ToolReady.TreatmentCounter AS DiffCounter, " & _
                            "MaxTreatmentTime-TreatmentTime AS DiffTime , " & _
                            "Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0) AS [Percent] " & _
                            "From ToolReady " & _
                            "GROUP BY ToolReady.Machine, ToolReady.Area, ToolReady.ToolNo, ToolReady.ToolDescription, ToolReady.TreatmentNo, ToolReady.TreatmentDescription, ToolReady.TreatmentCounter, ToolReady.MaxTreatmentCounter, ToolReady.TreatmentTime, ToolReady.MaxTreatmentTime, ToolReady.MaxTreatmentCounter-ToolReady.TreatmentCounter, MaxTreatmentTime-TreatmentTime, Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0) " & _
                            "ORDER BY Round(IIf(ToolReady.MaxTreatmentCounter>0,ToolReady.TreatmentCounter/ToolReady.MaxTreatmentCounter*100,0),0) DESC, ToolReady.ToolNo;"

                        adapProdTool = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                        adapProdTool.Fill(ds, "ProdTool")

                        gTool.DataSource = ds
                        gTool.DataMember = "ProdTool"
                    Catch ex As Exception
                        If flagErr > 0 Then
                            app.msgBoxComm(ex)
                        End If

                    End Try
                End If

                If flagProdZahlen = "Toollist" Then
                    Try
                        ' Treatment view: sums counters and times per operator, shift, machine,
                        ' area, tool and treatment and takes the first description seen in each
                        ' group. It applies the same combobox restrictions and lists the highest
                        ' counters first.
                        cSqlStr = "Select UserName, ShiftNo, Machine, Area, ToolNo, " & _
                            "First(ToolReadyList.ToolDescription) AS ToolDescription, " & _
                            "TreatmentNo, First(ToolReadyList.TreatmentDescription) AS TreatmentDescription, " & _
                            "Sum(ToolReadyList.TreatmentCounter) AS TreatmentCounter, " & _
                            "Sum(ToolReadyList.TreatmentTime) AS TreatmentTime " & _
                            "From toolReadyList where " & aktSql

                        If cboBediener.Text <> "" Then
                            cSqlStr = cSqlStr & " and UserName='" & Replace(cboBediener.Text, "'", "''") & "'"
                        End If
                        Dim sSchicht As String = cboSchicht.Text
                        If sSchicht <> "" Then
                            sSchicht = sSchicht.Substring(0, 1)
                        End If
                        If sSchicht <> "" Then
                            cSqlStr = cSqlStr & " and ShiftNo=" & sSchicht
                        End If
                        If cboMachine.Text <> "" Then
                            cSqlStr = cSqlStr & " and Machine='" & Replace(cboMachine.Text, "'", "''") & "'"
                        End If
                        If cboArea.Text <> "" Then
                            cSqlStr = cSqlStr & " and Area='" & Replace(cboArea.Text, "'", "''") & "'"
                        End If

                        cSqlStr = cSqlStr & " GROUP BY toolReadyList.UserName, toolReadyList.ShiftNo, toolReadyList.Machine, toolReadyList.Area, toolReadyList.ToolNo, toolReadyList.TreatmentNo"
                        cSqlStr = cSqlStr & " ORDER BY  Sum(toolReadyList.TreatmentCounter) DESC;"

                        adapProdToollist = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                        adapProdToollist.Fill(ds, "ProdToollist")

                        gToollist.DataSource = ds
                        gToollist.DataMember = "ProdToollist"
                    Catch ex As Exception
                        If flagErr > 0 Then
                            app.msgBoxComm(ex)
                        End If

                    End Try
                End If

                Try
                    ' Each call has its own Try, so a failure in one does not stop the other or
                    ' the totals below.
                    showPieceReady(False)
                Catch ex As Exception

                End Try
                Try
                    showBarReady()
                Catch ex As Exception

                End Try

                Try
                    anzPieceReady = 0
                    ges_Restlaenge = 0
                    ges_Wastelength = 0
                    ges_Piecelength = 0
                    ges_Barlength = 0
                    anzReCut = 0
                    ges_Bars = 0
                    ' Totals come from the Prod table in ds. Pieces and three of the lengths are
                    ' added in one Try, so a row with any of them null can add only part of the
                    ' four. Bar length has its own Try. A row without a usable Bars value counts
                    ' as one bar. If ds has no Prod table, the loop throws and every total is
                    ' reset to 0.
                    For Each dr In ds.Tables("Prod").Rows
                        Try
                            anzPieceReady = anzPieceReady + dr.Item("Pieces")
                            ges_Restlaenge += dr.Item("Restlength")
                            ges_Wastelength += dr.Item("Wastelength")
                            ges_Piecelength += dr.Item("Piecelength")
                        Catch ex As Exception

                        End Try

                        Try
                            ges_Barlength += dr.Item("Barlength")
                        Catch ex As Exception

                        End Try

                        Try
                            ges_Bars += dr.Item("Bars")
                        Catch
                            ges_Bars += 1
                        End Try

                    Next

                Catch ex As Exception
                    anzPieceReady = 0
                    ges_Restlaenge = 0
                    ges_Wastelength = 0
                    ges_Piecelength = 0
                    ges_Barlength = 0
                    anzReCut = 0
                    ges_Bars = 0
                End Try

                Try
                    anzReCut = 0
                    Try
                        ' Sums the pieces of BarReady rows whose Job starts with ReCut. If the sum
                        ' comes back null, adding it throws and anzReCut stays 0.
                        cSqlStr = "SELECT Sum(BarReady.Pieces) AS Pieces FROM BarReady "
                        cSqlStr = cSqlStr & " Where " & aktSql & " and BarReady.Job Like 'ReCut%'"
                        adapTmp = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                        adapTmp.Fill(ds, "ReCut")
                    Catch ex As Exception
                        If flagErr > 0 Then
                            app.msgBoxComm(ex)
                        End If

                    End Try

                    If ds.Tables("ReCut").Rows.Count > 0 Then
                        dr = ds.Tables("Recut").Rows(0)
                        Try
                            anzReCut = anzReCut + dr.Item("Pieces")
                        Catch ex As Exception

                        End Try

                    End If

                Catch ex As Exception
                    anzReCut = 0
                End Try


                Try
                    ' Start and end both default to the current time and differ only when BarReady
                    ' rows are found. That difference decides whether the total duration and bar
                    ' count rows of the overview are filled.
                    chartStartTime = Now

                    chartEndTime = chartStartTime
                    ersterStab = DateTime.MinValue
                    letzterStab = DateTime.MinValue
                    Try
                        ' Grouping by date and time gives one row per distinct timestamp. Because
                        ' aktSql goes into HAVING, it can only refer to the grouped columns.
                        ' Sorted ascending, the first row is the earliest bar.
                        cSqlStr = "SELECT Min(BarReady.MsgDate) AS MsgDateMin, " & _
                        "BarReady.MsgTime " & _
                        "FROM BarReady " & _
                        "GROUP BY BarReady.MsgTime, BarReady.MsgDate  HAVING(" & aktSql & ") " & _
                        "ORDER BY Min(BarReady.MsgDate),BarReady.MsgTime"

                        adapTmp = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                        adapTmp.Fill(ds, "ErsterStab")

                        If ds.Tables("ErsterStab").Rows.Count > 0 Then
                            dr = ds.Tables("ErsterStab").Rows(0)
                            Try
                                ' Date and time are joined as text and converted to a date on
                                ' assignment; if that fails, the start falls back to now.
                                chartStartTime = dr.Item("MsgDateMin") & " " & dr.Item("MsgTime")

                                ersterStab = chartStartTime
                            Catch ex As Exception
                                chartStartTime = Now
                            End Try

                        End If

                    Catch ex As Exception
                        chartStartTime = Now
                    End Try

                    Try
                        cSqlStr = "SELECT Max(BarReady.MsgDate) AS MsgDateMax, " & _
                        "BarReady.MsgTime " & _
                        "FROM BarReady " & _
                        "GROUP BY BarReady.MsgTime, BarReady.MsgDate  HAVING(" & aktSql & ") " & _
                        "ORDER BY Max(BarReady.MsgDate), BarReady.MsgTime"

                        adapTmp = New OleDb.OleDbDataAdapter(cSqlStr, conn)
                        adapTmp.Fill(ds, "LetzterStab")

                        If ds.Tables("LetzterStab").Rows.Count > 0 Then
                            ' This uses the same ascending order as the start query, so the latest
                            ' bar is the last row.
                            dr = ds.Tables("LetzterStab").Rows(ds.Tables("LetzterStab").Rows.Count - 1)
                            Try
                                chartEndTime = dr.Item("MsgDateMax") & " " & dr.Item("MsgTime")
                                letzterStab = chartEndTime
                            Catch ex As Exception
                                chartEndTime = Now
                            End Try

                        End If

                    Catch ex As Exception
                        chartEndTime = Now
                    End Try

                Catch ex As Exception
                    chartStartTime = Now
                    chartEndTime = chartStartTime
                End Try


                'Produktion Allgemein/uebersicht
                Try
                    ' Allgemein is built by hand as label/value pairs; the labels go through
                    ' app.resStr and the values are set as text or numbers.
                    t = New DataTable("Allgemein")
                    ds.Tables.Add(t)
                    t = ds.Tables("Allgemein")
                    t.Columns.Add("Bezeichnung")
                    t.Columns.Add("Wert")

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Erster Stab:")

                    Try
                        ' MinValue means no first bar was found. The row then shows -- and
                        ' ersterStab is set to now, so later readers never see MinValue.
                        If ersterStab = DateTime.MinValue Then
                            r("Wert") = "--"
                            ersterStab = Now
                        Else
                            r("Wert") = DateTime.Parse(ersterStab).ToShortDateString & " " & Format(ersterStab, "HH:mm")
                        End If

                    Catch ex As Exception
                        r("Wert") = "--"
                        ersterStab = Now
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Letzter Stab:")

                    Try
                        If letzterStab = DateTime.MinValue Then
                            r("Wert") = "--"
                            letzterStab = Now
                        Else
                            r("Wert") = DateTime.Parse(letzterStab).ToShortDateString & " " & Format(letzterStab, "HH:mm")
                        End If
                    Catch ex As Exception
                        r("Wert") = "--"
                        letzterStab = Now
                    End Try

                    t.Rows.Add(r)

                    prodDauer = 0
                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges. Prod. Dauer:")
                    Try
                        ' Total production time is automatic plus stop seconds. It is filled only
                        ' when start and end differ; otherwise the value stays empty and prodDauer
                        ' stays 0.
                        If chartStartTime <> chartEndTime Then
                            r("Wert") = formatDuration(gesAnzAutom + gesAnzStop)
                            prodDauer = gesAnzAutom + gesAnzStop
                        End If
                    Catch ex As Exception
                        prodDauer = 0
                        r("Wert") = "0"
                    End Try

                    t.Rows.Add(r)


                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Autom. Zeit:")
                    Try
                        r("Wert") = formatDuration(gesAnzAutom)
                    Catch ex As Exception
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Fehl Zeit:")
                    Try
                        r("Wert") = formatDuration(gesAnzFault)
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    ' The reasoned fault and pause rows appear only when the status data had those
                    ' columns.
                    If bOld Then
                        r = t.NewRow
                        r("Bezeichnung") = app.resStr("Begr. Fehl Zeit:")
                        Try
                            r("Wert") = formatDuration(gesAnzReasonFault)
                        Catch
                            r("Wert") = "--"
                        End Try
                        t.Rows.Add(r)

                        r = t.NewRow
                        r("Bezeichnung") = app.resStr("Pausen Zeit:")
                        Try
                            r("Wert") = formatDuration(gesAnzPause)
                        Catch
                            r("Wert") = "--"
                        End Try
                        t.Rows.Add(r)
                    End If

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Stop Zeit:")
                    Try
                        r("Wert") = formatDuration(gesAnzStop)
                    Catch
                        r("Wert") = "--"
                    End Try
                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Warte Zeit Bedienung:")
                    Try
                        r("Wert") = formatDuration(gesAnzMeldung)
                    Catch
                        r("Wert") = "--"
                    End Try
                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges. Anzahl Stäbe:")
                    Try
                        If chartStartTime <> chartEndTime Then
                            r("Wert") = ges_Bars
                        End If
                    Catch
                        r("Wert") = "0"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges. Anzahl Teile:")
                    Try
                        r("Wert") = anzPieceReady
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)
                    ' The piece total is copied into anzTeile, so it is still available after this
                    ' call.
                    anzTeile = anzPieceReady
                    Dim gesamtZeit As Integer
                    ' gesamtZeit is the base for the per-bar and per-piece rows. With the
                    ' production time basis it is automatic plus stop time when that is positive,
                    ' otherwise automatic time alone; any other basis uses automatic time.
                    Select Case flagZeitbasis
                        Case enumZeitbasis.produktion
                            If prodDauer > 0 Then
                                gesamtZeit = prodDauer
                            Else
                                gesamtZeit = gesAnzAutom
                            End If
                        Case Else
                            If gesAnzFault > gesAnzMeldung Then
                                gesamtZeit = gesAnzAutom
                            Else
                                gesamtZeit = gesAnzAutom
                            End If
                    End Select

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges. Anzahl ReCut's:")
                    Try
                        r("Wert") = anzReCut
                    Catch
                        r("Wert") = "--"
                    End Try
                    t.Rows.Add(r)
                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Zeit/Stab:")

                    Try
                        ' A zero count shows -- instead of dividing. Example: 7200 s over 48 bars
                        ' gives 150 sec. Convert.ToInt32 rounds to the nearest whole second, with
                        ' halves going to the even number.
                        If ges_Bars = 0 Then
                            r("Wert") = "--"
                        Else
                            r("Wert") = CStr(Convert.ToInt32(gesamtZeit / ges_Bars)) & " sec"
                        End If
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Zeit/Teil:")
                    Try
                        If anzPieceReady = 0 Then
                            r("Wert") = "--"
                        Else
                            r("Wert") = CStr(Convert.ToInt32(gesamtZeit / anzPieceReady)) & " sec"
                        End If
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges.Rohlänge:")
                    Try
                        ' Lengths are divided by 1000 and rounded by Convert.ToInt32 with halves
                        ' to even: 12500 gives 12.5 and displays as 12 m.
                        r("Wert") = CStr(Convert.ToInt32(ges_Barlength / 1000)) & " m"
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges.Teilelänge:")
                    Try
                        r("Wert") = CStr(Convert.ToInt32(ges_Piecelength / 1000)) & " m"
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges.Restlänge:")
                    Try
                        r("Wert") = CStr(Convert.ToInt32(ges_Restlaenge / 1000)) & " m"
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Ges.Abfalllänge:")
                    Try
                        r("Wert") = CStr(Convert.ToInt32(ges_Wastelength / 1000)) & " m"
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)


                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Bediener:")
                    Try
                        ' Each distinct value is appended with a leading space, so the text starts
                        ' with a space, or is empty when the collection is empty.
                        s = ""
                        For Each usr In colUser
                            s &= " " & usr
                        Next
                        r("Wert") = s
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Schicht:")
                    Try
                        s = ""
                        For Each usr In colShift
                            s &= " " & usr
                        Next
                        r("Wert") = s
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)


                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Maschine:")
                    Try
                        s = ""
                        For Each usr In colMaschine
                            s &= " " & usr
                        Next
                        r("Wert") = s
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)
                    r = t.NewRow
                    r("Bezeichnung") = app.resStr("Bereich:")
                    Try
                        s = ""
                        For Each usr In colArea
                            s &= " " & usr
                        Next
                        r("Wert") = s
                    Catch
                        r("Wert") = "--"
                    End Try

                    t.Rows.Add(r)

                    gAllg.DataSource = ds
                    gAllg.DataMember = "Allgemein"
                Catch ex As Exception
                End Try


                Try
                    ' Chart setup and the data copy run in this order, after arrd, arrAutom,
                    ' arrMsg and all tables have been built.
                    InitChart()
                    copyDataIn()

                Catch ex3 As Exception
                End Try

                Try
                    ' Each refresh pairs a grid with its gRes counterpart and has its own Try, so
                    ' one failure does not stop the others. The tool grids are refreshed only in
                    ' their own view.
                    refreshGrid(gAllg, gResAllg, "")
                Catch ex As Exception
                End Try
                Try
                    If flagProdZahlen = "Tool" Then
                        refreshGrid(gTool, gResTool, "")
                    End If
                Catch ex As Exception
                End Try
                Try
                    If flagProdZahlen = "Toollist" Then
                        refreshGrid(gToollist, gResToolList, "")
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' Shows the one production grid that matches flagProdZahlen. An empty value
                    ' selects the parts view, and any other value leaves visibility unchanged.
                    If flagProdZahlen = "Teile" Or flagProdZahlen = "" Then
                        gProd.Visible = True
                        gTool.Visible = False
                        gToollist.Visible = False
                        gPieceReady.Visible = False
                    End If
                    If flagProdZahlen = "Tool" Then
                        gProd.Visible = False
                        gTool.Visible = True
                        gToollist.Visible = False
                        gPieceReady.Visible = False
                    End If
                    If flagProdZahlen = "Toollist" Then
                        gProd.Visible = False
                        gTool.Visible = False
                        gToollist.Visible = True
                        gPieceReady.Visible = False
                    End If
                    If flagProdZahlen = "PieceReady" Then
                        gProd.Visible = False
                        gTool.Visible = False
                        gToollist.Visible = False
                        gPieceReady.Visible = True
                    End If

                Catch ex As Exception

                End Try

                Try
                    refreshGrid(gProdStat, gResProdStat, "") 'Produktionszeiten
                Catch ex As Exception
                End Try
                Try
                    refreshGrid(gMeld, gResMeld, "")
                Catch ex As Exception
                End Try
                Try
                    ' Captions are set through app.resStr on every run.
                    gAllg.Caption = app.resStr("Übersicht")
                    gProd.Caption = app.resStr("Produktionszahlen")
                    gProdStat.Caption = app.resStr("Produktionszeiten")
                    gMeld.Caption = app.resStr("Meldungen")
                    gToollist.Caption = app.resStr("Bearbeitungszahlen")
                    gTool.Caption = app.resStr("Wartungszahlen")
                    gPieceReady.Caption = app.resStr("Teilezahlen")

                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
            ' A failure that escapes the inner handlers resets aktDate to MinValue.
            aktDate = DateTime.MinValue
        End Try
initDataEnde:
        ' Cleared here so the next call can run; both GoTo exits land here as well.
        initDataRuns = False
        Try
            ' Finishes the first load: shows the form, maximizes it when app.isOffice is set and
            ' restores the fBDA cursor. flagFirstTime is then cleared, so later loads keep the
            ' form visible.
            If flagFirstTime Then
                Visible = True
                If app.isOffice Then
                    Me.WindowState = FormWindowState.Maximized
                End If
                flagFirstTime = False
                fBDA.Cursor = Cursors.Default
            End If
            Try
                Me.Cursor = Cursors.Default
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub
#End Region


End Class
