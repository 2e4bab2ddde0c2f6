' Shows a list of current errors and a history list in two read-only C1TrueDBGrid grids, both
' bound to data supplied by cErrorList, and colors their rows by the "Prior" value. Load first
' closes any resource helpers left from an earlier load, then binds and styles the grids, creates
' the form helper resF and the two grid helpers that depend on it, and finally calls initCap.
' initCap sets which columns are visible for the current language and sets captions, then calls
' updateCap, which writes the error and history counts into the grid captions. When the user
' closes the form, it is only hidden, so its helpers and image cache stay alive. Picture cells
' load files from the Bilder folder under appPath through the shared picCache dictionary.
Option Explicit On 
Option Strict On

Imports System.IO
Imports C1.Win.C1TrueDBGrid

Friend Class frmErrorList
    ''' <summary>
    ''' Form resource helper created in Load and passed to both grid helpers; WithEvents routes its
    ''' evUserFkt and refreshFormAfterEdit events to the handlers below.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes
    ''' <summary>
    ''' Display-column index of "Prior" in grid, set in Load and read by grid_FetchRowStyle; stays 0
    ''' if Load's styling block throws before it is set.
    ''' </summary>
    Private col As Integer
    ''' <summary>
    ''' Same as col but for gridHist, read by gridHist_FetchRowStyle.
    ''' </summary>
    Private colHist As Integer
    Private resGHist As clsGridRes
    ''' <summary>
    ''' Image cache keyed by full file path, shared by both grids' picture cells and emptied through
    ''' clearImageCache when the form really closes.
    ''' </summary>
    Private picCache As New System.Collections.Generic.Dictionary(Of String, Image)

    ''' <summary>
    ''' Saves both grid layouts and hides the form instead of closing it. Both saves share one Try,
    ''' so if resG.Save throws, resGHist.Save is skipped.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            resG.Save()
            resGHist.Save()
        Catch ex As Exception
        End Try

        Try
            Me.Hide()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Called from Load, Activated, after the history is deleted and after resF reports an edit.
    ''' The German column is hidden when the interface language is German and shown otherwise. Each
    ''' grid has its own Try, so a missing column in one grid does not stop the other.
    ''' </summary>
    Private Sub initCap()
        Try
            '------------------------------------------------
            Try
                If aktLanguageStr = "German" Then
                    grid.Splits(0).DisplayColumns("German").Visible = False
                Else
                    grid.Splits(0).DisplayColumns("German").Visible = True
                End If
            Catch ex As Exception

            End Try
            Try
                If aktLanguageStr = "German" Then
                    gridHist.Splits(0).DisplayColumns("German").Visible = False
                Else
                    gridHist.Splits(0).DisplayColumns("German").Visible = True
                End If
            Catch ex As Exception

            End Try
            Try
                grid.Columns("Date").Caption = resG.GetColCaptionText("Date", "Time")
            Catch ex As Exception

            End Try
            Try
                ' The history grid also takes its Date caption from resG, so both grids show the
                ' same caption text; if resG is Nothing the exception is caught and the caption
                ' stays as it was.
                gridHist.Columns("Date").Caption = resG.GetColCaptionText("Date", "Time")
            Catch ex As Exception

            End Try

            updateCap()


        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmErrorList_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Static isActive As Boolean = False

        If isActive Then
            Exit Sub
        End If

        isActive = True
        Try
            initCap()
        Catch ex As Exception

        End Try
        isActive = False
    End Sub

    Private Sub frmErrorList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' A close from the window's close button is cancelled and turned into a hide, so the
            ' same instance can be shown again. Other close reasons fall through and release the
            ' helpers.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' All three helpers are released in one Try, so an exception in an earlier close skips the
        ' ones after it.
        Try
            resG.close()
            resG = Nothing
            resGHist.close()
            resGHist = Nothing
            resF.close()
            resF = Nothing
        Catch ex As Exception

        End Try

        Try
            clearImageCache(picCache)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmErrorList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any helpers from an earlier load are closed first, so a repeated load does not leave old
    ''' helpers attached to the grids. Binding comes before styling, because the styling looks up
    ''' columns by name and these columns come from the data source.
    ''' </summary>
    Private Sub frmErrorList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '-------------------------------------------------------'
        'resF
        Try
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If resG IsNot Nothing Then
                resG.close()
                resG = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            If resGHist IsNot Nothing Then
                resGHist.close()
                resGHist = Nothing
            End If
        Catch ex As Exception

        End Try
        '--------------------------------------------
        '  ***grid
        Try
            grid.DataSource = cErrorList.dataSource()
            grid.DataMember = cErrorList.dataMember()
            ' Rebind(False) does not keep the existing column layout, so the columns are built
            ' from the bound data and the names used below must exist there.
            grid.Rebind(False)
        Catch ex As Exception

        End Try
        '  ***gridHist
        Try
            gridHist.DataSource = cErrorList.dataSourceHist()
            gridHist.DataMember = cErrorList.dataMemberHist()
            gridHist.Rebind(False)
        Catch ex As Exception

        End Try


        Dim grdGradient As C1.Win.C1TrueDBGrid.GradientModeEnum
        Try
            ' If the conversion of the global setting throws, BackwardDiagonal is used for both
            ' grids' caption and heading gradients.
            grdGradient = CType(gradientModeGrid, C1.Win.C1TrueDBGrid.GradientModeEnum)
        Catch ex As Exception
            grdGradient = C1.Win.C1TrueDBGrid.GradientModeEnum.BackwardDiagonal
        End Try
        '    *******************
        'Grid Error
        '-----------------
        Try

            grid.MultiLineExtendColumns()
            grid.VisualStyle = VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.BorderStyle = System.Windows.Forms.BorderStyle.None
            ' This second BackColor assignment replaces FloralWhite, so MainBackColor is the color
            ' that remains.
            grid.BackColor = MainBackColor
            'Caption
            grid.CaptionStyle.GradientMode = grdGradient
            grid.CaptionStyle.BackColor = Color.DarkRed
            grid.CaptionStyle.BackColor2 = Color.Tomato
            grid.CaptionStyle.ForeColor = Color.Black
            grid.CaptionStyle.Borders.BorderType = BorderTypeEnum.Raised

            'Header
            grid.Splits(0).HeadingStyle.GradientMode = grdGradient
            grid.Splits(0).HeadingStyle.BackColor = Color.OrangeRed
            grid.Splits(0).HeadingStyle.BackColor2 = Color.Indigo
            grid.Splits(0).HeadingStyle.ForeColor = Color.Black
            grid.Splits(0).HeadingStyle.Borders.BorderType = BorderTypeEnum.Raised
            grid.Splits(0).HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center

            grid.Style.Borders.BorderType = BorderTypeEnum.Raised
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White

            grid.RowHeight = 37

            grid.Splits(0).DisplayColumns("Picture").Width = 10
            grid.Splits(0).DisplayColumns("Picture").MinWidth = 10

            grid.Splits(0).DisplayColumns("ID").Width = 42
            grid.Splits(0).DisplayColumns("ID").MinWidth = 42

            grid.Splits(0).DisplayColumns("Lfd-Nr").Width = 50
            grid.Splits(0).DisplayColumns("Lfd-Nr").MinWidth = 50

            grid.Splits(0).DisplayColumns("Prior").Width = 40
            grid.Splits(0).DisplayColumns("Prior").MinWidth = 40

            grid.Splits(0).DisplayColumns("Bereich").Width = 330
            grid.Splits(0).DisplayColumns("Bereich").MinWidth = 330

            grid.Splits(0).DisplayColumns("Meldetext").Width = 600
            grid.Splits(0).DisplayColumns("Meldetext").MinWidth = 600

            grid.Splits(0).DisplayColumns("PLCVar").Width = 200
            grid.Splits(0).DisplayColumns("PLCVar").MinWidth = 200

            grid.Splits(0).DisplayColumns("German").Width = 60
            grid.Splits(0).DisplayColumns("German").MinWidth = 60

            grid.Splits(0).DisplayColumns("Date").Width = 60
            grid.Splits(0).DisplayColumns("Date").MinWidth = 60

            grid.Columns("Date").EnableDateTimeEditor = False
            ' The Date column shows only hours and minutes, and the date-time editor is turned
            ' off.
            grid.Columns("Date").NumberFormat = "HH:mm"


            ' resF must exist before the clsGridRes constructors, because both grid helpers
            ' receive it. The F12 button and the "Show" user function belong to "ErrorList", and
            ' resF_evUserFkt handles the sub-function names "Show" and "Ende" under that name.
            resF = New clsFormRes(Me, "ErrorList", "System", Me.Panel1, Nothing, False, Nothing, "", True, 0)
            resF.setFktButtonText(Keys.F12, 0, "Ende", getImageDef("Ende", ""), "ErrorList", "Ende", False)

            resF.addUserFkt("ErrorList", "Show", False, projStyleIcons.StyleIcons.DefIconNames.NULL)

            resG = New clsGridRes(resF, Me, grid, "ErrorList", "System", False, True)

            grid.Splits(0).DisplayColumns("Date").Style.HorizontalAlignment = AlignHorzEnum.Center

            'Locked
            For Each dispCol As C1DisplayColumn In grid.Splits(0).DisplayColumns
                ' Every column is locked so the user cannot edit cells. grid_OwnerDrawCell still
                ' writes Lfd-Nr by code.
                dispCol.Locked = True
            Next

            ' MDB, ID and MultiMsg are hidden here. The history grid hides only MDB and ID, so
            ' MultiMsg stays visible there.
            grid.Splits(0).DisplayColumns("MDB").Visible = False
            grid.Splits(0).DisplayColumns("ID").Visible = False
            grid.Splits(0).DisplayColumns("MultiMsg").Visible = False
            If aktLanguageStr = "German" Then
                grid.Splits(0).DisplayColumns("German").Visible = False
            Else
                grid.Splits(0).DisplayColumns("German").Visible = True
            End If

            ' The position of Prior is stored so the row-style handler can read the priority by
            ' index.
            col = grid.Splits(0).DisplayColumns.IndexOf(grid.Columns("Prior"))
            ' FetchRowStyles turns on grid_FetchRowStyle for each row. FetchStyle turns on
            ' grid_FetchCellStyle only for Picture and Prior. OwnerDraw sends Lfd-Nr cells through
            ' grid_OwnerDrawCell.
            grid.FetchRowStyles = True
            grid.Splits(0).DisplayColumns("Picture").FetchStyle = True
            grid.Splits(0).DisplayColumns("Prior").FetchStyle = True
            grid.Splits(0).DisplayColumns("Lfd-Nr").OwnerDraw = True

            grid.SelectedStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None


            grid.AllowColMove = False


        Catch ex As Exception
        End Try
        '    *******************


        '    *******************
        'Grid History
        '-----------------
        Try

            ' The history grid gets the same widths and date format as the error grid, with
            ' different colors. It differs in a few ways: no gradient in its cell style, black
            ' text in every column, no FetchStyle on Prior and no owner-drawn Lfd-Nr.
            gridHist.MultiLineExtendColumns()
            gridHist.VisualStyle = VisualStyle.Custom
            gridHist.BackColor = Color.Khaki
            gridHist.BorderStyle = System.Windows.Forms.BorderStyle.None
            gridHist.BackColor = MainBackColor
            'Caption
            gridHist.CaptionStyle.GradientMode = grdGradient
            gridHist.CaptionStyle.BackColor = Color.Blue
            gridHist.CaptionStyle.BackColor2 = Color.Cyan
            gridHist.CaptionStyle.ForeColor = Color.Black
            gridHist.CaptionStyle.Borders.BorderType = BorderTypeEnum.Raised
            'Split 
            gridHist.Splits(0).CaptionStyle.GradientMode = grdGradient
            gridHist.Splits(0).CaptionStyle.BackColor = Color.Red
            gridHist.Splits(0).CaptionStyle.BackColor2 = Color.WhiteSmoke
            gridHist.Splits(0).CaptionStyle.Borders.BorderType = BorderTypeEnum.Raised
            gridHist.Splits(0).CaptionStyle.HorizontalAlignment = AlignHorzEnum.Center
            'Header
            gridHist.Splits(0).HeadingStyle.GradientMode = grdGradient
            gridHist.Splits(0).HeadingStyle.BackColor = Color.OrangeRed
            gridHist.Splits(0).HeadingStyle.BackColor2 = Color.Indigo
            gridHist.Splits(0).HeadingStyle.ForeColor = Color.Black
            gridHist.Splits(0).HeadingStyle.Borders.BorderType = BorderTypeEnum.Raised
            gridHist.Splits(0).HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center

            gridHist.Style.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            gridHist.Style.Borders.BorderType = BorderTypeEnum.Raised
            gridHist.Style.BackColor = Color.WhiteSmoke
            gridHist.Style.BackColor2 = Color.White

            gridHist.RowHeight = 37

            gridHist.Splits(0).DisplayColumns("Picture").Width = 10
            gridHist.Splits(0).DisplayColumns("Picture").MinWidth = 10

            gridHist.Splits(0).DisplayColumns("ID").Width = 42
            gridHist.Splits(0).DisplayColumns("ID").MinWidth = 42

            gridHist.Splits(0).DisplayColumns("Lfd-Nr").Width = 50
            gridHist.Splits(0).DisplayColumns("Lfd-Nr").MinWidth = 50

            gridHist.Splits(0).DisplayColumns("Prior").Width = 40
            gridHist.Splits(0).DisplayColumns("Prior").MinWidth = 40

            gridHist.Splits(0).DisplayColumns("Bereich").Width = 330
            gridHist.Splits(0).DisplayColumns("Bereich").MinWidth = 330

            gridHist.Splits(0).DisplayColumns("Meldetext").Width = 600
            gridHist.Splits(0).DisplayColumns("Meldetext").MinWidth = 600

            gridHist.Splits(0).DisplayColumns("PLCVar").Width = 200
            gridHist.Splits(0).DisplayColumns("PLCVar").MinWidth = 200

            gridHist.Splits(0).DisplayColumns("German").Width = 60
            gridHist.Splits(0).DisplayColumns("German").MinWidth = 60

            gridHist.Splits(0).DisplayColumns("Date").Width = 60
            gridHist.Splits(0).DisplayColumns("Date").MinWidth = 60

            gridHist.Columns("Date").EnableDateTimeEditor = False
            gridHist.Columns("Date").NumberFormat = "HH:mm"

            ' The history helper shares resF but has its own name, "ErrorListHist", so its
            ' settings are kept apart from the error grid's "ErrorList".
            resGHist = New clsGridRes(resF, Me, gridHist, "ErrorListHist", "System", False, True)

            gridHist.Splits(0).DisplayColumns("Date").Style.HorizontalAlignment = AlignHorzEnum.Center

            'Locked
            For Each dispCol As C1DisplayColumn In gridHist.Splits(0).DisplayColumns
                dispCol.Locked = True
                dispCol.Style.ForeColor = Color.Black
            Next

            gridHist.Splits(0).DisplayColumns("MDB").Visible = False
            gridHist.Splits(0).DisplayColumns("ID").Visible = False
            If aktLanguageStr = "German" Then
                gridHist.Splits(0).DisplayColumns("German").Visible = False
            Else
                gridHist.Splits(0).DisplayColumns("German").Visible = True
            End If

            colHist = gridHist.Splits(0).DisplayColumns.IndexOf(gridHist.Columns("Prior"))
            ' Only Picture has FetchStyle here, so Prior cells in the history grid take their
            ' color from gridHist_FetchRowStyle alone.
            gridHist.FetchRowStyles = True
            gridHist.Splits(0).DisplayColumns("Picture").FetchStyle = True


            gridHist.AllowColMove = False


        Catch ex As Exception
        End Try
        '    *******************

        Try
            ' Runs after both grids are bound and styled, so the column visibility and captions
            ' are applied to the final columns.
            initCap()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' A form shown with ShowDialog is not disposed when it closes, so it is disposed here once the
    ''' dialog returns.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        Dim frmEditPlcErr As New frmEditPlcError

        frmEditPlcErr.ShowDialog()
        frmEditPlcErr.Dispose()

    End Sub


    ''' <summary>
    ''' Counts the rows of errTbl and errTblHist and writes them into the captions. If reading the
    ''' tables throws, both counts stay 0, so the captions read "No Error's" and "No History".
    ''' </summary>
    Public Sub updateCap()
        ' Static and starting at -1, which no row count can equal, so the first call always
        ' refreshes gridHist. Later calls refresh only when the history count changes. For
        ' example, a change from 3 to 5 rows refreshes the grid and gives the caption "History
        ' (5)".
        Static errCount As Long = -1
        Dim aktErrCount As Integer = 0
        Dim aktErrCountHist As Integer = 0

        '------------------------------------------------------------------------------
        Try
            aktErrCount = cErrorList.errTbl.Rows.Count
            aktErrCountHist = cErrorList.errTblHist.Rows.Count
        Catch ex As Exception
        End Try

        Try
            If aktErrCount = 0 Then
                ' resName is set right before each lookup so that resStr reads from the "System"
                ' resources.
                res.resName = "System"
                grid.Caption = res.resStr("No Error's", clsResourceKeys.captionText)
            ElseIf aktErrCount = 1 Then
                res.resName = "System"
                grid.Caption = CStr(aktErrCount) & " " & res.resStr("Error", clsResourceKeys.captionText)
            Else
                res.resName = "System"
                grid.Caption = CStr(aktErrCount) & " " & res.resStr("Error's", clsResourceKeys.captionText)
            End If
        Catch ex As Exception

        End Try
        '----------------------------------------------------------------------------
        Try
            If aktErrCountHist <> errCount Then
                gridHist.Refresh()
                errCount = aktErrCountHist
            End If

            ' Uses the stored count, which equals aktErrCountHist after the comparison above.
            If errCount = 0 Then
                res.resName = "System"
                gridHist.Caption = res.resStr("No History", clsResourceKeys.captionText)
            Else
                res.resName = "System"
                gridHist.Caption = " " & res.resStr("History", clsResourceKeys.captionText) & " (" & CStr(errCount) & ")"
            End If
        Catch ex As Exception

        End Try



    End Sub

    ''' <summary>
    ''' For a Picture cell, the file named in PLCPicVar is preferred; only when that name is empty
    ''' or its file is missing does the Picture column's file apply. Names are relative to
    ''' appPath\Bilder, and a cell with neither file gets no image. PictureOnly shows the image
    ''' without the cell text.
    ''' </summary>
    Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle

        Try
            If e.Column.DataColumn.DataField = "Picture" Then

                Try
                    Dim filename As String = ""
                    'Error Pic
                    filename = grid.Item(e.Row, "PLCPicVar").ToString()
                    If filename <> "" Then
                        filename = appPath & "\Bilder\" & filename
                        If File.Exists(filename) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, filename)
                                e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.PictureOnly
                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End If
                    End If

                    'Standard Pic
                    filename = grid.Item(e.Row, "Picture").ToString()


                    If filename <> "" Then
                        filename = appPath & "\Bilder\" & filename
                        If File.Exists(filename) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, filename)
                                e.CellStyle.ForeGroundPicturePosition = C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum.PictureOnly
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                Catch ex As Exception
                End Try

            End If

            'Prior
            If e.Column.DataColumn.DataField = "Prior" Then
                ' CInt throws on a null or non-numeric value; the outer Try catches it and the
                ' cell keeps the style from its row.
                Dim aktVal As Integer = CInt(grid.Item(e.Row, "Prior"))
                setErrBackColor(aktVal, e.CellStyle)
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub grid_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles grid.FetchRowStyle

        Dim aktVal As Integer = 0
        Try
            ' Reads the priority by the index stored in col. A read or conversion failure gives 0,
            ' and 0 is then passed to setErrBackColor.
            aktVal = CInt(grid.Item(e.Row, col))
        Catch ex As Exception
            aktVal = 0
        End Try

        Try
            setErrBackColor(aktVal, e.CellStyle)
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Same image lookup as the error grid, except that the picture position is not set, so the
    ''' grid's default position applies.
    ''' </summary>
    Private Sub gridHist_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles gridHist.FetchCellStyle

        Try
            If e.Column.DataColumn.DataField = "Picture" Then

                Try
                    Dim filename As String = ""
                    'Error Pic
                    filename = gridHist.Item(e.Row, "PLCPicVar").ToString()
                    If filename <> "" Then
                        filename = appPath & "\Bilder\" & filename
                        If File.Exists(filename) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, filename)
                            Catch ex As Exception
                            End Try
                            Exit Sub
                        End If
                    End If

                    'Standard Pic
                    filename = gridHist.Item(e.Row, "Picture").ToString()

                    If filename <> "" Then
                        filename = appPath & "\Bilder\" & filename
                        If File.Exists(filename) Then
                            Try
                                e.CellStyle.ForegroundImage = getCachedImage(picCache, filename)
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub gridHist_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridHist.FetchRowStyle

        Dim aktVal As Integer = 0
        Try
            ' If the read fails, aktVal stays 0 and the row is colored gold.
            aktVal = CInt(gridHist.Item(e.Row, colHist))
        Catch ex As Exception
        End Try

        e.CellStyle.ForeColor = Color.Black
        e.CellStyle.BackColor2 = Color.White
        e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None


        ' Priorities 101 to 107 color the row cyan; every other value, including 0 and failed
        ' reads, colors it gold. For example, 104 gives cyan and 100 gives gold.
        Select Case aktVal
            Case 0
                e.CellStyle.BackColor = Color.Gold
            Case 101
                e.CellStyle.BackColor = Color.Cyan
            Case 102
                e.CellStyle.BackColor = Color.Cyan
            Case 103
                e.CellStyle.BackColor = Color.Cyan
            Case 104
                e.CellStyle.BackColor = Color.Cyan
            Case 105
                e.CellStyle.BackColor = Color.Cyan
            Case 106
                e.CellStyle.BackColor = Color.Cyan
            Case 107
                e.CellStyle.BackColor = Color.Cyan
            Case Else
                e.CellStyle.BackColor = Color.Gold
        End Select


    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Acts only when the button is released, so pressing and releasing it runs the action once.
    ''' "Show" opens the PLC error list through cBuild, and "Ende" hides this form.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static errList As Collection = New Collection

        Try
            If Not e.buttonUp Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            If e.fktName = "ErrorList" Then


                Select Case e.subFktName
                    Case "Show"
                        cBuild.showPlcErrList()
                    Case "Ende"
                        Me.Hide()
                End Select

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Keeps Lfd-Nr equal to the row's display position plus one: row 0 shows 1, row 4 shows 5. Val
    ''' gives 0 for non-numeric text, so such a cell is always renumbered. The value is written back
    ''' only when it differs.
    ''' </summary>
    Private Sub grid_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles grid.OwnerDrawCell
        Try
            If e.Column.DataColumn.DataField = "Lfd-Nr" Then
                If Val(grid.Item(e.Row, "Lfd-Nr")) <> e.Row + 1 Then
                    grid.Item(e.Row, "Lfd-Nr") = e.Row + 1
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub frmErrorList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            ' A modal form blocks its owner, so a minimized modal window would leave nothing
            ' usable on screen; it is restored to Normal instead.
            If WindowState = FormWindowState.Minimized Then
                If Me.Modal Then
                    WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub

    Private Sub mnuDeleteHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteHistory.Click
        Try
            ' After the history is deleted, initCap runs updateCap, which sees the changed row
            ' count, refreshes gridHist and rewrites its caption.
            cErrorList.delDataHist()
            initCap()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ' After resF reports an edit, the column visibility and captions are applied again.
            initCap()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            ' Asks cAdsError to refresh its error connection; any exception is ignored.
            cAdsError.refreshErrConnect()
        Catch ex As Exception
        End Try
    End Sub
End Class
