' A timer watches the form and decides when to reload data. It requests a refresh when the picked
' date differs from the last loaded date, copies the filter combo boxes into fields, and then
' either starts the BackgroundWorker or calls initData directly, depending on useWorker. The
' worker runs initData through runInitData; on completion, doWorkUpdate rebuilds the chart and
' grids on the UI thread and may start an Excel export. Errors are collected in anzErr and shown
' by a later tick. Menu handlers change flagProdZahlen and raise flagRefresh so that the next tick
' reloads.
Imports System.Threading
Imports C1.Win.C1TrueDBGrid
Imports ProjNetTab = ProjNetMain.ModProjNetTab
Imports ProjNetMain.ModEnumeration
Imports ProjNetMain.clsRowColItem
Imports ProjNetMain.ModNetTab
Imports projStyleIcons.ExtProgram
Imports projStyleIcons.ModStyleIcons

Imports System.ComponentModel
Imports System.Drawing.Printing

Partial Class frmBDAStart
    Inherits System.Windows.Forms.Form

#Region "Program Events"
    Private Sub tmrRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        Try

            ' Work happens only while the form is visible or an export is pending. A hidden form
            ' with no export just re-enables the timer at the end.
            If Me.Visible Or doExport > 0 Then
                ' '' BDA Refresh
                Try
                    ' Short date strings are compared, so only a change of day counts, not time of
                    ' day. While the dropdown is open (dtIsOpen), no refresh is requested, so
                    ' browsing the calendar does not start loads.
                    If dtDate.Value.ToShortDateString <> aktDate.ToShortDateString Then
                        If Not dtIsOpen Then
                            ' flagRefresh is raised only from 0 to 1, so a value above 1 set
                            ' elsewhere is kept.
                            If flagRefresh = 0 Then
                                flagRefresh = 1
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' The progress bar mirrors prgValue while the worker runs. If the conversion
                    ' fails or the value is outside the bar's range, the bar jumps to Maximum. For
                    ' example, prgValue 150 with Maximum 100 shows 100, while the label still
                    ' shows 150.
                    If work.IsBusy Then
                        lblPrg.Visible = True
                        prg.Visible = True
                        Try
                            lblPrg.Text = CStr(prgValue)
                            prg.Value = CInt(prgValue)
                        Catch ex As Exception
                            Try
                                prg.Value = prg.Maximum
                            Catch ex1 As Exception
                            End Try
                        End Try
                    Else
                        lblPrg.Text = ""
                        prg.Value = 0
                        lblPrg.Visible = False
                        prg.Visible = False
                    End If
                Catch ex As Exception

                End Try


                Try
                    If flagRefresh > 0 Then
                        If useWorker > 0 Then
                            If Not work.IsBusy Then
                                tmrRefresh.Enabled = False
                                ' The combo box values are copied into fields on the UI thread
                                ' before the background work starts.
                                sBediener = cboBediener.Text
                                sSchicht = cboSchicht.Text
                                If sSchicht <> "" Then
                                    ' Only the first character of the shift text is kept. For
                                    ' example, "2 xyz" becomes "2".
                                    sSchicht = sSchicht.Substring(0, 1)
                                End If
                                sMachine = cboMachine.Text
                                sArea = cboArea.Text
                                aktDate = CDate(dtDate.Value.ToShortDateString)
                                getCurrendRow()

                                ' Start the asynchronous operation.
                                work.RunWorkerAsync()
                            End If
                        Else
                            ' Without the worker, the same snapshot is taken and initData runs
                            ' synchronously on the UI thread, blocking the form until it returns.
                            sBediener = cboBediener.Text
                            sSchicht = cboSchicht.Text
                            If sSchicht <> "" Then
                                sSchicht = sSchicht.Substring(0, 1)
                            End If
                            sMachine = cboMachine.Text
                            sArea = cboArea.Text
                            getCurrendRow()
                            aktDate = CDate(dtDate.Value.ToShortDateString)

                            initData()
                        End If
                    Else
                        ' With useWorker above 2, every idle tick requests another load, which
                        ' gives continuous polling.
                        If useWorker > 2 Then
                            If Not work.IsBusy Then
                                flagRefresh = 1
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

                Try
                    If useWorker > 2 Then
                        ' Errors gathered in anzErr are shown once and then cleared, but only in
                        ' the useWorker > 2 mode.
                        If anzErr <> "" Then
                            app.msgBoxComm(anzErr)
                            anzErr = ""
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
        ' The timer is re-enabled on every path, including after swallowed exceptions.
        tmrRefresh.Enabled = True

    End Sub
