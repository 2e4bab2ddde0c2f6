' Edits the stored settings of one grid resource (clsR) in a C1TrueDBGrid, either one row per
' column (editColumn) or grid-wide settings (editGrid). Both entry points close and rebuild this
' form's own form and grid resources, bind the grid to a table from clsR.DataSource, hide
' bookkeeping columns, apply a fixed style and show the form maximized. Clicking a cell button
' runs grid_ButtonClick, which opens a modal editor for that field and writes the result back into
' the bound row. grid_FetchCellStyle previews colors and icons for each cell. Save pushes the
' pending edit, calls clsR.update and closes; a user close only hides the form, while other close
' reasons release cGridRes and cFormRes.
Imports C1.Win.C1TrueDBGrid
Imports C1.C1Preview

''' <summary>
''' One resource is edited at a time through clsR; the menu handlers pass the same clsR back into
''' editColumn or editGrid to switch between the two views.
''' </summary>
Friend Class frmEditGridRes
    ''' <summary>
    ''' Form resource for this editor window; it is recreated on every editColumn or editGrid call
    ''' and handed to the clsGridRes built there.
    ''' </summary>
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Grid resource for this form's own grid control, not the resource being edited; built as
    ''' "EditGridResColumn" in column mode and "EditGridRes" in grid mode.
    ''' </summary>
    Dim cGridRes As clsGridRes
    Dim frmName As String

    ''' <summary>
    ''' The resource being edited; its DataSource tables feed the grid, and update, printGrid,
    ''' exportGrid and removeOldColumns are all called on it.
    ''' </summary>
    Dim clsR As clsGridRes
    Dim resName As String
    ''' <summary>
    ''' Set by editColumn or editGrid and read in grid_ButtonClick, where only column mode passes a
    ''' control property to the caption editor.
    ''' </summary>
    Dim flagEditCol As Boolean ' true: Columnproperties false: Gridproperties
    ''' <summary>
    ''' Keyed by full image path with case ignored, so two spellings of the same path share one
    ''' entry; filled through getCachedImage in grid_FetchCellStyle and kept for the form's
    ''' lifetime.
    ''' </summary>
    Private imageCache As New System.Collections.Generic.Dictionary(Of String, Image)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Shows the column table named by clsR.DataMemberColumns, one row per column, sorted by
    ''' DataField. A failure while closing or recreating cFormRes is ignored. Any exception in the
    ''' main block, such as a missing column name, stops setup at that point and is reported through
    ''' cLog.msgBoxComm.
    ''' </summary>
    Public Overridable Sub editColumn(ByVal cEditGridRes As clsGridRes)
        Dim col As C1DisplayColumn

        clsR = cEditGridRes
        resName = clsR.Name
        flagEditCol = True

        Try

            'Formressource schließen
            If Not cFormRes Is Nothing Then
                ' Closing the earlier form resource first lets this method run again on a form
                ' that is already open, as the menu handlers do.
                cFormRes.close()
                cFormRes = Nothing
            End If
        Catch ex As Exception

        End Try

        'Formressource starten
        Try
            ' A failure here is ignored, so cFormRes can be Nothing when it is handed to the
            ' clsGridRes constructor below.
            cFormRes = New clsFormRes(Me, "EditGridRes", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try


        Try
            'Gridressource schließen
            If Not cGridRes Is Nothing Then
                cGridRes.close()
                cGridRes = Nothing
            End If

            Dim dataDs As DataSet
            Dim dataMemberName As String

            'Gridressource starten für Columnressource
            dataDs = clsR.DataSource
            dataMemberName = clsR.DataMemberColumns

            clsR.reloadRestStr()

            ' The grid is bound to a single DataView rather than the whole DataSet, so a table
            ' name left in DataMember by editGrid is cleared.
            grid.DataMember = ""
            grid.DataSource = dataDs.Tables(dataMemberName).DefaultView
            Me.Text = "Grid Resource = " & resName
            frmName = Me.Name

            ' The sort goes on the same DefaultView the grid is bound to, so after Rebind the rows
            ' appear ordered by DataField.
            dataDs.Tables(dataMemberName).DefaultView.Sort = "DataField  ASC"
            ' Rebind(False) rebuilds the grid columns from the newly bound view, so the column
            ' names used below exist before they are looked up.
            grid.Rebind(False)

            ' Each row is two font lines high; Wrap and MultiLineExtendColumns below let longer
            ' values use that space.
            grid.RowHeight = grid.Font.Height * 2
            For Each col In grid.Splits(0).DisplayColumns
                col.AutoSize()
            Next


            ' Created only after binding and autosizing, so the resource sees the columns of the
            ' bound table.
            cGridRes = New clsGridRes(Me.cFormRes, Me, grid, "EditGridResColumn", "SystemRes", True, True)

            grid.DataView = DataViewEnum.Normal
            ' DataField identifies which column of the edited grid a row describes, so it is
            ' locked against typing.
            grid.Splits(0).DisplayColumns("DataField").Locked = True


            grid.Splits(0).DisplayColumns("BackColor").Button = True
            grid.Splits(0).DisplayColumns("BackColor2").Button = True

            ' Property, KeyCaption and AlignColumn are hidden, but grid_ButtonClick still reads
            ' and writes them for the current row.
            grid.Splits(0).DisplayColumns("Property").Visible = False
            grid.Splits(0).DisplayColumns("DropDownTable").Button = True
            grid.Splits(0).DisplayColumns("KeyCaption").Visible = False
            grid.Splits(0).DisplayColumns("AlignColumn").Visible = False

            grid.MultiLineExtendColumns()
            grid.VisualStyle = VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = "Form Resource = " & resName
            grid.BorderStyle = BorderStyle.None

            grid.BackColor = MainBackColor
            grid.CaptionStyle.GradientMode = GradientModeEnum.Vertical
            grid.CaptionStyle.BackColor = Color.SkyBlue
            grid.CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.CaptionStyle.ForeColor = Color.Black
            grid.CaptionStyle.Borders.BorderType = BorderTypeEnum.None

            grid.Splits(0).CaptionStyle.GradientMode = GradientModeEnum.Vertical
            grid.Splits(0).CaptionStyle.BackColor = Color.SkyBlue
            grid.Splits(0).CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.Splits(0).CaptionStyle.Borders.BorderType = BorderTypeEnum.None
            grid.Splits(0).CaptionStyle.HorizontalAlignment = AlignHorzEnum.Center

            grid.Splits(0).HeadingStyle.GradientMode = GradientModeEnum.Vertical
            grid.Splits(0).HeadingStyle.BackColor = Color.Silver
            grid.Splits(0).HeadingStyle.BackColor2 = Color.WhiteSmoke
            grid.Splits(0).HeadingStyle.ForeColor = Color.Black
            grid.Splits(0).HeadingStyle.Borders.BorderType = BorderTypeEnum.None
            grid.Splits(0).HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center


            grid.Style.GradientMode = GradientModeEnum.None
            grid.Style.Borders.BorderType = BorderTypeEnum.None
            grid.Style.BackColor = Color.White
            grid.Style.BackColor2 = Color.White
            grid.Style.Wrap = TextWrapping.WrapChar
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            ' Every column gets a button and FetchStyle, so every cell raises ButtonClick and
            ' FetchCellStyle; this overrides the per-column Button settings above, and ButtonClick
            ' acts only on field names it recognizes.
            For Each col In grid.Splits(0).DisplayColumns
                col.FetchStyle = True
                col.Button = True
            Next

            ' The form is shown before the resize and maximize; a failure in either is ignored, so
            ' the form stays visible.
            Me.Show()
            Try

                Call cBuild.resizeFrm(Me)
                Me.WindowState = FormWindowState.Maximized
            Catch ex As Exception

            End Try

        Catch ex As Exception

            cLog.msgBoxComm(ex, True)

        End Try

    End Sub
    ''' <summary>
    ''' Follows the same sequence as editColumn, but binds the whole DataSet through DataMemberGrid,
    ''' does not sort, uses the hierarchical view and builds the grid resource as "EditGridRes".
    ''' </summary>
    Public Overridable Sub editGrid(ByVal cEditGridRes As clsGridRes)
        flagEditCol = False

        clsR = cEditGridRes
        resName = clsR.Name
        Dim col As C1DisplayColumn


        Try

            'Formressource schließen
            If Not cFormRes Is Nothing Then
                cFormRes.close()
                cFormRes = Nothing
            End If
        Catch ex As Exception

        End Try

        'Formressource starten
        Try
            cFormRes = New clsFormRes(Me, "EditGridRes", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try


        Try
            'Gridressource schließen
            If Not cGridRes Is Nothing Then
                cGridRes.close()
                cGridRes = Nothing
            End If

            Dim dataDs As DataSet
            Dim dataMemberName As String


            'Gridressource starten
            dataDs = clsR.DataSource
            dataMemberName = clsR.DataMemberGrid

            clsR.reloadRestStr()

            ' DataMember names the table inside the DataSet that is assigned next, so the grid
            ' binds that table and not the first one.
            grid.DataMember = dataMemberName
            grid.DataSource = dataDs
            Me.Text = "Grid Resource = " & resName
            frmName = Me.Name


            grid.Rebind(False)
            grid.RowHeight = grid.Font.Height * 2
            For Each col In grid.Splits(0).DisplayColumns
                col.AutoSize()
            Next

            cGridRes = New clsGridRes(Me.cFormRes, Me, grid, "EditGridRes", "SystemRes", True, True)

            ' The hierarchical view lets the grid show rows related to each grid-level row in the
            ' DataSet.
            grid.DataView = DataViewEnum.Hierarchical

            ' Name is locked and then hidden a few lines below, so it can be neither seen nor
            ' typed.
            grid.Splits(0).DisplayColumns("Name").Locked = True
            grid.Splits(0).DisplayColumns("BackColor").Button = True
            grid.Splits(0).DisplayColumns("CaptionBackColor").Button = True
            grid.Splits(0).DisplayColumns("CaptionBackColor2").Button = True
            grid.Splits(0).DisplayColumns("SplitBackColor").Button = True
            grid.Splits(0).DisplayColumns("SplitBackColor2").Button = True
            grid.Splits(0).DisplayColumns("HeadBackColor").Button = True
            grid.Splits(0).DisplayColumns("HeadBackColor2").Button = True
            grid.Splits(0).DisplayColumns("DataView").Button = True
            grid.Splits(0).DisplayColumns("Name").Visible = False
            grid.Splits(0).DisplayColumns("Property").Visible = False
            grid.Splits(0).DisplayColumns("KeyCaption").Visible = False
            grid.Splits(0).DisplayColumns("KeySplitCaption").Visible = False
            grid.Splits(0).DisplayColumns("SplitCaptionConnectVar").Visible = False
            ' LanguageKey gets its own Try, so a DataSet without that column still finishes setup.
            ' The other column names here have no such guard, and a missing one sends control to
            ' the outer Catch.
            Try
                grid.Splits(0).DisplayColumns("LanguageKey").Visible = False
            Catch ex As Exception

            End Try

            grid.MultiLineExtendColumns()
            grid.VisualStyle = VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = "Form Resource = " & resName
            grid.BorderStyle = BorderStyle.None

            grid.BackColor = MainBackColor
            grid.CaptionStyle.GradientMode = GradientModeEnum.Vertical
            grid.CaptionStyle.BackColor = Color.SkyBlue
            grid.CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.CaptionStyle.ForeColor = Color.Black
            grid.CaptionStyle.Borders.BorderType = BorderTypeEnum.None

            grid.Splits(0).CaptionStyle.GradientMode = GradientModeEnum.Vertical
            grid.Splits(0).CaptionStyle.BackColor = Color.SkyBlue
            grid.Splits(0).CaptionStyle.BackColor2 = Color.LightSkyBlue
            grid.Splits(0).CaptionStyle.Borders.BorderType = BorderTypeEnum.None
            grid.Splits(0).CaptionStyle.HorizontalAlignment = AlignHorzEnum.Center

            grid.Splits(0).HeadingStyle.GradientMode = GradientModeEnum.Vertical
            grid.Splits(0).HeadingStyle.BackColor = Color.Silver
            grid.Splits(0).HeadingStyle.BackColor2 = Color.WhiteSmoke
            grid.Splits(0).HeadingStyle.ForeColor = Color.Black
            grid.Splits(0).HeadingStyle.Borders.BorderType = BorderTypeEnum.None
            grid.Splits(0).HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center


            grid.Style.GradientMode = GradientModeEnum.None
            grid.Style.Borders.BorderType = BorderTypeEnum.None
            grid.Style.BackColor = Color.White
            grid.Style.BackColor2 = Color.White
            grid.Style.Wrap = TextWrapping.WrapChar
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            For Each col In grid.Splits(0).DisplayColumns
                col.FetchStyle = True
                col.Button = True
            Next

            Me.Show()
            Try

                Call cBuild.resizeFrm(Me)
                Me.WindowState = FormWindowState.Maximized
            Catch ex As Exception

            End Try

        Catch ex As Exception

            cLog.msgBoxComm(ex, True)

        End Try

    End Sub

    ''' <summary>
    ''' A close with reason UserClosing is cancelled and becomes a hide, so the form and clsR remain
    ''' for a later editColumn or editGrid. Only other close reasons reach the cleanup below.
    ''' </summary>
    Private Sub frmEditGridRes_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide() 'unsichtbar machen       
                Exit Sub
            End If


        Catch ex As Exception

        End Try
        ' Separate Try blocks make sure a failure while closing the grid resource does not skip
        ' closing the form resource.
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
    End Sub


    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try

            ' ende calls Close, so this menu item follows the same FormClosing path as the
            ' window's close box.
            Call ende()

        Catch ex As Exception

        End Try
    End Sub

    Public Sub ende()
        Try

            Call Me.Close()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub GridStyleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGridStyle.Click
        Try
            ' Rebuilds the whole form in grid mode for the same resource; editGrid closes and
            ' recreates both resources.
            Call editGrid(clsR)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' UpdateData commits the cell still being edited to the bound table before clsR.update runs;
    ''' without it the last typed value would not be saved. If anything throws, the error is reported
    ''' and the form stays open.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            grid.Update()
            grid.UpdateData()
            clsR.update()

            Call Me.Close()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub


    Private Sub ColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColumnStyle.Click
        Try
            ' Rebuilds the form in column mode for the same resource.
            Call editColumn(clsR)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the color dialog for a cell value that may have the form "color#connectVar". Returns 1
    ''' when the dialog confirms and 0 otherwise. Example: "123#Var1" starts the dialog with "123"
    ''' and "Var1". On cancel, farbe comes back as "123", so callers that always write farbe back
    ''' drop the "#Var1" part.
    ''' </summary>
    Private Function getFarbe(ByRef farbe As String, ByRef connectVar As String) As Long
        Dim eFarbe As frmEditColor
        Dim sAnf As String = ""

        Dim sConnectVarAnf As String = ""

        getFarbe = 0

        Try
            Try

                If Not farbe = "" Then
                    ' Without a '#', Split yields a single element, so the upper bound is 0 and
                    ' the connectVar passed in is used as the start value.
                    Dim sSplit() As String = farbe.Split(CChar("#"))
                    farbe = sSplit(0)
                    sAnf = farbe
                    If sSplit.GetUpperBound(0) > 0 Then
                        sConnectVarAnf = sSplit(1)
                    Else
                        sConnectVarAnf = connectVar
                    End If
                End If
            Catch ex As Exception

            End Try


            ' With an empty farbe, the dialog starts with an empty color and an empty connect
            ' variable.
            eFarbe = New frmEditColor(sAnf, sConnectVarAnf)
            Call eFarbe.ShowDialog()
            If eFarbe.OK Then
                farbe = eFarbe.setColor
                connectVar = eFarbe.setConnectVar
                getFarbe = 1
            End If
            eFarbe.Dispose()
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' On OK, tabStops becomes the typed text exactly as entered, for example "15,10,20"; on cancel
    ''' or error it keeps its old value. The caller ignores the return value.
    ''' </summary>
    Private Function getTabStops(ByRef tabStops As String) As Long
        Dim eTabStops As frmInputModal
        Dim defTabStops As String = tabStops

        getTabStops = 0

        Try


            eTabStops = New frmInputModal("Tabstop Definition z.B: ""15,10,20""", defTabStops, "Tabstops", False, "", "")
            eTabStops.ShowDialog(Me)
            If eTabStops.OK Then
                tabStops = eTabStops.txtInput1.Text
            End If
            eTabStops.Dispose()

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Asks for the number of frozen columns; the prompt shows the display column count of
    ''' clsR.grid. On cancel, frozen keeps its old value.
    ''' </summary>
    Private Function getFrozen(ByRef frozen As String) As Long
        Dim eFrozen As frmInputModal
        Dim defaultInp As String = frozen

        Try

            eFrozen = New frmInputModal("Frozen columns from 1 to " & clsR.grid.Splits(0).DisplayColumns.Count, defaultInp, "Frozen columns", False, "", "")


            eFrozen.ShowDialog(Me)
            If eFrozen.OK Then
                Try
                    frozen = ""
                    ' Val reads the leading number and CInt rounds it: "3" gives "3", "2.7" gives
                    ' "3", "2,5" gives "2", while "0", "-1" or "abc" give "", which means no
                    ' frozen columns.
                    If CInt(Val(eFrozen.txtInput1.Text)) > 0 Then
                        frozen = CInt(Val(eFrozen.txtInput1.Text)).ToString
                    End If

                Catch ex As Exception

                End Try

            End If
            eFrozen.Dispose()
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Dispatches on the DataField of the clicked column. Each branch reads the current row's cell,
    ''' opens a modal editor and writes the result back into the bound row. Any exception ends the
    ''' handler with no message.
    ''' </summary>
    Private Sub grid_ButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.ButtonClick
        Dim sFarbe As String
        Dim sConnectVar As String = ""
        Dim sChar As String = ""

        Try



            sFarbe = ""
            sConnectVar = ""
            sChar = ""
            ' Caption editing also updates the hidden LanguageKey, AlignColumn and Property cells
            ' of the same row and may register the new text as a resource value.
            If e.Column.DataColumn.DataField = "Caption" Then

                Dim sPreCaption As String = "-1"
                Dim sCaption As String = ""
                sConnectVar = ""
                sChar = ""
                Dim sKeyCaption As String = ""
                If flagEditCol Then
                    'columns
                    sKeyCaption = grid(grid.Row, "KeyCaption").ToString
                Else
                    'grid
                    sKeyCaption = grid(grid.Row, "KeyCaption").ToString
                End If

                Try
                    ' When clsR handles language columns externally, sPreCaption stays "-1"; if
                    ' LanguageKey cannot be read, it becomes "". Both values are passed to the
                    ' editor and decide what LanguageKey gets after OK.
                    If Not clsR.handleLangColExtern Then
                        sPreCaption = grid(grid.Row, "LanguageKey").ToString
                    End If
                Catch ex As Exception
                    sPreCaption = ""
                End Try


                Dim edUserText As frmEditUserText

                sCaption = grid(grid.Row, e.ColIndex).ToString

                Dim controlProp As New clsControlProperty(grid(grid.Row, "Property").ToString, "GridCaption")
                Try
                    ' AlignColumn exists only in the column table, so in grid mode the alignment
                    ' is left empty.
                    If grid.Columns.IndexOf("AlignColumn") >= 0 Then
                        controlProp.sAlignment = grid(grid.Row, "AlignColumn").ToString
                    End If
                Catch ex As Exception
                    controlProp.sAlignment = ""
                End Try
                ' Only the text before '#' is edited; on OK the whole cell is overwritten with the
                ' edited text, so any suffix after '#' is not kept.
                Dim sSplit() As String = sCaption.Split(CChar("#"))
                sCaption = sSplit(0)

                If flagEditCol Then
                    ' Only column mode passes controlProp, which carries the row's property string
                    ' and alignment to the editor.
                    edUserText = New frmEditUserText("GridCaption", sCaption, Nothing, Nothing, controlProp, sKeyCaption, sPreCaption)
                Else
                    edUserText = New frmEditUserText("GridCaption", sCaption, Nothing, Nothing, Nothing, sKeyCaption, sPreCaption)
                End If
                edUserText.ShowDialog()
                If edUserText.OK Then
                    grid(grid.Row, e.ColIndex) = edUserText.setUserText


                    'Grid Header does not have connectVar!!! --> select connect variables in Columns, showmiddle tries to use it and fails!
                    If Not sCaption = edUserText.setUserText Then
                        ' The resource value under KeyCaption is written only when the text
                        ' actually changed, so confirming unchanged text adds nothing.
                        res.addResourceVal(edUserText.setUserText, sKeyCaption, True)
                    End If
                    ' "-1" means no language key was read from the row; the row then stores "0"
                    ' instead of the editor's language key.
                    If sPreCaption = "-1" Then
                        grid(Me.grid.Row, "LanguageKey") = "0"
                    Else
                        grid(grid.Row, "LanguageKey") = edUserText.setLangKey
                    End If

                    Try
                        If grid.Columns.IndexOf("AlignColumn") >= 0 Then
                            grid(grid.Row, "AlignColumn") = edUserText.setAlignCol
                        End If
                    Catch ex As Exception

                    End Try

                    ' Property is rewritten from the editor on every OK, even when the caption
                    ' text is unchanged.
                    grid(Me.grid.Row, "Property") = edUserText.setProperty.ToString

                End If
                edUserText.Dispose()

            End If

            ' Split captions carry a connect variable from the hidden SplitCaptionConnectVar
            ' column and no language key, so "-1" is passed and LanguageKey is left untouched.
            If e.Column.DataColumn.DataField = "SplitCaption" Then

                Dim sCaption As String = ""
                sConnectVar = ""
                sChar = ""

                Dim sKeySplitCaption As String = ""

                sKeySplitCaption = grid(grid.Row, "KeySplitCaption").ToString
                sConnectVar = grid(grid.Row, "SplitCaptionConnectVar").ToString

                Dim edUserText As frmEditUserText

                sCaption = grid(grid.Row, e.ColIndex).ToString

                Dim controlProp As New clsControlProperty(grid(grid.Row, "Property").ToString, "SplitCaption")
                Dim sSplit() As String = sCaption.Split(CChar("#"))
                sCaption = sSplit(0)

                edUserText = New frmEditUserText(Nothing, sCaption, sConnectVar, Nothing, Nothing, sKeySplitCaption, "-1")

                edUserText.ShowDialog()
                If edUserText.OK Then
                    grid(grid.Row, e.ColIndex) = edUserText.setUserText
                    grid(grid.Row, "SplitCaptionConnectVar") = edUserText.setConnectVar
                    If Not sCaption = edUserText.setUserText Then
                        res.addResourceVal(edUserText.setUserText, sKeySplitCaption, True)
                    End If
                End If
                edUserText.Dispose()




            End If


            ' Every color column follows the same pattern: sConnectVar is cleared so a value from
            ' an earlier branch is not reused, getFarbe's return is ignored, and the cell is
            ' written back whether or not the dialog confirmed.
            If e.Column.DataColumn.DataField = "BackColor" Then
                sFarbe = grid(Me.grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(Me.grid.Row, e.ColIndex) = sFarbe
            End If

            If e.Column.DataColumn.DataField = "BackColor2" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If

            If e.Column.DataColumn.DataField = "CaptionBackColor" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If

            If e.Column.DataColumn.DataField = "CaptionBackColor2" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If

            If e.Column.DataColumn.DataField = "SplitBackColor" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If

            If e.Column.DataColumn.DataField = "SplitBackColor2" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If

            If e.Column.DataColumn.DataField = "HeadBackColor" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If

            If e.Column.DataColumn.DataField = "HeadBackColor2" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If

            ' Image paths are stored relative to appPath\Bilder unless they contain ':', which
            ' marks a full path. For a relative value such as "icons\a.png", that file is
            ' preselected and its folder opened.
            If e.Column.DataColumn.DataField = "Image" Then
                Dim dir As System.Windows.Forms.OpenFileDialog = New OpenFileDialog()
                dir.InitialDirectory = appPath + "\Bilder"
                Dim drc As System.Windows.Forms.DialogResult
                Dim sPath As String
                Try

                    sPath = grid(grid.Row, e.ColIndex).ToString
                    If Not sPath = "" Then
                        If Not sPath.Contains(":") Then
                            sPath = appPath + "\Bilder\" + sPath
                            dir.FileName = sPath
                            sPath = System.IO.Path.GetDirectoryName(sPath)
                            dir.InitialDirectory = sPath
                        End If
                    End If
                Catch ex As Exception

                End Try
                drc = dir.ShowDialog()

                If drc = Windows.Forms.DialogResult.OK Then
                    sPath = dir.FileName
                    If Not sPath = "" Then
                        ' Removes the Bilder prefix from the chosen file name, with case ignored
                        ' and all occurrences replaced: appPath\Bilder\icons\a.png is stored as
                        ' "icons\a.png", while a file outside that folder keeps its full path.
                        sPath = Replace(sPath, appPath + "\Bilder\", "", 1, -1, CompareMethod.Text)
                    End If

                    grid(grid.Row, e.ColIndex) = sPath

                End If


            End If

            ' The editor's return value is written back to the cell without any check.
            If e.Column.DataColumn.DataField = "UserFkt" Then
                Dim eUserFkt As New frmEditUserFkt
                Dim ufkt As String
                ufkt = grid(grid.Row, e.ColIndex).ToString
                ufkt = eUserFkt.edit(ufkt)
                grid(grid.Row, e.ColIndex) = ufkt

            End If


            If e.Column.DataColumn.DataField = "EnabledUserRights" Then
                Dim eUserRights As New frmEditUserRights
                Dim dummy As String = ""
                Dim sRights As String

                sRights = grid(grid.Row, e.ColIndex).ToString
                sRights = eUserRights.edit(sRights, dummy, frmEditUserRights.enumRightType.EnabledUserRights, "", Nothing, "")
                grid(grid.Row, e.ColIndex) = sRights


            End If

            ' The rights editor may return "rights#flag". The part before '#' goes into the
            ' current cell; a flag other than "0" also copies it to the other rows, as the loop
            ' below shows.
            If e.Column.DataColumn.DataField = "VisibleUserRights" Then
                Dim eUserRights As New frmEditUserRights
                Dim dummy As String = ""
                Dim sRights As String
                Dim sSplit() As String

                sRights = grid(grid.Row, e.ColIndex).ToString
                Dim tmpGridCapt As String = grid(grid.Row, "Caption").ToString
                sRights = eUserRights.edit(sRights, dummy, frmEditUserRights.enumRightType.VisibleUserRights, tmpGridCapt, clsR, "")
                If sRights.Contains("#") Then
                    sSplit = sRights.Split(CChar("#"))
                    grid(grid.Row, e.ColIndex) = sSplit(0)
                    If Not sSplit(1) = "0" Then
                        Dim i As Integer
                        Dim tmpCaption As String
                        For i = 0 To grid.RowCount - 1
                            ' Column 0 of each row is lowercased, so the excluded words match in
                            ' any case. Example: with "R1#1", a row whose first column is
                            ' "Auftrag" gets "R1", while a row whose first column is "Bezeichnung"
                            ' keeps its value.
                            tmpCaption = grid(i, 0).ToString.ToLower
                            If Not tmpCaption.Contains("bezeichnung") AndAlso Not tmpCaption.Contains("ident") AndAlso _
                               Not tmpCaption.Contains("index") AndAlso Not tmpCaption.Contains("wkznr") AndAlso _
                               Not tmpCaption.Contains("visible") Then
                                grid(i, e.ColIndex) = sSplit(0)
                            End If
                        Next
                    End If
                Else
                    grid(grid.Row, e.ColIndex) = sRights
                End If
            End If

            If e.Column.DataColumn.DataField = "LockedUserRights" Then
                Dim eUserRights As New frmEditUserRights
                Dim dummy As String = ""
                Dim sRights As String

                sRights = grid(grid.Row, e.ColIndex).ToString
                sRights = eUserRights.edit(sRights, dummy, frmEditUserRights.enumRightType.LockedUserRights, "", Nothing, "")
                grid(grid.Row, e.ColIndex) = sRights


            End If

            If e.Column.DataColumn.DataField = "DropDownTable" Then
                Dim edd As New frmEditDropDown
                Dim dropTable As String
                Dim sCellInfo As String = ""

                Try
                    ' The DataField of the current row is shown to the dropdown editor as context;
                    ' if that column is missing, the label stays empty.
                    sCellInfo = "Column : " & grid.Columns("DataField").CellText(grid.Row)

                Catch ex As Exception

                End Try
                dropTable = e.Column.DataColumn.CellText(grid.Row)
                dropTable = edd.Show(dropTable, sCellInfo)
                grid(grid.Row, e.ColIndex) = dropTable


            End If


            ' The view value is written back only when the dialog confirms; on cancel the cell is
            ' left as it was.
            If e.Column.DataColumn.DataField = "DataView" Then
                Dim sDataview As String
                Dim edDv As frmEditDataView

                sDataview = grid(grid.Row, e.ColIndex).ToString
                edDv = New frmEditDataView(sDataview)

                edDv.ShowDialog()
                If edDv.OK Then
                    grid(grid.Row, e.ColIndex) = edDv.setDataView
                End If
                edDv.Dispose()
            End If

            ' On OK the cell receives setFontSize from the font dialog; on cancel it stays as it
            ' was.
            If e.Column.DataColumn.DataField = "Font" Then
                Dim tmpFont As String
                Dim eFont As frmEditGridFont

                tmpFont = grid(grid.Row, e.ColIndex).ToString
                eFont = New frmEditGridFont(tmpFont)

                eFont.ShowDialog()
                If eFont.OK Then
                    grid(grid.Row, e.ColIndex) = eFont.setFontSize
                End If
                eFont.Dispose()
            End If


            ' AlternatingRows is edited as a color through the same getFarbe path as the other
            ' color columns.
            If e.Column.DataColumn.DataField = "AlternatingRows" Then
                sFarbe = grid(grid.Row, e.ColIndex).ToString
                sConnectVar = ""
                getFarbe(sFarbe, sConnectVar)
                grid(grid.Row, e.ColIndex) = sFarbe
            End If
            If e.Column.DataColumn.DataField = "TabStops" Then
                Dim sTabstops As String = grid(grid.Row, e.ColIndex).ToString
                getTabStops(sTabstops)
                grid(grid.Row, e.ColIndex) = sTabstops
            End If
            ' The cell is always written back; getFrozen changes sFrozen only when its dialog
            ' confirms.
            If e.Column.DataColumn.DataField = "Frozen" Then
                Dim sFrozen As String = grid(grid.Row, e.ColIndex).ToString
                getFrozen(sFrozen)
                grid(grid.Row, e.ColIndex) = sFrozen
            End If

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Runs for every cell because editColumn and editGrid set FetchStyle on every column. prop is
    ''' the first column of the row and is used below as an image key for Caption cells. Any
    ''' exception leaves the rest of the style for that cell unset.
    ''' </summary>
    Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle

        Try
            Dim prop As String = grid(e.Row, 0).ToString
            Dim field As String = e.Column.DataColumn.DataField
            Dim fieldAllowed As String
            Dim allow As Boolean = False

            fieldAllowed = prop

            Select Case field
                Case "Caption", "SplitCaption", "UserRights", "Image", "BackColor", "BackColor2", "CaptionBackColor", "CaptionBackColor2", "SplitBackColor", "SplitBackColor2", _
                "HeadBackColor", "HeadBackColor2", "DataView", "Font"
                    allow = True
            End Select

            allow = False
            If allow Then
                e.CellStyle.ResetBackColor()
                e.CellStyle.Locked = False
            Else
                e.CellStyle.BackColor = Color.Snow
                e.CellStyle.Locked = True
            End If
            'Vorabchecks farben:
            Dim sFarbe As String

            ' Color cells hold a signed 32-bit ARGB value as text, which is shown as the cell's
            ' own background. A value with a "#connectVar" suffix fails Convert.ToInt32 and is
            ' caught by the outer Try.
            If field = "BackColor" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If
            If field = "BackColor2" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If
            If field = "CaptionBackColor" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If
            If field = "CaptionBackColor2" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If
            If field = "SplitBackColor" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If
            If field = "SplitBackColor2" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If
            If field = "HeadBackColor" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If
            If field = "HeadBackColor2" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.BackColor = Color.FromArgb(Convert.ToInt32(sFarbe))
                End If


            End If

            If field = "DataView" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                End If


            End If


            ' A rights cell that is not empty shows an icon from fRefresh.imgEditFrm at its top
            ' left; an empty cell gets no icon.
            If field = "VisibleUserRights" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("Visible")
                    e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                End If

            End If

            If field = "LockedUserRights" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("Locked")
                    e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                End If
            End If

            If field = "EnabledUserRights" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("Locked")
                    e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                End If

            End If


            ' The Caption icon is the image keyed by prop when the image list has it, and "Menu"
            ' otherwise. A non-empty TextConnectVar replaces these with "ButtonPLCFkt" or
            ' "PLCFkt". Reading TextConnectVar throws when that column is absent.
            If field = "Caption" Then
                Dim connectvar As String
                connectvar = grid(e.Row, "TextConnectVar").ToString
                If fRefresh.imgEditFrm.Images.ContainsKey(prop) Then
                    If Not connectvar = "" Then
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("ButtonPLCFkt")
                        e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                    Else
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images(prop)
                        e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                    End If
                Else
                    If Not connectvar = "" Then
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("PLCFkt")
                        e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                    Else
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("Menu")
                        e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                    End If

                End If
            End If

            If field = "Image" Then
                sFarbe = e.Column.DataColumn.CellText(e.Row)
                If Not sFarbe = "" Then
                    ' Relative image paths are read as relative to appPath\Bilder; full paths are
                    ' used as stored. A missing file resets the foreground image, so the cell
                    ' shows no picture instead of one left from an earlier fetch.
                    sFarbe = System.IO.Path.Combine(appPath & "\Bilder", sFarbe)
                    If System.IO.File.Exists(sFarbe) Then
                        Try
                            ' If the image fails to load, the exception is ignored and the cell
                            ' keeps whatever foreground image it already had.
                            e.CellStyle.ForegroundImage = getCachedImage(imageCache, sFarbe)
                            e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.TopLeft
                        Catch ex As Exception

                        End Try
                    Else
                        e.CellStyle.ResetForegroundImage()
                    End If
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Escape hides the form just as a user close does: nothing is saved and neither resource is
    ''' closed, so unsaved edits stay in the bound data.
    ''' </summary>
    Private Sub frmEditGridRes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Attaches style icon information to each menu item's Tag; a failure is ignored and the menu
    ''' still works.
    ''' </summary>
    Private Sub frmEditGridRes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            Dim cAppData As New clsAppData
            cAppData = New clsAppData

            cAppData.WriteStyleIconInfoToCtrlTag(mnuSave, projStyleIcons.StyleIcons.DefIconNames.SaveGreen, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuColumnStyle, projStyleIcons.StyleIcons.DefIconNames.Table_ColStyle, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuGridStyle, projStyleIcons.StyleIcons.DefIconNames.Table_GridStyle, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuPrint, projStyleIcons.StyleIcons.DefIconNames.Print, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuExport, projStyleIcons.StyleIcons.DefIconNames.Export, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuDeleteUnusedColumns, projStyleIcons.StyleIcons.DefIconNames.MinusTable, -1)
            cAppData.WriteStyleIconInfoToCtrlTag(mnuExit, projStyleIcons.StyleIcons.DefIconNames.Shutdown, -1)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        Try
            ' Printing and exporting work on the edited resource clsR, not on this form's grid
            ' resource.
            clsR.printGrid()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        Try
            clsR.exportGrid()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After clsR.removeOldColumns, editColumn rebuilds the column view so the grid matches the
    ''' remaining columns. The second Try runs even if the removal failed.
    ''' </summary>
    Private Sub mnuDeleteUnusedColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteUnusedColumns.Click
        Try
            clsR.removeOldColumns()

        Catch ex As Exception

        End Try
        Try
            editColumn(clsR)
        Catch ex As Exception

        End Try
    End Sub
End Class
