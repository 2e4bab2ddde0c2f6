' Applies a stored grid setup to a C1TrueDBGrid and writes edited captions back. getItem finds or
' creates the grid's row in the "Grid" table through getRow. It then sets the captions through
' resource lookups, colors, data view, alternating rows, the enabled state, a frozen column, fonts
' and heights, and finally the row height from lds "RowLayout". Each setting sits in its own Try,
' so a bad value skips only that setting. update later reads the caption keys that getItem
' recorded, stores the captions as resources, then saves and refreshes. addLayoutTable makes sure
' the layout tables that getItem reads exist in lds.
Imports C1.Win.C1TrueDBGrid

Partial Public Class clsGridRes


    ''' <summary>
    ''' The return value is set to 0 at the start and no later line changes it, so callers get 0
    ''' whether or not the grid was set up.
    ''' </summary>
    Friend Overridable Function getItem(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As Long
        Dim ferror As Boolean

        Try
            getItem = 0
            If grid Is Nothing Then Exit Function 'nur temp bis fehlende Gitter ausgetauscht sind

            ' ferror comes back True only when getRow had to create the row. If getRow fails, row
            ' is Nothing, and each block below fails inside its own Try until row is reassigned
            ' from "RowLayout".
            Dim row As DataRow = getRow("Grid", grid.Name, ferror)
            ' A new row gets empty strings, and every block below treats an empty value as "not
            ' set". The grid therefore keeps its existing properties on first use.
            If ferror = True Then
                row.Item("Caption") = ""
                row.Item("CaptionBackColor") = ""
                row.Item("CaptionBackColor2") = ""
                row.Item("SplitCaption") = ""
                row.Item("SplitBackColor") = ""
                row.Item("SplitBackColor2") = ""
                row.Item("HeadBackColor") = ""
                row.Item("HeadBackColor2") = ""
                row.Item("BackColor") = ""
                row.Item("EnabledUserRights") = ""
                row.Item("DataView") = ""
                row.Item("AlternatingRows") = ""
                row.Item("Frozen") = ""

            End If
            'Titel
            Dim cText As String
            Dim cKey As String
            Try
                cText = row.Item("Caption").ToString
                ' The key is recorded in the row even when the caption is empty, so update can
                ' find it later. update only writes back rows that have both a key and a caption.
                cKey = clsResourceKeys.captionText.Key & resName
                row.Item("KeyCaption") = cKey
                If cText <> "" Then
                    res.resName = subDir
                    cText = res.resStr(cText, cKey)
                    grid.Caption = cText
                    ' A value of a single space blanks the caption. An empty string cannot do
                    ' this, because it already means no setting.
                    If cText = " " Then grid.Caption = ""
                End If
            Catch ex As Exception
            End Try

            'Split Titel
            Try
                cText = row.Item("SplitCaption").ToString
                cKey = clsResourceKeys.captionSplitText.Key & resName
                row.Item("KeySplitCaption") = cKey
                If cText <> "" Then
                    res.resName = subDir
                    cText = res.resStr(cText, cKey)
                    grid.Splits(0).Caption = cText
                    If cText = " " Then grid.Splits(0).Caption = ""
                End If

                'add connect
                Try
                    Dim cConnect As String = ""
                    ' This nested Try means a missing SplitCaptionConnectVar column only skips the
                    ' connect call, not the split caption already set above.
                    cConnect = row.Item("SplitCaptionConnectVar").ToString

                    If cConnect <> "" Then  'yes
                        ' The connect variable is passed with the split caption key, the property
                        ' name "SplitCaption", resName and index 0.
                        cAds.addConnect(cConnect, cKey, grid, "SplitCaption", resName, 0)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("BackColor").ToString
                ' Colors are stored as ARGB integers in text. For example, "-16777216" is
                ' 0xFF000000, which gives opaque black. A non-numeric value throws, and the color
                ' is left as it was.
                If cText <> "" Then grid.Style.BackColor = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("CaptionBackColor").ToString
                If cText <> "" Then grid.CaptionStyle.BackColor = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("CaptionBackColor2").ToString
                If cText <> "" Then grid.CaptionStyle.BackColor2 = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("SplitBackColor").ToString
                If cText <> "" Then grid.Splits(0).CaptionStyle.BackColor = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("SplitBackColor2").ToString
                If cText <> "" Then grid.Splits(0).CaptionStyle.BackColor2 = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("HeadBackColor").ToString
                If cText <> "" Then grid.Splits(0).HeadingStyle.BackColor = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("HeadBackColor2").ToString
                If cText <> "" Then grid.Splits(0).HeadingStyle.BackColor2 = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("DataView").ToString
                If cText <> "" Then
                    Try
                        ' The stored value is the integer of a DataViewEnum member. Text that CInt
                        ' cannot convert leaves the view unchanged.
                        grid.DataView = CType(CInt(cText), DataViewEnum)
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            Try
                ' Alternation is switched off first, so an empty value turns it off. Any non-empty
                ' value turns it on.
                grid.AlternatingRows = False
                cText = row.Item("AlternatingRows").ToString
                If cText <> "" Then
                    Try  'evenRows false
                        grid.AlternatingRows = True
                        Try  'backColor
                            grid.EvenRowStyle.BackColor = System.Drawing.Color.FromArgb(System.Convert.ToInt32(cText))
                        Catch ex As Exception
                            ' If the value is not a valid color integer, alternation stays on but
                            ' the even-row color returns to its default. For example, "x" has this
                            ' effect.
                            grid.EvenRowStyle.ResetBackColor()
                        End Try

                    Catch ex As Exception
                        grid.AlternatingRows = False
                    End Try
                End If
            Catch ex As Exception
            End Try


            Try
                grid.Enabled = cUser.getEnabledAccess(row.Item("EnabledUserRights").ToString)
            Catch ex As Exception
            End Try

            Try
                cText = row.Item("Frozen").ToString
                If cText <> "" Then
                    Dim iFloat As Integer
                    ' Val reads the leading number, and the stored value counts from 1. So "2"
                    ' freezes DisplayColumns(1). Text with no leading digits gives 0 and nothing
                    ' is frozen. An index past the last column throws and is ignored.
                    iFloat = Val(cText)
                    If iFloat > 0 Then
                        grid.Splits(0).DisplayColumns(iFloat - 1).Frozen = True
                    End If
                End If
            Catch ex As Exception
            End Try

            Try
                ' An empty sFontGrid falls back to defFontSize. A font is only recreated when its
                ' size differs, and it keeps its existing family name.
                Dim fontData As New clsFontGridData(row.Item("Font"))
                If fontData.sFontGrid <> "" Then
                    If fontData.fontGrid <> grid.Style.Font.Size Then grid.Style.Font = New System.Drawing.Font(grid.Style.Font.Name, fontData.fontGrid)
                Else
                    If Me.defFontSize <> grid.Style.Font.Size Then grid.Style.Font = New System.Drawing.Font(grid.Style.Font.Name, Me.defFontSize)
                End If


                ' In the inverted view, the caption style takes the caption size and the heading
                ' style takes the grid size. In the other branch, the heading takes the caption
                ' size.
                If grid.DataView = DataViewEnum.Inverted Then
                    If fontData.sFontCap <> "" Then
                        If fontData.fontCap <> grid.CaptionStyle.Font.Size Then grid.CaptionStyle.Font = New System.Drawing.Font(grid.CaptionStyle.Font.Name, fontData.fontCap)
                    Else
                        If Me.defCapFontSize <> grid.CaptionStyle.Font.Size Then grid.CaptionStyle.Font = New System.Drawing.Font(grid.CaptionStyle.Font.Name, Me.defCapFontSize)
                    End If

                    If fontData.sFontGrid <> "" Then
                        If fontData.fontGrid <> grid.HeadingStyle.Font.Size Then grid.HeadingStyle.Font = New System.Drawing.Font(grid.HeadingStyle.Font.Name, fontData.fontGrid)
                    Else
                        If Me.defFontSize <> grid.HeadingStyle.Font.Size Then grid.HeadingStyle.Font = New System.Drawing.Font(grid.HeadingStyle.Font.Name, Me.defFontSize)
                    End If

                    ' The row height is fixed at 19 in this view instead of being derived from the
                    ' font.
                    grid.RowHeight = 19 'von 18.5 für excel wegen 240 twips, die mit s_TwipFormular aus columnWidth entstehen


                    Try  'nachführen
                        ' Each display column's height is derived from the grid font size, so the
                        ' column heights follow the size chosen above.
                        Dim iHeight As Integer = HrFromSi(grid.Style.Font.Size)
                        For Each col As C1DisplayColumn In grid.Splits(0).DisplayColumns
                            If col.Height <> iHeight Then col.Height = iHeight
                        Next
                    Catch ex As Exception
                    End Try

                    ' The split caption font is matched to the grid caption size. The caption
                    ' heights below are then derived from that size with HrFromSi(..., 2).
                    If grid.Splits(0).CaptionStyle.Font.Size <> grid.CaptionStyle.Font.Size Then
                        grid.Splits(0).CaptionStyle.Font = New System.Drawing.Font(grid.Splits(0).CaptionStyle.Font.Name, grid.CaptionStyle.Font.Size)
                    End If

                    If grid.CaptionHeight <> HrFromSi(grid.CaptionStyle.Font.Size, 2) Then
                        grid.CaptionHeight = HrFromSi(grid.CaptionStyle.Font.Size, 2)
                    End If

                    If grid.Splits(0).CaptionHeight <> HrFromSi(grid.CaptionStyle.Font.Size, 2) Then
                        grid.Splits(0).CaptionHeight = HrFromSi(grid.CaptionStyle.Font.Size, 2)
                    End If

                Else 'vertikal

                    If fontData.sFontCap <> "" Then
                        If fontData.fontCap <> grid.HeadingStyle.Font.Size Then
                            grid.HeadingStyle.Font = New System.Drawing.Font(grid.HeadingStyle.Font.Name, fontData.fontCap)
                        End If
                    Else
                        If Me.defCapFontSize <> grid.HeadingStyle.Font.Size Then
                            grid.HeadingStyle.Font = New System.Drawing.Font(grid.HeadingStyle.Font.Name, defCapFontSize)
                        End If
                    End If

                    ' In this view, the row height follows the grid font. Both caption fonts
                    ' follow the heading size, so the caption and heading rows match.
                    If grid.RowHeight <> HrFromSi(grid.Style.Font.Size) Then
                        grid.RowHeight = HrFromSi(grid.Style.Font.Size)
                    End If

                    If grid.CaptionStyle.Font.Size <> grid.HeadingStyle.Font.Size Then
                        grid.CaptionStyle.Font = New System.Drawing.Font(grid.CaptionStyle.Font.Name, grid.HeadingStyle.Font.Size)
                    End If

                    If grid.Splits(0).CaptionStyle.Font.Size <> grid.HeadingStyle.Font.Size Then
                        grid.Splits(0).CaptionStyle.Font = New System.Drawing.Font(grid.CaptionStyle.Font.Name, grid.HeadingStyle.Font.Size)
                    End If

                    If grid.CaptionHeight <> HrFromSi(grid.HeadingStyle.Font.Size, 2) Then
                        grid.CaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
                    End If

                    If grid.Splits(0).CaptionHeight <> HrFromSi(grid.HeadingStyle.Font.Size, 2) Then
                        grid.Splits(0).CaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
                    End If

                End If

                ' This runs in both views, so the column caption height always follows the final
                ' heading font size.
                If grid.Splits(0).ColumnCaptionHeight <> HrFromSi(grid.HeadingStyle.Font.Size, 2) Then
                    grid.Splits(0).ColumnCaptionHeight = HrFromSi(grid.HeadingStyle.Font.Size, 2)
                End If

            Catch ex As Exception
            End Try

            Try  'layout
                ' row is reused here for the layout table, which is separate from the ds row used
                ' above. An empty "RowLayout" table makes Rows(0) throw, and nothing is changed.
                row = lds.Tables("RowLayout").Rows(0)
                If Not row Is Nothing Then
                    Dim fRowHeight As Integer = 0
                    fRowHeight = CInt(row.Item("Height"))
                    ' This runs after the font-based heights, so a stored height above 0 takes
                    ' precedence over them. A height of 0 keeps the font-based heights.
                    If fRowHeight > 0 Then setRowHeight(fRowHeight, grid)
                End If
            Catch ex As Exception
            End Try

        Catch
        End Try

    End Function


    ' name ist key im table columns oder table grid
    Private Function getRow(ByVal typ As String, _
                  ByVal name As String, ByRef first As Boolean) As DataRow
        ' Rows.Find needs a primary key on the table: DataField for "Columns" and Name for "Grid".
        ' A missing row is created with that key and added at once, so the next call finds it.
        ' first is True only in that case. On any exception, the result is Nothing.
        getRow = Nothing
        Try
            first = False
            Dim row As DataRow = ds.Tables(typ).Rows.Find(name)
            If row Is Nothing Then
                row = ds.Tables(typ).NewRow
                If typ = "Columns" Then row.Item("DataField") = name
                If typ = "Grid" Then row.Item("Name") = name
                ds.Tables(typ).Rows.Add(row)
                first = True
            End If
            getRow = row
        Catch
        End Try
    End Function


    Friend Function update() As Long
        ' Returns 0 when storing or saving fails. Only rows whose key was stored by getItem and whose caption is not
        ' empty are written back to the resources.
        update = 1

        Try
            Dim ds As DataSet
            Dim row As DataRow
            Dim oldCaption As String
            Dim cKey As String

            ' The grid rows are handled first and the column rows second. Both use the key columns
            ' that getItem filled in.
            ds = Me.DataSource()
            Dim dmName As String = Me.DataMemberGrid
            For Each row In ds.Tables(dmName).Rows
                'Titel
                oldCaption = row.Item("Caption").ToString
                cKey = row.Item("KeyCaption").ToString
                ' The caption is stored under the same key that getItem used with resStr, so the
                ' next getItem reads the edited text.
                If cKey <> "" And oldCaption <> "" Then
                    res.resName = Me.subDir
                    res.addResourceVal(oldCaption, cKey, False)
                End If

                'dito Splittitel
                oldCaption = row.Item("SplitCaption").ToString
                cKey = row.Item("KeySplitCaption").ToString
                If cKey <> "" And oldCaption <> "" Then
                    res.resName = Me.subDir
                    res.addResourceVal(oldCaption, cKey, False)
                End If

            Next

            ds = Me.DataSource()
            dmName = Me.DataMemberColumns
            For Each row In ds.Tables(dmName).Rows
                oldCaption = row.Item("Caption").ToString
                cKey = row.Item("KeyCaption").ToString
                If cKey <> "" And oldCaption <> "" Then
                    res.resName = Me.subDir
                    res.addResourceVal(oldCaption, cKey, False)
                End If
            Next


            ' Save and refresh run only after every row was written. An exception in any row skips
            ' both, shows the error and returns 0.
            Me.Save()

            Me.refresh()
        Catch ex As Exception
            update = 0
            cLog.msgBoxComm(ex, True)
        End Try

    End Function

    Private Function addLayoutTable() As DataSet
        'fügt Tabelle für Zeilen und Spaltenlayout hinzu
        Try
            Dim tabLayout As DataTable
            Dim colLayout As DataColumn
            Dim PK(0) As DataColumn
            Dim tableName As String

            tableName = "ColumnLayout"
            ' An existing table is reused, and only its missing columns are added. This lets the
            ' method run again on an already prepared lds.
            If Not Me.lds.Tables.Contains(tableName) Then
                tabLayout = New DataTable(tableName)
            Else
                tabLayout = lds.Tables(tableName)
            End If

            If Not tabLayout.Columns.Contains("Column") Then
                colLayout = New DataColumn("Column", Type.GetType("System.String"))
                PK(0) = colLayout
                tabLayout.Columns.Add(colLayout)
            End If
            If Not tabLayout.Columns.Contains("Width") Then
                colLayout = New DataColumn("Width", Type.GetType("System.Int32"))
                ' The default of 0 means "not set". getItem applies a stored height only when it
                ' is above 0.
                colLayout.DefaultValue = 0
                tabLayout.Columns.Add(colLayout)
            End If

            If Not tabLayout.Columns.Contains("Height") Then
                colLayout = New DataColumn("Height", Type.GetType("System.Int32"))
                colLayout.DefaultValue = 0
                tabLayout.Columns.Add(colLayout)
            End If

            If Not tabLayout.Columns.Contains("Ordinal") Then
                colLayout = New DataColumn("Ordinal", Type.GetType("System.Int32"))
                colLayout.DefaultValue = 0
                tabLayout.Columns.Add(colLayout)
            End If

            ' A key is set on Column only when the table has none, so ColumnLayout rows can be
            ' looked up by column name.
            If tabLayout.PrimaryKey.Count = 0 Then
                colLayout = tabLayout.Columns("Column")
                PK(0) = colLayout
                tabLayout.PrimaryKey = PK
            End If

            ' A table created here is added only after all its columns exist.
            If Not Me.lds.Tables.Contains(tableName) Then
                Me.lds.Tables.Add(tabLayout)
            End If

            ' "RowLayout" gets no primary key. getItem reads only its first row.
            tableName = "RowLayout"
            If Not Me.lds.Tables.Contains(tableName) Then
                tabLayout = New DataTable(tableName)
            Else
                tabLayout = lds.Tables(tableName)
            End If

            If Not tabLayout.Columns.Contains("Height") Then
                colLayout = New DataColumn("Height", Type.GetType("System.Int32"))
                colLayout.DefaultValue = 0
                tabLayout.Columns.Add(colLayout)
            End If

            If Not tabLayout.Columns.Contains("ViewColumnWidth") Then
                colLayout = New DataColumn("ViewColumnWidth", Type.GetType("System.Int32"))
                colLayout.DefaultValue = 0
                tabLayout.Columns.Add(colLayout)
            End If

            If Not tabLayout.Columns.Contains("ViewCaptionWidth") Then
                colLayout = New DataColumn("ViewCaptionWidth", Type.GetType("System.Int32"))
                colLayout.DefaultValue = 0
                tabLayout.Columns.Add(colLayout)
            End If

            If Not Me.lds.Tables.Contains(tableName) Then
                Me.lds.Tables.Add(tabLayout)
            End If


        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        ' lds is returned even when an exception was reported above, so callers may receive partly
        ' prepared tables.
        addLayoutTable = Me.lds
    End Function

End Class