#End Region

#Region "Background Thread"

#Region "Background Methods"

    ''' <summary>
    ''' This handler runs on the worker thread. Exceptions are caught here, so RunWorkerCompleted
    ''' sees no e.Error and follows its normal branch.
    ''' </summary>
    Private Sub work_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles work.DoWork
        Try
            Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
            e.Result = runInitData(e.Argument, worker, e)
        Catch ex As Exception

        End Try
    End Sub

    ' This event handler updates the progress.
    Private Sub work_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles work.ProgressChanged
    End Sub

    ' This event handler deals with the results of the background operation.
    Private Sub work_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles work.RunWorkerCompleted
        ' The worker was started from the timer tick on the UI thread, so this handler runs on the
        ' UI thread and can touch controls.
        Try
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message)
            ElseIf e.Cancelled Then
                Return
            Else

                ' doWorkUpdate updates controls, which is why it runs here and not in DoWork.
                doWorkUpdate()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub doWorkUpdate()
        Try
            Try
                ' The connection is opened if needed for the updates below, and it is closed again
                ' near the end of this method.
                If Not conn.State = ConnectionState.Open Then
                    conn.Open()
                End If
            Catch ex As Exception

            End Try
            Try
                ' MaxDate is set to Now so that no future day can be picked.
                dtDate.MaxDate = Now
            Catch ex As Exception
                anzErr = ex.ToString
                Try
                    dtDate.MaxDate = Now
                Catch ex1 As Exception
                    anzErr = ex.ToString
                End Try
            End Try
            Try
                ' If aktMinDate is rejected, the lower limit falls back to two years before today.
                dtDate.MinDate = aktMinDate
            Catch ex As Exception
                anzErr = ex.ToString
                Try
                    dtDate.MinDate = Now.AddYears(-2)
                Catch ex1 As Exception
                    anzErr = ex.ToString
                End Try
            End Try
            Try
                Try
                Catch ex2 As Exception

                End Try
            Catch ex As Exception
                Try
                    dtDate.Value = Now
                    flagRefresh = 1
                Catch ex1 As Exception
                    anzErr = ex.ToString
                End Try
            End Try

            Try
                ' The chart is initialised before copyDataIn fills it.
                InitChart()
                copyDataIn()
            Catch ex As Exception
                anzErr = ex.ToString
            End Try


            Try
                ' Each grid is refreshed in its own Try, so a failure in one grid still lets the
                ' rest refresh. The error text is kept in anzErr.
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
                ' Exactly one of the four production grids is shown and refreshed, chosen by
                ' flagProdZahlen. An empty value behaves like "Teile". An unrecognised value
                ' leaves visibility unchanged and refreshes none of them.
                If flagProdZahlen = "Teile" Or flagProdZahlen = "" Then
                    gProd.Visible = True
                    gTool.Visible = False
                    gToollist.Visible = False
                    gPieceReady.Visible = False
                    Try
                        refreshGrid(gProd, gResProd, "Prod", True)
                    Catch ex As Exception
                        anzErr = ex.ToString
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
                        anzErr = ex.ToString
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
                        anzErr = ex.ToString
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
                        anzErr = ex.ToString
                    End Try
                End If

            Catch ex As Exception
                anzErr = ex.ToString
            End Try

            Try
                ' Captions are set through app.resStr after every refresh.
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

        Catch ex As Exception
            anzErr = ex.ToString
        End Try


        Try
            ' The previous dataset is cleared and released once the new data is displayed.
            If oldDsAnz IsNot Nothing Then
                oldDsAnz.Clear()
                oldDsAnz = Nothing
            End If

        Catch ex As Exception
            anzErr = ex.ToString
        End Try

        Try
            conn.Close()
        Catch ex As Exception

        End Try
        Try
            ' A doExport of 2 is reset to 0 first, so only other non-zero values reach the export.
            ' For example, 1 triggers the Excel export and 2 does not.
            If doExport = 2 Then doExport = 0
            If doExport > 0 Then
                ' The export goes through the menu item's click handler, as if the user had chosen
                ' it.
                mnuExportToExcel.PerformClick()
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' CancellationPending is checked once, before initData starts. The return value is lngN, which
    ''' this code leaves at 0.
    ''' </summary>
    Public Function runInitData(ByVal Arg As Object, ByVal worker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) As Long
        Dim lngN As Long
        Dim flag As Boolean = False
        lngN = 0
        Try

            If worker.CancellationPending Then
                e.Cancel = True
            Else
                initData()
            End If
        Catch ex As Exception

        End Try

        runInitData = lngN
    End Function
