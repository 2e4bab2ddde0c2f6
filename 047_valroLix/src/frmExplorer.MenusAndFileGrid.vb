' Drives the file list of the explorer form: menu and grid event handlers, the grid's column
' setup, a free-text row filter, several row-selection helpers, owner-drawn file icons and a
' background file scan. File rows live in the DataTable dtFileList; the grid is bound to its
' DefaultView, so the RowFilter built in the FilterChange handler and the default sort apply to
' what the grid shows. initFileList must run before the filter and selection code, since they use
' dtFileList and the grid columns it sets up. The selection helpers raise flag_NoShowInfo while
' they change many rows, which the SelChange handler checks, and call setInfoText(-1) once at the
' end. The background worker fills the shared fileBgWorkerData object with file and directory
' infos and a State code that the completion handler finalises.
Imports System.IO
Imports C1.Win.C1TrueDBGrid
Imports projFIp.clsEncode
Imports ProjNetMain
Imports System.Text
Imports System.ComponentModel
Imports valroLix.frmExplorer.fileBgWorkData
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Friend Class frmExplorer
    Inherits System.Windows.Forms.Form

    Partial Public Class fileBgWorkData
        ''' <summary>
        ''' Folder the background scan reads; together with fileExt it must be set before the worker
        ''' starts, because DoWork passes both straight to the fileInfoDetect calls.
        ''' </summary>
        Public filePath As String
        Public fileExt As String
        Public Runs As Boolean
        ''' <summary>
        ''' Progress code written by the worker handlers: 2 once the total count is known and
        ''' loading starts, 3 after a run without exception, 5 when DoWork caught an exception.
        ''' </summary>
        Public State As Integer
        Public fileCount As Integer
        ''' <summary>
        ''' Total reported by GetLoadCountAll for filePath and fileExt, read before the file and
        ''' directory infos are fetched; fileCount is reset to 0 before each run.
        ''' </summary>
        Public fileCountMax As Integer
        Public storedMsgID As Integer
        ''' <summary>
        ''' Reset to an empty string at the start of each run, so the completion handler can treat
        ''' any non-empty text as a failure of that run.
        ''' </summary>
        Public errString As String
        ''' <summary>
        ''' Results of the scan; these and dirInfos stay as they were if an exception occurs before
        ''' their assignment in DoWork.
        ''' </summary>
        Public fileInfos As System.IO.FileInfo()
        Public dirInfos As System.IO.DirectoryInfo()

    End Class


    ''' <summary>
    ''' Keys into FormSettings.item: the source path, the target path and the switch that makes a
    ''' double-click copy instead of view.
    ''' </summary>
    Private Const FRMRES_FILESRCPATH As String = "SourcePath"
    Private Const FRMRES_FILETRGPATH As String = "TargetPath"
    Private Const FRMRES_COPYWITHDBLCLICK As String = "CopyWithDoubleClick"


    Private Sub mnuOptiToProd_Click(sender As Object, e As System.EventArgs) Handles mnuOptiToProd.Click
        writeToProduction("RO")
    End Sub

    Private Sub mnuDelete_Click(sender As Object, e As System.EventArgs) Handles mnuDelete.Click, cMnuDelete.Click
        deleteFile()
    End Sub

    Private Sub mnuSelectAll_Click(sender As Object, e As System.EventArgs) Handles mnuSelectAll.Click
        gridFileSelectDeselect(True)
    End Sub


    Private Sub mnuDeleteFilter_Click(sender As Object, e As System.EventArgs) Handles mnuDeleteFilter.Click, cMnuDeleteFilter.Click
        deleteTabFilter()
    End Sub

    Private Sub mnuDeselectAll_Click(sender As Object, e As System.EventArgs) Handles mnuDeselectAll.Click, cMnuDelelectAll.Click
        gridFileSelectDeselect(False)
    End Sub

    Private Sub mnuSetBasePath_Click(sender As Object, e As System.EventArgs) Handles mnuSetBasePath.Click
        Try
            ' The FUNC_START text holds a %s placeholder that is replaced by the function name
            ' before the question is shown.
            Dim sQuery As String = getResText(LOCAL_TEXTID.FUNC_START)
            sQuery = sQuery.Replace("%s", getResText(LOCAL_TEXTID.FN_SETSRCPATH))
            Try
                ' Only a Yes answer continues; any other dialog result, and any exception from the
                ' nested steps, ends the handler without a change or message.
                Select Case questionAndAnswer(cBase, sQuery, , getResText(LOCAL_TEXTID.GRIDNAME))
                    Case Windows.Forms.DialogResult.Yes

                        ' Browsing starts at aktSelAppPath; only when getFolderPath returns True
                        ' is aktSrcPath stored, announced and shown, so a cancelled dialog leaves
                        ' the saved setting untouched.
                        If getFolderPath(aktSelAppPath, aktSrcPath, getResText(LOCAL_TEXTID.GRIDNAME) & ": " & getResText(LOCAL_TEXTID.FN_SETSRCPATH)) Then
                            ' Storing under FRMRES_FILESRCPATH persists the choice in the form
                            ' settings under the same key used for the source path.
                            FormSettings.item(FRMRES_FILESRCPATH) = aktSrcPath
                            cBase.msgBoxComm(getResText(LOCAL_TEXTID.SETTINGSRCPATH) & " " & aktSrcPath, clsConnBuilder.enumLogEntry.None, EventLogEntryType.Information)
                            ShowDir(aktSrcPath, True)
                        End If
                    Case Else
                        'nothing
                End Select
            Catch ex As Exception
                'nothing
            End Try
        Catch ex As Exception
            'nothing
        End Try
    End Sub

    Private Sub mnuSetTargetPath_Click(sender As Object, e As System.EventArgs) Handles mnuSetTargetPath.Click
        Try
            Dim sQuery As String = getResText(LOCAL_TEXTID.FUNC_START)
            sQuery = sQuery.Replace("%s", getResText(LOCAL_TEXTID.FN_SETTRGPATH))
            Select Case questionAndAnswer(cBase, sQuery, , getResText(LOCAL_TEXTID.GRIDNAME))
                Case Windows.Forms.DialogResult.Yes
                    ' The Prod subfolder is created first so the folder dialog below always has an
                    ' existing start folder.
                    If Not Directory.Exists(aktSelAppPath & "\Prod") Then _
                Directory.CreateDirectory(aktSelAppPath & "\Prod")

                    ' Unlike the source path, a newly chosen target path is saved and reported but
                    ' not displayed in the grid.
                    If getFolderPath(aktSelAppPath & "\Prod", aktTrgPath, getResText(LOCAL_TEXTID.GRIDNAME) & ": " & getResText(LOCAL_TEXTID.FN_SETTRGPATH)) Then
                        FormSettings.item(FRMRES_FILETRGPATH) = aktTrgPath
                        cBase.msgBoxComm(getResText(LOCAL_TEXTID.SETTINGTRGPATH) & " " & aktTrgPath, clsConnBuilder.enumLogEntry.None, EventLogEntryType.Information)
                    End If
                Case Else
                    'nothing
            End Select
        Catch ex As Exception
            'nothing
        End Try
    End Sub

    Private Sub mnuShowFolders_Click(sender As Object, e As System.EventArgs) Handles mnuShowFolders.Click
        ' Menu check state and the folder panel stay in step: unchecked collapses Panel1, checked
        ' shows it.
        mnuShowFolders.Checked = Not mnuShowFolders.Checked
        SplitContainer1.Panel1Collapsed = Not mnuShowFolders.Checked
    End Sub

    Private Sub mnuFolderUp_Click(sender As Object, e As System.EventArgs) Handles mnuFolderUp.Click, lblBack.Click
        directoryUp()
    End Sub

    Private Sub mnuRefresh_Click(sender As Object, e As System.EventArgs) Handles mnuRefresh.Click
        refreshForm(0)
    End Sub

    Private Sub mnuShowTrgPath_Click(sender As Object, e As System.EventArgs) Handles mnuShowTrgPath.Click
        ShowDir(aktTrgPath, True, False, False, "", Nothing)
    End Sub

    Private Sub mnuShowSrcPath_Click(sender As Object, e As System.EventArgs) Handles mnuShowSrcPath.Click
        ShowDir(aktSrcPath, True, False, False, "", Nothing)
    End Sub


    Private Sub mnuExit_Click(sender As Object, e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

#Region "FILELIST"

    ''' <summary>
    ''' Builds dtFileList with seven columns (three String, four DateTime) from the
    ''' FILELISTTABLE_COLNAME names and configures gridProductionFiles on top of it; any exception
    ''' leaves the grid partly configured without a message.
    ''' </summary>
    Private Sub initFileList()
        Try
            dtFileList = New DataTable
            dtFileList.TableName = getResText(LOCAL_TEXTID.GRIDNAME, Nothing)

            dtFileList.Columns.Add(FILELISTTABLE_COLNAME(0), GetType(String))
            dtFileList.Columns.Add(FILELISTTABLE_COLNAME(1), GetType(String))
            dtFileList.Columns.Add(FILELISTTABLE_COLNAME(2), GetType(String))
            dtFileList.Columns.Add(FILELISTTABLE_COLNAME(3), GetType(DateTime))
            dtFileList.Columns.Add(FILELISTTABLE_COLNAME(4), GetType(DateTime))
            dtFileList.Columns.Add(FILELISTTABLE_COLNAME(5), GetType(DateTime))
            dtFileList.Columns.Add(FILELISTTABLE_COLNAME(6), GetType(DateTime))
            ' The default view is sorted ascending by the fourth column, the first DateTime one;
            ' the grid binds to this view, so new rows appear in that order unless the user
            ' re-sorts.
            dtFileList.DefaultView.Sort = FILELISTTABLE_COLNAME(3) + " ASC"
            Try

                Dim bFirstC As Boolean = True


                With gridProductionFiles


                    ' Filtering is done through the filter row, whose text is turned into a
                    ' RowFilter in gridProductionFiles_FilterChange.
                    .AllowFilter = False 'kein individuales Filtern auf jeder Spalte, sondern Filterzeile!!

                    .AllowSort = True

                    ' Alternate row colouring is taken from the gridAltRowColorSetting value, read
                    ' through GetCheckedSettingParameter with 0 and an empty string as its other
                    ' arguments.
                    .AlternatingRows = GetCheckedSettingParameter(gridAltRowColorSetting, 0, "")


                    .Caption = dtFileList.TableName
                    .DataSource = dtFileList.DefaultView
                    .EmptyRows = True
                    .ExtendRightColumn = True

                    .ClearCellStyle(CellStyleFlag.AllCells)
                    .Splits(0).DisplayColumns(0).OwnerDraw = False
                    ' Only the first column offers a filter dropdown; the second to fourth
                    ' DateTime columns get none, so dates there are entered as text and parsed by
                    ' the date rule in FilterChange.
                    .Columns(0).FilterDropdown = True
                    .Columns(3).FilterDropdown = False
                    .Columns(4).FilterDropdown = False
                    .Columns(5).FilterDropdown = False
                    ' All four DateTime columns show day.month.two-digit-year with hours and
                    ' minutes.
                    .Columns(3).NumberFormat = "dd.MM.yy HH:mm"
                    .Columns(4).NumberFormat = "dd.MM.yy HH:mm"
                    .Columns(5).NumberFormat = "dd.MM.yy HH:mm"
                    .Columns(6).NumberFormat = "dd.MM.yy HH:mm"

                End With
                Grid_GetColumnsText(gridProductionFiles, cBase, "~Column")
                Grid_SetInternalEditor(gridProductionFiles, txtEditor, Nothing)
                ' Zeileninhalt vertikal zentrieren
                With gridProductionFiles
                    .RowDivider.Color = Color.Gainsboro
                    ' Every display column is locked, so cells cannot be edited in place; text is
                    ' vertically centred and trimmed with an ellipsis.
                    For Each col As C1DisplayColumn In .Splits(0).DisplayColumns
                        col.HeadingStyle.ResetWrapText()
                        col.HeadingStyle.Trimming = StringTrimming.EllipsisCharacter
                        col.ColumnDivider.Color = Color.Gainsboro
                        col.Locked = True
                        col.Style.VerticalAlignment = AlignVertEnum.Center
                        ' The seventh column has its heading and cells centred; of the remaining
                        ' columns only the first one visited is centred, the rest use General
                        ' alignment.
                        If col.DataColumn.DataField = FILELISTTABLE_COLNAME(6) Then
                            col.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center
                            col.Style.HorizontalAlignment = AlignHorzEnum.Center
                        Else
                            If bFirstC Then
                                col.Style.HorizontalAlignment = AlignHorzEnum.Center
                                bFirstC = False
                            Else
                                col.Style.HorizontalAlignment = AlignHorzEnum.General
                            End If
                        End If
                        col.Style.Trimming = StringTrimming.EllipsisCharacter
                    Next
                End With
            Catch

            End Try
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the info text on each selection change unless a selection helper has raised
    ''' flag_NoShowInfo for a bulk change.
    ''' </summary>
    Private Sub gridProductionFiles_SelChange(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridProductionFiles.SelChange
        Try

            If Not flag_NoShowInfo Then setInfoText(-1)

        Catch

        End Try
    End Sub


    Private Sub gridProductionFiles_RowResize(sender As Object, e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridProductionFiles.RowResize
        Try

            Grid_SetDiplayFont(gridProductionFiles)

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the mouse is over some grid element (PointAt is not AtNone), so a
    ''' double-click on empty grid space does nothing.
    ''' </summary>
    Private Sub gridProductionFiles_DoubleClick(sender As Object, e As System.EventArgs) Handles gridProductionFiles.DoubleClick
        Try

            If gridProductionFiles.PointAt(gridProductionFiles.PointToClient(MousePosition)) <> PointAtEnum.AtNone Then

                ' When the CopyWithDoubleClick setting is checked, the double-click copies to
                ' production; otherwise it runs the normal view action.
                If GetCheckedSettingParameter(FormSettings.item(FRMRES_COPYWITHDBLCLICK), False) Then
                    copyToProduction(False)
                Else
                    FileListViewAction()
                End If

            End If

        Catch

        End Try
    End Sub


    Private Sub gridProductionFiles_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles gridProductionFiles.KeyUp
        Try
            ' The key is only acted on when the mouse pointer lies over a grid element, because
            ' the test uses Cursor.Position rather than the current row.
            If gridProductionFiles.PointAt(gridProductionFiles.PointToClient(Cursor.Position)) <> PointAtEnum.AtNone Then
                Select Case e.KeyCode
                    Case Windows.Forms.Keys.Enter, Windows.Forms.Keys.Return
                        FileListViewAction()
                    Case Windows.Forms.Keys.Delete
                        deleteFile()
                End Select
            End If

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the DataView RowFilter from all filter-row texts whenever one changes, joining the
    ''' condition of each non-empty column with And.
    ''' </summary>
    Private Sub gridProductionFiles_FilterChange(sender As Object, e As System.EventArgs) Handles gridProductionFiles.FilterChange
        Try

            ' A filter change first drops any selection, since selected row indexes no longer
            ' match the filtered rows; clearing also refreshes the info text.
            If gridProductionFiles.SelectedRows.Count > 0 Then
                gridFileSelectDeselect(False)
            Else
                setInfoText(-1)
            End If

            Dim sb As New StringBuilder

            With DirectCast(sender, C1TrueDBGrid)
                For Each item As C1DataColumn In .Columns
                    If item.FilterText.Trim.Length > 0 Then
                        If sb.Length > 0 Then sb.Append(" And ")
                        ' Text columns match anywhere in the value (LIKE with % on both sides);
                        ' single quotes are doubled so they stay inside the string literal of the
                        ' expression.
                        If item.DataType Is GetType(String) Then
                            sb.Append(item.DataField & " Like '%" & item.FilterText.Replace("'", "''") & "%'")
                        ElseIf item.DataType Is GetType(Int16) Then
                            ' Numeric columns are converted to text and matched as a prefix, so 12
                            ' matches 12, 120 and 1234.
                            sb.Append("Convert(" & item.DataField & ", 'System.String') LIKE '" & item.FilterText.Replace("'", "''") & "*'")
                        ElseIf item.DataType Is GetType(Int32) Then
                            sb.Append("Convert(" & item.DataField & ", 'System.String') LIKE '" & item.FilterText.Replace("'", "''") & "*'")
                        ElseIf item.DataType Is GetType(Double) Then
                            sb.Append("Convert(" & item.DataField & ", 'System.String') LIKE '" & item.FilterText.Replace("'", "''") & "*'")
                        ElseIf item.DataType Is GetType(DateTime) Then
                            'Kriterium dd.m.yy durch kürzere Eingabe

                            If item.FilterText.Trim.Length >= 4 Then
                                ' Date filters shorter than four characters add no condition. The
                                ' parts are read as day, month, year and rebuilt month first, as
                                ' the # date literal in a DataView expression expects.
                                Dim sFilterText As String
                                Dim sD() As String
                                Dim iDD As Integer
                                ' A leading >, < or = is the comparison operator and is cut off
                                ' before the date is split by DATESPLIT_CHARS.
                                Select Case item.FilterText.Trim.Substring(0, 1)
                                    Case ">", "<", "="
                                        sD = item.FilterText.Trim.Substring(1).Split(DATESPLIT_CHARS)
                                    Case Else
                                        sD = item.FilterText.Trim.Split(DATESPLIT_CHARS)
                                End Select

                                ' A missing or empty month part, or one outside 1 to 12, becomes
                                ' 01.
                                If sD.GetUpperBound(0) >= 1 Then
                                    If (sD(1) Is Nothing) OrElse (sD(1).Length = 0) Then sD(1) = "01"
                                    iDD = CInt(sD(1))
                                    If (iDD > 0) AndAlso (iDD <= 12) Then
                                        sFilterText = sD(1) & "/"
                                    Else
                                        sFilterText = "01/"
                                    End If
                                Else
                                    sFilterText = "01/"
                                End If

                                ' An empty day part is turned into 0, which fails the range check
                                ' and is written as 01; the 0 stays in sD(0) and later selects the
                                ' whole-month range.
                                If sD.GetUpperBound(0) >= 0 Then
                                    If (sD(0) Is Nothing) OrElse (sD(0).Length = 0) Then sD(0) = "0"
                                    iDD = CInt(sD(0))
                                    If (iDD > 0) AndAlso (iDD <= 31) Then
                                        sFilterText &= sD(0) & "/"
                                    Else
                                        sFilterText &= "01/"
                                    End If
                                Else
                                    sFilterText &= "01/"
                                End If

                                ' The year is kept only if it lies between 2011 and the current
                                ' year, or between 11 and the current year modulo 1000; otherwise
                                ' the current year is used. A non-numeric part makes CInt throw,
                                ' and the outer Catch then leaves the previous RowFilter in place.
                                If sD.GetUpperBound(0) >= 2 Then
                                    If (sD(2) Is Nothing) OrElse (sD(2).Length = 0) Then sD(2) = Year(Now).ToString
                                    iDD = CInt(sD(2))
                                    ' Two-digit years count as valid only above 10 and up to the
                                    ' current year modulo 1000.
                                    If ((iDD > 2010) AndAlso (iDD <= Year(Now))) OrElse
                                               ((iDD > 10) AndAlso (iDD <= (Year(Now) Mod 1000))) Then
                                        sFilterText &= sD(2)
                                    Else
                                        sFilterText &= Year(Now).ToString
                                    End If
                                Else
                                    sFilterText &= Year(Now).ToString
                                End If

                                ' > and < compare with midnight of the given day; = and plain
                                ' input select the whole day from 00:00:00 to 23:59:59.
                                Select Case item.FilterText.Trim.Substring(0, 1)
                                    Case ">"
                                        sFilterText = "> #" & sFilterText & "#"
                                    Case "<"
                                        sFilterText = "< #" & sFilterText & "#"
                                    Case "="
                                        sFilterText = ">(#" & sFilterText & " 00:00:00#) And [" & item.DataField & "] <(#" & sFilterText & " 23:59:59#)"
                                    Case Else
                                        ' With an empty day, the end of the range uses the last
                                        ' day of the month; for parts empty, 2 and a non-leap year
                                        ' the filter runs from 2/01/year 00:00:00 to 2/28/year
                                        ' 23:59:59.
                                        If sD(0) = "0" Then
                                            sFilterText = ">(#" & sFilterText & " 00:00:00#) And [" & item.DataField & "] <(#" &
                                                        sFilterText.Replace("/01/", "/" & System.DateTime.DaysInMonth(CInt(sFilterText.Split("/"c)(2)), CInt(sFilterText.Split("/"c)(0))).ToString & "/") &
                                                        " 23:59:59#)"
                                        Else
                                            sFilterText = ">(#" & sFilterText & " 00:00:00#) And [" & item.DataField & "] <(#" &
                                                           sFilterText & " 23:59:59#)"
                                        End If
                                End Select

                                ' The column name is bracketed so names with spaces or special
                                ' characters stay valid in the expression.
                                sb.Append("[" & item.DataField & "] " & sFilterText)
                            End If

                        End If
                    End If
                Next
            End With

            ' An invalid expression is ignored here, leaving the view with its previous filter.
            Try
                dtFileList.DefaultView.RowFilter = sb.ToString
            Catch ex As Exception

            End Try

        Catch ex As Exception


        End Try
    End Sub

#Region "OWNERDRAWNMETHODS"
    ''' <summary>
    ''' Every owner-drawn cell is painted by OwnerDrawFileIcon; errors there are swallowed so
    ''' painting continues.
    ''' </summary>
    Private Sub gridProductionFiles_OwnerDrawCell(sender As Object, e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gridProductionFiles.OwnerDrawCell
        Try
            OwnerDrawFileIcon(gridProductionFiles, e)
        Catch
        End Try
    End Sub
#End Region


#End Region

#Region "Grid-Selektion"
    ''' <summary>
    ''' Selects all rows whose first-column text matches the given text as a prefix (VB Like with *
    ''' appended), skipping rows whose third column is empty, and scrolls to the first match; an
    ''' empty text only clears the selection. Characters such as ?, # and [ in the text act as Like
    ''' pattern characters.
    ''' </summary>
    Private Sub gridFileSelectDeselect(ByVal sSelectText As String)
        Try
            With gridProductionFiles
                If .RowCount > 0 Then
                    Dim sColSelectText As String = FILELISTTABLE_COLNAME(2)
                    Dim sColCompareText As String = FILELISTTABLE_COLNAME(0)

                    If sSelectText.Length > 0 Then
                        sSelectText &= "*"
                        ' flag_NoShowInfo silences the SelChange handler during the loop;
                        ' setInfoText runs once after it instead.
                        flag_NoShowInfo = True
                        .SelectedRows.Clear()
                        Freeze()
                        For iR As Integer = 0 To .RowCount - 1
                            If .Columns(sColSelectText).CellText(iR).Length > 0 Then
                                If .Columns(sColCompareText).CellText(iR) Like sSelectText Then
                                    .SelectedRows.Add(iR)
                                End If
                            End If
                        Next
                        ' FirstRow scrolls the grid so the first selected row is at the top.
                        If .SelectedRows.Count > 0 Then .FirstRow = .SelectedRows.Item(0)
                        Defrost()
                        flag_NoShowInfo = False
                    Else
                        .SelectedRows.Clear()
                    End If

                    setInfoText(-1)

                    gridProductionFiles.Refresh()
                End If
            End With
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' True selects every row whose third column has text, using the same flag, freeze and scroll
    ''' steps as the text overload; False clears the selection. Both end with one info-text update
    ''' and a refresh.
    ''' </summary>
    Private Sub gridFileSelectDeselect(ByVal bSelectAll As Boolean)
        Try
            With gridProductionFiles
                If .RowCount > 0 Then
                    If bSelectAll Then
                        Dim sColSelectText As String = FILELISTTABLE_COLNAME(2)

                        flag_NoShowInfo = True
                        .SelectedRows.Clear()
                        Freeze()
                        For iR As Integer = 0 To .RowCount - 1
                            If .Columns(sColSelectText).CellText(iR).Length > 0 Then
                                .SelectedRows.Add(iR)
                            End If
                        Next
                        If .SelectedRows.Count > 0 Then .FirstRow = .SelectedRows.Item(0)
                        Defrost()
                        flag_NoShowInfo = False
                    Else
                        .SelectedRows.Clear()
                    End If

                    setInfoText(-1)
                    gridProductionFiles.Refresh()
                End If
            End With
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' With bSetOnlyFirst the grid only scrolls to the first prefix match and leaves the selection
    ''' unchanged; otherwise, or with an empty text, the selection is cleared.
    ''' </summary>
    Private Sub gridFileSelectDeselect(ByVal bSetOnlyFirst As Boolean, ByVal sSelectText As String)
        Try
            With gridProductionFiles
                If .RowCount > 0 Then

                    Dim sColSelectText As String = FILELISTTABLE_COLNAME(2)
                    Dim sColCompareText As String = FILELISTTABLE_COLNAME(0)

                    If sSelectText.Length > 0 Then

                        sSelectText &= "*"
                        If bSetOnlyFirst Then
                            For iR As Integer = 0 To .RowCount - 1
                                If .Columns(sColSelectText).CellText(iR).Length > 0 Then
                                    If .Columns(sColCompareText).CellText(iR) Like sSelectText Then
                                        .FirstRow = iR 'scroll to
                                        Exit For
                                    End If
                                End If
                            Next
                        Else
                            .SelectedRows.Clear()
                            setInfoText(-1)

                            gridProductionFiles.Refresh()
                        End If
                    Else
                        .SelectedRows.Clear()
                        setInfoText(-1)

                        gridProductionFiles.Refresh()
                    End If

                End If
            End With
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Clears the selection and refreshes the info text, doing nothing when the grid has no rows.
    ''' </summary>
    Private Sub gridFileSelectDeselect()
        Try
            With gridProductionFiles
                If .RowCount > 0 Then
                    .SelectedRows.Clear()
                    setInfoText(-1)

                    gridProductionFiles.Refresh()
                End If
            End With
        Catch

        End Try
    End Sub

#End Region

#Region "FORMS_REFRESH"
    ''' <summary>
    ''' Syncs the folder tree to aktOrdner first, then loads the data for its path, between Freeze
    ''' and Defrost; a failure is swallowed.
    ''' </summary>
    Private Sub refreshGridView()
        Try
            Freeze()
            showSelectPath(trvVerzeichnis, aktOrdner)
            getData(getPath(aktOrdner))
            Defrost()
        Catch

        End Try
    End Sub
#End Region

#Region "GRID_OwnerDrawnMethods"

    ''' <summary>
    ''' Paints one cell as gradient background, a file icon and then the text to the right of the
    ''' icon, and marks the cell handled. Icons are cached in ImageList2 under the second-column
    ''' text, so each key asks the shell only once.
    ''' </summary>
    Private Sub OwnerDrawFileIcon(ByVal g As C1TrueDBGrid, ByVal e As OwnerDrawCellEventArgs)
        Try
            Dim oFont As New Font("Arial", 10, FontStyle.Regular)
            Dim fontSize As New SizeF(0, 0)
            Dim rect As RectangleF

            Dim oStringFormat As New StringFormat
            Dim oTextBrush As Brush = New SolidBrush(Color.Black)

            Dim bmp As Bitmap
            Try
                ' The background is filled with a vertical gradient from the style's BackColor to
                ' BackColor2, as the grid would paint the cell itself.
                rect = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, e.CellRect.Height)
                Dim brush As New System.Drawing.Drawing2D.LinearGradientBrush(rect, e.Style.BackColor, e.Style.BackColor2, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, rect)
                brush.Dispose()
            Catch

            End Try

            ' The icon key comes from the second column of the same row, not from the cell being
            ' painted.
            Dim sIcon As String = g.Splits(0).DisplayColumns(FILELISTTABLE_COLNAME(1)).DataColumn.CellText(e.Row)
            Try
                ' Rows with an empty key get the Windows logo icon; a failed shell lookup gets the
                ' generic application icon.
                If sIcon.Length = 0 Then
                    bmp = SystemIcons.WinLogo.ToBitmap
                Else
                    If Not ImageList2.Images.ContainsKey(sIcon) Then
                        Try
                            Dim fi As New SHFILEINFO
                            ' SHGetFileInfo is asked for the icon of the file formed from the
                            ' current directory path and the cell text.
                            Dim psfia As IntPtr = SHGetFileInfo(getPath(stlActualDir.Text) & e.Text, 0, fi, Marshal.SizeOf(fi), SHGFI_TYPENAME Or SHGFI_ICON)
                            bmp = Icon.FromHandle(fi.hIcon).ToBitmap
                            ' The colour of pixel (1,1) is treated as background and made
                            ' transparent before the bitmap is cached.
                            Dim bgColor As Color = bmp.GetPixel(1, 1)
                            bmp.MakeTransparent(bgColor)
                            ImageList2.Images.Add(sIcon, DirectCast(bmp, System.Drawing.Image))
                        Catch
                            bmp = SystemIcons.Application.ToBitmap
                        End Try
                    Else
                        bmp = DirectCast(ImageList2.Images.Item(sIcon), Bitmap)
                    End If
                End If

                ' fontSize carries the icon size from here on; it offsets the text below and stays
                ' 0,0 if no bitmap was obtained, so the text then starts at the cell's left edge.
                fontSize = bmp.Size
            Catch ex As Exception
                bmp = Nothing
            End Try

            Try

                Try
                    If bmp IsNot Nothing Then
                        Dim fTop As Single = 0
                        ' The icon is drawn vertically centred and only when the cell is at least
                        ' as tall as the icon; in a lower row it is left out but the text is still
                        ' shifted by its width.
                        If e.CellRect.Height >= fontSize.Height Then
                            fTop = e.CellRect.Y + e.CellRect.Height / 2 - fontSize.Height / 2
                            rect = New RectangleF(e.CellRect.X, fTop, bmp.Width, bmp.Height)
                            e.Graphics.DrawImage(bmp, rect)
                        End If
                    End If
                Catch

                End Try
            Finally
                ' The bitmap is disposed after each paint, whether it came from the cache or was
                ' just created.
                If bmp IsNot Nothing Then bmp.Dispose()
            End Try

            Try
                If e.Text.Length > 0 Then
                    oFont.Dispose()
                    ' The text uses the cell style's font and fore colour, replacing the Arial and
                    ' black defaults created above, which are disposed first.
                    oFont = New Font(e.Style.Font.FontFamily.Name, e.Style.Font.Size, e.Style.Font.Style)
                    oTextBrush.Dispose()
                    oTextBrush = New SolidBrush(e.Style.ForeColor)
                    ' The text rectangle starts after the icon width, is centred vertically and
                    ' neither wraps nor clips.
                    rect = New RectangleF(e.CellRect.X + fontSize.Width, e.CellRect.Y, e.CellRect.Width - fontSize.Width, e.CellRect.Height)
                    oStringFormat.LineAlignment = StringAlignment.Center
                    oStringFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                    oStringFormat.Alignment = StringAlignment.Near

                    e.Graphics.DrawString(e.Text, oFont, oTextBrush, rect, oStringFormat)
                End If
            Catch

            End Try

            oFont.Dispose()
            oTextBrush.Dispose()
            ' Handled tells the grid this cell is fully painted and needs no default drawing.
            e.Handled = True

        Catch

        End Try
    End Sub

