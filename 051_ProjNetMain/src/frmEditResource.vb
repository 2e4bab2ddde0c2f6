' Presents the language resource table in an editable grid and keeps it in step with the resource
' store reached through res. Load saves the store and calls showGrid, which reloads ds/dsName,
' binds the grid to the table's DefaultView and clears the three text filters. Those filters are
' rebuilt into one RowFilter on every keystroke. Imports from an Access file or an Excel sheet go
' through importDS, which matches rows by normalised German text. Exports go through getResDS,
' which builds a trimmed copy for Excel or XML, and each cell edit is written back by updateMDB as
' a generated UPDATE statement. Menu actions only set deleteDone, genNewResource or delUnused and
' hide the form; hiding closes it, and FormClosing carries out the pending save, regeneration or
' cleanup.
Imports ADODB
Imports C1.Win.C1FlexGrid
Imports projStyleIcons
Friend Class frmEditResource

    ''' <summary>
    ''' Built in Load and closed in FormClosing, so it lives exactly as long as the form.
    ''' </summary>
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Rebuilt on every showGrid call; the old instance is closed first because the grid's columns
    ''' are rebound underneath it.
    ''' </summary>
    Dim cGridRes As clsGridRes
    ''' <summary>
    ''' Replaced by each showGrid from res, so code must not cache tables or rows across a reload.
    ''' The grid, filters and translation loops use Tables(dsName), while the import code reaches
    ''' the same set through Tables(0).
    ''' </summary>
    Dim ds As DataSet
    Dim dsName As String
    Dim con As Connection
    Dim r As Recordset
    ''' <summary>
    ''' Current texts of the three filter boxes. Each TextChanged handler updates one of them and
    ''' then rebuilds the whole RowFilter from all three, so they must always match what the boxes
    ''' show.
    ''' </summary>
    Dim filterGerman As String = ""
    Dim filterKey As String = ""
    Dim filterArea As String = ""
    ''' <summary>
    ''' Set by the row-delete menus. FormClosing then runs save() so removed rows are persisted even
    ''' if the user never pressed Save.
    ''' </summary>
    Dim deleteDone As Boolean = False
    ''' <summary>
    ''' Set only by the delete-all menu. On close it triggers genNewResourceDB and clears
    ''' deleteDone, so the ordinary save is skipped for that close.
    ''' </summary>
    Dim genNewResource As Boolean = False
    ''' <summary>
    ''' Zero means no action. Any other value is handed to deleteUnusedResources when the form
    ''' closes and then reset.
    ''' </summary>
    Dim delUnused As Integer = 0
    ''' <summary>
    ''' Set when Esc stopped a translation loop, so that the same keypress reaching KeyDown is
    ''' swallowed once instead of hiding the form.
    ''' </summary>
    Dim ignoreEscape As Boolean
    ''' <summary>
    ''' Rebuilds the grid from a fresh data source. All filters are cleared first; with reload=True
    ''' the earlier filter texts are written back into the boxes at the end, and their TextChanged
    ''' handlers reapply the row filter. Each styling and ordering step sits in its own Try, so a
    ''' missing column only skips that step.
    ''' </summary>
    Private Sub showGrid(Optional ByVal reload As Boolean = False)
        ' Captured before the reset below wipes the fields; otherwise reload would have nothing to
        ' restore.
        Dim loadfilterGerman As String = filterGerman
        Dim loadFilterKey As String = filterKey
        Dim loadFilterArea As String = filterArea
        Dim dc(0) As DataColumn
        Try
            ds = res.LangResDataSource()
            dsName = res.LangResDataMember()
            Try
                filterGerman = ""
                filterKey = ""
                filterArea = ""
                ds.Tables(dsName).DefaultView.RowFilter = ""
                FilterKeyVal.Text = ""
                FilterAreaVal.Text = ""
                FilterGermanVal.Text = ""

            Catch ex As Exception
            End Try

            ' Binding to the DefaultView rather than the table makes RowFilter and Sort changes on
            ' that view show directly in the grid; DataMember stays empty because the view is the
            ' source itself.
            grid.DataSource = ds.Tables(dsName).DefaultView
            grid.DataMember = ""
            Try
                ' LastAccess is moved to position 1 and Area to position 2, right after the first
                ' column. Separate Try blocks let one move succeed even when the other column does
                ' not exist.
                ds.Tables(dsName).Columns("LastAccess").SetOrdinal(1)
            Catch ex As Exception
            End Try
            Try
                ds.Tables(dsName).Columns("Area").SetOrdinal(2)
            Catch ex As Exception
            End Try
            ds.Tables(dsName).DefaultView.Sort = "ID"

            grid.Rebind(False)
            'Set Default Properties
            If cGridRes IsNot Nothing Then
                ' The old column helper is released before a new one is attached to the freshly
                ' bound columns.
                cGridRes.close()
                cGridRes = Nothing
            End If
            Dim dc1 As C1.Win.C1TrueDBGrid.C1DisplayColumn
            ' Every display column is first unlocked and given width 150, with ResourceKey alone
            ' autosized to its content; the fixed columns are locked again further down.
            For Each dc1 In grid.Splits(0).DisplayColumns
                dc1.Locked = False
                dc1.Width = 150
                Select Case dc1.DataColumn.DataField
                    Case "ResourceKey"
                        dc1.AutoSize()
                End Select
            Next
            ' Created only after the column defaults above are applied.
            cGridRes = New clsGridRes(cFormRes, Me, grid, "EditResource", "SystemRes", False, False)

            'Skalieren Spalten Content
            grid.MultiLineExtendColumns()

            'Set Color
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            ' Overwritten by MainBackColor a few lines below, so the later value is the one the
            ' grid keeps.
            grid.BackColor = Color.FloralWhite
            Try
                ' The caption count reflects the filtered view, not the whole table; the same text
                ' is refreshed by every filter handler.
                grid.Caption = ds.Tables(dsName).DefaultView.Count & " Resource Strings"
            Catch ex As Exception

            End Try
            grid.BorderStyle = BorderStyle.None
            grid.BackColor = MainBackColor


            grid.CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.CaptionStyle.BackColor = Color.DarkRed
            grid.CaptionStyle.BackColor2 = Color.Tomato
            grid.CaptionStyle.ForeColor = Color.White
            grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None

            grid.Splits(0).CaptionStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.Splits(0).CaptionStyle.BackColor = Color.Red
            grid.Splits(0).CaptionStyle.BackColor2 = Color.WhiteSmoke
            grid.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).CaptionStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

            grid.Splits(0).HeadingStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.Splits(0).HeadingStyle.BackColor = Color.OrangeRed
            grid.Splits(0).HeadingStyle.BackColor2 = Color.Indigo
            grid.Splits(0).HeadingStyle.ForeColor = Color.White
            grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Splits(0).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center


            grid.Style.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.Vertical
            grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            ' Locking ID, ResourceKey, LastAccess and Area leaves only the language text columns
            ' editable. The locks share one Try, so if an earlier name is missing, the later locks
            ' are skipped.
            Try
                grid.Splits(0).DisplayColumns("ID").Locked = True
                grid.Splits(0).DisplayColumns("ResourceKey").Locked = True
                grid.Splits(0).DisplayColumns("LastAccess").Locked = True
                grid.Splits(0).DisplayColumns("Area").Locked = True
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            ' Setting the texts fires the TextChanged handlers in this order: key, German, area.
            ' Each handler builds the filter from all stored strings, so once the third runs the
            ' full original filter is active again.
            If reload Then
                FilterKeyVal.Text = loadFilterKey
                FilterGermanVal.Text = loadfilterGerman
                FilterAreaVal.Text = loadFilterArea
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Persists the store with saveResourceDB(True) and releases both helpers, then acts on
    ''' whatever the menus left pending. Regeneration runs before the deleteDone check and clears
    ''' it, so a delete-all close never also runs save().
    ''' </summary>
    Private Sub frmEditResource_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            res.saveResourceDB(True)
        Catch ex As Exception

        End Try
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
        ' Other edit forms are closed first so none keeps working on data that genNewResourceDB
        ' replaces.
        If genNewResource Then
            res.closeEditForms() 'Close all Forms
            res.genNewResourceDB()
            deleteDone = False
        End If
        If deleteDone Then save()
        Try
            ' Runs independently of the two branches above, so an unused-cleanup request is still
            ' honoured after a save.
            If delUnused > 0 Then
                res.closeEditForms()
                res.deleteUnusedResources(delUnused)
                delUnused = 0
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Esc hides the form, and hiding closes it through VisibleChanged. When a translation loop has
    ''' just consumed an Esc, the flag absorbs this one keypress and is reset.
    ''' </summary>
    Private Sub frmEditResource_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                If ignoreEscape Then
                    ignoreEscape = False
                Else
                    Me.Hide()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Order matters: icons are tagged, the form helper is created, the store is saved with
    ''' saveResourceDB(False), and only then does showGrid load the data source. Each step is
    ''' isolated, so a failure in one does not stop the next.
    ''' </summary>
    Private Sub frmEditResource_Load(sender As Object, e As EventArgs) Handles Me.Load
        deleteDone = False
        ignoreEscape = False
        setFixProperties()
        Try
            ' Uses the same "EditResource"/"SystemRes" names that showGrid passes to clsGridRes.
            cFormRes = New clsFormRes(Me, "EditResource", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
        Try
            res.saveResourceDB(False)
        Catch ex As Exception

        End Try
        Try
            showGrid()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Stores style-icon information in each menu item's Tag through clsAppData. The two filter
    ''' controls pass 32 as the last argument where every other control passes -1.
    ''' </summary>
    Public Sub setFixProperties()
        Try
            'Init Icons
            Dim cA As New clsAppData
            cA.WriteStyleIconInfoToCtrlTag(mnuLanguageResource, StyleIcons.DefIconNames.Language, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuGenerateNewLanguage, StyleIcons.DefIconNames.languageAdd, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuGenerateDBString, StyleIcons.DefIconNames.Translate, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuDeleteLanguage, StyleIcons.DefIconNames.LanguageDelete, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuExport, StyleIcons.DefIconNames.Export, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuImport, StyleIcons.DefIconNames.Import, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuDeleteRow, StyleIcons.DefIconNames.DeleteRow, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuDeleteFilter, StyleIcons.DefIconNames.DeleteFilter, 32)
            cA.WriteStyleIconInfoToCtrlTag(lblFilterSymbol, StyleIcons.DefIconNames.FilterText, 32)
            cA.WriteStyleIconInfoToCtrlTag(mnuSave, StyleIcons.DefIconNames.Save, -1)
            cA.WriteStyleIconInfoToCtrlTag(mnuExit, StyleIcons.DefIconNames.CloseForm, -1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Commits pending grid edits with Update and UpdateData, writes the store, reloads it, rebinds
    ''' the grid, then notifies other screens and cBuild. The first exception skips all later steps,
    ''' including the reset of deleteDone, so FormClosing would try again.
    ''' </summary>
    Private Sub save()
        Try
            res.closeEditForms()
            grid.Update()
            grid.UpdateData()
            res.saveResourceDB(False)
            res.loadResourceDB()
            grid.Rebind(True)
            res.refreshAllScreens()
            cBuild.raiseRefreshResourceAfterEdit()
            deleteDone = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The save runs before hiding; the close that follows also calls saveResourceDB(True) in
    ''' FormClosing.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuSave.Click
        Try
            save()
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears the stored filter strings and the view filter before emptying the boxes. The
    ''' TextChanged handlers fired by the boxes therefore rebuild an empty filter.
    ''' </summary>
    Private Sub DeleteFilter_Click(sender As Object, e As EventArgs) Handles mnuDeleteFilter.Click
        Try
            filterGerman = ""
            filterKey = ""
            filterArea = ""
            ds.Tables(dsName).DefaultView.RowFilter = ""
            FilterKeyVal.Text = ""
            FilterGermanVal.Text = ""
            FilterAreaVal.Text = ""

        Catch ex As Exception

        End Try
        Try
            grid.Caption = ds.Tables(dsName).DefaultView.Count & " Resource Strings"
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds one RowFilter from all three stored strings as substring matches joined with "and",
    ''' doubling single quotes so they stay inside the literal. For example, key "btn" and area
    ''' "O'Main" give: ResourceKey Like '%btn%' and Area Like '%O''Main%'.
    ''' </summary>
    Private Sub FilterKeyVal_TextChanged(sender As Object, e As EventArgs) Handles FilterKeyVal.TextChanged
        Try
            Dim T As ToolStripTextBox = DirectCast(sender, ToolStripTextBox)
            ' Only this handler's own string comes from the sender; the other two are read from
            ' the fields, which is why the fields must mirror the boxes.
            filterKey = T.Text
            Dim filter As String = ""
            If filterKey <> "" Then
                filter = "ResourceKey Like '%" & filterKey.Replace("'", "''") & "%'"
            End If
            If filterGerman <> "" Then
                If filter = "" Then
                    filter = "German Like '%" & filterGerman.Replace("'", "''") & "%'"
                Else
                    filter &= " and German Like '%" & filterGerman.Replace("'", "''") & "%'"
                End If
            End If
            If filterArea <> "" Then
                If filter = "" Then
                    filter = "Area Like '%" & filterArea.Replace("'", "''") & "%'"
                Else
                    filter &= " and Area Like '%" & filterArea.Replace("'", "''") & "%'"
                End If
            End If
            ' An empty string removes filtering, so clearing every box shows all rows.
            ds.Tables(dsName).DefaultView.RowFilter = filter
        Catch ex As Exception

        End Try
        Try
            grid.Caption = ds.Tables(dsName).DefaultView.Count & " Resource Strings"
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same filter construction as the key handler; only the German string is taken from the
    ''' sender.
    ''' </summary>
    Private Sub FilterGermanVal_TextChanged(sender As Object, e As EventArgs) Handles FilterGermanVal.TextChanged
        Try
            Dim T As ToolStripTextBox = DirectCast(sender, ToolStripTextBox)
            filterGerman = T.Text
            Dim filter As String = ""
            If filterKey <> "" Then
                filter = "ResourceKey Like '%" & filterKey.Replace("'", "''") & "%'"
            End If
            If filterGerman <> "" Then
                If filter = "" Then
                    filter = "German Like '%" & filterGerman.Replace("'", "''") & "%'"
                Else
                    filter &= " and German Like '%" & filterGerman.Replace("'", "''") & "%'"
                End If
            End If
            If filterArea <> "" Then
                If filter = "" Then
                    filter = "Area Like '%" & filterArea.Replace("'", "''") & "%'"
                Else
                    filter &= " and Area Like '%" & filterArea.Replace("'", "''") & "%'"
                End If
            End If
            ds.Tables(dsName).DefaultView.RowFilter = filter
        Catch ex As Exception

        End Try
        Try
            grid.Caption = ds.Tables(dsName).DefaultView.Count & " Resource Strings"
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same filter construction as the key handler; only the area string is taken from the sender.
    ''' </summary>
    Private Sub FilterAreaVal_TextChanged(sender As Object, e As EventArgs) Handles FilterAreaVal.TextChanged
        Try
            Dim T As ToolStripTextBox = DirectCast(sender, ToolStripTextBox)
            filterArea = T.Text
            Dim filter As String = ""
            If filterKey <> "" Then
                filter = "ResourceKey Like '%" & filterKey.Replace("'", "''") & "%'"
            End If
            If filterGerman <> "" Then
                If filter = "" Then
                    filter = "German Like '%" & filterGerman.Replace("'", "''") & "%'"
                Else
                    filter &= " and German Like '%" & filterGerman.Replace("'", "''") & "%'"
                End If
            End If
            If filterArea <> "" Then
                If filter = "" Then
                    filter = "Area Like '%" & filterArea.Replace("'", "''") & "%'"
                Else
                    filter &= " and Area Like '%" & filterArea.Replace("'", "''") & "%'"
                End If
            End If
            ds.Tables(dsName).DefaultView.RowFilter = filter
        Catch ex As Exception

        End Try
        Try
            grid.Caption = ds.Tables(dsName).DefaultView.Count & " Resource Strings"
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Hiding leads to Close through VisibleChanged, so this exit still passes through FormClosing
    ''' and its save.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Me.Hide()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Opens the export dialog on this form with the filtered-export type; the other export menus
    ''' differ only in the type they set.
    ''' </summary>
    Private Sub mnuExportFilteredToExcel_Click(sender As Object, e As EventArgs) Handles mnuExportFilteredToExcel.Click
        Try
            Dim fExp As New frmResourceExport(Me)
            fExp.exportType = frmResourceExport.enumEportType.AllFilteredToExcel
            fExp.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