#End Region
#End Region

#Region "DateTimePicker"
    ''' <summary>
    ''' dtIsOpen is true from DropDown until CloseUp or Leave, and it holds back refresh requests in
    ''' the timer tick.
    ''' </summary>
    Private Sub dtDate_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtDate.DropDown
        dtIsOpen = True
    End Sub

    Private Sub dtDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtDate.Leave
        dtIsOpen = False
    End Sub


    Private Sub dtDate_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtDate.CloseUp
        dtIsOpen = False
    End Sub
#End Region

#Region "BDA Month Year"

    ''' <summary>
    ''' The four filter lists are copied into fBDASum by appending items, and then the form is shown
    ''' for the month span with dicMonat.
    ''' </summary>
    Private Sub MonatToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMonat.Click
        Try
            Dim frm As frmBDASum = fBDASum
            Dim w As Object
            For Each w In cboArea.Items

                frm.cboArea.Items.Add(w)
            Next
            For Each w In cboBediener.Items

                frm.cboBediener.Items.Add(w)
            Next
            For Each w In cboMachine.Items

                frm.cboMachine.Items.Add(w)
            Next
            For Each w In cboSchicht.Items

                frm.cboSchicht.Items.Add(w)
            Next

            frm.Show(frmBDASum.enumZeitSpanne.monat, dicMonat)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' This works the same way as the month handler, but uses the year span and dicJahr.
    ''' </summary>
    Private Sub JahrToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuJahr.Click
        Try
            Dim frm As frmBDASum = fBDASum
            Dim w As Object
            For Each w In cboArea.Items

                frm.cboArea.Items.Add(w)
            Next
            For Each w In cboBediener.Items

                frm.cboBediener.Items.Add(w)
            Next
            For Each w In cboMachine.Items

                frm.cboMachine.Items.Add(w)
            Next
            For Each w In cboSchicht.Items

                frm.cboSchicht.Items.Add(w)
            Next

            frm.Show(frmBDASum.enumZeitSpanne.jahr, dicJahr)
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Events for Program"

    Private Sub frmBDAStart_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try

        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The form is hidden rather than closed, so its state and timer stay alive.
    ''' </summary>
    Public Sub closeMe()
        Try
            Me.Visible = False
        Catch ex As Exception

        End Try
    End Sub

