' Maintains two kinds of application resources from one maximised form. On the server tab, it
' rewrites the configuration files in a chosen folder, replacing path entries with values taken
' from its text boxes. On the profile-header tab, it assigns grid data fields to numbered pages,
' user-rights values and row background colours. The nested clsProfilKopfDatalist reads the
' "Columns" table from ProfilKopf.xgrd and copies the rows of one page at a time into PKDataView.
' That table is shown in a single C1TrueDBGrid, which is moved between tab pages. Page assignments
' are written back to a settings area, and rights and colours go to the XML file. Form handlers
' turn menu, button and checkbox input into calls on that class, then rebuild the tabs from its
' dbPages collection and rebind the grid. Read_DataToGrid must run before the tabs are built, and
' only a set PKDescriptionChanged flag lets WritePageSetting write anything.
Imports C1.Win.C1TrueDBGrid
Imports valroLix

Public Class frmResTools

    ''' <summary>
    ''' Appended to the product and form name in mnuSubVersion by setFixFieldText.
    ''' </summary>
    Private Const FRM_VERSION As String = "1.0.0.0"

    ''' <summary>
    ''' Created in New and used for resStr texts, message boxes, the default application path, the
    ''' admin check and reloading the settings area after a write.
    ''' </summary>
    Private cBase As projNetMain.clsAppData


    ''' <summary>
    ''' Created in initForm under FRMRES_NAME; its SettingsSaved event is handled below but does
    ''' nothing.
    ''' </summary>
    Private WithEvents formSettings As projNetMain.clsMySettings
    ''' <summary>
    ''' Created in initForm; its errLine, evUserFkt and refreshForm events drive the status label,
    ''' the registered function keys and language refresh.
    ''' </summary>
    Private WithEvents resF As projNetMain.clsFormRes
    ''' <summary>
    ''' Root folder for ProfilKopf.xgrd reads and writes; set by initForm and again by setDataToPath
    ''' each time the form is shown.
    ''' </summary>
    Private aktAppPath As String
    ''' <summary>
    ''' Kept with aktInfoText so refreshLanguage can rebuild lblInfo with the same message and
    ''' insert text.
    ''' </summary>
    Private aktInfoID As RESTOOLSMSGID
    ''' <summary>
    ''' Replaced by a new instance every time Profilkopf_LoadListe runs, so changes that were not
    ''' written are dropped on each reload.
    ''' </summary>
    Private profilkopfdaten As clsProfilKopfDatalist
    Private aktInfoText As String

    ''' <summary>
    ''' Used both as the function name registered with resF and matched in resF_evUserFkt, and as
    ''' the name of the form's settings object.
    ''' </summary>
    Private Const FRMRES_NAME As String = "ResTools"
    Private Const FRMRESFKEYS_MAIN As String = "ResTools"
    Private Const FRMRESFKEYS_LOC As String = "ResTools"

    ''' <summary>
    ''' Sub-function names registered with resF.addUserFkt in initForm and matched again in
    ''' resF_evUserFkt; a changed value must stay the same in both places.
    ''' </summary>
    Private Const FRMRESFKEY_SHOW As String = "Show"
    Private Const LOCFRMRESFKEY_REFRESHFRM As String = "RefreshForm"
    Private Const LOCFRMRESFKEY_EXIT As String = "Exit"


    ''' <summary>
    ''' Compared directly with tabTools.SelectedIndex, so the member order must follow the order of
    ''' the tab pages in the designer.
    ''' </summary>
    Public Enum TABPAGE_IDS
        TP_SERVER               ' Tab Index = 0
        TP_PROFILKOPFDATEN      ' Tab Index = 1
    End Enum
    ''' <summary>
    ''' Each member indexes resToolsMsg. MAX is also the loop bound in initForm and points at the
    ''' last array entry, so the array needs exactly MAX+1 entries in this order.
    ''' </summary>
    Public Enum RESTOOLSMSGID
        RESTOOLHEADER
        BASEPAGE
        PAGENAME
        QUEST_WRITE
        WRITE_DONE
        HINT_INTERNALERR
        MAX
    End Enum
    ''' <summary>
    ''' The WRITE_DONE template carries the %s1 and %s2 placeholders that setInfoText fills from the
    ''' two "#"-separated halves of its insert text.
    ''' </summary>
    Private resToolsMsg() As String = {"Resourcetools: ",
                                       "Kopfdaten (All)",
                                       "Bereich: ",
                                       "Ressourcedaten schreiben?",
                                       "%s1: Ressourcedaten geschrieben! / %s2",
                                       "Interner Fehler / Funktion nicht möglich! (siehe Details)",
                                       ""}


    '===================================================================================
    '  Es folgen die notwendigen Elemente, um ein Form darstellen zu können. 
    '   ( empfohlen als englischer Text )
    '  
    '  clsFormRes (Ressources) benötigt eigene Textausgabe:
    '===================================================================================
    '   RES-1000: Textoutpt: 
    Private Const SVR_SERVERPATH As String = "ServerPath"
    ''' <summary>
    ''' These keys are compared with the second quote-separated field of each .xcnf line in
    ''' checkCnf_XMLDataserver; a key not listed there leaves the line as it was read.
    ''' </summary>
    Private Const SVR_CLIENTPATH As String = "ClientPath"
    Private Const SVRXML_NCPATH As String = "NC-DatenPfad"
    Private Const SVRXML_STEEL As String = "StahlServer"
    Private Const SVRXML_NETBACKUP As String = "XML-Parse"
    Private Const SVRXML_SETNETBACKUP As String = "ServerBackup"


    Private Const SVR_DOSDATAEXT As String = "Extension"
    Private Const SVR_DOSETKEXT As String = "ExtensionEtikett"
    Private Const SVR_DOSSTEELEXT As String = "ExtensionStahl"
    Private Const SVR_BAZNETBACKUP As String = "BackupPath"

    ''' <summary>
    ''' Holds the profile-header column list: the "Columns" table from the xgrd file, the per-page
    ''' copy bound to the grid, the list of page names and a change flag. Most public methods return
    ''' 0 on success and 1 after storing the exception in ErrorEx. SetParamToPage adds 100 or 101 to
    ''' say whether the form must add a tab or rebuild all tabs.
    ''' </summary>
    Public Class clsProfilKopfDatalist

        ''' <summary>
        ''' Settings area that maps each DataField to its page name; Read_DataToGrid reads it,
        ''' WritePageSetting writes it, and the form reloads it after a write.
        ''' </summary>
        Public Const SET_PRFKOPFAREA As String = "Profildaten~KopfdatenBereiche"
        Private cBase As projNetMain.clsAppData

        ''' <summary>
        ''' Filled from the xgrd file; its "Columns" table, one row per data field, is the single
        ''' source that every edit goes to.
        ''' </summary>
        Public PKDataSet As Data.DataSet
        ''' <summary>
        ''' A DataTable, not a view: GetSelectedPage refills it with the rows of one page and
        ''' ShowPage binds its DefaultView to the grid.
        ''' </summary>
        Public PKDataView As Data.DataTable
        ''' <summary>
        ''' The only grid instance; it is removed from one tab page and added to another as the user
        ''' switches tabs.
        ''' </summary>
        Public TDBDataView As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        ''' <summary>
        ''' Set by any change to Page, LockedUserRights or BackColor2. Cleared by ClearGrids(0) and
        ''' by a WritePageSetting whose XML write succeeds.
        ''' </summary>
        Public PKDescriptionChanged As Boolean
        ''' <summary>
        ''' Last exception caught by a method that returned 1; the form shows its Message after a
        ''' failed write.
        ''' </summary>
        Public ErrorEx As Exception

        ''' <summary>
        ''' VB Collection of page names, 1-based, keyed by dbPageKey followed by the page name; item
        ''' i belongs to profile tab i, and tab 0 is the base page.
        ''' </summary>
        Public dbPages As Collection

        ''' <summary>
        ''' Key prefix for dbPages. Read_DataToGrid sets it, and GetSelectedPage looks pages up by
        ''' the tab caption, so a caption must equal this prefix plus the page name.
        ''' </summary>
        Public dbPageKey As String

        ''' <summary>
        ''' Index of the tab page that currently hosts the grid, set by GetSelectedPage;
        ''' Profilkopf_TabSelected removes the grid from this page before moving it.
        ''' </summary>
        Public grid2OnPage As Integer

        ''' <summary>
        ''' Loads the xgrd file, adds the Page column and sets how columns are written back, builds
        ''' the empty PKDataView schema and configures the grid. The file must already supply
        ''' DataField, LockedUserRights and BackColor2 in its "Columns" table, because later methods
        ''' read those columns directly.
        ''' </summary>
        Public Sub New(ByVal path As String)
            PKDataSet = New Data.DataSet
            With PKDataSet
                .ReadXml(path & "\LangRes\Grid\Profildaten\ProfilKopf.xgrd")
                ' Page is added with Hidden mapping so that DataSet.WriteXml leaves it out of the
                ' file; page assignments are kept only in the settings area.
                .Tables("Columns").Columns.Add("Page", Type.GetType("System.String"))
                .Tables("Columns").Columns("Page").ColumnMapping = Data.MappingType.Hidden

                ' Every other column of "Columns" is switched to Attribute mapping, so WriteXml
                ' writes each value as an attribute of its row element.
                For Each column As Data.DataColumn In .Tables("Columns").Columns
                    If column.ColumnName = "Page" Then
                        .Tables("Columns").Columns(column.ColumnName).ColumnMapping = Data.MappingType.Hidden
                    Else
                        .Tables("Columns").Columns(column.ColumnName).ColumnMapping = Data.MappingType.Attribute
                    End If
                Next
                ' The "Grid" table gets the same attribute mapping so that the whole file is
                ' written back in one form.
                For Each column As Data.DataColumn In .Tables("Grid").Columns
                    .Tables("Grid").Columns(column.ColumnName).ColumnMapping = Data.MappingType.Attribute
                Next
            End With
            ' Same four columns that GetSelectedPage copies. It uses "Backcolor2" there, which
            ' DataColumnCollection still resolves because a unique name is matched
            ' case-insensitively.
            PKDataView = New Data.DataTable
            PKDataView.TableName = "DataView"
            With PKDataView.Columns
                .Add("DataField", Type.GetType("System.String"))
                .Add("LockedUserRights", Type.GetType("System.String"))
                .Add("Page", Type.GetType("System.String"))
                .Add("BackColor2", Type.GetType("System.String"))
            End With

            ' Starts disabled and unbound; ShowPage enables it and binds PKDataView once the data
            ' has been read.
            TDBDataView = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
            With TDBDataView
                .Enabled = False
                .DataSource = Nothing

                .Dock = System.Windows.Forms.DockStyle.Fill

                .BorderStyle = System.Windows.Forms.BorderStyle.None
                .VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
                .MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
                .MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow

                .RowHeight = 0

                .Style.WrapText = True

                .Style.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
                .Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

                .SelectedStyle.BackColor = System.Drawing.Color.Cyan
                .SelectedStyle.ForeColor = System.Drawing.Color.Black
                .SelectedStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.BackwardDiagonal

                ' FetchRowStyle is raised only while FetchRowStyles is true, and that handler is
                ' what paints the stored BackColor2 of each row.
                .FetchRowStyles = True
                AddHandler .FetchRowStyle, AddressOf Me.grid_FetchRowStyle
            End With

        End Sub

        ''' <summary>
        ''' Clears all state, then walks the "Columns" rows and looks up each DataField in the
        ''' SET_PRFKOPFAREA settings. Found page names go into the row's Page column and, once each,
        ''' into dbPages. Ends by filling PKDataView with the base page. Returns 0, or 1 with
        ''' ErrorEx set.
        ''' </summary>
        Public Function Read_DataToGrid(ByVal path As String, ByVal processbar As System.Windows.Forms.ToolStripProgressBar, ByVal pageKey As String) As Integer
            Dim retval As Integer = 0

            Try

                Dim setProfilKopfPage As projNetMain.clsMySettings
                Dim pka As String

                Call ClearGrids()

                With PKDataSet.Tables("Columns")

                    If .Rows.Count > 0 Then

                        ' The nested class has its own cBase field, separate from the form's, so
                        ' it creates one here before reading settings.
                        cBase = New projNetMain.clsAppData
                        ' One PerformStep per row, so the bar reaches its maximum exactly at the
                        ' last row.
                        If Not IsNothing(processbar) Then processbar.Maximum = .Rows.Count

                        dbPageKey = pageKey
                        ' dbPages is rebuilt from scratch on every read, so its order is the order
                        ' in which page names first appear in the file rows.
                        dbPages.Clear()

                        For ir As Integer = 0 To .Rows.Count - 1
                            If Not IsNothing(processbar) Then processbar.PerformStep()
                            pka = .Rows(ir)("DataField")

                            ' Fields whose DataField contains "ID" (case-sensitive, anywhere in
                            ' the name) get no page lookup; GetSelectedPage also hides them from
                            ' the base page.
                            If pka.IndexOf("ID", 0) < 0 Then
                                setProfilKopfPage = cBase.getSettings(SET_PRFKOPFAREA)
                                ' Any exception from the settings lookup or from reading the
                                ' result's length is swallowed, so that row simply keeps no page
                                ' and the loop goes on.
                                Try
                                    pka = setProfilKopfPage.item(pka)
                                    If pka.Length > 0 Then
                                        ' Duplicate check by key: rows assigned to pages 3, 1 and
                                        ' 3 with prefix P add "3" under key "P3" and "1" under
                                        ' "P1", and the second "3" is skipped.
                                        If Not dbPages.Contains(dbPageKey & pka) Then
                                            dbPages.Add(pka, dbPageKey & pka)
                                        End If
                                        .Rows(ir)("Page") = pka
                                    End If
                                Catch

                                End Try
                            End If
                        Next

                        ' Index 0 selects the base page, so no dbPages lookup happens and the
                        ' empty key is never used.
                        Call GetSelectedPage(0, "")


                    End If
                End With

            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval
        End Function

        ''' <summary>
        ''' Blanks the page of every row and, unless told to keep them, its colour and rights.
        ''' Clears dbPages through ClearGrids and shows the base page. The change flag is forced on
        ''' so that a following write stores the blanked values.
        ''' </summary>
        Public Function Reset_PageSetting(ByVal processbar As System.Windows.Forms.ToolStripProgressBar, ByVal leaveBGColor As Boolean, ByVal leaveEnable As Boolean) As Integer
            Dim retval As Integer = 0
            Try

                Call ClearGrids()

                With PKDataSet.Tables("Columns")

                    If Not IsNothing(processbar) Then processbar.Maximum = .Rows.Count

                    For ir As Integer = 0 To .Rows.Count - 1
                        If Not IsNothing(processbar) Then processbar.PerformStep()

                        .Rows(ir)("Page") = ""
                        If Not leaveBGColor Then .Rows(ir)("BackColor2") = ""
                        If Not leaveEnable Then .Rows(ir)("LockedUserRights") = ""

                    Next
                    ' Set after the loop even when no row actually differed, so WritePageSetting
                    ' will always write after a reset.
                    PKDescriptionChanged = True

                    Call GetSelectedPage(0, "")

                End With

            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval

        End Function

        ''' <summary>
        ''' Moves every selected grid row to pageName, then brings dbPages in line with it. A new
        ''' non-empty name is appended, which returns 100. Every page that no longer has a row is
        ''' removed, which returns 101 and overrides 100. 0 means no page list change and 1 means
        ''' error.
        ''' </summary>
        Public Function SetParamToPage(ByVal paramName As String, ByVal pageName As String) As Integer
            Dim retval As Integer = 0
            Dim ir As Integer
            Dim ic As Integer
            Dim sp As String

            Try
                With TDBDataView

                    ' SelectedRows holds grid row indexes. The DataField text of each is mapped
                    ' back to its "Columns" row through findParameter; with no selection nothing
                    ' is moved.
                    For i As Integer = 0 To .SelectedRows.Count - 1
                        Call WritePageSetting(findParameter(.Columns("DataField").CellText(.SelectedRows(i))), pageName)
                    Next

                End With

                ' An empty pageName clears the assignment, so those rows drop back to being
                ' unassigned and no tab is added.
                If pageName.Length > 0 AndAlso Not dbPages.Contains(dbPageKey & pageName) Then
                    dbPages.Add(pageName, dbPageKey & pageName)
                    retval = 100
                End If

                ' ir only advances when the page still has a row. Remove shifts later items down,
                ' so the same ir is tested again. Example: pages 1,2,3 with no row left on 2: ir=1
                ' is found and becomes 2, "2" is removed, and the new item 2 ("3") is checked
                ' next.
                If dbPages.Count > 0 Then
                    ir = 1
                    With PKDataSet.Tables("Columns")
                        Do While ir <= dbPages.Count
                            For ic = 0 To .Rows.Count - 1
                                sp = .Rows(ic)("Page").ToString
                                If Not sp Is Nothing Then
                                    If sp.Length > 0 Then
                                        If sp = dbPages(ir) Then Exit For
                                    End If
                                End If
                            Next
                            ' The For loop leaves ic equal to Rows.Count only when it ran to the
                            ' end without Exit For, meaning no row names this page.
                            If ic >= .Rows.Count Then
                                dbPages.Remove(ir)
                                retval = 101
                            Else
                                ir += 1
                            End If
                        Loop
                    End With

                End If

            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval
        End Function

        ''' <summary>
        ''' Applies rights and colour to one named field. The -1 and Color.Empty sentinels mean
        ''' "leave unchanged", so if both are given the call does nothing.
        ''' </summary>
        Public Function SetAddDataToParam(ByVal paramName As String, ByVal enableSetting As Integer, ByVal backcolor As Color) As Object
            Dim retval As Object = 0

            Try
                If backcolor <> Color.Empty OrElse enableSetting >= 0 Then
                    Call writeAddColSetting(findParameter(paramName), enableSetting, backcolor)
                End If

            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval
        End Function

        ''' <summary>
        ''' Applies rights and colour to every selected grid row, or to the current row (.Row) when
        ''' nothing is selected. Uses the same sentinels as the single-field overload.
        ''' </summary>
        Public Function SetAddDataToParam(ByVal enableSetting As Integer, ByVal backcolor As Color) As Integer
            Dim retval As Integer = 0

            Try
                If backcolor <> Color.Empty OrElse enableSetting >= 0 Then
                    With TDBDataView
                        If .SelectedRows.Count > 0 Then
                            For i As Integer = 0 To .SelectedRows.Count - 1
                                Call writeAddColSetting(findParameter(.Columns("DataField").CellText(.SelectedRows(i))), enableSetting, backcolor)
                            Next
                        Else
                            Call writeAddColSetting(findParameter(.Columns("DataField").CellText(.Row)), enableSetting, backcolor)
                        End If
                    End With
                End If

            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval
        End Function


        ''' <summary>
        ''' Refills PKDataView for tab selIndex. Index 0 shows all fields whose DataField has no
        ''' "ID". A numbered page shows the fields assigned to it plus every unassigned field
        ''' without "ID". Example: an unassigned "Name" appears on every page, while a field on page
        ''' 3 appears only on the base tab and tab "3".
        ''' </summary>
        Public Function GetSelectedPage(ByVal selIndex As Integer, ByVal pageKey As String) As Integer
            Dim retval As Integer = 0
            Dim selPage As String
            Dim showRow As Boolean
            Dim newRow As System.Data.DataRow

            Try
                ' Tabs 1..n match dbPages items 1..n, so a larger index leaves the view and
                ' grid2OnPage untouched.
                If selIndex <= dbPages.Count Then
                    selPage = ""
                    Call ClearGrids(1)

                    With PKDataSet.Tables("Columns")

                        If selIndex > 0 Then
                            ' pageKey is the tab caption; an unknown key makes Item throw, which
                            ' returns 1 with the view already cleared.
                            selPage = dbPages.Item(pageKey)
                        End If

                        For i As Integer = 0 To .Rows.Count - 1
                            showRow = (.Rows(i)("DataField").IndexOf("ID", 0) < 0)
                            If selIndex > 0 Then
                                If Not .Rows(i)("Page") Is Nothing Then
                                    If .Rows(i)("Page").ToString.Length > 0 Then
                                        ' An assigned row is shown only when its page string
                                        ' equals the selected one; this overrides the "ID" rule in
                                        ' both directions.
                                        showRow = (.Rows(i)("Page") = selPage)
                                    End If
                                End If
                            End If
                            If showRow Then

                                newRow = PKDataView.NewRow()
                                newRow("DataField") = .Rows(i)("DataField")
                                newRow("LockedUserRights") = .Rows(i)("LockedUserRights")
                                newRow("Page") = .Rows(i)("Page")
                                newRow("Backcolor2") = .Rows(i)("Backcolor2")
                                PKDataView.Rows.Add(newRow)
                            End If
                        Next

                    End With

                    ' The caption shows the tab text, and grid2OnPage remembers which tab now owns
                    ' the grid for the next move.
                    TDBDataView.Caption = pageKey
                    grid2OnPage = selIndex
                End If


            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval
        End Function

        ''' <summary>
        ''' Does nothing unless PKDescriptionChanged is set. Otherwise copies every row's Page into
        ''' the settings area, saves it, and then writes the whole DataSet back to ProfilKopf.xgrd,
        ''' where Page is left out through its Hidden mapping.
        ''' </summary>
        Public Function WritePageSetting(ByVal path As String, ByVal processbar As System.Windows.Forms.ToolStripProgressBar) As Integer
            Dim retval As Integer = 0
            Dim writeProfilKopfPage As projNetMain.clsMySettings

            Try
                If PKDescriptionChanged Then
                    cBase = New projNetMain.clsAppData
                    With PKDataSet.Tables("Columns")

                        ' The maximum allows five steps beyond the rows, but only rows+1 steps are
                        ' performed, so the bar stops short of full.
                        If Not IsNothing(processbar) Then processbar.Maximum = .Rows.Count + 5

                        If .Rows.Count > 0 Then
                            writeProfilKopfPage = cBase.getSettings(SET_PRFKOPFAREA)
                            For i As Integer = 0 To .Rows.Count - 1
                                If Not IsNothing(processbar) Then processbar.PerformStep()
                                Try
                                    ' A row whose Page is still DBNull makes CStr throw. The empty
                                    ' Catch skips it, so its stored setting stays as it was.
                                    writeProfilKopfPage.item(CStr(.Rows(i)("DataField"))) = CStr(.Rows(i)("Page"))
                                Catch

                                End Try
                            Next
                            ' Settings are saved before the XML file. A failed XML write makes
                            ' the method return 1 and keeps the change flag.
                            writeProfilKopfPage.saveToDisk()

                        End If

                    End With

                    ' A separate Try keeps the XML failure from reaching the outer handler, so
                    ' retval can decide below whether the flag is cleared.
                    Try
                        If Not IsNothing(processbar) Then processbar.PerformStep()
                        PKDataSet.WriteXml(path & "\LangRes\Grid\Profildaten\ProfilKopf.xgrd")
                    Catch ex As Exception
                        ErrorEx = ex
                        retval = 1
                    End Try
                    ' Only a fully successful write clears the flag; after a failure the same
                    ' changes are written again on the next attempt.
                    If retval = 0 Then PKDescriptionChanged = False
                End If
            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval
        End Function

        ''' <summary>
        ''' Binds the current PKDataView rows to the grid, enables it and sets up its columns.
        ''' BackColor2 is always hidden, and Page is hidden on numbered tabs where it would repeat
        ''' the tab name. All columns are locked, so edits go only through the menus and buttons.
        ''' Errors are ignored.
        ''' </summary>
        Public Sub ShowPage(ByVal sideIndex As Integer)
            Try
                With TDBDataView
                    .Enabled = True
                    .Visible = True
                    .DataSource = PKDataView.DefaultView
                    ' Row indexes selected on the previous page would point at different rows
                    ' after rebinding, so the selection is dropped.
                    .SelectedRows.Clear()

                    Call .Rebind(False)
                    Call .Refresh()


                    For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In .Splits(0).DisplayColumns
                        If col.Name = "BackColor2" Then col.Visible = False
                        If sideIndex > 0 Then
                            If col.Name = "Page" Then col.Visible = False
                        End If
                        col.Locked = True
                        col.AutoSize()
                    Next

                End With
            Catch

            End Try
        End Sub

        ''' <summary>
        ''' pageNo 0 is a full reset: it empties the view, replaces dbPages with a new empty
        ''' Collection and clears the change flag. Any other value only empties the view rows.
        ''' </summary>
        Private Function ClearGrids(Optional ByVal pageNo As Integer = 0) As Integer
            Dim retval As Integer = 0

            Try

                If pageNo = 0 Then
                    PKDataView.Clear()
                    dbPages = New Collection
                    PKDescriptionChanged = False
                Else
                    PKDataView.Clear()
                End If
            Catch ex As Exception
                ErrorEx = ex
                retval = 1
            End Try
            Return retval
        End Function

        ''' <summary>
        ''' Linear search of "Columns" for the first row whose DataField equals paramName. For
        ''' example, rows A, B, C with "B" return 1, and an unknown name returns -1; every caller
        ''' skips -1.
        ''' </summary>
        Private Function findParameter(ByVal paramName As String) As Integer
            Dim ix As Integer = -1
            Dim x As Integer = 0
            With PKDataSet.Tables("Columns")
                Do While ix < 0 And x < .Rows.Count
                    If .Rows(x)("DataField") = paramName Then ix = x
                    x += 1
                Loop
            End With
            Return ix

        End Function

        ''' <summary>
        ''' Overload used for one row at a time by SetParamToPage. It sets the flag only on a real
        ''' change; DBNull.ToString gives an empty string, so clearing an unassigned row flags
        ''' nothing.
        ''' </summary>
        Private Sub WritePageSetting(ByVal paramIndex As Integer, ByVal pageName As String)

            Try
                If paramIndex >= 0 Then
                    With PKDataSet.Tables("Columns")
                        If .Rows(paramIndex)("Page").ToString <> pageName Then
                            .Rows(paramIndex)("Page") = pageName
                            PKDescriptionChanged = True
                        End If
                    End With

                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' enableSetting -1 leaves the rights untouched, 0 clears them and any other value is
        ''' stored as decimal text. Color.Empty leaves the colour untouched, Transparent clears it
        ''' and any other colour is stored. Each stored change sets the flag.
        ''' </summary>
        Private Sub writeAddColSetting(ByVal paramIndex As Integer, ByVal enableSetting As Integer, ByVal backcolor As Color)
            Try
                If paramIndex >= 0 Then
                    With PKDataSet.Tables("Columns")
                        If Not enableSetting = -1 Then
                            If enableSetting = 0 Then
                                .Rows(paramIndex)("LockedUserRights") = ""
                            Else
                                ' For example, Supervisor plus Staff from btnSetInputs_Click gives
                                ' 1+8 = 9 and is stored as "9".
                                .Rows(paramIndex)("LockedUserRights") = enableSetting.ToString
                            End If
                            PKDescriptionChanged = True
                        End If
                        If backcolor <> Color.Empty Then
                            If backcolor = Color.Transparent Then
                                .Rows(paramIndex)("BackColor2") = ""
                            Else
                                ' The colour is kept as the signed ARGB integer in text form, e.g.
                                ' "-65536" for opaque red. grid_FetchRowStyle reads it back only
                                ' when it is numeric.
                                .Rows(paramIndex)("BackColor2") = backcolor.ToArgb.ToString
                            End If
                            PKDescriptionChanged = True
                        End If

                    End With

                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Called by the grid for each displayed row. It reads that row's Backcolor2 text and, when
        ''' it is numeric, converts it back to a Color for the row background. A cleared value is
        ''' not numeric, so that row keeps the grid style.
        ''' </summary>
        Private Sub grid_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs)

            Try

                If Not Me.TDBDataView Is Nothing Then
                    Dim cc As System.Drawing.ColorConverter

                    cc = New System.Drawing.ColorConverter
                    With TDBDataView
                        If Not .Columns("Backcolor2").CellText(e.Row) Is Nothing Then
                            If IsNumeric(.Columns("Backcolor2").CellText(e.Row)) Then
                                e.CellStyle.BackColor = _
                                    cc.ConvertFromString(.Columns("Backcolor2").CellText(e.Row))
                            End If
                        End If
                    End With

                End If

            Catch

            End Try
        End Sub


    End Class

#Region "Class clsProfilKopfDatalist"


#End Region


    ''' <summary>
    ''' cBase must exist before initForm, because initForm reads its appPath and passes the message
    ''' texts through its resStr.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()


        '---------------------------------------------------------------------------------------
        '   Datenklasse als Anker zur Grundklasse MAIN
        '   und Bereich, welchem auf DLL Ebene zugeordnet werden kann
        '---------------------------------------------------------------------------------------
        cBase = New projNetMain.clsAppData

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        initForm(cBase.appPath)


    End Sub

    ''' <summary>
    ''' A visible form closed by the user is only hidden, so it can be shown again through
    ''' ShowResToolsMenue; other close reasons, and a form that is already hidden, close normally.
    ''' </summary>
    Private Sub frmResTools_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                If Me.Visible Then
                    e.Cancel = True
                    Me.Visible = False
                End If
            End If

        Catch

        End Try

    End Sub


    ''' <summary>
    ''' Entry point for showing the form. A missing applPath falls back to cBase.appPath, then
    ''' setMnuVisible sets texts, loads the current tab and shows the form maximised. The cursor is
    ''' reset even after an error, because the reset follows the Try block.
    ''' </summary>
    Public Sub ShowResToolsMenue(Optional ByVal applPath As String = Nothing)
        Me.Cursor = Cursors.WaitCursor
        Try
            Call setDataToPath(applPath)

            Call setMnuVisible()

        Catch ex As Exception
            cBase.msgBoxComm(ex, cBase.resStr(resToolsMsg(RESTOOLSMSGID.HINT_INTERNALERR) & " <RT:1>"))
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Call refreshForm()
    End Sub

    ''' <summary>
    ''' Handles both exit menu items; Close raises FormClosing, where a visible form closed by the
    ''' user is hidden instead of closed.
    ''' </summary>
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click, mnuExit2.Click
        Try
            Me.Close()
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' Rewrites the configuration files in txtSrvConfigPath. The pattern "*cnf" becomes "*.*cnf",
    ''' which matches both .cnf and .xcnf files. Only a 0 result writes the WRITE_DONE text with tab
    ''' name and time.
    ''' </summary>
    Private Sub btnWriteRes_SrvD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteRes_SrvD.Click
        Dim cverr As Integer
        Try


            cverr = writeServerCnfData(txtSrvConfigPath.Text, "*cnf")
            If cverr = 0 Then Call setInfoText(RESTOOLSMSGID.WRITE_DONE, Me.tabTools.SelectedTab.Text & "#" & CStr(Now.ToLocalTime), False)

        Catch ex As Exception
            cBase.msgBoxComm(ex, cBase.resStr(resToolsMsg(RESTOOLSMSGID.HINT_INTERNALERR) & " <RT:1002>"))
        End Try
    End Sub

    ''' <summary>
    ''' Asks before writing. On success the settings area is reloaded through cBase, so the new page
    ''' assignments are read from disk again; on failure the tab name and ErrorEx message are shown.
    ''' </summary>
    Private Sub btnWriteRes_PrfKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteRes_PrfK.Click
        Dim AskResult As DialogResult
        ' Ressource Profilkopf schreiben
        ' ---------------------------------------------------------------------------
        AskResult = MessageBox.Show(cBase.resStr(resToolsMsg(RESTOOLSMSGID.QUEST_WRITE)), _
                    cBase.resStr(resToolsMsg(RESTOOLSMSGID.RESTOOLHEADER)) & Me.tabTools.SelectedTab.Text, _
                    MessageBoxButtons.YesNo)

        If AskResult = Windows.Forms.DialogResult.Yes Then
            Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, True, 100, 1, False)

            If profilkopfdaten.WritePageSetting(Me.aktAppPath, Me.progressBar) = 0 Then
                Call setInfoText(RESTOOLSMSGID.WRITE_DONE, Me.tabTools.SelectedTab.Text & "#" & CStr(Now.ToLocalTime), False)
                cBase.reloadSettings(clsProfilKopfDatalist.SET_PRFKOPFAREA)
            Else
                cBase.msgBoxComm(tabTools.SelectedTab.Text & " / " & profilkopfdaten.ErrorEx.Message)
            End If

            Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, False, False, 100, 1, False)
        End If
    End Sub

    ''' <summary>
    ''' Builds a rights value from the checkboxes only when chkPrfkSetEnable is ticked: Supervisor
    ''' 1, Service 2, ChiefStaff 4, Staff 8, InVisible 4096. For example, Service plus ChiefStaff
    ''' gives 6, and no ticked box gives 0, which clears the rights. When it is unticked, -1 keeps
    ''' the existing rights.
    ''' </summary>
    Private Sub btnSetInputs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetInputs_PrfK.Click
        Dim enableVal As Integer = -1
        Dim backColorVal As Color = Color.Empty

        Try
            If Me.chkPrfkSetEnable.Checked Then
                enableVal = 0
                With Me.chkPrfkSupervisor
                    If .Checked Then enableVal += 1
                End With
                With Me.chkPrfkService
                    If .Checked Then enableVal += 2
                End With
                With Me.chkPrfkChiefStaff
                    If .Checked Then enableVal += 4
                End With
                With Me.chkPrfkStaff
                    If .Checked Then enableVal += 8
                End With
                With Me.chkPrfkInVisible
                    If .Checked Then enableVal += 4096
                End With

            End If

            ' Transparent is the sentinel that clears the stored colour; Color.Empty, the default
            ' when chkPrfkSetBackcolor is unticked, leaves it unchanged.
            If Me.chkPrfkSetBackcolor.Checked Then
                If Me.chkPrfkDelBackcolor.Checked Then
                    backColorVal = Color.Transparent
                Else
                    backColorVal = Me.btnGetBackcolor_PrfK.BackColor
                End If
            End If

            ' The changes go to the selected rows in memory, then the current tab is rebuilt so
            ' the new colours and rights show at once; nothing is written until a write button is
            ' used.
            Call profilkopfdaten.SetAddDataToParam(enableVal, backColorVal)
            Call refreshProfilkopfPage(Me.tabProfilkopfdaten.SelectedIndex)

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Yes resets all page assignments in memory, keeping colours and rights according to the two
    ''' options, and rebuilds the tabs. No and Cancel do nothing.
    ''' </summary>
    Private Sub btnResetPageSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetPageSettings.Click
        Try
            Dim askFrm As valroLix.MyQuestionBox.labeltext = New valroLix.MyQuestionBox.labeltext()
            With askFrm
                .DialogHeader = "Lösche Einstellungen"
                .DialogCaption = "Sollen alle Seitenzuordnungen / Einstellungen gelöscht werden?"
                .DialogOptionText(0) = "Farbeinstellungen belassen"
                .DialogOptionText(1) = "Freigaben belassen"
            End With

            Dim MyFb As valroLix.MyQuestionBox = New valroLix.MyQuestionBox(askFrm)

            With MyFb

                .ShowDialog()

                Select Case .DialogResult
                    Case Windows.Forms.DialogResult.Yes
                        Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, True, 100, 1, False)

                        ' OptionChecked(0) and (1) follow the order of DialogOptionText, so 0
                        ' keeps the colours and 1 keeps the rights.
                        profilkopfdaten.Reset_PageSetting(progressBar, .OptionChecked(0), .OptionChecked(1))

                        Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, False, False, 100, 1, False)

                        ' Reset left dbPages empty, so this rebuild leaves only the base tab.
                        Call SetProfilkopfPages()


                    Case Windows.Forms.DialogResult.No

                    Case Windows.Forms.DialogResult.Cancel

                End Select
            End With
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' The chosen colour is kept as the button's BackColor, which btnSetInputs_Click reads. The
    ''' delete box is unticked so that the colour is applied, not cleared.
    ''' </summary>
    Private Sub btnGetBackcolor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetBackcolor_PrfK.Click
        Try
            Dim getColor As System.Windows.Forms.ColorDialog

            getColor = New System.Windows.Forms.ColorDialog
            If getColor.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.btnGetBackcolor_PrfK.BackColor = getColor.Color
                Me.chkPrfkDelBackcolor.Checked = False
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Context menu items 1 to 9 move the selected rows to the page of that name; "All" clears
    ''' their page and "Ausblenden" moves them to the page named "99".
    ''' </summary>
    Private Sub cMnuToPage_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_1.Click
        Call SetParamToPage("1")
    End Sub
    Private Sub cMnuToPage_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_2.Click
        Call SetParamToPage("2")
    End Sub
    Private Sub cMnuToPage_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_3.Click
        Call SetParamToPage("3")
    End Sub
    Private Sub cMnuToPage_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_4.Click
        Call SetParamToPage("4")
    End Sub
    Private Sub cMnuToPage_5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_5.Click
        Call SetParamToPage("5")
    End Sub

    Private Sub cMnuToPage_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_6.Click
        Call SetParamToPage("6")
    End Sub
    Private Sub cMnuToPage_7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_7.Click
        Call SetParamToPage("7")
    End Sub

    Private Sub cMnuToPage_8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_8.Click
        Call SetParamToPage("8")
    End Sub

    Private Sub cMnuToPage_9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_9.Click
        Call SetParamToPage("9")
    End Sub

    Private Sub cMnuToPage_All_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_All.Click
        Call SetParamToPage("")
    End Sub

    Private Sub cMnuToPage_Ausblenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToPage_Ausblenden.Click
        Call SetParamToPage("99")
    End Sub


    ''' <summary>
    ''' Same confirm-and-write sequence as btnWriteRes_PrfKClick, started from the context menu and
    ''' wrapped in an outer Try.
    ''' </summary>
    Private Sub cMnuProfilkopfParamToPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuProfilkopfParamToPage.Click
        Dim AskResult As DialogResult
        Try
            AskResult = MessageBox.Show(cBase.resStr(resToolsMsg(RESTOOLSMSGID.QUEST_WRITE)), _
                        cBase.resStr(resToolsMsg(RESTOOLSMSGID.RESTOOLHEADER)) & Me.tabTools.SelectedTab.Text, _
                        MessageBoxButtons.YesNo)

            If AskResult = Windows.Forms.DialogResult.Yes Then
                Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, True, 100, 1, False)

                If profilkopfdaten.WritePageSetting(Me.aktAppPath, Me.progressBar) = 0 Then
                    Call setInfoText(RESTOOLSMSGID.WRITE_DONE, Me.tabTools.SelectedTab.Text & "#" & CStr(Now.ToLocalTime), False)
                    cBase.reloadSettings(clsProfilKopfDatalist.SET_PRFKOPFAREA)
                Else
                    cBase.msgBoxComm(Me.tabTools.SelectedTab.Text & " / " & Me.profilkopfdaten.ErrorEx.Message)
                End If

                Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, False, False, 100, 1, False)
            End If

        Catch

        End Try

    End Sub

    Private Sub frmResTools_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call resizeForm()
    End Sub

    ''' <summary>
    ''' Together with chkPrfkInVisible_CheckedChanged, this keeps the rights boxes and the invisible
    ''' box apart, so the form never combines 4096 with rights bits.
    ''' </summary>
    Private Sub chkPrfkEnable_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPrfkChiefStaff.CheckedChanged, chkPrfkService.CheckedChanged, _
        chkPrfkStaff.CheckedChanged, chkPrfkSupervisor.CheckedChanged
        ' Ticking any rights box clears Unsichtbar.
        If CType(sender, CheckBox).Checked Then chkPrfkInVisible.Checked = False
    End Sub


    ''' <summary>
    ''' Unticking the rights boxes raises their handler, but it acts only on Checked=True, so the
    ''' two handlers do not call each other in a loop.
    ''' </summary>
    Private Sub chkPrfkInVisible_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPrfkInVisible.CheckedChanged
        If chkPrfkInVisible.Checked Then
            chkPrfkChiefStaff.Checked = False
            chkPrfkService.Checked = False
            chkPrfkStaff.Checked = False
            chkPrfkSupervisor.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Selecting a tab reloads its data, which for the profile tab discards any unsaved
    ''' assignments; resizing is done separately in SelectedIndexChanged.
    ''' </summary>
    Private Sub tabTools_Selected(sender As System.Object, e As System.Windows.Forms.TabControlEventArgs) Handles tabTools.Selected
        Call setAllEnabledMenuFields(True)
    End Sub

    Private Sub tabTools_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles tabTools.SelectedIndexChanged
        Select Case Me.tabTools.SelectedIndex
            Case Is = TABPAGE_IDS.TP_SERVER
                Call Serverdaten_ResizeTabPage()
            Case Is = TABPAGE_IDS.TP_PROFILKOPFDATEN
                Call Profilkopf_ResizeTabPage()

        End Select
    End Sub

    ''' <summary>
    ''' One handler serves three picture boxes and chooses the start folder and prompt by sender;
    ''' the text box's Text is passed to getFolderPath with each.
    ''' </summary>
    Private Sub picGetPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSrvConfigPath.Click, picProdBackupPath.Click, _
        picProdTargetPath.Click
        Dim startPath As String
        Try
            Select Case True
                Case sender Is Me.picSrvConfigPath
                    startPath = Me.txtApplPath.Text & "\Server"
                    Call modABTools.getFolderPath(startPath, Me.txtSrvConfigPath.Text, _
                                                    "Bitte der Pfad zu den Serverkonfigurtionsdateien wählen", False, True)
                Case sender Is Me.picProdTargetPath
                    startPath = Me.txtApplPath.Text & "\Prod"
                    Call modABTools.getFolderPath(startPath, Me.txtProdTargetPath.Text, _
                                                    "Bitte der Zielpfad für die Produnktionsdateien auf der Maschine wählen", True, True)
                Case sender Is Me.picProdBackupPath
                    startPath = Me.txtApplPath.Text
                    Call modABTools.getFolderPath(startPath, Me.txtProdBackupPath.Text, _
                                                    "Bitte Netzwerkpfad für dei Produktionsdateien wählen", False, True)

            End Select


        Catch

        End Try
    End Sub

    '================================ DELEGATE METHODES von clsFormRes()
    Private Sub resF_errLine(ByVal e As projNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        ' !!!!!!!------------------------------------------------------------------------------
        '       WICHTIG (VG.: powerPacks.resTagBld.vb)
        '-----------------------------------------------------------------------------------------

        Try
            ' A non-empty area shows "area => text" in the colour from the event. With no area, an
            ' empty text clears the label to the control colour and any other text is shown on
            ' Beige.
            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.BackColor = e.backColor
            Else
                If e.meldetext = "" Then
                    lblSPS.Text = ""
                    lblSPS.BackColor = System.Drawing.SystemColors.Control
                Else
                    lblSPS.Text = e.meldetext
                    lblSPS.BackColor = System.Drawing.Color.Beige
                End If
            End If
        Catch ex As Exception
            ' Fehlermeldung selbst

        End Try
    End Sub

    ''' <summary>
    ''' Acts only on key release. The Show sub-function opens the form in any state, while
    ''' RefreshForm and Exit act only while the form is visible. handled is set for every event that
    ''' reaches the second block without an error.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As projNetMain.clsFormRes.evUserFktArgs) _
                                    Handles resF.evUserFkt
        ' !!!!!!!------------------------------------------------------------------------------
        '       U.U. wichtig
        '      e.FktTaste wurde bereits getestet!
        '-----------------------------------------------------------------------------------------
        Try
            If Not e.buttonUp Then Exit Sub
        Catch

        End Try


        Try
            If e.fktName = FRMRES_NAME Then
                ' z.B. Form aufrufen ????
                Select Case e.subFktName
                    Case FRMRESFKEY_SHOW
                        Call ShowResToolsMenue()
                    Case Else
                        ' Optional
                End Select

            End If
            ' ----------------------
            If e.fktName = FRMRES_NAME AndAlso Me.Visible Then
                ' z.B. abort wenn Form aktiv und benutzerdefinierte Taste
                '      kein Form Open() bzw je nachdem ob FNKT als MDI Form benutzt wird...

                Select Case e.subFktName
                    Case LOCFRMRESFKEY_REFRESHFRM
                        Call refreshForm()
                    Case LOCFRMRESFKEY_EXIT
                        Me.Close()
                    Case Else

                End Select
            End If
            ' e is passed ByRef, so handled is seen by resF after return, even when no
            ' sub-function matched.
            e.handled = True
        Catch
            ' irgendein Fehler, den selbt spielen verursacht???
        End Try
    End Sub

    ''' <summary>
    ''' Raised by resF; it updates the fixed texts and reloads the current tab, which drops unsaved
    ''' profile-header edits.
    ''' </summary>
    Private Sub resF_refreshForm() Handles resF.refreshForm
        Call setLanguage()
        Call setAllEnabledMenuFields(True)

    End Sub

    ' --------------------------> Events Ressources
    Private Sub formSettings_SettingsSaved() Handles formSettings.SettingsSaved
        ' Aktionen beim Speichern bzw Auslösen OnSave-Events

        ' derzeit keine Aktionen falls im Dialog geänert worden ist.
        ' Dialog wird nur zur Information geöffnet bzw kann Änderungen auslösen von
        '   Nicht im Dialog einstell- bzw änderbaren Parametern (wg. Mehr als Chars als Value)
    End Sub


    '--------------------------------------------------------------------------
    '--------------------------------------------------------------------------
    '--------------------------------------------------------------------------
    '---------  Ab hier entsprechende Prozeduren
    '
    '  Erster Aufruf als Class GENERAL:


    ' ----------------------------------------------------------------------------
    Private Sub initForm(ByVal applPath As String)
        Const MNU_COMMON As String = "FrmRes"

        Dim si As Integer


        Try

            ' Generate Dependent Ressource class from Control Panel1 
            ' - empty Toolbar to place "Ressource Short KeyWord Menus" and
            ' - empty sameTags
            ' Script interpreter only works for Textboxes / cmdButtons | RichTextboxes
            ' Ctrsls with Texts only ( CtrlNameString.Text = ....)

            ' ------------------------------------------------------------------------------
            '  Reihenfolge und Bezeichung vorbelegen!
            ' ------------------------------------------------------------------------------

            resF = New projNetMain.clsFormRes(Me, FRMRES_NAME, "Solvaren", Me.Panel1, Nothing, False, Nothing, "", True)


            ' Passes every message text through resStr once; the first exception stops the loop
            ' for the remaining entries.
            For si = 0 To RESTOOLSMSGID.MAX - 1
                Try
                    Call cBase.resStr(resToolsMsg(si))
                Catch ex As Exception
                    Exit For
                End Try
            Next

            ' These registrations are the names resF later reports in evUserFkt; F12 is bound to
            ' the Exit function so it closes (hides) the form.
            Call resF.addUserFkt(FRMRES_NAME, FRMRESFKEY_SHOW, False)

            ' ------------------------------------------------------------------------------
            '  Com-Fkts aufbauen, damit die vorkommen
            ' ------------------------------------------------------------------------------
            ' z.B. einen Satz für den Ressource Manager im Settings-FileMenue anlegen,
            '      damit alle Formulare darauf zugreifen können (Compile kennt also die
            '      Ressources!!) 
            ' ------------------------------------------------------------------------------
            Call resF.addUserFkt(FRMRES_NAME, LOCFRMRESFKEY_REFRESHFRM, False)
            Call resF.addUserFkt(FRMRES_NAME, LOCFRMRESFKEY_EXIT, False)
            Call resF.setFktButtonText(Keys.F12, 0, LOCFRMRESFKEY_EXIT, mnuExit2.Image, FRMRES_NAME, LOCFRMRESFKEY_EXIT, False)

            formSettings = New projNetMain.clsMySettings(FRMRES_NAME)

            '----------------------------------------------------------
            '   Fenstersizierung (Basis Panel1!) laden
            ' ----------------------------------------------------------
            '       durch setLanguage() oder setMnuvisible() als Erstaufruf
            ' ----------------------------------------------------------
            Me.Visible = False


            ' The path is stored before the form is shown, so a first load without setDataToPath
            ' still has a root folder.
            Me.aktAppPath = applPath
            Me.tslActProjName.Text = applPath

            ' Starts lblInfo with the last message entry; aktInfoID becomes MAX.
            Call setInfoText(RESTOOLSMSGID.MAX)


        Catch ex As Exception
            ' Fehlermeldung gibt bereits clsFormRes aus.
            cBase.msgBoxComm(ex.Message & " <RT:3>", projNetMain.clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
        End Try
    End Sub

    ''' <summary>
    ''' Version text is the product name and the form name with FRM_VERSION, on two lines separated
    ''' by CR LF.
    ''' </summary>
    Private Sub setFixFieldText()
        Try
            Me.mnuSubVersion.Text = Me.ProductName & Chr(13) & Chr(10) & Me.Name & " / V " & FRM_VERSION
        Catch

        End Try
    End Sub

    Private Sub setLanguage()
        Try
            Call setFixFieldText()

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Order matters: texts first, then tab data is loaded while the form is still hidden, then it
    ''' is shown and maximised.
    ''' </summary>
    Private Sub setMnuVisible()

        ' Prozedur zur Sprachabhängigen Textausgabe der fest codierten Formularfelder
        Call setLanguage()

        Call setAllEnabledMenuFields()

        ' falls bereits im Hintergrund, sichtbar machen und davor holen
        Me.Show()
        Me.WindowState = FormWindowState.Maximized

    End Sub

    ''' <summary>
    ''' Nothing means "use the application path"; the path is also shown in the status strip, which
    ''' Profilkopf_LoadListe reads as its folder.
    ''' </summary>
    Private Sub setDataToPath(ByVal selPath As String)
        If selPath Is Nothing Then selPath = cBase.appPath

        Me.aktAppPath = selPath
        Me.tslActProjName.Text = selPath


    End Sub

    ''' <summary>
    ''' Shows a message in lblInfo or clears it. For WRITE_DONE the insert text is split at "#". For
    ''' example, "Server#&lt;time&gt;" replaces %s2 with the time and %s1 with "Server". An insert
    ''' without "#" makes pa(1) throw, and the label keeps its old text.
    ''' </summary>
    Private Sub setInfoText(ByVal id As RESTOOLSMSGID, Optional ByVal insertText As String = "", _
                        Optional ByVal clearText As Boolean = False)
        Dim msg As String
        Dim pa() As String
        Try
            If Not clearText Then
                msg = cBase.resStr(resToolsMsg(id))
                aktInfoID = id
                aktInfoText = insertText
                pa = insertText.Split("#"c)

                Select Case aktInfoID
                    Case Is = RESTOOLSMSGID.WRITE_DONE
                        msg = msg.Replace("%s2", pa(1))
                        msg = msg.Replace("%s1", pa(0))

                End Select

                Me.lblInfo.Text = msg
            Else
                Me.lblInfo.Text = ""
            End If

        Catch

        End Try
    End Sub


    ''' <summary>
    ''' Admin rights from cBase.ConnBuilder decide whether the profile tab's input group and context
    ''' menu are available. The profile tab reloads its list from the status-strip path. The server
    ''' tab always hides the profile inputs and shows the application path.
    ''' </summary>
    Private Sub setAllEnabledMenuFields(Optional ByVal readFiles As Boolean = True)
        Dim enableInput As Boolean ' steuert ob Bearbeitungsbereich freigeschaltet ist
        Dim addFuncsEnabled As Boolean
        Try

            enableInput = cBase.ConnBuilder.isAdmin
            Select Case Me.tabTools.SelectedIndex
                Case Is = TABPAGE_IDS.TP_PROFILKOPFDATEN
                    Call Profilkopf_LoadListe(Me.tslActProjName.Text)
                    addFuncsEnabled = enableInput
                    Call Profilkopf_EnableAddFuncs(addFuncsEnabled)

                Case Is = TABPAGE_IDS.TP_SERVER
                    addFuncsEnabled = False
                    Call Profilkopf_EnableAddFuncs(addFuncsEnabled)
                    Call Serverdaten_LoadData()


            End Select

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Called from the menu and the RefreshForm function key; it only renews the fixed texts and
    ''' does not reload data.
    ''' </summary>
    Private Sub refreshForm()


        ' Aktion der Formularaktualisierung:
        ' 1. Aus Aufrufmenue 

        ' 2. Aus Taste von Programmierender (F12)
        '    ausgelöst immer für das fokusierte Formular
        ' 3. Fxx-Taste Refresh Form von Programmierender auf das Formualr gelegt


        Call setLanguage()

    End Sub

    ''' <summary>
    ''' Reuses the stored id and insert text so the info line is rebuilt with the same values.
    ''' </summary>
    Private Sub refreshLanguage()

        Call setLanguage()
        Call setInfoText(aktInfoID, aktInfoText)

    End Sub
#Region "Resize Form"

    ''' <summary>
    ''' Only the visible tab is laid out; the other tab is laid out when it is selected.
    ''' </summary>
    Private Sub resizeTabPages()
        Try
            Select Case Me.tabTools.SelectedIndex
                Case Is = TABPAGE_IDS.TP_SERVER
                    Serverdaten_ResizeTabPage()

                Case Is = TABPAGE_IDS.TP_PROFILKOPFDATEN
                    Profilkopf_ResizeTabPage()

            End Select
        Catch

        End Try
    End Sub

    Private Sub resizeForm()


        Call resizeTabPages()


    End Sub
#End Region


    ''' <summary>
    ''' Disposes the old grid and tab pages before building a new list from applPath. It then fills
    ''' the tabs from dbPages and shows the base page. The progress bar is turned off only when no
    ''' exception occurs.
    ''' </summary>
    Private Sub Profilkopf_LoadListe(ByVal applPath As String)
        Try
            If Not profilkopfdaten Is Nothing Then
                profilkopfdaten.TDBDataView.Dispose()
                ' Pages are removed from the last one down, so RemoveAt never shifts a page that
                ' has not yet been visited.
                For i As Integer = Me.tabProfilkopfdaten.TabPages.Count - 1 To 0 Step -1
                    Dim oldPage As TabPage = Me.tabProfilkopfdaten.TabPages(i)
                    Me.tabProfilkopfdaten.TabPages.RemoveAt(i)
                    oldPage.Dispose()
                Next
            End If
            profilkopfdaten = New clsProfilKopfDatalist(applPath)

            Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, True, 100, 1, False)
            ' The result of the read is not checked; the tabs are built from whatever dbPages
            ' holds afterwards.
            profilkopfdaten.Read_DataToGrid(applPath, Me.progressBar, cBase.resStr(resToolsMsg(RESTOOLSMSGID.PAGENAME)))

            Call SetProfilkopfPages()
            Call profilkopfdaten.ShowPage(0)

            Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, False, False, 100, 1, False)

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Hides the input group and disables the context menu together, so rows can be edited only
    ''' while both are available.
    ''' </summary>
    Private Sub Profilkopf_EnableAddFuncs(ByVal enable As Boolean)
        Try
            grpPrfkInputSettings.Visible = enable
            ContextMenuProfilkopf.Enabled = enable
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Moves the single grid to the newly selected profile tab after refilling it with that tab's
    ''' rows. A negative index occurs when no tab is left, and is skipped.
    ''' </summary>
    Private Sub Profilkopf_TabSelected(sender As System.Object, e As System.Windows.Forms.TabControlEventArgs) Handles tabProfilkopfdaten.Selected
        Try
            If Not Me.profilkopfdaten Is Nothing Then
                Call Profilkopf_ResizeTabPage()
                If Not e.TabPageIndex < 0 Then
                    ' Für Selektor !!!! TabPageindex zum Auslösen
                    ' hier nochmal setzen
                    Me.tabProfilkopfdaten.TabPages(Me.profilkopfdaten.grid2OnPage).Controls.Remove(Me.profilkopfdaten.TDBDataView)
                    ' The removal above must come first: refreshProfilkopfPage calls
                    ' GetSelectedPage, which overwrites grid2OnPage with the new index.
                    Call refreshProfilkopfPage(e.TabPageIndex)
                    Me.tabProfilkopfdaten.TabPages(e.TabPageIndex).Controls.Add(Me.profilkopfdaten.TDBDataView)

                End If
            End If


        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The tab control fills tabTools minus the input group and six times its own offset, and the
    ''' group sits just to its right. Example: width 1000, group 250, offset 3 gives 1000-250-18 =
    ''' 732, and the group X becomes 732+6 = 738. The grid is inset 10 pixels inside the tab.
    ''' </summary>
    Private Sub Profilkopf_ResizeTabPage()
        Try

            ' Panelgröße bis Margin approximiert.
            '   GrpThis.location.y = 5 sollte sein! da dann gleichmaß oben unten...
            With Me.tabProfilkopfdaten
                .Width = Me.tabTools.Width - Me.grpPrfkInputSettings.Width - 6 * .Location.X
                .Height = Me.tabTools.Height - 6 * .Location.Y


                grpPrfkInputSettings.Location = New Point(.Width + 2 * .Location.X, grpPrfkInputSettings.Location.Y)
                grpPrfkInputSettings.Height = .Height - btnWriteRes_PrfK.Height - 10
                btnWriteRes_PrfK.Location = New Point(grpPrfkInputSettings.Location.X, grpPrfkInputSettings.Location.Y + grpPrfkInputSettings.Height + 5)
                btnSetInputs_PrfK.Location = New Point(btnSetInputs_PrfK.Location.X, grpPrfkInputSettings.Location.Y + grpPrfkInputSettings.Height - btnSetInputs_PrfK.Height - 20)
            End With

            With Me.profilkopfdaten.TDBDataView
                .Location = New Point(10, 10)
                .Width = Me.tabProfilkopfdaten.Width - 30
                .Height = Me.tabProfilkopfdaten.Height - 45

            End With

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The tab caption is the dbPages key, so a tab whose text does not match leaves the view
    ''' empty.
    ''' </summary>
    Private Sub refreshProfilkopfPage(ByVal index As Integer)
        Try
            Call profilkopfdaten.GetSelectedPage(index, Me.tabProfilkopfdaten.TabPages(index).Text)
            Call profilkopfdaten.ShowPage(index)
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Inserts a tab for pageName in caption order after the base tab. Example: tabs [base, P1, P3]
    ''' and P2: at index 1 "P1" is not greater, at index 2 "P3" is, so it goes in at 2. If no
    ''' caption is greater, or only the base exists, the For ends at Count and the tab is appended.
    ''' </summary>
    Private Sub addProfilkopfPage(ByVal pageName As String)
        Dim PageFullName As String
        Dim newPageIndex As Integer

        Try
            PageFullName = cBase.resStr(resToolsMsg(RESTOOLSMSGID.PAGENAME) & pageName)
            newPageIndex = Me.tabProfilkopfdaten.TabPages.Count
            If newPageIndex > 1 Then
                For newPageIndex = 1 To Me.tabProfilkopfdaten.TabPages.Count - 1
                    ' The comparison is by string, so "P10" comes before "P2".
                    If Me.tabProfilkopfdaten.TabPages(newPageIndex).Text > PageFullName Then
                        Exit For
                    End If
                Next
            End If
            If newPageIndex < Me.tabProfilkopfdaten.TabPages.Count Then
                Me.tabProfilkopfdaten.TabPages.Insert(newPageIndex, PageFullName)
            Else
                Me.tabProfilkopfdaten.TabPages.Add(PageFullName)
            End If
            ' Each new tab gets the context menu, so right-clicking its grid can move rows again.
            Me.tabProfilkopfdaten.TabPages(newPageIndex).ContextMenuStrip = Me.ContextMenuProfilkopf

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' An empty addPage rebuilds every tab from dbPages in collection order with the grid on the
    ''' base tab. Otherwise one tab is added in sorted position and the existing tabs are kept.
    ''' </summary>
    Private Sub SetProfilkopfPages(Optional ByVal addPage As String = "")
        Try
            If addPage.Length = 0 Then
                Me.tabProfilkopfdaten.TabPages.Clear()
                Me.tabProfilkopfdaten.TabPages.Add(cBase.resStr(resToolsMsg(RESTOOLSMSGID.BASEPAGE)))
                Me.tabProfilkopfdaten.TabPages(0).Controls.Add(Me.profilkopfdaten.TDBDataView)
                Me.tabProfilkopfdaten.TabPages(0).ContextMenuStrip = Me.ContextMenuProfilkopf

                If profilkopfdaten.dbPages.Count > 0 Then
                    For i As Integer = 1 To profilkopfdaten.dbPages.Count
                        Call addProfilkopfPage(CStr(profilkopfdaten.dbPages(i)))
                    Next
                    Call profilkopfdaten.ShowPage(0)
                End If
            Else
                addProfilkopfPage(addPage)
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Uses the class's return code: 100 adds only the new tab, and 101 rebuilds all tabs because
    ''' indices may have shifted after a removal. The current tab is always refreshed afterwards.
    ''' </summary>
    Private Sub SetParamToPage(ByVal ToPageNamed As String)
        Try
            Select Case profilkopfdaten.SetParamToPage(CStr(Me.tabProfilkopfdaten.SelectedIndex), ToPageNamed)
                Case Is = 100
                    Call SetProfilkopfPages(ToPageNamed)
                Case Is = 101
                    Call SetProfilkopfPages()


            End Select
            Call refreshProfilkopfPage(Me.tabProfilkopfdaten.SelectedIndex)

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' The application path is shown read-only; it is the source for the client, NC and default
    ''' production paths written into the configuration files.
    ''' </summary>
    Private Sub Serverdaten_LoadData()
        '-----------------------------------Aufbauanweisung Einzeldefioition----------
        '   - jeweils mit Anfangsverweis des Labels (grpFilesType.location.x/y)
        '   - oberen Rand 5 (grpFilesType.location.y)
        '       danach jew ein _Modul_ (fester Aufbau, Bildadressen, Ints ausrichten)
        '       unterer Rand 5 zum kleinsten Element
        '------Standarddefinition-------
        '       Ausrichtung Rand kleinstes Element: rechst R- (Margin.Left + Margin.Right) 
        '       Ausrichtung Label Unterkante:       unten U- (Margin.Top + Margin.Bottom) 

        Me.txtApplPath.Text = Me.aktAppPath
        Me.txtApplPath.Enabled = False

    End Sub
    ''' <summary>
    ''' Widths follow the tab width, leaving room for the write button at the bottom right; the four
    ''' path text boxes share the width of txtApplPath.
    ''' </summary>
    Private Sub Serverdaten_ResizeTabPage()
        Try
            Me.pnlServerdaten.Width = Me.tabServerdaten.Width - Me.btnWriteRes_SrvD.Width - 3 * Me.btnWriteRes_SrvD.Margin.Left
            Me.pnlServerdaten.Height = Me.tabServerdaten.Height - Me.btnWriteRes_SrvD.Margin.Top

            Me.grpSrvPathSelection.Width = Me.pnlServerdaten.Width - 2 * Me.grpSrvPathSelection.Location.X
            Me.grpSrvPathSelection.BackColor = Color.Transparent
            Me.pnlInputPath.Width = Me.grpSrvPathSelection.Width - Me.pnlInputPath.Location.X - Me.pnlSelPath.Width
            Me.pnlSelPath.Location = New Point(Me.pnlInputPath.Width, Me.pnlInputPath.Location.Y)
            Me.txtApplPath.Width = Me.pnlInputPath.Width - Me.txtApplPath.Location.X - Me.btnWriteRes_SrvD.Margin.Left
            Me.txtSrvConfigPath.Width = Me.txtApplPath.Width
            Me.txtProdTargetPath.Width = Me.txtApplPath.Width
            Me.txtProdBackupPath.Width = Me.txtApplPath.Width

            Me.grpSrvAddData.Width = Me.grpSrvPathSelection.Width
            Me.grpSrvAddData.Height = Me.tabServerdaten.Height - (Me.grpSrvPathSelection.Height + (Me.grpSrvPathSelection.Margin.Top * 2)) - 10
            Me.grpSrvAddData.BackColor = Color.Transparent

            Me.btnWriteRes_SrvD.Location = New Point(Me.tabServerdaten.Width - Me.btnWriteRes_SrvD.Width - Me.btnWriteRes_SrvD.Margin.Left, _
                                                    Me.tabServerdaten.Height - Me.btnWriteRes_SrvD.Height - Me.btnWriteRes_SrvD.Margin.Bottom)


        Catch

        End Try

    End Sub

#Region "writeServerData"
    ''' <summary>
    ''' For each file matching "*." &amp; ext, every line is copied into $svr.tmp as UTF-8 without a
    ''' byte-order mark, with .xcnf lines passed through checkCnf_XMLDataserver. The original file
    ''' is then deleted and the temporary file renamed to its name. Returns 1 only when an exception
    ''' reaches the outer handler.
    ''' </summary>
    Private Function writeServerCnfData(ByVal cnfPath As String, Optional ByVal ext As String = "*cnf") As Integer
        Dim retVal As Integer = 0
        Dim fs As System.IO.DirectoryInfo
        Dim cnfFI As System.IO.FileInfo
        Dim cnfFiles() As System.IO.FileInfo
        Dim sr As System.IO.StreamReader
        Dim sf As System.IO.StreamWriter
        Dim cnfLine As String
        Dim sa() As String
        Dim fileExt As String
        Dim fileSaved As Boolean

        Try

            ' The info line is cleared first, so a stale WRITE_DONE message is not left showing
            ' after a failed run.
            Call setInfoText(RESTOOLSMSGID.MAX, "", True)

            If cnfPath.Trim.Length > 0 Then

                fs = New System.IO.DirectoryInfo(cnfPath)
                ' A folder that does not exist makes GetFiles throw, which ends the method with 1.
                cnfFiles = fs.GetFiles("*." & ext)

                Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, True, cnfFiles.Count * 60 + 2, 1, False)

                For Each cnfFI In cnfFiles
                    fileSaved = False
                    fileExt = cnfFI.Extension.ToLower
                    sr = New System.IO.StreamReader(cnfPath & "\" & cnfFI.Name)
                    ' The same temporary name is reused and overwritten for each file, so files
                    ' are handled strictly one after another.
                    sf = New System.IO.StreamWriter(cnfPath & "\$svr.tmp", False, New System.Text.UTF8Encoding(False))

                    cnfLine = sr.ReadLine
                    Try

                        Do While Not cnfLine Is Nothing
                            Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, False, 100, 1, False)
                            ' Splitting at double quotes puts the key at index 1. Example:
                            ' "ClientPath","C:\x" gives "", ClientPath, ",", C:\x, "".
                            sa = cnfLine.Split(CChar(""""))
                            ' Split always returns at least one element, so every line read is
                            ' written.
                            If sa.Count >= 1 Then

                                Select Case fileExt
                                    Case Is = ".xcnf"
                                        '-------------- Es können Fehlerauswertungen erfolgen (neue Seite)
                                        checkCnf_XMLDataserver(sa, cnfLine)

                                End Select
                                ' checkCnf_XMLDataserver gets cnfLine ByRef, so the rewritten line
                                ' is what is written; its Boolean result is not used here.
                                sf.WriteLine(cnfLine)
                            End If
                            cnfLine = sr.ReadLine
                            ' Set only inside the loop, so an empty file is never replaced and its
                            ' temporary file is left in the folder.
                            fileSaved = True
                        Loop
                    Catch

                    Finally
                        ' Both streams are closed before the delete and rename, so the temporary
                        ' file is complete and the original is no longer open.
                        sf.Close()
                        sr.Close()
                    End Try

                    Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, False, 100, 1, False)
                    Try

                        If fileSaved Then
                            cnfFI.Delete()

                            Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, True, False, 100, 1, False)

                            ' VB Rename moves the temporary file onto the original name, which is
                            ' free after the Delete above.
                            Rename(cnfPath & "\$svr.tmp", cnfPath & "\" & cnfFI.Name)
                        End If
                    Catch

                    End Try

                Next

            End If
            Call modABTools.ShowProgressBar(Me.progressBar.ProgressBar, False, False, 100, 1, False)

        Catch ex As Exception
            retVal = 1
        End Try
        Return retVal
    End Function


    ''' <summary>
    ''' Rebuilds sData as "key","value" for the known keys and leaves other lines as read. A line
    ''' without a quote has only one field, so sFields(1) throws, the Catch keeps the line and the
    ''' result is False.
    ''' </summary>
    Private Function checkCnf_XMLDataserver(ByVal sFields() As String, ByRef sData As String) As Boolean
        Dim writeCnfLine As Boolean = False
        Dim txtPath As String

        Try

            Select Case sFields(1)

                ' The production target text box wins when it is filled; otherwise the path
                ' becomes the application path plus \Prod.
                Case Is = SVR_SERVERPATH
                    '-----------------------------------------------------
                    '   setzt Prod-Pat als Standard
                    '------------------------------------------------------

                    If Me.txtProdTargetPath.Text.Trim.Length > 0 Then
                        txtPath = Me.txtProdTargetPath.Text.Trim
                    Else
                        txtPath = Me.txtApplPath.Text & "\Prod"
                    End If
                    sData = """" & sFields(1) & """,""" & txtPath & """"
                    writeCnfLine = True

                Case Is = SVR_CLIENTPATH
                    sData = """" & sFields(1) & """,""" & Me.txtApplPath.Text & """"
                    writeCnfLine = True

                Case Is = SVRXML_NCPATH
                    sData = """" & sFields(1) & """,""" & Me.txtApplPath.Text & "\NCDaten" & """"
                    writeCnfLine = True

                ' The line is kept as read and only marked for writing.
                Case Is = SVRXML_STEEL
                    ' bisher NC Fein....??
                    writeCnfLine = True

                ' Without a backup path this line is left exactly as read.
                Case Is = SVRXML_NETBACKUP
                    ' Notbackup
                    If Me.txtProdBackupPath.Text.Trim.Length > 0 Then
                        sData = """" & sFields(1) & """,""" & Me.txtProdBackupPath.Text & """"
                        writeCnfLine = True
                    End If

                ' The value is written unquoted as 1 or 0, depending on whether a backup path is
                ' filled in.
                Case Is = SVRXML_SETNETBACKUP
                    If Me.txtProdBackupPath.Text.Trim.Length > 0 Then
                        sData = """" & sFields(1) & """," & 1
                    Else
                        sData = """" & sFields(1) & """," & 0
                    End If
                    writeCnfLine = True

            End Select

        Catch

        End Try
        Return writeCnfLine
    End Function

#End Region

End Class
