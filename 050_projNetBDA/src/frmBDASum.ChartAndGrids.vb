' Sets up the production chart and the result grids of the BDA summary form. InitChart styles the
' chart's header, footer and axes for the selected time span. copyDataIn loads the parallel lists
' arrd (times) and arrAutom (values) into the chart. Both methods rebuild the first chart group's
' series list and store the new series in the shared field series0, so whichever runs last decides
' its styling. The refresh triggers only raise flagRefresh and never reload data themselves.
' refreshGrid binds a grid to a clsGridRes chosen by its DataMember and then adjusts its columns,
' and the grid event handlers colour rows, draw duration cells and supply tooltips.
Imports System.IO.Directory
Imports System.Type
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports projNetBDA.modBDA
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Chart

Partial Friend Class frmBDASum
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the chart and rebuilds its whole appearance, so any earlier styling and series are
    ''' discarded before the title, axes and series are set again.
    ''' </summary>
    Private Sub InitChart()
        Me.c1Chart1.Reset()
        Me.c1Chart1.ResetText()
        Me.c1Chart1.BackColor = Color.White
        Me.c1Chart1.ChartArea.AxisX.ScrollBar.Visible = True
        With Me.c1Chart1.Header
            Dim mins30 As Long
            Dim s, a As String
            ' The title depends on the selected span; any value that is not year, month or week
            ' falls to the daily title.
            Select Case spanne
                Case frmBDASum.enumZeitSpanne.jahr : s = app.resStr("BDA Jahresproduktion ")
                Case frmBDASum.enumZeitSpanne.monat : s = app.resStr("BDA Monatsproduktion ")
                Case frmBDASum.enumZeitSpanne.woche : s = app.resStr("BDA Wochenproduktion ")

                Case Else : s = app.resStr("BDA Tagesproduktion ")
            End Select
            ' The form caption gets the same text as the chart header, extended with the current
            ' selection in cboWahl.
            s &= " " & Me.cboWahl.Text
            Me.Text = s
            ' The check on prodDauer keeps the division below from running with a zero or negative
            ' duration; in that case the "no data" text replaces both the header and the form
            ' caption.
            If Me.prodDauer > 0 Then
                ' Parts times cycle time, as a percentage of prodDauer. Example: 120 parts at 30
                ' per part over 3600 gives 120*30*100/3600 = 100; 7 parts give 5.83, which CLng
                ' rounds to 6.
                mins30 = CLng((Me.anzTeile * modBDA.zyklusTakt * 100L) / Me.prodDauer)
                a = app.resStr("Std.")
                .Text = s & "  " & modBDA.formatDuration(Me.prodDauer) & " " & a & "  " & mins30.ToString & "%"
            Else
                mins30 = 0
                s = app.resStr("BDA Keine Daten vorhanden !")
                Me.Text = s
                .Text = s
            End If
            .Style.Font = New System.Drawing.Font("Century", 14, System.Drawing.FontStyle.Bold)
            .Style.ForeColor = Color.DarkOrange
            .Style.BackColor = Color.LightCyan
            .Style.Border.BorderStyle = CType(3, C1.Win.C1Chart.BorderStyleEnum)
            .Style.Border.Color = Color.Aqua
            .Style.Border.Thickness = 3
        End With

        With c1Chart1.Footer
            Dim s As String, a As String
            s = app.resStr("Automatikzyklen 100%=>")
            a = app.resStr("sec/Teil")
            ' The footer shows the cycle time per part that counts as 100% in the header figure.
            .Text = s & CStr(modBDA.zyklusTakt) & " " & a
            .Style.ForeColor = Color.Black
        End With

        With Me.c1Chart1.ChartArea.AxisX
            .Thickness = 1
            .AnnoFormat = CType(7, C1.Win.C1Chart.FormatEnum)
            ' Year views add day and month to the time labels, because day-of-month and time alone
            ' would repeat across months; shorter spans show only the day and the time.
            If Me.spanne = frmBDASum.enumZeitSpanne.jahr Then
                .AnnoFormatString = "d.MM HH:mm"
            Else
                .AnnoFormatString = "d HH:mm"
            End If
            .AnnoMethod = CType(2, C1.Win.C1Chart.AnnotationMethodEnum)
            .AnnoVerticalText = True
            .GridMajor.Color = Color.Blue
            .GridMajor.Pattern = C1.Win.C1Chart.LinePatternEnum.Dash
            .GridMajor.Visible = True
            .GridMinor.Color = Color.Blue
            .GridMinor.Pattern = C1.Win.C1Chart.LinePatternEnum.Dash
            .GridMinor.Visible = True
            .GridMajor.AutoSpace = True
            .GridMinor.AutoSpace = True
            .GridMajor.Thickness = 0
            .GridMinor.Thickness = 0
            .AutoMajor = True
            .AutoMinor = False
            .AutoOrigin = True
            .ForeColor = Color.Black
            ' GridMinor.Visible is set to True above and then switched off here, so the later
            ' assignment decides and no minor grid lines appear on the X axis.
            .GridMinor.Visible = False
            .Compass = C1.Win.C1Chart.CompassEnum.South
        End With
        With c1Chart1.ChartArea.AxisY
            .Thickness = 1
            .Min = 0
            ' The Y range is fixed from 0 to maxAxisAutom with automatic scaling off, so charts
            ' for different selections share one scale.
            .Max = maxAxisAutom
            .AutoMin = False
            .AutoMax = False
            .AutoMinor = True
            .AutoMajor = True
            .AutoOrigin = True
            .ForeColor = Color.Black
            .AnnoFormat = C1.Win.C1Chart.FormatEnum.NumericGeneral
            .AnnoFormatString = "G"
            .AnnoMethod = CType(2, C1.Win.C1Chart.AnnotationMethodEnum)
            .VerticalText = True

            .GridMajor.Color = Color.Blue
            .GridMajor.Pattern = C1.Win.C1Chart.LinePatternEnum.Dash
            .GridMajor.Visible = True
            .GridMinor.Color = Color.Blue
            .GridMinor.Pattern = C1.Win.C1Chart.LinePatternEnum.Dash
            .GridMinor.Visible = True

            ' Adds a fixed reference line with a label at Y = 100, which matches the 100% level
            ' named in the footer.
            Dim vl As New C1.Win.C1Chart.ValueLabel
            vl.NumericValue = 100
            vl.GridLine = True
            vl.Appearance = CType(2, C1.Win.C1Chart.ValueLabelAppearanceEnum)
            vl.Moveable = False
            vl.Color = Color.DarkBlue
            .ValueLabels.Add(vl)
        End With
        c1Chart1.ChartArea.PlotArea.Boxed = True

        ' Group 0 is drawn as an area chart, and the series list is emptied before one new series
        ' is added, so repeated calls never pile up series.
        c1Chart1.ChartGroups.Item(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Area
        c1Chart1.ChartGroups.Item(0).ChartData.SeriesList.RemoveAll()
        c1Chart1.ChartGroups(0).Visible = True
        series0 = c1Chart1.ChartGroups.Item(0).ChartData.SeriesList.AddNewSeries()
        series0.LineStyle.Color = Color.Blue
        series0.LineStyle.Thickness = 1
        series0.SymbolStyle.Size = 0

        ' scrollbar menu
        Try
            ' The scale menu is cleared first so that repeated calls do not add its entries twice;
            ' each entry maps a zoom factor to its label, for example 0.1 shows a tenth of the
            ' range as "1:10". Errors here are ignored and leave the chart usable without the
            ' menu.
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Clear()
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(1.0, "1:1")
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.5, "1:2")
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.2, "1:5")
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.1, "1:10")
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.05, "1:20")
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.02, "1:50")
            Me.c1Chart1.ChartArea.AxisX.ScrollBar.ScaleMenuItems.Add(0.01, "1:100")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the series with a freshly styled one and fills it from arrd (X values as DateTime)
    ''' and arrAutom (Y values as Double); the two lists are used as matched X/Y pairs.
    ''' </summary>
    Private Sub copyDataIn()
        If Me.arrd.Count <= 1 Then
            Me.c1Chart1.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
            Me.c1Chart1.ChartArea.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
        Else
            Me.c1Chart1.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
            Me.c1Chart1.ChartArea.Style.BackColor = Color.FromArgb(255, 244, 244, 244)
        End If

        Try
            ' Rebuilding the series here discards the styling that InitChart gave series0 and uses
            ' a white line over a blue fill instead.
            Me.c1Chart1.ChartGroups.Item(0).ChartData.SeriesList.RemoveAll()
            Me.c1Chart1.ChartGroups(0).Visible = True
            series0 = Me.c1Chart1.ChartGroups.Item(0).ChartData.SeriesList.AddNewSeries()
            series0.LineStyle.Color = Color.White
            series0.LineStyle.Thickness = 3
            series0.FillStyle.Color1 = Color.Blue
            series0.FillStyle.OutlineThickness = 3
            series0.FillStyle.OutlineColor = Color.Blue
            series0.FitType = C1.Win.C1Chart.FitTypeEnum.Line
            series0.Group.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Area
            series0.X.DataType = GetType(System.DateTime)
            series0.Y.DataType = GetType(Double)
        Catch ex As Exception
        End Try
        ' Copying runs in its own Try, so if a list holds an item that cannot be converted to the
        ' requested array type, the exception is swallowed and the series stays styled but empty.
        Try
            series0.X.CopyDataIn(Me.arrd.ToArray(GetType(System.DateTime)))
            series0.Y.CopyDataIn(Me.arrAutom.ToArray(GetType(System.Double)))
            Me.c1Chart1.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only marks a refresh as wanted: flagRefresh goes from 0 to 1, and any other value is left as
    ''' it is, so a state already set is not overwritten.
    ''' </summary>
    Private Sub c1Date_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.flagRefresh = 0 Then Me.flagRefresh = 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the date change handler: the menu only sets flagRefresh to 1 when it is 0.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            If Me.flagRefresh = 0 Then Me.flagRefresh = 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' resG is ByRef, so closing it or creating a new one also updates the caller's reference.
    ''' meldSummiert is Static and keeps, between calls, the summed/detailed choice last used for
    ''' the messages grid.
    ''' </summary>
    Public Sub refreshGrid(ByVal grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByRef resG As clsGridRes, Optional ByVal dataMember As String = "")
        Static meldSummiert As Boolean
        ' With On Error Resume Next, a failing statement is skipped and the next one runs. Column
        ' settings that name a field missing from the current data member therefore do not stop
        ' the remaining setup.
        On Error Resume Next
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
        ' The messages grid switches between detailed and summed data. When the menu check differs
        ' from the last call (for example False before and True now), the open resource is closed
        ' so that the matching one is created below.
        If grd.DataMember = "Meldungen" Then
            If Not resG Is Nothing Then
                If meldSummiert <> mnuMeldungenSummiert.Checked Then
                    resG.close()
                    resG = Nothing
                End If
            End If
            meldSummiert = mnuMeldungenSummiert.Checked
        End If
        If resG Is Nothing Then
            ' Each DataMember maps to its own grid field and data name. ProdStat and ProdStatus
            ' both create a resource for gProdStat named "Produktionszeiten". An unknown
            ' DataMember leaves resG Nothing.
            Select Case grd.DataMember
                Case "Allgemein" : resG = New clsGridRes(fRes, Me, Me.gAllg, "Uebersicht", "BDA", True, True)
                Case "ProdTool" : resG = New clsGridRes(fRes, Me, Me.gTool, "ProduktionszahlenTool", "BDA", True, True)
                Case "ProdToollist" : resG = New clsGridRes(fRes, Me, Me.gToollist, "ProduktionszahlenToollist", "BDA", True, True)

                Case "ProdStat" : resG = New clsGridRes(fRes, Me, Me.gProdStat, "Produktionszeiten", "BDA", True, True)
                Case "ProdStatus" : resG = New clsGridRes(fRes, Me, Me.gProdStat, "Produktionszeiten", "BDA", True, True)
                Case "Meldungen" : If Me.mnuMeldungenSummiert.Checked Then
                        resG = New clsGridRes(fRes, Me, Me.gMeld, "MeldeSummen", "BDA", True, True)
                    Else : resG = New clsGridRes(fRes, Me, Me.gMeld, "Meldungen", "BDA", True, True)
                    End If

                Case "Prod" : resG = New clsGridRes(fRes, Me, Me.gProd, "Produktionszahlen", "BDA", True, True)
                Case "PieceReady" : resG = New clsGridRes(fRes, Me, Me.gPieceReady, "ProduktionszahlenPieceReady", "BDA", True, True)
            End Select
        End If
        ' From here the column settings apply in layers: defaults for every grid first, then the
        ' per-DataMember changes, which override them.
        grd.HoldFields()
        grd.Columns("MsgTime").NumberFormat = "HH:mm"
        grd.Splits(0).DisplayColumns("UserName").Visible = False
        grd.Splits(0).DisplayColumns("MsgDate").Visible = True
        grd.Splits(0).DisplayColumns("MsgTime").Visible = True
        grd.Splits(0).DisplayColumns("Machine").Visible = False
        grd.Splits(0).DisplayColumns("Area").Visible = False
        grd.Splits(0).DisplayColumns("ShiftNo").Visible = False
        grd.Splits(0).DisplayColumns("MsgType").Visible = False
        grd.Splits(0).DisplayColumns("LogType").Visible = False
        grd.Splits(0).DisplayColumns("Counter").Visible = False
        grd.Splits(0).DisplayColumns("MsgDescription").Visible = False
        ' OwnerDraw sends these cells to an OwnerDrawCell handler of the grid instead of the
        ' default drawing. In this file only gMeld has such a handler.
        If grd.DataMember = "ProdTool" Then
            grd.Splits(0).DisplayColumns("Area").Visible = True
            grd.Splits(0).DisplayColumns("Machine").Visible = True
            grd.Splits(0).DisplayColumns("TreatmentTime").OwnerDraw = True
            grd.Splits(0).DisplayColumns("MaxTreatmentTime").OwnerDraw = True
            grd.Splits(0).DisplayColumns("DiffTime").OwnerDraw = True
        End If
        If grd.DataMember = "ProdToollist" Then
            grd.Splits(0).DisplayColumns("Machine").Visible = True
            grd.Splits(0).DisplayColumns("Area").Visible = True
            grd.Splits(0).DisplayColumns("TreatmentTime").OwnerDraw = True
        End If
        If grd.DataMember = "PieceReady" Then
            grd.Splits(0).DisplayColumns("Duration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("AutomaticDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("StopDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("FaultDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("PauseDuration").OwnerDraw = True
            grd.Splits(0).DisplayColumns("ReasonedDuration").OwnerDraw = True
            ' FetchRowStyles makes the grid raise FetchRowStyle for each row. In this file that
            ' event is handled only for gProdStat.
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
        If grd.DataMember = "Meldungen" Then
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
            ' In the summed view the time of a single message is hidden. The date is shown only
            ' for the week span, so other spans hide it even though the default above turns it on.
            If Me.mnuMeldungenSummiert.Checked Then
                grd.Splits(0).DisplayColumns("MsgTime").Visible = False
            End If
            If spanne = enumZeitSpanne.woche Then
                grd.Splits(0).DisplayColumns("MsgDate").Visible = True
            Else
                grd.Splits(0).DisplayColumns("MsgDate").Visible = False
            End If
            ' Floating cell tips make the grid raise FetchCellTips, which gMeld_FetchCellTips
            ' answers with the message text.
            grd.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
        End If

        If grd.DataMember = "ProdStat" Then
            grd.Splits(0).DisplayColumns("Duration").Visible = False
            grd.Splits(0).DisplayColumns("MsgId").Visible = False
            grd.Splits(0).DisplayColumns("Job").Visible = False
            grd.Splits(0).DisplayColumns("ProfileName").Visible = False
            grd.Splits(0).DisplayColumns("ProfileType").Visible = False
            grd.Splits(0).DisplayColumns("AutomaticDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("FaultDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("StopDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("PauseDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("ReasonedDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            ' flagUserFaultMsg decides whether Duration is custom-drawn (nonzero) or drawn by the
            ' grid (0). Duration is hidden in this view either way.
            If modBDA.flagUserFaultMsg = 0 Then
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
            grd.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
        End If

        ' Same column setup as ProdStat, since both member names feed gProdStat.
        If grd.DataMember = "ProdStatus" Then
            grd.Splits(0).DisplayColumns("Duration").Visible = False
            grd.Splits(0).DisplayColumns("MsgId").Visible = False
            grd.Splits(0).DisplayColumns("Job").Visible = False
            grd.Splits(0).DisplayColumns("ProfileName").Visible = False
            grd.Splits(0).DisplayColumns("ProfileType").Visible = False
            grd.Splits(0).DisplayColumns("AutomaticDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("FaultDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("StopDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("PauseDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            grd.Splits(0).DisplayColumns("ReasonedDuration").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
            If modBDA.flagUserFaultMsg = 0 Then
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
            grd.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.Floating
        End If
        ' The split and every column are locked, so cells can be focused and selected but not
        ' edited.
        grd.Splits(0).Locked = True
        Dim col As C1DisplayColumn
        For Each col In grd.Splits(0).DisplayColumns

            ' Every column except MsgText is sized to its content. MsgText keeps its current width
            ' but is widened to at least 200, so long texts do not push other columns out of view.
            If col.DataColumn.DataField <> "MsgText" Then
                col.AutoSize()
            Else
                If col.Width < 200 Then
                    col.Width = 200
                End If
            End If
            col.Locked = True
            col.AllowFocus = True

        Next
        grd.Splits(0).ExtendRightColumn = False
        ' In the general overview the label column is centred and the value column left-aligned.
        If grd.DataMember = "Allgemein" Then
            grd.Splits(0).DisplayColumns("Bezeichnung").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            grd.Splits(0).DisplayColumns("Wert").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
        End If
        grd.Refresh()
    End Sub

    ''' <summary>
    ''' Colours whole rows of gProdStat. Rows whose LogType is "ProductionStatusMsg" are coloured by
    ''' MsgId (for example 10 gives yellow on goldenrod, and unlisted ids give a peach background),
    ''' and all other rows get beige. If a cell cannot be converted, for example a DBNull MsgId, the
    ''' exception is swallowed and the row keeps its default style.
    ''' </summary>
    Private Sub gProdStat_FetchRowStyle(sender As Object, e As FetchRowStyleEventArgs) Handles gProdStat.FetchRowStyle
        Try
            Dim msgID As Integer = 0
            Dim logType As String = ""
            msgID = CInt(gProdStat(e.Row, "MsgId"))
            logType = CStr(gProdStat(e.Row, "LogType"))
            If logType = "ProductionStatusMsg" Then
                Select Case msgID
                    Case 1 : e.CellStyle.BackColor = Color.Cyan : e.CellStyle.ForeColor = Color.Red
                    Case 2 : e.CellStyle.BackColor = Color.Cyan : e.CellStyle.ForeColor = Color.Navy
                    Case 3 : e.CellStyle.BackColor = Color.Cyan : e.CellStyle.ForeColor = Color.Red
                    Case 10 : e.CellStyle.BackColor = Color.Yellow : e.CellStyle.ForeColor = Color.DarkGoldenrod
                    Case Else : e.CellStyle.BackColor = Color.PeachPuff
                End Select
            Else
                e.CellStyle.BackColor = Color.Beige
                e.CellStyle.ForeColor = Color.DarkSlateGray
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The tooltip always shows the row's MsgText, whichever column the pointer is over.
    ''' </summary>
    Private Sub gMeld_FetchCellTips(sender As Object, e As FetchCellTipsEventArgs) Handles gMeld.FetchCellTips
        Try
            e.CellTip = gMeld.Columns("MsgText").CellText(e.Row)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws gMeld cells marked OwnerDraw. Non-string cells are read as whole numbers and shown as
    ''' formatted durations, and a negative value gets a red background.
    ''' </summary>
    Private Sub gMeld_OwnerDrawCell(sender As Object, e As OwnerDrawCellEventArgs) Handles gMeld.OwnerDrawCell
        Try
            Dim cellValue As Integer = 0
            Dim displayCol As C1.Win.C1TrueDBGrid.C1DisplayColumn = Me.gMeld.Splits(0).DisplayColumns(e.Col)
            Dim s As String = displayCol.DataColumn.CellText(e.Row)
            ' Convert.ToInt32 throws on text that is not a whole number. The Catch then skips the
            ' drawing and e.Handled stays False, so the grid draws the cell itself.
            If e.Column.DataColumn.DataType.Name <> "String" Then
                cellValue = System.Convert.ToInt32(s)
                s = modBDA.formatDuration(System.Convert.ToInt32(s))
            End If
            Dim b As Brush
            ' Example: a value of -5 fills the cell red and, being below 900, is written in the
            ' normal foreground colour; a value of 1200 keeps the normal background and is written
            ' in red.
            If cellValue < 0 Then
                b = New SolidBrush(Color.Red)
                e.Graphics.FillRectangle(b, e.CellRect)
                b.Dispose()
            Else
                b = New SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(b, e.CellRect)
                b.Dispose()
            End If
            ' Values of 900 and above are written in red. String columns keep cellValue at 0 and
            ' so use the normal colours.
            If cellValue >= 900 Then
                b = New SolidBrush(Color.Red)
            Else
                b = New SolidBrush(e.Style.ForeColor)
            End If
            e.Graphics.DrawString(s, displayCol.Style.Font, b, e.CellRect)
            b.Dispose()
            ' Handled tells the grid that the cell is fully drawn, so its own drawing does not
            ' paint over this text.
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gives gProdStat rows the same MsgText tooltip, which the floating cell tips set in the
    ''' ProdStat and ProdStatus branches request.
    ''' </summary>
    Private Sub gProdStat_FetchCellTips(sender As Object, e As FetchCellTipsEventArgs) Handles gProdStat.FetchCellTips
        Try
            e.CellTip = gProdStat.Columns("MsgText").CellText(e.Row)
        Catch ex As Exception
        End Try
    End Sub


End Class