#Region "mnu 1-16"
    ''' <summary>
    ''' The current value for aktMachine, looked up through dicIndex, is offered as the default. Val
    ''' turns cancel or non-numeric input into 0, which leaves the setting unchanged. Any other
    ''' value below 5 is raised to 5; for example, 3 or -10 becomes 5. The value is then written and
    ''' read back.
    ''' </summary>
    Private Sub mnuSetCurrentMachineCircleTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetCurrentMachineCircleTime.Click
        Try
            Dim s As String = app.resStr("Please give the piece circle time (sec)")
            Dim sTitle As String = "Machine: " & aktMachine
            Dim z As Integer = CInt(zyklusTaktMachine(CInt(dicIndex(aktMachine))))
            s = InputBox(s, sTitle, Str(z))
            z = CInt(Val(s))
            If z <> 0 Then
                If z < 5 Then z = 5
                zyklusTaktMachine(CInt(dicIndex(aktMachine))) = z
                Call writeMachine()
                Call readMachine()
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "mnu Store and restore Datafromfile"
    Private Sub mnuPrintChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintChart.Click
        Try
            c1Chart1.PrintChart()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A PrintDocument is created on first use only to get the default printer name, which is then
    ''' passed to clsPrintForm.Print. An exception during printing is reported together with that
    ''' printer name.
    ''' </summary>
    Private Sub mnuPrintFormular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintFormular.Click
        Dim prtName As String = ""
        Try
            Dim cPrt As clsPrintForm = New clsPrintForm(Me, 20, 30, True, Nothing, "Arial", 10, True)
            If Not cPrt Is Nothing Then
                If pd Is Nothing Then
                    Try
                        pd = New PrintDocument
                        prtName = pd.PrinterSettings.PrinterName
                    Catch ex As Exception
                        app.msgBoxComm(ex, "Error create PrintDocument!")
                    End Try
                End If
                prtName = pd.PrinterSettings.PrinterName

                cPrt.Print(100, True, True, False, prtName)


            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error print to Printer: " & prtName)
        End Try
    End Sub

    ''' <summary>
    ''' This draws the bitmap captured by GetFormImage at offset 100,100 on the page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pd.PrintPage
        e.Graphics.DrawImage(formImage, 100, 100)
    End Sub

    ''' <summary>
    ''' The whole window, including border and caption, is copied into formImage by blitting from
    ''' the form's screen device context. Any previous bitmap is disposed first.
    ''' </summary>
    Private Sub GetFormImage()


        Dim g As Graphics = Me.CreateGraphics()
        If formImage IsNot Nothing Then formImage.Dispose()
        formImage = New Bitmap(Me.Size.Width, Me.Size.Height, g)


        Dim memoryGraphics As Graphics = Graphics.FromImage(formImage)

        Dim dc1 As IntPtr = g.GetHdc()
        Dim dc2 As IntPtr = memoryGraphics.GetHdc()

        ' Margin between the Form and Client Rectangle

        Dim borderMargin As Integer = Me.Width - Me.ClientRectangle.Width

        ' Worked example: Width 816 with client width 800 gives a border of 16 and a left margin
        ' of 8. Height 639 with client height 600 gives a caption margin of 39 and a top margin of
        ' 31.
        Dim captionMargin As Integer = Me.Height - Me.ClientRectangle.Height

        Dim leftMargin As Integer = borderMargin \ 2

        Dim topMargin As Integer = captionMargin - leftMargin


        ' CreateGraphics starts at the client area, so negative source offsets reach back into the
        ' border and caption. The copied size, client size plus margins, is the full window size.
        BitBlt(dc2, 0, 0, Me.ClientRectangle.Width + borderMargin, Me.ClientRectangle.Height + captionMargin, dc1, -leftMargin, -topMargin, CInt(CopyPixelOperation.SourceCopy))

        ' BitBlt Function performs a bit-block transfer 

        g.ReleaseHdc(dc1)

        ' Both device context handles are released before their Graphics objects are disposed.
        memoryGraphics.ReleaseHdc(dc2)
        memoryGraphics.Dispose()
        g.Dispose()

    End Sub
#End Region


#Region "Anzeige Prod statt Tool"
    ''' <summary>
    ''' These four menu items act as a radio group. Each one sets flagProdZahlen, checks only itself
    ''' and raises a pending refresh so that doWorkUpdate switches the visible grid.
    ''' </summary>
    Private Sub mnuProdanzeigeProduktionszahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeProduktionszahlen.Click
        Try
            flagProdZahlen = "Teile"
            If flagRefresh = 0 Then flagRefresh = 1
            mnuProdanzeigeProduktionszahlen.Checked = True
            mnuProdanzeigeBearbeitungszahlen.Checked = False
            mnuProdanzeigeWartungszahlen.Checked = False
            mnuProdanzeigeTeilezahlen.Checked = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuProdanzeigeBearbeitungszahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeBearbeitungszahlen.Click
        Try
            flagProdZahlen = "Toollist"
            If flagRefresh = 0 Then flagRefresh = 1
            mnuProdanzeigeProduktionszahlen.Checked = False
            mnuProdanzeigeBearbeitungszahlen.Checked = True
            mnuProdanzeigeWartungszahlen.Checked = False
            mnuProdanzeigeTeilezahlen.Checked = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuProdanzeigeWartungszahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeWartungszahlen.Click
        Try
            flagProdZahlen = "Tool"
            If flagRefresh = 0 Then flagRefresh = 1
            mnuProdanzeigeProduktionszahlen.Checked = False
            mnuProdanzeigeBearbeitungszahlen.Checked = False
            mnuProdanzeigeWartungszahlen.Checked = True
            mnuProdanzeigeTeilezahlen.Checked = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuMeldungenSummiert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMeldungenSummiert.Click
        Try
            ' This only toggles the check mark and requests a refresh. The checked state is read
            ' when the data is reloaded.
            mnuMeldungenSummiert.Checked = Not mnuMeldungenSummiert.Checked
            If flagRefresh = 0 Then flagRefresh = 1
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuProdanzeigeTeilezahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeTeilezahlen.Click
        Try
            flagProdZahlen = "PieceReady"
            If flagRefresh = 0 Then flagRefresh = 1
            mnuProdanzeigeTeilezahlen.Checked = True
            mnuProdanzeigeProduktionszahlen.Checked = False
            mnuProdanzeigeBearbeitungszahlen.Checked = False
            mnuProdanzeigeWartungszahlen.Checked = False
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Each cell is drawn by hand. The raw text is parsed as an integer, displayed through
    ''' formatTime, and given a red background at 900 or more. For example, 900 is red and 899 keeps
    ''' the style colour.
    ''' </summary>
    Private Sub gTool_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gTool.OwnerDrawCell
        Try
            Dim dc As C1.Win.C1TrueDBGrid.C1DisplayColumn = gTool.Splits(0).DisplayColumns(e.Col)
            Dim s As String = dc.DataColumn.CellText(e.Row)
            ' Text that is not numeric throws here. Handled then stays false, so the grid draws
            ' that cell itself.
            Dim l As Integer = Convert.ToInt32(s)
            Dim f As String = e.Column.DataColumn.DataField.ToUpper
            s = formatTime(l)
            Dim bBrush As Brush
            If l >= 900 Then
                bBrush = New SolidBrush(Color.Red)
                e.Graphics.FillRectangle(bBrush, e.CellRect)
                bBrush.Dispose()

            Else
                bBrush = New SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(bBrush, e.CellRect)
                bBrush.Dispose()

            End If

            'Draw text
            Dim textBrush As Brush = New SolidBrush(e.Style.ForeColor)

            e.Graphics.DrawString(s, dc.Style.Font, textBrush, e.CellRect)

            textBrush.Dispose()

            ' Setting Handled stops the grid from drawing the default content over the custom
            ' drawing.
            e.Handled = True
        Catch ex As Exception

        End Try
    End Sub


End Class
