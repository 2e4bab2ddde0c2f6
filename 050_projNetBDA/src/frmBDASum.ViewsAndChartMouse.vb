' Drives the summary form's menus, timer refresh, data queries and chart interaction. Menu toggles
' flip their own check state and raise flagRefresh from 0 to 1; Timer1 consumes that flag by
' calling initData, so view changes take effect on the next tick, not at once. showBarReady and
' showPieceReady build a SELECT over BarReady or PieceReady, either raw rows in time order or
' aggregates grouped by the checked columns, with combo-box filters passed as positional OleDb
' parameters, then refill a named table in the shared DataSet ds and rebind its grid. Menu check
' states round-trip through My.Settings, and readMenuWahl derives flagProdZahlen, which decides
' which production grid prints. Chart handlers map the mouse to a series, show its message as a
' tooltip, and set the X-axis scrollbar scale.
Imports System.Data.OleDb

Imports C1.Win.C1TrueDBGrid
Imports C1.C1Excel
Imports C1.C1Report

Partial Friend Class frmBDASum
    Inherits System.Windows.Forms.Form

    Public Enum enumZeitSpanne
        tag
        woche
        monat
        jahr
    End Enum

    ''' <summary>
    ''' Any exception from printing is swallowed, so a failed print gives the user no message.
    ''' </summary>
    Private Sub mnuPrintMeldungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintMeldungen.Click
        Try
            modBDA.printGrid(cboWahl.Text, gMeld, Me)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Only the four listed flagProdZahlen values print anything; an empty or other value leaves
    ''' the click without effect.
    ''' </summary>
    Private Sub mnuPrintProduktionszahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintProduktionszahlen.Click
        Try
            Select Case flagProdZahlen
                Case "Teile"
                    modBDA.printGrid(cboWahl.Text, gProd, Me)
                Case "Toollist"
                    modBDA.printGrid(cboWahl.Text, gToollist, Me)
                Case "Tool"
                    modBDA.printGrid(cboWahl.Text, gTool, Me)
                Case "PieceReady"
                    modBDA.printGrid(cboWahl.Text, gPieceReady, Me)
            End Select

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' One handler serves every grouping toggle, including the two master items. flagRefresh is
    ''' raised only from 0 to 1, so several clicks before the next timer tick queue one reload, not
    ''' several.
    ''' </summary>
    Private Sub mnuGroupAnzeigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeGroupJob.Click, mnuProdanzeigeGroupProfile.Click, mnuProdanzeigeGroupColor.Click, mnuTeileanzeigeGroupJob.Click, mnuTeileanzeigeGroupProfil.Click, mnuTeileanzeigeGroupColor.Click, mnuTeileanzeigeGroupCommission.Click, mnuTeileanzeigeGroupDesignation.Click, mnuProdanzeigeGroup.Click, mnuTeileanzeigeGroup.Click
        Try
            Dim o As ToolStripMenuItem
            o = CType(sender, ToolStripMenuItem)
            o.Checked = Not o.Checked
            showActivState(o)
            If flagRefresh = 0 Then flagRefresh = 1
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' sql collects the GROUP BY column list while sql2 collects the full statement; the result
    ''' replaces table "Prod" in ds and feeds gProd.
    ''' </summary>
    Private Sub showBarReady()
        Dim sql As String = ""
        Dim sql2 As String = ""

        Try
            ' Raw row mode is used when grouping is off or when newBDA is False, so older
            ' databases never get the grouped query.
            If Not (mnuProdanzeigeGroup.Checked = True) Or Not newBDA Then
                sql2 = "Select * from BarReady "
            Else
                'neuer versuch mit gruppierung
                sql2 = "SELECT "
                ' Each checked column goes into the select list with a trailing comma so the
                ' aggregates can follow directly, and into sql comma-separated; with Job and Color
                ' checked, sql becomes "BarReady.Job,BarReady.Color".
                If mnuProdanzeigeGroupJob.Checked = True Then
                    sql2 = sql2 & "BarReady.Job AS Job,"
                    sql = sql & "BarReady.Job"
                End If
                If mnuProdanzeigeGroupProfile.Checked = True Then
                    sql2 = sql2 & "BarReady.ProfileName AS ProfileName,"
                    If sql <> "" Then sql = sql & ","
                    sql = sql & "BarReady.ProfileName"
                End If
                If mnuProdanzeigeGroupColor.Checked = True Then
                    sql2 = sql2 & "BarReady.Color AS Color,"
                    If sql <> "" Then sql = sql & ","
                    sql = sql & "BarReady.Color"
                End If

                ' With hasBars the Bars column is summed; otherwise bars are counted via BarNo.
                ' Duration is summed only in this branch, so the two grouped variants produce
                ' different column sets.
                If hasBars Then
                    sql2 = sql2 & "Sum(BarReady.Bars) AS Bars, Sum(BarReady.Pieces) AS Pieces, " & _
                                            "Sum(BarReady.BarLength) AS BarLength, " & _
                                            "Sum(BarReady.PieceLength) AS PieceLength, " & _
                                            "Sum(BarReady.RestLength) AS RestLength, " & _
                                            "Sum(BarReady.WasteLength) AS WasteLength, Sum(BarReady.Duration) AS Duration, " & _
                                            "Sum(BarReady.AutomaticDuration) AS AutomaticDuration, " & _
                                            "Sum(BarReady.FaultDuration) AS FaultDuration, " & _
                                            "Sum(BarReady.StopDuration) AS StopDuration, " & _
                                            "Sum(BarReady.ReasonedDuration) AS ReasonedDuration, " & _
                                            "Sum(BarReady.PauseDuration) AS PauseDuration " & _
                                            "FROM BarReady "
                Else
                    sql2 = sql2 & "Count(BarReady.BarNo) AS Bars, Sum(BarReady.Pieces) AS Pieces, " & _
                                            "Sum(BarReady.BarLength) AS BarLength, " & _
                                            "Sum(BarReady.PieceLength) AS PieceLength, " & _
                                            "Sum(BarReady.RestLength) AS RestLength, " & _
                                            "Sum(BarReady.WasteLength) AS WasteLength, " & _
                                            "Sum(BarReady.AutomaticDuration) AS AutomaticDuration, " & _
                                            "Sum(BarReady.FaultDuration) AS FaultDuration, " & _
                                            "Sum(BarReady.StopDuration) AS StopDuration, " & _
                                            "Sum(BarReady.ReasonedDuration) AS ReasonedDuration, " & _
                                            "Sum(BarReady.PauseDuration) AS PauseDuration " & _
                                            "FROM BarReady "
                End If
            End If

            ' aktSql supplies the base condition; every filter below is appended with " and ", so
            ' it must hold a valid predicate or the query fails into the Catch.
            sql2 = sql2 & " Where " & aktSql
            Dim shift As String
            shift = cboSchicht.Text
            ' Only the first character of the shift text is used, so a text starting with "2"
            ' filters ShiftNo=2. It is concatenated unquoted, so a non-numeric first character
            ' makes the query fail.
            If shift <> "" Then
                shift = shift.Substring(0, 1)
            End If
            ' OleDb binds "?" markers by position, not name, so values are added in exactly the
            ' order their clauses are appended; reordering the clauses without the Add calls would
            ' bind the wrong values.
            Dim sqlParams As New List(Of String)
            If cboBediener.Text <> "" Then
                sql2 = sql2 & " and UserName=?"
                sqlParams.Add(cboBediener.Text)
            End If
            If shift <> "" Then sql2 = sql2 & " and ShiftNo=" & shift
            If cboMachine.Text <> "" Then
                sql2 = sql2 & " and Machine=?"
                sqlParams.Add(cboMachine.Text)
            End If
            If cboArea.Text <> "" Then
                sql2 = sql2 & " and Area=?"
                sqlParams.Add(cboArea.Text)
            End If


            ' In grouped mode with no column checked, sql stays empty and no GROUP BY is added, so
            ' the aggregates collapse into one totals row over all filtered records.
            If Not (mnuProdanzeigeGroup.Checked = True) Or Not newBDA Then
                sql2 = sql2 & " Order By MsgDate, MsgTime"
            Else
                If sql <> "" Then sql2 = sql2 & " Group By " & sql & " Order By " & sql
            End If

            ' The adapter is kept in the form field adapProd, replaced on each call.
            adapProd = New OleDbDataAdapter(sql2, conn)
            For Each p As String In sqlParams
                adapProd.SelectCommand.Parameters.AddWithValue("?", p)
            Next

            ' The old table is dropped before Fill because Fill into an existing table merges
            ' schemas, which would leave raw-mode columns beside grouped ones.
            If ds.Tables.Contains("Prod") Then
                ds.Tables.Remove("Prod")
            End If

            adapProd.Fill(ds, "Prod")

            ' Rebind(False) lets the grid rebuild its columns from the new table instead of
            ' keeping the previous layout.
            gProd.DataSource = ds
            gProd.DataMember = "Prod"
            gProd.Rebind(False)

        Catch ex As Exception
            'Ver.0.0.1t
            If flagErr > 0 Then
                app.msgBoxComm(ex)
            End If
        End Try

        Try
            ' refreshGrid sits in its own Try so it still runs after a failed query, and only
            ' while the production view is "Teile" or not yet set.
            If flagProdZahlen = "Teile" Or flagProdZahlen = "" Then
                refreshGrid(gProd, gResProd, "")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The piece-counts view and production grouping are offered only when newBDA is True;
    ''' showBarReady and showPieceReady check the same flag.
    ''' </summary>
    Public Sub testNewBda()
        Try
            mnuProdanzeigeTeilezahlen.Visible = newBDA
            mnuProdanzeigeGroup.Visible = newBDA
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills table "PieceReady" for gPieceReady, using the same pattern as showBarReady but with
    ''' the piece grouping menu. It does nothing when newBDA is False, and otherwise runs only when
    ''' the PieceReady view is active or the caller passes excel = True.
    ''' </summary>
    Private Sub showPieceReady(Optional ByVal excel As Boolean = False)

        Dim sql2 As String
        Dim sql As String = ""

        sql2 = ""

        If Not newBDA Then Exit Sub

        If flagProdZahlen = "PieceReady" Or excel Then


            Try
                If mnuTeileanzeigeGroup.Checked <> True Then
                    sql2 = "Select * from PieceReady "
                Else
                    ' Column names carry no table prefix here, unlike showBarReady, since only one
                    ' table is queried.
                    sql2 = "SELECT "
                    If mnuTeileanzeigeGroupJob.Checked = True Then
                        sql2 = sql2 & "Job AS Job,"
                        sql = sql & "Job"
                    End If
                    If mnuTeileanzeigeGroupProfil.Checked = True Then
                        sql2 = sql2 & "ProfileName AS ProfileName,"
                        If sql <> "" Then sql = sql & ","
                        sql = sql & "ProfileName"
                    End If
                    If mnuTeileanzeigeGroupColor.Checked = True Then
                        sql2 = sql2 & "Color AS Color,"
                        If sql <> "" Then sql = sql & ","
                        sql = sql & "Color"
                    End If
                    If mnuTeileanzeigeGroupCommission.Checked = True Then
                        sql2 = sql2 & "Commission AS Commission,"
                        If sql <> "" Then sql = sql & ","
                        sql = sql & "Commission"
                    End If
                    If mnuTeileanzeigeGroupDesignation.Checked = True Then
                        sql2 = sql2 & "Designation AS Designation,"
                        If sql <> "" Then sql = sql & ","
                        sql = sql & "Designation"
                    End If

                    ' The leading space separates the aggregates from the last grouping column's
                    ' trailing comma.
                    sql2 = sql2 & " Sum(Pieces) AS Pieces, Sum(PieceLength) AS PieceLength, " & _
                                            "Sum(AutomaticDuration) AS AutomaticDuration, " & _
                                            "Sum(FaultDuration) AS FaultDuration, " & _
                                            "Sum(StopDuration) AS StopDuration, " & _
                                            "Sum(ReasonedDuration) AS ReasonedDuration, " & _
                                            "Sum(PauseDuration) AS PauseDuration " & _
                                            "FROM(PieceReady)"
                End If

                sql2 = sql2 & " Where " & aktSql


                Dim sqlParams As New List(Of String)
                If cboBediener.Text <> "" Then
                    sql2 = sql2 & " and UserName=?"
                    sqlParams.Add(cboBediener.Text)
                End If
                Dim shift As String = cboSchicht.Text
                If shift <> "" Then
                    shift = shift.Substring(0, 1)
                End If
                If shift <> "" Then sql2 = sql2 & " and ShiftNo=" & shift
                If cboMachine.Text <> "" Then
                    sql2 = sql2 & " and Machine=?"
                    sqlParams.Add(cboMachine.Text)
                End If
                If cboArea.Text <> "" Then
                    sql2 = sql2 & " and Area=?"
                    sqlParams.Add(cboArea.Text)
                End If

                ' Raw piece rows are ordered by MsgTime alone, while raw bar rows use MsgDate then
                ' MsgTime.
                If mnuTeileanzeigeGroup.Checked <> True Then
                    sql2 = sql2 & " Order By MsgTime"
                Else
                    If sql <> "" Then sql2 = sql2 & " Group By " & sql & " Order By " & sql
                End If

                adapPieceReady = New OleDbDataAdapter(sql2, conn)
                For Each p As String In sqlParams
                    adapPieceReady.SelectCommand.Parameters.AddWithValue("?", p)
                Next

                If ds.Tables.Contains("PieceReady") Then
                    ds.Tables.Remove("PieceReady")
                End If

                adapPieceReady.Fill(ds, "PieceReady")

                gPieceReady.DataSource = ds
                gPieceReady.DataMember = "PieceReady"
                ' ClearFields removes the grid's column definitions from the previous mode before
                ' rebinding to the new schema.
                gPieceReady.ClearFields()
                gPieceReady.Rebind(False)

            Catch ex As Exception
                'Ver.0.0.1t
                If flagErr > 0 Then
                    app.msgBoxComm(ex)
                End If
            End Try

            Try
                ' refreshGrid runs whenever the outer condition holds, even if the query above
                ' failed.
                refreshGrid(gPieceReady, gResPieceReady, "")
            Catch ep As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Handles one refresh request per tick. The timer is disabled during initData so a slow reload
    ''' cannot be re-entered by the next tick, and aktDate is cleared first. flagRefresh is
    ''' decremented rather than zeroed, so a value of 2 causes a second reload on a later tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            If flagRefresh > 0 Then
                Try
                    Timer1.Enabled = False
                    aktDate = Nothing
                    initData()

                    If flagRefresh > 0 Then flagRefresh = flagRefresh - 1
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try
        ' Re-enabled outside both Try blocks so the timer keeps running even after initData
        ' throws.
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Stores every grouping, view and message menu check state in My.Settings and saves it;
    ''' readMenuWahl reads the same keys back.
    ''' </summary>
    Public Sub writeMenuWahl()
        Try
            With My.Settings
                .SumViewGroupedProduction = mnuProdanzeigeGroup.Checked
                .SumViewProductionGroupedByJob = mnuProdanzeigeGroupJob.Checked
                .SumViewProductionGroupedByProfile = mnuProdanzeigeGroupProfile.Checked
                .SumViewProductionGroupedByColor = mnuProdanzeigeGroupColor.Checked

                .SumViewGroupedPieces = mnuTeileanzeigeGroup.Checked
                .SumViewPiecesGroupedByJob = mnuTeileanzeigeGroupJob.Checked
                .SumViewPiecesGroupedByProfile = mnuTeileanzeigeGroupProfil.Checked
                .SumViewPiecesGroupedByColor = mnuTeileanzeigeGroupColor.Checked
                .SumViewPiecesGroupedByCommission = mnuTeileanzeigeGroupCommission.Checked
                .SumViewPiecesGroupedByDesignation = mnuTeileanzeigeGroupDesignation.Checked

                .SumViewProductionCounts = mnuProdanzeigeProduktionszahlen.Checked
                .SumViewPieceCounts = mnuProdanzeigeTeilezahlen.Checked
                .SumViewWordorderCounts = mnuProdanzeigeBearbeitungszahlen.Checked
                .SumViewMaintenanceCounts = mnuProdanzeigeWartungszahlen.Checked

                .SumViewSummedMessages = mnuMeldungenSummiert.Checked
            End With
            My.Settings.Save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reload discards unsaved in-memory setting changes so the menus reflect the persisted values.
    ''' </summary>
    Public Sub readMenuWahl()
        Try
            My.Settings.Reload()
            With My.Settings
                mnuProdanzeigeGroup.Checked = .SumViewGroupedProduction
                mnuProdanzeigeGroupJob.Checked = .SumViewProductionGroupedByJob
                mnuProdanzeigeGroupProfile.Checked = .SumViewProductionGroupedByProfile
                mnuProdanzeigeGroupColor.Checked = .SumViewProductionGroupedByColor

                mnuTeileanzeigeGroup.Checked = .SumViewGroupedPieces
                mnuTeileanzeigeGroupJob.Checked = .SumViewPiecesGroupedByJob
                mnuTeileanzeigeGroupProfil.Checked = .SumViewPiecesGroupedByProfile
                mnuTeileanzeigeGroupColor.Checked = .SumViewPiecesGroupedByColor
                mnuTeileanzeigeGroupCommission.Checked = .SumViewPiecesGroupedByCommission
                mnuTeileanzeigeGroupDesignation.Checked = .SumViewPiecesGroupedByDesignation

                mnuProdanzeigeProduktionszahlen.Checked = .SumViewProductionCounts
                mnuProdanzeigeTeilezahlen.Checked = .SumViewPieceCounts
                mnuProdanzeigeBearbeitungszahlen.Checked = .SumViewWordorderCounts
                mnuProdanzeigeWartungszahlen.Checked = .SumViewMaintenanceCounts

                mnuMeldungenSummiert.Checked = .SumViewSummedMessages
            End With
        Catch ex As Exception

        End Try

        ' These calls sit outside the Try, so the visual state is refreshed even if reading the
        ' settings failed part way.
        showActivState(mnuProdanzeigeGroup)
        showActivState(mnuProdanzeigeGroupJob)
        showActivState(mnuProdanzeigeGroupProfile)
        showActivState(mnuProdanzeigeGroupColor)
        showActivState(mnuTeileanzeigeGroup)
        showActivState(mnuTeileanzeigeGroupJob)
        showActivState(mnuTeileanzeigeGroupProfil)
        showActivState(mnuTeileanzeigeGroupColor)
        showActivState(mnuTeileanzeigeGroupCommission)
        showActivState(mnuTeileanzeigeGroupDesignation)

        showActivState(mnuProdanzeigeProduktionszahlen)
        showActivState(mnuProdanzeigeTeilezahlen)
        showActivState(mnuProdanzeigeBearbeitungszahlen)
        showActivState(mnuProdanzeigeWartungszahlen)

        showActivState(mnuMeldungenSummiert)

        Try
            ' The checks run in order and later ones overwrite earlier ones, so with several items
            ' checked PieceReady wins, then Tool, Toollist, Teile; with none checked
            ' flagProdZahlen keeps its previous value.
            If mnuProdanzeigeProduktionszahlen.Checked Then flagProdZahlen = "Teile"
            If mnuProdanzeigeBearbeitungszahlen.Checked Then flagProdZahlen = "Toollist"
            If mnuProdanzeigeWartungszahlen.Checked Then flagProdZahlen = "Tool"
            If mnuProdanzeigeTeilezahlen.Checked Then flagProdZahlen = "PieceReady"
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The production print label is rebuilt on each opening: the localized base text from
    ''' app.resStr plus the active view's menu text. An unknown flag leaves the previous label in
    ''' place.
    ''' </summary>
    Private Sub mnuPrint_DropDownOpened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.DropDownOpened
        Try
            Dim s As String
            s = "Print Tabelle"
            s = app.resStr(s)
            Select Case flagProdZahlen
                Case "Teile"
                    s &= " " & mnuProdanzeigeProduktionszahlen.Text
                    mnuPrintProduktionszahlen.Text = s
                Case "Toollist"
                    s &= " " & mnuProdanzeigeBearbeitungszahlen.Text
                    mnuPrintProduktionszahlen.Text = s
                Case "Tool"
                    s &= " " & mnuProdanzeigeWartungszahlen.Text
                    mnuPrintProduktionszahlen.Text = s
                Case "PieceReady"
                    s &= " " & mnuProdanzeigeTeilezahlen.Text
                    mnuPrintProduktionszahlen.Text = s
            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An edit in fRes only queues a reload through flagRefresh; the timer performs it.
    ''' </summary>
    Private Sub fRes_refreshFormAfterEdit() Handles fRes.refreshFormAfterEdit
        Try
            If flagRefresh = 0 Then flagRefresh = 1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes each grid object that exists and then clears all seven references. An exception from
    ''' any close skips the remaining closes and all the clearing.
    ''' </summary>
    Friend Sub delGridRes()
        Try
            If Not gResAllg Is Nothing Then gResAllg.close()
            If Not gResMeld Is Nothing Then gResMeld.close()
            If Not gResProd Is Nothing Then gResProd.close()
            If Not gResProdStat Is Nothing Then gResProdStat.close()
            If Not gResTool Is Nothing Then gResTool.close()
            If Not gResToolList Is Nothing Then gResToolList.close()
            If Not gResPieceReady Is Nothing Then gResPieceReady.close()

            gResAllg = Nothing
            gResMeld = Nothing
            gResProd = Nothing
            gResProdStat = Nothing
            gResTool = Nothing
            gResToolList = Nothing
            gResPieceReady = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' CoordToDataIndex fills hti, ser and ind by reference; hti of 0 with a non-negative ser is
    ''' treated as a hit. ser indexes arrMsg to get a message number, and formatToolTip builds the
    ''' text from ds. Any failure, including a bad arrMsg entry, yields empty text and so no
    ''' tooltip.
    ''' </summary>
    Private Sub c1Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles c1Chart1.MouseMove
        Dim hti As Integer, ser As Integer
        Dim msg As String = ""
        Dim ind As Integer = 0

        Try
            If series0 Is Nothing Then Exit Sub
            c1Chart1.ChartGroups.Group0.CoordToDataIndex(e.X, e.Y, C1.Win.C1Chart.CoordinateFocusEnum.XandYCoord, hti, ser, ind)
            If hti = 0 And ser >= 0 Then
                Dim iMsgNo As Integer
                iMsgNo = CInt(arrMsg(ser))
                msg = formatToolTip(ds, iMsgNo)
            End If
        Catch ex As Exception
            msg = ""
        End Try

        Try
            ' The tooltip is reset only when its text changes, not on every mouse move. ShowAlways
            ' is turned off for empty text so no blank tip appears.
            If msg <> C1SuperTooltip1.GetToolTip(c1Chart1) Then
                C1SuperTooltip1.SetToolTip(c1Chart1, msg)
            End If
            If msg <> "" Then
                C1SuperTooltip1.ShowAlways = True
            Else
                C1SuperTooltip1.ShowAlways = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Scale 1 shows the whole X range; smaller values show that fraction of it and let the
    ''' scrollbar pan.
    ''' </summary>
    Private Sub Scale11ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale11ToolStripMenuItem.Click
        Try
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the scale to 1/5, showing a fifth of the X range at a time.
    ''' </summary>
    Private Sub Scale12ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale12ToolStripMenuItem.Click
        Try
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0 / 5.0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the scale to 1/2, showing half of the X range.
    ''' </summary>
    Private Sub Scale15ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale15ToolStripMenuItem.Click
        Try
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0 / 2.0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the scale to 1/100 of the X range.
    ''' </summary>
    Private Sub Scale110ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale110ToolStripMenuItem.Click
        Try
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0 / 100.0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the scale to 1/20 of the X range.
    ''' </summary>
    Private Sub Scale120ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale120ToolStripMenuItem.Click
        Try
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0 / 20.0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the scale to 1/50 of the X range.
    ''' </summary>
    Private Sub Scale150ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale150ToolStripMenuItem.Click
        Try
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0 / 50.0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the scale to 1/1000 of the X range.
    ''' </summary>
    Private Sub Scale1100ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale1100ToolStripMenuItem.Click
        Try
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1.0 / 1000.0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Left click does the same lookup as MouseMove but shows the message at the click point for
    ''' 20000 ms. Other buttons, a missing series0, or empty text show nothing.
    ''' </summary>
    Private Sub c1Chart1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles c1Chart1.MouseClick
        Dim hti As Integer, ser As Integer
        Dim msg As String = ""
        Dim ind As Integer = 0

        Try
            If e.Button <> MouseButtons.Left Then Exit Sub
            If series0 Is Nothing Then Exit Sub
            Try
                c1Chart1.ChartGroups.Group0.CoordToDataIndex(e.X, e.Y, C1.Win.C1Chart.CoordinateFocusEnum.XandYCoord, hti, ser, ind)
                If hti = 0 And ser >= 0 Then
                    Dim iMsgNo As Integer
                    iMsgNo = CInt(arrMsg(ser))
                    msg = formatToolTip(ds, iMsgNo)
                End If
            Catch ex As Exception
                msg = ""
            End Try

            If msg = "" Then Exit Sub
            Try
                C1SuperTooltip1.Show(msg, c1Chart1, e.Location, 20000)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each wheel step changes the scale by Delta/2000, so a typical 120 step changes it by 0.06.
    ''' Zooming out is allowed only while the scale is below 1, so 0.98 can step to 1.04, after
    ''' which positive steps are ignored. Zooming in is blocked if the result would not stay above
    ''' 0, so at 0.05 a 0.06 step is refused.
    ''' </summary>
    Private Sub c1Chart1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles c1Chart1.MouseWheel
        Try
            If e.Delta > 0 Then
                If c1Chart1.ChartArea.AxisX.ScrollBar.Scale < 1.0 Then
                    c1Chart1.ChartArea.AxisX.ScrollBar.Scale += e.Delta / 2000.0
                End If
            End If

            If e.Delta < 0 Then
                If c1Chart1.ChartArea.AxisX.ScrollBar.Scale + e.Delta / 2000.0 > 0 Then
                    c1Chart1.ChartArea.AxisX.ScrollBar.Scale += e.Delta / 2000.0
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Prints the production times grid gProdStat; errors are swallowed.
    ''' </summary>
    Private Sub mnuPrintProduktionszeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintProduktionszeiten.Click
        Try
            modBDA.printGrid(cboWahl.Text, gProdStat, Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the summed messages view and queues a reload the same way as the grouping toggles.
    ''' </summary>
    Private Sub mnuMeldungenSummiert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMeldungenSummiert.Click
        Try
            mnuMeldungenSummiert.Checked = Not mnuMeldungenSummiert.Checked
            If flagRefresh = 0 Then flagRefresh = 1
        Catch ex As Exception

        End Try
    End Sub

End Class
