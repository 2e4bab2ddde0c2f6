' Loads, applies and saves per-grid resource and layout settings for a Windows Forms DataGridView.
' The constructor builds two XML file paths from the startup path, a sub directory and the
' settings name, and reads them into two DataSets: ds holds captions, colours and user rights per
' column and per grid, and lds holds column widths and row height. It then shows or hides columns
' by language, restores saved widths and applies captions, colours and rights. Width and
' row-height changes set dirty flags, and the files are written back on lost focus, refresh, Save
' and close. update pushes edited captions into the shared resource store and then reapplies them.
Option Strict Off
Option Explicit On


Public Class clsDataGridRes

    ''' <summary>
    ''' Form that owns the grid; handed out through form() and released in close().
    ''' </summary>
    Private frmMain As System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the ColumnWidthChanged, LostFocus and RowHeightChanged handlers at
    ''' the end of the class can mark settings dirty and save them.
    ''' </summary>
    Private WithEvents gridMain As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Resource settings with the tables "Columns" (keyed by DataField) and "Grid" (keyed by Name),
    ''' read from and written to resFileName (.xgrd).
    ''' </summary>
    Private ds As System.Data.DataSet
    ''' <summary>
    ''' Layout settings with the tables "ColumnLayout" (keyed by Column) and "RowLayout", read from
    ''' and written to resLayoutFileName (.xlay).
    ''' </summary>
    Private lds As System.Data.DataSet

    Private resName As String
    ''' <summary>
    ''' Dirty flag for lds; saveLayout writes nothing while it is False and clears it after a
    ''' successful write.
    ''' </summary>
    Private flagSaveLayout As Boolean
    ''' <summary>
    ''' Dirty flag for ds, set when a hidden column gets a default VisibleUserRights; checked by
    ''' close and the LostFocus handler before calling saveSettings.
    ''' </summary>
    Private flagSaveSettings As Boolean
    ''' <summary>
    ''' Owner this instance registers itself with at the end of the constructor.
    ''' </summary>
    Private cRes As clsFormRes

    ''' <summary>
    ''' Name of the bound DataTable, taken from the grid's DataMember or from the table itself.
    ''' </summary>
    Private table As String
    Private sourceDs As DataSet
    ''' <summary>
    ''' Bound DataTable when it can be found; getItem only writes a LanguageKey of "1" when this is
    ''' set.
    ''' </summary>
    Private tab As DataTable
    Private view As DataView

    ''' <summary>
    ''' Sub directory below LangRes\Grid; also assigned to res.resName before every caption lookup
    ''' or update.
    ''' </summary>
    Private subDir As String
    Private resFileName As String
    Private resLayoutFileName As String

    Dim clsdg As clsGridDropDownRes
    ''' <summary>
    ''' Holds clsGridDropDownRes objects; close() closes each entry it finds here.
    ''' </summary>
    Private colClsDG As New Collection

    Public Overrides Function ToString() As String
        ToString = Me.resName
    End Function

    ''' <summary>
    ''' Order matters here: loadSettings must run first because getLangColumns, gridDefInit and
    ''' loadGridRes all read ds or lds, and getLangColumns must run before gridDefInit so that every
    ''' column has a ColumnLayout row before widths are restored. Each step has its own Try, so a
    ''' failure in one still lets the later steps run.
    ''' </summary>
    Public Sub New(ByVal cResource As clsFormRes, ByVal frm As System.Windows.Forms.Form, ByVal grid As DataGridView, ByVal SettingsName As String, ByVal subDirectory As String)

        If appPath = "" Then appPath = Application.StartupPath

        resName = SettingsName
        frmMain = frm
        gridMain = grid
        cRes = cResource

        sourceDs = Nothing
        tab = Nothing

        subDir = subDirectory

        ' With appPath "C:\App", SettingsName "Orders" and an empty subDirectory, the paths end up
        ' as C:\App\LangRes\Grid\SubDir\Orders.xgrd and
        ' C:\App\LangRes\Grid\SubDir\Layout\Orders.xlay.
        resFileName = appPath & "\LangRes\Grid\"
        resLayoutFileName = appPath & "\LangRes\Grid\Layout\"

        ' An empty sub directory is replaced by "SubDir", so the following block always runs and
        ' both directories are created when missing.
        If subDir = "" Then subDir = "SubDir"
        If subDir <> "" Then
            resFileName = resFileName & subDir & "\"
            If Not System.IO.Directory.Exists(resFileName) Then System.IO.Directory.CreateDirectory(resFileName)
            resLayoutFileName = resFileName & "Layout\"
            If Not System.IO.Directory.Exists(resLayoutFileName) Then System.IO.Directory.CreateDirectory(resLayoutFileName)
        End If
        resFileName = resFileName & resName & ".xgrd"
        resLayoutFileName = resLayoutFileName & resName & ".xlay"

        ' Only the DataSet, DataTable and DataView binding types are recognised, and they are
        ' matched by the short type name. Any other source, or a failed cast or table lookup,
        ' leaves tab as Nothing.
        If (Not (grid.DataSource Is Nothing)) Then
            Dim tp As Type = grid.DataSource.GetType
            Try
                If tp.Name = "DataSet" Then
                    table = grid.DataMember
                    sourceDs = grid.DataSource
                    ' For a DataSet the DataMember names the table; Tables() returns Nothing for
                    ' an unknown name.
                    tab = sourceDs.Tables(Me.table)
                End If

                If tp.Name = "DataTable" Then
                    table = grid.DataMember
                    tab = grid.DataSource
                    ' For a DataTable or a DataView the name is taken from the table itself,
                    ' overwriting the DataMember value read just before.
                    table = tab.TableName
                End If

                If tp.Name = "DataView" Then
                    table = grid.DataMember
                    view = grid.DataSource
                    tab = view.Table
                    table = tab.TableName
                End If

            Catch ex As Exception

            End Try

        End If

        Try
            Try
                loadSettings()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Try

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Try
            ' Creates missing ColumnLayout rows and sets each column's Visible by language, before
            ' loadGridRes can narrow visibility further by user rights.
            GetLangColumns(grid)
        Catch ex As Exception

        End Try


        Try
            ' Restores the saved widths; the placeholder rows just added carry Width -1 and so
            ' leave their columns untouched.
            Call gridDefInit(gridMain)
        Catch ex As Exception

        End Try

        Try
            ' Applies captions, colours and rights from ds to every column and then to the grid
            ' itself.
            Call loadGridRes(gridMain, True)
        Catch ex As Exception

        End Try

        Try
            cRes.addDataGridRes(Me, resName)
        Catch ex As Exception

        End Try


        Try

            If tab Is Nothing = False Then
                If tab.PrimaryKey.Count > 0 Then
                    Dim cName As String = tab.PrimaryKey(0).ColumnName
                    If cName <> "" Then

                    End If
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Shutdown path: closes the drop-down helpers, saves anything pending and then drops every
    ''' reference. The saves have to come before ds and lds are set to Nothing, because saveSettings
    ''' and saveLayout exit early when their DataSet is Nothing.
    ''' </summary>
    Public Sub close()

        Try
            If Not gridMain Is Nothing Then
            End If
        Catch ex As Exception

        End Try

        Dim sel As Object

        Try
            ' Entries are cast to clsGridDropDownRes through the shared clsdg field, which is
            ' reset after each close.
            For Each sel In colClsDG
                clsdg = sel
                If Not clsdg Is Nothing Then
                    clsdg.close()
                    clsdg = Nothing
                End If
            Next sel

        Catch ex As Exception

        End Try

        Try
            ' saveSettings also calls saveLayout, so the layout can be considered twice; the
            ' second call only writes if flagSaveLayout is still True.
            If flagSaveSettings = True Then Call saveSettings()
            Call saveLayout()

        Catch ex As Exception

        End Try

        Try
            ' If ds is already Nothing, the exception skips lds.Clear() as well, and the remaining
            ' lines still run in the next Try.
            ds.Clear()
            lds.Clear()
            ds = Nothing
            lds = Nothing
        Catch ex As Exception

        End Try

        Try
            tab = Nothing
            sourceDs = Nothing

            frmMain = Nothing
            gridMain = Nothing
            cRes = Nothing
            resName = ""
            table = ""

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Reapplies resources to the current grid columns and writes the layout if it is dirty; it
    ''' always returns 1.
    ''' </summary>
    Public Function refresh() As Long
        refresh = 1
        Try
            Call loadGridRes(gridMain, False)
            Call saveLayout()
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Calls getItem once per column and then once for the grid; their return values are not
    ''' checked and the function always returns 1.
    ''' </summary>
    Private Function loadGridRes(ByVal grid As DataGridView, ByVal firstCall As Boolean) As Integer

        loadGridRes = 1

        Dim col As DataGridViewColumn
        Dim ret As Long

        For Each col In grid.Columns
            ret = getItem(col)
        Next col

        ret = getItem(grid)

    End Function

    ''' <summary>
    ''' Restores column widths from ColumnLayout, matching rows by DataPropertyName, then sets a
    ''' borderless look with MainBackColor.
    ''' </summary>
    Private Function gridDefInit(ByVal grid As DataGridView) As Long

        Dim flagAutoSizeWidth As Boolean

        gridDefInit = 1

        Try

            Dim column As DataGridViewColumn
            Dim i As Integer
            Dim drLayout As DataRow

            For Each column In grid.Columns

                flagAutoSizeWidth = True

                ' The per-column Try lets a missing row or a Width that cannot be converted to
                ' Integer skip only that column.
                Try

                    i = 0
                    'lds source is global.
                    drLayout = lds.Tables("ColumnLayout").Rows.Find(column.DataPropertyName)
                    If Not (drLayout Is Nothing) Then
                        ' With Option Strict Off, a Width that was read from XML as text, such as
                        ' "120", is converted to 120 here.
                        i = drLayout("Width")

                        ' Only positive widths are applied, so the -1 placeholder and the column
                        ' default 0 keep the designer width. For example, a stored 120 sets the
                        ' column to 120 px.
                        If (i > 0) Then
                            column.Width = i
                            flagAutoSizeWidth = False
                        End If
                    End If

                Catch ex As Exception

                End Try

            Next column

            grid.BorderStyle = BorderStyle.None
            grid.BackColor = MainBackColor


        Catch ex As Exception
            cLog.msgBoxComm(ex, "GridDefInit : " & resName, True)
        End Try

    End Function

    ''' <summary>
    ''' Does two jobs: it makes sure each column has a ColumnLayout row and sets column visibility
    ''' by language, and it makes sure RowLayout holds at least one row.
    ''' </summary>
    Friend Function getLangColumns(ByVal grid As DataGridView) As Integer

        Dim flagSet As Boolean
        Dim visFlag As Boolean

        getLangColumns = 1

        Try

            Dim column As DataGridViewColumn
            Dim colName As String
            Dim langID As clsConnBuilder.enumLanguageID
            Dim i As Integer

            Dim drLayout As DataRow = Nothing

            For Each column In grid.Columns


                Try
                    'lds source is global.
                    drLayout = lds.Tables("ColumnLayout").Rows.Find(column.DataPropertyName)
                    ' An existing row is left as it is; only columns without a row get a
                    ' placeholder.
                    If Not (drLayout Is Nothing) Then

                    Else
                        ' Placeholder values of -1 mark "no saved layout yet"; gridDefInit ignores
                        ' them, and saveLayout replaces all rows when it writes.
                        drLayout = lds.Tables("ColumnLayout").NewRow()
                        drLayout("Column") = column.DataPropertyName

                        drLayout("Width") = -1
                        drLayout("Height") = -1
                        drLayout("Ordinal") = -1

                        lds.Tables("ColumnLayout").Rows.Add(drLayout)
                    End If
                Catch ex As Exception
                End Try


                colName = column.DataPropertyName
                ' "index" and "Visible" columns are always hidden. Any other column is shown when
                ' getLangID returns LG_Neutral, or when the result equals cUser.currentMember;
                ' otherwise it is hidden. This sets Visible both ways, so a column hidden earlier
                ' can become visible again.
                Select Case colName

                    Case "index"
                        visFlag = False

                    Case "Visible"
                        visFlag = False

                    Case Else
                        langID = getLangID(colName)
                        If langID = clsConnBuilder.enumLanguageID.LG_Neutral Then
                            visFlag = True
                        Else
                            If cUser.currentMember = langID Then
                                visFlag = True
                            Else
                                visFlag = False
                            End If
                        End If
                End Select

                column.Visible = visFlag

            Next column

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try


        Try


            ' Default row height is the font height plus 3 px; for a 13 px font that is 16.
            Dim defHeight As Integer = grid.Font.Height + 3
            Dim dr As DataRow

            If lds.Tables("RowLayout").Rows.Count = 0 Then
                ' GetRowsHeight with Displayed returns the summed height of all displayed rows,
                ' not the height of one row. With ten displayed rows of 22 px the stored Height is
                ' 220 rather than 16.
                If grid.Rows.GetRowsHeight(DataGridViewElementStates.Displayed) > defHeight Then
                    defHeight = grid.Rows.GetRowsHeight(DataGridViewElementStates.Displayed)
                End If

                'lds source is global
                dr = lds.Tables("RowLayout").NewRow
                dr("Height") = defHeight
                lds.Tables("RowLayout").Rows.Add(dr)
            Else
                dr = lds.Tables("RowLayout").Rows(0)
            End If

            Try
                defHeight = grid.Font.Height + 3
                Dim height As Integer = dr("Height").ToString

                If height < defHeight Then height = defHeight

            Catch ex As Exception

            End Try

            Try
                defHeight = dr("ViewCaptionWidth")
                defHeight = dr("ViewColumnWidth")
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try


    End Function

    Friend Sub edit()

        Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates ds and lds, filling them from their files when those exist. When a file is missing,
    ''' the schema is built and written to a new file. addResourceTable and addLayoutTable run after
    ''' ReadXml too, so older files gain any missing columns and the primary keys needed by
    ''' Rows.Find. It always returns 0.
    ''' </summary>
    Private Function loadSettings() As Long

        Dim fName As String
        Dim fds As DataSet
        Dim keys(0) As System.Data.DataColumn

        loadSettings = 0

        'Resource Settings
        Try
            fName = resFileName
            ' The DataSetName becomes the root element name when the file is written.
            ds = New System.Data.DataSet
            ds.DataSetName = "GridResource"

            If System.IO.File.Exists(fName) Then
                ds.ReadXml(fName)
                Call addResourceTable()

            Else
                Call addResourceTable()
                ds.WriteXml(fName)

            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
            ' After a failed read, the schema is still completed so that getRow and the rest of
            ' the constructor can work on an empty ds.
            Call addResourceTable()
        End Try


        Try
            fName = resLayoutFileName
            lds = New System.Data.DataSet
            lds.DataSetName = "GridLayout"

            If System.IO.File.Exists(fName) Then
                lds.ReadXml(fName)
                Call addLayoutTable()

            Else
                Call addLayoutTable()
                lds.WriteXml(fName)

            End If

        Catch ex As Exception
            ' A failure while reading the layout file leads to writing the resource settings;
            ' saveSettings will write lds too only if flagSaveLayout is already True.
            Call saveSettings()
        End Try

        'sometimes adjustment of resource files might be nescessary
        'then we just have to delete the file from LangRes
        'or adjust it here programatically

        Try

            ' Recovery check for a layout file that was read without a ColumnLayout table. The
            ' table is added, the settings are saved and a message naming the resource is shown.
            If lds.Tables.Contains("ColumnLayout") = False Then
                Try
                    Call addLayoutTable()
                    Call saveSettings()

                    cLog.msgBoxComm("Grid Resource :" & resName & "  Table :ColumnLayout missing!")

                Catch ex As Exception

                End Try
            End If


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Writes ds to the .xgrd file and then gives saveLayout its chance. The Exit Function inside
    ''' the Try leaves the whole function, so when ds is Nothing the layout is not saved either. It
    ''' always returns 0.
    ''' </summary>
    Private Function saveSettings() As Long

        saveSettings = 0

        Try

            ' The flag is cleared before the write, so a failed write is reported once and not
            ' retried by the next LostFocus.
            flagSaveSettings = False

            If ds Is Nothing Then Exit Function

            ds.WriteXml(resFileName)

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Try

            Call saveLayout()

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds lds from the live grid and writes it to the .xlay file, but only when lds exists
    ''' and flagSaveLayout is set. Here "grid" is the grid() accessor, so it reads gridMain; after
    ''' close() that is Nothing, and the resulting exception is caught.
    ''' </summary>
    Private Function saveLayout() As Long

        Dim fName As String = resLayoutFileName
        Dim drLayout As DataRow

        saveLayout = 1

        Try

            If lds Is Nothing Then Exit Function
            If flagSaveLayout = False Then Exit Function

            Dim col As DataGridViewColumn
            Dim i As Integer = 0

            If grid.Columns.Count > 0 Then
                'Before the Rows are filled
                lds.Tables("ColumnLayout").Rows.Clear()
                For Each col In grid.Columns

                    drLayout = lds.Tables("ColumnLayout").NewRow()
                    drLayout("Column") = col.DataPropertyName
                    drLayout("Width") = col.Width
                    ' Ordinal is the position in the Columns collection, counted from 0, not the
                    ' DisplayIndex the user may have dragged to.
                    drLayout("Ordinal") = i
                    Try
                        ' Two columns with the same DataPropertyName, such as two unbound columns
                        ' with an empty one, break the Column primary key. The later row is
                        ' dropped and the first one kept.
                        lds.Tables("ColumnLayout").Rows.Add(drLayout)
                    Catch ex As Exception
                        ' I had to put this try block, because i get an exepction when using 
                        'two table containing the same resource.
                    End Try

                    i = i + 1
                Next

            End If

            lds.Tables("RowLayout").Rows.Clear()
            drLayout = lds.Tables("RowLayout").NewRow()
            ' Stores the summed height of the displayed rows, the same measure getLangColumns uses
            ' for its initial value.
            drLayout("Height") = grid.Rows.GetRowsHeight(DataGridViewElementStates.Displayed)
            Try
                lds.Tables("RowLayout").Rows.Add(drLayout)
            Catch ex As Exception
            End Try


            lds.WriteXml(fName)

            ' The flag is cleared only after WriteXml succeeds, so a failed write is retried on
            ' the next save.
            flagSaveLayout = False

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Writes ds unconditionally and lds only if it is dirty; the result is always 0.
    ''' </summary>
    Public Function Save() As Long
        Save = 0
        Call saveSettings()
    End Function

    Friend Function form() As Form
        form = Me.frmMain
    End Function

    Friend Function grid() As DataGridView
        grid = gridMain
    End Function

    Friend Function Name() As String
        Name = resName
    End Function


    ''' <summary>
    ''' Looks up colName by primary key in ds's "Control" table. Any failure, including the table
    ''' not being present, leaves the result Nothing.
    ''' </summary>
    Friend Function DataRow(ByVal colName As String) As DataRow

        DataRow = Nothing

        Try
            DataRow = ds.Tables("Control").Rows.Find(colName)
        Catch ex As Exception
        End Try

    End Function

    Friend Function DataSource() As DataSet
        DataSource = ds
    End Function
    ''' <summary>
    ''' Table names in ds that update iterates; they match the names created by addResourceTable.
    ''' </summary>
    Friend Function DataMemberColumns() As String
        DataMemberColumns = "Columns"
    End Function
    Friend Function DataMemberGrid() As String
        DataMemberGrid = "Grid"
    End Function

    ''' <summary>
    ''' Applies one column's resource row, creating it on first sight with HeaderText as the
    ''' caption. The row is keyed by DataPropertyName, or by the column Name for unbound columns,
    ''' and the same key is used by the ColumnWidthChanged handler.
    ''' </summary>
    Friend Overridable Function getItem(ByVal col As DataGridViewColumn) As Long

        getItem = 0

        Dim colDr As DataRow
        Dim flagNew As Boolean
        Dim resVal As String
        Dim resKey As String

        Try

            If Not col Is Nothing Then

                'the missing property will be set with the value of the original column
                'data property name
                Dim colKey As String = col.DataPropertyName
                If colKey = "" Then colKey = col.Name
                colDr = getRow("Columns", colKey, flagNew)
                ' Rewrites DataField with the same key getRow searched by, so the primary key
                ' value does not change.
                colDr("DataField") = colKey

                If flagNew = True Then
                    colDr("Caption") = col.HeaderText
                    colDr("BackColor") = ""
                    colDr("BackColor2") = ""
                    colDr("LockedUserRights") = ""
                End If

                resVal = colDr("Caption").ToString
                ' The resource key is columnText.Key followed by the DataPropertyName, or the
                ' column Name for an unbound column.
                resKey = clsResourceKeys.columnText.Key & colKey
                colDr("KeyCaption") = resKey
                If resVal <> "" Then
                    ' res is shared, so its resName is set to this grid's sub directory before
                    ' every lookup; another grid may have changed it in between.
                    res.resName = subDir
                    resVal = res.resStr(resVal, resKey)
                    ' The stored Caption is passed to res.resStr together with the key, and
                    ' whatever it returns becomes the header text. The KeyCaption stored above
                    ' lets update write an edited caption back under the same key.
                    col.HeaderText = resVal
                End If


                resVal = colDr("BackColor").ToString
                If resVal <> "" Then
                    Try
                        ' BackColor holds a signed 32-bit ARGB value. For example, "-65536" is
                        ' 0xFFFF0000, which is opaque red. Text that does not convert is ignored.
                        col.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(resVal))
                    Catch ex As Exception
                    End Try
                End If

                resVal = colDr("BackColor2").ToString
                If resVal <> "" Then
                    Try

                    Catch ex As Exception
                    End Try
                End If

                ' This can only turn a visible column off, never on, so columns hidden by
                ' getLangColumns stay hidden whatever the rights say.
                If col.Visible = True Then col.Visible = cUser.getEnabledAccess(colDr("VisibleUserRights").ToString)

                Dim d As Boolean
                Dim langKeyFlag As Boolean

                'all columns, except "index" should be add to this
                Try
                    resVal = colDr("LanguageKey").ToString
                Catch ex As Exception
                    resVal = ""
                End Try
                ' Normalises LanguageKey. An empty value is filled with "1" when isLangColumn
                ' returns True for the column and a bound table is known. " " becomes "0". Any
                ' other value apart from "1" and "0", for example "yes", becomes "1". Each change
                ' sets flagSaveLayout.
                If resVal = "" Then
                    'actually we can only detect neutral dataproperties using a table Layout
                    'preferably in an extra file.
                    langKeyFlag = isLangColumn(col.DataPropertyName)
                    If langKeyFlag = True Then
                        If Not tab Is Nothing Then
                            Try
                                colDr("LanguageKey") = "1"
                                resVal = "1"
                                flagSaveLayout = True
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Else
                    Select Case resVal
                        Case "1"
                            'shall never jump at this state
                        Case "0"
                            'shall never jump at this state
                        Case " "
                            colDr("LanguageKey") = "0"
                            resVal = "0"
                            flagSaveLayout = True
                        Case Else
                            colDr("LanguageKey") = "1"
                            resVal = "1"
                            flagSaveLayout = True
                    End Select
                End If


                getItem = 0

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Applies the grid-level row of the "Grid" table, which is keyed by the control's Name, and
    ''' creates it with empty values on first use.
    ''' </summary>
    Friend Overridable Function getItem(ByVal grid As DataGridView) As Long

        getItem = 0

        Dim colDr As DataRow
        Dim flagNew As Boolean
        Dim resVal As String
        Dim resKey As String

        Try

            If Not grid Is Nothing Then

                colDr = Me.getRow("Grid", grid.Name, flagNew)

                ' In a single-line If, every colon-separated statement after Then belongs to the
                ' If, so all of these run only for a new row.
                If flagNew = True Then colDr("Caption") = "" : colDr("CaptionBackColor") = "" : colDr("CaptionBackColor2") = "" : colDr("SplitCaption") = "" : colDr("SplitBackColor") = "" : colDr("SplitBackColor2") = "" : colDr("HeadBackColor") = "" : colDr("HeadBackColor2") = "" : colDr("BackColor") = "" : colDr("EnabledUserRights") = ""

                resVal = colDr("Caption").ToString
                ' The caption keys use the settings name, not the grid name, so two grids that
                ' share a settings name share their captions.
                resKey = clsResourceKeys.captionText.Key & resName
                colDr("KeyCaption") = resKey
                If resVal <> "" Then
                    res.resName = subDir
                    resVal = res.resStr(resVal, resKey)

                End If

                resVal = colDr("SplitCaption").ToString
                resKey = clsResourceKeys.captionSplitText.Key & resName
                colDr("KeySplitCaption") = resKey
                If resVal <> "" Then
                    res.resName = subDir
                    resVal = res.resStr(resVal, resKey)
                End If

                resVal = colDr("BackColor").ToString
                If resVal <> "" Then
                    Try
                        ' Same ARGB text format as the column BackColor; it sets the default cell
                        ' background for the whole grid.
                        grid.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(Convert.ToInt32(resVal))
                    Catch ex As Exception
                    End Try
                End If

                resVal = colDr("CaptionBackColor").ToString
                If resVal <> "" Then
                    Try

                    Catch ex As Exception
                    End Try
                End If

                resVal = colDr("CaptionBackColor2").ToString
                If resVal <> "" Then
                    Try

                    Catch ex As Exception
                    End Try
                End If

                resVal = colDr("SplitBackColor").ToString
                If resVal <> "" Then
                    Try

                    Catch ex As Exception
                    End Try
                End If

                resVal = colDr("SplitBackColor2").ToString
                If resVal <> "" Then
                    Try

                    Catch ex As Exception
                    End Try
                End If

                resVal = colDr("HeadBackColor").ToString
                If resVal <> "" Then
                    Try

                    Catch ex As Exception
                    End Try
                End If

                resVal = colDr("HeadBackColor2").ToString
                If resVal <> "" Then
                    Try

                    Catch ex As Exception
                    End Try
                End If

                ' Unlike the column rights above, this sets Enabled both ways, so an earlier
                ' disabled state can be turned back on.
                grid.Enabled = cUser.getEnabledAccess(colDr("EnabledUserRights").ToString)

            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Finds the row for name in table typ ("Columns" or "Grid") by primary key. If none exists, it
    ''' creates one with the key field filled and adds it to ds, setting first to True. Rows.Find
    ''' needs the primary key set by addResourceTable; if it fails, Nothing is returned and the
    ''' caller's Try absorbs the error.
    ''' </summary>
    Private Function getRow(ByVal typ As String, ByVal name As String, ByRef first As Boolean) As DataRow

        getRow = Nothing

        Try
            first = False
            Dim colDr As DataRow = ds.Tables(typ).Rows.Find(name)
            If colDr Is Nothing Then
                colDr = ds.Tables(typ).NewRow
                If typ = "Columns" Then colDr("DataField") = name
                If typ = "Grid" Then colDr("Name") = name

                ds.Tables(typ).Rows.Add(colDr)

                first = True
            End If

            getRow = colDr

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Writes the captions held in ds back to the resource store under their stored keys, then
    ''' saves and refreshes so that the grid shows them. It returns 1, or 0 after a reported error.
    ''' </summary>
    Friend Function update() As Long

        ' tables Grid & Columns
        'only uptated, not renewed
        update = 1

        Dim dr As System.Data.DataRow
        Dim rname As String
        Dim srs As System.Data.DataSet
        Dim section As String
        Dim keyCaption As String

        Try


            srs = Me.DataSource
            section = Me.DataMemberGrid
            For Each dr In srs.Tables(section).Rows

                rname = dr("Caption").ToString
                keyCaption = dr("KeyCaption").ToString
                ' Rows are skipped unless they have both a key and a caption; a row that getItem
                ' has not yet visited has no KeyCaption.
                If keyCaption <> "" And rname <> "" Then
                    res.resName = Me.subDir
                    res.addResourceVal(rname, keyCaption, False)
                End If

                rname = dr("SplitCaption").ToString
                keyCaption = dr("KeySplitCaption").ToString
                If keyCaption <> "" And rname <> "" Then
                    res.resName = Me.subDir
                    res.addResourceVal(rname, keyCaption, False)
                End If

            Next

            srs = Me.DataSource
            section = Me.DataMemberColumns

            For Each dr In srs.Tables(section).Rows
                rname = dr("Caption").ToString
                keyCaption = dr("KeyCaption").ToString
                If keyCaption <> "" And rname <> "" Then
                    res.resName = Me.subDir
                    res.addResourceVal(rname, keyCaption, False)
                End If

            Next

            ' Save has to come first so that the files match ds; refresh then reapplies the
            ' captions to the columns and writes the layout if it is dirty.
            Me.Save()
            Me.refresh()

        Catch ex As Exception
            update = 0
            cLog.msgBoxComm(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Adds the ColumnLayout and RowLayout tables and their columns to lds, creating only what is
    ''' missing, so it is safe to run after ReadXml. It returns lds itself; the new DataSet created
    ''' at the start is only returned if lds cannot be returned.
    ''' </summary>
    Private Function addLayoutTable() As System.Data.DataSet

        Dim key(0) As System.Data.DataColumn

        Dim fds As New DataSet
        addLayoutTable = fds

        Try

            Dim tbName As String = "ColumnLayout"
            Dim tb As System.Data.DataTable
            Dim cola As System.Data.DataColumn

            If lds.Tables.Contains(tbName) = False Then
                tb = New DataTable(tbName)

            Else
                tb = lds.Tables(tbName)

            End If

            ' Column is a string and the primary key, so saveLayout and gridDefInit can find rows
            ' by DataPropertyName.
            If tb.Columns.Contains("Column") = False Then
                cola = New DataColumn("Column", System.Type.GetType("System.String"))
                key(0) = cola
                tb.Columns.Add(cola)
            End If

            If tb.Columns.Contains("Width") = False Then
                cola = New DataColumn("Width", System.Type.GetType("System.Int32"))
                cola.DefaultValue = 0
                tb.Columns.Add(cola)
            End If

            If tb.Columns.Contains("Height") = False Then
                cola = New DataColumn("Height", System.Type.GetType("System.Int32"))
                cola.DefaultValue = 0
                tb.Columns.Add(cola)
            End If

            If tb.Columns.Contains("Ordinal") = False Then
                cola = New DataColumn("Ordinal", System.Type.GetType("System.Int32"))
                cola.DefaultValue = 0
                tb.Columns.Add(cola)
            End If

            ' The key is set only when the table has none, which covers both a new table and a
            ' table read from a file without a schema.
            If tb.PrimaryKey.Count = 0 Then
                cola = tb.Columns("Column")
                key(0) = cola
                tb.PrimaryKey = key
            End If

            ' The table is added to lds last, after its columns and key are complete.
            If lds.Tables.Contains(tbName) = False Then
                lds.Tables.Add(tb)
            End If


            tbName = "RowLayout"

            If lds.Tables.Contains(tbName) = False Then
                tb = New DataTable(tbName)

            Else
                tb = lds.Tables(tbName)

            End If

            If tb.Columns.Contains("Height") = False Then
                cola = New DataColumn("Height", System.Type.GetType("System.Int32"))
                cola.DefaultValue = 0
                tb.Columns.Add(cola)
            End If

            If tb.Columns.Contains("ViewColumnWidth") = False Then
                cola = New DataColumn("ViewColumnWidth", System.Type.GetType("System.Int32"))
                cola.DefaultValue = 0
                tb.Columns.Add(cola)
            End If


            If tb.Columns.Contains("ViewCaptionWidth") = False Then
                cola = New DataColumn("ViewCaptionWidth", System.Type.GetType("System.Int32"))
                cola.DefaultValue = 0
                tb.Columns.Add(cola)
            End If


            If lds.Tables.Contains(tbName) = False Then
                lds.Tables.Add(tb)
            End If


        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        addLayoutTable = lds

    End Function

    ''' <summary>
    ''' Adds the Columns and Grid tables and their columns to ds, creating only what is missing.
    ''' Each table has its own Try, so a failure on Columns still lets Grid be built. It always
    ''' returns 0.
    ''' </summary>
    Private Function addResourceTable() As Long

        Dim key(0) As System.Data.DataColumn

        addResourceTable = 0

        Try

            Dim tbName As String = "Columns"

            Dim tb As System.Data.DataTable
            Dim ca As System.Data.DataColumn

            If ds.Tables.Contains(tbName) = False Then
                tb = New DataTable(tbName)

            Else
                tb = ds.Tables(tbName)

            End If

            If tb.Columns.Contains("DataField") = False Then
                ca = New DataColumn("DataField")
                ' Attribute mapping writes each value as an XML attribute of the row element
                ' instead of a child element.
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("KeyCaption") = False Then
                ca = New DataColumn("KeyCaption")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("Caption") = False Then
                ca = New DataColumn("Caption")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("BackColor") = False Then
                ca = New DataColumn("BackColor")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("BackColor2") = False Then
                ca = New DataColumn("BackColor2")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("LockedUserRights") = False Then
                ca = New DataColumn("LockedUserRights")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("VisibleUserRights") = False Then
                ca = New DataColumn("VisibleUserRights")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("DropDownTable") = False Then
                ca = New DataColumn("DropDownTable")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("LanguageKey") = False Then
                ca = New DataColumn("LanguageKey")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            ' DataField is the key that getRow and getItem search by.
            If tb.PrimaryKey.Count = 0 Then
                ca = tb.Columns("DataField")
                key(0) = ca
                tb.PrimaryKey = key
            End If

            If ds.Tables.Contains(tbName) = False Then
                ds.Tables.Add(tb)
            End If


        Catch ex As Exception
        End Try

        Try

            Dim tbName As String = "Grid"
            Dim tb As System.Data.DataTable
            Dim ca As System.Data.DataColumn

            If ds.Tables.Contains(tbName) = False Then
                tb = New DataTable(tbName)

            Else
                tb = ds.Tables(tbName)

            End If

            If tb.Columns.Contains("Name") = False Then
                ca = New DataColumn("Name")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("KeyCaption") = False Then
                ca = New DataColumn("KeyCaption")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("Caption") = False Then
                ca = New DataColumn("Caption")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("CaptionBackColor") = False Then
                ca = New DataColumn("CaptionBackColor")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("CaptionBackColor2") = False Then
                ca = New DataColumn("CaptionBackColor2")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("KeySplitCaption") = False Then
                ca = New DataColumn("KeySplitCaption")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If


            If tb.Columns.Contains("SplitCaption") = False Then
                ca = New DataColumn("SplitCaption")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("SplitBackColor") = False Then
                ca = New DataColumn("SplitBackColor")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("SplitBackColor2") = False Then
                ca = New DataColumn("SplitBackColor2")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("HeadBackColor") = False Then
                ca = New DataColumn("HeadBackColor")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("HeadBackColor2") = False Then
                ca = New DataColumn("HeadBackColor2")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("BackColor") = False Then
                ca = New DataColumn("BackColor")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If

            If tb.Columns.Contains("EnabledUserRights") = False Then
                ca = New DataColumn("EnabledUserRights")
                ca.ColumnMapping = System.Data.MappingType.Attribute
                tb.Columns.Add(ca)
            End If


            ' Name is the key that getItem(grid) passes as grid.Name.
            If tb.PrimaryKey.Count = 0 Then
                ca = tb.Columns("Name")
                key(0) = ca
                tb.PrimaryKey = key
            End If

            If ds.Tables.Contains(tbName) = False Then
                ds.Tables.Add(tb)
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Any width change marks the layout dirty. A hidden column with no VisibleUserRights yet gets
    ''' 0 and marks ds dirty. Columns whose DataPropertyName is "Visible" are left out.
    ''' </summary>
    Private Sub gridMain_ColumnWidthChanged(sender As Object, e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles gridMain.ColumnWidthChanged
        flagSaveLayout = True

        Try
            If Not e.Column.Visible Then
                Dim dr As DataRow
                Dim colName As String
                Dim flagNew As Boolean

                Dim colKey As String = e.Column.DataPropertyName
                If colKey = "" Then colKey = e.Column.Name
                ' getRow creates a row for a column without one, so this handler can add rows to
                ' the Columns table.
                dr = getRow("Columns", colKey, flagNew)

                colName = ""
                colName = dr("VisibleUserRights").ToString
                If colName = "" Then
                    If e.Column.DataPropertyName <> "Visible" Then
                        dr("VisibleUserRights") = 0
                        flagSaveSettings = True
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Saves when the grid loses focus, each file only when its dirty flag is set.
    ''' </summary>
    Private Sub gridMain_LostFocus(sender As Object, e As System.EventArgs) Handles gridMain.LostFocus

        Try
            If flagSaveSettings = True Then Call saveSettings()
            Call saveLayout()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Only marks the layout dirty; the new height is measured and written by the next saveLayout.
    ''' </summary>
    Private Sub gridMain_RowHeightChanged(sender As Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles gridMain.RowHeightChanged
        flagSaveLayout = True
    End Sub

End Class
