' Switches the main form's grid between read-only and editable display and sets up its columns for
' the active connection. editOnOff works out the effective edit state and updates both edit menu
' items. It then branches on the region of aktClsConn: SPSHand gets a fixed column layout whose
' indexes are stored on the clsConn object, while Maschdat and Maschkonst get owner-drawn edit
' columns. Both branches set a row filter on the table's DefaultView and redraw the grid. For MDB
' views it then locks or opens each column by user rights; other views go to hideDataEntrys, and
' showVisible(False) runs last. The menu and resource event handlers below feed into editOnOff,
' reInit or cellDataChanged.
Imports C1.Win.C1TrueDBGrid
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.

    'zeigt verbotene Felder und versteckt editierbare felder
    Private Sub editOnOff(ByVal onOff As Boolean, Optional ByVal cls As clsConn = Nothing)
        ' Every step sits in its own Try with an empty Catch, so a missing column or a null
        ' connection skips only that block and the rest still runs. The optional cls decides
        ' whether the grid is rebound later.
        Dim clm As C1DisplayColumn
        ' bo is the effective edit state used for everything below; it can differ from onOff.
        Dim bo As Boolean = onOff
        Dim row1 As Integer = 0
        Dim firstrow As Integer = 0
        Dim col As Integer = 0
        Dim leftcol As Integer = 0
        ' blV stays True only when the caller passed a connection. When cls is omitted it falls
        ' back to aktClsConn and blV becomes False, which turns off the Rebind and position
        ' restore in both region branches.
        Dim blV As Boolean = True
        Try
            If cls Is Nothing Then
                cls = aktClsConn
                blV = False
            End If
        Catch ex As Exception

        End Try
        Try
            ' Show-hidden-fields mode forces editing on. Example: onOff = False while
            ' mnuVisibleOnOff is checked gives bo = True, so the edit menu stays checked.
            If mnuVisibleOnOff.Checked Then bo = True
            mnuEditOnOff.Checked = bo
            If bo Then
                mnuEditOnOff.Image = getImageDef("checked", "")
                mnuPopUpEditOnOff.Image = getImageDef("checked", "")
            Else
                mnuEditOnOff.Image = getImageDef("unchecked", "")
                mnuPopUpEditOnOff.Image = getImageDef("unchecked", "")
            End If

        Catch ex As Exception

        End Try
        Try
            If Not aktClsConn Is Nothing Then
                ' The region is read from aktClsConn, not from cls. A passed cls is therefore set
                ' up according to the active connection's region. SPSFehler and SPSTexte do
                ' nothing here and are handled only in the section after this Select.
                Select Case aktClsConn.region
                    Case clsConnBuilder.enumRegion.SPSFehler

                    Case clsConnBuilder.enumRegion.SPSTexte

                    Case clsConnBuilder.enumRegion.SPSHand
                        Try
                            ' The grid stays disabled while its columns are reconfigured and is
                            ' enabled again before the rebind further down.
                            grid1.Enabled = False

                            grid1.FetchRowStyles = True
                            grid1.AllowUpdate = False
                            grid1.AllowColMove = False
                            grid1.Splits(0).DisplayColumns("Funktion").OwnerDraw = False
                            grid1.Splits(0).DisplayColumns("Funktion").FetchStyle = True
                            ' These three settings share one Try, so if the Bereich column is
                            ' missing, PlcVarName is not hidden either. PlcVarNameStat has its own
                            ' Try and is hidden anyway.
                            Try
                                grid1.Splits(0).DisplayColumns("Bereich").FetchStyle = False
                                grid1.Splits(0).DisplayColumns("Bereich").OwnerDraw = True
                                grid1.Splits(0).DisplayColumns("PlcVarName").Visible = False

                            Catch ex As Exception

                            End Try
                            Try
                                grid1.Splits(0).DisplayColumns("PlcVarNameStat").Visible = False
                            Catch ex As Exception

                            End Try

                            Try
                                grid1.Splits(0).DisplayColumns("Picture").Visible = False
                                grid1.Splits(0).DisplayColumns("IDAggregat").Visible = False
                                grid1.Splits(0).DisplayColumns("IDAggrHand").Visible = False
                                grid1.Splits(0).DisplayColumns("PictureStatusTrue").Visible = False
                                grid1.Splits(0).DisplayColumns("PictureStatusFalse").Visible = False
                                grid1.Splits(0).DisplayColumns("Besonderheit").Visible = False

                            Catch ex As Exception

                            End Try

                            Try
                                ' manualBackColor1 and manualBackColor2 are ARGB integers. The
                                ' first is also reused as the row divider colour below.
                                grid1.Styles("Normal").BackColor = System.Drawing.Color.FromArgb(manualBackColor1)
                                grid1.Styles("Normal").BackColor2 = System.Drawing.Color.FromArgb(manualBackColor2)
                            Catch ex As Exception

                            End Try

                            Try
                                ' The display-column index is stored on cls, so code holding the
                                ' connection can address Funktion by position rather than by name.
                                ' Primary key, RASTEND and Input are stored the same way below.
                                cls.colFunktion = grid1.Splits(0).DisplayColumns.IndexOf(grid1.Splits(0).DisplayColumns("Funktion"))
                                grid1.Splits(0).DisplayColumns("Funktion").Locked = True
                                grid1.Splits(0).DisplayColumns("Funktion").AllowFocus = True

                            Catch ex As Exception

                            End Try

                            Try
                                grid1.Splits(0).DisplayColumns("Bereich").Locked = True
                                grid1.Splits(0).DisplayColumns("Bereich").AllowFocus = True
                                ' Restricted merging combines neighbouring Bereich cells with
                                ' equal values. Together with centred alignment, each area appears
                                ' as one block.
                                grid1.Splits(0).DisplayColumns("Bereich").Merge = C1.Win.C1TrueDBGrid.ColumnMergeEnum.Restricted
                                grid1.Splits(0).DisplayColumns("Bereich").Style.HorizontalAlignment = AlignHorzEnum.Center

                            Catch ex As Exception

                            End Try

                            Try
                                cls.colPrimaryKey = grid1.Splits(0).DisplayColumns.IndexOf(grid1.Splits(0).DisplayColumns("Id"))
                                grid1.Splits(0).DisplayColumns("Id").Locked = True
                                grid1.Splits(0).DisplayColumns("Id").AllowFocus = True
                                grid1.Splits(0).DisplayColumns("Id").FetchStyle = True

                            Catch ex As Exception

                            End Try

                            Try
                                cls.colRastend = grid1.Splits(0).DisplayColumns.IndexOf(grid1.Splits(0).DisplayColumns("RASTEND"))
                                grid1.Splits(0).DisplayColumns("RASTEND").Locked = True
                                grid1.Splits(0).DisplayColumns("RASTEND").AllowFocus = True
                                grid1.Splits(0).DisplayColumns("RASTEND").FetchStyle = True
                                ' The RASTEND and Input headers show only an image from
                                ' fRefresh.imgHand, with no caption text.
                                grid1.Splits(0).DisplayColumns("RASTEND").HeadingStyle.ForegroundImage = fRefresh.imgHand.Images("Pfeil")
                                grid1.Splits(0).DisplayColumns("RASTEND").HeadingStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.PictureOnly

                            Catch ex As Exception

                            End Try
                            Try
                                cls.colInput = grid1.Splits(0).DisplayColumns.IndexOf(grid1.Splits(0).DisplayColumns("Input"))
                                grid1.Splits(0).DisplayColumns("Input").Locked = True
                                grid1.Splits(0).DisplayColumns("Input").AllowFocus = True
                                grid1.Splits(0).DisplayColumns("Input").FetchStyle = True
                                grid1.Splits(0).DisplayColumns("Input").HeadingStyle.ForegroundImage = fRefresh.imgHand.Images("Input.png")
                                grid1.Splits(0).DisplayColumns("Input").HeadingStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.PictureOnly
                                ' The Input column is shown only when the connection has input
                                ' enabled; the other settings of that column are applied in either
                                ' case.
                                grid1.Splits(0).DisplayColumns("Input").Visible = cls.input

                            Catch ex As Exception

                            End Try

                            Try
                                grid1.RowDivider.Color = System.Drawing.Color.FromArgb(manualBackColor1)
                                grid1.RowDivider.Style = LineStyleEnum.Raised
                            Catch ex As Exception

                            End Try
                            grid1.DataView = DataViewEnum.Normal
                        Catch ex As Exception

                        End Try
                        Try
                            Try
                                ' MDB tables filter on a Visible column only when it exists and
                                ' show-hidden mode is off. Other views filter on VisibleRights,
                                ' appending the text from getInFilterVal, so that text has to
                                ' begin with a comparison operator. Without either column, all
                                ' rows are shown. The same logic is repeated for the Maschdat
                                ' branch, and the two copies must be kept in step.
                                If cls.viewType = clsConn.enumViewType.MDB Then
                                    If Not cls.DbDataSet.Tables(cls.DBtable).Columns.Contains("Visible") Then
                                        cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                    Else
                                        If mnuVisibleOnOff.Checked Then
                                            cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                        Else
                                            cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = "Visible=True"
                                        End If
                                    End If
                                Else
                                    If cls.DbDataSet.Tables(cls.DBtable).Columns.Contains("VisibleRights") Then   'Visible Felder für Rights!
                                        If Not mnuVisibleOnOff.Checked Then

                                            cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = "VisibleRights " & getInFilterVal()
                                        Else

                                            cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                        End If

                                    Else    'wenn kein Visible Rights dann alle anzeigen!
                                        cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                            Try
                                grid1.Enabled = True
                                ' Rebind resets the grid position, so the current row, top row,
                                ' column and left column are saved first and restored afterwards.
                                ' Example: a user on row 40 with row 30 at the top still sees row
                                ' 40 with row 30 at the top after the rebind.
                                If blV Then

                                    row1 = grid1.Row
                                    firstrow = grid1.FirstRow
                                    col = grid1.Col
                                    leftcol = grid1.LeftCol
                                    grid1.Rebind(True)
                                    grid1.Row = row1
                                    grid1.FirstRow = firstrow
                                    grid1.Col = col
                                    grid1.LeftCol = leftcol
                                End If

                                ' Refresh runs even when no rebind took place, so style changes
                                ' still appear when cls was omitted.
                                grid1.Refresh()
                            Catch ex As Exception

                            End Try

                        Catch ex As Exception

                        End Try

                    ' Machine data and machine constants share one path. How the grid is set up
                    ' for editing depends on the connection's update type.
                    Case clsConnBuilder.enumRegion.Maschdat, clsConnBuilder.enumRegion.Maschkonst

                        Try
                            grid1.Enabled = False
                            ' Owner drawing and editability of the value columns are set only when
                            ' dropdowns are shown. Otherwise this block leaves those columns as
                            ' they are.
                            If flagDropdownShow Then

                                ' Value and Wert each make their single column focusable and lock
                                ' it when bo is False. Only Wert additionally fetches cell styles
                                ' per cell and switches on anchored cell tips.
                                Select Case cls.updateType
                                    Case clsConn.enumUpdateType.Value
                                        grid1.Splits(0).DisplayColumns("Value").OwnerDraw = True
                                        grid1.Splits(0).DisplayColumns("Value").AllowFocus = True
                                        grid1.Splits(0).DisplayColumns("Value").Locked = Not bo
                                    Case clsConn.enumUpdateType.Wert
                                        grid1.Splits(0).DisplayColumns("Wert").OwnerDraw = True
                                        grid1.Splits(0).DisplayColumns("Wert").AllowFocus = True
                                        grid1.Splits(0).DisplayColumns("Wert").Locked = Not bo
                                        grid1.Splits(0).DisplayColumns("Wert").FetchStyle = True
                                        grid1.CellTips = CellTipEnum.Anchored
                                    Case clsConn.enumUpdateType.Table
                                        Try
                                            ' The current value of the DropDown column is cast to
                                            ' a Collection of data-field names. Each display
                                            ' column whose DataField is a key in it is
                                            ' owner-drawn. If the value is not a Collection, the
                                            ' cast throws and no column changes.
                                            Dim col1 As Collection = CType(grid1.Columns("DropDown").Value, Collection)

                                            For Each dispCol As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid1.Splits(0).DisplayColumns
                                                If col1.Contains(dispCol.DataColumn.DataField) Then
                                                    dispCol.OwnerDraw = True
                                                End If
                                            Next
                                        Catch ex As Exception
                                        End Try
                                End Select
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' For dom views, a pending hideSplitter request collapses the main
                            ' splitter to 0 once and then clears itself. Later calls then restore
                            ' the stored splitMainDist.
                            If cls.viewType = clsConn.enumViewType.dom Then

                                If hideSplitter Then
                                    ' blockSplit is True only for the duration of the
                                    ' SplitterDistance assignment.
                                    blockSplit = True
                                    Me.SplitMain.SplitterDistance = 0
                                    blockSplit = False
                                    hideSplitter = False
                                    grid1.Focus()

                                Else
                                    Me.SplitMain.SplitterDistance = splitMainDist
                                End If
                            End If

                        Catch ex As Exception

                        End Try
                        ' Same filter rules as in the SPSHand branch: the Visible column for MDB
                        ' views, VisibleRights otherwise, and no filter while show-hidden mode is
                        ' checked.
                        Try
                            If cls.viewType = clsConn.enumViewType.MDB Then
                                If Not cls.DbDataSet.Tables(cls.DBtable).Columns.Contains("Visible") Then
                                    cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                Else
                                    If mnuVisibleOnOff.Checked Then
                                        cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                    Else
                                        cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = "Visible=True"
                                    End If
                                End If
                            Else
                                If cls.DbDataSet.Tables(cls.DBtable).Columns.Contains("VisibleRights") Then   'Visible Felder für Rights!
                                    If Not mnuVisibleOnOff.Checked Then

                                        cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = "VisibleRights " & getInFilterVal()
                                    Else

                                        cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                    End If

                                Else    'wenn kein Visible Rights dann alle anzeigen!
                                    cls.DbDataSet.Tables(cls.DBtable).DefaultView.RowFilter = ""
                                End If

                            End If

                        Catch ex As Exception

                        End Try

                        Try

                            grid1.Enabled = True
                            ' As in the SPSHand branch, the scroll and cursor position is kept
                            ' across the rebind, and only when cls was passed in.
                            If blV Then

                                row1 = grid1.Row
                                firstrow = grid1.FirstRow
                                col = grid1.Col
                                leftcol = grid1.LeftCol
                                grid1.Rebind(True)
                                grid1.Row = row1
                                grid1.FirstRow = firstrow
                                grid1.Col = col
                                grid1.LeftCol = leftcol
                            End If

                            grid1.Refresh()
                        Catch ex As Exception

                        End Try

                End Select
            End If
        Catch ex As Exception

        End Try
        Try
            ' The caption is cleared and lblSPS hidden for every region, including the SPS ones.
            ' If cls is Nothing, the viewType check throws, and AllowSort and hideDataEntrys are
            ' skipped.
            grid1.Caption = ""
            lblSPS.Visible = False
            If cls.viewType = clsConn.enumViewType.MDB Then
                Try
                    For Each clm In grid1.Splits(0).DisplayColumns
                        Select Case clm.DataColumn.DataField.ToUpper
                            ' The VISIBLE column is shown, editable and focusable only in
                            ' show-hidden mode; otherwise it is hidden and locked.
                            Case "VISIBLE"
                                clm.Visible = mnuVisibleOnOff.Checked
                                clm.Locked = Not mnuVisibleOnOff.Checked
                                clm.AllowFocus = mnuVisibleOnOff.Checked
                            Case Else
                                ' Every other column is locked first. Only visible columns can be
                                ' opened again below, so hidden columns always end up locked.
                                clm.Locked = True

                                If clm.Visible Then
                                    Select Case clm.DataColumn.DataField.ToUpper
                                        ' Name and key columns are never editable. In edit mode
                                        ' they can always take focus; in read mode they take focus
                                        ' only when getLockedUserRights does not lock them for the
                                        ' user.
                                        Case "BEZEICHNUNG", "ID", "IDENT"
                                            clm.Locked = True
                                            If Not bo Then
                                                clm.AllowFocus = Not cGridRes.getLockedUserRights(clm.DataColumn.DataField, True)
                                            Else
                                                clm.AllowFocus = True
                                            End If

                                        Case Else
                                            ' Columns locked by user rights keep the lock set
                                            ' above. Other columns are unlocked only when bo is
                                            ' True. AllowFocus is switched on when a column opens
                                            ' but never switched off here. Example: bo = False
                                            ' leaves Locked = True and the previous AllowFocus.
                                            If Not cGridRes.getLockedUserRights(clm.DataColumn.DataField, True) Then
                                                clm.Locked = Not bo
                                                If Not clm.Locked Then
                                                    clm.AllowFocus = True
                                                End If
                                            End If

                                    End Select

                                End If
                        End Select

                    Next
                    Try
                        ' After the loop, the naming columns of each region are forced locked and
                        ' unfocusable, overriding what the loop set. For SPSHand these are Bereich
                        ' and Funktion; for all other regions it is Bezeichnung.
                        Select Case aktClsConn.region
                            Case clsConnBuilder.enumRegion.SPSFehler, clsConnBuilder.enumRegion.SPSTexte
                                grid1.Splits(0).DisplayColumns("Bezeichnung").AllowFocus = False
                                grid1.Splits(0).DisplayColumns("Bezeichnung").Locked = True
                            Case clsConnBuilder.enumRegion.SPSHand
                                grid1.Splits(0).DisplayColumns("Bereich").AllowFocus = False
                                grid1.Splits(0).DisplayColumns("Bereich").Locked = True
                                grid1.Splits(0).DisplayColumns("Funktion").AllowFocus = False
                                grid1.Splits(0).DisplayColumns("Funktion").Locked = True
                            Case Else
                                grid1.Splits(0).DisplayColumns("Bezeichnung").AllowFocus = False
                                grid1.Splits(0).DisplayColumns("Bezeichnung").Locked = True
                        End Select
                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try
            Else
                ' Non-MDB views leave column locking to hideDataEntrys, which is given the
                ' connection and the effective edit state.
                hideDataEntrys(cls, bo)

            End If

            ' Sorting is switched off in every case, so the row order stays as bound, which the
            ' merged Bereich cells depend on.
            grid1.AllowSort = False
        Catch ex As Exception

        End Try
        Try
            ' showVisible(False) runs even when the earlier blocks failed.
            showVisible(False)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuEditOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
        Try
            ' Passes the inverse of the current check state. cls is omitted, so the grid is
            ' redrawn but not rebound.
            editOnOff(Not mnuEditOnOff.Checked)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cFormRes_refreshFormAfterEdit() Handles cFormRes.refreshFormAfterEdit
        Try
            ' Reinitialises the form after a form resource edit; the argument False is passed
            ' unchanged to reInit.
            reInit(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpEditOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopUpEditOnOff.Click
        Try
            ' Same toggle as the main menu item: it reads the main menu's check state, so both
            ' items stay in step.
            Call editOnOff(mnuEditOnOff.Checked = False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cGridRes_cellDataChanged() Handles cGridRes.cellDataChanged
        Try
            ' Forwards the grid resource's change notification to the form's own cellDataChanged
            ' routine.
            Call cellDataChanged()
        Catch ex As Exception

        End Try
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The designer components are released only on an explicit dispose. The base class is
            ' disposed in every case through Finally.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
