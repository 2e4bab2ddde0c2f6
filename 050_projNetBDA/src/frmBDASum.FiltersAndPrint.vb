' Event handlers for a production-summary form. Several TrueDBGrid grids are painted by hand:
' numeric cell text is parsed, reformatted through formatDuration or formatTime, and coloured by
' sign or by a 900 threshold. Four filter combo boxes refill their lists from distinct
' productionLog values on drop-down, and they call initData only when their text really changes.
' Menu items switch the view mode in flagProdZahlen, clear aktDate and reload. They also print,
' export to Excel or a database, or capture the form as a bitmap for pd. Form-level state shared
' here includes conn, colShift, colSchichtAddDay, aktSql, dicWahl, aktDate, formImage and
' flagRefresh, and most handlers swallow every exception.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports C1.C1Excel
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain.clsParameterValue
Imports C1.Win.C1Chart
Imports C1.Win.C1Command

Partial Friend Class frmBDASum
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints a cell from its displayed text. For a non-string column the text is parsed as an
    ''' integer and shown through formatDuration; a negative value fills the cell red, and a value
    ''' of 900 or more draws red text except in the AutomaticDuration column. For example, 1200 in
    ''' another column gives red text on the normal background, while -5 gives a red cell with
    ''' normal text.
    ''' </summary>
    Private Sub gProdStat_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gProdStat.OwnerDrawCell
        Try
            Dim m As System.Drawing.SolidBrush
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim text As String
            Dim value As Integer = 0

            col = gProdStat.Splits(0).DisplayColumns(e.Col)

            text = col.DataColumn.CellText(e.Row)

            ' The empty Then branch leaves string columns with their raw text and value 0, so they
            ' are always drawn with the style's normal colours.
            If e.Column.DataColumn.DataType.Name = "String" Then
            Else
                ' Empty or non-numeric text makes Convert.ToInt32 throw. The outer Catch then
                ' returns with e.Handled still False and nothing painted by this handler.
                value = Convert.ToInt32(text)

                text = formatDuration(Convert.ToInt32(text))
            End If
            If value < 0 Then
                m = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            Else
                m = New System.Drawing.SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            End If
            ' A negative value can never reach 900, so red fill and red text never occur together
            ' in this grid.
            If value >= 900 Then
                If e.Column.DataColumn.DataField = "AutomaticDuration" Then
                    m = New System.Drawing.SolidBrush(e.Style.ForeColor)
                Else
                    m = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                End If
            Else
                m = New System.Drawing.SolidBrush(e.Style.ForeColor)
            End If

            e.Graphics.DrawString(text, col.Style.Font, m, e.CellRect)
            m.Dispose()
            ' Marks the cell as drawn, so the grid's own drawing of this cell is suppressed.
            e.Handled = True

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Same parsing, formatDuration text and red fill for negative values as gProdStat, but without
    ''' the 900 rule, so text always uses the style's fore colour.
    ''' </summary>
    Private Sub gProd_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gProd.OwnerDrawCell
        Try
            Dim m As System.Drawing.SolidBrush
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim text As String
            Dim value As Integer = 0

            col = gProd.Splits(0).DisplayColumns(e.Col)

            text = col.DataColumn.CellText(e.Row)

            If e.Column.DataColumn.DataType.Name = "String" Then
            Else
                value = Convert.ToInt32(text)

                text = formatDuration(Convert.ToInt32(text))
            End If
            If value < 0 Then
                m = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            Else
                m = New System.Drawing.SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            End If

            m = New System.Drawing.SolidBrush(e.Style.ForeColor)
            e.Graphics.DrawString(text, col.Style.Font, m, e.CellRect)
            m.Dispose()
            e.Handled = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same drawing rule as gProd: negative values get a red background, and everything else keeps
    ''' the style colours with formatted duration text.
    ''' </summary>
    Private Sub gPieceReady_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gPieceReady.OwnerDrawCell
        Try
            Dim m As System.Drawing.SolidBrush
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim text As String
            Dim value As Integer = 0

            col = gPieceReady.Splits(0).DisplayColumns(e.Col)

            text = col.DataColumn.CellText(e.Row)

            If e.Column.DataColumn.DataType.Name = "String" Then
            Else
                value = Convert.ToInt32(text)

                text = formatDuration(Convert.ToInt32(text))
            End If
            If value < 0 Then
                m = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            Else
                m = New System.Drawing.SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            End If

            m = New System.Drawing.SolidBrush(e.Style.ForeColor)
            e.Graphics.DrawString(text, col.Style.Font, m, e.CellRect)
            m.Dispose()
            e.Handled = True

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ' Hiding keeps the form instance and its state alive instead of closing it.
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the operator list on every drop-down. An empty first entry is followed by each
    ''' distinct non-empty UserName from productionLog, and GROUP BY ensures each name appears once.
    ''' </summary>
    Private Sub cboBediener_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboBediener.DropDown
        Try
            Dim sql As String
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As New DataSet
            Dim arrCbo As Collections.Generic.List(Of String) = New Collections.Generic.List(Of String)
            Dim aktAttributName As String
            Dim dr As DataRow

            ' The shared connection is opened on demand and left open for later queries.
            If conn.State <> ConnectionState.Open Then conn.Open()

            cboBediener.Items.Clear()
            arrCbo.Add("")

            sql = "Select UserName from productionLog " & _
            "Group By UserName "
            'Das Adodataset füllen +
            da = New OleDb.OleDbDataAdapter(sql, conn)
            da.Fill(ds, "UserName")

            ' A per-row Try skips a row whose value cannot be read without stopping the rest of
            ' the list.
            For Each dr In ds.Tables("UserName").Rows
                Try
                    aktAttributName = dr.Item("UserName").ToString
                    If aktAttributName <> "" Then arrCbo.Add(aktAttributName)
                Catch ex As Exception
                End Try

            Next dr

            cboBediener.Items.AddRange(arrCbo.ToArray)


        Catch ex As Exception

        End Try
    End Sub
    Private Sub cboBediener_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBediener.SelectedIndexChanged
        Try
            ' A Static local keeps the last seen text between calls of this method only. initData
            ' therefore runs only on a real change, and picking the empty entry first does nothing
            ' because OldIndex starts as "".
            Static OldIndex As String = ""

            If cboBediener.Text <> OldIndex Then
                OldIndex = cboBediener.Text
                initData()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the shift list from two sources merged into the form-level colShift. These are
    ''' distinct ShiftNo values from productionLog and the shift numbers in colSchichtAddDay.
    ''' Entries that have a time definition are then shown with their start and end times.
    ''' </summary>
    Private Sub cboSchicht_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSchicht.DropDown
        Try
            Dim sql As String
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As New DataSet
            Dim arrCbo As Collections.Generic.List(Of String) = New Collections.Generic.List(Of String)
            Dim aktAttributName As String
            Dim dr As DataRow
            Dim ex As Exception

            If conn.State <> ConnectionState.Open Then conn.Open()

            cboSchicht.Items.Clear()
            arrCbo.Add("")

            sql = "Select ShiftNo from productionLog " & _
            "Group By ShiftNo "
            'Das Adodataset füllen +
            da = New OleDb.OleDbDataAdapter(sql, conn)
            da.Fill(ds, "ShiftNo")

            For Each dr In ds.Tables("ShiftNo").Rows
                Try
                    aktAttributName = dr.Item("ShiftNo").ToString
                    If aktAttributName <> "" Then
                        ' colShift is not cleared here, so entries accumulate across drop-downs.
                        ' The Contains check is needed because adding an existing key to the
                        ' collection throws.
                        If Not colShift.Contains(aktAttributName) Then
                            colShift.Add(aktAttributName, aktAttributName)
                        End If
                    End If
                Catch ex
                End Try
            Next dr

            '21.02.2011 Zusatz von Nachtschichten und Anbinden an ein Kalenderdatum
            'Es werden nun für jeden Tag, der innerhalb des Zeitraumes liegt auch die 
            'verfügbaren Schichten in die Combobox geschrieben.
            'Der Name wird folgendermaßen aufgebaut:
            'NrSchicht: Schichtnr\n Hh:MM-HH:MM
            Dim sh As clsSchichtzeit

            For Each sh In colSchichtAddDay
                If Not colShift.Contains(CStr(sh.shiftNr)) Then
                    ' The shift number itself is stored as the item with its text as key, and the
                    ' loop below reads each item back as a string.
                    colShift.Add(sh.shiftNr, CStr(sh.shiftNr))
                End If
            Next

            For Each aktAttributName In colShift
                Try
                    ' For example, shift "2" defined from 06:00 to 14:00 becomes "2
                    ' 06:00-14:00", with the time format following the current culture's short
                    ' time pattern. Shifts without a definition stay as the bare number.
                    If colSchichtAddDay.Contains(aktAttributName) Then
                        sh = colSchichtAddDay.Item(aktAttributName)
                        aktAttributName = aktAttributName & "    " & _
                        sh.anfangsUhrzeit.ToShortTimeString & "-" & _
                        sh.endeUhrzeit.ToShortTimeString
                    End If
                Catch
                End Try
                ' Runs even when the lookup failed, so such a shift is still listed under its
                ' plain number.
                arrCbo.Add(aktAttributName)
            Next


            cboSchicht.Items.AddRange(arrCbo.ToArray)
      
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cboSchicht_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSchicht.SelectedIndexChanged
        Try
            Static OldIndex As String = ""

            ' Same change check as the operator filter, comparing the full displayed text, which
            ' may include the appended times.
            If cboSchicht.Text <> OldIndex Then
                OldIndex = cboSchicht.Text
                initData()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the machine list like the operator list: an empty first entry followed by each
    ''' distinct non-empty Machine value.
    ''' </summary>
    Private Sub cboMachine_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboMachine.DropDown
        Try
            Dim sql As String
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As New DataSet
            Dim arrCbo As Collections.Generic.List(Of String) = New Collections.Generic.List(Of String)
            Dim aktAttributName As String
            Dim dr As DataRow

            If conn.State <> ConnectionState.Open Then conn.Open()

            cboMachine.Items.Clear()
            arrCbo.Add("")

            sql = "Select Machine from productionLog " & _
            "Group By Machine "
            'Das Adodataset füllen +
            da = New OleDb.OleDbDataAdapter(sql, conn)
            da.Fill(ds, "Machine")

            For Each dr In ds.Tables("Machine").Rows
                aktAttributName = dr.Item("Machine").ToString
                If aktAttributName <> "" Then
                    Try
                        aktAttributName = dr.Item("Machine").ToString
                        If aktAttributName <> "" Then arrCbo.Add(aktAttributName)
                    Catch ex As Exception
                    End Try
                End If
            Next dr

            cboMachine.Items.AddRange(arrCbo.ToArray)


        Catch ex As Exception

        End Try
    End Sub
    Private Sub cboMachine_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMachine.SelectedIndexChanged
        Try
            Static OldIndex As String = ""

            If cboMachine.Text <> OldIndex Then
                OldIndex = cboMachine.Text
                initData()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the area list like the other filters, from distinct Area values in productionLog.
    ''' </summary>
    Private Sub cboArea_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboArea.DropDown
        Try
            Dim sql As String
            Dim da As OleDb.OleDbDataAdapter
            Dim ds As New DataSet
            Dim arrCbo As Collections.Generic.List(Of String) = New Collections.Generic.List(Of String)
            Dim aktAttributName As String
            Dim dr As DataRow

            If conn.State <> ConnectionState.Open Then conn.Open()

            cboArea.Items.Clear()
            arrCbo.Add("")

            sql = "Select Area from productionLog " & _
            "Group By Area "
            'Das Adodataset füllen +
            da = New OleDb.OleDbDataAdapter(sql, conn)
            da.Fill(ds, "Area")

            For Each dr In ds.Tables("Area").Rows
                Try
                    ' The field is assigned without ToString. A DBNull value therefore fails the
                    ' implicit conversion to String, and that row is skipped by the inner Catch.
                    aktAttributName = dr.Item("Area")
                    If aktAttributName <> "" Then arrCbo.Add(aktAttributName)
                Catch ex As Exception
                End Try
            Next dr

            cboArea.Items.AddRange(arrCbo.ToArray)


        Catch ex As Exception

        End Try
    End Sub
    Private Sub cboArea_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboArea.SelectedIndexChanged
        Try
            Static OldIndex As String = ""

            If cboArea.Text <> OldIndex Then
                OldIndex = cboArea.Text
                initData()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads on every call, with none of the unchanged-text check the combo boxes use.
    ''' </summary>
    Private Sub c1Date_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            initData()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub cboWahl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWahl.SelectedIndexChanged
        Try
            ' aktSql is cleared first, so if the dicWahl lookup throws, it stays empty and
            ' initData is skipped by the Catch.
            aktSql = ""
            aktSql = dicWahl(cboWahl.Text)
            initData()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub mnuPrintChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintChart.Click
        Try
            ' Sends the chart to the printer through the chart control's own print method.
            Me.c1Chart1.PrintChart()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPrintFormular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintFormular.Click
        Try
            ' The print helper is built around this form, and the printer name is taken from pd's
            ' current settings.
            Dim p As New clsPrintForm(Me, 20, 30, True, Nothing, "Arial", 10, True)

            p.Print(100, True, True, False, pd.PrinterSettings.PrinterName)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws formImage at offset 100,100 on the page. GetFormImage must have filled formImage
    ''' first, and with no Try here a failure in DrawImage surfaces from the print job.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pd.PrintPage
        e.Graphics.DrawImage(formImage, 100, 100)

    End Sub
    ''' <summary>
    ''' Captures the form's on-screen pixels, title bar and borders included, into formImage with
    ''' GDI BitBlt. Any previous bitmap is disposed before it is replaced.
    ''' </summary>
    Private Sub GetFormImage()

        Dim g As Graphics = Me.CreateGraphics()
        Dim s As Size = Me.Size
        If formImage IsNot Nothing Then formImage.Dispose()
        formImage = New Bitmap(s.Width, s.Height, g)

        Dim mg As Graphics
        mg = Graphics.FromImage(formImage)
        Dim formhDC As IntPtr = g.GetHdc()
        Dim myImagehDC As IntPtr = mg.GetHdc()

        ' vBorder is the total horizontal frame and half of it is one side border. yVariation is
        ' the vertical frame minus that side border, the height above the client area. For
        ' example, width 816 and client width 800 give xVariation 8, and height 639 and client
        ' height 600 give yVariation 31. The source offsets are negative so the copy starts at the
        ' window's outer corner.
        Dim vBorder As Integer = Me.Width - Me.ClientRectangle.Width
        Dim hBorder As Integer = Me.Height - Me.ClientRectangle.Height
        Dim xVariation As Integer = vBorder \ 2
        Dim yVariation As Integer = hBorder - xVariation

        ' &HCC0020 is the GDI SRCCOPY raster operation, a plain pixel copy.
        BitBlt(myImagehDC, 0, 0, Me.ClientRectangle.Width + vBorder, _
        Me.ClientRectangle.Height + hBorder, formhDC, -xVariation, -yVariation, &HCC0020)

        ' Both device contexts are released before the Graphics objects are disposed, because a
        ' Graphics cannot be used while its handle is held.
        g.ReleaseHdc(formhDC)
        mg.ReleaseHdc(myImagehDC)
        mg.Dispose()
        g.Dispose()

    End Sub
    ''' <summary>
    ''' Switches the view mode and sets the four menu checks so exactly one is ticked. A separate
    ''' Try ensures the reload still runs if updating the menu fails.
    ''' </summary>
    Private Sub mnuProdanzeigeProduktionszahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeProduktionszahlen.Click
        Try
            flagProdZahlen = "Teile"
            mnuProdanzeigeProduktionszahlen.Checked = True
            mnuProdanzeigeBearbeitungszahlen.Checked = False
            mnuProdanzeigeWartungszahlen.Checked = False
            mnuProdanzeigeTeilezahlen.Checked = False
        Catch ex As Exception

        End Try
        Try
            ' aktDate is reset to Nothing before reloading, so the new mode does not start from
            ' the previously selected date.
            aktDate = Nothing
            initData()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same pattern as the production view, with mode "Toollist".
    ''' </summary>
    Private Sub mnuProdanzeigeBearbeitungszahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeBearbeitungszahlen.Click
        Try
            flagProdZahlen = "Toollist"
            mnuProdanzeigeProduktionszahlen.Checked = False
            mnuProdanzeigeBearbeitungszahlen.Checked = True
            mnuProdanzeigeWartungszahlen.Checked = False
            mnuProdanzeigeTeilezahlen.Checked = False
        Catch ex As Exception

        End Try
        Try
            aktDate = Nothing
            initData()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same pattern, with mode "Tool".
    ''' </summary>
    Private Sub mnuProdanzeigeWartungszahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeWartungszahlen.Click
        Try
            flagProdZahlen = "Tool"
            mnuProdanzeigeProduktionszahlen.Checked = False
            mnuProdanzeigeBearbeitungszahlen.Checked = False
            mnuProdanzeigeWartungszahlen.Checked = True
            mnuProdanzeigeTeilezahlen.Checked = False
        Catch ex As Exception

        End Try

        Try
            aktDate = Nothing
            initData()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same pattern, with mode "PieceReady".
    ''' </summary>
    Private Sub mnuProdanzeigeTeilezahlen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProdanzeigeTeilezahlen.Click
        Try
            flagProdZahlen = "PieceReady"
            mnuProdanzeigeProduktionszahlen.Checked = False
            mnuProdanzeigeBearbeitungszahlen.Checked = False
            mnuProdanzeigeWartungszahlen.Checked = False
            mnuProdanzeigeTeilezahlen.Checked = True
        Catch ex As Exception

        End Try
        Try
            aktDate = Nothing
            initData()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every column is parsed as an integer and formatted with formatTime. A value of 900 or more
    ''' fills the cell red, unlike gProdStat, where the same threshold turns only the text red.
    ''' Non-numeric text throws, and the cell is left unhandled.
    ''' </summary>
    Private Sub gTool_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gTool.OwnerDrawCell
        Try
            Dim m As System.Drawing.SolidBrush
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim text As String
            Dim value As Integer

            col = gTool.Splits(0).DisplayColumns(e.Col)

            text = col.DataColumn.CellText(e.Row)
            value = Convert.ToInt32(text)

            text = formatTime(Convert.ToInt32(text))

            If value >= 900 Then
                m = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            Else
                m = New System.Drawing.SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            End If

            m = New System.Drawing.SolidBrush(e.Style.ForeColor)
            e.Graphics.DrawString(text, col.Style.Font, m, e.CellRect)
            m.Dispose()
            e.Handled = True

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same drawing rule as gTool: the red background starts at 900, with formatTime text in the
    ''' style's fore colour.
    ''' </summary>
    Private Sub gToollist_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gToollist.OwnerDrawCell
        Try
            Dim m As System.Drawing.SolidBrush
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim text As String
            Dim value As Integer

            col = gToollist.Splits(0).DisplayColumns(e.Col)

            text = col.DataColumn.CellText(e.Row)
            value = Convert.ToInt32(text)
            text = formatTime(Convert.ToInt32(text))

            If value >= 900 Then
                m = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            Else
                m = New System.Drawing.SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(m, e.CellRect)
                m.Dispose()
            End If

            m = New System.Drawing.SolidBrush(e.Style.ForeColor)
            e.Graphics.DrawString(text, col.Style.Font, m, e.CellRect)
            m.Dispose()
            e.Handled = True

        Catch ex As Exception

        End Try
    End Sub
   
    Private Sub mnuExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportToExcel.Click
        Try
            ' Each step has its own Try, so the Excel export runs even if showPieceReady(True)
            ' fails, and the flag update runs even if the export fails.
            showPieceReady(True)
        Catch ex As Exception
        End Try

        Try
            ' Passes the current selection text, the five result grids, the chart and this form to
            ' the shared Excel export routine.
            ExportToExcelSheet(Me.cboWahl.Text, Me.gAllg, Me.gProdStat, Me.gProd, Me.gMeld, Me.gPieceReady, Me.c1Chart1, Me, True)
        Catch ex As Exception

        End Try

        Try
            ' Only moves flagRefresh from 0 to 1, and any other value is left as it is.
            If flagRefresh = 0 Then flagRefresh = 1
        Catch
        End Try

    End Sub

    Private Sub mnuExportToMDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportToMDB.Click
        Try
            fExport.setSource(aktmPath)
            ' The export form is shown modeless with this form as owner. The DoEvents loop then
            ' holds this handler until that form is hidden, while the rest of the interface keeps
            ' processing messages.
            fExport.Show(Me)
            While fExport.Visible
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPrintUebersicht_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintUebersicht.Click
        Try
            ' Prints the overview grid gAllg, passing the current selection text and this form to
            ' printGrid.
            printGrid(Me.cboWahl.Text, gAllg, Me)
        Catch ex As Exception
        End Try

    End Sub

    
End Class
