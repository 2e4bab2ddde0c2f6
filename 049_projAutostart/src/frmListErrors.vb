''' <summary>
''' Shows Windows event log entries in a grid and narrows them with menu filters; entries are read
''' live from the logs listed under the EventLog registry key or imported from a file. Load fills
''' the menus, then calls refreshIt for a live read or importEV for a file. Both fill the table t,
''' number rows in the Nr column newest first, bind the grid to dsv and finish with setFilter, which
''' turns the checked text, area, type and (for imports) date choices into dsv.RowFilter. Each
''' toggle menu item keeps its checked state in Tag as "1" or "0", shown by an OK image, and a
''' parent menu is marked when its "All" child is off. isImport decides whether date, source and
''' protocol changes reapply the filter at once or only turn Refresh red until the next live read,
''' while currendId keeps one Nr so the scroll commands can find that row again after the filter
''' changes.
''' </summary>
Public Class frmListErrors
    ''' <summary>
    ''' Holds the event table that both the live read and the import fill; exports write this
    ''' DataSet as XML and importEV reads that format back.
    ''' </summary>
    Private ds As New DataSet
    ''' <summary>
    ''' Default view of t, sorted newest first; the grid binds to it and setFilter writes its
    ''' RowFilter, so it must be taken again whenever t is replaced.
    ''' </summary>
    Private WithEvents dsv As DataView
    ''' <summary>
    ''' The table currently shown; GetEventHistory replaces it through its ByRef parameter and
    ''' importEV replaces it directly.
    ''' </summary>
    Private t As DataTable = Nothing
    ''' <summary>
    ''' Set when Escape cuts a live read short, and cleared again by initEntryType before each read
    ''' or import.
    ''' </summary>
    Dim ignoreEscape As Boolean
    ''' <summary>
    ''' Upper-cased source names met while reading, keyed by name so each is stored once; while it
    ''' is empty, readSourcesNames seeds the "All" entry.
    ''' </summary>
    Private colS As New Collection
    ''' <summary>
    ''' Source names the user has selected, starting with "All"; mnuSource_DropDownItemClicked adds
    ''' and removes names, and the parent menu is marked whenever "All" is missing.
    ''' </summary>
    Private colSel As New Collection
    ''' <summary>
    ''' One dialog instance reused by every mnuSetDay click.
    ''' </summary>
    Private fDT As New frmDateTime
    Private ev As EventLogEntryType
    ''' <summary>
    ''' Event log names to read, keyed by name so Contains checks stop duplicates; VB Collection
    ''' keys ignore case, so "application" and "Application" count as one.
    ''' </summary>
    Private colEvent As New Collection
    ''' <summary>
    ''' False for a live read, True after an import; set only through initEntryType, and read by the
    ''' date, source and protocol handlers to choose between refiltering now and marking Refresh
    ''' red.
    ''' </summary>
    Private isImport As Boolean = False
    ''' <summary>
    ''' The Nr of the marked row used by the scroll-to-mark commands; 0 means no mark was set or the
    ''' current row could not be read.
    ''' </summary>
    Private currendId As Integer = 0

    ''' <summary>
    ''' Registers this form as fListErrors, builds the menus with their default check states and
    ''' shows the form, then loads events: live from the local logs when sDir is empty, otherwise
    ''' from the file sDir names.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim b As String
        Dim i As ToolStripItem = Nothing

        ' Publishes this instance globally; FormClosing sets it back to Nothing, and importEV
        ' brings the window to the front through it.
        fListErrors = Me
        Try
            ' The "All" protocol item starts unchecked while the parent shows the mark, the same
            ' rule the protocol click handler keeps: parent marked when "All" is off.
            b = "All"
            i = mnuProtokoll.DropDownItems.Add(b)
            i.Tag = "0"
            i.Name = b
            mnuProtokoll.Image = iml.Images("OK")
        Catch ex As Exception
        End Try


        Try
            Dim application_added As Boolean = False
            Dim system_added As Boolean = False
            ' Each subkey of this registry key names an event log on the machine, so the
            ' enumeration yields the logs GetEventHistory will read.
            Dim p As String = "SYSTEM\CurrentControlSet\Services\EventLog"
            Dim keys As Microsoft.Win32.RegistryKey
            keys = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(p)
            ' Each new name becomes an unchecked protocol menu item, except Application and
            ' System, which start checked; the two flags record whether the registry listed them.
            For Each b In keys.GetSubKeyNames()
                If Not colEvent.Contains(b) Then
                    colEvent.Add(b, b)
                    i = mnuProtokoll.DropDownItems.Add(b)
                    i.Tag = "0"
                    i.Name = b
                    If b.ToLower = "application" Then
                        application_added = True
                        i.Tag = "1"
                        i.Image = iml.Images("ok")
                        i.Name = b
                    End If
                    If b.ToLower = "system" Then
                        system_added = True
                        i.Tag = "1"
                        i.Image = iml.Images("ok")
                        i.Name = b
                    End If
                End If
            Next

            ' Application and System are added even when the registry did not list them, so when
            ' this block succeeds colEvent holds at least these two.
            b = "Application"
            If Not application_added Then
                colEvent.Add(b, b)
                i = mnuProtokoll.DropDownItems.Add(b)
                i.Tag = "1"
                i.Image = iml.Images("ok")
                i.Name = b
            End If

            b = "System"
            If Not system_added Then
                colEvent.Add(b, b)
                i = mnuProtokoll.DropDownItems.Add(b)
                i.Tag = "1"
                i.Image = iml.Images("ok")
                i.Name = b
            End If

        Catch ex As Exception
            ' Reached when the key cannot be opened or enumerated, for instance when OpenSubKey
            ' returns Nothing; only Application and System are then read.
            Try
                b = "Application"
                colEvent.Add(b, b)
                i = mnuProtokoll.DropDownItems.Add(b)
                i.Tag = "1"
                i.Image = iml.Images("ok")

                b = "System"
                colEvent.Add(b, b)
                i = mnuProtokoll.DropDownItems.Add(b)
                i.Tag = "1"
                i.Image = iml.Images("ok")
            Catch exi As Exception

            End Try
        End Try

        Try
            ' The date restriction starts on, with today as a single-day range; the menu text is
            ' the range that GetEventHistory and setFilter later parse.
            mnuToday.Tag = "1"
            mnuToday.Image = iml.Images("OK")
            mnuToday.Text = Now.ToShortDateString
            b = "All"
            ' The area filter starts with "All" checked, so no EntryType restriction applies; the
            ' parent item is left unmarked to show that.
            i = mnuBereich.DropDownItems.Add(b)
            i.Tag = "1"
            i.Image = iml.Images("ok")
            i.Name = b
            i = mnuBereich
            i.Tag = "0"
            i.Image = Nothing

            ' "-System-" survives initEntryType resets together with "All"; importEV gives rows
            ' with this EntryType their Source as area instead.
            b = "-System-"
            i = mnuBereich.DropDownItems.Add(b)
            i.Tag = "1"
            i.Image = iml.Images("ok")
            i.Name = b

            mnuRefresh.BackColor = SystemColors.MenuBar

            ' The type filter starts with "All" checked, so the Error check has no effect until
            ' "All" is turned off.
            mnuTypfilterAll.Tag = "1"
            mnuTypfilterAll.Image = iml.Images("OK")

            mnuTypfilterInfo.Tag = "0"

            mnuTypfilterWarn.Tag = "0"

            mnuTypfilterError.Tag = "1"
            mnuTypfilterError.Image = iml.Images("OK")

            mnuSuccessAudit.Tag = "0"
            mnuFailureAudit.Tag = "0"

        Catch ex As Exception

        End Try

        Try
            Me.Show()
        Catch ex As Exception

        End Try

        Try
            ' An empty sDir means a live read of the local logs; otherwise the form opens on the
            ' imported file and stays in import mode.
            If sDir = "" Then
                refreshIt()
            Else
                importEV(sDir)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Confirms that a log can be opened and reports the need for administrator rights when it
    ''' cannot. On the first successful call it seeds the "All" source item into mnuSource, colS and
    ''' colSel; later calls find colS non-empty and only open and close the log.
    ''' </summary>
    Private Sub readSourcesNames(ByVal EventSource As String)
        Try
            Dim el As EventLog = Nothing
            Dim m As String
            Dim s As String
            Dim MaxID As Integer = 0
            Dim lastTime As String = ""
            Dim ee As EventLogEntry
            Dim i As ToolStripItem
            Dim possibleID As Integer
            ' Static, so the insert position survives between calls on this instance; it advances
            ' only once, because the block below runs only while colS is empty.
            Static iPos As Integer = 0

            possibleID = 1
            Try
                el = New EventLog(EventSource)
                MaxID = el.Entries.Count - 1
            Catch exMd As Exception
                msgboxComm("Error read source names from protokoll :" & EventSource & vbCrLf & "Please run your process as Administrator !", False)
                Exit Sub
            End Try

            ' Only the first call gets here; with "All" in colSel the source menu is left
            ' unmarked, meaning no source restriction.
            If colS.Count = 0 Then
                ' init "ALL"
                s = "All"
                colS.Add(s, s)
                i = New ToolStripMenuItem(s)
                Try
                    mnuSource.DropDownItems.Insert(iPos, i)
                Catch exI As Exception
                    msgboxComm("Error read Source Names: " & exI.ToString, True)
                End Try
                i.Tag = "1"
                i.Image = iml.Images("ok")
                colSel.Add(s, s)
                mnuSource.Tag = "0"
                mnuSource.Image = Nothing
                iPos += 1
            End If
            el.Close()

        Catch ex As Exception
            msgboxComm("Read Source Names from Protokoll :" & EventSource & vbCrLf & ex.ToString, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs readSourcesNames over every log in colEvent and shows each name on the progress window;
    ''' an exception stops the remaining logs without a message.
    ''' </summary>
    Private Sub readSources(ByVal cp As clsProgress)
        Dim s As String
        Try
            For Each s In colEvent
                cp.text = "Read Protocoll " & s
                cp.refresh()
                readSourcesNames(s)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Binds the grid read-only to t's default view, newest first, with EntryType hidden; t must
    ''' already be set, otherwise the catch reports the error.
    ''' </summary>
    Private Sub setGrid()
        Try
            dsv = t.DefaultView
            dsv.Sort = "Time DESC"
            grid.Enabled = True
            grid.DataSource = dsv
            grid.AllowUserToOrderColumns = True
            grid.AllowUserToDeleteRows = False
            grid.AllowUserToAddRows = False
            grid.EditMode = DataGridViewEditMode.EditProgrammatically
            grid.Columns("EntryType").Visible = False
            Try
                ' Day.month time format; a failure here, such as a missing Time column, only loses
                ' the format.
                grid.Columns("Time").DefaultCellStyle.Format = "dd.MM HH:mm:ss"
            Catch ex As Exception
            End Try
            grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            ' The caption counts all rows in t; setFilter later rewrites it through showCaption
            ' with the filtered count.
            Text = t.Rows.Count & "  Events"
        Catch ex As Exception
            msgboxComm("Error set Grid: " & ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rereads the local logs into a fresh table and rebuilds the view. The grid is unbound first,
    ''' so the old view is not painted while t is replaced. Nr is numbered on the sorted view before
    ''' binding, and setFilter runs after setGrid because it needs the new dsv.
    ''' </summary>
    Private Sub refreshIt()
        Try
            grid.Enabled = False
            grid.DataSource = Nothing
        Catch ex As Exception
        End Try
        Try
            ' Refresh turns red when a date, source or protocol choice changes in live mode; a
            ' reread clears it.
            mnuRefresh.BackColor = SystemColors.MenuBar
        Catch ex As Exception
        End Try

        Try
            ' t is passed ByRef, so the field t itself receives the new table.
            GetEventHistory(t)
        Catch ex As Exception
        End Try

        Try
            dsv = t.DefaultView
            dsv.Sort = "Time DESC"
        Catch ex As Exception
        End Try

        Try
            ' Numbers rows in view order, so Nr 1 is the newest entry across all logs. The sort is
            ' on Time, so writing Nr does not move rows during the loop; rows at 10:00, 09:00 and
            ' 08:00 get Nr 1, 2 and 3.
            Dim i As Integer = 1
            For Each column As DataRowView In dsv
                column("Nr") = i
                i += 1
            Next
        Catch ex As Exception
        End Try

        Try
            setGrid()
        Catch ex As Exception
        End Try

        Try
            setFilter()
        Catch ex As Exception
        End Try

        Try
            Me.Show()
            Me.Focus()
        Catch ex As Exception
        End Try
        Try
            msgboxComm("   Refresh Events!", False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the entries of every log in colEvent into a new table, one GetEvents call per log,
    ''' sharing one progress window that is closed at the end. mnuToday's Tag turns the date
    ''' restriction on, and its text holds the range.
    ''' </summary>
    Private Sub GetEventHistory(ByRef t As DataTable)
        Dim Sources As String() = Nothing
        Dim DStart As Date
        Dim DStop As Date
        Dim changeToday As Boolean = False
        Dim s As String
        Dim i As Integer
        Dim pr As New clsProgress(Me)
        Dim showLoading As Boolean = False

        Try
            readSources(pr)
        Catch ex As Exception
        End Try

        Try
            ' Replaces the caller's table, which here is the field t, with the table from
            ' addConnTable.
            t = addConnTable(ds)
        Catch ex As Exception
        End Try

        Try
            ' Values for pre-filtering
            changeToday = mnuToday.Tag
            ' The text is either one date or "start#end", and the end day is included by moving
            ' the stop one day past it. "D1#D2" gives D1 inclusive to D2 plus one day exclusive; a
            ' single "D" gives D to D plus one day.
            Sources = mnuToday.Text.Split("#")
            DStart = Sources(0)
            If Sources.GetUpperBound(0) >= 1 Then
                DStop = Sources(1)
                DStop = DStop.AddDays(1)
            Else
                DStop = DStart.AddDays(1)
            End If
        Catch ex As Exception
            ' Text that cannot be parsed turns the date restriction off instead of aborting the
            ' read.
            changeToday = False
        End Try

        Try
            ' Resets the area menu and switches to live mode before any rows arrive, so GetEvents
            ' adds area items to a clean menu.
            initEntryType()
        Catch ex As Exception
        End Try

        Try
            Try
                ' Each log is read in its own Try, so a failure in one log does not stop the
                ' others; Escape inside GetEvents also ends only the current log.
                For Each s In colEvent
                    Try
                        pr.text = "Read Protokoll: " & s
                        pr.refresh()
                    Catch ex As Exception
                    End Try
                    Try
                        GetEvents(pr, t, s, changeToday, DStart, DStop)
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            pr.close()
            pr = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies one log's entries into t, starting at the highest index, and applies the date range
    ''' when today is True. Row contents come from addRow; the area name left in m adds a checked
    ''' item to mnuBereich the first time it appears.
    ''' </summary>
    Private Sub GetEvents(ByVal cp As clsProgress, ByVal t As DataTable, ByVal Eventsource As String, ByVal today As Boolean, ByVal dStart As Date, ByVal dStop As Date)
        Dim row As DataRow
        Dim id As Long
        Dim s As String
        Dim showLoading As Boolean = False

        Try
            Dim el As EventLog = Nothing
            Dim i As Integer = 0
            Dim ee As EventLogEntry
            Dim incl As Boolean = False
            Dim et As DateTime
            Dim m As String = ""

            Try
                el = New EventLog(Eventsource)
                ' Starts at the last index; entries are read down to index 0.
                i = el.Entries.Count - 1
            Catch exMd As Exception
                msgboxComm("Error read events from protokoll :" & Eventsource & vbCrLf & "Please run your process as Administrator !", False)
                Exit Sub
            End Try
            ' Set True before the loop and never cleared, so the colSel test below always passes
            ' and every entry with a source is considered.
            showLoading = True
            ' Row counter for this log, used only in the progress text.
            id = 1
            Do Until i < 0
                s = ""
                Try

                    ee = el.Entries(i)
                    s = ee.Source.ToUpper
                    et = ee.TimeGenerated
                    incl = False
                    ' Entries with an empty source are skipped entirely.
                    If Not s = "" Then
                        If Not colS.Contains(s) Then
                            colS.Add(s, s)
                        End If

                        If (colSel.Contains(s) Or showLoading = True) Then

                            If today = True Then
                                ' Half-open range: an entry at exactly dStart is kept, one at
                                ' exactly dStop is not.
                                incl = Date.Compare(et, dStart) >= 0 And Date.Compare(et, dStop) < 0
                            Else
                                incl = True
                            End If
                            If incl = True Then


                                row = t.NewRow

                                addRow(Eventsource, row, id, ee, m)

                                t.Rows.Add(row)
                                id += 1
                                cp.text = Eventsource & " Read Msg= " & id & " from " & el.Entries.Count & " (ESC)"
                                If m <> "" Then
                                    ' Items are looked up by Name, which is set to the area text,
                                    ' so each area is added once.
                                    If Not mnuBereich.DropDownItems.ContainsKey(m) Then
                                        Dim item As ToolStripItem
                                        item = mnuBereich.DropDownItems.Add(m)
                                        item.Tag = "1"
                                        item.Image = iml.Images("ok")
                                        item.Name = m
                                    End If
                                End If
                            End If
                        End If
                    End If

                Catch ex As Exception
                End Try
                ' The index moves down even when reading this entry failed, so a bad entry is
                ' skipped rather than retried.
                i -= 1
                Try
                    ' Escape is polled after every entry so a long read can be stopped; rows
                    ' already added stay in t.
                    If GetAsyncKeyState(Keys.Escape) = &HFFFF8001 Then
                        ignoreEscape = True
                        Exit Do
                    End If
                Catch ex As Exception
                End Try
            Loop

            Try
                el.Close()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            msgboxComm("Error GetEvents: " & ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the area menu with only "All" and "-System-", sets live or import mode and hides
    ''' the source and protocol menus; mnuExport shows only in live mode. It runs before every live
    ''' read and after every import, so areas from the previous load disappear.
    ''' </summary>
    Private Sub initEntryType(Optional ByVal isLocal As Boolean = True)

        Try
            Dim b As ToolStripItem = Nothing
            Dim i As ToolStripItem = Nothing
            Dim i1 As ToolStripItem = Nothing
            Dim s As String = ""
            Dim ch As Boolean = False

            isImport = Not isLocal
            ignoreEscape = False

            s = "All"
            ' Both items are fetched by Name before Clear and added back afterwards, so their
            ' check states survive the reset.
            i = mnuBereich.DropDownItems(s)
            s = "-System-"
            i1 = mnuBereich.DropDownItems(s)
            mnuBereich.DropDownItems.Clear()
            mnuBereich.DropDownItems.Add(i)
            mnuBereich.DropDownItems.Add(i1)
            mnuExport.Visible = isLocal
            mnuSource.Visible = False
            mnuProtokoll.Visible = False

            ' An import starts with every area shown and no date restriction, since the file may
            ' hold any range.
            If isLocal = False Then
                i.Tag = "1"
                i.Image = iml.Images("ok")
                mnuToday.Tag = "0"
                mnuToday.Image = Nothing
            End If

            ' The parent is marked only when "All" is off, meaning an area restriction is active.
            ch = i.Tag
            b = mnuBereich
            If Not ch Then
                b.Image = iml.Images("OK")
                b.Tag = "1"
            Else
                b.Image = Nothing
                b.Tag = "0"
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Every change to the text filter reapplies the whole filter.
    ''' </summary>
    Private Sub nmuFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilter.TextChanged
        Try
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' F6 clears the text filter and moves focus to it; Down leaves the filter for the grid, and Up
    ''' on the first grid row returns to it.
    ''' </summary>
    Private Sub frmListErrors_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
            End If
            If e.KeyCode = Keys.F6 Then
                mnuFilter.Text = ""
                mnuFilter.Focus()
            End If
            If e.KeyCode = Keys.Down Then
                If mnuFilter.Focused Then
                    grid.Focus()
                End If
            End If

            If e.KeyCode = Keys.Up Then
                If grid.Focused Then
                    If grid.CurrentRow.Index = 0 Then
                        mnuFilter.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches focus between the text filter and the grid.
    ''' </summary>
    Public Sub selectIt()
        Try
            If mnuFilter.Focused Then
                grid.Focus()
            Else
                mnuFilter.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSelect_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            selectIt()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            refreshIt()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Toggles one source name in colSel and marks the parent when "All" is no longer selected. In
    ''' live mode the change waits for Refresh; in import mode the filter is reapplied now.
    ''' </summary>
    Private Sub mnuSource_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuSource.DropDownItemClicked
        Dim b As Boolean
        Dim s As String
        Try
            ' Tag holds "1" or "0", which VB converts to True and False; every toggle handler in
            ' this form relies on that conversion.
            b = e.ClickedItem.Tag
            s = e.ClickedItem.Text
            If b Then
                e.ClickedItem.Tag = "0"
                e.ClickedItem.Image = Nothing
                colSel.Remove(s)
            Else
                e.ClickedItem.Tag = "1"
                e.ClickedItem.Image = iml.Images("OK")
                colSel.Add(s, s)
            End If
            ' test "ALL"
            b = colSel.Contains("All")
            If Not b Then
                mnuSource.Tag = "1"
                mnuSource.Image = iml.Images("OK")
            Else
                mnuSource.Tag = "0"
                mnuSource.Image = Nothing
            End If
            If Not isImport Then
                mnuRefresh.BackColor = Color.Red
            Else
                setFilter()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the LogType column as an icon. The codes match EventLogEntryType: 1 error, 2 warning,
    ''' 4 information, 8 success audit, 16 failure audit; 0 comes from imported events with other
    ''' levels.
    ''' </summary>
    Private Sub grid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) _
        Handles grid.CellPainting
        Try
            If grid.Columns("LogType").Index = e.ColumnIndex Then
                If e.RowIndex >= 0 Then
                    Dim brush As SolidBrush = New SolidBrush(e.CellStyle.BackColor)

                    Select Case CInt(e.Value)
                        Case 1
                            e.PaintBackground(e.CellBounds, False)
                            e.Graphics.DrawImage(iml.Images("ERR"), e.CellBounds.X, e.CellBounds.Y)
                            e.Handled = True
                        Case 2
                            e.PaintBackground(e.CellBounds, False)
                            e.Graphics.DrawImage(iml.Images("WARN"), e.CellBounds.X, e.CellBounds.Y)
                            e.Handled = True
                        Case 4
                            e.PaintBackground(e.CellBounds, False)
                            e.Graphics.DrawImage(iml.Images("INFO"), e.CellBounds.X, e.CellBounds.Y)
                            e.Handled = True
                        Case 8
                            e.PaintBackground(e.CellBounds, False)
                            e.Graphics.DrawImage(iml.Images("AUDITOK"), e.CellBounds.X, e.CellBounds.Y)
                            e.Handled = True
                        Case 16
                            e.PaintBackground(e.CellBounds, False)
                            e.Graphics.DrawImage(iml.Images("AUDITERR"), e.CellBounds.X, e.CellBounds.Y)
                            e.Handled = True
                        Case 0
                            e.PaintBackground(e.CellBounds, False)
                            e.Graphics.DrawImage(iml.Images("NULL"), e.CellBounds.X, e.CellBounds.Y)
                            e.Handled = True
                        ' Codes 3, 5, 6 and 7 leave Handled False, so those cells paint their
                        ' number normally.
                        Case 3
                        Case 5
                        Case 6
                        Case 7

                    End Select
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the date restriction on or off without changing the range in the menu text.
    ''' </summary>
    Private Sub mnuToday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToday.Click
        Dim b As Boolean

        Try
            b = mnuToday.Tag
            b = Not b

            If b Then
                mnuToday.Image = iml.Images("OK")
                mnuToday.Tag = "1"
            Else
                mnuToday.Image = Nothing
                mnuToday.Tag = "0"
            End If
            If Not isImport Then
                mnuRefresh.BackColor = Color.Red
            Else
                setFilter()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Toggles one area and marks the parent when "All" is off; the view does the area filtering,
    ''' so setFilter runs at once in both modes.
    ''' </summary>
    Private Sub mnuBereich_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuBereich.DropDownItemClicked
        Dim b As Boolean
        Dim i As ToolStripItem

        Try
            i = e.ClickedItem
            b = i.Tag
            b = Not b
            If b Then
                i.Image = iml.Images("OK")
                i.Tag = "1"
            Else
                i.Image = Nothing
                i.Tag = "0"
            End If

            ' The parent mark follows "All" only, whichever area was clicked.
            i = mnuBereich.DropDownItems("All")
            b = i.Tag
            i = mnuBereich
            If Not b Then
                i.Image = iml.Images("OK")
                i.Tag = "1"
            Else
                i.Image = Nothing
                i.Tag = "0"
            End If
        Catch ex As Exception
        End Try

        Try
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDelFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelFilter.Click
        Try
            mnuFilter.Text = ""
            mnuFilter.Focus()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds dsv.RowFilter from up to four parts joined by "and": a text match on Message, the
    ''' checked areas, the checked log types and, in import mode, the date range. Empty parts are
    ''' left out, so an empty result shows every row. For example, text "disk", only area "X" and
    ''' only Error give "Message  Like '%disk%' and (EntryType='X') and (LogType=1)".
    ''' </summary>
    Private Sub setFilter()
        Dim f As String = ""
        Dim fText As String = ""
        Dim fBereich As String = ""
        Dim fType As String = ""
        Dim Datefilter As String = ""
        Dim b As Boolean

        Try
            ' startupFilter is applied once and then cleared, so later calls use only what the
            ' user types.
            If startupFilter <> "" Then
                mnuFilter.Text = startupFilter
                startupFilter = ""
            End If
            If mnuFilter.Text <> "" Then
                ' Single quotes are doubled so the text stays inside the filter expression's
                ' string literal.
                fText = "Message  Like '%" & mnuFilter.Text.Replace("'", "''") & "%'"

            End If
        Catch ex As Exception

        End Try

        Try
            ' Only imported rows are filtered by date here; a live read already skipped rows
            ' outside the range while reading.
            If isImport Then
                Dim s As String()
                Dim DStart As Date
                Dim DStop As Date
                Dim changeToday As Boolean = False
                Dim be As Boolean = False

                ' Values for pre-filtering
                Try
                    changeToday = mnuToday.Tag
                    s = mnuToday.Text.Split("#")
                    DStart = s(0)
                    If s.GetUpperBound(0) >= 1 Then
                        DStop = s(1)
                        DStop = DStop.AddDays(1)
                    Else
                        DStop = DStart.AddDays(1)
                    End If
                Catch exD As Exception
                    changeToday = False
                End Try

                If changeToday Then
                    ' DataView expressions read dates inside # as invariant month/day/year, so the
                    ' invariant culture is used whatever the user's locale; DStop is already one
                    ' day past the end.
                    Datefilter = " (Time >= #" & DStart.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "# And Time < #" & DStop.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "# ) "
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            Dim ia = mnuBereich.DropDownItems("All")
            b = ia.Tag
            ' With "All" off, every checked area joins an "or" list; "All" itself is unchecked
            ' here and never joins. If no area is checked, the list stays empty and no area
            ' restriction applies.
            If Not b Then
                If mnuBereich.HasDropDownItems Then
                    For Each ia In mnuBereich.DropDownItems
                        b = ia.Tag
                        If b Then
                            If fBereich <> "" Then
                                fBereich &= " or EntryType='" & ia.Text.Replace("'", "''") & "'"
                            Else
                                fBereich = "EntryType='" & ia.Text.Replace("'", "''") & "'"
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            b = mnuTypfilterAll.Tag
            ' Types follow the same rule: checked types are or-ed, and with none checked there is
            ' no type restriction.
            If Not b Then
                b = mnuTypfilterError.Tag
                If b Then
                    If fType <> "" Then
                        fType &= " or LogType=1"
                    Else
                        fType = "LogType=1"
                    End If
                End If

                b = mnuTypfilterWarn.Tag
                If b Then
                    If fType <> "" Then
                        fType &= " or LogType=2"
                    Else
                        fType = "LogType=2"
                    End If
                End If

                b = mnuTypfilterInfo.Tag
                If b Then
                    If fType <> "" Then
                        fType &= " or LogType=4"
                    Else
                        fType = "LogType=4"
                    End If
                End If

                b = mnuSuccessAudit.Tag
                If b Then
                    If fType <> "" Then
                        fType &= " or LogType=8"
                    Else
                        fType = "LogType=8"
                    End If
                End If

                b = mnuFailureAudit.Tag
                If b Then
                    If fType <> "" Then
                        fType &= " or LogType=16"
                    Else
                        fType = "LogType=16"
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            ' Each part after the first is wrapped in parentheses, so its "or" list binds inside
            ' the "and".
            If fText <> "" Then
                f = fText
            End If
            If fBereich <> "" Then
                If f <> "" Then
                    f &= " and (" & fBereich & ")"
                Else
                    f = fBereich
                End If
            End If
            If fType <> "" Then
                If f <> "" Then
                    f &= " and (" & fType & ")"
                Else
                    f = fType
                End If
            End If

            If Datefilter <> "" Then
                If f <> "" Then
                    f &= " and (" & Datefilter & ")"
                Else
                    f = Datefilter
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ' The view is refiltered only when the expression changed, which avoids a rebuild on
            ' each call.
            If f <> dsv.RowFilter Then
                dsv.RowFilter = f
            End If

        Catch ex As Exception
            ' If the view rejects the expression, the text filter is cleared; TextChanged then
            ' calls setFilter again without the text part.
            mnuFilter.Text = ""
        End Try

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

        Try
            showCaption()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Sets every cell's tooltip to its row's Message; for header cells the row index is -1, so the
    ''' lookup throws and the catch skips the cell.
    ''' </summary>
    Private Sub grid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
        Handles grid.CellFormatting
        Try
            Dim s As String = CStr(grid("Message", e.RowIndex).Value)

            grid.Rows.Item(e.RowIndex).Cells.Item(e.ColumnIndex).ToolTipText = s
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Shows the current row's time, source, message and detail in a modal frmList; each part has
    ''' its own Try, so a missing value leaves the others in place.
    ''' </summary>
    Private Sub showMessage()
        Try
            Dim m As String = ""
            Dim f As frmList
            Try
                m = grid("Time", grid.CurrentRow.Index).Value.ToString
                m &= "   " & grid("Source", grid.CurrentRow.Index).Value.ToString
            Catch ex As Exception
            End Try
            Try
                m &= vbCrLf
                m &= grid("Message", grid.CurrentRow.Index).Value.ToString
            Catch ex As Exception
            End Try
            Try
                m &= vbCrLf
                m &= grid("Detail", grid.CurrentRow.Index).Value.ToString
            Catch ex As Exception
            End Try
            f = New frmList(m)
            f.ShowDialog()
            f.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuShowError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowError.Click
        Try
            showMessage()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Makes the clicked cell current, so context menu commands act on the row under the mouse;
    ''' header clicks throw and are ignored.
    ''' </summary>
    Private Sub grid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid.CellMouseDown
        Try
            grid.CurrentCell = grid(e.ColumnIndex, e.RowIndex)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Takes a range from the date dialog and stores it in mnuToday's text as one date or as
    ''' "earlier#later", the order GetEventHistory and setFilter expect. The restriction is switched
    ''' on afterwards, even when the dialog returned without ok.
    ''' </summary>
    Private Sub mnuSetDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetDay.Click
        Try
            fDT.ShowDialog(Me)
            If fDT.ok = True Then
                ' The same day at both ends is stored as a single date, which the parsers read as
                ' that one day.
                If fDT.aktDateFrom.ToShortDateString = fDT.aktDateTo.ToShortDateString Then
                    mnuToday.Text = fDT.aktDateFrom.ToShortDateString
                Else
                    If Date.Compare(fDT.aktDateFrom, fDT.aktDateTo) < 0 Then
                        mnuToday.Text = fDT.aktDateFrom.ToShortDateString & "#" & fDT.aktDateTo.ToShortDateString
                    Else
                        mnuToday.Text = fDT.aktDateTo.ToShortDateString & "#" & fDT.aktDateFrom.ToShortDateString
                    End If
                End If
            End If
            mnuToday.Tag = "1"

            mnuToday.Image = iml.Images("OK")
            If Not isImport Then
                mnuRefresh.BackColor = Color.Red
            Else
                setFilter()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        ' The export folder is created first when missing, so exportEvents finds it.
        Dim d As String = "c:\EventExports"
        Try
            If Not System.IO.Directory.Exists(d) Then
                System.IO.Directory.CreateDirectory(d)
            End If
        Catch ex As Exception
        End Try
        Try
            exportEvents()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Lets the user pick an .ev or .xml file, starting in the export folder, and imports it.
    ''' </summary>
    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        Dim d As String = "c:\EventExports"
        Try
            If Not System.IO.Directory.Exists(d) Then
                System.IO.Directory.CreateDirectory(d)
            End If
        Catch ex As Exception
        End Try

        Try
            Dim dlgOpen As New OpenFileDialog
            Dim res As System.Windows.Forms.DialogResult

            dlgOpen.DefaultExt = "ev"
            dlgOpen.Filter = "*.ev|*.ev|*.xml|*.xml"
            dlgOpen.CheckPathExists = True
            dlgOpen.CheckFileExists = True
            dlgOpen.InitialDirectory = d
            res = dlgOpen.ShowDialog()
            If res = Windows.Forms.DialogResult.OK Then
                importEV(dlgOpen.FileName)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads a file into a fresh table and switches to import mode. The file is first read as
    ''' DataSet XML; if that yields no rows, it is parsed as an event XML export with /Events/Event
    ''' nodes. A converted export is written back in DataSet format, so the next import reads it
    ''' directly; then the areas are rebuilt from EntryType and the filter is applied.
    ''' </summary>
    Public Sub importEV(ByVal FileName As String)
        Dim importedXml As Boolean = False
        Dim i As Integer = 1

        Try
            msgboxComm("   Import Events: " & FileName, False)
        Catch ex As Exception
        End Try
        Try
            grid.Enabled = False
            grid.DataSource = Nothing
        Catch ex As Exception
        End Try
        Try
            Dim entry As String = ""
            Dim source As String = ""
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            Try
                ' A fresh, emptied table keeps rows from an earlier load from mixing with the
                ' file's rows.
                t = addConnTable(ds)
                ds.Tables("LogDateiTable").Rows.Clear()
            Catch ex As Exception
            End Try

            Try
                ' Reads the DataSet XML format that ds.WriteXml produces; on failure it retries
                ' with addConnTable(ds, True).
                ds.ReadXml(FileName)
            Catch ex As Exception
                Try
                    t = addConnTable(ds, True)
                    ds.Tables("LogDateiTable").Rows.Clear()
                    ds.ReadXml(FileName)
                Catch ex1 As Exception

                End Try
            End Try

            Try
                ' No rows means the file is not in that format, so it is parsed as an event XML
                ' export.
                If ds.Tables("LogDateiTable").Rows.Count = 0 Then
                    Dim k As New DataSet
                    Dim computer As New Xml.XmlDocument
                    Dim currCnt As Integer = 0

                    ' With XmlResolver set to Nothing, the parser does not load external resources
                    ' the document refers to.
                    computer.XmlResolver = Nothing
                    computer.Load(FileName)

                    ' Delete file
                    Try
                        If System.IO.File.Exists(FileName & ".xml") Then
                            System.IO.File.Delete(FileName & ".xml")
                        End If
                    Catch exd As Exception
                    End Try

                    ' Save the file
                    Dim oSB As New Text.StringBuilder
                    oSB.Append(computer.InnerXml)
                    ' Renames every default namespace declaration, so the elements carry no
                    ' namespace and plain XPath such as "/Events/Event" matches; the text is saved
                    ' beside the file with ".xml" appended and reloaded from there.
                    oSB.Replace("xmlns=""", "xml_ns=""")
                    computer = New Xml.XmlDocument
                    computer.XmlResolver = Nothing
                    System.IO.File.WriteAllText(FileName & ".xml", oSB.ToString)
                    computer.Load(FileName & ".xml")

                    ' From here True marks a converted export, which leads to renumbering and to
                    ' writing the DataSet after the loop.
                    importedXml = True

                    Dim xEvents As Xml.XmlNodeList = computer.DocumentElement.SelectNodes("/Events/Event")

                    For Each xEvent As Xml.XmlNode In xEvents
                        Try
                            Dim xSys As Xml.XmlNode = xEvent.SelectSingleNode("System")
                            Dim xData As Xml.XmlNode = xEvent.SelectSingleNode("EventData")
                            Dim xView As Xml.XmlNode = xEvent.SelectSingleNode("RenderingInfo")
                            ' A missing System, Provider, Level, Channel or TimeCreated node
                            ' throws here, and the catch below counts the event as failed.
                            Dim cSrc As String = xSys.SelectSingleNode("Provider").Attributes("Name").InnerText 'Source
                            Dim [cType] As Integer = CInt(xSys.SelectSingleNode("Level").InnerText) 'Type
                            Dim xUser As Xml.XmlNode = xEvent.SelectSingleNode("UserData")
                            Dim cProto As String = xSys.SelectSingleNode("Channel").InnerText 'Protokoll
                            Dim cTime As String = xSys.SelectSingleNode("TimeCreated").Attributes("SystemTime").InnerText 'Time
                            Dim cMsg As String = ""
                            Dim row As DataRow

                            ' The message is built from the rendered message, then the Data values
                            ' separated by spaces, then the UserData text, each part only when
                            ' present.
                            If Not xView Is Nothing Then
                                Try
                                    If xView.SelectSingleNode("Message").InnerText <> "" Then
                                        cMsg = xView.SelectSingleNode("Message").InnerText & vbCrLf
                                    End If
                                Catch ex_x1 As Exception
                                End Try
                            End If

                            If Not xData Is Nothing Then
                                Dim xDat As Xml.XmlNodeList = xData.SelectNodes("Data")
                                Dim cDetail As String = ""
                                If Not xDat Is Nothing Then
                                    For Each xNode As Xml.XmlNode In xDat
                                        Try
                                            If xNode.InnerText <> "" Then
                                                cDetail &= "  " & xNode.InnerText & "  "
                                            End If
                                        Catch ex2 As Exception
                                        End Try
                                    Next
                                    If cDetail <> "" Then
                                        cMsg &= cDetail & vbCrLf
                                    End If
                                End If
                            End If

                            If Not xUser Is Nothing Then
                                Try
                                    If xUser.InnerText <> "" Then
                                        cMsg &= xUser.InnerText
                                    End If
                                Catch ex3 As Exception
                                End Try
                            End If

                            If cMsg = "" Then
                                cMsg = "No Eventtext found!"
                            End If

                            row = t.NewRow

                            ' Nr follows file order here and is replaced after the loop.
                            row("Nr") = i
                            row("Message") = cMsg
                            Try
                                ' A time that cannot be parsed leaves Time empty instead of
                                ' dropping the event.
                                row("Time") = CDate(cTime)
                            Catch ex4 As Exception
                            End Try
                            row("Detail") = ""
                            row("User") = ""

                            ' Maps event levels to the LogType codes used by the icons and the
                            ' type filter: level 2 to 1, 3 to 2 and 4 to 4; any other level, level
                            ' 1 included, becomes 0.
                            Select Case [cType]
                                Case 2
                                    row("LogType") = 1
                                Case 3
                                    row("LogType") = 2
                                Case 4
                                    row("LogType") = 4
                                Case Else
                                    row("LogType") = 0
                            End Select
                            ' Every converted event gets the area "Data", so they all end up under
                            ' one area item below.
                            row("EntryType") = "Data"

                            row("Source") = cSrc
                            row("Protocol") = cProto
                            addRowText(cMsg, row)

                            t.Rows.Add(row)
                            i += 1
                        Catch exE As Exception
                            ' Failed events are counted. The eleventh failure shows one message
                            ' and clears importedXml, so later failures stay silent and the
                            ' converted data is not written.
                            currCnt += 1
                            If currCnt > 10 Then
                                If importedXml = True Then
                                    importedXml = False
                                    msgboxComm(exE, "Error Read Events !")
                                End If
                            End If
                        End Try

                    Next

                End If
            Catch ex As Exception

                ' A failure outside the per-event catch discards any partial rows and leaves an
                ' empty table.
                Try
                    importedXml = False
                    t = addConnTable(ds, False)
                    ds.Tables("LogDateiTable").Rows.Clear()

                Catch exa As Exception

                End Try

            End Try


            Try
                ' The temporary ".xml" copy is removed whatever the outcome.
                If System.IO.File.Exists(FileName & ".xml") Then
                    System.IO.File.Delete(FileName & ".xml")
                End If
            Catch exm As Exception
            End Try

            setGrid()
            ' Switches to import mode only after the grid is bound to the new view.
            initEntryType(False)

            If importedXml Then
                If dsv.Count > 0 Then
                    ' Set Id
                    For i = 0 To dsv.Count - 1
                        dsv(i).Item("Nr") = i + 1
                    Next
                End If
                ' An .xml source gets a sibling .ev file with the same base name; a file with any
                ' other extension is overwritten in place in DataSet format.
                If System.IO.Path.GetExtension(FileName).ToUpper = ".XML" Then
                    FileName = System.IO.Path.GetDirectoryName(FileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(FileName) & ".ev"
                End If
                ds.WriteXml(FileName)

            End If

            ' Rebuilds the area menu from the imported rows; "-System-" rows take their Source as
            ' area, so each such source becomes its own area.
            For Each rx As DataRow In ds.Tables("LogDateiTable").Rows
                Try
                    entry = rx("EntryType")
                    source = rx("Source")
                    If entry = "-System-" Then
                        entry = source
                        rx("EntryType") = source
                    End If

                    If Not Me.mnuBereich.DropDownItems.ContainsKey(entry) Then
                        Dim i1 = Me.mnuBereich.DropDownItems.Add(entry)
                        i1.Name = entry

                        Dim area As String = entry
                        ' The default check depends on the first four letters, upper-cased.
                        ' "Application Error" gives "APPL" and starts checked; a "WIND" name is
                        ' checked only if it starts with "Windows Error"; a "MICR" name is checked
                        ' only if it contains BOOT, POWER or WINLOGON. "Data" has just four
                        ' letters, stays "Data", matches no case and starts unchecked.
                        If entry.Length > 4 Then area = entry.Substring(0, 4).ToUpper
                        Select Case area
                            Case "VBRU", "PROJ", "PROG", "APPL", "TWIN"
                                i1.Tag = "1"
                                i1.Image = iml.Images("ok")
                            Case "WIND"
                                If entry.ToUpper.StartsWith("WINDOWS ERROR") Then
                                    i1.Tag = "1"
                                    i1.Image = iml.Images("ok")
                                Else
                                    i1.Tag = "0"
                                    i1.Image = Nothing
                                End If
                            Case "MICR"
                                If entry.ToUpper.Contains("BOOT") Or entry.ToUpper.Contains("POWER") Or entry.ToUpper.Contains("WINLOGON") Then
                                    i1.Tag = "1"
                                    i1.Image = iml.Images("ok")
                                Else
                                    i1.Tag = "0"
                                    i1.Image = Nothing
                                End If
                            Case Else
                                i1.Tag = "0"
                                i1.Image = Nothing
                        End Select
                    End If
                Catch ex5 As Exception
                    msgboxComm("Error import Area : " & entry & vbCrLf & ex5.ToString, True)
                End Try
            Next

            ' Applies the filter; since initEntryType checked "All", the default area checks only
            ' take effect once the user turns "All" off.
            setFilter()


        Catch exx As Exception

        End Try


        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Try
            fListErrors.Show()
        Catch ex As Exception
        End Try
        Try
            ' Switching TopMost on and off brings the window to the front without keeping it above
            ' other windows.
            fListErrors.TopMost = True
            fListErrors.TopMost = False
        Catch ex As Exception
        End Try
        Try
            fListErrors.Focus()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Toggles "All" for types, reapplies the filter and marks the parent menu when "All" is off.
    ''' </summary>
    Private Sub mnuTypfilterAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTypfilterAll.Click
        Try
            toggleItem(sender)
            setFilter()
        Catch ex As Exception
        End Try
        Try
            Dim ch As Boolean = mnuTypfilterAll.Tag
            Dim b As ToolStripItem

            b = mnuTypfilter
            If Not ch Then
                b.Image = iml.Images("OK")
                b.Tag = "1"
            Else
                b.Image = Nothing
                b.Tag = "0"
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Flips an item's check state between Tag "1" with the OK image and Tag "0" with none; every
    ''' toggle menu in this form uses this pair as its checked state.
    ''' </summary>
    Private Sub toggleItem(ByVal t As ToolStripItem)
        Try
            Dim b As Boolean

            b = t.Tag
            b = Not b

            If b Then
                t.Image = iml.Images("OK")
                t.Tag = "1"
            Else
                t.Image = Nothing
                t.Tag = "0"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Type filters work on the view, so they apply at once in both modes.
    ''' </summary>
    Private Sub mnuTypfilterInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTypfilterInfo.Click
        Try
            toggleItem(sender)
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuTypfilterWarn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTypfilterWarn.Click
        Try
            toggleItem(sender)
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuTypfilterError_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTypfilterError.Click
        Try
            toggleItem(sender)
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuSuccessAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSuccessAudit.Click
        Try
            toggleItem(sender)
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuFailureAudit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFailureAudit.Click
        Try
            toggleItem(sender)
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Toggles a protocol item and marks the parent when "All" is off; in live mode the change
    ''' waits for Refresh, in import mode the filter is reapplied now.
    ''' </summary>
    Private Sub mnuProtokoll_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuProtokoll.DropDownItemClicked
        Try
            toggleItem(e.ClickedItem)
        Catch ex As Exception
        End Try

        Try
            Dim i As ToolStripItem = Nothing
            Dim ch As Boolean
            i = mnuProtokoll.DropDownItems("All")
            ch = i.Tag
            i = mnuProtokoll
            If ch Then
                mnuProtokoll.Image = Nothing
            Else
                mnuProtokoll.Image = iml.Images("OK")

            End If
        Catch ex As Exception
        End Try


        Try
            If Not isImport Then
                mnuRefresh.BackColor = Color.Red
            Else
                setFilter()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes the double-clicked cell current, then shows its row's full text.
    ''' </summary>
    Private Sub grid_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grid.CellMouseDoubleClick
        Try
            grid.CurrentCell = grid(e.ColumnIndex, e.RowIndex)
        Catch ex As Exception
        End Try
        Try
            showMessage()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the global reference, so code that checks fListErrors sees that no list window is
    ''' open.
    ''' </summary>
    Private Sub frmListErrors_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            fListErrors = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the whole DataSet, not only the filtered rows, to an .ev file whose default name is
    ''' the current time stamp; importEV reads that format directly.
    ''' </summary>
    Private Sub mnuExportSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportSelection.Click

        Dim d As String = "c:\EventExports"
        Try
            If Not System.IO.Directory.Exists(d) Then
                System.IO.Directory.CreateDirectory(d)
            End If
        Catch ex As Exception
        End Try
        Try
            Dim dlgOpen As New SaveFileDialog
            Dim res As System.Windows.Forms.DialogResult

            dlgOpen.DefaultExt = "ev"
            dlgOpen.Filter = "*.ev|*.ev"
            dlgOpen.CheckPathExists = True
            dlgOpen.CheckFileExists = False
            dlgOpen.InitialDirectory = d
            ' The default name is a sortable time stamp, so repeated exports do not collide within
            ' the same second's precision.
            dlgOpen.FileName = Format(Now, "yyyyMMdd-HHmmss") & ".ev"
            res = dlgOpen.ShowDialog()
            If res = Windows.Forms.DialogResult.OK Then
                ds.WriteXml(dlgOpen.FileName)
                Try
                    msgboxComm("   Export Events: " & dlgOpen.FileName, False)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The logs are exported first and deleted only when the export was written; the list is
    ''' reloaded afterwards.
    ''' </summary>
    Private Sub mnuDeleteAllEvents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteAllEvents.Click
        Dim d As String = "c:\EventExports"
        Try
            If Not System.IO.Directory.Exists(d) Then
                System.IO.Directory.CreateDirectory(d)
            End If
        Catch ex As Exception
        End Try

        Try
            If exportEvents() Then deleteAllEvents()
        Catch ex As Exception
        End Try
        Try
            ' The reload runs whether or not the export and the delete succeeded.
            refreshIt()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Toggles marking and takes the current row's Nr as the mark; with no current row the mark
    ''' becomes 0.
    ''' </summary>
    Private Sub mnuScrollToSelectionOnOff_Click(sender As Object, e As EventArgs) Handles mnuScrollToSelectionOnOff.Click
        Try
            mnuScrollToSelectionOnOff.Checked = Not mnuScrollToSelectionOnOff.Checked
            If mnuScrollToSelectionOnOff.Checked Then
                mnuScrollToSelectionOnOff.Image = iml.Images("OK")
            Else
                mnuScrollToSelectionOnOff.Image = Nothing
            End If
            currendId = grid("Nr", grid.CurrentRow.Index).Value
        Catch ex As Exception
            currendId = 0
        End Try
        Try
            showCaption()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The caption shows the total row count, the filtered count when the view holds fewer rows,
    ''' and the marked Nr while marking is on.
    ''' </summary>
    Private Sub showCaption()
        Try
            Text = t.Rows.Count & "  Events!    "
            If Not t.Rows.Count = dsv.Count Then
                Text &= dsv.Count & " filtered!  "
            End If
            If mnuScrollToSelectionOnOff.Checked Then
                Text &= " Selected Nr " & currendId
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the caption current while scrolling.
    ''' </summary>
    Private Sub grid_Scroll(sender As Object, e As ScrollEventArgs) Handles grid.Scroll
        Try
            showCaption()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, deletes every row the view currently shows, so the active filter decides
    ''' what is removed; the filter is then reapplied.
    ''' </summary>
    Private Sub mnuDeleteCurrendViewedRows_Click(sender As Object, e As EventArgs) Handles mnuDeleteCurrendViewedRows.Click
        Dim Result As MsgBoxResult
        Dim r As DataRowView
        Try
            Result = MsgBox("Delete all " & dsv.Count & " records?", MsgBoxStyle.OkCancel)
            If Result = MsgBoxResult.Ok Then
                For Each r In dsv
                    r.Delete()
                Next

                setFilter()
                showCaption()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scrolls to the mark, taking it from the current row first if marking was off. The first pass
    ''' accepts the first row whose Nr is at least the mark and less than 10 above it; otherwise the
    ''' text filter is cleared and the search repeats without that limit. With mark 120 and visible
    ''' rows 118 then 126, the grid jumps to 126; with 118 then 135, the filter is cleared and 120
    ''' is found.
    ''' </summary>
    Private Sub mnuGoToMark_Click(sender As Object, e As EventArgs) Handles mnuGoToMark.Click
        Dim found As Boolean = False
        Try
            If Not mnuScrollToSelectionOnOff.Checked Then
                mnuScrollToSelectionOnOff.Checked = True
                mnuScrollToSelectionOnOff.Image = iml.Images("OK")
                currendId = grid("Nr", grid.CurrentRow.Index).Value
            End If
        Catch ex As Exception
            currendId = 0
        End Try
        Try
            If mnuScrollToSelectionOnOff.Checked Then
                For Each r As DataGridViewRow In grid.Rows
                    ' Rows run in ascending Nr while the grid keeps the newest-first order, so the
                    ' first match is the marked row or the nearest visible row after it.
                    If r.Cells("Nr").Value >= currendId Then
                        If (r.Cells("Nr").Value - currendId) < 10 Then
                            grid.ClearSelection()
                            grid.FirstDisplayedScrollingRowIndex = r.Index
                            r.Selected = True
                            found = True
                        End If
                        ' The loop stops at the first match even when it is too far away, leaving
                        ' found False.
                        Exit For
                    End If
                Next
                If Not found Then
                    mnuFilter.Text = ""
                    setFilter()
                    For Each r As DataGridViewRow In grid.Rows
                        If r.Cells("Nr").Value >= currendId Then
                            grid.ClearSelection()
                            grid.FirstDisplayedScrollingRowIndex = r.Index
                            r.Selected = True
                            found = True
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            currendId = 0
        End Try

        Try
            showCaption()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the mark to the current row unconditionally, replacing any earlier mark.
    ''' </summary>
    Private Sub mnuSetSel_Click(sender As Object, e As EventArgs) Handles mnuSetSel.Click
        Try
            mnuScrollToSelectionOnOff.Checked = True
            mnuScrollToSelectionOnOff.Image = iml.Images("OK")
            currendId = grid("Nr", grid.CurrentRow.Index).Value
        Catch ex As Exception
            currendId = 0
        End Try
        Try
            showCaption()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the text filter, then scrolls to the mark, taking it from the current row if marking
    ''' was off; here the first row at or past the mark is used with no distance limit.
    ''' </summary>
    Private Sub mnuDelFilterScrollToMark_Click(sender As Object, e As EventArgs) Handles mnuDelFilterScrollToMark.Click
        Try
            mnuFilter.Text = ""
            setFilter()
        Catch ex As Exception
        End Try
        Try
            If Not mnuScrollToSelectionOnOff.Checked Then
                mnuScrollToSelectionOnOff.Checked = True
                mnuScrollToSelectionOnOff.Image = iml.Images("OK")
                currendId = grid("Nr", grid.CurrentRow.Index).Value
            End If
        Catch ex As Exception
            currendId = 0
        End Try
        Try
            If mnuScrollToSelectionOnOff.Checked Then
                For Each r As DataGridViewRow In grid.Rows
                    If r.Cells("Nr").Value >= currendId Then
                        grid.ClearSelection()
                        grid.FirstDisplayedScrollingRowIndex = r.Index
                        r.Selected = True

                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            currendId = 0
        End Try
        Try
            showCaption()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes the mark from the current row before clearing the text filter, so the same row stays
    ''' in sight once the filter is gone.
    ''' </summary>
    Private Sub mnuSetSelDelFilter_Click(sender As Object, e As EventArgs) Handles mnuSetSelDelFilter.Click
        Try
            mnuScrollToSelectionOnOff.Checked = True
            mnuScrollToSelectionOnOff.Image = iml.Images("OK")
            currendId = grid("Nr", grid.CurrentRow.Index).Value
        Catch ex As Exception
            currendId = 0
        End Try
        Try
            mnuFilter.Text = ""
            setFilter()
        Catch ex As Exception
        End Try
        Try
            For Each r As DataGridViewRow In grid.Rows
                If r.Cells("Nr").Value >= currendId Then
                    grid.ClearSelection()
                    grid.FirstDisplayedScrollingRowIndex = r.Index
                    r.Selected = True

                    Exit For
                End If
            Next
        Catch ex As Exception
            currendId = 0
        End Try
        Try
            showCaption()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the marked Nr in the Selection menu text each time the context menu opens.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Try
            mnuSelection.Text = "Selection (" & CStr(currendId) & ")"
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies to the clipboard the same time, source, message and detail text that showMessage
    ''' displays, built with the same per-part Try blocks.
    ''' </summary>
    Private Sub mnuCopy_Click(sender As Object, e As EventArgs) Handles mnuCopy.Click
        Try
            Dim m As String = ""
            Try
                m = grid("Time", grid.CurrentRow.Index).Value.ToString
                m &= "   " & grid("Source", grid.CurrentRow.Index).Value.ToString
            Catch ex As Exception
            End Try
            Try
                m &= vbCrLf
                m &= grid("Message", grid.CurrentRow.Index).Value.ToString
            Catch ex As Exception
            End Try
            Try
                m &= vbCrLf
                m &= grid("Detail", grid.CurrentRow.Index).Value.ToString
            Catch ex As Exception
            End Try

            Clipboard.SetText(m)
        Catch ex As Exception
        End Try
    End Sub

End Class