#End Region

#Region "Background Task Gridbefüllung und Icons"

    ''' <summary>
    ''' Runs on the worker thread: counts the expected entries, then loads file and directory infos
    ''' for filePath and fileExt into the shared fileBgWorkerData. Any exception is kept as
    ''' errString for the completion handler instead of being rethrown.
    ''' </summary>
    Private Sub fileBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles fileBgWorker.DoWork
        Try
            Dim oFileInfos As New fileInfoDetect

            With fileBgWorkerData
                ' Runs is set at the start and cleared only by the completion handler, so it stays
                ' True for the whole run.
                .Runs = True
                .errString = ""
                .fileCount = 0
                ' The total count is set before State becomes 2, so a reader seeing State 2
                ' already has fileCountMax.
                .fileCountMax = oFileInfos.GetLoadCountAll(.filePath, .fileExt)
                .State = 2
                .fileInfos = oFileInfos.GetAllFileInfos(.filePath, .fileExt, .fileCount)
                .dirInfos = oFileInfos.GetAllDirectories(.filePath, .fileCount)
            End With
        Catch ex As Exception
            fileBgWorkerData.errString = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Turns the run outcome into State 5 when DoWork stored an error text, otherwise 3, and then
    ''' clears Runs.
    ''' </summary>
    Private Sub fileBgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles fileBgWorker.RunWorkerCompleted
        Try
            With fileBgWorkerData
                If .errString.Length > 0 Then
                    fileBgWorkerData.State = 5
                Else
                    fileBgWorkerData.State = 3 'completed
                End If
                .Runs = False
            End With
        Catch

        End Try
    End Sub
#End Region

End Class
