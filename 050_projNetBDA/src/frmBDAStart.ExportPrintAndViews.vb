' Backs the main form's export, print, view-grouping and auto-refresh menus, and fills the
' production and piece tables that the grids show. testNewBda reads the database schema to set
' newBDA and hasBars, which then shape the SQL built by showBarReady and showPieceReady. Those
' methods load their results into the shared dataset dsAnz under the names "Prod" and
' "PieceReady". The menu handlers and the timer do not reload data themselves; they raise
' flagRefresh from 0 and leave the recalculation to whatever reads that flag. writeMenuWahl and
' readMenuWahl keep the checked state of the view menus in the application settings and restore
' flagProdZahlen from it.
Imports System.Data.OleDb
Imports ADODB
Imports DAO
Imports C1.C1Excel

Imports C1.Win.C1TrueDBGrid
Imports ModCommonCode.Commoncode
Imports projProgUtilities.ProgUtilities

Partial Friend Class frmBDAStart
  Inherits Form


  ''' <summary>
  ''' Draws each Toollist cell itself. The cell text is parsed as an integer, shown through
  ''' formatTime, and the cell is filled red when the value is 900 or more (899 keeps the style
  ''' background; 900 turns red).
  ''' </summary>
  Private Sub gToollist_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gToollist.OwnerDrawCell
    Try

      Dim colDC As C1DisplayColumn = gToollist.Splits(0).DisplayColumns(e.Col)
      Dim strDruck As String = colDC.DataColumn.CellText(e.Row)
      ' Text that is not an integer throws here, before e.Handled is set, and the empty Catch
      ' swallows the exception.
      Dim value As Int32 = Convert.ToInt32(strDruck)
      Dim columnName As String = e.Column.DataColumn.DataField.ToUpper
      strDruck = formatTime(value)
      Dim brush As System.Drawing.Brush
      If value < 900 Then
        Dim bg As Color = e.Style.BackColor
        brush = New SolidBrush(bg)
        e.Graphics.FillRectangle(brush, e.CellRect)
        brush.Dispose()
      Else
        brush = New SolidBrush(Color.Red)
        e.Graphics.FillRectangle(brush, e.CellRect)
        brush.Dispose()
      End If
      brush = New SolidBrush(e.Style.ForeColor)

      ' The text is drawn after the fill so it stays visible on the red background, and the brush
      ' is disposed right after use.
      e.Graphics.DrawString(strDruck, colDC.Style.Font, brush, e.CellRect)
      brush.Dispose()
      e.Handled = True
    Catch exx As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Shows the export form with this form as owner, then pumps messages until that form hides
  ''' itself. The handler does not return before then, yet this form keeps repainting.
  ''' </summary>
  Private Sub mnuExportToMDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExportToMDB.Click
    Try
      fExport.setSource(aktmPath)

      fExport.Show(Me)
      Do Until Not fExport.Visible()
        Application.DoEvents()
      Loop
    Catch exx As Exception
      ' On any failure the export form is closed, so a half-open dialog does not stay behind.
      fExport.Close()
    End Try
  End Sub

  Private Sub mnuExportToExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles mnuExportToExcel.Click

    Try
      ' 1 = 1 evaluates to True, so the PieceReady table is loaded for the export even when
      ' another view is selected in the grid.
      showPieceReady(1 = 1)
    Catch ex As Exception

    End Try
    Try
      ' The date label passed to the export is "yyyy MM dd". For the current day "HH-mm" is
      ' appended, so two exports of today made at different times carry different labels.
      Dim showString As String = Format(DateTime.Parse(CStr(dtDate.Value)), "yyyy MM dd")
      If DateTime.Parse(CStr(dtDate.Value)).ToShortDateString = Now.ToShortDateString Then
        showString = Format(DateTime.Parse(CStr(dtDate.Value)), "yyyy MM dd HH-mm")
      End If
      ExportToExcelSheet(showString, gAllg, gProdStat, gProd, gMeld, gPieceReady, _
          c1Chart1, Me, True)
    Catch exx As Exception
      ' Resets the export state after a failed export before the error is shown.
      doExport = 0
      app.msgBoxComm(exx)
    End Try
    Try
      If Me.Visible Then
        ' Only a flag of 0 is raised to 1, so a pending refresh request with a higher value is not
        ' overwritten.
        If flagRefresh = 0 Then
          flagRefresh = 1
        End If
      End If
    Catch ex As Exception

    End Try
  End Sub

  Private Sub mnuPrintUebersicht_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintUebersicht.Click
    Try
      ' Prints the overview grid, labelled with the selected date.
      printGrid(CStr(dtDate.Value), gAllg, Me)
    Catch ex As Exception

    End Try

  End Sub

  Private Sub mnuPrintMeldungen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintMeldungen.Click
    Try
      printGrid(dtDate.Text, gMeld, Me)
    Catch ex As Exception

    End Try
  End Sub

  Private Sub mnuPrintProduktionszahlen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrintProduktionszahlen.Click
    Try

      ' flagProdZahlen decides which production grid is printed. A value that matches no Case
      ' prints nothing.
      Select Case flagProdZahlen

        Case "Teile"                                     'Teile(pieces)   
          printGrid(dtDate.Text, gProd, Me)

        Case "Toollist"                                  'Arbeitsgang(manufacturing sequence)   
          printGrid(dtDate.Text, gToollist, Me)

        Case "Tool"                                      'Wartung(maintenance)
          printGrid(dtDate.Text, gTool, Me)

        Case "PieceReady"                                'PieceReady(piece ready)
          printGrid(dtDate.Text, gPieceReady, Me)

      End Select

    Catch exx As Exception

    End Try
  End Sub

  ''' <summary>
  ''' One handler serves every grouping menu item of both views. It flips the item's check mark and
  ''' updates how it is shown; the data is only reloaded later, through flagRefresh.
  ''' </summary>
  Private Sub mnuGroupAnzeigen_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles mnuProdanzeigeGroup.Click, _
           mnuProdanzeigeGroupColor.Click, _
           mnuProdanzeigeGroupJob.Click, _
           mnuProdanzeigeGroupProfile.Click, _
           mnuTeileanzeigeGroup.Click, _
           mnuTeileanzeigeGroupColor.Click, _
           mnuTeileanzeigeGroupCommission.Click, _
           mnuTeileanzeigeGroupDesignation.Click, _
           mnuTeileanzeigeGroupJob.Click, _
           mnuTeileanzeigeGroupProfil.Click, _
           mnuProdanzeigeGroupTime.Click

    Try
      Dim tsm As ToolStripMenuItem = sender
      ' Toggles the check mark by assigning its negation.
      tsm.Checked = (tsm.Checked = False)
      showActivState(tsm)

      'aktualisiert wird natürlich nur, wenn es auch neu berechnet wird,
      'sonst nur in der Excel-Datei:
      If flagRefresh = 0 Then
        flagRefresh = 1
      End If
    Catch

    End Try
  End Sub

  ''' <summary>
  ''' Loads BarReady rows into dsAnz table "Prod", either raw or grouped by the checked menu
  ''' options. Grouping applies only when grouping is checked and testNewBda found the PieceReady
  ''' table. oldQ holds the SELECT part of the previous call and survives between calls.
  ''' </summary>
  Private Sub showBarReady()
    Static oldQ As String = ""

    Dim gruppField As String = ""
    Dim sql As String = ""

    Try
      If mnuProdanzeigeGroup.Checked = False Or newBDA = False Then
        sql = "Select * from BarReady "
      Else

        sql = "SELECT MsgDate,Min(MsgTime) as MsgTime, "

        ' The grouped query always groups by MsgDate first, so gruppField is never empty in this
        ' branch and each later column gets a leading comma.
        gruppField &= "MsgDate"
        If mnuProdanzeigeGroupJob.Checked Then
          ' Each optional column is written with a trailing comma so that the aggregate list can
          ' follow directly.
          sql &= "Job,"
          If gruppField <> "" Then gruppField &= ","
          gruppField &= "Job"
        End If
        If mnuProdanzeigeGroupProfile.Checked Then
          sql &= "ProfileName,"
          If gruppField <> "" Then gruppField &= ","
          gruppField &= "ProfileName"
        End If

        If mnuProdanzeigeGroupColor.Checked Then
          sql &= "Color,"
          If gruppField <> "" Then gruppField &= ","
          gruppField &= "Color"
        End If
        If mnuProdanzeigeGroupTime.Checked Then
          ' The hour column is written differently for the two engines: DatePart for SQL Server,
          ' Format for the other connection type.
          If flagSqlServer Then
            sql &= "DatePart(hh,MsgTime) AS Stunde,"
            If gruppField <> "" Then gruppField &= ","
            gruppField &= "DatePart(hh,MsgTime)"
          Else
            sql &= "Format([MsgTime],""hh"") AS Stunde,"
            If gruppField <> "" Then gruppField &= ","
            gruppField &= "Format([MsgTime],""hh"")"
          End If
        End If
        ' hasBars, set by testNewBda, chooses between summing a stored Bars column and counting
        ' BarNo rows. Only this branch also sums Duration.
        If hasBars Then
          sql &= "Sum(Bars) AS Bars, Sum(Pieces) AS Pieces, Sum(BarLength) AS BarLength, " &
              "Sum(PieceLength) AS PieceLength, Sum(RestLength) AS RestLength, " &
              "Sum(WasteLength) AS WasteLength, Sum(Duration) AS Duration, Sum(AutomaticDuration) AS AutomaticDuration, " &
              "Sum(FaultDuration) AS FaultDuration, Sum(StopDuration) AS StopDuration, " &
              "Sum(ReasonedDuration) AS ReasonedDuration, Sum(PauseDuration) AS PauseDuration " &
              "FROM BarReady "
        Else
          sql &= "Count(BarNo) AS Bars, Sum(Pieces) AS Pieces, Sum(BarLength) AS BarLength, " &
          "Sum(PieceLength) AS PieceLength, Sum(RestLength) AS RestLength, " &
          "Sum(WasteLength) AS WasteLength, " &
          "Sum(AutomaticDuration) AS AutomaticDuration, " &
          "Sum(FaultDuration) AS FaultDuration, Sum(StopDuration) AS StopDuration, " &
          "Sum(ReasonedDuration) AS ReasonedDuration, Sum(PauseDuration) AS PauseDuration " &
          "FROM BarReady "
        End If
      End If
      ' When the SELECT text differs from the last call, the previously held result gResProd is
      ' closed and released before the new query runs.
      If Not oldQ = sql Then
        If Not (gResProd Is Nothing) Then

          gResProd.close()
          gResProd = Nothing
        End If
        oldQ = sql
      End If

      ' aktWhere is appended in every case, so it must contain a valid condition. Example with Job
      ' and Color checked: "SELECT MsgDate,Min(MsgTime) as MsgTime, Job,Color,Sum(...) ... FROM
      ' BarReady Where <aktWhere> Group By MsgDate,Job,Color Order By MsgDate,Job,Color".
      sql = sql & " Where " & aktWhere
      If mnuProdanzeigeGroup.Checked = False Or newBDA = False Then
        sql &= " Order By MsgDate,MsgTime"
      Else
        If gruppField <> "" Then
          sql = sql & " Group By " & gruppField & " Order By " & gruppField
        End If
      End If
      adapProd = New OleDb.OleDbDataAdapter(sql, conn)

      ' The old "Prod" table is removed first, so Fill builds a fresh table with the current
      ' column set and does not merge into a table that has the columns of an earlier grouping.
      If dsAnz.Tables.Contains("Prod") Then dsAnz.Tables.Remove("Prod")
      adapProd.Fill(dsAnz, "Prod")

    Catch co As Exception
      ' The error text is stored in anzErr, and the message box shows the full SQL to help locate
      ' the failing statement.
      anzErr = co.ToString()
      app.msgBoxComm(co, "SQL Error BarReady :" & sql)
    End Try
  End Sub  'showBarReady

  ''' <summary>
  ''' Inspects the database schema and must run before showBarReady and showPieceReady, which read
  ''' newBDA and hasBars. Each check has its own Try block, so a failed lookup leaves only its own
  ''' flag False.
  ''' </summary>
  Public Sub testNewBda()
    Dim sch As DataTable
    Dim counter As Int16
    Try
      newBDA = False
      ' The table names are compared in upper case, so any spelling of PieceReady sets newBDA.
      sch = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
      For counter = 0 To sch.Rows.Count - 1
        If sch.Rows(counter)("TABLE_NAME").ToString.ToUpper = "PIECEREADY" Then
          newBDA = True
          Exit For
        End If
      Next
    Catch
    End Try
    Try
      hasBars = False
      ' The restriction array limits the column list to table BarReady; hasBars becomes True only
      ' if a column named BARS, in any case, exists there.
      sch = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "BarReady", Nothing})
      For counter = 0 To sch.Rows.Count - 1
        If sch.Rows(counter)("COLUMN_NAME").ToString.ToUpper = "BARS" Then
          hasBars = True
          Exit For
        End If
      Next
    Catch
    End Try

    Try
      ' Without the PieceReady table, the piece view and the production grouping menu are hidden.
      mnuProdanzeigeTeilezahlen.Visible = newBDA
      mnuProdanzeigeGroup.Visible = newBDA
    Catch
    End Try

  End Sub

  ''' <summary>
  ''' Loads PieceReady rows into dsAnz table "PieceReady", raw or grouped. It runs only when newBDA
  ''' is set, and only when the piece view is active or excel is True.
  ''' </summary>
  Private Sub showPieceReady(Optional ByVal excel As Boolean = False)
    Static oldQ As String = ""

    Dim gruppField As String = ""
    Dim sql As String = ""

    If Not newBDA Then Exit Sub

    'PieceReady(piece ready)
    If flagProdZahlen = "PieceReady" Or excel = True Then
      Try
        If Not mnuTeileanzeigeGroup.Checked Then
          sql = "Select * from PieceReady "
        Else
          sql = "SELECT "

          ' Job is the first optional column, so it needs no comma guard; the later columns add a
          ' comma only when gruppField already has content.
          If mnuTeileanzeigeGroupJob.Checked Then
            sql &= "Job AS Job,"
            gruppField &= "Job"
          End If
          If mnuTeileanzeigeGroupProfil.Checked Then
            sql &= "ProfileName AS ProfileName,"
            If gruppField <> "" Then gruppField &= ","
            gruppField &= "ProfileName"
          End If

          If mnuTeileanzeigeGroupColor.Checked Then
            sql &= "Color AS Color,"
            If gruppField <> "" Then gruppField &= ","
            gruppField &= "Color"
          End If

          If mnuTeileanzeigeGroupCommission.Checked Then
            sql &= "Commission AS Commission,"
            If gruppField <> "" Then gruppField &= ","
            gruppField &= "Commission"
          End If

          If mnuTeileanzeigeGroupDesignation.Checked Then
            sql &= "Designation AS Designation,"
            If gruppField <> "" Then gruppField &= ","
            gruppField &= "Designation"
          End If

          ' If grouping is checked but no column option is, the query selects only sums, and no
          ' Group By is appended further below.
          sql &= " Sum(Pieces) AS Pieces, Sum(PieceLength) AS PieceLength, " _
                                 & "Sum(AutomaticDuration) AS AutomaticDuration, Sum(FaultDuration) AS FaultDuration, " _
                                 & "Sum(StopDuration) AS StopDuration, Sum(ReasonedDuration) AS ReasonedDuration, Sum(PauseDuration) AS PauseDuration " _
           & "FROM(PieceReady)"
        End If
        ' As in showBarReady, a change in the SELECT text closes and releases the previously held
        ' gResPieceReady.
        If Not oldQ = sql Then
          If Not (gResPieceReady Is Nothing) Then

            gResPieceReady.close()
            gResPieceReady = Nothing
          End If
          oldQ = sql
        End If

        sql = sql & " Where " & aktWhere
        ' Ungrouped rows are sorted by time; grouped rows are sorted by the same columns they are
        ' grouped by.
        If Not mnuTeileanzeigeGroup.Checked Then
          sql &= " Order By MsgDate,MsgTime"
        Else
          If gruppField <> "" Then
            sql = sql & " Group By " & gruppField & " Order By " & gruppField
          End If
        End If
        adapPieceReady = New OleDb.OleDbDataAdapter(sql, conn)

        ' The old table is dropped so that the new query's columns replace it instead of merging
        ' into it.
        If dsAnz.Tables.Contains("PieceReady") Then dsAnz.Tables.Remove("PieceReady")
        adapPieceReady.Fill(dsAnz, "PieceReady")

      Catch co As Exception
        anzErr = co.ToString()
        ' Errors are always stored in anzErr, but they are shown only when flagErr is above 0, so
        ' a silent Excel export is not interrupted.
        If flagErr > 0 Then
          app.msgBoxComm(co)
        End If
      End Try
    End If

  End Sub  'showPieceReady

  Private Sub mnuEditFaultMsgTexte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditFaultMsgTexte.Click
    Try
      fEditUserReason.showUserReasons()
    Catch
    End Try

  End Sub

  ''' <summary>
  ''' Opens the maintenance chart only when flagMachineVersion is above 0.
  ''' </summary>
  Private Sub mnuWartung_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWartung.Click
    Try
      If flagMachineVersion > 0 Then
        fShowWartungChart.showWartung(True)
        Try
          app.showFrm(fShowWartungChart, "")
        Catch
        End Try
        ' A minimized chart is restored as maximized.
        If fShowWartungChart.WindowState = FormWindowState.Minimized Then
          fShowWartungChart.WindowState = FormWindowState.Maximized
        End If
        ' Setting TopMost on and then off brings the window to the front without leaving it pinned
        ' above other windows.
        fShowWartungChart.TopMost = True
        fShowWartungChart.TopMost = False

      End If
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Draws PieceReady cells itself. Non-string columns are parsed as integers, shown through
  ''' formatDuration, and filled red when negative. String columns keep value 0 and are therefore
  ''' never red.
  ''' </summary>
  Private Sub gPieceReady_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gPieceReady.OwnerDrawCell
    Try
      Dim value As Int32 = 0
      Dim colDC As C1DisplayColumn = gPieceReady.Splits(0).DisplayColumns(e.Col)
      Dim strDruck As String = colDC.DataColumn.CellText(e.Row)
      If Not (e.Column.DataColumn.DataType.Name = "String") Then
        ' Non-numeric text in a non-string column throws here and is swallowed before e.Handled is
        ' set.
        value = Convert.ToInt32(strDruck)
        strDruck = formatDuration(Convert.ToInt32(strDruck))
      End If

      Dim brush As System.Drawing.Brush
      Dim negativeValue As Int32 = 0
      ' 0 and positive values keep the style background; -1 already gets a red fill.
      If value >= negativeValue Then
        Dim bg As Color = e.Style.BackColor
        brush = New SolidBrush(bg)
        e.Graphics.FillRectangle(brush, e.CellRect)
        brush.Dispose()
      Else
        brush = New SolidBrush(Color.Red)
        e.Graphics.FillRectangle(brush, e.CellRect)
        brush.Dispose()
      End If
      brush = New SolidBrush(e.Style.ForeColor)

      e.Graphics.DrawString(strDruck, colDC.Style.Font, brush, e.CellRect)
      brush.Dispose()
      e.Handled = True
    Catch ex As Exception

    End Try

  End Sub


  ''' <summary>
  ''' Copies the check state of every view and grouping menu into the application settings and
  ''' writes them to disk. readMenuWahl restores the same set of properties.
  ''' </summary>
  Public Sub writeMenuWahl()
    Try
      Dim appSettings As My.MySettings
      appSettings = My.Settings
      '      Write the Setting to disk
      With appSettings

        .ViewGroupedProduction = mnuProdanzeigeGroup.Checked
        .ViewProductionGroupedByJob = mnuProdanzeigeGroupJob.Checked  'Production grouped by job
        .ViewProductionGroupedByProfile = mnuProdanzeigeGroupProfile.Checked  'Production grouped by profile
        .ViewProductionGroupedByColor = mnuProdanzeigeGroupColor.Checked   'Production grouped by color

        .ViewProductionGroupedByTime = mnuProdanzeigeGroupTime.Checked  'Produktion grouped by time
        .ViewGroupedPieces = mnuTeileanzeigeGroup.Checked  'teile grouped

        .ViewPiecesGroupedByJob = mnuTeileanzeigeGroupJob.Checked          '..by job
        .ViewPiecesGroupedByProfile = mnuTeileanzeigeGroupProfil.Checked   '..by profile
        .ViewPiecesGroupedByColor = mnuTeileanzeigeGroupColor.Checked      '..by color
        .ViewPiecesGroupedByCommission = mnuTeileanzeigeGroupCommission.Checked    '..by commission
        .ViewPiecesGroupedByDesignation = mnuTeileanzeigeGroupDesignation.Checked  '...by designation

        .ViewProductionCounts = mnuProdanzeigeProduktionszahlen.Checked         'view teile(pieces)
        .ViewPieceCounts = mnuProdanzeigeTeilezahlen.Checked      'view pieceready(piece ready)
        .ViewWordorderCounts = mnuProdanzeigeBearbeitungszahlen.Checked            'view toollist(word order)
        .ViewMaintenanceCounts = mnuProdanzeigeWartungszahlen.Checked       'view tool(maintenance)
        .ViewSummedMessages = mnuMeldungenSummiert.Checked

      End With
      appSettings = Nothing
      My.Settings.Save()

    Catch
    End Try
  End Sub


  ''' <summary>
  ''' Reloads the saved settings from disk, applies them to the menus, refreshes each item's display
  ''' and derives flagProdZahlen.
  ''' </summary>
  Public Sub readMenuWahl()
    Try
      Dim appSettings As My.MySettings
      My.Settings.Reload()
      'Read out the stored settings 
      appSettings = My.Settings

      With appSettings
        '        For MenuItems
        mnuProdanzeigeGroup.Checked = .ViewGroupedProduction
        mnuProdanzeigeGroupJob.Checked = .ViewProductionGroupedByJob
        mnuProdanzeigeGroupProfile.Checked = .ViewProductionGroupedByProfile
        mnuProdanzeigeGroupColor.Checked = .ViewProductionGroupedByColor
        mnuProdanzeigeGroupTime.Checked = .ViewProductionGroupedByTime
        mnuTeileanzeigeGroup.Checked = .ViewGroupedPieces
        mnuTeileanzeigeGroupJob.Checked = .ViewPiecesGroupedByJob
        mnuTeileanzeigeGroupProfil.Checked = .ViewPiecesGroupedByProfile
        mnuTeileanzeigeGroupColor.Checked = .ViewPiecesGroupedByColor
        mnuTeileanzeigeGroupCommission.Checked = .ViewPiecesGroupedByCommission
        mnuTeileanzeigeGroupDesignation.Checked = .ViewPiecesGroupedByDesignation

        mnuProdanzeigeProduktionszahlen.Checked = .ViewProductionCounts         'view production counts
        mnuProdanzeigeTeilezahlen.Checked = .ViewPieceCounts       'view pieceready counts
        mnuProdanzeigeBearbeitungszahlen.Checked = .ViewWordorderCounts     'view word order counts
        mnuProdanzeigeWartungszahlen.Checked = .ViewMaintenanceCounts      'view maintenance counts
        mnuMeldungenSummiert.Checked = .ViewSummedMessages


      End With
      appSettings = Nothing
    Catch
    End Try

    ' These calls run outside the Try blocks, so an exception in showActivState leaves this
    ' method.
    showActivState(mnuProdanzeigeGroup)        'Produktionszahlen angezeigt(view grouped production)(...)
    showActivState(mnuProdanzeigeGroupJob)         'nach job gruppiert(group by job)
    showActivState(mnuProdanzeigeGroupProfile)         'nach profile gruppiert(group by profile)
    showActivState(mnuProdanzeigeGroupColor)         'nach color gruppiert(group by color)
    showActivState(mnuProdanzeigeGroupTime)
    showActivState(mnuTeileanzeigeGroup)         'Produktionszahlen angezeigt(view grouped production)(...)
    showActivState(mnuTeileanzeigeGroupJob)         'nach job gruppiert(group by job)
    showActivState(mnuTeileanzeigeGroupProfil)         'nach profile gruppiert(group by profile)
    showActivState(mnuTeileanzeigeGroupColor)         'nach color gruppiert(group by color)

    showActivState(mnuTeileanzeigeGroupCommission)
    showActivState(mnuTeileanzeigeGroupDesignation)

    showActivState(mnuProdanzeigeProduktionszahlen)         'view production counts
    showActivState(mnuProdanzeigeTeilezahlen)       'view pieceready counts
    showActivState(mnuProdanzeigeBearbeitungszahlen)     'view word order counts
    showActivState(mnuProdanzeigeWartungszahlen)    'view maintenance counts
    showActivState(mnuMeldungenSummiert)

    ' The checks run in sequence and a later match overwrites an earlier one. If several views are
    ' checked, PieceReady wins, then Tool, then Toollist, then Teile. If none is checked,
    ' flagProdZahlen keeps its previous value.
    Try
      If mnuProdanzeigeProduktionszahlen.Checked Then flagProdZahlen = "Teile"
      If mnuProdanzeigeBearbeitungszahlen.Checked Then flagProdZahlen = "Toollist"
      If mnuProdanzeigeWartungszahlen.Checked Then flagProdZahlen = "Tool"
      If mnuProdanzeigeTeilezahlen.Checked Then flagProdZahlen = "PieceReady"
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Before the Print menu opens, the label of the production print item is set to the localized
  ''' "Print Tabelle" text followed by the caption of the active view. An unmatched flagProdZahlen
  ''' leaves the label unchanged.
  ''' </summary>
  Private Sub mnuPrint_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.DropDownOpened
    Try
      Dim str As String = "Print Tabelle"
      str = app.resStr(str)
      Select Case flagProdZahlen

        Case "Teile"                                     'Teile(pieces)   
          str &= " " & mnuProdanzeigeProduktionszahlen.Text
          mnuPrintProduktionszahlen.Text = str
        Case "Toollist"                                  'Arbeitsgang(manufacturing sequence)   
          str &= " " & mnuProdanzeigeBearbeitungszahlen.Text
          mnuPrintProduktionszahlen.Text = str
        Case "Tool"                                      'Wartung(maintenance)
          str &= " " & mnuProdanzeigeWartungszahlen.Text
          mnuPrintProduktionszahlen.Text = str
        Case "PieceReady"                                'PieceReady(piece ready)
          str &= " " & mnuProdanzeigeTeilezahlen.Text
          mnuPrintProduktionszahlen.Text = str
      End Select

    Catch
    End Try

  End Sub

  Private Sub mnuInsNewMachineFilename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsNewMachineFilename.Click
    Try
      insNewMachineFile()
      ' After a machine file is added, flagRefresh is set to 2 whatever its current value.
      flagRefresh = 2
    Catch ex As Exception
    End Try
  End Sub

  Private Sub mnuInsNewMachineConnectionstring_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInsNewMachineConnectionstring.Click
    Try
      insNewMachineConn()
      flagRefresh = 2
    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' After the editing form reports a change, a refresh is requested only if none is pending.
  ''' </summary>
  Private Sub fRes_refreshFormAfterEdit() Handles fRes.refreshFormAfterEdit
    Try
      If flagRefresh = 0 Then
        flagRefresh = 2
      End If
    Catch
    End Try
  End Sub


  'TimerAktDay:
  Private Sub TimerAktDay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerAktDay.Tick
    ' dat marks the start of the current refresh cycle. It is static, so it keeps its value
    ' between ticks.
    Static dat As Date = Now

    Try
      If Me.Visible Then

        ' A refreshZyklus of 0 turns the automatic refresh off; dat is kept at the current time.
        If refreshZyklus = 0 Then
          dat = Now
        Else
          Dim aktDay As String = Now.ToShortDateString
          Dim askDay As String = dtDate.Value.ToShortDateString
          ' The automatic refresh applies only while today's date is displayed and no refresh is
          ' already pending.
          If aktDay = askDay Then    ' gezeigt wird der aktuelle Tag,
            If flagRefresh = 0 Then
              Dim dif As UInt32 = DateDiff(DateInterval.Minute, dat, Now)
              ' The difference is in whole minutes and must exceed the cycle. With refreshZyklus 5
              ' and dat at 10:00, a tick at 10:05 gives 5 and does nothing, while 10:06 gives 6
              ' and sets flagRefresh to 1.
              If dif > refreshZyklus Then
                flagRefresh = 1  'nach Ablauf des Refresh-Zyklus wird allgemein neu berechnet
                dat = Now
              End If
            End If
          Else                'gezeigt wird nicht der akt tag,
            ' While another day is displayed, the cycle start keeps moving, so returning to today
            ' starts a full new cycle.
            dat = Now
          End If
        End If
      Else

      End If

    Catch exx As Exception
      ' A negative minute difference cannot be held in UInt32 and throws; this handler then
      ' restarts the cycle from now.
      dat = Now

    End Try
  End Sub
End Class 'frmBDAStart
