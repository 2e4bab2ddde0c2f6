' Sizes C1TrueDBGrid grids and shows their columns, using two data sets that are read from and
' written to XML: ds holds resource rows and column entries, and lds holds column and row layout.
' loadSettings must fill both sets before getLangColumns uses lds; if it has not, the steps of
' getLangColumns fail and the errors are swallowed. getLangColumns adds each display column to
' ColumnLayout, hides columns that belong to other languages, and hands the stored row height to
' setRowHeight. setRowHeight either applies font sizes from the settings and works out heights
' from them, or takes the given height and works out font sizes from it, using the HrFromSi and
' SiFromHr tables. removeOldColumns drops column entries that no longer match the grid, and
' saveSettings writes ds and then calls saveLayout.
Imports C1.Win.C1TrueDBGrid
Imports System.IO
Partial Public Class clsGridRes
    ''' <summary>
    ''' Works on split 0 only and always returns 1. Errors in the column loop are reported through
    ''' cLog, while errors in the scaling part are swallowed.
    ''' </summary>
    Friend Function getLangColumns(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As Integer
        Dim item As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim dataField As String
        Dim langId As clsConnBuilder.enumLanguageID
        Dim flagVisible As Boolean
        Dim nrDatensatz As System.Data.DataRow = Nothing
        Try 'LayoutInformation hinzufügen
            For Each item In grid.Splits(0).DisplayColumns
                ' dataField is reset on every pass, so a failed lookup leaves "" rather than the
                ' previous column's name, and the visibility step below then runs getLangID on "".
                dataField = ""
                Try
                    dataField = item.DataColumn.DataField
                    ' A column with no DataField is keyed by its caption, which is the same rule
                    ' removeOldColumns uses.
                    If dataField = "" Then
                        dataField = item.DataColumn.Caption
                    End If
                    ' Rows.Find searches by ColumnLayout's primary key; a table without one
                    ' throws, the catch below swallows it, and the column is simply not added.
                    nrDatensatz = lds.Tables("ColumnLayout").Rows.Find(dataField)
                    If nrDatensatz Is Nothing Then
                        ' A new entry gets -1 for width, height and ordinal, and flagSaveLayout
                        ' marks lds as changed so it gets written later.
                        nrDatensatz = lds.Tables("ColumnLayout").NewRow()
                        nrDatensatz.Item("Column") = dataField
                        nrDatensatz.Item("Width") = -1
                        nrDatensatz.Item("Height") = -1
                        nrDatensatz.Item("Ordinal") = -1
                        lds.Tables("ColumnLayout").Rows.Add(nrDatensatz)
                        flagSaveLayout = True
                    End If
                Catch ex As Exception

                End Try

                If dataField = "index" Then
                    flagVisible = False
                Else
                    langId = getLangID(dataField)
                    ' A neutral column shows for everyone; a language column shows only when its
                    ' language equals cUser.currentMember, so of two columns for two languages
                    ' only the current member's one stays visible.
                    If langId = clsConnBuilder.enumLanguageID.LG_Neutral Then
                        flagVisible = True
                    Else
                        If cUser.currentMember = langId Then
                            flagVisible = True
                        Else
                            flagVisible = False
                        End If
                    End If
                End If
                item.Visible = flagVisible
                ' A hidden column is also locked and cannot take focus, so it cannot be edited or
                ' reached with the keyboard.
                item.Locked = Not flagVisible
                item.AllowFocus = flagVisible
            Next
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Try 'Grid skalieren
            Dim zeile As Integer
            Dim hr As Integer
            Dim frow As DataRow
            ' The minimum row height is the font's pixel height plus 3; for example, a Font.Height
            ' of 16 gives 19.
            hr = grid.Font.Height + 3
            ' RowLayout keeps a single row. The first call fills it from the grid (the larger of
            ' RowHeight and the minimum, plus both view widths), and later calls only read row 0.
            If lds.Tables("RowLayout").Rows.Count = 0 Then            ' nur default schreiben
                If grid.RowHeight > hr Then hr = grid.RowHeight
                frow = lds.Tables("RowLayout").NewRow
                frow.Item("Height") = hr
                hr = grid.ViewCaptionWidth
                frow.Item("ViewCaptionWidth") = hr
                hr = grid.ViewColumnWidth
                frow.Item("ViewColumnWidth") = hr
                lds.Tables("RowLayout").Rows.Add(frow)
            Else
                frow = lds.Tables("RowLayout").Rows(0)
            End If
            Try
                hr = grid.Font.Height + 3
                ' The stored height is raised to the minimum. If reading it throws, zeile stays 0,
                ' and setRowHeight raises that to 16 on the path where it uses the passed height.
                zeile = frow.Item("Height").ToString
                If zeile < hr Then zeile = hr
            Catch ex As Exception

            End Try
            ' setRowHeight overwrites zeile on its fixed-font path, so the stored height only
            ' matters when fonts follow the height.
            setRowHeight(zeile, grid)
            Try
                hr = frow.Item("ViewCaptionWidth")
                ' Only positive stored widths are applied; zero or negative values leave the
                ' grid's own width unchanged.
                If hr > 0 Then grid.ViewCaptionWidth = hr
                hr = frow.Item("ViewColumnWidth")
                If hr > 0 Then grid.ViewColumnWidth = hr
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Return 1
    End Function
    ''' <summary>
    ''' Multiplies the table height by the number of caption lines and then adds the padding; for
    ''' example, size 9, add 2 and capLines 2 give 23*2+2 = 48.
    ''' </summary>
    Private Function HrFromSi(ByVal size As Single, ByVal add As Short, ByVal capLines As Short) As Integer
        Dim retVal As Integer = HrFromSi(size)
        Try
            retVal = (retVal * capLines) + add
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Adds padding to the table height; for example, size 12 with add 2 gives 30+2 = 32, which is
    ''' the value used as a minimum for the caption bars.
    ''' </summary>
    Private Function HrFromSi(ByVal size As Single, ByVal add As Short) As Integer
        Dim retVal As Integer = HrFromSi(size)
        Try
            retVal += add
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' A step table from font size to row height: sizes below 5 give 10, and 18 or more give 48.
    ''' Math.Round rounds halves to even, so 8.5 becomes 8 (height 20) and 9.5 becomes 10 (height
    ''' 25). A negative size overflows the UInteger conversion, the catch swallows it, and 10 is
    ''' returned.
    ''' </summary>
    Private Function HrFromSi(ByVal size As Single) As Integer
        Dim retVal As Integer = 10
        Dim dsize As UInteger = 0
        Try
            dsize = Math.Round(size)
            If dsize >= 5 Then retVal = 14
            If dsize >= 7 Then retVal = 18
            If dsize >= 8 Then retVal = 20
            If dsize >= 9 Then retVal = 23
            If dsize >= 10 Then retVal = 25
            If dsize >= 11 Then retVal = 27
            If dsize >= 12 Then retVal = 30
            If dsize >= 13 Then retVal = 32
            If dsize >= 14 Then retVal = 35
            If dsize >= 15 Then retVal = 37
            If dsize >= 16 Then retVal = 40
            If dsize >= 17 Then retVal = 44
            If dsize >= 18 Then retVal = 48
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' The reverse step table: 22 gives 10, 26 gives 12, and anything over 30 starts at 14. Growth
    ''' past 14 and the caps apply only when cf is given.
    ''' </summary>
    Private Function SiFromHr(ByVal hr As Integer, ByVal cf As clsFontGridData) As Integer
        Dim retVal As Integer = 5
        Try
            If hr > 10 Then retVal = 6
            If hr > 15 Then retVal = 8
            If hr > 17 Then retVal = 9
            If hr > 20 Then retVal = 10
            If hr > 23 Then retVal = 11
            If hr > 25 Then retVal = 12
            If hr > 27 Then retVal = 13
            If hr > 30 Then retVal = 14
            If cf IsNot Nothing Then
                If cf.sFontGrid <> "" Then
                    If hr > 30 Then
                        ' Adds about one font point for every two pixels past 29. For example, hr
                        ' 35 gives 6/2-0.5 = 2.5, which rounds to even as 2, so the result is 16;
                        ' hr 36 gives 3, so 17. The result is then capped at cf.fontGrid.
                        Dim delta As Integer = Math.Round((hr - 29) / 2 - 0.5)
                        retVal += delta
                    End If
                    If retVal > cf.fontGrid Then
                        retVal = cf.fontGrid
                    End If
                Else
                    ' Without a grid font in the settings, a positive maxGridFontSize caps the
                    ' result; when cf is Nothing, neither cap applies.
                    If maxGridFontSize > 0 Then
                        If retVal > maxGridFontSize Then retVal = maxGridFontSize
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Returns Wrap when flagWrapTextCellOnOff is set, and otherwise the enum's value 0.
    ''' </summary>
    Private Function getWrapMode() As C1.Win.C1TrueDBGrid.TextWrapping
        Dim wm As C1.Win.C1TrueDBGrid.TextWrapping = 0
        Try
            If modConnBuilder.flagWrapTextCellOnOff Then wm = C1.Win.C1TrueDBGrid.TextWrapping.Wrap
        Catch ex As Exception

        End Try
        Return wm
    End Function
    ''' <summary>
    ''' Has two paths. With fixed fonts, fonts come from the settings and heights follow from them;
    ''' otherwise the passed height sets RowHeight and the font size follows from it. In both cases
    ''' the caption bars are kept at least as tall as their font needs.
    ''' </summary>
    Private Sub setRowHeight(ByVal hr As Integer, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Dim cf As clsFontGridData = Nothing
        Dim isMultiline As Boolean = False
        Try
            ' Caps the requested height at 200 pixels.
            If hr > 200 Then hr = 200
        Catch ex As Exception

        End Try
        Try
            Dim flag As Boolean
            ' Font settings come from the "Grid" resource row that matches grid.Name. If this
            ' fails, cf stays Nothing and the fixed-font block is skipped.
            Dim nr As DataRow = getRow("Grid", grid.Name, flag)
            cf = New clsFontGridData(nr.Item("Font"))
            'Test of Multiline caption
            Try
                ' Only visible columns in non-inverted views are checked; a caption containing
                ' vbCr later forces at least two caption lines.
                If grid.DataView <> C1.Win.C1TrueDBGrid.DataViewEnum.Inverted Then
                    Dim item1 As C1DisplayColumn
                    For Each item1 In grid.Splits(0).DisplayColumns
                        If item1.Visible Then
                            isMultiline = isMultiline Or item1.DataColumn.Caption.Contains(vbCr)
                        End If
                    Next
                End If
            Catch ex1 As Exception

            End Try
            'End Test
            Try
                ' The fixed-font path runs when auto-resize is off or a fixed row height is set,
                ' and it replaces hr. Exit Sub skips the second block, but an exception here falls
                ' through to the second block, which then uses the passed hr.
                If flagAutoResizeFont = False Or modConnBuilder.fixedGridRowHeightOnOff > 0 Then
                    If cf.sFontGrid <> "" Then
                        If cf.fontGrid <> grid.Style.Font.Size Then
                            grid.Style.Font = New Font(grid.Style.Font.Name, cf.fontGrid)
                        End If
                    Else
                        If defFontSize <> grid.Style.Font.Size Then
                            grid.Style.Font = New Font(grid.Style.Font.Name, defFontSize)
                        End If
                    End If
                    ' In the inverted view the caption style takes the caption font, and the
                    ' heading style takes the grid font.
                    If grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted Then
                        If cf.sFontCap <> "" Then
                            If cf.fontCap <> grid.CaptionStyle.Font.Size Then
                                grid.CaptionStyle.Font = New Font(grid.CaptionStyle.Font.Name, cf.fontCap)
                            End If
                        Else
                            If defCapFontSize <> grid.CaptionStyle.Font.Size Then
                                grid.CaptionStyle.Font = New Font(grid.CaptionStyle.Font.Name, defCapFontSize)
                            End If
                        End If
                        If cf.sFontGrid <> "" Then
                            If cf.fontGrid <> grid.HeadingStyle.Font.Size Then
                                grid.HeadingStyle.Font = New Font(grid.HeadingStyle.Font.Name, cf.fontGrid)
                            End If
                        Else
                            If defFontSize <> grid.HeadingStyle.Font.Size Then
                                grid.HeadingStyle.Font = New Font(grid.HeadingStyle.Font.Name, defFontSize)
                            End If
                        End If

                        ' The base height is 21, or the table height of defaultGridFontSize when
                        ' heights are fixed. It is raised to the grid font's table height; for
                        ' example, a grid font of 12 gives 30, which beats 21.
                        hr = 21
                        If fixedGridRowHeightOnOff > 0 Then
                            If defaultGridFontSize > 0 Then
                                hr = HrFromSi(defaultGridFontSize)
                            End If
                        End If
                        If hr < HrFromSi(grid.Style.Font.Size) Then hr = HrFromSi(grid.Style.Font.Size)
                        Dim item As C1.Win.C1TrueDBGrid.C1DisplayColumn
                        For Each item In grid.Splits(0).DisplayColumns
                            ' Columns whose DataField starts with "Bezeichnung" get two rows'
                            ' height, or capLines rows when sCapLines is set; for example, hr 25
                            ' with capLines 3 gives 75.
                            If item.DataColumn.DataField.StartsWith("Bezeichnung") Then
                                If cf.sCapLines = "" Then
                                    item.Height = (2 * hr)
                                Else
                                    item.Height = (hr * cf.capLines)
                                End If
                            Else
                                item.Height = hr
                            End If
                        Next
                        ' In the inverted view each column's Height, set above, carries the size,
                        ' and RowHeight is set to 19.
                        grid.RowHeight = 19
                        If grid.CaptionHeight < HrFromSi(grid.CaptionStyle.Font.Size, 2) Then grid.CaptionHeight = HrFromSi(grid.CaptionStyle.Font.Size, 2)
                        If grid.Splits(0).CaptionHeight < HrFromSi(grid.CaptionStyle.Font.Size, 2) Then grid.Splits(0).CaptionHeight = HrFromSi(grid.CaptionStyle.Font.Size, 2)
                    Else
                        If cf.sFontCap <> "" Then
                            If cf.fontCap <> grid.HeadingStyle.Font.Size Then
                                grid.HeadingStyle.Font = New Font(grid.HeadingStyle.Font.Name, cf.fontCap)
                            End If
                        Else
                            If defCapFontSize <> grid.HeadingStyle.Font.Size Then
                                grid.HeadingStyle.Font = New Font(grid.HeadingStyle.Font.Name, defCapFontSize)
                            End If
                        End If
                        ' The caption font is kept at the heading font's size.
                        If grid.CaptionStyle.Font.Size <> grid.HeadingStyle.Font.Size Then
                            grid.CaptionStyle.Font = New Font(grid.CaptionStyle.Font.Name, grid.HeadingStyle.Font.Size)
                        End If
                        hr = 21
                        If fixedGridRowHeightOnOff > 0 Then
                            If defaultGridFontSize > 0 Then
                                hr = HrFromSi(defaultGridFontSize)
                            End If
                        End If
                        If hr < HrFromSi(grid.Style.Font.Size) Then hr = HrFromSi(grid.Style.Font.Size)
                        grid.RowHeight = hr

                        hr = 21
                        If fixedGridRowHeightOnOff > 0 Then
                            If defaultGridCapFontSize > 0 Then
                                hr = HrFromSi(defaultGridCapFontSize)
                            End If
                        End If
                        ' Raising capLines changes this local cf, so it affects only the height
                        ' set below.
                        If isMultiline And cf.capLines <= 1 Then cf.capLines = 2
                        ' For example, a default caption size of 9 gives hr 23, and two lines then
                        ' give a height of 46.
                        grid.Splits(0).ColumnCaptionHeight = cf.capLines * hr
                        If grid.CaptionHeight < HrFromSi(grid.HeadingStyle.Font.Size, 2) Then grid.CaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
                        If grid.Splits(0).CaptionHeight < HrFromSi(grid.HeadingStyle.Font.Size, 2) Then grid.Splits(0).CaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
                    End If
                    ' The column caption height is kept at least at the heading font's table
                    ' height plus 2.
                    If grid.Splits(0).ColumnCaptionHeight < HrFromSi(grid.HeadingStyle.Font.Size, 2) Then grid.Splits(0).ColumnCaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            ' The auto path uses the passed height with a floor of 16 and works out cell font
            ' sizes from it through SiFromHr.
            If hr < 16 Then hr = 16
            If grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted Then
                If cf.sFontCap <> "" Then
                    If cf.fontCap <> grid.CaptionStyle.Font.Size Then
                        grid.CaptionStyle.Font = New Font(grid.CaptionStyle.Font.Name, cf.fontCap)
                    End If
                Else
                    If defCapFontSize <> grid.CaptionStyle.Font.Size Then
                        grid.CaptionStyle.Font = New Font(grid.CaptionStyle.Font.Name, defCapFontSize)
                    End If
                End If
                ' The split's caption font is kept at the same size as the grid's caption font.
                If grid.Splits(0).CaptionStyle.Font.Size <> grid.CaptionStyle.Font.Size Then
                    grid.Splits(0).CaptionStyle.Font = New Font(grid.Splits(0).CaptionStyle.Font.Name, grid.CaptionStyle.Font.Size)
                End If
                Dim item As C1.Win.C1TrueDBGrid.C1DisplayColumn
                For Each item In grid.Splits(0).DisplayColumns
                    If item.DataColumn.DataField.StartsWith("Bezeichnung") Then
                        If cf.sCapLines = "" Then
                            item.Height = (2 * hr)
                        Else
                            item.Height = (hr * cf.capLines)
                        End If
                    Else
                        item.Height = hr
                    End If
                Next
                grid.RowHeight = hr
                ' For example, hr 25 gives size 11, which is then capped at the configured grid
                ' font size when one is set.
                Dim fs As Integer = SiFromHr(hr, cf)
                If cf.sFontGrid <> "" Then
                    If fs > cf.fontGrid Then fs = cf.fontGrid
                End If
                If grid.Style.Font.Size <> fs Then
                    grid.Style.Font = New Font(grid.Style.Font.Name, fs)
                End If
                ' In the inverted view the headings use the same size as the cells.
                If grid.HeadingStyle.Font.Size <> fs Then
                    grid.HeadingStyle.Font = New Font(grid.HeadingStyle.Font.Name, fs)
                End If
                If grid.CaptionHeight < HrFromSi(grid.CaptionStyle.Font.Size, 2) Then grid.CaptionHeight = HrFromSi(grid.CaptionStyle.Font.Size, 2)
                If grid.Splits(0).CaptionHeight < HrFromSi(grid.CaptionStyle.Font.Size, 2) Then grid.Splits(0).CaptionHeight = HrFromSi(grid.CaptionStyle.Font.Size, 2)
            Else
                grid.RowHeight = hr
                Dim fs As Integer = SiFromHr(hr, cf)
                If cf.sFontGrid <> "" Then
                    If fs > cf.fontGrid Then fs = cf.fontGrid
                End If
                If grid.Style.Font.Size <> fs Then
                    grid.Style.Font = New Font(grid.Style.Font.Name, fs)
                End If
                If isMultiline And cf.capLines <= 1 Then cf.capLines = 2
                ' For example, a heading font of 9 with a multiline caption (capLines raised to 2)
                ' gives 23*2+2 = 48.
                hr = HrFromSi(grid.HeadingStyle.Font.Size, 2, cf.capLines)
                grid.Splits(0).ColumnCaptionHeight = hr
                If grid.CaptionStyle.Font.Size <> grid.HeadingStyle.Font.Size Then
                    grid.CaptionStyle.Font = New Font(grid.CaptionStyle.Font.Name, grid.HeadingStyle.Font.Size)
                End If
                If grid.Splits(0).CaptionStyle.Font.Size <> grid.HeadingStyle.Font.Size Then
                    grid.Splits(0).CaptionStyle.Font = New Font(grid.Splits(0).CaptionStyle.Font.Name, grid.HeadingStyle.Font.Size)
                End If
                If grid.CaptionHeight < HrFromSi(grid.HeadingStyle.Font.Size, 2) Then grid.CaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
                If grid.Splits(0).CaptionHeight < HrFromSi(grid.HeadingStyle.Font.Size, 2) Then grid.Splits(0).CaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
            End If
            If grid.Splits(0).ColumnCaptionHeight < HrFromSi(grid.HeadingStyle.Font.Size, 2) Then grid.Splits(0).ColumnCaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the column editor for this resource and then resizes its form; any error is swallowed.
    ''' </summary>
    Friend Sub edit()
        Try
            fEditGridRes.editColumn(Me)
            cBuild.resizeFrm(fEditGridRes)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Always returns 0. ds comes from resFileName and lds from resLayoutFileName, and a missing
    ''' file is created after its tables are added.
    ''' </summary>
    Private Function loadSettings() As Long
        Dim retVal As Long = 0
        Dim fileName As String
        Dim pk(0) As DataColumn

        Try
            fileName = resFileName
            ds = New DataSet()
            ds.DataSetName = "GridResource"
            If File.Exists(fileName) Then
                ds.ReadXml(fileName)
                ' addResourceTable runs after reading an existing file as well as before writing a
                ' new one.
                addResourceTable()
            Else
                addResourceTable()
                ds.WriteXml(fileName)
            End If
        Catch ex As Exception
            ' A failed read or write is reported; the file is left as it is.
            cLog.msgBoxComm(ex, True)
            addResourceTable()
        End Try
        Try
            fileName = resLayoutFileName
            lds = New DataSet()
            lds.DataSetName = "GridLayout"
            If File.Exists(fileName) Then
                lds.ReadXml(fileName)
                addLayoutTable()
            Else
                addLayoutTable()
                lds.WriteXml(fileName)
            End If
        Catch ex As Exception
            ' If the layout read or write fails, saveSettings writes ds and passes on to
            ' saveLayout, with lds in whatever state the failure left it.
            saveSettings()
        End Try
        Try
            ' A layout file that lacks ColumnLayout gets the table added; both sets are then saved
            ' and the resource name is reported.
            If Not lds.Tables.Contains("ColumnLayout") Then
                Try
                    addLayoutTable()
                    saveSettings()
                    cLog.msgBoxComm("Grid Resource :" & resName & "  Table :ColumnLayout missing!")
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Return retVal
    End Function
    ''' <summary>
    ''' Removes from ds every "Columns" entry whose DataField no longer matches a column of
    ''' gridMain, comparing names in upper case, and then saves.
    ''' </summary>
    Friend Sub removeOldColumns()
        Try
            Dim collect As New Collection
            Dim str As String
            For Each item As C1DataColumn In gridMain.Columns
                str = item.DataField
                If str = "" Then str = item.Caption
                str = str.ToUpper
                ' The upper-cased name is also the Collection key, so the Contains check keeps two
                ' columns with the same name from raising a duplicate-key error.
                If Not collect.Contains(str) Then collect.Add(str, str)
            Next
            Dim row As DataRow
Start:
            For Each row In ds.Tables("Columns").Rows
                Try
                    str = row("DataField").ToString.ToUpper
                    If Not collect.Contains(str) Then
                        ds.Tables("Columns").Rows.Remove(row)
                        ' Removing a row breaks the running For Each, so after each removal the
                        ' scan starts again from Start; n stale rows mean up to n+1 passes.
                        GoTo Start
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Try
            ' Saves even when no row was removed.
            saveSettings()
        Catch ex As Exception

        End Try
    End Sub
    Private Function saveSettings() As Long
        Dim retVal As Long = 0
        Try
            ' The flag is cleared before writing, so a failed write still leaves it cleared.
            flagSaveSettings = False
            ' Exit Function leaves from inside the Try, so when ds is Nothing, saveLayout is not
            ' reached either.
            If ds Is Nothing Then Exit Function
            ds.WriteXml(resFileName)
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        Try
            ' saveLayout runs even when writing ds failed.
            saveLayout()
        Catch ex As Exception

        End Try
        Return retVal
    End Function
End Class
