' Loads one day's production log data into datasets, maps chart points back to message rows for
' tooltips, keeps grid scroll positions across refreshes, and moves the date picker between stored
' message dates. The constructor prepares the date, the background worker, the progress range, the
' grid and chart, and the menu choice, each step in its own Try so that one failure does not stop
' the later ones. insAllSelects fills the user, shift, machine and area collections from the day's
' distinct rows, and insAllPlcMsg fills the "Meldungen" table of dsAnz and totals its Duration
' into wzb. getCurrendRow has to run before a grid refresh and setCurrendGrdRow after it, because
' colRow keeps positions keyed by DataMember and each restore consumes its entry. The chart mouse
' handlers depend on arrMsg holding one entry per point of the first series, in point order.
Imports ProjNetMain.projNet
Imports ADODB
Imports DAO
Imports C1.C1Excel
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Chart
Imports System.ComponentModel ' zur Nutzung des BackgroundWorkers
Partial Friend Class frmBDAStart
    Inherits System.Windows.Forms.Form

    '*********************************************************************************************************
    ' Declaration Level
    '*********************************************************************************************************
    Dim flagNewDB As Boolean = False                    ' zum Voraushohlen der neuen DB (! noch nicht verwendet !)
    ' Arraylists für die Infos im Chart
    Dim arrAutom As New ArrayList()
    Dim arrFault As New ArrayList()
    Dim arrStop As New ArrayList()
    Dim arrs3 As New ArrayList()
    Dim arrs4 As New ArrayList()
    Dim arrd As New ArrayList()
    ' ArrayList für die erste übereinstimmende MsgId aus der Tabele Meldungen  in Charts
    Dim arrMsg As New ArrayList()
    ' Collection für Rowbewegungen
    Dim colRow As New Collection()
    ' die Dauer der Fertigung
    Dim fertigungsdauer As Integer = 0
    Dim prgValue As Integer = 0                         ' progress
    Dim dtIsOpen As Boolean = False                     ' zu Kontrolle obwohl Zugriff noch nicht genutzt

    '*********************************************************************************************************
    ' Constructor
    '*********************************************************************************************************
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        'vorhandene Collectionen initialisieren
        Try
            ' Only Year, Month and Day of aktDate go into the queries below, so the time part
            ' taken from Now does not affect any result.
            aktDate = Now()
        Catch ex As Exception
        End Try
        ' the BackGround Worker Kontrolls initialisieren
        Try
            ' BackgroundWorker throws InvalidOperationException on CancelAsync or ReportProgress
            ' unless these two flags are set, so they must be true before the worker is started.
            work.WorkerSupportsCancellation = True
            work.WorkerReportsProgress = True
        Catch ex As Exception
        End Try
        ' the Progress Bar 
        Try
            ' Value is zeroed before Maximum is set, so the value stays inside the 0 to 15 range
            ' whatever the earlier state was.
            prg.Value = 0
            prg.Maximum = 15
        Catch ex As Exception
        End Try

        ' Fertigungsdauer löschen und Grid / Chart initialisieren
        Try
            ' setFixProperties and InitChart share this Try, so an exception in setFixProperties
            ' also skips InitChart and leaves the chart unprepared.
            fertigungsdauer = 0
            setFixProperties()
            InitChart()
        Catch ex As Exception
        End Try

        ' die Menüwahl einlesen, da später nicht mehr möglich
        ' keys Menue+1 = Allg .... 
        ' keys Menue+2 = Meld .... 
        ' keys Menue+3 = Prod .... 
        ' keys Menue+4 = ProdStat .... 
        ' keys Menue+5 = Tool .... 
        ' keys Menue+6 = ToolList .... 
        ' keys Menue+7 = PieceReadyList .... 
        Try
            readMenuWahl()
        Catch ex As Exception
        End Try

    End Sub
    '*********************************************************************************************************
    ' private Methods
    '*********************************************************************************************************
    Private Sub insAllSelects()
        ' im DBase die Query ausführen und alle Select ins Grid kopieren
        Dim aktName As String = ""
        ' The same variable holds whichever of the three dialect-specific filter queries is chosen
        ' below.
        Dim strQuery As String = ""


        ' Ermittlung der Daten für die verschiedenen Anzeigen
        Try
            ' New collections on every call, so values from a previously shown date never stay in
            ' the filter lists.
            colUser = New Collection()
            colShift = New Collection()
            colMaschine = New Collection()
            colArea = New Collection()
            ' Filterdaten holen für UserId, Area, Machine
            If flagSqlServer = True Then
                ' The date literal depends on the backend. With SQL Server and flagDT = 0 it is
                ' 'year/month/day', otherwise 'day.month.year', and the else branch uses the Jet
                ' form #year/month/day#. Parts are not zero-padded, so day 5 of month 3 gives
                ' .../3/5.
                If flagDT = 0 Then
                    strQuery = "Select UserName, ShiftNo, Machine, Area from productionLog Where MsgDate='" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day & "' Group By UserName, ShiftNo, Machine, Area "
                Else
                    strQuery = "Select UserName, ShiftNo, Machine, Area from productionLog Where MsgDate='" & aktDate.Day & "." & aktDate.Month & "." & aktDate.Year & "' Group By UserName, ShiftNo, Machine, Area "
                End If
            Else
                strQuery = "Select UserName, ShiftNo, Machine, Area from productionLog Where MsgDate=#" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day & "# Group By UserName, ShiftNo, Machine, Area "
            End If

            ' A new adapter is built on the shared connection conn for each call, so nothing from
            ' an earlier query text is reused.
            adapFilter = New OleDb.OleDbDataAdapter(strQuery, conn)
            ' Fill adds rows to an existing table of the same name, so the old "Heute" table is
            ' dropped first to keep only this day's rows.
            If dsFilter.Tables.Contains("Heute") Then dsFilter.Tables.Remove("Heute")
            adapFilter.Fill(dsFilter, "Heute")
            ' dsFilter wurde von der QueryFilter gefüllt, hier nun die Collections damit füllen
            For Each row In dsFilter.Tables("Heute").Rows
                ' This Try is per row. A DBNull in UserName, Machine or Area throws on the
                ' conversion to String and skips the remaining fields of that row only.
                Try
                    aktName = row("UserName")
                    If aktName <> "" Then
                        If colUser.Contains(aktName) = False Then
                            colUser.Add(aktName, aktName)
                        End If
                    End If
                    aktName = row("Machine")
                    If aktName <> "" Then
                        If colMaschine.Contains(aktName) = False Then
                            colMaschine.Add(aktName, aktName)
                        End If
                    End If
                    aktName = row("Area")
                    If aktName <> "" Then
                        If colArea.Contains(aktName) = False Then
                            colArea.Add(aktName, aktName)
                        End If
                    End If
                    ' die Schicht mit in die Collection aufnehmen. (wegen FehlendBeginnMeldung)
                    aktName = row("ShiftNo").ToString()
                    If aktName <> "" Then
                        If colShift.Contains(aktName) = False Then
                            colShift.Add(aktName, aktName)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next

            ' die Colleton mit den definierten Schichten füllen
            For Each aktName In colSchichtKonfig
                If colShift.Contains(aktName) = False Then
                    colShift.Add(aktName, aktName)
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Sub insAllPlcMsg()
        Dim strQuery As String = ""
        ' the PLCMsg
        Try
            ' Unchecked loads single entries with Duration > 0 in chronological order. Checked
            ' loads one row per Area, MsgText and MsgId with the summed Duration, ordered by
            ' MsgId.
            If Not mnuMeldungenSummiert.Checked Then
                ' aktWhere is appended as it stands, so it must already hold a complete condition
                ' valid for the active backend.
                strQuery = "Select * from productionLog Where Duration>0 and LogType='PLCMsg' and " & aktWhere
                strQuery = strQuery & " Order By MsgDate,MsgTime"
            Else
                strQuery = "Select Area, MsgText, MsgId, Sum(Duration) AS Duration From ProductionLog "
                strQuery = strQuery & " Where " & aktWhere
                strQuery = strQuery & " Group By Area, MsgText, MsgId, LogType "
                ' HAVING filters after the sum, so a message group drops out only when its total
                ' duration is 0. LogType is in the GROUP BY so that HAVING can test it.
                strQuery = strQuery & " HAVING ((((Sum(ProductionLog.Duration)) > 0)) and LogType='PLCMsg' )"
                strQuery = strQuery & " ORDER BY MsgId, Area;"
            End If
            adapMsg = New OleDb.OleDbDataAdapter(strQuery, conn)
            If dsAnz.Tables.Contains("Meldungen") Then dsAnz.Tables.Remove("Meldungen")
            adapMsg.Fill(dsAnz, "Meldungen")
        Catch ex As Exception
            ' The fallback runs when the main query fails, for example on an invalid aktWhere. It
            ' loads the current day's PLC messages with MsgId > 3, longest first, and only this
            ' path rebinds gMeld.
            Try
                If flagSqlServer = True Then
                    If flagDT = 0 Then
                        strQuery = "Select * from productionLog Where LogType='PLCMsg' AND MsgDate='" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day & "' and MsgId > 3 Order By Duration DESC"
                    Else
                        strQuery = "Select * from productionLog Where LogType='PLCMsg' AND MsgDate='" & aktDate.Day & "." & aktDate.Month & "." & aktDate.Year & "' and MsgId > 3 Order By Duration DESC"
                    End If
                Else
                    strQuery = "Select * from productionLog Where LogType='PLCMsg' AND MsgDate=#" & aktDate.Year & "/" & aktDate.Month & "/" & aktDate.Day & "# and MsgId > 3 Order By Duration DESC"
                End If

                ' The same dialect rules for date literals apply here as in insAllSelects.
                adapMsg = New OleDb.OleDbDataAdapter(strQuery, conn)
                If dsAnz.Tables.Contains("Meldungen") Then dsAnz.Tables.Remove("Meldungen")
                adapMsg.Fill(dsAnz, "Meldungen")

                gMeld.DataSource = dsAnz
                gMeld.DataMember = "Meldungen"
            Catch ex1 As Exception
                ' With flagErr at 0 the error is silent. Because "Meldungen" was removed before
                ' the failed Fill, the table may then be missing.
                If flagErr > 0 Then
                    app.msgBoxComm(ex1)
                End If

            End Try

        End Try

        ' If "Meldungen" is missing, reading its Rows throws, the outer Catch sets wzb to 0, and
        ' callers see no effective message time.
        Try
            ' die wirksume Zeit für Meldungen zusammenrechnen
            wzb = 0
            For Each row In dsAnz.Tables("Meldungen").Rows
                Try
                    ' A DBNull Duration throws on this conversion and that row is skipped. Rows
                    ' with 30, 45 and DBNull therefore give wzb = 75.
                    Dim sa As Integer = row("Duration")
                    wzb = wzb + sa
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception
            wzb = 0
        End Try

    End Sub

    ''' <summary>
    ''' Restores the FirstRow that getCurrendGrdRow saved under the grid's DataMember. A saved 0 is
    ''' not applied, and the entry is always removed, so each saved position is restored at most
    ''' once.
    ''' </summary>
    Private Sub setCurrendGrdRow(grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        ' grid Actualisieren und aktuelle Row wieder einsetllen
        Try
            Dim setRow As Integer = 0
            ' An unbound grid has an empty DataMember and so never has a stored entry. Two grids
            ' bound to the same DataMember share one slot in colRow.
            If grd.DataMember <> "" Then
                Try
                    If colRow.Contains(grd.DataMember) Then
                        setRow = colRow(grd.DataMember)
                        If setRow > 0 Then
                            grd.FirstRow = setRow
                        End If
                        colRow.Remove(grd.DataMember)
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Saves the grid's top visible row before a refresh so setCurrendGrdRow can scroll back to it
    ''' afterwards.
    ''' </summary>
    Private Sub getCurrendGrdRow(grd As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        ' Grid vor dem Actualisieren die aktuelle Row feststellen
        Try
            Dim getRow As Integer = 0
            getRow = grd.FirstRow

            If grd.DataMember <> "" Then

                ' Wenn new Collection eintragen
                Try
                    ' Collection cannot replace a keyed item, and Add with an existing key throws,
                    ' so the old entry is removed first and the newest position wins.
                    If colRow.Contains(grd.DataMember) Then
                        colRow.Remove(grd.DataMember)
                    End If
                    colRow.Add(getRow, grd.DataMember)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores positions for all six data grids. gAllg is not included, so its scroll position is
    ''' not kept across refreshes.
    ''' </summary>
    Private Sub getCurrendRow()
        ' Grid vor dem Actualisieren die aktuelle Row feststellen
        Try
            getCurrendGrdRow(gProdStat)
            getCurrendGrdRow(gMeld)
            getCurrendGrdRow(gPieceReady)
            getCurrendGrdRow(gProd)
            getCurrendGrdRow(gTool)
            getCurrendGrdRow(gToollist)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes each of the seven gRes objects that exists and then releases them all. An exception
    ''' in any close skips the remaining closes and every assignment to Nothing.
    ''' </summary>
    Private Sub delGridRes()
        ' Objekte killen
        Try
            If gResAllg IsNot Nothing Then gResAllg.close()
            If gResMeld IsNot Nothing Then gResMeld.close()
            If gResProd IsNot Nothing Then gResProd.close()
            If gResProdStat IsNot Nothing Then gResProdStat.close()
            If gResTool IsNot Nothing Then gResTool.close()
            If gResToolList IsNot Nothing Then gResToolList.close()
            If gResPieceReady IsNot Nothing Then gResPieceReady.close()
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
    '*********************************************************************************************************
    ' Event Properties
    '*********************************************************************************************************

    '*********************************************************************************************************
    ' Eventlevel GridDarstellung
    '*********************************************************************************************************

    '*********************************************************************************************************
    ' Eventlevel Chart
    '*********************************************************************************************************

    ' für die Mouse-Position im Chart die richtige tooltip-Info von vorhandener Meldung aus, Meldung dann merken
    ' im cahrt diese Info als Tooltip anzeigen
    Private Sub c1Chart1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles c1Chart1.MouseMove
        ' inx1 and inx2 receive the series and point index found under the cursor. opt is the
        ' third output of CoordToDataIndex.
        Dim inx1 As Integer
        Dim inx2 As Integer
        Dim opt As Integer = 0
        Dim inf As String = ""
        Try
            ' series0 is Nothing until the chart has been built, so moves over an empty chart do
            ' nothing.
            If series0 Is Nothing Then
                Exit Sub
            End If

            ' XandYCoord picks the nearest data point using both coordinates.
            c1Chart1.ChartGroups.Group0.CoordToDataIndex(e.X, e.Y, CoordinateFocusEnum.XandYCoord, inx1, inx2, opt)

            ' Only points of the first series (index 0) have tooltips. arrMsg turns the point
            ' index into the value formatToolTip uses to find the row in dsAnz, and an index
            ' outside arrMsg throws and leaves the tooltip empty.
            If (inx1 = 0 And inx2 >= 0) Then
                ' das passende Objekt (Meldung) holen für tooltip = bei gefundenem Meldung den Text anzeigen
                ' hier syncronisieren über ArrayListe, die die Zeilen der Grid n Ordnung speichert.
                Dim z As Integer = arrMsg(inx2)

                inf = formatToolTip(dsAnz, z)
                ' Tooltip für die Info setzen
            End If
        Catch ex As Exception
            inf = ""
        End Try
        Try
            ' The tooltip is set only when its text changes, because MouseMove fires for every
            ' pixel of movement.
            If inf <> C1SuperTooltip1.GetToolTip(Me.c1Chart1) Then
                C1SuperTooltip1.SetToolTip(Me.c1Chart1, inf)
            End If
            ' ShowAlways follows whether a point is under the cursor, so an empty tooltip is not
            ' kept on display.
            If inf <> "" Then
                C1SuperTooltip1.ShowAlways = True
            Else
                C1SuperTooltip1.ShowAlways = False
            End If
        Catch ex As Exception
        End Try


    End Sub

    '*********************************************************************************************************
    ' Eventlevel Contextmenu
    '*********************************************************************************************************
    Private Sub Scale11ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles Scale11ToolStripMenuItem.Click
        Try
            ' ScrollBar.Scale is the fraction of the X axis range shown at once. 1 shows the whole
            ' range, and smaller values zoom in.
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 1
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Scale12ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles Scale12ToolStripMenuItem.Click
        Try
            ' 0.2 shows a fifth of the X range.
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.2
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Scale15ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles Scale15ToolStripMenuItem.Click
        Try
            ' 0.5 shows half of the X range.
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.5
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Scale110ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles Scale110ToolStripMenuItem.Click
        Try
            ' 0.01 shows one hundredth of the X range.
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.01
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Scale120ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles Scale120ToolStripMenuItem.Click
        Try
            ' 0.05 shows one twentieth of the X range.
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.05
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Scale150ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles Scale150ToolStripMenuItem.Click
        Try
            ' 0.02 shows one fiftieth of the X range.
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.02
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Scale1100ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles Scale1100ToolStripMenuItem.Click
        Try
            ' 0.001 shows one thousandth of the X range, the strongest zoom in this menu.
            c1Chart1.ChartArea.AxisX.ScrollBar.Scale = 0.001
        Catch ex As Exception

        End Try
    End Sub

    '*********************************************************************************************************
    ' Eventlevel Chart
    '*********************************************************************************************************

    ' für die Maus -Click  Position im Chart die richtige tooltip-Info von vorhandener Meldung aus, Meldung dann merken
    ' im cahrt diese Info als Tooltip anzeigen
    Private Sub c1Chart1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles c1Chart1.MouseClick
        Dim inx1 As Integer
        Dim inx2 As Integer
        Dim opt As Integer = 0
        Dim inf As String = ""
        ' bei anderen Buttons als links , nur alte info als Tooltip anzeigen
        Try
            ' Right clicks return here, so the context menu with the scale items opens without
            ' showing a point tooltip.
            If e.Button <> Windows.Forms.MouseButtons.Left Then
                Exit Sub
            End If
            If series0 Is Nothing Then
                Exit Sub
            End If
            Try
                ' The point lookup is the same as in MouseMove, so a click and a hover over the
                ' same point give the same text.
                c1Chart1.ChartGroups.Group0.CoordToDataIndex(e.X, e.Y, CoordinateFocusEnum.XandYCoord, inx1, inx2, opt)

                If (inx1 = 0 And inx2 >= 0) Then
                    ' das passende Objekt (Meldung) holen für tooltip = bei gefundenem Meldung den Text anzeigen
                    ' hier syncronisieren über ArrayListe, die die Zeilen der Grid n Ordnung speichert.
                    Dim z As Integer = arrMsg(inx2)

                    inf = formatToolTip(dsAnz, z)

                    ' Tooltip für die Info setzen
                End If
            Catch ex As Exception
                inf = ""
            End Try
            ' A click beside any point shows nothing and leaves the current tooltip as it is.
            If inf = "" Then
                Exit Sub
            End If
            Try
                ' Shows the text at the click location for 20000 ms without changing the tooltip
                ' that MouseMove keeps.
                C1SuperTooltip1.Show(inf, Me.c1Chart1, e.Location, 20000)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Sub

    '*********************************************************************************************************
    ' Eventlevel Grid Allgemein
    '*********************************************************************************************************
    Private Sub gAllg_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gAllg.MouseClick
        ' hierdurch die jeweiligen Aktionen ausführen (SetzeDatum, NeuAbrufen etc.
        Try
            Dim col As Integer
            Dim row As Integer
            ' CellContaining returns a negative row for clicks on headers or on empty space below
            ' the data.
            gAllg.CellContaining(e.X, e.Y, row, col)
            If row < 0 Then Exit Sub
            ' Clicks while a cell is being edited are ignored so editing is not interrupted.
            If gAllg.EditActive = True Then
                Exit Sub
            End If
            gAllg.Row = row

            If col >= 0 And row >= 0 Then

                ' The row label is compared with localized resource text, so these actions work
                ' only while the grid labels come from the same app.resStr keys.
                If gAllg(row, "Bezeichnung") = app.resStr("Letzter Eintrag:") Then
                    dtDate.Value = aktMaxDate
                End If
                If gAllg(row, "Bezeichnung") = app.resStr("Erster Eintrag:") Then
                    dtDate.Value = aktMinDate
                End If
                ' A click on the date row reloads through the refresh menu item instead of calling
                ' the loading code directly.
                If gAllg(row, "Bezeichnung") = app.resStr("Datum:") Then
                    mnuRefresh.PerformClick()
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    '*********************************************************************************************************
    ' Eventlevel MouseWheel Chart -> ScrollVerhalten
    '*********************************************************************************************************
    ' bei MouseWheel den Chart scalieren (bei rauf  > 1 bei runter < 1 
    ' Scale Achse muss zw. 0.1 bis 1.0 sein
    Private Sub c1Chart1_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles c1Chart1.MouseWheel
        Dim s1 As String = ""
        Dim s2 As Integer = 0
        Dim s3 As Double = 0.0
        If series0 Is Nothing Then
            Exit Sub
        End If

        ' A Delta of 120, one common notch, changes Scale by 0.06. Scrolling up from 0.5 gives
        ' 0.56, and scrolling up stops once Scale has reached 1.
        Try
            ' aktualisieren
            If e.Delta > 0 Then
                If c1Chart1.ChartArea.AxisX.ScrollBar.Scale < 1.0 Then
                    c1Chart1.ChartArea.AxisX.ScrollBar.Scale += (e.Delta / 2000)
                End If
            End If
            If e.Delta < 0 Then
                ' A downward step that would take Scale to 0 or below is skipped. At 0.05 a notch
                ' of -120 would give -0.01, so the scale stays at 0.05.
                If c1Chart1.ChartArea.AxisX.ScrollBar.Scale + e.Delta / 2000 > 0 Then
                    c1Chart1.ChartArea.AxisX.ScrollBar.Scale += (e.Delta / 2000)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuMinDate_Click(sender As Object, e As System.EventArgs) Handles mnuMinDate.Click
        Try
            ' aktMinDate is the earliest stored entry date, the same value the "Erster Eintrag:"
            ' row of gAllg uses.
            dtDate.Value = aktMinDate
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPlusDate_Click(sender As Object, e As System.EventArgs) Handles mnuPlusDate.Click
        Try
            ' If the "MsgDate" table is missing, this line throws and the Catch leaves the date
            ' unchanged.
            If dsMsgDate.Tables("MsgDate").Rows.Count > 0 Then
                Dim aktDatum As Date = dtDate.Value
                Dim tabele As System.Data.DataTable = dsMsgDate.Tables("MsgDate")
                ' DataTable.Select uses # delimited date literals, so the Jet form is used here
                ' whatever the database backend is.
                Dim sql As String = "MsgDate>#" & aktDatum.Year & "/" & aktDatum.Month & "/" & aktDatum.Day & "#"

                ' hier den Datensatz suchen und als Nexte SQL Statement als Datum nehmen
                Dim aktRow As Data.DataRow() = tabele.Select(sql)

                ' Select without a sort returns matches in table order, so the first match is the
                ' next later date only while the MsgDate rows are stored in ascending order. With
                ' no later date the picker jumps to aktMaxDate.
                If aktRow.Count > 0 Then
                    dtDate.Value = DateTime.Parse(aktRow(0)("MsgDate").ToString)
                Else
                    dtDate.Value = aktMaxDate
                End If
            End If


        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuMinusDate_Click(sender As Object, e As System.EventArgs) Handles mnuMinusDate.Click
        Try
            If dsMsgDate.Tables("MsgDate").Rows.Count > 0 Then
                Dim aktDatum As Date = dtDate.Value
                Dim tabele As System.Data.DataTable = dsMsgDate.Tables("MsgDate")
                Dim sql As String = "MsgDate<#" & aktDatum.Year & "/" & aktDatum.Month & "/" & aktDatum.Day & "#"

                ' hier den Datensatz suchen und als Nexte SQL Statement als Datum nehmen
                Dim aktRow As Data.DataRow() = tabele.Select(sql)

                If aktRow.Count > 0 Then
                    ' The last earlier row is taken as the previous date, again on the assumption
                    ' of ascending table order. With no earlier date the picker falls back to
                    ' aktMinDate.
                    dtDate.Value = DateTime.Parse(aktRow(aktRow.Count - 1)("MsgDate").ToString)
                Else
                    dtDate.Value = aktMinDate
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub mnuMaxDate_Click(sender As Object, e As System.EventArgs) Handles mnuMaxDate.Click
        Try
            ' aktMaxDate is the latest stored entry date, the same value the "Letzter Eintrag:"
            ' row of gAllg uses.
            dtDate.Value = aktMaxDate
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPlusEintrag_Click(sender As Object, e As System.EventArgs) Handles mnuPlusEintrag.Click
        Try
            ' Forwards to mnuPlusDate so that both menu entries share one implementation of
            ' stepping forward.
            mnuPlusDate.PerformClick()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuMinusEintrag_Click(sender As Object, e As System.EventArgs) Handles mnuMinusEintrag.Click
        Try
            ' Forwards to mnuMinusDate so that both menu entries share one implementation of
            ' stepping back.
            mnuMinusDate.PerformClick()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuErsterEintrag_Click(sender As Object, e As System.EventArgs) Handles mnuErsterEintrag.Click
        Try
            ' Forwards to mnuMinDate, which jumps to the first stored date.
            mnuMinDate.PerformClick()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuLetzterEintrag_Click(sender As Object, e As System.EventArgs) Handles mnuLetzterEintrag.Click
        Try
            ' Forwards to mnuMaxDate, which jumps to the last stored date.
            mnuMaxDate.PerformClick()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPrintProduktionszeiten_Click(sender As Object, e As System.EventArgs) Handles mnuPrintProduktionszeiten.Click
        Try
            ' Prints the production statistics grid gProdStat, passing the date picker's displayed
            ' text and this form to printGrid.
            Call printGrid(dtDate.Text, gProdStat, Me)
        Catch ex As Exception
        End Try
    End Sub


End Class
