' Builds the daily production chart and sets up the form's TrueDBGrid views. InitChart resets the
' chart and writes header and footer text from the form-level counters anzTeile, zyklusTakt and
' fertigungsdauer. copyDataIn then fills a single area series from the paired lists arrd (times)
' and arrAutom (values). refreshGrid binds a grid to a named table of dsAnz, keeps one clsGridRes
' per grid through its ByRef argument, and picks visible columns per table. It also marks duration
' columns for owner drawing, which gMeld_OwnerDrawCell paints. Most failures are swallowed, or
' their text is stored in anzErr instead of being raised.
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid

Partial Friend Class frmBDAStart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the chart before restyling, so settings from an earlier day do not carry over; call
    ''' it before copyDataIn, which relies on the axis setup made here.
    ''' </summary>
    Private Sub InitChart()
        Try
            Call c1Chart1.Reset()
            Call c1Chart1.ResetText()
            c1Chart1.BackColor = Color.White
            c1Chart1.Style.BackColor = Color.White
            c1Chart1.ChartArea.Style.BackColor = Color.White
            c1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
            Dim h As C1.Win.C1Chart.Title = c1Chart1.Header
            Dim sum As Long
            Dim pText As String = app.resStr("BDA Tagesproduktion ")
            Me.Text = pText & "  " & aktDate.ToLongDateString
            Dim avgStr As String
            ' With a positive fertigungsdauer the header shows the weekday, date, duration and
            ' utilisation percentage. Zero or a negative value falls to the no-data text and skips
            ' the division below.
            If fertigungsdauer > 0 Then
                pText = pText & "  " & _
                    Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortestDayNames(CInt(aktDate.DayOfWeek)) & " " & _
                    aktDate.ToShortDateString & "  "
                ' Utilisation is parts times cycle time over production time, as a percentage.
                ' Example: anzTeile 120, zyklusTakt 30, fertigungsdauer 3600 gives 120*30*100/3600
                ' = 100, shown as "100%". "/" yields a Double and CLng rounds it to the nearest
                ' whole number, with halves going to even.
                sum = CLng(anzTeile * zyklusTakt * 100L / fertigungsdauer)
                avgStr = app.resStr("Std.")
                h.Text = pText & formatDuration(fertigungsdauer) & " " & avgStr & "  " & sum.ToString & "%  " & CStr(anzTeile) & " " & sTeile
            Else
                ' No production time: the header carries only the no-data message, with no date
                ' and no counts.
                sum = 0
                pText = app.resStr("BDA Keine Daten vorhanden !")
                h.Text = pText
            End If

            h.Style.Font = New Font("Century", 14, FontStyle.Bold)
            h.Style.ForeColor = Color.DarkOrange
            h.Style.BackColor = Color.LightCyan
            h.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Raised
            h.Style.Border.Color = Color.Aqua
            h.Style.Border.Thickness = 3
            h.Visible = True

            Dim f As C1.Win.C1Chart.Title = c1Chart1.Footer
            ' The footer states the reference cycle time that counts as 100% utilisation.
            pText = app.resStr("Automatikzyklen 100%=>")
            avgStr = app.resStr("sec/Teil")
            f.Text = pText & CStr(zyklusTakt) & " " & avgStr
            f.Style.ForeColor = Color.Black
            c1Chart1.Footer.Visible = True

            ' X values are DateTime (see copyDataIn), so the axis labels show the time of day as
            ' hours and minutes.
            With c1Chart1.ChartArea.AxisX
                .AnnoFormat = C1.Win.C1Chart.FormatEnum.DateManual
                .AnnoFormatString = "HH:mm"
            End With

            ' The Y range is fixed from 0 to maxAxisAutom, so the scale does not follow the data;
            ' values above the maximum are cut off at the top.
            With c1Chart1.ChartArea.AxisY
                .Min = 0
                .Max = maxAxisAutom
            End With

            ' Zoom choices for the X scroll bar; each numeric value matches the ratio in its
            ' label, for example 0.1 for "1:10". A failure here is ignored in its own Try and does
            ' not reach anzErr.
            Try
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Clear()
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(1, "1:1")
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.5, "1:2")
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.2, "1:5")
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.1, "1:10")
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.05, "1:20")
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.02, "1:50")
                c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.01, "1:100")
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any other failure in the setup is kept as full exception text in anzErr; the chart
            ' stays as far as it got.
            anzErr = ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Both branches set the same light grey background, so the point count of arrd does not change
    ''' the look.
    ''' </summary>
    Private Sub copyDataIn()
        If arrd.Count > 1 Then
            c1Chart1.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
            c1Chart1.ChartArea.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
        Else
            c1Chart1.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
            c1Chart1.ChartArea.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
        End If

        ' Removes every series and adds exactly one, so repeated calls do not stack series. X and
        ' Y data types are set to DateTime and Double to match the arrays copied in below.
        Try
            c1Chart1.ChartGroups(0).ChartData.SeriesList.RemoveAll()
            c1Chart1.ChartGroups(0).Visible = True
            series0 = c1Chart1.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
            series0.LineStyle.Color = Color.White
            series0.LineStyle.Thickness = 3
            series0.FillStyle.Color1 = Color.Blue
            series0.FillStyle.OutlineThickness = 3
            series0.FillStyle.OutlineColor = Color.Blue
            series0.FitType = C1.Win.C1Chart.FitTypeEnum.Line
            series0.Group.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Area
            series0.X.DataType = GetType(System.DateTime)
            series0.Y.DataType = GetType(System.Double)
        Catch ex As Exception

        End Try

        ' arrd and arrAutom are paired by index, one time per value. An element that cannot be
        ' stored as DateTime or Double throws, and the message goes to anzErr without the chart
        ' being refreshed.
        Try
            series0.X.CopyDataIn(arrd.ToArray(GetType(DateTime)))
            series0.Y.CopyDataIn(arrAutom.ToArray(GetType(Double)))
            c1Chart1.Refresh()
        Catch ex As Exception
            anzErr = ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Only raises flagRefresh from 0 to 1; a non-zero value that is already set stays as it is.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            If flagRefresh = 0 Then flagRefresh = 1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds grd to the dataMember table of dsAnz when setDS is True, then reapplies column layout.
    ''' resG is ByRef, so the caller's variable is closed, replaced or newly created here. An
    ''' unknown dataMember leaves resG Nothing.
    ''' </summary>
    Friend Sub refreshGrid(ByVal grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid, _
                    ByRef resG As clsGridRes, _
                    ByVal dataMember As String, _
                    Optional ByVal setDS As Boolean = True)
        ' Static, so it keeps the last "summed" menu state across calls. Only refreshes of the
        ' Meldungen table read or update it.
        Static i As Boolean
        ' Every failing statement is skipped from here on. A column name missing from the current
        ' table, for example "MsgTime" in "Allgemein", does not stop the later layout steps.
        On Error Resume Next
        If setDS Then
            grd.DataSource = dsAnz
            grd.DataMember = dataMember
        End If

        If grd.DataMember = "Meldungen" Then
            If Not resG Is Nothing Then

                ' The summed/unsummed toggle changed since the last Meldungen refresh, so the old
                ' resG is closed. The Select below then builds one under the other layout name.
                If Not (i = mnuMeldungenSummiert.Checked) Then
                    resG.close()
                    resG = Nothing
                End If
            End If
            i = mnuMeldungenSummiert.Checked
        End If

        ' Clears earlier skipped errors so the check after rebinding reports only a rebind
        ' failure.
        Err.Clear()
        ' Without columns or without resG, the fields are cleared and rebuilt from the data
        ' source, and any resG is dropped. Otherwise Rebind(True) keeps the current column layout.
        If grd.Columns.Count = 0 Or resG Is Nothing Then
            grd.ClearFields()
            grd.Rebind(False)
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
        Else
            grd.Rebind(True)
        End If

        If Err.Number <> 0 Then
            anzErr = Err.Description
        End If

        ' Creates the clsGridRes for the bound table and attaches mnuContextChart to its grid.
        ' ProdStat and ProdStatus share gProdStat and the "Produktionszeiten" name. Meldungen
        ' picks "MeldeSummen" or "Meldungen" from the menu check.
        If resG Is Nothing Then
            Select Case grd.DataMember
                Case "Allgemein"
                    resG = New clsGridRes(fRes, Me, gAllg, "Uebersicht", "BDA", True, True)
                    gAllg.ContextMenuStrip = mnuContextChart
                Case "ProdTool"
                    resG = New clsGridRes(fRes, Me, gTool, "ProduktionszahlenTool", "BDA", True, True)
                    gTool.ContextMenuStrip = mnuContextChart
                Case "ProdToollist"
                    resG = New clsGridRes(fRes, Me, gToollist, "ProduktionszahlenToollist", "BDA", True, True)
                    gToollist.ContextMenuStrip = mnuContextChart
                Case "ProdStat"
                    resG = New clsGridRes(fRes, Me, gProdStat, "Produktionszeiten", "BDA", True, True)
                    gProdStat.ContextMenuStrip = mnuContextChart
                Case "ProdStatus"
                    resG = New clsGridRes(fRes, Me, gProdStat, "Produktionszeiten", "BDA", True, True)
                    gProdStat.ContextMenuStrip = mnuContextChart
                Case "Meldungen"
                    If mnuMeldungenSummiert.Checked Then
                        resG = New clsGridRes(fRes, Me, gMeld, "MeldeSummen", "BDA", True, True)
                        gMeld.ContextMenuStrip = mnuContextChart
                    Else
                        resG = New clsGridRes(fRes, Me, gMeld, "Meldungen", "BDA", True, True)
                        gMeld.ContextMenuStrip = mnuContextChart
                    End If
                Case "Prod"
                    resG = New clsGridRes(fRes, Me, gProd, "Produktionszahlen", "BDA", True, True)
                    gProd.ContextMenuStrip = mnuContextChart
                Case "PieceReady"
                    resG = New clsGridRes(fRes, Me, gPieceReady, "ProduktionszahlenPieceReady", "BDA", True, True)
                    gPieceReady.ContextMenuStrip = mnuContextChart
            End Select
        End If

        ' Holds the current column set for later rebinds. The hiding below is applied to every
        ' table, and names a table lacks are skipped by On Error Resume Next.
        grd.HoldFields()
        grd.Columns("MsgTime").NumberFormat = "HH:mm"
        grd.Splits(0).DisplayColumns("UserName").Visible = False
        grd.Splits(0).DisplayColumns("MsgDate").Visible = False
        grd.Splits(0).DisplayColumns("MsgTime").Visible = True
        grd.Splits(0).DisplayColumns("Machine").Visible = False
        grd.Splits(0).DisplayColumns("Area").Visible = False
        grd.Splits(0).DisplayColumns("ShiftNo").Visible = False
        grd.Splits(0).DisplayColumns("MsgType").Visible = False
        grd.Splits(0).DisplayColumns("LogType").Visible = False
        grd.Splits(0).DisplayColumns("Counter").Visible = False
        grd.Splits(0).DisplayColumns("MsgDescription").Visible = False

        ' Tool tables show area and machine again. Their time columns are owner-drawn.
        If grd.DataMember = "ProdTool" Then  'ProduktionszahlenTool
            grd.Splits(0).DisplayColumns("Area").Visible = True
            grd.Splits(0).DisplayColumns("Machine").Visible = True
            grd.Splits(0).DisplayColumns("TreatmentTime").OwnerDraw = True
            grd.Splits(0).DisplayColumns("MaxTreatmentTime").OwnerDraw = True
            grd.Splits(0).DisplayColumns("DiffTime").OwnerDraw = True
        End If
        If grd.DataMember = "ProdToollist" Then  'ProduktionszahlenToollist
            grd.Splits(0).DisplayColumns("Machine").Visible = True
            grd.Splits(0).DisplayColumns("Area").Visible = True
            grd.Splits(0).DisplayColumns("TreatmentTime").OwnerDraw = True
        End If

        ' PieceReady and Prod get the same duration columns owner-drawn. FetchRowStyles makes the
        ' grid raise FetchRowStyle for each row.
        If grd.DataMember = "PieceReady" Then
            grd.Splits(0).DisplayColumns("Duration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("AutomaticDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("StopDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("FaultDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("PauseDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("ReasonedDuration").OwnerDraw = True
            grd.FetchRowStyles = True

        End If
        If grd.DataMember = "Prod" Then
            grd.Splits(0).DisplayColumns("Duration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("AutomaticDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("StopDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("FaultDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("PauseDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("ReasonedDuration").OwnerDraw = True
            grd.FetchRowStyles = True
        End If
        ' Message table: job, profile and duration breakdown columns are hidden. In summed mode
        ' MsgTime is hidden as well. Floating cell tips make gMeld_FetchCellTips supply the tip
        ' text.
        If grd.DataMember = "Meldungen" Then  '"Meldungen" / "MeldeSummen"
            grd.Splits(0).DisplayColumns("MsgDate").Visible = False
            grd.Splits(0).DisplayColumns("Job").Visible = False
            grd.Splits(0).DisplayColumns("ProfileName").Visible = False
            grd.Splits(0).DisplayColumns("ProfileType").Visible = False
            grd.Splits(0).DisplayColumns("AutomaticDuration").Visible = False
            grd.Splits(0).DisplayColumns("StopDuration").Visible = False
            grd.Splits(0).DisplayColumns("FaultDuration").Visible = False
            grd.Splits(0).DisplayColumns("PieceCounter").Visible = False
            grd.Splits(0).DisplayColumns("ToolCounter").Visible = False
            grd.Splits(0).DisplayColumns("PauseDuration").Visible = False
            grd.Splits(0).DisplayColumns("ReasonedDuration").Visible = False
            grd.Splits(0).DisplayColumns("Area").Visible = True
            grd.Splits(0).DisplayColumns("Duration").OwnerDraw = True
            If mnuMeldungenSummiert.Checked Then
                grd.Splits(0).DisplayColumns("MsgTime").Visible = False
            Else
                grd.Splits(0).DisplayColumns("MsgTime").Visible = True
            End If
            grd.CellTips = CellTipEnum.Floating
        End If
        ' Duration breakdown columns are right-aligned and owner-drawn. Duration itself is
        ' owner-drawn only when flagUserFaultMsg is non-zero. FetchRowStyles enables
        ' gProdStat_FetchRowStyle.
        If grd.DataMember = "ProdStat" Then  'Produktionszeiten
            grd.Splits(0).DisplayColumns("Duration").Visible = False
            grd.Splits(0).DisplayColumns("MsgId").Visible = False
            grd.Splits(0).DisplayColumns("Job").Visible = False
            grd.Splits(0).DisplayColumns("ProfileName").Visible = False
            grd.Splits(0).DisplayColumns("ProfileType").Visible = False
            grd.Splits(0).DisplayColumns("AutomaticDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("FaultDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("StopDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("PauseDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("ReasonedDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            If flagUserFaultMsg = 0 Then
                grd.Splits(0).DisplayColumns("Duration").OwnerDraw = False
            Else
                grd.Splits(0).DisplayColumns("Duration").OwnerDraw = True
            End If
            grd.Splits(0).DisplayColumns("AutomaticDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("StopDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("FaultDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("PauseDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("ReasonedDuration").OwnerDraw = True
            grd.FetchRowStyles = True
            grd.CellTips = CellTipEnum.Floating
        End If

        ' Same layout as ProdStat, applied to the ProdStatus table that also fills gProdStat.
        If grd.DataMember = "ProdStatus" Then  'Produktionszeiten XRS
            grd.Splits(0).DisplayColumns("Duration").Visible = False
            grd.Splits(0).DisplayColumns("MsgId").Visible = False
            grd.Splits(0).DisplayColumns("Job").Visible = False
            grd.Splits(0).DisplayColumns("ProfileName").Visible = False
            grd.Splits(0).DisplayColumns("ProfileType").Visible = False
            grd.Splits(0).DisplayColumns("AutomaticDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("FaultDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("StopDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("PauseDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("ReasonedDuration").Style.HorizontalAlignment = AlignHorzEnum.Far
            If flagUserFaultMsg = 0 Then
                grd.Splits(0).DisplayColumns("Duration").OwnerDraw = False
            Else
                grd.Splits(0).DisplayColumns("Duration").OwnerDraw = True
            End If
            grd.Splits(0).DisplayColumns("AutomaticDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("StopDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("FaultDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("PauseDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("ReasonedDuration").OwnerDraw = True
            grd.FetchRowStyles = True
            grd.CellTips = CellTipEnum.Floating
        End If
        '*column capture*******************************************************************
        grd.Splits(0).Locked = True
        Dim dspc As C1DisplayColumn
        ' Every column is sized to its content except MsgText, which keeps its width but is
        ' widened to at least 200 pixels. All columns are read-only but can still take focus.
        For Each dspc In grd.Splits(0).DisplayColumns
            If Not dspc.DataColumn.DataField = "MsgText" Then
                dspc.AutoSize()
            Else
                If dspc.Width < 200 Then dspc.Width = 200
            End If
            dspc.Locked = True
            dspc.AllowFocus = True
        Next
        '**********************************************************************************
        grd.ClearCellStyle(CellStyleFlag.CurrentCell)

        grd.Splits(0).ExtendRightColumn = False
        ' Only the two-column Allgemein table gets centred names and left-aligned values.
        If grd.DataMember = "Allgemein" Then

            grd.Splits(0).DisplayColumns("Bezeichnung").Style.HorizontalAlignment = AlignHorzEnum.Center
            grd.Splits(0).DisplayColumns("Wert").Style.HorizontalAlignment = AlignHorzEnum.Near
        End If

        grd.Refresh()
        grd.Visible = True
        ' Passes the grid to setCurrendGrdRow; the FirstRowChange handlers below pass the same
        ' grids to getCurrendGrdRow. The final Err.Clear drops any error skipped during layout.
        Call setCurrendGrdRow(grd)
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Shows the row's MsgText as a floating tip, whichever cell of that row is hovered.
    ''' </summary>
    Private Sub gMeld_FetchCellTips(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellTipsEventArgs) Handles gMeld.FetchCellTips
        Try
            e.CellTip = gMeld.Columns("MsgText").CellText(e.Row)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called when the top visible row changes, for example by scrolling; any error is ignored.
    ''' </summary>
    Private Sub gMeld_FirstRowChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.SplitEventArgs) Handles gMeld.FirstRowChange
        Try
            getCurrendGrdRow(gMeld)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Non-string columns are read as whole numbers and drawn through formatDuration. A negative
    ''' value fills the cell red, and 900 or more draws the text red. Example: 1200 gives red text
    ''' on the normal background; -5 gives a red background with normal text colour. String columns
    ''' keep number 0 and draw normally. Text that is not a number throws before e.Handled is set,
    ''' so the grid draws that cell itself.
    ''' </summary>
    Private Sub gMeld_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gMeld.OwnerDrawCell
        Try
            Dim myBrush As Brush
            Dim dc As C1DisplayColumn
            Dim value As String
            Dim number As Integer = 0
            dc = gMeld.Splits(0).DisplayColumns(e.Col)
            value = dc.DataColumn.CellText(e.Row)
            If Not e.Column.DataColumn.DataType.Name = "String" Then
                number = Convert.ToInt32(value)
                value = formatDuration(Convert.ToInt32(value))
            End If

            If number < 0 Then
                myBrush = New SolidBrush(Color.Red)
                e.Graphics.FillRectangle(myBrush, e.CellRect)
                myBrush.Dispose()
            Else
                myBrush = New SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(myBrush, e.CellRect)
                myBrush.Dispose()
            End If

            ' Checked apart from the background, so a value can never get both the red background
            ' and the red text.
            If number >= 900 Then
                myBrush = New SolidBrush(Color.Red)
            Else
                myBrush = New SolidBrush(e.Style.ForeColor)
            End If

            e.Graphics.DrawString(value, dc.Style.Font, myBrush, e.CellRect)
            myBrush.Dispose()
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub


    Private Sub gProdStat_FetchCellTips(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellTipsEventArgs) Handles gProdStat.FetchCellTips
        Try
            e.CellTip = gProdStat.Columns("MsgText").CellText(e.Row)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only rows with LogType "ProductionStatusMsg" are coloured by MsgId. 1 and 3 are red on cyan,
    ''' 2 is navy on cyan and 10 is dark goldenrod on yellow. Any other id gets a peach background
    ''' with its foreground unchanged. Every other LogType is dark slate grey on beige. A MsgId that
    ''' CInt cannot convert throws, and the row keeps its default style.
    ''' </summary>
    Private Sub gProdStat_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gProdStat.FetchRowStyle
        Try
            Dim r As Integer = 0
            Dim stype As String = ""

            r = CInt(gProdStat(e.Row, "MsgId")) 'MsgId
            stype = CStr(gProdStat(e.Row, "LogType")) 'LogType
            If stype = "ProductionStatusMsg" Then
                Select Case r
                    Case 1
                        e.CellStyle.BackColor = Color.Cyan
                        e.CellStyle.ForeColor = Color.Red
                    Case 2
                        e.CellStyle.BackColor = Color.Cyan
                        e.CellStyle.ForeColor = Color.Navy
                    Case 3
                        e.CellStyle.BackColor = Color.Cyan
                        e.CellStyle.ForeColor = Color.Red
                    Case 10
                        e.CellStyle.BackColor = Color.Yellow
                        e.CellStyle.ForeColor = Color.DarkGoldenrod
                    Case Else
                        e.CellStyle.BackColor = Color.PeachPuff
                End Select
            Else
                e.CellStyle.BackColor = Color.Beige
                e.CellStyle.ForeColor = Color.DarkSlateGray
            End If
            ' Turns off any gradient so the chosen back colour fills the cell evenly.
            e.CellStyle.GradientMode = GradientModeEnum.None
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same as for gMeld: called when the top visible row changes, and any error is ignored.
    ''' </summary>
    Private Sub gProdStat_FirstRowChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.SplitEventArgs) Handles gProdStat.FirstRowChange
        Try
            getCurrendGrdRow(gProdStat)
        Catch ex As Exception
        End Try
    End Sub
End Class
