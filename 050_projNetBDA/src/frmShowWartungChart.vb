Imports C1.Win.C1Chart
Imports ProjNetMain
''' <summary>
''' Maintenance chart: one bar per tool of ToolReady with the share of its treatment counter limit
''' that is reached (sqlSortToolReady, highest first, at most chartMaxColumns bars unless all tools
''' are asked for). A click on a bar selects the tool; the context menu offers the actions of
''' frmShowWartung and its table. Closing only hides the form.
''' </summary>
Friend Class frmShowWartungChart
    Private WithEvents fRes As clsFormRes
    Friend dtTools As DataTable
    Friend selRow As DataRow
    Private allTools As Boolean

    Private Sub frmShowWartungChart_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            fRes = New clsFormRes(Me, Me.Name, "BDA", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Sets up the chart from the settings; with loadData the tools are read at once.</summary>
    Friend Sub init(ByVal loadData As Boolean)
        Try
            initLstr()
            chart.ChartGroups(0).ChartType = Chart2DTypeEnum.Bar
            chart.ChartArea.AxisY.AutoMax = False
            chart.ChartArea.AxisY.Min = 0
            chart.ChartArea.AxisY.Max = chartYAxisMax
            chart.ChartArea.AxisY.Text = lstr(1)
            chart.ChartArea.AxisX.Text = lstr(0)
            chart.ChartArea.AxisX.AnnoMethod = AnnotationMethodEnum.ValueLabels
            chart.Header.Text = app.resStr("Maintenance")
            Me.Text = chart.Header.Text
            mnuTable.Text = app.resStr("Table")
            mnuDone.Text = app.resStr("Maintenance done")
            mnuInsTool.Text = app.resStr("New tool")
        Catch ex As Exception
        End Try
        If loadData Then showWartung(allTools)
    End Sub

    ''' <summary>Reads the tools and draws them; showAll draws every tool instead of chartMaxColumns.</summary>
    Friend Sub showWartung(ByVal showAll As Boolean)
        Try
            allTools = showAll
            dtTools = frmShowWartung.readTools()
            Dim n As Integer = dtTools.Rows.Count
            If Not showAll AndAlso n > chartMaxColumns Then n = chartMaxColumns
            Dim x(n - 1) As Double, y(n - 1) As Double
            Dim axisX As Axis = chart.ChartArea.AxisX
            axisX.ValueLabels.Clear()
            For i As Integer = 0 To n - 1
                Dim row As DataRow = dtTools.Rows(i)
                x(i) = i + 1
                y(i) = Val(row("Percent").ToString())
                ' Bars above the axis maximum are drawn at the maximum.
                If y(i) > chartYAxisMax Then y(i) = chartYAxisMax
                Dim lbl As ValueLabel = axisX.ValueLabels.AddNewLabel()
                lbl.NumericValue = i + 1
                lbl.Text = row("ToolNo").ToString()
            Next
            Dim series As ChartDataSeriesCollection = chart.ChartGroups(0).ChartData.SeriesList
            series.RemoveAll()
            Dim s As ChartDataSeries = series.AddNewSeries()
            s.Label = lstr(4)
            s.X.CopyDataIn(x)
            s.Y.CopyDataIn(y)
            chart.ChartArea.AxisX.AutoMin = False
            chart.ChartArea.AxisX.AutoMax = False
            chart.ChartArea.AxisX.Min = 0
            chart.ChartArea.AxisX.Max = n + 1
            selRow = Nothing
            lblInfo.Text = ""
        Catch ex As Exception
            app.msgBoxComm(ex, "Error reading ToolReady")
        End Try
    End Sub

    ''' <summary>The tool of the bar nearest to a point of the chart, shown in the info line.</summary>
    Friend Function rowAt(ByVal x As Integer, ByVal y As Integer) As DataRow
        Dim s As Integer, p As Integer, d As Integer
        selRow = Nothing
        If chart.ChartGroups(0).CoordToDataIndex(x, y, CoordinateFocusEnum.XCoord, s, p, d) AndAlso p < dtTools.Rows.Count Then
            selRow = dtTools.Rows(p)
            Dim percent As Double = Val(selRow("Percent").ToString())
            lblInfo.Text = If(percent >= 100, lstr(3), lstr(2)) & " " & selRow("ToolNo").ToString() & " (" & selRow("ToolDescription").ToString() & ")  " & _
                selRow("TreatmentCounter").ToString() & " / " & selRow("MaxTreatmentCounter").ToString() & "  " & percent & " %"
        End If
        Return selRow
    End Function

    Private Sub chart_MouseDown(sender As Object, e As MouseEventArgs) Handles chart.MouseDown
        Try
            rowAt(e.X, e.Y)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuChart_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mnuChart.ItemClicked
        mnuChart.Close()
        Try
            If e.ClickedItem Is mnuTable Then
                fShowWartung.init(True)
                app.showFrm(fShowWartung, "")
                fShowWartung.TopMost = True
                fShowWartung.TopMost = False
            ElseIf e.ClickedItem Is mnuDone Then
                fShowWartung.toolAction(fShowWartung.mnuDone, selRow)
            ElseIf e.ClickedItem Is mnuInsTool Then
                fShowWartung.toolAction(fShowWartung.mnuInsTool, selRow)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmShowWartungChart_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                Me.Hide()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
