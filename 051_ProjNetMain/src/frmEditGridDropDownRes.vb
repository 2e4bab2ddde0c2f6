' Edits a grid drop-down resource (clsR) in a TrueDBGrid. The grid is bound either as one row per
' column definition (editColumn) or as an inverted single record of grid-wide settings (editGrid).
' Both entry points close and rebuild the cFormRes and cGridRes helpers before rebinding, so the
' menu can switch between the two views on the same form instance. Cell buttons open color, text,
' image and user-function editors and write the results back into the grid, and FetchCellStyle
' locks, colors and decorates cells from their stored values. Save commits grid edits through
' clsR.update, while the FormClosing handler turns user closes into a hide and releases the
' helpers and image cache on any other close.
Option Strict Off
Option Explicit On


Imports System.Windows.Forms.Keys
Imports C1.Win.C1TrueDBGrid

Friend Class frmEditGridDropDownRes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form-level resource helper, rebuilt on every editColumn/editGrid call and closed when the
    ''' form really closes; it is passed into each new clsGridRes.
    ''' </summary>
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Grid resource helper; it must be closed before a new one is created over the same grid,
    ''' which both edit methods do first.
    ''' </summary>
    Private cGridRes As clsGridRes
    ''' <summary>
    ''' The resource being edited, set by editColumn/editGrid and reused by the menu handlers that
    ''' switch views or save.
    ''' </summary>
    Private clsR As clsGridDropDownRes
    Private resName As String
    ''' <summary>
    ''' Images for the Image column, keyed by full path with case-insensitive comparison, filled
    ''' through getCachedImage and emptied in FormClosing.
    ''' </summary>
    Private imgCache As New System.Collections.Generic.Dictionary(Of String, Image)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Shows the column-definition table of the resource, with one grid row per column and its
    ''' style properties. Any exception inside the main Try skips Show, so the form stays hidden and
    ''' only the logged message appears.
    ''' </summary>
    Public Overridable Sub editColumn(ByVal cGridDropDownRes As clsGridDropDownRes)
        Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn

        clsR = cGridDropDownRes
        resName = clsR.Name

        Try
            ' An older helper from a previous view is closed first so two helpers never drive the
            ' same form; failures are ignored so the rebuild continues.
            If Not IsNothing(cFormRes) Then
                cFormRes.close()
                cFormRes = Nothing
            End If
        Catch ex As Exception
        End Try

        ' If this constructor throws, cFormRes stays Nothing and that Nothing is what the later
        ' clsGridRes receives.
        Try
            'prepare form resource
            cFormRes = New clsFormRes(Me, "EditGridDropDownRes", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try

        Try
            If Not IsNothing(cGridRes) Then
                cGridRes.close()
                cGridRes = Nothing
            End If

        Catch ex As Exception

        End Try
        Try
            'data
            Dim ds As DataSet
            Dim strT As String

            Me.resName = clsR.Name
            ' The grid binds to the DefaultView of the table named by DataMemberColumns, not to
            ' the DataSet, so DataMember must be cleared first.
            ds = Me.clsR.DataSource()
            strT = Me.clsR.DataMemberColumns()
            Me.clsR.reloadRestStr()
            grid.DataMember = ""
            grid.DataSource = ds.Tables(strT).DefaultView
            Me.Text = "Grid Resource = " & resName
            ' The sort is set on the same view the grid is bound to, so rows list in DataField
            ' order once Rebind runs.
            ds.Tables(strT).DefaultView.Sort = "DataField  ASC"

            grid.Rebind(False)

            'read the properties

            grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal


            ' Columns are sized to their content before clsGridRes is created over the grid.
            For Each col In grid.Splits(0).DisplayColumns
                col.AutoSize()
            Next
            ' Each column name accessed after this line must exist in the bound table; a missing
            ' one throws into the Catch and the form is not shown.
            cGridRes = New clsGridRes(cFormRes, Me, grid, "EditGridDropDownResColumn", "SystemRes", True, True)
            ' DataField identifies the row, so it stays read-only while the other cells are
            ' editable.
            grid.Splits(0).DisplayColumns("DataField").Locked = True
            grid.Splits(0).DisplayColumns("BackColor").Button = True
            grid.Splits(0).DisplayColumns("BackColor2").Button = True
            grid.Splits(0).DisplayColumns("KeyCaption").Visible = False

            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = "Form Resource = " & resName
            grid.BorderStyle = System.Windows.Forms.BorderStyle.None

            ' Replaces the FloralWhite set four lines above, so MainBackColor is the color that
            ' remains.
            grid.BackColor = MainBackColor

            grid.CaptionStyle.GradientMode = CType(4, C1.Win.C1TrueDBGrid.GradientModeEnum)
            grid.CaptionStyle.BackColor = Color.SkyBlue
            grid.CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.CaptionStyle.ForeColor = Color.Black
            grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised

            grid.Splits(0).CaptionStyle.GradientMode = CType(4, C1.Win.C1TrueDBGrid.GradientModeEnum)
            grid.Splits(0).CaptionStyle.BackColor = Color.SkyBlue
            grid.Splits(0).CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Splits(0).CaptionStyle.HorizontalAlignment = CType(2, C1.Win.C1TrueDBGrid.AlignHorzEnum)


            grid.Splits(0).HeadingStyle.GradientMode = CType(4, C1.Win.C1TrueDBGrid.GradientModeEnum)
            grid.Splits(0).HeadingStyle.BackColor = Color.Silver
            grid.Splits(0).HeadingStyle.BackColor2 = Color.WhiteSmoke
            grid.Splits(0).HeadingStyle.ForeColor = Color.Black
            grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Splits(0).HeadingStyle.HorizontalAlignment = CType(2, C1.Win.C1TrueDBGrid.AlignHorzEnum)

            grid.Style.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Style.BackColor = Color.White
            grid.Style.BackColor2 = Color.White
            grid.Style.Wrap = CType(0, C1.Win.C1TrueDBGrid.TextWrapping)
            grid.Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
            ' Two font lines per row leave room for the cell buttons and foreground images.
            grid.RowHeight = grid.Font.Height * 2

            ' Every column gets FetchStyle and a button, so every cell routes through
            ' grid_FetchCellStyle and grid_ButtonClick; ButtonClick acts only on the DataFields it
            ' recognises.
            For Each col In grid.Splits(0).DisplayColumns
                col.FetchStyle = True
                col.Button = True
            Next

            ' Shown only after binding and styling succeed, then maximized.
            Me.Show()
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the grid-wide settings of the resource. The table named by DataMemberGrid is bound
    ''' through DataMember on the whole DataSet and then shown inverted, so each field appears as a
    ''' row.
    ''' </summary>
    Public Overridable Sub editGrid(ByVal cGridDropDownRes As clsGridDropDownRes)
        Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn

        clsR = cGridDropDownRes
        resName = clsR.Name

        Try
            If Not IsNothing(cFormRes) Then
                cFormRes.close()
                cFormRes = Nothing
            End If
        Catch ex As Exception
        End Try

        ' Same helper rebuild as editColumn, so switching views from the menu reuses this form.
        Try
            'prepare form resource
            cFormRes = New clsFormRes(Me, "EditGridDropDownRes", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try

        Try
            If Not IsNothing(cGridRes) Then
                cGridRes.close()
                cGridRes = Nothing
            End If

        Catch ex As Exception

        End Try

        Try
            'data
            Dim ds As DataSet
            Dim strT As String

            Me.resName = clsR.Name
            ds = Me.clsR.DataSource()
            strT = Me.clsR.DataMemberGrid()
            Me.clsR.reloadRestStr()

            grid.DataMember = strT
            grid.DataSource = ds
            Me.Text = "Grid Resource = " & resName


            ' Rebind happens before the inverted view and column settings, so the display columns
            ' already exist when they are addressed by name.
            grid.Rebind(False)
            grid.RowHeight = grid.Font.Height * 2


            For Each col In grid.Splits(0).DisplayColumns
                col.AutoSize()
            Next

            ' The key "EditGridDropDownRes" differs from the column view's key, so each view is
            ' handled by its own clsGridRes.
            cGridRes = New clsGridRes(cFormRes, Me, grid, "EditGridDropDownRes", "SystemRes", True, True)
            grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted


            ' Name is both locked and, below, hidden, so it cannot be edited from this view.
            grid.Splits(0).DisplayColumns("Name").Locked = True
            ' Unlike editColumn, only these color fields get buttons, and each one opens the color
            ' dialog in grid_ButtonClick.
            grid.Splits(0).DisplayColumns("BackColor").Button = True
            grid.Splits(0).DisplayColumns("CaptionBackColor").Button = True
            grid.Splits(0).DisplayColumns("CaptionBackColor2").Button = True
            grid.Splits(0).DisplayColumns("SplitBackColor").Button = True
            grid.Splits(0).DisplayColumns("SplitBackColor2").Button = True
            grid.Splits(0).DisplayColumns("HeadBackColor").Button = True
            grid.Splits(0).DisplayColumns("HeadBackColor2").Button = True
            grid.Splits(0).DisplayColumns("Name").Visible = False
            grid.Splits(0).DisplayColumns("KeyCaption").Visible = False
            grid.Splits(0).DisplayColumns("KeySplitCaption").Visible = False
            ' LanguageKey is hidden in its own Try, so a table without that column does not abort
            ' the rest of the setup.
            Try
                grid.Splits(0).DisplayColumns("LanguageKey").Visible = False
            Catch ex As Exception

            End Try

            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = "Form Resource = " & resName
            grid.BorderStyle = System.Windows.Forms.BorderStyle.None

            grid.BackColor = MainBackColor

            grid.CaptionStyle.GradientMode = CType(4, C1.Win.C1TrueDBGrid.GradientModeEnum)
            grid.CaptionStyle.BackColor = Color.SkyBlue
            grid.CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.CaptionStyle.ForeColor = Color.Black
            grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised

            grid.Splits(0).CaptionStyle.GradientMode = CType(4, C1.Win.C1TrueDBGrid.GradientModeEnum)
            grid.Splits(0).CaptionStyle.BackColor = Color.SkyBlue
            grid.Splits(0).CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Splits(0).CaptionStyle.HorizontalAlignment = CType(2, C1.Win.C1TrueDBGrid.AlignHorzEnum)


            grid.Splits(0).HeadingStyle.GradientMode = CType(4, C1.Win.C1TrueDBGrid.GradientModeEnum)
            grid.Splits(0).HeadingStyle.BackColor = Color.Silver
            grid.Splits(0).HeadingStyle.BackColor2 = Color.WhiteSmoke
            grid.Splits(0).HeadingStyle.ForeColor = Color.Black
            grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Splits(0).HeadingStyle.HorizontalAlignment = CType(2, C1.Win.C1TrueDBGrid.AlignHorzEnum)

            grid.Style.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Style.BackColor = Color.White
            grid.Style.BackColor2 = Color.White
            grid.Style.Wrap = CType(0, C1.Win.C1TrueDBGrid.TextWrapping)
            grid.Style.Trimming = System.Drawing.StringTrimming.EllipsisCharacter

            ' FetchStyle is still enabled for every column so locking and color previews apply in
            ' this view too.
            For Each col In grid.Splits(0).DisplayColumns
                col.FetchStyle = True
            Next

            Me.Show()
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' A user close is cancelled and the form is only hidden, so the instance and its helpers
    ''' survive for the next edit. Any other close reason falls through to release the helpers and
    ''' images.
    ''' </summary>
    Private Sub frmEditGridDropDownRes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ' Each cleanup step has its own Try so a failure, including a Nothing helper, does not
        ' skip the steps after it.
        Try
            cGridRes.close()
            cGridRes = Nothing
        Catch ex As Exception

        End Try
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
        Try
            ' Releases the images loaded for the Image column; the dictionary object itself stays
            ' assigned.
            clearImageCache(imgCache)
        Catch ex As Exception

        End Try

    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Public route to close the form; it goes through the FormClosing handler like any other
    ''' close.
    ''' </summary>
    Public Sub ende()
        Try
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the form in the inverted grid-settings view for the same resource.
    ''' </summary>
    Private Sub GridStyleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGridStyle.Click
        Try
            editGrid(clsR)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Update and UpdateData push the pending cell edit into the bound data before clsR.update
    ''' stores it. On failure the message is shown and the form stays open.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            grid.Update()
            grid.UpdateData()
            clsR.update()

            Me.Close()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the form in the column-definition view for the same resource.
    ''' </summary>
    Private Sub ColumnsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuColumnStyle.Click
        Try
            editColumn(clsR)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the color dialog for a stored value. The part before the first "#" is the color, and
    ''' the part after it is the connect variable, or the connectVar argument when there is no "#".
    ''' For example "123#X" opens with color "123" and variable "X". Returns 1 when the dialog is
    ''' confirmed and 0 otherwise.
    ''' </summary>
    Private Function getFarbe(ByRef farbe As String, ByRef connectVar As String) As Long
        Dim frmColor As frmEditColor
        getFarbe = 0
        Try
            Dim setColor As String = ""
            Dim setConnectVar As String = ""
            Try
                If farbe <> "" Then
                    Dim res As String() = farbe.Split(New Char() {"#"c})
                    ' farbe is ByRef and is cut here, before the dialog opens, so a cancelled
                    ' dialog still hands back only the part before "#".
                    farbe = res(0)
                    setColor = farbe
                    If res.GetUpperBound(0) > 0 Then
                        setConnectVar = res(1)
                    Else
                        setConnectVar = connectVar
                    End If
                End If
            Catch ex As Exception

            End Try

            frmColor = New frmEditColor(setColor, setConnectVar)
            frmColor.ShowDialog()
            ' Only a confirmed dialog overwrites the caller's color and connect variable.
            If frmColor.OK Then
                farbe = frmColor.setColor
                connectVar = frmColor.setConnectVar
                getFarbe = 1
            End If
            frmColor.Dispose()


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Dispatches a cell-button click by the DataField of the clicked column. Each branch reads the
    ''' current cell text, opens the matching editor and writes the result back into the same cell.
    ''' </summary>
    Private Sub grid_ButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.ButtonClick
        Try
            Dim setColor As String = ""
            Dim setSonst As String = ""
            Dim setConnectVar As String = ""

            ' This is a substring match, so every field whose name contains "Caption" takes this
            ' branch, except the caption colour fields.
            If e.Column.DataColumn.DataField.Contains("Caption") AndAlso Not e.Column.DataColumn.DataField.Contains("BackColor") Then
                Dim setText As String
                Dim frmEditUserText As frmEditUserText
                Dim res As String()
                Dim clsKeyCaption As String
                Dim cProp As clsControlProperty = New clsControlProperty(grid.Item(grid.Row, "Property").ToString, "Caption")
                setText = ""
                setSonst = ""
                setConnectVar = ""
                clsKeyCaption = ""

                ' Only the text before the first "#" is offered for editing, so any suffix after
                ' "#" is not written back.
                setText = grid.Item(grid.Row, e.ColIndex).ToString
                Dim keyCaption As String = grid.Item(grid.Row, "KeyCaption").ToString
                res = setText.Split(New Char() {"#"c})
                setText = res(0)

                frmEditUserText = New frmEditUserText(Nothing, setText, Nothing, Nothing, Nothing, keyCaption, "-1")

                frmEditUserText.ShowDialog()

                If frmEditUserText.OK = True Then

                    ' The cell takes the new text, and the resource value is registered under
                    ' keyCaption only when the text actually changed.
                    grid(grid.Row, e.ColIndex) = frmEditUserText.setUserText
                    If setText <> frmEditUserText.setUserText Then
                        modResource.res.addResourceVal(frmEditUserText.setUserText, keyCaption, True)
                    End If

                End If
                frmEditUserText.Dispose()
            End If

            ' For every color field the cell gets whatever getFarbe leaves in setColor: the new
            ' color on OK, or the original text cut at "#" on cancel. The connect variable starts
            ' empty and is not stored.
            If e.Column.DataColumn.DataField = "BackColor" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            If e.Column.DataColumn.DataField = "BackColor2" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            If e.Column.DataColumn.DataField = "CaptionBackColor" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            If e.Column.DataColumn.DataField = "CaptionBackColor2" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            If e.Column.DataColumn.DataField = "SplitBackColor" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            If e.Column.DataColumn.DataField = "SplitBackColor2" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            If e.Column.DataColumn.DataField = "HeadBackColor" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            If e.Column.DataColumn.DataField = "HeadBackColor2" Then
                setColor = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = ""
                getFarbe(setColor, setSonst)
                grid(grid.Row, e.ColIndex) = setColor
            End If
            ' Opens a file dialog in the application's Bilder folder for picking a picture file.
            If e.Column.DataColumn.DataField = "Image" Then

                Dim dlg2 As OpenFileDialog = New OpenFileDialog
                dlg2.InitialDirectory = appPath & "\Bilder"
                Dim retVal As DialogResult
                Dim picName As String

                Try
                    picName = grid.Item(grid.Row, e.ColIndex).ToString

                    If picName <> "" Then
                        ' A value without ":" is taken as relative to the Bilder folder and
                        ' preselected there. Values with a drive letter keep the default folder.
                        If Not picName.Contains(":") Then
                            picName = appPath & "\Bilder\" & picName
                            dlg2.FileName = picName
                            picName = System.IO.Path.GetDirectoryName(picName)
                            dlg2.InitialDirectory = picName
                        End If

                    End If
                Catch ex As Exception

                End Try
                retVal = dlg2.ShowDialog()

                If retVal = DialogResult.OK Then

                    picName = dlg2.FileName
                    If picName <> "" Then

                        ' The Bilder prefix is removed case-insensitively, so files inside that
                        ' folder are stored relative, for example "sub\a.png", while files
                        ' elsewhere keep their full path.
                        picName = Replace(picName, appPath & "\Bilder\", "", 1, -1, CompareMethod.Text)

                    End If
                    grid(grid.Row, e.ColIndex) = picName

                End If

            End If

            ' frmEditUserFkt.edit receives the current text and its return value is written back
            ' as-is.
            If e.Column.DataColumn.DataField = "UserFkt" Then
                Dim frmEditUserFkt As New frmEditUserFkt

                setSonst = grid.Item(grid.Row, e.ColIndex).ToString
                setSonst = frmEditUserFkt.edit(setSonst)
                grid(grid.Row, e.ColIndex) = setSonst

            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Runs for every cell because FetchStyle is on for all columns. It decides editability,
    ''' previews stored colors as the cell background, and sets foreground images for caption and
    ''' image cells. Any exception stops styling for that cell only.
    ''' </summary>
    Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle

        Try
            Dim DataField As String
            Dim Propertie As String
            Dim kontrol As Boolean = False

            ' The value of column 0 in this row is used below as a key into the edit image list.
            DataField = grid.Item(e.Row, 0).ToString
            Propertie = e.Column.DataColumn.DataField

            ' Only these properties are editable. All others get a Snow background and are locked,
            ' even though the columns carry buttons.
            Select Case Propertie
                Case "Caption", "Font", "SplitCaption", "UserRights", "Image", "BackColor", "BackColor2", _
                "CaptionBackColor", "CaptionBackColor2", "SplitBackColor", "SplitBackColor2", _
                "HeadBackColor", "HeadBackColor2"
                    kontrol = True
                Case Else
                    kontrol = False
            End Select


            If kontrol Then
                e.CellStyle.ResetBackColor()
                e.CellStyle.Locked = False
            Else
                e.CellStyle.BackColor = Color.Snow
                e.CellStyle.Locked = True
            End If


            ' Color values are stored as signed ARGB integers in text. For example "-16777216"
            ' gives FromArgb of an opaque black background. Non-numeric text throws and ends
            ' styling for the cell.
            If Propertie = "BackColor" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If

            End If
            If Propertie = "BackColor2" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If

            End If
            If Propertie = "CaptionBackColor" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If

            End If
            If Propertie = "CaptionBackColor2" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If

            End If
            If Propertie = "SplitBackColor" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If

            End If
            If Propertie = "SplitBackColor2" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If

            End If
            If Propertie = "HeadBackColor" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If

            End If
            If Propertie = "HeadBackColor2" Then
                Dim txtFarbe As String = e.Column.DataColumn.CellText(e.Row)
                If txtFarbe <> "" Then
                    e.CellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(txtFarbe))
                End If
            End If
            ' Contains matches every property with "Caption" in its name, including the caption
            ' color fields, so those cells also get an icon.
            If Propertie.Contains("Caption") Then

                Dim connectVar As String = grid.Item(e.Row, "TextConnectVar").ToString

                ' When column 0's value names an image in the list, that image is shown, or
                ' ButtonPLCFkt when a connect variable is set. Otherwise the generic PLCFkt or
                ' Menu image is used.
                If fRefresh.imgEditFrm.Images.ContainsKey(DataField) Then
                    If connectVar <> "" Then
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("ButtonPLCFkt")

                        e.CellStyle.ForeGroundPicturePosition = CType(2, C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum)
                    Else
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images(DataField)
                        e.CellStyle.ForeGroundPicturePosition = CType(2, C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum)
                    End If
                Else
                    If connectVar <> "" Then
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("PLCFkt")
                        e.CellStyle.ForeGroundPicturePosition = CType(2, C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum)
                    Else
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("Menu")
                        e.CellStyle.ForeGroundPicturePosition = CType(2, C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum)
                    End If
                End If

            End If
            If Propertie = "Image" Then
                Dim txtImage As String = e.Column.DataColumn.CellText(e.Row)
                If txtImage <> "" Then
                    ' Path.Combine returns the second path when it is absolute, so both relative
                    ' and full stored names resolve here.
                    txtImage = System.IO.Path.Combine(appPath & "\Bilder", txtImage)
                    If System.IO.File.Exists(txtImage) Then
                        Try
                            ' The file is read from disk once and reused on later style fetches.
                            e.CellStyle.ForegroundImage = getCachedImage(imgCache, txtImage)
                            e.CellStyle.ForeGroundPicturePosition = CType(2, C1.Win.C1TrueDBGrid.ForeGroundPicturePositionEnum)
                        Catch ex As Exception

                        End Try
                    Else
                        ' A stored name with no file on disk clears the foreground image instead
                        ' of showing a stale one.
                        e.CellStyle.ResetForegroundImage()
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Escape hides the form the same way a user close does, leaving helpers and images in place.
    ''' </summary>
    Private Sub frmEditGridDropDownRes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True

                Me.Hide()

                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditGridDropDownRes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

        Catch ex As Exception

        End Try

    End Sub
End Class