#Region "Import"
    ''' <summary>
    ''' colExport lists column names that getResDS removes from the export copy. colImport is
    ''' rebuilt by importDS with the language columns found in the import data, and after
    ''' frmResourceImport only the names still in it are written.
    ''' </summary>
    Friend colExport As Collection
    Friend colImport As Collection
    ''' <summary>
    ''' One import candidate: the normalised German key, the translated text and the target language
    ''' column.
    ''' </summary>
    Private Class clsData
        Public s As String
        Public key As String
        Public column As String
    End Class
    ''' <summary>
    ''' A language name found in the Excel header and the sheet column index that holds it.
    ''' </summary>
    Private Class clsColLang
        Public lang As String
        Public idx As Int16
    End Class
    ''' <summary>
    ''' One column taking part in the UPDATE built by updateMDB: base table, column, grid alias, the
    ''' grid's current value and, once built, its WHERE fragment.
    ''' </summary>
    Public Class clsSQLCols
        Public col As String
        Public tab As String
        Public asCol As String
        Public val As String
        Public where As String
    End Class
    ''' <summary>
    ''' First pass: keeps one value per normalised German key and language, where the first
    ''' non-empty value wins and later duplicates are ignored. Second pass: writes each kept value
    ''' into every row of the edited data whose normalised German matches, then saves. Every call in
    ''' this form uses all=False, so the column-selection dialog is always shown before writing.
    ''' </summary>
    Public Sub importDS(ByVal rd As DataSet, Optional ByVal all As Boolean = False)
        Dim z As Integer = 0
        Try
            colImport = New Collection
        Catch ex As Exception

        End Try
        Try
            Dim colDat As New Collection
            ' Both checks look only at the first table of the incoming set.
            If rd.Tables.Count = 0 Then
                cLog.msgBoxComm("ImportError: No Table Resource found!")
                Exit Sub
            End If
            If Not rd.Tables(0).Columns.Contains("German") Then
                cLog.msgBoxComm("ImportError: No Column German found!")
                Exit Sub
            End If
            For Each row As DataRow In rd.Tables(0).Rows
                Dim k As String = ""
                Try
                    k = row("German").ToString.Trim
                    ' The key drops the two-character text \t, real tabs, CR, LF and every space,
                    ' then uppercases. For example, " Save file" followed by CR LF becomes
                    ' "SAVEFILE", so spacing and line-break differences still match.
                    k = k.Replace("\t", "").Replace(vbTab, "").Replace(Chr(10), "").Replace(Chr(13), "").Replace(Chr(32), "").ToUpper
                Catch ex As Exception
                    k = ""
                End Try
                For Each col As DataColumn In rd.Tables(0).Columns
                    If col.ColumnName <> "German" Then
                        ' Columns are imported only if res reports the language as implemented;
                        ' unknown headers are ignored silently.
                        If res.langImplemeted(col.ColumnName) Then
                            Dim s As String
                            Try
                                s = row(col.ColumnName).ToString.Trim
                            Catch ex As Exception
                                s = ""
                            End Try
                            ' "?" is the placeholder getResDS writes into empty cells on export,
                            ' so skipping it keeps untranslated placeholders from overwriting real
                            ' text on re-import.
                            If s <> "" And k <> "" And s <> "?" Then
                                ' The key "SAVEFILE#English" makes duplicates collapse to the
                                ' first occurrence.
                                If Not colDat.Contains(k & "#" & col.ColumnName) Then
                                    Dim d As New clsData
                                    d.key = k
                                    d.s = s
                                    d.column = col.ColumnName
                                    If Not colImport.Contains(col.ColumnName) Then
                                        colImport.Add(col.ColumnName, col.ColumnName)
                                    End If
                                    colDat.Add(d, k & "#" & col.ColumnName)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            If colImport.Count = 0 Then
                cLog.msgBoxComm("No import column found !")
                Exit Sub
            End If
            ' The dialog can remove names from colImport. Emptying it aborts before anything is
            ' written.
            If Not all Then
                Dim f As New frmResourceImport(Me)
                f.ShowDialog()
                If colImport.Count = 0 Then
                    cLog.msgBoxComm("No import column selected !")
                    Exit Sub
                End If
            End If
            For Each d As clsData In colDat
                If colImport.Contains(d.column) Then
                    ' Each candidate scans every row, so work grows with rows times candidates.
                    ' One candidate can fill several rows that share the same German text.
                    For Each row As DataRow In ds.Tables(0).Rows
                        Try
                            Dim k As String = row("German").ToString
                            k = k.Replace("\t", "").Replace(vbTab, "").Replace(Chr(10), "").Replace(Chr(13), "").Replace(Chr(32), "").ToUpper
                            If k = d.key Then
                                Dim s As String = d.s
                                ' Turns the text \t back into a real tab, reversing what getResDS
                                ' did for export.
                                If s.Contains("\t") Then
                                    s = s.Replace("\t", Chr(9))
                                End If
                                row(d.column) = s
                                ' z counts cells written, not distinct strings, so one value
                                ' applied to three matching rows adds 3.
                                z = z + 1
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If
            Next
            cLog.msgBoxComm(z & " Resource-Strings imported !")
            ' Persists and refreshes other screens through the same path as the Save menu.
            save()
        Catch ex As Exception
            cLog.msgBoxComm(ex, "ImportError", True)
        End Try

    End Sub
    ''' <summary>
    ''' Reads the Resources table of an Access file into a new DataSet named "Resource". The result
    ''' is Nothing when the file is missing or Fill fails. A FillSchema failure is reported, but
    ''' Fill is still attempted.
    ''' </summary>
    Private Function loadResourceDBFromFile(ByVal f As String) As DataSet
        Dim cnResd As OleDb.OleDbConnection
        Dim daResd As OleDb.OleDbDataAdapter
        Dim rd As DataSet = Nothing
        Try
            Dim exists As Boolean = IO.File.Exists(f)
            If Not exists Then
                cLog.msgBoxComm("File not found ! " & f, True)
                Exit Function
            End If
            rd = New DataSet("Resource")
            cnResd = New OleDb.OleDbConnection(getConnString(f))
            daResd = New OleDb.OleDbDataAdapter("Select * from Resources", cnResd)
            daResd.AcceptChangesDuringUpdate = True
            daResd.AcceptChangesDuringFill = True
            Try
                daResd.FillSchema(rd, SchemaType.Source, "Resources")
            Catch ex As Exception
                cLog.msgBoxComm(ex, True)
            End Try
            Try
                daResd.Fill(rd, "Resources")
                ' Assigned only after Fill succeeds, so callers can use a Nothing check as the
                ' failure signal.
                loadResourceDBFromFile = rd
            Catch ex As Exception
                cLog.msgBoxComm(ex, "No valid Resource Database!", True)
            End Try
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' The dialog result is not checked; a cancelled dialog leaves FileName empty, which the next
    ''' test catches. showGrid runs afterwards whatever happened, so the filters are always cleared
    ''' after an import attempt.
    ''' </summary>
    Private Sub ImportFromMDB_Click(sender As Object, e As EventArgs) Handles ImportFromMDB.Click
        Try
            Dim rd As New DataSet
            Dim f As String
            Dim dlgfile As New OpenFileDialog
            dlgfile.AddExtension = False
            dlgfile.CheckFileExists = True
            dlgfile.CheckPathExists = True
            dlgfile.DefaultExt = ".mdb"
            dlgfile.Filter = "*.mdb|*.mdb"
            dlgfile.InitialDirectory = appPath & "\System"
            dlgfile.Multiselect = False
            dlgfile.ShowDialog()
            If dlgfile.FileName = "" Then Exit Sub
            f = dlgfile.FileName
            Dim exists As Boolean = IO.File.Exists(f)
            If exists Then
                rd = loadResourceDBFromFile(f)
                If rd IsNot Nothing Then
                    importDS(rd)
                End If
            Else
                cLog.msgBoxComm("File not found ! " & f, True)
                Exit Sub
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "ImportError", True)
        End Try
        Try
            showGrid()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loads the sheet into C1FlexGrid1 and scans it until a row contains a cell reading "German".
    ''' Language-name cells seen in the rows scanned up to and including that row become import
    ''' columns. Each later row with German text and at least one usable translation becomes a row
    ''' in an empty clone of ds. Returns Nothing when no language column or no valid line is found.
    ''' </summary>
    Private Function importFromExcel(ByVal f As String) As DataSet
        Dim importDS As DataSet = Nothing
        Try
            Dim exists As Boolean = IO.File.Exists(f)
            If Not exists Then
                cLog.msgBoxComm("File not found ! " & f, True)
                Exit Function
            End If
            C1FlexGrid1.LoadExcel(f)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "ImportError", True)
            Exit Function
        End Try
        Try
            ' Clone copies the schema without rows, so the result has exactly the columns that
            ' row("German") and row(cl.lang) below rely on.
            importDS = ds.Clone
        Catch ex As Exception
            cLog.msgBoxComm(ex, "ImportError", True)
            Exit Function
        End Try
        Dim start As Integer
        Dim colIdxLang As Integer = -1
        Dim cLang As New Collection
        For Each row As C1.Win.C1FlexGrid.RowCol In C1FlexGrid1.Rows
            For Each col As C1.Win.C1FlexGrid.Column In C1FlexGrid1.Cols
                Try
                    Dim s As String = C1FlexGrid1(row.Index, col.Index).ToString
                    If s = "German" Then
                        colIdxLang = col.Index
                    Else
                        If res.langImplemeted(s) Then
                            Dim cl As New clsColLang
                            cl.lang = s
                            cl.idx = col.Index
                            cLang.Add(cl)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next


            ' Data starts on the row after the header. For a header in sheet row 0, start is 1.
            If colIdxLang <> -1 Then
                start = row.Index + 1
                Exit For
            End If
        Next
        ' When no language cell is found at all, nothing is imported.
        If cLang.Count = 0 Then
            cLog.msgBoxComm("No Import Language found!", True)
            Exit Function
        End If
        For i As Integer = start To C1FlexGrid1.Rows.Count - 1
            Dim isFirst As Boolean = True
            Dim row As DataRow = Nothing
            Try
                Dim val As String = C1FlexGrid1(i, colIdxLang).ToString
                Dim valL As String = ""
                For Each cl As clsColLang In cLang
                    valL = ""
                    Try
                        ' Cells beyond the sheet's data are treated as empty instead of raising.
                        If C1FlexGrid1.IsCellValid(i, cl.idx) Then
                            valL = C1FlexGrid1(i, cl.idx).ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Same acceptance rule as importDS: non-blank German, non-blank
                        ' translation, and not the "?" placeholder.
                        If val.Trim <> "" And valL.Trim <> "" And valL <> "?" Then
                            If isFirst Then
                                isFirst = False
                                ' The row is created lazily on the first accepted language, so
                                ' lines without any usable translation never reach the table.
                                row = importDS.Tables(0).NewRow
                            End If
                            row("German") = val
                            row(cl.lang) = valL
                            ' The sheet row number is stored as ResourceKey; importDS itself
                            ' matches only on German.
                            row("ResourceKey") = i
                        End If
                    Catch ex As Exception

                    End Try
                Next
                If Not isFirst Then
                    importDS.Tables(0).Rows.Add(row)
                End If
            Catch ex As Exception

            End Try
        Next
        ' Only a non-empty result is returned, so callers test for Nothing.
        If importDS.Tables(0).Rows.Count > 0 Then
            cLog.msgBoxComm("Import frm Excel  " & importDS.Tables(0).Rows.Count & " valid Lines found!", True)
            importFromExcel = importDS
        Else
            cLog.msgBoxComm("Import from Excel no valid Lines found!", True)
        End If
    End Function
    ''' <summary>
    ''' Shows a wait cursor only around importDS. Both the success path and the error path restore
    ''' the default cursor, and the grid is reloaded at the end.
    ''' </summary>
    Private Sub ImportFromExcelXLS_Click(sender As Object, e As EventArgs) Handles ImportFromExcelXLS.Click
        Try
            Dim rd As New DataSet
            Dim f As String
            Dim dlgfile As New OpenFileDialog
            dlgfile.AddExtension = False
            dlgfile.CheckFileExists = True
            dlgfile.CheckPathExists = True
            dlgfile.DefaultExt = ".xls"
            dlgfile.Filter = "*.xls|*.xls"
            dlgfile.InitialDirectory = appPath & "\System"
            dlgfile.Multiselect = False
            dlgfile.ShowDialog()
            If dlgfile.FileName = "" Then Exit Sub
            f = dlgfile.FileName
            Dim exists As Boolean = IO.File.Exists(f)
            If exists Then
                rd = importFromExcel(f)
                If rd Is Nothing Then
                    Exit Sub
                End If
                Try
                    Cursor.Current = Cursors.WaitCursor
                Catch ex As Exception
                End Try

                importDS(rd)
                Try
                    Cursor.Current = Cursors.Default
                Catch ex As Exception
                End Try
            Else
                cLog.msgBoxComm("File not found ! " & f, True)
                Exit Sub
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "ImportError", True)
            Try
                Cursor.Current = Cursors.Default
            Catch e1 As Exception
            End Try
        End Try
        Try
            showGrid()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Export"
    ''' <summary>
    ''' Builds the export copy with getResDS, binds it to gridExport and has the grid write the .xls
    ''' file chosen by the user. Datum is passed through as the LastAccess cutoff.
    ''' </summary>
    Friend Sub exportToExcel(ByVal Datum As String, ByVal exportType As frmResourceExport.enumEportType)
        Dim exportF As String = ""
        Try
            Try
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception

            End Try
            Dim rd As DataSet = getResDS(Datum, exportType)
            gridExport.DataSource = rd.Tables(0).DefaultView
            gridExport.DataMember = ""
            gridExport.Rebind(False)
            Try
                Dim f As String = rd.Tables(0).DefaultView.RowFilter
                rd.Tables(0).DefaultView.RowFilter = f
            Catch ex As Exception

            End Try

            ' When getResDS removed every row, no file dialog opens.
            If rd.Tables(0).DefaultView.Count > 0 Then
                Try
                    Dim dlgSave As New SaveFileDialog
                    dlgSave.AddExtension = False
                    dlgSave.CheckFileExists = False
                    dlgSave.CheckPathExists = True
                    dlgSave.DefaultExt = ".xls"
                    dlgSave.Filter = "*.xls|*.xls"
                    dlgSave.InitialDirectory = appPath & "\System"
                    dlgSave.OverwritePrompt = True
                    dlgSave.RestoreDirectory = True
                    dlgSave.FileName = appPath & "\System" & "\LanguageStrings.xls"
                    If dlgSave.ShowDialog() <> DialogResult.OK Then Exit Sub
                    If dlgSave.FileName = "" Then Exit Sub
                    exportF = dlgSave.FileName
                    ' The save dialog has already asked for overwrite confirmation, so an existing
                    ' file is deleted before gridExport writes a new one.
                    If IO.File.Exists(exportF) Then IO.File.Delete(exportF)
                Catch ex As Exception

                End Try
                gridExport.ExportToExcel(exportF)
                ' Success is judged only by whether the file now exists.
                If IO.File.Exists(exportF) Then
                    cLog.msgBoxComm("Excel File generated! " & exportF, True)
                Else
                    cLog.msgBoxComm("Error: Excel File not generated! " & exportF, True)
                End If
            Else
                cLog.msgBoxComm("Nothing found!", True)
            End If
            Try
                Cursor.Current = Cursors.Default
            Catch ex As Exception

            End Try
        Catch ex As Exception
            Try
                Cursor.Current = Cursors.Default
            Catch e1 As Exception
            End Try
            cLog.msgBoxComm(ex, "Error: Excel File not generated! " & exportF, True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the whole export copy as XML to LanguageStrings.xml in the System folder, with no
    ''' file dialog. Errors only reset the cursor and show no message.
    ''' </summary>
    Friend Sub exportToXml(Optional ByVal datum As String = "")
        Dim rd As DataSet = Nothing
        Dim expF As String

        Try
            Try
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception

            End Try
            rd = getResDS(datum, frmResourceExport.enumEportType.xml)
            expF = appPath & "\System" & "\LanguageStrings.xml"
            rd.WriteXml(expF)
            cLog.msgBoxComm("File exported! " & expF, True)
            Try
                Cursor.Current = Cursors.Default
            Catch ex As Exception

            End Try
        Catch ex As Exception
            Try
                Cursor.Current = Cursors.Default
            Catch e1 As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Builds an export copy of the resource data. Listed columns are removed and the filter for
    ''' the mode is applied. Rows are dropped for repeated German text, for LastAccess before datum,
    ''' and, unless exportAll, for having no empty language cell. Empty cells become "?", survivors
    ''' are renumbered from 1, and tabs become the text \t. Example in an empty-only mode with rows
    ''' "OK", "OK", "Cancel": row 1 has an empty English cell and is kept as ID 1, row 2 repeats
    ''' "OK" and is dropped, and fully translated "Cancel" is dropped.
    ''' </summary>
    Private Function getResDS(ByVal datum As String, ByVal exportType As frmResourceExport.enumEportType) As DataSet
        getResDS = New DataSet
        Try
            Dim colLang As New Collection
            Dim colRemRow As New Collection
            Dim rowID As Integer = 1
            ' The filter is read from the live view before copying, so filtered modes export what
            ' the user currently sees.
            Dim filter As String = ds.Tables(dsName).DefaultView.RowFilter
            Dim exportAll As Boolean = False
            ' Works on a copy so the "?" fills, renumbering and deletions never touch the data
            ' being edited.
            Dim rd As DataSet = ds.Copy
            Try
                If colExport IsNot Nothing Then
                    If colExport.Count > 0 Then
                        For Each lang As String In colExport
                            ' Every column named in colExport is removed from the copy.
                            rd.Tables(0).Columns.Remove(lang)
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try
            ' With no primary key, the ID renumbering below can briefly create duplicate values
            ' without raising.
            rd.Tables(0).PrimaryKey = Nothing
            ' Assigned before the remaining steps, so even after a later exception the caller
            ' receives this copy.
            getResDS = rd
            Try
                ' The All modes set exportAll and keep every row. The Empty modes keep only rows
                ' with at least one empty cell. The Filtered variants keep the user's filter; the
                ' others clear it.
                Select Case exportType
                    Case frmResourceExport.enumEportType.AllToExcel
                        rd.Tables(dsName).DefaultView.RowFilter = ""
                        filter = ""
                        exportAll = True
                    Case frmResourceExport.enumEportType.EmptyToEcxel
                        rd.Tables(dsName).DefaultView.RowFilter = ""
                        filter = ""
                    Case frmResourceExport.enumEportType.AllFilteredToExcel
                        rd.Tables(dsName).DefaultView.RowFilter = filter
                        exportAll = True
                    Case frmResourceExport.enumEportType.EmptyFilteredToEcxel
                        rd.Tables(dsName).DefaultView.RowFilter = filter
                    Case Else
                End Select
            Catch ex As Exception

            End Try

            For Each row As DataRowView In rd.Tables(dsName).DefaultView
                Dim isFirst As Boolean = False
                Dim deleteRow As Boolean = True
                Try
                    Dim german As String = row("German").ToString
                    If german.Trim <> "" Then
                        ' The first row with a given German text is kept. Every later row with the
                        ' same text is marked through isFirst, which here means the row is
                        ' removed.
                        If Not colLang.Contains(german) Then
                            colLang.Add(german, german)
                        Else
                            isFirst = True
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' DateDiff in days from datum to LastAccess. A row last accessed three days
                    ' before datum gives -3 and is dropped. If the conversion fails, for example
                    ' on an empty LastAccess, the row is dropped as well.
                    If datum <> "" Then
                        Dim d As Date = datum
                        Dim d1 As Date = row("LastAccess")
                        Dim diff As Integer = DateDiff("d", d, d1)
                        If diff < 0 Then
                            isFirst = True
                        End If
                    End If
                Catch ex As Exception
                    isFirst = True
                End Try
                Try
                    For Each column As DataColumn In rd.Tables(0).Columns
                        ' The four fixed columns are skipped. Every other column, German included,
                        ' gets "?" when empty, and that marks the row as worth exporting.
                        Select Case column.ColumnName.ToUpper
                            Case "LASTACCESS"
                            Case "ID"
                            Case "RESOURCEKEY"
                            Case "AREA"
                            Case Else
                                If row(column.ColumnName).ToString = "" Then
                                    row(column.ColumnName) = "?"
                                    deleteRow = False
                                End If
                        End Select
                    Next
                    If exportAll Then
                        deleteRow = False
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Rows are only collected here and deleted after the loop, because deleting
                    ' while enumerating the view would change the view being enumerated.
                    If isFirst Or deleteRow Then
                        colRemRow.Add(row)
                    Else
                        ' IDs run 1, 2, 3 over kept rows only, and rowID minus 1 is the count
                        ' reported below.
                        row("ID") = rowID
                        rowID = rowID + 1
                    End If
                Catch ex As Exception

                End Try
            Next
            For Each row As DataRowView In colRemRow
                Try
                    row.Delete()
                Catch ex As Exception

                End Try
            Next
            Try
                For Each row As DataRowView In rd.Tables(dsName).DefaultView
                    Try

                        ' Real tabs become the two characters \t so each value stays on one Excel
                        ' cell line; importDS converts them back.
                        For Each column As DataColumn In rd.Tables(0).Columns
                            Try
                                Dim s As String = row(column.ColumnName).ToString
                                If s.Contains(Chr(9)) Then
                                    s = s.Replace(Chr(9), "\t")
                                    row(column.ColumnName) = s
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            Try
                ' Removes the deleted rows from the copy and marks the rest unchanged before the
                ' copy is bound or written.
                rd.AcceptChanges()
            Catch ex As Exception

            End Try
            cLog.msgBoxComm("Export: " & (rowID - 1).ToString & " Strings exported....", True)

        Catch ex As Exception
            cLog.msgBoxComm(ex, "ExportError", True)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Regenerates cell language strings under appPath, then saves. showGrid(True) keeps the user's
    ''' filters across the reload.
    ''' </summary>
    Private Sub genCellRes()
        Try
            genCellLangStrings(appPath, False, "")
        Catch ex As Exception

        End Try
        Try
            save()
            showGrid(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GenerateDBStringToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuGenerateDBString.Click
        Try
            genCellRes()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub GenerateNewLanguageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuGenerateNewLanguage.Click
        Try
            generateNewLanguage()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' After the dialog closes, showGrid reloads the data source so the grid reflects any change
    ''' the dialog made; filters are cleared because reload is False.
    ''' </summary>
    Private Sub generateNewLanguage()
        Try
            Try
                Dim fg As New frmGenNewLanguage
                fg.ShowDialog()
            Catch ex As Exception

            End Try
            Try
                showGrid()
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same reload pattern as generateNewLanguage after the delete-language dialog.
    ''' </summary>
    Private Sub mnuDeleteLanguage_Click(sender As Object, e As EventArgs) Handles mnuDeleteLanguage.Click
        Try
            Try
                Dim fg As New frmDeleteLanguage
                fg.ShowDialog()
            Catch ex As Exception
            End Try
            Try
                showGrid()
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The static flag blocks re-entry while updateMDB runs, so an edit event raised during the
    ''' write does not start a second update. The returned status is not used.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static ci As Boolean = False
        Try
            If ci Then Exit Sub
        Catch ex As Exception

        End Try
        ci = True
        Try
            Dim rows As Long = updateMDB(connRes, grid, "Resources", e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString)
        Catch ex As Exception

        End Try
        ci = False
    End Sub
    ''' <summary>
    ''' Writes one edited grid cell straight to the database. The edited column becomes the SET
    ''' target, and every other column with a non-empty grid value becomes an equality in the WHERE
    ''' clause. Views are resolved to their base table by parsing the view's SELECT list. Returns 0
    ''' once an UPDATE has run, and 1 otherwise. For table Resources, editing English to "Save" on a
    ''' row with ID 5 and German "Speichern" gives: Update RESOURCES Set RESOURCES.ENGLISH='Save'
    ''' Where RESOURCES.ID=5 and RESOURCES.GERMAN='Speichern'.
    ''' </summary>
    Public Function updateMDB(ByVal conn As OleDb.OleDbConnection, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal tab As String, ByVal col As String, ByVal val As String) As Long
        Dim colSQL As New Collection
        updateMDB = 1
        Try
            Dim r As DataRow
            Dim dtCol As DataTable
            Dim strSelect2Where As String
            Dim strSelect As String
            Dim updTab As String = ""
            Dim selTab As String = tab.ToUpper
            Dim strSelectView As String = ""
            'Select View where
            col = col.ToUpper
            Dim valSel2Where As clsSQLCols = Nothing
            ' The connection is opened on demand and is left open afterwards.
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
            ' If the name belongs to a view, selTab is cleared so that only the view's base table,
            ' found below, can become the update target.
            dtCol = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Views, Nothing)
            For Each r In dtCol.Rows
                If r("TABLE_NAME").ToString.ToUpper = selTab Then
                    strSelectView = r("VIEW_DEFINITION")
                    selTab = ""
                    Exit For
                End If
            Next
            If strSelectView <> "" Then
                strSelectView = strSelectView.ToUpper
                strSelectView = strSelectView.Trim
                selTab = ""
                If strSelectView.StartsWith("SELECT") Then
                    ' Removes "SELECT " and cuts at FROM, leaving the column list. "SELECT R.A AS
                    ' X, R.B FROM R" becomes "R.A AS X, R.B ", which is split on commas.
                    strSelectView = strSelectView.Substring(7, Len(strSelectView) - 7)
                    Dim pos As Integer = strSelectView.IndexOf("FROM")
                    If pos > 0 Then
                        strSelectView = strSelectView.Substring(0, pos)
                    End If
                    Dim tmpSel() As String = strSelectView.Split(",")
                    For i As Integer = 0 To tmpSel.GetUpperBound(0)
                        Dim cSQL As New clsSQLCols
                        ' For "R.A AS X" the alias is X and the remaining "R.A" gives table R and
                        ' column A; without AS, the whole item serves as the alias.
                        pos = tmpSel(i).IndexOf(" AS ")
                        If pos > 0 Then
                            Dim s As String = tmpSel(i).Substring(pos + 4, Len(tmpSel(i)) - pos - 4)
                            cSQL.asCol = s.Trim
                            tmpSel(i) = tmpSel(i).Substring(0, pos)
                        Else
                            cSQL.asCol = tmpSel(i)
                        End If
                        Dim strCol() As String = tmpSel(i).Split(".")
                        ' Only items of the form table.column are used; anything else is reported
                        ' and skipped.
                        If strCol.GetUpperBound(0) = 1 Then
                            cSQL.tab = strCol(0).Trim
                            cSQL.col = strCol(1).Trim
                            Dim cs As String
                            Try
                                ' The grid column is looked up by alias first and by base column
                                ' name second; items found by neither are reported and left out.
                                cs = grid.Columns(cSQL.asCol).Value.ToString
                                cSQL.val = cs
                                If col = cSQL.asCol Then
                                    valSel2Where = cSQL
                                Else
                                    colSQL.Add(cSQL, cSQL.asCol)
                                End If
                            Catch ex As Exception
                                Try
                                    cs = grid.Columns(cSQL.col).Value.ToString
                                    cSQL.val = cs
                                    If col = cSQL.col Then
                                        valSel2Where = cSQL
                                    Else
                                        colSQL.Add(cSQL, cSQL.col)
                                    End If
                                Catch ex2 As Exception
                                    cBuild.msgBoxComm(ex2, "Error Spit SQL:" & strSelectView)
                                End Try
                            End Try
                        Else
                            cBuild.msgBoxComm("Error Spit SQL:" & strSelectView)
                        End If
                    Next
                End If
                ' A view with no entry for the edited column gives no SET target, so the function
                ' returns 1 without writing.
                If valSel2Where Is Nothing Then
                    Exit Function
                Else
                    selTab = valSel2Where.tab
                End If
            End If
            ' Confirms the target is a base table and keeps its real spelling; the comparison is
            ' case-insensitive because selTab is uppercase.
            dtCol = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, {Nothing, Nothing, Nothing, "TABLE"})
            For Each r In dtCol.Rows
                If r("TABLE_NAME").ToString.ToUpper = selTab Then
                    updTab = r("TABLE_NAME").ToString
                    Exit For
                End If
            Next
            If updTab = "" Then
                Exit Function
            End If

            ' Plain tables have no aliases, so asCol stays Nothing, the first lookup fails, and
            ' each column is found by its uppercased name instead.
            If strSelectView = "" Then
                dtCol = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, {Nothing, Nothing, updTab, Nothing})
                For Each r In dtCol.Rows
                    Dim cSQL As New clsSQLCols
                    cSQL.tab = selTab
                    cSQL.col = r("COLUMN_NAME").ToString.ToUpper
                    Dim cs As String
                    Try
                        cs = grid.Columns(cSQL.asCol).Value.ToString
                        cSQL.val = cs
                        If col = cSQL.asCol Then
                            valSel2Where = cSQL
                        Else
                            colSQL.Add(cSQL, cSQL.asCol)
                        End If
                    Catch ex As Exception
                        Try
                            cs = grid.Columns(cSQL.col).Value.ToString
                            cSQL.val = cs
                            If col = cSQL.col Then
                                valSel2Where = cSQL
                            Else
                                colSQL.Add(cSQL, cSQL.col)
                            End If
                        Catch ex2 As Exception
                            cBuild.msgBoxComm(ex2, "Error Spit SQL:" & strSelectView)
                        End Try
                    End Try
                Next
                If valSel2Where Is Nothing Then
                    Exit Function
                Else
                    selTab = valSel2Where.tab
                End If
            End If
            strSelect = ""
            strSelect2Where = ""
            ' Columns are visited in schema order, which therefore sets the order of the WHERE
            ' terms.
            dtCol = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, {Nothing, Nothing, updTab, Nothing})
            For Each col1 As DataRow In dtCol.Rows
                Dim n As String = col1("COLUMN_NAME").ToString.ToUpper
                Dim ok As Boolean = False
                Dim cSQL As clsSQLCols = Nothing
                For Each cSQL In colSQL
                    If cSQL.tab = selTab And n = cSQL.col Then
                        ok = True
                        Exit For
                    End If
                Next
                If ok Then
                    Dim cDat As Date
                    ' Dates become #yyyy-MM-dd HH:mm:ss# literals. WChar, BSTR and Char values are
                    ' quoted with doubled apostrophes. All other types are inserted as written.
                    ' Columns with an empty grid value add no WHERE term.
                    Select Case CType(col1("DATA_TYPE"), OleDb.OleDbType)
                        Case OleDb.OleDbType.Date
                            If cSQL.val <> "" Then
                                cDat = Date.Parse(cSQL.val)
                                Dim strd As String = Format(cDat, "#yyyy-MM-dd HH:mm:ss#")
                                cSQL.where = " " & cSQL.tab & "." & cSQL.col & "=" & strd
                            End If
                        Case OleDb.OleDbType.WChar
                            If cSQL.val <> "" Then
                                cSQL.where = " " & cSQL.tab & "." & cSQL.col & "='" & cSQL.val.Replace("'", "''") & "'"
                            End If
                        Case OleDb.OleDbType.BSTR
                            If cSQL.val <> "" Then
                                cSQL.where = " " & cSQL.tab & "." & cSQL.col & "='" & cSQL.val.Replace("'", "''") & "'"
                            End If
                        Case OleDb.OleDbType.Char
                            If cSQL.val <> "" Then
                                cSQL.where = " " & cSQL.tab & "." & cSQL.col & "='" & cSQL.val.Replace("'", "''") & "'"
                            End If
                        Case Else
                            If cSQL.val <> "" Then
                                cSQL.where = " " & cSQL.tab & "." & cSQL.col & "=" & cSQL.val & ""
                            End If
                    End Select
                    If cSQL.where <> "" Then
                        If strSelect2Where = "" Then
                            strSelect2Where = cSQL.where
                        Else
                            strSelect2Where &= " and " & cSQL.where
                        End If
                    End If
                Else
                    ' The edited column gets a SET clause of the same type-based form; an empty
                    ' date is written as null.
                    If valSel2Where.col = n Then
                        Dim cDat As Date
                        Select Case CType(col1("DATA_TYPE"), OleDb.OleDbType)
                            Case OleDb.OleDbType.Date
                                If valSel2Where.val <> "" Then cDat = Date.Parse(valSel2Where.val)
                                strSelect = Format(cDat, "#yyyy-MM-dd HH:mm:ss#")
                                strSelect = "Update " & selTab & " Set " & valSel2Where.tab & "." & valSel2Where.col & "=" & strSelect
                                If valSel2Where.val = "" Then
                                    strSelect = "Update " & selTab & " Set " & valSel2Where.tab & "." & valSel2Where.col & "=" & "null"
                                End If
                            Case OleDb.OleDbType.WChar
                                strSelect = "Update " & selTab & " Set " & valSel2Where.tab & "." & valSel2Where.col & "='" & valSel2Where.val.Replace("'", "''") & "'"
                            Case OleDb.OleDbType.BSTR
                                strSelect = "Update " & selTab & " Set " & valSel2Where.tab & "." & valSel2Where.col & "='" & valSel2Where.val.Replace("'", "''") & "'"
                            Case OleDb.OleDbType.Char
                                strSelect = "Update " & selTab & " Set " & valSel2Where.tab & "." & valSel2Where.col & "='" & valSel2Where.val.Replace("'", "''") & "'"
                            Case Else
                                strSelect = "Update " & selTab & " Set " & valSel2Where.tab & "." & valSel2Where.col & "=" & valSel2Where.val & ""
                        End Select
                    End If
                End If
            Next
            Try
                ' The statement runs only when both a SET and a WHERE part exist, so an UPDATE
                ' without a WHERE clause is never executed.
                If strSelect <> "" And strSelect2Where <> "" Then
                    strSelect = strSelect & " Where " & strSelect2Where
                    Dim cmd As New OleDb.OleDbCommand(strSelect, conn)
                    cmd.ExecuteNonQuery()
                    updateMDB = 0
                End If
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error Update SQL:" & strSelect)
                Exit Function
            End Try
        Catch ex As Exception
            Exit Function
        End Try


    End Function

    ''' <summary>
    ''' Translates the current row's German text from "de" into the language of the selected column
    ''' and writes the result into that cell. The column's field name is mapped to an
    ''' enumLanguageID, whose value is used as a culture ID to get the target culture name. German
    ''' and 0 are left untouched.
    ''' </summary>
    Private Sub mnuTranslateCell_Click(sender As Object, e As EventArgs) Handles mnuTranslateCell.Click
        Try
            If cTranslate Is Nothing Then cTranslate = New clsTranslate

            Dim t As String = "de"
            Dim l As String = ""
            Dim s As String = grid.Columns("German").Text
            Dim sTransl As String = ""
            l = grid.Columns(grid.Col).DataField
            Dim langID As clsConnBuilder.enumLanguageID = getLangID(l)
            l = Globalization.CultureInfo.GetCultureInfo(langID).Name
            If langID <> clsConnBuilder.enumLanguageID.LG_German And langID <> 0 Then
                If s <> "" Then
                    sTransl = cTranslate.Translate(s, t, l)
                    If sTransl <> "" Then
                        grid.Columns(grid.Col).Value = sTransl
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Goes through every row of the filtered view and translates German into the selected column
    ''' only where that cell is empty. A result is written only when it is non-empty and differs
    ''' from the German source. The user confirms first, a progress text shows the position, and Esc
    ''' stops the loop.
    ''' </summary>
    Private Sub mnuTranslateAllEmpty_Click(sender As Object, e As EventArgs) Handles mnuTranslateAllEmpty.Click
        Dim cProg As clsProgress = Nothing
        ignoreEscape = False
        Try
            If cTranslate Is Nothing Then cTranslate = New clsTranslate
            Dim t As String = "de"
            Dim toT As String = ""
            Dim fr As String = ""
            Dim fS As String = ""
            Dim l As String = ""
            Dim sTransl As String = ""
            l = grid.Columns(grid.Col).DataField
            Dim langID As clsConnBuilder.enumLanguageID = getLangID(l)
            toT = Globalization.CultureInfo.GetCultureInfo(langID).Name
            If langID <> clsConnBuilder.enumLanguageID.LG_German And langID <> 0 Then
                If MsgBox("Translate " & l & " (" & langID.ToString & ")", vbOKCancel + vbSystemModal) = vbCancel Then Exit Sub
                cProg = New clsProgress(Me)
                Dim dv0 As DataView = ds.Tables(dsName).DefaultView
                If dv0.Count > 0 Then
                    For i As Integer = 0 To dv0.Count - 1
                        cProg.text = "Translate " & i & " from " & dv0.Count & "  (Stop with ESC)"
                        Dim row As DataRowView = dv0(i)
                        Try
                            Try
                                ' Reading DBNull into a String throws, so null cells fall to ""
                                ' and count as empty.
                                fr = row(l)
                            Catch ex As Exception
                                fr = ""
                            End Try
                            If fr = "" Then
                                fS = row("German")
                                If fS <> "" Then
                                    sTransl = cTranslate.Translate(fS, t, toT)
                                    If sTransl <> "" Then
                                        If sTransl <> fS Then
                                            row(l) = sTransl
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            cLog.msgBoxComm(ex, "Error Translate!", True)
                        End Try
                        Try
                            ' Checked once per row. On Esc the loop stops and ignoreEscape makes
                            ' KeyDown swallow that keypress instead of hiding the form.
                            If GetAsyncKeyState(Keys.Escape) = -32767 Then
                                ignoreEscape = True
                                Exit For
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If cProg IsNot Nothing Then
                cProg.close()
                cProg = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same loop as the empty-cell translation, but every row with German text is sent to the
    ''' translator. The existing text is replaced as well whenever the result is non-empty and
    ''' differs from the German source.
    ''' </summary>
    Private Sub mnuReTranslateAll_Click(sender As Object, e As EventArgs) Handles mnuReTranslateAll.Click
        Dim cProg As clsProgress = Nothing
        ignoreEscape = False
        Try
            If cTranslate Is Nothing Then cTranslate = New clsTranslate
            Dim t As String = "de"
            Dim toT As String = ""
            Dim fr As String = ""
            Dim fS As String = ""
            Dim l As String = ""
            Dim sTransl As String = ""
            l = grid.Columns(grid.Col).DataField
            Dim langID As clsConnBuilder.enumLanguageID = getLangID(l)
            toT = Globalization.CultureInfo.GetCultureInfo(langID).Name
            If langID <> clsConnBuilder.enumLanguageID.LG_German And langID <> 0 Then
                If MsgBox("Translate " & l & " (" & langID.ToString & ")", vbOKCancel + vbSystemModal) = vbCancel Then Exit Sub
                cProg = New clsProgress(Me)
                Dim dv0 As DataView = ds.Tables(dsName).DefaultView
                If dv0.Count > 0 Then
                    For i As Integer = 0 To dv0.Count - 1
                        cProg.text = "Translate " & i & " from " & dv0.Count & "  (Stop with ESC)"
                        Dim row As DataRowView = dv0(i)
                        Try
                            Try
                                fr = row(l)
                            Catch ex As Exception
                                fr = ""
                            End Try
                            Dim ok As Boolean = True
                            fS = row("German")
                            If fS <> "" Then
                                sTransl = cTranslate.Translate(fS, t, toT)
                                If sTransl <> "" Then
                                    If fr = "" Then
                                        If sTransl <> fS Then
                                            row(l) = sTransl
                                        End If
                                    Else
                                        If sTransl <> fS Then
                                            row(l) = sTransl
                                        End If
                                    End If
                                End If
                            End If

                        Catch ex As Exception
                            cLog.msgBoxComm(ex, "Error Translate!", True)
                        End Try
                        Try
                            If GetAsyncKeyState(Keys.Escape) = -32767 Then
                                ignoreEscape = True
                                Exit For
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            If cProg IsNot Nothing Then
                cProg.close()
                cProg = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the current grid row and sets deleteDone, so closing the form saves the change.
    ''' </summary>
    Private Sub mnuDeleteRow_Click(sender As Object, e As EventArgs) Handles mnuDeleteRow.Click
        Try
            grid.Delete()
            deleteDone = True
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error delete Row!", True)
        End Try
    End Sub

    ''' <summary>
    ''' IDs are collected before any removal, because removing rows shifts the grid indices that
    ''' SelectedRows refers to. Each ID is then looked up in the table and its rows are removed from
    ''' the table.
    ''' </summary>
    Private Sub mnuDeleteSelection_Click(sender As Object, e As EventArgs) Handles mnuDeleteSelection.Click
        Try
            If grid.SelectedRows.Count > 0 Then
                Dim col As New Collection
                Dim i As Integer
                For Each i In grid.SelectedRows
                    col.Add(grid(i, "ID").ToString)
                Next
                For Each selID As String In col
                    Dim rows() As DataRow = Nothing
                    Try
                        rows = ds.Tables(dsName).Select("ID=" & selID)
                        If rows IsNot Nothing Then
                            deleteDone = True
                            For Each row As DataRow In rows
                                ds.Tables(dsName).Rows.Remove(row)
                            Next
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error delete Selected Row Resorce ID:" & selID, True)
                    End Try
                Next
            End If
            grid.SelectedRows.Clear()
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error delete Selected Rows!", True)
        End Try
    End Sub
    ''' <summary>
    ''' Every Hide in this form ends here and becomes a real Close, so FormClosing always runs
    ''' afterwards.
    ''' </summary>
    Private Sub frmEditResource_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            If Not Me.Visible Then
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only sets the flag; FormClosing regenerates the resource store once the form is gone.
    ''' </summary>
    Private Sub mnuDeleteAllResources_Click(sender As Object, e As EventArgs) Handles mnuDeleteAllResources.Click
        Try
            genNewResource = True
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any non-zero value triggers deleteUnusedResources on close; this menu always passes 1.
    ''' </summary>
    Private Sub mnuDeleteUnusedResources_Click(sender As Object, e As EventArgs) Handles mnuDeleteUnusedResources.Click
        Try
            delUnused = 1
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saves the store, then re-imports LanguageStrings.mdb from the System folder through the
    ''' normal import path, then reloads the store and rebuilds the grid.
    ''' </summary>
    Private Sub mnuReImportResources_Click(sender As Object, e As EventArgs) Handles mnuReImportResources.Click
        Try
            res.saveResourceDB(False)
        Catch ex As Exception

        End Try
        Try
            Dim rd As DataSet = Nothing
            Dim f As String = appPath & "\System" & "\LanguageStrings.mdb"
            rd = loadResourceDBFromFile(f)
            If rd IsNot Nothing Then
                importDS(rd)
            End If
        Catch ex As Exception
        End Try
        Try
            res.loadResourceDB()
            showGrid()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Exports every row that still has an empty language cell, ignoring the current filter.
    ''' </summary>
    Private Sub mnuAllEmptyResourcesToExcelxls_Click(sender As Object, e As EventArgs) Handles mnuAllEmptyResourcesToExcelxls.Click
        Try
            Dim fExp As New frmResourceExport(Me)
            fExp.exportType = frmResourceExport.enumEportType.EmptyToEcxel
            fExp.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Exports every row, ignoring the current filter; empty cells are still shown as "?".
    ''' </summary>
    Private Sub mnuAllResourcesToExcelxls_Click(sender As Object, e As EventArgs) Handles mnuAllResourcesToExcelxls.Click
        Try
            Dim fExp As New frmResourceExport(Me)
            fExp.exportType = frmResourceExport.enumEportType.AllToExcel
            fExp.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like the empty-row export, but limited to the rows the current filter shows.
    ''' </summary>
    Private Sub mnuAllEmptyFilteredResources_Click(sender As Object, e As EventArgs) Handles mnuAllEmptyFilteredResources.Click
        Try
            Dim fExp As New frmResourceExport(Me)
            fExp.exportType = frmResourceExport.enumEportType.EmptyFilteredToEcxel
            fExp.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

End Class
